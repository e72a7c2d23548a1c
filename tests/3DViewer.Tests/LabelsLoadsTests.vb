Imports devDept.Eyeshot.Entities

''' <summary>
''' Each test calls the form's label or load routines, by name or through its controls, and checks
''' the private label and block arrays that those routines fill. The tests also check how the tendon
''' profiles and the drape points are computed.
''' </summary>
Public Class LabelsLoadsTests

    ''' <summary>
    ''' The label arrays are private form fields, reached through Sample.FormField and cast to the
    ''' shared label type.
    ''' </summary>
    Private Shared Function Labels(ByVal form As Form_EyeShot3D, ByVal field As String) As myLeaderAndText()
        Return CType(Sample.FormField(form, field), myLeaderAndText())
    End Function

    ''' <summary>Asserts one label per element, in the viewport, with the element's text.</summary>
    Private Shared Sub AssertLabels(ByVal form As Form_EyeShot3D, ByVal field As String, ByVal texts As IEnumerable(Of String))
        ' The label arrays are 1-based with an unused slot 0, so a model with n elements gives
        ' Length n + 1, and Skip(1) drops that slot before comparing.
        Dim built = Labels(form, field)
        Assert.Equal(texts.Count() + 1, built.Length)
        Assert.Equal(texts.ToArray(), built.Skip(1).Select(Function(l) l.Text).ToArray())
        ' A label must also be in Viewport1.Labels; being built in the array is not enough for it
        ' to be drawn.
        Assert.All(built.Skip(1), Sub(l) Assert.Contains(l, form.Viewport1.Labels))
    End Sub

    <Fact>
    Public Sub EachElementLabelRoutineGivesOneLabelPerElementWithItsText()
        Dim form = Sample.OpenForm()
        ' Every routine is called with the same empty string argument, so each one builds its own
        ' labels.
        For Each routine In {"plot_slabs_label", "plot_beams_label", "plot_walls_label", "plot_bracings_label", "plot_SWC_labels", "plot_columns_label",
                             "plot_inclined_columns_label", "plot_piles_label", "plot_springs_label", "plot_tendons_label", "plot_supportline_label", "plot_level_label"}
            Sample.CallForm(form, routine, "")
        Next

        ' The expected texts come from the General arrays, so they follow whatever model was
        ' loaded rather than fixed strings.
        AssertLabels(form, "m_slabmeshgroup_label", General.SlabMeshGroups.Skip(1).Select(Function(s) s.label))
        AssertLabels(form, "m_beam_label", General.BEAMS.Skip(1).Select(Function(b) b.label))
        AssertLabels(form, "m_wall_label", General.WALLS.Skip(1).Select(Function(w) w.label))
        AssertLabels(form, "m_br_label", {"BR1"})
        AssertLabels(form, "m_SWC_label", {"Core1"})
        AssertLabels(form, "m_col_label", General.COLUMNS.Skip(1).Select(Function(c) c.label))
        AssertLabels(form, "m_col_inc_label", {"IC1"})
        AssertLabels(form, "m_pile_label", {"P1", "P2"})
        AssertLabels(form, "m_spring_label", {"K1"})
        AssertLabels(form, "m_tendon_label", {"T1", "T2"})
        AssertLabels(form, "m_supportline_label", {"SL1", "SL2"})
        ' Labels carry their element's level (update_visibility filters by it).
        Assert.Equal(1, Labels(form, "m_col_label")(5).levelIndex)
        Assert.Equal(1, Labels(form, "m_col_inc_label")(1).levelIndex)

        ' Each level (LEVELS index): its name and its elevation.
        Dim levelLabels = CType(Sample.FormField(form, "m_level_labels"), devDept.Eyeshot.Labels.TextOnly(,))
        ' The level labels form a 2-D array: (level, 1) holds the name and (level, 2) the
        ' elevation with its sign and two decimals, so 3 m reads "+3.00".
        Assert.Equal("Level_1", levelLabels(2, 1).Text)
        Assert.Equal("+3.00", levelLabels(2, 2).Text)
        Assert.Equal("Roof", levelLabels(3, 1).Text)
        form.Close()
    End Sub

    <Fact>
    Public Sub EachLoadLabelRoutineGivesTheMagnitudeOfEveryLoadInItsCase()
        Dim form = Sample.OpenForm()
        For Each box In {form.CheckBox33, form.CheckBox4, form.CheckBox5, form.CheckBox10, form.CheckBox14}
            ' The five boxes are ticked first; code 10 then rebuilds all the load labels in one
            ' pass.
            box.Checked = True
        Next
        Sample.CallForm(form, "update_plotting", 10)

        Dim pl = Labels(form, "m_PL_label")
        Assert.Equal({"20", "10", "15", "40"}, pl.Skip(1).Select(Function(l) l.Text).ToArray())
        ' The point load labels keep file order across cases: two of case 1, then two of case 2.
        Assert.Equal({1, 1, 2, 2}, pl.Skip(1).Select(Function(l) l.loadCaseNo).ToArray())
        Assert.Equal({"12", "8"}, Labels(form, "m_LL_label").Skip(1).Select(Function(l) l.Text).ToArray())
        Assert.Equal({"50", "80", "30", "45"}, Labels(form, "m_HL_label").Skip(1).Select(Function(l) l.Text).ToArray())
        Assert.Equal({"3", "5"}, Labels(form, "m_AL_label").Skip(1).Select(Function(l) l.Text).ToArray())
        ' One per slab mesh group and load case with a pressure, in slab order.
        Dim pp = Labels(form, "m_PP_label")
        Assert.Equal({"1.5", "2", "2.5", "3", "4"}, pp.Skip(1).Select(Function(l) l.Text).ToArray())
        Assert.Equal({1, 2, 1, 2, 2}, pp.Skip(1).Select(Function(l) l.loadCaseNo).ToArray())
        ' Both the first pressure block and its label carry level 0.
        Assert.Equal({0, 0}, {CType(Sample.FormField(form, "b_PP"), myBlock())(1).levelIndex, pp(1).levelIndex})
        form.Close()
    End Sub

    Private Shared Function Height(ByVal form As Form_EyeShot3D, ByVal name As String) As Double
        ' The height is the vertical extent of the load's mesh: its Z maximum minus its Z minimum.
        Dim zs = CType(form.Viewport1.Blocks(name).Entities(0), Mesh).Vertices.Select(Function(p) p.Z)
        Return zs.Max() - zs.Min()
    End Function

    <Fact>
    Public Sub PointLoadsShowOnlyForTheSelectedCaseWithTheLargerLoadLonger()
        Dim form = Sample.OpenForm()
        form.CheckBox33.Checked = True
        ' Index 1 of ComboBox1 is the second load case, matched against loadcase = 2 below.
        form.ComboBox1.SelectedIndex = 1
        Sample.CallForm(form, "update_plotting", 10)

        For i = 1 To General.NPOINTLOAD
            ' Each point load must be shown exactly when it belongs to case 2, and the others must
            ' be hidden.
            Assert.Equal(General.POINTLOADS(i).loadcase = 2, Sample.BlockShown(form, "PointLoad " & i))
        Next
        ' Case 2: P3 of 15 and P4 of 40.
        Assert.True(Height(form, "PointLoad 4") > Height(form, "PointLoad 3") + 0.1)
        form.Close()
    End Sub

    <Fact>
    Public Sub Code8RebuildsTheTendonsWithoutLeavingTheOldBlocks()
        Dim form = Sample.OpenForm(Sample.FolderPT)
        Sample.CallForm(form, "update_plotting", 8)
        Dim first = form.Viewport1.Blocks("Tendon 1")
        ' The second call must replace the blocks: a new Tendon 1 object, one reference per tendon
        ' and no repeated block name, so no stale references remain.
        Sample.CallForm(form, "update_plotting", 8)

        Assert.NotSame(first, form.Viewport1.Blocks("Tendon 1"))
        Dim references = form.Viewport1.Entities.OfType(Of BlockReference)().Where(Function(r) r.BlockName.StartsWith("Tendon "))
        Assert.Equal(General.NTENDON, references.Count())
        Assert.Equal(General.NTENDON, references.Select(Function(r) r.BlockName).Distinct().Count())
        Assert.True(Sample.BlockShown(form, "Tendon 1"))
        Assert.True(Sample.BlockShown(form, "SupportLine 1"))

        ' TX1 over the slab of 0.25 at 3: its ends 0.125 and its middle support 0.2 above the soffit.
        Dim profile = CType(form.Viewport1.Blocks("Tendon 1").Entities(0), LinearPath).Vertices
        ' Worked case: the slab soffit is 3 − 0.25 = 2.75, so the ends are at 2.75 + 0.125 = 2.875
        ' and the middle support at 2.75 + 0.2 = 2.95.
        Assert.Equal(2.875, profile.First().Z, 3)
        Assert.Equal(2.95, profile.Max(Function(p) p.Z), 3)
        ' The low points sag below 2.81, that is, less than 0.06 above the soffit.
        Assert.True(profile.Min(Function(p) p.Z) < 2.81)

        ' Tendons unticked and ticked again come back with their labels.
        form.Check72.Checked = True
        ' With Check72 already ticked, toggling Check7 off and on must rebuild the tendons and
        ' re-add their labels to the viewport.
        form.Check7.Checked = False
        form.Check7.Checked = True
        Dim tendonLabels = Labels(form, "m_tendon_label")
        Assert.True(tendonLabels(1).Visible)
        Assert.Contains(tendonLabels(1), form.Viewport1.Labels)
        form.Close()

        ' TX1's first low point at the mean of its supports' heights (a straight span); TY1 straight
        ' and TY3 curved, each from a free end (3) over a support (2) to a free end.
        Dim folder = Sample.CopyOf({"3dViewParam.$", "temporarybackup.$"}, Sample.FolderPT)
        Dim model = Path.Combine(folder, "temporarybackup.$")
        ' TX1's heights 0.05 become 0.1625. TY1 gets 0.125 at each point, so it is straight at
        ' 2.875. TY3 gets 0.06 at its ends over 0.125 at the support, so it rises from 2.81 to
        ' 2.875 and falls back.
        File.WriteAllLines(model, File.ReadAllLines(model).Select(Function(l) If(l.StartsWith("TX1 "), l.Replace(" 4 2 0.05 0.05 ", " 4 2 0.1625 0.1625 "),
            If(l.StartsWith("TY1 "), "TY1 0.5 0 0.5 8 0 0 0 1 3 0 1 0.125 0.125 3 0 4 2 0.125 0.125 2 0 8 3 0.125 0.125 3 0",
            If(l.StartsWith("TY3 "), "TY3 15.5 0 15.5 8 0 0 0 1 3 0 1 0.06 0.06 3 0 4 2 0.125 0.125 2 0 8 3 0.06 0.06 3 0", l)))))
        form = Sample.OpenForm(folder)
        Dim tx1 = CType(form.Viewport1.Blocks("Tendon 1").Entities(0), LinearPath).Vertices
        ' With those heights the low point is found from the mean of the support heights, and
        ' every Z must be a finite number.
        Assert.All(tx1, Sub(p) Assert.False(Double.IsNaN(p.Z) OrElse Double.IsInfinity(p.Z)))
        ' In this model TY1 is built as Tendon 3 and TY3 as Tendon 5.
        Dim ty1 = CType(form.Viewport1.Blocks("Tendon 3").Entities(0), LinearPath).Vertices
        Assert.All(ty1, Sub(p) Assert.Equal(2.875, p.Z, 3))
        Dim ty3 = CType(form.Viewport1.Blocks("Tendon 5").Entities(0), LinearPath).Vertices
        For Each ends In {ty1, ty3}
            Assert.Equal({0.0, 8.0}, {ends.First().Y, ends.Last().Y})
        Next
        ' The Z values are rounded to three places, since the Single-based heights do not land
        ' exactly on 2.81.
        Assert.Equal({2.81, 2.875, 2.81}, {ty3.First().Z, ty3.Max(Function(p) p.Z), ty3.Last().Z}.Select(Function(z) Math.Round(z, 3)))
        form.Close()
    End Sub

    <Fact>
    Public Sub DrapeType5WithAKnownLowPointRisesFromItToTheRightEnd()
        ' Low point at x 4 (height 0.05) of a 10 m drape with its ends at 0.2.
        Dim points(,) As Single = Nothing, ierr As Integer
        ' Worked case: over the right part t = (x − 4) / 6 runs from 0 at the low point to 1 at x
        ' 10. The height is 0.05 + 0.15t², reaching 0.05 + 0.15 = 0.2 at the right end; rows 2 to
        ' 4 are checked.
        Module1.plotdrape_LowPnt_Known(5, 0.2, 0.2, 10, 4, 4, 0.05, points, ierr)
        Assert.Equal(0, ierr)
        For row = 2 To 4
            Dim t = (points(row, 1) - 4) / 6
            Assert.InRange(t, 0.0, 1.0)
            Assert.Equal(0.05 + 0.15 * t * t, points(row, 2), 4)
        Next
    End Sub

    <Fact>
    Public Sub Code102WithoutShearWallCoresStillShowsTheWallLabels()
        Dim form = Sample.OpenForm()
        ' Check32 is ticked and both range combos are set to index 2, so only Ground lies in the
        ' range.
        form.Check32.Checked = True
        form.Combo2.SelectedIndex = 2
        form.Combo3.SelectedIndex = 2
        ' Code 102 runs with no shear wall core ticked. The wall labels must still follow the
        ' range: W1 on Ground is visible and W2 on Level_1 is hidden.
        Sample.CallForm(form, "update_plotting", 102)

        Dim walls = Labels(form, "m_wall_label")
        Assert.True(walls(1).Visible)   ' W1 on Ground
        Assert.False(walls(2).Visible)  ' W2 on Level_1, outside the range
        form.Close()
    End Sub
End Class
