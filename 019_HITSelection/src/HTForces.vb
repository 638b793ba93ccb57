' Holds a set of point forces: two point loads and one point moment, each created with its field
' and exposed only through read-only properties, so callers cannot replace the objects themselves.
' Clone makes a deep copy by a binary serialization round trip.
Imports SellaVia.Measurement
Imports HIT.Contract
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable>
Public Class HTForces
    Implements IHTForces

    Private m_HSd_parallel As Pointload = Pointload.Create()
    Private m_HSd_perpendicular As Pointload = Pointload.Create()
    Private m_MSd As PointMoment = PointMoment.Create()

    Public ReadOnly Property HSd_parallel As Pointload Implements IHTForces.HSd_parallel
        Get
            Return m_HSd_parallel
        End Get
    End Property
    Public ReadOnly Property HSd_perpendicular As Pointload Implements IHTForces.HSd_perpendicular
        Get
            Return m_HSd_perpendicular
        End Get
    End Property
    Public ReadOnly Property MSd As PointMoment Implements IHTForces.MSd
        Get
            Return m_MSd
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone, IStaticForces.Clone
        Dim m_stream As MemoryStream = New MemoryStream()
        Dim m_binary As BinaryFormatter = New BinaryFormatter()
        m_binary.Serialize(m_stream, Me)
        ' Rewinds the stream so deserialization reads from the first byte written.
        m_stream.Seek(0, SeekOrigin.Begin)
        Clone = m_binary.Deserialize(m_stream)
        m_stream.Close()
    End Function

End Class
