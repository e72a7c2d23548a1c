Imports devDept.Eyeshot.Entities

Public Class ElementsTests

    <Fact>
    Public Sub EachElementKindIsBuiltAtItsLevel()
        Dim form = Sample.OpenForm()
        Dim level = Function(name As String) CType(form.Viewport1.Blocks(name), myBlock).levelIndex

        Assert.Equal(1, level("InclinedColumn 1"))
        Assert.Equal(2, level("Pile 1"))
        Assert.Equal(2, level("Spring 1"))
        Assert.Equal(2, level("Bracing 1"))
        Assert.Equal(2, level("Soil 5"))               ' the slab group in contact with the soil
        Assert.Null(form.Viewport1.Blocks("Soil 1"))   ' not in contact
        Assert.Equal(0, level("GeometryLineGroup 2"))
        Assert.Equal(0, level("LevelLine 3"))          ' LEVELS(3), the roof

        ' The inclined column leans from (7, 8) at 3 m to (8.5, 8) at 6 m; the pile hangs 8 m.
        Dim inclined = CType(form.Viewport1.Blocks("InclinedColumn 1").Entities(0), Mesh)
        Assert.Equal(8.65, inclined.Vertices.Where(Function(p) p.Z > 5.9).Max(Function(p) p.X), 3)
        Assert.Equal(6.85, inclined.Vertices.Where(Function(p) p.Z < 3.1).Min(Function(p) p.X), 3)
        Assert.Equal(-8.0, form.Viewport1.Blocks("Pile 2").Entities(0).GetPoints().Min(Function(p) p.Z), 3)
        ' The brace spans one storey: from (5, 8) at 0 m to (10, 8) at 3 m.
        Dim brace = CType(form.Viewport1.Blocks("Bracing 1").Entities(0), Line)
        Assert.Equal(3.0, brace.EndPoint.Z - brace.StartPoint.Z, 3)
        form.Close()
    End Sub

    <Fact>
    Public Sub LevelLinesFollowHeightLabels()
        Dim form = Sample.OpenForm()
        Assert.True(Sample.BlockShown(form, "LevelLine 2"))
        Dim labels = CType(Sample.FormField(form, "m_level_labels"), devDept.Eyeshot.Labels.TextOnly(,))
        ' Range Roof to Roof: Level_1 loses its line and both labels.
        form.Combo3.SelectedIndex = 0
        Assert.False(Sample.BlockShown(form, "LevelLine 2"))
        Assert.False(labels(2, 1).Visible Or labels(2, 2).Visible)
        Assert.True(labels(3, 1).Visible)
        form.Check52.Checked = False
        Sample.CallForm(form, "update_visibility", 15)
        Assert.False(Sample.BlockShown(form, "LevelLine 3"))
        Assert.False(labels(3, 1).Visible Or labels(2, 1).Visible)
        form.Close()
    End Sub

    <Fact>
    Public Sub GroundFollowsShowGround()
        Dim form = Sample.OpenForm()
        Dim ground = CType(Sample.FormField(form, "m_ground"), Quad)
        Assert.True(ground.Visible)
        form.CheckBox2.Checked = False
        Sample.CallForm(form, "update_visibility", 16)
        Assert.False(ground.Visible)
        form.Close()

        ' A slab from (20, 20) to (30, 28) with Mesh2009 0 and a geometry line group: the ground
        ' is a fifth (+ 1 m) larger than the slab and keeps clear of the origin.
        Dim folder = Sample.CopyOf({"3dViewParam.$"})
        File.WriteAllText(Path.Combine(folder, "temporarybackup.$"), String.Join(vbLf, {"RCB 1.0", "SETTINGS", "1", "Mesh2009 0", "LEVELS", "2", "Ground 0 3 0 0", "Roof 3 0 0 0",
            "SLABS", "1", "S1 0 0.2 1 4 20 20 30 20 30 28 20 28", "GEOMETRYLINEGROUPS", "1", "GL1 0 1 4 20 20 30 20 30 28 20 28", ""}))
        form = Sample.OpenForm(folder)
        ground = CType(Sample.FormField(form, "m_ground"), Quad)
        Assert.Equal(17.0, ground.Vertices.Min(Function(p) p.X), 3)
        Assert.Equal(17.4, ground.Vertices.Min(Function(p) p.Y), 3)
        form.Close()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub CoreWallsTakeTheCoreColour()
        Dim form = Sample.OpenForm()
        Dim core = Color.FromArgb(255, CType(Sample.FormField(form, "wall_core_color"), Color))
        form.Check33.Checked = True
        Sample.CallForm(form, "update_color", 2, "")
        ' Walls 1 and 2 are in the core's wall groups; wall 3 is not.
        Assert.Equal(core, form.Viewport1.Blocks("Wall1").Entities(0).Color)
        Assert.Equal(core, form.Viewport1.Blocks("Wall2").Entities(0).Color)
        Assert.NotEqual(core, form.Viewport1.Blocks("Wall3").Entities(0).Color)
        form.Close()
    End Sub
End Class
