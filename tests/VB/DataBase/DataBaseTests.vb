Imports System.IO
Imports SellaVia.DataBase
Imports SellaVia.Validating

Namespace DataBase

    ''' <summary>The catalogue and validating files the build writes into the output's Data folder.</summary>
    Public Class DataBaseTests
        ''' <summary>
        ''' This is the Data folder beside the test output, where the build writes the database
        ''' files.
        ''' </summary>
        Private Shared ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")

        <Fact>
        Public Sub DataBaseReaderReadsTheMainTypes()
            ' The secured catalogue is opened with a user login, and the main types must come back
            ' as these five, in this order.
            Using reader As New DataBaseReader(Path.Combine(DataFolder, "HIT2_DIN.mdb"), DataBaseTypes.ACCESS_MDB, DataBaseSecurityLevel.SECURED, New UserInfo("Admin", "<password>"))
                Dim table = reader.readDataTable("SELECT MainType FROM TAB_ELEMENT_MAINTYPE;", "TAB_ELEMENT_MAINTYPE")
                Assert.Equal({"MV", "MVX", "ZVX", "DD", "ZDX"}, table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("MainType"))))
            End Using
        End Sub

        <Fact>
        Public Sub DataBaseReaderGivesNothingForAFailedQuery()
            Using reader As New DataBaseReader(Path.Combine(DataFolder, "HIT2_DIN.mdb"), DataBaseTypes.MsAccess)
                ' A query on a missing table returns Nothing rather than throwing.
                Assert.Null(reader.readDataTable("SELECT * FROM NoSuchTable", "NoSuchTable"))
            End Using
        End Sub

        <Fact>
        Public Sub GetRangeReadsTheRangeOfThatCodeAndCase()
            Dim values As IValidatingValues = New ValidatingValuesMDB(Path.Combine(DataFolder, "HitValidating.mdb"), "")
            Dim min As Integer, max As Integer
            ' Min and max are passed by reference and filled from the range stored for that
            ' property, code and case, 180 to 250 here.
            values.GetRange("hHIT", "US HIT2", "Case1_1", min, max)
            Assert.Equal(180, min)
            Assert.Equal(250, max)
        End Sub

        <Fact>
        Public Sub GetRangeLeavesTheValuesOfAnUnknownPropertyAlone()
            Dim values As IValidatingValues = New ValidatingValuesMDB(Path.Combine(DataFolder, "HitValidating.mdb"), "")
            ' Both are preset to -1, so the asserts show an unknown property leaves them untouched
            ' rather than setting them to 0.
            Dim min As Double = -1, max As Double = -1
            values.GetRange("NoSuchProperty", "DIN 1045-1 HIT2", "Case2", min, max)
            Assert.Equal(-1.0, min)
            Assert.Equal(-1.0, max)
        End Sub
    End Class

End Namespace
