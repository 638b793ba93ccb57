' Builds the drawing of a finite-element slab result out of nested vp_PartPicture layers: nodes
' with number labels, four-corner elements with number labels, support reactions, loads and a
' deformation picture. FEMSlabGraphic owns one instance of each layer, attaches them to itself in
' Init and passes unit visibility on to the deformation and reaction layers. Each node and element
' layer keeps its shapes and its labels in separate private sub-pictures. The labels start hidden
' and are reached through a Text property so they can be switched on. Reaction and load layers
' create their children on request. FELoadsGraphic.CollisionTest can afterwards push overlapping
' load labels apart on screen.
Imports SellaVia.ViewGraphic

Public Class FEMSlabGraphic
   Inherits vp_PartPicture
   Implements IMeasurementGraphic


   Private _Notes As New FENotesGraphic
   Private _FE As New FElementsGraphic
   Private _Reaction As New FEReactionGraphic
   Private _Loads As New FELoadsGraphic
   Private _Deformation As FEMSlabDeformation(Of SellaVia.Measurement.Linear)
   ''' <summary>
   ''' Only the deformation and reaction layers receive the flag, and the setter does nothing when
   ''' the value is unchanged, so setting the same value again causes no extra work in the children.
   ''' </summary>
   Public Property UnitVisible As Boolean Implements IMeasurementGraphic.UnitVisible
      Get
         Return _UnitVisible
      End Get
      Set
         If _UnitVisible <> Value Then
            _UnitVisible = Value
            _Deformation.UnitVisible = _UnitVisible
            _Reaction.UnitVisible = _UnitVisible
         End If
      End Set
   End Property
   Private _UnitVisible As Boolean

   Public ReadOnly Property Notes As FENotesGraphic
      Get
         Return _Notes
      End Get
   End Property

   Public ReadOnly Property FElements As FElementsGraphic
      Get
         Return _FE
      End Get
   End Property

   Public ReadOnly Property Bearing As FEReactionGraphic
      Get
         Return _Reaction
      End Get
   End Property

   Public ReadOnly Property Loads As FELoadsGraphic
      Get
         Return _Loads
      End Get
   End Property

   ''' <summary>
   ''' Returns the same FEReactionGraphic instance as Bearing, so both names reach one layer.
   ''' </summary>
   Public ReadOnly Property Reaction As FEReactionGraphic
      Get
         Return _Reaction
      End Get
   End Property

   Public ReadOnly Property Deformation As FEMSlabDeformation(Of SellaVia.Measurement.Linear)
      Get
         Return _Deformation
      End Get
   End Property

   ''' <summary>
   ''' The deformation layer is built here rather than at its field because it needs the
   ''' controller's DeformationUnit, so a Nothing controller fails at this point.
   ''' </summary>
   Public Sub New(_Viewport As vp_Viewport, femMeasurementController As FemMeasurementController)
      MyBase.New(_Viewport)
      _Deformation = New FEMSlabDeformation(Of SellaVia.Measurement.Linear)(femMeasurementController.DeformationUnit)
   End Sub

   ''' <summary>
   ''' Each layer is added to this picture before its own Init runs, and the Add order sets the
   ''' Collection order: deformation, elements, nodes, reactions, loads. Reaction and load layers
   ''' have no Init and are filled later through GetNewBearing, GetNewDistributeLoad and
   ''' GetNewLineLoad.
   ''' </summary>
   Sub Init()
      MyBase.Add(_Deformation)
      _Deformation.Init()
      MyBase.Add(_FE)
      _FE.Init()
      MyBase.Add(_Notes)
      _Notes.Init()
      MyBase.Add(_Reaction)
      MyBase.Add(_Loads)
   End Sub



End Class

<SellaVia.Description("Knoten")>
Public Class FENotesGraphic
   Inherits vp_PartPicture

   ''' <summary>
   ''' Node circle radius in the same units as the x and y passed to Add, and every node gets this
   ''' one radius.
   ''' </summary>
   Private _circleRadius As Double = 0.01

   Private _Notes As New Notes
   Private _NoteText As New NoteText

   ''' <summary>
   ''' Exposes the label sub-picture so a caller can switch node numbers on, since NoteText starts
   ''' invisible.
   ''' </summary>
   Public ReadOnly Property Text As vp_PartPicture
      Get
         Return _NoteText
      End Get
   End Property

   Private Class Notes
      Inherits vp_PartPicture

      Sub New()
      End Sub

      Public Sub Add(x As Double, y As Double, r As Double)
         ' Each node becomes its own green circle child centred on (x, y).
         Dim circle As New vp_Circle(Me.Viewport)
         circle.LineColor = Color.Green
         circle.SetValue(x, y, r)
         MyBase.Add(circle)
      End Sub
   End Class

   <SellaVia.Description("Knoten-Beschriftung")>
   Private Class NoteText
      Inherits vp_PartPicture

      Sub New()
         Me.Visible = False
      End Sub

      Public Sub Add(x As Double, y As Double, text As String)
         Dim a As New vp_Text(Me.Viewport)
         a.SetValue(x, y, text, Me.Viewport.Font)
         a.Color = Color.Blue
         MyBase.Add(a)
      End Sub
   End Class

   ''' <summary>
   ''' Circles are added before labels, so in the Collection the circle sub-picture comes before the
   ''' text sub-picture.
   ''' </summary>
   Sub Init()
      MyBase.Add(_Notes)
      MyBase.Add(_NoteText)
   End Sub

   ''' <summary>
   ''' Draws a circle and a number label at the same point, e.g. node 7 at (1.5, 2.0) gets a circle
   ''' of radius 0.01 and the text "7" anchored there.
   ''' </summary>
   Public Sub Add(index As Integer, x As Double, y As Double)
      _Notes.Add(x, y, _circleRadius)
      _NoteText.Add(x, y, index.ToString)

   End Sub

End Class

<SellaVia.Description("Elemente")>
Public Class FElementsGraphic
   Inherits vp_PartPicture

   Private _Elements As New Elements
   Private _ElementText As New ElementText

   Public ReadOnly Property Text As vp_PartPicture
      Get
         Return _ElementText
      End Get
   End Property

   Private Class Elements
      Inherits vp_PartPicture

      Sub New()
      End Sub

      ''' <summary>
      ''' Corners are used in the order given. Only their X, Y and Z values are passed on, so later
      ''' changes to the vp_Point objects do not move this polygon.
      ''' </summary>
      Public Sub Add(Pi As vp_Point, Pj As vp_Point, Pk As vp_Point, Pl As vp_Point)
         Dim poly As New vp_Polygon(Me.Viewport)
         poly.LineColor = Color.Blue
         poly.CreatePoints(4)
         poly.SetPoint(0, Pi.X, Pi.Y, Pi.Z)
         poly.SetPoint(1, Pj.X, Pj.Y, Pj.Z)
         poly.SetPoint(2, Pk.X, Pk.Y, Pk.Z)
         poly.SetPoint(3, Pl.X, Pl.Y, Pl.Z)
         MyBase.Add(poly)
      End Sub
   End Class

   <SellaVia.Description("Element-Beschriftung")>
   Private Class ElementText
      Inherits vp_PartPicture

      Sub New()
         Me.Visible = False
      End Sub

      Public Sub Add(x As Double, y As Double, text As String)
         Dim a As New vp_Text(Me.Viewport)
         a.SetValue(x, y, text, Me.Viewport.Font)
         ' Centring both ways puts the middle of the text on the computed point rather than its
         ' corner.
         a.HorizontalAlignment = StringAlignment.Center
         a.VerticalAlignment = StringAlignment.Center
         a.Color = Color.Red
         MyBase.Add(a)
      End Sub


   End Class


   Sub Init()
      MyBase.Add(_Elements)
      MyBase.Add(_ElementText)
   End Sub

   ''' <summary>
   ''' The label point is the midpoint of Pi and Pj in X and of Pj and Pk in Y, which is the centre
   ''' of an axis-parallel rectangle listed corner by corner. For Pi (0,0), Pj (2,0) and Pk (2,1),
   ''' the element number sits at (1, 0.5).
   ''' </summary>
   Public Sub Add(index As Integer, Pi As vp_Point, Pj As vp_Point, Pk As vp_Point, Pl As vp_Point)
      _Elements.Add(Pi, Pj, Pk, Pl)
      _ElementText.Add((Pj.X + Pi.X) / 2, (Pk.Y + Pj.Y) / 2, index.ToString)
   End Sub

End Class


<SellaVia.Description("Elemente")>
Public Class FDeformationElementGraphic
   Inherits vp_PartPicture

   Private _Elements As New Elements

   ''' <summary>
   ''' Uses the same four-corner polygon as FElementsGraphic, drawn brown and with no label
   ''' sub-picture.
   ''' </summary>
   Private Class Elements
      Inherits vp_PartPicture

      Sub New()
      End Sub

      Public Sub Add(Pi As vp_Point, Pj As vp_Point, Pk As vp_Point, Pl As vp_Point)
         Dim poly As New vp_Polygon(Me.Viewport)
         poly.LineColor = Color.Brown
         poly.CreatePoints(4)
         poly.SetPoint(0, Pi.X, Pi.Y, Pi.Z)
         poly.SetPoint(1, Pj.X, Pj.Y, Pj.Z)
         poly.SetPoint(2, Pk.X, Pk.Y, Pk.Z)
         poly.SetPoint(3, Pl.X, Pl.Y, Pl.Z)
         MyBase.Add(poly)
      End Sub
   End Class


   Sub Init()
      MyBase.Add(_Elements)
   End Sub

   Public Sub Add(index As Integer, Pi As vp_Point, Pj As vp_Point, Pk As vp_Point, Pl As vp_Point)
      _Elements.Add(Pi, Pj, Pk, Pl)
   End Sub

End Class

<SellaVia.Description("Auflagerreaktion")>
Public Class FEReactionGraphic
   Inherits vp_PartPicture
   Implements IMeasurementGraphic
   Sub New()
   End Sub

   ''' <summary>
   ''' Sets one unit on every FEMBearingGraphic child and skips other child types. Bearings created
   ''' after this call keep their own unit until SetUnit runs again.
   ''' </summary>
   Public Sub SetUnit(unit As SellaVia.Measurement.MeasurementUnit)
      _Unit = unit
      For x As Integer = 0 To Collection.Count - 1
         If TypeOf Collection.Item(x) Is FEMBearingGraphic Then
            CType(Collection.Item(x), FEMBearingGraphic).Unit = unit
         End If
      Next
   End Sub

   ''' <summary>
   ''' Chooses the unit for each bearing by its number of parts. A bearing with exactly two children
   ''' gets pointUnit, and any other count gets lineUnit. Unit reports lineUnit afterwards.
   ''' </summary>
   Public Sub SetUnit(lineUnit As SellaVia.Measurement.MeasurementUnit, pointUnit As SellaVia.Measurement.MeasurementUnit)
      _Unit = lineUnit
      Dim eMB As FEMBearingGraphic
      For x As Integer = 0 To Collection.Count - 1
         If TypeOf Collection.Item(x) Is FEMBearingGraphic Then
            eMB = CType(Collection.Item(x), FEMBearingGraphic)
            If eMB.Collection.Count = 2 Then
               eMB.Unit = pointUnit
            Else
               eMB.Unit = lineUnit
            End If
         End If
      Next
   End Sub

   ''' <summary>
   ''' Sends the flag to every child through IMeasurementGraphic, so each child placed in this layer
   ''' has to implement that interface or the cast fails.
   ''' </summary>
   Public Property UnitVisible As Boolean Implements IMeasurementGraphic.UnitVisible
      Get
         Return _UnitVisible
      End Get
      Set
         If _UnitVisible <> Value Then
            _UnitVisible = Value
            _UnitVisible = Value
            For x As Integer = 0 To Collection.Count - 1
               CType(Collection.Item(x), IMeasurementGraphic).UnitVisible = _UnitVisible

            Next
         End If
      End Set
   End Property
   Private _UnitVisible As Boolean

   Public ReadOnly Property Unit As SellaVia.Measurement.MeasurementUnit
      Get
         Return _Unit

      End Get
   End Property
   Private _Unit As SellaVia.Measurement.MeasurementUnit
   ''' <summary>
   ''' The new bearing copies the current UnitVisible so it matches earlier bearings. It is attached
   ''' to this layer before being returned for the caller to fill.
   ''' </summary>
   Public Function GetNewBearing() As FEMBearingGraphic
      Dim newitem As New FEMBearingGraphic
      newitem.UnitVisible = _UnitVisible
      MyBase.Add(newitem)
      Return newitem
   End Function


End Class


<SellaVia.Description("Lasten")>
Public Class FELoadsGraphic
   Inherits vp_PartPicture
   Sub New()
   End Sub

   ''' <summary>
   ''' The green line colour is set before adding, and the caller fills in the returned load.
   ''' </summary>
   Public Function GetNewDistributeLoad() As DistributedLoad
      Dim newitem As New DistributedLoad
      newitem.LineColor = Color.Green
      MyBase.Add(newitem)
      Return newitem
   End Function


   Public Function GetNewLineLoad() As LineLoad
      Dim newitem As New LineLoad
      newitem.LineColor = Color.Green
      MyBase.Add(newitem)
      Return newitem
   End Function

   ''' <summary>
   ''' Kollisionstest der Textanschlagpunkte und Verschiebung der Werte bei Überschneidung
   ''' </summary>
   Public Sub CollisionTest(g As Graphics)
      'Liste der Textstings bilden
      Dim vptext As New List(Of vp_Text)
      ' Collects only the vp_Text items lying directly inside each load. Union drops a text that
      ' is seen twice, and texts nested deeper are not collected.
      For Each item As vp_PartPicture In Collection
         vptext = vptext.Union(item.Collection.OfType(Of vp_Text)()).ToList
      Next
      Dim tbList As New List(Of TextBounds)
      ' With fewer than two texts there is no pair to compare, so nothing moves.
      If vptext.Count >= 2 Then
         For Each vpt In vptext
            tbList.Add(New TextBounds(vpt, g))
         Next
         ' Each pair is compared once with i before k, and only the later text k moves. Because
         ' tbk.Position is updated too, later comparisons use the shifted place.
         For i As Integer = 0 To tbList.Count - 2
            Dim Tbi = tbList.Item(i)
            For k As Integer = i + 1 To tbList.Count - 1
               Dim tbk = tbList(k)
               If SellaVia.Math.VectorGeo.RectangleCollision(Tbi.Position, Tbi.Width, Tbi.Height, tbk.Position, tbk.Width, tbk.Height) Then
                  ' h brings k's top to Tbi's top plus k's own height. With Tbi.Y 100, tbk.Y 105
                  ' and height 12, h is 12 − 5 = 7 and tbk.Y becomes 112. The shift goes into
                  ' DrawOffset, so the text moves when drawn while its insert point stays put.
                  Dim h As Double = tbk.Height - (tbk.Position.Y - Tbi.Position.Y)
                  tbk.Position.Y += h
                  tbk.Text.DrawOffset = New PointF(tbk.Text.DrawOffset.X, tbk.Text.DrawOffset.Y + h)
               End If
            Next
         Next
      End If
   End Sub

   ''' <summary>
   ''' Holds the screen-space rectangle of one text, with Position at its top-left corner in drawing
   ''' coordinates.
   ''' </summary>
   Private Class TextBounds
      Public Property Position As SellaVia.Math.Vector2D
      Public Property Width As Double
      Public Property Height As Double

      Private _Text As vp_Text
      Public ReadOnly Property Text As vp_Text
         Get
            Return _Text
         End Get
      End Property


      Sub New(vptext As vp_Text, g As Graphics)
         _Text = vptext
         SetBounds(g)
      End Sub

      Private Sub SetBounds(g As Graphics)
         ' The insert point is transformed first so that the XDraw and YDraw read below match the
         ' current view.
         Text.Viewport.TransformPoint(Text.InsertPoint)
         Dim sizeF As SizeF = Text.MeasureString(g)
         Me.Width = sizeF.Width
         Me.Height = sizeF.Height
         Me.Position = New SellaVia.Math.Vector2D(Text.InsertPoint.XDraw, Text.InsertPoint.YDraw)
         ' Alignment moves the anchor to the top-left corner. Far shifts by the whole size, Center
         ' by half, and Near leaves it unchanged. A centred text 40 wide anchored at X 200 starts
         ' at 180.
         Select Case Text.HorizontalAlignment
            Case StringAlignment.Far
               Me.Position.Translate(-sizeF.Width, 0)
            Case StringAlignment.Center
               Me.Position.Translate(-sizeF.Width / 2, 0)
         End Select
         Select Case Text.VerticalAlignment
            Case StringAlignment.Far
               Me.Position.Translate(0, -sizeF.Height)
            Case StringAlignment.Center
               Me.Position.Translate(0, -sizeF.Height / 2)
         End Select
      End Sub
   End Class


End Class
