Imports devDept.Eyeshot.Entities

''' <summary>
''' Runs the form's animation frames by hand instead of waiting on its timers, so each test steps
''' frames one by one and checks the blocks and references each frame leaves in Viewport1.
''' </summary>
Public Class AnimationTests

    ''' <summary>
    ''' Calls the handler named after the timer through Sample.CallForm, so "Timer1" calls
    ''' Timer1_Tick with no sender and empty event arguments, as one timer interval would.
    ''' </summary>
    Private Shared Sub Tick(ByVal form As Form_EyeShot3D, ByVal timer As String)
        Sample.CallForm(form, timer & "_Tick", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub ModeVectorMovesSlabCornerByVectorOverMaxXYZTimesAmplitude()
        Dim form = Sample.OpenForm()
        ' The sample folder must give exactly two modes; index 1 picks the second, the mode 2
        ' named in the comment below.
        Assert.Equal(2, form.Combo1.Items.Count)
        form.Combo1.SelectedIndex = 1
        form.Check5.Checked = True
        Tick(form, "Timer1")

        ' Mode 2, node 5 (-0.5, -0.5, 3), the first corner of GL1: x 0.5, y 0.15, z -0.025;
        ' maxXYZ 1 (the roof's x).
        Dim a As Single = FormField(form, "maxAmplitude")
        Assert.NotEqual(0.0!, a)
        ' maxXYZ must be 1, so the checks below scale the vector by the amplitude alone.
        Assert.Equal(1.0!, FormField(form, "maxXYZ"))
        Dim corner = CType(form.Viewport1.Blocks("Slab_ModeShape1").Entities(0), Mesh).Vertices(0)
        ' The third argument compares to four decimal places, which absorbs Single rounding of the
        ' amplitude.
        Assert.Equal(-0.5 + 0.5 * a, corner.X, 4)
        Assert.Equal(-0.5 + 0.15 * a, corner.Y, 4)
        Assert.Equal(3 - 0.025 * a, corner.Z, 4)
        Assert.True(form.Timer1.Enabled)
        form.Check5.Checked = False
        form.Close()

        ' GL1 closed by a fourth corner on its first node: a triangle of three corners.
        Dim folder = Sample.CopyOf({"temporarybackup.$", "3dViewParam.$", "eigen1.$"})
        ' The unmodified node text is read once and reused in the slab-panel case further down.
        Dim nodes = File.ReadAllText(Path.Combine(Sample.Folder, "geometry_nodes.$"))
        File.WriteAllText(Path.Combine(folder, "geometry_nodes.$"), nodes.Replace("    4     8", "    4     5"))
        form = Sample.OpenForm(folder)
        form.Check5.Checked = True
        Tick(form, "Timer1")
        ' The repeated first node is dropped, so the mesh is expected to keep only three vertices.
        Assert.Equal(3, CType(form.Viewport1.Blocks("Slab_ModeShape1").Entities(0), Mesh).Vertices.Length)
        form.Check5.Checked = False
        form.Close()

        ' Slab panels (Mesh2009 0): S2 a four-corner triangle, S4 (the last) of three corners.
        folder = Sample.CopyOf({"3dViewParam.$", "eigen1.$"})
        File.WriteAllText(Path.Combine(folder, "temporarybackup.$"), File.ReadAllText(Path.Combine(Sample.Folder, "temporarybackup.$")).Replace("Mesh2009 1", "Mesh2009 0") &
            "SLABS" & vbLf & "4" & vbLf & "S1 0 0.2 1 4 -0.5 -0.5 10.5 -0.5 10.5 8.5 -0.5 8.5" & vbLf & "S2 1 0.2 1 4 -0.5 -0.5 10.5 -0.5 10.5 8.5 -0.5 -0.5" & vbLf &
            "S3 2 0.25 1 4 -0.5 -0.5 10.5 -0.5 10.5 8.5 -0.5 8.5" & vbLf & "S4 2 0.25 1 3 0 0 10 0 10 8" & vbLf)
        ' Panel 2 repeats its first node as its fourth, and panel 4 lists only three nodes,
        ' matching the outlines S2 and S4 above.
        File.WriteAllText(Path.Combine(folder, "geometry_nodes.$"), nodes & " SLAB PANEL NODES" & vbLf & "4" & vbLf & "1 9 10 11 12" & vbLf & "2 5 6 7 5" & vbLf & "3 1 2 3 4" & vbLf & "4 13 14 16" & vbLf)
        form = Sample.OpenForm(folder)
        form.Check5.Checked = True
        Tick(form, "Timer1")
        ' Check5 must still be ticked, because a failed frame unticks it, as the failed-frame test
        ' shows.
        Assert.True(form.Check5.Checked)
        ' S2 loses its repeated corner and S4 keeps its three, so the four Slab_ModeShape blocks
        ' are expected to hold 4, 3, 4 and 3 vertices.
        Assert.Equal({4, 3, 4, 3}, Enumerable.Range(1, 4).Select(Function(i) CType(form.Viewport1.Blocks("Slab_ModeShape" & i).Entities(0), Mesh).Vertices.Length))
        form.Check5.Checked = False
        form.Close()
    End Sub

    <Fact>
    Public Sub TwoTimer1TicksGiveDifferentAmplitudesAndReplaceTheFrame()
        Dim form = Sample.OpenForm()
        form.Check5.Checked = True
        Tick(form, "Timer1")
        Dim a1 As Single = FormField(form, "maxAmplitude")
        Tick(form, "Timer1")
        ' A second tick must change the amplitude, so consecutive frames differ.
        Assert.NotEqual(a1, CSng(FormField(form, "maxAmplitude")))

        ' One reference per mode-shape block, the building hidden, the mode shape shown.
        Dim refs = form.Viewport1.Entities.OfType(Of BlockReference)().Select(Function(r) r.BlockName).ToList()
        ' Exactly one reference per block proves each frame replaces the previous frame's
        ' references instead of adding more.
        Assert.Equal(1, refs.Where(Function(n) n = "Slab_ModeShape1").Count())
        Assert.Equal(1, refs.Where(Function(n) n = "Col_Mode_Shape 8").Count())
        Assert.False(Sample.BlockShown(form, "Column 1"))
        Assert.True(Sample.BlockShown(form, "Col_Mode_Shape 8"))
        form.Check5.Checked = False
        form.Close()
    End Sub

    <Fact>
    Public Sub UntickingAnimateRemovesTheModeShapeAndShowsTheBuilding()
        Dim form = Sample.OpenForm()
        form.Check5.Checked = True
        Tick(form, "Timer1")
        form.Check5.Checked = False

        ' Unticking must stop Timer1, delete the slab mode-shape block and every Col_Mode_Shape
        ' reference, and show the building's columns again.
        Assert.False(form.Timer1.Enabled)
        Assert.Null(form.Viewport1.Blocks("Slab_ModeShape1"))
        Assert.Empty(form.Viewport1.Entities.OfType(Of BlockReference)().Where(Function(r) r.BlockName.StartsWith("Col_Mode_Shape")))
        Assert.True(Sample.BlockShown(form, "Column 1"))
        form.Close()
    End Sub

    <Fact>
    Public Sub WithoutModeFilesAnimateDoesNotStart()
        Dim folder = Sample.CopyOf({"temporarybackup.$", "3dViewParam.$", "geometry_nodes.$"})
        Dim form = Sample.OpenForm(folder)
        ' No eigen file was copied, so no modes are listed, and ticking Animate then leaves Timer1
        ' off.
        Assert.Equal(0, form.Combo1.Items.Count)
        form.Check5.Checked = True
        Assert.False(form.Timer1.Enabled)
        form.Close()
    End Sub

    <Fact>
    Public Sub AFailedFrameStopsTheAnimationAndShowsTheBuilding()
        ' geometry_nodes.$ cut after the geometry line groups' count: the slabs' frame fails.
        Dim folder = Sample.CopyOf({"temporarybackup.$", "3dViewParam.$", "eigen1.$"})
        Dim lines = File.ReadAllLines(Path.Combine(Sample.Folder, "geometry_nodes.$")).ToList()
        File.WriteAllLines(Path.Combine(folder, "geometry_nodes.$"), lines.Take(lines.IndexOf(" GEOMETRY LINE GROUPS") + 2))
        Dim form = Sample.OpenForm(folder)
        form.Check5.Checked = True
        ' Timer1 still starts, because the cut file only fails once a frame is built; that first
        ' tick must untick Check5, stop the timer and show the building.
        Assert.True(form.Timer1.Enabled)
        Tick(form, "Timer1")

        Assert.False(form.Check5.Checked)
        Assert.False(form.Timer1.Enabled)
        Assert.True(Sample.BlockShown(form, "Column 1"))
        form.Close()
    End Sub

    <Fact>
    Public Sub OpeningAModelStopsTheAnimations()
        Dim form = Sample.OpenForm()
        form.Check5.Checked = True
        Tick(form, "Timer1")
        form.Check9.Checked = True
        ' Points the application at the second sample folder, so LoadModelView opens a different
        ' model, one with a Tendon 1 block.
        General.PathBRANORIOapp = Sample.FolderPT
        form.LoadModelView()

        ' Or on Booleans is False only when both operands are False, so each assert checks that
        ' both animations stopped.
        Assert.False(form.Check5.Checked Or form.Check9.Checked)
        Assert.False(form.Timer1.Enabled Or form.Timer2.Enabled)
        Assert.Null(form.Viewport1.Blocks("Slab_ModeShape1"))
        Assert.True(Sample.BlockShown(form, "Tendon 1"))
        form.Close()
    End Sub

    <Fact>
    Public Sub BuildShowsOnlyTheLowestLevelAfterItsFirstTickThenGrowsToCombo4()
        Dim form = Sample.OpenForm()
        ' With Combo4 at index 1, the build grows over two frames, level 2 and then level 1,
        ' before starting again.
        form.Combo4.SelectedIndex = 1
        form.Check9.Checked = True
        Tick(form, "Timer2")
        Assert.True(Sample.BlockShown(form, "Column 1"))      ' level 2 (Ground)
        Assert.False(Sample.BlockShown(form, "Column 5"))     ' level 1
        Assert.False(Sample.BlockShown(form, "Beam 3"))       ' level 0

        Tick(form, "Timer2")
        Assert.True(Sample.BlockShown(form, "Column 5"))
        Assert.False(Sample.BlockShown(form, "Beam 3"))
        ' Past Combo4's level it starts again from the lowest.
        Tick(form, "Timer2")
        Assert.False(Sample.BlockShown(form, "Column 5"))
        form.Check9.Checked = False
        form.Close()
    End Sub

    <Fact>
    Public Sub UntickingBuildRestoresTheChosenRange()
        Dim form = Sample.OpenForm()
        form.Combo2.SelectedIndex = 1
        form.Check9.Checked = True
        Tick(form, "Timer2")
        form.Check9.Checked = False

        Assert.False(form.Timer2.Enabled)
        ' After unticking, the combos must hold the range chosen before the build, and the blocks
        ' must match that range, not the last frame.
        Assert.Equal(1, form.Combo2.SelectedIndex)
        Assert.Equal(2, form.Combo3.SelectedIndex)
        Assert.True(Sample.BlockShown(form, "Column 5"))
        Assert.False(Sample.BlockShown(form, "Beam 3"))
        form.Close()
    End Sub

    <Fact>
    Public Sub AClockwiseTriangleWithACornerAtTheOriginIsFoundClockwise()
        ' The mode-shape slabs reverse a clockwise outline before meshing it.
        General.UNITS = 0
        ' Units and make_zero are set before the call. Four points are passed with a count of 3
        ' because the last point repeats the first. Going from (0,0) to (0,8) to (10,0) gives a
        ' shoelace sum of -80, which is clockwise.
        Numerics.make_zero()
        Dim clockwise As Boolean
        Numerics.isPolygoneClockwise(3, {New PointF(0, 0), New PointF(0, 8), New PointF(10, 0), New PointF(0, 0)}, clockwise)
        Assert.True(clockwise)
    End Sub
End Class
