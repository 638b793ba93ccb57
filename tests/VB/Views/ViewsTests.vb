Imports System.Drawing
Imports System.Windows.Forms
Imports HIT.Contract
Imports HIT.Services
Imports HIT.Views
Imports Moq
Imports SellaVia.Common

''' <summary>046's result views on the selection test double of the Services section, and its view area as 001's ViewArea creates it.</summary>
<Collection("HitData")>
Public Class ViewsTests
    Implements IDisposable

    ''' <summary>
    ''' The shared selection service is a Moq mock, and the tests configure it through this handle.
    ''' Dispose clears those setups so one test's lists and handlers don't carry into the next test
    ''' of the collection.
    ''' </summary>
    Private ReadOnly m_selection As Mock(Of IHitSelection) = Mock.Get(ApplicationServices.getSingletonService(Of IHitSelection)())

    Public Sub Dispose() Implements IDisposable.Dispose
        m_selection.Reset()
    End Sub

    ''' <summary>
    ''' Builds a laying section with direction X, a status whose OK is the given flag, and the given
    ''' sum elements. An empty parameter list gives a section without elements.
    ''' </summary>
    Private Shared Function Section(ok As Boolean, ParamArray elements As IHitSumElements()) As ILayingSection
        Dim status As New Mock(Of ISelectionStatus)()
        status.SetupGet(Function(s) s.OK).Returns(ok)
        Dim layingSection As New Mock(Of ILayingSection)()
        layingSection.SetupGet(Function(l) l.Direction).Returns("X")
        layingSection.SetupGet(Function(l) l.Status).Returns(status.Object)
        layingSection.SetupGet(Function(l) l.SumElementList).Returns(elements.ToList())
        Return layingSection.Object
    End Function

    ''' <summary>frmResults as 002's LayoutController creates it, refreshed when the selection reports a changed element.</summary>
    Private Function ShowResults(ParamArray sections As ILayingSection()) As Form
        ' The list is set up before the form is shown and the event raised, so the refresh that
        ' the event triggers reads these sections.
        m_selection.SetupGet(Function(s) s.LayingSelectionList).Returns(sections.ToList())
        Dim form As New frmResults()
        form.Show()
        ' Raise fires ElementChanged on the mock with no sender, and the form's handler rebuilds
        ' the grid from LayingSelectionList.
        m_selection.Raise(Sub(s) AddHandler s.ElementChanged, Nothing, New ElementChangedEventArg(0, 0))
        Return form
    End Function

    Private Shared Function Grid(form As Form) As DataGridView
        Return DirectCast(form.Controls("ResultDataGridView"), DataGridView)
    End Function

    Private Shared Function Cells(row As DataGridViewRow) As String
        ' Values are converted with the invariant culture, so 0.5 prints as 0.5 in any culture. A
        ' Nothing value becomes an empty string, which is why the second row's expected text ends
        ' in a space.
        Return String.Join(" ", row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value, Globalization.CultureInfo.InvariantCulture)))
    End Function

    <Fact>
    Public Sub ResultsListTheElementsOfEachLayingSectionWithTheirUtilisation()
        Dim element As New Mock(Of IHitSumElements)()
        element.SetupGet(Function(e) e.Position).Returns("1")
        element.SetupGet(Function(e) e.Type).Returns("HIT-MVX 08")
        element.SetupGet(Function(e) e.utiliz_M).Returns(0.5)
        element.SetupGet(Function(e) e.utiliz_V).Returns(0.25)
        element.SetupGet(Function(e) e.Count).Returns(3)
        element.SetupGet(Function(e) e.Weight).Returns(12.5)

        Using form = ShowResults(Section(True, element.Object), Section(False))
            Dim grid = ViewsTests.Grid(form)
            ' There is one row for section A's single element and one for section B, which has no
            ' elements and no solution. Rows are lettered by their section's order.
            Assert.Equal(2, grid.Rows.Count)
            ' Direction, section letter, position, type, eta M, eta V, eta V max (only shear types show it), count, weight.
            Assert.Equal("X A 1 HIT-MVX 08 0.5 0.25 - 3 12.5", Cells(grid.Rows(0)))
            ' A section without a solution gets one marked row (its weight cell stays empty).
            Assert.Equal("X B - Keine Lösung! - - - - ", Cells(grid.Rows(1)))
            ' Besides its text, the no-solution row is marked by its LightCoral background.
            Assert.Equal(Color.LightCoral, grid.Rows(1).DefaultCellStyle.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub HoveringTheSectionLetterSendsTheSectionIndex()
        Dim element As New Mock(Of IHitSumElements)()
        element.SetupGet(Function(e) e.Type).Returns("HIT-DD 10")
        Dim sent As IMessageSubjectValue = Nothing
        ' 018's sender, for this test only: graphics of other tests listen to a shared one.
        Dim services = DirectCast(ApplicationServices.getSingletonService(Of IServiceProvider)(), System.ComponentModel.Design.IServiceContainer)
        Dim sender As New HIT.Project.MessageSender()
        ' The handler keeps the last message sent, so sent stays Nothing and the assertions fail
        ' if no message goes out.
        AddHandler sender.Sent, Sub(o, e) sent = DirectCast(e.Message, IMessageSubjectValue)
        services.AddService(GetType(IMessageSender), sender)
        Try
            ' The first section is solved but empty. Row 1 belongs to the second section, so the
            ' message carries index 1.
            Using form = ShowResults(Section(True), Section(True, element.Object))
                Dim grid = ViewsTests.Grid(form)
                ' The mouse entering the second row's section cell ("B").
                GetType(DataGridView).GetMethod("OnCellMouseEnter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                    Invoke(grid, {New DataGridViewCellEventArgs(grid.Columns("LayingSection").Index, 1)})
                ' The subject is the name of the hovered column.
                Assert.Equal("LayingSection", sent.Subject)
                Assert.Equal(1, sent.Value)
            End Using
        Finally
            ' This runs in Finally, also when an assertion fails, so the sender added here doesn't
            ' outlive this test.
            services.RemoveService(GetType(IMessageSender))
        End Try
    End Sub

    ''' <summary>
    ''' Mocks an element interface of type T with the given type name and main type MVX. The
    ''' constraint lets the same helper mock IHitElement and derived interfaces such as
    ''' IHit2Element.
    ''' </summary>
    Private Shared Function Element(Of T As {Class, IHitElement})(type As String) As Mock(Of T)
        Dim e As New Mock(Of T)()
        e.SetupGet(Function(x) x.Type).Returns(type)
        e.SetupGet(Function(x) x.MainType).Returns("MVX")
        Return e
    End Function

    ''' <summary>A laying section whose one element (chosen: the first) may be exchanged for the others.</summary>
    Private Shared Function Choice(Of T As {Class, IHitElement})(ByRef selectable As Mock(Of ISelectableHitElement), ParamArray elements As T()) As ILayingSection
        selectable = New Mock(Of ISelectableHitElement)()
        ' SetupProperty makes Element a stored read-write property that starts at the first
        ' element. The form's pick and the test's own assignments are therefore kept and read
        ' back.
        selectable.SetupProperty(Function(s) s.Element, elements(0))
        selectable.SetupGet(Function(s) s.ElementList).Returns(elements.Cast(Of IHitElement)().ToList())
        Dim layingSection As New Mock(Of ILayingSection)()
        layingSection.SetupGet(Function(l) l.Direction).Returns("X")
        ' The section offers exactly one exchangeable element, the selectable above, and its sum
        ' list is empty.
        layingSection.SetupGet(Function(l) l.ElementList).Returns(New List(Of ISelectableHitElement) From {selectable.Object})
        layingSection.SetupGet(Function(l) l.SumElementList).Returns(New List(Of IHitSumElements))
        Return layingSection.Object
    End Function

    ''' <summary>Picks the entry at index in the type combo of the grid's first row, as the user does.</summary>
    Private Shared Sub PickType(grid As DataGridView, column As String, index As Integer)
        ' Mono creates the form's BindingContext on the first data-bound editing combo and rebinds the grid, which ends that edit: create it first.
        grid.FindForm().BindingContext.ToString()
        ' Making the first row's cell current and calling BeginEdit opens the combo editor, as a
        ' click into the cell would. Setting its SelectedIndex is then the user's choice.
        grid.CurrentCell = grid(column, 0)
        grid.BeginEdit(False)
        DirectCast(grid.EditingControl, ComboBox).SelectedIndex = index
    End Sub

    <Fact>
    Public Sub APositionsTypeIsExchangedForAnAlternativeInItsCombo()
        Dim a = Element(Of IHitElement)("HIT-MVX 08").Object
        Dim b = Element(Of IHitElement)("HIT-MVX 10").Object
        Dim selectable As Mock(Of ISelectableHitElement) = Nothing
        m_selection.SetupGet(Function(s) s.LayingSelectionList).Returns(New List(Of ILayingSection) From {Choice(selectable, a, b)})
        ' The position's sum follows the chosen element, as the selection's would.
        Dim sum As New Mock(Of IHitSumElements)()
        ' Returns with a function is evaluated on each read, so the sum's Type follows whichever
        ' element the selectable holds at that moment. That is how the grid shows HIT-MVX 10 after
        ' the pick.
        sum.SetupGet(Function(e) e.Type).Returns(Function() selectable.Object.Element.Type)
        m_selection.SetupGet(Function(s) s.PosElementList).Returns(New List(Of IHitSumElements) From {sum.Object})
        Using form As New frmPositions()
            form.Show()
            m_selection.Raise(Sub(s) AddHandler s.ElementChanged, Nothing, New ElementChangedEventArg(0, 0))
            Dim grid = DirectCast(form.Controls("PositionDataGridView"), DataGridView)
            ' Before the pick, the grid shows the first element, which is the one chosen at the
            ' start.
            Assert.Equal("HIT-MVX 08", grid("PosType", 0).Value)

            PickType(grid, "PosType", 1)
            ' The pick writes the combo's second entry into the selectable's Element.
            Assert.Same(b, selectable.Object.Element)
            Assert.Equal("HIT-MVX 10", grid("PosType", 0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub ASectionsElementIsExchangedForAnAlternativeSortedByPriceAndBuildingPhysics()
        Dim database = Mock.Get(ApplicationServices.getSingletonService(Of IHitDataBase)())
        Dim data As New Mock(Of IHitDataElementFactory)()
        ' Any type name gets a HIT2 data element, so the form can look up data for each
        ' alternative.
        data.Setup(Function(f) f.GetElement(It.IsAny(Of String)())).Returns(New Mock(Of IHit2DataElement)().Object)
        database.SetupGet(Function(d) d.DataElementFactory).Returns(data.Object)
        Try
            ' Score: 2 x PercentExpensive + PercentDifference; the cheaper 10 (score 20) sorts before the dearer 08 (score 30).
            Dim elements = {Element(Of IHit2Element)("HIT-MVX 08"), Element(Of IHit2Element)("HIT-MVX 10")}
            For i = 0 To 1
                Dim costs As New Mock(Of ICosts)()
                ' PercentExpensive is 10 for the 08 and 5 for the 10; PercentDifference is 10 for
                ' both.
                costs.SetupGet(Function(c) c.PercentExpensive).Returns(10 - 5 * i)
                Dim physics As New Mock(Of IBuildingPhysics)()
                physics.SetupGet(Function(p) p.PercentDifference).Returns(10.0)
                elements(i).SetupGet(Function(e) e.Costs).Returns(costs.Object)
                elements(i).SetupGet(Function(e) e.BuildingPhysics).Returns(physics.Object)
            Next
            Dim selectable As Mock(Of ISelectableHitElement) = Nothing
            m_selection.SetupGet(Function(s) s.LayingSelectionList).Returns(New List(Of ILayingSection) From {Choice(selectable, elements(0).Object, elements(1).Object)})
            ' The 10 is made the chosen element, so the combo starts on it, as checked below.
            selectable.Object.Element = elements(1).Object
            Using form As New frmElements()
                form.Show()
                m_selection.Raise(Sub(s) AddHandler s.ElementChanged, Nothing, New ElementChangedEventArg(0, 0))
                Dim grid = DirectCast(form.Controls("ResultDataGridView"), DataGridView)
                Dim items = DirectCast(DirectCast(grid("HitType", 0), DataGridViewComboBoxCell).DataSource, BindingSource).List.Cast(Of String)()
                ' Each item holds the type in its first 35 characters, padded with spaces, so the
                ' type is cut out and trimmed. The order shows the sort by score, not the input
                ' order.
                Assert.Equal({"HIT-MVX 10", "HIT-MVX 08"}, items.Select(Function(item) item.Substring(0, 35).Trim()))
                Assert.StartsWith("HIT-MVX 10", CStr(grid("HitType", 0).Value))

                PickType(grid, "HitType", 1)
                ' Index 1 of the sorted list is the 08, which was the first input element.
                Assert.Same(elements(0).Object, selectable.Object.Element)
            End Using
        Finally
            ' The factory is set back to Nothing even on failure, so later tests of the collection
            ' don't see this test's factory.
            database.SetupGet(Function(d) d.DataElementFactory).Returns(CType(Nothing, IHitDataElementFactory))
        End Try
    End Sub

    <Fact>
    Public Sub PickingTheMoreEntryListsEveryElementOfTheSection()
        Dim database = Mock.Get(ApplicationServices.getSingletonService(Of IHitDataBase)())
        Dim data As New Mock(Of IHitDataElementFactory)()
        data.Setup(Function(f) f.GetElement(It.IsAny(Of String)())).Returns(New Mock(Of IHit2DataElement)().Object)
        database.SetupGet(Function(d) d.DataElementFactory).Returns(data.Object)
        Try
            ' Eleven HIT2 elements, one more than a row shows, in price order, then a plain element: the chosen one.
            Dim elements As New List(Of IHitElement)
            For i = 0 To 10
                Dim e = Element(Of IHit2Element)("HIT-MVX " & i.ToString("00"))
                Dim costs As New Mock(Of ICosts)()
                ' PercentExpensive rises with i and PercentDifference stays at Moq's default of 0.
                ' Each score is therefore 2 x i, and the price order equals the creation order.
                costs.SetupGet(Function(c) c.PercentExpensive).Returns(i)
                Dim physics As New Mock(Of IBuildingPhysics)()
                e.SetupGet(Function(x) x.Costs).Returns(costs.Object)
                e.SetupGet(Function(x) x.BuildingPhysics).Returns(physics.Object)
                elements.Add(e.Object)
            Next
            ' The twelfth element, at index 11, is not a HIT2 element and is made the chosen one
            ' below.
            elements.Add(Element(Of IHitElement)("HIT-Q 01").Object)
            Dim selectable As Mock(Of ISelectableHitElement) = Nothing
            m_selection.SetupGet(Function(s) s.LayingSelectionList).Returns(New List(Of ILayingSection) From {Choice(selectable, elements.ToArray())})
            selectable.Object.Element = elements(11)
            Using form As New frmElements()
                form.Show()
                m_selection.Raise(Sub(s) AddHandler s.ElementChanged, Nothing, New ElementChangedEventArg(0, 0))
                Dim grid = DirectCast(form.Controls("ResultDataGridView"), DataGridView)
                ' This is a function, so each call reads the combo's data source as it stands at
                ' that moment, before and after the pick. Math.Min keeps the cut from failing on
                ' entries shorter than 35 characters, such as "...".
                Dim types = Function() DirectCast(DirectCast(grid("HitType", 0), DataGridViewComboBoxCell).DataSource, BindingSource).List.Cast(Of String)().Select(Function(item) item.Substring(0, Math.Min(item.Length, 35)).Trim()).ToList()
                ' There are twelve entries: ten HIT2 elements, the chosen HIT-Q 01 and the "..."
                ' entry. The eleventh HIT2 element, HIT-MVX 10, is left out.
                Assert.Equal(12, types().Count)
                Assert.Equal({"HIT-Q 01", "..."}, types().Skip(10))

                ' Index 11 is the "..." entry. Picking it lists every element of the section in
                ' the section's own order, while the chosen element stays HIT-Q 01.
                PickType(grid, "HitType", 11)
                Assert.Equal(elements.Select(Function(e) e.Type), types())
                Assert.Same(elements(11), selectable.Object.Element)
            End Using
        Finally
            database.SetupGet(Function(d) d.DataElementFactory).Returns(CType(Nothing, IHitDataElementFactory))
        End Try
    End Sub

    ''' <summary>As 001's ViewArea does with the appSettings IViewAreaFactory.Assembly / .Class.</summary>
    Private Shared Function CreateViewArea() As IViewArea
        ' Activator.CreateInstance by assembly and type name returns an ObjectHandle. Unwrap gives
        ' the object, which must implement IViewArea.
        Return DirectCast(Activator.CreateInstance("HIT.Views", "RENVAREX.Views.ViewAreaFactory").Unwrap(), IViewArea)
    End Function

    <Fact>
    Public Sub TheViewAreaCreatedByNameGivesTheTabbedMainView()
        Dim view = CreateViewArea().MainControl
        Dim tabs = DirectCast(view.Controls("TabControl1"), TabControl)
        ' The main view holds its three tabs in this order: edit, FEM and 3D.
        Assert.Equal({"ViewEditTabPage", "ViewFEMTabPage", "View3DTabPage"}, tabs.TabPages.Cast(Of TabPage)().Select(Function(p) p.Name))
        ' MainControl is a Form here. Disposing it ends its following of the workplace, which the
        ' last test checks.
        DirectCast(view, Form).Dispose()
    End Sub

    <Fact>
    Public Sub EnteringAnInputWorkplaceLeavesTheFemTabButNotThe3DTab()
        Dim view = CreateViewArea().MainControl
        Dim tabs = DirectCast(view.Controls("TabControl1"), TabControl)
        view.Show()
        ' The view controller singleton also serves as the workplace switch that the main view
        ' follows.
        Dim workPlace = DirectCast(ApplicationServices.getSingletonService(Of IViewController)(), IWorkPlace)

        tabs.SelectedIndex = 2
        workPlace.WorkPlace = "Loads"
        ' On the 3D tab, entering Loads leaves the selected tab as it is.
        Assert.Equal(2, tabs.SelectedIndex)

        tabs.SelectedIndex = 1
        workPlace.WorkPlace = "Geometry"
        ' On the FEM tab, entering Geometry moves the view to the first tab, the edit tab.
        Assert.Equal(0, tabs.SelectedIndex)
        DirectCast(view, Form).Dispose()
    End Sub

    <Fact>
    Public Sub AClosedMainViewNoLongerFollowsTheWorkplace()
        Dim view = CreateViewArea().MainControl
        Dim tabs = DirectCast(view.Controls("TabControl1"), TabControl)
        view.Show()
        tabs.SelectedIndex = 1
        DirectCast(view, Form).Dispose()

        DirectCast(ApplicationServices.getSingletonService(Of IViewController)(), IWorkPlace).WorkPlace = "Loads"
        ' After disposal, the workplace change no longer reaches the tabs, so the selection stays
        ' on tab 1.
        Assert.Equal(1, tabs.SelectedIndex)
    End Sub
End Class
