' Represents a mutable two-dimensional vector of doubles for geometry calculations. The arithmetic
' operators always return new instances, while ScaleTransform, Translate, Rotate, RotateAt,
' Normalize and Negate change the vector in place. Conversions go to and from the drawing Point
' and PointF structures and to PointD. Equality compares components within a fixed absolute
' tolerance, and the class attributes let a property grid expand X and Y.
Imports System.Drawing
Imports SellaVia.Base

<Serializable()> _
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
<System.Diagnostics.DebuggerDisplay("({X}, {Y})")> _
Public Class Vector2D
#Region "Data Members"

    Private vx As Double
    'X成分を取得または設定
    Public Property X() As Double
        Get
            Return vx
        End Get
        Set(ByVal value As Double)
            vx = value
        End Set
    End Property

    Private vy As Double
    'Y成分を取得または設定
    Public Property Y() As Double
        Get
            Return vy
        End Get
        Set(ByVal value As Double)
            vy = value
        End Set
    End Property
#End Region

#Region "Properties"

    'ベクトルの絶対値または長さを取得
    Public ReadOnly Property Abs() As Double
        Get
            Return System.Math.Sqrt(vx * vx + vy * vy)
        End Get

    End Property

    'ベクトルの絶対値または長さを取得
    Public ReadOnly Property Length() As Double
        Get
            Return Abs
        End Get

    End Property

    '単位法線ベクトルを取得
    Public ReadOnly Property Normal() As UnitVector2D
        Get
            ' Swapping the components and negating the new Y turns the vector 90 degrees
            ' clockwise, so (1, 0) gives (0, -1).
            Return New UnitVector2D(vy, -vx)
        End Get
    End Property

    '単位方向ベクトルを取得
    Public ReadOnly Property Direction() As UnitVector2D
        Get
            Return New UnitVector2D(vx, vy)
        End Get
    End Property

    'ベクトルの角度を取得 (0 ~ < 360.0度)
    Public ReadOnly Property Angle() As Double
        Get
            Dim val As Double
            ' Atan2 yields -180 to 180 degrees, and negative results are shifted up, so (0, -1)
            ' gives -90 + 360 = 270.
            val = System.Math.Atan2(vy, vx) * 180.0 / System.Math.PI
            If val < 0 Then
                val += 360.0
            End If
            Return val
        End Get

    End Property

    'ベクトルの角度(0～360度未満)を取得
    Public ReadOnly Property AngleMod360() As Double
        Get
            Dim val As Double
            val = System.Math.Atan2(vy, vx) * 180.0 / System.Math.PI Mod 360
            If val < 0 Then
                val += 360.0
            End If
            ' A tiny negative angle plus 360 can round to exactly 360.0, and this final Mod maps
            ' that case back to 0.
            Return val Mod 360
        End Get

    End Property
#End Region

#Region "Constructor"

    'デフォルトコンストラクタ
    Public Sub New()
    End Sub

    'パラメータを指定してベクトルを作成
    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.vx = x
        Me.vy = y
    End Sub

    'ポイントを指定してベクトルを作成
    Public Sub New(ByVal point As Point)
        Me.vx = point.X
        Me.vy = point.Y
    End Sub

    'ポイントを指定してベクトルを作成
    Public Sub New(ByVal point As PointF)
        Me.vx = point.X
        Me.vy = point.Y
    End Sub

    'ポイントを指定してベクトルを作成
    Public Sub New(ByVal point As PointD)
        Me.vx = point.X
        Me.vy = point.Y
    End Sub

    'ベクトルを複製
    Public Sub New(ByVal vector As Vector2D)
        Me.vx = vector.X
        Me.vy = vector.Y
    End Sub

#End Region

#Region "Operators"

    'ベクトルの和
    Public Shared Operator +(ByVal v1 As Vector2D, ByVal v2 As Vector2D) As Vector2D
        ' Operators read the fields directly and leave both operands unchanged.
        Return New Vector2D(v1.vx + v2.vx, v1.vy + v2.vy)
    End Operator

    'ベクトルの差
    Public Shared Operator -(ByVal v1 As Vector2D, ByVal v2 As Vector2D) As Vector2D
        Return New Vector2D(v1.vx - v2.vx, v1.vy - v2.vy)
    End Operator

    '内(積)
    Public Shared Operator *(ByVal v1 As Vector2D, ByVal v2 As Vector2D) As Double
        ' Dot product, e.g. (1, 2) * (3, 4) = 3 + 8 = 11.
        Return v1.vx * v2.vx + v1.vy * v2.vy
    End Operator

    'スカラー倍
    Public Shared Operator *(ByVal v As Vector2D, ByVal c As Double) As Vector2D
        Return New Vector2D(v.vx * c, v.vy * c)
    End Operator

    Public Shared Operator *(ByVal c As Double, ByVal v As Vector2D) As Vector2D
        Return New Vector2D(c * v.vx, c * v.vy)
    End Operator

    '除算
    Public Shared Operator /(ByVal v As Vector2D, ByVal c As Double) As Vector2D
        Return New Vector2D(v.vx / c, v.vy / c)
    End Operator

#End Region

#Region "Method"

    '拡大縮小
    Public Sub ScaleTransform(ByVal scaleX As Double, ByVal scaleY As Double)
        vx *= scaleX
        vy *= scaleY
    End Sub

    '平行移動
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
        vx += x
        vy += y
    End Sub

    '座標中心を基準に回転
    Public Sub Rotate(ByVal rotationangle As Double)
        ' Degrees are converted to radians, and a positive angle turns counterclockwise in a Y-up
        ' frame: (1, 0) by 90 gives about (0, 1).
        rotationangle *= System.Math.PI / 180.0

        Dim rsin As Double = System.Math.Sin(rotationangle)
        Dim rcos As Double = System.Math.Cos(rotationangle)

        ' The original X is kept because vx is overwritten before the new Y is computed from it.
        Dim tmpx As Double = vx

        vx = vx * rcos - vy * rsin
        vy = vy * rcos + tmpx * rsin
    End Sub

    '指定された座標を基準に回転
    Public Sub RotateAt(ByVal rotationangle As Double, ByVal rotationPoint As Vector2D)
        rotationangle *= System.Math.PI / 180.0

        Dim rsin As Double = System.Math.Sin(rotationangle)
        Dim rcos As Double = System.Math.Cos(rotationangle)

        Dim tmpx As Double

        ' The point is moved so the pivot sits at the origin, rotated, then moved back; (2, 1)
        ' about (1, 1) by 90 becomes (1, 0), then (0, 1), then (1, 2).
        vx -= rotationPoint.X
        vy -= rotationPoint.Y

        tmpx = vx

        vx = vx * rcos - vy * rsin
        vy = vy * rcos + tmpx * rsin

        vx += rotationPoint.X
        vy += rotationPoint.Y
    End Sub

    'Pointに変換
    Public Function ToPoint() As Point
        ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4, and it throws
        ' OverflowException outside the Integer range.
        Return New Point(CInt(vx), CInt(vy))
    End Function

    'PointFに変換
    Public Function ToPointF() As PointF
        Return New PointF(CSng(vx), CSng(vy))
    End Function

    Public Function ToPointD() As PointD
        Return New PointD(vx, vy)
    End Function

    '等しい場合Trueを返す
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' A Nothing argument fails this type test, so comparing with Nothing returns False.
        If Not TypeOf obj Is Vector2D Then
            Return False
        End If

        Dim vect As Vector2D = CType(obj, Vector2D)
        ' The tolerance is absolute, so two vectors count as equal when both components differ by
        ' less than 1e-10, whatever their size.
        Dim tol As Double = 0.0000000001
        Return (System.Math.Abs((X - vect.X)) < tol) And (System.Math.Abs((Y - vect.Y)) < tol)
    End Function

    'V1とV2が等しい場合Trueを返す
    Public Shared Operator =(ByVal v1 As Vector2D, ByVal v2 As Vector2D) As Boolean
        If v1 Is Nothing Then
            ' Both sides Nothing are equal; when only v2 is Nothing, the Equals type test returns
            ' False.
            Return v2 Is Nothing
        End If
        Return v1.Equals(v2)
    End Operator

    '等しくない場合Trueを返す
    Public Shared Operator <>(ByVal v1 As Vector2D, ByVal v2 As Vector2D) As Boolean
        If v1 Is Nothing Then
            Return v2 IsNot Nothing
        End If
        Return Not v1.Equals(v2)
    End Operator

    '単位ベクトルに正規化
    Public Sub Normalize()
        Dim size As Double = Abs
        vx /= size
        vy /= size
    End Sub

    'ベクトルを反転
    Public Sub Negate()
        vx *= -1
        vy *= -1
    End Sub

    '文字列に変換
    Public Overrides Function ToString() As String
        Return String.Format("({0}, {1})", X, Y)
    End Function

    '文字列に変換
    Public Overloads Function ToString(ByVal format As String) As String
        ' The format is spliced into both placeholders, so "F2" on (1, 2) gives "(1.00, 2.00)".
        Return String.Format("({0:" & format & "}, {1:" & format & "})", X, Y)
    End Function

#End Region

End Class
