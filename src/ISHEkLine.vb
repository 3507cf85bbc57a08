' Builds a directed edge from two points that lie near an outline, orients it against that
' outline, and derives its length and a compass bearing. The constructor first runs LineOnArea,
' and if that fails it returns with every field at its default. Otherwise it may swap Start and
' End, using a probe point beside the midpoint. It then computes WndLength, Angle in degrees and
' AngRound, and AngText later turns Angle into a direction label.
Imports ISH.ISH2DEngine.ISHGraphObjects
Imports ISH.ISHGeometrics
Imports GeoMath = ISH.ISH2DEngine.Math.Math

Public Class ISHEkLine
    Public Start As ISHPoint
    Public [End] As ISHPoint
    Public WndLength As Double
    Public Angle As Double
    Public AngRound As Double
    Public Type As String
    ''' <summary>
    ''' Width in degrees of each of the eight sectors used for AngRound.
    ''' </summary>
    Private Const AngTol As Integer = 45
    ''' <summary>
    ''' Distance from the midpoint at which the side probe point is placed.
    ''' </summary>
    Private Const CheckDist As Double = 0.1
    Public SourceElement As ISHGBase
    Public GeschossIDShort As String
    Public BorderCategory As String = ""

    Public Sub New(ByVal tP1 As ISHPoint, ByVal tP2 As ISHPoint, ByVal tType As String, ByVal outline As ISHPoint(),
                   ByVal tSourceEl As ISHGBase, Tol As Double)

        ' A rejected line leaves Start, End, Angle and the other fields at their defaults.
        If Not LineOnArea(tP1, tP2, outline, Tol) Then
            Exit Sub
        End If
        Type = tType
        Start = tP1
        [End] = tP2
        SourceElement = tSourceEl
        Dim PointCheck As ISHPoint
        Dim Mid As ISHPoint = GeoMath.GetMidPoint(Start, [End])
        Dim Tang As Double

        'Checken, ob Start und End tauschen nötig ist
        If Math.Abs(Start.X - [End].X) > Math.Abs(Start.Y - [End].Y) Then
            Tang = (tP2.Y - Start.Y) / (tP2.X - tP1.X)

            If Start.X > [End].X Then
                PointCheck = New ISHPoint(Mid.X + CheckDist, Mid.Y + CheckDist * Tang)
            Else
                PointCheck = New ISHPoint(Mid.X - CheckDist, Mid.Y - CheckDist * Tang)
            End If
        Else
            Tang = (tP2.X - tP1.X) / (tP2.Y - Start.Y)
            If Start.Y > [End].Y Then
                PointCheck = New ISHPoint(Mid.X + CheckDist * Tang, Mid.Y + CheckDist)
            Else
                PointCheck = New ISHPoint(Mid.X - CheckDist * Tang, Mid.Y - CheckDist)
            End If

        End If


        ' The probe is turned a quarter turn about Mid so it sits beside the line. If it falls
        ' inside the outline, the endpoints are swapped, so each kept edge has the same
        ' orientation relative to the outline.
        If GeoMath.PointInArea(GeoMath.RotateVector(Mid, PointCheck, Math.PI / 2), outline) <> 0 Then
            Dim Ptemp = Start
            Start = [End]
            [End] = Ptemp
        End If

        WndLength = GeoMath.GetDist2d(Start, [End])
        Angle = GeoMath.AngleFromXAxis(Start, [End])
        ' Adding 3π and taking Mod 2π shifts the angle by half a turn, then subtracting from 2π
        ' reverses its sense. For example, 0 rad becomes π and gives 180°, while π/2 stays π/2 and
        ' gives 90°.
        Angle = Angle + 3 * Math.PI
        Angle = Angle Mod (2 * Math.PI)
        Angle = (2 * Math.PI) - Angle
        Angle = Angle Mod (2 * Math.PI)
        Angle = 180 * Angle / Math.PI

        ' Picks the sector whose centre, a multiple of 45°, lies within 22.5° of Angle, counting
        ' the lower edge as inside. For example, 100° falls in [67.5, 112.5) and gives 90. Angles
        ' from 337.5° up match no sector and keep the default 0.
        Dim anglecount As Double = 0
        Do
            If Angle >= AngTol * anglecount - 22.5 AndAlso Angle < AngTol * anglecount + 22.5 Then
                AngRound = AngTol * anglecount
            End If
            anglecount += 1
        Loop While anglecount <= 7

    End Sub

    Public ReadOnly Property AngText As String
        Get
            ' Each sector includes its upper bound, and any value that matches none of them, such
            ' as NaN, returns the error text.
            If Angle > 337.5 Or Angle <= 22.5 Then
                Return "N"
            ElseIf Angle > 22.5 And Angle <= 67.5 Then
                Return "NO"
            ElseIf Angle > 67.5 And Angle <= 112.5 Then
                Return "O"
            ElseIf Angle > 112.5 And Angle <= 157.5 Then
                Return "SO"
            ElseIf Angle > 157.5 And Angle <= 202.5 Then
                Return "S"
            ElseIf Angle > 202.5 And Angle <= 247.5 Then
                Return "SW"
            ElseIf Angle > 247.5 And Angle <= 292.5 Then
                Return "W"
            ElseIf Angle > 292.5 And Angle <= 337.5 Then
                Return "NW"
            Else
                Return "Winkelfehler"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when both points lie within Tol of some outline segment, and NormalDist
    ''' results of -1 or less are ignored. Segments run only between consecutive vertices. With
    ''' fewer than two points the loop is skipped and both distances stay at Double.MaxValue.
    ''' </summary>
    Private Function LineOnArea(ByVal P1 As ISHPoint, ByVal P2 As ISHPoint, ByVal Area As ISHPoint(), Tol As Double) As Boolean

        Dim distP1 As Double = Double.MaxValue
        Dim distP2 As Double = Double.MaxValue
        For n = 0 To Area.Length - 2
            Dim tempdist As Double
            Dim tempdistP2 As Double
            tempdist = GeoMath.NormalDist(Area(n), Area(n + 1), P1, Nothing)
            tempdistP2 = GeoMath.NormalDist(Area(n), Area(n + 1), P2, Nothing)
            If tempdist > -1 AndAlso tempdist < distP1 Then
                distP1 = tempdist
            End If
            If tempdistP2 > -1 AndAlso tempdistP2 < distP2 Then
                distP2 = tempdistP2
            End If
        Next

        Return distP1 <= Tol And distP2 <= Tol

    End Function

End Class
