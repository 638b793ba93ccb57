Public Interface IValidatingMessage

    Property Text As String
    ReadOnly Property ID As String
    ReadOnly Property Status As Status 'kappen

    ''' <summary>
    ''' Typed as the base token, which offers only PropertyChangedName. Test for
    ''' IValidatingMessageIndexToken before reading an Index.
    ''' </summary>
    Property Token As IValidatingMessageToken


End Interface

Public Interface IValidatingMessageToken
    'Hält HIT-spezifische Optionen; So können die nächsten Interfaces (An die Erweiterungen zuständig sind)
    'noch ein Memberfeld behalten..
    ReadOnly Property PropertyChangedName As String

End Interface

'Für Index in Listen z.B. für Erweiterungen wie STGElement etc.
Public Interface IValidatingMessageIndexToken
    Inherits IValidatingMessageToken

    ReadOnly Property Index As Integer

End Interface
