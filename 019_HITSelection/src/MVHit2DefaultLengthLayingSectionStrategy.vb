' Selects HIT elements for a laying section by cutting the slab width into standard 1000, 500 and
' 250 pieces, infills and air gaps, and assigning a database element to each piece.
' CreateElementList reads the model's loads, refreshes the combination list and asks the HIT2
' cutting strategy for the piece sequence. It then looks up one template element per standard
' length, using the largest load factor found for that length. Finally it walks the pieces in
' order, placing cloned templates and infill elements along the section. The list is Nothing
' whenever a needed element cannot be found.
Imports System
Imports System.Math

Imports HIT.Project
Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.FEM
Imports FentaVan.Extensions

<Serializable()>
Public Class MVHit2DefaultLengthLayingSectionStrategy
    Inherits MVHit1DefaultLengthLayingSectionStrategy

#Region " Constructors "
    Public Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
        ' CreateElementList depends on this HIT2 cutting strategy, and the field is assigned only
        ' here.
        m_cuttingStrategy = New HIT2CuttingOptimizationStrategy(serviceContainer)
    End Sub
#End Region

#Region " Public Methods & Properties "
    ''' <summary>
    ''' Rebuilds the list on every call, so the result reflects the current model and loads.
    ''' </summary>
    Public Overrides Function GetElementList() As List(Of ISelectableHitElement)
        CreateElementList()
        Return _ElementList
    End Function
#End Region

#Region " Protected Nested Types & Methods "
    ''' <summary>
    ''' Load envelope of the current position; CreateElementList sets it, and FillCombiGroupMVList
    ''' needs it.
    ''' </summary>
    Protected Loads As LoadsMassVAndVasM = Nothing

    Private m_cuttingStrategy As HIT2CuttingOptimizationStrategy

    Protected Overridable Sub CreateElementList()
        ' Starting from Nothing means every early exit below returns no list rather than a stale
        ' one.
        _ElementList = Nothing

        Dim vc As sellaVia.Common.IViewController = Me.m_serviceContainer.GetService(Of IViewController)()
        _Pos = CType(vc.Model, HitPosition)

        Loads = CType(_Pos.Loads.GetComponent(Of LoadsMassVAndVasM), LoadsMassVAndVasM)

        ' Must follow the Loads assignment because FillCombiGroupMVList reads Loads.
        FillCombiGroupMVList()

        Dim hHit As Double = CType(_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(Linear.mm)

        Dim firePolygon As String = String.Empty
        Dim fireProtection As EFireProtection = _Pos.GeneralStatements.FireProtection
        Dim startColumn As Case1Dot2SlabGeometrie
        Dim nh As Integer
        startColumn = CType(Me._Pos.Geometry.GetComponent(Of Case1Dot2SlabGeometrie), Case1Dot2SlabGeometrie)
        Dim noseColumn As NoseGeometry
        noseColumn = CType(Me._Pos.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
        If noseColumn IsNot Nothing Then
            nh = CInt(noseColumn.nh(Linear.cm))
        End If
        ' Width to be cut is the slab geometry's B in mm when present, otherwise the largest
        ' element size allowed; with only 50 cm and 25 cm allowed, for example, it is 500.
        Dim slabGeo As Double = 1000
        If startColumn IsNot Nothing Then
            slabGeo = startColumn.B(Linear.mm)
        Else
            If Me._Pos.GeneralStatements.UsableElements.Elements100cm Then
                slabGeo = 1000
            ElseIf Me._Pos.GeneralStatements.UsableElements.Elements50cm Then
                slabGeo = 500
            Else
                slabGeo = 250
            End If
        End If

        ' The cutting strategy receives the waste-optimization mode, the allowed sizes and the
        ' direction; a Nothing result leaves the list Nothing.
        Dim parts As IList(Of ICuttingElement) = m_cuttingStrategy.GetElementList(slabGeo _
                                                       , Me._Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization _
                                                       , Me._Pos.GeneralStatements.UsableElements.Elements100cm _
                                                       , Me._Pos.GeneralStatements.UsableElements.Elements50cm _
                                                       , Me._Pos.GeneralStatements.UsableElements.Elements25cm _
                                                       , Me._Pos.GeneralStatements.UsableElements.ElementsInfills _
                                                       , Direction)
       If parts IsNot Nothing Then
            ' Load factors start at 1.0, so a standard length never gets a factor below 1.0. Each
            ' length takes the largest factor among its pieces, e.g. 1000 pieces with 1.2 and 1.4
            ' give 1.4 for every 1000 element.
            Dim maxLoadFactor1000 As Double = 1.0
            Dim maxLoadFactor500 As Double = 1.0
            Dim maxLoadFactor250 As Double = 1.0

            For indexI As Integer = 0 To parts.Count - 1
                If Not TypeOf (parts.Item(indexI)) Is CutOptInfills Then
                    ' Lengths are compared with a 0.001 tolerance because they are doubles; infill
                    ' pieces and pieces of other lengths do not affect any factor.
                    If Abs(parts.Item(indexI).Length - 1000) < 0.001 Then
                        maxLoadFactor1000 = Max(maxLoadFactor1000, parts.Item(indexI).LoadFactor)
                    ElseIf Abs(parts.Item(indexI).Length - 500) < 0.001 Then
                        maxLoadFactor500 = Max(maxLoadFactor500, parts.Item(indexI).LoadFactor)
                    ElseIf Abs(parts.Item(indexI).Length - 250) < 0.001 Then
                        maxLoadFactor250 = Max(maxLoadFactor250, parts.Item(indexI).LoadFactor)
                    End If
                End If
            Next

            ' The three argument sets differ only in length and load factor; all carry the same
            ' full load envelope, bearing properties, maximum utilization and direction.
            Dim args1000 As New HIT2DataArguments(hHit _
                                            , 1000 _
                                            , _Pos.GeneralStatements.InsulatingWidth _
                                            , Loads.maxM(LineMoment.kNm_m) _
                                            , Loads.assV_maxM(Lineload.kN_m) _
                                            , Loads.minM(LineMoment.kNm_m) _
                                            , Loads.assV_minM(Lineload.kN_m) _
                                            , Loads.maxV(Lineload.kN_m) _
                                            , Loads.assM_maxV(LineMoment.kNm_m) _
                                            , Loads.minV(Lineload.kN_m) _
                                            , Loads.assM_minV(LineMoment.kNm_m) _
                                            , maxLoadFactor1000 _
                                            , BearingProperties _
                                            , _Pos.GeneralStatements.MaximumUtilization _
                                            , Direction _
                                            , False)
            Dim args500 As New HIT2DataArguments(hHit _
                                            , 500 _
                                            , _Pos.GeneralStatements.InsulatingWidth _
                                            , Loads.maxM(LineMoment.kNm_m) _
                                            , Loads.assV_maxM(Lineload.kN_m) _
                                            , Loads.minM(LineMoment.kNm_m) _
                                            , Loads.assV_minM(Lineload.kN_m) _
                                            , Loads.maxV(Lineload.kN_m) _
                                            , Loads.assM_maxV(LineMoment.kNm_m) _
                                            , Loads.minV(Lineload.kN_m) _
                                            , Loads.assM_minV(LineMoment.kNm_m) _
                                            , maxLoadFactor500 _
                                            , BearingProperties _
                                            , _Pos.GeneralStatements.MaximumUtilization _
                                            , Direction _
                                            , False)
            Dim args250 As New HIT2DataArguments(hHit _
                                            , 250 _
                                            , _Pos.GeneralStatements.InsulatingWidth _
                                            , Loads.maxM(LineMoment.kNm_m) _
                                            , Loads.assV_maxM(Lineload.kN_m) _
                                            , Loads.minM(LineMoment.kNm_m) _
                                            , Loads.assV_minM(Lineload.kN_m) _
                                            , Loads.maxV(Lineload.kN_m) _
                                            , Loads.assM_maxV(LineMoment.kNm_m) _
                                            , Loads.minV(Lineload.kN_m) _
                                            , Loads.assM_minV(LineMoment.kNm_m) _
                                            , maxLoadFactor250 _
                                            , BearingProperties _
                                            , _Pos.GeneralStatements.MaximumUtilization _
                                            , Direction _
                                            , False)

            ' Only the 1000 argument set provides the static forces exposed by the strategy.
            StaticForces = args1000.StaticForces
            Dim HitBasis As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)()
            Dim hit1000 As ISelectableHitElement = HitBasis.GetSelectableElement(args1000)
            Dim hit500 As ISelectableHitElement = HitBasis.GetSelectableElement(args500)
            Dim hit250 As ISelectableHitElement = HitBasis.GetSelectableElement(args250)

            Dim startPoint As Double = 0
            Dim nextStartIndex As Integer = -1
            ' With no template at all the list stays Nothing. If only some templates exist, the
            ' walk below fails only when a piece needs a missing one.
            If hit1000 Is Nothing And hit500 Is Nothing And hit250 Is Nothing Then
                Exit Sub
            End If
            _ElementList = New List(Of ISelectableHitElement)
            Dim index As Integer = 0
            While index < parts.Count
                ' Exact type comparison, so only pieces whose runtime type is CutOptElement itself
                ' are handled as standard elements.
                If parts.Item(index).GetType Is GetType(CutOptElement) Then
                    If Abs(parts.Item(index).Length - 1000) < 0.001 Then
                        If hit1000 Is Nothing Then
                            _ElementList = Nothing
                            Exit Sub
                        End If
                        ' Each occurrence adds the result of clone on the template, and the
                        ' positions set below are written to that added entry.
                        _ElementList.Add(CType(hit1000.clone, ISelectableHitElement))
                    ElseIf Math.Abs(parts.Item(index).Length - 500) < 0.001 Then

                        If hit500 Is Nothing Then
                            _ElementList = Nothing
                            Exit Sub
                        End If

                        _ElementList.Add(CType(hit500.clone, ISelectableHitElement))

                    ElseIf Math.Abs(parts.Item(index).Length - 250) < 0.001 Then

                        If hit250 Is Nothing Then
                            _ElementList = Nothing
                            Exit Sub
                        End If

                        _ElementList.Add(CType(hit250.clone, ISelectableHitElement))
                    End If
                ElseIf TypeOf parts.Item(index) Is CutOptInfills Then
                    ' Infills are looked up per piece with the piece's own length and without
                    ' loads.
                    Dim args As HIT2FKDataArguments = New HIT2FKDataArguments(_Pos.GeneralStatements.InsulatingWidth _
                                                                         , hHit _
                                                                         , parts.Item(index).Length)
                    Dim hitInfill As ISelectableHitElement = HitBasis.GetSelectableElement(args)
                    If hitInfill Is Nothing Then
                        _ElementList = Nothing
                        Exit Sub
                    End If
                    _ElementList.Add(hitInfill)
                ElseIf TypeOf parts.Item(index) Is CutOptAirGab Then
                    ' Air gaps take space along the section but add no element, so only startPoint
                    ' advances and the position bookkeeping is skipped.
                    startPoint += parts.Item(index).Length
                    index += 1
                    Continue While
                End If
                ' nextStartIndex tracks the last added element, and positions follow each
                ' element's reported length. A 1000 element, a 20 gap and a 500 element reporting
                ' those lengths give 0 to 1000 and 1020 to 1520.
                nextStartIndex += 1
                _ElementList(nextStartIndex).xStart = startPoint
                startPoint += _ElementList(nextStartIndex).Element.Length
                _ElementList(nextStartIndex).xEnd = startPoint
                index += 1
            End While
            ' With CustomFit cutting, an end more than 1 beyond slabGeo is pulled back to the slab
            ' width on the last element; slabGeo 2400 and startPoint 2500 set that element's xEnd
            ' to 2400.
            If (_Pos.GeneralStatements.UsableElements.ElementsCuttingWasteOptimization = EElementsCuttingWasteOptimization.CustomFit AndAlso startPoint - slabGeo > 1) Then
                _ElementList(nextStartIndex).xEnd = slabGeo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list with the four governing combinations, each paired with the full moment and
    ''' shear envelopes. Every entry is inserted at index 0, so the final order is reversed: minV,
    ''' maxV, minM, then maxM, each with its associated value. Clearing first keeps repeated calls
    ''' at four entries. Loads must be set before calling.
    ''' </summary>
    Public Overrides Sub FillCombiGroupMVList()
        Dim MinMaxM As MinMax
        MinMaxM.Max = Loads.maxM(LineMoment.kNm_m)
        MinMaxM.Min = Loads.minM(LineMoment.kNm_m)
        Dim MinMaxV As MinMax
        MinMaxV.Max = Loads.maxV(Lineload.kN_m)
        MinMaxV.Min = Loads.minV(Lineload.kN_m)

        Me.CombiGroupMVList.Clear()

        Me.CombiGroupMVList.Insert(0, New MaV(Loads.maxM(LineMoment.kNm_m), Loads.assV_maxM(Lineload.kN_m), MinMaxM, MinMaxV))
        Me.CombiGroupMVList.Insert(0, New MaV(Loads.minM(LineMoment.kNm_m), Loads.assV_minM(Lineload.kN_m), MinMaxM, MinMaxV))
        Me.CombiGroupMVList.Insert(0, New MaV(Loads.assM_maxV(LineMoment.kNm_m), Loads.maxV(Lineload.kN_m), MinMaxM, MinMaxV))
        Me.CombiGroupMVList.Insert(0, New MaV(Loads.assM_minV(LineMoment.kNm_m), Loads.minV(Lineload.kN_m), MinMaxM, MinMaxV))

    End Sub

    ''' <summary>
    ''' Derives a type code from moment envelope m and shear envelope q. Both moment bounds exactly
    ''' zero give BQ, or +-BQ when q.Min is negative. Moments all at or below zero give BX for
    ''' cast-in-situ and BF for prefabricated slabs, with the +- form when q.Min is negative. Any
    ''' positive moment gives BD. For example, m from -12 to 0 with q.Min 5 on a cast-in-situ slab
    ''' gives BX.
    ''' </summary>
    Protected Function GetHitType(ByVal m As MinMax, ByVal q As MinMax) As String

        If m.Max = 0 And m.Min = 0 Then
            If q.Min < 0 Then
                Return "+-BQ"
            Else
                Return "BQ"
            End If
        ElseIf m.Min <= 0 And m.Max <= 0 Then
            Select Case _Pos.GeneralStatements.SlabType

                Case SlabType.CastInSituSlab
                    If q.Min >= 0 Then
                        Return "BX"
                    Else
                        Return "+-BX"
                    End If

                Case SlabType.PrefabricatedSlab
                    If q.Min >= 0 Then
                        Return "BF"
                    Else
                        Return "+-BF"
                    End If

            End Select
        Else
            Return "BD"
        End If
        ' Reached only when moments are non-positive and the slab type is neither of the two
        ' handled ones.
        Return String.Empty

    End Function
#End Region

End Class
