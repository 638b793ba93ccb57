' Builds the drawable item list for one HIT2 element: a foam block first, then DSLs, tension bars
' and shear reinforcement chosen by the element's main type. Both constructors resolve an
' IHit2DataElement through the IHitDataBase service, set the Shared ISO sizes and call
' FillItemList. FillItemList opens a fresh Jet OLE DB connection and keeps it open only while the
' Get* helpers run. Most helpers hand that connection, the current HitPosition and the element to
' a factory and add the returned item if it is not Nothing. GetDSL and GetTensionBars instead
' compute positions from lookup tables and the element type string.
Imports FentaVan.Extensions
Imports SellaVia.Common
Imports SellaVia.Measurement
Imports HIT.Contract
Imports HIT.Data.Graphic.Contracts
Imports HIT.Project

Public Class HIT2GraphicElement
    Implements IGraphicElement

#Region "Properties"

    Private m_baseInfo As BaseInfo = Nothing
    ''' <summary>
    ''' Filled once during construction by FillItemList and returned as the same instance by Items,
    ''' so later changes through Items change this element's drawing.
    ''' </summary>
    Private _ItemList As New List(Of IGraphicItem)
    ''' <summary>
    ''' Lets the type string be passed to IHitDataBase.GetElement, which takes an
    ''' IHITTypeDataArguments rather than a plain string.
    ''' </summary>
    Private Class TypeArgs
        Implements IHITTypeDataArguments

        Private _type As String = String.Empty
        Public Property Type As String Implements IHITTypeDataArguments.Type
            Get
                Return Me._type
            End Get
            Set(value As String)
                Me._type = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Despite the attribute, this is still the element used by the DSL, MD, MVX, ZVX, ZDX and
    ''' fallback tension-bar paths, and it is what BaseInfo is built from.
    ''' </summary>
    <Obsolete("m_dataElement")>
    Private _Element As IHit2Element
    ''' <summary>
    ''' Source of length, height, main type, insulating width and bar counts; several factory calls
    ''' receive this instead of _Element.
    ''' </summary>
    Private ReadOnly m_dataElement As IHit2DataElement
    Private _connectionString As String
    Private _fileName As String = "HITGraphicElements.mdb"
    ''' <summary>
    ''' Recreated by InitDataBase on each FillItemList call and disposed at its end, so it can only
    ''' be used by code that runs inside FillItemList.
    ''' </summary>
    Private _conn As JetOleDb.OleDbConnection
    Private _TypeArgs As New TypeArgs
    Public Shared DSLY As Double = 15 'Durchmesser der Zuglasche
    ''' <summary>
    ''' DSLLENGTH and BIso are Shared and both constructors overwrite them, so every instance reads
    ''' the values set by the most recently constructed element.
    ''' </summary>
    Public Shared DSLLENGTH As Double = 123.6 'Breite der Iso-Platte inkl. Abstand
    Public Shared BIso As Double = 80 'Bruttobreite der Iso-Platte
    Private ReadOnly m_serviceProvider As IServiceProvider
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Resolves the data element for the given type, looks up a matching IHit2Element (scaled to a
    ''' length of 1000 for ZV and ZD), then builds BaseInfo and the items. serviceProvider must not
    ''' be Nothing and must supply IHitDataBase.
    ''' </summary>
    Public Sub New(ByVal type As String, serviceProvider As IServiceProvider)
        m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider")
        Dim mainDatabase = m_serviceProvider.GetService(Of IHitDataBase)
        Me.m_dataElement = CType(mainDatabase.DataElementFactory.GetElement(type), IHit2DataElement)
        Me._TypeArgs.Type = type

        Dim l As Double = Me.m_dataElement.Length
        Dim nBZS As Integer = Me.m_dataElement.CompoundShearBrackets
        ' Falls back to the tension bar count when no shear bars are set; the diameter on the next
        ' line uses the same fallback.
        Dim nBWS As Integer = CInt(IIf(Me.m_dataElement.Shearbars > 0, Me.m_dataElement.Shearbars, Me.m_dataElement.Tensionbars))
        Dim dsw As Integer = CInt(IIf(Me.m_dataElement.ShearbarDiameter > 0, Me.m_dataElement.ShearbarDiameter, Me.m_dataElement.TensionbarDiameter)) 'Bügeldurchmesser
        Dim nomcR As Double = Me.m_dataElement.ConcreteCover
        Dim s As String = Me.m_dataElement.InsulatingWidth.ToString
        Dim nHeight As Integer = CInt(Me.m_dataElement.Height)
        Dim sMainType As String = Me.m_dataElement.MainType
        ' Scale factor from the element length to 1000, for example l = 500 gives f = 2 and l =
        ' 1000 gives f = 1.
        Dim f As Double = 1000 / l
        Dim standardType As String = Me._TypeArgs.Type
        ' IIf evaluates both branches, but only the chosen constant is stored; SP switches to the
        ' wider pair of values.
        DSLLENGTH = CDbl(IIf(Me.m_dataElement.InsulatingWidth = EInsulatingWidth.SP, 163.6, 123.6))
        BIso = CDbl(IIf(Me.m_dataElement.InsulatingWidth = EInsulatingWidth.SP, 120, 80))

        ' For ZV and ZD with a length other than 1000, the lookup key is rebuilt with counts and
        ' length scaled by f, so the database returns the 1000-long variant.
        If sMainType = "ZV" Or sMainType = "ZD" Then
            Dim newType = Me._TypeArgs.Type
            If f <> 1 Then
                ' Example: s = "HP", ZV, nBWS = 3, nBZS = 2, height 200, l = 500, cover 30,
                ' diameter 8 gives "HIT-HP ZV-0604-20-100-30-08".
                newType = String.Format("HIT-{0} {1}-{2:0#}{3:0#}-{4:0#}-{5}-{6:0#}-{7:0#}",
                                        s, sMainType, nBWS * f, nBZS * f, nHeight / 10, l * f / 10, nomcR, dsw)
            End If
            Me._TypeArgs.Type = newType
        End If

        ' The lookup uses _TypeArgs, which may hold the scaled type; any result that is not an
        ' IHit2Element leaves _Element as Nothing.
        Dim hitElement = mainDatabase.GetElement(_TypeArgs)
        If TypeOf hitElement Is IHit2Element Then
            Dim ihitElement = CType(hitElement, IHit2Element)
            ' Restores the caller's type and the real length on the looked-up element, so the
            ' scaled key used for the lookup does not reach the drawing.
            ihitElement.Type = standardType
            ihitElement.Length = l
            _Element = ihitElement
        End If
        ' If the lookup produced no IHit2Element, BaseInfo is built with Nothing here and the
        ' fallback branch of FillItemsByMaintype would fail on _Element.
        m_baseInfo = New BaseInfo(_Element, type)
        Me.FillItemList()
    End Sub
    ''' <summary>
    ''' Uses an existing IHit2Element directly; the data element is resolved from element.Type, so
    ''' that type must be known to the DataElementFactory.
    ''' </summary>
    Public Sub New(ByVal element As IHit2Element, serviceProvider As IServiceProvider)
        Me.m_serviceProvider = serviceProvider.ThrowIfNull("serviceProvider")
        Me._Element = element.ThrowIfNull("element")
        ' BaseInfo is built before the data element is resolved, so it depends only on the passed
        ' element.
        Me.m_baseInfo = New BaseInfo(Me._Element)
        Dim mainDatabase = m_serviceProvider.GetService(Of IHitDataBase)
        Me.m_dataElement = CType(mainDatabase.DataElementFactory.GetElement(element.Type), IHit2DataElement)

        ' Same Shared overwrite as in the type-based constructor; it must come before FillItemList
        ' because the foam and DSL items read BIso and DSLLENGTH.
        DSLLENGTH = CDbl(IIf(Me.m_dataElement.InsulatingWidth = EInsulatingWidth.SP, 163.6, 123.6))
        BIso = CDbl(IIf(Me.m_dataElement.InsulatingWidth = EInsulatingWidth.SP, 120, 80))
        Me.FillItemList()
    End Sub

#End Region
    ''' <summary>
    ''' Liefert die Basis-Informationen als Schnitstelle IBaseInfo zurück
    ''' </summary>
    Public ReadOnly Property BaseInfo As IBaseInfo Implements IGraphicElement.BaseInfo
        Get
            Return Me.m_baseInfo
        End Get
    End Property
    ''' <summary>
    ''' Liefert die Itemliste
    ''' </summary>
    Public ReadOnly Property Items As List(Of IGraphicItem) Implements IGraphicElement.Items
        Get
            ' Returns the internal list itself, not a copy.
            Return Me._ItemList
        End Get
    End Property
#Region "Private Methods"

    ''' <summary>
    ''' Builds the connection string from the program's database directory, its Data subfolder and
    ''' _fileName, and creates a new unopened connection in _conn.
    ''' </summary>
    Private Sub InitDataBase()
        Dim vc = m_serviceProvider.GetService(Of IViewController)
        If vc IsNot Nothing Then
            Dim hitView = CType(vc.Model, HitPosition)
            Me._fileName = "HITGraphicElements.mdb"
        End If
        Me._connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" _
                         & IO.Path.Combine(ProgramProperties.DatabaseDirectory, "Data", _fileName) _
                         & ";Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;"
        ' Not opened here; FillItemList opens and disposes it around the item creation.
        Me._conn = New JetOleDb.OleDbConnection(Me._connectionString)
    End Sub

    ''' <summary>
    ''' Runs InitDataBase and opens the connection first, because the factories used by
    ''' FillItemsByMaintype read through _conn; the Finally closes and disposes it even when a
    ''' factory throws.
    ''' </summary>
    Private Sub FillItemList()
        Me.InitDataBase()
        Me._conn.Open()
        Try
            ' The foam block is always the first item, sized by the element length, the current
            ' BIso and the element height.
            Me._ItemList.Add(New PolystyrolFoam(Me.m_dataElement.Length, BIso, Me.m_dataElement.Height))
            Me.FillItemsByMaintype()
        Finally
            ' After this, _conn is disposed, so no helper may be called outside FillItemList.
            Me._conn.Close()
            Me._conn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which items to add from the data element's main type; each case adds items in a
    ''' fixed order that decides their position in Items.
    ''' </summary>
    Private Sub FillItemsByMaintype()

        ' Upper-casing makes the match case-insensitive for the named types; the Else branch
        ' compares _Element.MainType without upper-casing.
        Select Case Me.m_dataElement.MainType.ToUpper
            Case "ZV"
                Me.GetDSL()
                Me.GetShearReinforcement()
            Case "DD"
                Me.GetTensionBarsDD()
                Me.GetShearReinforcementDD()
            Case "ZD"
                Me.GetDSLsZD()
                Me.GetShearReinforcementZD()
            Case "MD"
                Me.GetDSLsMD()
                ' The sixth dash-separated field of the element type is parsed as the cover value
                ' passed to GetTensionBarsMD; CDbl throws if it is not numeric.
                Dim sTypes = Me._Element.Type.Split("-"c)
                GetTensionBarsMD(CDbl(sTypes(5)))
            Case "MVX"
                Me.GetDSLsMVX()
                Me.GetTensionBarsMVX()
            ' MVXL adds its tension bars before its DSLs, the reverse of MVX.
            Case "MVXL"
                Me.GetTensionBarsMVXL()
                Me.GetDSLsMVX()
                Me.GetShearReinforcementMVXL()
            Case "ZVX"
                Me.GetDSLsZVX()
                Dim sTypes = Me._Element.Type.Split("-"c)
                Me.GetShearReinforcementZVX()
            Case "ZDX"
                Me.GetDSLsZDX()
                Dim sTypes = Me._Element.Type.Split("-"c)
                Me.GetShearReinforcementZDX()

            Case "DVL", "DDL"
                GetTensionBarsDvlDdl()
                GetShearReinforcementDvlDdl()

            ' Parses _Element.Type: with "HIT-HP ZV-0604-20-100-30-08", field 2 "0604" gives 06
            ' tension bars and 04 DSLs, field 5 "30" is the cover and field 1 "HP ZV" is the
            ' description.
            Case Else
                ' FK elements get only the foam block.
                If Me._Element.MainType <> "FK" Then
                    Dim sTypes = Me._Element.Type.Split("-"c)
                    Dim nDSL = CInt(sTypes(2).Substring(2, 2))
                    Me.GetDSL(Me._Element, nDSL)

                    Dim nTBS = CInt(sTypes(2).Substring(0, 2))
                    Me.GetTensionBars(Me._Element, nTBS, CDbl(sTypes(5)), sTypes(1))
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Places nDSL DSLs along the element using a start offset from a table keyed by element length
    ''' (250, 500 or 1000) and count; an unlisted count, or a count of 1 at length 1000, adds
    ''' nothing.
    ''' </summary>
    Private Sub GetDSL(ByVal element As IHit2Element, ByVal nDSL As Integer)
        Dim l As Integer = CInt(Me._Element.Length)

        ' For any length other than 250, 500 or 1000, x0 stays 0, so a single DSL at offset 0 is
        ' added and the spacing loop is skipped.
        Dim x0 = 0.0
        Select Case l
            Case 250
                Select Case nDSL
                    Case 1
                        x0 = 125
                    Case 2
                        x0 = 82.5
                    Case Else
                        Return
                End Select
            Case 500
                Select Case nDSL
                    Case 1
                        x0 = 250
                    Case 2, 3
                        x0 = 125
                    Case 4, 5
                        x0 = 100
                    Case Else
                        Return
                End Select
            Case 1000
                Select Case nDSL
                    Case 1
                        '### Ist es zulässig, die Zuglasche unmittelbar an das Ende
                        '### zu setzen, wenn ein DSL am Ende entfällt?
                        Return
                    Case 2
                        x0 = 250
                    Case 3
                        x0 = 200
                    Case 4
                        x0 = 125
                    Case 5
                        x0 = 100
                    Case 6, 7
                        x0 = 125
                    Case 8
                        x0 = 150
                    Case 9
                        x0 = 100
                    Case 10
                        x0 = 81.5
                    Case 11
                        x0 = 125
                    Case 12
                        x0 = 82
                    Case Else
                        Return
                End Select
        End Select

        ' DSLs.Add receives the offset from the previous DSL, so the first entry is x0 and later
        ' entries are the spacing.
        Dim dsl As New DSLs
        'Ersten DSL ergänzen  DSLLENGTH
        dsl.Add(x0, DSLY, DSLLENGTH, False)
        'Weitere DSL ergänzen
        If x0 > 1 Then
            ' Spreads the remaining DSLs so the last sits x0 from the far end; for length 500 and
            ' 4 DSLs, x0 = 100 and dx = (500 - 200) / 3 = 100, giving positions 100, 200, 300 and
            ' 400.
            Dim dx = (Me._Element.Length - (2 * x0)) / (nDSL - 1)
            For i = 2 To nDSL
                dsl.Add(dx, DSLY, DSLLENGTH, False)
            Next
        End If
        Me._ItemList.Add(dsl)
    End Sub

    Private Sub GetTensionBarsDD()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createTensionBarDD(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub

    ''' <summary>
    ''' Builds nTBS straight tension bars of diameter 12 with a start offset and bar length from two
    ''' tables keyed by element length and count, then adds them as one TensionBarList.
    ''' </summary>
    Private Sub GetTensionBars(ByVal element As IHit2Element, nTBS As Integer, nomC As Double, sDescription As String)
        Dim l As Integer = CInt(Me._Element.Length)
        Dim x0 = 0.0
        ' An unlisted count, or a count of 1 at length 1000, returns without adding anything.
        Select Case l
            Case 250
                Select Case nTBS
                    Case 1
                        x0 = 125
                    Case 2
                        x0 = 63.5
                    Case 3
                        x0 = 63.5
                    Case Else
                        Return
                End Select
            Case 500
                Select Case nTBS
                    Case 1
                        x0 = 250
                    Case 2, 3
                        x0 = 125
                    Case 4
                        x0 = 68.5
                    Case 5
                        x0 = 100
                    Case 6
                        x0 = 63.5
                    Case 7
                        x0 = 55
                    Case Else
                        Return
                End Select
            Case 1000
                Select Case nTBS
                    Case 1
                        '### Ist es zulässig, die Zuglasche unmittelbar an das Ende
                        '### zu setzen, wenn eine Zulage am Ende entfällt?
                        Return
                    Case 2
                        x0 = 250
                    Case 3
                        x0 = 200
                    Case 4
                        x0 = 125
                    Case 5
                        x0 = 150
                    Case 6, 7
                        x0 = 125
                    Case 8
                        x0 = 78.5
                    Case 9
                        x0 = 100
                    Case 10, 13
                        x0 = 50
                    Case 11
                        x0 = 73.5
                    Case 12
                        x0 = 64
                    Case 14
                        x0 = 77.5
                    Case Else
                        Return
                End Select
        End Select
        ' Bar length for every bar of this element; it is only raised when the element type
        ' contains "SP".
        Dim d1 = 0.0
        Dim babgds1 = 1510.0
        Dim babgds2 = 1510.0
        If element.Type.Contains("SP") Then
            babgds1 = 1550
            babgds2 = 1550
        End If
        ' Lengths other than 250, 500 and 1000 return here, so no tension bars are added for them.
        Select Case l
            Case 250
                Select Case nTBS
                    Case 1 : d1 = babgds1
                    Case 2, 3 : d1 = babgds2
                    Case Else
                        Return
                End Select
            Case 500
                Select Case nTBS
                    Case 1, 2, 3 : d1 = babgds1
                    Case 4, 5, 6, 7 : d1 = babgds2
                End Select
            Case 1000
                Select Case nTBS
                        '### Ist es zulässig, die Zülage am Ende zu verlängern, wenn ein DSL am Ende entfällt?
                    Case 2, 3, 4, 5, 6, 7 : d1 = babgds1
                    Case 8, 9, 10, 11, 12, 13, 14 : d1 = babgds2
                End Select
            Case Else
                Return
        End Select

        'Zugstäbe ergänzen
        Dim TensionBarList As New TensionBarList
        Dim ds1 = 12.0
        ' y0 is the bar axis height: _Element.h minus the cover minus half the bar diameter, for
        ' example h = 200 and cover 30 give 164.
        Dim y0 = ((Me._Element.h - nomC) - (ds1 / 2)) 'y0 von Stabmitte
        Dim firstBar = New TensionBar(ds1, d1, x0, y0, 1)

        ' Like the DSLs, the plan position is a delta, so the first bar stores x0 and later bars
        ' store dx.
        firstBar.PlanDelta = New dxPoint(x0, y0)
        firstBar.CutOffset = New dxPoint(0.0, y0)
        firstBar.CutStart = New dxPoint(0.0, 0.0)


        firstBar.Part = Me.CreateTensionBarParts(firstBar, nomC, sDescription, element.Type)
        TensionBarList.Add(firstBar)


        If nTBS > 1 Then
            ' For length 1000 and 6 bars, x0 = 125 and dx = (1000 - 250) / 5 = 150, so bars sit at
            ' 125, 275, 425, 575, 725 and 875.
            Dim dx = (Me._Element.Length - (2 * x0)) / (nTBS - 1)


            For i = 2 To nTBS
                Dim tb = New TensionBar(ds1, d1, dx, y0, 1)

                tb.PlanDelta = New dxPoint(dx, y0)
                tb.CutOffset = New dxPoint(0.0, y0)
                tb.CutStart = New dxPoint(0.0, 0.0)

                tb.Part = Me.CreateTensionBarParts(tb, nomC, sDescription, element.Type)
                TensionBarList.Add(tb)
            Next

        End If


        Me._ItemList.Add(TensionBarList)
    End Sub

    ''' <summary>
    ''' Splits one tension bar into drawable segments along its length; OD and OU types get a
    ''' factory-calculated second half ending in a shear stud, and all other types get a symmetric
    ''' straight bar.
    ''' </summary>
    Private Function CreateTensionBarParts(ByVal currentBar As TensionBar,
                                           ByVal nomC As Double,
                                           ByVal sDescription As String,
                                           ByVal type As String) As List(Of ITensionBarPart)

        Dim TensionBarPartList As New List(Of ITensionBarPart)

        Dim sstOutsideLength = 10.5
        Dim y0 = (Me._Element.h)
        Dim y1 = y0 + sstOutsideLength / 2

        Dim BeamWidth As Double = 0.0
        ' The description prefix sets the width of the middle segment; any other prefix leaves it
        ' at 0.
        If sDescription.StartsWith("HP") Then
            BeamWidth = 80
        ElseIf sDescription.StartsWith("SP") Then
            BeamWidth = 120
        End If

        Dim StudThicknessDS = 2.0
        ' l1 is each outer end piece, chosen so all parts add up to the bar length: for length
        ' 1510 and HP, l1 = (1510 - 80 - 196 - 4) / 2 = 615, and 615 + 98 + 2 + 80 + 2 + 98 + 615
        ' = 1510.
        Dim AnchorDistToEnd = 100 - StudThicknessDS
        'Ankerlänge
        Dim l1 = (currentBar.l - BeamWidth - 2 * AnchorDistToEnd - 2 * StudThicknessDS) / 2
        'Zugstab
        'Anker
        If type.Contains("OD") Then
            'Struktur erzeugen
            TensionBarPartList.Add(New TensionBarPartLength(l1, 0.0, False, currentBar.ds))
            ' The first five parts are the same as in the straight case; "OD" is tested before
            ' "OU", so a type containing both is drawn as OD.
            TensionBarPartList.Add(New TensionBarPartLength(AnchorDistToEnd, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(StudThicknessDS, 0.0, True, currentBar.ds))
            TensionBarPartList.Add(New TensionBarPartLength(BeamWidth, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(StudThicknessDS, 0.0, True, currentBar.ds))

            Dim OUOD As TensionBarOuOdData
            'Länge der teile ermitteln

            Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
                ' The factory receives the length of the fixed first half plus the beam, 797 for
                ' l1 = 615 and HP, and returns the lengths and stud geometry for the rest of the
                ' bar.
                OUOD = elementFactory.GetTensionBarOuOdData(sstOutsideLength, l1 + AnchorDistToEnd + StudThicknessDS * 2 + BeamWidth, "OD", nomC, StudThicknessDS, type)
                TensionBarPartList.Add(New TensionBarPartLength(OUOD.calculatedSstOutsideLength, 0.0, True, sstOutsideLength))
                TensionBarPartList.Add(New TensionBarPartShearStud(OUOD.l1, OUOD.l2, OUOD.ds1, OUOD.ds2, OUOD.rotation, True))
            End Using
        ElseIf type.Contains("OU") Then
            'Struktur erzeugen
            TensionBarPartList.Add(New TensionBarPartLength(l1, 0.0, False, currentBar.ds))
            TensionBarPartList.Add(New TensionBarPartLength(AnchorDistToEnd, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(StudThicknessDS, 0.0, True, currentBar.ds))
            TensionBarPartList.Add(New TensionBarPartLength(BeamWidth, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(StudThicknessDS, 0.0, True, currentBar.ds))

            Dim OUOD As TensionBarOuOdData
            'Länge der teile ermitteln
            Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
                ' OU follows the same path as OD but asks for "OU" data, which adds an arc and a
                ' rotated straight part.
                OUOD = elementFactory.GetTensionBarOuOdData(sstOutsideLength, l1 + AnchorDistToEnd + StudThicknessDS * 2 + BeamWidth, "OU", nomC, StudThicknessDS, type)

                Dim OUPartList As New List(Of ITensionBarPart)
                OUPartList.Add(New TensionBarPartLength(OUOD.calculatedSstOutsideLength, 0.0, True, sstOutsideLength))
                OUPartList.Add(New TensionBarPartArc(OUOD.arcStart, OUOD.arcEnd, OUOD.mx, OUOD.my, OUOD.radius, True, sstOutsideLength))
                OUPartList.Add(New TensionBarPartLength(OUOD.sstOutsideLengthAfterArc, OUOD.rotation, True, sstOutsideLength))

                ' The straight, arc and rotated parts are nested as one part list with the
                ' factory's total length, followed by the shear stud.
                TensionBarPartList.Add(New TensionBarPartList(OUPartList, OUOD.partsListLength, True))

                TensionBarPartList.Add(New TensionBarPartShearStud(OUOD.l1, OUOD.l2, OUOD.ds1, OUOD.ds2, OUOD.rotation, True))
            End Using
        Else

            'Struktur erzeugen
            TensionBarPartList.Add(New TensionBarPartLength(l1, 0.0, False, currentBar.ds))
            ' Mirrors the first half so the bar is symmetric about the beam segment.
            TensionBarPartList.Add(New TensionBarPartLength(AnchorDistToEnd, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(StudThicknessDS, 0.0, True, currentBar.ds))
            TensionBarPartList.Add(New TensionBarPartLength(BeamWidth, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(StudThicknessDS, 0.0, True, currentBar.ds))
            TensionBarPartList.Add(New TensionBarPartLength(AnchorDistToEnd, 0.0, True, sstOutsideLength))
            TensionBarPartList.Add(New TensionBarPartLength(l1, 0.0, False, currentBar.ds))
        End If

        Return TensionBarPartList
    End Function
    ''' <summary>
    ''' Finds a height offset width for the current position's bearing: first from offsets parallel
    ''' to X, and only if that yields 0 mm, from offsets parallel to Y. A one-piece bearing uses its
    ''' own offset setting, while other bearings take the part chosen by BearingPartsContainsOffset.
    ''' </summary>
    Private Function GetHeightOffsetWidth() As Linear
        Dim bearing = GetCurrentPosition().Bearing.GetComponent(Of Project.HitBearingBase)()
        Dim bearingGeometry = CType(bearing, Project.HitBearingBase)
        Dim b1 = TryCast(bearing, Project.HitBearingCase3)
        Dim heightOffsetWidth As Linear = Linear.Create(0, Linear.mm)

        Dim objectHeightOffsetType As HeightOffsetType
        Dim bearingPart As BearingPart = Nothing
        '### Offset nur in Begrenzungsbereich (Breite des Gleitlagers +/- Wandstärke) zulässig!

        If (bearingGeometry.Piece = BearingPieceType.OnePiece AndAlso Not bearingGeometry.HeightOffsetParallelToX.OffsetType.Equals(HeightOffsetType.None)) Or Me.BearingPartsContainsOffset(bearingGeometry, True, objectHeightOffsetType, heightOffsetWidth, bearingPart) Then
            If bearingPart Is Nothing Then
                heightOffsetWidth = Linear.Create(bearingGeometry.HeightOffsetParallelToX.Width(Linear.m))

            Else
                heightOffsetWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))

            End If
        End If
        ' The Y direction is tried only when the X check left the width at zero.
        If heightOffsetWidth.Value(Linear.mm) = 0 Then

            If (bearingGeometry.Piece = BearingPieceType.OnePiece AndAlso b1 IsNot Nothing AndAlso Not b1.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.None)) Or Me.BearingPartsContainsOffset(bearingGeometry, False, objectHeightOffsetType, heightOffsetWidth, bearingPart) Then
                If (bearingPart Is Nothing) Then
                    heightOffsetWidth = Linear.Create(b1.HeightOffsetParallelToY.Width(Linear.m))

                Else
                    heightOffsetWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))

                End If

            End If
        End If

        ' The third check repeats the Y search, but only when the bearing is a HitBearingCase3.
        If heightOffsetWidth.Value(Linear.mm) = 0 Then
            If b1 IsNot Nothing AndAlso ((bearingGeometry.Piece = BearingPieceType.OnePiece AndAlso Not b1.HeightOffsetParallelToY.OffsetType.Equals(HeightOffsetType.None)) Or Me.BearingPartsContainsOffset(bearingGeometry, False, objectHeightOffsetType, heightOffsetWidth, bearingPart)) Then
                If (bearingPart Is Nothing) Then
                    heightOffsetWidth = Linear.Create(b1.HeightOffsetParallelToY.Width(Linear.m))

                Else
                    heightOffsetWidth = Linear.Create(bearingPart.HeightOffsetWidth(Linear.m))

                End If

            End If
        End If
        Return heightOffsetWidth
    End Function
    ''' <summary>
    ''' Returns True when a bearing part with a height offset exists, and reports through the ByRef
    ''' arguments the offset part whose position lies closest to half of the slab's B (for X) or L
    ''' (for Y).
    ''' </summary>
    Private Function BearingPartsContainsOffset(
        bearingData As HitBearingBase,
        parallelToX As Boolean,
        ByRef offsetType As HeightOffsetType,
        ByRef offsetWidth As Linear,
        ByRef bearingPart As BearingPart) As Boolean

        ' Returns before the ByRef arguments are reset, so the caller's values survive when
        ' Piece is OnePiece.
        If (bearingData.Piece = BearingPieceType.OnePiece) Then
            Return False
        End If

        Dim geo = GetCurrentPosition().Geometry.GetComponent(Of Project.CaseSlabGeomerie)()

        Dim hasfound As Boolean = False
        Dim slabGeo = CType(geo, Project.Case2SlabGeometrie)
        ' Starting limit for the distance test, the larger of B and L; it shrinks each time a part
        ' is accepted, so later parts must be at least as close to win.
        Dim nomHalf = Linear.Create(Math.Max(slabGeo.B(Linear.m), slabGeo.L(Linear.m)), Linear.m)

        Dim pos As Double = 0.0

        offsetType = HeightOffsetType.None
        offsetWidth = Linear.Create(0.0, Linear.m)

        ' Resets to None and zero happen above only for multi-piece bearings; bearingPart is
        ' written only on a match, so on False it keeps the caller's value.
        Dim HalfX = slabGeo.B(Linear.m) / 2
        Dim HalfY = slabGeo.L(Linear.m) / 2
        If parallelToX = True Then
            ' Maße prüfen
            For i = 0 To bearingData.XBearingParts.Count - 1
                ' Each part's x0 is added to a running total, so pos is the end of the parts
                ' walked so far.
                pos += bearingData.XBearingParts(i).x0(Linear.m)

                If Not (bearingData.XBearingParts(i).HeightOffsetType.Equals(HeightOffsetType.None)) Then
                    ' Example: B = 4 gives HalfX = 2; offset parts ending at pos 1 and 3.5 are 1
                    ' and 1.5 away, so the first is chosen and the limit becomes 1.
                    If pos <= HalfX Then
                        ' Bei HalfX liegen, wenn kleiner gleich x liegen
                        If HalfX - pos <= nomHalf.Value(Linear.m) Then

                            offsetType = bearingData.XBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(bearingData.XBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = bearingData.XBearingParts.Item(i)
                            hasfound = True
                            ' Because the test is less than or equal, a later part at the same
                            ' distance replaces an earlier one.
                            nomHalf = Linear.Create(Math.Min(HalfX - pos, nomHalf.Value(Linear.m)), Linear.m)
                        End If
                    Else
                        '  Bei HalfX liegen, wenn pos größer liegt
                        If pos - HalfX <= nomHalf.Value(Linear.m) Then

                            offsetType = bearingData.XBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(bearingData.XBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = bearingData.XBearingParts.Item(i)
                            hasfound = True
                            nomHalf = Linear.Create(Math.Min(pos - HalfX, nomHalf.Value(Linear.m)), Linear.m)
                        End If
                    End If
                End If

            Next
        Else
            ' The Y search needs YBearingParts, so the bearing must be a HitBearingCase3 or CType
            ' throws.
            Dim d = CType(bearingData, Project.HitBearingCase3)
            For i = 0 To d.YBearingParts.Count - 1
                pos += d.YBearingParts(i).x0(Linear.m)

                '### Im ersten Versuch wurde nur die
                '### erste HeightOffset-Stelle verarbeitet.

                If Not (d.YBearingParts(i).HeightOffsetType.Equals(HeightOffsetType.None)) Then

                    If pos <= HalfY Then
                        ' Bei HalfY liegen, wenn kleiner gleich y liegen
                        If HalfY - pos <= nomHalf.Value(Linear.m) Then

                            offsetType = d.YBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(d.YBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = d.YBearingParts.Item(i)
                            hasfound = True
                            nomHalf = Linear.Create(Math.Min(HalfY - pos, nomHalf.Value(Linear.m)), Linear.m)
                        End If
                    Else
                        '  Bei HalfY liegen, wenn pos größer liegt
                        If pos - HalfY <= nomHalf.Value(Linear.m) Then

                            offsetType = d.YBearingParts(i).HeightOffsetType
                            offsetWidth = Linear.Create(d.YBearingParts(i).HeightOffsetWidth(Linear.m), Linear.m)
                            bearingPart = d.YBearingParts.Item(i)
                            hasfound = True
                            nomHalf = Linear.Create(Math.Min(pos - HalfY, nomHalf.Value(Linear.m)), Linear.m)
                        End If
                    End If
                End If

            Next
        End If

        ' True if at least one offset part passed the distance test in the chosen direction.
        Return hasfound
    End Function
    ''' <summary>
    ''' Every factory helper below follows this pattern: it reads the current position, creates a
    ''' factory on the open _conn inside Using so it is disposed afterwards, and adds the result
    ''' only when it is not Nothing.
    ''' </summary>
    Private Sub GetShearReinforcement()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcement(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    ''' <summary>
    ''' DD shear reinforcement comes from the data element; GetTensionBarsDD adds the DD tension
    ''' bars before it.
    ''' </summary>
    Private Sub GetShearReinforcementDD()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcementDD(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    ''' <summary>
    ''' ZD shear reinforcement is built from the data element, after the ZD DSLs.
    ''' </summary>
    Private Sub GetShearReinforcementZD()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcementZD(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    ''' <summary>
    ''' This overload passes _Element, not the data element, to the DSL factory.
    ''' </summary>
    Private Sub GetDSL()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2DSLFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createDSLs(pos, Me._Element)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetDSLsZD()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2DSLFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createDSLsZD(pos, Me._Element)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetDSLsMD()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2DSLFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createDSLsMD(pos, Me._Element)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    ''' <summary>
    ''' The cover comes from the type string parsed in FillItemsByMaintype.
    ''' </summary>
    Private Sub GetTensionBarsMD(nomC As Double)
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createTensionBarMD(pos, Me._Element, nomC)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetDSLsMVX()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2DSLFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createDSLsMVX(pos, Me.m_dataElement)
        End Using

        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If

    End Sub
    ''' <summary>
    ''' MVX tension bars use _Element, while MVXL below uses the data element.
    ''' </summary>
    Private Sub GetTensionBarsMVX()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createTensionBarMVX(pos, Me._Element)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetTensionBarsMVXL()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createTensionBarMVXL(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    ''' <summary>
    ''' Shared by the DVL and DDL main types.
    ''' </summary>
    Private Sub GetTensionBarsDvlDdl()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2TensionBarFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createTensionBarDvlDdl(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetDSLsZVX()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2DSLFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createDSLsZVX(pos, Me._Element)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If

    End Sub

    Private Sub GetShearReinforcementZVX()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcementZVX(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If

    End Sub

    Private Sub GetDSLsZDX()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2DSLFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createDSLsZDX(pos, Me._Element)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub

    Private Sub GetShearReinforcementZDX()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcementZDX(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetShearReinforcementMVXL()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcementMVXL(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If
    End Sub
    Private Sub GetShearReinforcementDvlDdl()
        Dim pos = GetCurrentPosition()
        Dim newGraphicItem As HIT.Contract.IGraphicItem = Nothing
        Using elementFactory As New HIT2ShearReinforcementFactory(Me._conn, Me.m_serviceProvider)
            newGraphicItem = elementFactory.createShearReinforcementDvlDdl(pos, Me.m_dataElement)
        End Using
        If newGraphicItem IsNot Nothing Then
            Me._ItemList.Add(newGraphicItem)
        End If

    End Sub
    ''' <summary>
    ''' Looked up through the service provider on every call, so the current view's model is used; a
    ''' missing controller or model raises InvalidOperationException.
    ''' </summary>
    Private Function GetCurrentPosition() As HitPosition
        Dim viewController = Me.m_serviceProvider.GetService(Of IViewController)()
        If ReferenceEquals(viewController, Nothing) Then
            Throw New InvalidOperationException("ViewController kann nicht ermittelt werden.")
        End If
        Dim model = viewController.Model
        If ReferenceEquals(model, Nothing) Then
            Throw New InvalidOperationException("Das Model des ViewControllers ist null.")
        End If

        ' CType throws InvalidCastException if the model is not a HitPosition.
        Return CType(model, HitPosition)
    End Function
#End Region
End Class
