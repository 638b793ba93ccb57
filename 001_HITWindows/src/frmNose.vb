' Shows and edits the three nose dimensions nh, nt and nb of the current project's NoseGeometry,
' each in the application's main linear unit. Model property notifications and culture changes
' both look up the geometry component and push it through RefreshAllValues, which keeps it in
' m_NoseData. The first time data arrives, the unit-dependent labels and combo presets are rebuilt
' as well. Edits in the controls are written straight back into m_NoseData.
Imports SellaVia.Windows
Imports HIT.Project
Imports SellaVia
Imports System.ComponentModel
Imports SellaVia.Measurement
Imports HIT.Services
Imports HIT.Contract
Imports SellaVia.Log
Imports SellaVia.Services

''' <summary>摇摆视图</summary>
Public Class frmNose : Inherits frmViewBase : Implements SellaVia.Common.IView

    Private m_NoseData As NoseGeometry      ''摇摆参数数据
    Private m_LanguageService As ILanguageService


    ''' <summary>摇摆视图</summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ViewController.Attach(Me)

        ' Seeds nh presets of 0 to 60 mm in 10 mm steps, converted to the main unit; with
        ' centimetres as the main unit this gives 0 to 6.
        For idx As Integer = 0 To 6
            nhComboBox.Items.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(idx * 10, Linear.mm, locAppMeasureUnit.MainLinearUnit))
        Next

        m_LanguageService = HIT.Services.ApplicationServices.GetInstance().GetService(GetType(ILanguageService))
        If m_LanguageService IsNot Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
    End Sub

    ''' <summary>获取横剖面的面板</summary>
    Public Function GetPanel(Of T)(ByVal CompList As List(Of HIT.Project.IGeoData)) As System.Windows.Forms.Panel
        ' Returns NosePanel as soon as any list entry is of type T; a null or empty list, or no
        ' match, gives Nothing.
        If CompList Is Nothing Then Return Nothing
        For i As Integer = 0 To CompList.Count - 1
            If TypeOf CompList(i) Is T Then
                Return NosePanel
            End If
        Next
        Return Nothing
    End Function

    Public Sub ModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        Try
            Select Case e.PropertyName
                ' Only these property names reload the form; any other change is ignored.
                Case "IModel", "Geomentry.GeometryCase", "GeneralStatements.DesignCode"
                    Dim project As HitPosition = ViewController.Model
                    RefreshAllValues(project.Geometry.GetComponent(Of HIT.Project.NoseGeometry))
            End Select
        Catch ex As Exception
            ' Any failure is swallowed and logged at debug level together with the XML of the
            ' current position's data, so the form stays open.
            Dim eService As IDataElementService = HIT.Services.ApplicationServices.getSingletonService(Of IDataElementService)()
            Dim position As HitPosition = CType(HIT.Services.ApplicationServices.GetInstance().GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController).Model
            LogWriter.Write(ELogType.Debug, ex, eService.Root.GetDataXML(position))
        End Try
    End Sub

    Private Sub RefreshAllValues(data As HIT.Project.NoseGeometry)
        If data Is Nothing Then Exit Sub
        ' True only when the first geometry arrives, so units are refreshed once on initial load
        ' rather than on every reload.
        Dim flushUnits As Boolean = (m_NoseData Is Nothing) And (data IsNot Nothing)
        m_NoseData = data
        nhComboBox.Text = locAppMeasureUnit.ValueToStringWithFormat(m_NoseData.nh(locAppMeasureUnit.MainLinearUnit), EVarNameID.D)
        ntNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_NoseData.nt(locAppMeasureUnit.MainLinearUnit), EVarNameID.T)
        nbNumEdit.Text = locAppMeasureUnit.ValueToStringWithFormat(m_NoseData.nb(locAppMeasureUnit.MainLinearUnit), EVarNameID.B)
        If flushUnits Then RefreshMearsureUnits()
    End Sub

    Protected Overrides Sub RefreshMearsureUnits()
        ' Needs loaded data because the nh text is rewritten from it below.
        If m_NoseData Is Nothing Then Exit Sub
        ' Presets are cleared and rebuilt so that after a unit change they are expressed in the
        ' new unit.
        nhComboBox.Items.Clear()
        For i As Integer = 0 To 6
            nhComboBox.Items.Add(MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(i * 10, Linear.mm, locAppMeasureUnit.MainLinearUnit))
        Next
        nhComboBox.Text = locAppMeasureUnit.ValueToStringWithFormat(m_NoseData.nh(locAppMeasureUnit.MainLinearUnit), EVarNameID.D)

        hNoseLabel.TextMeasure = String.Format("[{0}]", locAppMeasureUnit.MainLinearUnit.Symbol)
        ' Passes both the form's current unit and the application's main unit for the nt and nb
        ' controls.
        ControlRefreshLinealUnit(ntLabel, ntNumEdit, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.T)
        ControlRefreshLinealUnit(nbLabel, nbNumEdit, CurrentMainLinearUnit, locAppMeasureUnit.MainLinearUnit, EVarNameID.B)
    End Sub

    Private Sub nhComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles nhComboBox.SelectedIndexChanged
        ' The entered text is assigned through the unit-indexed property, so the model receives it
        ' together with the main unit.
        m_NoseData.nh(locAppMeasureUnit.MainLinearUnit) = nhComboBox.Text
    End Sub

    ''' <summary>
    ''' Validated is raised only after focus leaves the control and validation succeeds, so partial
    ''' typing is not written.
    ''' </summary>
    Private Sub ntNumEdit_Validated(sender As Object, e As EventArgs) Handles ntNumEdit.Validated
        m_NoseData.nt(locAppMeasureUnit.MainLinearUnit) = ntNumEdit.Text
    End Sub

    Private Sub nbNumEdit_Validated(sender As Object, e As EventArgs) Handles nbNumEdit.Validated
        m_NoseData.nb(locAppMeasureUnit.MainLinearUnit) = nbNumEdit.Text
    End Sub

    Private Sub CultureChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Reapplies this form's localized resources to NosePanel in the new culture, then reloads
        ' the values so they are formatted again.
        Dim compResources As New System.ComponentModel.ComponentResourceManager(Me.GetType())
        m_LanguageService.ApplyResources(compResources, NosePanel, m_LanguageService.Culture, True)

        Dim project As HitPosition = ViewController.Model
        RefreshAllValues(project.Geometry.GetComponent(Of HIT.Project.NoseGeometry))
    End Sub

End Class
