''' <summary>
''' A combo-box column of a DataGridView whose items are drawn with an image from ImageList, the
''' image at the same index as the item.
''' </summary>
Public Class ImageComboBoxColumn
    Inherits DataGridViewComboBoxColumn

    Public Sub New()
        CellTemplate = New ImageComboBoxCell()
    End Sub

    Public Property ImageList As ImageList

    Public Overrides Function Clone() As Object
        Dim column As ImageComboBoxColumn = DirectCast(MyBase.Clone(), ImageComboBoxColumn)
        column.ImageList = ImageList
        Return column
    End Function
End Class

''' <summary>
''' The cell of an ImageComboBoxColumn: draws the image of its value's item before the text. Its
''' ImageList is the column's unless one is set on the cell.
''' </summary>
Public Class ImageComboBoxCell
    Inherits DataGridViewComboBoxCell

    Private _imageList As ImageList

    Public Property ImageList As ImageList
        Get
            If _imageList Is Nothing AndAlso TypeOf OwningColumn Is ImageComboBoxColumn Then
                Return DirectCast(OwningColumn, ImageComboBoxColumn).ImageList
            End If
            Return _imageList
        End Get
        Set(value As ImageList)
            _imageList = value
        End Set
    End Property

    Public Overrides Function Clone() As Object
        Dim cell As ImageComboBoxCell = DirectCast(MyBase.Clone(), ImageComboBoxCell)
        cell._imageList = _imageList
        Return cell
    End Function

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Dim images As ImageList = ImageList
        Dim index As Integer = Items.IndexOf(formattedValue)
        If images IsNot Nothing AndAlso index >= 0 AndAlso index < images.Images.Count Then
            Dim img As Image = images.Images(index)
            Dim h As Integer = Math.Min(img.Height, cellBounds.Height - 2)
            graphics.DrawImage(img, New Rectangle(cellBounds.X + 2, cellBounds.Y + (cellBounds.Height - h) \ 2, h, h))
        End If
    End Sub
End Class
