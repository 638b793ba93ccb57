' Looks up the rotation angle of an element's shear reinforcement bars from an Access database
' read through the Jet OLE DB provider. The constructor opens the database, loads four lookup
' tables into memory and closes the connection, so each ShearBarAngle call only filters those
' DataTables. ShearBarAngle chains lookups: an angle by main type, joint width, height and bar
' diameter; a bar variant by the same keys; a bar name found by parsing names with a regular
' expression; and that bar's LengthRotation. Any lookup that finds nothing yields 0.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Imports HIT.Contract
Imports SellaVia.Common.Functions.StringExtension
Imports SellaVia.Common
Imports HIT.Data.Contracts

Friend Class ShearReinforcementAngleProvider
    Implements IShearReinforcementAngleProvider
    ''' <summary>
    ''' German format uses a comma as decimal separator, so an angle written 7,5 inside a bar name
    ''' parses as 7.5.
    ''' </summary>
    Private m_NumberFormatInfo_deDE As NumberFormatInfo = CultureInfo.GetCultureInfo("de-DE").NumberFormat

    Private m_connection As JetOleDb.OleDbConnection = Nothing

    ''' <summary>
    ''' Filled once by Init from the constructor and not reloaded, so later database changes are not
    ''' seen.
    ''' </summary>
    Private m_angles As DataTable
    Private m_BarVariant As DataTable
    Private m_ShearbarNames As DataTable
    Private m_ShearbarAngles As DataTable

    Public Sub New()
        Dim databaseName As String = "HITGraphicElements.mdb"
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(ProgramProperties.DatabaseDirectory, "Data", databaseName) & ";Jet OLEDB:Database Password=<database-password>;"
        m_connection = New JetOleDb.OleDbConnection(connectionString)
        Init()
    End Sub

    Public Function ShearBarAngle(element As IHit2Element, sbDiameter As Double) As Double Implements IShearReinforcementAngleProvider.ShearBarAngle
        ' Any element type containing SP selects the SP joint width; every other type falls back
        ' to HP.
        Dim jointWidth = "HP"
        If (element.Type.Contains("SP")) Then jointWidth = "SP"
        ' The invariant culture makes the filter see a dot as decimal point, e.g. h = 25.5 is
        ' written 25.5, not 25,5.
        Dim angles = m_angles.Select($"MainType = '{element.MainType}' AND JointWidth = '{jointWidth}' AND hCv = {element.h.ToString(CultureInfo.InvariantCulture)} AND SBDiameter = {sbDiameter.ToString(CultureInfo.InvariantCulture)}")

        Dim angleRotation As Double
        ' With several matching rows only the first is used.
        If angles.Count = 0 Then
            Return 0
        Else
            angleRotation = CDbl(angles(0).Item("Angle"))
            ' MVXL elements take the table angle directly and skip the variant and bar name
            ' lookups.
            If element.MainType = "MVXL" Then Return angleRotation
        End If

        Dim variants = m_BarVariant.Select($"MainType = '{element.MainType}' AND JointWidth = '{jointWidth}' AND ElementHeight = {element.h.ToString(CultureInfo.InvariantCulture)} AND BarDiameter = {sbDiameter.ToString(CultureInfo.InvariantCulture)}")

        If variants.Count = 0 Then
            Return 0
        Else
            Dim barVariant As String = variants(0).Item("Variant").ToString()
            ' CInt rounds the diameter to a whole number to compare with the integer diameter
            ' parsed from bar names; the table angle becomes the angle to match.
            Dim barname As String = getShearReinforcementBarForZVXElement(jointWidth, CInt(sbDiameter), angleRotation, barVariant)

            Dim ShearBarAngle_ = m_ShearbarAngles.Select($"ShearReinforcementName = '{barname}'")

            If ShearBarAngle_.Count = 0 Then
                Return 0
            Else
                Return CDbl(ShearBarAngle_(0).Item("LengthRotation"))
            End If

        End If
    End Function

    Private Sub Init()
        m_connection.Open()

        Dim cmd_getAngles As New JetOleDb.OleDbCommand("SELECT TAB_HIT_MAIN_TYPES.Name AS MainType, SHAngle.hCv, SHAngle.SBDiameter, TAB_JOINT_WIDTH.Name AS JointWidth, SHAngle.Angle FROM (TAB_ELEMENT_HCV_SHEARREINFORCEMENT_ANGLE AS SHAngle INNER JOIN TAB_HIT_MAIN_TYPES ON SHAngle.MainType = TAB_HIT_MAIN_TYPES.ID) INNER JOIN TAB_JOINT_WIDTH ON SHAngle.JointWidth = TAB_JOINT_WIDTH.ID ORDER By TAB_HIT_MAIN_TYPES.ID;", m_connection)
        cmd_getAngles.CommandType = CommandType.Text
        m_angles = execute(cmd_getAngles)

        Dim cmd_getBarVariant As New JetOleDb.OleDbCommand("SELECT TAB_HIT_MAIN_TYPES.Name AS MainType, TAB_JOINT_WIDTH.Name AS JointWidth, SHXVariant.ElementHeight, SHXVariant.BarDiameter, SHXVariant.Variant FROM (TAB_SHEARREINFORCEMENT_XVARIANT AS SHXVariant INNER JOIN TAB_HIT_MAIN_TYPES ON SHXVariant.MainType = TAB_HIT_MAIN_TYPES.ID) INNER JOIN TAB_JOINT_WIDTH ON SHXVariant.JointWidth = TAB_JOINT_WIDTH.ID ORDER By TAB_HIT_MAIN_TYPES.ID;", m_connection)
        cmd_getBarVariant.CommandType = CommandType.Text
        m_BarVariant = execute(cmd_getBarVariant)

        Dim cmd_getBarNames As New JetOleDb.OleDbCommand("SELECT Name, Diameter FROM TAB_SHEAR_REINFORCEMENTS Order By ID;", m_connection)
        cmd_getBarNames.CommandType = CommandType.Text
        m_ShearbarNames = execute(cmd_getBarNames)

        ' Only rows with LengthRotation greater than 5 are loaded, so a bar with a smaller
        ' rotation also makes ShearBarAngle return 0.
        Dim cmd_getBarAngles As New JetOleDb.OleDbCommand("SELECT TAB_SHEAR_REINFORCEMENTS.Name AS ShearReinforcementName, LengthRotation FROM TAB_SHEAR_PARTS_XTYPES INNER JOIN TAB_SHEAR_REINFORCEMENTS ON TAB_SHEAR_PARTS_XTYPES.ShearReinforcementID = TAB_SHEAR_REINFORCEMENTS.ID WHERE LengthRotation >5 ORDER By TAB_SHEAR_REINFORCEMENTS.ID;", m_connection)
        cmd_getBarAngles.CommandType = CommandType.Text
        m_ShearbarAngles = execute(cmd_getBarAngles)

        m_connection.Close()
    End Sub

    ''' <summary>
    ''' Each call fills a new DataSet, so reusing the table name for every query causes no clash.
    ''' </summary>
    Private Function execute(ByRef command As JetOleDb.OleDbCommand) As DataTable
        Dim oleAdapter As JetOleDb.OleDbDataAdapter = New JetOleDb.OleDbDataAdapter(command)
        Dim result As DataSet = New DataSet()
        oleAdapter.Fill(result, "tblShearReinforcement")

        Return result.Tables("tblShearReinforcement")
    End Function

    ''' <summary>
    ''' Scans bar names in ID order and returns the first whose parsed joint width, angle, diameter
    ''' and variant letter all equal the arguments, or an empty string. Example: HIT-QS-10-HP-7,5-A
    ''' gives diameter 10, joint width HP, angle 7.5 and variant A.
    ''' </summary>
    Private Function getShearReinforcementBarForElement(jointWidth As String, barDiameter As Integer, angle As Double, barVariant As String) As String
        For Each row As DataRow In m_ShearbarNames.Rows
            Dim shearReinforcementName As String = row.Item("Name").ToString()

            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"
            Dim regEx As Regex = New Regex(pattern)
            Dim m As Match = regEx.Match(shearReinforcementName)

            Dim shearBarDiameter As Integer
            ' A name not matching the pattern leaves the groups empty, so TryParse leaves 0 and
            ' the name cannot match a positive diameter.
            Integer.TryParse(m.Groups("QSds").Value, shearBarDiameter)
            Dim barAngle As Double
            Double.TryParse(m.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barAngle)

            If m.Groups("JointWidth").Value = jointWidth And barAngle = angle And barDiameter = shearBarDiameter And m.Groups("Variant").Value = barVariant Then
                Return shearReinforcementName
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Like getShearReinforcementBarForElement, but the variant may list letters joined by plus
    ''' signs, e.g. A+C, and a name matches if its letter equals any of them; without a match the
    ''' unsplit variant string is passed to the single-letter search.
    ''' </summary>
    Private Function getShearReinforcementBarForZVXElement(jointWidth As String, barDiameter As Integer, angle As Double, barVariant As String) As String
        For Each row As DataRow In m_ShearbarNames.Rows
            Dim shearReinforcementName As String = row.Item("Name").ToString()

            Dim pattern As String = "^HIT-QS-(?<QSds>\d{1,2})-(?<JointWidth>HP|SP)-(?<Angle>\d{1,2}[\.,]?\d?)-(?<Variant>A|B|C|D|E)"
            Dim regEx As Regex = New Regex(pattern)
            Dim m As Match = regEx.Match(shearReinforcementName)

            Dim shearBarDiameter As Integer
            Integer.TryParse(m.Groups("QSds").Value, shearBarDiameter)
            Dim barAngle As Double
            Double.TryParse(m.Groups("Angle").Value, NumberStyles.Any, m_NumberFormatInfo_deDE, barAngle)

            Dim variants As String() = barVariant.Split("+"c)
            For Each [variant] As String In variants
                If m.Groups("JointWidth").Value = jointWidth And barAngle = angle And barDiameter = shearBarDiameter And m.Groups("Variant").Value = [variant] Then
                    Return shearReinforcementName
                End If
            Next

        Next

        Return getShearReinforcementBarForElement(jointWidth, barDiameter, angle, barVariant)
    End Function
End Class
