''' <summary>Section properties of wall groups and closed outlines.</summary>
Public Class SectionTests

    ''' <summary>A wall group of walls 1 to n, each of the two end points given.</summary>
    Private Shared Function GroupOf(ParamArray ends()() As Single) As General.WallGroup_Structure
        ReDim General.WALLS(ends.Length)
        Dim group As New General.WallGroup_Structure
        group.WallList = New List(Of Integer)
        For i = 1 To ends.Length
            General.WALLS(i).x1 = ends(i - 1)(0) : General.WALLS(i).y1 = ends(i - 1)(1)
            General.WALLS(i).x2 = ends(i - 1)(2) : General.WALLS(i).y2 = ends(i - 1)(3)
            General.WALLS(i).thickness = 0.2
            ReDim General.WALLS(i).InternalForce_lcase(1)
            ReDim General.WALLS(i).InternalForce_lcomb(1)
            group.WallList.Add(i)
        Next
        Return group
    End Function

    <Fact>
    Public Sub OpposedWallShearsGiveCounterClockwiseTorsion()
        General.LCASE_MAX = 1
        ' Walls along y at x 0 and x 6, centroid (3, 2): Vy -10 and +10 turn counter-clockwise.
        Dim group = GroupOf({0, 0, 0, 4}, {6, 0, 6, 4})
        General.WALLS(1).InternalForce_lcase(1).Vy_global = -10
        General.WALLS(2).InternalForce_lcase(1).Vy_global = 10
        group.get_WallGroupReactions()
        Assert.Equal(60.0!, group.InternalForce_lcase(1).Mzz_btm, 3)
    End Sub

    <Fact>
    Public Sub AGroupOfTwentyOneDirectionsTakesTheFirstAsItsAngle()
        ' Wall k runs at 10 + 8k degrees.
        Dim ends = Enumerable.Range(0, 21).Select(Function(k) New Single() {0, 0, CSng(Math.Cos((10 + 8 * k) * Math.PI / 180)), CSng(Math.Sin((10 + 8 * k) * Math.PI / 180))}).ToArray()
        Dim group = GroupOf(ends)
        Assert.Equal(10 * Math.PI / 180, group.getGroupAngle(), 4)
    End Sub

    <Fact>
    Public Sub RectangleGivesItsSecondMomentsAndRadiusOfGyration()
        General.UNITS = 0
        Numerics.make_zero()
        ' 4 wide along x, 2 high along y.
        Dim outline As New General.ClosedLine_Structure
        outline.ncorner = 5
        outline.x = {0, 0, 4, 4, 0, 0}
        outline.y = {0, 0, 0, 2, 2, 0}
        Dim ix, iy, rz As Single
        outline.GetIxIy(ix, iy)
        Assert.Equal(4 * 2 ^ 3 / 12, ix, 3)
        Assert.Equal(2 * 4 ^ 3 / 12, iy, 3)
        outline.GetGyrationAboutCentroidalZAxis(rz)
        Assert.Equal(Math.Sqrt((4 ^ 2 + 2 ^ 2) / 12), rz, 3)
    End Sub
End Class
