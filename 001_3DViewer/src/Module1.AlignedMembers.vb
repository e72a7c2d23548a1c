' Grows a plan-view selection by adding elements that line up with ones already selected, for
' three element kinds: vertical columns, walls and inclined columns, read from the shared COLUMNS,
' WALLS and COLUMNS_INCLINED arrays. Each sub takes a count and a 1-based index list by reference
' and checks every element not yet listed. It gathers the matches in a local list and only after
' the scan appends them to the caller's list and raises its count. Each sub uses a fixed tolerance
' of 0.1: for columns it compares plan position, for inclined columns it looks for end-to-end
' contact, and for walls it applies a segment test through intersect2D_Segments. Any exception
' ends a sub without reporting it.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports Plan

Partial Module Module1
    ''' <summary>
    ''' Appends to the selection every column (1 to NCOL) whose plan x and y lie within
    ''' tol of a selected column. The list is 1-based, and slot 0 is never read.
    ''' </summary>
    Public Sub find_columns_aligned(ByRef Ncol_to_plot As Integer, ByRef columns_to_plot() As Integer)
        Try

            Const tolerance As Single = 0.00001
            Dim points(999, 2) As Single
            Dim col As Integer
            For col = 1 To 999
                points(col, 1) = -1
                points(col, 2) = -1
            Next col

            Dim tol As Single = 0.1
            Dim actual_col, counter_col_NEW As Integer
            Dim aligned() As Integer
            Dim naligned, naligned_NEW As Integer
            Dim test As Boolean
            Dim actual_x, actual_y As Single

            naligned = 0
            counter_col_NEW = 0

            naligned_NEW = 0
            ' aligned starts with only the unused slot 0, so matches occupy 1..naligned_NEW, the
            ' same layout as the caller's list.
            ReDim aligned(naligned_NEW)

            ' Only the columns listed on entry act as seeds. Columns found in this pass are not
            ' searched around, so one that is near a found column but not near any seed needs
            ' another call.
            For actual_col = 1 To Ncol_to_plot
                actual_x = COLUMNS(columns_to_plot(actual_col)).x
                actual_y = COLUMNS(columns_to_plot(actual_col)).y
                counter_col_NEW = 0
                For col = 1 To NCOL
                    ' Columns already selected or already found are skipped, so none is added twice.
                    If Array.IndexOf(columns_to_plot, col, 1, Ncol_to_plot) < 0 And Array.IndexOf(aligned, col, 1, naligned_NEW) < 0 Then
                        ' Both the x and the y difference must be at most 0.1. For a selected
                        ' column at (2.00, 3.00), one at (2.08, 2.95) qualifies, while one at
                        ' (2.20, 3.00) does not.
                        test = (Abs(actual_x - COLUMNS(col).x) <= tol And Abs(actual_y - COLUMNS(col).y) <= tol)
                        If test = True Then
                            naligned_NEW += 1
                            ReDim Preserve aligned(naligned_NEW)
                            aligned(naligned_NEW) = col
                        End If
                    End If
                Next col
            Next actual_col

            ' The caller's count and list change only here, after the whole search has finished.
            test = naligned_NEW > 0
            If test = True Then
                Ncol_to_plot = Ncol_to_plot + naligned_NEW
                ReDim Preserve columns_to_plot(Ncol_to_plot)
                ' New entries go after the existing ones: with 2 selected and 3 found, the count
                ' becomes 5 and slots 3 to 5 receive aligned(1) to aligned(3).
                For col = Ncol_to_plot - naligned_NEW + 1 To Ncol_to_plot
                    columns_to_plot(col) = aligned(col - (Ncol_to_plot - naligned_NEW))
                Next col
            End If

        Catch ex As Exception
            ' The error is swallowed. Because the caller's list only changes in the final block, a
            ' failure during the search leaves the selection as it was.
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Appends to the selection every wall (1 to NWALL) for which intersect2D_Segments returns 2
    ''' when tested against a segment built from a selected wall. It uses the same 1-based list,
    ''' exclusion and append rules as find_columns_aligned.
    ''' </summary>
    Public Sub find_walls_aligned(ByRef Nwall_to_plot As Integer, ByRef walls_to_plot() As Integer)
        Try
            Const tolerance As Single = 0.00001
            Dim points(999, 4) As Single
            Dim iwall As Integer
            For iwall = 1 To 999
                points(iwall, 1) = -1
                points(iwall, 2) = -1
                points(iwall, 3) = -1
                points(iwall, 4) = -1
            Next iwall

            Dim tol As Single = 0.1
            Dim actual_wall, counter_wall_NEW As Integer
            Dim aligned() As Integer
            Dim naligned, naligned_NEW As Integer
            Dim test As Boolean
            Dim actual_x1, actual_y1, actual_x2, actual_y2 As Single

            naligned = 0
            counter_wall_NEW = 0

            naligned_NEW = 0
            ReDim aligned(naligned_NEW)

            For actual_wall = 1 To Nwall_to_plot
                actual_x1 = WALLS(walls_to_plot(actual_wall)).x1
                actual_y1 = WALLS(walls_to_plot(actual_wall)).y1
                actual_x2 = WALLS(walls_to_plot(actual_wall)).x2
                actual_y2 = WALLS(walls_to_plot(actual_wall)).y2
                counter_wall_NEW = 0
                For iwall = 1 To NWALL
                    If Array.IndexOf(walls_to_plot, iwall, 1, Nwall_to_plot) < 0 And Array.IndexOf(aligned, iwall, 1, naligned_NEW) < 0 Then
                        Dim distance As Single
                        ' segment1 depends only on the selected wall. It comes from that wall's
                        ' end points and its length plus tol, passed to node_bw_2points once from
                        ' each end.
                        distance = get_distance_two_points(actual_x1, actual_y1, actual_x2, actual_y2)
                        Dim A2x, A2y, A1x, A1y As Single
                        node_bw_2points(actual_x2, actual_y2, actual_x1, actual_y1, distance + tol, A2x, A2y)
                        node_bw_2points(actual_x1, actual_y1, actual_x2, actual_y2, distance + tol, A1x, A1y)
                        Dim segment1 As General.Segment
                        segment1.P0.X = A2x
                        segment1.P0.Y = A2y
                        segment1.P1.X = A1x
                        segment1.P1.Y = A1y
                        Dim segment2 As General.Segment
                        ' segment2 is the candidate wall exactly as stored, with no tolerance
                        ' applied.
                        segment2.P0.X = WALLS(iwall).x1
                        segment2.P0.Y = WALLS(iwall).y1
                        segment2.P1.X = WALLS(iwall).x2
                        segment2.P1.Y = WALLS(iwall).y2

                        Dim P_inters As PointF
                        Dim P_inters_2nd As PointF

                        Dim nPoint As Integer

                        nPoint = intersect2D_Segments(segment1, segment2, P_inters, P_inters_2nd)

                        ' Only a result of 2 adds the wall; any other count returned by
                        ' intersect2D_Segments leaves it out.
                        If nPoint = 2 Then
                            naligned_NEW += 1
                            ReDim Preserve aligned(naligned_NEW)
                            aligned(naligned_NEW) = iwall
                        End If

                    End If
                Next iwall
            Next actual_wall

            test = naligned_NEW > 0
            If test = True Then
                Nwall_to_plot = Nwall_to_plot + naligned_NEW
                ReDim Preserve walls_to_plot(Nwall_to_plot)
                ' With 1 wall selected and 2 found, the count becomes 3 and slots 2 and 3 take
                ' aligned(1) and aligned(2).
                For iwall = Nwall_to_plot - naligned_NEW + 1 To Nwall_to_plot
                    walls_to_plot(iwall) = aligned(iwall - (Nwall_to_plot - naligned_NEW))
                Next iwall
            End If

        Catch ex As Exception
            ' As in the other subs, the error is dropped and the caller sees no sign of it.
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Appends to the selection every inclined column (1 to NCOL_INCLINED) that continues a
    ''' selected one end to end. It follows the same list, exclusion and append rules as
    ''' find_columns_aligned.
    ''' </summary>
    Public Sub find_columnsInc_aligned(ByRef NcolInc_to_plot As Integer, ByRef columnsInc_to_plot() As Integer)
        Try

            Const tolerance As Single = 0.00001
            Dim points(999, 2) As Single
            Dim col As Integer
            For col = 1 To 999
                points(col, 1) = -1
                points(col, 2) = -1
            Next col

            Dim tol As Single = 0.1
            Dim actual_col, counter_col_NEW As Integer
            Dim aligned() As Integer
            Dim naligned, naligned_NEW As Integer
            Dim test As Boolean
            Dim actual_x1, actual_y1, actual_x2, actual_y2 As Single

            naligned = 0
            counter_col_NEW = 0

            naligned_NEW = 0
            ReDim aligned(naligned_NEW)

            For actual_col = 1 To NcolInc_to_plot
                actual_x1 = COLUMNS_INCLINED(columnsInc_to_plot(actual_col)).x1
                actual_y1 = COLUMNS_INCLINED(columnsInc_to_plot(actual_col)).y1
                actual_x2 = COLUMNS_INCLINED(columnsInc_to_plot(actual_col)).x2
                actual_y2 = COLUMNS_INCLINED(columnsInc_to_plot(actual_col)).y2
                counter_col_NEW = 0
                For col = 1 To NCOL_INCLINED
                    If Array.IndexOf(columnsInc_to_plot, col, 1, NcolInc_to_plot) < 0 And Array.IndexOf(aligned, col, 1, naligned_NEW) < 0 Then
                        ' Ends are compared crosswise: the selected column's start against the
                        ' candidate's end, or the selected column's end against the candidate's
                        ' start, each within 0.1 in x and y. A selected column ending at (1.00,
                        ' 1.00) matches a candidate starting at (1.05, 1.00), but a shared start
                        ' point alone gives no match.
                        test = (Abs(actual_x1 - COLUMNS_INCLINED(col).x2) <= tol And Abs(actual_y1 - COLUMNS_INCLINED(col).y2) <= tol) OrElse (Abs(actual_x2 - COLUMNS_INCLINED(col).x1) <= tol And Abs(actual_y2 - COLUMNS_INCLINED(col).y1) <= tol)
                        If test = True Then
                            naligned_NEW += 1
                            ReDim Preserve aligned(naligned_NEW)
                            aligned(naligned_NEW) = col
                        End If
                    End If
                Next col
            Next actual_col

            test = naligned_NEW > 0
            If test = True Then
                NcolInc_to_plot = NcolInc_to_plot + naligned_NEW
                ReDim Preserve columnsInc_to_plot(NcolInc_to_plot)
                ' Found columns fill the slots after the original entries, in the order they were
                ' found, seed by seed and by index.
                For col = NcolInc_to_plot - naligned_NEW + 1 To NcolInc_to_plot
                    columnsInc_to_plot(col) = aligned(col - (NcolInc_to_plot - naligned_NEW))
                Next col
            End If

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub
End Module
