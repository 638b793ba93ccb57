Imports System.Runtime.CompilerServices
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Excel

    Public Module ExcelExtensions

        ''' <summary>The first child of type T, appended when there is none.</summary>
        <Extension>
        Public Function GetFirstChildOrCreate(Of T As {OpenXmlElement, New})(parent As OpenXmlElement) As T
            Dim child As T = parent.GetFirstChild(Of T)()
            If child Is Nothing Then
                child = New T()
                parent.AppendChild(child)
            End If
            Return child
        End Function

        ''' <summary>Merges the cells from <paramref name="firstCell"/> to <paramref name="lastCell"/>, e.g. "A1" to "G1".</summary>
        <Extension>
        Public Sub MergeCells(worksheet As Worksheet, firstCell As String, lastCell As String)
            Dim merged = worksheet.GetFirstChild(Of DocumentFormat.OpenXml.Spreadsheet.MergeCells)()
            If merged Is Nothing Then
                merged = New DocumentFormat.OpenXml.Spreadsheet.MergeCells()
                worksheet.InsertAfter(merged, worksheet.GetFirstChild(Of SheetData)())
            End If
            merged.Append(New MergeCell With {.Reference = firstCell & ":" & lastCell})
        End Sub

    End Module

End Namespace
