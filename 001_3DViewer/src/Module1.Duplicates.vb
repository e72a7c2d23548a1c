' Removes coinciding points from corner lists and point arrays, and fills the load case and
' combination tables for the current design code. The first two routines search the corner lists
' in the shared COLUMNS and GeometryLineGroups arrays for corners that coincide with earlier ones.
' They delete those corners in place, shrinking the coordinate arrays and the corner count, and do
' nothing unless Mesh2009 is True. The two array routines copy a two-column point array into an
' array the caller supplies, drop rows that match a kept row, and return how many rows were kept;
' they differ only in how the first and last rows are treated. The last routine rebuilds the
' label, nature, factor and envelope arrays of BuildingModelSettings from DCODE and discards
' whatever they held before.
Partial Module Module1

    ''' <summary>
    ''' Only CurveArray(1) of each complex column is processed. Corners are 1-based, and a corner is
    ''' recorded when an earlier corner lies closer than ZERO, so in any group of coinciding corners
    ''' the lowest index survives. Example: with ncorner 6 and corner 6 repeating corner 1, index 6
    ''' is recorded, dropped without any shift, and ncorner becomes 5.
    ''' </summary>
    Sub DeleteDuplicateCornersinComplexColumns()

        Dim i_sd, j_sd, j_td, k_td, n_td As Integer
        Dim x_i, x_j_2, y_i, y_j_2, dist_td As Single
        Dim k_sd, flg_sd, l_td As Integer
        ' Indices to delete occupy slots 1..k_sd and slot 0 is never used, which is why the sort
        ' below starts at index 1.
        Dim dupl_list_sd() As Integer ' dupllication array
        Dim ncorner As Integer

        k_sd = 0

        If Mesh2009 = True Then

#Region "Search Algorithm for Complex Column"


            For i_sd = 1 To NCOL
                If COLUMNS(i_sd).Shape = Shape.Complex Then
                    ' Reset for each column so that indices recorded for the previous column are
                    ' not applied again.
                    k_sd = 0
                    ReDim dupl_list_sd(k_sd)
                    ncorner = COLUMNS(i_sd).CurveArray(1).ncorner 'shows the number of corner

                    ' Each unordered pair is tested once, and k_td is always the later index, so
                    ' the corner recorded is never the first of its group.
                    For j_sd = 1 To ncorner
                        For k_td = j_sd + 1 To ncorner
                            x_i = COLUMNS(i_sd).CurveArray(1).x(j_sd)
                            y_i = COLUMNS(i_sd).CurveArray(1).y(j_sd)
                            x_j_2 = COLUMNS(i_sd).CurveArray(1).x(k_td)
                            y_j_2 = COLUMNS(i_sd).CurveArray(1).y(k_td)

                            dist_td = get_distance_two_points(x_i, y_i, x_j_2, y_j_2)
                            ' Only a distance strictly below ZERO counts; at exactly ZERO both
                            ' corners are kept.
                            If dist_td < ZERO Then
                                flg_sd = 0
                                ' Skip an index that is already recorded. If corners 2, 5 and 7
                                ' coincide, j=2 records 5 and 7, and j=5 meets 7 again. Recording
                                ' 7 twice would make the removal loop run twice at slot 7 and
                                ' delete the corner shifted into it.
                                For l_td = 1 To k_sd
                                    If k_td = dupl_list_sd(l_td) Then
                                        flg_sd = 1
                                        Exit For
                                    End If
                                Next
                                If flg_sd = 0 Then
                                    k_sd = k_sd + 1
                                    ReDim Preserve dupl_list_sd(k_sd)
                                    dupl_list_sd(k_sd) = k_td
                                End If
                            End If
                        Next
                    Next

                    ' Each recorded index is removed by shifting the corners after it down one
                    ' slot. The count then drops by one and both arrays shrink to match. With none
                    ' recorded, this loop does not run. The indices are sorted first, so they are
                    ' removed from the highest down and no shift moves a corner still to be removed.
                    Array.Sort(dupl_list_sd, 1, k_sd)
                    For n_td = k_sd To 1 Step -1
                        'Koordinatlarin yukardan asagiya deger atamasi
                        If dupl_list_sd(n_td) <> COLUMNS(i_sd).CurveArray(1).ncorner Then
                            For j_td = dupl_list_sd(n_td) To COLUMNS(i_sd).CurveArray(1).ncorner - 1
                                COLUMNS(i_sd).CurveArray(1).x(j_td) = COLUMNS(i_sd).CurveArray(1).x(j_td + 1)
                                COLUMNS(i_sd).CurveArray(1).y(j_td) = COLUMNS(i_sd).CurveArray(1).y(j_td + 1)
                            Next
                        End If

                        ' Shrinking with ReDim Preserve to the new count keeps slots 0..ncorner,
                        ' so the upper bound of x and y stays equal to the corner count.
                        COLUMNS(i_sd).CurveArray(1).ncorner -= 1
                        ReDim Preserve COLUMNS(i_sd).CurveArray(1).x(COLUMNS(i_sd).CurveArray(1).ncorner)
                        ReDim Preserve COLUMNS(i_sd).CurveArray(1).y(COLUMNS(i_sd).CurveArray(1).ncorner)
                    Next

                End If
            Next
#End Region
        End If


    End Sub
    ''' <summary>
    ''' Runs the same search and removal as for complex columns, but on each group's own x and y
    ''' arrays, and only for groups whose closed_line_groupNo is 1.
    ''' </summary>
    Sub DeleteDuplicateGeometryLineNode2()

        Dim i_sd, j_sd, j_td, k_td, n_td As Integer
        Dim x_i, x_j_2, y_i, y_j_2, dist_td As Single
        Dim k_sd, flg_sd, l_td As Integer
        Dim dupl_list_sd() As Integer ' dupllication array
        Dim ncorner As Integer

        k_sd = 0
        If Mesh2009 = True Then
#Region "SearchAlgorithm for Geometry Line Group "


            For i_sd = 1 To NGeometryLineGroup

                If GeometryLineGroups(i_sd).closed_line_groupNo = 1 Then

                    k_sd = 0
                    ReDim dupl_list_sd(k_sd)
                    ncorner = GeometryLineGroups(i_sd).ncorner 'shows the number of corner

                    For j_sd = 1 To ncorner
                        For k_td = j_sd + 1 To ncorner
                            x_i = GeometryLineGroups(i_sd).x(j_sd)
                            y_i = GeometryLineGroups(i_sd).y(j_sd)
                            x_j_2 = GeometryLineGroups(i_sd).x(k_td)
                            y_j_2 = GeometryLineGroups(i_sd).y(k_td)

                            dist_td = get_distance_two_points(x_i, y_i, x_j_2, y_j_2)
                            If dist_td < ZERO Then
                                flg_sd = 0
                                For l_td = 1 To k_sd
                                    If k_td = dupl_list_sd(l_td) Then
                                        flg_sd = 1
                                        Exit For
                                    End If
                                Next
                                If flg_sd = 0 Then
                                    k_sd = k_sd + 1
                                    ReDim Preserve dupl_list_sd(k_sd)
                                    dupl_list_sd(k_sd) = k_td
                                End If
                            End If
                        Next
                    Next

                    ' When nothing was recorded, the sort and the removal are skipped and the
                    ' group's arrays are left as they were.
                    If k_sd > 0 Then
                        Array.Sort(dupl_list_sd, 1, k_sd)
                        For n_td = k_sd To 1 Step -1
                            'Koordinatlarin yukardan asagiya deger atamasi
                            If dupl_list_sd(n_td) <> GeometryLineGroups(i_sd).ncorner Then
                                For j_td = dupl_list_sd(n_td) To GeometryLineGroups(i_sd).ncorner - 1
                                    GeometryLineGroups(i_sd).x(j_td) = GeometryLineGroups(i_sd).x(j_td + 1)
                                    GeometryLineGroups(i_sd).y(j_td) = GeometryLineGroups(i_sd).y(j_td + 1)
                                Next
                            End If

                            GeometryLineGroups(i_sd).ncorner -= 1
                            ReDim Preserve GeometryLineGroups(i_sd).x(GeometryLineGroups(i_sd).ncorner)
                            ReDim Preserve GeometryLineGroups(i_sd).y(GeometryLineGroups(i_sd).ncorner)
                        Next
                    End If
                End If
            Next
#End Region
        End If

    End Sub
    Public Sub DisableForm1All()


    End Sub

    Public Sub EnableForm1All()


    End Sub

    ''' <summary>
    ''' Copies rows 1..array_In_No of array_in (column 1 is x, column 2 is y) into array_out and
    ''' leaves out near-duplicate rows. array_out must already be large enough for the kept rows.
    ''' Two rows match when each coordinate differs by at most ZERO, a per-axis test rather than the
    ''' distance test used above. Example: for rows (0,0),(1,1),(0,0),(2,2), n=1 records 3 and n=3
    ''' is skipped, so rows 1, 2 and 4 are copied and array_Out_No is 3.
    ''' </summary>
    Sub delete_duplicate_elements_in_array_Type2(ByVal array_In_No As Integer, ByVal array_in(,) As Single, ByRef array_Out_No As Integer, ByRef array_out(,) As Single)

        Dim flag_redefined As Integer
        Dim j As Integer
        Dim k As Integer
        Dim while_sayisi As Integer = 0
        ' Holds recorded row indices in slots 1 upward. Slot 0 and unfilled slots stay 0, which no
        ' row index equals.
        Dim dup_array(1000) As Single
        Dim n, i, count1 As Integer
        count1 = 0

        For n = 1 To array_In_No
            ' A row already recorded as a duplicate is not used as a reference, so it cannot in
            ' turn flag the row that matched it.
            For i = 1 To while_sayisi
                If dup_array(i) = n Then
                    GoTo 1234
                End If
            Next
            For k = 1 To array_In_No
                ' Rows before n are compared too, but a match with an earlier reference row would
                ' already have put n into dup_array.
                If k <> n Then
                    If Math.Abs(array_in(k, 1) - array_in(n, 1)) <= ZERO And _
                        Math.Abs(array_in(k, 2) - array_in(n, 2)) <= ZERO Then
                        count1 = count1 + 1
                        dup_array(count1) = k
                        ' while_sayisi is recounted as the number of nonzero slots. Every recorded
                        ' index is at least 1, so this equals count1.
                        while_sayisi = 0
                        For m = 1 To UBound(dup_array)
                            If dup_array(m) <> 0 Then
                                while_sayisi = while_sayisi + 1
                            End If
                        Next m
                    End If
                End If
            Next k
1234:
        Next n

        j = 0


        ' Second pass: copies, in input order, every row whose index is not among the recorded
        ' ones, so kept rows keep their relative order.
        For n = 1 To array_In_No
            flag_redefined = 0
            For i = 1 To count1
                If n = dup_array(i) Then
                    flag_redefined = 1
                End If
            Next i

            If flag_redefined = 0 Then
                j = j + 1
                array_out(j, 1) = array_in(n, 1)
                array_out(j, 2) = array_in(n, 2)

            End If
111:
        Next n



        array_Out_No = 0
        ' array_Out_No is the number of rows kept, j. Rows the caller left filled past the kept
        ' ones are not counted, and a kept point at exactly (0,0) is.
        For i = 1 To UBound(array_out)
            If i <= j Then
                array_Out_No = array_Out_No + 1
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Works like delete_duplicate_elements_in_array_Type2, except that the search covers only rows
    ''' 2..array_In_No-1. The first and last rows are never compared or flagged, so they are always
    ''' copied. Example: rows (0,0),(1,1),(1,1),(0,0) keep rows 1, 2 and 4, giving 3. With fewer
    ''' than 3 rows the search does not run and every row is copied.
    ''' </summary>
    Sub delete_duplicate_elements_in_array_Type2_version2(ByVal array_In_No As Integer, ByVal array_in(,) As Single, ByRef array_Out_No As Integer, ByRef array_out(,) As Single)

        Dim flag_redefined As Integer
        Dim j As Integer
        Dim k As Integer
        Dim while_sayisi As Integer = 0
        Dim dup_array(1000) As Single
        Dim n, i, count1 As Integer
        count1 = 0

        For n = 2 To array_In_No - 1
            For i = 1 To while_sayisi
                If dup_array(i) = n Then
                    GoTo 1234
                End If
            Next
            For k = 2 To array_In_No - 1
                If k <> n Then
                    If Math.Abs(array_in(k, 1) - array_in(n, 1)) <= ZERO And _
                        Math.Abs(array_in(k, 2) - array_in(n, 2)) <= ZERO Then
                        count1 = count1 + 1
                        dup_array(count1) = k
                        while_sayisi = 0
                        For m = 1 To UBound(dup_array)
                            If dup_array(m) <> 0 Then
                                while_sayisi = while_sayisi + 1
                            End If
                        Next m
                    End If
                End If
            Next k
1234:
        Next n

        j = 0


        ' The copy pass still covers all rows, and this is what carries rows 1 and array_In_No
        ' through to the output.
        For n = 1 To array_In_No
            flag_redefined = 0
            For i = 1 To count1
                If n = dup_array(i) Then
                    flag_redefined = 1
                End If
            Next i

            If flag_redefined = 0 Then
                j = j + 1
                array_out(j, 1) = array_in(n, 1)
                array_out(j, 2) = array_in(n, 2)

            End If
111:
        Next n



        array_Out_No = 0
        ' Counting stops at j, so array_Out_No ends equal to the number of rows copied.
        For i = 1 To UBound(array_out)
            If i <= j Then
                array_Out_No = array_Out_No + 1
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Rebuilds all four load tables for the current DCODE. Each ReDim without Preserve discards
    ''' the previous contents. Case indices are 1 dead, 2 live, and 3 and 4 seismic or earthquake in
    ''' X and Y. In LoadCombFactors, rows are combinations and columns are those cases.
    ''' </summary>
    Sub UpdateLoadCaseCombinationsforDCODE()
        'Load
        ReDim BuildingModelSettings.LoadCaseLabels(LCASE_MAX)
        ' Filling with "" instead of leaving the ReDim default of Nothing makes unused labels read
        ' as empty strings.
        For i_sd = 1 To LCASE_MAX
            BuildingModelSettings.LoadCaseLabels(i_sd) = ""
        Next i_sd
        ' EC2_EC8 and TS_TDY name four cases, while any other code names two and leaves entries 3
        ' onward empty.
        If (DCODE = DesignCode.EC2_EC8) Then
            BuildingModelSettings.LoadCaseLabels(1) = "Dead Load (G)"
            BuildingModelSettings.LoadCaseLabels(2) = "Live Load (P)"
            BuildingModelSettings.LoadCaseLabels(3) = "Sesimic Load X-X (Sx)"
            BuildingModelSettings.LoadCaseLabels(4) = "Sesimic Load Y-Y (Sy)"
        ElseIf (DCODE = DesignCode.TS_TDY) Then
            BuildingModelSettings.LoadCaseLabels(1) = "Dead Load (G)"
            BuildingModelSettings.LoadCaseLabels(2) = "Live Load (Q)"
            BuildingModelSettings.LoadCaseLabels(3) = "Earthquake Load X-X (Ex)"
            BuildingModelSettings.LoadCaseLabels(4) = "Earthquake Load Y-Y (Ey)"
        Else
            BuildingModelSettings.LoadCaseLabels(1) = "Dead Load"
            BuildingModelSettings.LoadCaseLabels(2) = "Live Load"
        End If

        ' Entries not set here keep the enum default given by ReDim, and that includes entries 3
        ' and 4 for codes other than the two seismic ones.
        ReDim BuildingModelSettings.LoadCaseNature(LCASE_MAX)
        BuildingModelSettings.LoadCaseNature(1) = LoadNature.Dead
        BuildingModelSettings.LoadCaseNature(2) = LoadNature.Live
        If (DCODE = DesignCode.EC2_EC8) Or (DCODE = DesignCode.TS_TDY) Then
            BuildingModelSettings.LoadCaseNature(3) = LoadNature.Seismic
            BuildingModelSettings.LoadCaseNature(4) = LoadNature.Seismic
        End If

        'Load Combination
        ReDim BuildingModelSettings.LoadCombLabels(LCASE_MAX)
        For j_sd = 1 To LCASE_MAX
            BuildingModelSettings.LoadCombLabels(j_sd) = ""
        Next j_sd
        If (DCODE = DesignCode.EC2_EC8) Then
            BuildingModelSettings.LoadCombLabels(1) = "1.35G+1.5P"
            BuildingModelSettings.LoadCombLabels(2) = "1.0G+0.5P"
            BuildingModelSettings.LoadCombLabels(3) = "1.0G+1.0P"
            BuildingModelSettings.LoadCombLabels(4) = "1.0G+0.3P+1.0Sx+0.3Sy"
            BuildingModelSettings.LoadCombLabels(5) = "1.0G+0.3P-1.0Sx+0.3Sy"
            BuildingModelSettings.LoadCombLabels(6) = "1.0G+0.3P-1.0Sx-0.3Sy"
            BuildingModelSettings.LoadCombLabels(7) = "1.0G+0.3P+1.0Sx-0.3Sy"
            BuildingModelSettings.LoadCombLabels(8) = "1.0G+0.3P+0.3Sx+1.0Sy"
            BuildingModelSettings.LoadCombLabels(9) = "1.0G+0.3P-0.3Sx+1.0Sy"
            BuildingModelSettings.LoadCombLabels(10) = "1.0G+0.3P-0.3Sx-1.0Sy"
            BuildingModelSettings.LoadCombLabels(11) = "1.0G+0.3P+0.3Sx-1.0Sy"
        ElseIf (DCODE = DesignCode.TS_TDY) Then
            BuildingModelSettings.LoadCombLabels(1) = "1.4G+1.6Q"
            BuildingModelSettings.LoadCombLabels(2) = "1.0G+0.3Q"
            BuildingModelSettings.LoadCombLabels(3) = "1.0G+0.3Q+1.0Ex+0.3Ey"
            BuildingModelSettings.LoadCombLabels(4) = "1.0G+0.3Q+1.0Ex-0.3Ey"
            BuildingModelSettings.LoadCombLabels(5) = "1.0G+0.3Q-1.0Ex+0.3Ey"
            BuildingModelSettings.LoadCombLabels(6) = "1.0G+0.3Q-1.0Ex-0.3Ey"
            BuildingModelSettings.LoadCombLabels(7) = "1.0G+0.3Q+0.3Ex+1.0Ey"
            BuildingModelSettings.LoadCombLabels(8) = "1.0G+0.3Q-0.3Ex+1.0Ey"
            BuildingModelSettings.LoadCombLabels(9) = "1.0G+0.3Q+0.3Ex-1.0Ey"
            BuildingModelSettings.LoadCombLabels(10) = "1.0G+0.3Q-0.3Ex-1.0Ey"
        Else
            BuildingModelSettings.LoadCombLabels(1) = "1.2G + 1.5Q"
            BuildingModelSettings.LoadCombLabels(2) = "1.0G + 0.6Q"
        End If

        ' Each label's coefficients go in the row with the same number. For example, EC2_EC8
        ' combination 5, "1.0G+0.3P-1.0Sx+0.3Sy", is row 5: 1.0, 0.3, -1.0, 0.3. Any case a
        ' combination leaves out stays 0.
        ReDim BuildingModelSettings.LoadCombFactors(LCASE_MAX, LCASE_MAX)
        For i_sd = 1 To LCASE_MAX
            For j_sd = 1 To LCASE_MAX
                BuildingModelSettings.LoadCombFactors(i_sd, j_sd) = 0.0
            Next j_sd
        Next i_sd
        If (DCODE = DesignCode.EC2_EC8) Then
            BuildingModelSettings.LoadCombFactors(1, 1) = 1.35
            BuildingModelSettings.LoadCombFactors(1, 2) = 1.5
            BuildingModelSettings.LoadCombFactors(2, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(2, 2) = 0.5
            BuildingModelSettings.LoadCombFactors(3, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(3, 2) = 1.0
            BuildingModelSettings.LoadCombFactors(4, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(4, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(4, 3) = 1.0
            BuildingModelSettings.LoadCombFactors(4, 4) = 0.3
            BuildingModelSettings.LoadCombFactors(5, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(5, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(5, 3) = -1.0
            BuildingModelSettings.LoadCombFactors(5, 4) = 0.3
            BuildingModelSettings.LoadCombFactors(6, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(6, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(6, 3) = -1.0
            BuildingModelSettings.LoadCombFactors(6, 4) = -0.3
            BuildingModelSettings.LoadCombFactors(7, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(7, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(7, 3) = 1.0
            BuildingModelSettings.LoadCombFactors(7, 4) = -0.3
            BuildingModelSettings.LoadCombFactors(8, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(8, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(8, 3) = 0.3
            BuildingModelSettings.LoadCombFactors(8, 4) = 1.0
            BuildingModelSettings.LoadCombFactors(9, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(9, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(9, 3) = -0.3
            BuildingModelSettings.LoadCombFactors(9, 4) = 1.0
            BuildingModelSettings.LoadCombFactors(10, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(10, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(10, 3) = -0.3
            BuildingModelSettings.LoadCombFactors(10, 4) = -1.0
            BuildingModelSettings.LoadCombFactors(11, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(11, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(11, 3) = 0.3
            BuildingModelSettings.LoadCombFactors(11, 4) = -1.0
        ElseIf (DCODE = DesignCode.TS_TDY) Then
            ' TS_TDY has no 1.0G+1.0Q row, so its seismic combinations start at row 3 instead of
            ' row 4.
            BuildingModelSettings.LoadCombFactors(1, 1) = 1.4
            BuildingModelSettings.LoadCombFactors(1, 2) = 1.6
            BuildingModelSettings.LoadCombFactors(2, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(2, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(3, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(3, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(3, 3) = 1.0
            BuildingModelSettings.LoadCombFactors(3, 4) = 0.3
            BuildingModelSettings.LoadCombFactors(4, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(4, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(4, 3) = 1.0
            BuildingModelSettings.LoadCombFactors(4, 4) = -0.3
            BuildingModelSettings.LoadCombFactors(5, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(5, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(5, 3) = -1.0
            BuildingModelSettings.LoadCombFactors(5, 4) = 0.3
            BuildingModelSettings.LoadCombFactors(6, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(6, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(6, 3) = -1.0
            BuildingModelSettings.LoadCombFactors(6, 4) = -0.3
            BuildingModelSettings.LoadCombFactors(7, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(7, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(7, 3) = 0.3
            BuildingModelSettings.LoadCombFactors(7, 4) = 1.0
            BuildingModelSettings.LoadCombFactors(8, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(8, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(8, 3) = -0.3
            BuildingModelSettings.LoadCombFactors(8, 4) = 1.0
            BuildingModelSettings.LoadCombFactors(9, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(9, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(9, 3) = 0.3
            BuildingModelSettings.LoadCombFactors(9, 4) = -1.0
            BuildingModelSettings.LoadCombFactors(10, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(10, 2) = 0.3
            BuildingModelSettings.LoadCombFactors(10, 3) = -0.3
            BuildingModelSettings.LoadCombFactors(10, 4) = -1.0
        Else
            BuildingModelSettings.LoadCombFactors(1, 1) = 1.2
            BuildingModelSettings.LoadCombFactors(1, 2) = 1.5
            BuildingModelSettings.LoadCombFactors(2, 1) = 1.0
            BuildingModelSettings.LoadCombFactors(2, 2) = 0.6
        End If

        ' Each combination gets a flag of 1 or 0. EC2_EC8 clears combinations 2 and 3, TS_TDY
        ' clears only 2, and other codes set only combination 1. Entries that are never set stay
        ' 0.
        ReDim BuildingModelSettings.LoadCombEnvelope(LCASE_MAX)
        For j_sd = 1 To LCASE_MAX
            BuildingModelSettings.LoadCombEnvelope(j_sd) = 0
        Next j_sd
        If (DCODE = DesignCode.EC2_EC8) Then
            BuildingModelSettings.LoadCombEnvelope(1) = 1
            BuildingModelSettings.LoadCombEnvelope(2) = 0
            BuildingModelSettings.LoadCombEnvelope(3) = 0
            BuildingModelSettings.LoadCombEnvelope(4) = 1
            BuildingModelSettings.LoadCombEnvelope(5) = 1
            BuildingModelSettings.LoadCombEnvelope(6) = 1
            BuildingModelSettings.LoadCombEnvelope(7) = 1
            BuildingModelSettings.LoadCombEnvelope(8) = 1
            BuildingModelSettings.LoadCombEnvelope(9) = 1
            BuildingModelSettings.LoadCombEnvelope(10) = 1
            BuildingModelSettings.LoadCombEnvelope(11) = 1
        ElseIf (DCODE = DesignCode.TS_TDY) Then
            BuildingModelSettings.LoadCombEnvelope(1) = 1
            BuildingModelSettings.LoadCombEnvelope(2) = 0
            BuildingModelSettings.LoadCombEnvelope(3) = 1
            BuildingModelSettings.LoadCombEnvelope(4) = 1
            BuildingModelSettings.LoadCombEnvelope(5) = 1
            BuildingModelSettings.LoadCombEnvelope(6) = 1
            BuildingModelSettings.LoadCombEnvelope(7) = 1
            BuildingModelSettings.LoadCombEnvelope(8) = 1
            BuildingModelSettings.LoadCombEnvelope(9) = 1
            BuildingModelSettings.LoadCombEnvelope(10) = 1
        Else
            BuildingModelSettings.LoadCombEnvelope(1) = 1
        End If

    End Sub
End Module
