' Prints a parts list through the shared page frame: first a titled table of single positions,
' then a total-balconies line and a table of summed positions. The constructor takes the parts
' list from the parts-list manager in the service provider, and both tables read only that stored
' list. Each table scales its tab stops from a 158-unit design width to the frame's client width.
' Rows are written cell by cell with the frame's text-row calls, and the header is repeated
' whenever a row starts a new page.
Imports System.Drawing
Imports FentaVan.Extensions

Public Class PagePrintingPartList
    Inherits PagePrintingBase
    ''' <summary>
    ''' Set once in the constructor, so it keeps the list reference the manager held at construction
    ''' time.
    ''' </summary>
    Private PartsListy As Contract.IPartsListy
    Sub New(printer As SellaVia.Print_PHYSICAL, pageFrame As SellaVia.PageFrame,serviceContainer As IServiceProvider)
        MyBase.New(printer, pageFrame,serviceContainer)

        Dim partsListManager = serviceContainer.GetService(Of Contract.IPartsListManager)()
        Me.PartsListy = partsListManager.PartsListy
    End Sub

    ''' <summary>
    ''' The positions table is drawn first, and the sum section then continues on the same frame
    ''' from wherever the positions ended.
    ''' </summary>
    Public Overrides Sub ToDraw(g As Graphics, Page As Integer)
        DrawPartsListOfPositions(g, Page)
        DrawPartsListOfSum(g, Page)
    End Sub
    Private Sub DrawPartsListOfPositions(g As Graphics, Page As Integer)
        With Me._PageFrame
            Dim Tabs() As Single = New Single() {30, 80, 110, 140, 170}  'Точки табулации
            ' With a client width of 190, k is about 1.2025, so the stops 30, 80, 110 become about
            ' 36.1, 96.2, 132.3; the ":0" format then writes them as 36, 96 and 132.
            Dim k As Single = .ClientBound.Width / 158

            For i As Integer = 0 To Tabs.Length - 1  'Корретируем все табуляции исходя из ширины печатной области. Т.к. дизайн был создан для ширины 158
                Tabs(i) *= k
            Next

            ' A title row, then an empty row, then the header, which prints once before the loop.
            .OutTextRowf(g, $"</UNL/{My.Resources.PagePrintingPartListRes.PartsList}/>")
            .OutTextRow(False)
            DrawPositionsTableHeader(g, Tabs)

            For i = 0 To Me.PartsListy.PartsListSinglePositionsList.Count - 1

                ' RowOfPage equal to 1 means the next item would be the first row of a page, so
                ' the header goes on top of it.
                If .RowOfPage = 1 Then  'если новая страница, то в начале выводим шапку таблицы
                    DrawPositionsTableHeader(g, Tabs)
                End If

                Dim listSingleP = Me.PartsListy.PartsListSinglePositionsList(i)
                ' Every cell except the last passes False, and the last cell of each row is
                ' written without it.
                .OutTextRow(g, listSingleP.Position, False)                             'позиция
                .OutTextRowf(g, $"</TAB[{Tabs(0):0}]/>{listSingleP.Description}", False)  'текст
                .OutTextRowf(g, $"</TAB[{Tabs(1):0}]/>{listSingleP.StockNo}", False)     'лагерный номер
                ' The extra 5 shifts the quantity figures right of where their header text starts.
                .OutTextRowf(g, $"</TAB[{Tabs(2) + 5:0}]/>{listSingleP.NumberOfBalconies}", False)        'количество деталей
                .OutTextRowf(g, $"</TAB[{Tabs(3) + 5:0}]/>{listSingleP.NumberOfPosition}")                 'общее количество деталей
            Next

        End With

    End Sub

    Private Sub DrawPositionsTableHeader(g As Graphics, Tabs() As Single)
        With Me._PageFrame
            ' The header takes two rows, and the second row places Balconies and Position under
            ' the last two column headings.
            .OutTextRow(g, My.Resources.PagePrintingPartListRes.Pos, False)
            .OutTextRowf(g, $"</TAB[{Tabs(0):0}]/>{My.Resources.PagePrintingPartListRes.Description}", False)   'текст
            .OutTextRowf(g, $"</TAB[{Tabs(1):0}]/>{My.Resources.PagePrintingPartListRes.StockNo}", False)     'лагерный номер
            .OutTextRowf(g, $"</TAB[{Tabs(2):0}]/>{My.Resources.PagePrintingPartListRes.NumberOf}", False)   '"КОЛИЧЕСТВО"
            .OutTextRowf(g, $"</TAB[{Tabs(3):0}]/>{My.Resources.PagePrintingPartListRes.NumberPer}")
            .OutTextRowf(g, $"</TAB[{Tabs(2):0}]/>{My.Resources.PagePrintingPartListRes.Balconies}", False)
            .OutTextRowf(g, $"</TAB[{Tabs(3):0}]/>{My.Resources.PagePrintingPartListRes.Position}")        '"НА ПОЗИЦИЮ"

            ' The separator is drawn only when the header's row falls on the page being drawn. Row
            ' is stepped back one so Current.Y gives the previous row's position, then restored,
            ' and the gray 0.1-wide line spans the whole client width.
            If .Page = .PageOfRow(.Row) Then
                Dim y As Single = .ClientBound.Left
                .Row -= 1
                Using linePen As New Pen(Color.Gray, 0.1)
                    g.DrawLine(linePen, y, .Current.Y, y + .ClientBound.Width, .Current.Y)
                End Using
                .Row += 1
            End If

        End With

    End Sub

    Private Sub DrawPartsListOfSum(g As Graphics, Page As Integer)

        With Me._PageFrame
            ' The sum table has three columns, starting at the left edge, 50 and 110, and is
            ' scaled like the positions table.
            Dim Tabs() As Single = New Single() {0, 50, 110}  'Точки табулации
            Dim k As Single = .ClientBound.Width / 158

            For i As Integer = 0 To Tabs.Length - 1  'Корретируем все табуляции исходя из ширины печатной области. Т.к. дизайн был создан для ширины 158
                Tabs(i) *= k
            Next

            .OutTextRow(False)
            .OutTextRow(g, $"{My.Resources.PagePrintingPartListRes.TotalNumberOfBalconies}: {Me.PartsListy.TotalNumberOfBalconies}", False)
            .OutTextRow(3)
            DrawSumTableHeader(g, Tabs)

            For i = 0 To Me.PartsListy.PartsListSumOfPositionsList.Count - 1

                If .RowOfPage = 1 Then  'если новая страница, то в начале выводим шапку таблицы
                    DrawSumTableHeader(g, Tabs)
                End If

                Dim listSingleP = Me.PartsListy.PartsListSumOfPositionsList(i)
                .OutTextRowf(g, $"</TAB[{Tabs(0):0}]/>{listSingleP.Description}", False)     'текст
                .OutTextRowf(g, $"</TAB[{Tabs(1):0}]/>{listSingleP.StockNo}", False)        'лагерный номер
                ' Shifted 5 units like the position quantities.
                .OutTextRowf(g, $"</TAB[{Tabs(2) + 5:0}]/>{listSingleP.QuantitySum}")         'общее количество деталей
            Next

        End With

    End Sub
    ''' <summary>
    ''' This is a one-row header with the same separator rule as the positions header.
    ''' </summary>
    Private Sub DrawSumTableHeader(g As Graphics, Tabs() As Single)
        With Me._PageFrame
            .OutTextRowf(g, $"</TAB[{Tabs(0):0}]/>{My.Resources.PagePrintingPartListRes.Description}", False)   'текст
            .OutTextRowf(g, $"</TAB[{Tabs(1):0}]/>{My.Resources.PagePrintingPartListRes.StockNo}", False)     'лагерный номер
            .OutTextRowf(g, $"</TAB[{Tabs(2):0}]/>{My.Resources.PagePrintingPartListRes.QuantitySum}")        'количество деталей

            If .Page = .PageOfRow(.Row) Then
                Dim y As Single = .ClientBound.Left
                .Row -= 1
                Using linePen As New Pen(Color.Gray, 0.1)
                    g.DrawLine(linePen, y, .Current.Y, y + .ClientBound.Width, .Current.Y)
                End Using
                .Row += 1
            End If

        End With
    End Sub

End Class
