<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ViewPrinting
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewPrinting))
        Me._toolStrip = New ToolStrip()
        Me._btnPrint = New ToolStripButton()
        Me.toolStripSeparator2 = New ToolStripSeparator()
        Me._btnZoom = New ToolStripSplitButton()
        Me._itemActualSize = New ToolStripMenuItem()
        Me._itemFullPage = New ToolStripMenuItem()
        Me._itemPageWidth = New ToolStripMenuItem()
        Me._itemTwoPages = New ToolStripMenuItem()
        Me.toolStripMenuItem1 = New ToolStripSeparator()
        Me._item500 = New ToolStripMenuItem()
        Me._item200 = New ToolStripMenuItem()
        Me._item150 = New ToolStripMenuItem()
        Me._item100 = New ToolStripMenuItem()
        Me._item75 = New ToolStripMenuItem()
        Me._item50 = New ToolStripMenuItem()
        Me._item25 = New ToolStripMenuItem()
        Me._item10 = New ToolStripMenuItem()
        Me._btnFirst = New ToolStripButton()
        Me._btnPrev = New ToolStripButton()
        Me._txtStartPage = New ToolStripTextBox()
        Me._lblPageCount = New ToolStripLabel()
        Me._btnNext = New ToolStripButton()
        Me._btnLast = New ToolStripButton()
        Me._separator = New ToolStripSeparator()
        Me._toolStrip.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' _toolStrip
        ' 
        Me._toolStrip.GripStyle = ToolStripGripStyle.Hidden
        Me._toolStrip.Items.AddRange(New ToolStripItem() {Me._btnPrint, Me.toolStripSeparator2, Me._btnZoom, Me._btnFirst, Me._btnPrev, Me._txtStartPage, Me._lblPageCount, Me._btnNext, Me._btnLast, Me._separator})
        Me._toolStrip.Location = New Point(0, 0)
        Me._toolStrip.Name = "_toolStrip"
        Me._toolStrip.Size = New Size(425, 25)
        Me._toolStrip.TabIndex = 1
        Me._toolStrip.Text = "toolStrip1"
        ' 
        ' _btnPrint
        ' 
        Me._btnPrint.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me._btnPrint.Image = My.Resources.Resources.Printer_16x16
        Me._btnPrint.ImageTransparentColor = Color.Magenta
        Me._btnPrint.Name = "_btnPrint"
        Me._btnPrint.Size = New Size(23, 22)
        Me._btnPrint.Text = "Print Document"
        ' 
        ' toolStripSeparator2
        ' 
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New Size(6, 25)
        ' 
        ' _btnZoom
        ' 
        Me._btnZoom.AutoToolTip = False
        Me._btnZoom.DropDownItems.AddRange(New ToolStripItem() {Me._itemActualSize, Me._itemFullPage, Me._itemPageWidth, Me._itemTwoPages, Me.toolStripMenuItem1, Me._item500, Me._item200, Me._item150, Me._item100, Me._item75, Me._item50, Me._item25, Me._item10})
        Me._btnZoom.Image = My.Resources.Resources.Zoom_Image
        Me._btnZoom.ImageTransparentColor = Color.Magenta
        Me._btnZoom.Name = "_btnZoom"
        Me._btnZoom.Size = New Size(71, 22)
        Me._btnZoom.Text = "&Zoom"
        ' 
        ' _itemActualSize
        ' 
        Me._itemActualSize.Image = CType(resources.GetObject("_itemActualSize.Image"), Image)
        Me._itemActualSize.Name = "_itemActualSize"
        Me._itemActualSize.Size = New Size(135, 22)
        Me._itemActualSize.Text = "Actual Size"
        ' 
        ' _itemFullPage
        ' 
        Me._itemFullPage.Image = CType(resources.GetObject("_itemFullPage.Image"), Image)
        Me._itemFullPage.Name = "_itemFullPage"
        Me._itemFullPage.Size = New Size(135, 22)
        Me._itemFullPage.Text = "Full Page"
        ' 
        ' _itemPageWidth
        ' 
        Me._itemPageWidth.Image = CType(resources.GetObject("_itemPageWidth.Image"), Image)
        Me._itemPageWidth.Name = "_itemPageWidth"
        Me._itemPageWidth.Size = New Size(135, 22)
        Me._itemPageWidth.Text = "Page Width"
        ' 
        ' _itemTwoPages
        ' 
        Me._itemTwoPages.Image = CType(resources.GetObject("_itemTwoPages.Image"), Image)
        Me._itemTwoPages.Name = "_itemTwoPages"
        Me._itemTwoPages.Size = New Size(135, 22)
        Me._itemTwoPages.Text = "Two Pages"
        ' 
        ' toolStripMenuItem1
        ' 
        Me.toolStripMenuItem1.Name = "toolStripMenuItem1"
        Me.toolStripMenuItem1.Size = New Size(132, 6)
        ' 
        ' _item500
        ' 
        Me._item500.Name = "_item500"
        Me._item500.Size = New Size(135, 22)
        Me._item500.Text = "500%"
        ' 
        ' _item200
        ' 
        Me._item200.Name = "_item200"
        Me._item200.Size = New Size(135, 22)
        Me._item200.Text = "200%"
        ' 
        ' _item150
        ' 
        Me._item150.Name = "_item150"
        Me._item150.Size = New Size(135, 22)
        Me._item150.Text = "150%"
        ' 
        ' _item100
        ' 
        Me._item100.Name = "_item100"
        Me._item100.Size = New Size(135, 22)
        Me._item100.Text = "100%"
        ' 
        ' _item75
        ' 
        Me._item75.Name = "_item75"
        Me._item75.Size = New Size(135, 22)
        Me._item75.Text = "75%"
        ' 
        ' _item50
        ' 
        Me._item50.Name = "_item50"
        Me._item50.Size = New Size(135, 22)
        Me._item50.Text = "50%"
        ' 
        ' _item25
        ' 
        Me._item25.Name = "_item25"
        Me._item25.Size = New Size(135, 22)
        Me._item25.Text = "25%"
        ' 
        ' _item10
        ' 
        Me._item10.Name = "_item10"
        Me._item10.Size = New Size(135, 22)
        Me._item10.Text = "10%"
        ' 
        ' _btnFirst
        ' 
        Me._btnFirst.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me._btnFirst.Image = My.Resources.Resources.GoToFirstRecord
        Me._btnFirst.ImageTransparentColor = Color.Red
        Me._btnFirst.Name = "_btnFirst"
        Me._btnFirst.Size = New Size(23, 22)
        Me._btnFirst.Text = "First Page"
        ' 
        ' _btnPrev
        ' 
        Me._btnPrev.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me._btnPrev.Image = My.Resources.Resources.GoToPreviousRecord
        Me._btnPrev.ImageTransparentColor = Color.Red
        Me._btnPrev.Name = "_btnPrev"
        Me._btnPrev.Size = New Size(23, 22)
        Me._btnPrev.Text = "Previous Page"
        ' 
        ' _txtStartPage
        ' 
        Me._txtStartPage.AutoSize = False
        Me._txtStartPage.Name = "_txtStartPage"
        Me._txtStartPage.Size = New Size(32, 23)
        Me._txtStartPage.TextBoxTextAlign = HorizontalAlignment.Center
        ' 
        ' _lblPageCount
        ' 
        Me._lblPageCount.Name = "_lblPageCount"
        Me._lblPageCount.Size = New Size(10, 22)
        Me._lblPageCount.Text = " "
        ' 
        ' _btnNext
        ' 
        Me._btnNext.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me._btnNext.Image = My.Resources.Resources.GoToNextRecord
        Me._btnNext.ImageTransparentColor = Color.Red
        Me._btnNext.Name = "_btnNext"
        Me._btnNext.Size = New Size(23, 22)
        Me._btnNext.Text = "Next Page"
        ' 
        ' _btnLast
        ' 
        Me._btnLast.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me._btnLast.Image = My.Resources.Resources.GoToLastRecord
        Me._btnLast.ImageTransparentColor = Color.Red
        Me._btnLast.Name = "_btnLast"
        Me._btnLast.Size = New Size(23, 22)
        Me._btnLast.Text = "Last Page"
        ' 
        ' _separator
        ' 
        Me._separator.Name = "_separator"
        Me._separator.Size = New Size(6, 25)
        Me._separator.Visible = False
        ' 
        ' ViewPrinting
        ' 
        Me.AutoScaleDimensions = New SizeF(6.0F, 13.0F)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(425, 273)
        Me.Controls.Add(Me._toolStrip)
        Me.Name = "ViewPrinting"
        Me.Text = "ViewPrinting"
        Me._toolStrip.ResumeLayout(False)
        Me._toolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private WithEvents _toolStrip As ToolStrip
    Private WithEvents _btnPrint As ToolStripButton
    Private WithEvents toolStripSeparator2 As ToolStripSeparator
    Private WithEvents _btnZoom As ToolStripSplitButton
    Private WithEvents _itemActualSize As ToolStripMenuItem
    Private WithEvents _itemFullPage As ToolStripMenuItem
    Private WithEvents _itemPageWidth As ToolStripMenuItem
    Private WithEvents _itemTwoPages As ToolStripMenuItem
    Private WithEvents toolStripMenuItem1 As ToolStripSeparator
    Private WithEvents _item500 As ToolStripMenuItem
    Private WithEvents _item200 As ToolStripMenuItem
    Private WithEvents _item150 As ToolStripMenuItem
    Private WithEvents _item100 As ToolStripMenuItem
    Private WithEvents _item75 As ToolStripMenuItem
    Private WithEvents _item50 As ToolStripMenuItem
    Private WithEvents _item25 As ToolStripMenuItem
    Private WithEvents _item10 As ToolStripMenuItem
    Private WithEvents _btnFirst As ToolStripButton
    Private WithEvents _btnPrev As ToolStripButton
    Private WithEvents _txtStartPage As ToolStripTextBox
    Private WithEvents _lblPageCount As ToolStripLabel
    Private WithEvents _btnNext As ToolStripButton
    Private WithEvents _btnLast As ToolStripButton
    Private WithEvents _separator As ToolStripSeparator
End Class
