Imports SellaVia.Measurement
Imports HIT.Contract
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

''' <summary>
''' Clone relies on BinaryFormatter, which needs this attribute. Every field type, including the
''' measurement values, must also be serializable, or Serialize throws SerializationException.
''' </summary>
<Serializable>
Public Class Hit2StaticForcesLine
    Implements IHit2StaticForcesLine

    ''' <summary>
    ''' Cloned das Objekt
    ''' </summary>
    Public Function Clone() As Object Implements IStaticForces.Clone
        ' This is a deep copy: the clone gets its own measurement objects, so setting Value on
        ' it leaves the original unchanged.
        Dim m As New MemoryStream()
        Dim f As New BinaryFormatter()
        f.Serialize(m, Me)
        m.Seek(0, SeekOrigin.Begin)
        Dim newObject As Object
        newObject = f.Deserialize(m)
        m.Close()
        ' The result is typed Object, so callers must cast it to Hit2StaticForcesLine.
        Return newObject
    End Function

    ''' <summary>
    ''' das Maximumu Moment zur Querkraft von IMaxV bzw V ist ein Extremalwert.
    ''' </summary>
    Public ReadOnly Property assM_maxV As LineMoment = MeasurementBase(Of LineMoment).Create Implements IHit2StaticForcesLine.assM_maxV

    ''' <summary>
    ''' das Minimum Moment zur Querkraft von IMinV bzw V ist ein Extremalwert.
    ''' </summary>
    Public ReadOnly Property assM_minV As LineMoment = MeasurementBase(Of LineMoment).Create Implements IHit2StaticForcesLine.assM_minV


    ''' <summary>
    ''' Die Querkraft zu einem Extremalwert des Moments.
    ''' </summary>
    Public ReadOnly Property assV_maxM As Lineload = MeasurementBase(Of Lineload).Create Implements IHit2StaticForcesLine.assV_maxM

    ''' <summary>
    ''' Die Querkraft zu einem Extremalwert des Moments.
    ''' </summary>
    Public ReadOnly Property assV_minM As Lineload = MeasurementBase(Of Lineload).Create Implements IHit2StaticForcesLine.assV_minM

    ''' <summary>
    ''' der maximale Extremalwert des Moments.
    ''' </summary>
    Public ReadOnly Property maxM As LineMoment = MeasurementBase(Of LineMoment).Create Implements IHit2StaticForcesLine.maxM

    ''' <summary>
    ''' der maximale Extremalwert der Querkraft.
    ''' </summary>
    Public ReadOnly Property maxV As Lineload = MeasurementBase(Of Lineload).Create Implements IHit2StaticForcesLine.maxV

    ''' <summary>
    ''' der minimale Extremalwert des Moments.
    ''' </summary>
    Public ReadOnly Property minM As LineMoment = MeasurementBase(Of LineMoment).Create Implements IHit2StaticForcesLine.minM

    ''' <summary>
    ''' der minimale Extremalwert der Querkraft.
    ''' </summary>
    Public ReadOnly Property minV As Lineload = MeasurementBase(Of Lineload).Create Implements IHit2StaticForcesLine.minV

End Class
