''' <summary>
''' Holds the display choices for support reactions: which result set (load cases, combinations or
''' extreme values), which reaction component, the drawing form, min or max, and the current load
''' case and combination index with their counts. Every setter stores a value only when it differs
''' and then raises PropertyChanged, so listeners see one event per real change. Event names are the
''' runtime class name joined to the member by a dot, e.g. "FemReactionController.Selection". Clear
''' and Refresh raise events named after themselves that belong to no property. The count setters
''' reset the matching index themselves without raising an index event.
''' </summary>
Public Class FemReactionController
   Implements ComponentModel.INotifyPropertyChanged

   Public Enum SelectionType
      <SellaVia.Description("Lastfälle")>
      LoadCases
      <SellaVia.Description("Kombinationen")>
      Combinations
      <SellaVia.Description("Extremwerte")>
      Extreme
   End Enum

   Public Enum ReactionType
      Vz
      M
      fz
      Mx
      My
   End Enum

   Public Enum RepresentationType
      NodeLoad
      LineLoad
      TrapezoidalLoad
   End Enum

   Public Enum ExtremeValueType
      Min
      Max
   End Enum


   Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

   ''' <summary>
   ''' Defaults are extreme values, reaction Vz, drawn as a line load, and the maximum.
   ''' </summary>
   Private _Selection As SelectionType = SelectionType.Extreme
   Private _Reaction As ReactionType = ReactionType.Vz
   Private _Representation As RepresentationType = RepresentationType.LineLoad
   Private _ExtremeValue As ExtremeValueType = ExtremeValueType.Max
   Private _LoadCasesCount As Integer = 0
   Private _CombinationCount As Integer = 0
   ''' <summary>
   ''' -1 means there is no selectable index and goes with a count of 0.
   ''' </summary>
   Private _LoadCaseIndex As Integer = -1
   Private _CombinationIndex As Integer = -1

   Public Property Selection As SelectionType
      Get
         Return _Selection
      End Get
      Set(value As SelectionType)
         If _Selection <> value Then
            _Selection = value
            OnPropertyChanged("Selection")
         End If
      End Set
   End Property

   Public Property Reaction As ReactionType
      Get
         Return _Reaction
      End Get
      Set(value As ReactionType)
         If _Reaction <> value Then
            _Reaction = value
            OnPropertyChanged("Reaction")
         End If
      End Set
   End Property


   Public Property Representation As RepresentationType
      Get
         Return _Representation
      End Get
      Set(value As RepresentationType)
         If _Representation <> value Then
            _Representation = value
            OnPropertyChanged("Representation")
         End If
      End Set
   End Property

   Public Property ExtremeValue As ExtremeValueType
      Get
         Return _ExtremeValue
      End Get
      Set(value As ExtremeValueType)
         If _ExtremeValue <> value Then
            _ExtremeValue = value
            OnPropertyChanged("ExtremeValue")
         End If
      End Set
   End Property

   Public Property LoadCasesCount As Integer
      Get
         Return _LoadCasesCount
      End Get
      Set(value As Integer)
         ' A new count moves the index to the first entry, or to -1 when the count is zero or
         ' negative. For example, going from 3 to 5 load cases resets index 2 to 0. Only the count
         ' event fires, so listeners that track the index must read it again on this event.
         If _LoadCasesCount <> value Then
            _LoadCasesCount = value
            If _LoadCasesCount > 0 Then
               _LoadCaseIndex = 0
            Else
               _LoadCaseIndex = -1
            End If
            OnPropertyChanged("LoadCasesCount")
         End If
      End Set
   End Property

   Public Property CombinationCount As Integer
      Get
         Return _CombinationCount
      End Get
      Set(value As Integer)
         ' Applies the same reset rule as LoadCasesCount, to CombinationIndex.
         If _CombinationCount <> value Then
            _CombinationCount = value
            If _CombinationCount > 0 Then
               _CombinationIndex = 0
            Else
               _CombinationIndex = -1
            End If
            OnPropertyChanged("CombinationCount")
         End If
      End Set
   End Property

   Public Property LoadCaseIndex As Integer
      Get
         Return _LoadCaseIndex
      End Get
      Set(value As Integer)
         ' The value is not checked against LoadCasesCount, so callers keep it between 0 and count
         ' − 1, or at -1.
         If _LoadCaseIndex <> value Then
            _LoadCaseIndex = value
            OnPropertyChanged("LoadCaseIndex")
         End If
      End Set
   End Property

   Public Property CombinationIndex As Integer
      Get
         Return _CombinationIndex
      End Get
      Set(value As Integer)
         If _CombinationIndex <> value Then
            _CombinationIndex = value
            OnPropertyChanged("CombinationIndex")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Writing the fields directly bypasses the setters, so a single "Clear" event fires instead of
   ''' one for each count and index.
   ''' </summary>
   Public Sub Clear()
      _LoadCasesCount = 0
      _CombinationCount = 0
      _LoadCaseIndex = -1
      _CombinationIndex = -1
      OnPropertyChanged("Clear")
   End Sub

   ''' <summary>
   ''' Raises an event without changing any state, so listeners can redraw on demand.
   ''' </summary>
   Public Sub Refresh()
      OnPropertyChanged("Refresh")
   End Sub

   Protected Sub OnPropertyChanged(info As String)
      ' Me.GetType.Name gives the runtime type, so a derived class changes the prefix of every
      ' event name.
      RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(String.Format("{0}.{1}", Me.GetType.Name, info)))
   End Sub


End Class
