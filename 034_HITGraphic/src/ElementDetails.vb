' Lays out one ElementDetailItem per entry in the hit selection's position element list, side by
' side, and rebuilds them whenever the calculation service reports a result or the selection
' reports a changed element. A cleared calculation empties the picture. Both services are read
' from the injected provider; if one is absent, its events are simply not handled. Init fetches
' the services again and subscribes with remove-then-add so that handlers do not stack, and
' FreeObject detaches them. The file also holds two marking variants that draw a leader line from
' a reference point to the marking.
Option Strict Off

Imports System.ComponentModel
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports FentaVan.Extensions
Imports SellaVia.Core

Public Class ElementDetails
    Inherits vp_PartPicture
    Implements INotifyPropertyChanged

#Region "Fields"
    Private _Calculation As ICalculation = Nothing
    Protected locHitSelection As IHitSelection = Nothing
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private ReadOnly m_serviceContainer As IServiceProvider
#End Region

#Region "Constructor"
    Public Sub New(ByVal serviceContainer As IServiceProvider)
        ' The provider is kept, because Init and every ElementDetailItem created later resolve
        ' their services from it.
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        _Calculation = m_serviceContainer.GetService(Of ICalculation)
        If _Calculation IsNot Nothing Then
            AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If

        locHitSelection = m_serviceContainer.GetService(Of IHitSelection)
        If locHitSelection IsNot Nothing Then
            AddHandler locHitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If
    End Sub

    ''' <summary>
    ''' RemoveHandler has no effect when the handler is not attached, so removing before adding
    ''' leaves exactly one subscription however often Init runs.
    ''' </summary>
    Public Sub Init()
        _Calculation = m_serviceContainer.GetService(Of ICalculation)
        If _Calculation IsNot Nothing Then
            RemoveHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            RemoveHandler _Calculation.Calculated, AddressOf Calculation_Calculated
            AddHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            AddHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If

        locHitSelection = m_serviceContainer.GetService(Of IHitSelection)
        If locHitSelection IsNot Nothing Then
            RemoveHandler locHitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
            AddHandler locHitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If
    End Sub

#End Region

#Region "Methoden"
    ''' <summary>
    ''' Listeners are told about the cleared content only while the picture is visible.
    ''' </summary>
    Private Sub Calculation_Cleared(ByVal sender As Object, ByVal e As EventArgs)
        Clear()
        If Visible Then
            OnPropertyChanged("Clear")
        End If
    End Sub

    Private Sub Calculation_Calculated(ByVal sender As Object, ByVal e As EventArgs)
        RefreshGraphic()
    End Sub

    Private Sub HitSelection_ElementChanged(ByVal sender As Object, ByVal e As ElementChangedEventArg)
        RefreshGraphic()
    End Sub

#End Region

#Region "Edit"

    ''' <summary>
    ''' Clear runs first so that repeated refreshes do not pile up items. PropertyChanged is raised
    ''' even without a selection, so listeners still repaint the emptied picture.
    ''' </summary>
    Public Overridable Sub RefreshGraphic()
        Clear()
        Dim locInfoInterval As Double = 0.5
        Dim locPosX As Double = 0
        If locHitSelection Is Nothing Then
            OnPropertyChanged("RefreshGraphic")
            Return
        End If
        For i As Integer = 0 To (locHitSelection.PosElementList.Count - 1)
            Dim row As IHitSumElements = locHitSelection.PosElementList(i)
            ' Each item is added before SetValues, so it already belongs to this picture when it
            ' builds its content.
            Dim locElementDetailItem As New ElementDetailItem(m_serviceContainer)
            Add(locElementDetailItem)
            locElementDetailItem.SetValues(locPosX, 0, row)
            ' Bounds are read after SetValues so the width reflects the built content. For widths
            ' 2 and 3, items sit at x 0 and 2.5, and the next would sit at 6.0.
            locPosX += (locElementDetailItem.Bounds.Width + locInfoInterval)
        Next
        OnPropertyChanged("RefreshGraphic")
    End Sub

    ''' <summary>
    ''' The names passed here ("Clear", "RefreshGraphic") signal what kind of change happened rather
    ''' than naming a property.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

    ''' <summary>
    ''' Detaching stops the services from holding a reference to this freed picture and from calling
    ''' back into it.
    ''' </summary>
    Public Overrides Sub FreeObject()
        MyBase.FreeObject()

        If _Calculation IsNot Nothing Then
            RemoveHandler _Calculation.Cleared, AddressOf Calculation_Cleared
            RemoveHandler _Calculation.Calculated, AddressOf Calculation_Calculated
        End If

        If locHitSelection IsNot Nothing Then
            RemoveHandler locHitSelection.ElementChanged, AddressOf HitSelection_ElementChanged
        End If
    End Sub
#End Region

End Class

Public Class PositionMarkingWithReference
    Inherits PositionMarking

    ''' <summary>
    ''' The circle is centred on the picture origin, and Move places that centre exactly on
    ''' insertPoint, unlike the base class, which shifts by the radius. SetValues reads
    ''' Viewport.Font, so Viewport must already be set; the parameterless constructor does not set
    ''' it.
    ''' </summary>
    Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal referencePoint As vp_Point, posNumber As String, posMarking As String)
        Dim locCircle = New vp_Circle
        Add(locCircle)
        locCircle.SetValue(0, 0, radius)
        locCircle.FillColor = Color.White
        locCircle.LineColor = Color.Black
        Dim locNumberText = New vp_Text
        Add(locNumberText)
        locNumberText.SetValue(0, 0, posNumber, Viewport.Font)
        locNumberText.HorizontalAlignment = StringAlignment.Center
        locNumberText.VerticalAlignment = StringAlignment.Center

        Move(insertPoint.X, insertPoint.Y)

        ' The line is added after Move, so its absolute coordinates are not shifted. For
        ' insertPoint (0,0), referencePoint (1,0) and radius 0.075, it runs from (1,0) to
        ' (0.075,0) on the circle edge.
        Dim locReferenceLine = New vp_Line
        Add(locReferenceLine)
        Dim locStartPoint = Geo.GetPointOnLineWithDistance(insertPoint, referencePoint, radius)
        locReferenceLine.SetValue(referencePoint, locStartPoint)
    End Sub

    Public Sub New()

    End Sub
    Public Sub New(ownerViewport As vp_Viewport)
        Me.Viewport = ownerViewport
    End Sub
End Class
Public Class LayingSectionMarkingWithReference
    Inherits LayingSectionMarking

    Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal referencePoint As vp_Point, posNumber As String, posMarking As String)
        Dim locRectangle = New vp_Rectangle
        Add(locRectangle)
        locRectangle.SetValue(-width / 2, -height / 2, width / 2, height / 2)


        locRectangle.FillColor = Color.White
        locRectangle.LineColor = Color.Black
        Dim locNumberText = New vp_Text
        Add(locNumberText)
        locNumberText.SetValue(0, 0, posNumber, Viewport.Font)
        locNumberText.HorizontalAlignment = StringAlignment.Center
        locNumberText.VerticalAlignment = StringAlignment.Center

        Move(insertPoint.X, insertPoint.Y)

        Dim locReferenceLine = New vp_Line
        Add(locReferenceLine)
        ' The line stops half the box diagonal away from insertPoint. With the default 0.1 by 0.1
        ' box that is about 0.0707, which meets the box edge only when the reference lies
        ' diagonally.
        Dim locStartPoint = Geo.GetPointOnLineWithDistance(insertPoint, referencePoint, Math.Sqrt(height / 2 * (height / 2) + width / 2 * (width / 2)))
        locReferenceLine.SetValue(referencePoint, locStartPoint)
    End Sub
    Public Sub New()

    End Sub
    Public Sub New(ownerViewport As vp_Viewport)
        Me.Viewport = ownerViewport
    End Sub
End Class
