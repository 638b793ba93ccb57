Imports SellaVia.Data

Public Class frmComponent
Implements IDataSelectedElementHandling

    Private WithEvents mData As StructureData

#Region "Construcors"
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Sub New(ByVal Data As StructureData)
        Me.New()
        Me.mData = Data
    End Sub
#End Region

    Public Sub DataSelectedElementChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanged
        ' Übertrage Attribute eines Knoten auf die Formularfelder
        With DirectCast(mData.SelectedElement, StructureComponent)
            ' This raises TextChanged, which writes the same caption straight back to the element.
            txtCaption.Text = .Text
            txtDescription.Text = .Comment
        End With
    End Sub

    ''' <summary>
    ''' Runs before the selection moves, so both fields are written back to the element being left.
    ''' </summary>
    Public Sub DataSelectedElementChanging(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanging
        ' Bereit die Formularfelder für das Übertragen der Attribute in die Selected Node Instanz
        With DirectCast(mData.SelectedElement, StructureComponent)
            .Text = txtCaption.Text
            .Comment = txtDescription.Text
        End With
    End Sub



    ''' <summary>
    ''' The caption reaches the element on every keystroke, the description only on selection
    ''' change.
    ''' </summary>
    Private Sub txtCaption_TextChanged(sender As Object, e As EventArgs) Handles txtCaption.TextChanged
        DirectCast(Me.mData.SelectedElement, StructureComponent).Text = txtCaption.Text
    End Sub
End Class
