' Holds read-only values for the HIT.Contract interfaces and the two lists that gather them. An
' Anchors pairs one anchor with a list of dxPoint entries, and DSLs keeps a list of DSL entries.
' Both lists grow only through Friend Add methods, but their properties return the list itself, so
' whoever holds it can also change it.
Imports HIT.Contract

Public Class Anchor : Implements IAnchor
    ''' <summary>
    ''' Stores the values as given, with no checks, and they cannot change after construction.
    ''' </summary>
    Public Sub New(l As Double, d1 As Double, d2 As Double, t1 As Double, t2 As Double)
        _l = l
        _d1 = d1
        _d2 = d2
        _t1 = t1
        _t2 = t2
    End Sub

    Public ReadOnly Property d1 As Double Implements IAnchor.d1
    Public ReadOnly Property d2 As Double Implements IAnchor.d2
    Public ReadOnly Property l As Double Implements IAnchor.l
    Public ReadOnly Property t1 As Double Implements IAnchor.t1
    Public ReadOnly Property t2 As Double Implements IAnchor.t2
End Class

Public Class Anchors : Implements IAnchors
    ''' <summary>
    ''' Created once and never replaced, so a list handed out by dxPoint keeps seeing later Add
    ''' calls.
    ''' </summary>
    Private _dxPoints As List(Of IdxPoint) = New List(Of IdxPoint)()

    Public Sub New(anchor As IAnchor)
        _Anchor = anchor
    End Sub

    Public ReadOnly Property dxPoint As List(Of IdxPoint) Implements IAnchors.dxPoint
        Get
            Return _dxPoints
        End Get
    End Property
    Public ReadOnly Property Anchor As IAnchor Implements IAnchors.Anchor
    ''' <summary>
    ''' Wraps each pair in a new dxPoint and appends it in call order, keeping duplicates.
    ''' </summary>
    Friend Sub Add(dx As Double, y As Double)
        _dxPoints.Add(New dxPoint(dx, y))
    End Sub
End Class

Public Class dxPoint : Implements IdxPoint
    Public Sub New(dx As Double, y As Double)
        _dx = dx
        _y = y
    End Sub

    Public ReadOnly Property dx As Double Implements IdxPoint.dx
    Public ReadOnly Property y As Double Implements IdxPoint.y
End Class

Public Class GraphicDataBaseFactory
    Implements SellaVia.Common.IServiceFactory
    ''' <summary>
    ''' Builds a new HitGraphicDataBase on every call; nothing is cached or shared.
    ''' </summary>
    Public Function CreateService() As SellaVia.Common.IService Implements SellaVia.Common.IServiceFactory.CreateService
        Return New HitGraphicDataBase()
    End Function
End Class
Public Class DSL : Implements IDSL
    ''' <summary>
    ''' Folds dx and y into one dxPoint; mirrored defaults to False.
    ''' </summary>
    Public Sub New(dx As Double, y As Double, length As Double, Optional mirrored As Boolean = False)
        _dxPoint = New dxPoint(dx, y)
        _length = length
        _mirrored = mirrored
    End Sub

    Public ReadOnly Property dxPoint As IdxPoint Implements IDSL.dxPoint
    Public ReadOnly Property length As Double Implements IDSL.length
    Public ReadOnly Property Mirrored As Boolean Implements IDSL.Mirrored
End Class

Public Class DSLs : Implements IDSLs
    Private _IDSLList As List(Of IDSL) = New List(Of IDSL)()

    Public Sub New()
    End Sub

    Public ReadOnly Property DLSList As List(Of IDSL) Implements IDSLs.DLSList
        Get
            Return _IDSLList
        End Get
    End Property

    ''' <summary>
    ''' Appends one new DSL per call in call order, passing mirrored through with the same False
    ''' default.
    ''' </summary>
    Friend Sub Add(dx As Double, y As Double, length As Double, Optional mirrored As Boolean = False)
        _IDSLList.Add(New DSL(dx, y, length, mirrored))
    End Sub
End Class
