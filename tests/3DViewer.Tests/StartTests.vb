Imports _3D_Viewer.My

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub MainFormOpensWithItsControls()
        Dim form = MyProject.Forms.Form_EyeShot3D
        form.Show()
        Application.DoEvents()
        Assert.True(form.Visible)
        Assert.Same(form.C1SplitterPanel1, form.Viewport1.Parent)
        Assert.True(form.C1InputPanel2.Items.Count > 100)
        Assert.Equal({"&File", "&Help"}, form.MenuStrip1.Items.Cast(Of ToolStripItem).Select(Function(m) m.Text).ToArray())
        Assert.Equal("Close>>>", form.Command2.Text)
    End Sub

    <Fact>
    Public Sub SegmentsIntersectThroughMathUtil()
        General.UNITS = 0
        Numerics.make_zero()
        Dim s1, s2 As General.Segment
        s1.P0 = New PointF(0, 0) : s1.P1 = New PointF(10, 10)
        s2.P0 = New PointF(0, 10) : s2.P1 = New PointF(10, 0)
        Dim i0, i1 As PointF
        Assert.Equal(1, Numerics.intersect2D_Segments(s1, s2, i0, i1))
        Assert.Equal(New PointF(5, 5), i0)

        ' Collinear segments overlapping from 5 to 10.
        s1.P0 = New PointF(5, 0) : s1.P1 = New PointF(15, 0)
        s2.P0 = New PointF(0, 0) : s2.P1 = New PointF(10, 0)
        Assert.Equal(2, Numerics.intersect2D_Segments(s1, s2, i0, i1))
        Assert.Equal(New PointF(5, 0), i0)
        Assert.Equal(New PointF(10, 0), i1)

        ' Parallel, offset segments do not meet.
        s1.P0 = New PointF(0, 1) : s1.P1 = New PointF(10, 1)
        Assert.Equal(0, Numerics.intersect2D_Segments(s1, s2, i0, i1))
    End Sub

    <Fact>
    Public Sub WallForcesAreReadFromWall1()
        Dim folder = Path.Combine(Path.GetTempPath(), "walltest")
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "wall1.$"), {
            "-", "-", "-",
            "1,2,100,10,-10,1,2,90,5,-5,1.5,2.5",
            "2,3,200,20,-20,3,4,180,15,-15,3.5,4.5"})
        General.PathBRANORIOapp = folder
        General.LCASE_MAX = 1
        General.NCOL = 0
        General.NCOL_INCLINED = 0
        General.NWALL = 2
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
