Imports System.Xml.Linq

Namespace ExceptionHandling

    ''' <summary>A report of an exception: its type, message, stack and Data entries, with the inner exceptions.</summary>
    Public Class ExceptionInfo

        Public Sub New(ex As System.Exception)
            Exception = ex
        End Sub

        Public ReadOnly Property Exception As System.Exception

        ''' <summary>The report as XML.</summary>
        Public Function ToXml() As XElement
            Return ToXml(Exception)
        End Function

        ''' <summary>
        ''' Builds one ExceptionInfo element per exception and recurses into InnerException, so a
        ''' chain of three exceptions gives three nested ExceptionInfo elements, each inner one
        ''' wrapped in an InnerException element of its outer one.
        ''' </summary>
        Private Shared Function ToXml(ex As System.Exception) As XElement
            Dim element As New XElement("ExceptionInfo")
            ' A null exception gives an empty ExceptionInfo element, so ToXml and Save still
            ' produce a document.
            If ex Is Nothing Then Return element
            ' Data keys and values become text through Convert.ToString, so a key of any type fits
            ' the key attribute, and a null value gives empty text.
            element.Add(New XElement("Type", ex.GetType().FullName),
                        New XElement("Message", ex.Message),
                        New XElement("StackTrace", ex.StackTrace),
                        New XElement("Data",
                            From entry In ex.Data.Cast(Of DictionaryEntry)()
                            Select New XElement("Entry", New XAttribute("key", Convert.ToString(entry.Key)), Convert.ToString(entry.Value))))
            If ex.InnerException IsNot Nothing Then element.Add(New XElement("InnerException", ToXml(ex.InnerException)))
            Return element
        End Function

        ''' <summary>Writes the report into the file <paramref name="path"/>.</summary>
        Public Sub Save(path As String)
            Dim document As New XDocument(New XDeclaration("1.0", "utf-8", Nothing), ToXml())
            document.Save(path)
        End Sub

    End Class

End Namespace
