' Draws a value diagram along one bearing of the finite element model: each bearing node becomes a
' vertical bar at its straight-line distance from the first node, with a height scaled to
' MaxValue, a rotated label, and a polyline joining the bar tops. BearingGraphic.Init reads the
' nodes and values from the FiniteElemente and FemBearingValue singletons and calls AddValue once
' per node, in order. AddValue keeps the previous bar in shared fields so it can draw the
' connecting segment, split at zero when the sign changes. Each bar is a MouseOverLine whose Tag
' holds a PropertyInfo for hover and click handling. After Init, SetIntermediateValue moves one
' extra bar to any position, and BearingPicture wraps the graphic in a millimetre-based picture.
Imports System.ComponentModel
Imports SellaVia.ViewGraphic
Imports SellaVia.FEM

Public Class BearingGraphic
    Inherits SellaVia.ViewGraphic.vp_PartPicture

#Region "Variable"
    ''' <summary>
    ''' Plot height of a value equal to MaxValue; with MaxValue 10, a value of 4 gets a bar 0.1
    ''' high.
    ''' </summary>
    Private _MaxZOrdinate As Double = 0.25

    Private _LineCount As Integer = 0

    Private _FirstLine As vp_Line = Nothing
    ''' <summary>
    ''' Bar and value from the previous AddValue call; the next call joins its top to the new bar
    ''' and compares signs with it.
    ''' </summary>
    Private _PreLine As vp_Line = Nothing
    Private _PreValue As Double = 0.0

    ''' <summary>
    ''' Coordinates of the bearing's first node; each bar's horizontal position is its straight-line
    ''' distance from this point.
    ''' </summary>
    Private _P0x As Double = 0.0
    Private _P0y As Double = 0.0

    ''' <summary>
    ''' Extra bar and label that SetIntermediateValue repositions; both are created only in Init.
    ''' </summary>
    Private _IntermediateValueLine As MouseOverLine
    Private _IntermediateValueText As vp_Text

#End Region

#Region "Property"

    Private mMaxWert As Double = 0.0
    ''' <summary>
    ''' Value that maps to full plot height. Set it before Init, because AddValue scales each bar
    ''' when it is created and nothing rescales bars later; zero turns scaling off.
    ''' </summary>
    Public Property MaxValue() As Double
        Get
            Return mMaxWert
        End Get
        Set(ByVal Value As Double)
            mMaxWert = Value
        End Set
    End Property


    ''' <summary>
    ''' Negative values take the first colour and DXF code pair; zero and positive values take the
    ''' second pair.
    ''' </summary>
    Private mnLineColor As Color = Color.Red
    Private mnDXFColor As Byte = 1
    Private mpLineColor As Color = Color.Blue
    Private mpDXFColor As Byte = 5

#End Region

#Region "Method"
    ''' <summary>
    ''' Resets the chain state so the next Init starts a new polyline instead of joining the last
    ''' bar of an earlier run.
    ''' </summary>
    Public Overrides Sub Clear()

        MyBase.Clear()
        _LineCount = 0
        _PreLine = Nothing
        _PreValue = 0.0
    End Sub

    ''' <summary>
    ''' Nodes are visited by position 1 to Count, and the value for position i is NoteValue(i), so
    ''' the value list must follow the bearing's node order.
    ''' </summary>
    Public Sub Init(ByVal feBearing As FemBearing)


        Dim note As FiniteElemente.KnotenType
        Dim bvalues As FemBearingValue
        Dim fe As FiniteElemente

        fe = FiniteElemente.GetInstance()
        bvalues = FemBearingValue.GetInstance()

        _P0x = fe.Knoten(feBearing.KnotenNr(1)).X
        _P0y = fe.Knoten(feBearing.KnotenNr(1)).Y

        mFirstNote = fe.Knoten(feBearing.KnotenNr(1))
        mLastNote = fe.Knoten(feBearing.KnotenNr(feBearing.Count))

        For i As Integer = 1 To feBearing.Count
            note = fe.Knoten(feBearing.KnotenNr(i))
            AddValue(note.X, note.Y, bvalues.NoteValue(i))

        Next

        ' Each AddValue call adds at least a bar and a label, so the count exceeds one once any
        ' node has been processed; the baseline then runs at zero height from the origin to the
        ' foot of the last bar.
        If Collection.Count > 1 Then

            Dim aLine As vp_Line
            aLine = New vp_Line
            MyBase.Add(aLine)
            aLine.SetValue(0.0, 0.0, _PreLine.StartPoint.X, _PreLine.StartPoint.Y)
        End If

        'Add the MouseOverLine, for displaying values on arbitrary positions

        _IntermediateValueLine = New MouseOverLine
        _IntermediateValueText = New vp_Text

        With _IntermediateValueLine
            .LineWidth *= 2
            .LineColor = Color.Red
            MyBase.Add(_IntermediateValueLine)
            MyBase.Add(_IntermediateValueText)
            _IntermediateValueText.Color = .LineColor
            _IntermediateValueText.VerticalAlignment = StringAlignment.Center
            _IntermediateValueText.Angle = System.Math.PI / 2.0
            ' The tag starts as zeros so the bar carries a PropertyInfo from the start;
            ' SetIntermediateValue later updates it in place.
            .Tag = New PropertyInfo(New PointF(0.0, 0.0), New PointF(0.0, 0.0), 0.0)
            .allowHightlighting = True
            .allowMouseOver = True
            .allowMouseClick = True
        End With

        Me.Viewport.Enabled = True


    End Sub

    ''' <summary>
    ''' Adds one bar, its label, and the segment or segments joining it to the previous bar; calls
    ''' must arrive in node order because each call links to the bar stored by the call before it.
    ''' </summary>
    Private Sub AddValue(ByVal X As Double, ByVal Y As Double, ByVal value As Double)

        _LineCount += 1

        Dim aLine As New MouseOverLine
        ' The bar is added before its mouse flags are set, because those setters register it
        ' through its Viewport.
        MyBase.Add(aLine)

        aLine.LineWidth.Screen *= 2
        aLine.LineWidth.Printer *= 2

        ' This is chord distance, not length along the node chain: for nodes (0,0), (3,0), (3,4)
        ' the third bar sits at 5, not 7.
        Dim distance As Double = System.Math.Sqrt((X - _P0x) ^ 2 + (Y - _P0y) ^ 2)
        aLine.Tag = New PropertyInfo(New PointF(X, Y), New PointF(distance, 0.0), value)
        aLine.allowHightlighting = True
        aLine.allowMouseOver = True
        aLine.allowMouseClick = True


        ' Worked example: with MaxValue 2, a value of -1 gives a bar from height 0 down to 0.25 *
        ' -1 / 2 = -0.125.
        If mMaxWert <> 0.0 Then
            aLine.SetValue(distance, 0.0, distance, _MaxZOrdinate * value / mMaxWert)
        Else
            aLine.SetValue(distance, 0.0, distance, _MaxZOrdinate * value)
        End If

        If value < 0.0 Then
            aLine.LineColor = mnLineColor
            aLine.DXFColor = mnDXFColor
        Else
            aLine.LineColor = mpLineColor
            aLine.DXFColor = mpDXFColor
        End If


        Dim aText As New vp_Text
        MyBase.Add(aText)

        aText.SetValue(aLine.EndPoint.X, aLine.EndPoint.Y, aLine.EndPoint.Z, value.ToString("N2"))
        aText.Angle = System.Math.PI / 2.0
        aText.Color = aLine.LineColor

        ' The count reaches four right after the second value's bar and label are added, provided
        ' the graphic started empty; the element at index 1 is then realigned as text.
        If Collection.Count = 4 Then
            CType(Collection(1), vp_Text).VerticalAlignment = StringAlignment.Near
        End If

        aText.VerticalAlignment = StringAlignment.Center
        ' Negative labels align to the far side and positive ones to the near side, which places
        ' labels of opposite sign on opposite sides of the bar ends.
        If value < 0.0 Then
            aText.HorizontalAlignment = StringAlignment.Far

        Else
            aText.HorizontalAlignment = StringAlignment.Near
        End If

        If Not _PreLine Is Nothing Then
            Dim aLine2 As vp_Line

            ' Zero counts as either sign, so the crossing branch runs only when one value is
            ' strictly positive and the other strictly negative; this keeps the divisor used below
            ' greater than zero.
            If (value >= 0.0 And _PreValue >= 0.0) Or (value <= 0.0 And _PreValue <= 0.0) Then
                'Werte haben beide also das gleich Vorzeichen
                aLine2 = New vp_Line
                MyBase.Add(aLine2)
                aLine2.LineWidth.Screen *= 2
                aLine2.LineWidth.Printer *= 2

                aLine2.SetValue(_PreLine.EndPoint.X, _PreLine.EndPoint.Y, _PreLine.EndPoint.Z, aLine.EndPoint.X, aLine.EndPoint.Y, aLine.EndPoint.Z)
                aLine2.LineColor = aLine.LineColor
                aLine2.DXFColor = aLine.DXFColor

            Else
                'Nulldurchgang also zwei Linien einzeichnen
                aLine2 = New vp_Line
                MyBase.Add(aLine2)
                aLine2.LineWidth.Screen *= 2
                aLine2.LineWidth.Printer *= 2

                ' Interpolates the zero crossing. With a previous value of 2 at X 0, a current
                ' value of -1 at X 3, and MaxValue 2, the fraction is 2/3, so x0 = 2 and y0 = 0.25
                ' + 2/3 * (-0.375) = 0.
                Dim x0 As Double = _PreLine.EndPoint.X + System.Math.Abs(_PreValue) / (System.Math.Abs(_PreValue) + System.Math.Abs(value)) * (aLine.EndPoint.X - _PreLine.EndPoint.X)
                Dim y0 As Double = _PreLine.EndPoint.Y + System.Math.Abs(_PreValue) / (System.Math.Abs(_PreValue) + System.Math.Abs(value)) * (aLine.EndPoint.Y - _PreLine.EndPoint.Y)

                aLine2.SetValue(_PreLine.EndPoint.X, _PreLine.EndPoint.Y, _PreLine.EndPoint.Z, x0, y0, 0.0)

                ' The part before the crossing takes the previous value's colour, and the part
                ' after it takes the current value's colour.
                If _PreValue < 0.0 Then
                    aLine2.LineColor = mnLineColor
                    aLine2.DXFColor = mnDXFColor
                Else
                    aLine2.LineColor = mpLineColor
                    aLine2.DXFColor = mpDXFColor
                End If

                aLine2 = New vp_Line
                MyBase.Add(aLine2)
                aLine2.LineWidth.Screen *= 2
                aLine2.LineWidth.Printer *= 2

                aLine2.SetValue(x0, y0, 0.0, aLine.EndPoint.X, aLine.EndPoint.Y, aLine.EndPoint.Z)

                If value < 0.0 Then
                    aLine2.LineColor = mnLineColor
                    aLine2.DXFColor = mnDXFColor
                Else
                    aLine2.LineColor = mpLineColor
                    aLine2.DXFColor = mpDXFColor
                End If

            End If


        End If

        ' Stored after drawing so the next call connects to this bar.
        _PreLine = aLine
        _PreValue = value
    End Sub

    ''' <summary>
    ''' First and last bearing nodes, set by Init; SetIntermediateValue maps a diagram position back
    ''' onto the straight line between them.
    ''' </summary>
    Private mFirstNote As FiniteElemente.KnotenType


    Private mLastNote As FiniteElemente.KnotenType

    Public Sub SetIntermediateValue(ByVal x As Double, ByVal value As Double)
        ' Init must have run first, since the intermediate line and text are created there. The
        ' scale matches AddValue's two branches.
        If mMaxWert <> 0.0 Then
            _IntermediateValueLine.SetValue(x, 0, x, _MaxZOrdinate * value / mMaxWert)
        Else
            _IntermediateValueLine.SetValue(x, 0, x, _MaxZOrdinate * value)
        End If

        If value < 0.0 Then
            _IntermediateValueText.HorizontalAlignment = StringAlignment.Far
        Else
            _IntermediateValueText.HorizontalAlignment = StringAlignment.Near
        End If


        _IntermediateValueText.SetValue(_IntermediateValueLine.EndPoint.X, _IntermediateValueLine.EndPoint.Y, _IntermediateValueLine.EndPoint.Z, value.ToString("N2"))

        Dim properties As PropertyInfo
        properties = _IntermediateValueLine.Tag
        ' Worked example: with the first node at (0,0) and the last at (6,8), the chord length is
        ' 10, so x = 5 gives fraction 0.5 and an absolute point of (3,4).
        Dim fraction As Double = x / System.Math.Sqrt((mLastNote.X - mFirstNote.X) ^ 2 + (mLastNote.Y - mFirstNote.Y) ^ 2)
        ' Updates the PropertyInfo already held in the bar's Tag rather than replacing it.
        properties.SetNewValues(New PointF(mFirstNote.X + fraction * (mLastNote.X - mFirstNote.X), mFirstNote.Y + fraction * (mLastNote.Y - mFirstNote.Y)), New PointF(x, 0.0), value)

    End Sub
#End Region
End Class

''' <summary>
''' Bundles a picture using millimetre measures with one BearingGraphic, which is added to the
''' picture at construction.
''' </summary>
Public Class BearingPicture

    Private _Picture As vp_Picture
    Private _Bearing As BearingGraphic

    Public ReadOnly Property Picture() As vp_Picture
        Get
            Return _Picture
        End Get
    End Property

    Public ReadOnly Property Bearing() As BearingGraphic

        Get
            Return _Bearing
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        _Picture = New vp_Picture(New vp_Viewport)
        _Bearing = New BearingGraphic

        _Picture.Viewport.PrinterMeasure = vp_Viewport.eLongMeasure.Milimeter
        _Picture.Viewport.SecondaryLMeasure = vp_Viewport.eLongMeasure.Milimeter
        _Picture.Add(_Bearing)

    End Sub
End Class

''' <summary>
''' Line that registers itself with its viewport's hover and click handlers and draws a thicker,
''' darker copy of itself when highlighted.
''' </summary>
Public Class MouseOverLine
    Inherits SellaVia.ViewGraphic.vp_Line
    Implements SellaVia.ViewGraphic.IMouseOver
    Implements SellaVia.ViewGraphic.IMouseClick

    Private _allowHightlighting As Boolean = True
    Private _allowMouseOver As Boolean
    Private _allowMouseClick As Boolean
    Private _ID As String

    Public Property allowMouseClick() As Boolean Implements ViewGraphic.IMouseClick.allowMouseClick
        Get
            Return _allowMouseClick
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning the flag its current value makes no Add or Remove call, so registration
            ' follows only real changes.
            If _allowMouseClick <> Value Then
                _allowMouseClick = Value
                ' The cast requires the line's Viewport to implement IMouseClickHandler at the
                ' moment the flag changes.
                With CType(Me.Viewport, ViewGraphic.IMouseClickHandler)
                    If _allowMouseClick Then
                        .Add(Me)
                    Else
                        .Remove(Me)
                    End If
                End With
            End If
        End Set
    End Property

    ''' <summary>
    ''' This flag is only stored; unlike the other two flags, setting it registers nothing.
    ''' </summary>
    Public Property allowHightlighting() As Boolean Implements ViewGraphic.IMouseOver.allowHightlighting
        Get
            Return _allowHightlighting
        End Get
        Set(ByVal Value As Boolean)
            _allowHightlighting = Value
        End Set
    End Property

    Public Property allowMouseOver() As Boolean Implements ViewGraphic.IMouseOver.allowMouseOver
        Get
            Return _allowMouseOver
        End Get
        Set(ByVal Value As Boolean)
            If _allowMouseOver <> Value Then
                _allowMouseOver = Value

                With CType(Me.Viewport, ViewGraphic.IMouseOverHandler)

                    If _allowMouseOver Then
                        .Add(Me)
                    Else
                        .Remove(Me)
                    End If


                End With
            End If
        End Set
    End Property

    Public Property ID() As String Implements ViewGraphic.IMouseOver.ID
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property
    Public Function MouseOver(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Implements ViewGraphic.IMouseOver.MouseOver
        Return IsMouseOver(e)
    End Function

    ''' <summary>
    ''' Highlighting draws once with double width and each RGB channel scaled by 0.9, for example
    ''' (200,100,50) becomes (180,90,45), and then restores width and colour so the next normal draw
    ''' is unchanged.
    ''' </summary>
    Public Sub SetHightLighting(ByVal g As System.Drawing.Graphics, ByVal hightLighting As Boolean) Implements ViewGraphic.IMouseOver.SetHightLighting

        If hightLighting Then
            'Highlighted
            Dim oldLineColor As Color = LineColor

            LineWidth *= 2
            LineColor = Color.FromArgb(CInt(LineColor.R * 0.9), CInt(LineColor.G * 0.9), CInt(LineColor.B * 0.9))
            Me.Draw(g)
            LineColor = oldLineColor
            ' Halving undoes the doubling above, and the colour comes back from the saved copy.
            LineWidth *= 0.5
        Else
            'back to the origin
            Me.Draw(g)
        End If
    End Sub

    ''' <summary>
    ''' Re-declares Tag over the base property so it can implement IMouseOver.Tag.
    ''' </summary>
    Public Overloads Property Tag() As Object Implements ViewGraphic.IMouseOver.Tag
        Get
            Return MyBase.Tag
        End Get
        Set(ByVal Value As Object)
            MyBase.Tag = Value
        End Set
    End Property
End Class

''' <summary>
''' Data attached to a bar: the model coordinates of its point, its position on the diagram axis,
''' and its raw unscaled value.
''' </summary>
Public Class PropertyInfo

    Private _relPoint As PointF
    Private _absPoint As PointF
    Private _value As Double

    ''' <summary>
    ''' Description attributes supply the texts that property grids show through
    ''' System.ComponentModel.
    ''' </summary>
    <Description("relative coordinates")> _
    Public ReadOnly Property relPoint() As PointF
        Get
            Return _relPoint
        End Get
    End Property

    <Description("absolute coordinates")> _
    Public ReadOnly Property absPoint() As PointF
        Get
            Return _absPoint
        End Get
    End Property

    <Description("value")> _
    Public ReadOnly Property Value() As Double
        Get
            Return _value
        End Get

    End Property

    Public Sub New(ByVal absPoint As PointF, ByVal relPoint As PointF, ByVal value As Double)
        Me._absPoint = absPoint
        Me._relPoint = relPoint
        Me._value = value
    End Sub

    ''' <summary>
    ''' Friend limits changes to this assembly; SetIntermediateValue uses this method to move the
    ''' intermediate bar's data without replacing its Tag.
    ''' </summary>
    Friend Sub SetNewValues(ByVal absPoint As PointF, ByVal relPoint As PointF, ByVal value As Double)
        Me._absPoint = absPoint
        Me._relPoint = relPoint
        Me._value = value
    End Sub

End Class
