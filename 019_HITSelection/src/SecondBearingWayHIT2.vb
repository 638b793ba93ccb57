' Checks one laying section segment of HIT elements against its internal forces, and while the
' check fails it replaces each selected element with its next candidate until the check passes or
' no candidates are left. Analyze runs a loop of four steps. ElementsCount parses each element's
' type string with reg, reads its graphic data, and stores bar counts in a fresh token on the
' segment. ResidualCarryingCapacity gets forces from SetInternalForces, runs two or three
' ResistanceCalculation variants and writes the chosen one into that token. DoElementChange swaps
' elements on failure, and CreateSumList rebuilds the per-type summary. Bar counts, diameter and
' angle are instance fields shared by these steps, so ElementsCount must run before the capacity
' check in every pass.
Imports System.Text.RegularExpressions
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Data.Graphic
Imports HIT.Project

Public Class SecondBearingWayHIT2

#Region "constructs and inits"
    ''' <summary>
    ''' The view controller and graphic database are fetched once here and reused by every later
    ''' Analyze call on this instance.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        m_ViewController = m_serviceContainer.GetService(Of IViewController)()
        m_GraphicDataBase = m_serviceContainer.GetService(Of IHitGraphicDataBase)()
    End Sub
#End Region

#Region "Feldnamen"
    ''' <summary>
    ''' Kept by Analyze so that SetInternalForces can reach the section's segment token and its sub
    ''' laying sections without another parameter.
    ''' </summary>
    Private layingSection As ILayingSection

#End Region

#Region "public Functions"
    ''' <summary>
    ''' Repeats count, check, swap and summarise until a pass makes no element change. The loop ends
    ''' when the check succeeds, when every non-FK item has run out of candidates (the list is then
    ''' cleared), or when only FK items fail. Each failing pass removes one candidate per item, so
    ''' the candidate lists shrink each time around.
    ''' </summary>
    Public Sub Analyze(layingSection As ILayingSection,
                       layingSectionSegment As ILayingSectionSegment)
        Me.layingSection = layingSection
        ' An empty or missing element list returns before Init, so the token and the sum list of
        ' the segment stay as they were.
        If layingSectionSegment.ElementList Is Nothing OrElse layingSectionSegment.ElementList.Count = 0 Then Return
        Init()
        Do
            ' Only DoElementChange sets this flag again, so a pass with a successful check, or
            ' with nothing left to swap, ends the loop.
            _ElementChanged = False
            ElementsCount(layingSectionSegment)
            If Not ResidualCarryingCapacity(layingSectionSegment) Then
                DoElementChange(layingSectionSegment)
            End If
            ' Runs on every pass, including a failed one, so the summary always matches the
            ' elements selected at that moment.
            CreateSumList(layingSectionSegment)
        Loop While _ElementChanged
    End Sub
#End Region


#Region "private Impl"
    ''' <summary>
    ''' Chooses the concrete name used for the web side of every calculation. When both the web and
    ''' the slab concrete are set, it uses the name with the smaller first two-digit number.
    ''' Otherwise it uses the first concrete of the design code.
    ''' </summary>
    Private Sub Init()
        m_Position = DirectCast(m_ViewController.Model, HitPosition)
        If m_Position.GeneralStatements.Concrete IsNot Nothing And
       m_Position.GeneralStatements.ConcreteSlab IsNot Nothing Then
            Dim pattern = "(\d{2})"
            ' Example: a slab name "C25/30" and a web name "C30/37" give 25 and 30, so the slab
            ' name is chosen. Equal numbers fall to the web name.
            Dim fckDecke = Convert.ToInt16(Regex.Match(m_Position.GeneralStatements.ConcreteSlab.Name, pattern).Groups(1).Value)
            Dim fckSteg As Integer = Convert.ToInt16(Regex.Match(m_Position.GeneralStatements.Concrete.Name, pattern).Groups(1).Value)
            If fckDecke < fckSteg Then
                m_Concrete = m_Position.GeneralStatements.ConcreteSlab.Name.Trim
            Else
                m_Concrete = m_Position.GeneralStatements.Concrete.Name.Trim
            End If
        Else
            ' When the code is Nothing, m_Concrete keeps whatever value an earlier Analyze call
            ' left in it.
            Dim code = DirectCast(m_serviceContainer.GetService(Of IDesignCodeService)().Code, DesignCode)
            If code IsNot Nothing Then
                m_Concrete = code.Concrete(0).Name
            End If
        End If

    End Sub

    Private ReadOnly m_serviceContainer As IServiceProvider
    Private m_GraphicDataBase As IHitGraphicDataBase
    ''' <summary>
    ''' Set by DoElementChange and read by the loop condition in Analyze.
    ''' </summary>
    Private _ElementChanged As Boolean = False
    ''' <summary>
    ''' Sum of the CSB group of the type strings and of the non-mirrored DLS entries. m_nCSB_n below
    ''' counts the mirrored ones. Both feed the CSB numbers of the token.
    ''' </summary>
    Private m_nCSB_p As Integer = 0
    Private m_nCSB_n As Integer = 0
    Private m_nTB As Integer = 0
    Private m_nSB As Integer = 0
    ''' <summary>
    ''' Rotation and diameter of the shear bar, taken from the last element whose graphic carries a
    ''' shear reinforcement list. They stay 0 when no element has one.
    ''' </summary>
    Private m_alphaSB As Double = 0
    Private m_dsSB As Double = 0

    ''' <summary>
    ''' Resets every counter, then adds up the bars of each element according to the Type group of
    ''' its type string. Which group feeds which counter depends on the type. MV/MVX/MVXL add Stab
    ''' to m_nTB, ZV/ZVX/ZD/ZDX add Stab to m_nSB, and DD/DDL/DVL add CSB to m_nSB. MD and ZD/ZDX
    ''' count CSB from the DLS list in the graphic instead of the type string.
    ''' </summary>
    Private Sub ElementsCount(layingSectionSegment As ILayingSectionSegment)

        m_nCSB_p = 0
        m_nCSB_n = 0

        m_nTB = 0
        m_nSB = 0

        m_alphaSB = 0
        m_dsSB = 0

        ' A new token is attached on every pass, so results from an earlier failed pass never
        ' carry over. ResidualCarryingCapacity later fills this same object.
        Dim tag As New LayingSectionNLHIT2Token
        layingSectionSegment.Token = tag

        For Each item In layingSectionSegment.ElementList
            Dim match = reg.Match(item.Element.Type)
            Dim g = m_GraphicDataBase.GetGraphicElement(item.Element)
            ' Elements whose type does not fit the pattern, or that have no graphic, add nothing
            ' to any counter.
            If Not match.Success Or g Is Nothing Then Continue For
            Select Case match.Groups("Type").Value
                Case "MV", "MVX"
                    m_nTB += Convert.ToInt32(match.Groups("Stab").Value)
                    m_nCSB_p += Convert.ToInt32(match.Groups("CSB").Value)
                ' The counts are added before the graphic lookup, so an MVXL element without a
                ' shear list still counts its bars and only skips the diameter and angle.
                Case "MVXL"
                    m_nTB += Convert.ToInt32(match.Groups("Stab").Value)
                    m_nCSB_p += Convert.ToInt32(match.Groups("CSB").Value)
                    m_nSB += Convert.ToInt32(match.Groups("MVXL_SB").Value)

                    Dim slist = g.Items.OfType(Of IShearReinforcementList).FirstOrDefault
                    If slist Is Nothing Then Continue For
                    Dim shearBar = slist.FirstOrDefault
                    If shearBar Is Nothing Then Continue For
                    m_dsSB = shearBar.Diameter
                    ' Takes the first length part turned by more than 5. When no part qualifies,
                    ' FirstOrDefault gives 0.
                    m_alphaSB = shearBar.Part.OfType(Of IShearReinforcementPartLength).Where(Function(n) n.Rotation > 5).Select(Function(n) n.Rotation).FirstOrDefault()

                ' The tension bar count comes from the type string, while the CSB count comes from
                ' the graphic. Example: three non-mirrored and one mirrored DLS entry add 3 to
                ' m_nCSB_p and 1 to m_nCSB_n.
                Case "MD"
                    m_nTB += Convert.ToInt32(match.Groups("Stab").Value)

                    Dim dsl = g.Items.OfType(Of IDSLs).FirstOrDefault
                    If dsl Is Nothing Then Continue For
                    m_nCSB_p += dsl.DLSList.Where(Function(n) n.Mirrored = False).Count
                    m_nCSB_n += dsl.DLSList.Where(Function(n) n.Mirrored = True).Count

                ' Unlike MVXL, a missing shear list here does not skip the counting that follows.
                Case "ZV", "ZVX"

                    Dim slist = g.Items.OfType(Of IShearReinforcementList).FirstOrDefault
                    If slist IsNot Nothing Then
                        Dim shearBar = slist.FirstOrDefault
                        If shearBar IsNot Nothing Then
                            m_dsSB = shearBar.Diameter
                            m_alphaSB = shearBar.Part.OfType(Of IShearReinforcementPartLength).
                            Where(Function(n) n.Rotation > 5).
                            Select(Function(n) n.Rotation). _
                            FirstOrDefault()
                        End If

                    End If

                    m_nSB += Convert.ToInt32(match.Groups("Stab").Value)
                    m_nCSB_p += Convert.ToInt32(match.Groups("CSB").Value)
                ' A missing DLS list skips only the CSB counting. The shear bar count has already
                ' been added.
                Case "ZD", "ZDX"
                    Dim slist = g.Items.OfType(Of IShearReinforcementList).FirstOrDefault
                    If slist IsNot Nothing Then
                        Dim shearBar = slist.FirstOrDefault
                        If shearBar IsNot Nothing Then
                            m_dsSB = shearBar.Diameter
                            m_alphaSB = shearBar.Part.OfType(Of IShearReinforcementPartLength).Where(Function(n) n.Rotation > 5).Select(Function(n) n.Rotation).FirstOrDefault()
                        End If
                    End If

                    m_nSB += Convert.ToInt32(match.Groups("Stab").Value)
                    Dim dsl = g.Items.OfType(Of IDSLs).FirstOrDefault()
                    If dsl Is Nothing Then Continue For
                    m_nCSB_p += dsl.DLSList.Where(Function(n) n.Mirrored = False).Count
                    m_nCSB_n += dsl.DLSList.Where(Function(n) n.Mirrored = True).Count
                ' For these types the CSB group of the type string is counted as shear bars, and
                ' no CSB counter is touched.
                Case "DD", "DDL", "DVL"
                    Dim slist = g.Items.OfType(Of IShearReinforcementList).FirstOrDefault
                    If slist IsNot Nothing Then
                        Dim shearBar = slist.FirstOrDefault
                        If shearBar IsNot Nothing Then
                            m_dsSB = shearBar.Diameter
                            m_alphaSB = shearBar.Part.OfType(Of IShearReinforcementPartLength).
                            Where(Function(n) n.Rotation > 5).
                            Select(Function(n) n.Rotation). _
                            FirstOrDefault()
                        End If
                    End If

                    m_nTB += Convert.ToInt32(match.Groups("Stab").Value)
                    m_nSB += Convert.ToInt32(match.Groups("CSB").Value)

            End Select
        Next

        With tag
            ' CSBCount is the total of both directions. Example: 4 non-mirrored and 2 mirrored
            ' give 6.
            .CSBCount = m_nCSB_p + m_nCSB_n
            .CSB_p = m_nCSB_p
            .CSB_n = m_nCSB_n
            .ShearBarCount = m_nSB
            .TensionBarCount = m_nTB
        End With
    End Sub


    ''' <summary>
    ''' Returns whether the segment passes, based on the first main type found in the order MVX,
    ''' ZVX, ZDX, DD, DDL, DVL, MVXL. Each branch runs the calculation once with one fewer bar of
    ''' one kind and once with one fewer of the other kind. The variant with the larger Beta is
    ''' written to the token, and the token's IsSuccessful is returned.
    ''' </summary>
    Private Function ResidualCarryingCapacity(layingSectionSegment As ILayingSectionSegment) As Boolean
        Dim tag As LayingSectionNLHIT2Token
        Dim result As Boolean = True
        Dim M_p, M_n, V_p, V_n As Double
        ' All four values start at 0 and come back clamped: M_p and V_p are 0 or more, while M_n
        ' and V_n are 0 or less.
        SetInternalForces(layingSectionSegment, M_p, M_n, V_p, V_n)

        Dim geometryCaseSlab = DirectCast(m_Position.Geometry.GetComponent(Of CaseSlabGeomerie)(), CaseSlabGeomerie)
        Dim slabHeiht As Double = DirectCast(m_Position.Geometry.GetComponent(Of hHitGeometry)(), hHitGeometry).hHIT(Linear.mm)
        ' The depth d is the slab height minus the nominal cover, both in mm. Example: 200 mm and
        ' 30 mm give 170 mm.
        Dim d = slabHeiht - geometryCaseSlab.nomC(Linear.mm)
        ' This is the token ElementsCount attached in the same pass, which is why the counting
        ' step must come first.
        tag = layingSectionSegment.Token
        ' Without a slab concrete, the concrete chosen in Init is used for the slab as well.
        Dim slabConcrete As String = If(m_Position.GeneralStatements.ConcreteSlab IsNot Nothing, m_Position.GeneralStatements.ConcreteSlab.Name, m_Concrete)
        'fest abgebildete Typen
        If layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "MVX").Any() Then
            ' The lambda captures M_n and V_n as variables, so the absolute values assigned below
            ' are the ones it writes into the token.
            Dim compareFunc = Function(calc As ResistanceCalculation) As Boolean
                                  tag.MainType = "MVX"
                                  tag.AsTprov.Value(Surface.mm2) = calc.Asprov_1M
                                  tag.AsTreq.Value(Surface.mm2) = calc.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calc.FcEd
                                  tag.FcRd.Value(Pointload.N) = calc.FcEd
                                  tag.MEd.Value(PointMoment.kNm) = M_p
                                  tag.MRd.Value(PointMoment.kNm) = calc.MRd
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.VRd.Value(Pointload.kN) = calc.VRd
                                  tag.VEd_n.Value(Pointload.kN) = V_n
                                  tag.VRd_n.Value(Pointload.kN) = -calc.VRd_Minus
                                  tag.MRd_n.Value(PointMoment.kNm) = -calc.MRd_Minus
                                  tag.Beta = calc.Beta
                                  Return tag.IsSuccessful
                              End Function

            M_n = Math.Abs(M_n)
            V_n = Math.Abs(V_n)
            ' The first variant drops one tension bar and the second drops one CSB. The values 12
            ' here and 14 or 10.5 further down are fixed arguments of the calculations.
            m_ResistanceCalculation1.CalculationMVX(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB - 1, m_nCSB_p, 12, M_n, V_n, V_p)
            m_ResistanceCalculation2.CalculationMVX(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB, m_nCSB_p - 1, 12, M_n, V_n, V_p)
            ' Both Betas are rounded to five places, and the first wins only when it is higher by
            ' more than 0.000001. Example: 0.81235 against 0.81235 is a tie and selects the second
            ' calculation.
            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(m_ResistanceCalculation2.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1)
            Else
                result = compareFunc(m_ResistanceCalculation2)
            End If

        ElseIf layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "ZVX").Any() Then
            Dim compareFunc = Function(calc As ResistanceCalculation) As Boolean
                                  tag.MainType = "ZVX"
                                  tag.AsSprov.Value(Surface.mm2) = calc.Asprov_1M
                                  tag.AsSreq.Value(Surface.mm2) = calc.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calc.FcEd
                                  tag.FcRd.Value(Pointload.N) = calc.FcEd
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.VRd.Value(Pointload.kN) = calc.VRd
                                  tag.dsSB.Value(Linear.mm) = m_dsSB
                                  tag.Beta = calc.Beta
                                  Return tag.IsSuccessful
                              End Function

            ' Only V_n is made positive here. The first variant drops one shear bar and the second
            ' drops one CSB.
            V_n = Math.Abs(V_n)
            m_ResistanceCalculation1.CalculationZVX(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, m_nSB - 1, m_nCSB_p, m_dsSB, m_alphaSB, V_n)
            m_ResistanceCalculation2.CalculationZVX(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, m_nSB, m_nCSB_p - 1, m_dsSB, m_alphaSB, V_n)
            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(m_ResistanceCalculation2.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1)
            Else
                result = compareFunc(m_ResistanceCalculation2)
            End If

        ElseIf layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "ZDX").Any() Then
            ' The shear resistances are the smaller of the two variants, while the areas, forces
            ' and Beta come from the variant that was selected.
            Dim compareFunc = Function(calc1 As ResistanceCalculation, calc2 As ResistanceCalculation) As Boolean
                                  tag.MainType = "ZDX"
                                  tag.AsSprov.Value(Surface.mm2) = calc1.Asprov_1M
                                  tag.AsSreq.Value(Surface.mm2) = calc1.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calc1.FcEd
                                  tag.FcRd.Value(Pointload.N) = calc1.FcEd
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.VRd.Value(Pointload.kN) = Math.Min(calc1.VRd, calc2.VRd)
                                  tag.VEd_n.Value(Pointload.kN) = V_n
                                  tag.VRd_n.Value(Pointload.kN) = -Math.Min(calc1.VRd_Minus, calc2.VRd_Minus)
                                  tag.MRd_n.Value(PointMoment.kNm) = 0.0
                                  tag.FcEd_n.Value(Pointload.N) = calc1.FcEd_Minus
                                  tag.AsSreq_n.Value(Surface.mm2) = calc1.Asreq_1M_Minus
                                  tag.AsSprov_n.Value(Surface.mm2) = calc1.Asprov_1M_Minus
                                  tag.dsSB.Value(Linear.mm) = m_dsSB
                                  tag.Beta = calc1.Beta
                                  Return tag.IsSuccessful
                              End Function
            ' V_p is already 0 or more after SetInternalForces, so taking the absolute value
            ' leaves it unchanged. M_n is passed still 0 or negative.
            V_p = Math.Abs(V_p)
            m_ResistanceCalculation1.CalculationZDX(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, slabHeiht, m_nSB - 1, m_nCSB_p, m_dsSB, m_alphaSB, V_p, M_n)
            m_ResistanceCalculation2.CalculationZDX(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, slabHeiht, m_nSB, m_nCSB_p - 1, m_dsSB, m_alphaSB, V_p, M_n)
            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(m_ResistanceCalculation2.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1, m_ResistanceCalculation2)
            Else
                result = compareFunc(m_ResistanceCalculation2, m_ResistanceCalculation1)
            End If

        ElseIf layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "DD").Any() Then
            ' Same selection as the other branches, but the resistances are the smaller value of
            ' both variants. M_n and V_n are not made positive here, so the token receives them as
            ' 0 or negative.
            Dim compareFunc = Function(calcMaxBeta As ResistanceCalculation, calcMinBeta As ResistanceCalculation) As Boolean
                                  tag.MainType = "DD"
                                  tag.AsSprov.Value(Surface.mm2) = calcMaxBeta.Asprov_1M
                                  tag.AsSreq.Value(Surface.mm2) = calcMaxBeta.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calcMaxBeta.FcEd
                                  tag.FcRd.Value(Pointload.N) = calcMaxBeta.FcEd
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.VRd.Value(Pointload.kN) = Math.Min(calcMaxBeta.VRd, calcMinBeta.VRd)
                                  tag.MEd.Value(PointMoment.kNm) = M_p
                                  tag.MRd.Value(PointMoment.kNm) = Math.Min(calcMaxBeta.MRd, calcMinBeta.MRd)
                                  tag.VEd_n.Value(Pointload.kN) = V_n
                                  ' Negative-side resistances are stored as negative numbers.
                                  ' Example: VRd_Minus values of -40 and 35 give Min(40, 35) = 35,
                                  ' stored as -35.
                                  tag.VRd_n.Value(Pointload.kN) = -Math.Min(Math.Abs(calcMaxBeta.VRd_Minus), Math.Abs(calcMinBeta.VRd_Minus))
                                  tag.MRd_n.Value(PointMoment.kNm) = -Math.Min(Math.Abs(calcMaxBeta.MRd_Minus), Math.Abs(calcMinBeta.MRd_Minus))
                                  tag.FcEd_n.Value(Pointload.N) = calcMaxBeta.FcEd_Minus
                                  tag.AsSreq_n.Value(Surface.mm2) = calcMaxBeta.Asreq_1M_Minus
                                  tag.MEd_n.Value(PointMoment.kNm) = M_n
                                  tag.dsSB.Value(Linear.mm) = m_dsSB
                                  tag.Beta = calcMaxBeta.Beta
                                  Return tag.IsSuccessful
                              End Function

            ' The DD-family calculations take neither the slab concrete nor any force. The first
            ' variant drops one tension bar and the second drops one shear bar.
            m_ResistanceCalculation1.CalculationDD(m_Concrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB - 1, m_nSB, 12, m_dsSB, m_alphaSB)
            m_ResistanceCalculation2.CalculationDD(m_Concrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB, m_nSB - 1, 12, m_dsSB, m_alphaSB)
            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(m_ResistanceCalculation2.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1, m_ResistanceCalculation2)
            Else
                result = compareFunc(m_ResistanceCalculation2, m_ResistanceCalculation1)
            End If

        ElseIf layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "DDL").Any() Then
            Dim compareFunc = Function(calcMaxBeta As ResistanceCalculation, calcMinBeta As ResistanceCalculation) As Boolean
                                  tag.MainType = "DDL"
                                  tag.AsSprov.Value(Surface.mm2) = calcMaxBeta.Asprov_1M
                                  tag.AsSreq.Value(Surface.mm2) = calcMaxBeta.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calcMaxBeta.FcEd
                                  tag.FcRd.Value(Pointload.N) = calcMaxBeta.FcEd
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.VRd.Value(Pointload.kN) = Math.Min(calcMaxBeta.VRd, calcMinBeta.VRd)
                                  tag.MEd.Value(PointMoment.kNm) = M_p
                                  tag.MRd.Value(PointMoment.kNm) = Math.Min(calcMaxBeta.MRd, calcMinBeta.MRd)
                                  tag.VEd_n.Value(Pointload.kN) = V_n
                                  tag.VRd_n.Value(Pointload.kN) = -Math.Min(Math.Abs(calcMaxBeta.VRd_Minus), Math.Abs(calcMinBeta.VRd_Minus))
                                  tag.MRd_n.Value(PointMoment.kNm) = -Math.Min(Math.Abs(calcMaxBeta.MRd_Minus), Math.Abs(calcMinBeta.MRd_Minus))
                                  tag.FcEd_n.Value(Pointload.N) = calcMaxBeta.FcEd_Minus
                                  tag.AsSreq_n.Value(Surface.mm2) = calcMaxBeta.Asreq_1M_Minus
                                  tag.MEd_n.Value(PointMoment.kNm) = M_n
                                  tag.dsSB.Value(Linear.mm) = m_dsSB
                                  ' The 14 written to dsTB is the same value passed to
                                  ' CalculationDD in this branch.
                                  tag.dsTB.Value(Linear.mm) = 14
                                  tag.Beta = calcMaxBeta.Beta
                                  Return tag.IsSuccessful
                              End Function

            m_ResistanceCalculation1.CalculationDD(m_Concrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB - 1, m_nSB, 14, m_dsSB, m_alphaSB)
            m_ResistanceCalculation2.CalculationDD(m_Concrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB, m_nSB - 1, 14, m_dsSB, m_alphaSB)

            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(m_ResistanceCalculation2.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1, m_ResistanceCalculation2)
            Else
                result = compareFunc(m_ResistanceCalculation2, m_ResistanceCalculation1)
            End If

        ElseIf layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "DVL").Any() Then
            Dim compareFunc = Function(calcMaxBeta As ResistanceCalculation, calcMinBeta As ResistanceCalculation) As Boolean
                                  tag.MainType = "DVL"
                                  tag.AsSprov.Value(Surface.mm2) = calcMaxBeta.Asprov_1M
                                  tag.AsSreq.Value(Surface.mm2) = calcMaxBeta.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calcMaxBeta.FcEd
                                  tag.FcRd.Value(Pointload.N) = calcMaxBeta.FcEd
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.VRd.Value(Pointload.kN) = Math.Min(calcMaxBeta.VRd, calcMinBeta.VRd)
                                  tag.MEd.Value(PointMoment.kNm) = M_p
                                  tag.MRd.Value(PointMoment.kNm) = Math.Min(calcMaxBeta.MRd, calcMinBeta.MRd)
                                  tag.VEd_n.Value(Pointload.kN) = V_n
                                  tag.VRd_n.Value(Pointload.kN) = -Math.Min(Math.Abs(calcMaxBeta.VRd_Minus), Math.Abs(calcMinBeta.VRd_Minus))
                                  tag.MRd_n.Value(PointMoment.kNm) = -Math.Min(Math.Abs(calcMaxBeta.MRd_Minus), Math.Abs(calcMinBeta.MRd_Minus))
                                  tag.FcEd_n.Value(Pointload.N) = calcMaxBeta.FcEd_Minus
                                  tag.AsSreq_n.Value(Surface.mm2) = calcMaxBeta.Asreq_1M_Minus
                                  tag.MEd_n.Value(PointMoment.kNm) = M_n
                                  tag.dsSB.Value(Linear.mm) = m_dsSB
                                  tag.dsTB.Value(Linear.mm) = 14
                                  tag.Beta = calcMaxBeta.Beta
                                  Return tag.IsSuccessful
                              End Function

            m_ResistanceCalculation1.CalculationDD(m_Concrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB - 1, m_nSB, 14, m_dsSB, m_alphaSB)
            m_ResistanceCalculation2.CalculationDD(m_Concrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB, m_nSB - 1, 14, m_dsSB, m_alphaSB)
            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(m_ResistanceCalculation2.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1, m_ResistanceCalculation2)
            Else
                result = compareFunc(m_ResistanceCalculation2, m_ResistanceCalculation1)
            End If

        ElseIf layingSectionSegment.ElementList.Where(Function(n) n.Element.MainType = "MVXL").Any() Then
            ' MVXL fills both tension and shear areas and the negative-side values. It takes the
            ' negative resistances from the single selected calculation instead of a minimum.
            Dim compareFunc = Function(calc As ResistanceCalculation) As Boolean
                                  tag.MainType = "MVXL"
                                  tag.AsTprov.Value(Surface.mm2) = calc.AsTprov_1M
                                  tag.AsTreq.Value(Surface.mm2) = calc.AsTreq_1M
                                  tag.AsSprov.Value(Surface.mm2) = calc.Asprov_1M
                                  tag.AsSreq.Value(Surface.mm2) = calc.Asreq_1M
                                  tag.FcEd.Value(Pointload.N) = calc.FcEd
                                  tag.FcRd.Value(Pointload.N) = calc.FcEd
                                  tag.MEd.Value(PointMoment.kNm) = M_p
                                  tag.VEd.Value(Pointload.kN) = V_p
                                  tag.AsTreq_n.Value(Surface.mm2) = calc.Asreq_1M_Minus
                                  tag.AsTprov_n.Value(Surface.mm2) = calc.Asprov_1M_Minus
                                  tag.VEd_n.Value(Pointload.kN) = V_n
                                  tag.VRd_n.Value(Pointload.kN) = -calc.VRd_Minus
                                  tag.MRd_n.Value(PointMoment.kNm) = -calc.MRd_Minus
                                  tag.FcEd_n.Value(Pointload.N) = calc.FcEd_Minus
                                  tag.FcRd_n.Value(Pointload.N) = calc.FcEd_Minus
                                  tag.dsSB.Value(Linear.mm) = m_dsSB
                                  tag.Beta = calc.Beta
                                  Return tag.IsSuccessful
                              End Function

            M_n = Math.Abs(M_n)
            V_n = Math.Abs(V_n)
            ' There are three variants, each dropping one bar: a tension bar, a CSB and a shear
            ' bar, in that order.
            m_ResistanceCalculation1.CalculationMVXL(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB - 1, 10.5, m_nCSB_p, m_nSB, m_dsSB, m_alphaSB, M_n, V_n, V_p)
            m_ResistanceCalculation2.CalculationMVXL(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB, 10.5, m_nCSB_p - 1, m_nSB, m_dsSB, m_alphaSB, M_n, V_n, V_p)
            m_ResistanceCalculation3.CalculationMVXL(m_Concrete, slabConcrete, m_Position.GeneralStatements.InsulatingWidth, layingSectionSegment.Length, d, m_nTB, 10.5, m_nCSB_p, m_nSB - 1, m_dsSB, m_alphaSB, M_n, V_n, V_p)
            ' The first variant wins only against the larger Beta of the other two, and the second
            ' only against the third. Example: Betas 0.7, 0.9 and 0.9 select the third
            ' calculation.
            If Math.Round(m_ResistanceCalculation1.Beta, 5) > Math.Round(Math.Max(m_ResistanceCalculation2.Beta, m_ResistanceCalculation3.Beta), 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation1)
            ElseIf Math.Round(m_ResistanceCalculation2.Beta, 5) > Math.Round(m_ResistanceCalculation3.Beta, 5) + 0.000001 Then
                result = compareFunc(m_ResistanceCalculation2)
            Else
                result = compareFunc(m_ResistanceCalculation3)
            End If
            ' IsSuccessful has already been evaluated above. The areas reported afterwards come
            ' from the tension-bar variant for tension and from the shear-bar variant for shear,
            ' whichever variant was selected.
            tag.AsTprov.Value(Surface.mm2) = m_ResistanceCalculation1.AsTprov_1M
            tag.AsTreq.Value(Surface.mm2) = m_ResistanceCalculation1.AsTreq_1M
            tag.AsSprov.Value(Surface.mm2) = m_ResistanceCalculation3.Asprov_1M
            tag.AsSreq.Value(Surface.mm2) = m_ResistanceCalculation3.Asreq_1M
            tag.AsTreq_n.Value(Surface.mm2) = m_ResistanceCalculation1.Asreq_1M_Minus
            tag.AsTprov_n.Value(Surface.mm2) = m_ResistanceCalculation1.Asprov_1M_Minus

        End If
        ' When no element has one of the listed main types, the result stays True and no element
        ' change follows.
        Return result
    End Function

    ''' <summary>
    ''' Removes each non-FK item's current element from its candidate list and selects a
    ''' replacement. When an item has no candidates left, its element becomes Nothing and the whole
    ''' segment list is cleared. The method returns right away, so the For Each over that list does
    ''' not continue.
    ''' </summary>
    Private Sub DoElementChange(layingSectionSegment As ILayingSectionSegment)
        For Each item As ISelectableHitElement(Of IHit2Element) In layingSectionSegment.ElementList
            ' FK elements are never replaced and do not set the change flag.
            If item.Element.MainType = "FK" Then Continue For
            item.ElementList.Remove(item.Element)
            If item.ElementList.Count <= 0 Then
                item.Element = Nothing
                layingSectionSegment.ElementList.Clear()
                Return
            Else
                ' When the pass counted no CSB at all, a candidate whose type string has CSB group
                ' "00" is preferred. Example: with remaining types "HIT-HP MV-1002-20-100-30" and
                ' "HIT-HP MV-1000-20-100-30", the second is chosen.
                If (m_nCSB_p + m_nCSB_n) = 0 Then
                    Dim list = item.ElementList.Where(Function(n As IHit2Element)
                                                          Dim m = reg.Match(n.Type)
                                                          Return m.Success AndAlso Convert.ToInt32(m.Groups("CSB").Value) = 0
                                                      End Function)
                    If list.Count > 0 Then
                        item.Element = list.First
                    Else
                        item.Element = item.ElementList(0)
                    End If
                Else
                    item.Element = item.ElementList(0)
                End If
                ' Any replacement sets this, even when earlier items were already replaced in the
                ' same pass, so Analyze runs again.
                _ElementChanged = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads the design forces of the segment from the first laying strategy of the matching sub
    ''' laying section. How the forces are read depends on how many combination groups that strategy
    ''' has. The results are then clamped to their signs.
    ''' </summary>
    Private Sub SetInternalForces(layingSectionSegment As ILayingSectionSegment, ByRef M_p As Double, ByRef M_n As Double, ByRef V_p As Double, ByRef V_n As Double)
        Dim index = DirectCast(layingSection.Token, LayingSectionSegmentListToken).IndexOf(layingSectionSegment)
        Dim index2 = 0
        M_p = 0.0
        V_n = 0.0
        ' With several sub laying sections, the segment at position index uses the entry at index
        ' + 1. With only one, entry 0 is used.
        If layingSection.SubLayingSectionList.Count > 1 Then
            index2 = index + 1
        Else
            'Halbtafel nicht vorhanden
        End If

        ' When the first strategy is not a LayingSectionStrategyBase, all four values stay 0 and
        ' the clamping leaves them at 0.
        If TypeOf layingSection.SubLayingSectionList(index2).LayingStrategyList(0) Is LayingSectionStrategyBase Then
            Dim strategy = DirectCast(layingSection.SubLayingSectionList(index2).LayingStrategyList(0), LayingSectionStrategyBase)
            Select Case strategy.CombiGroupMVList.Count
                ' With one group, the final values are the Mex and Vex extremes divided by 1.35.
                Case 1
                    M_n = strategy.CombiGroupMVList(0).M / 1.35
                    V_p = strategy.CombiGroupMVList(0).V / 1.35
                    M_p = strategy.CombiGroupMVList(0).Mex.Max / 1.35
                    V_p = strategy.CombiGroupMVList(0).Vex.Max / 1.35
                    M_n = strategy.CombiGroupMVList(0).Mex.Min / 1.35
                    V_n = strategy.CombiGroupMVList(0).Vex.Min / 1.35
                ' With two groups, the extremes of the second group are used without dividing by
                ' 1.35.
                Case 2
                    M_p = strategy.CombiGroupMVList(1).Mex.Max
                    V_p = strategy.CombiGroupMVList(1).Vex.Max
                    M_n = strategy.CombiGroupMVList(1).Mex.Min
                    V_n = strategy.CombiGroupMVList(1).Vex.Min
                ' With four groups, the largest and smallest M and V across all groups are used,
                ' each divided by 1.35. Example: M values 27, -13.5, 5 and 0 give M_p = 20 and M_n
                ' = -10.
                Case 4
                    M_p = strategy.CombiGroupMVList.Max(Function(n) n.M) / 1.35
                    M_n = strategy.CombiGroupMVList.Min(Function(n) n.M) / 1.35
                    V_p = strategy.CombiGroupMVList.Max(Function(n) n.V) / 1.35
                    V_n = strategy.CombiGroupMVList.Min(Function(n) n.V) / 1.35
                ' Any other group count leaves all four values at 0, since M_p and V_n were zeroed
                ' above.
                Case Else
                    M_n = 0.0
                    V_p = 0.0
            End Select
        End If
        ' Example: a Mex.Max of -5 ends as M_p = 0, and a Vex.Min of 3 ends as V_n = 0.
        M_p = Math.Max(M_p, 0.0)
        M_n = Math.Min(M_n, 0.0)
        V_p = Math.Max(V_p, 0.0)
        V_n = Math.Min(V_n, 0.0)
    End Sub

    ''' <summary>
    ''' Rebuilds the summary with one entry per distinct element type. Each entry takes its shear
    ''' figures from the element of that type with the highest utiliz_V and its bending figures from
    ''' the one with the highest utiliz_M. Count is how many items of the segment carry that type.
    ''' </summary>
    Private Sub CreateSumList(layingSectionSegment As ILayingSectionSegment)

        layingSectionSegment.SumElementList.Clear()

        ' Items whose element became Nothing in DoElementChange give no type and so get no entry.
        For Each item In (From n In layingSectionSegment.ElementList.OfType(Of ISelectableHitElement)() Where n.Element IsNot Nothing Select n.Element.Type).Distinct()
            Dim sublist = (From n In layingSectionSegment.ElementList.OfType(Of ISelectableHitElement(Of IHit2Element)) Where n.Element.Type.Equals(item) Order By n.Element.utiliz_V Descending).ToList
            Dim tmpSumListMax = (From n In layingSectionSegment.ElementList.OfType(Of ISelectableHitElement(Of IHit2Element)) Where n.Element.Type.Equals(item) Order By n.Element.utiliz_M Descending).ToList
            ' The summary is built from the item with the highest shear utilisation. Both sorted
            ' lists hold at least one item, because the type was taken from this same list.
            Dim sum As IHit2SumElements = New Hit2SumElements(sublist(0))

            ' Take infos for V also from Element with greatest Utilization V (shear)
            sum.LoadFactor = sublist(0).Element.LoadFactor
            sum.utiliz_V = sublist(0).Element.utiliz_V
            sum.V_to_utiliz_V = sublist(0).Element.V_to_utiliz_V
            sum.VRes_to_utiliz_V = sublist(0).Element.VRes_to_utiliz_V

            ' Take infos for M also from Element with greatest Utilization M (bending)
            sum.LoadFactor = tmpSumListMax(0).Element.LoadFactor
            ' LoadFactor is assigned twice, so the value that remains comes from this
            ' highest-bending element.
            sum.utiliz_M = tmpSumListMax(0).Element.utiliz_M
            sum.M_to_utiliz_M = tmpSumListMax(0).Element.M_to_utiliz_M
            sum.MRes_to_utiliz_M = tmpSumListMax(0).Element.MRes_to_utiliz_M

            'anzahl der Elemente zählen
            sum.Count = sublist.Count
            ' Example: three items of one type give one entry with Count 3.
            layingSectionSegment.SumElementList.Add(sum)
        Next
    End Sub
#End Region

#Region "Feldnamen"
    Private m_ViewController As IViewController
    Private m_Position As HitPosition
    Private m_Concrete As String
#End Region

    ''' <summary>
    ''' Working instances compared by ResidualCarryingCapacity and reused on every pass. The third
    ''' one is used only in the MVXL branch.
    ''' </summary>
    Dim m_ResistanceCalculation1 As New ResistanceCalculation
    Dim m_ResistanceCalculation2 As New ResistanceCalculation
    Dim m_ResistanceCalculation3 As New ResistanceCalculation

    ''' <summary>
    ''' Example: "HIT-HP MVXL-0806-22-100-30-0410" gives Type MVXL, Stab 08, CSB 06, Height 22,
    ''' Length 100, ConcreteCover 30, MVXL_SB 04 and MVXL_SbD 10. The optional parts must appear in
    ''' the listed order, and \z lets nothing follow.
    ''' </summary>
    Dim ComparePattern As String = "^HIT-(?<JointWidth>HP|SP) (?<Type>MV|MD|ZV|DD|DDL|DVL|ZD|MVX|MVXL|ZVX|ZDX)-(?<Stab>\d\d)(?<CSB>\d\d)-(?<Height>\d\d)-(?<Length>\d{2,3})-(?<ConcreteCover>\d\d)(-(?<MVXL_SB>\d\d)(?<MVXL_SbD>\d\d))?(-(?<QSds>\d\d))?(?<HightOffset>-(OD|OU) ?\d*)?(-ES)?(-SK)?\z"
    ''' <summary>
    ''' Built once per instance and shared by ElementsCount and DoElementChange.
    ''' </summary>
    Dim reg As New Regex(ComparePattern)

End Class
