' Abstract serializable base whose Clone deep-copies by binary-serializing the instance to memory
' and reading it back.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports HIT.Contract

<Serializable>
Public MustInherit Class HitBase
Implements ISerializable,ICloneable,IHitBase

#Region "ICloneable"

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim formatter As New BinaryFormatter(), stream As MemoryStream
        stream = New MemoryStream
        formatter.Serialize(stream, Me)
        ' Rewind the stream so deserialization reads from what was just written.
        stream.Seek(0, SeekOrigin.Begin)
        Dim o As Object = formatter.Deserialize(stream)
        stream.Close()
        Return o
    End Function

#End Region


End Class
