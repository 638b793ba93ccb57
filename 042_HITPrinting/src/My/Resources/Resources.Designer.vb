Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strings and images read from HIT.Printing.Resources.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("HIT.Printing.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ActualSize() As String
            Get
                Return ResourceManager.GetString("ActualSize", Culture)
            End Get
        End Property

        Friend ReadOnly Property Dalnono_Logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Dalnono_Logo", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EN_1992_1_WARNING() As String
            Get
                Return ResourceManager.GetString("EN_1992_1_WARNING", Culture)
            End Get
        End Property

        Friend ReadOnly Property FullPage() As String
            Get
                Return ResourceManager.GetString("FullPage", Culture)
            End Get
        End Property

        Friend ReadOnly Property GoToFirstRecord() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToFirstRecord", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToLastRecord() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToLastRecord", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToNextRecord() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToNextRecord", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GoToPreviousRecord() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GoToPreviousRecord", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NotSuccessful() As String
            Get
                Return ResourceManager.GetString("NotSuccessful", Culture)
            End Get
        End Property

        Friend ReadOnly Property OfSides() As String
            Get
                Return ResourceManager.GetString("OfSides", Culture)
            End Get
        End Property

        Friend ReadOnly Property PageWidth() As String
            Get
                Return ResourceManager.GetString("PageWidth", Culture)
            End Get
        End Property

        Friend ReadOnly Property Printer_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Printer_16x16", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TheUserAllowsAMaxUtilizationUpToFormat() As String
            Get
                Return ResourceManager.GetString("TheUserAllowsAMaxUtilizationUpToFormat", Culture)
            End Get
        End Property

        Friend ReadOnly Property TwoPages() As String
            Get
                Return ResourceManager.GetString("TwoPages", Culture)
            End Get
        End Property

        Friend ReadOnly Property Zoom() As String
            Get
                Return ResourceManager.GetString("Zoom", Culture)
            End Get
        End Property

        Friend ReadOnly Property Zoom_Image() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Zoom_Image", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
