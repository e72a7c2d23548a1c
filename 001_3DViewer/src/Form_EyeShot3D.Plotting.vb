' Refreshes the Eyeshot 3D view after a model variable or display option changes, and supplies the
' height and load-arrow helpers used when drawing. update_plotting takes a change code and redraws
' only the label or load sets that are still empty and whose check box is ticked. It then
' reapplies colour, visibility, display mode and projection, and redraws the viewport. The helpers
' turn a member's level index into storey heights and elevations from General.LEVELS, indexed from
' NLEVEL or NSTOREY downward, and map a load magnitude onto an arrow length and tip height.
Imports devDept.Eyeshot
Imports devDept.Graphics

Partial Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    ' Labels


    'Blocks

    Private Sub update_plotting(ByVal iWhat As Integer)
        'updates PLOTTING for any integer: iwhat
        'automatically calls update_visibility()

        System.Windows.Forms.Application.DoEvents()
        ' Input is blocked and the progress bar shown for the whole refresh; both are undone at
        ' the end unless an error closes the form.
        Me.Enabled = False
        ProgressBar1.Visible = True
        Label11.Visible = True
        ' The combo index is zero-based and load cases one-based, so the first entry is case 1;
        ' with no selection (-1) this gives 0.
        iloadcase = ComboBox1.SelectedIndex + 1

        ' Passed to every plot routine; if it is non-empty when an exception is caught, the Catch
        ' block closes the form.
        Dim error_message As String = ""

        Try
            ' Each test Not (arr.Length <> 1 AndAlso Not arr(1) Is Nothing) is true when the label
            ' array has only slot 0 or slot 1 is Nothing, that is, no labels are drawn yet, so
            ' labels are added once rather than stacked.
            If iWhat = 100 Then 'slab mesh var edited
                If Not (m_slabmeshgroup_label.Length <> 1 AndAlso Not m_slabmeshgroup_label(1) Is Nothing) And Check12.Checked Then
                    plot_slabs_label(error_message)
                End If
            End If
            If iWhat = 101 Then 'frames var edited
                If Not (m_beam_label.Length <> 1 AndAlso Not m_beam_label(1) Is Nothing) And Check22.Checked Then
                    plot_beams_label(error_message)
                End If
            End If


            If iWhat = 102 Then 'walls var edited
                If Check32.Checked Then
                    ' Wall labels are rebuilt when none exist or when SWC items exist: old ones
                    ' are removed from the viewport and the array is resized to NWALL+1 slots,
                    ' slot 0 unused, before replotting.
                    If Not (m_wall_label.Length <> 1 AndAlso Not m_wall_label(1) Is Nothing) OrElse General.nSWC > 0 Then
                        If b_wall.Length > 1 Then
                            If Not b_wall(1) Is Nothing Then
                                For k As Integer = 1 To b_wall.Length - 1
                                    'remove first
                                    If Not m_wall_label(k) Is Nothing Then
                                        viewport1.Labels.Remove(m_wall_label(k))
                                    End If

                                Next
                                ReDim m_wall_label(General.NWALL)

                            End If

                        End If
                        plot_walls_label(error_message)

                    End If
                    If Not (m_br_label.Length <> 1 AndAlso Not m_br_label(1) Is Nothing) Then
                        plot_bracings_label(error_message)


                    End If

                End If


                ' SWC labels are handled whether or not Check32 is ticked; the array is cleared
                ' and resized to nSWC, and Check33 then decides whether they are plotted again.
                If Not (m_SWC_label.Length <> 1 AndAlso Not m_SWC_label(1) Is Nothing) Then
                    For k = 1 To m_SWC_label.Length - 1
                        'remove first
                        If Not m_SWC_label(k) Is Nothing Then
                            viewport1.Labels.Remove(m_SWC_label(k))
                        End If

                    Next
                    ReDim m_SWC_label(General.nSWC)

                End If

                If Check33.Checked Then
                    plot_SWC_labels(error_message)
                End If

            End If

            If iWhat = 103 Then
                ' 103 = col or pile var edited
                If Check42.Checked Then
                    If Not (m_col_label.Length <> 1 AndAlso Not m_col_label(1) Is Nothing) Then
                        plot_columns_label(error_message)
                    End If

                    If Not (m_col_inc_label.Length <> 1 AndAlso Not m_col_inc_label(1) Is Nothing) Then
                        plot_inclined_columns_label(error_message)
                    End If
                    If Not (m_pile_label.Length <> 1 AndAlso Not m_pile_label(1) Is Nothing) Then
                        plot_piles_label(error_message)
                    End If
                    If Not (m_spring_label.Length <> 1 AndAlso Not m_spring_label(1) Is Nothing) Then
                        plot_springs_label(error_message)
                    End If

                End If

            End If

            If iWhat = 108 Then ' tendon
                If Check72.Checked Then
                    If Not (m_tendon_label.Length <> 1 AndAlso Not m_tendon_label(1) Is Nothing) Then
                        plot_tendons_label(error_message)

                    End If
                End If
            End If

            If iWhat = 109 Then ' 109
                If Check82.Checked Then
                    If Not (m_supportline_label.Length <> 1 AndAlso Not m_supportline_label(1) Is Nothing) Then
                        plot_supportline_label(error_message)

                    End If
                End If
            End If
            If iWhat = 115 Then 'LEVEL
                If Check52.Checked Then
                    ' Level labels sit in a two-dimensional array, and an empty entry at
                    ' (NLEVEL-1, 1) is taken to mean they are not drawn.
                    If m_level_labels Is Nothing Then
                        plot_level_label(error_message)
                    ElseIf m_level_labels(General.NLEVEL - 1, 1) Is Nothing Then
                        plot_level_label(error_message)

                    End If

                End If
            End If

            ' Unlike the label codes, code 8 removes every tendon block, each named "Tendon k",
            ' and every tendon label, resizes both arrays to NTENDON, then calls plot_tendons
            ' without checking a box here.
            If iWhat = 8 Then ' tendon erase all
                ' Erase all tendon plots

                If b_tendon.Length > 1 Then
                    If Not b_tendon(1) Is Nothing Then
                        For k As Integer = 1 To b_tendon.Length - 1
                            'remove first
                            If Not b_tendon(k) Is Nothing Then viewport1.Blocks.Remove("Tendon " & k.ToString())
                            If Not m_tendon_label(k) Is Nothing Then
                                viewport1.Labels.Remove(m_tendon_label(k))
                            End If
                        Next
                        ReDim b_tendon(General.NTENDON)
                        ReDim m_tendon_label(General.NTENDON)

                    End If
                End If
                plot_tendons(error_message)

            End If

            If iWhat = 10 Or iWhat = 11 Or iWhat = 12 Or iWhat = 13 Or iWhat = 200 Or iWhat = 112 Or iWhat = 116 Then '10,11,12,13,200,112,116
                ' For these load codes each load kind is drawn with its labels only when its block
                ' array is empty and its check box is ticked; horizontal loads test only the array
                ' length.
                If (b_PL.Length = 1 OrElse b_PL(1) Is Nothing) And CheckBox33.Checked Then
                    ' Adding point load plot
                    plot_pointloads(max_PL_length, min_PL_length, line_dia_PL, arrow_dia_PL, arrow_length_PL, slices_load, error_message)
                    plot_pointloads_label(error_message)
                End If


                If (b_LL.Length = 1 OrElse b_LL(1) Is Nothing) And CheckBox4.Checked Then
                    ' Plot line loads
                    plot_lineloads(max_LL_length, min_LL_length, line_dia_LL, arrow_dia_LL, arrow_length_LL, slices_load, error_message)
                    plot_lineloads_label(error_message)

                End If


                If (b_PP.Length = 1 OrElse b_PP(1) Is Nothing) And CheckBox5.Checked Then
                    ' Plot pressure loads
                    plot_pressureload(max_PP_length, error_message)
                    plot_pressureloads_label(error_message)

                End If

                If b_HL.Length = 1 And CheckBox10.Checked Then
                    ' Plot horizontal loads
                    plot_horizontalloads(min_dim, slices_load, error_message)
                    plot_horizontalloads_label(error_message)

                End If
                If (b_AL.Length = 1 OrElse b_AL(1) Is Nothing) And CheckBox14.Checked Then
                    ' Plot area loads
                    plot_arealoads(max_AL_length, error_message)
                    plot_arealoads_label(error_message)

                End If
            End If

            ' Cleared so that an exception from the refresh steps below does not close the form.
            error_message = ""
            ' Runs after any plotting above, so blocks added in this call are included.
            update_color(999, "")
            update_visibility(999)
            DisplayMode()

            ' Check51 chooses perspective; otherwise the camera is orthographic.
            If Check51.Checked Then
                Viewport1.Camera.ProjectionMode = projectionType.Perspective
            Else
                Viewport1.Camera.ProjectionMode = projectionType.Orthographic
            End If

            ' Near and far planes are fitted to the current entities before the redraw.
            If Not Viewport1.Entities Is Nothing Then
                Viewport1.AdjustNearAndFarPlanes()
            End If
            Viewport1.Invalidate()
            Viewport1.Refresh()
            Viewport1.Entities.UpdateBoundingBox()

        Catch ex As Exception
            ' An exception with an empty error_message is swallowed, and the method goes on to
            ' hide the progress bar and re-enable the form.
            If Not error_message = "" Then
                MsgBox("Error: " & error_message, , "3DView")
                ' The form is disposed here, so Return skips the re-enable steps below.
                Me.Dispose()
                Me.Close()

                Return

            End If

        End Try

        ProgressBar1.Visible = False
        Label11.Text = ""
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns in tt the total height a bracing spans and in z1 and z2 its bottom and top
    ''' elevations.
    ''' </summary>
    Public Sub get_bracing_height_storey(ByVal i As Integer, ByRef tt As Single, ByRef z1 As Single, ByRef z2 As Single)

        ' Example: NSTOREY=5 and LevelINDEX=2 give col_storey_lv=4; with FloorsAbove=2, tt =
        ' LEVELS(4).Height + LEVELS(5).Height.
        Dim col_storey_lv As Integer = General.NSTOREY - General.BRACINGS(i).LevelINDEX + 1
        tt = General.LEVELS(col_storey_lv).Height
        ' Each further floor adds the height of the next level entry, up to six floors in all.
        If General.BRACINGS(i).FloorsAbove >= 2 Then
            tt = tt + General.LEVELS(col_storey_lv + 1).Height
        End If
        If General.BRACINGS(i).FloorsAbove >= 3 Then
            tt = tt + General.LEVELS(col_storey_lv + 2).Height
        End If
        If General.BRACINGS(i).FloorsAbove >= 4 Then
            tt = tt + General.LEVELS(col_storey_lv + 3).Height
        End If
        If General.BRACINGS(i).FloorsAbove >= 5 Then
            tt = tt + General.LEVELS(col_storey_lv + 4).Height
        End If
        If General.BRACINGS(i).FloorsAbove = 6 Then
            tt = tt + General.LEVELS(col_storey_lv + 5).Height
        End If
        'because level list goes upside down

        col_storey_lv = General.BRACINGS(i).LevelINDEX
        ' Example: NLEVEL=6 and LevelINDEX=2 put z1 at LEVELS(4).Elevation, and z2 is z1 plus the
        ' summed height.
        z1 = General.LEVELS(General.NLEVEL - col_storey_lv).Elevation
        z2 = z1 + tt
    End Sub
    ''' <summary>
    ''' Returns the storey height under a column as the elevation difference between two adjacent
    ''' level entries.
    ''' </summary>
    Public Sub get_column_height(ByVal i As Integer, ByRef iheight As Single)
        Dim col_storey_lv As Integer
        ' Default used if the lookup below throws, for example on an out-of-range index.
        iheight = 3



        Try
            ' Example: NLEVEL=6 and LevelINDEX=2 give col_storey_lv=5, so the height is
            ' LEVELS(5).Elevation minus LEVELS(4).Elevation.
            col_storey_lv = General.NLEVEL - General.COLUMNS(i).LevelINDEX + 1
            iheight = General.LEVELS(col_storey_lv).Elevation - General.LEVELS(col_storey_lv - 1).Elevation
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same calculation as get_column_height, using the wall's level index and the same default of
    ''' 3.
    ''' </summary>
    Public Sub get_wall_height(ByVal i As Integer, ByRef iheight As Single)
        Dim col_storey_lv As Integer
        iheight = 3
        Try
            col_storey_lv = General.NLEVEL - General.WALLS(i).LevelINDEX + 1
            iheight = General.LEVELS(col_storey_lv).Elevation - General.LEVELS(col_storey_lv - 1).Elevation
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Gives a point-load arrow its shaft length, head size dd and tip height zz.
    ''' </summary>
    Public Sub get_pointload_dd_zz(ByVal i As Integer, ByRef PL_length As Single, ByRef dd As Single, ByRef zz As Single)
        Dim z_offset As Single

        If Not max_PL_mag = min_PL_mag Then
            ' Linear map from magnitude to length. Example: magnitudes 10 to 50, lengths 1 to 3,
            ' magnitude 30 gives 3 - 20*2/40 = 2.
            PL_length = max_PL_length - (max_PL_mag - General.POINTLOADS(i).magnitude) * (max_PL_length - min_PL_length) / (max_PL_mag - min_PL_mag)
        Else
            ' All loads of equal magnitude are drawn at the minimum length, and the division by
            ' zero is avoided.
            PL_length = min_PL_length
        End If

        ' The arrow head length is taken off, leaving the shaft, and dd is set to twice the head
        ' length.
        PL_length = PL_length - arrow_length_PL
        dd = arrow_length_PL * 2

        ' Only oxst uses the load's own level; ox_3d and fb_3d use the first geometry line group's
        ' level, and other program types leave the offset at 0.
        If General.programType = myProgramType.oxst Then
            z_offset = General.LEVELS(General.NLEVEL - General.POINTLOADS(i).LevelINDEX).Elevation
        End If
        If General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d Then
            z_offset = General.LEVELS(General.NLEVEL - General.GeometryLineGroups(1).LevelINDEX).Elevation
        End If
        ' Adding the head back makes zz the offset plus the full interpolated length, for example
        ' 2 above the level in the case above.
        zz = z_offset + PL_length + arrow_length_PL
    End Sub

    ''' <summary>
    ''' Same scheme as get_pointload_dd_zz, using the line-load ranges and arrow sizes.
    ''' </summary>
    Public Sub get_lineload_dd_zz(ByVal i As Integer, ByRef LL_length As Single, ByRef dd As Single, ByRef zz As Single)

        Dim z_offset As Single


        If Not max_LL_mag = min_LL_mag Then
            LL_length = max_LL_length - (max_LL_mag - General.LINELOADS(i).magnitude) * (max_LL_length - min_LL_length) / (max_LL_mag - min_LL_mag)
        Else
            ' Unlike point loads, equal magnitudes fall back to the maximum length here.
            LL_length = max_LL_length

        End If


        LL_length = LL_length - arrow_length_LL
        dd = arrow_length_LL * 2

        If General.programType = myProgramType.oxst Then
            z_offset = General.LEVELS(General.NLEVEL - General.LINELOADS(i).LevelINDEX).Elevation
        End If
        If General.programType = myProgramType.ox_3d Or General.programType = myProgramType.fb_3d Then
            ' In ox_3d and fb_3d every line load is lifted by the same elevation, taken from
            ' GeometryLineGroups(1).
            z_offset = General.LEVELS(General.NLEVEL - General.GeometryLineGroups(1).LevelINDEX).Elevation
        End If
        zz = z_offset + LL_length + arrow_length_LL
    End Sub

End Class
