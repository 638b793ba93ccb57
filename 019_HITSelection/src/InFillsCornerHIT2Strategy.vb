' Supplies a single corner infill element whose requested length is fixed when the strategy is
' built. GetElementList reads the current HitPosition model and builds HIT2FKDataArguments from
' the insulating width, the HIT thickness, that length and the Angel property. It queries the
' IHitDataBase with them and lays the returned elements end to end from position zero.
Imports HIT
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports HIT.Project

Public Class InFillsCornerHIT2Strategy
    Implements ILayingSectionStrategy

    Private m_Pos As HitPosition
    Private m_infillsLength As Double
    Private m_ElementList As List(Of ISelectableHitElement)
    Private m_maxInfillsLength As Integer = 1000 ' Möglicher Größtmöglicher Füllungsbereich in einem Eck 

    Private m_staticForce As IStaticForces
    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(serviceContainer As IServiceProvider, infillsLength As Double)
        ' A null container is rejected here rather than at the first lookup in GetElementList.
        m_serviceContainer = GuardExtensions.ThrowIfNull(Of IServiceProvider)(serviceContainer, "serviceContainer")
        m_infillsLength = infillsLength
    End Sub

    Public Property Direction As String Implements ILayingSectionStrategy.Direction
    Public Property BearingProperties As IBearingProperties Implements ILayingSectionStrategy.BearingProperties


    ''' <summary>
    ''' Exposes the protected StaticForces property through the interface, returning whatever
    ''' m_staticForce holds.
    ''' </summary>
    Private ReadOnly Property StaticForces1 As IStaticForces Implements ILayingSectionStrategy.StaticForces
        Get
            Return StaticForces
        End Get


    End Property

    Protected Property StaticForces As IStaticForces
        Get
            Return m_staticForce
        End Get
        Set(ByVal value As IStaticForces)
            m_staticForce = value
        End Set
    End Property

    Public Property Angel As Degree

    Public Function GetElementList() As System.Collections.Generic.List(Of ISelectableHitElement) Implements ILayingSectionStrategy.GetElementList


        m_ElementList = Nothing

        ' GenerelAbgleich
        Dim viewcontroller As IViewController = ServiceContainerExtensions.GetService(Of IViewController)(m_serviceContainer)
        m_Pos = DirectCast(viewcontroller, IController).Model

        ' 1. Schritt Ermitteln, welche Verlegetechniken benötigt werden Teilstrecken
        Dim thickness As Double = m_Pos.Geometry.GetComponentObject(Of hHitGeometry).hHIT(Linear.mm)
        Dim position As String = String.Empty
        Dim protection As FireProtectionType = m_Pos.GeneralStatements.FireProtection

        Dim slab As Case2SlabGeometrie = m_Pos.Geometry.GetComponent(Of Case2SlabGeometrie)

        Dim nose As NoseGeometry = m_Pos.Geometry.GetComponent(Of NoseGeometry)
        Dim maxLength As Integer

        If Not nose Is Nothing Then maxLength = CInt(nose.nh(Linear.cm))

        Dim dataprovider As IHitDataBase = ServiceContainerExtensions.GetService(Of IHitDataBase)(m_serviceContainer)
        m_ElementList = New List(Of ISelectableHitElement)

        Dim infillsquareLoads As New List(Of Integer)
        ' CInt rounds to the nearest whole number, sending halves to the even neighbour, so a
        ' length of 450.5 is requested as 450 and 451.5 as 452.
        Dim num As Integer = CInt(m_infillsLength)
        infillsquareLoads.Add(num)

        ' When no angle was set, a default Degree is created and kept in the property, so later
        ' calls reuse it.
        If Angel Is Nothing Then
            Angel = MeasurementBase(Of Degree, MeasurementUnit(Of Degree)).Create
        End If

        Dim xStart As Double = 0
        ' Elements are chained so that each starts where the previous one ends; with one element
        ' of length 1200 the result spans 0 to 1200.
        For iloop As Integer = 0 To infillsquareLoads.Count - 1
            Dim args As New HIT2FKDataArguments(m_Pos.GeneralStatements.InsulatingWidth, _
                     thickness, _
                     infillsquareLoads(iloop), _
                     True, _
                     Angel)
            ' The returned element and its Element must be non-null, since its Length is read just
            ' below.
            m_ElementList.Add(dataprovider.GetSelectableElement(args))
            m_ElementList(iloop).xStart = xStart
            xStart += m_ElementList(iloop).Element.Length
            m_ElementList(iloop).xEnd = xStart
        Next
        ' m_ElementList is rebuilt on every call, so a caller holding an earlier list keeps the
        ' old instances.
        Return m_ElementList
    End Function

End Class
