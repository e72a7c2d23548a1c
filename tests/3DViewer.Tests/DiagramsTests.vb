Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class DiagramsTests

    ''' <summary>The entities on the diagrams' layer.</summary>
    Private Shared Function Diagrams(ByVal form As Form_EyeShot3D) As List(Of Entity)
        Return form.Viewport1.Entities.Where(Function(e) e.LayerIndex = General.Layer_InternalForceDiagram).ToList()
    End Function

    ''' <summary>The sample's found column 2 and column 6 above it, with Mx alone ticked (load case 1).</summary>
    Private Shared Function OpenWithMxOnly() As Form_EyeShot3D
        Dim form = Sample.OpenForm()
        form.InputCheckBox3.Checked = False
        Return form
    End Function

    <Fact>
    Public Sub ViewParameter3OpensTheGroupWithTheDetailCaseDiagrams()
        Dim form = Sample.OpenForm()
        Assert.True(form.InputGroupHeader3.Collapsed)
        Assert.Empty(Diagrams(form))
        form.Close()

        General.ShowInternalForcesDiagram = True
        Try
            form = Sample.OpenForm()
            Application.DoEvents()
            Assert.False(form.InputGroupHeader3.Collapsed)
            Assert.NotEmpty(Diagrams(form))
            form.Close()
        Finally
            General.ShowInternalForcesDiagram = False
        End Try
    End Sub

    <Fact>
    Public Sub MomentChangingSignGivesTwoTrianglesMeetingAtMidHeight()
        ' column1.$: column 2 (level Ground, 0 to 3 m) has Mx 10 at the bottom and -10 at the top.
        Dim form = OpenWithMxOnly()
        Dim triangles = Diagrams(form).OfType(Of Triangle)().ToList()
        Assert.Equal(2, triangles.Count)
        For Each t In triangles
            Assert.Equal(10.0, t.Vertices(2).X, 3)
            Assert.Equal(0.0, t.Vertices(2).Y, 3)
            Assert.Equal(1.5, t.Vertices(2).Z, 3)
        Next
        form.Close()
    End Sub

    <Fact>
    Public Sub SingleSignMomentGivesOneQuad()
        ' Column 6 (Level_1, 3 to 6 m), found through column 2 at the same plan position: Mx 8 and 4.
        Dim form = OpenWithMxOnly()
        Dim quad = Assert.Single(Diagrams(form).OfType(Of Quad)())
        Assert.Equal(3.0, quad.Vertices.Min(Function(p) p.Z), 3)
        Assert.Equal(6.0, quad.Vertices.Max(Function(p) p.Z), 3)
        ' The value line is 8/10 of the widest diagram (InputTrackBar2 5 x 0.2 m) off the axis at the bottom.
        Assert.Equal(0.8, Point3D.Distance(quad.Vertices(0), quad.Vertices(1)), 3)
        form.Close()

        ' Members selected together that match each other are not added again: columns 2 and 6,
        ' the collinear walls 1 and 2, and inclined column 1 with a second one from its top end.
        Dim columns() As Integer = {0, 2, 6}, walls() As Integer = {0, 1, 2}, inclined() As Integer = {0, 1, 2}
        Dim nc = 2, nw = 2, ni = 2
        Module1.find_columns_aligned(nc, columns)
        Module1.find_walls_aligned(nw, walls)
        General.NCOL_INCLINED = 2
        ReDim Preserve General.COLUMNS_INCLINED(2)
        General.COLUMNS_INCLINED(2) = General.COLUMNS_INCLINED(1)
        General.COLUMNS_INCLINED(2).x1 = 8.5 : General.COLUMNS_INCLINED(2).x2 = 10
        Module1.find_columnsInc_aligned(ni, inclined)
        Assert.Equal({0, 2, 6}, columns.Take(nc + 1))
        Assert.Equal({0, 1, 2}, walls.Take(nw + 1))
        Assert.Equal({0, 1, 2}, inclined.Take(ni + 1))
    End Sub

    <Fact>
    Public Sub UntickedVxDrawsNothingForVx()
        Dim form = OpenWithMxOnly()
        form.InputCheckBox1.Checked = False
        form.InputCheckBox4.Checked = True
        Assert.NotEmpty(Diagrams(form))
        form.InputCheckBox4.Checked = False
        Assert.Empty(Diagrams(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub WallStressMeshTakesTheTopColourAtItsLargestSigmaY()
        Dim form = Sample.OpenForm()
        ' With no wall to plot yet, Wall Stresses draws nothing and leaves the side panel working.
        form.ResultTypeCombo.SelectedIndex = 1
        Assert.True(form.C1SplitterPanel2.Enabled)
        form.InputCheckBox9.Checked = True
        Assert.True(form.SigmaYYRadioButton.Checked)
        ' Wall 1 holds the largest sigma-y of load case 1 (0.4 MPa, w08f.$).
        Dim mesh = Diagrams(form).OfType(Of Mesh)().Single(Function(m) CStr(m.EntityData) = "w1")
        Dim sigmaY = General.WALLS(1).Vertices.Skip(1).Select(Function(v) v.sigmay(1)).ToList()
        Assert.Equal(0.4!, sigmaY.Max())
        Dim vertex = CType(mesh.Vertices(sigmaY.IndexOf(sigmaY.Max())), PointRGB)
        Dim top = ResultShow.GetRegionColor(1)
        Assert.Equal(top.ToArgb(), Color.FromArgb(vertex.R, vertex.G, vertex.B).ToArgb())
        Assert.Equal(255, CInt(vertex.R))
        ' The vertices are stored row by row, left to right, nx to a row, as the mesh takes them.
        Dim wall = General.WALLS(1)
        Dim nx = CInt(Math.Round(wall.length / wall.dx_FE_size)) + 2
        For Each row In wall.Vertices.Skip(1).Take(wall.n_vertices).Select(Function(v, i) New With {v.dx, .Row = i \ nx}).GroupBy(Function(v) v.Row)
            Dim dxs = row.Select(Function(v) v.dx).ToList()
            Assert.Equal(dxs.OrderBy(Function(d) d), dxs)
            Assert.Equal(wall.length, dxs.Last())
        Next

        ' A click on another stress radio redraws with that stress alone ticked.
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim radio = GetType(C1.Win.C1InputPanel.InputComponent).GetProperty("InnerControl", flags).GetValue(form.SigmaXXRadioButton)
        GetType(RadioButton).GetMethod("OnClick", flags).Invoke(radio, {EventArgs.Empty})
        Assert.False(form.SigmaYYRadioButton.Checked)
        Assert.Equal("σx (MPa)", form.Legend0.Title)

        ' Without fast reading, W1's top edge (Ground) and W2's bottom edge (Level_1 above it) share
        ' their average.
        form.fastReadingDataCheckbox.Checked = False
        Dim topOfW1 = General.WALLS(1).Vertices.First(Function(v) v.isBorderNode AndAlso v.borderlocation = PlaneDirection.top)
        Dim bottomOfW2 = General.WALLS(2).Vertices.First(Function(v) v.isBorderNode AndAlso v.borderlocation = PlaneDirection.bottom AndAlso v.dx = topOfW1.dx)
        Assert.Equal(bottomOfW2.sigmay(1), topOfW1.sigmay(1))
        Dim lastCombination = General.WALLS(3).InternalVertices(1).sigmay_comb(2)
        form.Close()

        ' w09f.$ listed by combination, then by wall: every wall still gets the last combination.
        Dim folder = Sample.CopyOf(Directory.GetFiles(Sample.Folder).Select(Function(f) Path.GetFileName(f)).ToArray())
        Dim w09 = File.ReadAllLines(Path.Combine(folder, "w09f.$"))
        File.WriteAllLines(Path.Combine(folder, "w09f.$"), w09.Select(Function(l, i) New With {l, .block = i \ 9}).OrderBy(Function(x) w09(9 * x.block).Split(" "c)(1)).Select(Function(x) x.l))
        form = Sample.OpenForm(folder)
        form.ResultTypeCombo.SelectedIndex = 1
        form.InputCheckBox9.Checked = True
        Assert.NotEqual(0.0!, lastCombination)
        Assert.Equal(lastCombination, General.WALLS(3).InternalVertices(1).sigmay_comb(2))
        form.Close()
    End Sub

    <Fact>
    Public Sub ValuesAboveAUsersNarrowerMaxTakeTheTopColour()
        ColorRange.SetColorPalet()
        ' The data reach 5; the user's range is 0 to 2, so 5 lies above the top bound.
        ResultShow.MinV = 0
        ResultShow.MaxV = 2
        ResultShow.getColorRange(ResultShow.MinV, ResultShow.MaxV)
        Assert.True(5 > ResultShow.CTRange(1, 1))
        Assert.Equal(ColorRange.GetColor_Color(2).ToArgb(), ResultShow.GetRegionColor(1).ToArgb())
        Assert.Equal(ColorRange.GetColor_Color(0).ToArgb(), ResultShow.GetRegionColor(ResultShow.NCTRange).ToArgb())
    End Sub
End Class
