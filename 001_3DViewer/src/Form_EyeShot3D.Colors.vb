' Recolors the entities of the structural model groups already loaded into Viewport1. For each
' group it chooses a base color, an alpha and an optional search highlight, then redraws the
' viewport. A single method walks one form-level array of groups per element category, and the
' iWhat code picks which arrays are touched, so a caller can repaint one category without
' resetting the others. Colors and alphas come from form fields, the visible level range from
' Combo2 and Combo3, and the highlighted group from the General flags iFindEyeshot,
' iFindEyeShotNumber and iFindtypeEyeshot. The arrays must be filled before the call, because only
' colors are changed here and nothing is created or removed.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Control
Imports devDept.Graphics
Imports devDept.Geometry
Imports System.Data.OleDb

Partial Friend Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iWhat selects the sections: 0 slabs (mesh or plain, plus geometry line groups), 1 beams, 2
    ''' walls, 3 columns, 4 inclined columns, 5 piles, 6 b_br, 7 b_spring, 8 b_tendon, 9
    ''' b_supportline, 10 b_PL, 11 b_LL, 12 b_HL, 13 b_PP and b_AL, 14 soil, 15 level lines and 16
    ''' ground. 17 covers level lines, ground and the deformed and undeformed-wire arrays, and 18
    ''' covers level lines, ground and the mode-shape arrays. The default 999 runs every section
    ''' from 0 to 16 but not the 17 or 18 sets, and any other value only refreshes the viewport.
    ''' </summary>
    Sub update_color(Optional ByVal iWhat As Integer = 999, Optional ByRef imessage_error As String = "")
        '===========================================
        ' obnovi iba vybrane izby - premenna iWhat
        '===========================================
        imessage_error = "update color"
        ' One set of bytes is shared by every section; each entity reloads it through
        ' ConvertColorToRGB before calling Color.FromArgb, so no value from a previous group
        ' carries over.
        Dim B, R, G As Byte
        ' Any exception jumps to the Catch. The sections already processed stay recolored, and the
        ' remaining sections and the viewport refresh are skipped.
        Try
            If iWhat = 999 Or iWhat = 0 Then
                ' General.Mesh2009 chooses which slab representation is colored: either the mesh
                ' groups in b_slabmeshgroup together with the line groups in b_geometrylinegroups,
                ' or the plain b_slab array in the Else branch. Only one of the two sets is
                ' touched per call.
                If General.Mesh2009 Then
                    ' Every group array here is walked from index 1, so slot 0 is never colored,
                    ' and the same 1-based index i is what gets compared with
                    ' General.iFindEyeShotNumber. An empty array gives an upper bound of -1 and
                    ' the loop does not run.
                    For i As Integer = 1 To b_slabmeshgroup.Length - 1
                        If Not IsNothing(b_slabmeshgroup(i)) Then
                            ' With CheckBox13 checked, each mesh group takes its own color from
                            ' General.SlabMeshGroups at the same index i, so that array has to
                            ' stay aligned with b_slabmeshgroup; otherwise every group starts from
                            ' slab_color.
                            Dim meshcolor As Color = slab_color
                            If CheckBox13.Checked Then meshcolor = General.SlabMeshGroups(i).color
                            For k As Integer = 0 To b_slabmeshgroup(i).Entities.Count - 1
                                ' byEntity makes Eyeshot draw the entity with its own Color rather
                                ' than a layer or parent color, so this must be set or the Color
                                ' assignments below have no visible effect.
                                b_slabmeshgroup(i).Entities(k).ColorMethod = colorMethodType.byEntity
                                ' The Description wins over the checkbox choice: a "void" group
                                ' always gets slab_void_color and a "ribbed" group
                                ' ribbed_slab_color, even when CheckBox13 asks for per-group
                                ' colors.
                                If b_slabmeshgroup(i).Description = "void" Then
                                    ConvertColorToRGB(slab_void_color, R, G, B)
                                ElseIf b_slabmeshgroup(i).Description = "ribbed" Then
                                    ConvertColorToRGB(ribbed_slab_color, R, G, B)
                                Else
                                    ConvertColorToRGB(meshcolor, R, G, B)
                                End If

                                ' Level filter shared by most categories: a group whose levelIndex
                                ' lies between Combo2.SelectedIndex and Combo3.SelectedIndex
                                ' inclusive gets the category alpha, and any other group gets
                                ' building_transparent. With Combo2 at 2 and Combo3 at 4, a slab
                                ' on level 3 uses slab_transparent and one on level 5 uses
                                ' building_transparent; if Combo2 is above Combo3, no group is in
                                ' range.
                                If b_slabmeshgroup(i).levelIndex >= Combo2.SelectedIndex And _
                                  b_slabmeshgroup(i).levelIndex <= Combo3.SelectedIndex Then
                                    ' Color.FromArgb joins the alpha with the three bytes. Each
                                    ' alpha field must lie in 0 to 255, because FromArgb throws
                                    ' otherwise and the Catch would end the update at this point.
                                    b_slabmeshgroup(i).Entities(k).Color = Color.FromArgb(slab_transparent, R, G, B)
                                    ' Inside the visible range, an entity whose GroupIndex is 888
                                    ' is painted solid black, replacing the color just set;
                                    ' outside the range it keeps the building alpha.
                                    If b_slabmeshgroup(i).Entities(k).GroupIndex = 888 Then b_slabmeshgroup(i).Entities(k).Color = Color.Black
                                Else
                                    b_slabmeshgroup(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                                End If

                                ' The search highlight is applied last, so it overrides the level
                                ' coloring. It needs iFindEyeshot true, the group number equal to
                                ' iFindEyeShotNumber and iFindtypeEyeshot equal to this section's
                                ' code, here 0. The same code 0 also highlights the geometry line
                                ' group with the same index.
                                If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 0 Then
                                    b_slabmeshgroup(i).Entities(k).Color = find_color
                                End If
                            Next
                        End If
                    Next  'vsetky slaby

                    '-------------------------------------------
                    ' nahodit farby svetlo modra
                    '-------------------------------------------
                    If b_geometrylinegroups.Length > 0 Then
                        ' Geometry line groups ignore Description and CheckBox13 and always start
                        ' from slab_color, with the same level filter and highlight rule as the
                        ' mesh groups.
                        For i As Integer = 1 To b_geometrylinegroups.Length - 1
                            If Not IsNothing(b_geometrylinegroups(i)) Then
                                For k As Integer = 0 To b_geometrylinegroups(i).Entities.Count - 1
                                    b_geometrylinegroups(i).Entities(k).ColorMethod = colorMethodType.byEntity
                                    ConvertColorToRGB(slab_color, R, G, B)

                                    If b_geometrylinegroups(i).levelIndex >= Combo2.SelectedIndex And _
                                       b_geometrylinegroups(i).levelIndex <= Combo3.SelectedIndex Then
                                        b_geometrylinegroups(i).Entities(k).Color = Color.FromArgb(slab_transparent, R, G, B)
                                    Else
                                        b_geometrylinegroups(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                                    End If

                                    If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 0 Then
                                        b_geometrylinegroups(i).Entities(k).Color = find_color
                                    End If
                                Next
                            End If
                        Next  'vsetky slaby
                    End If
                Else '2015
                    ' Without Mesh2009, only the "ribbed" description changes the base color; a
                    ' "void" description gets no separate color in this branch.
                    For i As Integer = 1 To b_slab.Length - 1
                        If Not IsNothing(b_slab(i)) Then
                            For k As Integer = 0 To b_slab(i).Entities.Count - 1
                                b_slab(i).Entities(k).ColorMethod = colorMethodType.byEntity
                                If b_slab(i).Description = "ribbed" Then
                                    ConvertColorToRGB(ribbed_slab_color, R, G, B)
                                Else
                                    ConvertColorToRGB(slab_color, R, G, B)
                                End If

                                If b_slab(i).levelIndex >= Combo2.SelectedIndex And _
                                  b_slab(i).levelIndex <= Combo3.SelectedIndex Then
                                    b_slab(i).Entities(k).Color = Color.FromArgb(slab_transparent, R, G, B)
                                    If b_slab(i).Entities(k).GroupIndex = 888 Then b_slab(i).Entities(k).Color = Color.Black
                                Else
                                    b_slab(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                                End If

                                If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 0 Then
                                    b_slab(i).Entities(k).Color = find_color
                                End If
                            Next
                        End If
                    Next  'vsetky slaby
                End If
            End If

            ' Beams, columns, inclined columns and piles follow one pattern: a fixed base color,
            ' the category alpha inside the level range and the building alpha outside it. Each
            ' then applies the highlight for its own iFindtypeEyeshot code, 1, 3, 4 and 5 in that
            ' order.
            If iWhat = 999 Or iWhat = 1 Then
                For i As Integer = 1 To b_beam.Length - 1
                    If Not IsNothing(b_beam(i)) Then
                        For k As Integer = 0 To b_beam(i).Entities.Count - 1
                            b_beam(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(beam_color, R, G, B)

                            If b_beam(i).levelIndex >= Combo2.SelectedIndex And _
                                b_beam(i).levelIndex <= Combo3.SelectedIndex Then
                                b_beam(i).Entities(k).Color = Color.FromArgb(beam_transparent, R, G, B)
                            Else
                                b_beam(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                            End If

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 1 Then
                                b_beam(i).Entities(k).Color = find_color
                            End If
                        Next
                    End If
                Next  'vsetky
            End If

            ' Walls use the same level filter but add two overrides, applied in order: the core
            ' color when Check33 is checked, then the search highlight with code 2.
            If iWhat = 999 Or iWhat = 2 Then
                For i As Integer = 1 To b_wall.Length - 1
                    If Not IsNothing(b_wall(i)) Then
                        For k As Integer = 0 To b_wall(i).Entities.Count - 1
                            b_wall(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ' GroupIndex 999 on a wall entity selects wall_void_color instead of
                            ' wall_color; the level alpha is still applied afterwards.
                            If b_wall(i).Entities(k).GroupIndex = 999 Then  ' iba v pripade murov
                                ConvertColorToRGB(wall_void_color, R, G, B)
                            Else
                                ConvertColorToRGB(wall_color, R, G, B)
                            End If

                            If b_wall(i).levelIndex >= Combo2.SelectedIndex And _
                              b_wall(i).levelIndex <= Combo3.SelectedIndex Then
                                b_wall(i).Entities(k).Color = Color.FromArgb(wall_transparent, R, G, B)
                            Else
                                b_wall(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                            End If

                            '==================================
                            ' let find core
                            '==================================
                            If Check33.Checked = True Then
                                ' The core test asks whether wall number i appears in the WallList
                                ' of any wall group referenced by the first General.nSWC entries
                                ' of General.SWC, counted from 1. The answer depends only on i, so
                                ' every entity of one wall gets the same result.
                                Dim wall_in_core As Integer = 0
                                For ii As Integer = 1 To General.nSWC
                                    ' wallgrouplist is read with j - 1 because it is indexed from
                                    ' zero while j runs from 1 to Count; an empty list gives no
                                    ' iterations.
                                    For j As Integer = 1 To General.SWC(ii).wallgrouplist.Count
                                        If General.Wallgroups(General.SWC(ii).wallgrouplist(j - 1)).WallList.Contains(i) Then
                                            wall_in_core = 1
                                            Exit For
                                        End If
                                    Next j
                                    ' The inner Exit For leaves only the j loop, so the flag is
                                    ' checked again here to stop scanning the remaining SWC
                                    ' entries once the wall has been found.
                                    If wall_in_core = 1 Then Exit For
                                Next ii
                                If wall_in_core = 1 Then
                                    'ibaze tu nastav ciernu ak je i v jadre (wallindex)
                                    ConvertColorToRGB(wall_core_color, R, G, B)
                                    ' A wall found in a core is drawn fully opaque with
                                    ' wall_core_color whatever its level, because alpha 255
                                    ' replaces both the wall alpha and the building alpha.
                                    b_wall(i).Entities(k).Color = Color.FromArgb(255, R, G, B)
                                End If
                            End If

                            ' Applied after the core color, so a highlighted core wall shows
                            ' find_color.
                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 2 Then 'iba steny
                                b_wall(i).Entities(k).Color = find_color
                            End If
                        Next
                    End If
                Next  'vsetky steny
            End If


            If iWhat = 999 Or iWhat = 3 Then
                For i As Integer = 1 To b_col.Length - 1
                    If Not IsNothing(b_col(i)) Then
                        For k As Integer = 0 To b_col(i).Entities.Count - 1
                            b_col(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(column_color, R, G, B)

                            If b_col(i).levelIndex >= Combo2.SelectedIndex And _
                              b_col(i).levelIndex <= Combo3.SelectedIndex Then
                                b_col(i).Entities(k).Color = Color.FromArgb(column_transparent, R, G, B)
                            Else
                                b_col(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                            End If

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 3 Then
                                b_col(i).Entities(k).Color = find_color
                            End If
                        Next
                    End If
                Next  'vsetky
            End If

            If iWhat = 999 Or iWhat = 4 Then
                For i As Integer = 1 To b_col_inc.Length - 1
                    If Not IsNothing(b_col_inc(i)) Then
                        For k As Integer = 0 To b_col_inc(i).Entities.Count - 1
                            b_col_inc(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ' Inclined columns have their own base color, columninclined_color,
                            ' but share column_transparent with the straight columns.
                            ConvertColorToRGB(columninclined_color, R, G, B)

                            If b_col_inc(i).levelIndex >= Combo2.SelectedIndex And _
                              b_col_inc(i).levelIndex <= Combo3.SelectedIndex Then
                                b_col_inc(i).Entities(k).Color = Color.FromArgb(column_transparent, R, G, B)
                            Else
                                b_col_inc(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                            End If

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 4 Then
                                b_col_inc(i).Entities(k).Color = find_color
                            End If
                        Next
                    End If
                Next  'vsetky skosene
            End If

            If iWhat = 999 Or iWhat = 5 Then
                For i As Integer = 1 To b_pile.Length - 1
                    If Not IsNothing(b_pile(i)) Then
                        For k As Integer = 0 To b_pile(i).Entities.Count - 1
                            b_pile(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ' Piles share column_color and column_transparent with straight
                            ' columns, so only the highlight code 5 tells them apart in this
                            ' method.
                            ConvertColorToRGB(column_color, R, G, B)

                            If b_pile(i).levelIndex >= Combo2.SelectedIndex And _
                              b_pile(i).levelIndex <= Combo3.SelectedIndex Then
                                b_pile(i).Entities(k).Color = Color.FromArgb(column_transparent, R, G, B)
                            Else
                                b_pile(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                            End If

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 5 Then
                                b_pile(i).Entities(k).Color = find_color
                            End If
                        Next
                    End If
                Next  'vsetky pilots
            End If

            '==============================
            ' bracings 
            '==============================
            If iWhat = 999 Or iWhat = 6 Then
                ' For the in-range case, bracings reuse wall_transparent rather than an alpha of
                ' their own, and they are highlighted with code 6.
                For i As Integer = 1 To b_br.Length - 1
                    If Not IsNothing(b_br(i)) Then
                        For k As Integer = 0 To b_br(i).Entities.Count - 1
                            b_br(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(bracing_color, R, G, B)

                            If b_br(i).levelIndex >= Combo2.SelectedIndex And _
                              b_br(i).levelIndex <= Combo3.SelectedIndex Then
                                b_br(i).Entities(k).Color = Color.FromArgb(wall_transparent, R, G, B)
                            Else
                                b_br(i).Entities(k).Color = Color.FromArgb(building_transparent, R, G, B)
                            End If

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 6 Then
                                b_br(i).Entities(k).Color = find_color
                            End If
                        Next 'k
                    End If
                Next  'vsetky brs
            End If

            '==========================
            ' hydraulicke tlmice
            '============================
            If iWhat = 999 Or iWhat = 7 Then
                ' Springs skip the level filter: every entity uses column_transparent whatever its
                ' levelIndex, and code 7 gives the highlight.
                For i As Integer = 1 To b_spring.Length - 1
                    If Not IsNothing(b_spring(i)) Then
                        For k As Integer = 0 To b_spring(i).Entities.Count - 1
                            b_spring(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(spring_color, R, G, B)

                            b_spring(i).Entities(k).Color = Color.FromArgb(column_transparent, R, G, B)

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 7 Then
                                b_spring(i).Entities(k).Color = find_color
                            End If
                        Next 'k
                    End If
                Next  'vsetky brs
            End If

            '========================
            ' CSL tendon
            '=========================
            If iWhat = 999 Or iWhat = 8 Then
                ' b_tendon, b_supportline, b_PL and b_LL are drawn fully opaque with no level
                ' filter. The highlight uses findtendon_color for code 8, find_color for 9 and
                ' find_load_color for 10 and 11.
                For i As Integer = 1 To b_tendon.Length - 1
                    If Not IsNothing(b_tendon(i)) Then
                        For k As Integer = 0 To b_tendon(i).Entities.Count - 1
                            b_tendon(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(tendon_color, R, G, B)

                            b_tendon(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 8 Then
                                b_tendon(i).Entities(k).Color = findtendon_color
                            End If
                        Next 'k
                    End If
                Next  'vsetky CSL tendon support line
            End If

            '========================
            ' line support line
            '=========================
            If iWhat = 999 Or iWhat = 9 Then
                For i As Integer = 1 To b_supportline.Length - 1
                    If Not IsNothing(b_supportline(i)) Then
                        For k As Integer = 0 To b_supportline(i).Entities.Count - 1
                            b_supportline(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(supportline_color, R, G, B)

                            b_supportline(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 9 Then
                                b_supportline(i).Entities(k).Color = find_color
                            End If
                        Next 'k
                    End If
                Next  'vsetky support line
            End If

            '========================
            ' point load
            '=========================
            If iWhat = 999 Or iWhat = 10 Then
                For i As Integer = 1 To b_PL.Length - 1
                    If Not IsNothing(b_PL(i)) Then
                        For k As Integer = 0 To b_PL(i).Entities.Count - 1
                            b_PL(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(PL_color, R, G, B)

                            b_PL(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 10 Then
                                b_PL(i).Entities(k).Color = find_load_color
                            End If
                        Next 'k
                    End If
                Next  'vsetky point load
            End If

            '========================
            ' line load
            '=========================
            If iWhat = 999 Or iWhat = 11 Then
                For i As Integer = 1 To b_LL.Length - 1
                    If Not IsNothing(b_LL(i)) Then
                        For k As Integer = 0 To b_LL(i).Entities.Count - 1
                            b_LL(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(LL_color, R, G, B)

                            b_LL(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                            If i = General.iFindEyeShotNumber And General.iFindEyeshot = True And General.iFindtypeEyeshot = 11 Then
                                b_LL(i).Entities(k).Color = find_load_color
                            End If
                        Next 'k
                    End If
                Next  'vsetky line load
            End If

            '========================
            '  hinge load
            '=========================
            If iWhat = 999 Or iWhat = 12 Then
                ' b_HL entities are opaque in HL_color and never highlighted, since no
                ' iFindtypeEyeshot code is checked for this array.
                For i As Integer = 1 To b_HL.Length - 1
                    If Not IsNothing(b_HL(i)) Then
                        For k As Integer = 0 To b_HL(i).Entities.Count - 1
                            b_HL(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(HL_color, R, G, B)

                            b_HL(i).Entities(k).Color = Color.FromArgb(255, R, G, B)
                        Next 'k
                    End If
                Next  'vsetky 
            End If

            '========================
            ' pressure load
            '=========================
            If iWhat = 999 Or iWhat = 13 Then
                ' Code 13 recolors two arrays, b_PP and then b_AL, both with PP_color at a fixed
                ' alpha of 150 regardless of level; neither takes a highlight.
                For i As Integer = 1 To b_PP.Length - 1
                    If Not IsNothing(b_PP(i)) Then
                        For k As Integer = 0 To b_PP(i).Entities.Count - 1
                            b_PP(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(PP_color, R, G, B)

                            b_PP(i).Entities(k).Color = Color.FromArgb(150, R, G, B)
                        Next 'k
                    End If
                Next  'vsetky 



                For i As Integer = 1 To b_AL.Length - 1
                    If Not IsNothing(b_AL(i)) Then
                        For k As Integer = 0 To b_AL(i).Entities.Count - 1
                            b_AL(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(PP_color, R, G, B)

                            b_AL(i).Entities(k).Color = Color.FromArgb(150, R, G, B)
                        Next 'k
                    End If
                Next  'vsetky 
            End If

            '===================================
            '  soil model
            '=======================================
            If iWhat = 999 Or iWhat = 14 Then
                ' Soil ignores the level range and always uses soil_transparent, with no
                ' highlight.
                For i As Integer = 1 To b_soil.Length - 1
                    If Not IsNothing(b_soil(i)) Then
                        For k As Integer = 0 To b_soil(i).Entities.Count - 1
                            b_soil(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(soil_color, R, G, B)

                            b_soil(i).Entities(k).Color = Color.FromArgb(soil_transparent, R, G, B)
                        Next 'k
                    End If
                Next  'vsetky 
            End If

            '==================================
            ' naplnki pre tony vysiek
            '===================================
            If iWhat = 999 Or iWhat = 15 Or iWhat = 17 Or iWhat = 18 Then
                ' Level lines are repainted by 999, 15, 17 and 18, so the deformed and mode-shape
                ' views recolor them along with their own arrays.
                For i As Integer = 1 To b_level_lines.Length - 1
                    If Not IsNothing(b_level_lines(i)) Then
                        For k As Integer = 0 To b_level_lines(i).Entities.Count - 1
                            b_level_lines(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ' Converting Color.Black and rebuilding it with alpha 255 yields
                            ' opaque black for every level line entity.
                            ConvertColorToRGB(Color.Black, R, G, B)
                            b_level_lines(i).Entities(k).Color = Color.FromArgb(255, R, G, B)
                        Next
                    End If
                Next  'vsetky
            End If


            '==============
            '  ground tony
            '============
            If iWhat = 999 Or iWhat = 16 Or iWhat = 17 Or iWhat = 18 Then
                ' m_ground is a single entity that may be Nothing. When present, it is switched to
                ' byEntity and set to Color.Transparent for codes 999, 16, 17 and 18.
                If Not IsNothing(m_ground) Then
                    m_ground.ColorMethod = colorMethodType.byEntity
                    m_ground.Color = Color.Transparent
                End If
            End If

            '==============
            ' TONY ZO skutocnou deformaciou
            '============
            If iWhat = 17 Then
                '---------
                ' slab
                '-----------
                For i As Integer = 1 To b_slab_deformed_hor.Length - 1
                    ' Reached only with iWhat 17, never through 999. The deformed slab, wall,
                    ' column and inclined column arrays take their element base colors fully
                    ' opaque, with no level filter or highlight.
                    If Not IsNothing(b_slab_deformed_hor(i)) Then
                        For k As Integer = 0 To b_slab_deformed_hor(i).Entities.Count - 1
                            b_slab_deformed_hor(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(slab_color, R, G, B)

                            b_slab_deformed_hor(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                ' The second deformed slab array also uses opaque slab_color, so both deformed
                ' slab sets look alike.
                For i As Integer = 1 To b_slab_deformed_triangle.Length - 1
                    If Not IsNothing(b_slab_deformed_triangle(i)) Then
                        For k As Integer = 0 To b_slab_deformed_triangle(i).Entities.Count - 1
                            b_slab_deformed_triangle(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(slab_color, R, G, B)

                            b_slab_deformed_triangle(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '****************
                ' deform WALL
                '*******************
                For i As Integer = 1 To b_wall_deformed.Length - 1
                    If Not IsNothing(b_wall_deformed(i)) Then
                        For k As Integer = 0 To b_wall_deformed(i).Entities.Count - 1
                            b_wall_deformed(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(wall_color, R, G, B)

                            b_wall_deformed(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '****************
                ' deform COLUMN
                '*******************
                For i As Integer = 1 To b_col_deformed.Length - 1
                    ' Both deformed column arrays, straight and inclined, use column_color;
                    ' columninclined_color is not used for the deformed shape.
                    If Not IsNothing(b_col_deformed(i)) Then
                        For k As Integer = 0 To b_col_deformed(i).Entities.Count - 1
                            b_col_deformed(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(column_color, R, G, B)

                            b_col_deformed(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '****************
                ' deform inclined column
                '*******************
                For i As Integer = 1 To b_col_inc_deformed.Length - 1
                    If Not IsNothing(b_col_inc_deformed(i)) Then
                        For k As Integer = 0 To b_col_inc_deformed(i).Entities.Count - 1
                            b_col_inc_deformed(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(column_color, R, G, B)

                            b_col_inc_deformed(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '-----
                ' SLAB UNDEFORMED
                '-----------------
                For i As Integer = 1 To b_slab_undeformed_wire.Length - 1
                    ' The undeformed wire arrays for slabs, walls and columns are all painted
                    ' opaque blue, independent of the element color fields.
                    If Not IsNothing(b_slab_undeformed_wire(i)) Then
                        For k As Integer = 0 To b_slab_undeformed_wire(i).Entities.Count - 1
                            b_slab_undeformed_wire(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(Color.Blue, R, G, B)

                            b_slab_undeformed_wire(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '****************
                '  DEFORM wall undeformed
                '*******************
                For i As Integer = 1 To b_wall_undeformed_wire.Length - 1
                    If Not IsNothing(b_wall_undeformed_wire(i)) Then
                        For k As Integer = 0 To b_wall_undeformed_wire(i).Entities.Count - 1
                            b_wall_undeformed_wire(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(Color.Blue, R, G, B)

                            b_wall_undeformed_wire(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '******************************
                '  deform  column undeformed
                '*******************************
                For i As Integer = 1 To b_col_undeformed_wire.Length - 1
                    If Not IsNothing(b_col_undeformed_wire(i)) Then
                        For k As Integer = 0 To b_col_undeformed_wire(i).Entities.Count - 1
                            b_col_undeformed_wire(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(Color.Blue, R, G, B)

                            b_col_undeformed_wire(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky
            End If

            '*********
            ' modeshape
            '*********
            If iWhat = 18 Then
                '---------
                ' slab
                '-----------
                For i As Integer = 1 To b_slab_modeshape.Length - 1
                    ' Reached only with iWhat 18: mode-shape slabs and walls use opaque slab_color
                    ' and wall_color.
                    If Not IsNothing(b_slab_modeshape(i)) Then
                        For k As Integer = 0 To b_slab_modeshape(i).Entities.Count - 1
                            b_slab_modeshape(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(slab_color, R, G, B)

                            b_slab_modeshape(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '****************
                ' modeshape
                '*******************
                For i As Integer = 1 To b_wall_modeshape.Length - 1
                    If Not IsNothing(b_wall_modeshape(i)) Then
                        For k As Integer = 0 To b_wall_modeshape(i).Entities.Count - 1
                            b_wall_modeshape(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(wall_color, R, G, B)

                            b_wall_modeshape(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '****************
                ' modeshape
                '*******************
                For i As Integer = 1 To b_col_modeshape.Length - 1
                    ' Mode-shape columns are painted opaque black rather than column_color.
                    If Not IsNothing(b_col_modeshape(i)) Then
                        For k As Integer = 0 To b_col_modeshape(i).Entities.Count - 1
                            b_col_modeshape(i).Entities(k).ColorMethod = colorMethodType.byEntity
                            ConvertColorToRGB(Color.Black, R, G, B)

                            b_col_modeshape(i).Entities(k).Color = Color.FromArgb(255, R, G, B)

                        Next
                    End If
                Next  'vsetky

                '------------------------
                ' jointbox
                ''---------------------
                If Not IsNothing(b_jointbox_modeshape) Then

                    ' b_jointbox_modeshape is a single group rather than an array, so after its
                    ' Nothing check its entities are walked directly and painted opaque white.
                    For k As Integer = 0 To b_jointbox_modeshape.Entities.Count - 1
                        b_jointbox_modeshape.Entities(k).ColorMethod = colorMethodType.byEntity
                        ConvertColorToRGB(Color.White, R, G, B)

                        b_jointbox_modeshape.Entities(k).Color = Color.FromArgb(255, R, G, B)

                    Next

                End If ' jointbox
            End If

            ' Runs once after all selected sections, so the new colors appear in a single repaint.
            ' Refresh and Invalidate request the redraw, and UpdateBoundingBox recomputes the
            ' extents of Viewport1.Entities.
            Viewport1.Refresh()
            Viewport1.Invalidate()
            Viewport1.Entities.UpdateBoundingBox()

            ' Reached only when every selected section and the refresh have finished, signalling
            ' success through the empty message.
            imessage_error = ""
        Catch ex As Exception
            ' The exception object is not kept, so the caller learns of the failure only through
            ' imessage_error still holding "update color".
            Exit Sub
        End Try
    End Sub

End Class
