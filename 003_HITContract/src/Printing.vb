Imports System.Drawing
Imports System.Drawing.Printing
Imports SellaVia.Common

''' <summary>The graphics a result printout contains, as flags.</summary>
<Flags>
Public Enum GraficParts
    Cuts = 1
    Loads = 2
    Bearings = 4
    System = 8
    CuttingForce = 16
    AllBuildings = Cuts Or Loads Or Bearings Or System
    All = AllBuildings Or CuttingForce
End Enum

Namespace Print

    ''' <summary>042's names for the GraficParts flags it prints.</summary>
    <Flags>
    Public Enum PrintGraphics
        Elements_Load = GraficParts.Loads
        Elements_ReactionForce = GraficParts.Bearings
        Elements_Fem = GraficParts.CuttingForce
        Elements_Syst = GraficParts.System
    End Enum

End Namespace

Public Interface IPrintSideNotation
    Property Enabled As Boolean
    Property SidePreFix As String
    Property SideStartNumber As Integer
    Property SideSuffix As String
End Interface

Public Interface IPrintOption
    Property OptimizedForFax As Boolean
    Property ColorBlackWhite As Boolean
    Property Address As String
    ReadOnly Property PrintSideNotation As IPrintSideNotation
End Interface

Public Interface IResultPrintOption
    Inherits IPrintOption

    Property Input As Boolean
    Property CalculationResults As Boolean
    Property BuildingPhysics As Boolean
    Property Graphic As GraficParts
    ''' <summary>Set while the long (full) printout is rendered.</summary>
    Property LongPrinting As Boolean

    ''' <summary>Takes over the options of values.</summary>
    Sub AdjustValues(values As IResultPrintOption)

End Interface

Public Interface IFemPrintOption
    Inherits IPrintOption

    Property LineLoads As Boolean
    Property PointLoads As Boolean
    Property Moments As Boolean
    Property ShearForces As Boolean
    Property LoadCases As Boolean
    Property LoadCaseCombinations As Boolean
    Property ExtremeValues As Boolean

    Sub AdjustValues(values As IFemPrintOption)

End Interface

Public Interface IGeneralStatements
    ReadOnly Property DesignCode As String
End Interface

''' <summary>A position of the project as the printing sees it.</summary>
Public Interface IPosition
    ReadOnly Property GeneralStatements As IGeneralStatements
    ReadOnly Property Name As String
    Function Clone() As IPosition
End Interface

''' <summary>Prints one subject of a position.</summary>
Public Interface IPrintingItem
    Property ResultPrintOptions As IResultPrintOption

    Sub Print(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider)
    Sub Preview(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider)
    Function PrintEMF(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider) As IList(Of Image)
    Sub ShowPageSettingDialog()

End Interface

''' <summary>The printing of the current position.</summary>
Public Interface IPrinting
    Inherits IService

    Event RefreshPreviewStarted As EventHandler
    Event RefreshPreviewDone As EventHandler

    ReadOnly Property Options As IPrintOption
    ReadOnly Property PrintingItem As IPrintingItem
    ReadOnly Property ResultPrintImages As IList(Of Image)

    Sub Print(subject As EPrintSubject)
    Sub Print(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider)
    Sub PreView(subject As EPrintSubject)
    Sub PreView(subject As EPrintSubject, position As IPosition, serviceContainer As IServiceProvider)
    Sub PrintEmf(subject As EPrintSubject)
    ''' <summary>Writes the subject's pages as EMF files named prefix + page number into path.</summary>
    Sub PrintEmf(subject As EPrintSubject, path As String, prefix As String)
    Sub PrintJpg(subject As EPrintSubject)
    Sub PrintGif(subject As EPrintSubject)
    Sub PrintImage(subject As EPrintSubject, path As String)
    Sub PageSettings()
    Sub PrintImagesRefresh()
    Sub executeShortPrinting()
    Sub executeLongPrinting()

End Interface

''' <summary>A position's printout as one part of a merged print job.</summary>
Public Interface IMergedPrintingItem
    Sub Init(position As IPosition, subject As EPrintSubject, options As IPrintOption, pageFrame As SellaVia.PageFrame)
    Sub Print(sender As Object, e As PrintPageEventArgs)
End Interface

''' <summary>The parts list of the current project.</summary>
Public Interface IPartsListy
    ReadOnly Property PartsListSinglePositionsList As List(Of IPartsListSinglePositions)
    ReadOnly Property PartsListSumOfPositionsList As List(Of IPartsListSumOfPositions)
    ReadOnly Property TotalNumberOfBalconies As Integer
End Interface

''' <summary>One row of the parts list per position.</summary>
Public Interface IPartsListSinglePositions
    ReadOnly Property No As Integer
    ReadOnly Property Position As String
    ReadOnly Property Description As String
    ReadOnly Property StockNo As String
    ReadOnly Property NumberOfBalconies As Integer
    ReadOnly Property NumberOfPosition As Integer
End Interface

''' <summary>One row of the parts list summed over all positions.</summary>
Public Interface IPartsListSumOfPositions
    ReadOnly Property No As Integer
    ReadOnly Property Description As String
    ReadOnly Property StockNo As String
    ReadOnly Property QuantitySum As Integer
End Interface

''' <summary>The printing service as one part of a merged print job.</summary>
Public Interface IDSIPrintingService
    Inherits IMergedPrintingItem
End Interface
