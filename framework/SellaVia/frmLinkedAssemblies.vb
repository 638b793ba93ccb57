Imports System.Windows.Forms

''' <summary>Lists the assemblies the running program has loaded, with their versions and files.</summary>
Public Class frmLinkedAssemblies
    Inherits Form

    Public Sub New()
        Text = "Linked assemblies"
        Size = New System.Drawing.Size(640, 400)
        StartPosition = FormStartPosition.CenterParent
        Dim list As New ListView() With {.Dock = DockStyle.Fill, .View = System.Windows.Forms.View.Details, .FullRowSelect = True}
        list.Columns.Add("Name", 220)
        list.Columns.Add("Version", 100)
        list.Columns.Add("File", 300)
        ' The list holds the assemblies loaded when the form is built, sorted by simple name. Any
        ' loaded afterwards do not appear.
        For Each a In AppDomain.CurrentDomain.GetAssemblies().OrderBy(Function(x) x.GetName().Name)
            ' Dynamic assemblies have no file, and reading Location on them throws, so their File
            ' column stays empty.
            Dim location As String = If(a.IsDynamic, String.Empty, a.Location)
            list.Items.Add(New ListViewItem({a.GetName().Name, a.GetName().Version.ToString(), location}))
        Next
        Controls.Add(list)
    End Sub
End Class
