' A mutable three-coordinate point of Doubles. It is serializable, expands into X, Y and Z in
' property grids and shows its coordinates in the debugger. The two-argument constructor and the
' default constructor leave Z at 0.
Imports System.ComponentModel
<Serializable()>
<TypeConverter(GetType(ExpandableObjectConverter))>
<DebuggerDisplay("x = {X} y = {Y} z = {Z}")>
Public Class PointD
    Private m_X As Double = 0.0
    Public Property X As Double
        Get
            Return Me.m_X
        End Get
        Set(value As Double)
            Me.m_X = value
        End Set
    End Property
    Private m_Y As Double = 0.0
    Public Property Y As Double
        Get
            Return Me.m_Y
        End Get
        Set(value As Double)
            Me.m_Y = value
        End Set
    End Property
    Private m_Z As Double = 0
    Public Property Z As Double
        Get
            Return Me.m_Z
        End Get
        Set(value As Double)
            Me.m_Z = value
        End Set
    End Property
    Public Sub New()
        MyBase.New
        Me.m_X = 0.0
        Me.m_Y = 0.0
        Me.m_Z = 0.0
    End Sub
    Public Sub New(X As Double, Y As Double)
        MyBase.New
        Me.m_X = X
        Me.m_Y = Y
        Me.m_Z = 0.0
    End Sub
    Public Sub New(X As Double, Y As Double, Z As Double)
        MyBase.New
        Me.m_X = X
        Me.m_Y = Y
        Me.m_Z = Z
    End Sub
    Public Overrides Function ToString() As String
        ' The "0.00#" pattern prints two or three decimals, so 1.5 shows as "1.50", using the
        ' current culture's separator.
        Return String.Format("x = {0:0.00#}; y = {1:0.00#}; z = {2:0.00#}", Me.m_X, Me.m_Y, Me.m_Z)
    End Function
    Public Function Clone() As PointD
        ' All fields are Doubles, so the memberwise copy shares nothing with the source.
        Return CType(Me.MemberwiseClone, PointD)
    End Function
End Class
