' Base for shear bar cut pictures whose overridable Init only checks its inputs. It throws for a
' null foam or bar list and for an empty list.
Imports FentaVan.Extensions
Imports SellaVia.ViewGraphic
Imports HIT.Contract

Public Class ShearReinforcementCutBase
    Inherits vp_PartPicture

    Public Overridable Sub Init(ByVal shearReinforcements As IShearReinforcementList, ByVal poly As IPolystyrolFoam)
        poly.ThrowIfNull("poly")
        shearReinforcements.ThrowIfNull("shearReinforcements")

        ' This runs after the null checks, so Count is never read on Nothing.
        If shearReinforcements.Count = 0 Then
            Throw New ArgumentException("Querkraftsstabliste darf nicht leer sein.", "shearReinforcements")
        End If
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(viewPort As vp_Viewport)
        MyBase.New(viewPort)
    End Sub

End Class
