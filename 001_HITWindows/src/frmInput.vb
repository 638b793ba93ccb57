' Declares the state of the input form, which implements the data-selection, view and
' all-controls-validating interfaces, and disposes its designer components. The fields hold six
' child input forms, two tab pages, several services and a view and a validating controller, all
' used by other members of this partial class.
Imports HD2 = SellaVia.Measurement
Imports HD3 = SellaVia.Data
Imports HD4 = SellaVia.Windows
Imports HD5 = SellaVia.Common
Imports HD6 = SellaVia.Validating

Imports HI1 = HIT.Views
Imports HI2 = HIT.Contract
Imports HI4 = HIT.Project
Imports HI5 = HIT.Services
Imports HI6 = System.Windows.Forms
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmInput
    Inherits System.Windows.Forms.Form
    Implements SellaVia.Data.IDataSelectedElementHandling, SellaVia.Common.IView, IAllControlsValidating

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

#Region "Member Variablen"
    Private locPosition As HIT.Project.HitPosition

    ''' <summary>
    ''' Each of these six fields holds one child form of its own type and stays Nothing until
    ''' assigned.
    ''' </summary>
    Private wHhitInput As frmHhitInput
    Private wGeoSlab As frmGeoSlabInput
    Private wNoseInput As frmNose
    Private wBearing As frmBearing
    Private wLoads As frmLoads
    Private wPSF As frmPartialSafetyFactors

    Private ViewController As HD5.IViewController

    Private _Calculation As HI2.ICalculation

    ''Base Höhe von panelMaxUtilitzation 
    Private Panel2BaseHeight As Int32


    ''' <summary>
    ''' Win Form wenn der button in der Geometrie gurippe geklickt wurde 
    ''' </summary>
    Private specialElements As frmSpecialElements

    Private mGeometryCase As HD5.IGeometryCaseService

    Private mDesignCode As HD5.IDesignCodeService

    Private mBearingTabPage As HI6.TabPage

    Private mPSFTabPage As HI6.TabPage

    Private mWorkPlaceManage As SellaVia.Common.IWorkPlace

    Private _ValidatingController As HI2.IValidatingController

    Private locAppMeasureUnit As HI4.IHitMeasurementService

    Private m_LanguageService As HI2.ILanguageService

    Private m_plusService As HI2.IPlusService

#End Region

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed objects are released only when disposing is True; a finalizer call leaves
        ' components alone, and it is Nothing when the designer added none.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs in both cases, so the base Form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
