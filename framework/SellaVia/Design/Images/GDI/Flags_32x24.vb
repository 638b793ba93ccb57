Imports System.Drawing

Namespace Design.Images.GDI

    ''' <summary>National flags of 32 x 24 pixels for menus and buttons.</summary>
    Public NotInheritable Class Flags_32x24

        ''' <summary>
        ''' Only shared images are offered, so no instance is ever made.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Each flag is drawn once, when the class's shared fields are first initialised, and every
        ''' caller gets that same Image object, so disposing it breaks all other users; the
        ''' two-letter codes differ from some property names, e.g. A draws "AT" and CSR draws "CZ".
        ''' </summary>
        Public Shared ReadOnly Property GER As Image = Globalization.Flags.Draw("DE", 32, 24)
        Public Shared ReadOnly Property A As Image = Globalization.Flags.Draw("AT", 32, 24)
        Public Shared ReadOnly Property Swiss As Image = Globalization.Flags.Draw("CH", 32, 24)
        Public Shared ReadOnly Property GBR As Image = Globalization.Flags.Draw("GB", 32, 24)
        Public Shared ReadOnly Property USA As Image = Globalization.Flags.Draw("US", 32, 24)
        Public Shared ReadOnly Property PL As Image = Globalization.Flags.Draw("PL", 32, 24)
        Public Shared ReadOnly Property NL As Image = Globalization.Flags.Draw("NL", 32, 24)
        Public Shared ReadOnly Property CSR As Image = Globalization.Flags.Draw("CZ", 32, 24)

    End Class

End Namespace
