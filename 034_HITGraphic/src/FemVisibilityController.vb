' Holds six on/off flags for parts of the FEM graphic: finite elements, nodes, their markings,
' loads and deformation values. It raises PropertyChanged with the property name whenever one of
' them actually changes, so bound views can react. Elements, nodes and loads start visible, while
' markings and deformation values start hidden.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports System.ComponentModel


''' <summary>
''' Rules for controling visibility of graphic components
''' </summary>
''' <remarks></remarks>
Public Class FemVisibilityController
    Implements INotifyPropertyChanged

#Region "Public Events"

    Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

#End Region 'Public Events

#Region "Private Fields"

    Private _FElementVisibility As Boolean = True
    Private _FElementMarkingVisibility As Boolean = False
    Private _FENodesVisibility As Boolean = True
    Private _FENodesMarkingVisibility As Boolean = False
    Private _LoadsVisibilty As Boolean = True
    Private _DeformationValuesVisibilty As Boolean = False
    Private ReadOnly m_serviceContainer As IServiceProvider

#End Region 'Private Fields

#Region "Public Constructors"

    Public Sub New(ByVal serviceContainer As IServiceProvider)
        m_serviceContainer = serviceContainer.ThrowIfNull("serviceContainer")
    End Sub

#End Region 'Public Constructors

#Region "Public Properties"

    Public Property FElementVisibility As Boolean
        Get
            Return _FElementVisibility
        End Get
        Set(ByVal value As Boolean)
            ' In a single-line If, every statement after Then is conditional, including the one
            ' after the colon. Assigning the value already held therefore neither stores it nor
            ' raises PropertyChanged, and all six setters follow this pattern.
            If _FElementVisibility <> value Then _FElementVisibility = value : OnPropertyChanged("FElementVisibility")
        End Set
    End Property

    Public Property FElementMarkingVisibility As Boolean
        Get
            Return _FElementMarkingVisibility
        End Get
        Set(ByVal value As Boolean)
            If _FElementMarkingVisibility <> value Then _FElementMarkingVisibility = value : OnPropertyChanged("FElementMarkingVisibility")
        End Set
    End Property

    Public Property FENodesVisibility As Boolean
        Get
            Return _FENodesVisibility
        End Get
        Set(ByVal value As Boolean)
            If _FENodesVisibility <> value Then _FENodesVisibility = value : OnPropertyChanged("FENodesVisibility")
        End Set
    End Property

    Public Property FENodesMarkingVisibility As Boolean
        Get
            Return _FENodesMarkingVisibility
        End Get
        Set(ByVal value As Boolean)
            If _FENodesMarkingVisibility <> value Then _FENodesMarkingVisibility = value : OnPropertyChanged("FENodesMarkingVisibility")
        End Set
    End Property

    ''' <summary>
    ''' The notification names are the property names as spelled, "LoadsVisibilty" and
    ''' "DeformationValuesVisibilty", so listeners must compare against those exact strings.
    ''' </summary>
    Public Property LoadsVisibilty As Boolean
        Get
            Return _LoadsVisibilty
        End Get
        Set(ByVal value As Boolean)
            If _LoadsVisibilty <> value Then _LoadsVisibilty = value : OnPropertyChanged("LoadsVisibilty")
        End Set
    End Property


    ''' <summary>
    ''' Visibility of DeformationValues
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DeformationValuesVisibilty As Boolean
        Get
            Return _DeformationValuesVisibilty
        End Get
        Set(ByVal value As Boolean)
            If _DeformationValuesVisibilty <> value Then _DeformationValuesVisibilty = value : OnPropertyChanged("DeformationValuesVisibilty")
        End Set
    End Property

#End Region 'Public Properties

#Region "Protected Methods"

    ''' <summary>
    ''' RaiseEvent calls the handlers synchronously on the caller's thread, so they run before the
    ''' setter returns. With no subscribers it does nothing. The method is Protected so derived
    ''' classes can raise notifications for their own properties.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub

#End Region 'Protected Methods

End Class
