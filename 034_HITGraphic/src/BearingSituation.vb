' Draws a cut through a slab edge resting on a wall, with the HIT element between them, the
' bearing symbol and three dimension lines, for a position whose geometry is a Case2SlabGeometrie.
' For any other geometry nothing is drawn, and Modify does nothing. Init reads the geometry,
' bearing and hHitGeometry components from the position and rebuilds every shape through
' createNewGraphic, which also binds shape colours to the colour proxy. Later changes go through
' Modify, which redraws only when the property name contains "Geometrie", so the two property
' setters and createNewGraphic pass names containing that word.
Imports SellaVia.ViewGraphic
Imports SellaVia.Measurement
Imports FentaVan.Extensions
Imports Hardcodet.Util.Dependencies
Imports HIT.Project
Public Class BearingSituation
    Inherits vp_PartPicture
    Implements IHITGraphic


#Region "Geometrie"

    ''' <summary>
    ''' Set by Init; until then geoData is Nothing, so Modify and the property setters draw nothing.
    ''' </summary>
    Dim pos As HitPosition = Nothing
    Dim geoData As IGeoData
    Dim hHit As hHitGeometry
    Dim bearing As HitBearingBase

    ''' <summary>
    ''' Horizontal offset added to the slab width B when Modify positions the picture;
    ''' createNewGraphic sets 2 for geometry case Case3 and 1.5 otherwise, with yMove 0 in both.
    ''' </summary>
    Dim xMove As Double = 1.5
    Dim yMove As Double = 1.5

    Dim slab As vp_Polygon
    Dim wall As vp_Polygon
    Dim displayBearing As CutSupport
    ''' <summary>
    ''' The two line bearings are used for RoundPillar support, while displayBearing holds the
    ''' CutSupport symbol; each init routine removes the set it does not use.
    ''' </summary>
    Dim displayBearing0 As LineBearing
    Dim displayBearing1 As LineBearing
    Dim prop As String
    Dim supportType As SupportType

    Dim dimLineL As vp_Dimensional_Line
    Dim dimLineHit As vp_Dimensional_Line
    Dim dimLineT As vp_Dimensional_Line

    Dim hitDummy As vp_Polygon

    ''' <summary>
    ''' Drawing sizes in the picture's metre coordinates: the slab is 1 wide and 0.18 high, the wall
    ''' 1.2 wide, and the HIT element 0.08 wide, which is also the gap between slab and wall.
    ''' </summary>
    Const slabWidth As Double = 1
    Const slabHeight As Double = 0.18
    Const wallWidth As Double = 1.2
    Const elementWidth As Double = 0.08

    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' One-way colour bindings from the colour proxy to the current shapes; they are disposed and
    ''' cleared on each rebuild, so replaced shapes are no longer updated.
    ''' </summary>
    Private ReadOnly m_bindings As New List(Of LambdaBinding)

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Neues Konstruktor von Lager
    ''' </summary>
    ''' <param name="serviceContainer">Service Conatiner</param>
    ''' <param name="_Viewport">viewport</param>
    ''' <param name="supportType">beario type</param>
    ''' <param name="prop">prop x oder y</param>
    Sub New(ByVal serviceContainer As IServiceProvider, ByVal _Viewport As vp_Viewport, ByVal supportType As SupportType, ByVal prop As String)
        MyBase.New(_Viewport)
        ' ThrowIfNull rejects a missing container here, so later service lookups need no null
        ' check on it.
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        Me.prop = prop
        Me.supportType = supportType
    End Sub
#End Region

    Public Property BearingSupportType As SupportType
        Get
            Return supportType
        End Get

        Set(value As SupportType)
            ' Redraws only on an actual change; the name passed contains "Geometrie", which is
            ' what Modify tests for.
            If Not value = supportType Then
                supportType = value
                Modify("GeometrieSupport")
            End If
        End Set
    End Property

    Public Property Proper As String
        Get
            Return prop
        End Get

        Set(value As String)
            If Not prop = value Then
                prop = value
                Modify("GeometrieSupport")
            End If
        End Set
    End Property

    Public Sub Init(position As HitPosition) Implements IHITGraphic.Init

        ' Clear empties the picture before the shapes are built again, so repeated Init calls do
        ' not stack graphics.
        Me.Clear()

        pos = position

        ' The components are looked up by type; geoData decides everything below, because each
        ' drawing routine checks for Case2SlabGeometrie.
        geoData = pos.Geometry.GetComponent(Of CaseSlabGeomerie)
        bearing = pos.Bearing.GetComponent(Of HitBearingBase)
        hHit = pos.Geometry.GetComponent(Of hHitGeometry)
        createNewGraphic()

    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    ''' <summary>
    ''' Erstellen des Graphics
    ''' </summary>
    Private Sub createNewGraphic()
        ' The colour proxy may be absent; then the shapes keep their default colours and no
        ' bindings are made.
        Dim pColor = ServiceContainerExtensions.GetService(Of ColorProxyController)(m_serviceContainer)

        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        If TypeOf geoData Is Case2SlabGeometrie Then

            slab = New vp_Polygon(Viewport)
            slab.CreatePoints(8)
            Add(slab)
            If pColor IsNot Nothing Then
                slab.FillColor = pColor.SlabColor
                ' Sets the colour now and keeps it in step with later changes of SlabColor.
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() pColor.SlabColor, Function() slab.FillColor))
            End If

            wall = New vp_Polygon(Viewport)
            wall.CreatePoints(4)
            Add(wall)
            If pColor IsNot Nothing Then
                wall.FillColor = pColor.InteriorSlabColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() pColor.InteriorSlabColor, Function() wall.FillColor))
            End If

            dimLineL = New vp_Dimensional_Line(Viewport)
            If pColor IsNot Nothing Then
                dimLineL.LineColor = pColor.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() pColor.DimensionLineColor, Function() dimLineL.LineColor))
            End If
            Add(dimLineL)
            dimLineL.RightOpen = True
            dimLineL.LeftOpen = True

            dimLineHit = New vp_Dimensional_Line(Viewport)
            If pColor IsNot Nothing Then
                dimLineHit.LineColor = pColor.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() pColor.DimensionLineColor, Function() dimLineHit.LineColor))
            End If
            Add(dimLineHit)

            dimLineT = New vp_Dimensional_Line(Viewport)
            If pColor IsNot Nothing Then
                dimLineT.LineColor = pColor.DimensionLineColor
                m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() pColor.DimensionLineColor, Function() dimLineT.LineColor))
            End If
            Add(dimLineT)
            dimLineL.TextPortrayal = vp_DimensionalObject.eTextPortrayal.eSlash


            ' Placeholder support symbol; initBearing replaces or removes it according to the
            ' support type.
            displayBearing = New CutSupport(Viewport)
            Add(displayBearing)
            initSlab()
            initWall()
            initBearing()

            If pos.Geometry.GeometryCase.Equals("Case3") Then
                xMove = 2
                yMove = 0
            Else
                xMove = 1.5
                yMove = 0
            End If
            ' Modify repeats the slab, wall and bearing set-up and adds the HIT element, so it
            ' must follow the shape creation above.
            SetBounds()
            ModifySupport()
            Modify("Init Geometrie")
        End If

    End Sub

    ''' <summary>
    ''' Taking each delta from the previous point, the outline runs (0,0), (1,0), (1,0.18),
    ''' (0,0.18), then down the left edge through (0,0.135), (-0.1,0.1125), (0.1,0.0675) and
    ''' (0,0.045), a zigzag break line, before closing at the origin.
    ''' </summary>
    Private Sub initSlab()

        If TypeOf geoData Is Case2SlabGeometrie = True Then

            Dim geometry As Case2SlabGeometrie = geoData

            slab.SetPoint(0, 0, 0)
            slab.SetPointDelta(1, slabWidth, 0)
            slab.SetPointDelta(2, 0, slabHeight)
            slab.SetPointDelta(3, -slabWidth, 0)

            slab.SetPointDelta(4, 0, -0.045)
            slab.SetPointDelta(5, -0.1, -0.0225)
            slab.SetPointDelta(6, 0.2, -0.045)
            slab.SetPointDelta(7, -0.1, -0.0225)
        End If
    End Sub

    Private Sub initWall()
        If TypeOf geoData Is Case2SlabGeometrie = True Then

            Dim geometry As Case2SlabGeometrie = geoData

            wall.SetPoint(0, 0, 0)
            wall.SetPointDelta(1, wallWidth, 0)
            wall.SetPointDelta(2, 0, slabHeight)
            wall.SetPointDelta(3, -wallWidth, 0)

            ' The wall starts at x 1.08, the slab width 1 plus the element width 0.08, which
            ' leaves room for the HIT element.
            wall.MoveTo(1.08, 0)
        End If
    End Sub

    Private Sub initBearing()
        If TypeOf geoData Is Case2SlabGeometrie Then
            ' RoundPillar is drawn with line bearings via initFixBearing, and CutSupport with the
            ' cut symbol via initPillar; any other support type leaves the current symbols as they
            ' are.
            Select Case supportType
                Case Project.SupportType.RoundPillar
                    initFixBearing()
                Case Project.SupportType.CutSupport
                    initPillar()
            End Select

        End If
    End Sub

    Private Sub initPillar()
        ' Removes the line bearings and replaces the cut symbol with a fresh one initialised from
        ' the position, placed 0.04 (half the element width) right of and 0.05 below the slab's
        ' lower right corner.
        Me.Collection.Remove(displayBearing0)
        Me.Collection.Remove(displayBearing1)
        displayBearing0 = Nothing
        displayBearing1 = Nothing

        Me.Collection.Remove(displayBearing)

        displayBearing = New CutSupport(Viewport)
        Add(displayBearing)
        displayBearing.Init(pos)
        displayBearing.MoveTo(slab.Point(1).X + 0.04, slab.Point(1).Y - 0.05)
    End Sub

    Private Sub initFixBearing()
        Me.Collection.Remove(displayBearing)
        displayBearing = Nothing

        Me.Collection.Remove(displayBearing0)
        Me.Collection.Remove(displayBearing1)
        displayBearing0 = New LineBearing(Viewport)
        displayBearing1 = New LineBearing(Viewport)

        Add(displayBearing0)
        Add(displayBearing1)

        With DirectCast(geoData, Case2SlabGeometrie)
            Dim referenz As Double = 0

            ' Chooses tx for B or X and ty for L or Y, in either case; any other prop leaves the
            ' reference at 0, so the bearings sit on the wall's left edge.
            Select Case prop
                Case "B", "b", "X", "x"
                    referenz = .tx(Linear.m)
                Case "L", "l", "Y", "y"
                    referenz = .ty(Linear.m)
            End Select

            ' The lower bearing hangs 0.25 down from the wall's bottom edge without a support
            ' mark; the upper one starts 0.25 above the wall's top and ends there with a fixed
            ' support mark. Example: tx of 0.2 m puts both at x 1.08 + 0.2 = 1.28.
            displayBearing0.SetValue(wall.Point(0).X + referenz, wall.Point(0).Y,
                                                   wall.Point(0).X + referenz, wall.Point(0).Y - 0.25, 0.1, vp_Support_Point.eTopSupport.eNone)

            displayBearing1.SetValue(wall.Point(0).X + referenz, wall.Point(2).Y + 0.25,
                                                   wall.Point(0).X + referenz, wall.Point(2).Y, 0.1, vp_Support_Point.eButtomSupport.eFix)
        End With
    End Sub

    ''' <summary>
    ''' Für diese View relavante Änderungen im Datenmodel
    ''' </summary>
    ''' <param name="changedProperty">zu ändernde Eigenschaft</param>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        If TypeOf geoData Is Case2SlabGeometrie Then

            ' String.Contains is case-sensitive. Slab and wall come first because the bearings,
            ' HIT element and dimension lines read their points; the final MoveTo after SetBounds
            ' places the picture at slab width B in metres plus xMove.
            If changedProperty.Contains("Geometrie") = True Then
                initSlab()
                initWall()
                initBearing()
                setHitElement()
                ModifySupport()

                SetBounds()
                MoveTo(DirectCast(geoData, Case2SlabGeometrie).B(Linear.m) + xMove, yMove)
            End If

        End If
    End Sub

    Private Sub ModifySupport()
        If TypeOf geoData Is Case2SlabGeometrie Then
            With DirectCast(geoData, Case2SlabGeometrie)

                Dim a As Double = getGeoProperty(prop)

                ' All three dimension lines run 0.3 below the slab bottom.
                Dim y As Double = -0.3

                If TypeOf geoData Is Case5SlabGeometrie Then
                    Dim case5geo As Case5SlabGeometrie = geoData
                    If prop.Equals("L") Then
                        Dim kLy = case5geo.Lky(Linear.m)
                    Else
                        Dim kLx = case5geo.Lkx(Linear.m)
                    End If

                End If

                Dim referenz As Double = 0
                Dim referenzProp As String = String.Empty


                ' Only RoundPillar support has a reference distance; for other types referenz
                ' stays 0 and the label carries no name.
                If supportType = Project.SupportType.RoundPillar Then
                    Select Case prop
                        Case "B", "b", "X", "x"
                            referenz = .tx(Linear.m)
                            referenzProp = "tx"
                        Case "L", "l", "Y", "y"
                            referenz = .ty(Linear.m)
                            referenzProp = "ty"
                    End Select
                End If

                ' The HIT dimension spans the full element width 0.08 with round pillars, and half
                ' of it, 0.04, otherwise.
                Dim bearingOffWall As Double = elementWidth

                If Not supportType = Project.SupportType.RoundPillar Then
                    bearingOffWall = elementWidth / 2
                End If

                ' dimLineL spans the slab width labelled with prop; dimLineHit spans the element
                ' from the slab's right edge; dimLineT spans the reference distance from the
                ' wall's left edge, labelled for example "tx = ".
                dimLineL.SetValue(slab.Point(0).X, y, slab.Point(1).X, y, prop)
                dimLineHit.SetValue(slab.Point(1).X, y, slab.Point(1).X + bearingOffWall, y, "", vp_Dimensional_Line.DL_TextAlign.eCenter)
                dimLineT.SetValue(wall.Point(0).X, y, wall.Point(0).X + referenz, y, referenzProp + " = ", vp_Dimensional_Line.DL_TextAlign.eLeft)

            End With
        End If

    End Sub


    Private Sub setHitElement()

        ' Removes the previous HIT rectangle so repeated Modify calls keep a single one.
        Me.Remove(hitDummy)

        Dim pt As vp_Point = Nothing

        pt = New vp_Point(slab.Point(1).X, slab.Point(1).Y)

        hitDummy = New vp_Polygon(Viewport)
        hitDummy.CreatePoints(4)
        Add(hitDummy)

        ' Rectangle 0.08 wide at x 0, with its base at v and its height hHIT, both read in metres
        ' from hHitGeometry.
        hitDummy.SetPoint(0, 0, hHit.v(Linear.m))
        hitDummy.SetPointDelta(1, elementWidth, 0)
        hitDummy.SetPointDelta(2, 0, hHit.hHIT(Linear.m))
        hitDummy.SetPointDelta(3, -elementWidth, 0)

        ' MoveTo acts on the whole picture, sending it to the slab's lower right corner captured
        ' above; Modify moves it again after SetBounds.
        MoveTo(pt.X, pt.Y)

    End Sub
    ''' <summary>
    ''' holen den Wert von properties aus geoDate
    ''' </summary>
    ''' <param name="prop">der name der Property</param>
    ''' <returns>Wert der property</returns>
    Private Function getGeoProperty(ByVal prop As String) As Double
        ' Only B and L are read, by reflection: the getter of the property with that name is
        ' called with Linear.m. For any other prop or geometry the function ends without Return
        ' and yields 0.
        If TypeOf geoData Is Case2SlabGeometrie AndAlso prop IsNot Nothing Then
            If prop.ToUpper.Equals("B") OrElse prop.ToUpper.Equals("L") Then
                With DirectCast(geoData, Case2SlabGeometrie)
                    Dim propertyType = .GetType.GetProperty(prop)
                    Return CDbl(propertyType.GetGetMethod.Invoke(geoData, {Linear.m}))
                End With

            End If
        End If

    End Function
End Class
