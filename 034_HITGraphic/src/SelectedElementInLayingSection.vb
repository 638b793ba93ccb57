' Holds a selected element together with its laying section and graphic element;
' DetailElementPlacerPlan.Place reads all three to position and mark the drawing. The fields are
' assigned only in the constructor and are exposed through read-only properties.
Imports HIT.Contract

Friend NotInheritable Class SelectedElementInLayingSection
Private _SelectedElement As ISelectableHitElement
Private _LayingSection As ILayingSection
Private _GraphicElement As IGraphicElement
''' <summary>
''' The arguments are stored exactly as passed, with no checks.
''' </summary>
Public Sub New(ByVal selectedElement As ISelectableHitElement, ByVal layingSection As ILayingSection, ByVal graphicElement As IGraphicElement)
    _SelectedElement = selectedElement
    _LayingSection = layingSection
    _GraphicElement = graphicElement
End Sub
Public ReadOnly Property SelectedElement As ISelectableHitElement
    Get
        Return _SelectedElement
    End Get
End Property
Public ReadOnly Property LayingSection As ILayingSection
    Get
        Return _LayingSection
    End Get
End Property
Public ReadOnly Property GraphicElement As IGraphicElement
    Get
        Return _GraphicElement
    End Get
End Property
End Class
