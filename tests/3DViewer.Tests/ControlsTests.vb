Imports System.Drawing.Printing
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics

''' <summary>
''' Each test opens a model through Sample.OpenForm and sets form controls as a user would. It then
''' checks the viewport blocks, entities or form fields that those controls change, and closes the
''' form, so each test starts from a freshly loaded form.
''' </summary>
Public Class ControlsTests

    <Fact>
    Public Sub RangeGuardAndTransparencyFollowTheControls()
        Dim form = Sample.OpenForm()
        ' While the Load runs (FormLoading) a change of the range does nothing.
        form.FormLoading = True
        ' The guard is cleared before Combo3 is changed; while FormLoading stayed True the later
        ' range change would be ignored too, and Beam 3 could not be seen to hide.
        form.Combo2.SelectedIndex = 1
        Assert.True(Sample.BlockShown(form, "Beam 3"))
        form.FormLoading = False

        ' Index 1 of Combo3 narrows the level range so that Beam 3's level falls outside it.
        form.Combo3.SelectedIndex = 1
        Assert.False(Sample.BlockShown(form, "Beam 3"))
        form.Check10.Checked = True
        ' With Check10 ticked, the trackbar value is taken as the alpha of the beam's colour, so
        ' 60 becomes Color.A = 60 on the block's first entity.
        form.TrackBar1.Value = 60
        Assert.Equal(60, form.Viewport1.Blocks("Beam 3").Entities(0).Color.A)
        form.CheckBox2.Checked = False
        ' The ground is kept in the form's m_ground field; CheckBox2 drives only its Visible flag.
        Assert.False(CType(Sample.FormField(form, "m_ground"), Quad).Visible)
        form.Close()
    End Sub

    <Fact>
    Public Sub SlabThicknessLegendColoursEachGroup()
        Dim form = Sample.OpenForm()
        form.CheckBox13.Checked = True
        ' Thicknesses 0.2, 0.25, 0.15 and the ribbed roof; the void has none.
        Assert.True(form.DataGridView1.Visible)
        ' The legend lists thicknesses in ascending order with three decimals, and the ribbed
        ' group comes last.
        Assert.Equal({"0.150", "0.200", "0.250", "Ribbed"}, form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
        Dim row020 = form.DataGridView1.Rows(1).Cells(1).Style.BackColor
        ' Both sides are forced to alpha 255, so only the RGB of the 0.200 swatch and the entity
        ' colour of SlabMeshGroup 2 are compared, whatever the transparency.
        Assert.Equal(Color.FromArgb(255, row020).ToArgb(), Color.FromArgb(255, form.Viewport1.Blocks("SlabMeshGroup 2").Entities(0).Color).ToArgb())
        form.CheckBox13.Checked = False
        Assert.False(form.DataGridView1.Visible)
        form.Close()

        ' Another model lists only its own thickness.
        form = Sample.OpenForm(Sample.FolderPT)
        form.CheckBox13.Checked = True
        ' The legend is rebuilt from the model just loaded, so groups of the previous form do not
        ' carry over.
        Assert.Equal({"0.250"}, form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
        form.Close()
    End Sub

    <Fact>
    Public Sub PerspectiveBoxSetsTheCamera()
        Dim form = Sample.OpenForm()
        form.Check51.Checked = False
        Assert.Equal(projectionType.Orthographic, form.Viewport1.Camera.ProjectionMode)
        form.Check51.Checked = True
        ' Check51 chooses the camera projection: unticked gives orthographic, ticked gives
        ' perspective.
        Assert.Equal(projectionType.Perspective, form.Viewport1.Camera.ProjectionMode)
        form.Close()
    End Sub

    <Fact>
    Public Sub ElementBoxesShowElementsAndLabels()
        Dim form = Sample.OpenForm()
        form.Check2.Checked = False
        Assert.False(Sample.BlockShown(form, "Beam 1"))
        form.Check4.Checked = False
        Assert.False(Sample.BlockShown(form, "Column 1"))
        form.Check22.Checked = True
        Dim beamLabels = CType(Sample.FormField(form, "m_beam_label"), myLeaderAndText())
        Assert.True(beamLabels(1).Visible)
        ' TrackBar5 sets the alpha of every vertical element kind in the list, not only columns:
        ' 90 becomes Color.A on each.
        form.TrackBar5.Value = 90
        For Each name In {"Column 1", "InclinedColumn 1", "Pile 1", "Spring 1"}
            Assert.Equal(90, form.Viewport1.Blocks(name).Entities(0).Color.A)
        Next
        ' The bracing has its own trackbar; 70 is combined with the brace's RGB (150, 60, 150) to
        ' give the expected ARGB.
        form.TrackBar4.Value = 70
        Dim brace = form.Viewport1.Blocks("Bracing 1").Entities(0)
        Assert.Equal(colorMethodType.byEntity, brace.ColorMethod)   ' drawn in its own colour
        Assert.Equal(Color.FromArgb(70, 150, 60, 150).ToArgb(), brace.Color.ToArgb())
        form.Close()
    End Sub

    <Fact>
    Public Sub LoadBoxesShowTheLoadsOfTheChosenCase()
        Dim form = Sample.OpenForm()
        form.CheckBox4.Checked = True
        Dim lineLoads = CType(Sample.FormField(form, "b_LL"), myBlock())
        Dim case1 = lineLoads.Skip(1).First(Function(b) b.loadCaseNo = 1)
        Dim case2 = lineLoads.Skip(1).First(Function(b) b.loadCaseNo = 2)
        Assert.True(case1.Entities(0).Visible)
        Assert.False(case2.Entities(0).Visible)
        form.ComboBox1.SelectedIndex = 1
        Assert.False(case1.Entities(0).Visible)
        Assert.True(case2.Entities(0).Visible)
        form.Close()
    End Sub

    <Fact>
    Public Sub SaveImagePrintAndEscape()
        Dim form = Sample.OpenForm()
        Dim png = Path.Combine(Path.GetTempPath(), "3dview_test.png")
        ' The old file is deleted first, so reading the bitmap proves that SaveViewImage wrote it
        ' in this run.
        File.Delete(png)
        form.SaveViewImage(png)
        Using image As New Bitmap(png)
            Assert.Equal(form.Viewport1.Width, image.Width)
        End Using

        ' A page draws the view's screenshot fitted to its margins.
        Using page As New Bitmap(400, 400), g = Graphics.FromImage(page)
            g.Clear(Color.Black)
            ' The print handler is called directly on a 400 by 400 page whose margin rectangle
            ' starts at (50, 50). Pixel (20, 20) lies outside the margins and must stay black;
            ' (60, 60) lies inside and must be painted.
            Sample.CallForm(form, "m_PrintScreenShot_PrintPage", form, New PrintPageEventArgs(g, New Rectangle(50, 50, 300, 300), New Rectangle(0, 0, 400, 400), New PageSettings()))
            Assert.Equal(1, Sample.FormField(form, "m_PagesPrinted"))
            Assert.Equal(Color.Black.ToArgb(), page.GetPixel(20, 20).ToArgb())
            Assert.NotEqual(Color.Black.ToArgb(), page.GetPixel(60, 60).ToArgb())
        End Using

        Sample.CallForm(form, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        ' Escape may either dispose or hide the form, so either outcome passes.
        Assert.True(form.IsDisposed Or Not form.Visible)
    End Sub
End Class
