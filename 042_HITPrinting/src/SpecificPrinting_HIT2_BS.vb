Imports System.Drawing
Imports SellaVia.Common
Imports SellaVia
Imports HIT.Contract
Imports HIT.Project

''' <summary>
''' Registered for the BS HIT2 variant. All printing comes from the DIN 1045-1 base except the
''' additional hints, which print nothing here.
''' </summary>
<HitSpecificPrinting(1, "All", "BS HIT2")>
Public Class SpecificPrinting_HIT2_BS : Inherits SpecificPrinting_HIT2_DIN1045_1

    Public Sub New(serviceContainer As IServiceProvider)
        MyBase.New(serviceContainer)
    End Sub


#Region "gedrucktes Input"
    ''' <summary>
    ''' Ajouts Hint de schéma statique
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="Page"></param>
    ''' <remarks></remarks>
    Public Overrides Sub PrintAdditionalHints(g As Graphics, Page As Integer)

    End Sub
#End Region

End Class
