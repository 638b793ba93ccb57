''' <summary>
''' Holds serializable per-section values: an anchor count, two string-keyed counter dictionaries
''' and five reduction factors. Properties are read-only, and the values change only through the Set
''' methods, which store whatever they are given without checks. The dictionaries are created with
''' the object and exposed by reference, so callers fill them in place.
''' </summary>
<Serializable()>
Public Class LayingSectionNLToken
Implements Contract.ILayingSectionNLToken

''' <summary>
''' Starts at 0 until SetAnchorCount is called.
''' </summary>
Private _AnchorCount As Integer

''' <summary>
''' The property is read-only, but the dictionary itself can be changed, and callers add or update
''' counts in it directly.
''' </summary>
Public ReadOnly Property TensionBarCounterList As New Dictionary(Of String, Integer) Implements [Contract].ILayingSectionNLToken.TensionBarCounterList

Public ReadOnly Property ShearforceCounterList As New Dictionary(Of String, Integer) Implements [Contract].ILayingSectionNLToken.ShearforceCounterList

''' <summary>
''' Every factor starts at 1.0, so a token whose factor was never set reports 1.0.
''' </summary>
Private _redAnchor As Double = 1.0
Private _redShearforceBar As Double = 1.0
Private _redTensionBar As Double = 1.0
Private _redM As Double = 1.0
Private _redV As Double = 1.0

Public ReadOnly Property AnchorCount As Integer Implements [Contract].ILayingSectionNLToken.AnchorCount
    Get
        Return Me._AnchorCount
    End Get
End Property

Public ReadOnly Property redAnchor As Double Implements [Contract].ILayingSectionNLToken.redAnchor
    Get
        Return Me._redAnchor
    End Get
End Property

Public ReadOnly Property redShearforceBar As Double Implements [Contract].ILayingSectionNLToken.redShearforceBar
    Get
        Return Me._redShearforceBar
    End Get
End Property

Public ReadOnly Property redTensionBar As Double Implements [Contract].ILayingSectionNLToken.redTensionBar
    Get
        Return Me._redTensionBar
    End Get
End Property

Public ReadOnly Property redV As Double Implements [Contract].ILayingSectionNLToken.redV
    Get
        Return Me._redV
    End Get
End Property

Public ReadOnly Property redM As Double Implements [Contract].ILayingSectionNLToken.redM
    Get
        Return Me._redM
    End Get
End Property

''' <summary>
''' Any integer is accepted, including zero or negative counts.
''' </summary>
Public Sub SetAnchorCount(ByVal count As Integer) Implements [Contract].ILayingSectionNLToken.SetAnchorCount
    _AnchorCount = count
End Sub

''' <summary>
''' Like the other factor setters, replaces the value directly with no range check.
''' </summary>
Public Sub SetRedAnchor(ByVal value As Double) Implements [Contract].ILayingSectionNLToken.SetRedAnchor
    _redAnchor = value
End Sub

Public Sub SetRedShearforceBar(ByVal value As Double) Implements [Contract].ILayingSectionNLToken.SetRedShearforceBar
    _redShearforceBar = value
End Sub

Public Sub SetRedTensionBar(ByVal value As Double) Implements [Contract].ILayingSectionNLToken.SetRedTensionBar
    _redTensionBar = value
End Sub

Public Sub SetRedM(ByVal value As Double) Implements [Contract].ILayingSectionNLToken.SetRedM
    Me._redM = value
End Sub

Public Sub SetRedV(ByVal value As Double) Implements [Contract].ILayingSectionNLToken.SetRedV
    Me._redV = value
End Sub
End Class
