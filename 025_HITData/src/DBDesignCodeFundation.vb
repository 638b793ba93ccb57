' Reads HIT element data from an OLE DB database for a concrete design code, building on
' DBDesignCode. Each query method opens the shared connection when it is closed, runs a named
' stored query and closes the connection again. Setting Position fixes the Concrete and
' ConcreteSlab names. The resistance and load-capacity queries use those names and retry with each
' concrete that qryConcretesLower returns, swapping Concrete for a while, until one yields rows.
' Product notations are first checked by regular expression, then split on hyphens to get the load
' range and height for the reinforcement lookup.
Option Strict On
Imports JetOleDb
Imports SellaVia.DataBase
Imports HIT.Contract

''' <summary>
''' Base class for Database handling for all designcodes greater than DIN V 1045-1: 2001-02. 
''' </summary>
''' <remarks></remarks>
Friend Class DBDesignCodeFundation
    Inherits DBDesignCode

    ''' <summary>
    ''' Shared by every query method: each opens it only if it is closed and closes it afterwards,
    ''' so calls run one after another rather than holding it open.
    ''' </summary>
    Protected conn As OleDbConnection
    ''' <summary>
    ''' Nominal concrete cover in whole cm minus 3. Callers add the 3 back before passing it to a
    ''' query as the cover.
    ''' </summary>
    Protected BasicIncTopCover As Integer
    ''' <summary>
    ''' Name of the governing concrete set by Position. GetResistanceDataTable and
    ''' GetLoadCapacityDataTable overwrite it during their fallback loops and restore it before
    ''' returning.
    ''' </summary>
    Protected Concrete As String
    Protected ConcreteSlab As String
    ''' <summary>
    ''' Source for IsHitTypeAvailable, filtered on its MainType column. It must be non-null before
    ''' that method is called.
    ''' </summary>
    Protected HitTypesDataTable As DataTable

    ''' <summary>
    ''' Max height for Hit1 DB.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("HIT 1")>
    Protected maxDBHeightHit1 As Double
    ''' <summary>
    ''' Provides a new instance.
    ''' </summary>
    ''' <param name="serviceProvider"></param>
    ''' <param name="connectionString"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal serviceProvider As IServiceProvider, ByVal connectionString As String)
        ' Position must already be non-null here, because the cover is read from its slab geometry
        ' component. Example: nomC of 5 cm gives BasicIncTopCover 2, and the queries later send 2
        ' + 3 = 5 as the cover.
        MyBase.New(serviceProvider, connectionString)
        conn = New OleDbConnection(connectionString)
        BasicIncTopCover = CInt(CType(Position.Geometry.GetComponent(Of HIT.Project.CaseSlabGeomerie), HIT.Project.CaseSlabGeomerie).nomC(SellaVia.Measurement.Linear.cm)) - 3
    End Sub
    ''' <summary>
    ''' Gets or sets the corresponding HitPosition
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Position() As Project.HitPosition
        Get
            Return MyBase.Position
        End Get
        Set(ByVal value As Project.HitPosition)
            ' The base value is stored first, so the getter returns the new position even if the
            ' concrete parsing below throws.
            MyBase.Position = value
            ' `And` evaluates both tests. Both concretes must be set to compare them; otherwise
            ' the first concrete of the design code service is used for both.
            If Not value.GeneralStatements.Concrete Is Nothing And Not value.GeneralStatements.ConcreteSlab Is Nothing Then
                Dim _concrete As String = value.GeneralStatements.Concrete.Name
                Dim _concreteSlab As String = value.GeneralStatements.ConcreteSlab.Name
                Dim cn_re As String = "(\d{2})"
                ' Takes the first run of two digits in each name. Example: "C25/30" gives 25 and
                ' "C30/37" gives 30. A name without two adjacent digits yields an empty group,
                ' which Convert.ToInt32 rejects with an exception.
                Dim cN As Integer = Convert.ToInt32(System.Text.RegularExpressions.Regex.Match(_concrete, cn_re).Groups(1).Value)
                Dim cNSlab As Integer = Convert.ToInt32(System.Text.RegularExpressions.Regex.Match(_concreteSlab, cn_re).Groups(1).Value)
                ' The lower number wins for Concrete, and on a tie the slab concrete is used.
                ' Example: 25 against 30 keeps the first name; 30 against 30 takes the slab name.
                If cN < cNSlab Then
                    Concrete = _concrete
                Else
                    Concrete = _concreteSlab
                End If
                ConcreteSlab = _concreteSlab
            Else
                Dim dc As Project.DesignCode
                dc = CType(Me.GetService(Of SellaVia.Common.IDesignCodeService).Code, Project.DesignCode)
                ' If no design code is available, Concrete and ConcreteSlab keep their previous
                ' values.
                If Not dc Is Nothing Then
                    Concrete = dc.Concrete(0).Name
                    ConcreteSlab = Concrete
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any exception from Close is swallowed, so this can be called on a connection in any state.
    ''' </summary>
    Public Overrides Sub DataBaseClose()
        Try
            conn.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns the largest positive Height in LoadCarryingCapacity, e.g. rows 20, 35 and 30 give
    ''' 35. It returns 100 when there is no file name or no table, and 0 when the table has no rows.
    ''' </summary>
    <Obsolete("HIT 1")>
    Private Function GetMaxDBHeightHit1() As Double
        If DataBaseFileName.Length > 0 Then
            Dim _table As DataTable = Nothing
            Using _dataBaseReader As DataBaseReader = New DataBaseReader(DataBaseFileName, DataBaseTypes.ElementsAccess, DataBaseSecurityLevel.admin,
                                                                         New UserInfo("Admin", "<password>"))
                ' Set on a reader that the Using block still disposes at its end.
                _dataBaseReader.KeepOpen = True
                _table = _dataBaseReader.readDataTable("SELECT DISTINCT Height FROM LoadCarryingCapacity WHERE (Height > 0)",
                                                       "LoadCarryingCapacity")
                If Not _table Is Nothing Then
                    Dim _maxheightHit1 As Double = 0
                    For Each _row As DataRow In _table.Rows
                        _maxheightHit1 = Math.Max(_maxheightHit1, CDbl(_row("Height")))
                    Next
                    Return _maxheightHit1
                End If
            End Using
        End If

        Return 100
    End Function

    ''' <summary>
    ''' Its signature matches GetSelectableElement, so that method can forward all of its arguments
    ''' in one Invoke.
    ''' </summary>
    Private Delegate Function GetElementHandler(typeGroup As String, h As Double, m As Double, q As Double, fireRes As String, incTopCover As Integer, incTopCoverConstructive As Integer) As ISelectableHitElement

    Private Function GetResistanceDataTable(ByVal mainType As String, ByVal subType As String, ByVal shearForceType As String, ByVal h As Double, ByVal loadRange As String) As DataTable
        ' Adds back the 3 subtracted in the constructor, so the query gets the full nominal cover
        ' in cm.
        Return GetResistanceDataTable(mainType, subType, shearForceType, h, loadRange, BasicIncTopCover + 3)
    End Function
    ''' <summary>
    ''' Runs qryGetResistance once for each concrete that qryConcretesLower lists for the current
    ''' Concrete, in the order returned, and stops at the first concrete that yields rows. It
    ''' returns Nothing if no concretes are listed, and the last empty table if none match.
    ''' </summary>
    Protected Overridable Function GetResistanceDataTable(ByVal mainType As String, ByVal subType As String, ByVal shearForceType As String, ByVal h As Double, ByVal loadRange As String, cover As Integer) As DataTable
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If
        Dim _table As DataTable = Nothing
        Dim sql As New OleDbCommand("qryConcretesLower", conn)
        sql.CommandType = CommandType.StoredProcedure
        ' Concrete is read here before the loop changes it, so the concrete list always comes from
        ' the caller's concrete.
        sql.Parameters.AddWithValue("@Concrete", Concrete)
        Dim adtableConc As New OleDbDataAdapter(sql)
        Dim tableConc As New DataTable
        Dim _firstConc As String = Concrete
        Try
            adtableConc.Fill(tableConc)
        For i As Integer = 0 To tableConc.Rows.Count - 1
            ' Parameters further down read the Concrete field, so it must hold the concrete being
            ' tried before the command is built.
            Concrete = tableConc.Rows(i).Item("Concrete").ToString
            Dim cmdText As String = "qryGetResistance"
            Dim command As New OleDbCommand(cmdText, conn)
            command.CommandType = CommandType.StoredProcedure

            ' OLE DB binds stored query parameters by position, not by name, so the order of the
            ' Add calls below must match the parameter order in the query.
            Dim param_maintype As New OleDbParameter("@MainType", OleDbType.VarChar)
            param_maintype.Value = mainType
            command.Parameters.Add(param_maintype)

            Dim param_subtype As New OleDbParameter("@SubType", OleDbType.VarChar)
            param_subtype.Value = subType
            command.Parameters.Add(param_subtype)

            Dim param_shearforce As New OleDbParameter("@ShearForce", OleDbType.VarChar)
            param_shearforce.Value = shearForceType
            command.Parameters.Add(param_shearforce)

            Dim param_height As New OleDbParameter("@Height", OleDbType.[Double])
            ' Heights above maxDBHeightHit1 are sent as maxDBHeightHit1, so a taller element is
            ' looked up at the largest tabulated height.
            param_height.Value = Math.Min(h, maxDBHeightHit1)
            command.Parameters.Add(param_height)
            Dim param_concrete As New OleDbParameter("@Concrete", OleDbType.VarChar)
            param_concrete.Value = Concrete
            command.Parameters.Add(param_concrete)
            Dim param_cover As New OleDbParameter("@Cover", OleDbType.Integer)
            param_cover.Value = cover
            command.Parameters.Add(param_cover)

            Dim param_loadrange As New OleDbParameter("@LoadRange", OleDbType.VarChar)
            param_loadrange.Value = loadRange
            command.Parameters.Add(param_loadrange)

            Dim adtable As New OleDbDataAdapter(command)
            Dim dataset As New DataSet
            adtable.Fill(dataset, "LoadResistance")
            _table = dataset.Tables("LoadResistance")
            If _table.Rows.Count > 0 Then Exit For
        Next
        Finally
            ' Runs on success and on exception, so the caller's concrete survives the loop. The
            ' connection is closed either way.
            Concrete = _firstConc
            conn.Close()
        End Try
        Return _table
    End Function

    ''' <summary>
    ''' Returns the Name column of qryLoadRanges for one main type, in query order, or an empty list
    ''' when there are no rows.
    ''' </summary>
    Private Function GetLoadRangeList(ByVal mainType As String) As List(Of String)
        If conn.State = ConnectionState.Closed Then conn.Open()
        Dim sql As New OleDbCommand("qryLoadRanges", conn)
        sql.CommandType = CommandType.StoredProcedure

        Dim param As New OleDbParameter("@MainType", OleDbType.VarChar)
        param.Value = mainType
        sql.Parameters.Add(param)
        Dim ad As New OleDbDataAdapter(sql)
        Dim ds As New DataSet
        ad.Fill(ds, "LoadRanges")
        ConnectionClose()
        Dim _list As List(Of String) = New List(Of String)()
        If ds.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1 Step 1
                _list.Add(ds.Tables(0).Rows(i)("Name").ToString)
            Next
        End If
        Return _list
    End Function

    ''' <summary>
    ''' Returns a selectable element only if it has at least one entry in ElementList; otherwise it
    ''' returns Nothing.
    ''' </summary>
    Public Overrides Function GetSelectableElement(ByVal typeGroup As String, ByVal h As Double, ByVal m As Double, ByVal q As Double, ByVal fireRes As String, ByVal incTopCover As Integer, ByVal incTopCoverConstructive As Integer) As ISelectableHitElement
        'Check the height first
        If h - incTopCover - incTopCoverConstructive > maxDBHeightHit1 + 0.01 Then Return Nothing
        Dim getElement As GetElementHandler = Nothing

        If getElement Is Nothing Then Return Nothing

        Dim _result As ISelectableHitElement = getElement.Invoke(typeGroup, h, m, q, fireRes, incTopCover, incTopCoverConstructive)
        ' An empty result is turned into Nothing, so callers test for only one case.
        If Not _result Is Nothing AndAlso _result.ElementList.Count = 0 Then
            _result = Nothing
        End If
        Return _result
    End Function

    ''' <summary>
    ''' Same concrete fallback as GetResistanceDataTable, but against qryGetElements with M, V,
    ''' height and cover. Any exception is written to standard error and the method returns whatever
    ''' table it held at that point, possibly Nothing.
    ''' </summary>
    Protected Overridable Function GetLoadCapacityDataTable(ByVal mainType As String, ByVal subType As String, m As Double, v As Double, h As Double) As DataTable
        Dim _table As DataTable = Nothing
        Dim _firstConc As String = Concrete
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            Dim sql As New OleDbCommand("qryConcretesLower", conn)
            sql.CommandType = CommandType.StoredProcedure
            sql.Parameters.AddWithValue("@Concrete", Concrete)
            Dim adtableConc As New OleDbDataAdapter(sql)
            Dim tableConc As New DataTable
            adtableConc.Fill(tableConc)
            For i As Integer = 0 To tableConc.Rows.Count - 1
                Concrete = tableConc.Rows(i).Item("Concrete").ToString
                Dim cmdText As String = "qryGetElements"
                Dim command As New OleDbCommand(cmdText, conn)
                command.CommandType = CommandType.StoredProcedure

                Dim param_maintype As New OleDbParameter("@MainType", OleDbType.VarChar)
                param_maintype.Value = mainType
                command.Parameters.Add(param_maintype)

                Dim param_subtype As New OleDbParameter("@SubType", OleDbType.VarChar)
                param_subtype.Value = subType
                command.Parameters.Add(param_subtype)

                Dim param_M As New OleDbParameter("@M", OleDbType.Double)
                param_M.Value = m
                command.Parameters.Add(param_M)
                Dim param_V As New OleDbParameter("@V", OleDbType.Double)
                param_V.Value = v
                command.Parameters.Add(param_V)
                Dim param_height As New OleDbParameter("@Height", OleDbType.[Double])
                param_height.Value = Math.Min(h, maxDBHeightHit1)
                command.Parameters.Add(param_height)

                Dim param_cover As New OleDbParameter("@Cover", OleDbType.[Double])
                ' Full nominal cover in cm, sent as Double here, whereas GetResistanceDataTable
                ' sends it as Integer.
                param_cover.Value = BasicIncTopCover + 3
                command.Parameters.Add(param_cover)

                Dim param_concrete As New OleDbParameter("@Concrete", OleDbType.VarChar)
                param_concrete.Value = Concrete
                command.Parameters.Add(param_concrete)

                Dim adtable As New OleDbDataAdapter(command)
                Dim dataset As New DataSet
                adtable.Fill(dataset, "LoadResistance")
                _table = dataset.Tables("LoadResistance")
                If _table.Rows.Count > 0 Then Exit For
            Next
            Concrete = _firstConc
            conn.Close()
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            ' Restores the caller's concrete on the error path too, because the exception may
            ' arrive while the loop holds a lower concrete.
            Concrete = _firstConc
            DataBaseClose()
        End Try
        Return _table
    End Function

    ''' <summary>
    ''' Reads qryGetFKElements without parameters and returns its LoadCarryingCapacity table.
    ''' </summary>
    Private Function GetFKDataTable() As DataTable
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If
        Dim cmdText As String = "qryGetFKElements"
        Dim command As New OleDbCommand(cmdText, conn)
        command.CommandType = CommandType.StoredProcedure
        Dim adtable As New OleDbDataAdapter(command)
        Dim dataset As New DataSet
        adtable.Fill(dataset, "LoadCarryingCapacity")
        ConnectionClose()
        Return dataset.Tables("LoadCarryingCapacity")
    End Function
    ''' <summary>
    ''' Tests if the naming of the hit element follows the given logic
    ''' Impurities won't be removed by ElementNotationGetElement but we need an exact notation
    ''' to avoid mismatching.
    ''' </summary>
    ''' <param name="hitType">Produktbezeichnung welche zu testen ist</param>
    ''' <returns>True (keine Verunreinigungen oder Wortspielereien)</returns>
    ''' <remarks>Derzeit akzeiptiert:
    ''' Groß-Kleinschreibung 
    ''' Zusätzliche Spaces</remarks>
    Public Overrides Function ElementNotationIsMatch(ByVal hitType As String) As Boolean
        'HIT Type in requested notation as RegEx
        hitType = hitType.ToUpper.Replace(" ", "")
        ' Every accepted notation starts with "HIT-", and each pattern ends in \z, so no trailing
        ' text is allowed. Spaces and case were already removed, so "hit-bx 10/5-20" is tested as
        ' "HIT-BX10/5-20".
        Dim _regEx As String = "^HIT-"
        ' The substring tests run in a fixed order, and the first family found picks the pattern.
        ' A beam notation containing MOD or ECK takes those patterns before the plain beam one.
        If hitType.IndexOf("BX") > -1 Or hitType.IndexOf("BF") > -1 Then 'Beam HIT
            If hitType.IndexOf("MOD") > -1 Then 'Element type MOD
                _regEx &= "B(X|F)(±Q)?-MOD-(A|B|C|D)-\d{2}(-F90)?(-\dL)?\z"
            ElseIf hitType.IndexOf("ECK") > -1 Then 'Element type ECK
                _regEx &= "B(X|F)-ECK-\d{2}/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
            Else
                ' Plain beam example: "HIT-BX-10/5-20" matches, with load range 10/5 and height
                ' 20. Optional suffixes are -F90, -QE or -QEE, and a digit followed by L.
                _regEx &= "B(X|F)(±Q)?-\d(\d)?/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
            End If
        ElseIf hitType.IndexOf("BD") > -1 Then 'Bracket HIT
            _regEx &= "BD-\d{2}/\d(\d)?-\d{2}(-F90)?(-QE(E)?)?(-\dL)?\z"
        ElseIf hitType.IndexOf("BQ") > -1 Then 'Mesh anchor HIT
            ' The load range is four digits, or one or two digits with a slash and then a digit or
            ' "4K". Example: "HIT-BQ-1234-20".
            _regEx &= "(±)?BQ(Z)?-((\d{4})|(\d(\d)?/(\d|4K)))-\d{2}(-F90)?(-\dL)?\z"
        ElseIf hitType.IndexOf("FK") > -1 Then 'Fire Retardent Mesh anchor
            '5 zwingend wegen der Unterscheidung zu BQ sonnst ist auch FK 418 ... el. passend.
            _regEx &= "FK-5-\d{2}(-F90)?\z"
        ElseIf hitType.IndexOf("VT") > -1 Then 'VTF anchors for ZTV
            _regEx &= "(±)?VT-(\d{4})-\d{2}(-F90)?(-\dL)?\z"
        Else
            ' Notations containing none of the known family codes are rejected without running a
            ' pattern.
            Return False
        End If
        Return New Text.RegularExpressions.Regex(_regEx).IsMatch(hitType)
    End Function

    ''' <summary>
    ''' Gets the HIT reinforcement for the corresponding hit type if available.
    ''' </summary>
    ''' <param name="hitType">Produktbezeichnung</param>
    ''' <returns>Bewehrungsdatensatz oder Nothing</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetBuildingSiteReinforcement(ByVal hitType As String) As IBuildingSiteReinforcement
        ' The notation must pass the pattern check first, which ensures that the hyphen-separated
        ' parts read below exist in the expected order and that the height part is numeric.
        If Not ElementNotationIsMatch(hitType) Then Return Nothing
        hitType = hitType.ToUpper.Replace(" ", "")
        Dim elemVariant As Integer = 0
        Dim mainType As String = String.Empty
        If hitType.IndexOf("BX") > -1 Or hitType.IndexOf("BF") > -1 Then 'Beam HIT
            If hitType.IndexOf("MOD") > -1 Then 'Element type MOD
                mainType = "BX-MOD"
                ' Turning "MOD-" into "MOD_" keeps the MOD letter in the same hyphen part as MOD.
                ' Example: "HIT-BX-MOD-A-20" splits into HIT, BX, MOD_A, 20, giving load range
                ' "MOD-A" and height 20.
                hitType = hitType.Replace("MOD-", "MOD_")
            ElseIf hitType.IndexOf("ECK") > -1 Then 'Element type ECK
                mainType = "BX-ECK"
                ' ECK notations carry an extra "ECK" part, so every later part index moves up by
                ' one.
                elemVariant = 1 'Element type ECK
            Else
                mainType = "BX"
            End If
        ElseIf hitType.IndexOf("BD") > -1 Then 'Bracket HIT
            mainType = "BD"
        ElseIf hitType.IndexOf("BQ") > -1 Then 'Mesh anchor HIT
            mainType = "BQ"
        ElseIf hitType.IndexOf("FK") > -1 Then 'Fire Retardent Mesh anchor
            mainType = "FK"
        ElseIf hitType.IndexOf("VT") > -1 Then 'VTF anchors for ZTV
            mainType = "VT"
        End If
        Dim loadrange As String = String.Empty
        Dim h As Integer = 0
        Dim words() As String = Split(hitType, "-")
        ' FK notations have no load range or height parts; they query with an empty load range and
        ' height 0.
        If mainType <> "FK" Then
            If words.Length >= 3 + elemVariant Then
                ' Example ECK: "HIT-BX-ECK-10/5-20" splits into HIT, BX, ECK, 10/5, 20, so with
                ' the offset of 1 the load range is "10/5" and the height 20. Suffixes such as
                ' -F90 come later and are ignored.
                loadrange = words(2 + elemVariant).Replace("_", "-")
            End If
            If words.Length >= 4 + elemVariant Then
                h = CInt(words(3 + elemVariant))
            End If
        End If
        If conn.State = ConnectionState.Closed Then
            conn.Open()
        End If

        Dim cmdText As String = "qryBuildingSiteReinforcement"
        Dim command As New OleDbCommand(cmdText, conn)
        command.CommandType = CommandType.StoredProcedure

        Dim param_maintype As New OleDbParameter("@MainType", OleDbType.VarChar)
        param_maintype.Value = mainType
        command.Parameters.Add(param_maintype)

        Dim param_loadrange As New OleDbParameter("@LoadRange", OleDbType.VarChar)
        param_loadrange.Value = loadrange
        command.Parameters.Add(param_loadrange)

        Dim param_height As New OleDbParameter("@Height", OleDbType.Integer)
        param_height.Value = h
        command.Parameters.Add(param_height)

        Dim adtable As New OleDbDataAdapter(command)
        Dim dataset As New DataSet
        adtable.Fill(dataset, "BuildingSiteReinforcement")
        ConnectionClose()
        Dim _table As DataTable = dataset.Tables("BuildingSiteReinforcement")

        If _table.Rows.Count = 0 Then Return Nothing
        ' The smallest maxHeight across all returned rows chooses the single row group used for
        ' every variant below.
        Dim _maxHeight As Integer = CInt(_table.Rows(0).Item("maxHeight"))
        For i As Integer = 1 To _table.Rows.Count - 1
            _maxHeight = Math.Min(_maxHeight, CInt(_table.Rows(i).Item("maxHeight")))
        Next
        Dim _footnote As String = String.Empty

        Dim _meshReinforcement As MeshReinforcement = Nothing
        ' Each of the Mesh, Bar and MeshAndBar variants takes the first row at that height. A
        ' non-empty footnote from a later variant replaces an earlier one, so MeshAndBar wins over
        ' Bar, and Bar over Mesh.
        Dim _filterString As String = String.Format("Variant = '{0}' AND maxHeight = '{1}'", "Mesh", _maxHeight.ToString)
        Dim _rows As DataRow() = _table.Select(_filterString)
        If _rows.Length > 0 Then
            _meshReinforcement = New MeshReinforcement(_rows(0).Item("Reinforcement").ToString)
            If _rows.Length > 0 AndAlso _rows(0).Item("Footnote").ToString.Length > 0 Then
                _footnote = _rows(0).Item("Footnote").ToString
            End If
        End If

        Dim _barReinforcement As BarReinforcement = Nothing
        _filterString = String.Format("Variant = '{0}' AND maxHeight = '{1}'", "Bar", _maxHeight.ToString)
        _rows = _table.Select(_filterString)
        If _rows.Length > 0 Then
            _barReinforcement = New BarReinforcement(_rows(0).Item("Reinforcement").ToString)
            If _rows.Length > 0 AndAlso _rows(0).Item("Footnote").ToString.Length > 0 Then
                _footnote = _rows(0).Item("Footnote").ToString
            End If
        End If

        Dim _meshAndBarReinforcement As MeshAndBarReinforcement = Nothing
        _filterString = String.Format("Variant = '{0}' AND maxHeight = '{1}'", "MeshAndBar", _maxHeight.ToString)
        _rows = _table.Select(_filterString)
        If _rows.Length > 0 Then
            _meshAndBarReinforcement = New MeshAndBarReinforcement(_rows(0).Item("Reinforcement").ToString)
            If _rows.Length > 0 AndAlso _rows(0).Item("Footnote").ToString.Length > 0 Then
                _footnote = _rows(0).Item("Footnote").ToString
            End If
        End If
        ' A variant with no row at the chosen height is passed as Nothing.
        Return New BuildingSiteReinforcement(_barReinforcement, _meshReinforcement, _meshAndBarReinforcement, _footnote)
    End Function

    Public Overrides Function GetPreCamper(ByVal hitElement As Contract.IHitElement, ByVal lk As Double, ByVal med As Double) As Double
        ' Returns the fixed value 9999 whatever the element and inputs.
        Return 9999
    End Function
    Public Overrides Function IsHitTypeAvailable(ByVal hitType As String) As Boolean
        ' True when at least one row has exactly this MainType.
        Return HitTypesDataTable.Select(String.Format("MainType='{0}'", hitType)).Length > 0
    End Function

    ''' <summary>
    ''' Looks up the value for a slab thickness and concrete cover in qryCantileverLength and
    ''' returns the cv column of the first row. With no row, or no connection, it returns the base
    ''' class result.
    ''' </summary>
    Public Overrides Function GetLk(ByVal slabThickness As Integer, ByVal cv As Integer) As Double
        If Not conn Is Nothing Then
            If conn.State = ConnectionState.Closed Then conn.Open()
            Dim sql As New OleDbCommand("qryCantileverLength", conn)
            sql.CommandType = CommandType.StoredProcedure

            Dim paramThickness As New OleDbParameter("@Thickness", OleDbType.Integer)
            paramThickness.Value = slabThickness
            sql.Parameters.Add(paramThickness)

            Dim paramConcreteCover As New OleDbParameter("@ConcreteCover", OleDbType.Integer)
            paramConcreteCover.Value = cv
            sql.Parameters.Add(paramConcreteCover)

            Dim adtable As New OleDbDataAdapter(sql)
            Dim dataset As New DataSet
            adtable.Fill(dataset, "CantileverLength")
            Dim table As DataTable = dataset.Tables("CantileverLength")
            ' The connection stays open when DataBaseHoldOpen is set, and the table read has
            ' already finished either way.
            If Not DataBaseHoldOpen Then conn.Close()
            If table.Rows.Count > 0 Then
                Return CDbl(table.Rows(0).Item("cv"))
            End If
        End If
        Return MyBase.GetLk(slabThickness, cv)
    End Function

    ''' <summary>
    ''' Maps Both to Bottom and passes every other offset type through unchanged.
    ''' </summary>
    Protected Friend Shared Function ElementHeightOffsetType(ByVal hot As Contract.HeightOffsetType) As Contract.HeightOffsetType
        Select Case hot
            Case HeightOffsetType.Both
                Return HeightOffsetType.Bottom
            Case Else
                Return hot
        End Select
    End Function

    ''' <summary>
    ''' Orders pairs by value, then by key when the values are equal. Example: ("a", 2) &lt; ("b",
    ''' 2) &lt; ("a", 3).
    ''' </summary>
    Private Class keyValue
        Implements IComparable(Of keyValue)

        Private _key As String
        Private _value As Double

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property Value() As Double
            Get
                Return _value
            End Get
        End Property

        Protected Sub New()
        End Sub

        Public Sub New(ByVal key As String, ByVal value As Double)
            _key = key
            _value = value
        End Sub

        Public Function CompareTo(ByVal other As keyValue) As Integer Implements IComparable(Of keyValue).CompareTo
            Dim _result As Integer = _value.CompareTo(other.Value)
            If _result = 0 Then
                _result = _key.CompareTo(other.Key)
            End If
            Return _result
        End Function
    End Class

    ''' <summary>
    ''' Orders pairs by comparing bending moment and shear force magnitudes together, not by key.
    ''' </summary>
    Private Class keyValueMV
        Implements IComparable(Of keyValueMV)

        Private _key As String
        Private _valueM As Double
        Private _valueV As Double

        Public ReadOnly Property Key() As String
            Get
                Return _key
            End Get
        End Property

        Public ReadOnly Property ValueM() As Double
            Get
                Return _valueM
            End Get
        End Property

        Public ReadOnly Property ValueV() As Double
            Get
                Return _valueV
            End Get
        End Property

        Protected Sub New()
        End Sub

        Public Sub New(ByVal key As String, ByVal valueM As Double, ByVal valueV As Double)
            _key = key
            _valueM = valueM
            _valueV = valueV
        End Sub

        Public Function CompareTo(ByVal other As keyValueMV) As Integer Implements IComparable(Of keyValueMV).CompareTo
            ' Equality uses the signed values, but the later tests use magnitudes. Example: (2, 3)
            ' against (5, 4) gives -1 because neither magnitude is larger; (2, 6) against (5, 4)
            ' gives 1 because the V magnitude is larger.
            If ValueM = other.ValueM And ValueV = other.ValueV Then
                Return 0
            ElseIf Math.Abs(ValueM) <= Math.Abs(other.ValueM) Then
                If Math.Abs(ValueV) <= Math.Abs(other.ValueV) Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        End Function
    End Class
End Class
