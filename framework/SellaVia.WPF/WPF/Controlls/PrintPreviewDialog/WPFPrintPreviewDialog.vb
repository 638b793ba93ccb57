Imports System.Drawing.Printing
Imports System.Windows
Imports System.Windows.Forms.Integration

Namespace WPF.Controlls.PrintPreviewDialog

    ''' <summary>A window with the print preview of a document.</summary>
    Public Class WPFPrintPreviewDialog
        Inherits Window

        ''' <summary>
        ''' AutoZoom is off so that a zoom factor set through Zoom is kept and not refitted to the
        ''' control's size.
        ''' </summary>
        Private ReadOnly m_preview As New System.Windows.Forms.PrintPreviewControl With {.AutoZoom = False}

        Public Sub New()
            Width = 900
            Height = 1000
            ' The Windows Forms preview control is wrapped in a WindowsFormsHost so that it can be
            ' the content of this WPF window.
            Content = New WindowsFormsHost With {.Child = m_preview}
        End Sub

        ''' <summary>
        ''' Passes through to the hosted control, which renders the pages of whatever document it
        ''' holds.
        ''' </summary>
        Public Property Document As PrintDocument
            Get
                Return m_preview.Document
            End Get
            Set(value As PrintDocument)
                m_preview.Document = value
            End Set
        End Property

        ''' <summary>
        ''' Passes through to the hosted control's zoom factor, where 1.0 is actual size.
        ''' </summary>
        Public Property Zoom As Double
            Get
                Return m_preview.Zoom
            End Get
            Set(value As Double)
                m_preview.Zoom = value
            End Set
        End Property

    End Class

End Namespace
