Imports System.ComponentModel.Design
Imports System.Configuration
Imports SellaVia.Common
Imports SellaVia.ViewGraphic
Imports HIT.Contract

''' <summary>
''' The graphic service: each graphic container is a service container under the application's
''' services that makes its controllers, the 2D and the FEM graphic on first request, one of each
''' per container. GraphicWindows shows the windows of the service's own container.
''' </summary>
Public Class GraphicService
    Implements IGraphicService, IGraphicWindows

    Private m_container As IServiceContainer
    Private ReadOnly m_view3D As New Lazy(Of IViewArea)(AddressOf CreateView3D)

    Public ReadOnly Property Name As String Implements IService.Name
        Get
            Return GetType(GraphicService).FullName
        End Get
    End Property

    ''' <summary>A new container whose services ask the application's services for what they need.</summary>
    Public Function GetNewGraphicContainer() As IServiceContainer
        Dim container As New ServiceContainer(HIT.Services.ApplicationServices.getSingletonService(Of IServiceProvider)())
        Dim add = Sub(type As Type, create As Func(Of Object)) container.AddService(type, New ServiceCreatorCallback(Function(c, t) create()))
        add(GetType(Hit2DGraphicController), Function() New Hit2DGraphicController())
        add(GetType(Hit2DMeasurementController), Function() New Hit2DMeasurementController(container))
        add(GetType(HIT2DEditController), Function() New HIT2DEditController(container))
        add(GetType(FemVisibilityController), Function() New FemVisibilityController(container))
        add(GetType(FemMeasurementController), Function() New FemMeasurementController(container))
        add(GetType(FemReactionController), Function() New FemReactionController())
        add(GetType(ColorProxyController), Function() New ColorProxyController())
        add(GetType(GeoGraphic), Function() New GeoGraphic(container))
        add(GetType(FEMGraphic), Function() New FEMGraphic(container))
        add(GetType(DxfExportController), Function() New DxfExportController(container))
        Return container
    End Function

    Public ReadOnly Property GraphicWindows As IGraphicWindows Implements IGraphicService.GraphicWindows
        Get
            Return Me
        End Get
    End Property

    Private ReadOnly Property Container As IServiceContainer
        Get
            If m_container Is Nothing Then m_container = GetNewGraphicContainer()
            Return m_container
        End Get
    End Property

    Private ReadOnly Property GeoWindow As Control Implements IGraphicWindows.GeoWindow
        Get
            Return CType(Container.GetService(GetType(GeoGraphic)), GeoGraphic).GraphicWindow
        End Get
    End Property

    ''' <summary>The 3D model view: the window of the view area created by CreateView3D.</summary>
    Private ReadOnly Property GeoWindow3D As Control Implements IGraphicWindows.GeoWindow3D
        Get
            Return m_view3D.Value?.MainControl
        End Get
    End Property

    ''' <summary>
    ''' The IViewArea named by the View3DFactory.Assembly and View3DFactory.Class app settings (037's
    ''' View3DFactory), as 001's ViewArea creates its view area; Nothing when that fails (as under Mono).
    ''' </summary>
    Private Shared Function CreateView3D() As IViewArea
        Try
            Return CType(Activator.CreateInstance(ConfigurationManager.AppSettings("View3DFactory.Assembly"),
                         ConfigurationManager.AppSettings("View3DFactory.Class")).Unwrap(), IViewArea)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private ReadOnly Property FEMWindow As Control Implements IGraphicWindows.FEMWindow
        Get
            Return CType(Container.GetService(GetType(FEMGraphic)), FEMGraphic).GraphicWindow
        End Get
    End Property

    ''' <summary>The plan and cut of a joint element, drawn into viewport.</summary>
    Public Function GetElementDetailGrapic(element As IGraphicElement, viewport As vp_Viewport) As vp_PartPicture Implements IGraphicService.GetElementDetailGrapic
        Return New DetailGraphicElement(Container, element, viewport)
    End Function
End Class
