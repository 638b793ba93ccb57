Imports System.Windows.Media
Imports SellaVia.Common

''' <summary>An option read from the Options config section; SetDefault restores its configured default.</summary>
Public Interface IOption
    ''' <summary>
    ''' Returns the value boxed as Object, so callers that do not know the option's type can still
    ''' read it; the typed IOption(Of T) should be used wherever the type is known.
    ''' </summary>
    ReadOnly Property Value As Object
    Sub SetDefault()
End Interface

''' <summary>
''' Adds a typed Value on top of the untyped one, so one option object can be handled both in a
''' mixed list of IOption and as IOption(Of Color), IOption(Of String) and so on.
''' </summary>
Public Interface IOption(Of T)
    Inherits IOption
    ''' <summary>
    ''' Has the same name as the inherited Value, so through an IOption(Of T) reference this typed
    ''' member hides the Object one; an implementing class must still provide both.
    ''' </summary>
    ReadOnly Property Value As T
End Interface

''' <summary>An entry of the Options config section, found by its name.</summary>
Public Interface IOptionReference
    ReadOnly Property Name As String
End Interface

''' <summary>The colours of the 3D view.</summary>
Public Interface IOptions3D
    ''' <summary>
    ''' This is a group-level reset next to the SetDefault that each IOption has itself; the
    ''' interface does not fix which of the listed options it touches.
    ''' </summary>
    Sub SetDefault()
    ''' <summary>
    ''' Each property holds a separate IOption(Of Color) that can be read or reset on its own:
    ''' background and slab colours first, then one per element type name.
    ''' </summary>
    ReadOnly Property BackgroundColorOption As IOption(Of Color)
    ReadOnly Property SlabColorOption As IOption(Of Color)
    ReadOnly Property InteriorSlabColorOption As IOption(Of Color)
    ReadOnly Property DEFAULT_ElementColorOption As IOption(Of Color)
    ReadOnly Property BD_ElementColorOption As IOption(Of Color)
    ReadOnly Property BQ_ElementColorOption As IOption(Of Color)
    ReadOnly Property BQshort_ElementColorOption As IOption(Of Color)
    ReadOnly Property BQZ_ElementColorOption As IOption(Of Color)
    ReadOnly Property BQZshort_ElementColorOption As IOption(Of Color)
    ReadOnly Property BX_ElementColorOption As IOption(Of Color)
    ReadOnly Property BXECK_ElementColorOption As IOption(Of Color)
    ReadOnly Property BXMOD_ElementColorOption As IOption(Of Color)
    ReadOnly Property DD_ElementColorOption As IOption(Of Color)
    ReadOnly Property DDL_ElementColorOption As IOption(Of Color)
    ReadOnly Property DVL_ElementColorOption As IOption(Of Color)
    ReadOnly Property FK_ElementColorOption As IOption(Of Color)
    ReadOnly Property MD_ElementColorOption As IOption(Of Color)
    ReadOnly Property MV_ElementColorOption As IOption(Of Color)
    ReadOnly Property MVX_ElementColorOption As IOption(Of Color)
    ReadOnly Property MVXL_ElementColorOption As IOption(Of Color)
    ReadOnly Property VT_ElementColorOption As IOption(Of Color)
    ReadOnly Property ZD_ElementColorOption As IOption(Of Color)
    ReadOnly Property ZDX_ElementColorOption As IOption(Of Color)
    ReadOnly Property ZV_ElementColorOption As IOption(Of Color)
    ReadOnly Property ZVX_ElementColorOption As IOption(Of Color)
End Interface

''' <summary>
''' Declares no option properties, only the group reset, so callers can reset the 2D options but
''' cannot read any through this contract.
''' </summary>
Public Interface IOptions2D
    Sub SetDefault()
End Interface

Public Interface IOptionsPrinting
    Sub SetDefault()
    ReadOnly Property FontFamily As IOption(Of String)
    ''' <summary>
    ''' Typed as Single, which is the size type that System.Drawing fonts take.
    ''' </summary>
    ReadOnly Property FontSize As IOption(Of Single)
End Interface

''' <summary>The user options of the program.</summary>
Public Interface IOptionsService
    Inherits IService

    ReadOnly Property Options3D As IOptions3D
    ReadOnly Property Options2D As IOptions2D
    ReadOnly Property OptionsPrinting As IOptionsPrinting
    ''' <summary>
    ''' Unlike the grouped options above, these four hang directly on the service.
    ''' </summary>
    ReadOnly Property AlternativeDefaultPrinter As IOption(Of String)
    ReadOnly Property SetMeasurementsOnDesignCodeChange As IOption(Of Boolean)
    ReadOnly Property IsSearchForProgramUpdates As IOption(Of Boolean)
    ReadOnly Property PrintexportAllowedWhenHighDPI As IOption(Of Boolean)

    ''' <summary>
    ''' Both dialogs are Subs, so callers get no result back and must read the options again after
    ''' the dialog returns.
    ''' </summary>
    Sub ShowDialog()
    Sub ShowMeasurementDialog()

End Interface
