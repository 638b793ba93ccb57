' Public entry points for overlapping two outlines. Each builds a cIntersectionLayers, checks its
' overlap flag, takes its traced outline and reverses it when cPolygon reports positive area. It
' then returns either the area from Geo.GetPolygonArea or the points. No overlap yields 0.0 or
' Nothing.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Public Class PolygonIntersection

    Public Shared Function GetPolygonIntersectionArea(ByVal polygon1 As List(Of PointF), ByVal polygon2 As List(Of PointF)) As Double

        ' The constructor may reverse polygon1 and polygon2 in place, so callers can see their
        ' lists flipped afterwards.
        Dim cIL As New cIntersectionLayers(polygon1, polygon2)
        If cIL.IsPolygonIntersection Then
            Dim polygon As List(Of PointF) = cIL.ListIntersection
            If polygon IsNot Nothing Then
                Dim cPoly As New cPolygon(polygon)
                ' The outline is brought to the orientation for which isAreaPositiv is False
                ' before the area is taken.
                If cPoly.isAreaPositiv Then polygon.Reverse()
                Return Geo.GetPolygonArea(polygon)
            End If
        End If

        Return 0.0

    End Function
    Public Shared Function GetIntersectionPolygon(ByVal polygon1 As List(Of PointF), ByVal polygon2 As List(Of PointF)) As List(Of PointF)

        Dim cIL As New cIntersectionLayers(polygon1, polygon2)
        If cIL.IsPolygonIntersection Then
            Dim polygon As List(Of PointF) = cIL.ListIntersection
            If polygon IsNot Nothing Then
                Dim cPoly As New cPolygon(polygon)
                If cPoly.isAreaPositiv Then polygon.Reverse()
                Return polygon
            End If
        End If
        ' Nothing is returned both when there is no overlap and when no outline was traced.
        Return Nothing

    End Function

End Class
