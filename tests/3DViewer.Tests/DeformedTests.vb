Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

''' <summary>
''' Each test ticks CheckBox1 to build the deformed shape. It then compares the moved geometry with
''' the sample's displacement rows times the form's scale_factor, or checks which undeformed and
''' deformed blocks are shown.
''' </summary>
Public Class DeformedTests

    ''' <summary>Row (1-based, levels from the top) of load case 1 in the sample's displ.$: dx, dy, dz.</summary>
    Private Function Displacement(ByVal row As Integer) As Double()
        ' The line index is 1 + row, so row 1 is the file's third line and the first two lines are
        ' skipped. Fields are comma-separated; words(0) is passed over and words 1 to 3 give dx,
        ' dy and dz, with Val returning 0 for text it cannot read.
        Dim words = File.ReadAllLines(Path.Combine(Sample.Folder, "displ.$"))(1 + row).Split(","c)
        Return {Val(words(1)), Val(words(2)), Val(words(3))}
    End Function

    Private Function Tick(ByVal form As Form_EyeShot3D) As Single
        ' scale_factor is read only after the tick, since the test expects ticking to set it (the
        ' callers assert it is positive).
        form.CheckBox1.Checked = True
        Return CSng(Sample.FormField(form, "scale_factor"))
    End Function

    <Fact>
    Public Sub DeformedTriangleVertexMovesByDisplacementTimesScale()
        Dim form = Sample.OpenForm()
        Dim scale = Tick(form)
        Assert.True(scale > 0)

        ' Element 3 of mesh01.$ (Level_1 = LEVELS(2)) is nodes 1 2 12; node 12 lies at (5, 0) and
        ' is row StartingNodalPointNo 15 + 12 - 1 = 26 of displ.$.
        Dim d = Displacement(26)
        ' A nonzero dz makes the Z check below a real test of movement rather than a match of two
        ' zeros.
        Assert.NotEqual(0.0, d(2))
        ' The block array is indexed by group, and index 2 is the Level_1 group. Entities(2) is
        ' element 3 of mesh01.$ counted from zero, and Vertices(2) is its third node, node 12.
        Dim triangle = CType(CType(Sample.FormField(form, "b_slab_deformed_triangle"), myBlock())(2).Entities(2), Triangle)
        Assert.Equal(5 + d(0) * scale, triangle.Vertices(2).X, 4)
        Assert.Equal(0 + d(1) * scale, triangle.Vertices(2).Y, 4)
        ' Worked case: node 12 sits at z 3 (Level_1), so the vertex lands at 3 + dz × scale, and
        ' likewise x 5 + dx × scale and y 0 + dy × scale.
        Assert.Equal(3 + d(2) * scale, triangle.Vertices(2).Z, 4)
        ' In the deformed view the deformed slab replaces the normal slab group block for the same
        ' level.
        Assert.True(Sample.BlockShown(form, "Deformed slab 2"))
        Assert.False(Sample.BlockShown(form, "SlabMeshGroup 2"))
        form.Close()
    End Sub

    <Fact>
    Public Sub ColumnJoinsTheMovedNodesAtItsEnds()
        Dim form = Sample.OpenForm()
        Dim scale = Tick(form)
        ' Column 5 (Level_1, at (0, 0)) stands on node 10 of Level_1 (row 24) and reaches node 9
        ' of the roof (row 9).
        Dim column = CType(form.Viewport1.Blocks("Deformed column 5").Entities(0), Line)
        ' The column stands at (0, 0), so its X ends are the displacement times the scale alone.
        ' Its Z ends start from the level elevations 3 and 6.
        Dim bottom = Displacement(24), top = Displacement(9)
        Assert.Equal(bottom(0) * scale, column.StartPoint.X, 4)
        Assert.Equal(3 + bottom(2) * scale, column.StartPoint.Z, 4)
        Assert.Equal(top(0) * scale, column.EndPoint.X, 4)
        Assert.Equal(6 + top(2) * scale, column.EndPoint.Z, 4)
        form.Close()
    End Sub

    <Fact>
    Public Sub DriftOutlineMovesByTheLevelsDrift()
        Dim form = Sample.OpenForm()
        Dim scale = Tick(form)
        ' RadioButton14 switches the slabs from the deformed mesh to the drift outline.
        form.RadioButton14.Checked = True

        ' hdispl00.$ (the roof, LEVELS(3)), load case 1: the largest corner drifts are 0.0044 in X
        ' and 0.0022 in Y.
        Dim moved = CType(form.Viewport1.Blocks("Drift outline 3").Entities(0), LinearPath)
        Dim wire = CType(form.Viewport1.Blocks("Undeformed slab 3").Entities(0), LinearPath)
        ' Differences to the undeformed wire are compared, so the slab's own corner position drops
        ' out; Z must match because drift moves the outline only in plan.
        Assert.Equal(0.0044 * scale, moved.Vertices(0).X - wire.Vertices(0).X, 4)
        Assert.Equal(0.0022 * scale, moved.Vertices(0).Y - wire.Vertices(0).Y, 4)
        Assert.Equal(wire.Vertices(0).Z, moved.Vertices(0).Z, 4)
        Assert.True(Sample.BlockShown(form, "Drift outline 3"))
        Assert.False(Sample.BlockShown(form, "Deformed slab 3"))
        form.Close()

        ' With Mesh2009 0 the roof's drift is read at the corners of its slab alike (SLABS: the
        ' four slabs PRESSURES names, one on the roof).
        Dim folder = Sample.CopyOf(Directory.GetFiles(Sample.Folder).Select(Function(f) Path.GetFileName(f)).ToArray())
        Dim model = Path.Combine(folder, "temporarybackup.$")
        ' Four slab lines on levels 0, 1, 2 and 2, each with the same four-corner rectangle from
        ' (-0.5, -0.5) to (10.5, 8.5).
        Dim slabs = {0, 1, 2, 2}.Select(Function(l) "S " & l & " 0.2 1 4 -0.5 -0.5 10.5 -0.5 10.5 8.5 -0.5 8.5")
        ' The mesh switch is turned off and a SLABS section with count 4 is appended, so the drift
        ' must come from the slab corners instead of the mesh.
        File.WriteAllText(model, File.ReadAllText(model).Replace("Mesh2009 1", "Mesh2009 0") & "SLABS" & vbLf & "4" & vbLf & String.Join(vbLf, slabs) & vbLf)
        form = Sample.OpenForm(folder)
        scale = Tick(form)
        form.RadioButton14.Checked = True
        moved = CType(form.Viewport1.Blocks("Drift outline 3").Entities(0), LinearPath)
        wire = CType(form.Viewport1.Blocks("Undeformed slab 3").Entities(0), LinearPath)
        Assert.Equal(0.0044 * scale, moved.Vertices(0).X - wire.Vertices(0).X, 4)
        Assert.Equal(0.0022 * scale, moved.Vertices(0).Y - wire.Vertices(0).Y, 4)
        form.Close()
        ' The deletion runs only after the form is closed.
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub UntickingTheUndeformedShapeHidesTheWireframe()
        Dim form = Sample.OpenForm()
        Tick(form)
        ' CheckBox8 adds the undeformed wireframe of columns and slabs beside the deformed shape.
        form.CheckBox8.Checked = True
        Assert.True(Sample.BlockShown(form, "Undeformed column 1"))
        Assert.True(Sample.BlockShown(form, "Undeformed slab 2"))

        ' Unticking hides only the wireframe; the deformed column stays shown.
        form.CheckBox8.Checked = False
        Assert.False(Sample.BlockShown(form, "Undeformed column 1"))
        Assert.False(Sample.BlockShown(form, "Undeformed slab 2"))
        Assert.True(Sample.BlockShown(form, "Deformed column 1"))
        form.Close()
    End Sub

    <Fact>
    Public Sub UntickingDeformedShowsTheBuildingAgain()
        Dim form = Sample.OpenForm()
        Tick(form)
        ' While the deformed shape is ticked, the normal column block is hidden.
        Assert.False(Sample.BlockShown(form, "Column 1"))

        ' Unticking restores the building and hides both the deformed columns and the deformed
        ' slabs.
        form.CheckBox1.Checked = False
        Assert.True(Sample.BlockShown(form, "Column 1"))
        Assert.False(Sample.BlockShown(form, "Deformed column 1"))
        Assert.False(Sample.BlockShown(form, "Deformed slab 1"))
        form.Close()
    End Sub

    <Fact>
    Public Sub WithoutDisplacementsNothingIsBuilt()
        ' Only the model and the view parameters are copied, so the folder has no displ.$ file,
        ' and ticking builds no deformed blocks; the lookup gives Nothing.
        Dim folder = Sample.CopyOf({"temporarybackup.$", "3dViewParam.$"})
        Dim form = Sample.OpenForm(folder)
        Tick(form)
        Assert.Null(form.Viewport1.Blocks("Deformed column 1"))

        ' Unticking must still bring the building back even though nothing deformed was built.
        form.CheckBox1.Checked = False
        Assert.True(Sample.BlockShown(form, "Column 1"))
        form.Close()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub MeshReadReportsAMissingMeshAndFillsEachLevelsOwnGroups()
        Dim folder = Sample.CopyOf({"temporarybackup.$"})
        ' MeshRead looks for its files under PathBRANORIOapp, so it is pointed at the copy.
        General.PathBRANORIOapp = folder
        FileIO.ReadModel(Path.Combine(folder, "temporarybackup.$"))
        ' The one-argument form reads the level of ilevelComboindex; this folder has no mesh file.
        General.ilevelComboindex = 0
        Dim ierr As Integer = 0
        ' ierr is passed by reference and comes back 1 when the level's mesh file is absent.
        FileIO.MeshRead(ierr)
        Assert.Equal(1, ierr)

        ' Above grade one mesh.$ holds level 1's group; its LevelINDEX is 2 and it follows the
        ' group of level 0 (LevelINDEX 1).
        File.WriteAllLines(Path.Combine(folder, "mesh.$"), {"Mesh", "3 1", "Above grade", "1 0 0", "2 4 0", "3 0 3", "1 1 2 3", "SLAB Mesh Group", "1", "1, 1", "1, 1", "0"})
        ' programType and the slab groups are shared General state. programType is set back to 1
        ' before the asserts, so a failing assert still leaves it restored for other tests.
        General.programType = 3
        General.NSlabMeshGroup = 2
        ReDim General.SlabMeshGroups(2)
        General.SlabMeshGroups(1).LevelINDEX = 1
        General.SlabMeshGroups(2).LevelINDEX = 2
        ' The two-argument form reads the given level (1), and its group is the one with
        ' LevelINDEX 2.
        FileIO.MeshRead(1, ierr)
        General.programType = 1
        Assert.Equal(6.0!, General.SlabMeshGroups(2).area)
        ' Group 1 belongs to level 0, which was not read, so it keeps no elements.
        Assert.Equal(0, General.SlabMeshGroups(1).nelement)
        Directory.Delete(folder, True)
    End Sub
End Class
