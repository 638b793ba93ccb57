' Builds and paints the side view of a bent shear bar as one closed polygon. A SetValues overload
' adds a new polygon to the picture, has the CreatePolygon with the same number of values trace it
' relative to (0,0), then moves the picture by the insert point. Each CreatePolygon walks one face
' from the start leg through two bends, the end leg and any end hook. It then steps across by ds
' and walks the other face back in reverse. Draw relies on that order: with the 3D effect on,
' FillBrush pairs points taken from both ends of the outline into quads and shades each with a
' gradient before the base class draws.
Imports System.Drawing
Imports System.Drawing.Drawing2D


Imports SellaVia.Common
Imports SellaVia.ViewGraphic

Namespace Old

    ''' <summary>
    ''' Shares bar, dxAlfa and the insert point among its members: SetValues creates bar and sets
    ''' the insert point, CreatePolygon appends points to bar and sets dxAlfa, and FillBrush reads
    ''' bar at draw time.
    ''' </summary>
    <System.Serializable()>
    Public Class ShearReinforcement
        Inherits SellaVia.ViewGraphic.vp_PartPicture


        'Properties
        'Private Members

        Protected bar As vp_Polygon
        ''' <summary>
        ''' Horizontal X of the reference point (0, ds/2) after it goes through the alfa step at the
        ''' start of CreatePolygon. Each CreatePolygon resets it to 0, and the finished outline is
        ''' shifted left by it when the start angle is not 0.
        ''' </summary>
        Protected dxAlfa As Double

        Private _InsertPoint As vp_Point
        ''' <summary>
        ''' Checked by Draw: when True, the default set in the constructor, the gradient fill runs
        ''' before the base drawing.
        ''' </summary>
        Private _3DEffect As Boolean

        'Constructors
        Public Sub New()
            dxAlfa = 0

            _3DEffect = True 'default value
        End Sub

        ''' <summary>
        ''' Setting this only stores the point; nothing is moved until SetValues, which also
        ''' overwrites it.
        ''' </summary>
        Public Property InsertPoint As vp_Point
            Set(value As vp_Point)
                _InsertPoint = value
            End Set
            Get
                Return _InsertPoint
            End Get


        End Property

        Public Property with3DEffect As Boolean
            Get
                Return _3DEffect
            End Get
            Set(value As Boolean)
                _3DEffect = value
            End Set
        End Property

        ''' <summary>
        ''' Single-angle form: alfa tilts both the start leg and the end leg. insertPoint must not
        ''' be Nothing, because its X and Y are read after the polygon is built.
        ''' </summary>
        Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal ds As Double,
                                        ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                                        ByVal dBR As Double, ByVal alfa As Double, ByVal beta As Double)
            ' A new polygon is added to the picture on every call, and it must exist before
            ' CreatePolygon, which appends every point to bar.
            bar = New vp_Polygon
            Me.Add(bar)

            Me._InsertPoint = insertPoint
            CreatePolygon(ds, l1, lm, l2, height, dBR, alfa, beta)
            ' The outline is traced relative to (0,0), so moving by the insert point's coordinates
            ' places it.
            Me.Move(_InsertPoint.X, _InsertPoint.Y)

        End Sub

        ''' <summary>
        ''' Two-angle form: alfa1 drives the start leg and first bend, alfa2 the second bend and end
        ''' leg.
        ''' </summary>
        Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal ds As Double,
                               ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                               ByVal dBR As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double)
            bar = New vp_Polygon
            Me.Add(bar)

            Me._InsertPoint = insertPoint
            CreatePolygon(ds, l1, lm, l2, height, dBR, alfa1, alfa2, beta)
            Me.Move(_InsertPoint.X, _InsertPoint.Y)

        End Sub

        ''' <summary>
        ''' Adds an end hook built from l3 and the sweep angles wAlpha and wBeta, in degrees.
        ''' </summary>
        Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal ds As Double,
                                ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                                ByVal dBR As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double,
                                ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double)
            bar = New vp_Polygon
            Me.Add(bar)

            Me._InsertPoint = insertPoint
            CreatePolygon(ds, l1, lm, l2, height, dBR, alfa1, alfa2, beta, l3, wAlpha, wBeta)
            Me.Move(_InsertPoint.X, _InsertPoint.Y)

        End Sub

        ''' <summary>
        ''' Adds the straight lh between two 90-degree end bends; here wAlpha and wBeta are halved
        ''' into bend offsets, so they act as lengths, not angles.
        ''' </summary>
        Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal ds As Double,
                        ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                        ByVal dBR As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double,
                        ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double, ByVal lh As Double)
            bar = New vp_Polygon
            Me.Add(bar)

            Me._InsertPoint = insertPoint
            CreatePolygon(ds, l1, lm, l2, height, dBR, alfa1, alfa2, beta, l3, wAlpha, wBeta, lh)
            Me.Move(_InsertPoint.X, _InsertPoint.Y)

        End Sub

        ''' <summary>
        ''' The caller gives arcDiameter before endLength, but they are passed in the reverse order
        ''' the ten-value CreatePolygon expects; keeping them swapped here is what maps each value
        ''' to the right parameter.
        ''' </summary>
        Public Overloads Sub SetValues(ByVal insertPoint As vp_Point, ByVal ds As Double,
                        ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                        ByVal dBR As Double, ByVal alfa1 As Double, ByVal beta As Double, ByVal arcDiameter As Double, ByVal endLength As Double)
            bar = New vp_Polygon
            Me.Add(bar)

            Me._InsertPoint = insertPoint
            CreatePolygon(ds, l1, lm, l2, height, dBR, alfa1, beta, endLength, arcDiameter)
            Me.Move(_InsertPoint.X, _InsertPoint.Y)

        End Sub

        ''' <summary>
        ''' Outer face first: leg l1 along x, a bend of alfa+beta, a straight rise of n at slope
        ''' beta, a bend of -(alfa+beta), then leg l2. After a ds step across, the same pieces are
        ''' retraced in reverse, so the outline closes on itself.
        ''' </summary>
        Protected Overridable Sub CreatePolygon(ByVal ds As Double,
                                                ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                                                ByVal dBR As Double, ByVal alfa As Double, ByVal beta As Double)
            Dim R As Double, l As Double, m As Double, n As Double
            Dim k As Integer
            Dim pt2 As vp_Point

            ' Because the two bends turn opposite ways, the face that is outside at one bend is
            ' inside at the other, which is why its curves alternate between radius R+ds and R.
            ' Example: dBR 40 and ds 10 give R = 20, with bend offsets 30 and 20.
            R = dBR / 2
            Dim alfaRad As Double = alfa / 180 * Math.PI
            Dim betaRad As Double = beta / 180 * Math.PI

            ' Reset so a shift from an earlier build never carries into this one.
            dxAlfa = 0
            bar.NewPoint(0, 0)
            bar.NewPointDelta(l1, 0)
            ' pt2 is the point the first CreateCurve offset reaches when alfa is 0, namely (l1,
            ' R+ds). The two start points and the reference (0, ds/2) go through
            ' Geo.DrivePoint_DEG about it with -alfa, and the reference's resulting X becomes
            ' dxAlfa.
            If alfa <> 0 Then
                pt2 = New vp_Point(l1, R + ds)
                Geo.DrivePoint_DEG(bar.Point(0), pt2, -alfa)
                Geo.DrivePoint_DEG(bar.Point(1), pt2, -alfa)
                Dim pt As New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(pt, pt2, -alfa)
                dxAlfa = pt.X
            End If

            ' Ceiling applies before the division, and storing into an Integer rounds the
            ' quotient. Example: alfa+beta = 100 gives 11.1, so k = 11; 104 gives 11.6, so k = 12.
            ' This k is reused for every curve in the outline.
            k = Math.Ceiling(alfa + beta) / 9
            l = (R + ds) * Math.Sin(alfaRad)
            m = (R + ds) * Math.Cos(alfaRad)
            bar.CreateCurve(l, m, alfa + beta, k)

            ' Straight rise left after both bends take their share of the height. Example: height
            ' 300, dBR 40, ds 10, beta 90 gives 300 - 50*1 - 10 = 240.
            n = height - (dBR + ds) * (1 - Math.Cos(betaRad)) - ds

            ' Math.Tan at 90 degrees gives a huge finite number rather than infinity, so the
            ' vertical cases are set to an exact 0 run. Otherwise the run is n/tan(beta): for beta
            ' 60 and n 240, that is about 138.6.
            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(n / Math.Tan(betaRad), n)
            Else
                bar.NewPointDelta(0, n)
            End If

            l = R * Math.Sin(betaRad)
            m = R * Math.Cos(betaRad)
            bar.CreateCurve(l, -m, -alfa - beta, k)
            bar.NewPointDelta(l2 * Math.Cos(alfaRad), l2 * Math.Sin(-alfaRad))
            ' Step of length ds perpendicular to the l2 leg, whose direction is (cos alfa, -sin
            ' alfa). With alfa 0 it is (0, ds), and with alfa 30 it is about (0.5ds, 0.87ds).
            bar.NewPointDelta(ds * Math.Cos(Math.PI / 2 - alfaRad), ds * Math.Sin(Math.PI / 2 - alfaRad))
            ' Angle pi-alfa is the exact reverse of the outgoing l2 direction, so the end of the
            ' bar is a closed rectangle ds wide.
            bar.NewPointDelta(l2 * Math.Cos(Math.PI - alfaRad), l2 * Math.Sin(Math.PI - alfaRad))
            l = (R + ds) * Math.Cos(3 * Math.PI / 2 - alfaRad)
            m = (R + ds) * Math.Sin(3 * Math.PI / 2 - alfaRad)
            bar.CreateCurve(l, m, alfa + beta, k)

            ' Descends by exactly the rise computed above, so the return face spans the same
            ' height.
            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(-n / Math.Tan(betaRad), -n)
            Else
                bar.NewPointDelta(0, -n)
            End If
            l = (R) * Math.Cos(Math.PI / 2 + betaRad)
            m = (R) * Math.Sin(Math.PI / 2 + betaRad)
            bar.CreateCurve(l, m, -alfa - beta, k)

            bar.NewPointDelta(l1 * Math.Cos(Math.PI - alfaRad), l1 * Math.Sin(Math.PI - alfaRad))

            ' Shifts the whole outline back by the offset recorded when the start leg was tilted.
            If alfa <> 0 Then
                'move Alfa
                bar.Move(-dxAlfa, 0)
            End If

        End Sub

        ''' <summary>
        ''' Same walk as the single-angle overload, except that the second bend and the end leg use
        ''' alfa2 on both faces.
        ''' </summary>
        Protected Overridable Sub CreatePolygon(ByVal ds As Double,
                                 ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                                 ByVal dBR As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double)
            Dim R As Double, l As Double, m As Double, n As Double
            Dim k As Integer
            Dim pt2 As vp_Point

            R = dBR / 2
            Dim alfaRad1 As Double = alfa1 / 180 * Math.PI
            Dim alfaRad2 As Double = alfa2 / 180 * Math.PI
            Dim betaRad As Double = beta / 180 * Math.PI
            dxAlfa = 0
            bar.NewPoint(0, 0)
            bar.NewPointDelta(l1, 0)
            If alfa1 <> 0 Then
                pt2 = New vp_Point(l1, R + ds)
                Geo.DrivePoint_DEG(bar.Point(0), pt2, -alfa1)
                Geo.DrivePoint_DEG(bar.Point(1), pt2, -alfa1)
                Dim pt As New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(pt, pt2, -alfa1)
                dxAlfa = pt.X
            End If

            ' k comes from alfa1+beta only, so the alfa2 bends get the same segment count even
            ' when they sweep a different angle.
            k = Math.Ceiling(alfa1 + beta) / 9
            l = (R + ds) * Math.Sin(alfaRad1)
            m = (R + ds) * Math.Cos(alfaRad1)
            bar.CreateCurve(l, m, alfa1 + beta, k)

            n = height - (dBR + ds) * (1 - Math.Cos(betaRad)) - ds

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(n / Math.Tan(betaRad), n)
            Else
                bar.NewPointDelta(0, n)
            End If

            l = R * Math.Sin(betaRad)
            m = R * Math.Cos(betaRad)
            bar.CreateCurve(l, -m, -alfa2 - beta, k)
            bar.NewPointDelta(l2 * Math.Cos(alfaRad2), l2 * Math.Sin(-alfaRad2))
            bar.NewPointDelta(ds * Math.Cos(Math.PI / 2 - alfaRad2), ds * Math.Sin(Math.PI / 2 - alfaRad2))
            bar.NewPointDelta(l2 * Math.Cos(Math.PI - alfaRad2), l2 * Math.Sin(Math.PI - alfaRad2))
            l = (R + ds) * Math.Cos(3 * Math.PI / 2 - alfaRad2)
            m = (R + ds) * Math.Sin(3 * Math.PI / 2 - alfaRad2)
            bar.CreateCurve(l, m, alfa2 + beta, k)

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(-n / Math.Tan(betaRad), -n)
            Else
                bar.NewPointDelta(0, -n)
            End If

            l = (R) * Math.Cos(Math.PI / 2 + betaRad)
            m = (R) * Math.Sin(Math.PI / 2 + betaRad)
            bar.CreateCurve(l, m, -alfa1 - beta, k)

            bar.NewPointDelta(l1 * Math.Cos(Math.PI - alfaRad1), l1 * Math.Sin(Math.PI - alfaRad1))

            If alfa1 <> 0 Then
                'move Alfa
                bar.Move(-dxAlfa, 0)
            End If

        End Sub

        ''' <summary>
        ''' Replaces the plain end leg with a hook. The leg is shortened by R, then comes a -wAlpha
        ''' bend, a run of dBR - l3, a -wBeta bend, a ds step in the wBeta direction, and the
        ''' mirrored pieces back. The whole outline is finally lifted by ds before the alfa
        ''' correction.
        ''' </summary>
        Protected Overridable Sub CreatePolygon(ByVal ds As Double,
                                 ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                                 ByVal dBR As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double,
                                 ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double)
            Dim R As Double, l As Double, m As Double, n As Double
            Dim k As Integer
            Dim pt2 As vp_Point
            Dim pt As vp_Point

            R = dBR / 2
            Dim alfaRad1 As Double = alfa1 / 180 * Math.PI
            Dim alfaRad2 As Double = alfa2 / 180 * Math.PI
            Dim betaRad As Double = beta / 180 * Math.PI
            Dim wAlphaDeg As Double = wAlpha / 180
            Dim wBetaRad As Double = wBeta / 180 * Math.PI

            dxAlfa = 0
            bar.NewPoint(0, 0)
            bar.NewPointDelta(l1, 0)
            If alfa1 <> 0 Then
                pt2 = New vp_Point(l1, R + ds)
                Geo.DrivePoint_DEG(bar.Point(0), pt2, -alfa1)
                Geo.DrivePoint_DEG(bar.Point(1), pt2, -alfa1)
                pt = New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(pt, pt2, -alfa1)
                dxAlfa = pt.X

            End If

            k = Math.Ceiling(alfa1 + beta) / 9
            l = (R + ds) * Math.Sin(alfaRad1)
            m = (R + ds) * Math.Cos(alfaRad1)
            bar.CreateCurve(l, m, alfa1 + beta, k)

            n = height - (dBR + ds) * (1 - Math.Cos(betaRad)) - ds

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(n / Math.Tan(betaRad), n)
            Else
                bar.NewPointDelta(0, n)
            End If

            l = R * Math.Sin(betaRad)
            m = R * Math.Cos(betaRad)
            bar.CreateCurve(l, -m, -alfa2 - beta, k)

            ' The end leg is shortened by R so the hook bend starts inside the l2 length.
            l = (l2 - R) * Math.Cos(alfaRad2)
            m = (l2 - R) * Math.Sin(-alfaRad2)
            bar.NewPointDelta(l, m)
            ' Takes the last point, drops it by R+ds, and passes that with alfa2 to
            ' Geo.DrivePoint_DEG about the last point. The difference, with x negated, becomes the
            ' offset of the wAlpha curve.
            l = bar.Point(bar.Count - 1).X
            m = bar.Point(bar.Count - 1).Y
            pt = New vp_Point(l, m - R - ds)
            Geo.DrivePoint_DEG(pt, New vp_Point(l, m), alfa2)
            l = pt.X - bar.Point(bar.Count - 1).X
            m = pt.Y - bar.Point(bar.Count - 1).Y
            bar.CreateCurve(-l, m, -wAlpha, k)

            ' Negative whenever l3 exceeds dBR. Example: dBR 40 and l3 100 give -60, a run 60
            ' units to the left.
            bar.NewPointDelta(dBR - l3, 0)

            bar.CreateCurve(0, R + ds, -wBeta, k)
            ' ds step in the direction set by wBeta: for wBeta 90, cos 0 and sin 0 give (ds, 0).
            bar.NewPointDelta(ds * Math.Cos(Math.PI / 2 - wBetaRad), ds * Math.Sin(Math.PI / 2 - wBetaRad))
            bar.CreateCurve(R, 0, wBeta, k)

            ' Runs back by the same amount as the earlier straight, so both faces of the hook have
            ' equal length.
            bar.NewPointDelta(l3 - dBR, 0)
            bar.CreateCurve(0, R, wAlpha, k)

            l = (l2 - R) * Math.Cos(Math.PI - alfaRad2)
            m = (l2 - R) * Math.Sin(Math.PI - alfaRad2)
            bar.NewPointDelta(l, m)

            ' The return bend here uses R-ds, and the final one below uses R+2ds, unlike the R+ds
            ' and R of the single-angle overload.
            l = (R - ds) * Math.Cos(3 * Math.PI / 2 - alfaRad2)
            m = (R - ds) * Math.Sin(3 * Math.PI / 2 - alfaRad2)
            bar.CreateCurve(l, m, alfa2 + beta, k)


            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(-n / Math.Tan(betaRad), -n)
            Else
                bar.NewPointDelta(0, -n)
            End If
            l = (R + ds * 2) * Math.Cos(Math.PI / 2 + betaRad)
            m = (R + ds * 2) * Math.Sin(Math.PI / 2 + betaRad)
            bar.CreateCurve(l, m, -alfa1 - beta, k)

            bar.NewPointDelta(l1 * Math.Cos(Math.PI - alfaRad1), l1 * Math.Sin(Math.PI - alfaRad1))
            ' Lifts every point by ds; the eight- and nine-value overloads do not do this.
            bar.Move(0, ds)

            If alfa1 <> 0 Then
                'move Alfa
                bar.Move(-dxAlfa, 0)
            End If

        End Sub

        ''' <summary>
        ''' End form is a 180-degree hook. The end leg is lengthened to l2 - R + 3ds, followed by a
        ''' half turn, a tail of endLength, a ds step, and the inner half turn back.
        ''' </summary>
        Protected Overridable Sub CreatePolygon(ByVal ds As Double,
                        ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                        ByVal dBR As Double, ByVal alfa As Double, ByVal beta As Double, ByVal endLength As Double, arcDiameter As Double)
            Dim R As Double, l As Double, m As Double, n As Double
            Dim k As Integer
            Dim pt2 As vp_Point
            Dim w As Integer

            R = dBR / 2
            Dim alfaRad As Double = alfa / 180 * Math.PI
            Dim betaRad As Double = beta / 180 * Math.PI
            dxAlfa = 0
            bar.NewPoint(0, 0)
            bar.NewPointDelta(l1, 0)
            If alfa <> 0 Then
                pt2 = New vp_Point(l1, R + ds)
                Geo.DrivePoint_DEG(bar.Point(0), pt2, -alfa)
                Geo.DrivePoint_DEG(bar.Point(1), pt2, -alfa)
                Dim pt As New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(pt, pt2, -alfa)
                dxAlfa = pt.X
            End If

            k = Math.Ceiling(alfa + beta) / 9
            ' Always 20: Ceiling(180) is 180, and 180/9 = 20 segments for each half turn.
            w = Math.Ceiling(180) / 9
            l = (R + ds) * Math.Sin(alfaRad)
            m = (R + ds) * Math.Cos(alfaRad)
            bar.CreateCurve(l, m, alfa + beta, k)

            n = height - (dBR + ds) * (1 - Math.Cos(betaRad)) - ds

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(n / Math.Tan(betaRad), n)
            Else
                bar.NewPointDelta(0, n)
            End If

            l = R * Math.Sin(betaRad)
            m = R * Math.Cos(betaRad)
            bar.CreateCurve(l, -m, -alfa - beta, k)
            l = (l2 - R + 3 * ds) * Math.Cos(alfaRad)
            m = (l2 - R + 3 * ds) * Math.Sin(-alfaRad)
            bar.NewPointDelta(l, m)
            l = bar.Point(bar.Count - 1).X
            m = bar.Point(bar.Count - 1).Y

            ' The outer half turn takes half of arcDiameter as its offset and the inner one
            ' (arcDiameter - 2ds)/2, keeping the faces ds apart. Example: arcDiameter 100 and ds
            ' 10 give 50 and 40.
            bar.CreateCurve(0, -arcDiameter / 2, -180, w)
            ' Tail out by endLength, across by ds, and back, which closes the hook tip.
            bar.NewPointDelta(-endLength, 0)
            bar.NewPointDelta(0, ds)
            bar.NewPointDelta(endLength, 0)
            bar.CreateCurve(0, (arcDiameter - 2 * ds) / 2, 180, w)

            l = (l2 - R + 3 * ds) * Math.Cos(Math.PI - alfaRad)
            m = (l2 - R + 3 * ds) * Math.Sin(Math.PI - alfaRad)
            bar.NewPointDelta(l, m)
            l = (R - ds) * Math.Cos(3 * Math.PI / 2 - alfaRad)
            m = (R - ds) * Math.Sin(3 * Math.PI / 2 - alfaRad)
            bar.CreateCurve(l, m, alfa + beta, k)

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(-n / Math.Tan(betaRad), -n)
            Else
                bar.NewPointDelta(0, -n)
            End If
            l = (R + ds * 2) * Math.Cos(Math.PI / 2 + betaRad)
            m = (R + ds * 2) * Math.Sin(Math.PI / 2 + betaRad)
            bar.CreateCurve(l, m, -alfa - beta, k)

            bar.NewPointDelta(l1 * Math.Cos(Math.PI - alfaRad), l1 * Math.Sin(Math.PI - alfaRad))
            bar.Move(0, ds)

            If alfa <> 0 Then
                'move Alfa
                bar.Move(-dxAlfa, 0)
            End If


        End Sub


        ''' <summary>
        ''' End form of two 90-degree bends joined by a drop of lh and followed by a tail l3. Here
        ''' wAlpha and wBeta are halved into bend offsets, and each inner bend is ds smaller than
        ''' its outer bend.
        ''' </summary>
        Protected Overridable Sub CreatePolygon(ByVal ds As Double,
                                 ByVal l1 As Double, ByVal lm As Double, ByVal l2 As Double, ByVal height As Double,
                                 ByVal dBR As Double, ByVal alfa1 As Double, ByVal alfa2 As Double, ByVal beta As Double,
                                 ByVal l3 As Double, ByVal wAlpha As Double, ByVal wBeta As Double, ByVal lh As Double)
            Dim hookOffset As Double
            Dim R As Double, l As Double, m As Double, n As Double
            Dim k As Integer
            Dim pt2 As vp_Point
            Dim pt As vp_Point
            Dim w As Integer

            R = dBR / 2
            Dim alfaRad1 As Double = alfa1 / 180 * Math.PI
            Dim alfaRad2 As Double = alfa2 / 180 * Math.PI
            Dim betaRad As Double = beta / 180 * Math.PI
            Dim wAlphaDeg As Double = wAlpha / 180
            Dim wBetaDeg As Double = wBeta / 180
            ' Fixed segment count of 20 for the hook bends, independent of k.
            w = Math.Ceiling(180) / 9

            dxAlfa = 0
            bar.NewPoint(0, 0)
            bar.NewPointDelta(l1, 0)
            If alfa1 <> 0 Then
                pt2 = New vp_Point(l1, R + ds)
                Geo.DrivePoint_DEG(bar.Point(0), pt2, -alfa1)
                Geo.DrivePoint_DEG(bar.Point(1), pt2, -alfa1)
                pt = New vp_Point(0, ds / 2)
                Geo.DrivePoint_DEG(pt, pt2, -alfa1)
                dxAlfa = pt.X

            End If

            k = Math.Ceiling(alfa1 + beta) / 9
            l = (R + ds) * Math.Sin(alfaRad1)
            m = (R + ds) * Math.Cos(alfaRad1)
            bar.CreateCurve(l, m, alfa1 + beta, k)

            n = height - (dBR + ds) * (1 - Math.Cos(betaRad)) - ds

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(n / Math.Tan(betaRad), n)
            Else
                bar.NewPointDelta(0, n)
            End If

            l = R * Math.Sin(betaRad)
            m = R * Math.Cos(betaRad)
            bar.CreateCurve(l, -m, -alfa2 - beta, k)

            ' l and m keep this outgoing leg until the return trip reuses them, so they must not
            ' be reassigned in between.
            l = (l2 - R) * Math.Cos(alfaRad2)
            m = (l2 - R) * Math.Sin(-alfaRad2)

            bar.NewPointDelta(l, m)

            ' Outer hook: a quarter bend at half wAlpha, the drop lh, and a quarter bend at half
            ' wBeta, then the tail l3 and the ds step that closes it.
            bar.CreateCurve(0, -wAlpha / 2, -90, w)
            bar.NewPointDelta(0, -lh)
            bar.CreateCurve(-wBeta / 2, 0, -90, w)
            bar.NewPointDelta(-l3, 0)
            bar.NewPointDelta(0, ds)
            bar.NewPointDelta(l3, 0)
            ' Inner quarter bends use half the diameter minus ds, keeping the faces ds apart; for
            ' wBeta 60 and ds 10, that is 20.
            bar.CreateCurve(0, wBeta / 2 - ds, 90, w)
            bar.NewPointDelta(0, lh)
            bar.CreateCurve(-(wAlpha / 2 - ds), 0, 90, w)
            ' Negated copy of the outgoing end leg, which brings the inner face back to the second
            ' bend.
            bar.NewPointDelta(-l, -m)

            l = (R - ds) * Math.Cos(3 * Math.PI / 2 - alfaRad2)
            m = (R - ds) * Math.Sin(3 * Math.PI / 2 - alfaRad2)
            bar.CreateCurve(l, m, alfa2 + beta, k)

            If Not beta = 90 And Not beta = 270 Then
                bar.NewPointDelta(-n / Math.Tan(betaRad), -n)
            Else
                bar.NewPointDelta(0, -n)
            End If
            l = (R + ds * 2) * Math.Cos(Math.PI / 2 + betaRad)
            m = (R + ds * 2) * Math.Sin(Math.PI / 2 + betaRad)
            bar.CreateCurve(l, m, -alfa1 - beta, k)

            bar.NewPointDelta(l1 * Math.Cos(Math.PI - alfaRad1), l1 * Math.Sin(Math.PI - alfaRad1))
            bar.Move(0, ds)

            If alfa1 <> 0 Then
                'move Alfa
                bar.Move(-dxAlfa, 0)
            End If

        End Sub
        ''' <summary>
        ''' Fills one quad of the bar in drawing coordinates. The gradient starts at the midpoint of
        ''' the p1-p2 edge and ends halfway to the midpoint of the p3-p4 edge, which is the bar's
        ''' middle. With TileFlipX the colour then runs back, so edges at y 0 and 10 get Color1
        ''' there and Color2 at y 5.
        ''' </summary>
        Private Sub DrawBrush(ByVal g As Graphics, ByVal p1 As SellaVia.ViewGraphic.vp_Point, ByVal p2 As SellaVia.ViewGraphic.vp_Point, ByVal p3 As SellaVia.ViewGraphic.vp_Point, ByVal p4 As SellaVia.ViewGraphic.vp_Point,
                        ByVal Color1 As System.Drawing.Color, ByVal Color2 As System.Drawing.Color)

            'This method takes 4 points, a start color, an end color

            Dim points(3) As PointF 'Array to hold the 4 points

            ' Each vp_Point is passed through Viewport.TransformPoint before its XDraw and YDraw
            ' are read, so the quad matches the on-screen outline rather than model units.
            Viewport.TransformPoint(p1)
            points(0) = New PointF(p1.XDraw, p1.YDraw)
            Viewport.TransformPoint(p2)
            points(1) = New PointF(p2.XDraw, p2.YDraw)
            Viewport.TransformPoint(p3)
            points(2) = New PointF(p3.XDraw, p3.YDraw)
            Viewport.TransformPoint(p4)
            points(3) = New PointF(p4.XDraw, p4.YDraw)


            'Find the midpoint from the first point and the second point
            Dim midPoint1 As PointF = MidPoint(points(0), points(1))


            'Find the midpoint between the previous midpoint and the midpoint of the other two points
            'This sets the gradient between the colors to a nice transition...this is a key factor
            'that will determine how good your rounded button will look!
            Dim midPoint2 As PointF = MidPoint(midPoint1, MidPoint(points(2), points(3)))

            'Set up a linear gradient brush
            Dim linearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(midPoint1, midPoint2, Color1, Color2)

            'Set the wrap mode so the gradient doesn't wrap inside the polygon area
            linearBrush.WrapMode = WrapMode.TileFlipX

            'This line does the actual drawing of the polygon with the brush that was passed into the method
            'You could add smoothing to make your rounded rectangle even better, but that's up to you
            g.FillPolygon(linearBrush, points)
            ' A new brush is made for every quad, so releasing it here keeps GDI+ resources from
            ' piling up over a long bar.
            linearBrush.Dispose()

        End Sub

        Private Function MidPoint(ByVal p1 As System.Drawing.PointF, ByVal p2 As System.Drawing.PointF) As System.Drawing.PointF

            'This function takes two points and calculates the middle point between the two
            Return New System.Drawing.PointF(((p1.X + p2.X) / 2), ((p1.Y + p2.Y) / 2))

        End Function

        ''' <summary>
        ''' b walks forward from one end and t walks back from the other, pairing opposite points on
        ''' the two faces. Example: Count 10 with b 0 and t 9 gives i from 0 to 3, the quads
        ''' (0,1,8,9), (1,2,7,8), (2,3,6,7) and (3,4,5,6).
        ''' </summary>
        Protected Sub DrawRoundBrush(ByVal g As Graphics, ByVal b As Integer, ByVal t As Integer, ByVal startColor As Color, ByVal endColor As Color)
            'draw bar with a brush
            For i As Integer = 0 To (bar.Count / 2) - 2
                ' Ordering the points b, b+1, t-1, t goes around the quad, so its edges do not
                ' cross.
                DrawBrush(g, bar.Point(b), bar.Point(b + 1), bar.Point(t - 1), bar.Point(t), startColor, endColor)
                b += 1
                t -= 1
            Next

        End Sub

        ''' <summary>
        ''' Same pairing as the overload above, but for any polygon, with the loop length taken from
        ''' graphic.Count.
        ''' </summary>
        Protected Sub DrawRoundBrush(ByVal g As Graphics, ByVal graphic As vp_Polygon, ByVal b As Integer, ByVal t As Integer, ByVal startColor As Color, ByVal endColor As Color)
            'draw bar with a brush
            For i As Integer = 0 To (graphic.Count / 2) - 2
                DrawBrush(g, graphic.Point(b), graphic.Point(b + 1), graphic.Point(t - 1), graphic.Point(t), startColor, endColor)
                b += 1
                t -= 1
            Next

        End Sub

        ''' <summary>
        ''' Shading comes first so that what the base Draw paints lands on top of the gradients.
        ''' </summary>
        Public Overrides Sub Draw(ByRef objG As System.Drawing.Graphics)

            If _3DEffect Then
                FillBrush(objG)
            End If


            MyBase.Draw(objG)
        End Sub

        ''' <summary>
        ''' Starting at the first and last points pairs the whole outline, giving gray edges and a
        ''' light gray middle along the bar.
        ''' </summary>
        Protected Overridable Overloads Sub FillBrush(ByVal objG As Drawing.Graphics)
            'draw bar with a brush

            DrawRoundBrush(objG, 0, bar.Count - 1, Color.Gray, Color.LightGray)


        End Sub

        ''' <summary>
        ''' Appends one curve of wAlpha degrees to bar, with offset (0, -dBR) and a count of
        ''' wAlpha/9 (135 gives 15), so bar must already exist.
        ''' </summary>
        Protected Overridable Sub CreatePolygonLink(ByVal dBR As Double, ByVal l3 As Double,
                                                    ByVal wAlpha As Double, ByVal wBeta As Double)
            Dim wBetaRad As Double = wBeta / 180 * Math.PI

            bar.CreateCurve(0, -dBR, wAlpha, Math.Ceiling(wAlpha) / 9)

        End Sub

    End Class

End Namespace
