Imports FentaVan.Extensions
Imports HIT.Project

''' <summary>
''' The bearing-length validation of one position, on the same base as the other bearing checks.
''' Check_HIT2_Bearing_MinLength creates it for the position it checks.
''' </summary>
Public Class MinBearingLengthValidation
    Inherits AbstractBearingValidationCore

    Protected ReadOnly m_position As HitPosition

    Public Sub New(serviceContainer As IServiceProvider, position As HitPosition)
        MyBase.New(serviceContainer)
        m_position = position.ThrowIfNull("position")
    End Sub
End Class
