' Generates the FEM load cases and the single load combination for the Case5 slab, extending the
' base generator. LoadGen first runs the base generation, then puts dead loads into case 1 and
' spreads live loads over case 2 and up. It decides between rectangular partial-area loads and two
' triangular polygon loads, and from that choice and the edge moment derives which case numbers
' hold the extra line loads and the edge moment. CombiGen must run after LoadGen because it joins
' every case from 1 to FEM.maxLF into one combination rule.
Imports HIT.Project
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports SellaVia.Math
Imports FentaVan.Extensions
Imports SellaVia.Calculation
Imports FentaVan.Calculation

''' <summary>
''' FEM-Generator für "Case5" nach DIN, ÖNorm
''' </summary>
''' <remarks></remarks>
<FemGeneration(1, "Case5", "DIN, ÖNorm97")>
Public Class Case5GenDIN
    Inherits Case5Gen

    ''' <summary>
    ''' Set by LoadGen from the slab corner geometry; it stays False until LoadGen has run, and
    ''' derived generators can read it afterwards.
    ''' </summary>
    Protected isPolygonLoad As Boolean = False

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Lastgenerierung
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub LoadGen()

        ' The base generation runs first, so the nodes, counts and Loads used below are taken as
        ' already set up.
        MyBase.LoadGen()

        Dim sls As Case5AreaLoadingSectioning = Pos.Loads.GetComponent(Of Case5AreaLoadingSectioning)()

        'Lastfall 1: Eigengewicht (Platte, Belag, Geländer)
        FemModeling.SetLAreaLoad(1, Loads.gSlab(Distributedload.kN_m2), "Platteneigengewicht", "gSlab")
        FemModeling.SetLAreaLoad(1, Loads.gCover(Distributedload.kN_m2), "Belagsgewicht", "gCover")

        ' These three calls form one edge path: nodes step by nKy1 up to the start of column nKx1,
        ' then by nKy up to the first node of the last column, then by 1 up to node nK.
        FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m),,, , , 1, (Me.FEM.nKx1 - 1) * Me.FEM.nKy1 + 1, Me.FEM.nKy1, "Geländer", "gGel")
        FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m),,, , , (Me.FEM.nKx1 - 1) * Me.FEM.nKy1 + 1, Me.FEM.nK - Me.FEM.nKy + 1, Me.FEM.nKy, "Geländer", "gGel")
        FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m),,, , , Me.FEM.nK - Me.FEM.nKy + 1, Me.FEM.nK, 1, "Geländer", "gGel")

        'Geländerlast um gesamte Platte
        If Loads.gBalSurrounding Then
            ' Adds the segments not covered above: nodes 1 to nKy1 in steps of 1, and a run
            ' stepping by nKy from the node at offset nKy in column nKx1.
            FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m),,, , , 1, Me.FEM.nKy1, 1, "Geländer", "gGel")
            FemModeling.SetLineLoad(1, Loads.gBal(Lineload.kN_m),,, , , Me.FEM.nKy1 * (Me.FEM.nKx1 - 1) + Me.FEM.nKy, Me.FEM.nKy1 * (Me.FEM.nKx1 - 1) + Me.FEM.nKy + (Me.FEM.nKx - Me.FEM.nKx1) * Me.FEM.nKy, Me.FEM.nKy, "Geländer", "gGel")
        End If

        'prüfen, ob Polygonlast erforderlich ist
        Dim p4 As New PointD(Me.FEM.Knoten(Me.FEM.nKx1 * Me.FEM.nKy1).X, Me.FEM.Knoten(Me.FEM.nKx1 * Me.FEM.nKy1).Y)  'Punkt innerhalb der Platte

        ' Node nKx1*nKy1 is the last node of the first nKx1 columns; if it is not on the right of
        ' the line from node 1 to node nK, the live load is given as triangles instead of
        ' rectangles.
        isPolygonLoad = Not (VectorGeo.IsPointOnRightSide(New Vector2D(Me.FEM.Knoten(1).X, Me.FEM.Knoten(1).Y),
                                                     New Vector2D(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y),
                                                     New Vector2D(p4.X, p4.Y)))

        'Laststellung für Plattenrandmoment-Last
        Dim mld As Integer = IIf(Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance, 6, 5)
        ' The case number shifts because the polygon branch uses cases 2 and 3, while the
        ' rectangle branch uses 2 to 4. Example: with a nonzero mR and partial loading, mld is 6
        ' without polygons (edge moment in 5) and 5 with them (edge moment in 4).
        mld = IIf(isPolygonLoad, mld - 1, mld)           'wenn keine Polygonlast benötigt wird, sondern komplette Flächenlast, dann ist Laststellung hier um 1 höher
        If Not sls.IsPartialAreaLoading Then
            ' With full loading all area load goes into case 2, so only case 3 (edge moment) or
            ' the extra line loads follow.
            mld = IIf(Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance, 4, 3)
        End If

        'zusätzliche Linienlasten generieren
        For i = 0 To Loads.ExtraLineLoadList.Count - 1
            ' Permanent parts go into case 1 and live parts into case mld; values within
            ' NullTolerance of zero create no load.
            If Math.Abs(Loads.ExtraLineLoadList(i).g(Lineload.kN_m)) > NullTolerance Then
                FemModeling.SetFreeLineLoad(1, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).g(Lineload.kN_m), False, "zusätzliche Linienlast", "exlq")
            End If
            If Math.Abs(Loads.ExtraLineLoadList(i).p(Lineload.kN_m)) > NullTolerance Then
                FemModeling.SetFreeLineLoad(mld, Loads.ExtraLineLoadList(i).Direction.ToString(), Loads.ExtraLineLoadList(i).x(Linear.m), Loads.ExtraLineLoadList(i).y(Linear.m), Loads.ExtraLineLoadList(i).l(Linear.m), Loads.ExtraLineLoadList(i).p(Lineload.kN_m), False, "zusätzliche Linienlast", "exlp")
            End If
        Next

        'Geometrie- und Lastdaten für Laststellung FlächenLast
        Dim rbx As Double = Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X - Me.FEM.Knoten(1).X
        ' Spans are measured from node 1; the last column starts at node nK-nKy+1.
        Dim rby As Double = Me.FEM.Knoten(Me.FEM.nK).Y - Me.FEM.Knoten(1).Y
        Dim fpx As Double = Me.FEM.Knoten(1).X
        Dim abx As Double = Me.FEM.Knoten(Me.FEM.nKx1 * Me.FEM.nKy1).X - Me.FEM.Knoten(1).X
        Dim aby As Double = Me.FEM.Knoten(Me.FEM.nKy1).Y - Me.FEM.Knoten(1).Y
        ' Example: fpx=0, abx=2, rbx=5, aby=1, rby=3 gives resx=3 and the rectangles [0,2]x[0,1],
        ' [2,5]x[0,1] and [2,5]x[1,3]; [0,2]x[1,3] stays unloaded.
        Dim resx As Double = rbx - abx            'restliche X-Achsen-Verkehrslast-Laststellung

        'Laststellung "FlächenVerkehrsLast"
        If Not isPolygonLoad Then                                       'FlächenVerkehrsLast
            ' Separate cases 2, 3 and 4 let each rectangle be combined alone.
            If sls.IsPartialAreaLoading Then                                             'wenn Teilbelastung und Polygonlast nicht erforderlich ist, dann Belastung mit 4 Flächen
                FemModeling.SetPartAreaLoad(2, Loads.p(Distributedload.kN_m2), fpx, 0.0#, fpx + abx, aby, "Flächenverkehrslast", "p1")   'Eckpunkte beschreiben den Bereich der Platte
                FemModeling.SetPartAreaLoad(3, Loads.p(Distributedload.kN_m2), fpx + abx, 0.0#, fpx + abx + resx, aby, "Flächenverkehrslast", "p2")
                FemModeling.SetPartAreaLoad(4, Loads.p(Distributedload.kN_m2), fpx + abx, aby, fpx + abx + resx, rby, "Flächenverkehrslast", "p3")
            Else                                                                            'Vollbelastung mit gesamter Flächenlast
                ' Same rectangles as above, but all in case 2, so they always act together.
                FemModeling.SetPartAreaLoad(2, Loads.p(Distributedload.kN_m2), fpx, 0.0#, fpx + abx, aby, "Flächenverkehrslast", "p1")   'Eckpunkte beschreiben den Bereich der Platte
                FemModeling.SetPartAreaLoad(2, Loads.p(Distributedload.kN_m2), fpx + abx, 0.0#, fpx + abx + resx, aby, "Flächenverkehrslast", "p2")
                FemModeling.SetPartAreaLoad(2, Loads.p(Distributedload.kN_m2), fpx + abx, aby, fpx + abx + resx, rby, "Flächenverkehrslast", "p3")
            End If
        Else     'Polygonlast
            ' First triangle: node 1, node nK and the first node of the last column.
            Dim ptfPf As New List(Of Drawing.PointF)
            ptfPf.Add(New Drawing.PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(1).Y))
            ptfPf.Add(New Drawing.PointF(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y))
            ptfPf.Add(New Drawing.PointF(Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).X, Me.FEM.Knoten(Me.FEM.nK - Me.FEM.nKy + 1).Y))
            Dim pfl1 As New PolygonFemLoad(2, Loads.p(Distributedload.kN_m2), ptfPf, True, "Flächenverkehrslast", "p")  '"p" muss 1. Komponente sein, damit die alte Funktionalien in der Netzverfeinerung verwendet werden kann.
            ' Second triangle: node 1, the point at node 1's X and node nK's Y, and node nK; both
            ' triangles share the edge from node 1 to node nK.
            Dim ptfPf2 As New List(Of Drawing.PointF)
            ptfPf2.Add(New Drawing.PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(1).Y))
            ptfPf2.Add(New Drawing.PointF(Me.FEM.Knoten(1).X, Me.FEM.Knoten(Me.FEM.nK).Y))
            ptfPf2.Add(New Drawing.PointF(Me.FEM.Knoten(Me.FEM.nK).X, Me.FEM.Knoten(Me.FEM.nK).Y))
            Dim pfl2 As PolygonFemLoad
            ' Partial loading puts the second triangle into its own case 3, so mld was reduced by
            ' one above.
            If sls.IsPartialAreaLoading Then
                pfl2 = New PolygonFemLoad(3, Loads.p(Distributedload.kN_m2), ptfPf2, False, "Flächenverkehrslast", "p")
            Else
                pfl2 = New PolygonFemLoad(2, Loads.p(Distributedload.kN_m2), ptfPf2, False, "Flächenverkehrslast", "p")
            End If
            Dim lstPFl As New List(Of PolygonFemLoad)
            lstPFl.Add(pfl1)
            lstPFl.Add(pfl2)
            Me.FEM.SetPolygonLoads(lstPFl)
        End If

        'Laststellung für Plattenrandmoment-Last
        If Math.Abs(Loads.mR(LineMoment.kNm_m)) > NullTolerance Then                          'Spannung zwischen Punkten statt Knoten
            ' Uses the same three edge segments as the railing load. The first two segments pass
            ' mR in one argument slot and the last segment passes it in the next slot.
            FemModeling.SetLineLoad(mld - 1,, Loads.mR(LineMoment.kNm_m),, , , 1, (Me.FEM.nKx1 - 1) * Me.FEM.nKy1 + 1, Me.FEM.nKy1, "Randmoment", "mR")
            FemModeling.SetLineLoad(mld - 1,, Loads.mR(LineMoment.kNm_m),, , , (Me.FEM.nKx1 - 1) * Me.FEM.nKy1 + 1, Me.FEM.nK - Me.FEM.nKy + 1, Me.FEM.nKy, "Randmoment", "mR")
            FemModeling.SetLineLoad(mld - 1,,, Loads.mR(LineMoment.kNm_m), , , Me.FEM.nK - Me.FEM.nKy + 1, Me.FEM.nK, 1, "Randmoment", "mR")
        End If

    End Sub

    ''' <summary>
    ''' Builds one combination with every case at factor 1: case 1 is permanent and each case from 2
    ''' to maxLF is variable. For maxLF = 4 the rule text is "L1?L2?L3?L4".
    ''' </summary>
    Public Overrides Sub CombiGen()

        '1. FEM-Lastkombinationen generieren
        'Nur ständige und veränderliche Last
        Dim combiGPD As SellaVia.Calculation.LoadCombination = New SellaVia.Calculation.LoadCombination()

        'Lastkombination aus DifE5 und allen Krafteinleitungen generieren und zur fbl.CombinationRules hinzufügen
        'Kombination NE (mit Nutzlast / Erstbelastung)
        Dim combination As String = "L1"
        For lF As Integer = 2 To Me.FEM.maxLF
            combination &= "?L" & lF.ToString()
        Next lF

        Dim gpc As ILoadCombination = New FentaVan.Calculation.LoadCombination()
        'ständige Last
        gpc.SubLoadCaseTerms.Add(gpc.CreateNewLoadCaseTerm(1, ELoadCaseType.Permanent, 1))
        'veränderliche Last
        For lf As Integer = 2 To Me.FEM.maxLF
            gpc.SubLoadCaseTerms.Add(gpc.CreateNewLoadCaseTerm(lf, ELoadCaseType.Variable, 1))
        Next
        ' The LoadCombination created at the declaration is replaced here; only this tree is added
        ' to the rules.
        combiGPD = New LoadCombinationObjectTree(combination, gpc)
        'FEM-Lastkombinations-Liste aus den generierten Lastfällen aktualisieren und zur fbl.CombinationRules hinzufügen
        FemBearingList.GetInstance().CombinationRules.Add(combiGPD)
    End Sub

End Class
