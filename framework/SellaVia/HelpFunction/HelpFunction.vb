Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

''' <summary>Small helpers used across the program.</summary>
Public Module HelpFunction

    ''' <summary>The value at <paramref name="x"/> on the straight line through (x1, y1) and (x2, y2).</summary>
    Public Function Interpolation(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x As Double) As Double
        Return y1 + (y2 - y1) * (x - x1) / (x2 - x1)
    End Function

    ''' <summary>The member of the enum T named by <paramref name="value"/> (case ignored).</summary>
    Public Function ParseEnum(Of T As Structure)(value As String) As T
        Return CType([Enum].Parse(GetType(T), value, True), T)
    End Function

    ''' <summary>Shows the form without its frame inside <paramref name="container"/>, filling it.</summary>
    <Extension>
    Public Sub DockWinInControl(form As Form, container As Control)
        form.TopLevel = False
        form.FormBorderStyle = FormBorderStyle.None
        form.Dock = DockStyle.Fill
        container.Controls.Add(form)
        form.Show()
    End Sub

End Module
