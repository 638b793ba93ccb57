Imports HIT.Contract
Imports HIT.Project
Imports HIT.Services
Imports HIT.Windows
Imports SellaVia.Common
Imports SellaVia.Data
Imports SellaVia.Measurement
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' 001's main window behind the licence check, as Program.Main makes it after the splash: in an
''' application domain of its own that reads 001's App.config (HIT.Windows.exe.config).
''' </summary>
Public Class ClassicShellTests

    ''' <summary>
    ''' Runs HIT.Windows.exe in a domain with 001's configuration up to the licence check (the splash
    ''' offers the registration and is closed), then body on an STA thread; returns what body stored
    ''' as "result" or throws what it failed with.
    ''' </summary>
    Private Shared Function InShell(body As CrossAppDomainDelegate) As String
        Dim setup As New AppDomainSetup() With {
            .ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
            .ConfigurationFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HIT.Windows.exe.config")}
        Dim domain = AppDomain.CreateDomain("001", Nothing, setup)
        Try
            Dim start As New Thread(Sub() domain.ExecuteAssembly(Path.Combine(setup.ApplicationBase, "HIT.Windows.exe")))
            start.SetApartmentState(ApartmentState.STA)
            start.Start()
            Dim closer As New Thread(Sub() domain.DoCallBack(AddressOf CloseSplash))
            closer.Start()
            Assert.True(start.Join(60000))
            Dim thread As New Thread(Sub() domain.DoCallBack(body))
            thread.SetApartmentState(ApartmentState.STA)
            thread.Start()
            ' The window's message loop may go on after the job (a closed main window): its answer ends the wait.
            For i As Integer = 1 To 1200
                If domain.GetData("result") IsNot Nothing OrElse domain.GetData("failure") IsNot Nothing Then Exit For
                Thread.Sleep(100)
            Next
            Dim failure = CStr(domain.GetData("failure"))
            If failure IsNot Nothing Then Throw New Xunit.Sdk.XunitException(failure)
            Return CStr(domain.GetData("result"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub CloseSplash()
        For i As Integer = 1 To 300
            Dim splash = Application.OpenForms.OfType(Of frmSplashScreen)().FirstOrDefault()
            If splash IsNot Nothing AndAlso splash.Visible Then
                splash.Invoke(New MethodInvoker(AddressOf splash.Close))
                Return
            End If
            Thread.Sleep(100)
        Next
    End Sub

    ''' <summary>File > New in the shown window.</summary>
    Private Shared Function NewPosition(main As frmMain) As frmMain
        main.MainMenuStrip.Items.Cast(Of ToolStripMenuItem)().First().DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(i) i.Name = "NewToolStripMenuItem").PerformClick()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Application.Run(frmMain) as Program.Main does; the job runs from the window's message loop after File > New.</summary>
    Private Shared Sub Run(job As Func(Of frmMain, String))
        Dim main As frmMain = Nothing
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 500}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Try
                                       AppDomain.CurrentDomain.SetData("result", job(NewPosition(main)))
                                   Catch ex As Exception
                                       AppDomain.CurrentDomain.SetData("failure", ex.ToString())
                                   End Try
                                   If Not main.IsDisposed Then main.Dispose()
                               End Sub
        ' The user's machine (the tries run with LANG=de_DE.UTF-8): 042's print options read the region of the culture.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        ' Program.Main after the splash, with the settings in a file of its own.
        SellaVia.Setting.Load(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".cfg"), "Default")
        ProgramProperties.DatabaseDirectory = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
        ProgramProperties.CustomDatabaseDirectory = Path.Combine(Path.GetTempPath(), "HIT")
        ' An exception the window's message loop catches fails the job.
        AddHandler Application.ThreadException, Sub(sender, e) AppDomain.CurrentDomain.SetData("failure", e.Exception.ToString())
        main = New frmMain()
        timer.Start()
        Application.Run(main)
    End Sub

    Private Shared ReadOnly Property Position As HitPosition
        Get
            Return DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IViewController)().Model, HitPosition)
        End Get
    End Property

    ''' <summary>What clicking a geometry case button does (frmMain.GeomtrieCaseToolStrip_ItemClicked).</summary>
    Private Shared Sub SelectCase(id As String)
        HIT.Services.ApplicationServices.getSingletonService(Of IGeometryCaseService)().SetGeometryCaseAsString(id)
        Position.Geometry.GeometryCase = id
        Application.DoEvents()
    End Sub

    Private Shared Function Find(main As frmMain, name As String) As Control
        Return Application.OpenForms.OfType(Of frmInput)().Single().Controls.Find(name, True).Single()
    End Function

    ''' <summary>A user's entry in a field: the text, then leaving the field.</summary>
    Private Shared Sub Enter(field As Control, text As String)
        field.Text = text
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ConfigCreatesTheGraphicAndPrintingServices()
        Assert.Equal("True True", InShell(Sub() Run(Function(main)
                                                         Dim services = HIT.Services.ApplicationServices.GetInstance()
                                                         Return $"{services.GetService(GetType(IGraphicService)) IsNot Nothing} {services.GetService(GetType(IPrinting)) IsNot Nothing}"
                                                     End Function)))
    End Sub

    ''' <summary>For a HIT2 code, case 1.1's loads (LoadsMassVAndVasM) have rows in the Loads tab that take the user's values.</summary>
    <Fact>
    Public Sub Case1_1LoadsOfAHit2CodeCanBeEntered()
        Assert.Equal("20 -10 40 5", InShell(Sub() Run(Function(main)
                                                           SelectCase("Case1_1")
                                                           Dim tabs = DirectCast(Find(main, "TabControl1"), TabControl)
                                                           tabs.SelectedTab = tabs.TabPages("LoadsTabPage")
                                                           Dim rows = Find(main, "LoadsContainerPanel").Controls(0).Controls.Cast(Of Control)().Where(Function(r) r.Visible)
                                                           For Each entry In {("max mEd", "20"), ("min mEd", "-10"), ("max vEd", "40"), ("min vEd", "5")}
                                                               Enter(rows.Single(Function(r) r.Controls(0).Text = entry.Item1).Controls(1), entry.Item2)
                                                           Next
                                                           Dim loads = DirectCast(Position.Loads.GetComponent(Of LoadsMassVAndVasM)(), LoadsMassVAndVasM)
                                                           Return $"{loads.maxM(LineMoment.kNm_m)} {loads.minM(LineMoment.kNm_m)} {loads.maxV(Lineload.kN_m)} {loads.minV(Lineload.kN_m)}"
                                                       End Function)))
    End Sub

    ''' <summary>
    ''' Case 2 with the slab's self-weight switch turned off in the Loads tab: Calculate keeps the entered
    ''' g Slab, and it is the slab load of the permanent load case (not h × 25).
    ''' </summary>
    <Fact>
    Public Sub Case2EnteredSlabLoadWithTheSwitchOffIsTheCalculatedSlabLoad()
        Assert.Equal("False 7 True", InShell(Sub() Run(Function(main)
                                                            SelectCase("Case2")
                                                            Dim tabs = DirectCast(Find(main, "TabControl1"), TabControl)
                                                            tabs.SelectedTab = tabs.TabPages("LoadsTabPage")
                                                            Dim row = Find(main, "LoadsContainerPanel").Controls(0).Controls.Cast(Of Control)().Single(Function(r) r.Visible AndAlso r.Controls(0).Text = "g Slab")
                                                            row.Controls.OfType(Of CheckBox)().Single().Checked = False
                                                            Enter(row.Controls(1), "7")
                                                            DirectCast(Find(main, "CalculationButton"), Button).PerformClick()
                                                            Dim loads = DirectCast(Position.Loads.GetComponent(Of LoadsCase2To3)(), LoadsCase2To3)
                                                            Dim geometry = Position.Geometry.GetComponentObject(Of Case2SlabGeometrie)()
                                                            ' As in the generation test: the slab reaches over the edge distance and the 80 mm joint.
                                                            Dim b As Double = geometry.B(Linear.m), l As Double = geometry.L(Linear.m) + geometry.ty(Linear.m) + 0.08
                                                            Dim permanent As Double = (7 + loads.gCover(Distributedload.kN_m2)) * b * l + loads.gBal(Lineload.kN_m) * (b + 2 * l)
                                                            Dim action As Double = SellaVia.FEM.FiniteElemente.GetInstance().ConditionOfEquilibrium(0).Action
                                                            Return $"{loads.gSlabAuto} {loads.gSlab(Distributedload.kN_m2)} {Math.Abs(action - permanent) < 0.000001}"
                                                        End Function)))
    End Sub

    ''' <summary>File > Close in case 1.1, whose bearing has no spring constant: Mono validates every field on closing.</summary>
    <Fact>
    Public Sub FileCloseClosesInCase1_1()
        Assert.Equal("True", InShell(Sub() Run(Function(main)
                                                    SelectCase("Case1_1")
                                                    main.MainMenuStrip.Items.Cast(Of ToolStripMenuItem)().First().DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(i) i.Name = "CloseToolStripMenuItem").PerformClick()
                                                    Application.DoEvents()
                                                    Return main.IsDisposed.ToString()
                                                End Function)))
    End Sub

    ''' <summary>With slab and main unit both cm, right-clicking the main unit and choosing mm changes the main unit.</summary>
    <Fact>
    Public Sub UnitMenuOfTheMainUnitChangesTheMainUnit()
        Assert.Equal("cm mm", InShell(Sub() Run(Function(main)
                                                     Dim units = DirectCast(HIT.Services.ApplicationServices.getSingletonService(Of IMeasureUnitService)(), IHitMeasurementService)
                                                     units.SlabLinearUnit = Linear.cm
                                                     Dim label = main.Controls.Find("StatusStrip1", True).Cast(Of StatusStrip)().Select(Function(strip) strip.Items("MainLinearUnitToolStripStatusLabel")).Single(Function(item) item IsNot Nothing)
                                                     GetType(ToolStripItem).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(label, New Object() {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})
                                                     Dim menu = DirectCast(GetType(frmMain).GetProperty("LinearMeasureContextMenuStrip", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), ContextMenuStrip)
                                                     menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "mm").PerformClick()
                                                     Return $"{units.SlabLinearUnit.Symbol} {units.MainLinearUnit.Symbol}"
                                                 End Function)))
    End Sub

    ''' <summary>File > Open of an old INI-style .HIT file (ANSI, with an umlaut): the input form shows the position's code, concretes and comment, and Calculate is enabled.</summary>
    <Fact>
    Public Sub AnOldHitFileOpensIntoTheInputFormReadyToCalculate()
        Assert.Equal("DIN 1045-1 HIT2 C30/37 C30/37 Balkon Süd True", InShell(Sub() Run(Function(main)
            Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".HIT")
            IO.File.WriteAllText(file, String.Join(vbCrLf, "HIT V 3.1", "1", "[Projekt]", "Projekt_1=Haus", "[Berechnung_1]", "Pos=B4", "Bem=Balkon Süd", "AnzPlatten=3",
                "Norm=10", "Fall=Fall21", "h_HIT=18", "Concrete=C 30/37", "lx=4.2", "ly=1.8", "gGel=2.5"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
            DirectCast(GetType(frmMain).GetField("AppLoadSave", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), SellaVia.LoadSave).Load(file)
            Application.DoEvents()
            Dim code = DirectCast(DirectCast(Find(main, "DesignCodeComboBox"), ComboBox).SelectedItem, ImageComboItem).Tag
            Return $"{code} {Find(main, "ConcreteSlabComboBox").Text} {Find(main, "ConcreteComboBox").Text} {Find(main, "CommentTextBox").Text} {Find(main, "CalculationButton").Enabled}"
        End Function)))
    End Sub

    ''' <summary>frmMain docks the explorer into its panel, then hands it the data: from then on it is seen.</summary>
    <Fact>
    Public Sub TheExplorerDockedInThePanelShowsOnDisplay()
        Using host As New Form(), explorer As New frmProjectExplorer()
            frmMain.DockWinInControl(explorer, host)
            host.Show()
            explorer.Display(HitData.GetInstance())
            Assert.True(explorer.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' At both window widths every explorer button stays on the bar (Mono raises a click in the overflow on the drop-down,
    ''' not on the bar); a mouse click on Add component adds a component and shows its form.
    ''' </summary>
    <Fact>
    Public Sub TheExplorersButtonsStayOnItsBarAndAddComponentShowsTheComponentForm()
        Assert.Equal("Main Main Main Main Main Main Main Main StructureComponent True", InShell(Sub() Run(Function(main)
            Dim explorer = Application.OpenForms.OfType(Of frmProjectExplorer)().Single()
            Dim bar = explorer.Controls.OfType(Of ToolStrip)().Single()
            Dim placements As New List(Of String)
            For Each size In {New Size(1270, 1000), New Size(1024, 740)}
                main.Size = size
                Application.DoEvents()
                placements.AddRange(bar.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Placement.ToString()))
            Next
            Dim item = bar.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Add component")
            Dim mouse As New MouseEventArgs(MouseButtons.Left, 1, item.Bounds.X + 5, item.Bounds.Y + 5, 0)
            For Each handler In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
                GetType(ToolStrip).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, New Object() {mouse})
            Next
            Application.DoEvents()
            Return $"{String.Join(" ", placements)} {HitData.GetInstance().SelectedElement.GetType().Name} {Application.OpenForms.OfType(Of frmComponent)().Single().Visible}"
        End Function)))
    End Sub

    ''' <summary>In the work area, the input form keeps Calculate and Receive position inside its visible part, below the tabs.</summary>
    <Fact>
    Public Sub TheInputFormsButtonsLieInsideTheVisibleForm()
        Using main As New frmMainInput(HitData.GetInstance()) With {.ClientSize = New Size(1000, 700)}
            main.Show()
            ' As frmMain's Load: the view controller hands the model to the views (the geometry forms keep it for later unit changes).
            ApplicationServices.getSingletonService(Of IViewController)().Refresh()
            Dim input = main.Controls.Find("frmInput", True).Single()
            Dim tabs = input.Controls.Find("TabControl1", True).Single()
            For Each name In {"CalculationButton", "ReceivePositionButton"}
                Dim button = input.Controls.Find(name, True).Single()
                Dim bounds = input.RectangleToClient(button.RectangleToScreen(button.ClientRectangle))
                Assert.True(button.Visible AndAlso input.ClientRectangle.Contains(bounds), name & " " & bounds.ToString())
                Assert.True(bounds.Top >= tabs.Bottom, name & " under the tabs")
            Next
        End Using
    End Sub

    ''' <summary>On the last tab (Bearing, moved in from its own form) Continue becomes Start New Calc, 38 wider to the left: both buttons read their action and lie whole inside the page.</summary>
    <Fact>
    Public Sub TheLastTabsBackAndStartNewCalcLieWholeInsideThePage()
        Assert.Equal("BearingTabPage: Back, Start New Calc", InShell(Sub() Run(Function(main)
                                                                                   Dim tabs = DirectCast(Find(main, "TabControl1"), TabControl)
                                                                                   tabs.SelectedIndex = tabs.TabCount - 1
                                                                                   Application.DoEvents()
                                                                                   Dim page = tabs.SelectedTab
                                                                                   Dim buttons = page.Controls(0).Controls.OfType(Of Button)().OrderBy(Function(b) b.Left).ToList()
                                                                                   For Each button In buttons
                                                                                       Dim bounds = page.RectangleToClient(button.RectangleToScreen(button.ClientRectangle))
                                                                                       Assert.True(page.ClientRectangle.Contains(bounds), button.Text & " " & bounds.ToString())
                                                                                   Next
                                                                                   Return page.Name & ": " & String.Join(", ", buttons.Select(Function(b) b.Text))
                                                                               End Function)))
    End Sub

    ''' <summary>
    ''' Case 3 with a two-piece bearing: Delete, answered Yes, in the X and then the Y table while a row is current but no
    ''' cell is selected leaves the view controller enabled.
    ''' </summary>
    <Fact>
    Public Sub DeleteWithNoCellSelectedLeavesTheViewControllerEnabled()
        Assert.Equal("True True", InShell(Sub() Run(Function(main)
            SelectCase("Case3")
            Dim tabs = DirectCast(Find(main, "TabControl1"), TabControl)
            tabs.SelectedIndex = tabs.TabCount - 1
            ' The special elements have tables and buttons of the same names.
            Dim onPage = Function(name As String) tabs.SelectedTab.Controls.Find(name, True).Single()
            DirectCast(onPage("BearingPieceTypeComboBox"), ComboBox).SelectedIndex = 1
            ' The user's Yes to each question to delete.
            Dim answer As New System.Windows.Forms.Timer() With {.Interval = 100}
            AddHandler answer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.DialogResult = DialogResult.Yes)
            answer.Start()
            Dim controller = HIT.Services.ApplicationServices.getSingletonService(Of IViewController)()
            Dim seen As New List(Of String)
            For Each side In {"X", "Y"}
                DirectCast(onPage(side & "AddButton"), Button).PerformClick()
                Dim grid = DirectCast(onPage(side & "BearingDataGridView"), DataGridView)
                grid.CurrentCell = grid(1, 0)
                grid.ClearSelection()
                DirectCast(onPage(side & "DelButton"), Button).PerformClick()
                seen.Add(controller.Enabled.ToString())
            Next
            answer.Dispose()
            Return String.Join(" ", seen)
        End Function)))
    End Sub

    ''' <summary>
    ''' In member balcony mode, where that system sets the design code, a position with a concrete but no slab concrete
    ''' gets the code's first slab concrete when its code is set.
    ''' </summary>
    <Fact>
    Public Sub ACodeSetInMemberBalconyModeGivesAPositionWithoutSlabConcreteOne()
        Assert.Equal("C20/25", InShell(Sub() Run(Function(main)
            ProgramProperties.ProgramMode = EProgramMode.MemberBalconySystem
            Position.GeneralStatements.ConcreteSlab = Nothing
            HIT.Services.ApplicationServices.getSingletonService(Of IDesignCodeService)().SetCodeAsString("SIA 262 HIT2")
            Position.GeneralStatements.DesignCode = "SIA 262 HIT2"
            Return Position.GeneralStatements.ConcreteSlab?.Name
        End Function)))
    End Sub

End Class
