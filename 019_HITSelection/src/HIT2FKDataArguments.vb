Imports SellaVia.Measurement
Imports HIT.Contract

''' <summary>
''' Input bundle for HIT2 FK selection: insulation width, height, length, corner flag and
''' rotation.
''' </summary>
Public Class HIT2FKDataArguments
    Implements IHIT2FKDataArguments


    Public Sub New(insulatingWidth As EInsulatingWidth, height As Double, length As Double)
        _InsulatingWidth = insulatingWidth
        _Height = height
        _Length = length
        ' With this overload IsCorner stays False, and the rotation is a new Degree from
        ' MeasurementBase.
        m_rotation = MeasurementBase(Of Degree).Create
    End Sub


    ''' <summary>
    ''' Initializes a new instance of the <see cref="HIT2FKDataArguments" /> class.
    ''' </summary>
    ''' <param name="insulatingWidth">The insulating width.</param>
    ''' <param name="height">The height.</param>
    ''' <param name="length">The length.</param>
    Public Sub New(insulatingWidth As EInsulatingWidth, height As Double, length As Double, IsCorner As Boolean, rotation As Degree)
        ' Chained first, so the corner flag and rotation given here overwrite the short
        ' constructor's defaults.
        Me.New(insulatingWidth, height, length)
        _IsCorner = IsCorner
        ' The rotation object is stored as passed. Nothing here makes Rotation return Nothing.
        m_rotation = rotation
    End Sub

    ''' <summary>
    ''' die Höhe.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Height As Double Implements IHIT2FKDataArguments.Height

    ''' <summary>
    ''' die Dämmstoffbreite.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property InsulatingWidth As EInsulatingWidth Implements IHIT2FKDataArguments.InsulatingWidth

    ''' <summary>
    ''' die Länge.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Length As Double Implements IHIT2FKDataArguments.Length

    ''' <summary>
    ''' ist Element ein Coner?
    ''' </summary>
    Private _IsCorner As Boolean = False

    Public ReadOnly Property IsCorner As Boolean Implements IHIT2FKDataArguments.IsCorner
        Get
            Return _IsCorner
        End Get
    End Property

    ''' <summary>
    ''' Die Drehung des Elements.
    ''' </summary>
    Private ReadOnly m_rotation As Degree

    Public ReadOnly Property Rotation As Degree Implements IHIT2FKDataArguments.Rotation
        Get
            Return m_rotation
        End Get
    End Property
End Class
