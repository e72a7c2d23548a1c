' Recomputes the Visible flag of each prebuilt entity group and text label in the Eyeshot viewport
' from the form's check boxes, radio buttons, level-range combos and load-case combo, then redraws
' the viewport. The single routine works on entity groups and label arrays held as form fields and
' filled elsewhere in the partial class; it only flips visibility and never creates or removes
' entities. Every group follows the same two-step rule: first all of its entities are hidden, then
' they are shown again only when the group has entities, lies in the selected level range (or
' Check10 overrides the range) and the matching check box is ticked. The iWhat argument picks
' which categories are recomputed, so a single check box handler can refresh its own category
' without touching the rest. Because the deformed-shape and mode-shape passes (17 and 18) hide
' structural labels at the end, that hiding must run after the label passes that show them.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports C1.Win.C1InputPanel
Imports C1.Win.C1SplitContainer
Partial Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iWhat selects the category to refresh: 999 (the default) runs every ordinary pass; 0 slabs,
    ''' meshes, soil and area loads; 1 beams; 2 walls, the b_br groups and their labels; 3 columns,
    ''' inclined columns, piles and springs; 4 to 12 narrower single categories; 15 level lines; 16
    ''' the ground; 17 deformed shapes and 18 mode shapes. Values 17 and 18 also refresh level lines
    ''' and the ground. A value that matches no test changes no visibility but still triggers the
    ''' redraw at the end.
    ''' </summary>
    Private Sub update_visibility(Optional iWhat As Integer = 999)
        ' Combo items are zero based while loadCaseNo counts from one, so the first item (index 0)
        ' selects load case 1. With no item selected the index is -1 and iLoadCase becomes 0,
        ' which leaves every load-dependent group and label in this pass hidden unless a group
        ' carries loadCaseNo 0.
        Dim iLoadCase As Integer = ComboBox1.SelectedIndex + 1

        ' Slab-type objects come from one of two structures, chosen by General.Mesh2009; the b_PP
        ' pass after the If runs for both.
        If iWhat = 999 Or iWhat = 0 Then
            ' With Mesh2009 set, the slab view is built from mesh groups, soil groups and geometry
            ' line groups instead of b_slab, and the point loads and area loads are refreshed here
            ' as well.
            If General.Mesh2009 Then
                ' Group arrays are read from index 1, so slot 0 is never touched, and empty slots
                ' (Nothing) are skipped. The arrays themselves must already be allocated, because
                ' Length is read without a null test.
                For i = 1 To b_slabmeshgroup.Length - 1
                    If Not b_slabmeshgroup(i) Is Nothing Then
                        ' Hiding every entity first means that turning a check box off, or
                        ' narrowing the level range, actually removes entities that an earlier
                        ' call had made visible.
                        For j = 0 To b_slabmeshgroup(i).Entities.Count - 1
                            b_slabmeshgroup(i).Entities(j).Visible = False
                        Next j
                        If b_slabmeshgroup(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                            ' A group passes when its levelIndex lies between Combo2.SelectedIndex
                            ' and Combo3.SelectedIndex inclusive, or when Check10 is ticked.
                            ' Example: with indexes 2 and 4, groups on levelIndex 1 and 5 stay
                            ' hidden and a group on 3 is shown; with Check10 ticked all three
                            ' pass. If the lower combo index exceeds the upper one, no group
                            ' passes without Check10.
                            If ((b_slabmeshgroup(i).levelIndex < Combo2.SelectedIndex) Or (b_slabmeshgroup(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                            Else
                                ' Check1 is the master switch for slab-like geometry; unticked,
                                ' the group stays hidden even inside the range.
                                If Check1.Checked = True Then
                                    For j = 0 To b_slabmeshgroup(i).Entities.Count - 1
                                        b_slabmeshgroup(i).Entities(j).Visible = True
                                    Next j
                                End If
                            End If
                        End If
                    End If
                Next

                ' Labels use their own range test, which ignores Check10, so with Check10 ticked
                ' an out-of-range group can be visible while its label is not. Label visibility
                ' depends on Check12 alone, not on Check1, and labels have no Entities collection
                ' to count.
                For j = 1 To m_slabmeshgroup_label.Length - 1
                    If Not m_slabmeshgroup_label(j) Is Nothing Then
                        m_slabmeshgroup_label(j).Visible = False
                        If (m_slabmeshgroup_label(j).levelIndex < Combo2.SelectedIndex) Or (m_slabmeshgroup_label(j).levelIndex > Combo3.SelectedIndex) Then
                        Else
                            If Check12.Checked = True Then m_slabmeshgroup_label(j).Visible = True
                        End If
                    End If
                Next j

                ' Soil groups follow exactly the same range, Check10 and Check1 rules as the mesh
                ' groups above, so one check box controls both.
                For i = 1 To b_soil.Length - 1
                    If Not b_soil(i) Is Nothing Then
                        For j = 0 To b_soil(i).Entities.Count - 1
                            b_soil(i).Entities(j).Visible = False
                        Next j
                        If b_soil(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                            If ((b_soil(i).levelIndex < Combo2.SelectedIndex) Or (b_soil(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                            Else
                                If Check1.Checked = True Then
                                    For j = 0 To b_soil(i).Entities.Count - 1
                                        b_soil(i).Entities(j).Visible = True
                                    Next j
                                End If
                            End If
                        End If
                    End If
                Next

                ' Geometry line groups are skipped as a whole when the array is empty; each group
                ' that passes is shown under the same Check1 rule as meshes and soil.
                If b_geometrylinegroups.Length > 0 Then
                    For i = 1 To b_geometrylinegroups.Length - 1
                        If Not b_geometrylinegroups(i) Is Nothing Then
                            For j = 0 To b_geometrylinegroups(i).Entities.Count - 1
                                b_geometrylinegroups(i).Entities(j).Visible = False
                            Next j
                            If b_geometrylinegroups(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                                If ((b_geometrylinegroups(i).levelIndex < Combo2.SelectedIndex) Or (b_geometrylinegroups(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                                Else
                                    If Check1.Checked = True Then
                                        For j = 0 To b_geometrylinegroups(i).Entities.Count - 1
                                            b_geometrylinegroups(i).Entities(j).Visible = True
                                        Next j
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ' Geometry line group labels share Check12 with the slab mesh labels, so the two
                ' label sets are switched together.
                For j = 1 To m_geometrylinegroups_label.Length - 1
                    If Not m_geometrylinegroups_label(j) Is Nothing Then
                        m_geometrylinegroups_label(j).Visible = False
                        If (m_geometrylinegroups_label(j).levelIndex < Combo2.SelectedIndex) Or (m_geometrylinegroups_label(j).levelIndex > Combo3.SelectedIndex) Then
                        Else
                            If Check12.Checked = True Then m_geometrylinegroups_label(j).Visible = True
                        End If
                    End If
                Next j

                ' Point-load groups need both Check1 and CheckBox5, and additionally must belong
                ' to the selected load case, so switching load case in ComboBox1 only takes effect
                ' after this method runs again.
                For i = 1 To b_PP.Length - 1
                    If Not b_PP(i) Is Nothing Then
                        For j = 0 To b_PP(i).Entities.Count - 1
                            b_PP(i).Entities(j).Visible = False
                        Next j
                        If b_PP(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                            If ((b_PP(i).levelIndex < Combo2.SelectedIndex) Or (b_PP(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                            Else
                                If Check1.Checked = True And CheckBox5.Checked = True Then
                                    For j = 0 To b_PP(i).Entities.Count - 1
                                        ' loadCaseNo belongs to the group, not to the entity, so
                                        ' every entity of a group gets the same result: the whole
                                        ' group is shown or the whole group stays hidden.
                                        If b_PP(i).loadCaseNo = iLoadCase Then b_PP(i).Entities(j).Visible = True
                                    Next j
                                End If
                            End If
                        End If
                    End If
                Next

                ' Point-load labels need CheckBox9 and the same load case as iLoadCase; they do
                ' not depend on Check1 or CheckBox5, so labels can show while the loads themselves
                ' are hidden.
                For j = 1 To m_PP_label.Length - 1
                    If Not m_PP_label(j) Is Nothing Then
                        m_PP_label(j).Visible = False
                        If (m_PP_label(j).levelIndex < Combo2.SelectedIndex) Or (m_PP_label(j).levelIndex > Combo3.SelectedIndex) Then
                        Else
                            If CheckBox9.Checked = True And m_PP_label(j).loadCaseNo = iLoadCase Then m_PP_label(j).Visible = True
                        End If
                    End If
                Next j

                ' Area-load groups follow the point-load pattern but use CheckBox14 alongside
                ' Check1, and show only when their loadCaseNo equals iLoadCase.
                For i = 1 To b_AL.Length - 1
                    If Not b_AL(i) Is Nothing Then
                        For j = 0 To b_AL(i).Entities.Count - 1
                            b_AL(i).Entities(j).Visible = False
                        Next j
                        If b_AL(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                            If ((b_AL(i).levelIndex < Combo2.SelectedIndex) Or (b_AL(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                            Else
                                If Check1.Checked = True And CheckBox14.Checked = True Then
                                    For j = 0 To b_AL(i).Entities.Count - 1
                                        If b_AL(i).loadCaseNo = iLoadCase Then b_AL(i).Entities(j).Visible = True
                                    Next j
                                End If
                            End If
                        End If
                    End If
                Next

                ' Area-load labels use CheckBox15 plus the load-case match, again independent of
                ' whether the area-load geometry is shown.
                For j = 1 To m_AL_label.Length - 1
                    If Not m_AL_label(j) Is Nothing Then
                        m_AL_label(j).Visible = False
                        If (m_AL_label(j).levelIndex < Combo2.SelectedIndex) Or (m_AL_label(j).levelIndex > Combo3.SelectedIndex) Then
                        Else
                            If CheckBox15.Checked = True And m_AL_label(j).loadCaseNo = iLoadCase Then m_AL_label(j).Visible = True
                        End If
                    End If
                Next j
            Else
                ' Without Mesh2009 the slabs come from b_slab, filtered by level range and Check1
                ' like the mesh groups.
                For i = 1 To b_slab.Length - 1
                    If Not b_slab(i) Is Nothing Then
                        For j = 0 To b_slab(i).Entities.Count - 1
                            b_slab(i).Entities(j).Visible = False
                        Next j
                        If b_slab(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                            If ((b_slab(i).levelIndex < Combo2.SelectedIndex) Or (b_slab(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                            Else
                                If Check1.Checked = True Then
                                    For j = 0 To b_slab(i).Entities.Count - 1
                                        b_slab(i).Entities(j).Visible = True
                                    Next j
                                End If
                            End If
                        End If
                    End If
                Next

                ' Slab labels use Check12, the same box that drives the mesh labels in the other
                ' mode.
                For j = 1 To m_slab_label.Length - 1
                    If Not m_slab_label(j) Is Nothing Then
                        m_slab_label(j).Visible = False
                        If (m_slab_label(j).levelIndex < Combo2.SelectedIndex) Or (m_slab_label(j).levelIndex > Combo3.SelectedIndex) Then
                        Else
                            If Check12.Checked = True Then m_slab_label(j).Visible = True
                        End If
                    End If
                Next j
            End If

            ' This point-load pass sits outside the Mesh2009 test, so it runs in both modes; its
            ' rules match the earlier one, so running it again after that one yields the same
            ' visibility.
            For i = 1 To b_PP.Length - 1
                If Not b_PP(i) Is Nothing Then
                    For j = 0 To b_PP(i).Entities.Count - 1
                        b_PP(i).Entities(j).Visible = False
                    Next j
                    If b_PP(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_PP(i).levelIndex < Combo2.SelectedIndex) Or (b_PP(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If Check1.Checked = True And CheckBox5.Checked = True Then
                                For j = 0 To b_PP(i).Entities.Count - 1
                                    If b_PP(i).loadCaseNo = iLoadCase Then b_PP(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next i

            ' Point-load labels are refreshed with the same CheckBox9 and load-case rule as in the
            ' mesh branch.
            For j = 1 To m_PP_label.Length - 1
                If Not m_PP_label(j) Is Nothing Then
                    m_PP_label(j).Visible = False
                    If (m_PP_label(j).levelIndex < Combo2.SelectedIndex) Or (m_PP_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If CheckBox9.Checked = True And m_PP_label(j).loadCaseNo = iLoadCase Then m_PP_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' Beams show under Check2 within the level range or with Check10 ticked; nothing here
        ' depends on the program type or load case.
        If iWhat = 999 Or iWhat = 1 Then
            For i = 1 To b_beam.Length - 1
                If Not b_beam(i) Is Nothing Then
                    For j = 0 To b_beam(i).Entities.Count - 1
                        b_beam(i).Entities(j).Visible = False
                    Next j
                    If b_beam(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_beam(i).levelIndex < Combo2.SelectedIndex) Or (b_beam(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If Check2.Checked = True Then
                                For j = 0 To b_beam(i).Entities.Count - 1
                                    b_beam(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next i

            ' Beam labels use Check22 and the plain range test that ignores Check10.
            For j = 1 To m_beam_label.Length - 1
                If Not m_beam_label(j) Is Nothing Then
                    m_beam_label(j).Visible = False
                    If (m_beam_label(j).levelIndex < Combo2.SelectedIndex) Or (m_beam_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If Check22.Checked = True Then m_beam_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' The wall pass also runs for iWhat 17 in the ox_3d program type, so the undeformed walls
        ' are recomputed together with the deformed view there. VB's Or evaluates every operand,
        ' which is harmless here because each operand is a simple comparison.
        If iWhat = 999 Or iWhat = 2 Or (General.programType = myProgramType.ox_3d And iWhat = 17) Then
            For i = 1 To b_wall.Length - 1
                If Not b_wall(i) Is Nothing Then
                    For j = 0 To b_wall(i).Entities.Count - 1
                        b_wall(i).Entities(j).Visible = False
                    Next j
                    If b_wall(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_wall(i).levelIndex < Combo2.SelectedIndex) Or (b_wall(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' In oxst, Check3 shows walls, but with CheckBox3 ticked walls
                            ' described as "pin-pin" are left hidden. In ox_3d and fb_3d the outer
                            ' test only asks that Check3 or Check31 be ticked; the Description
                            ' then decides per group below.
                            If (General.programType = myProgramType.oxst And Check3.Checked = True And (CheckBox3.Checked = False Or b_wall(i).Description <> "pin-pin")) Or ((General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d) And (Check3.Checked = True Or Check31.Checked = True)) Then
                                For j = 0 To b_wall(i).Entities.Count - 1
                                    ' oxst shows every entity of a passing group, whatever its
                                    ' Description, apart from the "pin-pin" case already excluded.
                                    If General.programType = myProgramType.oxst Then b_wall(i).Entities(j).Visible = True

                                    ' In the two 3D program types Description splits walls into
                                    ' "above" (Check3) and "below" (Check31); a group with any
                                    ' other Description passes the outer test but is never shown.
                                    ' With both boxes ticked both kinds show.
                                    If General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d Then
                                        If Check3.Checked = True And b_wall(i).Description = "above" Then b_wall(i).Entities(j).Visible = True
                                        If Check31.Checked = True And b_wall(i).Description = "below" Then b_wall(i).Entities(j).Visible = True
                                    End If
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' Wall labels use Check32 and the plain range test; they do not follow Check3 or
            ' Check31.
            For j = 1 To m_wall_label.Length - 1
                If Not m_wall_label(j) Is Nothing Then
                    m_wall_label(j).Visible = False
                    If (m_wall_label(j).levelIndex < Combo2.SelectedIndex) Or (m_wall_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If Check32.Checked = True Then m_wall_label(j).Visible = True
                    End If
                End If
            Next j


            ' The m_SWC labels have no level-range test at all, so Check33 shows every non-empty
            ' slot regardless of Combo2 and Combo3.
            For j = 1 To m_SWC_label.Length - 1
                If Not m_SWC_label(j) Is Nothing Then
                    m_SWC_label(j).Visible = False
                    If Check33.Checked = True Then m_SWC_label(j).Visible = True
                End If
            Next j
        End If

        ' Columns run for iWhat 3, for 999, and for 17 in ox_3d, mirroring the wall pass.
        If iWhat = 999 Or iWhat = 3 Or (General.programType = myProgramType.ox_3d And iWhat = 17) Then
            For i = 1 To b_col.Length - 1
                If Not b_col(i) Is Nothing Then
                    For j = 0 To b_col(i).Entities.Count - 1
                        b_col(i).Entities(j).Visible = False
                    Next j
                    If b_col(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_col(i).levelIndex < Combo2.SelectedIndex) Or (b_col(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' Columns use the wall rules with Check4 for "above" and Check41 for
                            ' "below" in the 3D types, and Check4 for every column in oxst; there
                            ' is no "pin-pin" exclusion for columns.
                            If (General.programType = myProgramType.oxst And Check4.Checked = True) Or ((General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d) And (Check4.Checked = True Or Check41.Checked = True)) Then
                                For j = 0 To b_col(i).Entities.Count - 1
                                    If General.programType = myProgramType.oxst Then b_col(i).Entities(j).Visible = True

                                    If General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d Then
                                        If Check4.Checked = True And b_col(i).Description = "above" Then b_col(i).Entities(j).Visible = True
                                        If Check41.Checked = True And b_col(i).Description = "below" Then b_col(i).Entities(j).Visible = True
                                    End If
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' Column labels use Check42, a box shared with inclined column, pile and spring labels
            ' below, so one tick toggles all four label sets.
            For j = 1 To m_col_label.Length - 1
                If Not m_col_label(j) Is Nothing Then
                    m_col_label(j).Visible = False
                    If (m_col_label(j).levelIndex < Combo2.SelectedIndex) Or (m_col_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If Check42.Checked = True Then m_col_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' Inclined columns are refreshed for iWhat 3 as well as 4, so refreshing the columns also
        ' refreshes them.
        If iWhat = 999 Or iWhat = 3 Or iWhat = 4 Then
            For i = 1 To b_col_inc.Length - 1
                If Not b_col_inc(i) Is Nothing Then
                    For j = 0 To b_col_inc(i).Entities.Count - 1
                        b_col_inc(i).Entities(j).Visible = False
                    Next j
                    If b_col_inc(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_col_inc(i).levelIndex < Combo2.SelectedIndex) Or (b_col_inc(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' Inclined column groups are shown only in oxst with Check4 ticked; in
                            ' every other program type they are hidden after this pass, although
                            ' their labels can still appear via Check42.
                            If (General.programType = myProgramType.oxst And Check4.Checked = True) Then
                                For j = 0 To b_col_inc(i).Entities.Count - 1
                                    b_col_inc(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            For j = 1 To m_col_inc_label.Length - 1
                If Not m_col_inc_label(j) Is Nothing Then
                    m_col_inc_label(j).Visible = False
                    If (m_col_inc_label(j).levelIndex < Combo2.SelectedIndex) Or (m_col_inc_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If Check42.Checked = True Then m_col_inc_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' Piles are refreshed with columns (iWhat 3) or alone (iWhat 5) and follow Check4 in every
        ' program type.
        If iWhat = 999 Or iWhat = 3 Or iWhat = 5 Then
            For i = 1 To b_pile.Length - 1
                If Not b_pile(i) Is Nothing Then
                    For j = 0 To b_pile(i).Entities.Count - 1
                        b_pile(i).Entities(j).Visible = False
                    Next j
                    If b_pile(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_pile(i).levelIndex < Combo2.SelectedIndex) Or (b_pile(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If Check4.Checked = True Then
                                For j = 0 To b_pile(i).Entities.Count - 1
                                    b_pile(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' Pile labels use Check42 and the plain range test.
            For j = 1 To m_pile_label.Length - 1
                If Not m_pile_label(j) Is Nothing Then
                    m_pile_label(j).Visible = False
                    If (m_pile_label(j).levelIndex < Combo2.SelectedIndex) Or (m_pile_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If Check42.Checked = True Then m_pile_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' Springs are refreshed with columns (iWhat 3) or alone (iWhat 7).
        If iWhat = 999 Or iWhat = 3 Or iWhat = 7 Then
            For i = 1 To b_spring.Length - 1
                If Not b_spring(i) Is Nothing Then
                    For j = 0 To b_spring(i).Entities.Count - 1
                        b_spring(i).Entities(j).Visible = False
                    Next j
                    If b_spring(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        ' Springs skip the level-range test, so Check41 shows every non-empty
                        ' spring group whatever the selected levels.
                        If Check41.Checked = True Then
                            For j = 0 To b_spring(i).Entities.Count - 1
                                b_spring(i).Entities(j).Visible = True
                            Next j
                        End If
                    End If
                End If
            Next

            ' Spring labels also ignore the level range and depend only on Check42.
            For j = 1 To m_spring_label.Length - 1
                If Not m_spring_label(j) Is Nothing Then
                    m_spring_label(j).Visible = False
                    If Check42.Checked = True Then m_spring_label(j).Visible = True
                End If
            Next j
        End If

        ' The b_br groups are refreshed with walls (iWhat 2) or alone (iWhat 6).
        If iWhat = 999 Or iWhat = 2 Or iWhat = 6 Then
            For i = 1 To b_br.Length - 1
                If Not b_br(i) Is Nothing Then
                    For j = 0 To b_br(i).Entities.Count - 1
                        b_br(i).Entities(j).Visible = False
                    Next j
                    If b_br(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_br(i).levelIndex < Combo2.SelectedIndex) Or (b_br(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' Unlike walls, b_br groups ignore Description: in oxst Check3 shows
                            ' them, and in ox_3d or fb_3d either Check3 or Check31 shows every
                            ' passing group.
                            If (General.programType = myProgramType.oxst And Check3.Checked = True) Or ((General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d) And (Check3.Checked = True Or Check31.Checked = True)) Then
                                For j = 0 To b_br(i).Entities.Count - 1
                                    b_br(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' b_br labels share Check32 with the wall labels.
            For j = 1 To m_br_label.Length - 1
                If Not m_br_label(j) Is Nothing Then
                    m_br_label(j).Visible = False
                    If (m_br_label(j).levelIndex < Combo2.SelectedIndex) Or (m_br_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If Check32.Checked = True Then m_br_label(j).Visible = True
                    End If
                End If
            Next j

        End If

        ' Tendons are refreshed only for iWhat 8 or the full refresh.
        If iWhat = 999 Or iWhat = 8 Then
            For i = 1 To b_tendon.Length - 1
                If Not b_tendon(i) Is Nothing Then
                    For j = 0 To b_tendon(i).Entities.Count - 1
                        b_tendon(i).Entities(j).Visible = False
                    Next j
                    If b_tendon(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        ' Tendons are shown only in fb_3d, only when the form-level flag
                        ' TendonShow_Error is False, and only with Check7 ticked; no level-range
                        ' test applies. Any other program type leaves them hidden.
                        If General.programType = myProgramType.fb_3d And TendonShow_Error = False And Check7.Checked = True Then
                            For j = 0 To b_tendon(i).Entities.Count - 1
                                b_tendon(i).Entities(j).Visible = True
                            Next j
                        End If
                    End If
                End If
            Next

            ' Tendon labels depend on Check72 alone, with no program type, error flag or level
            ' test, so they can appear while the tendons are hidden.
            For j = 1 To m_tendon_label.Length - 1
                If Not m_tendon_label(j) Is Nothing Then
                    m_tendon_label(j).Visible = False
                    If Check72.Checked = True Then m_tendon_label(j).Visible = True
                End If
            Next j
        End If

        ' Support lines are refreshed for iWhat 9 or the full refresh.
        If iWhat = 999 Or iWhat = 9 Then
            For i = 1 To b_supportline.Length - 1
                If Not b_supportline(i) Is Nothing Then
                    For j = 0 To b_supportline(i).Entities.Count - 1
                        b_supportline(i).Entities(j).Visible = False
                    Next j
                    If b_supportline(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        ' Support lines show only in fb_3d with Check8 ticked, again without a
                        ' level-range test.
                        If General.programType = myProgramType.fb_3d And Check8.Checked = True Then
                            For j = 0 To b_supportline(i).Entities.Count - 1
                                b_supportline(i).Entities(j).Visible = True
                            Next j
                        End If
                    End If
                End If
            Next

            ' Support line labels depend only on Check82.
            For j = 1 To m_supportline_label.Length - 1
                If Not m_supportline_label(j) Is Nothing Then
                    m_supportline_label(j).Visible = False
                    If Check82.Checked = True Then m_supportline_label(j).Visible = True
                End If
            Next j
        End If

        ' PL groups are refreshed for iWhat 10 or the full refresh.
        If iWhat = 999 Or iWhat = 10 Then
            For i = 1 To b_PL.Length - 1
                If Not b_PL(i) Is Nothing Then
                    For j = 0 To b_PL(i).Entities.Count - 1
                        b_PL(i).Entities(j).Visible = False
                    Next j
                    If b_PL(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_PL(i).levelIndex < Combo2.SelectedIndex) Or (b_PL(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' PL groups need CheckBox33 and the selected load case but not Check1,
                            ' so they can show while slabs are hidden.
                            If CheckBox33.Checked = True Then
                                For j = 0 To b_PL(i).Entities.Count - 1
                                    If b_PL(i).loadCaseNo = iLoadCase Then b_PL(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' PL labels use CheckBox6 plus the load-case match.
            For j = 1 To m_PL_label.Length - 1
                If Not m_PL_label(j) Is Nothing Then
                    m_PL_label(j).Visible = False
                    If (m_PL_label(j).levelIndex < Combo2.SelectedIndex) Or (m_PL_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If CheckBox6.Checked = True And m_PL_label(j).loadCaseNo = iLoadCase Then m_PL_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' LL groups are refreshed for iWhat 11 or the full refresh.
        If iWhat = 999 Or iWhat = 11 Then
            For i = 1 To b_LL.Length - 1
                If Not b_LL(i) Is Nothing Then
                    For j = 0 To b_LL(i).Entities.Count - 1
                        b_LL(i).Entities(j).Visible = False
                    Next j
                    If b_LL(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_LL(i).levelIndex < Combo2.SelectedIndex) Or (b_LL(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' LL groups follow CheckBox4 and the selected load case; like PL
                            ' groups they are independent of Check1.
                            If CheckBox4.Checked = True Then
                                For j = 0 To b_LL(i).Entities.Count - 1
                                    If b_LL(i).loadCaseNo = iLoadCase Then b_LL(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' LL labels use CheckBox7 plus the load-case match.
            For j = 1 To m_LL_label.Length - 1
                If Not m_LL_label(j) Is Nothing Then
                    m_LL_label(j).Visible = False
                    If (m_LL_label(j).levelIndex < Combo2.SelectedIndex) Or (m_LL_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If CheckBox7.Checked = True And m_LL_label(j).loadCaseNo = iLoadCase Then m_LL_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' HL groups are refreshed for iWhat 12 or the full refresh.
        If iWhat = 999 Or iWhat = 12 Then
            For i = 1 To b_HL.Length - 1
                If Not b_HL(i) Is Nothing Then
                    For j = 0 To b_HL(i).Entities.Count - 1
                        b_HL(i).Entities(j).Visible = False
                    Next j
                    If b_HL(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_HL(i).levelIndex < Combo2.SelectedIndex) Or (b_HL(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' HL groups are shown only in oxst with CheckBox10 ticked and a
                            ' matching load case.
                            If General.programType = myProgramType.oxst And CheckBox10.Checked = True Then
                                For j = 0 To b_HL(i).Entities.Count - 1
                                    If b_HL(i).loadCaseNo = iLoadCase Then b_HL(i).Entities(j).Visible = True
                                Next j
                            End If
                        End If
                    End If
                End If
            Next

            ' HL labels carry no program type test, so CheckBox11 can show them in any program
            ' type as long as the range and load case match.
            For j = 1 To m_HL_label.Length - 1
                If Not m_HL_label(j) Is Nothing Then
                    m_HL_label(j).Visible = False
                    If (m_HL_label(j).levelIndex < Combo2.SelectedIndex) Or (m_HL_label(j).levelIndex > Combo3.SelectedIndex) Then
                    Else
                        If CheckBox11.Checked = True And m_HL_label(j).loadCaseNo = iLoadCase Then m_HL_label(j).Visible = True
                    End If
                End If
            Next j
        End If

        ' Level lines are also refreshed for the deformed (17) and mode-shape (18) views, so they
        ' stay in step when those views are rebuilt.
        If iWhat = 999 Or iWhat = 15 Or iWhat = 17 Or iWhat = 18 Then
            ' Levels are indexed from 0 to General.NLEVEL inclusive, unlike the group arrays;
            ' m_level_labels is two-dimensional, with label columns 1 and 2 per level, and column
            ' 0 is not used here.
            For i = 0 To General.NLEVEL
                ' Both labels and the line group are hidden first, so each level starts hidden
                ' before the show test below.
                If Not m_level_labels(i, 1) Is Nothing Then m_level_labels(i, 1).Visible = False
                If Not m_level_labels(i, 2) Is Nothing Then m_level_labels(i, 2).Visible = False
                If Not b_level_lines(i) Is Nothing Then
                    For j = 0 To b_level_lines(i).Entities.Count - 1
                        b_level_lines(i).Entities(j).Visible = False
                    Next j
                    ' This range check ignores Check10. Lines and labels outside the range stay hidden.
                    If b_level_lines(i).levelIndex < Combo2.SelectedIndex Or b_level_lines(i).levelIndex > Combo3.SelectedIndex Then Continue For
                End If

                ' Level lines and labels appear only in oxst with Check52 ticked. When a level has
                ' no line group the range check above never runs, so its labels are shown whatever
                ' the selected range.
                If General.programType = myProgramType.oxst And Check52.Checked = True Then
                    If b_level_lines(i) Is Nothing = False Then

                        For j = 0 To b_level_lines(i).Entities.Count - 1
                            b_level_lines(i).Entities(j).Visible = True
                        Next j
                    End If
                    If Not m_level_labels(i, 1) Is Nothing Then m_level_labels(i, 1).Visible = True
                    If Not m_level_labels(i, 2) Is Nothing Then m_level_labels(i, 2).Visible = True
                End If
            Next i
        End If

        ' The ground object is refreshed for iWhat 16 and for the deformed and mode-shape views.
        If iWhat = 999 Or iWhat = 16 Or iWhat = 17 Or iWhat = 18 Then
            ' m_ground is used without a null test, so it must exist before any call that reaches
            ' this block, including the default full refresh.
            m_ground.Visible = False
            If CheckBox2.Checked = True Then
                m_ground.Visible = True
            End If
        End If

        ' The deformed-shape pass runs only when explicitly requested with 17, never in the full
        ' refresh; CheckBox1 is the master switch for every group in it.
        If iWhat = 17 Then
            For i = 1 To b_slab_deformed_hor.Length - 1
                If Not b_slab_deformed_hor(i) Is Nothing Then
                    For j = 0 To b_slab_deformed_hor(i).Entities.Count - 1
                        b_slab_deformed_hor(i).Entities(j).Visible = False
                    Next
                    If b_slab_deformed_hor(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_slab_deformed_hor(i).levelIndex < Combo2.SelectedIndex) Or (b_slab_deformed_hor(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' RadioButton14 and RadioButton13 choose between the two deformed slab
                            ' forms: the "hor" groups here and the "triangle" groups below. Check1
                            ' must also be ticked, matching the undeformed slab rule.
                            If CheckBox1.Checked = True And RadioButton14.Checked = True And Check1.Checked = True Then
                                For j = 0 To b_slab_deformed_hor(i).Entities.Count - 1
                                    b_slab_deformed_hor(i).Entities(j).Visible = True
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            For i = 1 To b_slab_deformed_triangle.Length - 1
                If Not b_slab_deformed_triangle(i) Is Nothing Then
                    For j = 0 To b_slab_deformed_triangle(i).Entities.Count - 1
                        b_slab_deformed_triangle(i).Entities(j).Visible = False
                    Next
                    If b_slab_deformed_triangle(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_slab_deformed_triangle(i).levelIndex < Combo2.SelectedIndex) Or (b_slab_deformed_triangle(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True And RadioButton13.Checked = True And Check1.Checked = True Then
                                For j = 0 To b_slab_deformed_triangle(i).Entities.Count - 1
                                    b_slab_deformed_triangle(i).Entities(j).Visible = True
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            For i = 1 To b_slab_undeformed_wire.Length - 1
                If Not b_slab_undeformed_wire(i) Is Nothing Then
                    For j = 0 To b_slab_undeformed_wire(i).Entities.Count - 1
                        b_slab_undeformed_wire(i).Entities(j).Visible = False
                    Next
                    If b_slab_undeformed_wire(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_slab_undeformed_wire(i).levelIndex < Combo2.SelectedIndex) Or (b_slab_undeformed_wire(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            ' The undeformed wire outlines are overlaid only when CheckBox8 is
                            ' ticked as well as CheckBox1 and Check1.
                            If CheckBox1.Checked = True And CheckBox8.Checked = True And Check1.Checked = True Then
                                For j = 0 To b_slab_undeformed_wire(i).Entities.Count - 1
                                    b_slab_undeformed_wire(i).Entities(j).Visible = True
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            ' Deformed walls reuse the undeformed wall rules: Check3 in oxst, and Check3 or
            ' Check31 with the "above" and "below" Description split in ox_3d.
            For i = 1 To b_wall_deformed.Length - 1
                If Not b_wall_deformed(i) Is Nothing Then
                    For j = 0 To b_wall_deformed(i).Entities.Count - 1
                        b_wall_deformed(i).Entities(j).Visible = False
                    Next
                    If b_wall_deformed(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_wall_deformed(i).levelIndex < Combo2.SelectedIndex) Or (b_wall_deformed(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True Then
                                ' VB gives And precedence over Or, so this reads as (oxst and
                                ' Check3) or (ox_3d and Check3 or Check31). fb_3d matches neither
                                ' clause, so deformed walls stay hidden in that program type, and
                                ' the "pin-pin" exclusion of the undeformed pass does not apply
                                ' here.
                                If General.programType = myProgramType.oxst And Check3.Checked = True Or General.programType = myProgramType.ox_3d And (Check3.Checked = True Or Check31.Checked = True) Then
                                    For j = 0 To b_wall_deformed(i).Entities.Count - 1
                                        If General.programType = myProgramType.oxst Then b_wall_deformed(i).Entities(j).Visible = True

                                        If General.programType = myProgramType.ox_3d Then
                                            If Check3.Checked = True And b_wall_deformed(i).Description = "above" Then b_wall_deformed(i).Entities(j).Visible = True
                                            If Check31.Checked = True And b_wall_deformed(i).Description = "below" Then b_wall_deformed(i).Entities(j).Visible = True
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Undeformed wall outlines follow the same program type and Description rules, gated
            ' additionally by CheckBox8.
            For i = 1 To b_wall_undeformed_wire.Length - 1
                If Not b_wall_undeformed_wire(i) Is Nothing Then
                    For j = 0 To b_wall_undeformed_wire(i).Entities.Count - 1
                        b_wall_undeformed_wire(i).Entities(j).Visible = False
                    Next
                    If b_wall_undeformed_wire(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_wall_undeformed_wire(i).levelIndex < Combo2.SelectedIndex) Or (b_wall_undeformed_wire(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True And CheckBox8.Checked = True Then
                                If General.programType = myProgramType.oxst And Check3.Checked = True Or General.programType = myProgramType.ox_3d And (Check3.Checked = True Or Check31.Checked = True) Then
                                    For j = 0 To b_wall_undeformed_wire(i).Entities.Count - 1
                                        If General.programType = myProgramType.oxst Then b_wall_undeformed_wire(i).Entities(j).Visible = True

                                        If General.programType = myProgramType.ox_3d Then
                                            If Check3.Checked = True And b_wall_undeformed_wire(i).Description = "above" Then b_wall_undeformed_wire(i).Entities(j).Visible = True
                                            If Check31.Checked = True And b_wall_undeformed_wire(i).Description = "below" Then b_wall_undeformed_wire(i).Entities(j).Visible = True
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Deformed columns use the column boxes Check4 and Check41 with the same precedence as
            ' the deformed wall test, so fb_3d again shows nothing.
            For i = 1 To b_col_deformed.Length - 1
                If Not b_col_deformed(i) Is Nothing Then
                    For j = 0 To b_col_deformed(i).Entities.Count - 1
                        b_col_deformed(i).Entities(j).Visible = False
                    Next
                    If b_col_deformed(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_col_deformed(i).levelIndex < Combo2.SelectedIndex) Or (b_col_deformed(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True Then
                                If General.programType = myProgramType.oxst And Check4.Checked = True Or General.programType = myProgramType.ox_3d And (Check4.Checked = True Or Check41.Checked = True) Then
                                    For j = 0 To b_col_deformed(i).Entities.Count - 1
                                        If General.programType = myProgramType.oxst Then b_col_deformed(i).Entities(j).Visible = True

                                        If General.programType = myProgramType.ox_3d Then
                                            If Check4.Checked = True And b_col_deformed(i).Description = "above" Then b_col_deformed(i).Entities(j).Visible = True
                                            If Check41.Checked = True And b_col_deformed(i).Description = "below" Then b_col_deformed(i).Entities(j).Visible = True
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Undeformed column outlines repeat the deformed column rule and additionally need
            ' CheckBox8.
            For i = 1 To b_col_undeformed_wire.Length - 1
                If Not b_col_undeformed_wire(i) Is Nothing Then
                    For j = 0 To b_col_undeformed_wire(i).Entities.Count - 1
                        b_col_undeformed_wire(i).Entities(j).Visible = False
                    Next
                    If b_col_undeformed_wire(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_col_undeformed_wire(i).levelIndex < Combo2.SelectedIndex) Or (b_col_undeformed_wire(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True And CheckBox8.Checked = True Then
                                If General.programType = myProgramType.oxst And Check4.Checked = True Or General.programType = myProgramType.ox_3d And (Check4.Checked = True Or Check41.Checked = True) Then
                                    For j = 0 To b_col_undeformed_wire(i).Entities.Count - 1
                                        If General.programType = myProgramType.oxst Then b_col_undeformed_wire(i).Entities(j).Visible = True

                                        If General.programType = myProgramType.ox_3d Then
                                            If Check4.Checked = True And b_col_undeformed_wire(i).Description = "above" Then b_col_undeformed_wire(i).Entities(j).Visible = True
                                            If Check41.Checked = True And b_col_undeformed_wire(i).Description = "below" Then b_col_undeformed_wire(i).Entities(j).Visible = True
                                        End If

                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Deformed inclined columns need only CheckBox1 and Check4; unlike the undeformed pass
            ' there is no oxst restriction.
            For i = 1 To b_col_inc_deformed.Length - 1
                If Not b_col_inc_deformed(i) Is Nothing Then
                    For j = 0 To b_col_inc_deformed(i).Entities.Count - 1
                        b_col_inc_deformed(i).Entities(j).Visible = False
                    Next
                    If b_col_inc_deformed(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_col_inc_deformed(i).levelIndex < Combo2.SelectedIndex) Or (b_col_inc_deformed(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True And Check4.Checked = True Then
                                For j = 0 To b_col_inc_deformed(i).Entities.Count - 1
                                    b_col_inc_deformed(i).Entities(j).Visible = True
                                Next
                            End If
                        End If
                    End If
                End If
            Next

            ' The matching undeformed outlines for inclined columns add CheckBox8 to the same two
            ' boxes.
            For i = 1 To b_col_inc_undeformed_wire.Length - 1
                If Not b_col_inc_undeformed_wire(i) Is Nothing Then
                    For j = 0 To b_col_inc_undeformed_wire(i).Entities.Count - 1
                        b_col_inc_undeformed_wire(i).Entities(j).Visible = False
                    Next
                    If b_col_inc_undeformed_wire(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If ((b_col_inc_undeformed_wire(i).levelIndex < Combo2.SelectedIndex) Or (b_col_inc_undeformed_wire(i).levelIndex > Combo3.SelectedIndex)) And Check10.Checked = False Then

                        Else
                            If CheckBox1.Checked = True And Check4.Checked = True And CheckBox8.Checked = True Then
                                For j = 0 To b_col_inc_undeformed_wire(i).Entities.Count - 1
                                    b_col_inc_undeformed_wire(i).Entities(j).Visible = True
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' The mode-shape pass runs only for iWhat 18 and applies no level-range or load-case test.
        If iWhat = 18 Then
            'modeshape
            For i = 1 To b_slab_modeshape.Length - 1
                If Not b_slab_modeshape(i) Is Nothing Then
                    For j = 0 To b_slab_modeshape(i).Entities.Count - 1
                        b_slab_modeshape(i).Entities(j).Visible = False
                    Next
                    If b_slab_modeshape(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        ' Mode-shape slabs follow Check1 in every program type.
                        If Check1.Checked = True Then
                            For j = 0 To b_slab_modeshape(i).Entities.Count - 1
                                b_slab_modeshape(i).Entities(j).Visible = True
                            Next
                        End If
                    End If
                End If
            Next

            For i = 1 To b_wall_modeshape.Length - 1
                If Not b_wall_modeshape(i) Is Nothing Then
                    For j = 0 To b_wall_modeshape(i).Entities.Count - 1
                        b_wall_modeshape(i).Entities(j).Visible = False
                    Next
                    If b_wall_modeshape(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        ' Mode-shape walls and columns are shown only in oxst, with Check3 and
                        ' Check4 respectively.
                        If General.programType = myProgramType.oxst And Check3.Checked = True Then
                            For j = 0 To b_wall_modeshape(i).Entities.Count - 1
                                b_wall_modeshape(i).Entities(j).Visible = True
                            Next
                        End If
                    End If
                End If
            Next

            For i = 1 To b_col_modeshape.Length - 1
                If Not b_col_modeshape(i) Is Nothing Then
                    For j = 0 To b_col_modeshape(i).Entities.Count - 1
                        b_col_modeshape(i).Entities(j).Visible = False
                    Next
                    If b_col_modeshape(i).Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                        If General.programType = myProgramType.oxst And Check4.Checked = True Then
                            For j = 0 To b_col_modeshape(i).Entities.Count - 1
                                b_col_modeshape(i).Entities(j).Visible = True
                            Next
                        End If
                    End If
                End If
            Next

            ' b_jointbox_modeshape is a single group rather than an array, so it gets its own null
            ' test; it is shown whenever it holds entities, with no check box involved.
            If Not b_jointbox_modeshape Is Nothing Then
                For j = 0 To b_jointbox_modeshape.Entities.Count - 1
                    b_jointbox_modeshape.Entities(j).Visible = False
                Next
                If b_jointbox_modeshape.Entities.Count > 0 Then 'to prevent that we are showing a level but it has no objects at all
                    For j = 0 To b_jointbox_modeshape.Entities.Count - 1
                        b_jointbox_modeshape.Entities(j).Visible = True
                    Next
                End If
            End If


        End If

        ' For the deformed and mode-shape views the structural labels are forced off; this runs
        ' after the label passes above, so it overrides labels that the wall and column passes may
        ' have shown for iWhat 17 in ox_3d.
        If iWhat = 17 Or iWhat = 18 Then

            ' The label set to hide depends on which slab structure is in use, mirroring the
            ' Mesh2009 split at the top. Unlike the earlier passes, each array is tested for
            ' Nothing before its Length is read.
            If General.Mesh2009 Then
                If Not m_slabmeshgroup_label Is Nothing Then
                    For j = 1 To m_slabmeshgroup_label.Length - 1
                        If Not m_slabmeshgroup_label(j) Is Nothing Then
                            m_slabmeshgroup_label(j).Visible = False
                        End If
                    Next j
                End If

                If Not m_geometrylinegroups_label Is Nothing Then
                    For j = 1 To m_geometrylinegroups_label.Length - 1
                        If Not m_geometrylinegroups_label(j) Is Nothing Then
                            m_geometrylinegroups_label(j).Visible = False
                        End If
                    Next j
                End If

            Else

                If Not m_slab_label Is Nothing Then
                    For j = 1 To m_slab_label.Length - 1
                        If Not m_slab_label(j) Is Nothing Then
                            m_slab_label(j).Visible = False
                        End If
                    Next j
                End If

            End If

            ' Column, wall and m_SWC labels are hidden in both modes; beam, load, pile, spring and
            ' b_br labels are left as they were.
            If Not m_col_label Is Nothing Then
                For j = 1 To m_col_label.Length - 1
                    If Not m_col_label(j) Is Nothing Then
                        m_col_label(j).Visible = False
                    End If
                Next j
            End If

            If Not m_wall_label Is Nothing Then
                For j = 1 To m_wall_label.Length - 1
                    If Not m_wall_label(j) Is Nothing Then
                        m_wall_label(j).Visible = False
                    End If
                Next j
            End If

            If Not m_SWC_label Is Nothing Then
                For j = 1 To m_SWC_label.Length - 1
                    If Not m_SWC_label(j) Is Nothing Then
                        m_SWC_label(j).Visible = False
                    End If
                Next j
            End If

        End If


        ' Visibility changes are pushed to the viewport only here: the entities are regenerated,
        ' then the control is refreshed and invalidated so it repaints.
        Viewport1.Entities.Regen()
        Viewport1.Refresh()
        Viewport1.Invalidate()
        ' The bounding box is recomputed last, after all visibility changes and the redraw
        ' requests.
        Viewport1.Entities.UpdateBoundingBox()
    End Sub


End Class
