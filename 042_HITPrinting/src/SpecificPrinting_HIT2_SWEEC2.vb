' Prints the loads and load-case sections of a HIT2 position report for the "SWE EC2 HIT2"
' variant, inheriting all other output from SpecificPrinting_HIT2_DIN1045_1. PrintLoads writes one
' row per characteristic load with its partial or combination factor, then hands over to
' PrintLoadsHit2 when a LoadsMassVAndVasM component exists. PrintLoadCases lists numbered load
' cases whose makeup depends on the geometry case, on a non-zero edge moment and on whether
' additional line loads count as live load. Both methods append rows in code order to the shared
' _PageFrame. PrintLoadCases reads locAppMeasureUnit without assigning it, so it relies on that
' field being set beforehand, as PrintLoads does. PrintAdditionalHints is overridden to print
' nothing.
Imports System.Drawing
Imports SellaVia
Imports SellaVia.Common
Imports SellaVia.FEM
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Project
Imports HIT.Project.HitPosition
Imports HIT.Printing.Fem.Contracts
Imports FentaVan.Extensions

<HitSpecificPrinting(1, "All", "SWE EC2 HIT2")>
Public Class SpecificPrinting_HIT2_SWEEC2 : Inherits SpecificPrinting_HIT2_DIN1045_1


    ''' <summary>
    ''' Only forwards the provider to the base constructor; the class declares no fields of its own.
    ''' </summary>
    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


#Region "gedrucktes Input"

    ''' <summary>
    ''' druck die LoadsCase
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="Page"></param>
    ''' <remarks></remarks>
    Public Overrides Sub PrintLoads(g As Graphics, Page As Integer)
        ' locPF is only a local alias of the shared _PageFrame, so the order of the calls below is
        ' the order of the printed rows.
        Dim locPF As PageFrame = _PageFrame
        ' LoadsCase4To6 supplies every characteristic value below; each value is requested already
        ' converted to the unit the measure service currently displays, so value and unit symbol
        ' always match.
        Dim cs As LoadsCase4To6 = Pos.Loads.GetComponent(Of LoadsCase4To6)()
        ' Assigns the inherited locAppMeasureUnit field; PrintLoadCases reads this same field
        ' without setting it.
        locAppMeasureUnit = ServiceContainer.GetService(GetType(IMeasureUnitService))
        ' psf is declared Object, so g, p and Psi below are resolved by late binding at run time;
        ' a component without these members fails only when its row is formatted.
        Dim psf As Object = Pos.Loads.GetComponent(Of PartialSafetyFactor_gp)()

        locPF.OutTextRow(False)
        ' Underlined section heading, followed by a plain row about national regulations.
        locPF.OutTextRowf(g, String.Format("</UNL/{0}/>", SpecificPrintingRes.LoadingCcharacteristicValues))
        locPF.OutTextRow(g, SpecificPrintingRes.LoadsAccordingToNationalRegulations)

        ' Row layout shared by the load rows: the label (argument 6) first, a tab to _TabStop, the
        ' TVName symbol with its subscript, value, unit, then the partial factor. "0.0##" keeps
        ' one to three decimals, e.g. 1.35 prints "1.35", 1 prints "1.0" and 1.3567 prints
        ' "1.357".
        locPF.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                                           _TabStop,
                                           String.Format("{0}</BOT/{1}/>", TVName.getName("gPL"), TVName.getIndex("gPL")),
                                           locAppMeasureUnit.ValueToStringWithFormat(cs.gSlab(locAppMeasureUnit.DistributedloadUnit), EVarNameID.e_gSlab),
                                           locAppMeasureUnit.DistributedloadUnit.Symbol,
                                           "</SYM/g/></BOT/F/>", psf.g.ToString("0.0##"), SpecificPrintingRes.SlabWeight))

        ' The live load row adds a combination factor (arguments 7 and 8), formatted with exactly
        ' one decimal, unlike the partial factors.
        locPF.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}, {7} = {8:0.0}",
                                             _TabStop,
                                             String.Format("{0}</BOT/{1}/>", TVName.getName("p"), TVName.getIndex("p")),
                                             locAppMeasureUnit.ValueToStringWithFormat(cs.p(locAppMeasureUnit.DistributedloadUnit), EVarNameID.e_p),
                                             locAppMeasureUnit.DistributedloadUnit.Symbol,
                                           "</SYM/g/></BOT/F/>", psf.p.ToString("0.0##"), SpecificPrintingRes.LiveLoad, "</SYM/Y/></BOT/0/>", psf.Psi))

        ' Snow uses the SWE-specific factor component rather than psf.
        Dim ld As SnowLoad = Pos.Loads.GetComponent(Of SnowLoad)()
        Dim _psf As PartialSafetyFactor_SWE = Pos.Loads.GetComponent(Of PartialSafetyFactor_SWE)()
        ' The printed characteristic value is MueSnow times s0 in the display unit, e.g. 0.8 × 2.0
        ' = 1.6. The factor shown is Psi, evaluated from s0 in kN/m² so that it does not change
        ' with the chosen display unit.
        locPF.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1}</BOT/k/> = {1}</BOT/0/>*</SYM/m/> = {2} {3}, {4} = {5}",
                                           _TabStop,
                                           TVName.getName("s"),
                                           (_psf.MueSnow * ld.s0(locAppMeasureUnit.DistributedloadUnit)).ToString(locAppMeasureUnit.Format(locAppMeasureUnit.DistributedloadUnit)),
                                           locAppMeasureUnit.DistributedloadUnit.Symbol,
                                           "</SYM/Y/>", _psf.Psi(ld.s0(Distributedload.kN_m2)).ToString("0.0##"), SpecificPrintingRes.SnowLoad))


        ' suffix stays empty unless the geometry case is 2, 3, 5 or 6 and the balustrade load is
        ' marked as circulating; every other case prints the balustrade row without it.
        Dim suffix As String = String.Empty
        Select Case Pos.Geometry.GeometryCase
            Case "Case2", "Case3", "Case5", "Case6"
                If CType(Pos.Loads.GetComponent(Of LoadsCase4To6)(), LoadsCase4To6).gBalSurrounding Then
                    suffix = String.Format(" ({0})", SpecificPrintingRes.Circulating)
                End If
        End Select

        ' Arguments 7 and 6 put the label first and the suffix after it, giving the balustrade
        ' label followed by " (Circulating)"; the value is a line load, so the line-load unit is
        ' used.
        locPF.OutTextRowf(g, String.Format("{7}{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                                           _TabStop,
                                           String.Format("{0}</BOT/{1}/>", TVName.getName("gGel"), TVName.getIndex("gGel")),
                                           locAppMeasureUnit.ValueToStringWithFormat(cs.gBal(locAppMeasureUnit.LineloadUnit), EVarNameID.e_gBal),
                                           locAppMeasureUnit.LineloadUnit.Symbol,
                                           "</SYM/g/></BOT/F/>", psf.g.ToString("0.0##"), suffix, SpecificPrintingRes.BalustradeLoad))


        ' The edge moment is printed in the line-moment unit and paired with the live-load factor
        ' psf.p, not the permanent factor.
        locPF.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                                          _TabStop,
                                           String.Format("{0}</BOT/{1}/>", TVName.getName("mR"), TVName.getIndex("mR")),
                                           locAppMeasureUnit.ValueToStringWithFormat(cs.mR(locAppMeasureUnit.LineMomentUnit), EVarNameID.e_mR),
                                           locAppMeasureUnit.LineMomentUnit.Symbol,
                                           "</SYM/g/></BOT/F/>", psf.p.ToString("0.0##"), SpecificPrintingRes.EdgeMoment))

        ' Covering weight is an area load paired with the permanent factor psf.g.
        locPF.OutTextRowf(g, String.Format("{6}</TAB/{0}/>{1} = {2} {3}, {4} = {5}",
                                           _TabStop,
                                           String.Format("{0}</BOT/{1}/>", TVName.getName("gBel"), TVName.getIndex("gBel")),
                                           locAppMeasureUnit.ValueToStringWithFormat(cs.gCover(locAppMeasureUnit.DistributedloadUnit), EVarNameID.e_gCover),
                                           locAppMeasureUnit.DistributedloadUnit.Symbol, "</SYM/g/></BOT/F/>", psf.g.ToString("0.0##"), SpecificPrintingRes.WeightOfCovering))

        ' With an empty list neither the header nor any line-load rows are printed.
        If cs.ExtraLineLoadList.Count > 0 Then
            locPF.OutTextRowf(g, String.Format(My.Resources.SpecificPrintingRes.AdditionalLineLoads), False)
            For i As Integer = 0 To cs.ExtraLineLoadList.Count - 1
                ' The direction enum name, lower-cased, becomes part of the subscript.
                Dim dx = cs.ExtraLineLoadList(i).Direction.ToString.ToLower
                ' First row per additional line load: no label, subscript made of the TVName
                ' index, the literal letter i, a comma and the direction text, then the load value
                ' and its length l.
                locPF.OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {6}",
                                                    _TabStop,
                                                    String.Format("{0}</BOT/{1}i,{2}/>", TVName.getName("addLineLoad"), TVName.getIndex("addLineLoad"), dx),
                                                    locAppMeasureUnit.ValueToStringWithFormat(cs.ExtraLineLoadList(i).g(locAppMeasureUnit.LineloadUnit), EVarNameID.e_add_g),
                                                    locAppMeasureUnit.LineloadUnit.Symbol,
                                                    "l",
                                                    locAppMeasureUnit.ValueToStringWithFormat(cs.ExtraLineLoadList(i).l(locAppMeasureUnit.SlabLinearUnit), EVarNameID.e_add_l),
                                                     locAppMeasureUnit.SlabLinearUnit.Symbol))

                ' Second row per line load: the x and y positions, both using the slab length unit
                ' (argument 3 is reused), then the permanent factor psf.g.
                locPF.OutTextRowf(g, String.Format("</TAB/{0}/>{1} = {2} {3}, {4} = {5} {3}, {6} = {7}",
                                                  _TabStop,
                                                  "x",
                                                   locAppMeasureUnit.ValueToStringWithFormat(cs.ExtraLineLoadList(i).x(locAppMeasureUnit.SlabLinearUnit), EVarNameID.e_add_x),
                                                   locAppMeasureUnit.SlabLinearUnit.Symbol,
                                                   "y", locAppMeasureUnit.ValueToStringWithFormat(cs.ExtraLineLoadList(i).y(locAppMeasureUnit.SlabLinearUnit), EVarNameID.e_add_y),
                                                   "</SYM/g/></BOT/F/>", psf.g.ToString("0.0##")))

            Next
        End If
        ' Clears only the local alias; _PageFrame still refers to the same frame for
        ' PrintLoadsHit2.
        locPF = Nothing

        ' The LoadsMassVAndVasM component is optional; when it is absent the section ends after
        ' the line loads.
        Dim cs2 As LoadsMassVAndVasM = Pos.Loads.GetComponent(Of LoadsMassVAndVasM)()
        If cs2 IsNot Nothing Then
            PrintLoadsHit2(g, Page, cs2)
        End If

    End Sub

    ''' <summary>
    ''' druck die LoadsCase
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="Page"></param>
    ''' <remarks></remarks>
    Public Overrides Sub PrintLoadCases(g As Graphics, Page As Integer)
        Dim locPF As PageFrame = _PageFrame
        ' The position comes from the view controller's Model rather than Pos; DirectCast throws
        ' InvalidCastException if that Model is not a HitPosition.
        Dim locHitP = DirectCast(ServiceContainer.GetService(Of IViewController)().Model, HitPosition)
        locPF.OutTextRow(False)

        locPF.OutTextRowf(g, String.Format("</UNL/{0}/>", SpecificPrintingRes.LoadCases))
        ' s is the load-case prefix; every row below reads "s<number> = description".
        Dim s As String = SpecificPrintingRes.LoadCaseInitial
        ' Only Case2 to Case6 are handled; any other geometry case prints just the heading, since
        ' there is no Case Else.
        Select Case locHitP.Geometry.GeometryCase
            Case "Case2"
                Dim ld As LoadsCase4To6 = locHitP.Loads.GetComponent(Of LoadsCase4To6)()

                ' Load case 1 gathers the permanent loads; additional line loads are appended
                ' whenever the list has entries, whether or not they also get their own live-load
                ' case below.
                Dim s1 As String = FormattableString.Invariant($"{s}1 = {SpecificPrintingRes.DeadLoadOfSlab} + {SpecificPrintingRes.WeightOfCovering} + {SpecificPrintingRes.BalustradeLoad}")
                If ld.ExtraLineLoadList.Count > 0 Then
                    s1 = FormattableString.Invariant($"{s1}+{SpecificPrintingRes.AdditionalLineLoads}")
                End If


                locPF.OutTextRow(g, $"{s1}")
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}2 = {SpecificPrintingRes.DistributedLiveLoad}"))
                ' i numbers the optional cases so snow always comes last, e.g. no edge moment but
                ' line loads as live load gives 3 = additional line loads and 4 = snow.
                Dim i As Integer = 3

                ' The edge moment is tested in the current line-moment display unit, so the 0.0001
                ' threshold applies to the value in that unit; below it no edge-moment case is
                ' printed and numbering does not advance.
                If System.Math.Abs(ld.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.EdgeMoment}"))
                    i = i + 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.AdditionalLineLoads}"))
                    i = i + 1
                End If
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.SnowLoad}"))


            ' Case3 has two distributed live-load cases and two snow cases.
            Case "Case3"
                Dim ld As LoadsCase4To6 = locHitP.Loads.GetComponent(Of LoadsCase4To6)()

                Dim s1 As String = FormattableString.Invariant($"{s}1 = {SpecificPrintingRes.DeadLoadOfSlab} + {SpecificPrintingRes.WeightOfCovering} + {SpecificPrintingRes.BalustradeLoad}")
                If ld.ExtraLineLoadList.Count > 0 Then
                    s1 = FormattableString.Invariant($"{s1} + {SpecificPrintingRes.AdditionalLineLoads}")
                End If


                locPF.OutTextRow(g, $"{s1}")

                locPF.OutTextRow(g, FormattableString.Invariant($"{s}2 = {SpecificPrintingRes.DistributedLiveLoad}"))
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}3 = {SpecificPrintingRes.DistributedLiveLoad}"))
                Dim i As Integer = 4

                If System.Math.Abs(ld.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    ' The literal 4 equals i at this point, so it matches the numbering of the
                    ' other branches.
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}4 = {SpecificPrintingRes.EdgeMoment}"))
                    i = i + 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.AdditionalLineLoads}"))
                    i = i + 1
                End If

                ' Two snow cases take i and i + 1, e.g. with an edge moment and no line loads as
                ' live load they are 5 and 6.
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.SnowLoad}"))
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i + 1} = {SpecificPrintingRes.SnowLoad}"))

            ' Same as Case3 except that only one snow case follows.
            Case "Case4"
                Dim ld As LoadsCase4To6 = locHitP.Loads.GetComponent(Of LoadsCase4To6)()

                Dim s1 As String = FormattableString.Invariant($"{s}1 = {SpecificPrintingRes.DeadLoadOfSlab} + {SpecificPrintingRes.WeightOfCovering} + {SpecificPrintingRes.BalustradeLoad}")
                If ld.ExtraLineLoadList.Count > 0 Then
                    s1 = FormattableString.Invariant($"{s1}+{SpecificPrintingRes.AdditionalLineLoads}")
                End If

                locPF.OutTextRow(g, $"{s1}")
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}2 = {SpecificPrintingRes.DistributedLiveLoad}"))
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}3 = {SpecificPrintingRes.DistributedLiveLoad}"))

                Dim i As Integer = 4
                If System.Math.Abs(ld.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.EdgeMoment}"))
                    i = i + 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.AdditionalLineLoads}"))
                    i = i + 1
                End If

                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.SnowLoad}"))
            ' Case5 always prints two live-load cases and decides on a third from the
            ' finite-element load-case count.
            Case "Case5"
                Dim ld As LoadsCase4To6 = locHitP.Loads.GetComponent(Of LoadsCase4To6)()

                Dim s1 As String = FormattableString.Invariant($"{s}1 = {SpecificPrintingRes.DeadLoadOfSlab} + {SpecificPrintingRes.WeightOfCovering} + {SpecificPrintingRes.BalustradeLoad}")
                If ld.ExtraLineLoadList.Count > 0 Then
                    s1 = FormattableString.Invariant($"{s1}+{SpecificPrintingRes.AdditionalLineLoads}")
                End If

                locPF.OutTextRow(g, $"{s1}")
                Dim i1 As Integer = 2
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i1} = {SpecificPrintingRes.DistributedLiveLoad}"))
                i1 = i1 + 1
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i1} = {SpecificPrintingRes.DistributedLiveLoad}"))
                i1 = i1 + 1

                ' i2 starts at maxLF and is reduced by one for each case printed after the live
                ' loads: edge moment, line loads as live load and snow; the result is the number a
                ' third live-load case would take.
                Dim i2 = FiniteElemente.GetInstance.maxLF
                If System.Math.Abs(ld.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then i2 = i2 - 1
                If IsExtraLineLoadListAsLiveLoad() Then i2 = i2 - 1
                i2 = i2 - 1

                ' Example: maxLF 6 with an edge moment only gives i2 = 4 = i1, so 4 = live load, 5
                ' = edge moment and 6 = snow; with maxLF 5, i2 = 3 and no third live-load case is
                ' printed.
                If i2 = i1 Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i1} = {SpecificPrintingRes.DistributedLiveLoad}"))
                    i1 = i1 + 1
                End If

                If System.Math.Abs(ld.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i1} = {SpecificPrintingRes.EdgeMoment}"))
                    i1 = i1 + 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i1} = {SpecificPrintingRes.AdditionalLineLoads}"))
                    i1 = i1 + 1
                End If

                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i1} = {SpecificPrintingRes.SnowLoad}"))

            ' Case6 splits the permanent loads: case 1 without balustrade and case 2 with it;
            ' additional line loads are appended to case 1 only.
            Case "Case6"
                Dim ld As LoadsCase4To6 = locHitP.Loads.GetComponent(Of LoadsCase4To6)()

                Dim s1 As String = FormattableString.Invariant($"{s}1 = {SpecificPrintingRes.DeadLoadOfSlab} + {SpecificPrintingRes.WeightOfCovering}")
                If ld.ExtraLineLoadList.Count > 0 Then
                    s1 = FormattableString.Invariant($"{s1} + {SpecificPrintingRes.AdditionalLineLoads}")
                End If

                locPF.OutTextRow(g, $"{s1}")
                s1 = FormattableString.Invariant($"{s}2 = {SpecificPrintingRes.DeadLoadOfSlab} + {SpecificPrintingRes.WeightOfCovering} + {SpecificPrintingRes.BalustradeLoad}")
                locPF.OutTextRow(g, $"{s1}")
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}3 = {SpecificPrintingRes.DistributedLiveLoad}"))
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}4 = {SpecificPrintingRes.DistributedLiveLoad}"))
                ' Numbering of the optional cases starts at 5 because four cases are already
                ' printed.
                Dim i As Integer = 5
                If System.Math.Abs(ld.mR(locAppMeasureUnit.LineMomentUnit)) > 0.0001 Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}5 = {SpecificPrintingRes.EdgeMoment}"))
                    i = i + 1
                End If
                If IsExtraLineLoadListAsLiveLoad() Then
                    locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.AdditionalLineLoads}"))
                    i = i + 1
                End If
                ' Two snow cases close the list at i and i + 1.
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i} = {SpecificPrintingRes.SnowLoad}"))
                locPF.OutTextRow(g, FormattableString.Invariant($"{s}{i + 1} = {SpecificPrintingRes.SnowLoad}"))

        End Select
        ' Clears only the local alias; the shared frame stays in place for later sections.
        locPF = Nothing
    End Sub

    ''' <summary>
    ''' Ajouts Hint de schéma statique
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="Page"></param>
    ''' <remarks></remarks>
    Public Overrides Sub PrintAdditionalHints(g As Graphics, Page As Integer)

    End Sub
#End Region

End Class
