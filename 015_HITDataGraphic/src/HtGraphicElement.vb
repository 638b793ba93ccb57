' Builds the list of drawable items for one element and parses the element-name format that the
' rest of the list depends on. HTGraphicElement gets an HTDataElement from HTElementProvider,
' either from a type string or from an existing element's Type. Each constructor ends in
' FillItemList, which opens a database connection, adds a PolystyrolFoam item, asks the
' tension-bar and shear-reinforcement factories for their items, and closes the connection in
' Finally. The factories and GetCurrentPosition need the service provider to return a view
' controller whose Model is a HitPosition.
Imports HIT.Contract
Imports HIT.Data.Graphic.Sc
Imports HIT.Data.Graphic.Contracts
Imports HIT.Project
Imports JetOleDb
Imports System.IO
Imports SellaVia.Common
Imports FentaVan.Extensions

Public Class HTGraphicElement
    Implements IGraphicElement
    Dim m_baseInfo As BaseInfo = Nothing
    ''' <summary>
    ''' Liste aller Items des Elements
    ''' </summary>
    Dim _ItemList As New List(Of IGraphicItem)
    ''' <summary>
    ''' Logisches Element mit ALLEN Informationen -> siehe EF "Data.Element"
    ''' </summary>
    Dim _Element As IHTElement
    ''' <summary>
    ''' Element aus der Millaneous freischaltbar
    ''' </summary>
    ReadOnly m_dataElement As IHTDataElement
    Private _connectionString As String
    Private _fileName As String = "HITGraphicElements.mdb"
    ''' <summary>
    ''' Created again by InitDataBase on each FillItemList call and disposed at the end of that
    ''' call, so it can only be used while a constructor runs.
    ''' </summary>
    Private _conn As OleDbConnection
    Private Class TypeArgs
        Implements IHITTypeDataArguments
        Private _type As String = String.Empty

        Public Property Type As String Implements IHITTypeDataArguments.Type
            Get
                Return _type
            End Get
            Set(value As String)
                _type = value
            End Set
        End Property
    End Class
    Dim _TypeArgs As New TypeArgs
    Private ReadOnly m_serviceProvider As IServiceProvider
    ''' <summary>
    ''' The type must match HTElementProvider's pattern, e.g. "HIT-SP HT3-20-035", because
    ''' m_dataElement's members are read right after it is resolved.
    ''' </summary>
    Public Sub New(type As String, serviceProvider As IServiceProvider)
        If serviceProvider Is Nothing Then
            Throw New ArgumentNullException("serviceProvider")
        End If
        m_serviceProvider = serviceProvider
        Dim provider As New HTElementProvider()
        ' For "HIT-SP HT3-20-035" this gives HtType 3, InsulatingWidth SP, Height 200 and Length
        ' 150.
        m_dataElement = If(provider.CanProvide(type), provider.Provide(type), Nothing)
        _TypeArgs.Type = type
        Dim eleFactory As New HtElementFactory
        _Element = eleFactory.Create(m_dataElement.HtType, m_dataElement.InsulatingWidth, m_dataElement.Height)
        m_baseInfo = New BaseInfo(_Element, type)
        FillItemList()
    End Sub
    Public Sub New(element As IHTElement, serviceProvider As IServiceProvider)

        If serviceProvider Is Nothing Then
            Throw New ArgumentNullException("serviceProvider")
        End If
        m_serviceProvider = serviceProvider
        If element Is Nothing Then
            Throw New ArgumentNullException("element")
        End If
        _Element = element
        m_baseInfo = New BaseInfo(_Element)

        Dim provider As New HTElementProvider()
        ' element.Type must also match the pattern, because FillItemList reads m_dataElement
        ' without checking it.
        m_dataElement = If(provider.CanProvide(element.Type), provider.Provide(element.Type), Nothing)

        FillItemList()
    End Sub
    Private Sub InitDataBase()
        Dim viewController As IViewController = m_serviceProvider.GetService(Of IViewController)()
        If Not viewController Is Nothing Then
            Dim position As HitPosition = CType(viewController.Model, HitPosition)
            _fileName = "HITGraphicElements.mdb"
        End If
        _connectionString =
            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(ProgramProperties.DatabaseDirectory,
                                                                           "Data",
                                                                           _fileName) & ";Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;"
        ' Only created here; FillItemList opens it.
        _conn = New OleDbConnection(_connectionString)
    End Sub
    Private Sub FillItemList()
        InitDataBase()
        ' Open is called before Try, so if Open throws, the Finally block is not entered and the
        ' exception leaves the constructor.
        _conn.Open()
        Try

        ' Foam width depends only on insulating width: SP gives 120 and anything else (HP) gives
        ' 80. For "HIT-SP HT3-20-035" the foam is 150 long, 120 wide and 200 high.
        Dim tl As Double = If(m_dataElement.InsulatingWidth = EInsulatingWidth.SP, 120, 80)
        _ItemList.Add(New PolystyrolFoam(m_dataElement.Length, tl, m_dataElement.Height))

        ' Must run while _conn is open, because both factories are handed this connection.
        FillItemsByMaintype()

        Finally
            _conn.Close()
            _conn.Dispose()
        End Try

    End Sub
    Private Sub FillItemsByMaintype()
        ' MainType from HTElementProvider is always "HT" plus a digit, so both lookups run for
        ' every parsed element. The tension bar is added before the shear reinforcement.
        If m_dataElement.MainType.StartsWith("HT") Then
            GetTensionBarsHT()
            GetShearReinforcementHT()
        End If
    End Sub
    Private Sub GetTensionBarsHT()
        Dim pos As HitPosition = GetCurrentPosition()

        Dim tensionBar As IGraphicItem = Nothing
        ' The factory is disposed here, but the connection stays open for the shear-reinforcement
        ' lookup that follows.
        Using factory As New HIT2TensionBarFactory(_conn, m_serviceProvider)
            tensionBar = factory.createTensionBarHT(pos, m_dataElement)
        End Using
        ' A missing result is skipped, so the list can end up holding only the foam item.
        If Not tensionBar Is Nothing Then
            _ItemList.Add(tensionBar)
        End If

    End Sub
    Private Sub GetShearReinforcementHT()
        Dim pos As HitPosition = GetCurrentPosition()

        Dim shearReinforcement As IGraphicItem = Nothing

        Using factory As New HIT2ShearReinforcementFactory(_conn, m_serviceProvider)
            shearReinforcement = factory.CreateShearReinforcementHT(pos, m_dataElement)
        End Using

        If Not shearReinforcement Is Nothing Then _ItemList.Add(shearReinforcement)

    End Sub
    ''' <summary>
    ''' Queries the service provider on each call. It throws InvalidOperationException when there is
    ''' no view controller or no model, and CType throws InvalidCastException when the model is not
    ''' a HitPosition.
    ''' </summary>
    Private Function GetCurrentPosition() As HitPosition
        Dim viewController As IViewController = m_serviceProvider.GetService(Of IViewController)()
        If Object.ReferenceEquals(viewController, Nothing) Then
            Throw New InvalidOperationException("ViewController kann nicht ermittelt werden.")
        End If
        Dim model As IModel = viewController.Model
        If Object.ReferenceEquals(model, Nothing) Then
            Throw New InvalidOperationException("Das Model des ViewControllers ist null.")
        End If
        Return CType(model, HitPosition)
    End Function

    Public ReadOnly Property BaseInfo As IBaseInfo Implements IGraphicElement.BaseInfo
        Get
            Return m_baseInfo
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so a caller who changes it changes this element's items.
    ''' </summary>
    Public ReadOnly Property Items As List(Of IGraphicItem) Implements IGraphicElement.Items
        Get
            Return _ItemList
        End Get
    End Property
End Class

Public Class HTElementProvider
    Implements IHTDataElementProvider

    ''' <summary>
    ''' Lazy builds the regex once per provider, on first use. Each HTGraphicElement constructor
    ''' creates its own provider.
    ''' </summary>
    Private ReadOnly m_regex As New Lazy(Of Text.RegularExpressions.Regex)(AddressOf createRegex)

    ''' <summary>
    ''' The pattern is anchored only at the start and is case-sensitive, so trailing text is
    ''' accepted but "hit-sp ..." is rejected.
    ''' </summary>
    Public Function CanProvide(ByVal name As String) As Boolean Implements IHTDataElementProvider.CanProvide
        Return m_regex.Value.IsMatch(name)
    End Function

    ''' <summary>
    ''' A name that does not match throws an ArgumentException with no message.
    ''' </summary>
    Public Function Provide(ByVal name As String) As IHTDataElement Implements IHTDataElementProvider.Provide
        If Not CanProvide(name) Then
            Throw New ArgumentException
        End If
        Return createHTDataElement(m_regex.Value.Match(name))
    End Function
    Protected Function createRegex() As Text.RegularExpressions.Regex
        Return New Text.RegularExpressions.Regex("^(?<Prefix>HIT)-(?<JointWidth>HP|SP) HT(?<HtType>\d)-(?<Height>\d\d)-(?<ConcreteCover>\d\d\d)")
    End Function
    Protected Function createHTDataElement(ByVal match As Text.RegularExpressions.Match) As HTDataElement
        ' \d allows a single digit only. The digits 0 and 6–9 match the pattern but have no Case
        ' below, so all bar counts and diameters stay 0.
        Dim ht As Integer = Integer.Parse(match.Groups("HtType").Value)
        Dim mainType As String = String.Format("HT{0}", ht)
        ' An HP joint gives length 100 and an SP joint gives 150.
        Dim length As Double = If(match.Groups("JointWidth").Value = "HP", 100, 150)
        Dim tensionBars As Integer
        Dim shearBars As Integer
        Dim tensionBarDiameter As Integer
        Dim shearBarDiameter As Integer

        ' Example: HT4 gives one tension bar of diameter 12 and two shear bars of diameter 8. HT1
        ' has no tension bar, and HT2 has no shear bars.
        Select Case ht
            Case 1
                shearBars = 2
                shearBarDiameter = 8
            Case 2
                tensionBars = 1
                tensionBarDiameter = 10
            Case 3
                tensionBars = 1
                shearBars = 2
                tensionBarDiameter = 10
                shearBarDiameter = 8
            Case 4
                tensionBars = 1
                shearBars = 2
                tensionBarDiameter = 12
                shearBarDiameter = 8
            Case 5
                tensionBars = 2
                shearBars = 2
                tensionBarDiameter = 12
                shearBarDiameter = 12
        End Select

        Return New HTDataElement _
        With {
                .Prefix = match.Groups("Prefix").Value,
                .MainType = mainType,
                .HtType = ht,
                .InsulatingWidth = [Enum].Parse(GetType(EInsulatingWidth), match.Groups("JointWidth").Value, True),
                .ConcreteCover = Double.Parse(match.Groups("ConcreteCover").Value),
                .Tensionbars = tensionBars,
                .Shearbars = shearBars,
                .TensionbarDiameter = tensionBarDiameter,
                .ShearbarDiameter = shearBarDiameter,
                .Length = length,
                .Height = Double.Parse(match.Groups("Height").Value) * 10
            }
    End Function
End Class
