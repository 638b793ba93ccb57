' Builds the tension-bar graphics for HIT elements from two OLE DB lookups over the connection
' handed to the constructor. One query finds the bar positions for an element's main type, bar
' count and diameter; the other loads the ordered parts of a named bar, which are straight lengths
' and arcs. Each createTensionBar method builds a bar name from the element's insulating width and
' variant, reads the position rows, then loads a fresh parts list for each bar and places the bar
' using the element's height, cover and bar diameter. For OU and OD types, the MD and MVX variants
' replace the tail of the parts list with pieces calculated by TensionBarOuOdData.
Imports System
Imports System.Data
Imports JetOleDb

Imports HIT.Contract
Imports HIT.Contract.SC
Imports HIT.Data.Graphic.Contracts
Imports HIT.Project

Imports FentaVan.Extensions

''' <summary>
''' Factory whose create methods each return a TensionBarList, or Nothing when the position query
''' finds no rows.
''' </summary>
Public Class HIT2TensionBarFactory
    Implements IDisposable

#Region "Fields"

    ''' <summary>
    ''' All commands in the class run on this connection, which the caller supplies; the class never
    ''' opens or closes it.
    ''' </summary>
    Private ReadOnly m_connection As OleDbConnection = Nothing
    ''' <summary>
    ''' Resolves IHitDataBase so element types can be turned into data elements, and is passed on to
    ''' TensionBarOuOdData.
    ''' </summary>
    Private ReadOnly m_serviceProvider As IServiceProvider
    Private m_NumberFormatInfo_deDE As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.GetCultureInfo("de-DE").NumberFormat
    Private disposedValue As Boolean

#End Region

    ''' <summary>
    ''' Checks both arguments with ThrowIfNull before storing them, so later queries and service
    ''' lookups start from assigned references.
    ''' </summary>
    Public Sub New(ByRef connection As OleDbConnection, serviceProvider As IServiceProvider)
        m_connection = connection.ThrowIfNull(NameOf(connection))
        m_serviceProvider = serviceProvider.ThrowIfNull(NameOf(serviceProvider))
    End Sub

    <Obsolete("createTensionBarDD mit IHit2DataElement-Parameter verwenden")>
    Friend Function createTensionBarDD(position As HitPosition, element As IHit2Element) As IGraphicItem
        ' Looks up the data element for the element's type through IHitDataBase and casts it to
        ' IHit2DataElement, then hands off to the overload that takes a data element; the other
        ' two obsolete wrappers work the same way.
        Dim dataElement = CType(m_serviceProvider.GetService(Of Contract.IHitDataBase).DataElementFactory.GetElement(element.Type), Contract.IHit2DataElement)
        Return createTensionBarDD(position, dataElement)
    End Function
    <Obsolete("createTensionBarDvlDdl mit IHit2DataElement-Parameter verwenden")>
    Friend Function createTensionBarDvlDdl(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement = CType(m_serviceProvider.GetService(Of Contract.IHitDataBase).DataElementFactory.GetElement(element.Type), Contract.IHit2DataElement)
        Return createTensionBarDvlDdl(position, dataElement)
    End Function
    <Obsolete("createTensionBarMVXL mit IHit2DataElement-Parameter verwenden")>
    Friend Function createTensionBarMVXL(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement = CType(m_serviceProvider.GetService(Of Contract.IHitDataBase).DataElementFactory.GetElement(element.Type), Contract.IHit2DataElement)
        Return createTensionBarMVXL(position, dataElement)
    End Function

    ''' <summary>
    ''' Returns two bars for each of the element's Tensionbars. The first uses the XPosition and
    ''' YPosition of position row i. The second reuses the same parts list object, with YPosition
    ''' and 0 in place of XPosition.
    ''' </summary>
    Friend Function createTensionBarDD(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        Dim tensionBars As New TensionBarList
        ' Scales the element's bar count to the count stored in the arrangement table. Length 250
        ' gives 1000/250 = 4, so 3 bars look up BarCount 12. CInt rounds half to even, so Length
        ' 400 gives 2.5, which becomes 2. Length 0 makes CInt throw an OverflowException.
        Dim faktor As Integer = CInt(1000 / dataElement.Length)
        ' For width HP the name is "HIT TB-DD-HP-12-1510"; any other width gives "HIT
        ' TB-DD-SP-12-1550". The parts table is looked up by this exact name.
        Dim tensionBarName As String = $"HIT TB-DD-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-12-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), 1510, 1550)}"
        ' The "?" placeholder is filled by position from the single parameter added below. The
        ' parameter name is not used to match it.
        Dim command As New JetOleDb.OleDbCommand(
            "SELECT " &
                "TBArrangement.Index, " &
                "TBArrangement.XPosition, " &
                "TBArrangement.YPosition, " &
                "TBArrangement.Mirrored " &
            "FROM TAB_TENSION_BAR_PLAN_ARRANGEMENT AS TBArrangement, " &
                "TAB_HIT_MAIN_TYPES AS MainTypes " &
            "WHERE " &
                "MainTypes.Name=? " &
                "AND TBArrangement.BarCount=" & CStr(dataElement.Tensionbars * faktor) & " " &
                "AND TBArrangement.BarDiameter=" & CStr(dataElement.TensionbarDiameter) & " " &
                "AND MainTypes.ID=TBArrangement.MainType " &
                "", m_connection)
        command.CommandType = CommandType.Text
        ' A null MainType is sent as an empty string, so the query just finds no rows rather than
        ' failing on a null parameter.
        command.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim dt As DataTable = execute(command)
        ' No matching arrangement means there is no graphic at all, so callers must handle
        ' Nothing.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return Nothing
        End If

        ' Reads rows 0 to Tensionbars - 1 in the order the query returns them. The table must hold
        ' at least Tensionbars rows, or dt.Rows(i) throws. With the scaled BarCount there are
        ' usually more rows than are used.
        For i As Integer = 0 To dataElement.Tensionbars - 1
            ' A new parts list is loaded from the database for every bar, so bars made in
            ' different iterations never share a list.
            Dim newTensionBarParts = createTensionBarParts(tensionBarName)
            Dim newTensionBar = New TensionBar(tensionBarName,
                                               0,
                                               dataElement.Height - dataElement.ConcreteCover - dataElement.TensionbarDiameter / 2,
                                               0, 0,
                                               CDbl(dt.Rows(i).Item("XPosition")),
                                               CDbl(dt.Rows(i).Item("YPosition")))
            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)

            ' The second bar sits at 30 plus half the bar diameter, where the first uses height
            ' minus cover minus half the diameter.
            newTensionBar = New TensionBar(tensionBarName,
                                           0,
                                           30 + dataElement.TensionbarDiameter / 2,
                                           0, 0, 0,
                                           CDbl(dt.Rows(i).Item("YPosition")))
            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)
        Next

        Return tensionBars
    End Function
    ''' <summary>
    ''' Same flow as createTensionBarDD, but with a name that depends only on the insulating width,
    ''' and with the second bar at a fixed 38 instead of 30 plus half the diameter.
    ''' </summary>
    Friend Function createTensionBarDvlDdl(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        Dim tensionBars As New TensionBarList
        Dim faktor As Integer = CInt(1000 / dataElement.Length)
        ' For width HP this gives "HIT-HP TB-DVL DDL"; any other width gives "HIT-SP TB-DVL DDL".
        Dim tensionBarName As String = $"HIT-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")} TB-DVL DDL"
        Dim command As New JetOleDb.OleDbCommand(
            "SELECT " &
                "TBArrangement.Index, " &
                "TBArrangement.XPosition, " &
                "TBArrangement.YPosition, " &
                "TBArrangement.Mirrored " &
            "FROM TAB_TENSION_BAR_PLAN_ARRANGEMENT AS TBArrangement, " &
                "TAB_HIT_MAIN_TYPES AS MainTypes " &
            "WHERE " &
                "MainTypes.Name=? " &
                "AND TBArrangement.BarCount=" & CStr(dataElement.Tensionbars * faktor) & " " &
                "AND TBArrangement.BarDiameter=" & CStr(dataElement.TensionbarDiameter) & " " &
                "AND MainTypes.ID=TBArrangement.MainType " &
                "", m_connection)
        command.CommandType = CommandType.Text
        command.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim dt As DataTable = execute(command)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return Nothing
        End If

        For i As Integer = 0 To dataElement.Tensionbars - 1
            Dim newTensionBarParts = createTensionBarParts(tensionBarName)
            Dim newTensionBar = New TensionBar(tensionBarName,
                                               0,
                                               dataElement.Height - dataElement.ConcreteCover - dataElement.TensionbarDiameter / 2,
                                               0, 0,
                                               CDbl(dt.Rows(i).Item("XPosition")),
                                               CDbl(dt.Rows(i).Item("YPosition")))
            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)

            newTensionBar = New TensionBar(tensionBarName,
                                           0,
                                           38,
                                           0, 0, 0,
                                           CDbl(dt.Rows(i).Item("YPosition")))
            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)
        Next

        Return tensionBars

    End Function



    ''' <summary>
    ''' Resolves its own data element from element.Type and makes one bar per position row. For OU
    ''' and OD types it swaps the last two database parts for calculated ones, using nomC as the
    ''' cover passed to TensionBarOuOdData.
    ''' </summary>
    Friend Function createTensionBarMD(position As HitPosition, element As IHit2Element, nomC As Double) As IGraphicItem
        Dim dataElement = CType(m_serviceProvider.GetService(Of Contract.IHitDataBase).DataElementFactory.GetElement(element.Type), Contract.IHit2DataElement)

        Dim tensionBars As New TensionBarList
        Dim faktor As Integer = CInt(1000 / dataElement.Length)
        Dim tensionBarName As String = $"HIT TB-MD-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-12-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), 1510, 1550)}"
        Dim command As New JetOleDb.OleDbCommand(
            "SELECT " &
                "TBArrangement.Index, " &
                "TBArrangement.XPosition, " &
                "TBArrangement.YPosition, " &
                "TBArrangement.Mirrored " &
            "FROM TAB_TENSION_BAR_PLAN_ARRANGEMENT AS TBArrangement, " &
                "TAB_HIT_MAIN_TYPES AS MainTypes " &
            "WHERE " &
                "MainTypes.Name=? " &
                "AND TBArrangement.BarCount=" & CStr(dataElement.Tensionbars * faktor) & " " &
                "AND TBArrangement.BarDiameter=" & CStr(dataElement.TensionbarDiameter) & " " &
                "AND MainTypes.ID=TBArrangement.MainType " &
                "", m_connection)
        command.CommandType = CommandType.Text
        command.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim dt As DataTable = execute(command)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return Nothing
        End If

        For i As Integer = 0 To dataElement.Tensionbars - 1

            Dim newTensionBarParts = createTensionBarParts(tensionBarName)
            Dim newTensionBar = New TensionBar(tensionBarName,
                                                   0,
                                                   dataElement.Height - dataElement.ConcreteCover - dataElement.TensionbarDiameter / 2,
                                                   0, 0,
                                                   CDbl(dt.Rows(i).Item("XPosition")),
                                                   CDbl(dt.Rows(i).Item("YPosition")))
            'IMPORTANT: Hier wird die Berechnung für den Kurvenverlauf vorgenommen.
            If element.Type.Contains("OU") Then

                ' Drops the last two parts loaded for the bar, so the list must hold at least
                ' three parts. The calculation below reads the new last part.
                newTensionBarParts.RemoveAt(newTensionBarParts.Count - 1)
                newTensionBarParts.RemoveAt(newTensionBarParts.Count - 1)

                Dim partsLength As Double = 0
                ' Each remaining part is cast to ITensionBarPartLength, so an arc left in the list
                ' would throw here. The sum is the straight length before the OU tail.
                For Each p As ITensionBarPartLength In newTensionBarParts
                    partsLength += p.Length
                Next

                ' The diameter and length of the new last part are passed in as the connection
                ' point for the calculated tail.
                Dim OuOdData = GetTensionBarOuOdData(CType(newTensionBarParts.Item(newTensionBarParts.Count - 1), TensionBarPartLength).ds, partsLength, "OU", nomC, CType(newTensionBarParts(newTensionBarParts.Count - 1), ITensionBarPartLength).Length, element.Type)
                Dim allListParts As New List(Of ITensionBarPart)
                ' The OU tail is one grouped part: a straight piece, an arc, and a straight piece
                ' after the arc that is rotated by OuOdData.rotation. All three take the diameter
                ' of the part two from the end.
                allListParts.Add(New TensionBarPartLength(OuOdData.calculatedSstOutsideLength, 0, True, CType(newTensionBarParts(newTensionBarParts.Count - 2), ITensionBarPartLength).ds))
                allListParts.Add(New TensionBarPartArc(OuOdData.arcStart, OuOdData.arcEnd, OuOdData.mx, OuOdData.my, OuOdData.radius, True, CType(newTensionBarParts(newTensionBarParts.Count - 2), ITensionBarPartLength).ds))
                allListParts.Add(New TensionBarPartLength(OuOdData.sstOutsideLengthAfterArc, OuOdData.rotation, True, CType(newTensionBarParts(newTensionBarParts.Count - 2), ITensionBarPartLength).ds))
                newTensionBarParts.Add(New TensionBarPartList(allListParts, OuOdData.partsListLength, True))
                ' The shear stud is appended last, after the grouped tail, so the tail stays in
                ' bar order.
                newTensionBarParts.Add(New TensionBarPartShearStud(OuOdData.l1, OuOdData.l2, OuOdData.ds1, OuOdData.ds2, OuOdData.rotation, True))

            ElseIf element.Type.Contains("OD") Then
                ' The OD branch removes the same two parts but appends a single straight length
                ' and a shear stud, with no arc.
                newTensionBarParts.RemoveAt(newTensionBarParts.Count - 1)
                newTensionBarParts.RemoveAt(newTensionBarParts.Count - 1)

                Dim partsLength As Double = 0
                For Each p As ITensionBarPartLength In newTensionBarParts
                    partsLength += p.Length
                Next

                Dim OuOdData = GetTensionBarOuOdData(CType(newTensionBarParts.Item(newTensionBarParts.Count - 1), TensionBarPartLength).ds, partsLength, "OD", nomC, CType(newTensionBarParts(newTensionBarParts.Count - 1), ITensionBarPartLength).Length, element.Type)
                newTensionBarParts.Add(New TensionBarPartLength(OuOdData.calculatedSstOutsideLength, 0, True, CType(newTensionBarParts(newTensionBarParts.Count - 2), ITensionBarPartLength).ds))
                newTensionBarParts.Add(New TensionBarPartShearStud(OuOdData.l1, OuOdData.l2, OuOdData.ds1, OuOdData.ds2, OuOdData.rotation, True))
            End If


            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)
        Next

        Return tensionBars
    End Function

    ''' <summary>
    ''' Unlike the other creators, the bar diameter in the position query is fixed at 12. The name
    ''' and the reshaping of the parts both depend on whether element.Type contains OU or OD.
    ''' </summary>
    Friend Function createTensionBarMVX(position As HitPosition, element As IHit2Element) As IGraphicItem
        Dim dataElement = CType(m_serviceProvider.GetService(Of Contract.IHitDataBase).DataElementFactory.GetElement(element.Type), Contract.IHit2DataElement)

        Dim tensionBars As New TensionBarList
        Dim faktor As Integer = CInt(1000 / dataElement.Length)
        Dim tensionBarName = ""

        ' "OD" is tested before "OU" here, while the parts code below tests "OU" first, so a type
        ' containing both gets the OD name but the OU reshaping.
        If element.Type.Contains("OD") Then
            ' With width HP the OD name is "HIT TB-MVX-HP-12-1105-OD". The OU name differs only in
            ' its suffix, and other types fall back to the 1510/1550 pattern.
            tensionBarName = $"HIT TB-MVX-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-12-1105-OD"
        ElseIf element.Type.Contains("OU") Then
            tensionBarName = $"HIT TB-MVX-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-12-1105-OU"
        Else
            tensionBarName = $"HIT TB-MVX-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-12-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), 1510, 1550)}"
        End If
        Dim command As New JetOleDb.OleDbCommand(
            "SELECT " &
                "TBArrangement.Index, " &
                "TBArrangement.XPosition, " &
                "TBArrangement.YPosition, " &
                "TBArrangement.Mirrored " &
            "FROM TAB_TENSION_BAR_PLAN_ARRANGEMENT AS TBArrangement, " &
                "TAB_HIT_MAIN_TYPES AS MainTypes " &
            "WHERE " &
                "MainTypes.Name=? " &
                "AND TBArrangement.BarCount=" & CStr(dataElement.Tensionbars * faktor) & " " &
                "AND TBArrangement.BarDiameter=" & CStr(12) & " " &
                "AND MainTypes.ID=TBArrangement.MainType " &
                "", m_connection)
        command.CommandType = CommandType.Text
        command.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim dt As DataTable = execute(command)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return Nothing
        End If

        For i As Integer = 0 To dataElement.Tensionbars - 1

            Dim newTensionBarParts = createTensionBarParts(tensionBarName)
            Dim newTensionBar = New TensionBar(tensionBarName,
                                                   0,
                                                   dataElement.Height - dataElement.ConcreteCover - dataElement.TensionbarDiameter / 2,
                                                   0, 0,
                                                   CDbl(dt.Rows(i).Item("XPosition")),
                                                   CDbl(dt.Rows(i).Item("YPosition")))

            If element.Type.Contains("OU") Then
                ' Relies on fixed positions in the loaded list. After this removal, indices 5 and
                ' 6 are read, so the bar must have at least eight parts. Parts 0 to 4 are summed
                ' as straight lengths and must all be length parts.
                newTensionBarParts.RemoveAt(5)

                Dim partsLength As Double = 0
                For x = 0 To 4
                    partsLength += CType(newTensionBarParts.Item(x), ITensionBarPartLength).Length
                Next
                Dim allListParts As New List(Of ITensionBarPart)

                ' Uses the concrete cover of the data element as nomC and the part that is now
                ' last as the connection point.
                Dim OuOdData = GetTensionBarOuOdData(CType(newTensionBarParts.Item(newTensionBarParts.Count - 1), TensionBarPartLength).ds, partsLength, "OU", dataElement.ConcreteCover, CType(newTensionBarParts(newTensionBarParts.Count - 1), ITensionBarPartLength).Length, element.Type)

                allListParts.Add(New TensionBarPartLength(OuOdData.calculatedSstOutsideLength, 0, True, OuOdData.ds1))

                Dim LastArcData As ITensionBarPartArc = CType(newTensionBarParts(5), ITensionBarPartArc)
                ' Copies the arc now at index 5 but takes its mx from the calculated data, so the
                ' arc's centre moves in that coordinate while keeping the stored start, end, my
                ' and radius.
                allListParts.Add(New TensionBarPartArc(LastArcData.ArcStart, LastArcData.ArcEnd, OuOdData.mx, LastArcData.My, LastArcData.Radius, LastArcData.IsStainlessSteel, LastArcData.ds))

                Dim LastLengthData As ITensionBarPartLength = CType(newTensionBarParts(6), ITensionBarPartLength)
                allListParts.Add(New TensionBarPartLength(LastLengthData.Length, LastLengthData.Rotation, LastLengthData.IsStainlessSteel, LastLengthData.ds))
                ' Two removals at index 5 drop the arc and then the straight part that shifted
                ' into its place. With eight parts loaded, this leaves parts 0 to 4, followed by
                ' the group and the stud: seven parts in all.
                newTensionBarParts.RemoveAt(5)
                newTensionBarParts.RemoveAt(5)
                newTensionBarParts.Add(New TensionBarPartList(allListParts, OuOdData.partsListLength, True))
                newTensionBarParts.Add(New TensionBarPartShearStud(OuOdData.l1, OuOdData.l2, OuOdData.ds1, OuOdData.ds2, OuOdData.rotation, True))
            ElseIf element.Type.Contains("OD") Then
                ' Only the last part is removed for OD. Every remaining part must be a length part
                ' for the sum below, and the diameter comes from the second-to-last part rather
                ' than the last.
                newTensionBarParts.RemoveAt(newTensionBarParts.Count - 1)

                Dim partsLength As Double = 0
                For Each p As ITensionBarPartLength In newTensionBarParts
                    partsLength += p.Length
                Next
                Dim OuOdData = GetTensionBarOuOdData(CType(newTensionBarParts.Item(newTensionBarParts.Count - 2), TensionBarPartLength).ds, partsLength, "OD", dataElement.ConcreteCover, CType(newTensionBarParts(newTensionBarParts.Count - 1), ITensionBarPartLength).Length, element.Type)
                newTensionBarParts.Add(New TensionBarPartLength(OuOdData.calculatedSstOutsideLength, 0, True, OuOdData.ds1))
                newTensionBarParts.Add(New TensionBarPartShearStud(OuOdData.l1, OuOdData.l2, OuOdData.ds1, OuOdData.ds2, OuOdData.rotation, True))

            End If


            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)
        Next

        Return tensionBars
    End Function


    ''' <summary>
    ''' Unlike the other creators, the query matches the unscaled bar count and the element Length,
    ''' and sorts by Index, so row i is the i-th arrangement entry. Each position row gives one bar.
    ''' </summary>
    Friend Function createTensionBarMVXL(position As HitPosition, dataElement As IHit2DataElement) As IGraphicItem
        Dim tensionBars As New TensionBarList
        Dim faktor As Integer = CInt(1000 / dataElement.Length)
        Dim tensionBarName As String = $"HIT TB-MVX-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-12-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), 1510, 1550)}"
        Dim command As New JetOleDb.OleDbCommand(
            "SELECT " &
                "TBArrangement.Index, " &
                "TBArrangement.XPosition, " &
                "TBArrangement.YPosition, " &
                "TBArrangement.Mirrored " &
            "FROM TAB_TENSION_BAR_PLAN_ARRANGEMENT AS TBArrangement, " &
                "TAB_HIT_MAIN_TYPES AS MainTypes " &
            "WHERE " &
                "MainTypes.Name=? " &
                "AND TBArrangement.BarCount=" & CStr(dataElement.Tensionbars) & " " &
                "AND TBArrangement.BarDiameter=" & CStr(12) & " " &
                "AND TBArrangement.Length=" & CStr(dataElement.Length) & " " &
                "AND MainTypes.ID=TBArrangement.MainType " &
            "ORDER BY TBArrangement.Index", m_connection)
        command.CommandType = CommandType.Text
        command.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim dt As DataTable = execute(command)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return Nothing
        End If

        For i = 0 To dataElement.Tensionbars - 1
            Dim newTensionBarParts = createTensionBarParts(tensionBarName)
            Dim newTensionBar = New TensionBar(tensionBarName,
                                               0,
                                               dataElement.Height - dataElement.ConcreteCover - dataElement.TensionbarDiameter / 2,
                                               0, 0,
                                               CDbl(dt.Rows(i).Item("XPosition")),
                                               CDbl(dt.Rows(i).Item("YPosition")))
            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)
        Next

        Return tensionBars
    End Function
    ''' <summary>
    ''' Builds one bar per position row at half the element height plus half the bar diameter, with
    ''' every part marked as not stainless steel.
    ''' </summary>
    Friend Function createTensionBarHT(position As HitPosition, dataElement As IHTDataElement) As IGraphicItem
        Dim tensionBars As New TensionBarList
        Dim tensionBarName As String
        ' Only main types HT2 to HT5 produce a name. Any other type leaves the name Nothing, and
        ' the parts lookup then runs with an empty string.
        If dataElement.MainType = "HT2" Or dataElement.MainType = "HT3" Then
            ' With diameter 10 and width HP this gives "HIT-HP-TB 10x580 B500NR"; for HT4 or HT5
            ' it gives "HIT CB-ABS-HP-10-1140".
            tensionBarName = $"HIT-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-TB {dataElement.TensionbarDiameter}x{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), 580, 620)} B500NR"
        ElseIf dataElement.MainType = "HT4" Or dataElement.MainType = "HT5" Then
            tensionBarName = $"HIT CB-ABS-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), "HP", "SP")}-{dataElement.TensionbarDiameter}-{IIf(dataElement.InsulatingWidth.Equals(EInsulatingWidth.HP), 1140, 1180)}"
        End If

        Dim command As New JetOleDb.OleDbCommand(
            "SELECT " &
                "TBArrangement.Index, " &
                "TBArrangement.XPosition, " &
                "TBArrangement.YPosition, " &
                "TBArrangement.Mirrored " &
            "FROM TAB_TENSION_BAR_PLAN_ARRANGEMENT AS TBArrangement, " &
                "TAB_HIT_MAIN_TYPES AS MainTypes " &
            "WHERE " &
                "MainTypes.Name=? " &
                "AND TBArrangement.BarCount=" & CStr(dataElement.Tensionbars) & " " &
                "AND TBArrangement.BarDiameter=" & CStr(dataElement.TensionbarDiameter) & " " &
                "AND MainTypes.ID=TBArrangement.MainType " &
                "", m_connection)
        command.CommandType = CommandType.Text
        command.Parameters.AddWithValue("@MainType", If(dataElement.MainType, String.Empty))
        Dim dt As DataTable = execute(command)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return Nothing
        End If

        For i As Integer = 0 To dataElement.Tensionbars - 1


            Dim newTensionBarParts = createTensionBarParts(tensionBarName)

            For Each p In newTensionBarParts
                ' Every part is cast to TensionBarPartBase to clear its stainless flag. The parts
                ' made by createTensionBarParts must therefore derive from that class.
                CType(p, TensionBarPartBase).Is_StainlessSteel = False
            Next

            ' Only the first bar of an SP element is moved, by 25 in the X direction. With
            ' XPosition 40 it is placed at 65, and later bars keep their stored positions.
            Dim offset As Double = CDbl(IIf(i = 0 AndAlso dataElement.InsulatingWidth = EInsulatingWidth.SP, 25, 0))
            Dim newTensionBar = New TensionBar(tensionBarName,
                                                   0,
                                                   dataElement.Height / 2 + dataElement.TensionbarDiameter / 2,
                                                   0, 0,
                                                   CDbl(dt.Rows(i).Item("XPosition")) + offset,
                                                   CDbl(dt.Rows(i).Item("YPosition")))
            newTensionBar.Part = newTensionBarParts
            tensionBars.Add(newTensionBar)
        Next

        Return tensionBars
    End Function


    ''' <summary>
    ''' Turns the rows for the named bar into parts, keeping the Position order from the query. The
    ''' index-based edits in the MD and MVX creators depend on that order. An unknown name yields an
    ''' empty list.
    ''' </summary>
    Private Function createTensionBarParts(name As String) As IList(Of ITensionBarPart)
        Dim tensionBarParts = New List(Of ITensionBarPart)
        Dim dbTensionBarParts = execute(getTensionBarParts(name))
        For Each row As DataRow In dbTensionBarParts.Rows
            ' An ArcRadius of exactly 0 marks a straight part; any other value, even a negative
            ' one, makes an arc.
            If CDbl(row.Item("ArcRadius")) = 0 Then
                tensionBarParts.Add(createLengthPart(row))
            Else
                tensionBarParts.Add(createArcPart(row))
            End If
        Next
        Return tensionBarParts
    End Function
    ''' <summary>
    ''' Maps the straight-part columns to a TensionBarPartLength; a DBNull in any of them makes the
    ''' conversion throw.
    ''' </summary>
    Private Function createLengthPart(row As DataRow) As ITensionBarPartLength
        Return New TensionBarPartLength(CDbl(row.Item("Length")),
                                        CDbl(row.Item("LengthRotation")),
                                        CBool(row.Item("IsStainlessSteel")),
                                        CDbl(row.Item("Diameter")))
    End Function

    ''' <summary>
    ''' Maps the arc columns, including the centre ArcMx/ArcMy and the radius, to a
    ''' TensionBarPartArc.
    ''' </summary>
    Private Function createArcPart(row As DataRow) As ITensionBarPartArc
        Return New TensionBarPartArc(CDbl(row.Item("ArcStart")),
                                     CDbl(row.Item("ArcEnd")),
                                     CDbl(row.Item("ArcMx")),
                                     CDbl(row.Item("ArcMy")),
                                     CDbl(row.Item("ArcRadius")),
                                     CBool(row.Item("IsStainlessSteel")),
                                     CDbl(row.Item("Diameter")))
    End Function

    ''' <summary>
    ''' Fills a new DataSet through a data adapter and returns its single table. Each call makes its
    ''' own DataSet, so results from earlier queries are not affected.
    ''' </summary>
    Private Function execute(ByRef command As OleDbCommand) As DataTable
        Dim dataAdapter As New OleDbDataAdapter(command)
        Dim data As New DataSet
        dataAdapter.Fill(data, "tblTensionBars")
        Return data.Tables("tblTensionBars")
    End Function

    Private Function getTensionBarParts(name As String) As OleDbCommand
        ' Joins parts to bars on TensionBarID and sorts by the bracketed Position column, which
        ' sets the order the creators rely on.
        Dim command As New JetOleDb.OleDbCommand("SELECT TAB_TENSION_PARTS.Diameter, ArcStart, ArcEnd, ArcMx, ArcMy, ArcRadius, IsStainlessSteel, Length, LengthRotation  FROM TAB_TENSION_PARTS, TAB_TENSION_BARS WHERE (TAB_TENSION_BARS.ID =TAB_TENSION_PARTS.TensionBarID) AND TAB_TENSION_BARS.Name =? ORDER BY [Position]", m_connection) With {
            .CommandType = CommandType.Text
        }
        ' A null name is sent as an empty string, which gives an empty parts list instead of an
        ' exception.
        command.Parameters.AddWithValue("@Name", If(name, String.Empty))
        Return command
    End Function

    ''' <summary>
    ''' Public entry point that passes this factory's service provider into the TensionBarOuOdData
    ''' calculation, so callers outside the class can reach it without holding the provider.
    ''' </summary>
    Public Function GetTensionBarOuOdData(ByVal lastPartDiameter As Double, ByVal beginningPartsLength As Double, ByVal partType As String, ByVal nomC As Double, ByVal connPointLength As Double, Optional ByVal type As String = "") As TensionBarOuOdData
        Return New TensionBarOuOdData(lastPartDiameter, beginningPartsLength, partType, nomC, connPointLength, m_serviceProvider, type)
    End Function

#Region "IDisposable Support"


    ''' <summary>
    ''' Only sets the disposed flag. The connection belongs to the caller and is not closed here.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        disposedValue = True
    End Sub

    '''<summary>
    ''' This code added by Visual Basic to correctly implement the disposable pattern.
    '''</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finaliser for this object, since disposal has
        ' already been done.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
