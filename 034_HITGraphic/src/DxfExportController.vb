' Exports the current GeoGraphic picture to a DXF file the user picks. It first prepares the
' graphic for printing, with detail graphics made visible and refreshed, and then writes the file
' only if the save dialog is confirmed.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports FentaVan.Extensions

Public NotInheritable Class DxfExportController

#Region "Privat Fields"

    Private ReadOnly m_graphic As HIT.Graphic.GeoGraphic

#End Region 'Privat Fields

#Region "Public Constructors"

    Public Sub New(serviceProvider As IServiceProvider)
        m_graphic = serviceProvider.GetService(Of HIT.Graphic.GeoGraphic)
    End Sub

#End Region 'Public Constructors

#Region "Public Methods"

    Public Sub Export()

        Using sfd As New SaveFileDialog With {
            .Filter = "DXF-Format (*.DXF)|*.DXF",
            .FileName = Regex.Replace("Position.dxf", "[\\/:*?""|<>]", Function(c) "_")
       }
        ' Preparation runs before the dialog is shown, so it also happens when the user cancels.
        m_graphic.InitPrinting(String.Empty)
        m_graphic.VisibilityController.DetailGraphicVisibility = True
        m_graphic.ElementDetails.RefreshGraphic()

        If sfd.ShowDialog() = DialogResult.OK Then
            m_graphic.Picture.DXF(sfd.FileName)
        End If
        End Using

    End Sub

#End Region 'Public Methods

End Class
