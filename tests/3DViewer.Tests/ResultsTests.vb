Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class ResultsTests

    ''' <summary>The contour meshes in the viewport.</summary>
    Private Function Contours(ByVal form As Form_EyeShot3D) As List(Of Mesh)
        Return form.Viewport1.Entities.OfType(Of Mesh).Where(Function(m) m.LayerIndex = ResultShow.SurfaceLayer).ToList()
    End Function

    ''' <summary>The deflections (-dz, or minus another column) of block `block` (0-based) of a sample file like displ.$, all nodes.</summary>
    Private Function Deflections(ByVal fileName As String, ByVal block As Integer, Optional ByVal column As Integer = 3) As List(Of Double)
        Dim lines = File.ReadAllLines(Path.Combine(Sample.Folder, fileName))
        Dim total = 47
        Return lines.Skip(block * (2 + total) + 2).Take(total).Select(Function(l) -Val(l.Split(","c)(column))).ToList()
    End Function

    ''' <summary>Shows the deflection of a load case (radio 7) or combination (radio 8), as Show does.</summary>
    Private Function ShowDeflection(ByVal combination As Boolean, ByVal index As Integer) As Form_EyeShot3D
        Dim form = Sample.OpenForm()
        If combination Then form.RadioButton8.Checked = True Else form.RadioButton7.Checked = True
        form.InputComboBox1.SelectedIndex = 0
        form.ComboBox2.SelectedIndex = index
        Sample.CallForm(form, "ShowNodalResults")
        Return form
    End Function

    <Fact>
    Public Sub ShowColoursTheExtremesWithTheEndBandsAndTheLegendShowsThem()
        Dim form = ShowDeflection(False, 0)
        Assert.Equal(3, Contours(form).Count)

        ' A vertex's height above its level is its value; its colour packed as RGB.
        Dim vertices = Contours(form).SelectMany(Function(m) m.Vertices.Cast(Of PointRGB).Select(Function(p) Tuple.Create(p.Z - CSng(m.EntityData), RGB(p.R, p.G, p.B)))).ToList()
        Dim top = vertices.OrderByDescending(Function(v) v.Item1).First()
        Dim bottom = vertices.OrderBy(Function(v) v.Item1).First()
        Assert.Equal(CInt(ResultShow.CTRange(1, 2)), top.Item2)
        Assert.Equal(CInt(ResultShow.CTRange(ResultShow.NCTRange, 2)), bottom.Item2)
        Assert.NotEqual(top.Item2, bottom.Item2)

        ' Load case 1 of displ.$, in mm.
        Dim data = Deflections("displ.$", 0)
        Assert.True(form.Legend0.Visible)
        Assert.Equal(data.Max() * 1000, form.Legend0.Max, 2)
        Assert.Equal(data.Min() * 1000, form.Legend0.Min, 2)

        ' Load case 2: its block follows case 1's values; the legend and the heights are its own.
        form.ComboBox2.SelectedIndex = 1
        Sample.CallForm(form, "ShowNodalResults")
        Dim data2 = Deflections("displ.$", 1)
        Assert.Equal(data2.Max() * 1000, form.Legend0.Max, 2)
        Assert.Equal(data2.Max(), Contours(form).Max(Function(m) m.Vertices.Max(Function(p) p.Z) - CSng(m.EntityData)), 4)

        ' Load case 1 again under a culture whose decimal separator is a comma.
        form.ComboBox2.SelectedIndex = 0
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Sample.CallForm(form, "ShowNodalResults")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(3, Contours(form).Count)
        Assert.Equal(data.Max() * 1000, form.Legend0.Max, 2)
        Assert.Equal(data.Max(), Contours(form).Max(Function(m) m.Vertices.Max(Function(p) p.Z) - CSng(m.EntityData)), 4)
        form.Close()
    End Sub

    <Fact>
    Public Sub TheLastCombinationShows()
        ' Its values end the file, and each level's last block is followed by the next level.
        Dim form = ShowDeflection(True, 1)
        Assert.Equal(3, Contours(form).Count)
        Assert.Equal(Deflections("displC.$", 1).Max() * 1000, form.Legend0.Max, 2)

        ' Mxx after it: the legend shows Mxx's own range (sign reversed, / 1000 as coloured).
        form.InputComboBox1.SelectedIndex = Array.IndexOf(Of String)(Sample.FormField(form, "contourNames"), "Moment Mxx")
        Sample.CallForm(form, "ShowNodalResults")
        Dim mxx = Deflections("smom2.$", 1, 1)
        Assert.Equal(mxx.Max() / 1000, form.Legend0.Max, 5)
        Assert.Equal(mxx.Min() / 1000, form.Legend0.Min, 5)
        form.Close()
    End Sub

    <Fact>
    Public Sub ClearLeavesNoContour()
        Dim form = ShowDeflection(False, 1)
        Dim others = form.Viewport1.Entities.Count - Contours(form).Count
        ResultShow.ClearColorSurfaceLayer()
        Assert.Empty(Contours(form))
        Assert.Equal(others, form.Viewport1.Entities.Count)
        Assert.False(form.Legend0.Visible)
        form.Close()
    End Sub

    <Fact>
    Public Sub AResultWithoutFilesShowsNothing()
        Dim form = ShowDeflection(False, 0)
        form.InputComboBox1.SelectedIndex = Array.IndexOf(Of String)(Sample.FormField(form, "contourNames"), "Soil pressure")
        Sample.CallForm(form, "ShowNodalResults")
        Assert.Empty(Contours(form))
        ' The last combination: its empty block ends at the next level's header, or at the end.
        form.RadioButton8.Checked = True
        form.ComboBox2.SelectedIndex = 1
        Sample.CallForm(form, "ShowNodalResults")
        Assert.Empty(Contours(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub EveryListedTypeWritesNodalResults()
        Dim form = Sample.OpenForm()
        Dim file = Path.Combine(Sample.Folder, "nodalResults.$")
        ' Show sizes the unit factors and result arrays first.
        Sample.CallForm(form, "SizeResultArrays")
        For Each type As ResultType In Sample.FormField(form, "contourTypes")
            IO.File.Delete(file)
            ResultShow.GenerateNoderesultFile(type)
            Assert.True(IO.File.Exists(file), type.ToString())
        Next
        form.Close()

        ' Mode shapes: eigen1.$ holds a row per node of the model; each level writes its own rows.
        Dim folder = Sample.CopyOf({"temporarybackup.$", "3dViewParam.$"})
        IO.File.WriteAllLines(Path.Combine(folder, "eigen1.$"), {"1", "0.452", "0.03", "0.02", "0.81"}.Concat(Enumerable.Range(1, 47).Select(Function(n) n & ", " & n & ", 0, 0")))
        form = Sample.OpenForm(folder)
        ResultShow.GenerateNoderesultFile(ResultType.ModeShape)
        ' Level 1 (Ground) holds nodes 36 to 47.
        Assert.Equal(String.Join(",", Enumerable.Range(36, 12)), IO.File.ReadAllLines(Path.Combine(folder, "nodalResults.$"))(2))
        form.Close()
    End Sub

    <Fact>
    Public Sub TrackBarScalesTheSurfaceHeight()
        Dim form = ShowDeflection(False, 0)
        Dim mesh = Contours(form).First()
        Dim height = mesh.Vertices.Max(Function(p) p.Z) - CSng(mesh.EntityData)
        form.TrackBar6.Value = 3
        Assert.Equal(3 * height, mesh.Vertices.Max(Function(p) p.Z) - CSng(mesh.EntityData), 4)
        Assert.Equal("x3", form.Label15.Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub SwitchingToCombinationsListsTheirLabels()
        Dim form = Sample.OpenForm()
        form.RadioButton7.Checked = True
        Assert.Equal("2: Live load", form.ComboBox2.Items(1).Text)

        form.RadioButton8.Checked = True
        Assert.Equal(2, form.ComboBox2.Items.Count)
        Assert.Equal("1: ULS 1.2G+1.5Q", form.ComboBox2.Items(0).Text)
        Assert.Equal("2: SLS G+Q", form.ComboBox2.Items(1).Text)
        form.Close()
    End Sub
End Class
