' Edits the header fields of the shared project: three description lines BP(0..2), two designer
' lines Adr(0..1) and the project number PrNr. Fields are loaded into the text boxes when the
' selected element changes and written back both on every keystroke and when the selection is
' about to change. The form also re-applies its localized resources when the language service
' reports a culture change.
Imports HIT.Project
Imports SellaVia.Data
Imports HIT.Contract
Public Class frmProject
    Implements IDataSelectedElementHandling
#Region "Own Private"
    Private WithEvents mData As StructureData
    Private m_LanguageService As ILanguageService
#End Region

    Sub New()
        InitializeComponent()
        ' The language service may be absent; the handler is attached only when it exists, and
        ' Disposed removes the same handler.
        m_LanguageService = HIT.Services.ApplicationServices.getSingletonService(Of ILanguageService)
        If m_LanguageService IsNot Nothing Then AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
    End Sub

    Private Sub frmProject_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If m_LanguageService IsNot Nothing Then RemoveHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
    End Sub

    ''' <summary>
    ''' Me.New runs designer initialization and the culture hookup before the data is stored.
    ''' </summary>
    Sub New(Data As StructureData)
        Me.New()
        mData = Data
    End Sub

    ''' <summary>
    ''' Each Text assignment raises TextChanged, whose handler writes that same value straight back
    ''' into mData.Project.
    ''' </summary>
    Public Sub DataSelectedElementChanged(sender As Object, e As EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanged
        With mData.Project
            Project_1.Text = .BP(0)
            Project_2.Text = .BP(1)
            Project_3.Text = .BP(2)
            Designer_1.Text = .Adr(0)
            Designer_2.Text = .Adr(1)
            Project_Num.Text = .PrNr
        End With
    End Sub

    ''' <summary>
    ''' Copies the opposite way; because TextChanged already keeps the model current, this repeats
    ''' values the model should already hold.
    ''' </summary>
    Public Sub DataSelectedElementChanging(sender As Object, e As EventArgs) Implements IDataSelectedElementHandling.DataSelectedElementChanging
        With mData.Project
            .BP(0) = Project_1.Text
            .BP(1) = Project_2.Text
            .BP(2) = Project_3.Text
            .Adr(0) = Designer_1.Text
            .Adr(1) = Designer_2.Text
            .PrNr = Project_Num.Text
        End With
    End Sub


    ''' <summary>
    ''' One handler serves all six boxes; the sender's identity picks which project slot gets the
    ''' text.
    ''' </summary>
    Private Sub Project_1_TextChanged(sender As Object, e As EventArgs) Handles Project_1.TextChanged, _
                                                                                Project_2.TextChanged, _
                                                                                Project_3.TextChanged, _
                                                                                Designer_2.TextChanged, _
                                                                                Designer_1.TextChanged, _
                                                                                Project_Num.TextChanged

        If (sender Is Project_1) Then
            mData.Project.BP(0) = Project_1.Text
        ElseIf (sender Is Project_2) Then
            mData.Project.BP(1) = Project_2.Text
        ElseIf (sender Is Project_3) Then
            mData.Project.BP(2) = Project_3.Text
        ElseIf (sender Is Designer_1) Then
            mData.Project.Adr(0) = Designer_1.Text
        ElseIf (sender Is Designer_2) Then
            mData.Project.Adr(1) = Designer_2.Text
        ElseIf (sender Is Project_Num) Then
            mData.Project.PrNr = Project_Num.Text
        End If
    End Sub

#Region "Interface"
    ''' <summary>
    ''' The resource manager is keyed on the runtime type, so controls are refreshed from this
    ''' form's resources for the new culture.
    ''' </summary>
    Private Sub CultureChanged(sender As Object, e As EventArgs)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(Me.GetType())
        m_LanguageService.ApplyResources(resources, Me, m_LanguageService.Culture, True)

    End Sub
#End Region
End Class
