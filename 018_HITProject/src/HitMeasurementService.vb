' Holds the display units the HIT input uses for lengths, loads, moments and stiffnesses, and
' picks numeric format strings either by unit or by variable id. The constructor restores each
' unit from the stored settings and builds id lists that tie each variable to one unit property.
' Each setter writes the new unit's symbol back under the same settings key and raises
' MeasureUnitChanged with the property name. Format and ValueToStringWithFormat route an id
' through those lists in a fixed order to a per-quantity format helper, so the result follows
' whatever unit is current at call time. Units must be changed through the properties, not the
' fields, for the settings and listeners to stay in step.
Imports System.ComponentModel
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports SellaVia

Class HitMeasurementService
    Implements IHitMeasurementService

#Region "Fields"
    ''' <summary>
    ''' Unit used only for the h1 id. The hHIT id itself is listed with the main linear unit and
    ''' formats with MainLinearUnit.
    ''' </summary>
    Private mhHITLinearUnit As MeasurementUnit(Of Linear)

    Private mMainLinearUnit As MeasurementUnit(Of Linear)

    Private mSlabLinearUnit As MeasurementUnit(Of Linear)

    Private mLineloadUnit As MeasurementUnit(Of Lineload)

    Private mPointloadUnit As MeasurementUnit(Of Pointload)

    Private mLineMomentUnit As MeasurementUnit(Of LineMoment)

    Private mPointMomentUnit As MeasurementUnit(Of PointMoment)

    Private mDistributedload As MeasurementUnit(Of Distributedload)

    ''' <summary>
    ''' Same Distributedload quantity type as mDistributedload, but with its own settings key and
    ''' default (MN_m2), so the two units change independently.
    ''' </summary>
    Private mEModulUnit As MeasurementUnit(Of Distributedload)

    Private mCvzSpringStiffnessUnit As MeasurementUnit(Of SpringStiffness)

    Private mCmTorsionalStiffnessUnit As MeasurementUnit(Of TorsionalStiffness)

    ''' <summary>
    ''' Id lists read by Format and ValueToStringWithFormat. An id is checked against them in a
    ''' fixed order, so an id found in an earlier list never reaches a later one, and an id in none
    ''' of them throws.
    ''' </summary>
    Private VarNamesInSlabLinearUnit As List(Of EVarNameID)
    Private VarNamesInMainLinearUnit As List(Of EVarNameID)

    Private VarNamesInPointloadUnit As List(Of EVarNameID)
    Private VarNamesInPointMomentUnit As List(Of EVarNameID)

    Private VarNamesInLineloadUnit As List(Of EVarNameID)
    Private VarNamesInLineMomentUnit As List(Of EVarNameID)
    Private VarNamesInDistributedloadUnit As List(Of EVarNameID)

    ''' <summary>
    ''' Per-id format overrides, read only when a linear unit is Inch.
    ''' </summary>
    Private InchFormats As Dictionary(Of EVarNameID, String)
#End Region 'Fields

''' <summary>
    ''' Takes each unit from the settings (section "MeasurementUnit", key = property name, value =
    ''' symbol), falling back to the metric units of DesignCode. The id lists follow the units the
    ''' input forms show each value in.
    ''' </summary>
    Public Sub New()
        ' The second argument is both the default handed to the settings store and the result when
        ' the stored symbol names no known unit.
        mhHITLinearUnit = StoredUnit(NameOf(hHITLinearUnit), Linear.cm)
        mMainLinearUnit = StoredUnit(NameOf(MainLinearUnit), Linear.cm)
        ' The slab unit is an object of its own: 001's frmMain tells the slab from the main unit by
        ' reference, also where both are the same unit.
        mSlabLinearUnit = StoredUnit(NameOf(SlabLinearUnit), Linear.m).Copy()
        mLineloadUnit = StoredUnit(NameOf(LineloadUnit), Lineload.kN_m)
        mPointloadUnit = StoredUnit(NameOf(PointloadUnit), Pointload.kN)
        mLineMomentUnit = StoredUnit(NameOf(LineMomentUnit), LineMoment.kNm_m)
        mPointMomentUnit = StoredUnit(NameOf(PointMomentUnit), PointMoment.kNm)
        mDistributedload = StoredUnit(NameOf(DistributedloadUnit), Distributedload.kN_m2)
        ' The E-modulus defaults to MN/m² while the distributed load above defaults to kN/m², even
        ' though both are Distributedload units.
        mEModulUnit = StoredUnit(NameOf(EModulUnit), Distributedload.MN_m2)
        mCvzSpringStiffnessUnit = StoredUnit(NameOf(CvzSpringStiffnessUnit), SpringStiffness.kN_m_m)
        mCmTorsionalStiffnessUnit = StoredUnit(NameOf(CmTorsionalStiffnessUnit), TorsionalStiffness.kNm_rad_m)
        ' Ids listed here format with SlabLinearUnit (default m). Those in the next list use
        ' MainLinearUnit (default cm).
        VarNamesInSlabLinearUnit = New List(Of EVarNameID) From {EVarNameID.B, EVarNameID.L, EVarNameID.tx, EVarNameID.ty, EVarNameID.Lk, EVarNameID.Lkx, EVarNameID.Lky, EVarNameID.LSt,
            EVarNameID.BearingDistance, EVarNameID.BearingWidth, EVarNameID.BearingPartLength, EVarNameID.BearingPartX0, EVarNameID.bearingPartL, EVarNameID.bearingPartX0, EVarNameID.Y_l_Offset, EVarNameID.Y_x0_Offset,
            EVarNameID.Margin_slab_SpecialElement, EVarNameID.Margin_slab_Y_SpecialElement, EVarNameID.Margin_slab_XTransportAnchor, EVarNameID.Margin_slab_YTransportAnchor, EVarNameID.Width_XTransportAnchor, EVarNameID.Width_YTransportAnchor,
            EVarNameID.ExtraLineLoadL, EVarNameID.ExtraLineLoadX, EVarNameID.ExtraLineLoadY, EVarNameID.e_add_l, EVarNameID.e_add_x, EVarNameID.e_add_y, EVarNameID.lAddLineLoad2, EVarNameID.xAddLineLoad2, EVarNameID.yAddLineLoad2,
            EVarNameID.lEx, EVarNameID.xEx, EVarNameID.yEx, EVarNameID.lExtra, EVarNameID.xExtra, EVarNameID.yExtra, EVarNameID.vnPlatten_l, EVarNameID.vnPlatten_x, EVarNameID.vnPlatten_y}
        VarNamesInMainLinearUnit = New List(Of EVarNameID) From {EVarNameID.hHIT, EVarNameID.h, EVarNameID.v, EVarNameID.D, EVarNameID.T, EVarNameID.nomC, EVarNameID.nomCx, EVarNameID.nomCy, EVarNameID.ConcreteCover, EVarNameID.Concrete_Cover,
            EVarNameID.HeightOffset, EVarNameID.heightOffsetWidth, EVarNameID.BearingHeightOffSetWidth, EVarNameID.BearingSideLength, EVarNameID.EdgeElementLenght, EVarNameID.Y_ComponentWidth_Offset,
            EVarNameID.bearingNotchStart, EVarNameID.bearingNotchEnd, EVarNameID.bearingPartComponentWidth, EVarNameID.NotchStart, EVarNameID.NotchEnd}
        VarNamesInLineloadUnit = New List(Of EVarNameID) From {EVarNameID.Lineload, EVarNameID.fx, EVarNameID.Lineload_q, EVarNameID.gBal, EVarNameID.gBal2, EVarNameID.gGel, EVarNameID.gGelExtra, EVarNameID.gLineEx, EVarNameID.pExtra, EVarNameID.ExtraLineLoadG,
            EVarNameID.e_add_g, EVarNameID.e_gBal, EVarNameID.gAddLineLoad2, EVarNameID.vnPlatten_SExtra, EVarNameID.vnPlatten_gBal, EVarNameID.vnPlatten_gExtra, EVarNameID.vnPlatten_pExtra}
        VarNamesInLineMomentUnit = New List(Of EVarNameID) From {EVarNameID.LineMoment, EVarNameID.m, EVarNameID.mR, EVarNameID.mR2, EVarNameID.e_mR, EVarNameID.vnPlatten_mR}
        VarNamesInDistributedloadUnit = New List(Of EVarNameID) From {EVarNameID.Distributedload, EVarNameID.p, EVarNameID.p3, EVarNameID.gSlab, EVarNameID.gSlab3, EVarNameID.gPL, EVarNameID.gCover, EVarNameID.gCover3, EVarNameID.gBel,
            EVarNameID.e_p, EVarNameID.e_gSlab, EVarNameID.e_gCover, EVarNameID.vnPlatten_p, EVarNameID.vnPlatten__gSlab, EVarNameID.vnPlatten_gCover}
        ' Point loads and point moments have single-id lists. Their format helpers return N2
        ' whatever unit is set.
        VarNamesInPointloadUnit = New List(Of EVarNameID) From {EVarNameID.LoadsParallelToJoints, EVarNameID.LoadsVerticalToJoints}
        VarNamesInPointMomentUnit = New List(Of EVarNameID) From {EVarNameID.LiftingMoments}
        ' Starts empty, so any Inch id without an entry formats with 0.###.
        InchFormats = New Dictionary(Of EVarNameID, String)
    End Sub

    ''' <summary>
    ''' Reads the symbol stored under section "MeasurementUnit" and key name, defaulting to
    ''' fallback.Symbol, then returns the known unit with that symbol. For example, if nothing is
    ''' stored for MainLinearUnit, the default symbol is Linear.cm's own, so Linear.cm comes back.
    ''' </summary>
    Private Shared Function StoredUnit(Of T)(name As String, fallback As MeasurementUnit(Of T)) As MeasurementUnit(Of T)
        Dim symbol = SellaVia.Setting.GetValue(Of String)("MeasurementUnit", name, fallback.Symbol)
        ' Matching is by Symbol. If two units of the quantity share a symbol, the first in
        ' GetUnits order wins. A symbol that matches no unit, such as a stale stored value, yields
        ' fallback.
        Return If(MeasurementUnit(Of T).GetUnits().FirstOrDefault(Function(u) u.Symbol = symbol), fallback)
    End Function

#Region "Properties"
    ''' <summary>
    ''' Raised once per effective unit change, with PropertyChangedEventArgs whose PropertyName is
    ''' the changed property, e.g. "LineloadUnit".
    ''' </summary>
    Public Event MeasureUnitChanged As MeasureUnitChangedHandler Implements IMeasurementService.MeasureUnitChanged

    Public ReadOnly Property Name As String Implements IService.Name
        Get
            ' Resolves to the runtime type name, "HitMeasurementService" unless the class is
            ' derived from.
            Return Me.GetType.Name
        End Get
    End Property

    Public Property MainLinearUnit As MeasurementUnit(Of Linear) Implements IHitMeasurementService.MainLinearUnit
        Get
            Return mMainLinearUnit
        End Get
        Set(value As MeasurementUnit(Of [Linear]))
            ' The check is by reference: assigning the object already held does nothing. Any other
            ' object is stored, saved and announced.
            If mMainLinearUnit IsNot value Then
                mMainLinearUnit = value
                ' The field is assigned before saving and raising the event, so handlers that read
                ' MainLinearUnit already see the new unit. value must not be Nothing, since its
                ' Symbol is read here, and that stored symbol is what StoredUnit matches on the
                ' next start.
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(MainLinearUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(MainLinearUnit))
            End If
        End Set
    End Property

    Public Property SlabLinearUnit As MeasurementUnit(Of Linear) Implements IHitMeasurementService.SlabLinearUnit
        Get
            Return mSlabLinearUnit
        End Get
        Set(value As MeasurementUnit(Of [Linear]))
            ' The field holds a copy, so passing back the object the getter returned is the only
            ' assignment skipped here. Any other object, even one for the same unit, is saved and
            ' announced again.
            If mSlabLinearUnit IsNot value Then
                mSlabLinearUnit = value.Copy()
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(SlabLinearUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(SlabLinearUnit))
            End If
        End Set
    End Property

    Public Property hHITLinearUnit As MeasurementUnit(Of Linear) Implements IHitMeasurementService.hHITLinearUnit
        Get
            Return mhHITLinearUnit
        End Get
        Set(value As MeasurementUnit(Of [Linear]))
            ' Sets the unit used only for the h1 id, not for hHIT.
            If mhHITLinearUnit IsNot value Then
                mhHITLinearUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(hHITLinearUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(hHITLinearUnit))
            End If
        End Set
    End Property

    Public Property LineloadUnit As MeasurementUnit(Of Lineload) Implements IHitMeasurementService.LineloadUnit
        Get
            Return mLineloadUnit
        End Get
        Set(value As MeasurementUnit(Of Lineload))
            If mLineloadUnit IsNot value Then
                mLineloadUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(LineloadUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(LineloadUnit))
            End If
        End Set
    End Property

    Public Property PointloadUnit As MeasurementUnit(Of Pointload) Implements IHitMeasurementService.PointloadUnit
        Get
            Return mPointloadUnit
        End Get
        Set(value As MeasurementUnit(Of Pointload))
            If mPointloadUnit IsNot value Then
                mPointloadUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(PointloadUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(PointloadUnit))
            End If
        End Set
    End Property

    Public Property LineMomentUnit As MeasurementUnit(Of LineMoment) Implements IHitMeasurementService.LineMomentUnit
        Get
            Return mLineMomentUnit
        End Get
        Set(value As MeasurementUnit(Of LineMoment))
            If mLineMomentUnit IsNot value Then
                mLineMomentUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(LineMomentUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(LineMomentUnit))
            End If
        End Set
    End Property

    Public Property PointMomentUnit As MeasurementUnit(Of PointMoment) Implements IHitMeasurementService.PointMomentUnit
        Get
            Return mPointMomentUnit
        End Get
        Set(value As MeasurementUnit(Of PointMoment))
            If mPointMomentUnit IsNot value Then
                mPointMomentUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(PointMomentUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(PointMomentUnit))
            End If
        End Set
    End Property

    Public Property DistributedloadUnit As MeasurementUnit(Of Distributedload) Implements IHitMeasurementService.DistributedloadUnit
        Get
            Return mDistributedload
        End Get
        Set(value As MeasurementUnit(Of Distributedload))
            ' Changing this leaves EModulUnit untouched, because each has its own field and
            ' settings key.
            If mDistributedload IsNot value Then
                mDistributedload = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(DistributedloadUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(DistributedloadUnit))
            End If
        End Set
    End Property

    Public Property EModulUnit As MeasurementUnit(Of Distributedload) Implements IHitMeasurementService.EModulUnit
        Get
            Return mEModulUnit
        End Get
        Set(value As MeasurementUnit(Of Distributedload))
            If mEModulUnit IsNot value Then
                mEModulUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(EModulUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(EModulUnit))
            End If
        End Set
    End Property

    Public Property CvzSpringStiffnessUnit As MeasurementUnit(Of SpringStiffness) Implements IHitMeasurementService.CvzSpringStiffnessUnit
        Get
            Return mCvzSpringStiffnessUnit
        End Get
        Set(value As MeasurementUnit(Of SpringStiffness))
            ' Same store, save, then announce sequence as the other unit properties, under the
            ' CvzSpringStiffnessUnit key.
            If mCvzSpringStiffnessUnit IsNot value Then
                mCvzSpringStiffnessUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(CvzSpringStiffnessUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(CvzSpringStiffnessUnit))
            End If
        End Set
    End Property

    Public Property CmTorsionalStiffnessUnit As MeasurementUnit(Of TorsionalStiffness) Implements IHitMeasurementService.CmTorsionalStiffnessUnit
        Get
            Return mCmTorsionalStiffnessUnit
        End Get
        Set(value As MeasurementUnit(Of TorsionalStiffness))
            If mCmTorsionalStiffnessUnit IsNot value Then
                mCmTorsionalStiffnessUnit = value
                SellaVia.Setting.SetValue(
                                    "MeasurementUnit",
                                    NameOf(CmTorsionalStiffnessUnit),
                                    value.Symbol
                )

                OnMeasureUnitChanged(NameOf(CmTorsionalStiffnessUnit))
            End If
        End Set
    End Property
#End Region 'Properties

#Region "Methods"
    ''' <summary>
    ''' Picks a .NET numeric format string from the unit's quantity type and Name. "0.0##" always
    ''' shows one decimal and up to three, so 2 gives "2.0" and 1.23456 gives "1.235". "N2" shows
    ''' two decimals with group separators.
    ''' </summary>
    Public Function Format(unit As MeasurementUnit) As String Implements IMeasurementService.Format
        ' Each TypeOf test checks the unit's generic quantity type. The Name within that type then
        ' selects the pattern.
        If TypeOf unit Is MeasurementUnit(Of Linear) Then
            Select Case CType(unit, MeasurementUnit(Of Linear)).Name
                Case Linear.m.Name
                    Return "0.0##"
                Case Linear.cm.Name
                    Return "0.##"
                Case Linear.mm.Name
                    Return "0.#"
                ' Linear units other than m, cm and mm, Inch among them, get N2 here. The id-based
                ' overload handles Inch separately.
                Case Else
                    Return "N2"
            End Select
        ElseIf TypeOf unit Is MeasurementUnit(Of Lineload) Then
            Select Case CType(unit, MeasurementUnit(Of Lineload)).Name
                Case Lineload.kN_m.Name
                    Return "0.0##"
                Case Else
                    Return "N2"
            End Select
        ElseIf TypeOf unit Is MeasurementUnit(Of Distributedload) Then
            Select Case CType(unit, MeasurementUnit(Of Distributedload)).Name
                Case Distributedload.kN_m2.Name
                    Return "0.0##"
                Case Else
                    Return "N2"
            End Select
        ElseIf TypeOf unit Is MeasurementUnit(Of LineMoment) Then
            Select Case CType(unit, MeasurementUnit(Of LineMoment)).Name
                Case LineMoment.kNm_m.Name
                    Return "0.0##"
                Case Else
                    Return "N2"
            End Select
        Else
            ' Any quantity type not tested above, such as Pointload, PointMoment, SpringStiffness
            ' or TorsionalStiffness, gets "0.###".
            Return "0.###"
        End If
    End Function

    ''' <summary>
    ''' Chooses the format from id alone, through the service's current unit properties. The result
    ''' depends on which list holds the id, not on the unit passed in.
    ''' </summary>
    Public Function Format(unit As MeasurementUnit, id As EVarNameID) As String Implements IHitMeasurementService.Format
        ' h1 is tested before the lists and is in none of them. It is the only id tied to
        ' hHITLinearUnit.
        If id = EVarNameID.h1 Then
            Return LinearUnitFormat(hHITLinearUnit, id)
        ElseIf VarNamesInSlabLinearUnit.Contains(id) Then
            Return LinearUnitFormat(SlabLinearUnit, id)
        ElseIf VarNamesInMainLinearUnit.Contains(id) Then
            Return LinearUnitFormat(MainLinearUnit, id)
        ElseIf VarNamesInLineloadUnit.Contains(id) Then
            Return LineloadUnitFormat(LineloadUnit, id)
        ElseIf VarNamesInLineMomentUnit.Contains(id) Then
            Return LineMomentUnitFormat(LineMomentUnit, id)
        ElseIf VarNamesInDistributedloadUnit.Contains(id) Then
            Return DistributedloadUnitFormat(DistributedloadUnit, id)
        ElseIf VarNamesInPointloadUnit.Contains(id) Then
            Return PointloadUnitFormat(PointloadUnit, id)
        ElseIf VarNamesInPointMomentUnit.Contains(id) Then
            Return PointMomentUnitFormat(PointMomentUnit, id)
        Else
            ' Ids missing from every list fail loudly instead of falling back to a default
            ' pattern.
            Throw New NotImplementedException($"{id} is not implemented.")
        End If
    End Function

    ''' <summary>
    ''' Uses the same routing as Format(unit, id) and applies the pattern with Double.ToString, so
    ''' the decimal and group separators follow the current culture. With SlabLinearUnit in m, id B
    ''' and value 3 give "3.0".
    ''' </summary>
    Public Function ValueToStringWithFormat(value As Double, id As EVarNameID) As String Implements IHitMeasurementService.ValueToStringWithFormat
        If id = EVarNameID.h1 Then
            Return value.ToString(LinearUnitFormat(hHITLinearUnit, id))
        ElseIf VarNamesInSlabLinearUnit.Contains(id) Then
            Return value.ToString(LinearUnitFormat(SlabLinearUnit, id))
        ElseIf VarNamesInMainLinearUnit.Contains(id) Then
            Return value.ToString(LinearUnitFormat(MainLinearUnit, id))
        ElseIf VarNamesInLineloadUnit.Contains(id) Then
            Return value.ToString(LineloadUnitFormat(LineloadUnit, id))
        ElseIf VarNamesInLineMomentUnit.Contains(id) Then
            Return value.ToString(LineMomentUnitFormat(LineMomentUnit, id))
        ElseIf VarNamesInDistributedloadUnit.Contains(id) Then
            Return value.ToString(DistributedloadUnitFormat(DistributedloadUnit, id))
        ElseIf VarNamesInPointloadUnit.Contains(id) Then
            Return value.ToString(PointloadUnitFormat(PointloadUnit, id))
        ElseIf VarNamesInPointMomentUnit.Contains(id) Then
            Return value.ToString(PointMomentUnitFormat(PointMomentUnit, id))
        Else
            ' Unmapped ids throw here too, so callers get a NotImplementedException, never an
            ' unformatted string.
            Throw New NotImplementedException($"{id} is not implemented.")
        End If

    End Function

    ''' <summary>
    ''' Called by every setter after the field and setting are updated. The trace line follows the
    ''' event and logs the same property name under the category "MeasureUnit".
    ''' </summary>
    Protected Sub OnMeasureUnitChanged(propertyName As String)
        RaiseEvent MeasureUnitChanged(Me, New PropertyChangedEventArgs(propertyName))

        Trace.WriteLine(propertyName, "MeasureUnit")
    End Sub

    ''' <summary>
    ''' Compares by Name, not by reference, so a copied unit such as the slab unit still matches its
    ''' case as long as its Name equals the original's.
    ''' </summary>
    Private Function LinearUnitFormat(unit As MeasurementUnit(Of Linear), id As EVarNameID) As String
        Select Case unit.Name
            Case Linear.m.Name
                Return "0.0##"
            Case Linear.cm.Name
                Return "0.##"
            Case Linear.mm.Name
                Return "0.#"
            ' For Inch, an entry in InchFormats for this id wins. Otherwise the pattern is
            ' "0.###", so 2.5 gives "2.5".
            Case Linear.Inch.Name
                If InchFormats.ContainsKey(id) Then
                    Return InchFormats(id)
                Else
                    Return "0.###"
                End If
            ' Any linear unit not named above gets "N2", e.g. 1234.5 gives "1,234.50" under an
            ' English culture.
            Case Else
                Return "N2"
        End Select
    End Function

    ''' <summary>
    ''' kN/m gets up to three decimals ("0.0##") and lbf/ft up to two ("0.##"). Any other line-load
    ''' unit gets N2. The id does not change the result.
    ''' </summary>
    Private Function LineloadUnitFormat(unit As MeasurementUnit(Of Lineload), id As EVarNameID) As String
        Select Case unit.Name
            Case Lineload.kN_m.Name
                Return "0.0##"
            Case Lineload.lbf_ft.Name
                Return "0.##"
            Case Else
                Return "N2"
        End Select
    End Function
    ''' <summary>
    ''' Same scheme as line loads: kNm/m gets "0.0##", lbf·ft/ft gets "0.##", and anything else gets
    ''' N2.
    ''' </summary>
    Private Function LineMomentUnitFormat(unit As MeasurementUnit(Of LineMoment), id As EVarNameID) As String
        Select Case unit.Name
            Case LineMoment.kNm_m.Name
                Return "0.0##"
            Case LineMoment.lbfft_ft.Name
                Return "0.##"
            Case Else
                Return "N2"
        End Select
    End Function

    ''' <summary>
    ''' kN/m² gets "0.0##", psf gets "0.##", and other distributed-load units get N2. EModulUnit is
    ''' never passed here, because this helper is only called with DistributedloadUnit.
    ''' </summary>
    Private Function DistributedloadUnitFormat(unit As MeasurementUnit(Of Distributedload), id As EVarNameID) As String
        Select Case unit.Name
            Case Distributedload.kN_m2.Name
                Return "0.0##"
            Case Distributedload.psf.Name
                Return "0.##"
            Case Else
                Return "N2"
        End Select
    End Function

    ''' <summary>
    ''' Point loads and point moments always format as N2, whatever the unit or id.
    ''' </summary>
    Private Function PointloadUnitFormat(unit As MeasurementUnit(Of Pointload), id As EVarNameID) As String
        Return "N2"
    End Function
    Private Function PointMomentUnitFormat(unit As MeasurementUnit(Of PointMoment), id As EVarNameID) As String
        Return "N2"
    End Function
#End Region 'Methods
End Class
