' Prints a tender specification: a title line with the entry assembly's description, then a table
' of parts-list positions. Each position shows its tender text lines, a quantity in the form
' balconies*count, and blank lines for the unit and total prices. The list is fetched from the
' service container at construction, and if no manager is registered the field stays Nothing.
' Positions are grouped by their Position value. After a page break the column header is repeated,
' followed by the current group name marked as a continuation.
Imports System.Drawing

Public Class PagePrintingTenderSpecification
    Inherits PagePrintingBase

    Private _locTenderSpecListy As Contract.ITenderSpecificationListy

    Sub New(printer As SellaVia.Print_PHYSICAL, pageFrame As SellaVia.PageFrame, serviceContainer As IServiceProvider)
        MyBase.New(printer, pageFrame, serviceContainer)

        Dim tsManager As Contract.ITenderSpecificationManager = FentaVan.Extensions.ServiceContainerExtensions.GetService(Of Contract.ITenderSpecificationManager)(serviceContainer)
        If tsManager IsNot Nothing Then _locTenderSpecListy = tsManager.TenderSpecificationListy
    End Sub

    Public Overrides Sub ToDraw(g As Drawing.Graphics, Page As Integer)
        _PageFrame.OutTextRowf(g, $"</bold/{"Dalnono - Iso - Element Typ HIT - "} {My.Resources.TenderSpecification.String1}/>")
        ' Reads the first AssemblyDescriptionAttribute of the entry assembly and inserts its text
        ' into the program version line.
        Dim locDescription = CType(Reflection.Assembly.GetEntryAssembly.GetCustomAttributes(GetType(Reflection.AssemblyDescriptionAttribute), False)(0), Reflection.AssemblyDescriptionAttribute).Description
        _PageFrame.OutTextRow(g, String.Format(My.Resources.PagePrintingResultsRes.ProgramVersion, locDescription))
        _PageFrame.OutTextRow(False)
        DrawTenderSpecificationListOfPositions(g, Page)
    End Sub

    Private Sub DrawTenderSpecificationListOfPositions(g As Drawing.Graphics, Page As Integer)
        With _PageFrame

            ' Tab stops are placed on a 158-unit grid, working leftward from the right edge and
            ' allowing 1.8 units per label character. For example, a 10-character overall-price
            ' label gives 158 - 18 + 1 = 141, and a 15-character single-price label then gives 141
            ' - 27 = 114.
            Dim tabOverallPrice = CType(158 - My.Resources.TenderSpecification.Overall_Price.Length * 1.8, Int32) + 1
            Dim tabSinglePrice = CType(tabOverallPrice - My.Resources.TenderSpecification.Single_Price_Piece.Length * 1.8, Int32)
            Dim tabQuantityUnit = CType(tabSinglePrice - My.Resources.TenderSpecification.Quantity_Unit.Length * 1.8, Int32)

            Dim locTenderSpecTextTabs As Single() = New Single() {15, tabQuantityUnit, tabSinglePrice, tabOverallPrice}

            ' Converts the 158-unit grid into page units, so the four stops scale with the
            ' printable width.
            Dim locCurrentTab As Single = .ClientBound.Width / 158

            For j = 0 To locTenderSpecTextTabs.Length - 1
                locTenderSpecTextTabs(j) *= locCurrentTab
            Next

            ' Holds the current group's Position value. It starts empty, so the first header
            ' prints no continuation line.
            Dim tempString = String.Empty
            DrawPositionsTableHeader(tempString, g, locTenderSpecTextTabs)

            For iPos = 0 To _locTenderSpecListy.PartsListSinglePositionsList.Count - 1

                If iPos > 0 Then .OutTextRow(False)

                Dim currentTsPosition As Contract.IPartsListSinglePositions = _locTenderSpecListy.PartsListSinglePositionsList(iPos)

                ' On a group change with more than 5 rows left, the group name is printed, or the
                ' full header if the row is at the top of a page. Otherwise a new page begins, and
                ' its header shows the group name followed by "(Fortsetzung)".
                If tempString <> currentTsPosition.Position Then
                    If .RowDistanceToPageEnd > 5 Then
                        tempString = currentTsPosition.Position
                        If .RowOfPage = 1 Then
                            DrawPositionsTableHeader(tempString, g, locTenderSpecTextTabs)
                        Else
                            .OutTextRowf(g, $"</bold/{tempString}/>")
                        End If
                    Else
                        tempString = currentTsPosition.Position
                        .NewPage()
                        DrawPositionsTableHeader(tempString, g, locTenderSpecTextTabs)
                    End If
                End If
                'Falls es mehrere ist.
                Dim locStringList As List(Of String) = _locTenderSpecListy.SpecificationList(iPos).TenderTextList
                For iJ As Int32 = 0 To locStringList.Count - 1
                    If .RowOfPage = 1 Then DrawPositionsTableHeader(tempString, g, locTenderSpecTextTabs)
                    'Kontrolle ob IST Pos = Vorherige Ist Pos => Wenn Ja, wird kein Kopf gedruckt. 
                    If iJ < locStringList.Count - 1 Then
                        .OutTextRowf(g, $"</TAB[{locTenderSpecTextTabs(0):0}]/>{locStringList(iJ)}")
                    Else
                        .OutTextRowf(g, $"</TAB[{locTenderSpecTextTabs(0):0}]/>{locStringList(iJ)}", False)
                    End If
                Next
                ' Gives, for example, "3*4" for 3 balconies and 4 pieces. It is printed 5 units to
                ' the right of the quantity tab.
                Dim tempQUlength = $"{currentTsPosition.NumberOfBalconies}*{currentTsPosition.NumberOfPosition}"
                .OutTextRowf(g, $"</TAB[{locTenderSpecTextTabs(1) + 5:0}]/>{tempQUlength}", False)
                .OutTextRowf(g, $"</TAB[{locTenderSpecTextTabs(2):0}]/>{"____________"}", False)
                .OutTextRowf(g, $"</TAB[{locTenderSpecTextTabs(3):0}]/>{"____________"}")
            Next
        End With
    End Sub
    Private Sub DrawPositionsTableHeader(TempString As String, g As Graphics, Tabs As Single())
        With _PageFrame
            .OutTextRowf(g, $"</bold/{My.Resources.TenderSpecification.String2}/>", False)
            .OutTextRowf(g, $"</TAB[{Tabs(0):0}]/></bold/{My.Resources.TenderSpecification.Specification}/>", False)
            .OutTextRowf(g, $"</TAB[{Tabs(1):0}]/></bold/{My.Resources.TenderSpecification.Quantity_Unit}/>", False)
            .OutTextRowf(g, $"</TAB[{Tabs(2):0}]/></bold/{My.Resources.TenderSpecification.Single_Price_Piece}/>", False)
            .OutTextRowf(g, $"</TAB[{Tabs(3):0}]/></bold/{My.Resources.TenderSpecification.Overall_Price}/>")
            ' The gray rule is drawn only when the current row falls on the page being drawn. Row
            ' is stepped back by one so the line sits at the header row's Y, then restored.
            If .Page = .PageOfRow(.Row) Then
                Dim xStart = .ClientBound.Left
                .Row -= 1
                Using locPen As New Pen(Color.Gray, 0.2F)
                    g.DrawLine(locPen, xStart, .Current.Y, xStart + .ClientBound.Width, .Current.Y)
                End Using
                .Row += 1
            End If
            .OutTextRow(False)

            ' A non-empty group name is repeated under the header with a continuation mark, so a
            ' group split across pages is still labelled.
            If TempString <> String.Empty Then
                .OutTextRowf(g, $"</bold/{TempString}(Fortsetzung)/>")
                .OutTextRow(False)
            End If
        End With
    End Sub
End Class
