Imports System.Drawing
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Checks the selected laying tracks pairwise for crossing elements. Check returns False when
''' the element database service is missing or when building layers for a crossing fails.
''' </summary>
Public Class ElementLapping
    Implements IElementLapping

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ElementLapping" /> class.
    ''' </summary>
    ''' <param name="serviceContainer">The service container.</param>
    Public Sub New(serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

    ''' <summary>
    ''' Selektierte Verlegebahnen.
    ''' </summary>
    Private _LayingSelectionList As List(Of ILayingSection)

    ''' <summary>
    ''' The influence length
    ''' </summary>
    Private _influenceLength As Single = 750

    ''' <summary>
    ''' ElementDatenbank 
    ''' </summary>
    Private _dataBase As HIT.Contract.IHitDataBase

    ''' <summary>
    ''' The basic layer
    ''' </summary>
    Private _BasicLayer As Int32

    ''' <summary>
    ''' The m service container
    ''' </summary>
    Private ReadOnly m_serviceContainer As IServiceProvider

    ''' <summary>
    ''' Check die selektierten Verlegebahnen untereinander ab,
    ''' ob sie sich überlappen
    ''' </summary>
    ''' <param name="layingSelectionList">The laying selection list.</param>
    Public Function Check(layingSelectionList As List(Of ILayingSection)) As Boolean Implements IElementLapping.Check

        '' Datenbank laden
        _dataBase = m_serviceContainer.GetService(Of IHitDataBase)()

        '' wenn Datenbank nicht geladen -> NOT OK!
        If _dataBase Is Nothing Then Return False

        '' service für die position laden um auf BasicLayer zuzugreifen
        Dim pos = DirectCast(m_serviceContainer.GetService(Of IViewController).Model, HitPosition)

        ' The slab geometry supplies nomC for _BasicLayer below. CInt rounds, so nomC 5.6 cm
        ' gives 6 - 3 = 3.
        Dim geo As CaseSlabGeomerie = pos.Geometry.GetComponent(Of CaseSlabGeomerie)()
        '''init von _BasicLayer = 3cm überdeckung
        _BasicLayer = CInt(geo.nomC(Linear.cm)) - 3

        '''Überprüfen ob Lager vorhanden ist um Fall 5 Bauteil Unterteilung vor zunehmen
        If (pos.Geometry.GeometryCase = "Case5") Then
            ' DirectCast throws InvalidCastException if the Case5 bearing component is not a
            ' HitBearingCase5.
            Dim bearingCase5 As HitBearingCase5 = DirectCast(pos.Bearing.GetComponent(Of HitBearingBase)(), HitBearingCase5)
            ' For the left piece of a Case5 split, the overlap check is skipped and the result
            ' is True.
            If bearingCase5.Piece = BearingPieceType.Multipiece Then
                Return True
            End If
        End If

        ' The list is kept in a field for Overlap. A Nothing list makes the check pass.
        _LayingSelectionList = layingSelectionList
        Return Overlap()

    End Function

#Region "Berechnen ob Elemente von Hand übereinander gelegt werden müssen"


    ''' <summary>
    ''' Funktion die überprüft ob sich die Verlegebahnen überlappen
    ''' </summary>
    Private Function Overlap() As Boolean

        ' An empty list yields True. Each unordered pair is visited once, because the inner
        ' index starts after the outer one.
        If _LayingSelectionList IsNot Nothing Then
            For LayIndex1 = 0 To _LayingSelectionList.Count - 1
                For LayIndex2 = LayIndex1 + 1 To _LayingSelectionList.Count - 1
                    ' Pairs with a Nothing track are skipped, not rejected.
                    If _LayingSelectionList(LayIndex1) IsNot Nothing And _LayingSelectionList(LayIndex2) IsNot Nothing Then
                        ' Winkel zwischen den Verlegebahnen
                        Dim Angle As Double = AngleBetweenTwoLines_DEG(_LayingSelectionList (LayIndex1).StartPoint.X, _
                            _LayingSelectionList(LayIndex1).StartPoint.Y, _LayingSelectionList(LayIndex1).EndPoint.X, _
                            _LayingSelectionList(LayIndex1).EndPoint.Y, _LayingSelectionList(LayIndex2).StartPoint.X, _
                             _LayingSelectionList(LayIndex2).StartPoint.Y, _LayingSelectionList(LayIndex2).EndPoint.X, _
                            _LayingSelectionList(LayIndex2).EndPoint.Y)
                        ' minimaler Abstand des Bauteilpunkts zur anderen Verlegbahn
                        Dim minDistancePoint1 As Double = MinDistancePointfromLine(_LayingSelectionList (LayIndex2).StartPoint, _LayingSelectionList(LayIndex1).StartPoint, _LayingSelectionList (LayIndex1).EndPoint)
                        ' Both distances are measured from the ends of track 2 to track 1.
                        Dim minDistancePoint2 As Double = MinDistancePointfromLine(_LayingSelectionList (LayIndex2).EndPoint, _LayingSelectionList(LayIndex1).StartPoint, _LayingSelectionList (LayIndex1).EndPoint)

                        ' And binds tighter than Or here. A pair is skipped only if it is near
                        ' parallel and both ends of track 2 lie within 0.1 of track 1. Tracks
                        ' more than 1 degree off parallel are always tested.
                        If Angle > 1 And Angle < 179 Or _
                            (minDistancePoint1 > 0.1 Or minDistancePoint2 > 0.1) Then
                            ''' nur wenn die Elemente zusammen passen findet in der Funktion dasn Lagen Aufbau statt.
                            If Not LayCreator(_LayingSelectionList (LayIndex1), _LayingSelectionList (LayIndex2)) Then Return False
                        End If
                    End If
                Next
            Next
        End If
        ' Reached when no tested pair failed.
        Return True

    End Function


    ''' <summary>
    ''' Funktion für jedes selektierte Bauteil 2 Punkte auf beiden Seiten. längs und quer zur Verlegbahnrichtung.
    ''' </summary>
    ''' <param name="layingSection1">The laying section1.</param>
    ''' <param name="layingSection2">The laying section2.</param>
    Private Function LayCreator(layingSection1 As ILayingSection, layingSection2 As ILayingSection) As Boolean

        '' loop über alle bauteile der verlegbahn
        For loopLay1Elements = 0 To layingSection1.ElementList.Count - 1

            ''element für den layingSection1 berechnen
            Dim ALPHA1 As Double = Math.Atan2(layingSection1.EndPoint.Y - layingSection1.StartPoint.Y, _
                 layingSection1.EndPoint.X - layingSection1.StartPoint.X)
            ' ALPHA1 is the track direction in radians from Atan2, in the range -π to π. Each
            ' element rectangle is built along the track and then turned by it.
            Dim ptsCutLining1() As PointF = CreatePointsOfInfluence(layingSection1.ElementList(loopLay1Elements), _
                                                           ALPHA1, layingSection1.StartPoint)

            ''loop über alle bauteile der verlegbahn
            For loopLay2Elements = 0 To layingSection2.ElementList.Count - 1

                ' checkLoop stops the edge search after the first crossing, so LayIncrease
                ' runs at most once per element pair.
                Dim checkLoop As Boolean = False

                ''element für den layingSection2 berechnen
                Dim ALPHA2 As Double = Math.Atan2(layingSection2.EndPoint.Y - layingSection2.StartPoint.Y, _
                     layingSection2.EndPoint.X - layingSection2.StartPoint.X)
                Dim ptsCutLining2() As PointF = CreatePointsOfInfluence(layingSection2.ElementList(loopLay2Elements), _
                                                               ALPHA2, layingSection2.StartPoint)


                ' Edge iBE runs from corner iBE to corner kk. Wrapping kk to 0 closes the
                ' rectangle with edge 3 to 0.
                For iBE As Int32 = 0 To 3
                    Dim kk As Int32 = iBE + 1
                    If kk > 3 Then kk = 0

                    For iAE = 0 To 3
                        Dim ll As Int32 = iAE + 1
                        If ll > 3 Then ll = 0
                        ''This is needed because the Rectangles overlap in the corners and this causes a false CuttingPoint
                        ''This can potentially cause wrong Values to be passed
                        Dim p = CutLines(ptsCutLining1(iBE).X, ptsCutLining1(iBE).Y, ptsCutLining1(kk).X, ptsCutLining1(kk).Y,
                                         ptsCutLining2(iAE).X, ptsCutLining2(iAE).Y, ptsCutLining2(ll).X, ptsCutLining2(ll).Y,
                                         True, True)
                        ' Any intersection between an edge of one rectangle and an edge of the
                        ' other counts as a crossing.
                        If p IsNot Nothing Then
                            '' bedinung wenn zwei bauteile überkreuzen
                            ''hier muss weiter verarbeitet werden in die Lagen
                            checkLoop = True
                            If LayIncrease(layingSection1, loopLay1Elements, ALPHA1, layingSection2, loopLay2Elements, ALPHA2) Then
                                Exit For
                            Else
                                ' A failed layer build ends the whole check with False.
                                Return False
                            End If
                        End If
                    Next

                    If checkLoop Then Exit For

                Next

            Next

        Next


        Return True

    End Function

    ''' <summary>
    ''' Function Für die Berechnung der Punkte zur Berechnung der Einflusszone.
    ''' </summary>
    ''' <param name="elem">The elem.</param>
    ''' <param name="alfa">The alfa.</param>
    ''' <param name="layingSectionStartPoint">The startpoint of the layingsection. </param>
    ''' <returns>Points(import for the cuttinglining)</returns>
    Private Function CreatePointsOfInfluence(elem As Contract.ISelectableHitElement, alfa As Double,layingSectionStartPoint As PointF) As PointF()

        ' Abs gives the same width whether xEnd lies before or after xStart.
        Dim AE_X As Single = CSng(Math.Abs(elem.xEnd - elem.xStart))
        Dim ptsCutLining(3) As PointF

        ' eps pulls both ends in by 0.1, so rectangles of elements that meet only at an end
        ' share no edge.
        Dim eps As Single = 0.1

        ' Corners 0 to 3 go round the rectangle. With _influenceLength 750, y spans -750 to
        ' 830. For xStart 100 and xEnd 400, x spans 100.1 to 399.9.
        ptsCutLining(0).X = eps
        ptsCutLining(0).Y = -_influenceLength

        ptsCutLining(1).X = AE_X - eps
        ptsCutLining(1).Y = -_influenceLength

        ptsCutLining(2).X = AE_X - eps
        ptsCutLining(2).Y = _influenceLength + 80

        ptsCutLining(3).X = eps
        ptsCutLining(3).Y = _influenceLength + 80


        ' The shift by xStart comes before rotation, so the rectangle turns about the track
        ' start at the local origin.
        For iPts = 0 To ptsCutLining.Length - 1
            ptsCutLining(iPts).X = CSng(ptsCutLining(iPts).X + elem.xStart)
        Next

        ''Drehung von p1 und p2 unter Berücksichtigung von ALFA.
        If alfa <> 0 Then
            Dim CenterPoint As PointF = New PointF(0, 0)
            For iKoord = 0 To ptsCutLining.Length - 1
                DrivePoint_RAD(ptsCutLining(iKoord), CenterPoint, alfa)
            Next
        End If

        ''Verschiebung um den Startpunkt.
        For iKoord = 0 To ptsCutLining.Length - 1
            ' Moves the turned corners to world coordinates at the track start.
            ptsCutLining(iKoord).X += layingSectionStartPoint.X
            ptsCutLining(iKoord).Y += layingSectionStartPoint.Y
        Next

        Return ptsCutLining

    End Function

    Private Function LayIncrease(layingSection1 As ILayingSection, index1 As Integer, alfa1 As Double, layingSection2 As ILayingSection, index2 As Integer, alfa2 As Double) As Boolean

        '' laySection1 = oben            
        If TypeOf layingSection1.ElementList(index1) Is ISelectableHitElement(Of IHit2Element) Then
        ElseIf TypeOf layingSection2.ElementList(index2) Is ISelectableHitElement(Of IHit2Element) Then
        End If

        Return True

    End Function
#End Region

End Class
