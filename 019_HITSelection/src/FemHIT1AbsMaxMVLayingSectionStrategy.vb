' Picks one HIT element from the HIT database for the current position, sized by the support
' reactions of a FEM bearing. FillCombiGroupMVList walks the combination groups from last to
' first. For each group it reduces moment and shear to min/max pairs, records whether each changes
' sign and derives a type string. CreateElementList then reads height, fire protection and nose
' height from the view model and takes the governing M and V of group 0. It queries the database
' either without a type or, after a sign change, by the derived type with a "BD" retry. When an
' element is found, it also loads the "FK" and module elements.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Project
Imports HIT.Contract
Imports HIT.Contract.Sc
<Serializable>
Public Class FemHIT1AbsMaxMVLayingSectionStrategy
    Inherits LayingSectionStrategyBase

    ''' <summary>
    ''' Stays Nothing when no element is found; otherwise it holds exactly one element.
    ''' </summary>
    Protected m_ElementList As List(Of ISelectableHitElement)
    Protected m_FK As ISelectableHitElement

    Protected m_Modul As ISelectableHitElement
    Protected m_SupportReaction As IFemSupportReactionEvaluationStategy

    Protected m_FEBearing As FemBearing
    Protected m_Pos As HitPosition
    ''' <summary>
    ''' FillCombiGroupMVList sets these flags and hitType on every group, so after its loop they
    ''' describe group 0, the last one visited.
    ''' </summary>
    Protected VSignChanged As Boolean = False
    Protected MSignChanged As Boolean = False

    Protected hitType As String
    Protected IsMomentNull As Boolean = False

    Protected _GeoFemSync As GeoFEMSynchronization

    Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal femBearing As SellaVia.FEM.FemBearing, ByVal sync As GeoFEMSynchronization)
        MyBase.New(serviceContainer)
        m_FEBearing = femBearing
        _GeoFemSync = sync
    End Sub

    Public Overrides Function GetElementList() As List(Of ISelectableHitElement)
        CreateElementList()
        Return m_ElementList
    End Function

    ''' <summary>
    ''' The same strategy object evaluates shear and then moment, and each result is read right
    ''' after its own Evaluated call, so v is taken before the moment evaluation runs.
    ''' </summary>
    Protected Overridable Sub GetSupportReactionMinMax(ByRef m As MinMax, ByRef v As MinMax, ByVal combiGroupIndex As Integer)
        m_SupportReaction = New FemMaximumPerSupport()
        m_FEBearing.SupportReactionEvaluationStategy = m_SupportReaction

        Dim vz As FemNoteValues = m_FEBearing.CombinationValueList("Vz_m").ExFromGroup(combiGroupIndex)
        m_SupportReaction.Evaluated(vz)
        v = m_SupportReaction.Result

        Dim mom As FemNoteValues = m_FEBearing.CombinationValueList("M_m").ExFromGroup(combiGroupIndex)
        m_SupportReaction.Evaluated(mom)
        m = m_SupportReaction.Result
    End Sub


    Protected Overridable Sub CreateElementList()
        ' Reset first so that a failed lookup leaves callers with Nothing rather than an earlier
        ' result.
        m_ElementList = Nothing

        Dim vc As IViewController = ServiceContainerExtensions.GetService(Of IViewController)(m_serviceContainer)
        m_Pos = CType(vc.Model, HitPosition)

        Dim hHIT As Double = m_Pos.Geometry.GetComponentObject(Of hHitGeometry).hHIT(Linear.cm)
        Dim f90 As String = String.Empty
        If m_Pos.GeneralStatements.FireProtection = FireProtectionType.F90 Then
            f90 = "F90"
        End If
        ' nh stays 0 when the position has no nose geometry.
        Dim nh As Integer = 0
        Dim ng As NoseGeometry = m_Pos.Geometry.GetComponent(Of NoseGeometry)
        If Not ng Is Nothing Then
            nh = CInt(ng.nh(Linear.cm))
        End If

        FillCombiGroupMVList()

        ' Index 0 is combination group 0, because FillCombiGroupMVList inserts each entry at the
        ' front while counting down.
        Dim V As Double = CombiGroupMVList(0).V
        Dim M As Double = CombiGroupMVList(0).M

        IsMomentNull = Math.Abs(M) < 0.0001

        Dim hitDb As IHitDataBase = ServiceContainerExtensions.GetService(Of IHitDataBase)(m_serviceContainer)

        Dim selEl As ISelectableHitElement = Nothing

        ' Without a sign change the database picks the type itself; otherwise the type derived in
        ' GetHitType restricts the search.
        If Not VSignChanged And Not MSignChanged Then
            selEl = hitDb.GetSelectableElement(hHIT, M, V, f90, 0, nh)
        Else
            selEl = hitDb.GetSelectableElement(hitType, hHIT, M, V, f90, 0, nh)
            If selEl Is Nothing Then
                ' IndexOf also matches the "+-" forms, so "+-BX" or "+-BF" without a result are
                ' retried as "BD".
                If hitType.IndexOf("BX") > -1 Or hitType.IndexOf("BF") > -1 Then
                    selEl = hitDb.GetSelectableElement("BD", hHIT, M, V, f90, 0, nh)
                End If
            End If
        End If

        m_FK = Nothing

        If Not selEl Is Nothing Then
            m_ElementList = New List(Of ISelectableHitElement)()
            m_ElementList.Add(selEl)
            ' FK is queried with zero M and V, so it depends only on height, fire class and nose
            ' height.
            m_FK = hitDb.GetSelectableElement("FK", hHIT, 0, 0, f90, 0, nh)

            If Not VSignChanged And Not MSignChanged Then
                m_Modul = hitDb.GetSelectableElement("BX-MOD", hHIT, M, V, f90, 0, nh)
            Else
                m_Modul = hitDb.GetSelectableElement("+-BX-MOD", hHIT, M, V, f90, 0, nh)
            End If

            OptimumCutToSize()
        End If
    End Sub

    ''' <summary>
    ''' Both moments exactly zero gives BQ, or +-BQ when some shear is negative. Both moments
    ''' non-positive gives BX/BF by slab type, with "+-" when v.Min &lt; 0. Any positive moment
    ''' gives BD. For example, m = (-20, -5) and v.Min = -3 on a cast-in-situ slab gives "+-BX".
    ''' </summary>
    Protected Function GetHitType(ByVal m As MinMax, ByVal v As MinMax) As String
        Dim hitType As String = String.Empty

        If m.Max = 0.0 And m.Min = 0.0 Then  'no moment
            If v.Min < 0.0 Then
                hitType = "+-BQ"
            Else
                hitType = "BQ"
            End If
        Else
            If m.Min <= 0.0 And m.Max <= 0.0 Then
                Select Case m_Pos.GeneralStatements.SlabType
                    Case SlabType.CastInSituSlab
                        If v.Min >= 0.0 Then   'hitType same as if normal +V moment was calculated
                            hitType = "BX"
                        Else
                            hitType = "+-BX"
                        End If
                    Case SlabType.PrefabricatedSlab
                        If v.Min >= 0.0 Then   'hitType same as if normal +V moment was calculated
                            hitType = "BF"
                        Else
                            hitType = "+-BF"
                        End If
                End Select
            Else
                hitType = "BD"
            End If
        End If
        Return hitType
    End Function

    Protected Sub OptimumCutToSize()

    End Sub

    Public Overrides Sub FillCombiGroupMVList()

        CombiGroupMVList.Clear()

        Dim v As New MinMax()
        Dim m As New MinMax()

        ' Math.Max(1, …) makes an empty group list still run once with i = 0, so
        ' CombiGroupMVList(0) exists afterwards.
        For i As Integer = Math.Max(1, FemBearingList.GetInstance().CombinationGroups.Count) - 1 To 0 Step -1
            GetSupportReactionMinMax(m, v, i)

            ' |a+b| equals |a|+|b| only when a and b do not have opposite signs. For v = (10, -4),
            ' |6| vs 14 differs by 8, so the flag is true; for (10, 4) both give 14, so it is
            ' false.
            VSignChanged = (Math.Abs(Math.Abs(v.Max + v.Min) - (Math.Abs(v.Max) + Math.Abs(v.Min))) > 0.001#)
            MSignChanged = (Math.Abs(Math.Abs(m.Max + m.Min) - (Math.Abs(m.Max) + Math.Abs(m.Min))) > 0.001#)
            Dim maxV As Double = v.Max
            Dim maxM As Double = m.Max
            ' Keeps the signed value with the larger magnitude, and ties keep Max. For example,
            ' Max 3 and Min -7 give -7.
            If Math.Abs(v.Min) > Math.Abs(maxV) Then
                maxV = v.Min
            End If
            If Math.Abs(m.Min) > Math.Abs(maxM) Then
                maxM = m.Min
            End If
            hitType = GetHitType(m, v)
            ' Inserting at the front while counting down leaves list position equal to group
            ' index.
            CombiGroupMVList.Insert(0, New MaV(maxM, maxV, m, v))
        Next

    End Sub

End Class
