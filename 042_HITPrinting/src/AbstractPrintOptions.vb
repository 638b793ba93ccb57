' Holds the print settings shared by every option kind: fax optimisation, black-and-white output,
' a page-side notation object and an address code. Each subclass supplies its own copying through
' Clone.
Imports System.ComponentModel

Imports HIT.Contract

Public MustInherit Class AbstractPrintOptions
    Implements IPrintOption

#Region "Constructor"
    Public Sub New()
        ' The stored setting wins. Otherwise the culture name after its third character is used,
        ' so "de-DE" gives "DE", and a name of three characters or fewer gives an empty string.
        Address = SellaVia.Setting.GetValue(Of String)("Culture", "Address", If(Threading.Thread.CurrentThread.CurrentCulture.Name.Length > 3, Threading.Thread.CurrentThread.CurrentCulture.Name.Substring(3), String.Empty))

    End Sub

#End Region
#Region "IPrintOption Interface"

    ''' <summary>
    ''' Bestimmt Drucke für Fax optimiert
    ''' </summary>
    Public Property OptimizedForFax As Boolean = False _
          Implements IPrintOption.OptimizedForFax

    ''' <summary>
    ''' Bestimmt Schwarz Weiß Drucker
    ''' </summary>
    Public Property ColorBlackWhite As Boolean = False Implements IPrintOption.ColorBlackWhite
    Private _PrintSideNotation As IPrintSideNotation = New PrintSideNotation
    ''' <summary>
    ''' Both this interface view and the public property read the same field. A subclass that
    ''' replaces the notation through the protected setter therefore changes what IPrintOption
    ''' callers see too.
    ''' </summary>
    Private ReadOnly Property PrintPageNotation As IPrintSideNotation Implements IPrintOption.PrintSideNotation
        Get
            Return _PrintSideNotation
        End Get
    End Property

    Public Property PrintSideNotation As IPrintSideNotation
        Get
            Return _PrintSideNotation
        End Get
        Protected Set(value As IPrintSideNotation)
            _PrintSideNotation = value
        End Set
    End Property

    <Browsable(False)>
    Public Property Address As String Implements IPrintOption.Address

#End Region

    Public MustOverride Function Clone() As Object
End Class
