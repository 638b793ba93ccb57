Imports System.IO
Imports System.Windows.Forms

Namespace Data.WPF.Restoration

    ''' <summary>Offers the newest restoration file left by a crashed run.</summary>
    Public Class Restoration

        ''' <summary>
        ''' Asks whether to restore the newest of the files. Returns it on Yes; on No deletes them all
        ''' and returns Nothing. Returns Nothing when there are none.
        ''' </summary>
        Public Function GetRestorationFileInfo(files As FileInfo()) As FileInfo
            If files Is Nothing OrElse files.Length = 0 Then Return Nothing
            Dim newest = files.OrderByDescending(Function(f) f.LastWriteTimeUtc).First()
            Dim text = String.Format("The program was not closed properly. Restore the data of {0:g}?", newest.LastWriteTime)
            If MessageBox.Show(text, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then Return newest
            For Each file In files
                file.Delete()
            Next
            Return Nothing
        End Function

    End Class

End Namespace
