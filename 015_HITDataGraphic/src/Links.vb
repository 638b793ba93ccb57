' Collects Link objects in the order they are added and exposes them as StirrupList.
Imports HIT.Contract

Public Class Links
    Implements ILinks

    Private _StirrupList As New List(Of ILink)

    Sub New()

    End Sub
    ''' <summary>
    ''' Builds the Link from raw values. StirrupList returns the same live list.
    ''' </summary>
    Sub Add(ByVal ds As Double, ByVal l As Double, ByVal height As Double, ByVal dx As Double, ByVal y As Double)
        _StirrupList.Add(New Link(ds, l, height, dx, y))
    End Sub
    Public ReadOnly Property StirrupList As List(Of ILink) Implements ILinks.StirrupList
        Get
            Return _StirrupList
        End Get
    End Property
End Class
