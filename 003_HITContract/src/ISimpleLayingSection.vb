' Declares a laying section with a direction, a graphic start and end point, a length and the
' simple elements it holds.
Imports SellaVia.Common
Imports SellaVia.Data
Imports System.Drawing
Imports System.ComponentModel

Public Interface ISimpleLayingSection
    Inherits IDataXMLValues

    Property Direction As String                        'Richtung
    Property Start As PointF                            'graphischer Anfang
    Property Ende As PointF                             'graphisches Ende
    Property Length As Double                           'Länge

    ''' <summary>
    ''' ReadOnly fixes only the list reference, so callers can still add or remove elements in the
    ''' returned List.
    ''' </summary>
    ReadOnly Property ElementList As List(Of ISimpleHitElement)

End Interface
