Imports ISH.ISHGeometrics
Imports Xunit

Public Class EkLineTests
    ' A closed 10 m x 5 m rectangle, y to the north.
    Private Shared ReadOnly Outline As ISHPoint() = {P(0, 0), P(10, 0), P(10, 5), P(0, 5), P(0, 0)}

    Private Shared Function P(x As Double, y As Double) As ISHPoint
        Return New ISHPoint(x, y)
    End Function

    Private Shared Function Line(a As ISHPoint, b As ISHPoint) As ISHEkLine
        ' Every line here uses the rectangle Outline and the category FENSTERFLAECHE; only the two
        ' points vary.
        Return New ISHEkLine(a, b, "FENSTERFLAECHE", Outline, Nothing, 0.04)
    End Function

    <Fact>
    Public Sub FacadeDirectionIsTheOutwardSideOfTheOutline()
        ' The letter names the rectangle side the segment lies on, in either drawing order: y = 5
        ' is N, x = 10 is O, y = 0 is S, x = 0 is W.
        Assert.Equal("N", Line(P(2, 5), P(4, 5)).AngText)
        Assert.Equal("N", Line(P(4, 5), P(2, 5)).AngText)
        Assert.Equal("O", Line(P(10, 1), P(10, 3)).AngText)
        Assert.Equal("S", Line(P(4, 0), P(2, 0)).AngText)
        Assert.Equal("W", Line(P(0, 1), P(0, 3)).AngText)
        ' A segment lying on no side gets no Start.
        Assert.Null(Line(P(2, 2), P(4, 2)).Start)
    End Sub
End Class
