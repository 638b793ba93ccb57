Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports SellaVia.ViewGraphic

''' <summary>
''' The colours of the 2D graphic, one per drawing role and per element main type. The parts bind
''' their shapes to these properties (LambdaBinding), so a colour set here reaches every shape that
''' shows it, and the viewport is redrawn.
''' </summary>
Public Class ColorProxyController
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised only by SetColor, and only when a colour really changes, with the property's own name
    ''' as PropertyName so that bindings on that one property update.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Holds every colour; the properties have no fields of their own. Each key must match a
    ''' property name exactly, because the accessors look colours up by their caller's name. A
    ''' property with no key here throws KeyNotFoundException on its first get or set. The values
    ''' set here are the colours in use until something sets a property.
    ''' </summary>
    Private ReadOnly m_colors As New Dictionary(Of String, Color) From {
        {"BackgroundColor", Color.White},
        {"SlabColor", Color.LightGray},
        {"InteriorSlabColor", Color.DarkGray},
        {"DimensionLineColor", Color.Black},
        {"LoadColor", Color.Red},
        {"DEFAULT_ElementColor", Color.Yellow},
        {"BX_ElementColor", Color.Gold},
        {"BXMOD_ElementColor", Color.Goldenrod},
        {"BXECK_ElementColor", Color.DarkGoldenrod},
        {"BD_ElementColor", Color.Orange},
        {"BQ_ElementColor", Color.LightGreen},
        {"BQshort_ElementColor", Color.MediumSeaGreen},
        {"BQZ_ElementColor", Color.LightSkyBlue},
        {"BQZshort_ElementColor", Color.DeepSkyBlue},
        {"DD_ElementColor", Color.Khaki},
        {"DDL_ElementColor", Color.DarkKhaki},
        {"DVL_ElementColor", Color.Tan},
        {"FK_ElementColor", Color.Plum},
        {"HT_ElementColor", Color.Salmon},
        {"MD_ElementColor", Color.Aquamarine},
        {"MV_ElementColor", Color.PaleGreen},
        {"MVX_ElementColor", Color.YellowGreen},
        {"MVXL_ElementColor", Color.OliveDrab},
        {"TA_ElementColor", Color.LightCoral},
        {"VT_ElementColor", Color.Thistle},
        {"ZD_ElementColor", Color.LightSteelBlue},
        {"ZDX_ElementColor", Color.SteelBlue},
        {"ZV_ElementColor", Color.PaleTurquoise},
        {"ZVX_ElementColor", Color.MediumTurquoise}}

    ''' <summary>The viewport redrawn after a colour change.</summary>
    Public Property Viewport As vp_Viewport

    ''' <summary>
    ''' CallerMemberName fills in the calling property's name, so the BackgroundColor getter looks
    ''' up "BackgroundColor". A call from outside a property that gives no name passes Nothing, and
    ''' the dictionary lookup then throws.
    ''' </summary>
    Private Function GetColor(<CallerMemberName> Optional name As String = Nothing) As Color
        Return m_colors(name)
    End Function

    ''' <summary>
    ''' Shares the key rule of GetColor: the calling property's name picks the entry to replace and
    ''' the PropertyChanged name to raise.
    ''' </summary>
    Private Sub SetColor(value As Color, <CallerMemberName> Optional name As String = Nothing)
        ' An equal value returns early, so setting the current colour again raises no event and
        ' causes no redraw. Bindings that write the value back therefore do not loop.
        If m_colors(name) = value Then Exit Sub
        m_colors(name) = value
        ' Handlers run synchronously here, before the Refresh below, so shapes bound to this
        ' property already hold the new colour when the viewport redraws.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        ' Viewport is optional. Without one the event is still raised but nothing is redrawn.
        If Viewport IsNot Nothing Then Viewport.Refresh()
    End Sub

    ''' <summary>
    ''' Every colour property has this same shape: the getter and setter call GetColor and SetColor
    ''' with no argument, and the property name becomes the key. Adding a colour takes both a new
    ''' entry in m_colors and a property with the identical name.
    ''' </summary>
    Public Property BackgroundColor As Color
        Get
            ' Reads m_colors("BackgroundColor"), which is White until set.
            Return GetColor()
        End Get
        Set(value As Color)
            ' For example, setting Black when the stored colour is White replaces the entry,
            ' raises PropertyChanged("BackgroundColor") and refreshes the viewport.
            SetColor(value)
        End Set
    End Property

    Public Property SlabColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property InteriorSlabColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property DimensionLineColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property LoadColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The element colours start here. Each is keyed as the element main type followed by
    ''' "_ElementColor", and its default is the matching entry in m_colors, here Yellow.
    ''' </summary>
    Public Property DEFAULT_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BX_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BXMOD_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BXECK_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BD_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BQ_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    ''' <summary>
    ''' BQshort and BQZshort are separate keys from BQ and BQZ, so each of these four element types
    ''' is coloured on its own.
    ''' </summary>
    Public Property BQshort_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BQZ_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property BQZshort_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property DD_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property DDL_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property DVL_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property FK_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property HT_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property MD_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property MV_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property MVX_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property MVXL_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property TA_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property VT_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property ZD_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property ZDX_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    Public Property ZV_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The last element colour. As with every property here, renaming it without renaming its key
    ''' in m_colors makes both accessors throw at runtime, since the compiler checks neither name
    ''' against the dictionary.
    ''' </summary>
    Public Property ZVX_ElementColor As Color
        Get
            Return GetColor()
        End Get
        Set(value As Color)
            SetColor(value)
        End Set
    End Property
End Class
