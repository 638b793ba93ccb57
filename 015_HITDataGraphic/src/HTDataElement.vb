Imports HIT.Contract

''' <summary>
''' Holds the data of one HT element without validation. Counts, sizes and the concrete class take
''' any value, including 0 or Nothing, and stay at those defaults until set.
''' </summary>
Public Class HTDataElement
    Implements IHTDataElement

    ''' <summary>
    ''' Liefert oder setzt das Präfix
    ''' </summary>
    Public Property Prefix As String Implements IHTDataElement.Prefix

    ''' <summary>
    ''' Liefert oder setzt den Haupttyp
    ''' </summary>
    Public Property MainType As String Implements IHTDataElement.MainType

    ''' <summary>
    ''' Liefert oder setzt den HT-Typ
    ''' </summary>
    Public Property HtType As Integer Implements IHTDataElement.HtType

    ''' <summary>
    ''' Liefert oder setzt die isolierte Breite
    ''' </summary>
    Public Property InsulatingWidth As EInsulatingWidth Implements IHTDataElement.InsulatingWidth

    ''' <summary>
    ''' Liefert oder setzt die Anzahl der Spannstäbe
    ''' </summary>
    Public Property Tensionbars As Integer Implements IHTDataElement.Tensionbars

    ''' <summary>
    ''' Liefert oder setzt die Anzahl der Querkraftstäbe
    ''' </summary>
    Public Property Shearbars As Integer Implements IHTDataElement.Shearbars

    ''' <summary>
    ''' Liefert oder setzt die Länge
    ''' </summary>
    Public Property Length As Double Implements IHTDataElement.Length

    ''' <summary>
    ''' Liefert oder setzt die Höhe
    ''' </summary>
    Public Property Height As Double Implements IHTDataElement.Height

    ''' <summary>
    ''' Liefert oder setzt den Durchmesser der Spannstäbe
    ''' </summary>
    Public Property TensionbarDiameter As Double Implements IHTDataElement.TensionbarDiameter

    ''' <summary>
    ''' Liefert oder setzt den Durchmesser der Querkraftstäbe
    ''' </summary>
    Public Property ShearbarDiameter As Double Implements IHTDataElement.ShearbarDiameter

    ''' <summary>
    ''' Liefert oder setzt die Betondeckung
    ''' </summary>
    Public Property ConcreteCover As Double Implements IHTDataElement.ConcreteCover

    ''' <summary>
    ''' Liefert oder setzt die Betongüte
    ''' </summary>
    Public Property Concrete As String Implements IHTDataElement.Concrete
End Class
