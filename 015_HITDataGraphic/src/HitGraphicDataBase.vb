' Maps a type string or an element to a graphic element by asking up to three sources in a fixed
' order. The sources are the HIT2 data element factory, the HT factory created as a field, and an
' Sc factory loaded by reflection in the constructor. The service container arrives later through
' OnContainerLoadFinished and is handed to each graphic element created, so lookups rely on that
' call having happened first.
Imports SellaVia.Services
Imports HIT.Contract
Imports HIT.Contract.Sc
Imports HIT.Data.Graphic.Sc

Public Class HitGraphicDataBase
    Implements IHitGraphicDataBase
    Implements IDelayLoadService

    Private m_serviceProvider As IServiceProvider = Nothing


    Public Sub New()
        Const defaultType = "HIT.Data.Graphic.Sc.ScGraphicElementFactory, HIT.Data.Graphic.Sc"
        ' The Sc factory is resolved by its assembly-qualified name with throwOnError off. If that
        ' assembly cannot be loaded, the field stays Nothing and every Sc branch below is skipped
        ' instead of failing.
        Dim scType As Type = Type.GetType(defaultType, throwOnError:=False)
        If scType IsNot Nothing Then
            _ScGraphicElementFactory = DirectCast(Activator.CreateInstance(scType), IScGraphicElementFactory)
        End If
    End Sub

    Public ReadOnly Property Name As String Implements INamedService.Name
        Get
            ' Reports the runtime type name, so a derived class is named after itself.
            Return Me.[GetType]().Name
        End Get
    End Property

    Private _HtGraphicElementFactory As IGraphicElementFactory(Of IHTElement) = New HtGraphicElementFactory()

    Private ReadOnly Property HtGraphicElementFactory As IGraphicElementFactory(Of IHTElement)
        Get
            Return _HtGraphicElementFactory
        End Get
    End Property

    Private _ScGraphicElementFactory As IScGraphicElementFactory

    Private ReadOnly Property ScGraphicElementFactory As IScGraphicElementFactory
        Get
            Return _ScGraphicElementFactory
        End Get
    End Property

    Public Sub OnContainerLoadFinished(container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        m_serviceProvider = container
    End Sub

    Public Function GetGraphicElement([type] As String) As IGraphicElement Implements IHitGraphicDataBase.GetGraphicElement
        ' The HIT2 data factory is asked first, so a type string known there never reaches the HT
        ' or Sc factory. Nothing is returned when no source recognises the string.
        If m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement([type]) IsNot Nothing Then
            Return New HIT2GraphicElement([type], m_serviceProvider)
        End If

        If HtGraphicElementFactory IsNot Nothing AndAlso HtGraphicElementFactory.IsCorrectTypeString([type]) Then
            Return HtGraphicElementFactory.Create([type], m_serviceProvider)
        End If

        If ScGraphicElementFactory IsNot Nothing AndAlso ScGraphicElementFactory.IsCorrectTypeString([type]) Then
            Return ScGraphicElementFactory.Create([type], m_serviceProvider)
        End If

        Return Nothing
    End Function

    Public Function GetGraphicElement(element As IHitElement) As IGraphicElement Implements IHitGraphicDataBase.GetGraphicElement
        ' Because the checks run in this order, an element that implements more than one of these
        ' interfaces is wrapped as HIT2. The HT factory is not null-checked because it is set at
        ' the field declaration.
        If TypeOf element Is IHit2Element Then
            Return New HIT2GraphicElement(DirectCast(element, IHit2Element), m_serviceProvider)
        End If

        If TypeOf element Is IHTElement Then
            Return HtGraphicElementFactory.Create(DirectCast(element, IHTElement), m_serviceProvider)
        End If

        If ScGraphicElementFactory IsNot Nothing AndAlso TypeOf element Is IScElement Then
            Return ScGraphicElementFactory.Create(DirectCast(element, IScElement), m_serviceProvider)
        End If

        Return Nothing
    End Function
End Class
