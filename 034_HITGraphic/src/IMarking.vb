''' <summary>
''' Beschreibung des Interfaces
''' </summary>
Public Interface IMarking
    ''' <summary>
    ''' Overload that takes the insertion point as one point; the next overload takes separate x and
    ''' y values.
    ''' </summary>
    Sub SetValues(ByVal insertPoint As SellaVia.ViewGraphic.vp_Point, ByVal posNumber As String, ByVal posMarking As String)
    Sub SetValues(ByVal x As Double, ByVal y As Double, ByVal posNumber As String, ByVal posMarking As String)
End Interface
