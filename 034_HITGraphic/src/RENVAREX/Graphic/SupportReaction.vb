' Lets the user choose which support reactions a FemReactionController displays: selection type,
' load case or combination, reaction component, representation and min/max extreme. Data flows
' both ways. Control events write into the controller, and the controller's PropertyChanged
' notifications push values back into the controls through the Set methods. The subscription is
' made on Load and removed on FormClosed, so the controller must be supplied before the form
' loads. ListBox2 is rebuilt from the controller's counts whenever ListBox1's selection changes or
' the controller reports count or refresh changes.
Imports HIT.Graphic
Imports SellaVia

Namespace Global.RENVAREX.Graphic
Public Class SupportReaction
#Region " Fields "

  ''' <summary>
  ''' Set only by the public constructor; the Load handler subscribes to it only when it is not
  ''' Nothing.
  ''' </summary>
  Private _ReactionAdapter As FemReactionController = Nothing
  ''' <summary>
  ''' Toggled by the Ctrl key to switch the form between reduced and full opacity.
  ''' </summary>
  Private _WindowTransparent As Boolean = False

#End Region


#Region " Constructor "

  ''' <summary>
  ''' Only builds the designer controls; the public constructor chains here and then stores the
  ''' controller.
  ''' </summary>
  Protected Sub New()
    InitializeComponent()
  End Sub
  Public Sub New(SelectSupportReaction As FemReactionController)
    Me.New
    _ReactionAdapter = SelectSupportReaction
  End Sub

#End Region

#Region " Form Event "

  Private Sub frmSelectSupportReaction_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If _reactionAdapter IsNot Nothing Then
      ' Lets changes made elsewhere in the controller update this form's controls; balanced by the
      ' RemoveHandler on close.
      AddHandler _ReactionAdapter.PropertyChanged, AddressOf ReactionAdapter_PropertyChanged
    End If

    'Selektionstyp
    For Each EnumValue As FemReactionController.SelectionType In System.Enum.GetValues(GetType(FemReactionController.SelectionType))
      ' Each enum value becomes an item showing its description text and carrying the enum value
      ' itself, in the order returned by Enum.GetValues.
      Dim vitem As New SellaVia.ValueListItem
      vitem.Text = SellaVia.DescriptionAttribute.GetDescription(EnumValue)
      vitem.Value = EnumValue
      ListBox1.Items.Add(vitem)
    Next
    ' Runs after the items exist so SetSelection can find a match; selecting an item there raises
    ' ListBox1_SelectedIndexChanged, which fills ListBox2.
    ListBoxRefresh()
  End Sub

  Private Sub SupportReaction_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    If _ReactionAdapter IsNot Nothing Then
      ' Removes the same delegate added on Load, so the controller no longer calls into this
      ' closed form.
      RemoveHandler _ReactionAdapter.PropertyChanged, AddressOf ReactionAdapter_PropertyChanged
    End If
  End Sub

  Private Sub Clear()
    ListBox2.Items.Clear()
  End Sub

#End Region

#Region " Reaction Adapter Event "

  Private Sub ReactionAdapter_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
    ' Keeps only the part after the first dot, so "X.LoadCaseIndex" becomes "LoadCaseIndex"; a
    ' name without a dot gives IndexOf -1, so Substring(0) keeps the whole name. Names not listed
    ' are ignored.
    Select Case e.PropertyName.Substring(e.PropertyName.IndexOf(".") + 1)
      Case "Clear" : Clear()
      Case "Selection" : SetSelection()
      Case "Reaction" : SetReaction()
      Case "Representation" : SetRepresentation()
      Case "ExtremeValue" : SetExtremeValue()
      ' Count changes rebuild ListBox2 by rerunning the ListBox1 handler, which also writes the
      ' current selection back to the controller.
      Case "LoadCasesCount" : ListBox1_SelectedIndexChanged(Me, EventArgs.Empty)
      Case "CombinationCount" : ListBox1_SelectedIndexChanged(Me, EventArgs.Empty)
      Case "LoadCaseIndex" : SetLoadCaseIndex()
      Case "CombinationIndex" : SetCombinationIndex()
      Case "Refresh" : ListBox1_SelectedIndexChanged(Me, EventArgs.Empty)
    End Select
  End Sub
#End Region

#Region " SetSection "

  Private Sub SetSelection()
    ' Clearing first leaves nothing selected when no item's integer value equals the controller's
    ' Selection.
    ListBox1.SelectedItem = Nothing
    For i As Integer = 0 To ListBox1.Items.Count - 1
      If CInt(DirectCast(ListBox1.Items(i), ValueListItem).Value) = _reactionAdapter.Selection Then
        ListBox1.SelectedIndex = i
        Exit For
      End If
    Next
  End Sub

  ''' <summary>
  ''' Checking a button raises its CheckedChanged handler, which writes the same reaction back to
  ''' the controller.
  ''' </summary>
  Private Sub SetReaction()
    Select Case _ReactionAdapter.Reaction
      Case FemReactionController.ReactionType.Vz : VzRadioButton.Checked = True
      Case FemReactionController.ReactionType.M : MRadioButton.Checked = True
      Case FemReactionController.ReactionType.fz : fzRadioButton.Checked = True
    End Select
  End Sub

  Private Sub SetRepresentation()
    Select Case _ReactionAdapter.Representation
      Case FemReactionController.RepresentationType.NodeLoad : NodeLoadRadioButton.Checked = True
      Case FemReactionController.RepresentationType.LineLoad : LineLoadRadioButton.Checked = True
      Case FemReactionController.RepresentationType.TrapezoidalLoad : TrapezoidalLoadRadioButton.Checked = True
    End Select
  End Sub

  Private Sub SetExtremeValue()
    Select Case _ReactionAdapter.ExtremeValue
      Case FemReactionController.ExtremeValueType.Min : MinRadioButton.Checked = True
      Case FemReactionController.ExtremeValueType.Max : MaxRadioButton.Checked = True
    End Select
  End Sub

  Private Sub SetLoadCaseIndex()
    ' Applies the index only when it lies within ListBox2's items; with 3 items, indices up to 2
    ' are accepted and 3 is ignored.
    If ListBox2.Items.Count - 1 >= _ReactionAdapter.LoadCaseIndex Then
      ListBox2.SelectedIndex = _ReactionAdapter.LoadCaseIndex
    End If
  End Sub

  Private Sub SetCombinationIndex()
    If ListBox2.Items.Count - 1 >= _ReactionAdapter.CombinationIndex Then
      ListBox2.SelectedIndex = _ReactionAdapter.CombinationIndex
    End If
  End Sub

#End Region

#Region " Refresh ListBox "

  Private Sub ListBoxRefresh()
    SetSelection()
    SetReaction()
    ' ListBox2 holds either load cases or combinations, so only the index matching the current
    ' selection type is applied.
    If CInt(_ReactionAdapter.Selection) = FemReactionController.SelectionType.LoadCases Then
      SetLoadCaseIndex()
    Else
      SetCombinationIndex()
    End If
    SetRepresentation()
    SetExtremeValue()
  End Sub

#End Region

#Region " Übernahme und Abbruch "

  Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
    Me.Close()
  End Sub

#End Region

#Region " Selektionstyp "

  Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
    If ListBox1.SelectedItem IsNot Nothing Then
      Dim vitem As ValueListItem = DirectCast(ListBox1.SelectedItem, ValueListItem)
      ' The choice is stored in the controller before ListBox2 is rebuilt for it.
      _ReactionAdapter.Selection = vitem.Value
      'ListBox2
      Dim index As Integer
      Dim stop_ As Integer
      ' Items are one-based labels over zero-based indices: with LoadCasesCount 3 the items are
      ' "1", "2", "3" at indices 0 to 2, so the controller's zero-based index selects directly.
      ' Setting SelectedIndex raises ListBox2's handler, which writes that index back.
      ListBox2.Items.Clear()
      'Selektionstyp Lastfälle
      Select Case CType(vitem.Value, FemReactionController.SelectionType)
        Case FemReactionController.SelectionType.LoadCases
          ' A count of zero gives stop_ = -1, so the loop does not run and ListBox2 stays empty.
          stop_ = _ReactionAdapter.LoadCasesCount - 1
          For index = 0 To stop_
            ListBox2.Items.Add((index + 1).ToString)
            If _ReactionAdapter.LoadCaseIndex = index Then
              ListBox2.SelectedIndex = index
            End If
          Next

        Case FemReactionController.SelectionType.Combinations
          stop_ = _ReactionAdapter.CombinationCount - 1
          For index = 0 To stop_
            ListBox2.Items.Add((index + 1).ToString)
            If _ReactionAdapter.CombinationIndex = index Then
              ListBox2.SelectedIndex = index
            End If
          Next

        ' Extreme adds no items, leaving ListBox2 empty; afterwards the min/max group box is shown
        ' for every selection whose underlying value is not zero.
        Case FemReactionController.SelectionType.Extreme

      End Select
      'groupbox min max
      MinMaxGroupBox.Visible = (CInt(vitem.Value) <> 0)
    End If
  End Sub
#End Region

#Region " Lastfall / Kombination "

  '' <summary>
  '' Behandlung der Auswahl eines Elementes in der Listbox2.
  '' </summary>
  Private Sub ListBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox2.SelectedIndexChanged
    ' How ListBox2's index is read depends on ListBox1's current selection type. A SelectedIndex
    ' of -1, as after clearing, is passed on unchanged.
    Select Case CType(DirectCast(ListBox1.SelectedItem, ValueListItem).Value, FemReactionController.SelectionType)
      Case FemReactionController.SelectionType.LoadCases
        _ReactionAdapter.LoadCaseIndex = ListBox2.SelectedIndex

      Case FemReactionController.SelectionType.Combinations
        _ReactionAdapter.CombinationIndex = ListBox2.SelectedIndex

      Case FemReactionController.SelectionType.Extreme

    End Select
  End Sub

#End Region

#Region " Reaktion "

  ''' <summary>
  ''' One handler serves all three buttons. Only the button becoming checked writes to the
  ''' controller, so the unchecking event of the previous button changes nothing.
  ''' </summary>
  Private Sub VzRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles fzRadioButton.CheckedChanged, MRadioButton.CheckedChanged, VzRadioButton.CheckedChanged
    Dim rbtn As RadioButton = DirectCast(sender, RadioButton)
    If sender Is VzRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.Reaction = FemReactionController.ReactionType.Vz
      End If
    ElseIf sender Is MRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.Reaction = FemReactionController.ReactionType.M
      End If
    ElseIf sender Is fzRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.Reaction = FemReactionController.ReactionType.fz
      End If
    End If
  End Sub
#End Region

#Region " Darstellung "

  ''' <summary>
  ''' Same pattern as the reaction buttons: only the newly checked button sets the representation.
  ''' </summary>
  Private Sub NodeLoadRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles TrapezoidalLoadRadioButton.CheckedChanged, LineLoadRadioButton.CheckedChanged, NodeLoadRadioButton.CheckedChanged
    Dim rbtn As RadioButton = DirectCast(sender, RadioButton)
    If sender Is NodeLoadRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.Representation = FemReactionController.RepresentationType.NodeLoad
      End If
    ElseIf sender Is LineLoadRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.Representation = FemReactionController.RepresentationType.LineLoad
      End If
    ElseIf sender Is TrapezoidalLoadRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.Representation = FemReactionController.RepresentationType.TrapezoidalLoad
      End If
    End If
  End Sub

#End Region

#Region " Min Max "

  ''' <summary>
  ''' Only the newly checked button sets the extreme value; the unchecking event of the other is
  ''' ignored.
  ''' </summary>
  Private Sub MinRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles MinRadioButton.CheckedChanged, MaxRadioButton.CheckedChanged
    Dim rbtn As RadioButton = DirectCast(sender, RadioButton)
    If sender Is MinRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.ExtremeValue = FemReactionController.ExtremeValueType.Min
      End If
    ElseIf sender Is MaxRadioButton Then
      If rbtn.Checked Then
        _ReactionAdapter.ExtremeValue = FemReactionController.ExtremeValueType.Max
      End If
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Each Ctrl key press flips the form between 0.6 and full opacity, so the graphic behind it can
  ''' be seen.
  ''' </summary>
  Private Sub SupportReaction_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
    Select Case e.KeyCode
      Case Keys.ControlKey
        _windowTransparent = Not _windowTransparent
        If _WindowTransparent Then
          Me.Opacity = 0.6
        Else
          Me.Opacity = 1.0
        End If
    End Select
  End Sub

End Class
End Namespace
