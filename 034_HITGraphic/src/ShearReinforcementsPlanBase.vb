' Base plan picture for shear reinforcement. The overridable Init only checks its inputs: it makes
' guard calls on the foam and the list, then throws ArgumentException when the list holds no bars.
Imports SellaVia.ViewGraphic
Imports HIT.Contract
Imports FentaVan.Extensions
Imports FentaVan.Extensions.GuardExtensions

Public Class ShearReinforcementsPlanBase
    Inherits vp_PartPicture


    Public Sub New()

    End Sub

    Public Sub New(viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub

    Public Overridable Sub Init(shearReinforcements As IShearReinforcementList, poly As HIT.Contract.IPolystyrolFoam)
        poly.ThrowIfNull(NameOf(poly))

        GuardExtensions.ThrowIfNull(shearReinforcements, NameOf(shearReinforcements))

        If shearReinforcements.Count = 0 Then
            Throw New ArgumentException("Querkraftsstabliste darf nicht leer sein.", NameOf(shearReinforcements))
        End If
    End Sub

End Class
