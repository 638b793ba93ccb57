' Draws a vertical stack of load cuts for one direction: a DistributedLoadCut on top and one
' ExtraLineLoadCut for each extra line load below it. Bar heights are scaled against the largest
' load found by MaxQ. The shared field point holds the left edge and the top of the next free
' slot. CreateNewGraphic, setHeight, Modify and MoveTo all advance it as they stack cuts. Init
' builds the graphics only when the position has a LoadsCase4To6 component. Modify then handles
' added loads, removed loads, load value changes and other changes, and recomputes the bounds.
' SetBounds and MoveTo read dLoads, so they need Init to have created it.
Imports System.Collections.Generic
Imports HIT.Project
Imports SellaVia.ViewGraphic
Imports FentaVan.Extensions

Public Class LoadList2D
    Inherits vp_PartPicture
    Implements IHITGraphic

    Private pos As HitPosition = Nothing
    Private load As LoadsCase4To6 = Nothing
    Private direction As ExtraLineLoad.DirectionType
    Private dLoads As DistributedLoadCut
    ''' <summary>
    ''' Bar height for the largest load. Smaller loads are drawn in proportion, but never below
    ''' 0.05.
    ''' </summary>
    Private Const height As Double = 0.2
    ''' <summary>
    ''' Running insert position: X is the left edge set by MoveTo, and Y is where the next extra cut
    ''' starts.
    ''' </summary>
    Private point As New PointF

    Private ReadOnly m_serviceContainer As IServiceProvider

    Public Sub New(ByVal serviceContainer As IServiceProvider, _Viewport As vp_Viewport, direction As ExtraLineLoad.DirectionType)
        MyBase.New(_Viewport)

        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")

        Me.direction = direction

    End Sub

    Public Sub Init(ByVal position As HitPosition) Implements IHITGraphic.Init

        Clear()

        pos = position

        load = position.Loads.GetComponent(Of LoadsCase4To6)()

        If load IsNot Nothing Then
            CreateNewGraphic()
        End If

    End Sub

    Public Sub InitPrinting(ByVal specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    Public Sub Modify(ByVal changedProperty As String) Implements IHITGraphic.Modify

        ' Before Init has created graphics, or when the position has no LoadsCase4To6 loads,
        ' changes are ignored.
        If dLoads Is Nothing OrElse load Is Nothing Then Return

        dLoads.Modify(changedProperty)

        If changedProperty.Contains("Load") Then
            ' The checks run in this order, so a name containing ".Add" is treated as an addition
            ' even if it also matches a later test.
            If changedProperty.Contains(".Add") Then
                'neue Last hinzufügen
                point.Y = dLoads.Bounds.Y + dLoads.Bounds.Height
                ' The new cut starts directly below dLoads and all existing extra cuts.
                For i As Integer = 0 To Collection.Count - 1
                    If TypeOf Collection(i) Is ExtraLineLoadCut Then point.Y += CType(CType(Collection(i), ExtraLineLoadCut).H, Single)
                Next
                ' The last entry of the list is taken as the newly added load. Its cut starts at
                ' the 0.05 minimum height that getHeight(0, 0) returns.
                Dim extraLoad = load.ExtraLineLoadList(load.ExtraLineLoadList.Count - 1)
                Dim extraGraphic = New ExtraLineLoadCut(m_serviceContainer, Viewport, extraLoad, direction, getHeight(0, 0), point.X, point.Y)
                Add(extraGraphic)
                extraGraphic.Init(pos)
            ElseIf changedProperty.Contains("RemoveAt") Then
                'Eine Last wurde entfernt -> überprüfen welche extraLast entfernt wurde
                Dim i As Integer = 0
                ' A cut whose LoadData is null or no longer in the list is removed. The cuts that
                ' follow it are restacked from the removed cut's top, each one moved down by the
                ' height of the one before.
                Do While i < Collection.Count
                    If (TypeOf Collection(i) Is ExtraLineLoadCut) Then
                        Dim extraGraphic As ExtraLineLoadCut = Collection(i)

                        If Not load.ExtraLineLoadList.Contains(extraGraphic.LoadData) OrElse extraGraphic.LoadData Is Nothing Then
                            'alle Extralasten unter der Linie vertikal verrücken
                            Dim startpoint = New PointF() : startpoint.X = point.X : startpoint.Y = extraGraphic.Bounds.Y
                            Collection.Remove(extraGraphic)
                            For j = i To Collection.Count - 1
                                If (TypeOf Collection(j) Is ExtraLineLoadCut) Then
                                    Dim hcol As ExtraLineLoadCut = Collection(j)
                                    If hcol IsNot Nothing Then
                                        hcol.MoveTo(startpoint.X, startpoint.Y)
                                        startpoint.Y += hcol.H
                                    End If
                                End If
                            Next
                        End If
                    End If
                    i += 1
                Loop
            ElseIf changedProperty.Contains(".g") OrElse changedProperty.Contains(".p") OrElse changedProperty.EndsWith(".gBal") Then
                setHeight()
            Else
                ' Any other load change is passed to each extra cut. dLoads already received it at
                ' the top of this method.
                For i = 0 To Collection.Count - 1
                    If TypeOf Collection(i) Is ExtraLineLoadCut Then
                        CType(Collection(i), ExtraLineLoadCut).Modify(changedProperty)
                    End If
                Next
            End If
        End If


        SetBounds()

    End Sub

    Private Sub CreateNewGraphic()

        ' The distributed cut starts at this picture's current bounds origin. Extra cuts are
        ' created with height 0 and are sized and stacked by the setHeight call that follows.
        dLoads = New DistributedLoadCut(m_serviceContainer, Me.Viewport, direction, height, MyBase.Bounds.X, MyBase.Bounds.Y)
        Add(dLoads)

        dLoads.Init(pos)

        For i As Integer = 0 To load.ExtraLineLoadList.Count - 1
            Dim extraGraphic = New ExtraLineLoadCut(m_serviceContainer, Me.Viewport, load.ExtraLineLoadList(i), direction, 0, point.X, point.Y)
            Add(extraGraphic)
            extraGraphic.Init(pos)
        Next

        setHeight()

    End Sub

    ''' <summary>
    ''' Largest of the slab, cover, balcony and snow loads and all extra line loads. It is the
    ''' reference for scaling bar heights.
    ''' </summary>
    Private Function MaxQ() As Double
        Dim maxValue As Double = dLoads.SlabLoadSlabQ
        maxValue = Math.Max(maxValue, dLoads.SlabLoadCoverQ)
        maxValue = Math.Max(maxValue, dLoads.SlabLoadBalQ)
        maxValue = Math.Max(maxValue, dLoads.SnowLoadQ)

        For i As Integer = 0 To Collection.Count - 1
            If (TypeOf Collection(i) Is ExtraLineLoadCut) Then
                Dim extraGraphic As ExtraLineLoadCut = Collection(i)
                If extraGraphic.Q > maxValue Then maxValue = extraGraphic.Q
            End If
        Next
        Return maxValue
    End Function

    ''' <summary>
    ''' Gives dLoads the current maximum, then stacks every extra cut directly under dLoads with a
    ''' height scaled to that maximum. Example: maximum 10 and q 5 give 0.2 × 0.5 = 0.1; q 1 gives
    ''' 0.02, which is raised to 0.05.
    ''' </summary>
    Private Sub setHeight()

        Dim q As Double = MaxQ()
        dLoads.Q = q

        point.Y = dLoads.Bounds.Y + dLoads.Bounds.Height

        For i As Integer = 0 To Collection.Count - 1
            If (TypeOf Collection(i) Is ExtraLineLoadCut) Then
                Dim extraGraphic As ExtraLineLoadCut = Collection(i)
                extraGraphic.MoveTo(point.X, point.Y)
                extraGraphic.H = getHeight(extraGraphic.Q, q)
                point.Y += CType(extraGraphic.H, Single)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The absolute value keeps negative loads at a positive height. A zero maximum, for example
    ''' when all loads are 0, gives the 0.05 minimum.
    ''' </summary>
    Private Function getHeight(wQ As Double, mQ As Double) As Double
        If mQ <> 0 Then
            Dim h As Double = Math.Abs(height * (wQ / mQ))
            If h < 0.05 Then h = 0.05
            Return h

        Else
            Return 0.05
        End If
    End Function

    ''' <summary>
    ''' Restacking is skipped when the target already equals the current top-left corner. The bounds
    ''' are recomputed in either case.
    ''' </summary>
    Public Overrides Sub MoveTo(ByVal x As Double, ByVal y As Double)
        If x <> MyBase.Bounds.X OrElse y <> MyBase.Bounds.Y Then
            dLoads.MoveTo(x, y)
            point.X = x
            point.Y = dLoads.Bounds.Y + dLoads.Bounds.Height

            For i As Integer = 0 To Collection.Count - 1
                If TypeOf Collection(i) Is ExtraLineLoadCut Then
                    Dim extra As ExtraLineLoadCut = Collection(i)
                    extra.MoveTo(point.X, point.Y)
                    point.Y += extra.H
                End If
            Next

        End If

        SetBounds()
    End Sub
    ''' <summary>
    ''' Width comes from dLoads alone. Height is the dLoads height plus the heights of all extra
    ''' cuts, matching how setHeight stacks them.
    ''' </summary>
    Protected Overrides Sub SetBounds()
        mBounds.X = dLoads.Bounds.X
        mBounds.Y = dLoads.Bounds.Y
        mBounds.Width = dLoads.Bounds.Width
        Dim h As Double = dLoads.Bounds.Height
        For i As Integer = 0 To Collection.Count - 1
            If TypeOf Collection(i) Is ExtraLineLoadCut Then
                Dim extra As ExtraLineLoadCut = Collection(i)
                h += extra.H
            End If
        Next
        mBounds.Height = h
    End Sub
End Class
