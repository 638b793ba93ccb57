Imports System.ComponentModel
Imports FentaVan.Extensions
Imports HIT.Contract

''' <summary>
''' HitDatenBank Zugriff auf Basis einer MDB (Access) Datei
''' </summary>
''' <remarks></remarks>
Friend Class DBDesignCode
    Implements IHitDataBase

    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Used to find the current view in GetPosition and for GetService, so it must be assigned
    ''' before Refresh runs in the constructor.
    ''' </summary>
    Private ReadOnly m_serviceProvider As IServiceProvider

    ''' <summary>
    ''' Gets the Name of this Instance.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Name As String Implements IHitDataBase.Name
        Get
            ' This uses the runtime type, so a derived design code class reports its own class
            ' name, not DBDesignCode.
            Return Me.GetType.Name
        End Get
    End Property

    Public ReadOnly Property CheckSumProvider As ICheckSumProvider Implements IHitDataBase.CheckSumProvider
        Get
            ' Reading this property on this class always throws InvalidOperationException, so
            ' callers must not touch it unless a derived class provides a checksum provider.
            Throw New InvalidOperationException
        End Get
    End Property

    '---------------------------------
    ' local variables
    '---------------------------------

    ''' <summary>
    ''' the <seealso cref="HIT.Project.HitPosition"/>
    ''' </summary>
    ''' <remarks></remarks>
    Private m_position As Project.HitPosition

    ''' <summary>
    ''' used to hold pre-loaded datasets
    ''' </summary>
    ''' <remarks></remarks>
    Protected ds As DataSet = New DataSet

    ''' <summary>
    ''' stellt fest, ob die Datenverbindungen offen gehalten werden sollen oder nicht
    ''' </summary>
    ''' <remarks></remarks>
    Private _DataBaseHoldOpen As Boolean = True 'Default: True

    ''' <summary>
    ''' HIT.2 elements stay hidden until a caller sets AllowHIT2 to True.
    ''' </summary>
    Private _allowHIT2 As Boolean = False

    ''' <summary>
    ''' stellt fest, ob die Datenverbindungen offen gehalten werden sollen oder nicht
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataBaseHoldOpen As Boolean Implements IHitDataBase.DataBaseHoldOpen
        Get
            Return Me._DataBaseHoldOpen
        End Get
        Set(ByVal value As Boolean)
            Me._DataBaseHoldOpen = value
        End Set
    End Property

    Private m_dataElementFactory As IHitDataElementFactory = Nothing
    Private ReadOnly Property IHitDataBase_DataElementFactory As IHitDataElementFactory Implements IHitDataBase.DataElementFactory
        Get
            Return m_dataElementFactory
        End Get
    End Property

    ''' <summary>
    ''' Verfügbarkeit von HIT.2Elementen in der Anzeige festlegen (nur bei Fahrzeuglast)
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Property AllowHIT2 As Boolean Implements IHitDataBase.AllowHIT2
        Get
            Return Me._allowHIT2
        End Get
        Set(ByVal value As Boolean)
            Me._allowHIT2 = value
        End Set
    End Property

    ''' <summary>
    ''' Bestimmt, welche Elementfactory verwendet werden soll
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataElementFactory As IHitDataElementFactory
        Get
            Return m_dataElementFactory
        End Get
        Set(value As IHitDataElementFactory)
            ' Assigning the same factory instance again returns early, so PropertyChanged is
            ' raised only for a real change.
            If (Object.ReferenceEquals(value, m_dataElementFactory)) Then
                Return
            End If
            m_dataElementFactory = value
            firePropertyChanged("DataElementFactory")
        End Set
    End Property

#Region "ConnectionString"

    ''' <summary>
    ''' The order matters here. The service provider is stored first because Refresh reads the
    ''' current view through it. Position is Overridable, so a derived override runs before the
    ''' derived constructor body has run. Listeners cannot subscribe before the constructor
    ''' ends, so the factory change event raised here reaches no handler.
    ''' </summary>
    Sub New(serviceProvider As IServiceProvider, connectionString As String)
        m_serviceProvider = serviceProvider
        Me._ConnectionString = connectionString
        Me.Refresh()
        ' With the user's own elements registered, the catalogue names are asked first, then the own elements.
        Dim custom = TryCast(serviceProvider?.GetService(GetType(ICustomHit2ElementProviderService)), ICustomHit2ElementProviderService)
        If custom Is Nothing Then
            Me.DataElementFactory = New Elements.Factories.StrictNameHitDataElementFactory
        Else
            Me.DataElementFactory = New CustomDataElementFactory(New Elements.Factories.StrictNameHitDataElementFactory, New CustomElementAdapter(custom)) With {.SearchPattern = ECustomElementNameSearchPattern.Unlimited}
        End If
    End Sub

    ''' <summary>
    ''' Gets the current connection-string
    ''' </summary>
    ''' <value></value>
    ''' <returns>The current connection-string</returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property ConnectionString As String
        Get
            Return Me._ConnectionString
        End Get
    End Property
    Private _ConnectionString As String

    ''' <summary>
    ''' Returns the Name of the Instance file
    ''' where the database information will be stored
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property DataBaseFileName As String
        Get
            Return Me._DataBaseFileName
        End Get
        Set(value As String)
            Me._DataBaseFileName = value
        End Set
    End Property
    Private _DataBaseFileName As String = System.String.Empty

#End Region

    '---------------------------------
    ' methods
    '---------------------------------

    Private Function IHitDataBase_GetDataBaseFileInfo(designCodeID As String) As IO.FileInfo Implements IHitDataBase.GetDataBaseFileInfo
        Return GetDataBaseFileInfo(designCodeID)
    End Function

    ''' <summary>
    ''' gibt den Dateinamen zurück
    ''' </summary>
    ''' <param name="designCodeID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataBaseFileInfo(designCodeID As String) As IO.FileInfo
        Dim dbFileInfo As IO.FileInfo = Nothing
        ' The lookup database is always HIT.mdb in the Data folder, whatever the instance
        ' connection string is. Using disposes the connection even when the query throws.
        Using conn As JetOleDb.OleDbConnection = CreateJetConnection(IO.Path.Combine(ProgramProperties.DatabaseDirectory, "Data", "HIT.mdb"))
            conn.Open()
            ' The data file name from the query is resolved against the same Data folder. The
            ' shared method does not depend on any instance state.
            dbFileInfo = New IO.FileInfo(IO.Path.Combine(ProgramProperties.DatabaseDirectory, "Data", conn.qryDataBaseFiles(designCodeID).DataFile))
            conn.Close()
        End Using
        Return dbFileInfo
    End Function

    Protected Function GetService(Of T As Class)() As T
        Return Me.m_serviceProvider.GetService(Of T)()
    End Function

    Public Sub Refresh()
        ' Position becomes Nothing when there is no view controller or the view model is not a
        ' HitPosition.
        Me.Position = GetPosition()
    End Sub

    ''' <summary>
    ''' gets the current Project Position from the current view.
    ''' </summary>
    ''' <returns></returns>
    Protected Function GetPosition() As Project.HitPosition
        Dim result As Project.HitPosition = Nothing
        Dim view As SellaVia.Common.IViewController = Me.m_serviceProvider.GetService(Of SellaVia.Common.IViewController)()
        If Not Object.ReferenceEquals(view, Nothing) Then
            ' TryCast yields Nothing instead of throwing when the model is some other type.
            result = TryCast(view.Model, Project.HitPosition)
        End If

        Return result
    End Function


    ''' <summary>
    ''' Bestimmt den HitTyp anhand von Momentenbeanspruchung und Querkraftbeanspruchung
    ''' </summary>
    ''' <param name="m">Moment</param>
    ''' <param name="q">Querkraft</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHitType(m As Double, q As Double) As String
        ' The moment is compared exactly with zero, and -0.0 counts as zero. For m = 0 the
        ' sign of q decides the type: q = -5 gives "+-BQ", while q = 0 or q = 5 gives "BQ".
        If m = 0.0# Then
            If q < 0.0# Then
                Return "+-BQ"
            Else
                Return "BQ"
            End If
        Else
            ' Only a negative moment reads Position, so Position must not be Nothing in that
            ' case. A NaN moment fails both comparisons and returns "BD".
            If m < 0.0# Then
                ' Slab types other than Ceiling and Panel fall through to the empty string
                ' below.
                Select Case Position.GeneralStatements.SlabType
                    Case Project.SlabType.CastInSituSlab
                        Return "BX"
                    Case Project.SlabType.PrefabricatedSlab
                        Return "BF"
                End Select
            Else
                Return "BD"
            End If
        End If

        Return System.String.Empty
    End Function

    ''' <summary>
    ''' gibt die Elementlänge
    ''' </summary>
    ''' <param name="elementGroup"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetElementLength(elementGroup As String) As Double

        ' The method returns 0 when the geometry table has not been loaded into ds, so 0 means
        ' "no length known".
        If Not ds.Tables.Contains("ElementGeometry") Then
            Return 0.0
        End If

        ' Single quotes are doubled to escape them in the DataTable.Select filter, so the
        ' group A'B becomes the filter ElementType='A''B'.
        Dim rows As DataRow() = ds.Tables("ElementGeometry").Select(System.String.Format("ElementType='{0}'", Replace(elementGroup, "'", "''")))

        If rows.Length = 0 Then
            Return 0.0
        End If

        ' When several rows match, only the first is used. A DBNull length makes CDbl throw
        ' InvalidCastException.
        Dim length As Double = CDbl(rows(0).Item("Length"))

        Return length

    End Function

    ''' <summary>
    ''' Verbindungen schließen
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub ConnectionClose()
        'verbindungen zur Datenbank nach jedem öffnen unmittelbar wieder schließen.
        If Not Me._DataBaseHoldOpen Then
            ' When DataBaseHoldOpen is True, connections stay open until DataBaseClose is
            ' called explicitly. The base DataBaseClose does nothing, so derived classes must
            ' override it to release anything.
            Me.DataBaseClose()
        End If
    End Sub

    ''' <summary>
    ''' schließt Datenbankverbindungen
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub DataBaseClose() Implements Contract.IHitDataBase.DataBaseClose

    End Sub

    ''' <summary>
    ''' gibt das entsprechende <see cref="Contract.ISelectableHitElement"/> zurück
    ''' </summary>
    ''' <param name="typeGroup">the name of the type group</param>
    ''' <param name="h">Bauteilh&ouml;he in mm</param>
    ''' <param name="m">Moment pro Meter Bauteilbreite in kNm</param>
    ''' <param name="q">Querkraft pro Meter Bauteilbreite in kN</param>
    ''' <param name="fireRes">Feuerwiderstand in ganzen Minuten bzw. "F0"</param>
    ''' <param name="incTopCover">zus&auml;tzliche Betondeckung in mm</param>
    ''' <param name="incTopCoverConstructive">zus&auml;tzliche Betondeckung bei konstruktiver Bewehrung in mm</param>
    ''' <remarks></remarks>
    Public Overridable Function GetSelectableElement(ByVal typeGroup As String, ByVal h As Double, ByVal m As Double, ByVal q As Double, ByVal fireRes As String, ByVal incTopCover As Integer, ByVal incTopCoverConstructive As Integer) As Contract.ISelectableHitElement Implements IHitDataBase.GetSelectableElement
        ' The base class has no element data and always returns Nothing. Derived design codes
        ' override this method.
        Return Nothing

    End Function

    ''' <summary>
    ''' gets the corresponding element
    ''' </summary>
    ''' <param name="h">the height of the component</param>
    ''' <param name="m">the acting moment</param>
    ''' <param name="q">the acting shear force</param>
    ''' <param name="fireRes">the fire resistance</param>
    ''' <param name="incTopCover">the increased fire cover</param>
    ''' <param name="incTopCoverConstructive">the increased fire cover for constructive reinforcement</param>
    ''' <returns></returns>
    Public Function GetSelectableElement(h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As HIT.Contract.ISelectableHitElement Implements Contract.IHitDataBase.GetSelectableElement
        Dim hitType As String = Me.GetHitType(m, q)
        ' The type group is derived from m and q through GetHitType. The call goes to the
        ' Overridable overload, so the derived class does the lookup.
        Return Me.GetSelectableElement(hitType, h, m, q, fireRes, incTopCover, incTopCoverConstructive)
    End Function

    ''' <summary>
    ''' Gets the corresponding element from the database
    ''' </summary>
    ''' <param name="h">the height of the component</param>
    ''' <param name="length">the length of the component</param>
    ''' <param name="m">the acting moment</param>
    ''' <param name="q">the acting shear force</param>
    ''' <param name="fireRes">the fire resistance</param>
    ''' <param name="incTopCover">the increased fire cover</param>
    ''' <param name="incTopCoverConstructive">the increased fire cover for constructive reinforcement</param>
    ''' <returns></returns>
    Public Function GetSelectableElement(h As Double, length As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As HIT.Contract.ISelectableHitElement Implements Contract.IHitDataBase.GetSelectableElement
        Dim hitType As String = Me.GetHitType(m, q)
        ' The type group is derived from m and q through GetHitType, as in the overload
        ' without a length.
        Return Me.GetSelectableElement(hitType, h, length, m, q, fireRes, incTopCover, incTopCoverConstructive)
    End Function

    ''' <summary>
    ''' gets the corresponding element from the database
    ''' </summary>
    ''' <param name="typeGroup"></param>
    ''' <param name="h">the height of the component</param>
    ''' <param name="length">the length of the component</param>
    ''' <param name="m">the acting moment</param>
    ''' <param name="q">the acting shear force</param>
    ''' <param name="fireRes">the fire resistance</param>
    ''' <param name="incTopCover">the increased fire cover</param>
    ''' <param name="incTopCoverConstructive">the increased fire cover for constructive reinforcement</param>
    ''' <returns></returns>
    <Obsolete("Wurde für HIT1-Elemente verwendet!")>
    Public Function GetSelectableElement(typeGroup As String, h As Double, length As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As HIT.Contract.ISelectableHitElement Implements Contract.IHitDataBase.GetSelectableElement
        Return Nothing

    End Function

    ''' <summary>
    ''' gibt die Vergleichszeilen zurück
    ''' </summary>
    ''' <param name="hitType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function ElementNotationIsMatch(hitType As String) As Boolean Implements Contract.IHitDataBase.ElementNotationIsMatch
        ' The base class matches no notation, and derived classes override this method.
        Return False
    End Function

    ''' <summary>
    ''' der Baustellenbewehrungsbereich wird bestimmt
    ''' </summary>
    ''' <param name="hitType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetBuildingSiteReinforcement(hitType As String) As Contract.IBuildingSiteReinforcement Implements Contract.IHitDataBase.GetBuildingSiteReinforcement
        Return Nothing
    End Function

    ''' <summary>
    ''' gibt die aktuelle Datenbankdatei zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataBaseFileName() As String Implements Contract.IHitDataBase.GetDataBaseFileName
        Return Me.DataBaseFileName
    End Function

    ''' <summary>
    ''' gibt die Vermörtelung in mm zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetPreCamper(element As Contract.IHitElement, lk As Double, med As Double) As Double Implements Contract.IHitDataBase.GetPrecamper
        Return 0.0#
    End Function

    ''' <summary>
    ''' ist in Abhängigkeit vom aktuellen Position.GeneralStatements.Standard
    ''' </summary>
    ''' <param name="hitType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IsHitTypeAvailable(hitType As String) As Boolean Implements Contract.IHitDataBase.IsHitTypeAvailable
        ' The base class offers no hit types, and derived classes override this method.
        Return False
    End Function

    ''' <summary>
    ''' gibt lk1o in cm zurück
    ''' </summary>
    ''' <param name="slabThickness"></param>
    ''' <param name="cv"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetLk(slabThickness As Integer, ByVal cv As Integer) As Double Implements Contract.IHitDataBase.GetLk
        Return 0.0#
    End Function

    Public Overridable Function GetLk1(slabThickness As Integer, cv As Double) As Double Implements Contract.IHitDataBase.GetLk
        ' CInt rounds to the nearest integer, with halves going to the even number, so a cv of
        ' 2.5 becomes 2 and 3.5 becomes 4 before GetLk is called.
        Return GetLk(slabThickness, CInt(cv))
    End Function

    ''' <summary>
    ''' It is multilingual enabled.
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetElement(args As Contract.IHITDataArguments) As Contract.IHitElement Implements Contract.IHitDataBase.GetElement
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the corresponding element from the database
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetSelectableElement(args As Contract.IHITDataArguments) As Contract.ISelectableHitElement Implements Contract.IHitDataBase.GetSelectableElement
        Return Nothing
    End Function

    ''' <summary>
    ''' The constructor sets this property through Refresh, and later calls to Refresh replace
    ''' it with the model of the current view.
    ''' </summary>
    Public Overridable Property Position As HIT.Project.HitPosition
        Get
            Return Me.m_position
        End Get
        Set(value As HIT.Project.HitPosition)
            Me.m_position = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the corresponding element from the database
    ''' </summary>
    ''' <param name="typeGroup"></param>
    ''' <param name="h">the height of the component</param>
    ''' <param name="m">the acting moment</param>
    ''' <param name="q">the acting shear force</param>
    ''' <param name="fireRes">the fire resistance</param>
    ''' <param name="incTopCover">the increased fire cover</param>
    ''' <param name="incTopCoverConstructive">the increased fire cover for constructive reinforcement</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function GetSelectableHIT2Element(typeGroup As String, h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As HIT.Contract.ISelectableHitElement
        Return Nothing
    End Function

#Region "Events"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub firePropertyChanged(propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, and handlers run on the calling
        ' thread.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
#End Region

End Class
