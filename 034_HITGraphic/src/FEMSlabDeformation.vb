' Combines a finite-element deformation graphic with a layer of node labels that show deformation
' values in a chosen unit. The constructors build both parts, but only Init adds them to this
' picture, so Init has to run before the graphic is shown. The label layer keeps the unit and
' unit-visibility settings. It pushes every change to each label it has created, and new labels
' take the current settings when they are added.
Imports System.Drawing
Imports SellaVia
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement
<SellaVia.Description("Verformung")> _
Public Class FEMSlabDeformation(Of TMeasureType As {New, MeasurementBase})
    Inherits vp_PartPicture
    Implements IMeasurementGraphic
    Private _FE As FDeformationElementGraphic
    Private _NodeText As DeformationNodeText(Of TMeasureType)

    ''' <summary>
    ''' Creates only the element graphic. The label layer comes from the public constructor, which
    ''' outside callers have to use.
    ''' </summary>
    Protected Sub New()

        Me._FE = New FDeformationElementGraphic
    End Sub
    Public Sub New(unit As MeasurementUnit(Of TMeasureType))
        Me.New()

        Me._NodeText = New DeformationNodeText(Of TMeasureType)(unit)
    End Sub
    Public Property UnitVisible As Boolean Implements IMeasurementGraphic.UnitVisible
        Get
            Return Me._NodeText.UnitVisible
        End Get
        Set(value As Boolean)
            ' Forwards only real changes.
            If Me._NodeText.UnitVisible <> value Then
                Me._NodeText.UnitVisible = value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed as the non-generic unit but stored in the label layer, which holds a
    ''' MeasurementUnit(Of TMeasureType), so an assigned value is converted to that type.
    ''' </summary>
    Public Property Unit As Measurement.MeasurementUnit
        Get
            Return Me._NodeText.Unit
        End Get
        Set(value As Measurement.MeasurementUnit)
            Me._NodeText.Unit = value
        End Set
    End Property


    Public ReadOnly Property FElements As FDeformationElementGraphic
        Get
            Return Me._FE
        End Get
    End Property

    Public ReadOnly Property Text As DeformationNodeText(Of TMeasureType)
        Get
            Return Me._NodeText
        End Get
    End Property

    Public Sub Init()
        ' The element graphic is added and initialised before the labels are added. Until Init
        ' runs, neither part is a child of this picture.
        MyBase.Add(Me._FE)
        Me._FE.Init()
        MyBase.Add(Me._NodeText)
    End Sub
End Class
<SellaVia.Description("Verformungs-Beschriftung")> _
Public Class DeformationNodeText(Of TMeasureType As {New, MeasurementBase})
    Inherits vp_PartPicture
    Implements IMeasurementGraphic

    ''' <summary>
    ''' Every label receives this unit when it is created, and all existing labels receive it when
    ''' it is replaced.
    ''' </summary>
    Private _unit As MeasurementUnit(Of TMeasureType)

    Public Property UnitVisible As Boolean Implements IMeasurementGraphic.UnitVisible
        Get
            Return Me._UnitVisible
        End Get
        Set(value As Boolean)
            If Me._UnitVisible <> value Then
                Me._UnitVisible = value
                ' Each child is cast to IMeasurementGraphic, and the children are the measurement
                ' texts created by Add.
                For z As Integer = 0 To Collection.Count - 1
                    CType(Collection.Item(z), IMeasurementGraphic).UnitVisible = Me._UnitVisible
                Next
            End If
        End Set
    End Property
    Private _UnitVisible As Boolean

    Public Property Unit As MeasurementUnit(Of TMeasureType)
        Get
            Return Me._unit
        End Get
        Set(value As MeasurementUnit(Of TMeasureType))
            ' Compares by reference, so assigning the same unit object changes nothing.
            If Me._unit IsNot value Then
                Me._unit = value
                For z As Integer = 0 To Collection.Count - 1
                    CType(Collection.Item(z), vp_MeasurementText(Of TMeasureType)).Unit = Me._unit
                Next
            End If
        End Set
    End Property

    Protected Sub New()
        ' Labels start hidden, and _UnitVisible also starts False, so units are not shown until
        ' enabled.
        Me.Visible = False
    End Sub
    Public Sub New(unit As MeasurementUnit(Of TMeasureType))
        Me.New()
        Me._unit = unit

    End Sub
    Public Sub Add(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal value As MeasurementBase(Of TMeasureType, MeasurementUnit(Of TMeasureType)))
        Dim DeformationText As vp_MeasurementText(Of TMeasureType) = New vp_MeasurementText(Of TMeasureType)(Me.Viewport)
        ' A new label takes the current unit and unit visibility, and later changes reach it
        ' through the Unit and UnitVisible setters. Each label is centred on its point and drawn
        ' in red.
        DeformationText.SetValue(x, y, z, value, Me._unit, Me._UnitVisible)
        DeformationText.HorizontalAlignment = StringAlignment.Center
        DeformationText.VerticalAlignment = StringAlignment.Center
        DeformationText.Color = Color.Red

        MyBase.Add(DeformationText)


    End Sub


End Class
