' Contract for a printable object: it draws a given page onto a Graphics and reports its page
' count, fax optimization and black-and-white options.
Imports System.Drawing

#Region "Printing"
Public Interface IPrintingSubject
    Sub Draw(ByVal g As Graphics, ByVal Page As Integer)
    ReadOnly Property PageCount() As Integer
    Property OptimizedForFax() As Boolean
    Property ColorBlackWhite() As Boolean
End Interface
#End Region
