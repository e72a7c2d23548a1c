' Computes axis-aligned plan boxes (left, bottom, right, top) for a model's slabs, walls, columns,
' beams and geometry line groups, and finds the slab or line-group corners nearest to four given
' nodes. Each box helper has two forms. One filters by an explicit storey index. The other filters
' by shared selection state: two SelectedIndex values, or ilevelComboindex and the index after it.
' Every box helper seeds its bounds with ±1e11 sentinels and widens them point by point, and
' GetModelBoundary_Level merges the explicit-index boxes. Element lists are module-level arrays
' read from 1 up to NSLAB, NWALL, NCOL, NBEAM or NGeometryLineGroup, and Mesh2009 switches the
' nearest-corner search between slab corners and line groups.
Partial Module Module1
    ''' <summary>
    ''' Merges the per-type boxes for storey ilevelindex into one by keeping the smallest minima and
    ''' the largest maxima. When nothing lies on that storey, the outputs keep their seeds, so xLeft
    ''' (1e11) ends greater than xright (-1e11). Callers therefore get an inverted box, not a
    ''' zero-size one. The ierr results of the slab and line-group helpers both land in n and are
    ''' not read afterwards; emptiness is judged by the count guards below instead.
    ''' </summary>
    Public Sub GetModelBoundary_Level(ByVal ilevelindex As Integer, ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        ' Minima are seeded at +1e11 and maxima at -1e11, so the first real coordinate accepted by
        ' the merges below replaces each bound.
        xLeft = 100000000000.0!
        xright = -100000000000.0!
        ytop = -100000000000.0!
        ybtm = 100000000000.0!

        Dim X1S As Single, Y1S As Single, X2S As Single, Y2S As Single
        Dim X1B As Single, Y1B As Single, X2B As Single, Y2B As Single
        Dim X1G As Single, Y1G As Single, X2G As Single, Y2G As Single
        Dim X1C As Single, Y1C As Single, X2C As Single, Y2C As Single
        Dim X1W As Single, Y1W As Single, X2W As Single, Y2W As Single
        Dim n As Integer = 0
        ' n takes the ierr result, which is 1 when no slab corner lay on the storey; the
        ' line-group call further down overwrites it.
        GetSlabsBoundary(ilevelindex, X1S, Y1S, X2S, Y2S, n)
        GetWallsBoundary(ilevelindex, X1W, Y1W, X2W, Y2W)
        GetColumnsBoundary(ilevelindex, X1C, Y1C, X2C, Y2C)
        GetBeamsBoundary(ilevelindex, X1B, Y1B, X2B, Y2B)

        ' The line-group box covers every group on the storey, open or closed, unlike the
        ' ilevelComboindex overload, which keeps closed groups only.
        If Mesh2009 Then
            GetGeometryLineGroupsBoundary(ilevelindex, X1G, Y1G, X2G, Y2G, n)
        End If

        ' The count guards matter because a helper assigns nothing when its whole list is empty
        ' (the line groups' helper, nor when Mesh2009 is off, so their guards test it too). Its
        ' four locals then stay at 0 and would pull the box to the origin. When the list is
        ' non-empty but holds nothing on this storey, the helper returns its sentinels, and those
        ' never pass these tests. For example, slabs spanning x 2 to 10 with walls only on other
        ' storeys leave X1W at 1e11, which is not below 2.
        If X1S < xLeft And NSLAB > 0 Then
            xLeft = X1S
        End If
        If X1W < xLeft And NWALL > 0 Then
            xLeft = X1W
        End If
        If X1B < xLeft And NBEAM > 0 Then
            xLeft = X1B
        End If
        If X1C < xLeft And NCOL > 0 Then
            xLeft = X1C
        End If
        If X1G < xLeft And Mesh2009 And NGeometryLineGroup > 0 Then
            xLeft = X1G
        End If

        ' Y bounds merge independently of x, so different element types can set different sides.
        ' For example, slabs spanning x 2 to 10 give xLeft 2, while a lone column at (5, -1) gives
        ' ybtm -1.
        If Y1S < ybtm And NSLAB > 0 Then
            ybtm = Y1S
        End If
        If Y1W < ybtm And NWALL > 0 Then
            ybtm = Y1W
        End If
        If Y1B < ybtm And NBEAM > 0 Then
            ybtm = Y1B
        End If
        If Y1C < ybtm And NCOL > 0 Then
            ybtm = Y1C
        End If
        If Y1G < ybtm And Mesh2009 And NGeometryLineGroup > 0 Then
            ybtm = Y1G
        End If

        If X2S > xright And NSLAB > 0 Then
            xright = X2S
        End If
        If X2W > xright And NWALL > 0 Then
            xright = X2W
        End If
        If X2B > xright And NBEAM > 0 Then
            xright = X2B
        End If
        If X2C > xright And NCOL > 0 Then
            xright = X2C
        End If
        If X2G > xright And Mesh2009 And NGeometryLineGroup > 0 Then
            xright = X2G
        End If

        ' After these four groups of tests, each side holds the extreme value over every type that
        ' has elements on this storey.
        If Y2S > ytop And NSLAB > 0 Then
            ytop = Y2S
        End If
        If Y2W > ytop And NWALL > 0 Then
            ytop = Y2W
        End If
        If Y2B > ytop And NBEAM > 0 Then
            ytop = Y2B
        End If
        If Y2C > ytop And NCOL > 0 Then
            ytop = Y2C
        End If
        If Y2G > ytop And Mesh2009 And NGeometryLineGroup > 0 Then
            ytop = Y2G
        End If
        If Mesh2009 And NGeometryLineGroup > 0 Then
            If X1G < xLeft Then xLeft = X1G
            If Y1G < ybtm Then ybtm = Y1G
            If (X2G > xright) Then xright = X2G
            If (Y2G > ytop) Then ytop = Y2G
        End If

    End Sub
    ''' <summary>
    ''' Box of the closed line groups (closed_line_groupNo = 1) on storey ilevelComboindex and the
    ''' storey with the next index, both taken from shared state rather than a parameter. If
    ''' NGeometryLineGroup is 0, nothing is assigned, so the caller's variables keep whatever they
    ''' held. If groups exist but none matches, the ±1e11 seeds are returned unchanged.
    ''' </summary>
    Public Sub GetGeometryLineGroupsBoundary(ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NGeometryLineGroup > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NGeometryLineGroup
                ' Groups with any other closed_line_groupNo are skipped whole, whatever their
                ' storey.
                If GeometryLineGroups(k).closed_line_groupNo = 1 Then
                    ' For example, with ilevelComboindex = 3, groups on storeys 3 and 4 both count
                    ' toward the same box.
                    If GeometryLineGroups(k).LevelINDEX = ilevelComboindex Or GeometryLineGroups(k).LevelINDEX = ilevelComboindex + 1 Then
                        Dim numpts As Integer = GeometryLineGroups(k).ncorner
                        For i As Integer = 1 To numpts
                            Dim x As Single = GeometryLineGroups(k).x(i)
                            Dim y As Single = GeometryLineGroups(k).y(i)
                            If x < xLeft Then
                                xLeft = x
                            End If
                            If x > xright Then
                                xright = x
                            End If
                            If y > ytop Then
                                ytop = y
                            End If
                            If y < ybtm Then
                                ybtm = y
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Box of every line group, open or closed, whose LevelINDEX equals ilevelIndex. ierr is 1 when
    ''' the list is empty or when no corner on that storey was visited, and 0 otherwise. The four
    ''' outputs are reset to the seeds only when the list is non-empty.
    ''' </summary>
    Public Sub GetGeometryLineGroupsBoundary(ByVal ilevelIndex As Integer, ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single, ByRef ierr As Integer)
        Dim n As Integer
        ierr = 0
        If NGeometryLineGroup > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            n = 0
            For k As Integer = 1 To NGeometryLineGroup
                If GeometryLineGroups(k).LevelINDEX = ilevelIndex Then
                    Dim numpts As Integer = GeometryLineGroups(k).ncorner
                    For i As Integer = 1 To numpts
                        ' n becomes 1 only once a corner is actually read, so a matching group
                        ' with ncorner 0 still ends with ierr 1.
                        n = 1
                        Dim x As Single = GeometryLineGroups(k).x(i)
                        Dim y As Single = GeometryLineGroups(k).y(i)
                        If x < xLeft Then
                            xLeft = x
                        End If
                        If x > xright Then
                            xright = x
                        End If
                        If y > ytop Then
                            ytop = y
                        End If
                        If y < ybtm Then
                            ybtm = y
                        End If
                    Next
                End If
            Next
        Else
            ierr = 1
        End If
        ' This test is also reached after the Else branch, where n keeps its default 0, so ierr is
        ' 1 there too.
        If n = 0 Then
            ierr = 1
        End If
    End Sub
    ''' <summary>
    ''' Same scheme as the indexed line-group overload, applied to slab polygons: corners x(i), y(i)
    ''' for i = 1 to ncorner widen the box. For example, two slabs on the storey with corners
    ''' spanning x 0 to 8 and x 5 to 12 give xLeft 0 and xright 12, with ierr 0.
    ''' </summary>
    Public Sub GetSlabsBoundary(ByVal iLevelIndex As Integer, ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single, ByRef ierr As Integer)
        Dim n As Integer
        ierr = 0
        If NSLAB > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            n = 0
            For k As Integer = 1 To NSLAB
                If SLABS(k).LevelINDEX = iLevelIndex Then
                    Dim numpts As Integer = SLABS(k).ncorner
                    For i As Integer = 1 To numpts
                        n = 1
                        Dim x As Single = SLABS(k).x(i)
                        Dim y As Single = SLABS(k).y(i)
                        If x < xLeft Then
                            xLeft = x
                        End If
                        If x > xright Then
                            xright = x
                        End If
                        If y > ytop Then
                            ytop = y
                        End If
                        If y < ybtm Then
                            ybtm = y
                        End If
                    Next
                End If
            Next
        Else
            ierr = 1
        End If
        If n = 0 Then
            ierr = 1
        End If
    End Sub
    ''' <summary>
    ''' Variant driven by the two shared selections, with no error flag. When NSLAB is 0, the
    ''' outputs are left untouched; when no slab matches, they return as the seeds.
    ''' </summary>
    Public Sub GetSlabsBoundary(ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NSLAB > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NSLAB
                ' A slab counts when its LevelINDEX equals either LevelComboINDEX.SelectedIndex or
                ' LevelComboINDEX_below.SelectedIndex, so one box spans both selected storeys.
                If SLABS(k).LevelINDEX = LevelComboINDEX.SelectedIndex Or SLABS(k).LevelINDEX = LevelComboINDEX_below.SelectedIndex Then
                    Dim numpts As Integer = SLABS(k).ncorner
                    For i As Integer = 1 To numpts
                        Dim x As Single = SLABS(k).x(i)
                        Dim y As Single = SLABS(k).y(i)
                        If x < xLeft Then
                            xLeft = x
                        End If
                        If x > xright Then
                            xright = x
                        End If
                        If y > ytop Then
                            ytop = y
                        End If
                        If y < ybtm Then
                            ybtm = y
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Walls are segments, so both endpoints are tested against every bound. A lone wall from (4,
    ''' 2) to (1, 6) gives xLeft 1, xright 4, ybtm 2 and ytop 6.
    ''' </summary>
    Public Sub GetWallsBoundary(ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NWALL > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NWALL
                ' Uses the same two-selection filter as the slab variant; a wall on either storey
                ' widens the box.
                If WALLS(k).LevelINDEX = LevelComboINDEX.SelectedIndex Or WALLS(k).LevelINDEX = LevelComboINDEX_below.SelectedIndex Then
                    Dim x1 As Single = WALLS(k).x1
                    Dim y1 As Single = WALLS(k).y1
                    Dim x2 As Single = WALLS(k).x2
                    Dim y2 As Single = WALLS(k).y2
                    If x1 < xLeft Then
                        xLeft = x1
                    End If
                    If x2 < xLeft Then
                        xLeft = x2
                    End If
                    If x1 > xright Then
                        xright = x1
                    End If
                    If x2 > xright Then
                        xright = x2
                    End If
                    If y1 > ytop Then
                        ytop = y1
                    End If
                    If y2 > ytop Then
                        ytop = y2
                    End If
                    If y1 < ybtm Then
                        ybtm = y1
                    End If
                    If y2 < ybtm Then
                        ybtm = y2
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Explicit-storey form used by GetModelBoundary_Level. It has no error flag, so a storey
    ''' without walls shows only as the seeds it leaves: xLeft 1e11 and xright -1e11.
    ''' </summary>
    Public Sub GetWallsBoundary(ByVal ilevelindex As Integer, ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NWALL > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NWALL
                If WALLS(k).LevelINDEX = ilevelindex Then
                    Dim x1 As Single = WALLS(k).x1
                    Dim y1 As Single = WALLS(k).y1
                    Dim x2 As Single = WALLS(k).x2
                    Dim y2 As Single = WALLS(k).y2
                    If x1 < xLeft Then
                        xLeft = x1
                    End If
                    If x2 < xLeft Then
                        xLeft = x2
                    End If
                    If x1 > xright Then
                        xright = x1
                    End If
                    If x2 > xright Then
                        xright = x2
                    End If
                    If y1 > ytop Then
                        ytop = y1
                    End If
                    If y2 > ytop Then
                        ytop = y2
                    End If
                    If y1 < ybtm Then
                        ybtm = y1
                    End If
                    If y2 < ybtm Then
                        ybtm = y2
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Columns are single points, so each matching column adds one point. A lone column at (3, 5)
    ''' gives a zero-size box, with both x bounds at 3 and both y bounds at 5.
    ''' </summary>
    Public Sub GetColumnsBoundary(ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NCOL > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NCOL
                ' Uses the same two-selection filter as the slab and wall variants.
                If Columns(k).LevelINDEX = LevelComboINDEX.SelectedIndex Or Columns(k).LevelINDEX = LevelComboINDEX_below.SelectedIndex Then
                    Dim x1 As Single = Columns(k).x
                    Dim y1 As Single = Columns(k).y
                    If x1 < xLeft Then
                        xLeft = x1
                    End If
                    If x1 > xright Then
                        xright = x1
                    End If
                    If y1 > ytop Then
                        ytop = y1
                    End If
                    If y1 < ybtm Then
                        ybtm = y1
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Explicit-storey form used by GetModelBoundary_Level; when NCOL is 0, nothing is assigned and
    ''' the caller's values stay as they were.
    ''' </summary>
    Public Sub GetColumnsBoundary(ByVal ilevelindex As Integer, ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NCOL > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NCOL
                If Columns(k).LevelINDEX = ilevelindex Then
                    Dim x1 As Single = Columns(k).x
                    Dim y1 As Single = Columns(k).y
                    If x1 < xLeft Then
                        xLeft = x1
                    End If
                    If x1 > xright Then
                        xright = x1
                    End If
                    If y1 > ytop Then
                        ytop = y1
                    End If
                    If y1 < ybtm Then
                        ybtm = y1
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Beams are segments handled exactly like walls: both ends are tested, and the filter uses the
    ''' two SelectedIndex values.
    ''' </summary>
    Public Sub GetBeamsBoundary(ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NBEAM > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NBEAM
                If BEAMS(k).LevelINDEX = LevelComboINDEX.SelectedIndex Or BEAMS(k).LevelINDEX = LevelComboINDEX_below.SelectedIndex Then
                    Dim x1 As Single = BEAMS(k).x1
                    Dim y1 As Single = BEAMS(k).y1
                    Dim x2 As Single = BEAMS(k).x2
                    Dim y2 As Single = BEAMS(k).y2
                    If x1 < xLeft Then
                        xLeft = x1
                    End If
                    If x2 < xLeft Then
                        xLeft = x2
                    End If
                    If x1 > xright Then
                        xright = x1
                    End If
                    If x2 > xright Then
                        xright = x2
                    End If
                    If y1 > ytop Then
                        ytop = y1
                    End If
                    If y2 > ytop Then
                        ytop = y2
                    End If
                    If y1 < ybtm Then
                        ybtm = y1
                    End If
                    If y2 < ybtm Then
                        ybtm = y2
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Explicit-storey beam form used by GetModelBoundary_Level, with the same seeding and no error
    ''' flag.
    ''' </summary>
    Public Sub GetBeamsBoundary(ByVal ilevelindex As Integer, ByRef xLeft As Single, ByRef ybtm As Single, ByRef xright As Single, ByRef ytop As Single)
        If NBEAM > 0 Then
            xLeft = 100000000000.0!
            xright = -100000000000.0!
            ytop = -100000000000.0!
            ybtm = 100000000000.0!
            For k As Integer = 1 To NBEAM
                If BEAMS(k).LevelINDEX = ilevelindex Then
                    Dim x1 As Single = BEAMS(k).x1
                    Dim y1 As Single = BEAMS(k).y1
                    Dim x2 As Single = BEAMS(k).x2
                    Dim y2 As Single = BEAMS(k).y2
                    If x1 < xLeft Then
                        xLeft = x1
                    End If
                    If x2 < xLeft Then
                        xLeft = x2
                    End If
                    If x1 > xright Then
                        xright = x1
                    End If
                    If x2 > xright Then
                        xright = x2
                    End If
                    If y1 > ytop Then
                        ytop = y1
                    End If
                    If y2 > ytop Then
                        ytop = y2
                    End If
                    If y1 < ybtm Then
                        ybtm = y1
                    End If
                    If y2 < ybtm Then
                        ybtm = y2
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each of four nodes, whose x and y are in jnode(j, 1) and jnode(j, 2) for j = 1 to 4,
    ''' finds the candidate vertex on ilevel nearest to it by Numerics.get_distance_two_points. An
    ''' output pair is written only when a candidate is found, so with no candidates the caller's
    ''' values pass through unchanged. Ties keep the earlier vertex because each comparison is
    ''' strict.
    ''' </summary>
    Public Sub closest_node_horiz_disp(ByVal ilevel As Integer, ByVal jnode(,) As Single, ByRef xx1 As Single, ByRef yy1 As Single, ByRef xx2 As Single, ByRef yy2 As Single, ByRef xx3 As Single, ByRef yy3 As Single, ByRef xx4 As Single, ByRef yy4 As Single)
        '---this is to find point 1 and 2 on foundation of the slab that is closest to its corner 1 and 2---
        Dim dist1s As Single = Single.MaxValue
        ' Each running minimum starts at Single.MaxValue, so the first candidate with a finite
        ' distance replaces it.
        Dim dist2s As Single = Single.MaxValue
        Dim dist3s As Single = Single.MaxValue
        Dim dist4s As Single = Single.MaxValue
        ' Without Mesh2009, the candidates are slab corners on ilevel. With it, they are
        ' line-group corners that lie inside a slab mesh group on the same storey.
        If Mesh2009 = False Then
            ' Four independent passes over the same slab corners, one per node. Two nodes may
            ' therefore pick the same corner.
            For k As Integer = 1 To NSLAB
                If SLABS(k).LevelINDEX = ilevel Then
                    Dim numpts As Integer = SLABS(k).ncorner
                    For i As Integer = 1 To numpts
                        ' Measures the distance from this corner to node 1; the following passes
                        ' do the same against nodes 2, 3 and 4.
                        Dim dist1 As Single = Numerics.get_distance_two_points(SLABS(k).x(i), SLABS(k).y(i), jnode(1, 1), jnode(1, 2))
                        If dist1 < dist1s Then
                            dist1s = dist1
                            xx1 = SLABS(k).x(i)
                            yy1 = SLABS(k).y(i)
                        End If
                    Next
                End If
            Next
            For k As Integer = 1 To NSLAB
                If SLABS(k).LevelINDEX = ilevel Then
                    Dim numpts As Integer = SLABS(k).ncorner
                    For i As Integer = 1 To numpts
                        Dim dist2 As Single = Numerics.get_distance_two_points(SLABS(k).x(i), SLABS(k).y(i), jnode(2, 1), jnode(2, 2))
                        If dist2 < dist2s Then
                            dist2s = dist2
                            xx2 = SLABS(k).x(i)
                            yy2 = SLABS(k).y(i)
                        End If
                    Next
                End If
            Next
            For k As Integer = 1 To NSLAB
                If SLABS(k).LevelINDEX = ilevel Then
                    Dim numpts As Integer = SLABS(k).ncorner
                    For i As Integer = 1 To numpts
                        Dim dist3 As Single = Numerics.get_distance_two_points(SLABS(k).x(i), SLABS(k).y(i), jnode(3, 1), jnode(3, 2))
                        If dist3 < dist3s Then
                            dist3s = dist3
                            xx3 = SLABS(k).x(i)
                            yy3 = SLABS(k).y(i)
                        End If
                    Next
                End If
            Next
            For k As Integer = 1 To NSLAB
                If SLABS(k).LevelINDEX = ilevel Then
                    Dim numpts As Integer = SLABS(k).ncorner
                    For i As Integer = 1 To numpts
                        Dim dist4 As Single = Numerics.get_distance_two_points(SLABS(k).x(i), SLABS(k).y(i), jnode(4, 1), jnode(4, 2))
                        If dist4 < dist4s Then
                            dist4s = dist4
                            xx4 = SLABS(k).x(i)
                            yy4 = SLABS(k).y(i)
                        End If
                    Next
                End If
            Next
        Else
            ' One pass computes all four distances for each vertex, but the vertex competes only
            ' after it passes the mesh-group test below.
            For k As Integer = 1 To NGeometryLineGroup
                If GeometryLineGroups(k).LevelINDEX = ilevel Then
                    Dim numpts As Integer = GeometryLineGroups(k).ncorner
                    For i As Integer = 1 To numpts
                        Dim dist1 As Single = Numerics.get_distance_two_points(GeometryLineGroups(k).x(i), GeometryLineGroups(k).y(i), jnode(1, 1), jnode(1, 2))
                        Dim dist2 As Single = Numerics.get_distance_two_points(GeometryLineGroups(k).x(i), GeometryLineGroups(k).y(i), jnode(2, 1), jnode(2, 2))
                        Dim dist3 As Single = Numerics.get_distance_two_points(GeometryLineGroups(k).x(i), GeometryLineGroups(k).y(i), jnode(3, 1), jnode(3, 2))
                        Dim dist4 As Single = Numerics.get_distance_two_points(GeometryLineGroups(k).x(i), GeometryLineGroups(k).y(i), jnode(4, 1), jnode(4, 2))
                        ' A vertex qualifies if CheckPointInMeshGroup, called with 1 as its last
                        ' argument, places it in any mesh group on this storey whose thickness is
                        ' above zero. Groups with zero or negative thickness never qualify a
                        ' vertex.
                        For s As Integer = 1 To NSlabMeshGroup

                            If SlabMeshGroups(s).LevelINDEX = ilevel Then
                                If SlabMeshGroups(s).thickness > 0 Then
                                    If Numerics.CheckPointInMeshGroup(GeometryLineGroups(k).x(i), GeometryLineGroups(k).y(i), s, 1) Then
                                        If dist1 < dist1s Then
                                            dist1s = dist1
                                            xx1 = GeometryLineGroups(k).x(i)
                                            yy1 = GeometryLineGroups(k).y(i)
                                        End If
                                        If dist2 < dist2s Then
                                            dist2s = dist2
                                            xx2 = GeometryLineGroups(k).x(i)
                                            yy2 = GeometryLineGroups(k).y(i)
                                        End If

                                        If dist3 < dist3s Then
                                            dist3s = dist3
                                            xx3 = GeometryLineGroups(k).x(i)
                                            yy3 = GeometryLineGroups(k).y(i)
                                        End If

                                        If dist4 < dist4s Then
                                            dist4s = dist4
                                            xx4 = GeometryLineGroups(k).x(i)
                                            yy4 = GeometryLineGroups(k).y(i)
                                        End If
                                        ' Leaves the mesh-group scan at the first group that
                                        ' contains the vertex. A vertex inside several groups is
                                        ' therefore compared with the running minima once, not
                                        ' once per group.
                                        Exit For
                                    End If
                                End If
                            End If
                        Next


                    Next
                End If
            Next

        End If
    End Sub
End Module
