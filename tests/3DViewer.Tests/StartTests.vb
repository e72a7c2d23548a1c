Imports _3D_Viewer.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests here overwrite General's shared fields and use the form's default instance, so the
''' assembly attribute above keeps xUnit from running test classes in parallel.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainFormOpensWithItsControls()
        Dim form = MyProject.Forms.Form_EyeShot3D
        form.Show()
        ' Pumping messages lets Load and layout finish before the controls are inspected.
        Application.DoEvents()
        Assert.True(form.Visible)
        Assert.Same(form.C1SplitterPanel1, form.Viewport1.Parent)
        Assert.True(form.C1InputPanel2.Items.Count > 100)
        Assert.Equal({"&File", "&Help"}, form.MenuStrip1.Items.Cast(Of ToolStripItem).Select(Function(m) m.Text).ToArray())
        Assert.Equal("Close>>>", form.Command2.Text)
    End Sub

    <Fact>
    Public Sub SegmentsIntersectThroughMathUtil()
        ' Every test here that calls Numerics first sets UNITS to 0 and calls make_zero.
        General.UNITS = 0
        Numerics.make_zero()
        Dim s1, s2 As General.Segment
        s1.P0 = New PointF(0, 0) : s1.P1 = New PointF(10, 10)
        s2.P0 = New PointF(0, 10) : s2.P1 = New PointF(10, 0)
        Dim i0, i1 As PointF
        ' The two diagonals of the square from (0, 0) to (10, 10) cross at its centre; a result of
        ' 1 means one crossing point, given in i0.
        Assert.Equal(1, Numerics.intersect2D_Segments(s1, s2, i0, i1))
        Assert.Equal(New PointF(5, 5), i0)

        ' Collinear segments overlapping from 5 to 10.
        s1.P0 = New PointF(5, 0) : s1.P1 = New PointF(15, 0)
        s2.P0 = New PointF(0, 0) : s2.P1 = New PointF(10, 0)
        ' A result of 2 marks an overlap, with its ends in i0 and i1: here the start of s1 and the
        ' end of s2.
        Assert.Equal(2, Numerics.intersect2D_Segments(s1, s2, i0, i1))
        Assert.Equal(New PointF(5, 0), i0)
        Assert.Equal(New PointF(10, 0), i1)

        ' Parallel, offset segments do not meet.
        s1.P0 = New PointF(0, 1) : s1.P1 = New PointF(10, 1)
        ' s2 still runs from (0, 0) to (10, 0), one unit below the moved s1.
        Assert.Equal(0, Numerics.intersect2D_Segments(s1, s2, i0, i1))
    End Sub

    <Fact>
    Public Sub SegmentsSharingAnEndMeetThereOnlyEndToEnd()
        General.UNITS = 0
        Numerics.make_zero()
        ' Points A, B, C on one slanted line; each row: segment 1, segment 2, isec expected.
        Dim A As New PointF(0, 1), B As New PointF(3, 5), C As New PointF(6, 9)
        ' Only pairs that meet at B from opposite sides, in any end order, give 1; pairs sharing A
        ' or C, or where one segment contains the other, give 0.
        Dim cases As (Ends As PointF(), Isec As Integer)() = {({B, A, B, C}, 1), ({B, C, A, B}, 1), ({A, B, B, C}, 1), ({A, B, C, B}, 1),
                     ({A, C, A, B}, 0), ({A, C, B, A}, 0), ({A, C, C, B}, 0), ({A, C, B, C}, 0),
                     ({A, B, A, C}, 0), ({C, B, A, C}, 0), ({B, C, C, A}, 0), ({B, C, A, C}, 0)}
        Dim isec As Integer, xs, ys As Single
        For Each row In cases
            Dim p = row.Ends
            Numerics.IntersectionPNT_twoLines(p(0).X, p(0).Y, p(1).X, p(1).Y, p(2).X, p(2).Y, p(3).X, p(3).Y, isec, xs, ys)
            Assert.Equal(row.Isec, isec)
            If isec = 1 Then Assert.Equal(B, New PointF(xs, ys))
        Next

        ' Not parallel, joined at an end on the y axis.
        Numerics.IntersectionPNT_twoLines(0, 0, 0, 5, 0, 5, 4, 8, isec, xs, ys)
        Assert.Equal(1, isec)
        Assert.Equal(New PointF(0, 5), New PointF(xs, ys))
    End Sub

    <Fact>
    Public Sub WallForcesAreReadFromWall1()
        Dim folder = Path.Combine(Path.GetTempPath(), "walltest")
        Directory.CreateDirectory(folder)
        ' After three header lines each row feeds one wall: field 3 gives R_lcase.by_static, field
        ' 4 Mx_btm, field 10 My_top and field 12 Vy_top, as the asserts check.
        File.WriteAllLines(Path.Combine(folder, "wall1.$"), {
            "-", "-", "-",
            "1,2,100,10,-10,1,2,90,5,-5,1.5,2.5",
            "2,3,200,20,-20,3,4,180,15,-15,3.5,4.5"})
        General.PathBRANORIOapp = folder
        General.LCASE_MAX = 1
        General.NCOL = 0
        General.NCOL_INCLINED = 0
        General.NWALL = 2
        ' Both walls start from default members, so the per-case arrays read below exist only once
        ' the routine has filled them.
        ReDim General.WALLS(2)

        Module1.read_column_wall_all_results_complete()

        Assert.Equal(20.0!, General.WALLS(2).InternalForce_lcase(1).Mx_btm)
        Assert.Equal(-15.0!, General.WALLS(2).InternalForce_lcase(1).My_top)
        Assert.Equal(4.5!, General.WALLS(2).InternalForce_lcase(1).Vy_top)
        Assert.Equal(100.0!, General.WALLS(1).R_lcase(1).by_static)
        ' No wall2.$: the combinations stay zero.
        Assert.Equal(0.0!, General.WALLS(1).InternalForce_lcomb(1).Mx_btm)
    End Sub
End Class
