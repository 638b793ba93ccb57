' Two laying-section strategies that each place a single HIT element.
' MVHit2LayingSectionStrategyWithLength333 uses one 333 element when the load has practically no
' moment, and otherwise hands over to the default-length arrangement it inherits.
' MVHit2LayingSectionStrategy always requests one 1000 element with the full load envelope and
' load factor 1.0, and sets the static forces from that request. It keeps its own load and
' position fields, which CreateElementList fills and FillCombiGroupMVList reads.
Imports System
Imports System.Math

Imports HIT.Contract
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports SellaVia.FEM
Imports HIT.Project
Imports FentaVan.Extensions

Public Class MVHit2LayingSectionStrategyWithLength333
    Inherits MVHit2DefaultLengthLayingSectionStrategy

    Public Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub

    ''' <summary>
    ''' Reads the model and loads and refreshes the combination list before deciding, so the moment
    ''' check below sees current values.
    ''' </summary>
    Protected Overrides Sub CreateElementList()
        _ElementList = Nothing

        Dim vc As sellaVia.Common.IViewController = Me.m_serviceContainer.GetService(Of IViewController)()
        _Pos = CType(vc.Model, HitPosition)

        Loads = CType(_Pos.Loads.GetComponent(Of LoadsMassVAndVasM), LoadsMassVAndVasM)

        FillCombiGroupMVList()

        ' A moment magnitude above 0.01 kNm/m in either direction selects the default cutting
        ' arrangement: maxM 0.02 goes to the base, while maxM 0.005 with minM -0.008 stays with
        ' the 333 element. The base repeats the model read and the list fill, and since the fill
        ' clears first, four entries remain.
        If Abs(Loads.maxM(LineMoment.kNm_m)) > 0.01 Or Abs(Loads.minM(LineMoment.kNm_m)) > 0.01 Then
            MyBase.CreateElementList()
            Exit Sub
        End If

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


        ' Single request for a 333 element carrying the whole load envelope, with load factor 1.0.
        Dim info As New HIT2DataArguments(hHit _
                                        , 333 _
                                        , _Pos.GeneralStatements.InsulatingWidth _
                                        , Loads.maxM(LineMoment.kNm_m) _
                                        , Loads.assV_maxM(Lineload.kN_m) _
                                        , Loads.minM(LineMoment.kNm_m) _
                                        , Loads.assV_minM(Lineload.kN_m) _
                                        , Loads.maxV(Lineload.kN_m) _
                                        , Loads.assM_maxV(LineMoment.kNm_m) _
                                        , Loads.minV(Lineload.kN_m) _
                                        , Loads.assM_minV(LineMoment.kNm_m) _
                                        , 1.0 _
                                        , BearingProperties _
                                        , _Pos.GeneralStatements.MaximumUtilization _
                                        , Direction _
                                        , False)

        Dim oneElement As ISelectableHitElement = m_serviceContainer.GetService(Of IHitDataBase).GetSelectableElement(info)

        ' When the database has no matching element the list stays Nothing; otherwise xEnd is set
        ' to the element's own length.
        If oneElement IsNot Nothing Then
            oneElement.xEnd = oneElement.Element.Length
            _ElementList = New List(Of ISelectableHitElement)
            _ElementList.Add(oneElement)
        End If
    End Sub


End Class

''' <summary>
''' Covers a section with exactly one 1000 element; GetElementList rebuilds it on every call.
''' </summary>
Public Class MVHit2LayingSectionStrategy
    Inherits LayingSectionStrategyBase

#Region " Constructors "
    Public Sub New(ByVal serviceContainer As System.IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#End Region

#Region " Public Methods & Properties "
    Public Overrides Function GetElementList() As System.Collections.Generic.List(Of ISelectableHitElement)
        CreateElementList()
        Return m_ElementList
    End Function

    Private m_ElementList As List(Of ISelectableHitElement)
    ''' <summary>
    ''' Loads and position of the current model, set by CreateElementList; FillCombiGroupMVList
    ''' needs MyLoads to be set first.
    ''' </summary>
    Dim MyLoads As LoadsMassVAndVasM = Nothing
    Dim m_Pos As HitPosition = Nothing

    Private Sub CreateElementList()
        m_ElementList = Nothing

        Dim vc As sellaVia.Common.IViewController = Me.m_serviceContainer.GetService(Of IViewController)()
        m_Pos = CType(vc.Model, HitPosition)

        MyLoads = CType(m_Pos.Loads.GetComponent(Of LoadsMassVAndVasM), LoadsMassVAndVasM)

        ' Must follow the MyLoads assignment because FillCombiGroupMVList reads MyLoads.
        FillCombiGroupMVList()

        Dim hHit As Double = CType(m_Pos.Geometry.GetComponent(Of hHitGeometry), hHitGeometry).hHIT(Linear.mm)

        Dim firePolygon As String = String.Empty
        Dim fireProtection As EFireProtection = m_Pos.GeneralStatements.FireProtection
        Dim startColumn As Case1Dot1SlabGeometrie
        Dim nh As Integer
        startColumn = CType(Me.m_Pos.Geometry.GetComponent(Of Case1Dot1SlabGeometrie), Case1Dot1SlabGeometrie)
        Dim noseColumn As NoseGeometry
        noseColumn = CType(Me.m_Pos.Geometry.GetComponent(Of NoseGeometry), NoseGeometry)
        If noseColumn IsNot Nothing Then
            nh = CInt(noseColumn.nh(Linear.mm))
        End If

        ' Length 1000 and load factor 1.0 are fixed; the loads are the full envelope in kNm/m and
        ' kN/m.
        Dim info As New HIT2DataArguments(hHit _
                                        , 1000 _
                                        , m_Pos.GeneralStatements.InsulatingWidth _
                                        , MyLoads.maxM(LineMoment.kNm_m) _
                                        , MyLoads.assV_maxM(Lineload.kN_m) _
                                        , MyLoads.minM(LineMoment.kNm_m) _
                                        , MyLoads.assV_minM(Lineload.kN_m) _
                                        , MyLoads.maxV(Lineload.kN_m) _
                                        , MyLoads.assM_maxV(LineMoment.kNm_m) _
                                        , MyLoads.minV(Lineload.kN_m) _
                                        , MyLoads.assM_minV(LineMoment.kNm_m) _
                                        , 1.0 _
                                        , BearingProperties _
                                        , m_Pos.GeneralStatements.MaximumUtilization _
                                        , Direction _
                                        , False)

        ' Static forces come from the request, so they are set even when no element is found.
        StaticForces = info.StaticForces

        Dim HitBasis As IHitDataBase = m_serviceContainer.GetService(Of IHitDataBase)
        Dim oneElement As ISelectableHitElement = HitBasis.GetSelectableElement(info)

        ' No matching element leaves the list Nothing; otherwise the single element spans from 0
        ' to its own length.
        If oneElement IsNot Nothing Then
            m_ElementList = New List(Of ISelectableHitElement)
            m_ElementList.Add(oneElement)
            m_ElementList(0).xStart = 0
            m_ElementList(0).xEnd = m_ElementList(0).Element.Length
        End If
    End Sub

#End Region

#Region " Protected Nested Types & Methods "
    ''' <summary>
    ''' Same four combinations as the default-length strategy, inserted at index 0 so they end in
    ''' reverse order: minV, maxV, minM, maxM. Clearing first keeps repeated calls at four entries.
    ''' </summary>
    Public Overrides Sub FillCombiGroupMVList()
        Dim MinMaxM As MinMax
        MinMaxM.Max = MyLoads.maxM(LineMoment.kNm_m)
        MinMaxM.Min = MyLoads.minM(LineMoment.kNm_m)
        Dim MinMaxV As MinMax
        MinMaxV.Max = MyLoads.maxV(Lineload.kN_m)
        MinMaxV.Min = MyLoads.minV(Lineload.kN_m)

        Me.CombiGroupMVList.Clear()

        Me.CombiGroupMVList.Insert(0, New MaV(MyLoads.maxM(LineMoment.kNm_m), MyLoads.assV_maxM(Lineload.kN_m), MinMaxM, MinMaxV))
        Me.CombiGroupMVList.Insert(0, New MaV(MyLoads.minM(LineMoment.kNm_m), MyLoads.assV_minM(Lineload.kN_m), MinMaxM, MinMaxV))
        Me.CombiGroupMVList.Insert(0, New MaV(MyLoads.assM_maxV(LineMoment.kNm_m), MyLoads.maxV(Lineload.kN_m), MinMaxM, MinMaxV))
        Me.CombiGroupMVList.Insert(0, New MaV(MyLoads.assM_minV(LineMoment.kNm_m), MyLoads.minV(Lineload.kN_m), MinMaxM, MinMaxV))

    End Sub

    ''' <summary>
    ''' Zero moments give BQ or +-BQ, and non-positive moments give BX or BF by slab type, with +-
    ''' when q.Min is negative. Any positive moment gives BD, e.g. m from -5 to 3 gives BD.
    ''' </summary>
    Protected Function GetHitType(ByVal m As MinMax, ByVal q As MinMax) As String

        If m.Max = 0 And m.Min = 0 Then
            If q.Min < 0 Then
                Return "+-BQ"
            Else
                Return "BQ"
            End If
        ElseIf m.Min <= 0 And m.Max <= 0 Then
            Select Case m_Pos.GeneralStatements.SlabType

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
        ' Reached only for non-positive moments on a slab type other than cast-in-situ or
        ' prefabricated.
        Return String.Empty

    End Function
#End Region

End Class
