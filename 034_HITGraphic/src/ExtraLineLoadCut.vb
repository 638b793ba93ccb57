' Draws one extra line load on a viewport part picture, anchored at a start point. When the load's
' own direction matches the direction given at construction, it draws a line-load shape of length
' l; otherwise it draws a perpendicular arrow. Init takes the position and its load list, then
' ModifyGraphic rebuilds the shape through toLoad or toArrow, which swap the child graphic and its
' colour binding. Modify re-reads the offset and length and redraws only when one of them changed.
' Init must run before any redraw, because numbering needs the list and the offset needs the
' position.
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports SellaVia.Math
Imports HIT.Project
Imports FentaVan.Extensions
Imports SellaVia.Measurement
Imports System.Drawing
Imports Hardcodet.Util.Dependencies

Public Class ExtraLineLoadCut
    Inherits vp_PartPicture
    Implements IHITGraphic

    Private AMU As HIT.Project.IHitMeasurementService
    Private TVName As HIT.Contract.ITVName
    '/****************************************************
    'Doc:外加线荷载贯入展示
    '备注：坐标系以当前点为坐标原点，以外加线荷载所传入的I端点画箭头线，并通过是方向值、高度来修改长度
    '****************************************************/

    Private list As ExtraLineLoadList
    Private load As ExtraLineLoad = Nothing
    '载荷图形(方向与线荷载同向）
    Private loadGraphic As vp_LineLoad '线荷载图
    '箭头（方向与线荷载垂直）
    Private arrow As vp_Arrow '箭头

    '高度
    Private height As Double
    '起点
    Private startPoint As New PointF
    ''' <summary>
    ''' Cached result of getX, compared in updateProperty to detect a moved load.
    ''' </summary>
    Private x As Double
    ''' <summary>
    ''' Length in metres; stays 0 unless the load runs along the chosen direction, since only the
    ''' line-load shape uses it.
    ''' </summary>
    Private l As Double
    Private ReadOnly m_serviceContainer As IServiceProvider
    ''' <summary>
    ''' Holds the colour binding of whichever child graphic is current; each swap disposes it before
    ''' creating the next one.
    ''' </summary>
    Private ReadOnly m_bindings As New List(Of LambdaBinding)
    Private pos As HitPosition
    Public Sub New(serviceContainer As IServiceProvider, _Viewport As vp_Viewport, ByRef load As ExtraLineLoad, direction As ExtraLineLoad.DirectionType, height As Double, startPointX As Double, startPointY As Double)
        MyBase.New(_Viewport)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        Me.load = load
        Me.direction = direction
        Me.height = height
        If load.Direction = direction Then
            Me.l = load.l(Linear.m)
        End If

        startPoint.X = startPointX
        startPoint.Y = startPointY

        AMU = m_serviceContainer.GetService(Of HIT.Project.IHitMeasurementService)()
        TVName = m_serviceContainer.GetService(Of HIT.Contract.ITVName)()
    End Sub

    Private direction As ExtraLineLoad.DirectionType
    ''' <summary>
    ''' The setter redraws only when the value really changes, so assigning the same height costs
    ''' nothing.
    ''' </summary>
    Public Property H As Double
        Get
            Return height
        End Get
        Set(value As Double)
            If height <> value Then
                height = value
                ModifyGraphic()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total line load, dead plus live, in the project's line-load unit; for example g = 2 and p =
    ''' 3 give 5. It is 0 when there is no load.
    ''' </summary>
    Public ReadOnly Property Q As Double
        Get
            If LoadData IsNot Nothing Then
                Return load.g(AMU.LineloadUnit) + load.p(AMU.LineloadUnit)
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property LoadData As ExtraLineLoad
        Get
            Return load
        End Get
    End Property

#Region "IHITGraphic接口实现"

    '设定msp（用于msp修改后图元的调整，如坐标）
    Public Sub Init(position As HIT.Project.HitPosition) Implements IHITGraphic.Init
        Clear()
        pos = position
        ' The load list is only used to number this load in its label.
        list = CType(position.Loads.GetComponent(Of LoadsCase4To6), LoadsCase4To6).ExtraLineLoadList
        CreateNewGraphic()
    End Sub

    Public Sub InitPrinting(specification As String) Implements IHITGraphic.InitPrinting
    End Sub

    ''' <summary>
    ''' The changed property name is ignored; every notification re-checks the offset and the
    ''' length.
    ''' </summary>
    Public Sub Modify(changedProperty As String) Implements IHITGraphic.Modify
        updateProperty()
    End Sub
#End Region

    Private Sub CreateNewGraphic()
        ModifyGraphic()
    End Sub

    Private Sub ModifyGraphic()
        ' One-based label index; a load missing from the list gets IndexOf -1 and so is labelled
        ' 0.
        Dim pointIndex = (list.IndexOf(load) + 1).ToString()
        Dim mu As String = AMU.Format(AMU.LineloadUnit)
        Dim prefix_sc = TVName.getName("zL") & pointIndex
        If load.Direction = direction Then
            ' A new shape is built when the old one was removed from the collection or cleared
            ' after a zero size.
            If Not Collection.Contains(loadGraphic) OrElse loadGraphic Is Nothing Then
                toLoad()
            End If
            ' A zero height or length removes the shape instead of drawing a degenerate one; a
            ' later non-zero value rebuilds it through toLoad, because the field is Nothing.
            If H <> 0 AndAlso l <> 0 Then
                ' The shape is drawn at the local origin with Q at both ends, so it is uniform,
                ' and is then shifted into place by MoveLoadGraphicToLoad.
                loadGraphic.SetValue(0, 0, l, height, 0, prefix_sc & " = " & Q.ToString(mu), Q, Q)
                ' Marks the shape editable under the id "qEx" and tags it with the load's hash
                ' code.
                SetAllowEditProperies(loadGraphic, "qEx", load.GetHashCode()) '初始化时即赋值
                MoveLoadGraphicToLoad()
            Else
                loadGraphic.allowMouseClick = False
                loadGraphic.allowMouseOver = False
                Collection.Remove(loadGraphic)
                loadGraphic = Nothing
            End If
        Else
            If Not Collection.Contains(arrow) OrElse arrow Is Nothing Then
                toArrow()
            End If
            If H <> 0 Then
                ' The arrow is drawn at 90 degrees with the height as its length, because the load
                ' is perpendicular to the cut.
                arrow.SetValue(0, 0, height, 90, prefix_sc & " = " & Q.ToString(mu), Q, Q)
                SetAllowEditProperies(arrow, "qEx", load.GetHashCode())
                MoveArrowToLoad()
            Else
                arrow.allowMouseClick = False
                arrow.allowMouseOver = False
                Collection.Remove(arrow)
                arrow = Nothing
            End If
        End If
    End Sub

    Public Sub toLoad()
        If arrow IsNot Nothing Then
            arrow.allowMouseClick = False
            arrow.allowMouseOver = False
        End If
        Collection.Remove(arrow)
        arrow = Nothing
        ' Old bindings are disposed first; otherwise they would keep pushing colour to a graphic
        ' that has already been removed.
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        Dim load_color = m_serviceContainer.GetService(Of ColorProxyController)()
        If loadGraphic IsNot Nothing Then
            loadGraphic.allowMouseClick = False
            loadGraphic.allowMouseOver = False
        End If
        Collection.Remove(loadGraphic)
        loadGraphic = New vp_LineLoad(Me.Viewport)
        If Not ReferenceEquals(load_color, Nothing) Then
            loadGraphic.LineColor = load_color.LoadColor
            ' A one-way binding keeps the line colour following the controller's LoadColor after
            ' creation; without a controller the default colour is kept.
            Me.m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() load_color.LoadColor, Function() loadGraphic.LineColor))

        End If
        MyBase.Add(loadGraphic)
    End Sub

    Public Sub toArrow()
        If loadGraphic IsNot Nothing Then
            loadGraphic.allowMouseClick = False
            loadGraphic.allowMouseOver = False
        End If
        Collection.Remove(loadGraphic)
        loadGraphic = Nothing
        m_bindings.ForEach(Sub(b) b.Dispose())
        m_bindings.Clear()
        Dim load_color = m_serviceContainer.GetService(Of ColorProxyController)()
        If arrow IsNot Nothing Then
            arrow.allowMouseClick = False
            arrow.allowMouseOver = False
        End If
        Collection.Remove(arrow)
        arrow = New vp_Arrow(Me.Viewport)
        MyBase.Add(arrow)
        arrow.NullValueVisibility = True
        If Not ReferenceEquals(load_color, Nothing) Then
            arrow.LineColor = load_color.LoadColor
            Me.m_bindings.Add(LambdaBinding.BindOneWay(Of Color)(Function() load_color.LoadColor, Function() arrow.LineColor))
        End If

        arrow.Text.VerticalAlignment = StringAlignment.Near
    End Sub

    '将荷载序号标记在数值标识的左侧
    '此处不同与其他模块，其他模块需要画标注线， 此处由数值标致代替原标注线功能
    Public Sub MoveLoadGraphicToLoad()
        If loadGraphic IsNot Nothing Then
            ' Only X is shifted, by the load's offset along the axis; Y stays at the start point.
            loadGraphic.MoveTo(getX() + startPoint.X, startPoint.Y)
        End If

    End Sub

    '将荷载序号标记在数值标识的左侧
    '此处不同与其他模块，其他模块需要画标注线， 此处由数值标致代替原标注线功能
    Public Sub MoveArrowToLoad()
        If arrow IsNot Nothing Then
            arrow.MoveTo(getX() + startPoint.X, startPoint.Y)
        End If
    End Sub

    Private Sub updateProperty()
        Dim count As Integer = 0
        Dim value As Double = 0

        ' For example, an unchanged x and a length going from 2 to 3 give a count of 1, which
        ' triggers one redraw.
        value = Me.getX()
        If x <> value Then
            x = value
            count += 1
        End If

        value = load.l(Linear.m)
        If l <> value Then
            l = value
            count += 1
        End If

        If count > 0 Then
            ModifyGraphic()
        End If
    End Sub

    Private Function getX() As Double
        'xy取决于被外加线荷载所在节点在一般菜单中位置
        'x y z（x向右为正，y向上为正，z指向观察者为正
        If load IsNot Nothing Then
            ' In the X direction the load's x is shifted for Case5 geometry by Lkx minus B; for
            ' example Lkx 5, B 3 and x 1 give 3. Other geometry cases add nothing.
            If direction = HIT.Project.ExtraLineLoad.DirectionType.X Then
                Dim extraX As Double = 0

                Select Case pos.Geometry.GeometryCase
                    Case "Case5"
                        Dim case5Geo As Case5SlabGeometrie = pos.Geometry.GetComponent(Of Case5SlabGeometrie)()
                        extraX = case5Geo.Lkx(Linear.m) - case5Geo.B(Linear.m)
                End Select

                Return load.x(Linear.m) + extraX
            ElseIf direction = HIT.Project.ExtraLineLoad.DirectionType.Y Then
                Return load.y(Linear.m)
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Moving the picture stores the new origin and redraws, so both shapes are re-placed relative
    ''' to it.
    ''' </summary>
    Public Overrides Sub MoveTo(x As Double, y As Double)
        startPoint.X = x
        startPoint.Y = y
        ModifyGraphic()
    End Sub

    Private Sub SetAllowEditProperies(dl As IEditable, id As String, tag As Object)
        SetAllowEditProperies(dl, id, tag, True)
    End Sub

    '改善无用点属性编辑时，依然有小黑点的问题
    Private Sub SetAllowEditProperies(dl As IEditable, id As String, tag As Object, allowEdit As Boolean)
        dl.ID = id
        dl.allowMouseOver = allowEdit
        dl.allowEdit = allowEdit
        dl.Tag = tag
    End Sub

End Class
