Imports System.Drawing.Drawing2D
Imports SellaVia.ViewGraphic

' Apart from HIT.Graphic, whose files read SellaVia.Measurement.Lineload/Distributedload under the
' same (case-blind) names; a project import makes them known where those are not imported.
Namespace FEMLoads

''' <summary>How a line load of the FEM graphic is drawn: a force (solid) or a line moment (dashed).</summary>
Public Enum LoadType
    pressure
    moment
End Enum

''' <summary>
''' A load of the FEM graphic: a band standing on the slab (Z = 0) as high as its value is against
''' the largest load of the calculation, which reaches height; the label sits on top.
''' </summary>
Public MustInherit Class FEMLoadGraphic
    Inherits vp_PartPicture

    Public Property LineColor As Color = Color.Black
    Public ReadOnly Property Text As New vp_Text
    Private m_lineWidth As New vp_LineWidth

    Public Sub SetLineWidth(screen As Single, printer As Single)
        m_lineWidth = New vp_LineWidth(screen, printer)
    End Sub

    Protected Shared Function LoadHeight(value As Double, height As Double, absMax As Double) As Double
        Return If(absMax = 0, height, height * value / absMax)
    End Function

    Protected Sub AddLine(a As PointF, za As Double, e As PointF, ze As Double, style As DashStyle)
        Dim line As New vp_Line()
        line.SetValue(a.X, a.Y, za, e.X, e.Y, ze)
        line.LineColor = LineColor
        line.LineWidth = m_lineWidth
        line.LineStyle = style
        Add(line)
    End Sub

    Protected Sub AddText(x As Double, y As Double, z As Double, value As String)
        Text.SetValue(x, y, z, value)
        Text.Color = LineColor
        Add(Text)
    End Sub
End Class

''' <summary>An area load: its polygon raised to the load height, with a post at every corner.</summary>
Public Class DistributedLoad
    Inherits FEMLoadGraphic

    Public Sub SetValue(value As Double, points As List(Of PointF), height As Double, absMax As Double, text As String)
        Dim z = LoadHeight(value, height, absMax)
        For i = 0 To points.Count - 1
            AddLine(points(i), 0, points(i), z, DashStyle.Solid)
            AddLine(points(i), z, points((i + 1) Mod points.Count), z, DashStyle.Solid)
        Next
        AddText(points.Average(Function(p) p.X), points.Average(Function(p) p.Y), z, text)
    End Sub
End Class

''' <summary>A line load from a to e: its line raised to the load height, with a post at both ends.</summary>
Public Class LineLoad
    Inherits FEMLoadGraphic

    Public Sub SetValue(value As Double, a As PointF, e As PointF, height As Double, absMax As Double, text As String, type As LoadType)
        Dim z = LoadHeight(value, height, absMax)
        Dim style = If(type = LoadType.moment, DashStyle.Dash, DashStyle.Solid)
        AddLine(a, 0, a, z, style)
        AddLine(a, z, e, z, style)
        AddLine(e, z, e, 0, style)
        AddText((a.X + e.X) / 2, (a.Y + e.Y) / 2, z, text)
    End Sub
End Class

End Namespace
