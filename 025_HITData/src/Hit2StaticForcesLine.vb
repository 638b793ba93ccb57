' Holds four LineMoment and four Lineload values as read-only properties, each initialised by its
' type's Create method, so the property always refers to the same object. Clone returns an
' independent deep copy made by a binary serialization round trip through a memory stream.
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports SellaVia.Measurement
Imports HIT.Contract

<Serializable()>
Public Class Hit2StaticForcesLine
    Implements IHit2StaticForcesLine

    Public ReadOnly Property assM_maxV As LineMoment = LineMoment.Create() Implements IHit2StaticForcesLine.assM_maxV
    Public ReadOnly Property assM_minV As LineMoment = LineMoment.Create() Implements IHit2StaticForcesLine.assM_minV
    Public ReadOnly Property assV_maxM As Lineload = Lineload.Create() Implements IHit2StaticForcesLine.assV_maxM
    Public ReadOnly Property assV_minM As Lineload = Lineload.Create() Implements IHit2StaticForcesLine.assV_minM
    Public ReadOnly Property maxM As LineMoment = LineMoment.Create() Implements IHit2StaticForcesLine.maxM
    Public ReadOnly Property maxV As Lineload = Lineload.Create() Implements IHit2StaticForcesLine.maxV
    Public ReadOnly Property minM As LineMoment = LineMoment.Create() Implements IHit2StaticForcesLine.minM
    Public ReadOnly Property minV As Lineload = Lineload.Create() Implements IHit2StaticForcesLine.minV

    ''' <summary>
    ''' Every object reachable from this instance, including the LineMoment and Lineload values,
    ''' must be serializable or Serialize throws; the caller receives Object and has to cast it.
    ''' </summary>
    Public Function Clone() As Object Implements IStaticForces.Clone
        Dim strm As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        formatter.Serialize(strm, Me)
        ' Rewinds the stream so Deserialize reads from the start of what Serialize just wrote.
        strm.Seek(0, SeekOrigin.Begin)
        Dim cloned = formatter.Deserialize(strm)
        strm.Close()
        Return cloned
    End Function
End Class
