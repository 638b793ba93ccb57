' Chooses one HIT2 element for the current position from the database, then trims its candidates
' to the wished types. CreateElementList reads the position from the view controller and fills the
' inherited moment and shear combination lists. It passes their extremes, with the height in mm,
' into a single database query. A found element is then narrowed in two passes by
' _wishElementHIT2Typs, which holds regular expressions in priority order: first the chosen
' Element, then the whole ElementList.
Imports System.Text.RegularExpressions
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports SellaVia.Services
Imports HIT.Contract
Imports HIT.Data.Graphic.Contracts
Imports HIT.Project

Public Class FemHit2PointSupportElementWishStrategy333
    Inherits FemHit2PointSupportElementWishStratgy


#Region "Constructor"
    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal femBearing As FemBearing, ByVal sync As GeoFEMSynchronization, ByVal wishElementHIT2Typs As List(Of String))
        MyBase.New(serviceContainer, femBearing, sync, wishElementHIT2Typs, Nothing)
    End Sub
#End Region


#Region "private Methoden"
    Protected Overrides Sub CreateElementList()
        Dim viewController = m_serviceContainer.GetService(Of IViewController)()
        _Pos = DirectCast(viewController.Model, HitPosition)

        Dim t_h = (DirectCast(_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry)).hHIT(Linear.mm)

        ' Called before the extremes of _MCombi0 and _VCombi0 are read for the query arguments.
        FillCombiGroupMVList()
        Dim args As HIT2DataArguments =
            New HIT2DataArguments(t_h, 333, _Pos.GeneralStatements.InsulatingWidth, _MCombi0.Max, 0.0, _MCombi0.Min, 0.0, _VCombi0.Max, 0.0, _VCombi0.Min, 0.0, 1.0,
                                  BearingProperties, _Pos.GeneralStatements.MaximumUtilization, Direction, False) With {.WishElementHIT2Typs = _wishElementHIT2Typs}

        Dim data = m_serviceContainer.GetService(Of IHitDataBase)()
        Dim SameHit2 As ISelectableHitElement = data.GetSelectableElement(args)

        ' When no element is found, _ElementList is not assigned here and keeps the value it had
        ' before this call.
        If SameHit2 IsNot Nothing Then
            SameHit2.xEnd = SameHit2.Element.Length
            _ElementList = New List(Of ISelectableHitElement)
            _ElementList.Add(SameHit2)
        End If

        ' Wenn es die perfekte Lösung nicht gibt mus man eine Optimierung versuchen
        If _ElementList IsNot Nothing AndAlso
           _ElementList.OfType(Of ISelectableHitElement(Of IHit2Element)).Any Then

            For Each element In _ElementList
                Dim hit As ISelectableHitElement(Of IHit2Element) = DirectCast(element, ISelectableHitElement(Of IHit2Element))

                hit.SpecialSortOrder = SpecialSortOrder

                Dim minElement As IHit2Element = Nothing
                ' Patterns are tried in list order, so the first pattern with any match decides
                ' Element; e.g. with patterns A then B and candidates matching only B, the first B
                ' match is taken.
                For Each item In _wishElementHIT2Typs
                    Dim wishItem = item
                    minElement = (From it In hit.ElementList Where Regex.Match(it.Type, wishItem).Success).FirstOrDefault

                    If minElement IsNot Nothing Then
                        hit.Element = minElement
                        Exit For
                    End If
                Next
                ' No pattern matched any candidate, so the element is marked for removal by the
                ' filter below.
                If minElement Is Nothing Then
                    hit.Element = Nothing
                End If

            Next

            ' Löscht alle ungültigen Elemente
            _ElementList = (From it In _ElementList Where it.Element IsNot Nothing).ToList()

            ' Each remaining element keeps only candidates matching at least one pattern, grouped
            ' in pattern order; the Contains check stops a candidate matched by two patterns from
            ' being added twice.
            For Each element In _ElementList
                Dim hit As ISelectableHitElement(Of IHit2Element) = DirectCast(element, ISelectableHitElement(Of IHit2Element))
                Dim convenientList As New List(Of IHit2Element)
                For Each item In _wishElementHIT2Typs
                    Dim wishItem = item
                    'wir nehmen alle die was wir wozu auch immer brauchen.
                    convenientList.AddRange((From ite In hit.ElementList Where Regex.Match(ite.Type, wishItem).Success AndAlso Not convenientList.Contains(ite)).ToList())
                Next
                hit.ElementList.Clear()
                hit.ElementList.AddRange(convenientList)
            Next

            ' One element left without candidates discards the whole result, so callers get
            ' Nothing instead of a partial list.
            If (From b In _ElementList Where b.ElementList.Count = 0).Any Then
                _ElementList = Nothing
            End If

        End If
    End Sub
#End Region
End Class
