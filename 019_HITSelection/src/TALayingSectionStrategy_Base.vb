' Serves as the base class for strategies that place transport-anchor elements. Start reads the
' position's bearing component. When its piece count is 0, it shows a message that transport
' anchors are impossible for one-piece bearings and generates nothing. Otherwise it calls the
' subclass's GenerateMultiPieceBearing, which fills m_Elements and the X or Y lists and sets
' m_IsSuccessful. Direction and BearingProperties should be set before Start, because the
' generating subclasses pass them to the element database.
Imports Hit.Contract
Imports HIT.Project
Imports FentaVan.Extensions
Imports SellaVia.Common


Public MustInherit Class TALayingSectionStrategy_Base
    Implements ILayingSectionStrategy
    Protected m_serviceContainer As IServiceProvider

    Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer
    End Sub

    ''' <summary>
    ''' Defaults to False, and the base one-piece path leaves it that way.
    ''' </summary>
    Protected m_IsSuccessful As Boolean

    Public ReadOnly Property IsSuccessful() As Boolean
        Get
            Return m_IsSuccessful
        End Get
    End Property

    ''' <summary>
    ''' Holds the force object of the last anchor a subclass processed.
    ''' </summary>
    Protected m_staticForce As IStaticForces


    Public Property Direction() As String Implements ILayingSectionStrategy.Direction

    Public Property BearingProperties() As IBearingProperties Implements ILayingSectionStrategy.BearingProperties

    ReadOnly Property StaticForces() As IStaticForces Implements ILayingSectionStrategy.StaticForces
        Get
            Return m_staticForce

        End Get
    End Property


    Protected MustOverride Sub GenerateMultiPieceBearing()

    Protected m_Elements As List(Of ISelectableHitElement)
    Protected m_ElementsX As List(Of ISelectableHitElement)
    Protected m_ElementsY As List(Of ISelectableHitElement)

    Public ReadOnly Property ElementsX() As List(Of ISelectableHitElement)
        Get
            Return m_ElementsX
        End Get
    End Property

    Public ReadOnly Property ElementsY() As List(Of ISelectableHitElement)
        Get
            Return m_ElementsY
        End Get
    End Property

    Public Sub Start()
        Dim controller = m_serviceContainer.GetService(Of SellaVia.Common.IViewController)()
        Dim locPosition = CType(controller.Model, HitPosition)

        ' Piece = 0 counts as a one-piece bearing; any other value takes the multi-piece path.
        If (locPosition.Bearing.GetComponent(Of HIT.Project.HitBearingBase)()).Piece = 0 Then
            GenerateOnePieceBearing()
        Else
            GenerateMultiPieceBearing()
        End If
    End Sub
    Protected Overridable Sub GenerateOnePieceBearing()
        Dim message = "Für einteilige Auflager sind keine Transportanker möglich." & vbNewLine & _
            "Schalten Sie bitte auf mehrteilige Auflager um."

        Dim caption = "HIT"
        Dim buttons As System.Windows.MessageBoxButton = System.Windows.MessageBoxButton.OK
        Dim icon As System.Windows.MessageBoxImage = System.Windows.MessageBoxImage.Hand
        Dim defaultResult As System.Windows.MessageBoxResult = System.Windows.MessageBoxResult.OK
        System.Windows.MessageBox.Show(message, caption, buttons, icon, defaultResult)
    End Sub


    ''' <summary>
    ''' Returns Nothing until a generation pass has created the list.
    ''' </summary>
    Public Function GetElementList() As System.Collections.Generic.List(Of ISelectableHitElement) Implements ILayingSectionStrategy.GetElementList
        Return m_Elements
    End Function
End Class
