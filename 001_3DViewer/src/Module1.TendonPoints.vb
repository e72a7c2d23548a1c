' Builds an ordered list of detail points along one tendon's profile from the control points
' stored in TENDONS(k4). The control-point values are first copied into the table D0. The support
' codes in column 5 and the flat-zone flags in column 14 then decide, region by region, how each
' stretch is filled. A stretch is either a curve sampled by plotdrape and shifted to absolute X,
' or a straight line interpolated between two control points; a flat-profile tendon gets a single
' straight line. Rows are appended to the caller's tend_detP from row 1, with Ntend_detP as the
' running count. Points that share an X within ZERO are then reduced to one, and the rest are
' sorted ascending by X.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports C1.Win.C1InputPanel
Imports C1.Win.C1SplitContainer

Partial Module Module1

    ''' <summary>
    ''' k4 indexes TENDONS. tend_detP receives rows of X, offset and a third value. Ntend_detP
    ''' returns their count. ierr returns 0 when points were built, or 1 when the tendon was
    ''' rejected as legacy data.
    ''' </summary>
    Public Sub tendon_detail_points(ByVal k4 As Integer,
                                    ByRef tend_detP(,) As Single,
                                    ByRef Ntend_detP As Integer,
                                    ByRef ierr As Integer)
        Dim i As Integer, z As Single
        Dim i0 As Integer, i1 As Integer, i2 As Integer
        Dim k As Single, m As Single, n As Single, o As Single
        Dim Ncp As Integer, p As Integer, Nbar As Integer
        Dim Nspan As Integer, Nbarperspan As Integer
        ' Xb receives the samples from plotdrape. Its column 1 is X measured from the drape's
        ' start control point, because the loops below add that point's X afterwards.
        Dim Xb(,) As Single
        Dim z1 As Single, drapeLength As Single, nDrapePoints As Single, z4 As Single
        Dim Xbs(,) As Single, istart As Integer, iend As Integer


        ' A tendon counts as legacy when it has no control-point array or its first point's
        ' c2_Position is 0. OrElse stops the second test from indexing into a null array.
        Dim legacy As Integer
        If TENDONS(k4).controlpoint Is Nothing OrElse
            TENDONS(k4).controlpoint(1).c2_Position = 0 Then
            legacy = 1
        Else
            legacy = 0
        End If

        ' Both outputs are reset first, so a legacy tendon returns ierr = 1 with a count of 0 and
        ' leaves tend_detP untouched.
        ierr = 0
        Ntend_detP = 0
        If legacy = 1 Then
            ierr = 1
        Else

            Dim d As Integer, i4 As Integer

            k = Val(TENDONS(k4).x1)
            n = Val(TENDONS(k4).y1)
            m = Val(TENDONS(k4).x2)
            o = Val(TENDONS(k4).y2)

            'define control points from input data
            Ncp = TENDONS(k4).Ncontrolpoint
            z = Ncp
            ' D0 is used from row 1, and only columns 1 to 5 and 14 are filled. Because it holds
            ' Object, each comparison with an integer code below converts the stored value at run
            ' time.
            Dim D0(Ncp, 15) As Object, span(,) As Single

            Nspan = TENDONS(k4).nspan

            For p = 1 To Ncp
                D0(p, 1) = TENDONS(k4).controlpoint(p).c1_X
                D0(p, 2) = TENDONS(k4).controlpoint(p).c2_Position
                D0(p, 3) = TENDONS(k4).controlpoint(p).c3_Offset_soffit
                D0(p, 4) = TENDONS(k4).controlpoint(p).c4_Offset_zeroline
                D0(p, 5) = TENDONS(k4).controlpoint(p).c5_SupportInfo
                ' Column 14 carries the flat-zone code for interior points only. The two end rows
                ' take the tendon's first-span and last-span flags instead, which are set right
                ' after the loop.
                If p <> 1 And p <> Ncp Then D0(p, 14) = TENDONS(k4).controlpoint(p).c14_flatzone
            Next
            D0(1, 14) = TENDONS(k4).isFirstSpanSpecial
            D0(Ncp, 14) = TENDONS(k4).isLastSpanSpecial

            Dim edge As Single, edge1 As Single
            d = 0

            'every 100 mm
            i = 10
            ' d counts the drapes placed so far. Once d reaches Nspan, no further interior drapes
            ' are added.
            If Not TENDONS(k4).isFlatProfileTendon Then
                'straight left
                If (D0(1, 5) = 2 And D0(3, 5) = 1) Or
                    (D0(1, 5) = 2 And D0(3, 5) = 5) Or
                    (D0(1, 5) = 3 And (D0(3, 5) = 1 And D0(2, 14) <> 4)) Then

                    ' A full drape spans control points 1 to 3. It uses the two end offsets, the
                    ' middle point's offset, the total X length, and the middle point's distance
                    ' from point 1.
                    edge = D0(1, 4)
                    edge1 = D0(3, 4)
                    z1 = D0(2, 4)
                    drapeLength = D0(3, 1) - D0(1, 1)

                    ' With i = 10, nDrapePoints = 21 rows are taken from Xb.
                    nDrapePoints = 2 * (i - 1) + 3
                    ReDim Xb(nDrapePoints, 3)
                    plotdrape(2, edge, edge1, z1, drapeLength, i, D0(2, 1) - D0(1, 1), D0(2, 4), Xb)
                    d = d + 1
                    ' Shifts the returned X values from drape-relative to absolute by adding point
                    ' 1's X. Column 2 keeps its returned value.
                    For i0 = 1 To UBound(Xb, 1)
                        Xb(i0, 1) = D0(1, 1) + Xb(i0, 1)
                        Xb(i0, 2) = Xb(i0, 2)
                    Next
                    ' These rows go after any rows already present. Nothing here resizes
                    ' tend_detP, so the caller's array must already have room for every generated
                    ' row.
                    For i0 = 1 To nDrapePoints
                        Ntend_detP += 1
                        For i2 = 1 To 3
                            tend_detP(Ntend_detP, i2) = Val(Xb(i0, i2))
                        Next
                    Next
                End If
                ' Mirrors the left case on the last three control points, plus one more pattern in
                ' which points Ncp and Ncp-2 both have code 2. That pattern is skipped when Ncp-2
                ' is point 1, i.e. Ncp = 3, because the both-code-2 case at point 1 below already
                ' drapes those same three points.
                If (D0(Ncp, 5) = 2 And D0(Ncp - 2, 5) = 1) Or
                    (D0(Ncp, 5) = 2 And D0(Ncp - 2, 5) = 2 And (Ncp - 2 <> 1)) Or
                    (D0(Ncp, 5) = 2 And D0(Ncp - 2, 5) = 5) Or
                    (D0(Ncp, 5) = 3 And (D0(Ncp - 2, 5) = 1 And D0(Ncp - 2, 14) <> 4)) Then

                    edge = D0((Ncp - 2), 4)
                    edge1 = D0(Ncp, 4)
                    z1 = D0((Ncp - 1), 4)
                    drapeLength = D0(Ncp, 1) - D0((Ncp - 2), 1)

                    nDrapePoints = 2 * (i - 1) + 3
                    z4 = D0((Ncp - 1), 1) - D0((Ncp - 2), 1)
                    ' The shift below uses point Ncp-2's X, because this drape starts there. Only
                    ' nDrapePoints rows (21) are then copied.
                    plotdrape(3, edge, edge1, z1, drapeLength, i, z4, D0((Ncp - 1), 4), Xb)
                    d = d + 1
                    For i0 = 1 To UBound(Xb, 1)
                        Xb(i0, 1) = D0((Ncp - 2), 1) + Xb(i0, 1)
                        Xb(i0, 2) = Xb(i0, 2)
                    Next

                    For i0 = 1 To nDrapePoints
                        Ntend_detP += 1
                        For i2 = 1 To 3
                            tend_detP(Ntend_detP, i2) = Xb(i0, i2)
                        Next
                    Next

                End If
                ' Adds a half-drape at the last support when that point has code 3 and its
                ' neighbour has code 2 or 5. It is placed only when the end span flag is 0; flag 1
                ' gets a straight segment further down instead.
                If (D0(Ncp, 5) = 3 And D0(Ncp - 1, 5) = 2) Or (D0(Ncp, 5) = 3 And D0(Ncp - 1, 5) = 5) Then


                    If D0(Ncp, 14) = 0 Then
                        edge = D0(Ncp - 1, 4)
                        edge1 = D0(Ncp, 4)
                        z1 = 0
                        ' The half-drape is the half of a symmetric drape of drapeLength (twice the
                        ' segment long), so its low point falls on the last control point.
                        drapeLength = (D0(Ncp, 1) - D0(Ncp - 1, 1)) * 2
                        ' With i = 10 this is 11 rows, half of the 21-row full drape plus the
                        ' shared middle row.
                        nDrapePoints = i - 1 + 2
                        ReDim Xb(nDrapePoints, 3)
                        ' Here z1 (0) is passed before edge1, and at the first-support call it
                        ' comes before edge. The argument order differs from the full-drape calls.
                        plotdrape(4, edge, z1, edge1, drapeLength, i, D0(Ncp, 1) - D0(Ncp - 1, 1), D0(Ncp, 4), Xb)
                        d = d + 1
                        For i0 = 1 To UBound(Xb, 1)
                            Xb(i0, 1) = D0(Ncp - 1, 1) + Xb(i0, 1)
                            Xb(i0, 2) = Xb(i0, 2)
                        Next

                        For i0 = 1 To nDrapePoints
                            Ntend_detP = Ntend_detP + 1
                            For i2 = 1 To 3
                                tend_detP(Ntend_detP, i2) = Xb(i0, i2)
                            Next
                        Next
                    End If
                End If

                'start from left to right
                If (D0(1, 5) = 3 And D0(2, 5) = 2) Or
                    (D0(1, 5) = 3 And D0(2, 5) = 5) Then
                    ' Applies the same rule as the last-support half-drape, this time to point 1
                    ' and its right neighbour.
                    If D0(1, 14) = 0 Then
                        edge = D0(2, 4)
                        edge1 = D0(1, 4)
                        z1 = 0
                        ' As at the last support: a drape twice the segment long, its low point on
                        ' the first control point. The segment length goes in as xmin, so the xmin
                        ' plotdrape returns is not written back over the first point's X.
                        drapeLength = (D0(2, 1) - D0(1, 1)) * 2
                        nDrapePoints = i - 1 + 2
                        ReDim Xb(nDrapePoints, 3)
                        plotdrape(5, z1, edge, edge1, drapeLength, i, D0(2, 1) - D0(1, 1), D0(1, 4), Xb)
                        d = d + 1
                        For i0 = 1 To UBound(Xb, 1)
                            Xb(i0, 1) = D0(1, 1) + Xb(i0, 1)
                            Xb(i0, 2) = Xb(i0, 2)
                        Next

                        For i0 = 1 To nDrapePoints
                            Ntend_detP = Ntend_detP + 1
                            For i2 = 1 To 3
                                tend_detP(Ntend_detP, i2) = Xb(i0, i2)
                            Next
                        Next
                    End If
                End If
                ' Points 1 and 3 both having code 2 also gives a full drape over the first three
                ' points. It is passed to plotdrape with its own first argument (6).
                If (D0(1, 5) = 2 And D0(3, 5) = 2) Then

                    edge = D0(1, 4)
                    edge1 = D0(3, 4)
                    z1 = D0(2, 4)
                    drapeLength = D0(3, 1) - D0(1, 1)

                    nDrapePoints = 2 * (i - 1) + 3
                    ReDim Xb(nDrapePoints, 3)
                    plotdrape(6, edge, edge1, z1, drapeLength, i, D0(2, 1) - D0(1, 1), D0(2, 4), Xb)
                    d = d + 1
                    For i0 = 1 To UBound(Xb, 1)
                        Xb(i0, 1) = D0(1, 1) + Xb(i0, 1)
                        Xb(i0, 2) = Xb(i0, 2)
                    Next
                    For i0 = 1 To nDrapePoints
                        Ntend_detP += 1
                        For i2 = 1 To 3
                            tend_detP(Ntend_detP, i2) = Xb(i0, i2)
                        Next
                    Next
                End If

                ' The check is repeated inside the loop because d grows as interior drapes are
                ' placed. Flat-zone-4 straight segments are not counted in d.
                If d < Nspan Then
                    For i1 = 2 To Ncp - 1
                        If D0(i1, 14) = 0 Then
                            ' i4 holds the number of rows to copy. It stays 0 when no drape
                            ' matches, so the copy loop below then appends nothing for this point.
                            i4 = 0
                            If d < Nspan Then 'not to exceed
                                ' A drape starts at point i1 when the next point has code 4. It
                                ' runs to point i1 + 2, with the code-4 point as its middle.
                                If (D0(i1, 5) = 1 Or D0(i1, 5) = 2 Or D0(i1, 5) = 5) And D0(i1 + 1, 5) = 4 Then
                                    edge = D0(i1, 4)
                                    edge1 = D0(i1 + 2, 4)
                                    z1 = D0(i1 + 1, 4)
                                    drapeLength = D0(i1 + 2, 1) - D0(i1, 1)
                                    i4 = 2 * (i - 1) + 3
                                    ReDim Xb(i4, 3)
                                    plotdrape(1, edge, edge1, z1, drapeLength, i, D0(i1 + 1, 1) - D0(i1, 1), D0(i1 + 1, 4), Xb)
                                    d = d + 1
                                    For i0 = 1 To UBound(Xb, 1)
                                        Xb(i0, 1) = D0(i1, 1) + Xb(i0, 1)
                                        Xb(i0, 2) = Xb(i0, 2)
                                    Next
                                End If
                            End If
                            For i0 = 1 To i4
                                Ntend_detP += 1
                                For i2 = 1 To 3
                                    tend_detP(Ntend_detP, i2) = Xb(i0, i2)
                                Next
                            Next
                        ElseIf D0(i1, 14) = 4 Then
                            ' Flat-zone code 4 gives a straight line from this point to the next,
                            ' sampled in i = 10 equal X steps, which is 11 rows.
                            Dim j As Integer, l1 As Single
                            Dim l2 As Single, y1 As Single, y2 As Single
                            Dim s As Single

                            l1 = D0(i1, 1)
                            l2 = D0(i1, 4)
                            y1 = D0(i1 + 1, 1)
                            y2 = D0(i1 + 1, 4)
                            ' s is the X step. For example, from X 0, offset 50 to X 1000, offset
                            ' 150: s = 100, and row 6 is X 500 with offset 50 + 500 × 100 / 1000 =
                            ' 100. Every straight segment sets the third column to 0.
                            s = (y1 - l1) / i
                            For j = 1 To i + 1
                                Ntend_detP = Ntend_detP + 1
                                z = (j - 1) * s
                                tend_detP(Ntend_detP, 1) = l1 + z
                                tend_detP(Ntend_detP, 2) = l2 + z * (y2 - l2) / (y1 - l1)
                                tend_detP(Ntend_detP, 3) = 0
                            Next

                        End If
                    Next
                End If
                ' A code-5 point gets a straight segment to each neighbour that has code 1 or 2,
                ' so it can add 0, 11 or 22 rows. Ends it shares with neighbouring segments are
                ' merged later by the X deduplication.
                For i2 = 1 To Ncp
                    If D0(i2, 5) = 5 Then

                        If (D0(i2 - 1, 5) = 1 Or D0(i2 - 1, 5) = 2) Then


                            Dim l1 As Single, l2 As Single, y1 As Single, y2 As Single
                            Dim s As Single
                            l1 = D0(i2 - 1, 1)
                            l2 = D0(i2 - 1, 4)
                            y1 = D0(i2, 1)
                            y2 = D0(i2, 4)

                            s = (y1 - l1) / i
                            For i1 = 1 To i + 1
                                Ntend_detP = Ntend_detP + 1
                                z = (i1 - 1) * s

                                tend_detP(Ntend_detP, 1) = l1 + z
                                tend_detP(Ntend_detP, 2) = l2 + z * (y2 - l2) / (y1 - l1)
                                tend_detP(Ntend_detP, 3) = 0
                            Next
                        End If
                        If (D0(i2 + 1, 5) = 1 Or D0(i2 + 1, 5) = 2) Then

                            Dim l1 As Single, l2 As Single, y1 As Single, y2 As Single
                            Dim s As Single
                            l1 = D0(i2, 1)
                            l2 = D0(i2, 4)
                            y1 = D0(i2 + 1, 1)
                            y2 = D0(i2 + 1, 4)
                            s = (y1 - l1) / i
                            For i1 = 1 To i + 1
                                Ntend_detP = Ntend_detP + 1
                                z = (i1 - 1) * s
                                tend_detP(Ntend_detP, 1) = l1 + z
                                tend_detP(Ntend_detP, 2) = l2 + z * (y2 - l2) / (y1 - l1)
                                tend_detP(Ntend_detP, 3) = 0
                            Next
                        End If


                    End If
                Next
                ' Span flag 1 on the first or the last control point makes that end span a
                ' straight line instead of a half-drape.
                If D0(1, 14) = 1 Then
                    Dim l1 As Single, l2 As Single, y1 As Single, y2 As Single, s As Single

                    l1 = D0(1, 1)
                    l2 = D0(1, 4)
                    y1 = D0(2, 1)
                    y2 = D0(2, 4)
                    s = (y1 - l1) / i
                    For j As Integer = 1 To i + 1
                        Ntend_detP = Ntend_detP + 1
                        z = (j - 1) * s
                        tend_detP(Ntend_detP, 1) = l1 + z
                        tend_detP(Ntend_detP, 2) = l2 + z * (y2 - l2) / (y1 - l1)
                        tend_detP(Ntend_detP, 3) = 0
                    Next
                End If
                If D0(Ncp, 14) = 1 Then
                    Dim l1 As Single, l2 As Single, y1 As Single, y2 As Single, s As Single

                    l1 = D0(Ncp - 1, 1)
                    l2 = D0(Ncp - 1, 4)
                    y1 = D0(Ncp, 1)
                    y2 = D0(Ncp, 4)
                    s = (y1 - l1) / i
                    For j As Integer = 1 To i + 1
                        Ntend_detP = Ntend_detP + 1
                        z = (j - 1) * s
                        tend_detP(Ntend_detP, 1) = l1 + z
                        tend_detP(Ntend_detP, 2) = l2 + z * (y2 - l2) / (y1 - l1)
                        tend_detP(Ntend_detP, 3) = 0
                    Next
                End If

            Else

                ' A flat-profile tendon is one straight line between the first two control points.
                ' It is sampled finer, with i = 20, giving 21 rows.
                Dim L1 As Single, L2 As Single, y1 As Single, y2 As Single, s As Single


                l1 = D0(1, 1)
                l2 = D0(1, 4)
                y1 = D0(2, 1)
                y2 = D0(2, 4)
                i = 20
                s = (y1 - l1) / i
                For j As Integer = 1 To i + 1
                    Ntend_detP = Ntend_detP + 1
                    z = (j - 1) * s
                    tend_detP(Ntend_detP, 1) = l1 + z
                    tend_detP(Ntend_detP, 2) = l2 + z * (y2 - l2) / (y1 - l1)
                    tend_detP(Ntend_detP, 3) = 0
                Next

            End If
            Dim A1 As Integer, A2 As Integer, klamda As Integer, t As Single
            ' Merges points that share an X. Each point not yet marked has every other point whose
            ' X is within ZERO of it marked in vPt, so only the first point of each group, in
            ' index order, survives. For example, a segment ending at X 1000 and a drape starting
            ' at X 1000 keep only the row appended first.
            If Ntend_detP > 1 Then
                Dim detP As Integer

                Dim midP As Integer = 0
                detP = Ntend_detP
                ' vPt holds marked row indices from slot 1, with room for 200. tmp1 collects the
                ' surviving rows.
                Dim vPt(200) As Object, tmp1(detP, 3)
                Dim match As Integer = 0, cx As Integer = 0

                For i2 = 1 To detP
                    For A1 = 1 To midP
                        match = 0
                        If vPt(A1) = i2 Then
                            match = 1
                            Exit For
                        End If
                    Next
                    If match = 0 Then
                        For A2 = 1 To detP
                            If A2 <> i2 Then
                                If Math.Abs(tend_detP(A2, 1) - tend_detP(i2, 1)) <= ZERO Then
                                    cx += 1
                                    vPt(cx) = A2
                                    ' midP is recounted as the number of filled vPt slots. It
                                    ' bounds the "already marked" search at the top of the outer
                                    ' loop.
                                    midP = 0
                                    For klamda = 1 To 200
                                        If vPt(klamda) <> Nothing Then midP += 1
                                    Next

                                End If
                            End If
                        Next
                    End If
                Next

                i2 = 0

                ' This second pass copies unmarked rows into tmp1, keeping their current order. i2
                ' ends as the new count.
                For A1 = 1 To detP
                    match = 0
                    For klamda = 1 To cx
                        If A1 = vPt(klamda) Then
                            match = 1
                            Exit For
                        End If
                    Next
                    If match = 0 Then
                        i2 = i2 + 1
                        tmp1(i2, 1) = tend_detP(A1, 1)
                        tmp1(i2, 2) = tend_detP(A1, 2)
                        tmp1(i2, 3) = tend_detP(A1, 3)
                    End If
                Next

                Ntend_detP = i2
                ' Because tend_detP is ByRef, the caller's array is replaced by a new one with
                ' rows up to 1000, and rows 1 to Ntend_detP are then refilled from tmp1.
                ReDim tend_detP(1000, 3)
                For i3 As Integer = 1 To Ntend_detP
                    tend_detP(i3, 1) = tmp1(i3, 1)
                    tend_detP(i3, 2) = tmp1(i3, 2)
                    tend_detP(i3, 3) = tmp1(i3, 3)
                Next
            End If
            ' An exchange sort puts the rows in ascending X, swapping all three columns together
            ' so each row stays whole. With 0 or 1 points the loop does not run.
            For A1 = 1 To Ntend_detP - 1

                For A2 = (A1 + 1) To Ntend_detP
                    If tend_detP(A1, 1) > tend_detP(A2, 1) Then
                        For klamda = 1 To 3
                            t = tend_detP(A1, klamda)
                            tend_detP(A1, klamda) = tend_detP(A2, klamda)
                            tend_detP(A2, klamda) = t
                        Next

                    End If
                Next
            Next
        End If

    End Sub

End Module
