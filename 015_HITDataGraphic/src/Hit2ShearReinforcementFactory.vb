' Builds the graphic shear-reinforcement bars for an element and returns them as a
' ShearReinforcementList, or Nothing when a needed lookup finds no row. Each create method first
' fixes a bar name. The name comes from an angle and a variant matched against catalog names by
' regex, from an assignment row, or from a fixed HT format. The method then reads bar positions
' from an in-memory measurement table or from plan-arrangement rows ordered by Index, and attaches
' part geometry from the database or the shared ShearbarPartProvider. Every query runs through
' execute on the one connection given to the constructor, and the constructor fills the
' dictionaries that Dispose clears.
Imports HIT.Data.Graphic.Sc.Contracts
Imports FentaVan.Extensions
Imports HIT.Contract
Imports HIT.Data.Graphic.Contracts
Imports System.Globalization
Imports JetOleDb
Imports OleDb = JetOleDb
Imports HIT.Data
Imports System.Text.RegularExpressions
Imports HIT.Project

''' <summary>
''' Holds the connection, the part provider and four lookup dictionaries for its whole life. After
''' construction the create methods can be called in any order, because none of them changes shared
''' state. createShearReinforcement is the only builder that reads the dictionaries, and it indexes
''' them directly. Once Dispose has set them to Nothing, a call to that method fails with a
''' NullReferenceException, while the database-driven builders keep working on the connection.
''' </summary>
Public Class HIT2ShearReinforcementFactory
    Implements IDisposable
#Region "Private Fields"
    ''' <summary>
    ''' Maps a diameter and an already length-scaled bar count to a list of position values, one per
    ''' bar. Every list filled in FillMeasurements has exactly BarCount entries, which
    ''' createShearReinforcement relies on when it reads entry i for bar i.
    ''' </summary>
    Private _MeasuresShearReinforcement As Dictionary(Of BarDSLDiameterCountKey, List(Of Double))
    ''' <summary>
    ''' Working angle for the SP insulating width, keyed by element height, bar diameter and CSB
    ''' type. It holds every height from 160 to 350 in steps of 10, for diameters 6, 8, 10 and 12
    ''' and for both CSB types.
    ''' </summary>
    Private _AnglesSPShearReinforcement As Dictionary(Of HeightDiameterKey, Double)
    ''' <summary>
    ''' HP counterpart of the SP angle table, filled with the same key set. The IIf in
    ''' createShearReinforcement evaluates both lookups, so a key that is present in one table must
    ''' also be present in this one.
    ''' </summary>
    Private _AnglesHPShearReinforcement As Dictionary(Of HeightDiameterKey, Double)
    ''' <summary>
    ''' Variant letter per CSB type and diameter. Only diameters 6, 8, 10 and 12 are present, so any
    ''' other diameter makes the direct lookup in createShearReinforcement throw
    ''' KeyNotFoundException instead of returning Nothing.
    ''' </summary>
    Private _VariantsShearReinforcement As Dictionary(Of CSBTypeDiameterKey, String)


    ''' <summary>
    ''' Only the obsolete IHit2Element overloads use this, to reach IHitDataBase and its
    ''' DataElementFactory when turning an element into its IHit2DataElement.
    ''' </summary>
    Private ReadOnly m_serviceProvider As IServiceProvider
    ''' <summary>
    ''' Every OleDbCommand built in this class is bound to this connection. Dispose neither closes
    ''' nor disposes it, so its lifetime stays with whoever passed it to the constructor.
    ''' </summary>
    Private ReadOnly m_connection As OleDbConnection = Nothing
    ''' <summary>
    ''' German number format used when parsing the angle out of a catalog bar name. With it a comma
    ''' decimal such as "37,5" reads as 37.5 and can equal the 37.5 values used in the angle tables
    ''' and angle queries.
    ''' </summary>
    Dim m_NumberFormatInfo_deDE As NumberFormatInfo = CultureInfo.GetCultureInfo("de-DE").NumberFormat
    ''' <summary>
    ''' Part source for the DvlDdl, ZVX, ZDX, MVXL and HT builders, which ask it for parts by main
    ''' type and bar name. The plain, DD and ZD builders still read parts through the name-based
    ''' createShearReinforcementParts query.
    ''' </summary>
    Private ReadOnly m_shearbarPartProvider As ShearbarPartProvider
    Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe

#End Region

    ''' <summary>
    ''' Stores the arguments, builds the part provider and then fills the measurement, angle and
    ''' variant dictionaries, so all lookups are complete before any create method can run. A
    ''' duplicate key in any of the Fill methods would make Dictionary.Add throw ArgumentException
    ''' and abort construction. The ByRef connection is only read here and never reassigned.
    ''' </summary>
    Public Sub New(ByRef connection As OleDbConnection,
                   ByVal serviceProvider As IServiceProvider)

        m_connection = connection.ThrowIfNull(NameOf(connection))
        m_serviceProvider = serviceProvider.ThrowIfNull(NameOf(serviceProvider))
        ' Built from the raw constructor argument rather than from m_connection; after the line
        ' above both refer to the same connection object.
        m_shearbarPartProvider = New ShearbarPartProvider(connection, False, False, False)
        FillMeasurements()
        FillAngles()
        FillVariants()
    End Sub

    ''' <summary>
    ''' Releases only the four lookup dictionaries and does not look at the disposing flag. The
    ''' connection, the service provider and the part provider are left untouched. Because of
    ''' disposedValue, a second call does nothing except set the flag to True again.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            _MeasuresShearReinforcement = Nothing
            _AnglesSPShearReinforcement = Nothing
            _AnglesHPShearReinforcement = Nothing
            _VariantsShearReinforcement = Nothing

        End If
        Me.disposedValue = True
    End Sub

    ' Dieser Code wird hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben im Bereinigungscode für Dispose(disposing As Boolean) ein.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "Obsolete Creater Parameter as ehcb"


    ''' <summary>
    ''' Resolves the data element for the element's Type through the service provider's IHitDataBase
    ''' and forwards to the IHit2DataElement overload. The two CType casts throw
    ''' InvalidCastException when the factory returns an object that is not an IHit2DataElement.
    ''' Each of the other obsolete overloads below resolves the element the same way and only
    ''' differs in the builder it forwards to.
    ''' </summary>
    <Obsolete("createShearReinforcement mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcement(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement(element.Type),
            IHitDataElement), IHit2DataElement)

        Return createShearReinforcement(position, dataElement)
    End Function

    ''' <summary>
    ''' Resolves the data element the same way and forwards to the DD builder, which reads angle,
    ''' variant and arrangement from database tables.
    ''' </summary>
    <Obsolete("createShearReinforcementDD mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcementDD(position As HitPosition,
                                               element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement(element.Type),
            IHitDataElement), IHit2DataElement)
        Return createShearReinforcementDD(position, dataElement)
    End Function

    ''' <summary>
    ''' Resolves the data element the same way and forwards to the DvlDdl builder, which takes its
    ''' bar name from a shearbar assignment row.
    ''' </summary>
    <Obsolete("createShearReinforcementDvlDdl mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcementDvlDdl(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement(element.Type),
            IHitDataElement), IHit2DataElement)
        Return createShearReinforcementDvlDdl(position, dataElement)
    End Function

    ''' <summary>
    ''' Resolves the data element the same way and forwards to the ZD builder, which filters variant
    ''' and arrangement by the length-scaled CSB count.
    ''' </summary>
    <Obsolete("createShearReinforcementZD mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcementZD(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement(element.Type),
            IHitDataElement), IHit2DataElement)
        Return createShearReinforcementZD(position, dataElement)
    End Function

    ''' <summary>
    ''' Resolves the data element the same way and forwards to the ZVX builder, which uses the
    ''' height-keyed XVariant table and a length-1000 arrangement fallback.
    ''' </summary>
    <Obsolete("createShearReinforcementZVX mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcementZVX(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement(element.Type),
            IHitDataElement), IHit2DataElement)
        Return createShearReinforcementZVX(position, dataElement)
    End Function

    ''' <summary>
    ''' Resolves the data element the same way and forwards to the ZDX builder, which may combine
    ''' two bar names.
    ''' </summary>
    <Obsolete("createShearReinforcementZDX mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcementZDX(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase)().DataElementFactory.GetElement(element.Type),
            IHitDataElement), IHit2DataElement)
        Return createShearReinforcementZDX(position, dataElement)

    End Function

    ''' <summary>
    ''' Resolves the data element the same way and forwards to the MVXL builder, which needs an
    ''' arrangement for the exact element length.
    ''' </summary>
    <Obsolete("createShearReinforcementMVXL mit IHit2DataElement-Parameter verwenden")>
    Friend Function createShearReinforcementMVXL(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement As IHit2DataElement = CType(CType(m_serviceProvider.GetService(Of IHitDataBase _
                )().DataElementFactory.GetElement(element.Type), IHitDataElement), IHit2DataElement)
        Return createShearReinforcementMVXL(position, dataElement)

    End Function
#End Region

#Region "IGraphicItem Creators"

    ''' <summary>
    ''' Builds bars from the in-memory tables alone. The scaled CSB count picks the CSB type;
    ''' height, diameter and CSB type pick the angle; CSB type and diameter pick the variant;
    ''' diameter and scaled bar count pick the position list. The method returns Nothing only when
    ''' no position list exists for that key. Missing angle or variant keys throw
    ''' KeyNotFoundException instead. The position argument is not read.
    ''' </summary>
    Friend Function createShearReinforcement(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem

        Dim barCount As Integer
        Dim compoundShearBrackets As Integer

        ' For a DD main type the bar count comes from CompoundShearBrackets and
        ' compoundShearBrackets keeps its default 0, which after scaling always selects CSB_0_4_6
        ' below. Every other main type uses Shearbars as the bar count and keeps its own CSB
        ' count.
        If dataElement.MainType <> "DD" Then
            barCount = dataElement.Shearbars
            compoundShearBrackets = dataElement.CompoundShearBrackets
        Else
            barCount = dataElement.CompoundShearBrackets
        End If

        ' m scales the element to a length of 1000. CInt rounds to nearest with ties to even, so
        ' Length 500 gives 2, 1000 gives 1, 1500 gives 1, and 2000 gives 0 because 0.5 rounds
        ' down. Any longer element also gives 0. A Length of 0 cannot produce a factor and throws.
        Dim m As Integer = CInt(1000 / dataElement.Length)
        ' Scaling the CSB count by m lets the type choice below work on a count per 1000. For
        ' example, 2 brackets on a 500 element become 4, while 1 bracket becomes 2.
        compoundShearBrackets = compoundShearBrackets * m

        Dim arbeitsWinkel As Double
        Dim shearCSBType As CSBTYPE
        ' Scaled counts 0, 4 and 6 select CSB_0_4_6, and 2 and 3 select CSB_2_3. Any other value,
        ' such as 1, 5 or 8, matches neither test and leaves shearCSBType at the enum's default
        ' value, which then becomes part of the angle and variant keys.
        If (compoundShearBrackets = 0) Or (compoundShearBrackets = 4) _
            Or (compoundShearBrackets = 6) Then
            shearCSBType = CSBTYPE.CSB_0_4_6
        End If

        If (compoundShearBrackets = 2) Or (compoundShearBrackets = 3) Then
            shearCSBType = CSBTYPE.CSB_2_3
        End If

        ' IIf evaluates both arguments, so the key is looked up in the SP table and in the HP
        ' table whatever the width is, and it must exist in both. Height and diameter pass through
        ' CInt, so only the tabulated values succeed: heights 160, 170 and so on up to 350, and
        ' diameters 6, 8, 10 and 12. Example: SP, height 250, diameter 8 and CSB_0_4_6 give 45.
        arbeitsWinkel = CType(IIf(dataElement.InsulatingWidth = EInsulatingWidth.SP,
                                  _AnglesSPShearReinforcement(New HeightDiameterKey With {.Height = CInt(dataElement.Height), .Diameter = CInt(dataElement.ShearbarDiameter), .CSB_Type = shearCSBType}),
            _AnglesHPShearReinforcement(New HeightDiameterKey With {.Height = CInt(dataElement.Height), .Diameter = CInt(dataElement.ShearbarDiameter), .CSB_Type = shearCSBType})), Double)

        ' Example: CSB_2_3 with diameter 6 gives "E", CSB_0_4_6 with diameter 6 gives "B", and
        ' diameters 8, 10 and 12 get the same letter for both types.
        Dim barVariant As String = _VariantsShearReinforcement(New CSBTypeDiameterKey With {.CSB_Type = shearCSBType, .Diameter = CInt(dataElement.ShearbarDiameter)})
        ' InsulatingWidth.ToString() yields the enum member name, which must be "HP" or "SP" to
        ' equal the JointWidth group of the name pattern. When no catalog name fits, the empty
        ' string comes back and is still used as the bar name and as the name for the part query.
        Dim barName As String = getShearReinforcementBarForElement(dataElement.InsulatingWidth.ToString(), CInt(dataElement.ShearbarDiameter),
                                                                   arbeitsWinkel, barVariant)

        ' The key is declared without New and its fields are assigned directly, so it is a value
        ' type. Its BarCount is the scaled count: 3 bars on a 500 element look up the 6-entry list
        ' of their diameter.
        Dim measurementKey As BarDSLDiameterCountKey
        measurementKey.BarCount = barCount * m
        measurementKey.Diameter = CInt(dataElement.ShearbarDiameter)

        ' This is the only Return Nothing in this method. Diameter 12 has no list for 2, 3 or 7
        ' bars, no diameter has lists for 9, 11 or more than 12, and m = 0 gives count 0, which
        ' never has a list.
        If _MeasuresShearReinforcement.ContainsKey(measurementKey) = False Then
            Return Nothing
        End If

        ' Create new Bars for shear-Reinforcement
        Dim shearReinforcementList As New ShearReinforcementList
        ' Only the first barCount entries of the scaled list are used. With 3 bars, diameter 8 and
        ' m = 2, the list {68.5, 120, 130, 250, 120, 130} supplies 68.5, 120 and 130. The list
        ' holds barCount * m entries and m is at least 1 once the key was found, so index i always
        ' stays in range.
        For i As Integer = 0 To barCount - 1

            ' The name-based part query runs once for every bar, so each bar receives its own part
            ' list built from the same database rows.
            Dim parts As IList(Of IShearReinforcementPart) = createShearReinforcementParts(barName)
            ' The result of createOffsetX is passed negated. With fewer than three parts, for
            ' example when the empty bar name finds no rows, it is 0.
            Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))
            ' The list value fills the argument slot that the arrangement-based builders fill from
            ' XPosition, and 0.0 takes the YPosition slot. The sixth argument is the concrete
            ' cover plus half the diameter, so cover 30 and diameter 8 give 34. Bars built here
            ' are never mirrored.
            Dim shearReinforcement As ShearReinforcement = New ShearReinforcement(barName, CInt(dataElement.ShearbarDiameter),
                                                                                  _MeasuresShearReinforcement(measurementKey)(i), 0.0,
                                                                                  -offsetY_Sh,
                                                                                  dataElement.ConcreteCover + CInt(dataElement.ShearbarDiameter) / 2, 0.0, 0.0, False)
            shearReinforcement.Part = parts
            shearReinforcementList.Add(shearReinforcement)
        Next

        Return shearReinforcementList

    End Function

    ''' <summary>
    ''' Builds DD bars from database tables. The angle is found by main type, joint width, diameter
    ''' and hCv, which is height minus concrete cover. The variant is found by the unscaled CSB
    ''' count, and the arrangement covers twice the length-scaled bar count. If any of the three
    ''' queries finds no row, the method returns Nothing. The position argument is not read.
    ''' </summary>
    Friend Function createShearReinforcementDD(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        'Nimmt Infos zum Eingabelement - Winkel soll z.B. 40 Grad sein
        Dim angleCommand As New OleDb.OleDbCommand(
            "SELECT SHAngle.Angle FROM TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE AS SHAngle, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
            " AND JointWidth.Width=" & dataElement.InsulatingWidth &
            " AND SHAngle.SBDiameter=" & dataElement.ShearbarDiameter &
            " AND SHAngle.hCv=" & dataElement.Height - dataElement.ConcreteCover &
            " AND MainTypes.ID=SHAngle.MainType AND JointWidth.ID=SHAngle.JointWidth", m_connection)

        ' The query cross-joins the angle, main-type and joint-width tables and links them in the
        ' WHERE clause. Joint width, diameter and hCv are concatenated into the text, the width
        ' enum contributing its numeric value. The main type fills the ? placeholder, with Nothing
        ' replaced by an empty string. Example: height 250 and cover 30 give hCv=220.
        angleCommand.CommandType = CommandType.Text
        ' OleDb matches parameters by position, not by name, so this single parameter fills the
        ' single ? and its name "@MainType" has no effect.
        angleCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))

        ' The table comes back from execute even when it has no rows, and its Rows collection is
        ' read directly below.
        Dim angleTable As DataTable = execute(angleCommand)

        ' Same length factor as in createShearReinforcement; here it only enters the arrangement's
        ' BarCount filter.
        Dim m As Integer = CInt(1000 / dataElement.Length)
        Dim shearReinforcements As New ShearReinforcementList

        ' No angle row ends the method with Nothing rather than an empty list.
        If angleTable.Rows.Count = 0 Then Return Nothing

        ' Only the first column of the first row is read. The query has no ORDER BY, so if several
        ' rows match, which angle comes first depends on the row order the provider returns.
        Dim arbeitsWinkel As Double = CType(angleTable.Rows(0)(0), Double)

        ' String für die Tabelle erstellen (z.B. 120-12-45A)
        Dim variantCommand As New OleDb.OleDbCommand("SELECT SHVariant.Variant FROM TAB_SHEARREINFORCEMENT_VARIANT AS SHVariant, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
                                              " AND JointWidth.Width=" & CType(dataElement.InsulatingWidth, Int32) &
                                              " AND SHVariant.BarDiameter=" & dataElement.ShearbarDiameter &
                                              " AND SHVariant.CSBCount=" & dataElement.CompoundShearBrackets &
                                              " AND MainTypes.ID=SHVariant.MainType AND JointWidth.ID=SHVariant.JointWidth", m_connection)

        ' Unlike the angle query, this one casts the joint width to Int32 explicitly. It also uses
        ' the CSB count unscaled, whereas the ZD builder multiplies it by m.
        variantCommand.CommandType = CommandType.Text
        variantCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))

        Dim variantTable As DataTable = execute(variantCommand)
        ' No variant row ends the method with Nothing as well.
        If variantTable Is Nothing OrElse variantTable.Rows.Count = 0 Then Return Nothing

        ' The first variant row wins, with the same row-order caveat as the angle.
        Dim barVariant As String = CType(variantTable.Rows(0)(0), String)

        ' An hCv of 245 or less with diameter 12 turns variant "E" into "D" before the name
        ' search. Height 270 with cover 30 gives hCv 240, so "E" becomes "D". Height 280 with
        ' cover 30 gives 250, so "E" is kept.
        If (dataElement.Height - dataElement.ConcreteCover <= 245) And (dataElement.ShearbarDiameter = 12) And (barVariant = "E") Then
            barVariant = "D"
        End If
        ' IIf yields "HP" only for EInsulatingWidth.HP and "SP" for every other width. Its Object
        ' result goes into the String jointWidth parameter.
        Dim barName As String = getShearReinforcementBarForDDElement(
            IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP"),
            CInt(dataElement.ShearbarDiameter),
            arbeitsWinkel, barVariant)

        ' The arrangement is looked up for Shearbars * 2 * m bars of this diameter and main type,
        ' ordered by Index, with no CSB or length filter. For example, 3 shearbars on a 500
        ' element look for a 12-bar arrangement.
        Dim arrangementCommand As New OleDb.OleDbCommand(
            "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
            " AND SHArrangement.BarCount=" & dataElement.Shearbars * 2 * m &
            " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
            " AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
        arrangementCommand.CommandType = CommandType.Text
        arrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim arrangementTable As DataTable = execute(arrangementCommand)

        ' No arrangement row returns Nothing, like the two earlier lookups.
        If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then Return Nothing

        ' Create new Bars for shear-Reinforcement
        For i As Integer = 0 To dataElement.Shearbars * 2 - 1
            ' The loop reads rows 0 to Shearbars * 2 - 1 only, so the arrangement needs at least
            ' that many rows or Rows(i) throws. In the 12-row example with m = 2, six rows are
            ' read and the rest are not used. Each bar queries its parts by name again.
            Dim parts As IList(Of IShearReinforcementPart) = createShearReinforcementParts(barName)
            Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))

            Dim shearReinforcement As ShearReinforcement
            ' Mirrored rows get 0 plus half the diameter as the sixth argument, and unmirrored
            ' rows get 30 plus half the diameter. Diameter 8 gives 4 and 34.
            If CBool(arrangementTable.Rows(i)("Mirrored")) Then
                shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                            CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                            -offsetY_Sh,
                                                            0 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, True)

            Else
                shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                            CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                            -offsetY_Sh,
                                                            30 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, False)
            End If
            ' The bar receives the part list that its offset was computed from.
            shearReinforcement.Part = parts
            shearReinforcements.Add(shearReinforcement)
        Next

        Return shearReinforcements
    End Function

    ''' <summary>
    ''' Takes the bar name from a shearbar assignment row instead of from angle and variant, and
    ''' reads the arrangement for Shearbars * m bars. Bars are then added in Index order until the
    ''' running sum of their dX exceeds the element length. The method returns an empty list when no
    ''' assignment matches, but Nothing when no arrangement row exists. The position argument is not
    ''' read.
    ''' </summary>
    Friend Function createShearReinforcementDvlDdl(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        Dim shearbarId As Integer? = GetShearbarIdByAssignment(dataElement)
        Dim m As Integer = CInt(1000 / dataElement.Length)
        Dim shearReinforcements As New ShearReinforcementList

        ' An element without an assignment gets an empty list, so callers see no bars rather than
        ' Nothing.
        If Not shearbarId.HasValue Then Return shearReinforcements
        ' When the id has no catalog row, GetShearbarNameById gives Nothing, and that value is
        ' passed on as the bar name.
        Dim barName As String = GetShearbarNameById(shearbarId.Value)

        ' Unlike DD, the bar count is not doubled: 4 shearbars on a 500 element look for an 8-bar
        ' arrangement of this diameter. There is no CSB or length filter.
        Dim arrangementCommand As New OleDb.OleDbCommand(
            "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
            " AND SHArrangement.BarCount=" & dataElement.Shearbars * m &
            " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
            " AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
        arrangementCommand.CommandType = CommandType.Text
        arrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim arrangementTable As DataTable = execute(arrangementCommand)

        ' No arrangement row returns Nothing, unlike the empty list for a missing assignment.
        If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then Return Nothing

        ' Create new Bars for shear-Reinforcement
        Dim parts As IList(Of IShearReinforcementPart) = m_shearbarPartProvider.GetParts(dataElement.MainType, barName)
        Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))
        Dim Leftx As Double = 0
        For i As Integer = 0 To arrangementTable.Rows.Count - 1
            Dim shearReinforcement As ShearReinforcement
            ' Mirrored selects the sixth argument as in DD, 0 or 30 plus half the diameter, and is
            ' also passed on as the bar's mirrored flag.
            Dim bMirrored As Boolean = CBool(arrangementTable.Rows(i)("Mirrored"))
            If bMirrored Then
                shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                            CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                            -offsetY_Sh,
                                                            0 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, bMirrored)
            Else
                shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                            CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                            -offsetY_Sh,
                                                            30 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, bMirrored)
            End If
            shearReinforcement.Part = parts
            ' Leftx sums the dX of the bars in Index order. The first bar that pushes the sum past
            ' Length ends the loop without being added. Example: Length 500 and dX values 68.5,
            ' 250, 250 keep two bars, at a sum of 318.5, and stop when the sum reaches 568.5.
            Leftx += shearReinforcement.dX
            If Leftx > dataElement.Length Then Exit For
            shearReinforcements.Add(shearReinforcement)
        Next

        Return shearReinforcements
    End Function

    ''' <summary>
    ''' Works like DD, with three differences. The angle uses the full element height as hCv. Both
    ''' the variant and the arrangement are filtered by the length-scaled CSB count. A missing angle
    ''' row gives an empty list, while a missing variant or arrangement gives Nothing. The position
    ''' argument is not read.
    ''' </summary>
    Friend Function createShearReinforcementZD(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        'Nimmt Infos zum Eingabelement - Winkel soll z.B. 40 Grad sein
        Dim angleCommand As New OleDb.OleDbCommand(
            "SELECT SHAngle.Angle FROM TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE AS SHAngle, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
            " AND JointWidth.Width=" & dataElement.InsulatingWidth &
            " AND SHAngle.SBDiameter=" & dataElement.ShearbarDiameter &
            " AND SHAngle.hCv=" & dataElement.Height &
            " AND MainTypes.ID=SHAngle.MainType AND JointWidth.ID=SHAngle.JointWidth", m_connection)
        ' hCv here is the element height itself, with no concrete cover subtracted as in DD:
        ' height 250 queries hCv=250.
        angleCommand.CommandType = CommandType.Text
        angleCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim angleTable As DataTable = execute(angleCommand)

        ' m scales both counts in this method. 2 brackets and 3 shearbars on a 500 element look up
        ' CSBCount 4 and BarCount 12.
        Dim m As Integer = CInt(1000 / dataElement.Length)
        Dim shearReinforcements As New ShearReinforcementList
        ' Bars are built only when an angle exists; otherwise the empty list created above is
        ' returned.
        If angleTable.Rows.Count > 0 Then
            Dim arbeitsWinkel As Double = CType(angleTable.Rows(0)(0), Double)
            ' The CSB count is scaled by m here, unlike in DD's variant query, and the joint width
            ' enum contributes its numeric value through concatenation.
            Dim shVariantCommand As New OleDb.OleDbCommand("SELECT SHVariant.Variant FROM TAB_SHEARREINFORCEMENT_VARIANT AS SHVariant, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
                                                  " AND JointWidth.Width=" & dataElement.InsulatingWidth &
                                                  " AND SHVariant.BarDiameter=" & dataElement.ShearbarDiameter &
                                                  " AND SHVariant.CSBCount=" & dataElement.CompoundShearBrackets * m &
                                                  " AND MainTypes.ID=SHVariant.MainType AND JointWidth.ID=SHVariant.JointWidth", m_connection)
            shVariantCommand.CommandType = CommandType.Text
            shVariantCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
            Dim shVariantTable As DataTable = execute(shVariantCommand)
            ' A missing variant returns Nothing, even though a missing angle above gives an empty
            ' list.
            If shVariantTable Is Nothing OrElse (shVariantTable.Rows.Count = 0) Then Return Nothing

            Dim barVariant As String = CType(shVariantTable.Rows(0)(0), String)

            ' Same name search as DD, with the same HP or SP choice from the width.
            Dim barName As String = getShearReinforcementBarForZDElement(IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP"), CInt(dataElement.ShearbarDiameter), arbeitsWinkel, barVariant)

            ' The arrangement must match the scaled bar count and the scaled CSB count. For
            ' example, 3 shearbars and 2 brackets on a 500 element need BarCount 12 and CSBCount
            ' 4.
            Dim arrangementCommand As New OleDb.OleDbCommand(
              "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
              " AND SHArrangement.BarCount=" & dataElement.Shearbars * 2 * m &
              " AND SHArrangement.CSBCount=" & dataElement.CompoundShearBrackets * m &
              " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
              " AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
            arrangementCommand.CommandType = CommandType.Text
            arrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
            Dim arrangementTable As DataTable = execute(arrangementCommand)

            If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then Return Nothing


            ' Create new Bars for shear-Reinforcement
            For i As Integer = 0 To dataElement.Shearbars * 2 - 1

                ' As in DD, only rows 0 to Shearbars * 2 - 1 are read, so fewer rows make Rows(i)
                ' throw. Each bar queries its parts by name again.
                Dim parts As IList(Of IShearReinforcementPart) = createShearReinforcementParts(barName)
                Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))
                Dim shearReinforcement As ShearReinforcement
                ' Mirrored rows use 0 plus half the diameter and unmirrored rows 30 plus half the
                ' diameter, as in DD.
                If CBool(arrangementTable.Rows(i)("Mirrored")) Then
                    shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                                CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                                -offsetY_Sh, 0 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, True)
                Else
                    shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                                CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                                -offsetY_Sh, 30 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, False)
                End If
                shearReinforcement.Part = parts
                shearReinforcements.Add(shearReinforcement)
            Next

        End If

        Return shearReinforcements
    End Function

    ''' <summary>
    ''' Builds bars whose variant comes from the XVariant table keyed by element height instead of
    ''' CSB count. The arrangement is first sought for the exact bar count, CSB count and length,
    ''' then for the counts scaled to length 1000. Exactly Shearbars rows become bars, with parts
    ''' from the shared provider, and no length cut-off applies. A missing angle gives an empty
    ''' list; a missing variant or arrangement gives Nothing.
    ''' </summary>
    Friend Function createShearReinforcementZVX(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        'Nimmt Infos zum Eingabelement - Winkel soll z.B. 40 Grad sein
        Dim angleCommand As New OleDb.OleDbCommand(
                    "SELECT SHAngle.Angle FROM TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE AS SHAngle, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
                    " AND JointWidth.Width=" & dataElement.InsulatingWidth &
                    " AND SHAngle.SBDiameter=" & dataElement.ShearbarDiameter &
                    " AND SHAngle.hCv=" & dataElement.Height &
                    " AND MainTypes.ID=SHAngle.MainType AND JointWidth.ID=SHAngle.JointWidth", m_connection)
        angleCommand.CommandType = CommandType.Text
        angleCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim angleTable As DataTable = execute(angleCommand)

        ' m is used only by the length-1000 fallback query below.
        Dim m As Integer = CInt(1000 / dataElement.Length)
        Dim shearReinforcements As New ShearReinforcementList

        ' Without an angle row, the empty list is returned.
        If angleTable.Rows.Count > 0 Then
            Dim arbeitsWinkel As Double = CType(angleTable.Rows(0)(0), Double)

            'Nimmt Infos zur Zarge
            Dim shVariantCommand As New OleDb.OleDbCommand("SELECT SHXVariant.Variant FROM TAB_SHEARREINFORCEMENT_XVARIANT AS SHXVariant, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
                                              " AND JointWidth.Width=" & dataElement.InsulatingWidth &
                                              " AND SHXVariant.BarDiameter=" & dataElement.ShearbarDiameter &
                                              " AND SHXVariant.ElementHeight=" & dataElement.Height &
                                              " AND MainTypes.ID=SHXVariant.MainType AND JointWidth.ID=SHXVariant.JointWidth", m_connection)
            ' The variant query reads TAB_SHEARREINFORCEMENT_XVARIANT filtered by ElementHeight,
            ' joint width and diameter; the CSB count plays no part here.
            shVariantCommand.CommandType = CommandType.Text
            shVariantCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
            Dim shVariantTable As DataTable = execute(shVariantCommand)
            ' No XVariant row returns Nothing.
            If shVariantTable Is Nothing OrElse shVariantTable.Rows.Count = 0 Then
                Return Nothing
            End If

            Dim barVariant As String = CType(shVariantTable.Rows(0)(0), String)

            ' The bar name is chosen by the ZVX name search, with "HP" only for the HP width.
            Dim barName As String = getShearReinforcementBarForZVXElement(
                IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP"),
                CInt(dataElement.ShearbarDiameter),
                arbeitsWinkel, barVariant)

            ' The first attempt uses the unscaled bar count, the unscaled CSB count and the
            ' element's own Length.
            Dim arrangementCommand As New OleDb.OleDbCommand(
              "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
              " AND SHArrangement.BarCount=" & dataElement.Shearbars &
              " AND SHArrangement.CSBCount=" & dataElement.CompoundShearBrackets &
              " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
              " AND SHArrangement.Length=" & dataElement.Length &
              " AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
            arrangementCommand.CommandType = CommandType.Text
            arrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
            Dim arrangementTable As DataTable = execute(arrangementCommand)

            'Fallback: Eintrag mit XLength=1000 verwenden
            If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then
                ' Example: Length 500, 3 shearbars and 1 bracket first look for BarCount 3,
                ' CSBCount 1 and Length 500. If that finds nothing, they look for BarCount 6,
                ' CSBCount 2 and Length 1000.
                Dim arrangementCommandFallback As New OleDb.OleDbCommand(
                      "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
                      " AND SHArrangement.BarCount=" & dataElement.Shearbars * m &
                      " AND SHArrangement.CSBCount=" & dataElement.CompoundShearBrackets * m &
                      " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
                      " AND SHArrangement.Length=1000 AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
                arrangementCommandFallback.CommandType = CommandType.Text
                arrangementCommandFallback.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
                arrangementTable = execute(arrangementCommandFallback)
            End If

            'Erzeugung der ShearBars
            If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then
                ' Nothing is returned only when both the exact query and the fallback query found
                ' no rows.
                Return Nothing
            End If

            ' Only the first Shearbars rows are read, whichever query supplied them, so the 6-row
            ' fallback in the example yields three bars. Fewer rows than Shearbars make Rows(i)
            ' throw.
            For i As Integer = 0 To dataElement.Shearbars - 1

                ' Parts are requested from the shared provider once per bar, by main type and bar
                ' name.
                Dim parts As IList(Of IShearReinforcementPart) = m_shearbarPartProvider.GetParts(dataElement.MainType, barName)
                Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))
                Dim shearReinforcement As ShearReinforcement
                ' Mirrored rows use 0 plus half the diameter and unmirrored rows 30 plus half the
                ' diameter.
                If CBool(arrangementTable.Rows(i)("Mirrored")) Then
                    shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                                CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                                -offsetY_Sh, 0 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, True)
                Else
                    shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                                CType(arrangementTable.Rows(i)("XPosition"), Double), CType(arrangementTable.Rows(i)("YPosition"), Double),
                                                                -offsetY_Sh, 30 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, False)
                End If
                shearReinforcement.Part = parts
                shearReinforcements.Add(shearReinforcement)
            Next
        End If

        Return shearReinforcements
    End Function

    ''' <summary>
    ''' Finds angle, XVariant and arrangement the same way as ZVX, including the length-1000
    ''' fallback. The variant may name several letters joined by +, which can give two bar names:
    ''' unmirrored rows use the first and mirrored rows the second. All arrangement rows are walked
    ''' until the running sum of XPosition values exceeds the element length. A missing angle gives
    ''' an empty list; a missing variant or arrangement gives Nothing.
    ''' </summary>
    Friend Function createShearReinforcementZDX(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        'Nimmt Infos zum Eingabelement - Winkel soll z.B. 40 Grad sein
        Dim angleCommand As New OleDb.OleDbCommand(
            "SELECT SHAngle.Angle FROM TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE AS SHAngle, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
            " AND JointWidth.Width=" & dataElement.InsulatingWidth &
            " AND SHAngle.SBDiameter=" & dataElement.ShearbarDiameter &
            " AND SHAngle.hCv=" & dataElement.Height &
            " AND MainTypes.ID=SHAngle.MainType AND JointWidth.ID=SHAngle.JointWidth", m_connection)

        angleCommand.CommandType = CommandType.Text
        angleCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))

        Dim angleTable As DataTable = execute(angleCommand)
        Dim length As Double = dataElement.Length
        ' Same length factor as elsewhere: length 500 gives 2, 1000 gives 1. It is only used in
        ' the fallback query.
        Dim m As Integer = CInt(1000 / length)
        Dim shearReinforcements As New ShearReinforcementList

        ' Without an angle row, the empty list is returned.
        If angleTable.Rows.Count > 0 Then
            Dim arbeitsWinkel As Double = CDbl(angleTable.Rows(0)(0))

            'Nimmt Infos zur Zarge
            Dim shVariantCommand As New OleDb.OleDbCommand("SELECT SHXVariant.Variant FROM TAB_SHEARREINFORCEMENT_XVARIANT AS SHXVariant, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
                                              " AND JointWidth.Width=" & dataElement.InsulatingWidth &
                                              " AND SHXVariant.BarDiameter=" & dataElement.ShearbarDiameter &
                                              " AND SHXVariant.ElementHeight=" & dataElement.Height &
                                              " AND MainTypes.ID=SHXVariant.MainType AND JointWidth.ID=SHXVariant.JointWidth", m_connection)
            ' The XVariant row is keyed by element height, joint width and diameter, as in ZVX.
            shVariantCommand.CommandType = CommandType.Text
            shVariantCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
            Dim shVariantTable As DataTable = execute(shVariantCommand)
            If shVariantTable Is Nothing OrElse shVariantTable.Rows.Count = 0 Then
                Return Nothing
            End If

            Dim barVariant As String = CType(shVariantTable.Rows(0)(0), String)

            ' The array can be empty when no catalog name fits any variant letter. barNames(0) in
            ' the loop then throws IndexOutOfRangeException as soon as a row is processed.
            Dim barNames As String() = getShearReinforcementBarsForZDXElement(
                IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP"),
                CInt(dataElement.ShearbarDiameter),
                arbeitsWinkel,
                barVariant)

            ' The first arrangement attempt uses the unscaled counts and the exact element length.
            Dim arrangementCommand As New OleDb.OleDbCommand(
             "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
             " AND SHArrangement.BarCount=" & dataElement.Shearbars &
             " AND SHArrangement.CSBCount=" & dataElement.CompoundShearBrackets &
             " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
             " AND SHArrangement.Length=" & dataElement.Length &
             " AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
            arrangementCommand.CommandType = CommandType.Text
            arrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
            Dim arrangementTable As DataTable = execute(arrangementCommand)

            'Fallback: Eintrag mit XLength=1000 verwenden
            If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then
                ' Fallback with counts multiplied by m and Length 1000. For example, 4 shearbars
                ' and 1 bracket on a 500 element look for BarCount 8 and CSBCount 2.
                Dim arrangementCommandFallback As New OleDb.OleDbCommand(
                  "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
                  " AND SHArrangement.BarCount=" & dataElement.Shearbars * m &
                  " AND SHArrangement.CSBCount=" & dataElement.CompoundShearBrackets * m &
                  " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
                  " AND SHArrangement.Length=1000 AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
                arrangementCommandFallback.CommandType = CommandType.Text
                arrangementCommandFallback.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
                arrangementTable = execute(arrangementCommandFallback)
            End If

            'Erzeugung der ShearBars
            If arrangementTable Is Nothing OrElse arrangementTable.Rows.Count = 0 Then
                Return Nothing
            End If

            'Shearbarlength
            Dim Leftx As Double = 0.0
            ' Unlike ZVX, every arrangement row is a candidate; the length check below decides how
            ' many bars are kept.
            For i As Integer = 0 To arrangementTable.Rows.Count - 1
                Dim bar As String = barNames(0)
                Dim secondBar As String
                ' With exactly two names, the second serves mirrored rows. With one name, or with
                ' three or more, mirrored rows reuse the first. The names follow catalog row
                ' order, so for "A+C" the first name is whichever matching row comes first, not
                ' necessarily the A name.
                If barNames.Length = 2 Then
                    secondBar = barNames(1)
                Else
                    secondBar = bar
                End If
                'mit Position Bogen, Bügelbreite, Einzug, Noppenposition, Stablage HT-Zarge, Positionierung
                Dim pos As New PlanPosition With {
                    .Mirrored = CType(arrangementTable.Rows(i)("Mirrored"), Boolean),
                    .XPosition = CType(arrangementTable.Rows(i)("XPosition"), Double),
                    .YPosition = CType(arrangementTable.Rows(i)("YPosition"), Double)
                }
                ' Sums XPosition itself, whereas DvlDdl and MVXL sum each bar's dX. Example:
                ' Length 500 and XPositions 68.5, 250, 250 keep two bars and stop at 568.5.
                Leftx += pos.XPosition
                'Shearbar selection based on Mirrored property
                Dim parts As IList(Of IShearReinforcementPart) = CType(IIf(pos.Mirrored,
                                                                    m_shearbarPartProvider.GetParts(dataElement.MainType, secondBar),
                                                                    m_shearbarPartProvider.GetParts(dataElement.MainType, bar)), IList(Of IShearReinforcementPart))

                ' The part list chosen above by IIf feeds the offset. IIf calls GetParts for both
                ' names on every row before one result is kept.
                Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))
                Dim shearReinforcement As ShearReinforcement
                ' Mirrored rows build secondBar with 0 plus half the diameter, and unmirrored rows
                ' build the first name with 30 plus half the diameter.
                If pos.Mirrored Then
                    shearReinforcement = New ShearReinforcement(secondBar,
                                                                dataElement.ShearbarDiameter,
                                                                pos.XPosition,
                                                                pos.YPosition,
                                                                -offsetY_Sh,
                                                                0.0 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, True)
                    shearReinforcement.Part = parts
                    ' The length check comes after the bar has been built, so the row that
                    ' overshoots is built and then dropped while the loop ends.
                    If Leftx > dataElement.Length Then Exit For
                    shearReinforcements.Add(shearReinforcement)
                Else
                    shearReinforcement = New ShearReinforcement(bar,
                                                                dataElement.ShearbarDiameter,
                                                                pos.XPosition,
                                                                pos.YPosition,
                                                                -offsetY_Sh,
                                                                30 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, False)
                    shearReinforcement.Part = parts
                    If Leftx > dataElement.Length Then Exit For
                    shearReinforcements.Add(shearReinforcement)
                End If

            Next
        End If

        Return shearReinforcements
    End Function

    ''' <summary>
    ''' Takes the bar name from a shearbar assignment, like DvlDdl. The arrangement must match the
    ''' unscaled bar count, the unscaled CSB count and the exact element length, with no length-1000
    ''' fallback. Bars are added in Index order until the running dX sum exceeds the length. The
    ''' method returns an empty list when no assignment matches and Nothing when no arrangement row
    ''' exists. The position argument is not read.
    ''' </summary>
    Friend Function createShearReinforcementMVXL(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        Dim shearbarId As Integer? = GetShearbarIdByAssignment(dataElement)
        Dim shearReinforcements As New ShearReinforcementList()
        If Not shearbarId.HasValue Then Return shearReinforcements

        ' When the id has no catalog row, the name is Nothing and is passed on as such to GetParts
        ' and to every bar.
        Dim shLengthName As String = GetShearbarNameById(shearbarId.Value)

        ' There is no length factor: a 750 element needs arrangement rows stored with Length 750
        ' and the element's own bar and CSB counts.
        Dim shArrangementCommand As New OleDbCommand(
          "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
          " AND SHArrangement.BarCount=" & dataElement.Shearbars &
          " AND SHArrangement.CSBCount=" & dataElement.CompoundShearBrackets &
          " AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
          " AND SHArrangement.Length=" & dataElement.Length &
          " AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
        shArrangementCommand.CommandType = CommandType.Text
        shArrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim shArrangementTable As DataTable = execute(shArrangementCommand)

        'Erzeugung der ShearBars
        If shArrangementTable Is Nothing OrElse shArrangementTable.Rows.Count = 0 Then
            ' No arrangement returns Nothing; there is no second attempt here.
            Return Nothing
        End If

        ' Parts and offset are computed once and reused for every bar of the element.
        Dim parts As IList(Of IShearReinforcementPart) = m_shearbarPartProvider.GetParts(dataElement.MainType, shLengthName)
        Dim offsetY_Sh As Double = createOffsetX(parts, CInt(dataElement.ShearbarDiameter))
        Dim Leftx As Double = 0
        For i As Integer = 0 To shArrangementTable.Rows.Count - 1
            Dim shearReinforcement As ShearReinforcement
            Dim bMirrored As Boolean = CBool(shArrangementTable.Rows(i)("Mirrored"))
            ' Mirrored rows use 0 plus half the diameter and unmirrored rows 30 plus half the
            ' diameter; the flag itself is passed through.
            If bMirrored Then
                shearReinforcement = New ShearReinforcement(shLengthName, dataElement.ShearbarDiameter,
                                                                CType(shArrangementTable.Rows(i)("XPosition"), Double), CType(shArrangementTable.Rows(i)("YPosition"), Double),
                                                                -offsetY_Sh, 0 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, bMirrored)
            Else
                shearReinforcement = New ShearReinforcement(shLengthName, dataElement.ShearbarDiameter,
                                                                CType(shArrangementTable.Rows(i)("XPosition"), Double), CType(shArrangementTable.Rows(i)("YPosition"), Double),
                                                                -offsetY_Sh, 30 + dataElement.ShearbarDiameter / 2, 0.0, 0.0, bMirrored)
            End If
            shearReinforcement.Part = parts
            ' Running dX cut-off as in DvlDdl: the bar that takes the sum past Length is not
            ' added, and the loop ends there.
            Leftx += shearReinforcement.dX
            If Leftx > dataElement.Length Then Exit For
            shearReinforcements.Add(shearReinforcement)
        Next

        Return shearReinforcements
    End Function

    ''' <summary>
    ''' Builds bars for an IHTDataElement. The name is composed directly from diameter, width and
    ''' main type, with a fixed 45 in the angle position. The arrangement must match the exact bar
    ''' count and length with CSBCount 0, and parts come from the shared provider. The method
    ''' returns Nothing when no arrangement row exists. MainType must not be Nothing, because Equals
    ''' is called on it while the name is composed.
    ''' </summary>
    Friend Function CreateShearReinforcementHT(position As HitPosition, dataElement As IHTDataElement) As IGraphicItem
        Dim shearReinforcements As New ShearReinforcementList()

        'Name Festlegen
        Dim barName As String
        ' HP names pad the diameter to two digits and SP names do not. HP, diameter 8 and main
        ' type HT4 give "HIT-QS-08-HP-45-HT4". SP, diameter 10 and main type HT2 give
        ' "HIT-QS-10-SP-45-HT". Only HT4 and HT5 keep their own main type in the name.
        If dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP) Then
            barName = String.Format("HIT-QS-{0:00}-{1}-45-{2}", dataElement.ShearbarDiameter, IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP"), IIf(dataElement.MainType.Equals("HT4") Or dataElement.MainType.Equals("HT5"), dataElement.MainType, "HT"))
        Else
            barName = String.Format("HIT-QS-{0}-{1}-45-{2}", dataElement.ShearbarDiameter, IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP"), IIf(dataElement.MainType.Equals("HT4") Or dataElement.MainType.Equals("HT5"), dataElement.MainType, "HT"))
        End If

        'Position der Shearbars laut Tabelle aufnehmen
        Dim shArrangementCommand As New OleDbCommand(
          "SELECT SHArrangement.Index, SHArrangement.XPosition, SHArrangement.YPosition, SHArrangement.Mirrored FROM TAB_SHEAR_REINFORCEMENT_PLAN_ARRANGEMENT AS SHArrangement, TAB_HIT_MAIN_TYPES AS MainTypes WHERE MainTypes.Name=?" &
          " AND SHArrangement.BarCount=" & dataElement.Shearbars &
          " AND SHArrangement.CSBCount= 0 AND SHArrangement.BarDiameter=" & dataElement.ShearbarDiameter &
          " AND SHArrangement.Length=? AND MainTypes.ID=SHArrangement.MainType ORDER BY SHArrangement.Index", m_connection)
        ' Only the bar count and the diameter are concatenated into the text. CSBCount is fixed at
        ' 0, and the main type and length use the two ? placeholders.
        shArrangementCommand.CommandType = CommandType.Text
        shArrangementCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        ' OleDb fills placeholders by position, so MainType must be added before Length to match
        ' the order of the two ? marks in the SQL. Swapping these calls would bind the length to
        ' the main type filter and the main type to the length filter.
        shArrangementCommand.Parameters.AddWithValue("@Length", dataElement.Length)
        Dim shArrangementTable As DataTable = execute(shArrangementCommand)

        ' No arrangement row returns Nothing.
        If shArrangementTable Is Nothing OrElse shArrangementTable.Rows.Count = 0 Then
            Return Nothing
        End If

        ' Parts are fetched once and reused for every bar. No createOffsetX offset is computed for
        ' HT bars.
        Dim parts As IList(Of IShearReinforcementPart) = m_shearbarPartProvider.GetParts(dataElement.MainType, barName)
        ' Leftx is not changed anywhere in this method, so every bar gets 0 for the offset
        ' argument. RightX carries the running dX sum for the cut-off.
        Dim Leftx As Double = 0
        Dim RightX As Double = 0

        For i As Integer = 0 To shArrangementTable.Rows.Count - 1

            Dim shearReinforcement As ShearReinforcement
            Dim bMirrored As Boolean = CBool(shArrangementTable.Rows(i)("Mirrored"))
            If bMirrored Then
                ' The sixth argument is 0 here instead of the 0 or 30 plus half the diameter used
                ' by the Hit2 builders.
                shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                                CType(shArrangementTable.Rows(i)("XPosition"), Double), CType(shArrangementTable.Rows(i)("YPosition"), Double),
                                                                -Leftx, 0, 0.0, 0.0, bMirrored)
            Else
                shearReinforcement = New ShearReinforcement(barName, dataElement.ShearbarDiameter,
                                                                CType(shArrangementTable.Rows(i)("XPosition"), Double), CType(shArrangementTable.Rows(i)("YPosition"), Double),
                                                                -Leftx, 0, 0.0, 0.0, bMirrored)
            End If

            shearReinforcement.Part = parts
            ' Same cut-off rule as MVXL. For example, Length 500 and dX values 250, 250, 250 keep
            ' two bars, since 500 does not exceed 500, and stop at 750.
            RightX += shearReinforcement.dX
            If RightX > dataElement.Length Then Exit For
            shearReinforcements.Add(shearReinforcement)
        Next

        Return shearReinforcements
    End Function

#End Region

#Region "private"

    ''' <summary>
    ''' Computes the offset from the first three parts, read as length, arc and length. The result
    ''' is the first length, plus the arc radius minus half the diameter times the sine of the
    ''' second length's rotation, plus twice the diameter times its cosine, plus half of
    ''' HIT2GraphicElement.BIso. Example without BIso: length 100, radius 20, diameter 8 and
    ''' rotation 45 give 100 + 16·0.7071 + 16·0.7071 ≈ 122.63. Fewer than three parts give 0.
    ''' </summary>
    Private Function createOffsetX(parts As IList(Of IShearReinforcementPart), barDiameter As Integer) As Double

        If parts.Count < 3 Then Return 0

        ' CType throws InvalidCastException when a part is of the other kind, so the order length,
        ' arc, length is a precondition. The Nothing tests below only catch null entries.
        Dim l1 As IShearReinforcementPartLength = CType(parts(0), IShearReinforcementPartLength)
        Dim c As IShearReinforcementPartArc = CType(parts(1), IShearReinforcementPartArc)
        Dim l2 As IShearReinforcementPartLength = CType(parts(2), IShearReinforcementPartLength)
        If (l1 IsNot Nothing) And (l2 IsNot Nothing) And (c IsNot Nothing) Then
            ' Rotation is stored in degrees and converted to radians. A rotation of 0 reduces the
            ' result to the first length plus two diameters plus half of BIso.
            Return l1.Length + (c.Radius - barDiameter / 2) * Math.Sin((l2.Rotation * Math.PI) / 180.0) +
                    2 * barDiameter * Math.Cos((l2.Rotation * Math.PI) / 180.0) + HIT2GraphicElement.BIso / 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Builds parts from the name-based query in [Position] order. A row becomes an arc part when
    ''' ArcRadius is non-zero and a length part otherwise. This differs from isPartLength: a row
    ''' with Length, LengthRotation and ArcRadius all 0 becomes a length part here but an arc part
    ''' in the id-based overload. The result is a modifiable list, empty when the name has no rows.
    ''' </summary>
    <Obsolete("m_shearbarPartProvider verwenden")>
    Private Function createShearReinforcementParts(name As String) As IList(Of IShearReinforcementPart)

        Dim c As New List(Of IShearReinforcementPart)
        Dim dtable As DataTable = execute(getShearReinforcementParts(name))

        For Each row As DataRow In dtable.Rows
            ' CType of a DBNull ArcRadius throws InvalidCastException, so every part row needs a
            ' value in that column.
            If CType(row("ArcRadius"), Double) = 0 Then
                c.Add(createLengthPart(row))
            Else
                c.Add(createArcPart(row))
            End If
        Next

        Return c

    End Function

    ''' <summary>
    ''' Reads only Length, LengthRotation and IsStainlessSteel; the Arc columns of the row are
    ''' ignored.
    ''' </summary>
    Private Function createLengthPart(row As DataRow) As IShearReinforcementPartLength
        Dim l As IShearReinforcementPartLength = New ShearReinforcementPartLength(CType(row("Length"), Double),
                                    CType(row("LengthRotation"), Double), CBool(row("IsStainlessSteel")))
        Return l
    End Function

    ''' <summary>
    ''' Reads ArcStart, ArcEnd, ArcMx, ArcMy, ArcRadius and IsStainlessSteel; the Length columns of
    ''' the row are ignored.
    ''' </summary>
    Private Function createArcPart(row As DataRow) As IShearReinforcementPartArc

        Dim a As IShearReinforcementPartArc = New ShearReinforcementPartArc(CType(row("ArcStart"), Double),
                                CType(row("ArcEnd"), Double), CType(row("ArcMx"), Double), CType(row("ArcMy"), Double),
                                CType(row("ArcRadius"), Double), CType(row("IsStainlessSteel"), Boolean))

        Return a

    End Function

    ''' <summary>
    ''' Builds parts for a catalog id through the saved query and returns them in a read-only
    ''' wrapper, so callers cannot add or remove parts. Each row's kind is decided by isPartLength.
    ''' When the table is Nothing, the result is an empty read-only list.
    ''' </summary>
    Public Function createShearReinforcementParts(id As Integer) As IList(Of IShearReinforcementPart)

        Dim c As New List(Of IShearReinforcementPart)
        Dim dtable As DataTable = execute(getShearReinforcementPartQuery(id))
        If dtable IsNot Nothing Then

            For Each row As DataRow In dtable.Rows
                c.Add(createShearReinforcementPart(row))
            Next
        End If

        Return c.AsReadOnly()

    End Function

    ''' <summary>
    ''' Calls the saved query qryXShearReinforcementPartsByID by name as a stored procedure with one
    ''' positional parameter. The integer id is assigned to a parameter declared VarChar.
    ''' </summary>
    Private Function getShearReinforcementPartQuery(id As Integer) As OleDbCommand

        Dim c As New OleDbCommand("qryXShearReinforcementPartsByID", m_connection)
        c.CommandType = CommandType.StoredProcedure

        Dim p As New OleDbParameter("@ID", OleDbType.VarChar)
        p.Value = id

        c.Parameters.Add(p)
        Return c

    End Function

    ''' <summary>
    ''' A row with a non-zero Length or LengthRotation becomes a length part; any other row is built
    ''' from the Arc columns as an arc part.
    ''' </summary>
    Private Function createShearReinforcementPart(row As DataRow) As IShearReinforcementPart

        Dim p As IShearReinforcementPart
        If isPartLength(row) Then
            p = New ShearReinforcementPartLength(CType(row("Length"), Double),
                                                       CType(row("LengthRotation"), Double), CType(row("IsStainlessSteel"), Boolean))
        Else
            p = New ShearReinforcementPartArc(CType(row("ArcStart"), Double),
                                               CType(row("ArcEnd"), Double), CType(row("ArcMx"), Double), CType(row("ArcMy"), Double),
                                               CType(row("ArcRadius"), Double), CType(row("IsStainlessSteel"), Boolean))
        End If
        Return p
    End Function

    ''' <summary>
    ''' Both columns need values, since a DBNull in either makes CType throw. Example: Length 0 with
    ''' LengthRotation 90 still counts as a length part.
    ''' </summary>
    Private Function isPartLength(row As DataRow) As Boolean
        Return (CType(row("Length"), Double) <> 0) OrElse
               (CType(row("LengthRotation"), Double) <> 0)
    End Function

    ''' <summary>
    ''' Joins the parts to their reinforcement by ShearReinforcementID, filters by the bound name
    ''' and orders by [Position]. That order is the one createOffsetX reads as length, arc, length.
    ''' A Nothing name is bound as an empty string.
    ''' </summary>
    Private Function getShearReinforcementParts(name As String) As OleDbCommand
        Dim c As New OleDbCommand(
            "SELECT  ArcMx, ArcMy, ArcStart, ArcEnd, ArcRadius, IsStainlessSteel, Length, LengthRotation " &
            " FROM TAB_SHEAR_PARTS, TAB_SHEAR_REINFORCEMENTS WHERE (TAB_SHEAR_REINFORCEMENTS.ID =TAB_SHEAR_PARTS.ShearReinforcementID) AND TAB_SHEAR_REINFORCEMENTS.Name =? ORDER BY [Position]",
            m_connection) With {.CommandType = CommandType.Text}
        c.Parameters.AddWithValue("@Name", If(name, String.Empty))
        Return c
    End Function

    ''' <summary>
    ''' Scans every catalog name with the given diameter and parses diameter, joint width, angle and
    ''' variant letter from it. It returns the first name whose four parts equal the arguments, or
    ''' "" when none does. Example: "HIT-QS-08-SP-37,5-A" parses as 8, SP, 37.5 and A. The pattern
    ''' is anchored only at the start, so text after the variant letter is ignored. Row order is
    ''' whatever the query returns, since it has no ORDER BY.
    ''' </summary>
    Private Function getShearReinforcementBarForElement(jointWidth As String, barDiameter As Integer,
                                                        angle As Double, barVariant As String) As String
        Dim barTable As DataTable = execute(getShearReinforcement(barDiameter))

        For Each row As DataRow In barTable.Rows
            Dim barName As String = row("Name").ToString()

            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"
            Dim regex As New Regex(pattern)
            Dim barNameHT As Match = regex.Match(barName)
            Dim barNameQsds As Integer
            ' A name that does not fit the pattern leaves every group empty, TryParse leaves both
            ' numbers at 0, and the empty JointWidth never equals HP or SP, so such names are
            ' skipped.
            Integer.TryParse(barNameHT.Groups("QSds").Value, barNameQsds)
            Dim barNameAngle As Double
            Double.TryParse(barNameHT.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barNameAngle)

            ' The angle is compared exactly, so a parsed 37.5 only equals an angle argument of
            ' exactly 37.5. And evaluates all four tests before deciding.
            If (barNameHT.Groups("JointWidth").Value = jointWidth) And
               (barNameAngle = angle) And
               (barDiameter = barNameQsds) And
               (barNameHT.Groups("Variant").Value = barVariant) Then
                Return barName
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Runs the same scan as getShearReinforcementBarForElement. When no name fits, it returns that
    ''' method's result for the same four arguments, which is "" if nothing in the catalog fits.
    ''' </summary>
    Private Function getShearReinforcementBarForDDElement(jointWidth As String, barDiameter As Integer,
                                                          angle As Double, barVariant As String) As String
        Dim barTable As DataTable = execute(getShearReinforcement(barDiameter))

        For Each row As DataRow In barTable.Rows
            Dim barName As String = row("Name").ToString()

            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"
            Dim regex As New Regex(pattern)
            Dim barNameHT As Match = regex.Match(barName)
            Dim barNameQsds As Integer
            Integer.TryParse(barNameHT.Groups("QSds").Value, barNameQsds)
            Dim barNameAngle As Double
            Double.TryParse(barNameHT.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barNameAngle)

            If (barNameHT.Groups("JointWidth").Value = jointWidth) And
               (barNameAngle = angle) And
               (barDiameter = barNameQsds) And
               (barNameHT.Groups("Variant").Value = barVariant) Then
                Return barName
            End If
        Next
        Return getShearReinforcementBarForElement(jointWidth, barDiameter, angle, barVariant)
    End Function

    ''' <summary>
    ''' Same scan and same fallback as the DD search, used by the ZD builder.
    ''' </summary>
    Private Function getShearReinforcementBarForZDElement(jointWidth As String, barDiameter As Integer,
                                                          angle As Double, barVariant As String) As String
        Dim barTable As DataTable = execute(getShearReinforcement(barDiameter))

        For Each row As DataRow In barTable.Rows
            Dim barName As String = row("Name").ToString()

            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"
            Dim regex As New Regex(pattern)
            Dim barNameHT As Match = regex.Match(barName)
            Dim barNameQsds As Integer
            Integer.TryParse(barNameHT.Groups("QSds").Value, barNameQsds)
            Dim barNameAngle As Double
            Double.TryParse(barNameHT.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barNameAngle)

            If (barNameHT.Groups("JointWidth").Value = jointWidth) And
               (barNameAngle = angle) And
               (barDiameter = barNameQsds) And
               (barNameHT.Groups("Variant").Value = barVariant) Then
                Return barName
            End If
        Next
        Return getShearReinforcementBarForElement(jointWidth, barDiameter, angle, barVariant)
    End Function

    ''' <summary>
    ''' Same scan and same fallback as the DD search, used by the ZVX builder.
    ''' </summary>
    Private Function getShearReinforcementBarForZVXElement(jointWidth As String, barDiameter As Integer,
                                                           angle As Double, barVariant As String) As String
        Dim barTable As DataTable = execute(getShearReinforcement(barDiameter))

        For Each row As DataRow In barTable.Rows
            Dim barName As String = row("Name").ToString()
            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"

            Dim regex As New Regex(pattern)
            Dim barNameHT As Match = regex.Match(barName)

            Dim barNameQsds As Integer
            Integer.TryParse(barNameHT.Groups("QSds").Value, barNameQsds)
            Dim barNameAngle As Double
            Double.TryParse(barNameHT.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barNameAngle)

            If (barNameHT.Groups("JointWidth").Value = jointWidth) And
               (barNameAngle = angle) And
               (barDiameter = barNameQsds) And
               (barNameHT.Groups("Variant").Value = barVariant) Then
                Return barName
            End If
        Next
        Return getShearReinforcementBarForElement(jointWidth, barDiameter, angle, barVariant)
    End Function

    ' ACHTUNG nur für einen kleinen Spezialfall, nur für ZDX
    Private Function getShearReinforcementBarsForZDXElement(jointWidth As String, barDiameter As Integer,
                                                            angle As Double, barVariant As String) As String()
        ' Collects every catalog name that matches width, angle and diameter and whose variant
        ' letter equals any +-separated part of barVariant. Names come in catalog row order, not
        ' in the order of the parts. Example: "A+C" with one A name and one C name gives two
        ' names, "A" alone gives one, and no fit gives an empty array.
        Dim barTable As DataTable = execute(getShearReinforcement(barDiameter))
        Dim barNames As New List(Of String)

        For Each row As DataRow In barTable.Rows
            Dim barName As String = row("Name").ToString()

            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"
            Dim regex As New Regex(pattern)
            Dim barNameHT As Match = regex.Match(barName)
            Dim barNameQsds As Integer
            Integer.TryParse(barNameHT.Groups("QSds").Value, barNameQsds)
            Dim barNameAngle As Double
            Double.TryParse(barNameHT.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barNameAngle)
            'Aufteilung der Äntry durch + und Überprüfung ob in Einzel oder Mehfachvarianten vorkommt
            For Each part As String In barVariant.Split("+"c)
                ' A name is added once for each matching part, so a barVariant that repeats a
                ' letter, such as "A+A", adds the same name twice.
                If (barNameHT.Groups("JointWidth").Value = jointWidth) And
                   (barNameAngle = angle) And
                   (barDiameter = barNameQsds) And
                   (barNameHT.Groups("Variant").Value = part) Then
                    barNames.Add(barName)
                End If
            Next
        Next
        Return barNames.ToArray()
    End Function

    ''' <summary>
    ''' Selects the names of every catalog bar with the given diameter. The diameter is concatenated
    ''' into the SQL text, and there is no ORDER BY, so the scans above see rows in provider order.
    ''' </summary>
    Private Function getShearReinforcement(diameter As Integer) As OleDbCommand
        Return New OleDbCommand("SELECT Name FROM TAB_SHEAR_REINFORCEMENTS WHERE TAB_SHEAR_REINFORCEMENTS.Diameter =" & diameter.ToString() & "",
                                m_connection) With {.CommandType = CommandType.Text}
    End Function


    ''' <summary>
    ''' Fills a new DataSet through an OleDbDataAdapter and returns its table named
    ''' tblShearReinforcement. Fill opens the connection when it is closed and closes it again
    ''' afterwards, and leaves an already open connection open. The ByRef parameter is never
    ''' reassigned. Database errors propagate to the caller as exceptions.
    ''' </summary>
    Private Function execute(ByRef command As OleDbCommand) As DataTable

        Dim adapter As New OleDbDataAdapter(command)
        Dim ds As New DataSet()
        adapter.Fill(ds, "tblShearReinforcement")

        Return ds.Tables("tblShearReinforcement")
    End Function

    ''' <summary>
    ''' Fills the position lists per diameter and bar count. Each list has exactly as many entries
    ''' as its BarCount. Diameters 6, 8 and 10 get identical lists, while diameter 12 has its own
    ''' values and no lists for 2, 3 or 7 bars.
    ''' </summary>
    Private Sub FillMeasurements()
        _MeasuresShearReinforcement = New Dictionary(Of BarDSLDiameterCountKey, List(Of Double))
        Dim key As BarDSLDiameterCountKey
        '6er
        key.Diameter = 6
        ' key is a value type, so each Add stores a copy. Changing key.BarCount for the next entry
        ' leaves the keys already added unchanged.
        key.BarCount = 2
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 630})
        key.BarCount = 3
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 380, 250})
        key.BarCount = 4
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 250, 250, 250})
        key.BarCount = 5
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 130, 250, 120, 130})
        key.BarCount = 6
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 250, 120, 130})
        key.BarCount = 7
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 120, 130, 120, 130})
        key.BarCount = 8
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 120, 130, 120, 130, 120})
        key.BarCount = 10
        ' The ten-bar list has the same values for every diameter, including 12.
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 86, 86, 86, 86, 156, 86, 86, 86, 86})
        key.BarCount = 12
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 60, 60, 130, 60, 60, 130, 60, 60, 130, 60, 60})
        '8er
        key.Diameter = 8
        ' Diameter 8 repeats the diameter 6 lists value for value.
        key.BarCount = 2
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 630})
        key.BarCount = 3
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 380, 250})
        key.BarCount = 4
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 250, 250, 250})
        key.BarCount = 5
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 130, 250, 120, 130})
        key.BarCount = 6
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 250, 120, 130})
        key.BarCount = 7
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 120, 130, 120, 130})
        key.BarCount = 8
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 120, 130, 120, 130, 120})
        key.BarCount = 10
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 86, 86, 86, 86, 156, 86, 86, 86, 86})
        key.BarCount = 12
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 60, 60, 130, 60, 60, 130, 60, 60, 130, 60, 60})
        '10er
        key.Diameter = 10
        ' Diameter 10 repeats the diameter 6 lists value for value.
        key.BarCount = 2
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 630})
        key.BarCount = 3
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 380, 250})
        key.BarCount = 4
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 250, 250, 250})
        key.BarCount = 5
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 130, 250, 120, 130})
        key.BarCount = 6
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 250, 120, 130})
        key.BarCount = 7
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 120, 130, 120, 130})
        key.BarCount = 8
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 120, 130, 120, 130, 120, 130, 120})
        key.BarCount = 10
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 86, 86, 86, 86, 156, 86, 86, 86, 86})
        key.BarCount = 12
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {68.5, 60, 60, 130, 60, 60, 130, 60, 60, 130, 60, 60})
        '12er
        key.Diameter = 12
        ' Diameter 12 starts at 4 bars, so a scaled count of 2, 3 or 7 with diameter 12 makes
        ' createShearReinforcement return Nothing.
        key.BarCount = 4
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {92.5, 250, 250, 250})
        key.BarCount = 5
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {188.5, 130, 250, 120, 130})
        key.BarCount = 6
        ' The diameter 12 lists for 6, 8 and 12 bars differ from the smaller diameters, and every
        ' diameter 12 list starts at 82.5 or 92.5 except the 5-bar list, which starts at 188.5.
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 128, 88, 284, 128, 88})
        key.BarCount = 8
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 128, 88, 128, 156, 128, 88, 128})
        key.BarCount = 10
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 86, 86, 86, 86, 156, 86, 86, 86, 86})
        key.BarCount = 12
        _MeasuresShearReinforcement.Add(key, New List(Of Double) From {82.5, 72, 72, 56, 72, 72, 156, 72, 72, 56, 72, 72})

    End Sub

    ''' <summary>
    ''' Fills the SP and HP angle tables. Each table holds heights 160 to 350 in steps of 10 for
    ''' diameters 6, 8, 10 and 12 and both CSB types, which makes 80 keys per type and 160 per
    ''' table. Both tables and both types store an angle of 0 for height 160 with diameters 10 and
    ''' 12, and for height 170 with diameter 12.
    ''' </summary>
    Private Sub FillAngles()
        'SC-Sturz
        _AnglesSPShearReinforcement = New Dictionary(Of HeightDiameterKey, Double)

        ' Keys are created with New, and later lookups build fresh instances, so HeightDiameterKey
        ' must compare Height, Diameter and CSB_Type by value for lookups to find these entries.
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 0)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 0)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 0)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)

        ' For SP with CSB_0_4_6, diameter 6 goes from 32 through 37.5 at 200 to 45 from 220.
        ' Diameter 8 goes from 30 through 37.5 at 200 to 45 from 240. Diameter 10 goes from 30
        ' through 37.5 at 200 to 45 from 250. Diameter 12 is 30 from 180 to 210 and 37.5 from 220.
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        ' From 250 upward, the SP CSB_0_4_6 angles stay constant: 45 for diameters 6, 8 and 10,
        ' and 37.5 for diameter 12.
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        'PC-Sturz
        _AnglesHPShearReinforcement = New Dictionary(Of HeightDiameterKey, Double)
        ' HP with CSB_0_4_6 changes angle at the same heights as SP but with larger values.
        ' Diameter 6 goes 40, 45 and 55. Diameter 8 goes 37.5, 45 and 55. Diameter 10 goes 37.5,
        ' 45 and 55. Diameter 12 goes 37.5, then 45 from 220.
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 0)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 0)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 0)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        ' From 250 upward, the HP CSB_0_4_6 angles stay at 55 for diameters 6, 8 and 10 and at 45
        ' for diameter 12.
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_0_4_6}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_0_4_6}, 45)

        'SC-Stürze
        '2er und 3er
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        ' For SP with CSB_2_3 there is a single step at height 260. Diameter 6 goes from 32 to 45,
        ' diameters 8 and 10 from 30 to 45, and diameter 12 from 30 to 37.5. The zero-angle cells
        ' at low heights are the same as for CSB_0_4_6.
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 0)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 0)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 0)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 32)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 30)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 30)

        ' First height at which the SP CSB_2_3 angles rise; from here to 350 they stay constant.
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 45)
        _AnglesSPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        'PC-Sturz
        '2er und 3er
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        ' For HP with CSB_2_3 the step is also at 260. Diameter 6 goes from 40 to 55, diameters 8
        ' and 10 from 37.5 to 55, and diameter 12 from 37.5 to 45.
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 0)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 160, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 0)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 170, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 0)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 180, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 190, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 200, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 210, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 220, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 230, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 240, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 40)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 250, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 37.5)

        ' First height at which the HP CSB_2_3 angles rise; the values from here up to 350 repeat
        ' unchanged.
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 260, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 270, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 280, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 290, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 300, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 310, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 320, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 330, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 340, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 6, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 8, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 10, .CSB_Type = CSBTYPE.CSB_2_3}, 55)
        ' Last entry; any height above 350 or below 160 has no key in either table, and the IIf
        ' lookup in createShearReinforcement throws KeyNotFoundException for it.
        _AnglesHPShearReinforcement.Add(New HeightDiameterKey With {.Height = 350, .Diameter = 12, .CSB_Type = CSBTYPE.CSB_2_3}, 45)

    End Sub

    ''' <summary>
    ''' Fills eight entries, one per CSB type and diameter. The two types differ only for diameter
    ''' 6, which gets E for CSB_2_3 and B for CSB_0_4_6. The chosen letter is later compared with
    ''' the variant letter parsed from catalog names.
    ''' </summary>
    Private Sub FillVariants()
        _VariantsShearReinforcement = New Dictionary(Of CSBTypeDiameterKey, String)

        ' CSB_2_3 letters; diameters 10 and 12 share "D".
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_2_3, .Diameter = 6}, "E")
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_2_3, .Diameter = 8}, "A")
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_2_3, .Diameter = 10}, "D")
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_2_3, .Diameter = 12}, "D")

        ' CSB_0_4_6 letters; only diameter 6 differs from the CSB_2_3 block above.
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_0_4_6, .Diameter = 6}, "B")
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_0_4_6, .Diameter = 8}, "A")
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_0_4_6, .Diameter = 10}, "D")
        _VariantsShearReinforcement.Add(New CSBTypeDiameterKey With {.CSB_Type = CSBTYPE.CSB_0_4_6, .Diameter = 12}, "D")
    End Sub

    ''' <summary>
    ''' Finds a shearbar id for the element's main type and joint width. A null SBDiameter, hCv or
    ''' CsbCount in an assignment row matches any value. hCv is height minus concrete cover, and the
    ''' CSB count is not scaled by length. The id of the first row is returned; with several
    ''' matches, such as a wildcard row and an exact row, the winner depends on row order, because
    ''' there is no ORDER BY. No match gives no value.
    ''' </summary>
    Private Function GetShearbarIdByAssignment(dataElement As IHit2DataElement) As Integer?
        Dim assignmentCommand As New OleDb.OleDbCommand(
            "SELECT Assignments.ShearbarId FROM TAB_SHEARBAR_ASSIGNMENT AS Assignments, TAB_HIT_MAIN_TYPES AS MainTypes, TAB_JOINT_WIDTH AS JointWidth WHERE MainTypes.Name=?" &
            " AND JointWidth.Width=" & dataElement.InsulatingWidth &
            " AND (ISNULL(Assignments.SBDiameter) OR Assignments.SBDiameter=" & dataElement.ShearbarDiameter & ")" &
            " AND (ISNULL(Assignments.hCv) OR Assignments.hCv=" & dataElement.Height - dataElement.ConcreteCover & ")" &
            " AND (ISNULL(Assignments.CsbCount) OR Assignments.CsbCount=" & dataElement.CompoundShearBrackets & ")" &
            " AND MainTypes.ID=Assignments.MainTypeId AND JointWidth.ID=Assignments.JointWidthId", m_connection)

        assignmentCommand.CommandType = CommandType.Text
        assignmentCommand.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))

        Dim assignmentTable As DataTable = execute(assignmentCommand)
        ' Return Nothing in an Integer? function yields an empty nullable, which both callers test
        ' with HasValue.
        If assignmentTable.Rows.Count = 0 Then Return Nothing

        ' CInt throws if the first row's ShearbarId is DBNull.
        Return CInt(assignmentTable.Rows(0)(0))
    End Function

    ''' <summary>
    ''' Looks the id up in TAB_SHEAR_REINFORCEMENTS and returns its Name, or Nothing when the id has
    ''' no row. CStr of a DBNull Name throws. The id is concatenated into the SQL text.
    ''' </summary>
    Private Function GetShearbarNameById(id As Integer) As String
        Dim assignmentCommand As New OleDb.OleDbCommand("SELECT Name FROM TAB_SHEAR_REINFORCEMENTS WHERE ID = " & id, m_connection)
        assignmentCommand.CommandType = CommandType.Text

        Dim assignmentTable As DataTable = execute(assignmentCommand)
        If assignmentTable.Rows.Count = 0 Then Return Nothing
        Return CStr(assignmentTable.Rows(0)("Name"))
    End Function


#End Region


End Class
