' Stand-in for the host program's 2D engine geometry: points, the element collection and the
' plane geometry functions (y axis up, angles in radians, counter-clockwise positive).
Imports ISH.ISHGeometrics

Namespace ISH.ISHGeometrics
    Public Class ISHPoint
        Public X As Double
        Public Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class
End Namespace

Namespace ISH.ISHCollections
    ''' <summary>
    ''' The host's list of plan elements.
    ''' </summary>
    Public Class ISHHashArrayList
        Inherits ArrayList
    End Class
End Namespace

Namespace ISH.ISH2DEngine.Math
    Public Class Math

        Public Shared Function GetMidPoint(a As ISHPoint, b As ISHPoint) As ISHPoint
            Return New ISHPoint((a.X + b.X) / 2, (a.Y + b.Y) / 2)
        End Function

        Public Shared Function GetDist2d(a As ISHPoint, b As ISHPoint) As Double
            Return System.Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        End Function

        ''' <summary>
        ''' Turns point about centre by angle, counter-clockwise.
        ''' </summary>
        Public Shared Function RotateVector(centre As ISHPoint, point As ISHPoint, angle As Double) As ISHPoint
            Dim dx As Double = point.X - centre.X, dy As Double = point.Y - centre.Y
            Dim cos As Double = System.Math.Cos(angle), sin As Double = System.Math.Sin(angle)
            Return New ISHPoint(centre.X + dx * cos - dy * sin, centre.Y + dx * sin + dy * cos)
        End Function

        ''' <summary>
        ''' The counter-clockwise angle of the direction a→b from the x axis, from 0 to 2π.
        ''' </summary>
        Public Shared Function AngleFromXAxis(a As ISHPoint, b As ISHPoint) As Double
            Dim angle As Double = System.Math.Atan2(b.Y - a.Y, b.X - a.X)
            Return If(angle < 0, angle + 2 * System.Math.PI, angle)
        End Function

        ''' <summary>
        ''' 0 when p lies outside the polygon area, 1 when inside (even-odd rule).
        ''' </summary>
        Public Shared Function PointInArea(p As ISHPoint, area As ISHPoint()) As Integer
            Dim inside As Boolean = False
            Dim j As Integer = area.Length - 1
            For i As Integer = 0 To area.Length - 1
                If (area(i).Y > p.Y) <> (area(j).Y > p.Y) AndAlso
                   p.X < (area(j).X - area(i).X) * (p.Y - area(i).Y) / (area(j).Y - area(i).Y) + area(i).X Then
                    inside = Not inside
                End If
                j = i
            Next
            Return If(inside, 1, 0)
        End Function

        ''' <summary>
        ''' The perpendicular distance of p to the segment a-b, with its foot point; -1 where the
        ''' foot falls outside the segment.
        ''' </summary>
        Public Shared Function NormalDist(a As ISHPoint, b As ISHPoint, p As ISHPoint, ByRef foot As ISHPoint) As Double
            Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
            Dim len2 As Double = dx * dx + dy * dy
            Dim t As Double = If(len2 = 0, 0, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2)
            If t < 0 OrElse t > 1 Then Return -1
            foot = New ISHPoint(a.X + t * dx, a.Y + t * dy)
            Return GetDist2d(foot, p)
        End Function

    End Class
End Namespace
