' Named forces object whose one Clone method serves both ICloneable and IStaticForces, returning a
' deep copy made by serializing the instance to memory and reading it back.
Imports System.IO.IsolatedStorage
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports HIT.Contract

<Serializable()>
Public Class TAForces
    Implements ITAForces

    Public Property Name As String Implements ITAForces.Name

    Public Function Clone() As Object Implements ICloneable.Clone, IStaticForces.Clone
        Dim TempClone As Object
        Dim memStrm As MemoryStream = New MemoryStream()
        Dim binFormatter As BinaryFormatter = New BinaryFormatter()
        binFormatter.Serialize(memStrm, Me)
        ' Rewinds past the bytes just written so Deserialize reads from the start.
        memStrm.Seek(0, SeekOrigin.Begin)
        TempClone = binFormatter.Deserialize(memStrm)
        memStrm.Close()
        Return TempClone
    End Function


End Class
