' Opens the parts-list wizard as a modal dialog and, depending on how it was closed, either writes
' the list to an Excel file the user picks or opens a print preview of the parts list. A factory
' creates the manager for the service framework. Print runs the same path as Show, so the user
' chooses the output in the wizard.
Imports System.Windows.Forms
Imports SellaVia.Common
Imports HIT.Contract
Imports HIT.Services

Public Class PartsListManagerFactory
    Implements IServiceFactory

    Public Function CreateService() As IService Implements IServiceFactory.CreateService
        Return New PartsListManager()
    End Function
End Class

Public Class PartsListManager
    Implements IPartsListManager


    Public ReadOnly Property Name As String Implements IService.Name
        Get
            ' Uses the runtime class name, so a subclass would report its own name.
            Return Me.GetType().Name
        End Get
    End Property

    Public Sub Show() Implements IPartsListManager.Show
        Dim frmWizard As New frmPartListWizard()
        If frmWizard.ShowDialog = DialogResult.OK Then
            ' Only ExcelExport leads to the export branch; any other OK result, which the wizard's
            ' Finished handler sets to Print, goes to print preview.
            If frmWizard.Result = EWizardResult.ExcelExport Then
                Dim expSvc As IExportService = HIT.Services.ApplicationServices.getSingletonService(Of IExportService)()
                If expSvc IsNot Nothing Then
                    ' The manager passes itself so the export service can choose an exporter for
                    ' it; a missing service or exporter skips the export without a message.
                    Dim exp As IExporter = expSvc.GetExporter(Me)
                    If exp IsNot Nothing Then
                        Using dlg As New SaveFileDialog
                            ' Builds the filter "Excel file (*.xlsx)|*.xlsx".
                            dlg.Filter = String.Format("Excel file ({0})|{0}", "*.xlsx")

                            If dlg.ShowDialog() = DialogResult.OK Then
                                exp.ExportTo(dlg.FileName)
                            End If
                        End Using
                    End If
                End If
            Else

                Dim printSvc As IPrinting = DirectCast(DirectCast(HIT.Services.ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IPrinting)), IPrinting)
                printSvc.PreView(EPrintSubject.Stückliste)
            End If

        End If
        ' Result is read from the form's controller before this point, so the form must stay alive
        ' until both branches have run.
        frmWizard.Dispose()
    End Sub

    Public Sub Print() Implements IPartsListManager.Print

        Me.Show()
    End Sub

    Public ReadOnly Property PartsListy As IPartsListy Implements IPartsListManager.PartsListy
        Get
            Return HIT.PartsList.PartsListy.GetInstance()
        End Get
    End Property
End Class
