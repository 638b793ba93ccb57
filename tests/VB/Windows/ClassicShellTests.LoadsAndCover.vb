Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms

' The Loads tab's g Slab, the cover rows of the geometry page and the bearing wizard's cover, in 001's shell as ClassicShellTests starts it.
Partial Public Class ClassicShellTests

    ''' <summary>
    ''' Case 2, g Slab entered as 7 with the self-weight switch off, then the switch on: after Calculate, after a typed
    ''' h of 24 cm and after the element height 22 from its list, the field shows the model's h × 25.
    ''' </summary>
    <Fact>
    Public Sub TheSlabLoadFieldShowsTheModelsValueWithTheSwitchOn()
        Assert.Equal("5 True 6 True 5.5 True", InShell(Sub() Run(Function(main)
            SelectCase("Case2")
            Dim tabs = DirectCast(Find(main, "TabControl1"), TabControl)
            tabs.SelectedTab = tabs.TabPages("LoadsTabPage")
            Dim row = Find(main, "LoadsContainerPanel").Controls(0).Controls.Cast(Of Control)().Single(Function(r) r.Visible AndAlso r.Controls(0).Text = "g Slab")
            Dim switch = row.Controls.OfType(Of CheckBox)().Single()
            switch.Checked = False
            Enter(row.Controls(1), "7")
            switch.Checked = True
            Dim units = DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IMeasureUnitService)(), IHitMeasurementService)
            Dim loads = DirectCast(Position.Loads.GetComponent(Of LoadsCase2To3)(), LoadsCase2To3)
            Dim seen As New List(Of String)
            Dim look = Sub() seen.Add($"{loads.gSlab(Distributedload.kN_m2).ToString(CultureInfo.InvariantCulture)} {row.Controls(1).Text = units.ValueToStringWithFormat(loads.gSlab(units.DistributedloadUnit), EVarNameID.gSlab)}")
            DirectCast(Find(main, "CalculationButton"), Button).PerformClick()
            look()
            Dim h = Find(main, "hNumEdit")
            h.Text = "24"
            GetType(Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h, New Object() {New CancelEventArgs()})
            look()
            Dim hHit = DirectCast(Find(main, "hHitComboBox"), ComboBox)
            hHit.SelectedIndex = hHit.Items.IndexOf("22")
            look()
            Return String.Join(" ", seen)
        End Function)))
    End Sub

    ''' <summary>Case 3 with the main unit mm: both cover labels read "[mm (cm)]" and end left of their combo boxes.</summary>
    <Fact>
    Public Sub TheCoverLabelsEndLeftOfTheirFieldsWithTheMainUnitMm()
        Assert.Equal("True True", InShell(Sub() Run(Function(main)
            DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IMeasureUnitService)(), IHitMeasurementService).MainLinearUnit = Linear.mm
            SelectCase("Case3")
            Dim tabs = DirectCast(Find(main, "TabControl1"), TabControl)
            tabs.SelectedTab = tabs.TabPages("GeometryTabPage")
            Application.DoEvents()
            Return String.Join(" ", {("NomCLabel", "nomCComboBox"), ("NomCyLabel", "nomCyComboBox")}.Select(Function(pair)
                Dim label = Find(main, pair.Item1), field = Find(main, pair.Item2)
                Return (label.Visible AndAlso field.Visible AndAlso label.ToString().EndsWith("[mm (cm)]") AndAlso label.Right < field.Left).ToString()
            End Function))
        End Function)))
    End Sub

    ''' <summary>Case 2 with the main unit m: the bearing wizard's default cover, "m (cm)", reaches the bearing parts with its decimals.</summary>
    <Fact>
    Public Sub TheBearingWizardStoresTheChosenCoverWithTheMainUnitM()
        Assert.Equal("True", InShell(Sub() Run(Function(main)
            DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IMeasureUnitService)(), IHitMeasurementService).MainLinearUnit = Linear.m
            SelectCase("Case2")
            Dim parts = Position.Bearing.GetComponent(Of HitBearingBase)().XBearingParts
            Dim code = DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IDesignCodeService)().Code, DesignCode)
            ' As frmBearing's X wizard button opens it; the user's OK once the dialog shows.
            main.BeginInvoke(New MethodInvoker(Sub() DirectCast(Application.OpenForms.OfType(Of HIT.Windows.frmBearingWizard)().Single().Controls.Find("OKButton", True).Single(), Button).PerformClick()))
            Using wizard As New HIT.Windows.frmBearingWizard()
                wizard.Display(100, parts)
            End Using
            Return (Math.Abs(parts(0).ConcreteCover(Linear.cm) - code.ConcreteCoverDefault.Value(Linear.cm)) < 0.01).ToString()
        End Function)))
    End Sub

End Class
