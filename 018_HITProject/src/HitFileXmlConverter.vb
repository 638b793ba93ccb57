' Converts a HIT input file into an XML document string that is exposed through OuterXml; values
' are read by section and key through GetFileValue. Load reads the format version and the position
' count from the first two lines. It then writes a header with the program version and the project
' data, followed by one HIT_CALCULATION element per numbered section, built by the nested
' XMLPosition. XMLPosition turns each section's values into parameter, geometry, bearing and load
' elements, converting lengths from cm or m into mm and mapping numeric codes onto enum names. The
' Version set by Load steers how GetFall reads old geometry keys, so it must be assigned before
' any position is built.
Imports HD = SellaVia
Imports SellaVia
Imports SellaVia.Data
Imports SellaVia.Common
Imports SellaVia.UserInfo
Imports FentaVan.Extensions
Imports SellaVia.Measurement
Imports HIT.Contract

Partial Public Class HitFileXmlConverter
    Implements HD.Data.IFileXMLConverter

    ''' <summary>
    ''' Holds the document built by the last Load call. Load empties it first, so if Load throws
    ''' partway the property stays empty rather than keeping an earlier result.
    ''' </summary>
    Public ReadOnly Property OuterXml As String Implements HD.Data.IFileXMLConverter.OuterXml
        Get
            Return _OuterXml
        End Get
    End Property

    ''' <summary>
    ''' Takes the trace switch from the application-wide services instance; the cast to
    ''' HITTraceSwitch throws if that service is registered as another type.
    ''' </summary>
    <System.Obsolete("Sollte nicht verwendet werden, da es auf die statische Instanz von ApplicationServices zugreift.")>
    Public Sub New()
        TSW = CType(CType(HIT.Services.ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(ITraceSwitch)), HITTraceSwitch)
    End Sub

    ''' <summary>
    ''' The trace switch comes from the given provider, which is checked with ThrowIfNull before
    ''' use. The concrete lookup in XMLPosition still goes through the application-wide services
    ''' instance, whichever constructor was used.
    ''' </summary>
    Public Sub New(ByVal serviceProvider As System.IServiceProvider)
        serviceProvider.ThrowIfNull("serviceProvider")
        TSW = CType(serviceProvider.GetService(Of ITraceSwitch)(), HITTraceSwitch)
    End Sub

    ''' <summary>
    ''' Builds the whole document in one pass and always returns True; problems surface as
    ''' exceptions instead, e.g. from StreamReader for a missing file or from CInt for a non-numeric
    ''' second line.
    ''' </summary>
    Public Function Load(ByVal fileName As String) As Boolean Implements HD.Data.IFileXMLConverter.Load
        _OuterXml = String.Empty
        _FileName = fileName
        Dim XML As String
        Dim Position As New XMLPosition(fileName)
        Dim AnzPos As Integer
        Dim Line As String
        Using sr As New System.IO.StreamReader(fileName)
            ' Version stays 1 unless the first line contains "V 2" or "V 3"; GetFall reads it
            ' again for every position.
            Version = 1
            Line = sr.ReadLine()
            If Line.IndexOf("V 2") >= 0 Then
                Version = 2
            ElseIf Line.IndexOf("V 3") >= 0 Then
                Version = 3
            End If
            ' VersionRel is everything after the first dot, parsed as an integer: a first line "V
            ' 3.4" gives Version 3 and VersionRel 4. Non-numeric text after the dot makes CInt
            ' throw.
            If Line.IndexOf(".") >= 0 Then
                VersionRel = CInt(Line.Substring(Line.IndexOf(".") + 1))
            Else
                VersionRel = 0
            End If
            Line = sr.ReadLine()
            ' The second line holds the number of positions. Only these two header lines are read
            ' directly; everything else is looked up by section through GetFileValue.
            AnzPos = CInt(Line)
            sr.Close()
        End Using
        ' The declaration and markup use single quotes because the final Replace turns every
        ' apostrophe into a double quote.
        XML = "<?xml version='1.0' encoding='ISO-8859-1'?><DOCUMENT >"
        XML = XML & "<HEADER>"
        XML = XML & HD.XML.ValueString("Version", System.Windows.Forms.Application.ProductVersion)
        XML = XML & ProjectGetXML()
        XML = XML & "</HEADER>"
        ' With zero positions the list element is still written, just empty. A negative count also
        ' reaches the loop below, which then runs zero times.
        If AnzPos = 0 Then
            XML = XML & "<CALCULATION_LIST></CALCULATION_LIST>"
        Else
            XML = XML & "<CALCULATION_LIST>"
            For i As Integer = 1 To AnzPos
                ' ToUpper applies to the format string before the number is inserted, so position
                ' 2 is read from section "BERECHNUNG_2"; sections are numbered from 1.
                XML = XML & Position.GetXML(String.Format("Berechnung_{0}".ToUpper(), i), Version, VersionRel)
            Next
            XML = XML & "</CALCULATION_LIST>"
        End If
        XML = XML & "</DOCUMENT>"
        ' The markup above is written with single quotes and turned into double quotes here.
        ' Apostrophes in the project values are escaped beforehand; any in other values read
        ' from the file are changed as well.
        _OuterXml = XML.Replace("'", Convert.ToChar(34).ToString())
        Return True
    End Function

    ''' <summary>
    ''' Emits the Project element from the "Projekt" section. It uses the short key set (Projekt,
    ''' Firma, Ersteller) if any of those is non-empty, and the numbered key set otherwise.
    ''' </summary>
    Private Function ProjectGetXML() As String
        Dim XML As String = "<Project>"
        If GetFileValue("Projekt", "Projekt", "", _FileName) <> "" Or GetFileValue("Projekt", "Ersteller", "", _FileName) <> "" Or GetFileValue("Projekt", "Firma", "", _FileName) <> "" Then
            ' In the short layout only BP_0, BP_2 and Adr_0 carry values. BP_1, Adr_1 and PrNr are
            ' written empty, so both layouts produce the same six elements.
            XML = XML & "<BP_0 value=""" & GetFileValue("Projekt", "Projekt", "", _FileName) & """ />"
            XML = XML & "<BP_1 value="""" />"
            XML = XML & "<BP_2 value=""" & GetFileValue("Projekt", "Firma", "", _FileName) & """ />"
            XML = XML & "<Adr_0 value=""" & GetFileValue("Projekt", "Ersteller", "", _FileName) & """ />"
            XML = XML & "<Adr_1 value="""" />"
            XML = XML & "<PrNr value="""" />"
        Else
            XML = XML & "<BP_0 value=""" & GetFileValue("Projekt", "Projekt_1", "", _FileName) & """ />"
            XML = XML & "<BP_1 value=""" & GetFileValue("Projekt", "Projekt_2", "", _FileName) & """ />"
            XML = XML & "<BP_2 value=""" & GetFileValue("Projekt", "Projekt_3", "", _FileName) & """ />"
            XML = XML & "<Adr_0 value=""" & GetFileValue("Projekt", "Ersteller_1", "", _FileName) & """ />"
            XML = XML & "<Adr_1 value=""" & GetFileValue("Projekt", "Ersteller_2", "", _FileName) & """ />"
            XML = XML & "<PrNr value=""" & GetFileValue("Projekt", "ProNr", "", _FileName) & """ />"
        End If
        XML = XML & "</Project>"
        ' Apostrophes in project values become &apos; here, so the quote swap at the end of Load
        ' cannot turn them into double quotes inside the attributes.
        Return XML.Replace("'", "&apos;")
    End Function

    Private Function PositionGetXML(ByVal posNr As Integer) As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds the XML for one numbered section of the input file. It keeps only the file name and
    ''' reads every value on demand through GetFileValue, each with its own default.
    ''' </summary>
    Private Class XMLPosition
        Private FileName As String
        Public Sub New(ByVal strFileName As String)
            FileName = strFileName
        End Sub
        ''' <summary>
        ''' Output order is fixed: texts and count, Parameter, Geometry, Bearing, Loads. Lengths
        ''' stored in cm or m are converted to mm and written with at most one decimal, e.g. a d0 of
        ''' 18 cm becomes "180".
        ''' </summary>
        Public Function GetXML(ByVal Abschnitt As String, ByVal DataVersion As Integer, ByVal DataRel As Integer) As String
            Dim XML As String = "<HIT_CALCULATION>"
            ' Text and Position are both taken from the Pos key, which defaults to "1".
            XML = XML & HD.XML.ValueString("Text", GetFileValue(Abschnitt, "Pos", "1", FileName))
            XML = XML & HD.XML.ValueString("Position", GetFileValue(Abschnitt, "Pos", "1", FileName))
            XML = XML & HD.XML.ValueString("Comment", GetFileValue(Abschnitt, "Bem", "", FileName))
            XML = XML & HD.XML.ValueString("Count", GetFileValue(Abschnitt, "AnzPlatten", "1", FileName))
            XML = XML & "<Parameter>"
            ' The design code chosen here also decides later whether the Nose, LoadTrain, snow and
            ' safety factor elements are written.
            Dim strDesignCode As String = GetDesignCode(Abschnitt)
            XML = XML & HD.XML.ValueString("DesignCode", strDesignCode)
            XML = XML & GetConcrete(Abschnitt, strDesignCode)
            ' Only an exact F90 value, after trimming, enables fire protection; anything else,
            ' including an empty value, maps to None.
            If GetFileValue(Abschnitt, "F", "", FileName).Trim() = "F90" Then
                XML = XML & HD.XML.ValueString("FireProtection", FireProtectionType.F90.ToString)
            Else
                XML = XML & HD.XML.ValueString("FireProtection", FireProtectionType.None.ToString)
            End If
            If GetFileValue(Abschnitt, "Platte", "1", FileName).Trim() = "2" Then
                XML = XML & HD.XML.ValueString("SlabType", SlabType.PrefabricatedSlab.ToString)
            Else
                XML = XML & HD.XML.ValueString("SlabType", SlabType.CastInSituSlab.ToString)
            End If
            ' Verschnitt must be an integer or CInt throws. Values outside 1 to 4 write no
            ' CuttingType element at all.
            Dim Verschnitt As Integer = CInt(GetFileValue(Abschnitt, "Verschnitt", "1", FileName))
            Select Case Verschnitt
                Case 1
                    XML = XML & HD.XML.ValueString("CuttingType", CuttingType.I_MeterElements.ToString)
                Case 2
                    XML = XML & HD.XML.ValueString("CuttingType", CuttingType.II_MeterElements_Module.ToString)
                Case 3
                    XML = XML & HD.XML.ValueString("CuttingType", CuttingType.III_Module_InfillBlocks.ToString)
                Case 4
                    XML = XML & HD.XML.ValueString("CuttingType", CuttingType.IV_PointSupport.ToString)
            End Select
            XML = XML & "</Parameter>"
            'Geometry details
            XML = XML & "<Geometry>"
            ' An unknown geometry key yields an empty case string. That string falls into the Case
            ' Else branch below and gets the same geometry elements as Case2.
            Dim strGeom As String = GetFall(Abschnitt)
            XML = XML & HD.XML.ValueString("GeometryCase", strGeom)
            ' d0 is the slab thickness in cm, default 18. It is also the default for h_HIT and the
            ' basis of the slab self weight default in the loads.
            Dim d0 As Double = GetFileValue(Of Double)(Abschnitt, "d0", "18", FileName)

            ' When h_HIT is missing, the HIT height equals the slab thickness, e.g. 18 cm written
            ' as 180.
            XML = XML & HD.XML.ValueString("hHIT", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "h_HIT", d0.ToString(), FileName), Linear.cm, Linear.mm).ToString("0.#"))
            XML = XML & HD.XML.ValueString("hSlab", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(d0, Linear.cm, Linear.mm).ToString("0.#"))
            XML = XML & HD.XML.ValueString("v", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "v_HIT", "0", FileName), Linear.cm, Linear.mm).ToString("0.#"))
            XML = XML & HD.XML.ValueString("nomC", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "SIA_nomc", "3", FileName), Linear.cm, Linear.mm).ToString("0.#"))
            Select Case strGeom
                Case "Case1_1"
                    ' For Case1_1 the l1 key is a count, not a length, so it is written as an
                    ' integer without unit conversion.
                    XML = XML & HD.XML.ValueString("Count", GetFileValue(Of Integer)(Abschnitt, "l1", "1", FileName).ToString("0"))
                Case "Case1_2"
                    ' For Case1_2, l1 is a width in metres, e.g. 1 m becomes B = 1000.
                    XML = XML & HD.XML.ValueString("B", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "l1", "1", FileName), Linear.m, Linear.mm).ToString("0.#"))
                Case Else
                    ' All other cases, an unknown one included, write both spans in metres and tx
                    ' and ty in cm; the tx and ty default of 10 cm is written as 100.
                    XML = XML & HD.XML.ValueString("B", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "lx", "0", FileName), Linear.m, Linear.mm).ToString("0.#"))
                    XML = XML & HD.XML.ValueString("L", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "ly", "0", FileName), Linear.m, Linear.mm).ToString("0.#"))
                    XML = XML & HD.XML.ValueString("tx", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "tx", "10", FileName), Linear.cm, Linear.mm).ToString("0.#"))
                    XML = XML & HD.XML.ValueString("ty", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "ty", "10", FileName), Linear.cm, Linear.mm).ToString("0.#"))
                    ' Cases 3, 5 and 6 add their own lengths from l1 (and l2 for Case5); Case2 and
                    ' Case4 add none.
                    Select Case strGeom
                        Case "Case3"
                            XML = XML & HD.XML.ValueString("Lk", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "l1", "0", FileName), Linear.m, Linear.mm).ToString("0.#"))
                        Case "Case5"
                            XML = XML & HD.XML.ValueString("Lkx", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "l1", "0", FileName), Linear.m, Linear.mm).ToString("0.#"))
                            XML = XML & HD.XML.ValueString("Lky", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "l2", "0", FileName), Linear.m, Linear.mm).ToString("0.#"))
                        Case "Case6"
                            XML = XML & HD.XML.ValueString("LSt", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "l1", "0", FileName), Linear.m, Linear.mm).ToString("0.#"))
                    End Select
            End Select
            ' Nose dimensions are written only for the SWE design code; the defaults of 0, 2 and 4
            ' cm become 0, 20 and 40.
            If strDesignCode = "SWE" Then
                XML = XML & "<Nose>"
                XML = XML & HD.XML.ValueString("nh", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Nose_nh", "0", FileName), Linear.cm, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("nt", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Nose_nt", "2", FileName), Linear.cm, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("nb", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Nose_nb", "4", FileName), Linear.cm, Linear.mm).ToString("0.#"))
                XML = XML & "</Nose>"
            End If
            XML = XML & "</Geometry>"
            'Bearing
            XML = XML & "<Bearing>"
            Dim DefLagerTyp As String
            ' Hinged is the default support for Case3 and Case6 and Fixed for the rest.
            ' GetSupporttype uses it to pick the fallback code when a bearing part has no GTyp
            ' entry.
            If strGeom = "Case3" Or strGeom = "Case6" Then DefLagerTyp = SupportType.Hinged.ToString Else DefLagerTyp = SupportType.Fixed.ToString
            Select Case strGeom
                Case "Case4"
                    ' Point supports are stored as integers; only the value 1 counts as True, and
                    ' any other value gives False.
                    XML = XML & HD.XML.ValueString("CornerPointSupport", (GetFileValue(Of Integer)(Abschnitt, "ELager_ECK", "0", FileName) = 1).ToString())
                Case "Case5"
                    XML = XML & HD.XML.ValueString("CornerPointSupport", (GetFileValue(Of Integer)(Abschnitt, "ELager_ECK", "0", FileName) = 1).ToString())
                    XML = XML & HD.XML.ValueString("LeftPointSupport", (GetFileValue(Of Integer)(Abschnitt, "ELager_Left", "0", FileName) = 1).ToString())
                    XML = XML & HD.XML.ValueString("RightPointSupport", (GetFileValue(Of Integer)(Abschnitt, "ELager_Right", "0", FileName) = 1).ToString())
                Case "Case6"
                    ' Case6 defaults its point support to 1, so a missing key gives True.
                    XML = XML & HD.XML.ValueString("PointSupport", (GetFileValue(Of Integer)(Abschnitt, "F6PointSupport", "1", FileName) = 1).ToString())
            End Select

            ' LineBearing 0 writes one bearing over the whole edge, and 1 writes separate parts
            ' per direction. Any other value writes neither, leaving only the point support flags
            ' above.
            Select Case GetFileValue(Of Integer)(Abschnitt, "LineBearing", "0", FileName)
                Case 0
                    XML = XML & HD.XML.ValueString("Piece", BearingPieceType.OnePiece.ToString)
                    ' The one-piece support defaults to 2, which is Fixed. Only 1 gives Hinged;
                    ' unlike GetSupporttype, no value produces Unsupported here.
                    Dim gtyp As Integer = GetFileValue(Of Integer)(Abschnitt, "GTyp_0", "2", FileName)
                    If gtyp = 1 Then
                        XML = XML & HD.XML.ValueString("OnePieceSupport", SupportType.Hinged.ToString)
                    Else
                        XML = XML & HD.XML.ValueString("OnePieceSupport", SupportType.Fixed.ToString)
                    End If
                Case 1
                    XML = XML & HD.XML.ValueString("Piece", BearingPieceType.Multipiece.ToString)
                    XML = XML & "<BearingParallelToX>"
                    ' Each part passes alternating names and values: start x0 and length l,
                    ' converted from metres to mm, plus its support type. B_1/B_2 with GTyp_1 and
                    ' B_3/B_4 with GTyp_2 form the two parts along x.
                    XML = XML & HD.XML.ValueString("BearingPart", New String() {"x0", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "B_1", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "B_2", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "Support", GetSupporttype(Abschnitt, "GTyp_1", DefLagerTyp)})
                    XML = XML & HD.XML.ValueString("BearingPart", New String() {"x0", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "B_3", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "B_4", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "Support", GetSupporttype(Abschnitt, "GTyp_2", DefLagerTyp)})
                    ' Case5 has a third part in each direction, read from B_5/B_6 with GTyp_5 here
                    ' and from L_5/L_6 with GTyp_6 below.
                    If strGeom = "Case5" Then
                        XML = XML & HD.XML.ValueString("BearingPart", New String() {"x0", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "B_5", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                          "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "B_6", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                          "Support", GetSupporttype(Abschnitt, "GTyp_5", DefLagerTyp)})
                    End If
                    XML = XML & "</BearingParallelToX>"
                    XML = XML & "<BearingParallelToY>"
                    ' The y parts use the L_ keys with GTyp_3 and GTyp_4, so the GTyp numbers do
                    ' not follow the order in which the parts are written.
                    XML = XML & HD.XML.ValueString("BearingPart", New String() {"x0", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "L_1", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "L_2", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "Support", GetSupporttype(Abschnitt, "GTyp_3", DefLagerTyp)})
                    XML = XML & HD.XML.ValueString("BearingPart", New String() {"x0", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "L_3", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "L_4", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                      "Support", GetSupporttype(Abschnitt, "GTyp_4", DefLagerTyp)})
                    If strGeom = "Case5" Then
                        XML = XML & HD.XML.ValueString("BearingPart", New String() {"x0", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "L_5", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                          "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "L_6", "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                                          "Support", GetSupporttype(Abschnitt, "GTyp_6", DefLagerTyp)})
                    End If
                    XML = XML & "</BearingParallelToY>"
            End Select
            ' Spring constants are written for every case except the two Case1 variants.
            If strGeom <> "Case1_1" AndAlso strGeom <> "Case1_2" Then
                XML = XML & "<SpringConstant>"
                ' DefaultValues is True only when LagerElast is 0; the key's default of 1
                ' therefore yields False.
                XML = XML & HD.XML.ValueString("DefaultValues", (GetFileValue(Of Integer)(Abschnitt, "LagerElast", "1", FileName) = 0).ToString())
                ' Spring stiffnesses are not unit-converted and keep up to four decimals; their
                ' defaults are 250000 and 10000.
                XML = XML & HD.XML.ValueString("Cvz", GetFileValue(Of Double)(Abschnitt, "Cvz", "250000", FileName).ToString("0.####"))
                XML = XML & HD.XML.ValueString("Cm", GetFileValue(Of Double)(Abschnitt, "Cm", "10000", FileName).ToString("0.####"))
                XML = XML & "<Calculation>"
                XML = XML & "<Top>"
                ' Top, Slab and Bottom each read l, b and d in metres (default 3 m, written as
                ' 3000) and E without conversion. The suffix 0, 1 or 2 picks the layer.
                XML = XML & HD.XML.ValueString("l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_h_0", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("b", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_b_0", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("d", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_d_0", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("E", GetFileValue(Of Double)(Abschnitt, "C_E_0", "3000", FileName).ToString("0.#"))
                ' Constraint is True for any non-zero C_Esp value.
                XML = XML & HD.XML.ValueString("Constraint", (GetFileValue(Of Integer)(Abschnitt, "C_Esp_0", "0", FileName) <> 0).ToString())
                XML = XML & "</Top>"
                XML = XML & "<Slab>"
                XML = XML & HD.XML.ValueString("l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_h_1", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("b", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_b_1", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("d", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_d_1", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                ' The slab layer's modulus defaults to 30000, ten times the 3000 used for the top
                ' and bottom layers.
                XML = XML & HD.XML.ValueString("E", GetFileValue(Of Double)(Abschnitt, "C_E_1", "30000", FileName).ToString("0.#"))
                XML = XML & HD.XML.ValueString("Constraint", (GetFileValue(Of Integer)(Abschnitt, "C_Esp_1", "0", FileName) <> 0).ToString())
                XML = XML & "</Slab>"
                XML = XML & "<Bottom>"
                XML = XML & HD.XML.ValueString("l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_h_2", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("b", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_b_2", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("d", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "C_d_2", "3", FileName), Linear.m, Linear.mm).ToString("0.#"))
                XML = XML & HD.XML.ValueString("E", GetFileValue(Of Double)(Abschnitt, "C_E_2", "3000", FileName).ToString("0.#"))
                XML = XML & HD.XML.ValueString("Constraint", (GetFileValue(Of Integer)(Abschnitt, "C_Esp_2", "0", FileName) <> 0).ToString())
                XML = XML & "</Bottom>"
                XML = XML & "</Calculation>"
                XML = XML & "</SpringConstant>"
            End If
            XML = XML & "</Bearing>"
            'Loads
            XML = XML & "<Loads>"
            ' The Case1 variants carry only the given forces q and m; all other loads and the
            ' safety factors are skipped for them.
            If strGeom = "Case1_1" OrElse strGeom = "Case1_2" Then
                XML = XML & HD.XML.ValueString("q", GetFileValue(Of Double)(Abschnitt, "vorh_q", "0", FileName).ToString("0.#####"))
                XML = XML & HD.XML.ValueString("m", GetFileValue(Of Double)(Abschnitt, "vorh_m", "0", FileName).ToString("0.#####"))
            Else
                ' gSlab pairs an auto flag (default True) with a value whose default comes from
                ' the thickness as d0 * 0.25, e.g. 18 gives 4.5.
                XML = XML & HD.XML.ValueString("gSlab", New String() {"auto", (GetFileValue(Of Boolean)(Abschnitt, "gPL_Cal", True.ToString, FileName)).ToString(), "value", GetFileValue(Of Double)(Abschnitt, "gPL", (d0 * 0.25).ToString(), FileName).ToString("0.#####")})
                XML = XML & HD.XML.ValueString("p", GetFileValue(Of Double)(Abschnitt, "A", "5", FileName).ToString("0.#####"))
                XML = XML & HD.XML.ValueString("gBal", GetFileValue(Of Double)(Abschnitt, "gGel", "0", FileName).ToString("0.#####"))
                XML = XML & HD.XML.ValueString("mR", GetFileValue(Of Double)(Abschnitt, "mR", "0", FileName).ToString("0.#####"))
                XML = XML & HD.XML.ValueString("gCover", GetFileValue(Of Double)(Abschnitt, "gB", "0", FileName).ToString("0.#####"))
                If strGeom = "Case2" Or strGeom = "Case3" Then
                    ' Written only for Case2 and Case3. It is True when Lastverlauf is 1, which is
                    ' also the key's default.
                    XML = XML & HD.XML.ValueString("gBalSurrounding", (GetFileValue(Of Integer)(Abschnitt, "Lastverlauf", "1", FileName) = 1).ToString())
                End If
                ' Load train values are written for SWE and NL. a and l are converted from metres
                ' (defaults 0.1 and 1 give 100 and 1000), and q is left unconverted; snow s0 is
                ' added only for SWE.
                If strDesignCode = "SWE" OrElse strDesignCode = "NL" Then
                    XML = XML & HD.XML.ValueString("LoadTrain", New String() {"a", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Lastzug_Abst", "0.1", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                             "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Lastzug_l", "1", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                                             "q", GetFileValue(Of Double)(Abschnitt, "Lastzug_q", "5", FileName).ToString("0.#####")})
                    If strDesignCode = "SWE" Then XML = XML & HD.XML.ValueString("s0", GetFileValue(Of Double)(Abschnitt, "Snow", "2", FileName).ToString("0.#####"))
                End If

                XML = XML & "<ExtraLineLoadList>"
                ' Linienlasten gives the number of extra line loads; its default of 0 leaves the
                ' list empty. Load i reads the keys with suffix i, starting at 1, e.g.
                ' Linienlast_x_1 for the first.
                For i As Integer = 1 To GetFileValue(Of Integer)(Abschnitt, "Linienlasten", "0", FileName)

                    ' Direction is copied as text with default "x". Positions and length are
                    ' converted from metres to mm, and the load value p is left unconverted.
                    XML = XML & HD.XML.ValueString("ExtraLineLoad", New String() {"Direction", GetFileValue(Abschnitt, "Linienlast_R_" & i.ToString(), "x", FileName),
                                                   "x", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Linienlast_x_" & i.ToString(), "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                   "y", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Linienlast_y_" & i.ToString(), "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                   "l", MeasurementBase(Of Linear, MeasurementUnit(Of Linear)).Convert(GetFileValue(Of Double)(Abschnitt, "Linienlast_l_" & i.ToString(), "0", FileName), Linear.m, Linear.mm).ToString("0.#"),
                                                   "p", GetFileValue(Of Double)(Abschnitt, "Linienlast_q_" & i.ToString(), "0", FileName).ToString("0.#####")})
                Next
                XML = XML & "</ExtraLineLoadList>"
                ' Appends the safety factor element, or nothing for design codes that do not
                ' define one.
                XML = XML & GetPartialSafetyFactor(Abschnitt, strDesignCode, strGeom)
            End If
            XML = XML & "</Loads>"
            XML = XML & "</HIT_CALCULATION>"
            Return XML
        End Function

        ''' <summary>
        ''' Maps the integer Norm key (default 1) onto the design code string used throughout the
        ''' position; CInt throws on a non-numeric value.
        ''' </summary>
        Private Function GetDesignCode(ByVal Abschnitt As String) As String
            Select Case CInt(GetFileValue(Abschnitt, "Norm", "1", FileName))
                Case 1 'DIN
                    Return "DIN"
                Case 2 'Holland
                    Return "NL"
                Case 3 'Polland
                    Return "PL"
                Case 4 'Tschechien
                    Return "CZ"
                Case 5 'Östereich alt
                    Return "ÖNorm97"
                Case 6 'Östereich neu
                    Return "ÖNorm01"
                Case 7 'Schweiz
                    Return "SIA 162"
                Case 8
                    Return "SIA 262"
                Case 9
                    Return "BS"
                Case 10
                    Return "DIN 1045-1"
                Case 11
                    Return "SWE"
                Case 12
                    Return "BEL"
                Case 13
                    Return "DIN 1045-1 (2006)"
                ' An unknown number is traced and yields an empty code; GetPartialSafetyFactor
                ' then writes only DefaultValues True for it.
                Case Else
                    Trace.WriteLineIf(TSW.TraceError, "XMLPosition.GetDesignCode - DesignCode nicht gefunden!", "Error")
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' Looks up the file's concrete name in the concrete list of the newer version of the
        ''' design code and writes its name and EModul as attributes.
        ''' </summary>
        Private Function GetConcrete(ByVal Abschnitt As String, ByVal designCode As String) As String
            ' The cast to HITDesignCode throws if the registered design code service has another
            ' type.
            Dim codeService = CType(CType(HIT.Services.ApplicationServices.GetInstance(), IApplicationServices).GetService(GetType(IDesignCodeService)), HITDesignCode)
            Dim lstcodes = codeService.AvailableCodes
            ' The old code's concretes are those of the code the position is upgraded to.
            designCode = codeService.GetNewerCodeID(designCode)
            Dim lstconcrete As System.Collections.Generic.List(Of Concrete) = Nothing
            For i As Integer = 0 To lstcodes.Count - 1
                ' The first code whose ID equals the upgraded design code is used.
                If lstcodes(i).ID = designCode Then
                    lstconcrete = CType(lstcodes(i), DesignCode).Concrete
                    Exit For
                End If
            Next
            ' Spaces are removed before comparing, so "C 30" in the file matches a concrete named
            ' "C30".
            Dim strConcrete As String = GetFileValue(Abschnitt, "Concrete", "", FileName).Trim.Replace(" ", "")
            If lstconcrete IsNot Nothing Then
                For i As Integer = 0 To lstconcrete.Count - 1
                    If lstconcrete(i).Name = strConcrete Then
                        Return String.Format("<Concrete value=""{0}"" EModul=""{1}""/>",
                                             lstconcrete(i).Name, lstconcrete(i).EModul.ToString())
                    End If
                Next
            End If
            ' When no name matches, the error is traced and the code's first concrete is written
            ' instead, so a Concrete element is always produced.
            Trace.WriteLineIf(TSW.TraceError, "XMLPosition.GetConcrete - Beton nicht gefunden!", "Error")
            If (lstconcrete IsNot Nothing) AndAlso (lstconcrete.Count > 0) Then
                Return String.Format("<Concrete value=""{0}"" EModul=""{1}""/>",
                                            lstconcrete(0).Name, lstconcrete(0).EModul.ToString())
            End If
            ' Without a matching design code, or with an empty concrete list, both attributes are
            ' written empty.
            Return String.Format("<Concrete value=""{0}"" EModul=""{1}""/>",
                                        "", "")
        End Function

        ''' <summary>
        ''' Translates the Fall key into a GeometryCase string. Files of version 1 and 2 use an
        ''' older numbering, which is first shifted to the current one.
        ''' </summary>
        Private Function GetFall(ByVal Abschnitt As String) As String
            ' The default Fall11 is applied before the remapping. A version 1 or 2 file without
            ' the key therefore ends up as Fall12 and Case1_2, while a version 3 file gets
            ' Case1_1.
            Dim strGeoext As String = GetFileValue(Abschnitt, "Fall", "Fall11", FileName)

            If Version = 1 Or Version = 2 Then
                ' Select Case tests the value only once, so each old key moves exactly one step:
                ' old Fall1 becomes Fall11 and stays Case1_1 rather than moving on to Fall12.
                Select Case strGeoext
                    Case "Fall1" : strGeoext = "Fall11"
                    Case "Fall11" : strGeoext = "Fall12"
                    Case "Fall12" : strGeoext = "Fall13"
                    ' Old Fall22 and Fall23 both become Case3, and old Fall26 and Fall27 both
                    ' become Case6.
                    Case "Fall22" : strGeoext = "Fall31"
                    Case "Fall23" : strGeoext = "Fall31"
                    Case "Fall24" : strGeoext = "Fall41"
                    Case "Fall25" : strGeoext = "Fall51"
                    Case "Fall26" : strGeoext = "Fall61"
                    Case "Fall27" : strGeoext = "Fall61"
                End Select

            End If

            Select Case strGeoext
                Case "Fall11" : Return "Case1_1"
                Case "Fall12", "Fall13" : Return "Case1_2"
                Case "Fall21" : Return "Case2"
                Case "Fall31" : Return "Case3"
                Case "Fall41" : Return "Case4"
                Case "Fall51" : Return "Case5"
                Case "Fall61" : Return "Case6"
                ' Unknown keys are traced and return an empty string, which the caller treats like
                ' Case2 for the geometry elements.
                Case Else
                    Trace.WriteLineIf(TSW.TraceError, "XMLPosition.GetFall - GeoCase nicht gefunden!", "Error")
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Builds PartialSafetyFactor from the TSF key, a list of numbers separated by "|". The
        ''' design code decides how many numbers are expected and which element each one becomes.
        ''' </summary>
        Private Function GetPartialSafetyFactor(ByVal Abschnitt As String, ByVal designCode As String, ByVal geoCase As String) As String
            ' DIN, ÖNorm97 and BS write no element, and neither do the Case1 variants under any
            ' code.
            Select Case designCode
                Case "DIN", "ÖNorm97", "BS"
                    Return String.Empty
                Case Else
                    Select Case geoCase
                        Case "Case1_1", "Case1_2"
                            Return String.Empty
                    End Select
            End Select
            Dim strXML As String = "<PartialSafetyFactor>"
            ' An empty or missing TSF splits into a single empty entry with upper bound 0. That
            ' never matches an expected count, so it yields DefaultValues True.
            Dim DSF As String() = GetFileValue(Abschnitt, "TSF", "", FileName).Split("|"c)
            Select Case designCode
                Case "DIN 1045-1", "ÖNorm01", "SIA 162", "SIA 262", "DIN 1045-1 (2006)"
                    ' Exactly two values are required; e.g. "1,35|1,5" has upper bound 1 and is
                    ' used, with commas turned into dots before CDbl. Any other count writes only
                    ' DefaultValues True.
                    If DSF.GetUpperBound(0) <> 1 Then
                        strXML = strXML & HD.XML.ValueString("DefaultValues", True.ToString)
                    Else
                        strXML = strXML & HD.XML.ValueString("DefaultValues", False.ToString)
                        strXML = strXML & HD.XML.ValueString("g", CDbl(DSF(0).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("p", CDbl(DSF(1).Replace(","c, "."c)).ToString("0.####"))
                    End If
                Case "NL"
                    ' NL needs four values, written in file order as g, p, gg and mf.
                    If DSF.GetUpperBound(0) <> 3 Then
                        strXML = strXML & HD.XML.ValueString("DefaultValues", True.ToString)
                    Else
                        strXML = strXML & HD.XML.ValueString("DefaultValues", False.ToString)
                        strXML = strXML & HD.XML.ValueString("g", CDbl(DSF(0).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("p", CDbl(DSF(1).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("gg", CDbl(DSF(2).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("mf", CDbl(DSF(3).Replace(","c, "."c)).ToString("0.####"))
                    End If
                Case "SWE"
                    ' SWE also needs four values, but the fourth is written first as mueSnow and
                    ' the third after it as SaftyClass.
                    If DSF.GetUpperBound(0) <> 3 Then
                        strXML = strXML & HD.XML.ValueString("DefaultValues", True.ToString)
                    Else
                        strXML = strXML & HD.XML.ValueString("DefaultValues", False.ToString)
                        strXML = strXML & HD.XML.ValueString("g", CDbl(DSF(0).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("p", CDbl(DSF(1).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("mueSnow", CDbl(DSF(3).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("SaftyClass", CDbl(DSF(2).Replace(","c, "."c)).ToString("0.####"))
                    End If
                Case "CZ", "PL"
                    ' CZ and PL need six values, written in file order as gSlab, Cover,
                    ' Balustrade, pSlab, mR and ExLineLoads.
                    If DSF.GetUpperBound(0) <> 5 Then
                        strXML = strXML & HD.XML.ValueString("DefaultValues", True.ToString)
                    Else
                        strXML = strXML & HD.XML.ValueString("DefaultValues", False.ToString)
                        strXML = strXML & HD.XML.ValueString("gSlab", CDbl(DSF(0).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("Cover", CDbl(DSF(1).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("Balustrade", CDbl(DSF(2).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("pSlab", CDbl(DSF(3).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("mR", CDbl(DSF(4).Replace(","c, "."c)).ToString("0.####"))
                        strXML = strXML & HD.XML.ValueString("ExLineLoads", CDbl(DSF(5).Replace(","c, "."c)).ToString("0.####"))
                    End If
                ' Any other code, such as BEL or an empty one, gets only DefaultValues True.
                Case Else
                    strXML = strXML & HD.XML.ValueString("DefaultValues", True.ToString)
            End Select
            strXML = strXML & "</PartialSafetyFactor>"
            Return strXML
        End Function

        ''' <summary>
        ''' Reads the support code of one bearing part. A missing key falls back to 1 when the
        ''' default support is Hinged and to 2 otherwise, so the fallback maps back to the same
        ''' type.
        ''' </summary>
        Private Function GetSupporttype(ByVal Abschnitt As String, ByVal GTyp As String, ByVal DefLagerTyp As String) As String
            Dim DefGTyp As String
            If DefLagerTyp = SupportType.Hinged.ToString Then DefGTyp = "1" Else DefGTyp = "2"
            Select Case GetFileValue(Of Integer)(Abschnitt, GTyp, DefGTyp, FileName)
                Case 1 'LagerTyp schanier
                    Return SupportType.Hinged.ToString
                Case 2 'LagerTyp Feste Lagerung
                    Return SupportType.Fixed.ToString
                ' Any code other than 1 or 2, e.g. 0, marks the part as unsupported.
                Case Else 'LagerTyp nicht gelagert
                    Return SupportType.Unsupported.ToString
            End Select
        End Function

    End Class


End Class
