' Works out, once in the constructor, the fixed dimensions of a tension bar part: straight
' lengths, rotation, arc angles, a point with a radius, and a parts-list length. The width behind
' these comes from GetHeightOffsetWidth. It tries the number at the end of the type text first,
' then the bearing of the current position, where BearingPartsContainsOffset picks the part
' nearest the slab midpoint. Both reach the model through GetCurrentPosition and the service
' provider. The part type "OU" selects a rotated layout and its own length formula, and every
' value is read-only afterwards.
Option Explicit On

Imports HIT.Contract
Imports HIT.Project
Imports SellaVia.Common
Imports FentaVan.Extensions
Imports SellaVia.Measurement

Public Class TensionBarOuOdData

    Private ReadOnly m_type As String
    Private ReadOnly m_serviceProvider As IServiceProvider

    Private _l1 As Double
    Private _l2 As Double
    Private _ds1 As Double
    Private _ds2 As Double
    Private _rotation As Double
    Private _sstOutsideLengthAfterArc As Double
    Private _arcStart As Double
    Private _arcEnd As Double
    Private _calculatedsstOutsideLength As Double
    Private _mx As Double
    Private _my As Double
    Private _radius As Double
    Private _partListLength As Double

    ''' <summary>
    ''' partType is compared case-sensitively with "OU", so it must not be Nothing.
    ''' </summary>
    Public Sub New(lastPartDiameter As Double, beginningPartsLength As Double, partType As String, nomC As Double, connPointLength As Double, serviceProvider As IServiceProvider, Optional type As String = "")

        ' This is assigned before GetHeightOffsetWidth runs below, because that method reads the
        ' current position through this provider.
        m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider")
        m_type = type

        ' _l1 and _l2 are set before the OU branch because sstOutsideLengthAfterArc reads them
        ' through l1 and l2. For OU it is 91 - 4 - 4 = 83.
        _l1 = 4
        _l2 = 4
        _ds1 = lastPartDiameter
        _ds2 = 36

        ' For any other part type, rotation, arcStart, arcEnd and sstOutsideLengthAfterArc stay 0.
        If partType.Equals("OU") Then
            _rotation = -25
            _sstOutsideLengthAfterArc = 91 - l1 - l2
            _arcStart = 90
            _arcEnd = 65
        End If

        Dim bereich = rotation / 180 * Math.PI
        ' For OU with ds1 = 12, the terms are 24·sin 25° ≈ 10.14, 91·cos 25° ≈ 82.47 and (18 +
        ' 6)·cos 65° ≈ 10.14, so shift ≈ 102.76. With rotation 0, the first and last terms vanish
        ' and shift is 91.
        Dim shift = (24 * Math.Sin(Math.Abs(bereich))) + (91 * Math.Cos(Math.Abs(bereich))) + (((ds2 / 2) + (ds1 / 2)) * Math.Cos(Math.PI / 2 - Math.Abs(bereich)))
        If partType.Equals("OU") Then
            ' Example: a width of 269 mm and a shift of 102.76 give 269 - 20 - 102.76 ≈ 146.24.
            _calculatedsstOutsideLength = GetHeightOffsetWidth().Value(Linear.mm) - 20 - shift
        Else
            ' nomC und connPointLength sind gleich.
            _calculatedsstOutsideLength = GetHeightOffsetWidth().Value(Linear.mm) - connPointLength - l1 - l2 - 20
        End If
        ' mx moves the calculated straight length on by the length of the parts before this one.
        _mx = _calculatedsstOutsideLength + beginningPartsLength
        ' my is the negative of radius.
        _my = -29.25
        _radius = 29.25

        ' For OU the shift cancels, leaving width - 28, which is 241 for a width of 269. Otherwise
        ' shift is 91, so the result is width - connPointLength + 55.
        _partListLength = _calculatedsstOutsideLength + shift - l1 - l2

    End Sub

    Public ReadOnly Property l1() As Double
        Get
            Return _l1
        End Get
    End Property

    Public ReadOnly Property l2() As Double
        Get
            Return _l2
        End Get
    End Property

    Public ReadOnly Property ds1() As Double
        Get
            Return _ds1
        End Get
    End Property

    Public ReadOnly Property ds2() As Double
        Get
            Return _ds2
        End Get
    End Property

    Public ReadOnly Property rotation() As Double
        Get
            Return _rotation
        End Get
    End Property

    Public ReadOnly Property sstOutsideLengthAfterArc() As Double
        Get
            Return _sstOutsideLengthAfterArc
        End Get
    End Property

    Public ReadOnly Property arcStart() As Double
        Get
            Return _arcStart
        End Get
    End Property

    Public ReadOnly Property arcEnd() As Double
        Get
            Return _arcEnd
        End Get
    End Property

    Public ReadOnly Property calculatedSstOutsideLength() As Double
        Get
            Return _calculatedsstOutsideLength
        End Get
    End Property

    Public ReadOnly Property mx() As Double
        Get
            Return _mx
        End Get
    End Property

    Public ReadOnly Property my() As Double
        Get
            Return _my
        End Get
    End Property

    Public ReadOnly Property radius() As Double
        Get
            Return _radius
        End Get
    End Property

    ''' <summary>
    ''' Unlike calculatedSstOutsideLength, this adds shift back and subtracts l1 and l2.
    ''' </summary>
    Public ReadOnly Property partsListLength() As Double
        Get
            Return _partListLength
        End Get
    End Property


    ''' <summary>
    ''' The sources are tried in order: the type text, the X surface, the Y surface, then Y again;
    ''' Y only for case 3 bearings. The first non-zero width wins. If none gives a width, 0 is
    ''' returned and the lengths above become negative.
    ''' </summary>
    Private Function GetHeightOffsetWidth() As Linear


        ' The bearing component is read as HitBearingBase. Only a HitBearingCase3 enables the
        ' Y-surface checks further down.
        Dim bearingData = GetCurrentPosition.Bearing.GetComponent(Of HitBearingBase)()
        Dim hitBearing = DirectCast(bearingData, HitBearingBase)
        Dim hitBearingCase3 As HitBearingCase3 = Nothing
        If TypeOf bearingData Is HitBearingCase3 Then
            hitBearingCase3 = DirectCast(bearingData, HitBearingCase3)
        End If

        ' The search starts with the number from the type text, in millimetres. Each later step
        ' runs only while the width is still 0 mm.
        Dim ofsWidth = Linear.Create(GetHeightOffsetWidthByType, Linear.mm)
        Dim offsetType As HeightOffsetType
        Dim bearingPart As BearingPart = Nothing
        '  1.Aufstandsfläche
        If ofsWidth.Value(Linear.mm) = 0 Then
            ' AndAlso binds before OrElse. For a one-piece bearing with a defined X offset, the
            ' call is skipped and bearingPart stays Nothing.
            If hitBearing.Piece = BearingPieceType.OnePiece AndAlso
                Not hitBearing.HeightOffsetParallelToX.OffsetType.Equals(HeightOffsetType.Undefined) OrElse
                BearingPartsContainsOffset(hitBearing, True, offsetType, ofsWidth, bearingPart) Then
                ' bearingPart stays Nothing when the one-piece alternative matched, so the
                ' bearing's own X offset width is used. Otherwise the part chosen by
                ' BearingPartsContainsOffset supplies the width.
                If bearingPart Is Nothing Then
                    ofsWidth = Linear.Create(hitBearing.HeightOffsetParallelToX.Width(Linear.m))
                Else
                    ofsWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))
                End If


            End If
        End If
        '  2.Aufstandsfläche
        If ofsWidth.Value(Linear.mm) = 0 Then
            ' The call with False casts the bearing to HitBearingCase3 inside
            ' BearingPartsContainsOffset, so it is made only for case 3 bearings.
            If hitBearing.Piece = BearingPieceType.OnePiece AndAlso
            Not hitBearingCase3 Is Nothing AndAlso
            Not hitBearingCase3.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.Undefined) OrElse
            Not hitBearingCase3 Is Nothing AndAlso BearingPartsContainsOffset(hitBearing, False, offsetType, ofsWidth, bearingPart) Then
                If bearingPart Is Nothing Then
                    ofsWidth = Linear.Create(hitBearingCase3.HeightOffsetParallelToY.Width(Linear.m))
                Else
                    ofsWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))
                End If
            End If
        End If

        '  undefinierte Lager
        If ofsWidth.Value(Linear.mm) = 0 Then
            ' Here the parentheses make the case-3 test guard both alternatives, whereas the
            ' second block repeats that test on each side of OrElse.
            If Not hitBearingCase3 Is Nothing AndAlso
                (hitBearing.Piece = BearingPieceType.OnePiece AndAlso
                Not hitBearingCase3.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.Undefined) OrElse
                BearingPartsContainsOffset(hitBearing, False, offsetType, ofsWidth, bearingPart)) Then
                If bearingPart Is Nothing Then
                    ofsWidth = Linear.Create(hitBearingCase3.HeightOffsetParallelToY.Width(Linear.m))
                Else
                    ofsWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))
                End If
            End If
        End If


        Return ofsWidth
    End Function


    ''' <summary>
    ''' Picks, among the X parts or the Y parts, the part with a defined offset type whose start
    ''' lies nearest the slab midpoint. The result is returned through the ByRef arguments.
    ''' </summary>
    Private Function BearingPartsContainsOffset(bearingData As HitBearingBase, parallelToX As Boolean, ByRef offsetType As HeightOffsetType, ByRef offsetWidth As Linear, ByRef bearingPart As BearingPart) As Boolean

        ' One-piece bearings have no parts to search, and the ByRef outputs are left unchanged.
        If bearingData.Piece = BearingPieceType.OnePiece Then
            Return False
        End If

        Dim geometrieData = GetCurrentPosition().Geometry.GetComponent(Of CaseSlabGeomerie)()
        Dim bearingContainsOffset = False
        ' CType throws InvalidCastException unless the current geometry is a Case2SlabGeometrie.
        Dim case2GeoData = CType(geometrieData, Case2SlabGeometrie)
        ' The starting limit is the larger of B and L, so the first defined part within that
        ' distance of the midpoint is accepted.
        Dim shortestBorder = Linear.Create(Math.Max(case2GeoData.B(Linear.m), case2GeoData.L(Linear.m)), Linear.m)

        Dim partStart As Double = 0
        offsetType = HeightOffsetType.Undefined
        offsetWidth = Linear.Create(0, Linear.m)
        ' Half of B and half of L are the midpoints that X parts and Y parts are measured against.
        Dim widthB As Double = case2GeoData.B(Linear.m) / 2
        Dim widthL As Double = case2GeoData.L(Linear.m) / 2
        If parallelToX Then
            ' partStart is the running sum of the x0 values. A defined part is taken when its
            ' start is no farther from the midpoint than the current limit, and the limit then
            ' shrinks to that distance. Because the test uses <=, a later part at the same
            ' distance replaces an earlier one. Example: with B = 2 m the midpoint is 1 m. Parts
            ' with x0 0, 0.8 and 0.5 start at 0, 0.8 and 1.3, at distances 1, 0.2 and 0.3, so the
            ' second part is kept.
            For i = 0 To bearingData.XBearingParts.Count - 1
                partStart += bearingData.XBearingParts(i).x0(Linear.m)
                If Not bearingData.XBearingParts(i).HeightOffsetType.Equals(HeightOffsetType.Undefined) Then
                    If partStart <= widthB Then     ' Teile bis zur B-Position
                        If widthB - partStart <= shortestBorder.Value(Linear.m) Then
                            offsetType = bearingData.XBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(bearingData.XBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = bearingData.XBearingParts(i)
                            bearingContainsOffset = True
                            shortestBorder = Linear.Create(Math.Min(widthB - partStart, shortestBorder.Value(Linear.m)), Linear.m)
                        End If
                    Else
                        If partStart - widthB <= shortestBorder.Value(Linear.m) Then
                            offsetType = bearingData.XBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(bearingData.XBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = bearingData.XBearingParts(i)
                            bearingContainsOffset = True
                            shortestBorder = Linear.Create(Math.Min(partStart - widthB, shortestBorder.Value(Linear.m)), Linear.m)
                        End If
                    End If
                End If
            Next
        Else
            ' This cast throws for bearings that are not case 3, which is why GetHeightOffsetWidth
            ' calls with False only when hitBearingCase3 is set.
            Dim hitBearingCase3 = DirectCast(bearingData, HitBearingCase3)
            For i = 0 To hitBearingCase3.YBearingParts.Count - 1
                partStart += hitBearingCase3.YBearingParts(i).x0(Linear.m)
                If Not hitBearingCase3.YBearingParts(i).HeightOffsetType.Equals(HeightOffsetType.Undefined) Then
                    If partStart <= widthL Then     ' Teile bis zur L-Position
                        If widthL - partStart <= shortestBorder.Value(Linear.m) Then
                            offsetType = hitBearingCase3.YBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(hitBearingCase3.YBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = hitBearingCase3.YBearingParts(i)
                            bearingContainsOffset = True
                            shortestBorder = Linear.Create(Math.Min(widthL - partStart, shortestBorder.Value(Linear.m)), Linear.m)
                        End If
                    Else                            ' Teile ab der L-Position 
                        If partStart - widthL <= shortestBorder.Value(Linear.m) Then
                            offsetType = hitBearingCase3.YBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(hitBearingCase3.YBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = hitBearingCase3.YBearingParts(i)
                            bearingContainsOffset = True
                            shortestBorder = Linear.Create(Math.Min(partStart - widthL, shortestBorder.Value(Linear.m)), Linear.m)
                        End If
                    End If
                End If
            Next
        End If

        ' Returns True when at least one part was chosen; offsetType, offsetWidth and bearingPart
        ' then hold the values of the nearest one.
        Return bearingContainsOffset

    End Function

    ''' <summary>
    ''' Takes the last space-separated token and parses it with the current culture. An empty type,
    ''' a single-word type or a token that does not parse gives 0. Example: "SKELETON CASE 2 300"
    ''' gives 300.
    ''' </summary>
    Private Function GetHeightOffsetWidthByType() As Double
        ' Länge für die Offsetberechnung auf Grund des Langtextes 'FULL CASE 2 269' bzw. 'SKELETON CASE 2 269'
        Dim ofsWidth As Double = 0
        If Not String.IsNullOrEmpty(Me.m_type) Then
            Dim split = m_type.Split(" "c)
            If split.Length > 1 Then
                Double.TryParse(split(split.Length - 1), ofsWidth)
            End If
        End If
        Return ofsWidth
    End Function

    Private Function GetCurrentPosition() As HitPosition

        ' The controller is looked up on every call, so each use reads whichever model it holds at
        ' that moment.
        Dim viewCtrlService = Me.m_serviceProvider.GetService(Of IViewController)()
        If Object.ReferenceEquals(viewCtrlService, Nothing) Then Throw New InvalidOperationException("ViewController kann nicht ermittelt werden.")

        Dim model = viewCtrlService.Model
        If Object.ReferenceEquals(model, Nothing) Then Throw New InvalidOperationException("Das Model des ViewControllers ist null.")

        ' A missing service or model has already thrown InvalidOperationException above. A model
        ' that is not a HitPosition makes DirectCast throw InvalidCastException.
        Return DirectCast(model, HitPosition)

    End Function

End Class
