' Turns rows from the shear-reinforcement stored queries into ShearReinforcement objects with
' their parts. Each row becomes one ShearReinforcement, and the row's ID drives a second query for
' that bar's parts. Each part row becomes either a straight length part or an arc part, and
' several bars are gathered into a ShearReinforcementList. Every command runs on the connection
' passed to the constructor, and the caller keeps ownership of that connection.
Imports HIT.Contract
Imports JetOleDb

Public Class ShearReinforcementFactory
    Implements IDisposable
    ''' <summary>
    ''' Borrowed from the caller. Dispose only clears this reference; it never closes or disposes
    ''' the connection.
    ''' </summary>
    Private m_connection As OleDbConnection = Nothing

    ''' <summary>
    ''' Added to OffsetY of non-mirrored rows when it is nonzero. A value of 0 leaves every stored
    ''' offset unchanged.
    ''' </summary>
    Private m_deltaOffsetY As Double
    Public Sub New(ByRef connection As OleDbConnection)
        m_connection = connection
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' So ermitteln Sie überflüssige Aufrufe

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag limits the cleanup to the first call. The disposing argument is not consulted.
        If Not Me.disposedValue Then
            m_connection = Nothing

        End If
        Me.disposedValue = True
    End Sub


    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(disposing As Boolean) ein, der weiter oben aufgeführt ist.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' A missing table gives Nothing, not an empty list.
    ''' </summary>
    Private Function createShearReinforcement(ByVal table As DataTable) As IGraphicItem
        If table Is Nothing Then
            Return Nothing
        End If
        Return createShearReinforcement(table.Rows)
    End Function

    Private Function createShearReinforcement(ByVal rows As DataRowCollection) As IGraphicItem
        ' No rows also gives Nothing, so callers must test for Nothing rather than for an empty
        ' list.
        If rows Is Nothing OrElse rows.Count = 0 Then
            Return Nothing
        End If

        Dim list As New ShearReinforcementList
        For Each row As DataRow In rows
            Dim sr As IShearReinforcement = createShearReinforcement(row)
            If sr IsNot Nothing Then
                list.Add(sr)
            End If
        Next
        Return list
    End Function

    Private Function createShearReinforcement(ByVal row As DataRow) As IShearReinforcement
        ' Columns are read by name with CDbl, CBool and CStr, so a DBNull value in any of them
        ' throws InvalidCastException.
        Dim y As Double = CDbl(row("OffsetY"))
        Dim mirrored As Boolean = CBool(row("Mirrored"))

        ' Example: OffsetY 10 with m_deltaOffsetY 5 becomes 15 for a non-mirrored row; a mirrored
        ' row keeps 10.
        If m_deltaOffsetY <> 0 AndAlso Not mirrored Then
            y = y + m_deltaOffsetY
        End If

        Dim sr As New ShearReinforcement(CStr(row("Name")), CDbl(row("Diameter")), CDbl(row("dx")), CDbl(row("dy")),
                                      CDbl(row("OffsetX")), y, CDbl(row("StartX")), CDbl(row("StartY")), mirrored)
        If sr IsNot Nothing Then
            ' Each row runs its own parts query by ID, so there is one extra database round trip
            ' per bar.
            Dim id As Integer = CInt(row("ID"))
            sr.Part = createShearReinforcementParts(id)
        End If

        Return sr

    End Function

    ''' <summary>
    ''' Parts keep the row order of the query result and are returned read-only. If there are no
    ''' part rows, the list is empty, never Nothing.
    ''' </summary>
    Public Function createShearReinforcementParts(ByVal id As Integer) As IList(Of IShearReinforcementPart)
        Dim list As New List(Of IShearReinforcementPart)
        Dim command As OleDbCommand = getShearReinforcementPartQuery(id)
        Dim table As DataTable = execute(command)
        If table IsNot Nothing Then
            For Each row As DataRow In table.Rows
                list.Add(createShearReinforcementPart(row))
            Next
        End If
        Return list.AsReadOnly
    End Function

    Private Function createShearReinforcementPart(ByVal row As DataRow) As IShearReinforcementPart
        If isPartLength(row) Then
            Return New ShearReinforcementPartLength(CDbl(row("Length")), CDbl(row("LengthRotation")),
                                                 CBool(row("IsStainlessSteel")))
        Else
            Return New ShearReinforcementPartArc(CDbl(row("ArcStart")), CDbl(row("ArcEnd")), CDbl(row("ArcMx")),
                                                 CDbl(row("ArcMy")), CDbl(row("ArcRadius")),
                                                 CBool(row("IsStainlessSteel")))
        End If
    End Function

    ''' <summary>
    ''' A row counts as a length part when Length or LengthRotation is nonzero; Length 0 with
    ''' LengthRotation 45 is still a length part. Only when both are 0 is the row an arc, and its
    ''' Arc columns are read instead.
    ''' </summary>
    Private Function isPartLength(ByVal row As DataRow) As Boolean
        Return CDbl(row("Length")) <> 0 OrElse CDbl(row("LengthRotation")) <> 0
    End Function

    ''' <summary>
    ''' OleDb binds parameters by position, not by name, so the Add order must match the stored
    ''' query's parameter order. The @ names are only labels.
    ''' </summary>
    Private Function getShearReinforcementQuery(ByVal mainType As String, ByVal subType As String, ByVal loadRange As String, ByVal shearForce As String, ByVal height As Double, ByVal norm As String) As OleDbCommand
        Dim command As New OleDbCommand("qryShearReinforcementByMTandSTandLRandSFandHandNorm", m_connection)
        command.CommandType = CommandType.StoredProcedure
        Dim mainTypeParam As New OleDbParameter("@MainType", OleDbType.VarChar)
        mainTypeParam.Value = mainType
        command.Parameters.Add(mainTypeParam)

        Dim subTypeParam As New OleDbParameter("@SubType", OleDbType.VarChar)
        subTypeParam.Value = subType
        command.Parameters.Add(subTypeParam)

        Dim loadRangeParam As New OleDbParameter("@LoadRange", OleDbType.VarChar)
        loadRangeParam.Value = loadRange
        command.Parameters.Add(loadRangeParam)

        Dim shearForceParam As New OleDbParameter("@ShearForce", OleDbType.VarChar)
        shearForceParam.Value = shearForce
        command.Parameters.Add(shearForceParam)

        Dim heigthParam As New OleDbParameter("@Height", OleDbType.Double)
        heigthParam.Value = height
        command.Parameters.Add(heigthParam)

        Dim normParam As New OleDbParameter("@Norm", OleDbType.VarChar)
        normParam.Value = norm
        command.Parameters.Add(normParam)
        Return command
    End Function

    ''' <summary>
    ''' Takes the same six parameters in the same order as getShearReinforcementQuery; only the
    ''' stored query name differs.
    ''' </summary>
    Private Function getShearReinforcementBaseQuery(ByVal mainType As String, ByVal subType As String, ByVal loadRange As String, ByVal shearForce As String, ByVal height As Double, ByVal norm As String) As OleDbCommand
        Dim command As New OleDbCommand("qryShearReinforcementBaseByMTandSTandLRandSFandHandNorm", m_connection)
        command.CommandType = CommandType.StoredProcedure
        Dim mainTypeParam As New OleDbParameter("@MainType", OleDbType.VarChar)
        mainTypeParam.Value = mainType
        command.Parameters.Add(mainTypeParam)

        Dim subTypeParam As New OleDbParameter("@SubType", OleDbType.VarChar)
        subTypeParam.Value = subType
        command.Parameters.Add(subTypeParam)

        Dim loadRangeParam As New OleDbParameter("@LoadRange", OleDbType.VarChar)
        loadRangeParam.Value = loadRange
        command.Parameters.Add(loadRangeParam)

        Dim shearForceParam As New OleDbParameter("@ShearForce", OleDbType.VarChar)
        shearForceParam.Value = shearForce
        command.Parameters.Add(shearForceParam)

        Dim heigthParam As New OleDbParameter("@Height", OleDbType.Double)
        heigthParam.Value = height
        command.Parameters.Add(heigthParam)

        Dim normParam As New OleDbParameter("@Norm", OleDbType.VarChar)
        normParam.Value = norm
        command.Parameters.Add(normParam)
        Return command
    End Function

    ''' <summary>
    ''' Identical to getShearReinforcementBaseQuery except for the stored query name.
    ''' </summary>
    Private Function getShearReinforcementBase2Query(ByVal mainType As String, ByVal subType As String, ByVal loadRange As String, ByVal shearForce As String, ByVal height As Double, ByVal norm As String) As OleDbCommand
        Dim command As New OleDbCommand("qryShearReinforcementBaseByMTandSTandLRandSFandHandNorm2", m_connection)
        command.CommandType = CommandType.StoredProcedure
        Dim mainTypeParam As New OleDbParameter("@MainType", OleDbType.VarChar)
        mainTypeParam.Value = mainType
        command.Parameters.Add(mainTypeParam)

        Dim subTypeParam As New OleDbParameter("@SubType", OleDbType.VarChar)
        subTypeParam.Value = subType
        command.Parameters.Add(subTypeParam)

        Dim loadRangeParam As New OleDbParameter("@LoadRange", OleDbType.VarChar)
        loadRangeParam.Value = loadRange
        command.Parameters.Add(loadRangeParam)

        Dim shearForceParam As New OleDbParameter("@ShearForce", OleDbType.VarChar)
        shearForceParam.Value = shearForce
        command.Parameters.Add(shearForceParam)

        Dim heigthParam As New OleDbParameter("@Height", OleDbType.Double)
        heigthParam.Value = height
        command.Parameters.Add(heigthParam)

        Dim normParam As New OleDbParameter("@Norm", OleDbType.VarChar)
        normParam.Value = norm
        command.Parameters.Add(normParam)
        Return command
    End Function

    Private Function getShearReinforcementPartQuery(ByVal id As Integer) As OleDbCommand
        Dim command As New OleDbCommand("qryShearReinforcementPartsByID", m_connection)

        command.CommandType = CommandType.StoredProcedure
        ' The integer ID is bound through a VarChar-typed parameter.
        Dim idParam As New OleDbParameter("@ID", OleDbType.VarChar)
        idParam.Value = id
        command.Parameters.Add(idParam)

        Return command
    End Function

    ''' <summary>
    ''' Fill opens a closed connection itself and restores its state afterwards, so an already open
    ''' connection stays open. Results always land in a table named tblShearReinforcement, parts
    ''' queries included.
    ''' </summary>
    Private Function execute(ByRef command As OleDbCommand) As DataTable
        Dim adapter As New OleDbDataAdapter(command)
        Dim data As New DataSet()
        adapter.Fill(data, "tblShearReinforcement")

        Return data.Tables("tblShearReinforcement")
    End Function


End Class
