Imports System.Windows.Forms

''' <summary>The document the classic main window opens and saves.</summary>
Public Interface ILoadSave
    Inherits FentaVan.IO.ILoadSaveDocument
End Interface

''' <summary>
''' Opens and saves the document through the file dialogs, and lists the last opened files in the
''' file menu below the print entry. The list is kept in the settings (LoadSave/RecentFiles).
''' </summary>
Public Class LoadSave
    Inherits FentaVan.IO.LoadSaveService

    ''' <summary>
    ''' The most entries kept in the list and shown in the menu.
    ''' </summary>
    Private Const RecentCount As Integer = 4
    Private ReadOnly mFileMenu As ToolStripMenuItem
    Private ReadOnly mPrintMenu As ToolStripMenuItem
    Private ReadOnly mRecentFiles As New List(Of String)
    ''' <summary>
    ''' The menu items inserted last time, kept so the next rebuild can remove exactly them.
    ''' </summary>
    Private ReadOnly mRecentItems As New List(Of ToolStripItem)

    Public Sub New(document As ILoadSave, fileMenu As ToolStripMenuItem, printMenu As ToolStripMenuItem)
        MyBase.New(document)
        mFileMenu = fileMenu
        mPrintMenu = printMenu
        Dim stored = CStr(Setting.GetValue("LoadSave", "RecentFiles", ""))
        ' The setting holds the paths joined with "|" (see SaveSettings); empty pieces are
        ' dropped, so an empty setting gives an empty list.
        mRecentFiles.AddRange(stored.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries))
        ShowRecentFiles()
    End Sub

    Protected Overrides Sub Remember(fileName As String)
        MyBase.Remember(fileName)
        ' Removing any earlier entry (case ignored) and inserting at the front moves a reopened
        ' file to the top instead of listing it twice. With the list A, B, C, D, opening C gives
        ' C, A, B, D; opening E gives E, A, B, C.
        mRecentFiles.RemoveAll(Function(f) String.Equals(f, fileName, StringComparison.OrdinalIgnoreCase))
        mRecentFiles.Insert(0, fileName)
        If mRecentFiles.Count > RecentCount Then mRecentFiles.RemoveRange(RecentCount, mRecentFiles.Count - RecentCount)
        ShowRecentFiles()
    End Sub

    Private Sub ShowRecentFiles()
        For Each item In mRecentItems
            ' The old items are removed first, so a rebuild never duplicates entries.
            mFileMenu.DropDownItems.Remove(item)
        Next
        mRecentItems.Clear()
        If mRecentFiles.Count = 0 Then Return
        mRecentItems.Add(New ToolStripSeparator())
        For i = 0 To mRecentFiles.Count - 1
            Dim file = mRecentFiles(i)
            ' file is a fresh local on each pass, so each item's lambda loads its own path; the &
            ' in "&1" to "&4" makes the digit the access key.
            mRecentItems.Add(New ToolStripMenuItem(String.Format("&{0} {1}", i + 1, file), Nothing, Sub() Load(file)))
        Next
        ' The items go right after the print entry. If the print entry is not in the menu, IndexOf
        ' gives -1 and they go to the top.
        Dim index = mFileMenu.DropDownItems.IndexOf(mPrintMenu) + 1
        For Each item In mRecentItems
            mFileMenu.DropDownItems.Insert(index, item)
            index += 1
        Next
    End Sub

    Public Sub SaveSettings()
        ' Only this call writes the list back to the settings; Remember changes it in memory only.
        Setting.SetValue("LoadSave", "RecentFiles", String.Join("|", mRecentFiles))
    End Sub
End Class
