Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

''' <summary> 構造全体に対するクローンリスト </summary>
<Serializable>
Public Class CloneList(Of T)
    Inherits List(Of T)

    Public Sub New()
    End Sub

    ''' <summary> この CloneList(Of T) の複製 </summary>
    ''' <returns>この CloneList(Of T) のディープ コピー。</returns>
    ''' <remarks>ディープ コピーの方針、つまり参照されているオブジェクトはコピーされるのかコピーされないのかは、ここでは、BinaryFormatterシリアライズ/デシリアライズ仕様によります。</remarks>
    Public Overloads Function Clone() As CloneList(Of T)
        Dim clonelist As CloneList(Of T)

        ' バイナリ シリアライズを使用し、ディープコピー クローン CloneList(Of T) を作成する.
        Dim ms As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        ' Every element and everything it references must be marked Serializable, or Serialize
        ' throws SerializationException.
        formatter.Serialize(ms, Me)
        ' Serialize leaves the position at the end, and Deserialize must start from the beginning.
        ms.Seek(0, SeekOrigin.Begin)
        clonelist = CType(formatter.Deserialize(ms), CloneList(Of T))
        ms.Close()

        Return clonelist
    End Function
End Class
