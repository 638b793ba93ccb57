' Detects position conflicts of transport anchor parts along X and, where the geometry allows,
' along Y of a HitPosition. It checks overlaps with bearing parts, with HT elements and with one
' another, and whether the span between the outer anchors exceeds a base dimension. Each check
' rebuilds one-dimensional intervals in millimetres from the position's part lists. It then
' compares the intervals pairwise and adds a CuttingPoint for each overlap found. The constructor
' fixes the position all checks read; the check methods are independent of each other, and Init
' only fills Geo.
Imports System.Drawing
Imports HIT.Project
Imports SellaVia.Measurement
Imports SellaVia.Log
Imports HIT.Contract
Imports FentaVan.Extensions

''' <summary>
''' Beinhaltet die Methoden zur übergreifenden Prüfung Mauerwerk zu Trag- und Distanzanker
''' </summary>
Public Class TAElementsValidation
    ''' <summary>
    ''' Filled only by Init from the view controller's model; the check methods read geometry
    ''' through m_position instead.
    ''' </summary>
    Private Geo As Geomentry
    Private polygon As PointF()


    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Resolved from the service container; construction fails with an ArgumentException if no
    ''' IHitSelection is registered.
    ''' </summary>
    Protected ReadOnly m_hitSelection As IHitSelection
    Private m_position As HitPosition

    ''' <summary>
    ''' The position itself is not checked here, so a Nothing position only surfaces when a check
    ''' method dereferences m_position.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider, position As HitPosition)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        m_hitSelection = m_serviceContainer.GetService(Of IHitSelection)

        If m_hitSelection Is Nothing Then
            Throw New ArgumentException("HitSelection is null")

        End If

        m_position = position

    End Sub

    Sub Init()
        Dim viewctrl = m_serviceContainer.GetService(Of SellaVia.Common.IViewController)
        If Not viewctrl Is Nothing Then
            ' DirectCast throws InvalidCastException if Model holds another type; a Nothing model
            ' leaves Geo unchanged.
            Dim pos = DirectCast(viewctrl.Model, HitPosition)
            If Not pos Is Nothing Then
                Geo = pos.Geometry
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tritt ein Konflikt der Tragankerelementen zum Lagerbrett auf
    ''' </summary>
    ''' <returns>List(Of CuttingPoint)</returns>
    Function CheckTAElementCutsBearing() As List(Of CuttingPoint)
        ' Bearing parts lie end to end: x0 is the gap after the previous part's end, so part i
        ' spans prev+x0 to prev+x0+l and prev then moves to that end. E.g. x0=50, l=400 followed
        ' by x0=100, l=300 gives 50..450 and 550..850.
        Dim bearing As HitBearingBase = m_position.Bearing.GetComponent(Of HitBearingBase)
        Dim ht = m_position.SpecialElements
        Dim resultList = New List(Of CuttingPoint)
        Dim prev As Double = 0.0
        Dim listBearingArea = New List(Of Area)
        For i = 0 To bearing.XBearingParts.Count - 1
            prev += bearing.XBearingParts(i).x0(Linear.mm)
            listBearingArea.Add(New Area With {
            .StartArea = prev,
            .EndArea = prev + bearing.XBearingParts(i).l(Linear.mm),
            .PartIndex = i
            })
            prev += bearing.XBearingParts(i).l(Linear.mm)
        Next

        prev = 0.0
        Dim listHTArea = New List(Of Area)
        ' Anchor Margin is measured centre to centre: prev first moves to this anchor's start
        ' (centre minus half its width), then advances by the other half so it rests on the
        ' centre. Margins 300 and 500 with width 100 give 250..350 and 750..850.
        For i = 0 To ht.TransportAnchors.XTransportAnchorParts.Count - 1
            Dim width = ht.TransportAnchors.XTransportAnchorParts(i).Width(Linear.mm)
            prev += ht.TransportAnchors.XTransportAnchorParts(i).Margin(Linear.mm) - width / 2
            listHTArea.Add(New Area With {
            .StartArea = prev,
            .EndArea = prev + width,
            .PartIndex = i
            })
            prev += width / 2
        Next

        For i = 0 To listBearingArea.Count - 1
            For k = 0 To listHTArea.Count - 1
                ' Abutting or overlapping by at most 0.1 mm does not count: bearing 0..500 against
                ' anchor 500..600 fails both branches, while anchor 499.5..599.5 passes the first
                ' (599.5 > 1 and 499.6 < 500) and is reported.
                If (listHTArea(k).EndArea > listBearingArea(i).StartArea + 1.0 And listHTArea(k).StartArea + 0.1 < listBearingArea(i).EndArea) _
                    Or (listHTArea(k).StartArea < listBearingArea(i).EndArea - 1.0 And listHTArea(k).EndArea - 0.1 > listBearingArea(i).StartArea) Then

                    ' The anchor's index is stored in HTPart; BearingPart holds the bearing part
                    ' index.
                    resultList.Add(New CuttingPoint With {
                    .Direction = CuttingPoint.EDirection.X,
                    .BearingPart = listBearingArea(i).PartIndex,
                    .HTPart = listHTArea(k).PartIndex
                    })

                End If
            Next
        Next

        '------------------------------------
        'CHECK Y-Richtung
        '------------------------------------
        prev = 0.0
        ' Y intervals are checked only when the bearing also supplies a HitBearingCase3 component;
        ' otherwise only X conflicts are returned.
        Dim bearing3 As HitBearingCase3 = m_position.Bearing.GetComponent(Of HitBearingCase3)
        If bearing3 IsNot Nothing Then
            listBearingArea = New List(Of Area)
            For i = 0 To bearing3.YBearingParts.Count - 1
                prev += bearing3.YBearingParts(i).x0(Linear.mm)
                listBearingArea.Add(New Area With {
                .StartArea = prev,
                .EndArea = prev + bearing3.YBearingParts(i).l(Linear.mm),
                .PartIndex = i
                })
                prev += bearing3.YBearingParts(i).l(Linear.mm)
            Next

            prev = 0.0
            listHTArea = New List(Of Area)
            For i = 0 To ht.TransportAnchors.YTransportAnchorParts.Count - 1
                Dim width = ht.TransportAnchors.YTransportAnchorParts(i).Width(Linear.mm)
                prev += ht.TransportAnchors.YTransportAnchorParts(i).Margin(Linear.mm) - width / 2
                listHTArea.Add(New Area With {
                .StartArea = prev,
                .EndArea = prev + width,
                .PartIndex = i
                })
                prev += width / 2
            Next

            For i = 0 To listBearingArea.Count - 1
                For k = 0 To listHTArea.Count - 1
                    ' Same tolerance rule as the X check, with Y results marked by their
                    ' direction.
                    If (listHTArea(k).EndArea > listBearingArea(i).StartArea + 1 And listHTArea(k).StartArea + 0.1 < listBearingArea(i).EndArea) _
                        Or (listHTArea(k).StartArea < listBearingArea(i).EndArea - 1 And listHTArea(k).EndArea - 0.1 > listBearingArea(i).StartArea) Then

                        resultList.Add(New CuttingPoint With {
                        .Direction = CuttingPoint.EDirection.Y,
                        .BearingPart = listBearingArea(i).PartIndex,
                        .HTPart = listHTArea(k).PartIndex
                        })

                    End If
                Next
            Next

        End If

        Return resultList

    End Function

    ''' <summary>
    ''' Tritt ein Konflikt der Tragankerelementen zum HT-Element auf
    ''' </summary>
    ''' <returns>List(Of CuttingPoint)</returns>
    Function CheckTAElementCutsHTElement() As List(Of CuttingPoint)
        Dim ht = m_position.SpecialElements
        Dim resultList = New List(Of CuttingPoint)
        Dim prev As Double = 0.0
        Dim listHTArea = New List(Of Area)
        For i = 0 To ht.HTElements.XHTElementsParts.Count - 1
            ' HT elements have a fixed width of 100 mm for HP insulation and 150 mm otherwise.
            ' Unlike anchors, their Margin is the gap from the previous element's end. With HP and
            ' margins 200, 50 this gives 200..300 and 350..450.
            Dim htWidth As Double = IIf(m_position.GeneralStatements.InsulatingWidth.Equals(EInsulatingWidth.HP), 100.0, 150.0)
            prev += ht.HTElements.XHTElementsParts(i).Margin(Linear.mm)
            listHTArea.Add(New Area With {
            .StartArea = prev,
            .EndArea = prev + htWidth,
            .PartIndex = i
            })
            prev += htWidth
        Next

        prev = 0.0
        Dim listTAArea = New List(Of Area)
        ' Same centre-to-centre anchor layout as in CheckTAElementCutsBearing.
        For i = 0 To ht.TransportAnchors.XTransportAnchorParts.Count - 1
            Dim width = ht.TransportAnchors.XTransportAnchorParts(i).Width(Linear.mm)
            prev += ht.TransportAnchors.XTransportAnchorParts(i).Margin(Linear.mm) - width / 2
            listTAArea.Add(New Area With {
                .StartArea = prev,
                .EndArea = prev + width,
                .PartIndex = i
                })
            prev += width / 2
        Next

        For i = 0 To listHTArea.Count - 1
            For k = 0 To listTAArea.Count - 1
                ' Same allowance as the bearing check: touching or overlapping by at most 0.1 mm
                ' is not reported.
                If (listTAArea(k).EndArea > listHTArea(i).StartArea + 1.0 And listTAArea(k).StartArea + 0.1 < listHTArea(i).EndArea) _
                    Or (listTAArea(k).StartArea < listHTArea(i).EndArea - 1.0 And listTAArea(k).EndArea - 0.1 > listHTArea(i).StartArea) Then

                    ' HTPart holds the HT element index and TAPart the anchor index.
                    resultList.Add(New CuttingPoint With {
                    .Direction = CuttingPoint.EDirection.X,
                    .HTPart = listHTArea(i).PartIndex,
                    .TAPart = listTAArea(k).PartIndex
                    })

                End If
            Next
        Next

        '------------------------------------
        'CHECK Y-Richtung
        '------------------------------------
        prev = 0.0
        ' Y is only checked for geometry case "Case3"; any other case returns just the X
        ' conflicts.
        If m_position.Geometry.GeometryCase <> "Case3" Then
            Return resultList

        Else
            listHTArea = New List(Of Area)
            For i = 0 To ht.HTElements.YHTElementsParts.Count - 1
                Dim htWidth As Double = IIf(m_position.GeneralStatements.InsulatingWidth.Equals(EInsulatingWidth.HP), 100.0, 150.0)
                prev += ht.HTElements.YHTElementsParts(i).Margin(Linear.mm)
                listHTArea.Add(New Area With {
                .StartArea = prev,
                .EndArea = prev + htWidth,
                .PartIndex = i
                })
                prev += htWidth
            Next

            prev = 0.0
            listTAArea = New List(Of Area)
            For i = 0 To ht.TransportAnchors.YTransportAnchorParts.Count - 1
                Dim width = ht.TransportAnchors.YTransportAnchorParts(i).Width(Linear.mm)
                prev += ht.TransportAnchors.YTransportAnchorParts(i).Margin(Linear.mm) - width / 2
                listTAArea.Add(New Area With {
                    .StartArea = prev,
                    .EndArea = prev + width,
                    .PartIndex = i
                    })
                prev += width / 2
            Next

            For i = 0 To listHTArea.Count - 1
                For k = 0 To listTAArea.Count - 1
                    If (listTAArea(k).EndArea > listHTArea(i).StartArea + 1.0 And listTAArea(k).StartArea + 0.1 < listHTArea(i).EndArea) _
                        Or (listTAArea(k).StartArea < listHTArea(i).EndArea - 1.0 And listTAArea(k).EndArea - 0.1 > listHTArea(i).StartArea) Then

                        ' Y conflicts use the same index fields as the X ones.
                        resultList.Add(New CuttingPoint With {
                        .Direction = CuttingPoint.EDirection.Y,
                        .HTPart = listHTArea(i).PartIndex,
                        .TAPart = listTAArea(k).PartIndex
                        })

                    End If
                Next
            Next

            Return resultList

        End If

    End Function

    ''' <summary>
    ''' Tritt ein Konflikt der Tragankerelementen untereinander auf.
    ''' </summary>
    Function CheckTAElementCutPoints() As List(Of CuttingPoint)
        Dim ht = m_position.SpecialElements
        Dim resultList = New List(Of CuttingPoint)
        Dim prev As Double = 0.0
        Dim listTAArea = New List(Of Area)
        ' Only X anchors are compared with each other; Y anchors are not examined here.
        For i = 0 To ht.TransportAnchors.XTransportAnchorParts.Count - 1
            Dim width = ht.TransportAnchors.XTransportAnchorParts(i).Width(Linear.mm)
            prev += ht.TransportAnchors.XTransportAnchorParts(i).Margin(Linear.mm) - width / 2
            listTAArea.Add(New Area With {
                .StartArea = prev,
                .EndArea = prev + width,
                .PartIndex = i
                })
            prev += width / 2
        Next

        For i = 0 To listTAArea.Count - 1
            ' Starting k at i+1 compares each unordered pair once, so a conflict between two
            ' anchors yields one entry.
            For k = i + 1 To listTAArea.Count - 1
                If k <> i Then
                    ' Unlike the other checks there is no 0.1 mm allowance. Intervals 100..200 and
                    ' 200..300 that just touch are not reported, but 100..200 against 199.5..299.5
                    ' is (299.5 > 101 and 199.5 < 200).
                    If (listTAArea(k).EndArea > listTAArea(i).StartArea + 1.0 And listTAArea(k).StartArea < listTAArea(i).EndArea) _
                        Or (listTAArea(k).StartArea < listTAArea(i).EndArea - 1.0 And listTAArea(k).EndArea > listTAArea(i).StartArea) Then

                        ' The earlier anchor's index goes into BearingPart and the later one's
                        ' into HTPart.
                        resultList.Add(New CuttingPoint With {
                        .Direction = CuttingPoint.EDirection.X,
                        .BearingPart = listTAArea(i).PartIndex,
                        .HTPart = listTAArea(k).PartIndex
                        })

                    End If
                End If
            Next
        Next
        Return resultList

    End Function

    ''' <summary>
    ''' Wird verwendet um die maximale Distanz zu überprüfen
    ''' </summary>
    ''' <returns>DirectionExceeded mit XDirectionExceeded und YDirectionExceeded</returns>
    Public Function CheckOuterTAElementsDifferenceExceeded() As DirectionExceeded

        Dim bearing As HitBearingBase = m_position.Bearing.GetComponent(Of HitBearingBase)
        Dim ht = m_position.SpecialElements

        Dim currentLength As Double = 0.0
        Dim firstLength As Double = 0.0
        Dim xDirectionExceeded, yDirectionExceeded As Boolean
        xDirectionExceeded = False
        yDirectionExceeded = False
        'Grundmass aufgrund Dämmbreite
        Dim basisMass As Double = IIf(m_position.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP, 2200, 2300)
        'Wenn eine oder mehere Sockel ohne Mauerwerk
        If bearing.Piece.Equals(BearingPieceType.Multipiece) And ht.TransportAnchors.XTransportAnchorParts.Count > 1 Then
            ' Because margins are centre to centre, all margins minus the first one give the
            ' distance from the first to the last anchor centre. Margins 200, 1000, 1300 give
            ' 2300, which exceeds the HP limit of 2200 but not 2300, since the test is strict. A
            ' single anchor or a bearing that is not multipiece leaves the flag False.
            firstLength = ht.TransportAnchors.XTransportAnchorParts.First.Margin(Linear.mm)
            For i = 0 To ht.TransportAnchors.XTransportAnchorParts.Count - 1
                currentLength += ht.TransportAnchors.XTransportAnchorParts(i).Margin(Linear.mm)
            Next
            xDirectionExceeded = (currentLength - firstLength) > basisMass
        End If

        '--------------------------------
        'check Length Y-Direction
        '--------------------------------
        currentLength = 0.0
        ' Y uses the same rule and limit; currentLength was reset above and firstLength is
        ' overwritten.
        If bearing.Piece.Equals(BearingPieceType.Multipiece) And ht.TransportAnchors.YTransportAnchorParts.Count > 1 Then
            firstLength = ht.TransportAnchors.YTransportAnchorParts.First.Margin(Linear.mm)
            For i = 0 To ht.TransportAnchors.YTransportAnchorParts.Count - 1
                currentLength += ht.TransportAnchors.YTransportAnchorParts(i).Margin(Linear.mm)
            Next
            yDirectionExceeded = (currentLength - firstLength) > basisMass
        End If

        ' A direction that was not checked reports False.
        Return New DirectionExceeded With {
            .XDirectionExceeded = xDirectionExceeded,
            .YDirectionExceeded = yDirectionExceeded
        }

    End Function

End Class
