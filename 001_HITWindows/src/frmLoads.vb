Imports SellaVia.Windows
Imports SellaVia.Measurement
Imports SellaVia.Log
Imports HIT.Project
Imports HIT.Contract
Imports HIT.Services
Imports System.ComponentModel

''' <summary>
''' The loads view: its LoadsPanel goes into frmInput's Loads tab and shows the load components of
''' the position (moment and shear, the extremes of moment and shear with the values acting
''' with them, slab loads, snow, load train, extra line loads).
''' </summary>
Public Class frmLoads : Inherits frmViewBase : Implements SellaVia.Common.IView

    ''' <summary>
    ''' Single top-down column that never wraps; each AddRow call appends one row panel, and the
    ''' extra line load grid comes last, so the order of the AddRow calls in the constructor is the
    ''' order shown on screen.
    ''' </summary>
    Friend WithEvents LoadsPanel As New FlowLayoutPanel() With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .Width = 560}
    Friend WithEvents qNumEdit As New NumEditNL()
    Friend WithEvents mNumEdit As New NumEditNL()
    Friend WithEvents maxMNumEdit As New NumEditNL()
    Friend WithEvents assV_maxMNumEdit As New NumEditNL()
    Friend WithEvents minMNumEdit As New NumEditNL()
    Friend WithEvents assV_minMNumEdit As New NumEditNL()
    Friend WithEvents maxVNumEdit As New NumEditNL()
    Friend WithEvents assM_maxVNumEdit As New NumEditNL()
    Friend WithEvents minVNumEdit As New NumEditNL()
    Friend WithEvents assM_minVNumEdit As New NumEditNL()
    Friend WithEvents gSlabNumEdit As New NumEditNL()
    ''' <summary>
    ''' Placed at x 390, to the right of the unit label in the g Slab row; the constructor puts it
    ''' into that row's panel rather than into LoadsPanel.
    ''' </summary>
    Friend WithEvents gSlabAutoCheckBox As New CheckBox() With {.Text = "auto: h × 25", .Location = New Point(390, 2), .AutoSize = True}
    Friend WithEvents qSlabComboBox As New ComboBox()
    Friend WithEvents gBalNumEdit As New NumEditNL()
    Friend WithEvents mRNumEdit As New NumEditNL()
    Friend WithEvents gCoverNumEdit As New NumEditNL()
    Friend WithEvents s0NumEdit As New NumEditNL()
    Friend WithEvents qLoadTrainNumEdit As New NumEditNL()
    Friend WithEvents aLoadTrainNumEdit As New NumEditNL()
    Friend WithEvents lLoadTrainNumEdit As New NumEditNL()
    Friend WithEvents ExtraLineLoadDataGridView As New DataGridView() With {.Width = 540, .Height = 120, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}

    ''' <summary>
    ''' Maps each editor to the row panel that holds it, so ShowRows can hide the caption, editor
    ''' and unit label of a row together.
    ''' </summary>
    Private ReadOnly _rows As New Dictionary(Of Control, Panel)
    ''' <summary>
    ''' Keyed by the unit label of a row; the function is called again on every refresh, so the
    ''' label follows the current measurement unit.
    ''' </summary>
    Private ReadOnly _units As New Dictionary(Of Label, Func(Of String))
    ''' <summary>
    ''' The list last shown by RefreshAllValues, and the one Find searches. It stays Nothing until
    ''' the first refresh, so until then the handlers find no component and write nothing.
    ''' </summary>
    Private m_Components As List(Of ILoadData)

    Public Sub New()
        MyBase.New()
        Controls.Add(LoadsPanel)
        ' Each row's unit is read from the measurement service whenever the values are shown.
        Dim lineload As Func(Of String) = Function() locAppMeasureUnit.LineloadUnit.Symbol
        Dim moment As Func(Of String) = Function() locAppMeasureUnit.LineMomentUnit.Symbol
        Dim area As Func(Of String) = Function() locAppMeasureUnit.DistributedloadUnit.Symbol
        Dim length As Func(Of String) = Function() locAppMeasureUnit.MainLinearUnit.Symbol
        ' AddRow must run for every editor before ShowRows or the checkbox line below looks it up
        ' in _rows, or the lookup throws.
        AddRow(qNumEdit, "q", lineload) : AddRow(mNumEdit, "m", moment)
        AddRow(maxMNumEdit, "max mEd", moment) : AddRow(assV_maxMNumEdit, "vEd (max mEd)", lineload)
        AddRow(minMNumEdit, "min mEd", moment) : AddRow(assV_minMNumEdit, "vEd (min mEd)", lineload)
        AddRow(maxVNumEdit, "max vEd", lineload) : AddRow(assM_maxVNumEdit, "mEd (max vEd)", moment)
        AddRow(minVNumEdit, "min vEd", lineload) : AddRow(assM_minVNumEdit, "mEd (min vEd)", moment)
        AddRow(gSlabNumEdit, "g Slab", area) : AddRow(qSlabComboBox, "q Slab", area)
        ' Relies on AddRow having run for gSlabNumEdit on the line above.
        _rows(gSlabNumEdit).Controls.Add(gSlabAutoCheckBox)
        AddRow(gBalNumEdit, "g Balcony", lineload) : AddRow(mRNumEdit, "m R", moment) : AddRow(gCoverNumEdit, "g Cover", area)
        AddRow(s0NumEdit, "s0", area)
        AddRow(qLoadTrainNumEdit, "q Load train", lineload) : AddRow(aLoadTrainNumEdit, "a Load train", length) : AddRow(lLoadTrainNumEdit, "l Load train", length)
        ' Column names double as headers; the six cells of a row are filled in this order in
        ' RefreshAllValues.
        For Each name As String In {"Direction", "x", "y", "l", "g", "p"}
            ExtraLineLoadDataGridView.Columns.Add(name, name)
        Next
        ' Only the Direction column is locked. Rows cannot be added or deleted by the user, so the
        ' grid holds exactly the extra line loads of the slab component.
        ExtraLineLoadDataGridView.Columns(0).ReadOnly = True
        LoadsPanel.Controls.Add(ExtraLineLoadDataGridView)
        ' Attaching the view lets model changes reach ModelPropertyChanged.
        ViewController.Attach(Me)
    End Sub

    Private Sub AddRow(editor As Control, caption As String, unit As Func(Of String))
        Dim row As New Panel() With {.Height = 26, .Width = 540}
        row.Controls.Add(New Label() With {.Text = caption, .Location = New Point(0, 4), .Width = 200})
        editor.Location = New Point(210, 1)
        editor.Width = 100
        row.Controls.Add(editor)
        Dim unitLabel As New Label() With {.Location = New Point(315, 4), .AutoSize = True}
        row.Controls.Add(unitLabel)
        _units(unitLabel) = unit
        _rows(editor) = row
        LoadsPanel.Controls.Add(row)
    End Sub

    ''' <summary>The loads panel showing the rows of the components of type T; Nothing when none is there.</summary>
    Public Function GetPanel(Of T)(ByVal CompList As List(Of ILoadData)) As Panel
        ' Returns the same shared LoadsPanel whatever T is, after refreshing it with the whole
        ' list. Example: with a list of [SnowLoad, LoadTrain], GetPanel(Of SnowLoad) shows the
        ' snow and load train rows, while GetPanel(Of LoadsCase4To6) returns Nothing and leaves
        ' the panel as it was.
        If CompList Is Nothing OrElse Not CompList.Any(Function(c) TypeOf c Is T) Then Return Nothing
        RefreshAllValues(CompList)
        Return LoadsPanel
    End Function

    Public Sub ModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements SellaVia.Common.IView.ModelPropertyChanged
        Try
            Select Case e.PropertyName
                ' The loads raise their changes as "<type>.<property>"; a change of h from the hHIT list
                ' writes g Slab while the controller is off and is announced as "hHitGeometry.hHit".
                Case "IModel", "Geomentry.GeometryCase", "GeneralStatements.DesignCode",
                     "LoadsCase2To3.gSlab", "LoadsCase4To6.gSlab", "hHitGeometry.hHit"
                    ' The loads are always reread from the controller's current model, not from
                    ' m_Components, so a replaced model or a changed load list is picked up.
                    Dim project As HitPosition = ViewController.Model
                    RefreshAllValues(project.Loads.Components)
            End Select
        Catch ex As Exception
            ' Failures are only logged at debug level and not passed on, so a bad refresh leaves
            ' the panel showing the previous values.
            LogWriter.Write(ELogType.Debug, ex, ex.Message)
        End Try
    End Sub

    Private Function Find(Of T As ILoadData)() As T
        ' Returns the default of T when nothing has been shown yet.
        If m_Components Is Nothing Then Return Nothing
        ' Only the first component of each type is used; a second one of the same type is never
        ' shown or edited.
        Return m_Components.OfType(Of T)().FirstOrDefault()
    End Function

    Private Sub RefreshAllValues(components As List(Of ILoadData))
        m_Components = components
        Dim u = locAppMeasureUnit
        Dim ms = Find(Of LoadsMomentAndShearforce)()
        Dim mv = Find(Of LoadsMassVAndVasM)()
        Dim slab = Find(Of LoadsCase4To6)()
        Dim snow = Find(Of SnowLoad)()
        Dim train = Find(Of LoadTrain)()
        For Each unitLabel As Label In _units.Keys
            ' Each label shows its unit symbol in brackets, e.g. a symbol kN/m shows as "[kN/m]".
            unitLabel.Text = String.Format("[{0}]", _units(unitLabel)())
        Next
        ' A load type missing from the list hides its rows and leaves their old text in place; the
        ' text is only overwritten when the component is present.
        ShowRows(ms IsNot Nothing, qNumEdit, mNumEdit)
        ShowRows(mv IsNot Nothing, maxMNumEdit, assV_maxMNumEdit, minMNumEdit, assV_minMNumEdit, maxVNumEdit, assM_maxVNumEdit, minVNumEdit, assM_minVNumEdit)
        ShowRows(slab IsNot Nothing, gSlabNumEdit, qSlabComboBox, gBalNumEdit, mRNumEdit, gCoverNumEdit)
        ShowRows(snow IsNot Nothing, s0NumEdit)
        ShowRows(train IsNot Nothing, qLoadTrainNumEdit, aLoadTrainNumEdit, lLoadTrainNumEdit)
        ExtraLineLoadDataGridView.Visible = slab IsNot Nothing
        If ms IsNot Nothing Then
            qNumEdit.Text = u.ValueToStringWithFormat(ms.q(u.LineloadUnit), EVarNameID.Lineload_q)
            mNumEdit.Text = u.ValueToStringWithFormat(ms.m(u.LineMomentUnit), EVarNameID.LineMoment)
        End If
        If mv IsNot Nothing Then
            maxMNumEdit.Text = u.ValueToStringWithFormat(mv.maxM(u.LineMomentUnit), EVarNameID.LineMoment)
            assV_maxMNumEdit.Text = u.ValueToStringWithFormat(mv.assV_maxM(u.LineloadUnit), EVarNameID.Lineload)
            minMNumEdit.Text = u.ValueToStringWithFormat(mv.minM(u.LineMomentUnit), EVarNameID.LineMoment)
            assV_minMNumEdit.Text = u.ValueToStringWithFormat(mv.assV_minM(u.LineloadUnit), EVarNameID.Lineload)
            maxVNumEdit.Text = u.ValueToStringWithFormat(mv.maxV(u.LineloadUnit), EVarNameID.Lineload)
            assM_maxVNumEdit.Text = u.ValueToStringWithFormat(mv.assM_maxV(u.LineMomentUnit), EVarNameID.LineMoment)
            minVNumEdit.Text = u.ValueToStringWithFormat(mv.minV(u.LineloadUnit), EVarNameID.Lineload)
            assM_minVNumEdit.Text = u.ValueToStringWithFormat(mv.assM_minV(u.LineMomentUnit), EVarNameID.LineMoment)
        End If
        If slab IsNot Nothing Then
            gSlabNumEdit.Text = u.ValueToStringWithFormat(slab.gSlab(u.DistributedloadUnit), EVarNameID.gSlab)
            ' Setting Checked raises gSlabAutoCheckBox_CheckedChanged, which writes the same value
            ' back to the slab and sets the editor's Enabled state again.
            gSlabAutoCheckBox.Checked = slab.gSlabAuto
            gSlabNumEdit.Enabled = Not slab.gSlabAuto
            qSlabComboBox.Text = u.ValueToStringWithFormat(slab.p(u.DistributedloadUnit), EVarNameID.p)
            gBalNumEdit.Text = u.ValueToStringWithFormat(slab.gBal(u.LineloadUnit), EVarNameID.gBal)
            mRNumEdit.Text = u.ValueToStringWithFormat(slab.mR(u.LineMomentUnit), EVarNameID.mR)
            gCoverNumEdit.Text = u.ValueToStringWithFormat(slab.gCover(u.DistributedloadUnit), EVarNameID.gCover)
            ' Cleared before refilling so repeated refreshes do not pile up rows.
            ExtraLineLoadDataGridView.Rows.Clear()
            For i As Integer = 0 To slab.ExtraLineLoadList.Count - 1
                Dim x = slab.ExtraLineLoadList(i)
                ' Lengths use the main linear unit and g and p the line load unit, matching the
                ' unit strings of the other rows.
                ExtraLineLoadDataGridView.Rows.Add(x.Direction.ToString(), x.x(u.MainLinearUnit), x.y(u.MainLinearUnit), x.l(u.MainLinearUnit), x.g(u.LineloadUnit), x.p(u.LineloadUnit))
            Next
        End If
        If snow IsNot Nothing Then s0NumEdit.Text = u.ValueToStringWithFormat(snow.s0(u.DistributedloadUnit), EVarNameID.Distributedload)
        If train IsNot Nothing Then
            qLoadTrainNumEdit.Text = u.ValueToStringWithFormat(train.q(u.LineloadUnit), EVarNameID.Lineload)
            aLoadTrainNumEdit.Text = u.ValueToStringWithFormat(train.a(u.MainLinearUnit), EVarNameID.D)
            lLoadTrainNumEdit.Text = u.ValueToStringWithFormat(train.l(u.MainLinearUnit), EVarNameID.D)
        End If
    End Sub

    ''' <summary>After a change of units the rows show the values and their units anew.</summary>
    Protected Overrides Sub RefreshMearsureUnits()
        ' Does nothing before the first refresh, since there are no components to convert.
        If m_Components IsNot Nothing Then RefreshAllValues(m_Components)
    End Sub

    ''' <summary>
    ''' The slab's self-weight switch: while on, the calculation overwrites g Slab with h × 25; while
    ''' off, the entered g Slab is kept.
    ''' </summary>
    Private Sub gSlabAutoCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles gSlabAutoCheckBox.CheckedChanged
        Dim slab = Find(Of LoadsCase4To6)()
        ' Without a slab component only the editor's enabled state follows the checkbox.
        If slab IsNot Nothing Then slab.gSlabAuto = gSlabAutoCheckBox.Checked
        gSlabNumEdit.Enabled = Not gSlabAutoCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Hides or shows the whole row panel, not only the editor; every editor passed must have been
    ''' registered by AddRow.
    ''' </summary>
    Private Sub ShowRows(visible As Boolean, ParamArray editors As Control())
        For Each editor As Control In editors
            _rows(editor).Visible = visible
        Next
    End Sub

    Private Sub Edit_Validated(sender As Object, e As EventArgs) Handles qNumEdit.Validated, mNumEdit.Validated, maxMNumEdit.Validated, assV_maxMNumEdit.Validated, minMNumEdit.Validated, assV_minMNumEdit.Validated, maxVNumEdit.Validated, assM_maxVNumEdit.Validated, minVNumEdit.Validated, assM_minVNumEdit.Validated, gSlabNumEdit.Validated, qSlabComboBox.Validated, gBalNumEdit.Validated, mRNumEdit.Validated, gCoverNumEdit.Validated, s0NumEdit.Validated, qLoadTrainNumEdit.Validated, aLoadTrainNumEdit.Validated, lLoadTrainNumEdit.Validated
        Dim u = locAppMeasureUnit
        Dim value As Double
        ' Parsed with the current culture; text that is not a number returns early, leaving the
        ' model unchanged and the bad text in the editor.
        If Not Double.TryParse(DirectCast(sender, Control).Text, value) Then Return
        Dim ms = Find(Of LoadsMomentAndShearforce)()
        Dim mv = Find(Of LoadsMassVAndVasM)()
        Dim slab = Find(Of LoadsCase4To6)()
        Dim snow = Find(Of SnowLoad)()
        Dim train = Find(Of LoadTrain)()
        ' Mono validates every child control on close, also the rows of load types the position
        ' does not have: those keep nothing.
        Select Case True
            ' Select Case True takes the first case that is True. Each sender appears in one case
            ' only, so at most one value is written, and a row whose load type is absent matches
            ' no case.
            Case ms IsNot Nothing AndAlso sender Is qNumEdit : ms.q(u.LineloadUnit) = value
            Case ms IsNot Nothing AndAlso sender Is mNumEdit : ms.m(u.LineMomentUnit) = value
            ' Each value is written in the same unit the row was shown in, so the number typed is
            ' taken in the unit printed beside it.
            Case mv IsNot Nothing AndAlso sender Is maxMNumEdit : mv.maxM(u.LineMomentUnit) = value
            Case mv IsNot Nothing AndAlso sender Is assV_maxMNumEdit : mv.assV_maxM(u.LineloadUnit) = value
            Case mv IsNot Nothing AndAlso sender Is minMNumEdit : mv.minM(u.LineMomentUnit) = value
            Case mv IsNot Nothing AndAlso sender Is assV_minMNumEdit : mv.assV_minM(u.LineloadUnit) = value
            Case mv IsNot Nothing AndAlso sender Is maxVNumEdit : mv.maxV(u.LineloadUnit) = value
            Case mv IsNot Nothing AndAlso sender Is assM_maxVNumEdit : mv.assM_maxV(u.LineMomentUnit) = value
            Case mv IsNot Nothing AndAlso sender Is minVNumEdit : mv.minV(u.LineloadUnit) = value
            Case mv IsNot Nothing AndAlso sender Is assM_minVNumEdit : mv.assM_minV(u.LineMomentUnit) = value
            Case slab IsNot Nothing AndAlso sender Is gSlabNumEdit : slab.gSlab(u.DistributedloadUnit) = value
            ' The q Slab combo box feeds the slab's p value, the same value RefreshAllValues shows
            ' in it.
            Case slab IsNot Nothing AndAlso sender Is qSlabComboBox : slab.p(u.DistributedloadUnit) = value
            Case slab IsNot Nothing AndAlso sender Is gBalNumEdit : slab.gBal(u.LineloadUnit) = value
            Case slab IsNot Nothing AndAlso sender Is mRNumEdit : slab.mR(u.LineMomentUnit) = value
            Case slab IsNot Nothing AndAlso sender Is gCoverNumEdit : slab.gCover(u.DistributedloadUnit) = value
            Case snow IsNot Nothing AndAlso sender Is s0NumEdit : snow.s0(u.DistributedloadUnit) = value
            Case train IsNot Nothing AndAlso sender Is qLoadTrainNumEdit : train.q(u.LineloadUnit) = value
            Case train IsNot Nothing AndAlso sender Is aLoadTrainNumEdit : train.a(u.MainLinearUnit) = value
            Case train IsNot Nothing AndAlso sender Is lLoadTrainNumEdit : train.l(u.MainLinearUnit) = value
        End Select
    End Sub

End Class
