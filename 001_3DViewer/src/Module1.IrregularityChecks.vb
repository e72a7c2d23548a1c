' Checks a meshed building model for Turkish seismic code irregularities, using shared globals for
' levels, slabs, geometry line groups, mesh groups, columns, walls and building settings.
' ReadStoreyDrifts reads the per-level horizontal displacement result files. For each level it
' finds four corner nodes of the plan's bounding box and returns their X and Y displacement
' magnitudes sorted in ascending order. Check_A1_TDY and Check_B2_TDY each call it twice, once for
' the X and once for the Y earthquake load case, and derive a maximum-to-average ratio and a
' level-to-level ratio. The slab, column and envelope checks read the model arrays directly and
' report through ByRef strings, an error code or a flag.
Imports System.Math
Imports System.IO
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot

Partial Module Module1
    ''' <summary>
    ''' Fills dx(level, 1..4) and dy(level, 1..4) for load-case block lc. Lc_Lcc picks between the
    ''' plain and the "c" result files. ierr is set to 1 when there are no levels, 2 when a file is
    ''' missing and 3 when lc exceeds 20. ierr is written only on failure, so the caller must pass
    ''' 0. An empty slab or line-group list returns without setting ierr and leaves the arrays
    ''' untouched.
    ''' </summary>
    Sub ReadStoreyDrifts(ByVal Lc_Lcc As Integer, lc As Integer, ByRef dx(,) As Single, ByRef dy(,) As Single, ByRef ierr As Integer)
        If NLEVEL() <= 0 Then
            ierr = 1
            Exit Sub
        End If
        ' Mesh2009 decides the geometry source for the whole routine: geometry line groups when
        ' True, slabs otherwise.
        If Mesh2009 = True Then
            If NGeometryLineGroup <= 0 Then
                Exit Sub
            End If
        Else
            If NSLAB <= 0 Then
                Exit Sub
            End If
        End If
        Dim Xb1(0 To NLEVEL()) As Single
        Dim Yb1(0 To NLEVEL()) As Single
        Dim Xb2(0 To NLEVEL()) As Single
        Dim Yb2(0 To NLEVEL()) As Single

        Dim xg(0 To NLEVEL()) As Single
        Dim yg(0 To NLEVEL()) As Single
        Dim fname As String = ""


        ' File for level index level-1 goes into row level, so rows 0 and NLEVEL() are never
        ' written. Example: with NLEVEL() = 4, files 00, 01 and 02 fill rows 1, 2 and 3.
        For level = 1 To NLEVEL() - 1
            Dim fname1 As String = ""
            ' Example: level 3 gives "hdispl02.$" when Lc_Lcc is 0 and "hdispl02c.$" otherwise.
            If Lc_Lcc = 0 Then
                fname1 = ( _
                PathBRANORIOapp & "\" & _
                LTrim("hdispl") & LTrim(Format(level - 1, "00")) & ".$")
            Else
                fname1 = ( _
                PathBRANORIOapp & "\" & _
                LTrim("hdispl") & LTrim(Format(level - 1, "00")) & "c" & ".$")
            End If
            ' A missing file ends the whole routine, but rows of earlier levels have already been
            ' written.
            If System.IO.File.Exists(fname1) = False Then
                RESULTS = ResultType.None
                ierr = 2
                Exit Sub
            End If

            ' Tested only after the file exists, so a missing first file reports 2 even when lc is
            ' also out of range.
            If lc > 20 Then
                ierr = 3
                Exit Sub
            Else

                Dim infile As StreamReader
                infile = New StreamReader(fname1)

                Dim ndiffslabsoncurrentlevel As Integer = 0

                For ie = 1 To NSLAB
                    If SLABS(ie).LevelINDEX = level - 1 Then
                        ndiffslabsoncurrentlevel += 1
                    End If
                Next

                ' Xb1/Yb1 start very high and Xb2/Yb2 very low, the seeds for a running minimum
                ' and maximum. On Mesh2009 models the same variables go to both boundary calls.
                Dim Xb1_MINMAX As Single = 1.0E+30
                Dim Yb1_MINMAX As Single = 1.0E+30
                Dim Xb2_MINMAX As Single = -1.0E+30
                Dim Yb2_MINMAX As Single = -1.0E+30
                Dim n As Integer = 0

                Call GetSlabsBoundary(level - 1, Xb1_MINMAX, Yb1_MINMAX, Xb2_MINMAX, Yb2_MINMAX, n)
                If Mesh2009 = True Then
                    Call GetGeometryLineGroupsBoundary(level - 1, Xb1_MINMAX, Yb1_MINMAX, Xb2_MINMAX, Yb2_MINMAX, n)
                End If
                Dim corner1_x As Single
                Dim corner1_y As Single
                Dim corner2_x As Single
                Dim corner2_y As Single
                Dim corner3_x As Single
                Dim corner3_y As Single
                Dim corner4_x As Single
                Dim corner4_y As Single
                Dim number_c As Integer = 0
                Dim pt_known As Single(,) = New Single(10000, 2) {}

                ' Rows 1 to 4 hold the box corners counter-clockwise from (Xb1, Yb1), with X in
                ' column 1 and Y in column 2. Row 0 and column 0 are not used.
                number_c = 4
                pt_known(1, 1) = Xb1_MINMAX
                pt_known(1, 2) = Yb1_MINMAX

                pt_known(2, 1) = Xb2_MINMAX
                pt_known(2, 2) = Yb1_MINMAX

                pt_known(3, 1) = Xb2_MINMAX
                pt_known(3, 2) = Yb2_MINMAX

                pt_known(4, 1) = Xb1_MINMAX
                pt_known(4, 2) = Yb2_MINMAX

                ' The four coordinates returned here replace the box corners. These are the points
                ' that node coordinates must match within ZERO in the second pass.
                Call closest_node_horiz_disp(level - 1, pt_known, corner1_x, corner1_y, corner2_x, corner2_y, corner3_x, corner3_y, corner4_x, corner4_y)

                pt_known(1, 1) = corner1_x
                pt_known(1, 2) = corner1_y

                pt_known(2, 1) = corner2_x
                pt_known(2, 2) = corner2_y

                pt_known(3, 1) = corner3_x
                pt_known(3, 2) = corner3_y

                pt_known(4, 1) = corner4_x
                pt_known(4, 2) = corner4_y


                ' yazi1x(k, 1) and yazi1x(k, 2) hold the X and Y displacement of the node matched
                ' to point k. A zero X value counts as "not matched yet".
                Dim yazi1x(number_c, 2) As Single
                Dim line As String = ""
                ' Two header lines come before the first load-case block.
                line = infile.ReadLine()
                line = infile.ReadLine()

                ' Each load-case block holds one line per corner of every slab or line group on
                ' this level, followed by one extra line. Skipping lc-1 blocks lands on block lc.
                ' Example: with slabs of 4 and 5 corners, each block has 10 lines, so lc = 3
                ' starts after 2 + 20 lines.
                For i = 1 To lc - 1
                    If Mesh2009 = False Then
                        For ie = 1 To NSLAB
                            If SLABS(ie).LevelINDEX = level - 1 Then
                                For j = 1 To SLABS(ie).ncorner
                                    line = infile.ReadLine()
                                Next
                            End If
                        Next
                    Else
                        For ie = 1 To NGeometryLineGroup
                            If GeometryLineGroups(ie).LevelINDEX = level - 1 Then
                                For j = 1 To GeometryLineGroups(ie).ncorner
                                    line = infile.ReadLine()
                                Next
                            End If
                        Next
                    End If
                    line = infile.ReadLine()
                Next

                Dim string_array() As String = Nothing
                Dim coord_1 As Single
                Dim coord_2 As Single
                Dim displacement_closest_node_max As Single = 0.0
                ' First pass finds the largest absolute X or Y displacement in the block. Lines
                ' are read in the same slab and corner order as the model arrays, so each line
                ' belongs to corner j of element ie.
                If Mesh2009 = False Then

                    For ie = 1 To NSLAB
                        If SLABS(ie).LevelINDEX = level - 1 Then
                            For j = 1 To SLABS(ie).ncorner
                                line = infile.ReadLine
                                ' Fields 2 and 3 of the comma split are the X and Y displacements.
                                ' Val yields 0 for non-numeric text, and a line with fewer than
                                ' four fields throws.
                                string_array = line.Split(New Char() {","c})
                                coord_1 = Val(string_array(2))
                                coord_2 = Val(string_array(3))
                                If Math.Abs(coord_1) > displacement_closest_node_max Then
                                    displacement_closest_node_max = Math.Abs(coord_1)
                                End If
                                If Math.Abs(coord_2) > displacement_closest_node_max Then
                                    displacement_closest_node_max = Math.Abs(coord_2)
                                End If
                            Next
                        End If
                    Next
                Else
                    For ie = 1 To NGeometryLineGroup
                        If GeometryLineGroups(ie).LevelINDEX = level - 1 Then
                            For j = 1 To GeometryLineGroups(ie).ncorner
                                line = infile.ReadLine
                                string_array = line.Split(New Char() {","c})
                                coord_1 = Val(string_array(2))
                                coord_2 = Val(string_array(3))
                                If Math.Abs(coord_1) > displacement_closest_node_max Then
                                    displacement_closest_node_max = Math.Abs(coord_1)
                                End If
                                If Math.Abs(coord_2) > displacement_closest_node_max Then
                                    displacement_closest_node_max = Math.Abs(coord_2)
                                End If
                            Next
                        End If
                    Next

                End If

                infile.Close()

                Dim coord_1_relative As Single
                Dim coord_2_relative As Single
                Dim node_X As Single
                Dim node_Y As Single


                ' The file is reopened and skipped exactly as before, so the second pass reads the
                ' same lines in the same order.
                infile = New StreamReader(fname1)
                line = infile.ReadLine()
                line = infile.ReadLine()

                For i = 1 To lc - 1
                    If Mesh2009 = False Then
                        For ie = 1 To NSLAB
                            If SLABS(ie).LevelINDEX = level - 1 Then
                                For j = 1 To SLABS(ie).ncorner
                                    line = infile.ReadLine()
                                Next
                            End If
                        Next
                    Else
                        For ie = 1 To NGeometryLineGroup
                            If GeometryLineGroups(ie).LevelINDEX = level - 1 Then
                                For j = 1 To GeometryLineGroups(ie).ncorner
                                    line = infile.ReadLine()
                                Next
                            End If
                        Next
                    End If
                    line = infile.ReadLine()

                Next

                If Mesh2009 = False Then
                    For ie = 1 To NSLAB
                        If SLABS(ie).LevelINDEX = level - 1 Then
                            For j = 1 To SLABS(ie).ncorner
                                line = infile.ReadLine
                                string_array = line.Split(New Char() {","c})
                                coord_1 = Val(string_array(2))
                                coord_2 = Val(string_array(3))
                                ' Scales each displacement so that the largest one maps to
                                ' Grid(1)/50. If the maximum is zero, Single division gives NaN or
                                ' Infinity.
                                coord_1_relative = coord_1 / displacement_closest_node_max * Grid(1) / 50
                                coord_2_relative = coord_2 / displacement_closest_node_max * Grid(1) / 50
                                For k = 1 To number_c
                                    ' The first node within ZERO of point k fills the slot. A
                                    ' matched node whose X displacement is zero leaves the slot
                                    ' open for a later match, and a point that no node matches
                                    ' keeps zero.
                                    If yazi1x(k, 1) = 0 Then
                                        If get_distance_two_points(SLABS(ie).x(j), SLABS(ie).y(j), pt_known(k, 1), pt_known(k, 2)) <= ZERO Then
                                            yazi1x(k, 1) = coord_1
                                            yazi1x(k, 2) = coord_2
                                        End If
                                    End If
                                Next
                                node_X = SLABS(ie).x(j) + coord_1_relative
                                node_Y = SLABS(ie).y(j) + coord_2_relative

                            Next
                        End If
                    Next
                Else
                    For ie = 1 To NGeometryLineGroup
                        If GeometryLineGroups(ie).LevelINDEX = level - 1 Then
                            For j = 1 To GeometryLineGroups(ie).ncorner
                                line = infile.ReadLine
                                string_array = line.Split(New Char() {","c})
                                coord_1 = Val(string_array(2))
                                coord_2 = Val(string_array(3))
                                coord_1_relative = coord_1 / displacement_closest_node_max * Grid(1) / 50
                                coord_2_relative = coord_2 / displacement_closest_node_max * Grid(1) / 50
                                For k = 1 To number_c
                                    If yazi1x(k, 1) = 0 Then
                                        If get_distance_two_points(GeometryLineGroups(ie).x(j), GeometryLineGroups(ie).y(j), pt_known(k, 1), pt_known(k, 2)) <= ZERO Then
                                            yazi1x(k, 1) = coord_1
                                            yazi1x(k, 2) = coord_2
                                        End If
                                    End If
                                Next
                                node_X = GeometryLineGroups(ie).x(j) + coord_1_relative
                                node_Y = GeometryLineGroups(ie).y(j) + coord_2_relative

                            Next
                        End If
                    Next
                End If


                infile.Close()

                ' Index 0 stays 0 and sorts first because the other entries are absolute values.
                ' Example: corner X magnitudes 3, 1, 4, 2 sort to 0, 1, 2, 3, 4.
                Dim X_displ(0 To 4) As Single
                Dim Y_displ(0 To 4) As Single

                For i = 1 To 4

                    X_displ(i) = Abs(yazi1x(i, 1))
                    Y_displ(i) = Abs(yazi1x(i, 2))

                Next
                Array.Sort(X_displ)
                Array.Sort(Y_displ)

                ' Column 1 receives the smallest magnitude and column 4 the largest. X and Y are
                ' sorted separately, so column i of dx and of dy may come from different corners.
                For i = 1 To 4
                    dx(level, i) = X_displ(i)
                    dy(level, i) = Y_displ(i)
                Next


            End If

        Next


    End Sub

    ''' <summary>
    ''' Returns in nbix and nbiy the largest ratio, over all levels, of the largest corner
    ''' displacement to the mean of the largest and smallest, for the X and Y earthquake cases.
    ''' </summary>
    Sub Check_A1_TDY(ByRef nbix As Single, ByRef nbiy As Single, ByRef ierr As Integer)

        Dim ud1(0 To NLEVEL()) As Single
        Dim ua1(0 To NLEVEL()) As Single
        Dim ud2(0 To NLEVEL()) As Single
        Dim ua2(0 To NLEVEL()) As Single
        Dim du(0 To NLEVEL()) As Single
        Dim da(0 To NLEVEL()) As Single

        Dim iy As Integer = 0
        Dim dx(0 To NLEVEL, 0 To 4) As Single
        Dim dy(0 To NLEVEL, 0 To 4) As Single

        ' Load-case blocks are 1-based, hence the +1 on the stored analysis indices. Only the X
        ' results of the first call and the Y results of the second are kept.
        For loadcomb = 1 To 2
            If loadcomb = 1 Then
                iy = BuildingModelSettings.EARTHQ_X_Analysis + 1

            End If
            If loadcomb = 2 Then
                iy = BuildingModelSettings.EARTHQ_Y_Analysis + 1
            End If

            Dim dx1(0 To NLEVEL, 0 To 4) As Single
            Dim dy1(0 To NLEVEL, 0 To 4) As Single
            ' ierr is not cleared between calls, so a failure in either call survives the loop and
            ' stops the check below.
            Call ReadStoreyDrifts(0, iy, dx1, dy1, ierr)
            If loadcomb = 1 Then
                ' A new dx1 and dy1 are created on each pass, so the two kept arrays never share
                ' storage.
                dx = dx1
            End If
            If loadcomb = 2 Then
                dy = dy1
            End If

        Next

        If ierr > 0 Then
            Exit Sub
        End If

        nbix = 0
        nbiy = 0

        For level = 1 To NLEVEL()

            ud1(level) = dx(level, 4)
            ud2(level) = dx(level, 1)
            ua1(level) = dy(level, 4)
            ua2(level) = dy(level, 1)

            ' Example: corner magnitudes of 1.2 and 0.8 give a mean of 1.0 and a ratio of 1.2.
            du(level) = 0.5 * (ud1(level) + ud2(level))
            da(level) = 0.5 * (ua1(level) + ua2(level))

            ' Levels with a zero mean are skipped. This includes row NLEVEL(), which
            ' ReadStoreyDrifts never fills.
            If du(level) <> 0 Then

                If Abs(ud1(level) / du(level)) > nbix Then
                    nbix = Abs(ud1(level) / du(level))
                End If

            End If

            If da(level) <> 0 Then

                If Abs(ua1(level) / da(level)) > nbiy Then
                    nbiy = Abs(ua1(level) / da(level))
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends to imsg each level whose mesh groups with thickness &lt;= 0 cover more than a third
    ''' of the area of groups with positive thickness. imsg is not cleared first, so the caller
    ''' should pass "".
    ''' </summary>
    Sub Check_A2_I_TDY(ByRef imsg As String)

        Dim slab_alani As Single
        Dim kiris_alani As Single

        Dim msg As String = "Level(s):"

        ' Each guard shows a message box and returns with imsg unchanged.
        If Mesh2009 = False Then
            MsgBox("This feature is available for Geometryline Editing Rule only", MsgBoxStyle.OkOnly, "Slab Discontuinity (Turkish Seismic Code)")
            Exit Sub
        End If

        If NLEVEL() <= 0 Then
            MsgBox("No structure.", MsgBoxStyle.Critical, "Error")
            Exit Sub
        End If

        If System.IO.File.Exists(PathBRANORIOapp & "\mesh00.$") = False Then
            MessageBox.Show("Mesh the structure.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        For ilevel = 1 To NLEVEL()
            slab_alani = 0
            kiris_alani = 0
            For imeshgroup = 1 To NSlabMeshGroup
                If SlabMeshGroups(imeshgroup).LevelINDEX = ilevel Then
                    If SlabMeshGroups(imeshgroup).thickness > 0 Then
                        slab_alani = slab_alani + SlabMeshGroups(imeshgroup).area
                    Else
                        kiris_alani = kiris_alani + SlabMeshGroups(imeshgroup).area
                    End If
                End If
            Next
            ' Example: 300 of slab area and 120 of the other area gives 120 > 100, so the level is
            ' listed.
            If kiris_alani > slab_alani / 3 Then
                imsg = imsg & ilevel.ToString & ", "
            End If
        Next

        ' The prefix is added only when at least one level was found.
        If imsg <> "" Then
            imsg = msg & imsg
        End If

    End Sub
    ''' <summary>
    ''' Compares the average corner displacement over height of each pair of adjacent levels for the
    ''' X and Y earthquake cases. Pairs with a ratio above 2 are listed in msg1 (X) and msg2 (Y).
    ''' Both strings are appended to, not cleared.
    ''' </summary>
    Sub Check_B2_TDY(ByRef msg1 As String, ByRef msg2 As String, ByRef ierr As Integer)

        Dim iy As Integer = 0
        Dim dx(0 To NLEVEL, 0 To 4) As Single
        Dim dy(0 To NLEVEL, 0 To 4) As Single

        For loadcomb = 1 To 2
            If loadcomb = 1 Then
                iy = BuildingModelSettings.EARTHQ_X_Analysis + 1

            End If
            If loadcomb = 2 Then
                iy = BuildingModelSettings.EARTHQ_Y_Analysis + 1
            End If

            Dim dx1(0 To NLEVEL, 0 To 4) As Single
            Dim dy1(0 To NLEVEL, 0 To 4) As Single
            Call ReadStoreyDrifts(0, iy, dx1, dy1, ierr)
            If loadcomb = 1 Then
                dx = dx1
            End If
            If loadcomb = 2 Then
                dy = dy1
            End If

        Next

        ' Either read failing leaves ierr above zero, and no messages are built.
        If ierr > 0 Then
            Exit Sub
        End If

        Dim ud1(0 To NLEVEL()) As Single
        Dim ua1(0 To NLEVEL()) As Single
        Dim ud2(0 To NLEVEL()) As Single
        Dim ua2(0 To NLEVEL()) As Single
        Dim du(0 To NLEVEL()) As Single
        Dim da(0 To NLEVEL()) As Single

        For level = 1 To NLEVEL()

            ud1(level) = dx(level, 4)
            ud2(level) = dx(level, 1)
            ua1(level) = dy(level, 4)
            ua2(level) = dy(level, 1)
            du(level) = 0.5 * (ud1(level) + ud2(level))
            da(level) = 0.5 * (ua1(level) + ua2(level))

        Next

        Dim nki As Single
        Dim msg_X As String = "X Direction, Level(s): "
        Dim msg_Y As String = "Y Direction, Level(s): "

        For j As Integer = 2 To NLEVEL() - 1

            ' Example: du(3) = 6 over LEVELS(2).Height = 3 gives 2, and du(2) = 2 over
            ' LEVELS(1).Height = 3 gives about 0.667, so nki = 3 and the pair is listed. A zero
            ' du(j) gives Infinity, which is listed, or NaN, which is not.
            nki = (du(j + 1) / LEVELS(j).Height) / (du(j) / LEVELS(j - 1).Height)

            If nki > 2 Then
                ' Adds text such as "2 - 3 (nki: 3), " with nki rounded to two decimals.
                msg1 = msg1 & j.ToString & " - " & (j + 1).ToString & " (nki: " & Math.Round(CDbl(nki), 2).ToString & "), "
            End If

        Next

        If msg1 <> "" Then
            msg1 = msg_X & msg1
        End If


        ' Same test for the Y case, using the averages built from dy.
        For j As Integer = 2 To NLEVEL() - 1

            nki = (da(j + 1) / LEVELS(j).Height) / (da(j) / LEVELS(j - 1).Height)

            If nki > 2 Then
                msg2 = msg2 & j.ToString & " - " & (j + 1).ToString & " (nki: " & Math.Round(CDbl(nki), 2).ToString & "), "
            End If

        Next

        If msg2 <> "" Then
            msg2 = msg_Y & msg2
        End If

    End Sub
    ''' <summary>
    ''' Lists in msg1, msg2 and msg3 the indices of vertical columns, inclined columns and walls
    ''' that have nothing matching on the level index just above. All three strings are cleared
    ''' first.
    ''' </summary>
    Sub Check_B3_TDY(ByRef msg1 As String, ByRef msg2 As String, ByRef msg3 As String)

        'Column discontuinity (Turkish Seismic Code)
        msg1 = ""
        msg2 = ""
        msg3 = ""

        ' Checks level indices NLEVEL()-2 down to 1. Example: NLEVEL() = 5 checks indices 3, 2 and
        ' 1.
        For ilevel = 2 To NLEVEL() - 1

            For i_column = 1 To NCOL
                Dim above_column As Integer

                If COLUMNS(i_column).LevelINDEX = NLEVEL() - ilevel Then
                    above_column = 0
                    For j_column = 1 To NCOL
                        If COLUMNS(j_column).LevelINDEX = COLUMNS(i_column).LevelINDEX + 1 Or j_column = NCOL Then
                            ' A column counts as supported when a column above sits within ZERO in
                            ' both X and Y, or when it lies on a wall of the level above. The walls
                            ' are also searched at the last column, so a level above without columns
                            ' has its walls checked too.
                            If COLUMNS(j_column).LevelINDEX = COLUMNS(i_column).LevelINDEX + 1 And Math.Abs(COLUMNS(j_column).x - COLUMNS(i_column).x) < ZERO And Math.Abs(COLUMNS(j_column).y - COLUMNS(i_column).y) < ZERO Then
                                above_column = 1
                                Exit For
                            Else
                                ' Exit For inside the wall loop leaves only that loop. The column
                                ' scan goes on, but above_column stays 1 because it is not reset
                                ' inside it.
                                Dim i_point As Integer = 0
                                For ie = 1 To NWALL
                                    If WALLS(ie).LevelINDEX = COLUMNS(i_column).LevelINDEX + 1 Then
                                        Dim on_line As Integer = 0
                                        PointOnLine(ZERO, COLUMNS(i_column).x, COLUMNS(i_column).y, WALLS(ie).x1, WALLS(ie).y1, WALLS(ie).x2, WALLS(ie).y2, on_line)
                                        If on_line > 0 Then
                                            above_column = 1
                                            Exit For
                                        End If
                                    End If

                                Next

                            End If
                        End If
                    Next
                    ' Column indices are listed with a comma and two spaces after each.
                    If above_column = 0 Then
                        msg1 = msg1 & i_column.ToString & ",  "
                    End If
                End If
            Next

            ' Inclined columns are matched only against inclined columns above, by their
            ' GeneralProperty x and y within ZERO. Walls are not considered here.
            For i_column = 1 To NCOL_INCLINED
                Dim above_column As Integer
                If COLUMNS_INCLINED(i_column).GeneralProperty.LevelINDEX = NLEVEL() - ilevel Then
                    above_column = 0
                    For j_column = 1 To NCOL_INCLINED
                        If COLUMNS_INCLINED(j_column).GeneralProperty.LevelINDEX = COLUMNS_INCLINED(i_column).GeneralProperty.LevelINDEX + 1 Then
                            If Math.Abs(COLUMNS_INCLINED(j_column).GeneralProperty.x - COLUMNS_INCLINED(i_column).GeneralProperty.x) < ZERO And Math.Abs(COLUMNS_INCLINED(j_column).GeneralProperty.y - COLUMNS_INCLINED(i_column).GeneralProperty.y) < ZERO Then
                                above_column = 1
                                Exit For
                            End If

                        End If
                    Next
                    If above_column = 0 Then
                        msg2 = msg2 & i_column.ToString & ",  "

                    End If
                End If
            Next

            For i_wall = 1 To NWALL
                Dim above_column As Integer
                If WALLS(i_wall).LevelINDEX = NLEVEL() - ilevel Then
                    above_column = 0
                    For j_wall = 1 To NWALL
                        If WALLS(j_wall).LevelINDEX = WALLS(i_wall).LevelINDEX + 1 Then
                            ' Both endpoints must match in the same order. A wall above stored
                            ' with its ends swapped does not count as support.
                            If Math.Abs(WALLS(j_wall).x1 - WALLS(i_wall).x1) < ZERO And Math.Abs(WALLS(j_wall).y1 - WALLS(i_wall).y1) < ZERO And Math.Abs(WALLS(j_wall).x2 - WALLS(i_wall).x2) < ZERO And Math.Abs(WALLS(j_wall).y2 - WALLS(i_wall).y2) < ZERO Then
                                above_column = 1
                                Exit For
                            End If
                        End If
                    Next
                    If above_column = 0 Then
                        msg3 = msg3 & i_wall.ToString & ",  "

                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Sets in_the_envelope to True as soon as any combination i flagged 1 in LoadCombEnvelope has
    ''' a nonzero factor for load case Lc_Ra_x or Lc_Ra_y. Otherwise it stays False, including when
    ''' LCASE_MAX is below 1.
    ''' </summary>
    Sub isInEnvelope_Ra2_TDY(ByVal Lc_Ra_x As Integer, ByVal Lc_Ra_y As Integer, ByRef in_the_envelope As Boolean)
        in_the_envelope = False
        For i = 1 To LCASE_MAX
            For j = 1 To LCASE_MAX
                If BuildingModelSettings.LoadCombEnvelope(i) = 1 Then
                    If Not BuildingModelSettings.LoadCombFactors(i, j) = 0 Then
                        If j = Lc_Ra_x Or j = Lc_Ra_y Then
                            in_the_envelope = True
                            Exit Sub
                        End If
                    End If
                End If
            Next
        Next
    End Sub

End Module
