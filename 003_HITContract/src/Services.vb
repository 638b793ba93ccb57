Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports SellaVia.Common

''' <summary>The service container of a runtime, with typed look-up.</summary>
Public Interface IApplicationService
    Inherits SellaVia.Services.IApplicationService

    Overloads Function GetService(Of T As {Class, IService})() As T

End Interface

''' <summary>The user interface language.</summary>
Public Interface ILanguageService
    Inherits IService

    Event CultureChanged As EventHandler

    ''' <summary>Setting it switches the thread cultures, stores the choice and raises CultureChanged.</summary>
    Property Culture As CultureInfo

    Sub ApplyResources(resManager As ComponentResourceManager, parent As Control, culture As CultureInfo, Optional recursive As Boolean = True)

End Interface

''' <summary>The state of the last calculation.</summary>
Public Interface ICalculationStatus
    ReadOnly Property OK As Boolean
    ReadOnly Property IsSystemUnstable As Boolean
    ReadOnly Property HasNoLoadsResulting As Boolean
End Interface

''' <summary>Calculates the current position: FEM model, solution and element selection.</summary>
Public Interface ICalculation
    Inherits IService

    Event Started As EventHandler
    Event Calculated As EventHandler
    Event Cleared As EventHandler
    Event ProgressChanged(sender As Object, e As ProgressChangedEventArgs)

    ReadOnly Property IsBusy As Boolean
    ReadOnly Property Status As ICalculationStatus

    Sub Start()
    Sub Cancel()
    ''' <summary>Drops the results and raises Cleared.</summary>
    Sub Clear()

End Interface

''' <summary>The "Plus version": features switched on when it is unlocked and enabled.</summary>
Public Interface IPlusService
    Inherits IService, INotifyPropertyChanged

    Property Enabled As Boolean
    ReadOnly Property IsUnlock As Boolean
    ReadOnly Property IsAllAvailableDesignCodes As Boolean
    ReadOnly Property XElementsEnabled As Boolean
    ReadOnly Property IsErrorAsWarning As Boolean

    Sub ShowOptionsDialogWindow()

End Interface

''' <summary>The graphic windows the docking layout shows.</summary>
Public Interface IGraphicWindows
    ReadOnly Property GeoWindow As Control
    ReadOnly Property GeoWindow3D As Control
    ReadOnly Property FEMWindow As Control
End Interface

Public Interface IGraphicService
    Inherits IService

    ReadOnly Property GraphicWindows As IGraphicWindows

    ''' <summary>The detail picture (plan and cut) of a joint element in viewport.</summary>
    Function GetElementDetailGrapic(element As IGraphicElement, viewport As SellaVia.ViewGraphic.vp_Viewport) As SellaVia.ViewGraphic.vp_PartPicture

End Interface

Public Interface IDockingService
    Inherits IService

    Function IsPaneVisible(name As String) As Boolean

End Interface

''' <summary>Writes a parts list to a file.</summary>
Public Interface IExporter
    Sub ExportTo(fileName As String)
End Interface

Public Interface IExportService
    Inherits IService

    ''' <summary>The exporter for the given source, or Nothing when there is none.</summary>
    Function GetExporter(source As Object) As IExporter

End Interface

Public Interface IPartCommunityService
    Inherits IService

    Sub Show()

End Interface

''' <summary>The psi values of an element, keyed by position.</summary>
Public Interface IPsiValuesService
    Inherits IService

    Function GetPSIValues(hitElement As IHit2DataElement) As Dictionary(Of Double, Double)
    Function GetPSIValues(hitElement As IHit2Element) As Dictionary(Of Double, Double)

End Interface

''' <summary>A print job of the merged printing.</summary>
Public Interface IPrintingObject
    Event PrintingStarted As EventHandler
    Event PrintingEnded As EventHandler
    Event InformationChanged As NotifyInformationEventHandler

    ReadOnly Property IsPrinting As Boolean
End Interface

''' <summary>Prints several positions in one job.</summary>
Public Interface IMergedPrintingService
    Inherits IService

    Event InformationChanged As NotifyInformationEventHandler
    Event ProgressStart As EventHandler
    Event ProgressChanged As System.ComponentModel.ProgressChangedEventHandler
    Event ProgressEnd As EventHandler

    Sub Show(withPreview As Boolean)
    Sub CancelProgress()

End Interface

Public Interface IMovexService
    Inherits IService

    Function GetXML() As String

End Interface

Public Interface ICustomHit2ElementProviderService
    Inherits IService

    ReadOnly Property CurrentRepository As IRepository(Of IHit2DataElement)

End Interface

''' <summary>A store of items; changes are written by Submit.</summary>
Public Interface IRepository(Of T)
    Inherits IEnumerable(Of T)

    Sub Add(item As T)
    Sub Remove(item As T)
    Sub Update(item As T)
    Sub Submit()

End Interface

''' <summary>The checksum of the resistance table, which the validation and the printouts compare.</summary>
Public Interface ICheckSumProvider

    Event CheckSumChanged As EventHandler

    ReadOnly Property CheckSum As String
    ''' <summary>The checksum stored for a design code.</summary>
    ReadOnly Property CheckSums(designCode As String) As String
    Property DataBase As IHitDataBase
    ''' <summary>Returns once the running calculation has finished (042 waits before comparing).</summary>
    Sub Await()

End Interface

''' <summary>The editable parts list of the current position.</summary>
Public Interface IPartsListManager
    Inherits IService

    ReadOnly Property PartsListy As IPartsListy

    Sub Show()
    Sub Print()

End Interface

''' <summary>Messages between views, such as the highlight of a clicked result row.</summary>
Public Interface IMessageSender
    Inherits IService

    Event Sent(obj As Object, e As MessageEventArgs)

    Sub SendMessage(sender As Object, m As IMessage)

End Interface

Public Interface IMessageSubjectValue
    Inherits IMessage

    ReadOnly Property Subject As String
    ReadOnly Property Value As Object

End Interface

''' <summary>A design code that can be switched on or off.</summary>
Public Interface IDesignCodeEnabled
    Inherits IDesignCode

    ReadOnly Property ContryCode As Integer
    ReadOnly Property ContryID As String
    Property Enabled As Boolean

End Interface
