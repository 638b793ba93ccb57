' Sets up and runs the bearing input form: the constructor fills image lists and combo boxes for
' support, bearing piece and height offset types, drops the height offset columns when they are
' not allowed, and subscribes to culture changes. ModelPropertyChanged reloads the bearing
' component from the HitPosition model when the model, geometry case or design code changes, and
' passes all other property changes to RefreshValues. The X table handlers edit the grid and
' m_BearingData.XBearingParts in step, so that grid row i stays matched to part i. Numeric cells
' are checked in CellValidating once an edit has begun.
Imports SellaVia.Windows

Imports SellaVia.Common
Imports SellaVia.Common.Presentation
Imports SellaVia.Contracts
Imports SellaVia.Windows.Data
Imports HIT.Services
Imports HIT.Project
Imports HIT.Project.Contracts
Imports HIT.Views
Imports SellaVia.Log
Imports HIT.Contract

Partial Public Class frmBearing
    Inherits HIT.Windows.frmViewBase
    Implements SellaVia.Common.IView

#Region "Constructors"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Call ViewController.Attach(Me)

        'Füllen der X und Y- Bearing Bilderliste
        For i = 0 To SupportTypeImageList.Images.Count - 1
            ' Copies each image with its key, in the same order, so that Y_SupportType gets its
            ' own list whose image indices match SupportTypeImageList.
            m_yBearingSupportTypeImageList.Images.Add(SupportTypeImageList.Images.Keys(i), SupportTypeImageList.Images(i))
        Next i

        'Initialize Y-SupportType ImageList
        Y_SupportType.ImageList = m_yBearingSupportTypeImageList

        'Füllen der X,Y- Lagertyp Ausklappbox
        SupportTypeImageCombo.Items.Add(New ImageComboItem("", 0, HIT.Project.SupportType.Fixed))
        ' The second argument is an image index: Fixed shows image 0 and Hinged shows image 1.
        SupportTypeImageCombo.Items.Add(New ImageComboItem("", 1, HIT.Project.SupportType.Hinged))


        ''Füllen der BearingPiece Type ComboBox
        BearingPieceTypeComboBox.Items.Add(New ImageComboItem(My.Resources.InputResources.Continuous, 1, HIT.Project.BearingPieceType.OnePiece))
        ' Both entries use image index 1 and differ only by text and by the BearingPieceType value
        ' they carry.
        BearingPieceTypeComboBox.Items.Add(New ImageComboItem(My.Resources.InputResources.DevidedInManyParts, 1, HIT.Project.BearingPieceType.Multipiece))

        'Füllen der X- Height offset types
        cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("-", 0, HIT.Contract.HeightOffsetType.None))
        cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("OU", 1, HIT.Contract.HeightOffsetType.TOP))
        cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("OD", 2, HIT.Contract.HeightOffsetType.BOTTOM))
        cbxHeightOffsetTypeX.Items.Add(New ImageComboItem("WALL", 3, HIT.Contract.HeightOffsetType.WB))
        ' Index 0 is the "-" entry, so None is preselected.
        cbxHeightOffsetTypeX.SelectedIndex = 0

        'Füllen der -Height offset types
        cbxHeightOffsetTypeY.Items.Add(New ImageComboItem("-", 0, HIT.Contract.HeightOffsetType.None))
        cbxHeightOffsetTypeY.Items.Add(New ImageComboItem("OU", 1, HIT.Contract.HeightOffsetType.TOP))
        cbxHeightOffsetTypeY.Items.Add(New ImageComboItem("OD", 2, HIT.Contract.HeightOffsetType.BOTTOM))
        cbxHeightOffsetTypeY.Items.Add(New ImageComboItem("WALL", 3, HIT.Contract.HeightOffsetType.WB))
        cbxHeightOffsetTypeY.SelectedIndex = 0

        '
        'Fill List of Combo Boxies from SupportType Enumeration
        '
        Dim supportNames As String() = System.Enum.GetNames(GetType(HIT.Project.SupportType))
        ' Each enum name is added as a plain text item, so these cells hold name strings, which is
        ' what XAddButton_Click writes through Support.ToString().
        For Each supportName As String In supportNames
            ' ElasticBearing is never offered in the table support type lists.
            If supportName = HIT.Project.SupportType.ElasticBearing.ToString() Then
                Continue For
            End If
            X_SupportType.Items.Add(supportName)
            Y_SupportType.Items.Add(supportName)
        Next

        ' When offsets are not allowed, both offset-related columns are taken out of each grid and
        ' the offset name lists are never filled.
        If HIT.Contract.ProgramProperties.HeightOffsetAllowed = False Then
            'The Height offset is disabled and the colums must be removed to avoid input of the values
            Me.XBearingDataGridView.Columns.Remove(Me.X_HeightOffset)
            Me.XBearingDataGridView.Columns.Remove(Me.X_ComponentWidth)
            Me.YBearingDataGridView.Columns.Remove(Me.Y_HeightOffset)
            Me.YBearingDataGridView.Columns.Remove(Me.Y_ComponentWidth)
        Else
            '
            'Fill List of Combo Boxies from HeightOffSetType Enumeration
            '
            Dim heightOffSetTypeName As String() = System.Enum.GetNames(GetType(HIT.Contract.HeightOffsetType))
            For Each heightOffSetName As String In heightOffSetTypeName
                Me.X_HeightOffset.Items.Add(heightOffSetName)
                Me.Y_HeightOffset.Items.Add(heightOffSetName)
            Next
        End If
        ' TryCast gives Nothing when the service is absent or of another type, and in that case no
        ' CultureChanged handler is attached.
        m_LanguageService = TryCast(ApplicationServices.GetInstance().GetService(GetType(ILanguageService)), ILanguageService)
        If Not m_LanguageService Is Nothing Then
            AddHandler m_LanguageService.CultureChanged, AddressOf CultureChanged
        End If
        ' Runs once at construction so that unit display is set before any culture change arrives.
        RefreshMearsureUnits()
    End Sub

#End Region
#Region "Generated IView Interface Methods"


    ''' <summary>
    ''' Notify the View about a new value of the Model object animated by the Controller
    ''' </summary>
    ''' <param name="sender">The animated Model Object</param>
    ''' <param name="e">Arguments</param>
    ''' <remarks></remarks>
    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        Try


            Select Case e.PropertyName

                ' These three names trigger a full reload of the bearing component and every list
                ' that depends on it.
                Case "IModel", "Geomentry.GeometryCase", "GeneralStatements.DesignCode"
                    Dim hitModel As HIT.Project.HitPosition = DirectCast(ViewController.Model, HIT.Project.HitPosition)
                    ' m_BearingData is the object that the add and delete handlers modify
                    ' directly.
                    m_BearingData = hitModel.Bearing.GetComponent(Of HIT.Project.HitBearingBase)()
                    RefreshBearingPartTable()

                    FillConcreteCoverComboBox()
                    setBearingSupportTypeComboBox()


                    Call SetBearingListBoxItemList()


                    ' A full refresh (True) runs on a design code change or on the first load
                    ' while m_init is set. Clearing m_init means later model or geometry changes
                    ' refresh with False.
                    If e.PropertyName = "GeneralStatements.DesignCode" Or m_init = True Then
                        RefreshAllValues(m_BearingData, True)
                        m_init = False
                    Else
                        RefreshAllValues(m_BearingData, False)
                    End If

                    SetXYBearingPanelAndSupportTypeImageComboVisibility()

                Case Else
                    ' Any other property is passed on unchanged with its original sender and
                    ' arguments.
                    RefreshValues(sender, e)
            End Select

        Catch ex As Exception


            'write Log
            Dim dataService As SellaVia.Services.IDataElementService = ApplicationServices.getSingletonService(Of SellaVia.Services.IDataElementService)()
            ' The model to log is taken from the IViewController registered in ApplicationServices
            ' and serialized to XML through the data element service root. The exception is not
            ' rethrown.
            Dim modelToLog As HIT.Project.HitPosition = DirectCast(CType(ApplicationServices.GetInstance().GetService(GetType(SellaVia.Common.IViewController)), SellaVia.Common.IViewController).Model, HIT.Project.HitPosition)
            LogWriter.Write(ELogType.EXCEPTION, ex, dataService.Root.GetDataXML(modelToLog))



        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Set in CellBeginEdit. CellValidating only checks numbers once this flag is set.
    ''' </summary>
    Private YBearingCellBeginEdit As Boolean = False
    Private XBearingCellBeginEdit As Boolean = False


#Region "X Bearing Table Changed Event Handles"

    ''' <summary>
    ''' Handels the Adding of a new X Support
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub XAddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XAddButton.Click
        Dim xHitBearingPart As New HIT.Project.BearingPart()
        ' The row is numbered RowCount + 1, so with two rows present the new one shows "3".
        ' Distance and width are formatted in the slab linear unit and the offset width in the
        ' main linear unit. The part is appended to XBearingParts after the row, which keeps the
        ' grid and the list index-aligned.
        xHitBearingPart.Support = GetDefaultSupportType()
        'create the new row
        XBearingDataGridView.Rows.Add(New Object() {(XBearingDataGridView.RowCount + 1).ToString(),
                  locAppMeasureUnit.ValueToStringWithFormat(xHitBearingPart.x0(CurrentSlabLinearUnit), EVarNameID.BearingDistance),
                  locAppMeasureUnit.ValueToStringWithFormat(xHitBearingPart.l(CurrentSlabLinearUnit), EVarNameID.BearingWidth),
                    xHitBearingPart.Support.ToString(),
                xHitBearingPart.HeightOffsetType.ToString(),
                locAppMeasureUnit.ValueToStringWithFormat(xHitBearingPart.HeightOffsetWidth(CurrentMainLinearUnit), EVarNameID.BearingHeightOffSetWidth)})
        'add new path object to the hit path
        m_BearingData.XBearingParts.Add(xHitBearingPart)
    End Sub

    ''' <summary>
    ''' Handels an X Support Deleting
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub XDelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XDelButton.Click

        'Ask the user if he really wants to delete
        If Not XBearingDataGridView.CurrentRow Is Nothing Then

            ' Button2 (No) is the default, so pressing Enter does not delete.
            If MessageBox.Show(My.Resources.InputResources.WouldYouLikeToDeleteTheMarkedSupports, My.Resources.InputResources.Delete, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

                ' The controller stays disabled during removal, and the Finally block re-enables
                ' it even if a removal throws.
                ViewController.Enabled = False
                Try
                ' Get the selected Cells.
                Dim selectedCells As DataGridViewSelectedCellCollection = XBearingDataGridView.SelectedCells
                ' The current row can exist while no cells are selected. In that case nothing is
                ' deleted.
                If selectedCells.Count <> 0 Then
                    'Collect the rows of the selected Cells
                    Dim rowIndices As New List(Of Integer)
                    For i As Integer = 0 To selectedCells.Count - 1
                        ' Several selected cells in one row give a single index.
                        If Not rowIndices.Contains(selectedCells(i).RowIndex) Then
                            rowIndices.Add(selectedCells(i).RowIndex)
                        End If
                    Next
                    rowIndices.Sort()
                    'Remove the Rows from the table and from the bearing class model
                    For i As Integer = rowIndices.Count - 1 To 0 Step -1
                        XBearingDataGridView.Rows.RemoveAt(rowIndices(i))
                        m_BearingData.XBearingParts.RemoveAt(rowIndices(i))
                    Next
                    ' After sorting, rowIndices(0) is the smallest deleted index, and rows above
                    ' it keep their numbers. Example: deleting indices 1 and 3 from five rows
                    ' leaves three rows, and rows at indices 1 and 2 are renumbered 2 and 3.
                    Dim index As Integer = rowIndices(0)
                    'Refresh the number of the support
                    For i = index To XBearingDataGridView.Rows.Count - 1
                        XBearingDataGridView.Rows(i).Cells("X_Nr").Value = (i + 1)
                    Next

                    ' The controller is enabled before Refresh so that the refresh runs in the
                    ' enabled state.
                    ViewController.Enabled = True
                    ViewController.Refresh()
                End If
                Finally
                    ViewController.Enabled = True
                End Try
            End If
        End If

    End Sub

    Private Sub XBearingDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles XBearingDataGridView.CellBeginEdit
        XBearingCellBeginEdit = True
    End Sub

    Private Sub XBearingDataGridView_CellValidating(ByVal sender As Object, e As DataGridViewCellValidatingEventArgs) Handles XBearingDataGridView.CellValidating


        '--
        ' prevent DataError in DataGridView
        '--
        Dim columnName As String = Me.XBearingDataGridView.Columns(e.ColumnIndex).Name
        ' The support type, height offset and concrete cover columns hold names, so they are
        ' skipped. Every other column must parse as a Double in the current culture, and setting
        ' Cancel keeps the cell in edit mode until it does.
        If XBearingCellBeginEdit And columnName <> "X_SupportType" And columnName <> "X_HeightOffset" AndAlso columnName <> "X_ConcreteCover" Then
            Dim val As Double
            e.Cancel = Not Double.TryParse(e.FormattedValue.ToString(), val)
        End If

    End Sub


#End Region


End Class
