' A SIA 262 HIT2 printing variant that reuses all DIN 1045-1 output and prints no additional
' hints.
Imports System.Drawing
Imports System.Drawing.Printing
Imports SellaVia.FEM
Imports SellaVia.Common

<HitSpecificPrinting(1, "All", "SIA 262 HIT2")>
Public Class SpecificPrinting_HIT2_SIA262 : Inherits SpecificPrinting_HIT2_DIN1045_1

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub
#Region "Hints"
    Public Overrides Sub PrintAdditionalHints(g As Graphics, Page As Integer)

    End Sub
#End Region

End Class
