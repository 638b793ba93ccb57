' Acts as the IHitDataBase service by forwarding almost every call to a design-code-specific
' provider held in _DBase, and swaps that provider when the model changes. The container first
' calls OnContainerLoadFinished, which creates the connection factory and attaches this object as
' a view. From then on, model property changes call setDataBase, which reads the current design
' code, closes the current provider and replaces it only if its connection string differs. Until
' the first such change, and after Dispose, _DBase is Nothing. Most forwarding members then throw
' NullReferenceException, while DataElementFactory, GetLk and GetDataBaseFileInfo handle that
' case. Each provider switch is announced with a PropertyChanged event.
Imports HIT.Contract
Imports HIT.Data.Contracts
Imports SellaVia.Common
Imports HIT.Data.Custom
Imports HIT.Data.Selection
Imports HIT.Data.Graphic.Contracts
Imports HIT.Data.Elements
Imports SellaVia.Services
Imports System.ComponentModel
Imports System.IO
Imports FentaVan.Extensions
Imports HIT.Project
Public Class HitDataBase
    Implements IHitDataBase
    Implements IView
    Implements IDelayLoadService
    Implements IDisposable




    ''' <summary>
    ''' Created in OnContainerLoadFinished. setDataBase depends on it, so a model change before the
    ''' container has finished loading would fail.
    ''' </summary>
    Private m_dbFactory As DesignCodeConnectionFactory
    Private m_disposedValue As Boolean ' So ermitteln Sie redundante Aufrufe "Dispose".
    ''' <summary>
    ''' The provider that receives every forwarded call. It is Nothing before the first setDataBase,
    ''' after an unknown design code, and after Dispose.
    ''' </summary>
    Private _DBase As IHitDataBase

    Private _DesignCode As String = String.Empty

    Private _ViewController As IViewController
    ''' <summary>
    ''' Its DataBase is kept pointing at the current provider by setDataBase.
    ''' </summary>
    Private m_checksumProvider As ICheckSumProvider = New MD5ChecksumProvider()
    Private m_serviceContainer As IServiceProvider

#Region "Properties"
    Public ReadOnly Property Name As String Implements IService.Name
        Get
            Return Me.[GetType]().Name
        End Get
    End Property


    Public ReadOnly Property CheckSumProvider As ICheckSumProvider Implements IHitDataBase.CheckSumProvider
        Get
            Return m_checksumProvider
        End Get
    End Property

    Public ReadOnly Property DataElementFactory As IHitDataElementFactory Implements IHitDataBase.DataElementFactory
        Get
            ' Returns Nothing rather than throwing when no provider is loaded yet.
            Return If(Me._DBase Is Nothing, Nothing, Me._DBase.DataElementFactory)
        End Get
    End Property

#End Region
    Public Function GetElement(args As IHITDataArguments) As IHitElement Implements IHitDataBase.GetElement

        Return Me._DBase.GetElement(args)
    End Function


    Public Function GetSelectableElement(h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement Implements IHitDataBase.GetSelectableElement

        Return Me._DBase.GetSelectableElement(h, m, q, fireRes, incTopCover, incTopCoverConstructive)
    End Function

    Public Function GetSelectableElement(typeGroup As String, h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement Implements IHitDataBase.GetSelectableElement

        Return Me._DBase.GetSelectableElement(typeGroup, h, m, q, fireRes, incTopCover, incTopCoverConstructive)
    End Function

    ''' <summary>
    ''' The overload that also takes an element length, forwarded with all arguments in order.
    ''' </summary>
    Public Function GetSelectableElement1(h As Double, length As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement Implements IHitDataBase.GetSelectableElement

        Return Me._DBase.GetSelectableElement(h, length, m, q, fireRes, incTopCover, incTopCoverConstructive)
    End Function


    Public Function GetSelectableElement(typeGroup As String, h As Double, length As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement Implements IHitDataBase.GetSelectableElement

        Return Me._DBase.GetSelectableElement(typeGroup, h, length, m, q, fireRes, incTopCover, incTopCoverConstructive)
    End Function

    Public Function GetSelectableElement(args As IHITDataArguments) As ISelectableHitElement Implements IHitDataBase.GetSelectableElement
        Return Me._DBase.GetSelectableElement(args)
    End Function

    Public Function ElementNotationIsMatch(hitType As String) As Boolean Implements IHitDataBase.ElementNotationIsMatch
        Return Me._DBase.ElementNotationIsMatch(hitType)
    End Function
    Public Function GetBuildingSiteReinforcement(hitType As String) As IBuildingSiteReinforcement Implements IHitDataBase.GetBuildingSiteReinforcement
        Return Me._DBase.GetBuildingSiteReinforcement(hitType)
    End Function

    Public Function IsHitTypeAvailable(hitType As String) As Boolean Implements IHitDataBase.IsHitTypeAvailable
        Return Me._DBase.IsHitTypeAvailable(hitType)
    End Function

    Public Property AllowHIT2 As Boolean Implements IHitDataBase.AllowHIT2
        Get
            Return Me._DBase.AllowHIT2
        End Get

        Set(value As Boolean)
            ' Writes and notifies only on a real change, so setting the same value raises no
            ' event.
            If Me._DBase.AllowHIT2 <> value Then
                Me._DBase.AllowHIT2 = value
                firePropertyChanged("AllowHIT2")
            End If
        End Set
    End Property
#Region "IDisposable Support"

    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie den Bereinigungscode im Dispose(disposing As Boolean)-Überladung ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' Die Sub wird von "Dispose" aufgerufen.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes a second Dispose a no-op. It is also set when called with disposing
        ' False, where nothing is released.
        If Not Me.m_disposedValue Then
            If disposing Then
                If Not _ViewController Is Nothing Then
                    ' Detaching stops the controller from calling ModelPropertyChanged on a
                    ' disposed object.
                    _ViewController.Detach(Me)
                End If
                _ViewController = Nothing
                m_checksumProvider = Nothing
                If Not _DBase Is Nothing Then
                    Me._DBase.DataBaseClose()
                End If
                _DBase = Nothing

            End If
        End If
        Me.m_disposedValue = True
    End Sub
#End Region

    Public Sub OnContainerLoadFinished(ByVal container As IServiceProvider) Implements IDelayLoadService.OnContainerLoadFinished
        m_serviceContainer = container
        m_dbFactory = New DesignCodeConnectionFactory(container)

        _ViewController = container.GetService(Of IViewController)()
        _ViewController.Attach(Me)

    End Sub
    Public Sub ModelPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) _
        Implements IView.ModelPropertyChanged
        ' Names may be dotted paths, and only the last segment counts. For example,
        ' "GeneralStatements.DesignCode" splits to {"GeneralStatements","DesignCode"} and matches
        ' "DesignCode". A name without dots matches as it is.
        Dim words() As String = e.PropertyName.Split(CChar("."))
        Dim lastWord As String = words(words.GetUpperBound(0))
        Select Case lastWord
            Case "IModel", "DesignCode"
                setDataBase()
            ' Concrete and cover changes also rebuild the provider, through the same path as a
            ' design-code change.
            Case "Concrete", "ConcreteSlab", "nomC"
                setDataBase()
        End Select
    End Sub

    Private Sub setDataBase()
        ' The model must be a HitPosition, otherwise the cast throws InvalidCastException.
        _DesignCode = CType(_ViewController.Model, HitPosition).GeneralStatements.DesignCode
        ' The current provider is closed on every call, whether or not it ends up being replaced.
        If _DBase IsNot Nothing Then _DBase.DataBaseClose()

        If _DBase Is Nothing Then
            ' GetConnection returns Nothing for an unknown code, so _DBase can stay Nothing here
            ' and the next call tries again.
            _DBase = Me.m_dbFactory.GetConnection(_DesignCode)
        Else
            ' A DBDesignCode provider is replaced only when the new code maps to a different file.
            ' Two codes sharing one capacity file keep the existing instance and its subclass. An
            ' unknown code yields a Nothing connection string, which differs, so _DBase becomes
            ' Nothing.
            If TypeOf _DBase Is DBDesignCode Then
                Dim d As DBDesignCode = DirectCast(_DBase, DBDesignCode)
                Dim newConnection = Me.m_dbFactory.GetConnectionString(_DesignCode)
                If Not d.ConnectionString = newConnection Then

                    _DBase = Me.m_dbFactory.GetConnection(_DesignCode)
                End If

            End If
        End If
        ' The provider in use (a new one too) gets the current position, which its searches read.
        If TypeOf _DBase Is DBDesignCode Then DirectCast(_DBase, DBDesignCode).Position = DirectCast(_ViewController.Model, HitPosition)

        If Me.m_checksumProvider IsNot Nothing Then
            ' Keeps checksums computed against whichever provider is now current, including
            ' Nothing.
            m_checksumProvider.DataBase = _DBase
        End If

        ' An empty property name tells listeners that all properties may have changed.
        firePropertyChanged("")
    End Sub

    Public Function GetDataBaseFileName() As String Implements IHitDataBase.GetDataBaseFileName
        ' Forwards without a null check, so this throws while no provider is loaded.
        Return Me._DBase.GetDataBaseFileName()
    End Function

    Public Function GetPreCamper(element As IHitElement, lk As Double, med As Double) As Double Implements IHitDataBase.GetPreCamper
        Return Me._DBase.GetPreCamper(element, lk, med)
    End Function

    Public Sub DataBaseClose() Implements IHitDataBase.DataBaseClose
        Me._DBase.DataBaseClose()
    End Sub

    Public Property DataBaseHoldOpen As Boolean Implements IHitDataBase.DataBaseHoldOpen
        Get
            Return Me._DBase.DataBaseHoldOpen
        End Get

        Set(value As Boolean)
            Me._DBase.DataBaseHoldOpen = value
        End Set
    End Property


    Public Function GetLk(slabThickness As Integer, cv As Integer) As Double Implements IHitDataBase.GetLk
        If _DBase Is Nothing Then
            ' In a Double function, Nothing converts to 0.0, so callers get 0 when no provider is
            ' loaded.
            Return Nothing
        End If

        Return Me._DBase.GetLk(slabThickness, cv)
    End Function

    ''' <summary>
    ''' Same lookup as GetLk, but with a fractional cover value.
    ''' </summary>
    Public Function GetLk1(slabThickness As Integer, cv As Double) As Double Implements IHitDataBase.GetLk
        If _DBase Is Nothing Then
            Return Nothing
        End If

        Return Me._DBase.GetLk(slabThickness, cv)
    End Function

#Region "INotifyPropertyChanged Member"

    Public Event PropertyChanged As PropertyChangedEventHandler _
        Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub firePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

    Public Function GetDataBaseFileInfo(designCodeID As String) As FileInfo Implements IHitDataBase.GetDataBaseFileInfo
        If _DBase Is Nothing Then
            ' Without a provider, falls back to the shared lookup on DBDesignCode, so file info is
            ' available before any design code is set.
            Return DBDesignCode.GetDataBaseFileInfo(designCodeID)
        Else
            Return _DBase.GetDataBaseFileInfo(designCodeID)
        End If
    End Function
End Class
