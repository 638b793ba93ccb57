' Base class for printable document pages. Draw puts the Graphics into millimetre units at scale 1
' and clips it to the page frame's client area. It then passes the page to the subclass's ToDraw
' and reads the page count back from the frame's current row. PageCount therefore reflects
' whatever row ToDraw left the frame on.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports UtilCSharp

Imports SellaVia
Imports SellaVia.ExtensionMethods
Imports SellaVia.FEM
Imports SellaVia.Math
Imports SellaVia.VGraph
Imports SellaVia.Windows.Forms.Printing
Imports HIT.Fem.FemBase
Imports HIT.Fem.FemBase.Contracts
Imports HIT.Fem.FemData
Imports HIT.Fem.FemData.Contracts

Imports HIT.Common.Extensions.StringExtensions
Imports HIT.Contract
Imports HIT.Project.Contracts

Imports FentaVan.Printing
Imports FentaVan.Printing.Table
Imports FentaVan.Printing.Table.Builders
Imports FentaVan.Extensions

'产品文档基类
Public MustInherit Class PagePrintingBase
    Implements IPrintingSubject

    '黑白打印
    Public Overridable Property ColorBlackWhite As Boolean Implements IPrintingSubject.ColorBlackWhite

    '传真
    Public Overridable Property OptimizedForFax As Boolean Implements IPrintingSubject.OptimizedForFax
    Protected Property ServiceContainer As IServiceProvider

    Public Sub New(printer As Print_PHYSICAL, pageFrame As PageFrame, serviceContainer As IServiceProvider)
        _Printer = printer
        _PageFrame = pageFrame
        Me.ServiceContainer = serviceContainer.ThrowIfNull("serviceContainer")
        _Validating = serviceContainer.GetService(Of IValidatingController)()
    End Sub

    Public Sub Draw(g As Graphics, Page As Integer) Implements IPrintingSubject.Draw
        g.PageUnit = GraphicsUnit.Millimeter
        g.PageScale = 1.0!
        ' Clipping stops subclass output from spilling outside the frame's client area.
        g.SetClip(_PageFrame.ClientBound)
        ToDraw(g, Page)
        ' Until the first Draw call, PageCount keeps its initial value of 1.
        _PageCount = _PageFrame.PageOfRow(_PageFrame.Row)
    End Sub

    '打印基本框架
    Protected _Printer As Print_PHYSICAL
    Protected _PageFrame As PageFrame
    Protected _Validating As IValidatingController
    Private _PageCount As Integer = 1

    Public ReadOnly Property PageCount As Integer Implements IPrintingSubject.PageCount
        Get
            Return _PageCount
        End Get
    End Property

    ''' <summary>
    ''' Called with units and clipping already set, so implementations draw in millimetres.
    ''' </summary>
    Public MustOverride Sub ToDraw(g As Graphics, Page As Integer)
End Class
