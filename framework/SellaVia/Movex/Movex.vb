Imports System.Security
Imports System.Text

Namespace Movex

    ''' <summary>An order for the Movex (ERP) system: positions, each with the articles it needs.</summary>
    Public Interface IMovex
        ReadOnly Property Positions As List(Of MovexPosition)
        Sub Clear()
        ''' <summary>The order as XML: MOVEX / POSITION (Text) / ITEM (Type, ArticleNumber, Quantity).</summary>
        Function GetXML() As String
    End Interface

    Public Class MovexPosition
        Public Property Text As String
        Public ReadOnly Property Items As New List(Of MovexItem)
    End Class

    Public Class MovexItem
        Public Property Type As String
        Public Property ArticleNumber As String
        Public Property Quantity As Integer
    End Class

    Public NotInheritable Class MovexFactory
        Private Sub New()
        End Sub

        Public Shared Function GetMovex() As IMovex
            Return New MovexOrder()
        End Function

        Public Shared Function GetNewMovexPosition(text As String) As MovexPosition
            Return New MovexPosition With {.Text = text}
        End Function

        Public Shared Function GetNewMovexItem(type As Object, articleNumber As String, quantity As Integer) As MovexItem
            Return New MovexItem With {.Type = Convert.ToString(type), .ArticleNumber = articleNumber, .Quantity = quantity}
        End Function

        Private Class MovexOrder
            Implements IMovex

            Public ReadOnly Property Positions As New List(Of MovexPosition) Implements IMovex.Positions

            Public Sub Clear() Implements IMovex.Clear
                Positions.Clear()
            End Sub

            Public Function GetXML() As String Implements IMovex.GetXML
                Dim sb As New StringBuilder("<MOVEX>")
                For Each position In Positions
                    sb.AppendFormat("<POSITION Text=""{0}"">", SecurityElement.Escape(position.Text))
                    For Each item In position.Items
                        sb.AppendFormat("<ITEM Type=""{0}"" ArticleNumber=""{1}"" Quantity=""{2}"" />", SecurityElement.Escape(item.Type), SecurityElement.Escape(item.ArticleNumber), item.Quantity)
                    Next
                    sb.Append("</POSITION>")
                Next
                Return sb.Append("</MOVEX>").ToString()
            End Function
        End Class
    End Class

End Namespace
