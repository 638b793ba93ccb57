' Shared base for point-support laying-section strategies that size HIT elements from the FEM
' support reactions of a bearing. GetElementList runs the subclass's CreateElementList and returns
' _ElementList, which the protected Set...ElementList helpers fill from IHitDataBase lookups.
' FillCombiGroupMVList and SetBQshortElementList both install a FemSumPositivSumNegativPerSupport
' evaluator on _FEBearing. For each of Vz and M in turn, they call Evaluated and then read Result.
' FillCombiGroupMVList also records sign-change flags and the hit type classified by GetHitType.
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Services
Imports FentaVan.Extensions
Imports SellaVia.Math

<System.Serializable()> _
    Partial Public MustInherit Class FemPointSupportStratgy
        Inherits LayingSectionStrategyBase
        Implements IPointSupportLayingSectionStrategy

#Region "Fields"
        ''' <summary>
        ''' The helpers assign this only after a successful query, so a failed lookup leaves it
        ''' Nothing or at its previous value.
        ''' </summary>
        Protected _ElementList As List(Of ISelectableHitElement)
        Protected _Pos As HitPosition
        Protected _SupportReaction As IFemSupportReactionEvaluationStategy
        Protected _FEBearing As FemBearing
        Protected _GeoFemSync As GeoFEMSynchronization


        ''' <summary>
        ''' Set by FillCombiGroupMVList when the maximum and minimum of a group have opposite signs;
        ''' after the loop they hold the values of group 0, the last one processed.
        ''' </summary>
        Protected VSignChanged As Boolean = False
        Protected MSignChanged As Boolean = False
        Protected hitType As String
#End Region

#Region "Constructor"
        Public Sub New(ByVal serviceContainer As IServiceProvider, ByVal femBearing As FemBearing, ByVal sync As GeoFEMSynchronization)
            MyBase.New(serviceContainer)
            Me._FEBearing = femBearing
            Me._GeoFemSync = sync
        End Sub
#End Region

#Region "IHITSelectionStrategy"
        ''' <summary>
        ''' Must fill _ElementList; GetElementList calls it on every request before returning the
        ''' field.
        ''' </summary>
        Protected MustOverride Sub CreateElementList()
        Public Overrides Function GetElementList() As List(Of ISelectableHitElement)
            CreateElementList()
            Return _ElementList
        End Function
#End Region

#Region "Implements IFEMLayingSectionStrategy"

        ''' <summary>
        ''' True unless a subclass changes it; exposed through IsSelectionAsLineSupport.
        ''' </summary>
        Protected m_IsSelectionAsLineSupport As Boolean = True
        Public ReadOnly Property IsSelectionAsLineSupport As Boolean Implements HIT.Contract.iBearingLayingSectionStrategy.IsSelectionAsLineSupport
            Get
                Return m_IsSelectionAsLineSupport
            End Get
        End Property
        Public ReadOnly Property SupportLength As Double Implements iBearingLayingSectionStrategy.SupportLength
            Get
                Return _GeoFemSync.Geo.length
            End Get
        End Property


#End Region

#Region "private Methoden"

        ''' <summary>
        ''' Fills _ElementList with one or two BQshort pieces whose lengths add up to the rounded
        ''' support length, sharing the extreme loads over all combinations in proportion to piece
        ''' length.
        ''' </summary>
        Protected Sub SetBQshortElementList(ByVal hitType As String, ByVal h As Double, ByVal fireRes As String, ByVal incTopCoverConstructive As Integer)
            Dim data = m_serviceContainer.GetService(Of IHitDataBase)()

            ' The evaluator stays assigned to _FEBearing after this call.
            Dim reactionStrategy As IFemSupportReactionEvaluationStategy = New FemSumPositivSumNegativPerSupport
            _FEBearing.SupportReactionEvaluationStategy = reactionStrategy

            'Get the reaction.MinMax.Max = max of the Auflagerkraft Negativ or Positiv
            reactionStrategy.Evaluated(_FEBearing.CombinationValueList("Vz").Ex)
            Dim minmaxV As MinMax = reactionStrategy.Result

            ' Result is read before the next Evaluated call, since both quantities go through the
            ' same evaluator.
            reactionStrategy.Evaluated(_FEBearing.CombinationValueList("M").Ex)
            Dim minmaxM As MinMax = reactionStrategy.Result

            'Momentum abs(value)
            Dim vExtreme = minmaxV.Max
            ' vExtreme takes the shear extreme and mExtreme the moment extreme with the larger magnitude,
            ' keeping the sign. For example, Max 12 and Min -15 give -15.
            Dim mExtreme = minmaxM.Max
            If Math.Abs(minmaxV.Min) > Math.Abs(vExtreme) Then vExtreme = minmaxV.Min
            If Math.Abs(minmaxM.Min) > Math.Abs(mExtreme) Then mExtreme = minmaxM.Min

            ' Only rounded lengths equal to one of the cases below produce elements; any other
            ' value leaves _ElementList as it was.
            Dim ganz_l = MathPlus.Round(Of Integer)(_GeoFemSync.Geo.length, -1)

            Select Case ganz_l

                Case 300, 400, 500
                    Dim oneHit As ISelectableHitElement = Nothing
                    oneHit = data.GetSelectableElement(hitType, h, ganz_l, mExtreme, vExtreme, fireRes, 0, incTopCoverConstructive)
                    If oneHit IsNot Nothing Then
                        Me._ElementList = New List(Of ISelectableHitElement)
                        Me._ElementList.Add(oneHit)
                    End If

                ' Two equal 300 pieces each take half the load, the second cloned from the first;
                ' e.g. mExtreme 80 gives 40 per piece.
                Case 600
                    Dim oneHit As ISelectableHitElement = Nothing
                    oneHit = data.GetSelectableElement(hitType, h, 300, mExtreme / 2, vExtreme / 2, fireRes, 0, incTopCoverConstructive)
                    If oneHit IsNot Nothing Then
                        Me._ElementList = New List(Of ISelectableHitElement)
                        Me._ElementList.Add(oneHit)
                        Me._ElementList.Add(DirectCast(DirectCast(oneHit, ICloneable).Clone(), ISelectableHitElement))
                    End If

                Case 700
                    Dim oneHit As ISelectableHitElement = Nothing
                    ' 700 is split into a 300 piece and a 400 piece, and the load is shared by
                    ' length: 3/7 and 4/7. For example, mExtreme = 70 gives 30 and 40.
                    oneHit = data.GetSelectableElement(hitType, h, 300, mExtreme * 3 / 7, vExtreme * 3 / 7, fireRes, 0, incTopCoverConstructive)
                    ' If the 400 piece is not found, the list keeps only the 300 piece.
                    If oneHit IsNot Nothing Then
                        Me._ElementList = New List(Of ISelectableHitElement)
                        Me._ElementList.Add(oneHit)
                        Dim twoHit As ISelectableHitElement = Nothing
                        twoHit = data.GetSelectableElement(hitType, h, 400, mExtreme * 4 / 7, vExtreme * 4 / 7, fireRes, 0, incTopCoverConstructive)
                        If twoHit IsNot Nothing Then
                            Me._ElementList.Add(twoHit)
                        End If
                    End If

                ' Two equal 400 pieces each carry half the load, the second again cloned from the
                ' first.
                Case 800
                    Dim oneHit As ISelectableHitElement = Nothing
                    oneHit = data.GetSelectableElement(hitType, h, 400, mExtreme / 2, vExtreme / 2, fireRes, 0, incTopCoverConstructive)
                    If oneHit IsNot Nothing Then
                        Me._ElementList = New List(Of ISelectableHitElement)
                        Me._ElementList.Add(oneHit)
                        Me._ElementList.Add(DirectCast(DirectCast(oneHit, ICloneable).Clone(), ISelectableHitElement))
                    End If

                ' Split into a 400 piece and a 500 piece, with loads shared 4/9 and 5/9; e.g.
                ' mExtreme 90 gives 40 and 50. A missing 500 piece leaves only the 400 piece.
                Case 900
                    Dim oneHit As ISelectableHitElement = Nothing
                    oneHit = data.GetSelectableElement(hitType, h, 400, mExtreme * 4 / 9, vExtreme * 4 / 9, fireRes, 0, incTopCoverConstructive)
                    If oneHit IsNot Nothing Then
                        Me._ElementList = New List(Of ISelectableHitElement)
                        Me._ElementList.Add(oneHit)
                        Dim twoHit As ISelectableHitElement = Nothing
                        twoHit = data.GetSelectableElement(hitType, h, 500, mExtreme * 5 / 9, vExtreme * 5 / 9, fireRes, 0, incTopCoverConstructive)
                        If twoHit IsNot Nothing Then
                            Me._ElementList.Add(twoHit)
                        End If
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Looks up one module of the given type for the design moment and shear, then adds clones
        ''' for one module per started 200 of support length. E.g. a length of 450 gives 2.25,
        ''' rounded up to 3: the module plus two clones.
        ''' </summary>
        Protected Sub SetBXModElementList(ByVal hitType As String, ByVal h As Double, ByVal fireRes As String, _
                                          ByVal incTopCoverConstructive As Integer, ByVal defV As Double, ByVal defM As Double)
            'Suche das beste BX-Modul
            Dim data = m_serviceContainer.GetService(Of IHitDataBase)()
            Dim modul As ISelectableHitElement = Nothing
            modul = data.GetSelectableElement(hitType, h, defM, defV, fireRes, 0, incTopCoverConstructive) ' Das MomentModul
            If modul IsNot Nothing Then
                _ElementList = New List(Of ISelectableHitElement)
                _ElementList.Add(modul)

                Dim iElementCount As Integer = MathPlus.RoundUp(Of Integer)(_GeoFemSync.Geo.length / 200, 0)
                ' Starts at 2 because the first module is already in the list; a count of 1 or
                ' less adds no clones.
                For intI As Integer = 2 To iElementCount Step 1
                    _ElementList.Add(DirectCast(DirectCast(modul, ICloneable).Clone(), ISelectableHitElement))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Looks up a single element of type BD for the design moment and shear and, if found,
        ''' makes it the only list entry.
        ''' </summary>
        Protected Sub SetBDElementList(ByVal hitType As String, ByVal h As Double, ByVal fireRes As String, _
                                          ByVal incTopCoverConstructive As Integer, ByVal defV As Double, ByVal defM As Double)
            Dim data = m_serviceContainer.GetService(Of IHitDataBase)()
            Dim modBD As ISelectableHitElement = Nothing
            modBD = data.GetSelectableElement("BD", h, defM, defV, fireRes, 0, incTopCoverConstructive)
            If modBD IsNot Nothing Then
                _ElementList = New List(Of ISelectableHitElement)
                _ElementList.Add(modBD)
            End If
        End Sub
        ''' <summary>
        ''' Classifies by the moment range m and the minimum shear. Zero moment gives BQshort; a
        ''' moment range with no positive value gives BX-MOD for cast-in-situ or BF-MOD for
        ''' prefabricated slabs; any positive moment gives BD. A negative q.Min adds the +- prefix
        ''' except for BD; e.g. m from -20 to 0 with q.Min -5 on a cast-in-situ slab gives +-BX-MOD.
        ''' </summary>
        Protected Overridable Function GetHitType(ByVal m As MinMax, ByVal q As MinMax) As String
            Dim hitType As String
            If m.Max = 0.0 And m.Min = 0.0 Then
                If q.Min < 0.0 Then
                    hitType = "+-BQshort"
                Else
                    hitType = "BQshort"
                End If
            Else
                If m.Min <= 0.0 And m.Max <= 0.0 Then

                    Select Case _Pos.GeneralStatements.SlabType
                        Case SlabType.CastInSituSlab
                            If q.Min >= 0.0 Then
                                hitType = "BX-MOD"
                            Else
                                hitType = "+-BX-MOD"
                            End If
                        Case SlabType.PrefabricatedSlab
                            If q.Min >= 0.0 Then
                                hitType = "BF-MOD"
                            Else
                                hitType = "+-BF-MOD"
                            End If
                        ' Slab types other than the two listed return an empty string instead of a
                        ' type.
                        Case Else
                            Return String.Empty
                    End Select

                Else
                    hitType = "BD"
                End If

            End If

            Return hitType
        End Function


        ''' <summary>
        ''' Rebuilds CombiGroupMVList with one MaV per combination group, holding the signed
        ''' extremes of moment and shear and their full min/max ranges.
        ''' </summary>
        Public Overrides Sub FillCombiGroupMVList()
            CombiGroupMVList.Clear()
            _SupportReaction = New FemSumPositivSumNegativPerSupport
            _FEBearing.SupportReactionEvaluationStategy = _SupportReaction

            ' Max(1, ...) makes the loop run once for group 0 even when no groups are defined.
            ' Inserting each entry at index 0 while counting down leaves the list in ascending
            ' group order: for three groups, 2, 1 and 0 are inserted in turn, and the list reads
            ' 0, 1, 2.
            For i As Integer = Math.Max(1, FemBearingList.GetInstance.CombinationGroups.Count) - 1 To 0 Step -1
                'Get the reaction
                _SupportReaction.Evaluated(_FEBearing.CombinationValueList("Vz").ExFromGroup(i))
                Dim minmaxV As MinMax = _SupportReaction.Result

                _SupportReaction.Evaluated(_FEBearing.CombinationValueList("M").ExFromGroup(i))
                Dim minmaxM As MinMax = _SupportReaction.Result

                'Momentum abs(value)
                VSignChanged = Math.Abs(Math.Abs(minmaxV.Max + minmaxV.Min) - (Math.Abs(minmaxV.Max) + Math.Abs(minmaxV.Min))) > 0.001
                ' The flags compare |Max + Min| with |Max| + |Min|, which differ only for opposite
                ' signs; e.g. Max 5 and Min -3 give 2 against 8, so the flag is set, while 5 and 2
                ' give 7 and 7.
                MSignChanged = Math.Abs(Math.Abs(minmaxM.Max + minmaxM.Min) - (Math.Abs(minmaxM.Max) + Math.Abs(minmaxM.Min))) > 0.001

                Dim vExtreme = minmaxV.Max
                Dim mExtreme = minmaxM.Max
                If Math.Abs(minmaxV.Min) > Math.Abs(vExtreme) Then vExtreme = minmaxV.Min
                If Math.Abs(minmaxM.Min) > Math.Abs(mExtreme) Then mExtreme = minmaxM.Min

                ' hitType is overwritten on every pass, so after the loop it reflects group 0.
                hitType = GetHitType(minmaxM, minmaxV)
                CombiGroupMVList.Insert(0, New MaV(mExtreme, vExtreme, minmaxM, minmaxV))
            Next
        End Sub

#End Region
    End Class
