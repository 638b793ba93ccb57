' Re-localizes the bearing view when the culture changes and chooses a default support type from
' the project model. The culture handler reapplies form resources, renames the piece-type combo
' entries by position, then refreshes the shown values and measure units. The default helper reads
' the design code and geometry case from the view controller's model.
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Data
Imports Citrix_TerminalServer_Config
Imports HIT.Services
Imports SellaVia.Measurement
Imports SellaVia.Validating
Imports SellaVia.Windows

Partial Public Class frmBearing
    Inherits HIT.Windows.frmViewBase
    Implements IView


    Private Sub CultureChanged(sender As Object, e As EventArgs)
        Dim resources As System.ComponentModel.ComponentResourceManager
        resources = New System.ComponentModel.ComponentResourceManager(Me.GetType())
        m_LanguageService.ApplyResources(resources, BearingTabPage, m_LanguageService.Culture, True)
        m_LanguageService.ApplyResources(resources, Me, m_LanguageService.Culture, True)

        ' Entries are matched by index, so the continuous entry must come first and the divided
        ' entry second; any later entries keep their text.
        For Each item As System.Windows.Forms.ImageComboItem In BearingPieceTypeComboBox.Items
            Select Case BearingPieceTypeComboBox.Items.IndexOf(item)
                Case 0
                    item.Text = My.Resources.InputResources.Continuous
                Case 1
                    item.Text = My.Resources.InputResources.DevidedInManyParts
            End Select
        Next

        ' Values and units are refreshed only after the resources are applied, so they show in the
        ' new culture.
        RefreshAllValues(m_BearingData, False)
        RefreshMearsureUnits()
    End Sub

    Private Function GetDefaultSupportType() As SupportType
        Dim hp As HitPosition = ViewController.Model
        ' Only design code "NL HIT2" with geometry case 3, 4 or 6 gives Hinged; every other code
        ' or case falls back to Fixed.
        If (hp.GeneralStatements.DesignCode = "NL HIT2" AndAlso
            ((hp.Geometry.GeometryCase = "Case3" Or
              hp.Geometry.GeometryCase = "Case4" Or
              hp.Geometry.GeometryCase = "Case6"))) Then
            Return SupportType.Hinged
        Else
            Return SupportType.Fixed
        End If

    End Function
End Class
