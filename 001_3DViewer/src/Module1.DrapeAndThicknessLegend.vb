' Computes sampled height profiles along a span and builds the colour legend grid shown on
' Form_EyeShot3D. plotdrape takes two end heights, a midspan height and a drape type, and returns
' an array of (x, height) points. The points follow a parabola through those three heights, and on
' some types they are blended near a support into a second quadratic whose coefficient comes from
' MIN_TENDON_R. The legend needs a call order: GetColorList fills the colorCode palette,
' GetModelSlabMeshGroupThicknesses collects distinct thicknesses into tdif_UDL and tags each
' SlabMeshGroups entry, DataGridViewSetup_ColoringTitle rebuilds the columns and close button, and
' ColoringDGW adds one swatch row per tdif_UDL entry.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.ComponentModel


Partial Module Module1


    ''' <summary>
    ''' Fills pointset1 with 1-based rows: column 1 is x, column 2 the height, and column 3 is
    ''' written only in the flat branches of types 4 and 5. hleft and hright are ByVal, so scaling
    ''' them by 1000 inside does not reach the caller. xmin and ymin are ByRef and return the low
    ''' point. The ReDim discards whatever pointset1 held, while a drapetype outside 1 to 6 leaves
    ''' it untouched. Types 1, 2, 3 and 6 cover the whole span, type 4 runs from the left end to the
    ''' low point, and type 5 from the low point to the right end.
    ''' </summary>
    Sub plotdrape(ByVal drapetype As Single, ByVal hleft As Single, ByVal hright As Single, ByVal hmid As Single, ByVal ll As Single, ByVal subpnt As Integer, ByRef xmin As Single, ByRef ymin As Single, ByRef pointset1(,) As Single)
        ' In the curved branches m is the scaled length of the half being sampled, k the step and
        ' d the running distance. h is where the support curve meets the parabola, b and c are the
        ' support curve's coefficients, a is the parabola's, and l is the low point's depth below
        ' the straight line joining the ends.
        Dim a, b, c, d, e, f, i, k, l, m As Single
        Dim h, j, q As Single
        Dim g, n As Integer
        ' Only the support-curve pieces use emin, through b = 1 / (2 * emin).
        Dim emin As Single = MIN_TENDON_R
        Select Case drapetype
            Case 1
                ' There are subpnt - 1 samples on each side plus both ends and the low point, so n
                ' is 2 * subpnt + 1; subpnt 4 gives 9 rows with the low point in row 5.
                n = 3 + 2 * (subpnt - 1)
                ' The ReDim gives rows and columns from 0, but row 0 and column 0 stay unused and
                ' column 3 stays 0 in this case.
                ReDim pointset1(n, 3)
                pointset1(1, 1) = 0
                pointset1(1, 2) = hleft
                pointset1(n, 1) = ll
                pointset1(n, 2) = hright
                ' f is how far hmid lies below the midpoint of the end-to-end chord, and e is the
                ' rise from the left end to the right. The parabola passes through hleft at 0,
                ' hmid at ll / 2 and hright at ll.
                f = (hleft + hright) / 2 - hmid
                e = hright - hleft
                ' With no sag (a straight tendon) the vertex is undefined, so only the endpoints
                ' are set before leaving, as in case 3.
                If f = 0 Then Exit Sub
                ' This is the vertex of y = hleft + x*e/ll - 4f(x/ll - x^2/ll^2), where the slope
                ' is zero. Example: ll 8, hleft 0.2, hright 0.1, hmid 0.05 give f 0.1, e -0.1,
                ' xmin 5 and ymin about 0.044.
                xmin = ll / 2 - e * ll / (8 * f)
                ymin = hleft + xmin * e / ll - 4 * f * (xmin / ll - xmin ^ 2 / ll ^ 2)

                ' The low point goes in the middle row, so the left samples fill rows 2 to subpnt
                ' and the right samples fill rows subpnt + 2 to n - 1.
                pointset1(1 + subpnt, 1) = xmin
                pointset1(1 + subpnt, 2) = ymin

                ' From here hleft and hright hold values scaled by 1000, which is why later
                ' formulas divide by 1000. In the ll 8 example the chord at x 5 is 137.5 scaled
                ' and i is 43.75, so l is 93.75.
                i = ymin * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                l = xmin * (hright - hleft) / ll + hleft - i
                m = xmin * 1000

                h = -emin * e / ll + 4 * emin * l / (ll * 1000)
                b = 1 / (2 * emin)
                a = (-e * 1000 + 4 * l) / (2 * ll * 1000 * (m - h))
                q = a * (h - m) ^ 2 + ymin * 1000
                ' c makes the support curve equal q, the parabola's height at d = h, so the two
                ' pieces meet there without a jump; at d = 0 the support curve gives hleft.
                c = (hleft - b * h ^ 2 - q) / h
                ' Samples sit at k, 2k and so on, and each x is built from the previous row's x.
                ' With m 5000 and subpnt 4, k is 1000 and the samples fall at x 1, 2 and 3 before
                ' the low point at 5.
                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k + d
                    ' Up to h a point lies on the support curve starting from the left end; beyond
                    ' h it lies on the parabola whose vertex is the low point at m.
                    If d <= h Then
                        pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                        pointset1(g + 1, 2) = (hleft - b * d ^ 2 - c * d) / 1000
                    Else
                        pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                        j = d
                        pointset1(g + 1, 2) = (a * (j - m) ^ 2 + ymin * 1000) / 1000
                    End If
                Next

                ' For the right half, m is re-measured from the low point to the right end, and d
                ' counts from the low point. x continues from row subpnt + 1, which holds the low
                ' point.
                m = (ll - xmin) * 1000

                ' Here h is measured from the low point. The parabola a * d ^ 2 has its vertex at
                ' the low point and covers d up to h. Past h the support curve is written in m -
                ' j, the distance back from the right end, so it reaches hright at j = m. c again
                ' joins the two pieces at h.
                h = m - 4 * l * emin / (ll * 1000) - e * emin / ll
                b = 1 / (2 * emin)
                a = 2 * l / (h * ll * 1000) + e / (2 * h * ll)
                q = a * h ^ 2 + ymin * 1000
                c = (hright - b * (m - h) ^ 2 - q) / (m - h)

                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k + d
                    If d <= h Then
                        pointset1(subpnt + g + 1, 1) = pointset1(subpnt + g, 1) + k / 1000
                        ' ymin was never scaled, so only the parabola term is divided by 1000.
                        pointset1(subpnt + g + 1, 2) = a * d ^ 2 / 1000 + ymin
                    Else
                        pointset1(subpnt + g + 1, 1) = pointset1(subpnt + g, 1) + k / 1000
                        j = d
                        pointset1(subpnt + g + 1, 2) = (hright - b * (m - j) ^ 2 - c * (m - j)) / 1000
                    End If
                Next

            ' Type 2 has the same ends and low point as type 1. Its left half follows the
            ' three-height parabola itself, and only the right half blends into a support curve.
            Case 2
                n = 3 + 2 * (subpnt - 1)
                ReDim pointset1(n, 3)
                pointset1(1, 1) = 0
                pointset1(1, 2) = hleft
                pointset1(n, 1) = ll
                pointset1(n, 2) = hright
                f = (hleft + hright) / 2 - hmid
                e = hright - hleft
                If f = 0 Then Exit Sub
                xmin = ll / 2 - e * ll / (8 * f)
                ymin = hleft + xmin * e / ll - 4 * f * (xmin / ll - xmin ^ 2 / ll ^ 2)

                pointset1(1 + subpnt, 1) = xmin
                pointset1(1 + subpnt, 2) = ymin

                i = ymin * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                l = xmin * (hright - hleft) / ll + hleft - i
                m = xmin * 1000

                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    ' d is kept unscaled here so it can feed the unscaled parabola, while hleft,
                    ' already scaled, is divided back.
                    d = k / 1000 + d
                    pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                    pointset1(g + 1, 2) = hleft / 1000 + d * e / ll - 4 * f * (d / ll - d ^ 2 / ll ^ 2)
                Next

                m = (ll - xmin) * 1000

                h = m - 4 * l * emin / (ll * 1000) - e * emin / ll
                b = 1 / (2 * emin)
                a = 2 * l / (h * ll * 1000) + e / (2 * h * ll)
                q = a * h ^ 2 + ymin * 1000
                c = (hright - b * (m - h) ^ 2 - q) / (m - h)

                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k + d
                    If d <= h Then
                        pointset1(subpnt + g + 1, 1) = pointset1(subpnt + g, 1) + k / 1000
                        pointset1(subpnt + g + 1, 2) = a * d ^ 2 / 1000 + ymin
                    Else
                        pointset1(subpnt + g + 1, 1) = pointset1(subpnt + g, 1) + k / 1000
                        j = d
                        pointset1(subpnt + g + 1, 2) = (hright - b * (m - j) ^ 2 - c * (m - j)) / 1000
                    End If
                Next

            ' Type 3 mirrors type 2: the left half blends into a support curve and the right half
            ' follows the plain parabola.
            Case 3
                n = 3 + 2 * (subpnt - 1)
                ReDim pointset1(n, 3)
                pointset1(1, 1) = 0
                pointset1(1, 2) = hleft
                pointset1(n, 1) = ll
                pointset1(n, 2) = hright
                f = (hleft + hright) / 2 - hmid
                e = hright - hleft
                If f = 0 Then Exit Sub
                xmin = ll / 2 - e * ll / (8 * f)
                ymin = hleft + xmin * e / ll - 4 * f * (xmin / ll - xmin ^ 2 / ll ^ 2)

                pointset1(1 + subpnt, 1) = xmin
                pointset1(1 + subpnt, 2) = ymin

                i = ymin * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                l = xmin * (hright - hleft) / ll + hleft - i
                m = xmin * 1000

                h = -emin * e / ll + 4 * emin * l / (ll * 1000)
                b = 1 / (2 * emin)
                a = (-e * 1000 + 4 * l) / (2 * ll * 1000 * (m - h))
                q = a * (h - m) ^ 2 + ymin * 1000
                c = (hleft - b * h ^ 2 - q) / h
                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k + d
                    If d <= h Then
                        pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                        pointset1(g + 1, 2) = (hleft - b * d ^ 2 - c * d) / 1000
                    Else
                        pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                        j = d
                        pointset1(g + 1, 2) = (a * (j - m) ^ 2 + ymin * 1000) / 1000
                    End If
                Next

                m = (ll - xmin) * 1000
                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k / 1000 + d
                    pointset1(subpnt + g + 1, 1) = pointset1(subpnt + g, 1) + k / 1000
                    ' The parabola is written from the left end, so j turns the distance from the
                    ' low point into x from the left end.
                    j = d + xmin
                    pointset1(subpnt + g + 1, 2) = hleft / 1000 + j * e / ll - 4 * f * (j / ll - j ^ 2 / ll ^ 2)
                Next

            ' Type 4 is a half profile from the left end to the low point: n is subpnt + 1 rows,
            ' with the low point in the last row.
            Case 4
                n = 2 + (subpnt - 1)
                ReDim pointset1(n, 3)
                pointset1(1, 1) = 0
                pointset1(1, 2) = hleft
                ' Setting hright to hleft forces e to 0, so xmin becomes ll / 2 and the profile is
                ' symmetric.
                hright = hleft
                f = (hleft + hright) / 2 - hmid
                e = hright - hleft
                ' With no sag the vertex is undefined: only the ends are set before leaving, the
                ' low point at ll / 2 as the curved branch gives it for e = 0.
                If f = 0 Then
                    pointset1(n, 1) = ll / 2
                    pointset1(n, 2) = hmid
                    Exit Sub
                End If

                ' e is exactly 0 after hright is set to hleft, so the branch is decided by ll / 2
                ' against LIMIT03. In the flat branch ymin is not assigned, so the caller keeps
                ' its own value.
                If Math.Abs(e) <= 0.0000000001 And ll / 2 <= LIMIT03 Then    'changed for Hmax=0

                    xmin = ll / 2 - e * ll / (8 * f)
                    d = 0
                    m = xmin * 1000
                    k = m / (subpnt + 1)
                    For g = 1 To subpnt - 1
                        d = k + d
                        ' Flat samples take x straight from d, with every height at hright and
                        ' column 3 set to 1.0E+30.
                        pointset1(g + 1, 1) = d / 1000
                        pointset1(g + 1, 2) = hright
                        pointset1(g + 1, 3) = 1.0E+30
                    Next
                    pointset1(1, 3) = 1.0E+30
                    ' The last point is the low point, at the flat profile's height.
                    pointset1(n, 1) = xmin
                    pointset1(n, 2) = hright
                    pointset1(n, 3) = 1.0E+30

                Else
                    ' This is the left half of type 1, with a support curve at the end and then
                    ' the parabola, except that the low point goes in row n.
                    xmin = ll / 2 - e * ll / (8 * f)
                    ymin = hleft + xmin * e / ll - 4 * f * (xmin / ll - xmin ^ 2 / ll ^ 2)
                    pointset1(n, 1) = xmin
                    pointset1(n, 2) = ymin

                    i = ymin * 1000
                    hleft = hleft * 1000
                    hright = hright * 1000
                    l = xmin * (hright - hleft) / ll + hleft - i
                    m = xmin * 1000

                    h = -emin * e / ll + 4 * emin * l / (ll * 1000)
                    b = 1 / (2 * emin)
                    a = (-e * 1000 + 4 * l) / (2 * ll * 1000 * (m - h))
                    q = a * (h - m) ^ 2 + ymin * 1000
                    c = (hleft - b * h ^ 2 - q) / h

                    k = m / (subpnt + 1)
                    d = 0
                    For g = 1 To subpnt - 1
                        d = k + d
                        If d <= h Then
                            pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                            pointset1(g + 1, 2) = (hleft - b * d ^ 2 - c * d) / 1000
                        Else
                            pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                            j = d
                            pointset1(g + 1, 2) = (a * (j - m) ^ 2 + ymin * 1000) / 1000
                        End If
                    Next
                End If

            ' Type 5 is a half profile from the low point, with row 1 at x 0, to the right end in
            ' row n.
            Case 5
                n = 2 + (subpnt - 1)
                ReDim pointset1(n, 3)

                ' Copying hright into hleft makes e 0, so the computed low point lies at ll / 2.
                hleft = hright
                f = (hleft + hright) / 2 - hmid    'rev211020: changed from " f=(hleft+hright)/2 " for the elevated drape 
                e = hright - hleft

                ' Here the flat test comes before the sag test, unlike type 4, so a flat profile
                ' that passes the test is drawn even when f is 0.
                If Math.Abs(e) <= 0.0000000001 And ll / 2 <= LIMIT03 Then    'changed for Hmax=0
                    d = 0
                    ' This branch does not compute xmin, so it uses the value the caller passed
                    ' in; xmin 4 with ll 8 gives m 4000 and a last row at x 4.
                    m = (ll - xmin) * 1000
                    k = m / (subpnt + 1)
                    For g = 1 To subpnt - 1
                        d = k + d
                        pointset1(g + 1, 1) = d / 1000
                        pointset1(g + 1, 2) = hleft
                        pointset1(g + 1, 3) = 1.0E+30
                    Next
                    ' The ends lie on the flat profile too: x 0 and the end of the m steps.
                    pointset1(1, 2) = hleft
                    pointset1(1, 3) = 1.0E+30
                    pointset1(n, 1) = ll - xmin
                    pointset1(n, 2) = hleft
                    pointset1(n, 3) = 1.0E+30

                ElseIf f = 0 Then
                    ' With no sag only the ends are set: the low point at x 0 and the support at
                    ' ll / 2, as the curved branch sets them.
                    pointset1(1, 2) = hmid
                    pointset1(n, 1) = ll / 2
                    pointset1(n, 2) = hright
                    Exit Sub

                Else
                    ' With e at 0, ymin works out to hleft - f, which equals hmid; that is why row
                    ' 1 takes hmid directly.
                    xmin = ll / 2 - e * ll / (8 * f)
                    ymin = hleft + xmin * e / ll - 4 * f * (xmin / ll - xmin ^ 2 / ll ^ 2)

                    pointset1(1, 1) = 0
                    pointset1(1, 2) = hmid

                    ' Row n's x is ll / 2, the distance from the low point to the right end.
                    pointset1(n, 1) = xmin
                    pointset1(n, 2) = hright

                    i = ymin * 1000
                    hleft = hleft * 1000
                    hright = hright * 1000
                    l = xmin * (hright - hleft) / ll + hleft - i
                    m = xmin * 1000

                    ' m equals ll - xmin here, so these are the right-half curves of type 1: the
                    ' parabola from the low point, then the support curve reaching hright.
                    h = m - 4 * l * emin / (ll * 1000) - e * emin / ll
                    b = 1 / (2 * emin)
                    a = 2 * l / (h * ll * 1000) + e / (2 * h * ll)
                    q = a * h ^ 2 + ymin * 1000
                    c = (hright - b * (m - h) ^ 2 - q) / (m - h)

                    k = m / (subpnt + 1)
                    d = 0
                    For g = 1 To subpnt - 1
                        d = k + d
                        If d <= h Then
                            pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                            pointset1(g + 1, 2) = a * d ^ 2 / 1000 + ymin
                        Else
                            pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                            j = d
                            pointset1(g + 1, 2) = (hright - b * (m - j) ^ 2 - c * (m - j)) / 1000
                        End If
                    Next
                End If


            ' Type 6 follows the plain three-height parabola on both halves, so emin and the
            ' support-curve coefficients are not used.
            Case 6
                n = 3 + 2 * (subpnt - 1)
                ReDim pointset1(n, 3)
                pointset1(1, 1) = 0
                pointset1(1, 2) = hleft
                pointset1(n, 1) = ll
                pointset1(n, 2) = hright
                f = (hleft + hright) / 2 - hmid
                e = hright - hleft
                If f = 0 Then Exit Sub
                xmin = ll / 2 - e * ll / (8 * f)
                ymin = hleft + xmin * e / ll - 4 * f * (xmin / ll - xmin ^ 2 / ll ^ 2)

                pointset1(1 + subpnt, 1) = xmin
                pointset1(1 + subpnt, 2) = ymin

                i = ymin * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                l = xmin * (hright - hleft) / ll + hleft - i
                m = xmin * 1000

                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k / 1000 + d
                    pointset1(g + 1, 1) = pointset1(g, 1) + k / 1000
                    pointset1(g + 1, 2) = hleft / 1000 + d * e / ll - 4 * f * (d / ll - d ^ 2 / ll ^ 2)
                Next

                m = (ll - xmin) * 1000

                k = m / (subpnt + 1)
                d = 0
                For g = 1 To subpnt - 1
                    d = k / 1000 + d
                    pointset1(subpnt + g + 1, 1) = pointset1(subpnt + g, 1) + k / 1000
                    j = d + xmin
                    pointset1(subpnt + g + 1, 2) = hleft / 1000 + j * e / ll - 4 * f * (j / ll - j ^ 2 / ll ^ 2)
                Next

        End Select

    End Sub


    ''' <summary>
    ''' Stores in each slab group's temValue the 1-based position of its thickness in tdif_UDL,
    ''' appending values not yet listed, so duplicates share one entry. tdif_UDL starts empty on
    ''' each call, so the legend lists only the loaded model's thicknesses. Groups with thickness
    ''' 0 or less get 0.
    ''' </summary>
    Sub GetModelSlabMeshGroupThicknesses()
        Dim thickness As Single = 0
        Dim found As Integer = 0
        tdif_UDL = New List(Of Single)
        For inx As Integer = 1 To NSlabMeshGroup
            found = 0
            thickness = SlabMeshGroups(inx).thickness
            Dim structureType As Integer = 1
            Dim ribbed As Boolean = False
            isRibbedSlab(inx, structureType, ribbed)

            ' isRibbedSlab reports through ribbed. A ribbed group gets the marker 1111 in place of
            ' its thickness, and ColoringDGW shows that marker as "Ribbed".
            If ribbed Then thickness = 1111    ' To identify the ribbed beam

            If thickness > 0 Or thickness = 1111 Then
                ' This is a linear search with exact Single equality. n is 1-based, so the list
                ' index is n - 1. Thicknesses 0.2, 0.25 and 0.2 give tdif_UDL {0.2, 0.25} and
                ' temValues 1, 2, 1.
                For n As Integer = 1 To tdif_UDL.Count
                    If tdif_UDL(n - 1) = thickness Then
                        SlabMeshGroups(inx).temValue = n
                        found = 1
                        Exit For
                    End If
                Next
                If found = 0 Then
                    tdif_UDL.Add(thickness)
                    SlabMeshGroups(inx).temValue = tdif_UDL.Count
                End If
            Else
                SlabMeshGroups(inx).temValue = 0
            End If

        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the legend grid with a header for legendType and an empty swatch column.
    ''' legendType must hit one of the listed cases (0 to 15, 18 to 20), because the code after the
    ''' Select reads Columns(1).
    ''' </summary>
    Sub DataGridViewSetup_ColoringTitle(ByVal legendType As Integer)

        With Form_EyeShot3D.DataGridView1
            .Rows.Clear()
            .Columns.Clear()

            .Visible = True

            .Refresh()
            .ScrollBars = ScrollBars.None
            .RowHeadersVisible = False

            ' The AS3600 headers differ from the other codes' only for legend types 0, 1 and 15.
            Select Case DCODE
                Case DesignCode.AS3600
                    Select Case legendType
                        Case 0
                            .Columns.Add("Col01", "Slab t (m)")
                        Case 1
                            .Columns.Add("Col01", "Pressure kPa")
                        Case 2
                            .Columns.Add("Col01", "Slab Type")
                        Case 3
                            .Columns.Add("Col01", "Slab Stiffness")
                        Case 4
                            .Columns.Add("Col01", "Soil Contact")
                        Case 5
                            .Columns.Add("Col01", "Slab Zone t (m)")
                        Case 6
                            .Columns.Add("Col01", "Column Type")
                        Case 7
                            .Columns.Add("Col01", "Wall Fixity Type")
                        Case 8
                            .Columns.Add("Col01", "Slab Zone Type")
                        Case 9
                            .Columns.Add("Col01", "Slab Zone Stiffness Factor")
                        Case 10
                            .Columns.Add("Col01", "Slab Zone SoilContact")
                        Case 11
                            .Columns.Add("Col01", "Column Fixity Type")
                        Case 12
                            .Columns.Add("Col01", "Wall Thickness")
                        Case 13
                            .Columns.Add("Col01", "Beam Dimensions")
                        Case 14
                            .Columns.Add("Col01", "Wall Type")
                        Case 15
                            .Columns.Add("Col01", "Wall Nominal Capacity")
                        Case 18
                            .Columns.Add("col01", "Steps: Top")
                        Case 19
                            .Columns.Add("col01", "Steps: Bottom")
                        Case 20
                            .Columns.Add("col01", "Steps: Top and Btm")
                    End Select
                    ' The empty-titled second column holds the colour swatches that ColoringDGW
                    ' paints.
                    .Columns.Add("Col02", "")

                Case Else
                    Select Case legendType
                        Case 0
                            .Columns.Add("Col01", "Slab t")
                        Case 1
                            .Columns.Add("Col01", "Pressure")
                        Case 2
                            .Columns.Add("Col01", "Slab Type")
                        Case 3
                            .Columns.Add("Col01", "Slab Stiffness")
                        Case 4
                            .Columns.Add("Col01", "Soil Contact")
                        Case 5
                            .Columns.Add("Col01", "Slab Zone t (m)")
                        Case 6
                            .Columns.Add("Col01", "Column Type")
                        Case 7
                            .Columns.Add("Col01", "Wall Fixity Type")
                        Case 8
                            .Columns.Add("Col01", "Slab Zone Type")
                        Case 9
                            .Columns.Add("Col01", "Slab Zone Stiffness Factor")
                        Case 10
                            .Columns.Add("Col01", "Slab Zone SoilContact")
                        Case 11
                            .Columns.Add("Col01", "Column Fixity Type")
                        Case 12
                            .Columns.Add("Col01", "Wall Thickness")
                        Case 13
                            .Columns.Add("Col01", "Beam Dimensions")
                        Case 14
                            .Columns.Add("Col01", "Wall Type")
                        Case 15
                            .Columns.Add("Col01", "Wall Capacity Ratio")
                        Case 18
                            .Columns.Add("col01", "Steps: Top")
                        Case 19
                            .Columns.Add("col01", "Steps: Bottom")
                        Case 20
                            .Columns.Add("col01", "Steps: Top and Btm")
                    End Select
                    .Columns.Add("Col02", "")
            End Select

            .Columns(0).ReadOnly = True
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' The cell font is a 12-pixel regular copy made in the grid's own font family. The
            ' bold prototype is disposed once the copy exists.
            Dim boldFont As New System.Drawing.Font(Form_EyeShot3D.DataGridView1.DefaultCellStyle.Font.FontFamily, 12, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
            .Columns(0).DefaultCellStyle.Font = New System.Drawing.Font(boldFont, FontStyle.Regular)
            boldFont.Dispose()

            .Columns(0).DefaultCellStyle.BackColor = System.Drawing.Color.Cornsilk
            ' With programmatic sorting, ColoringDGW's Sort call works, while clicking the header
            ' does not re-sort the rows.
            .Columns(0).SortMode = DataGridViewColumnSortMode.Programmatic
            .Columns(0).Width = 100
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).Width = 30

            Dim gridSize As New Size
            ' Scroll bars and row headers are off, so the grid is exactly the two columns wide
            ' (100 + 30 = 130). ColoringDGW sets the height.
            gridSize.Width = .Columns(0).Width + .Columns(1).Width
            .Size = gridSize

            ' A close button left from an earlier setup (closed by unticking, not by the button)
            ' goes, so only one sits on the grid.
            For Each oldButton As Button In .Controls.OfType(Of Button)().ToArray()
                oldButton.Dispose()
            Next
            Dim closeButton = New System.Windows.Forms.Button()
            ' The button sits at x 100 over the swatch column's header, matching its 30 width.
            closeButton.Location = New System.Drawing.Point(.Columns(0).Width, 0)
            closeButton.Text = "X"
            closeButton.Width = 30
            Form_EyeShot3D.DataGridView1.Controls.Add(closeButton)

            ' Add an event handler to the button.
            AddHandler closeButton.Click, AddressOf close_DGV2

        End With
    End Sub
    ''' <summary>
    ''' Hides the legend grid. It serves as the close button's Click handler and is also called with
    ''' senders that are not buttons.
    ''' </summary>
    Sub close_DGV2(sender As Object, e As EventArgs)
        Form_EyeShot3D.DataGridView1.Visible = False
        If TypeOf sender Is Button Then  ' prevent error due to this is also called from design code
            ' Disposing the button takes it off the grid; the next setup adds a fresh one.
            sender.dispose()
        End If
    End Sub
    ''' <summary>
    ''' Appends one row per tdif_UDL entry to the grid built by DataGridViewSetup_ColoringTitle,
    ''' which must run first because each row has two cells and the sort reads Columns(0). The setup
    ''' clears old rows, and this method does not. tableType picks the number format; any value
    ''' other than 0, 1 or 2 leaves the text cell without a value.
    ''' </summary>
    Public Sub ColoringDGW(Optional ByVal tableType As Integer = 0)
        '0 for slab ----------------------------------

        With Form_EyeShot3D.DataGridView1

            ' int_C is 1, so the multiplications leave palette codes unchanged.
            Dim int_C As Integer = 1    'cantilever
            Dim row1 As DataGridViewRow
            Dim rgb_C As System.Drawing.Color

            Dim i As Integer
            Dim ib As Integer
            Dim ic As Integer
            For i = 1 To tdif_UDL.Count

                row1 = New DataGridViewRow()    'add new row

                row1.Cells.Add(New DataGridViewTextBoxCell())
                If tableType = 0 Then
                    ' Type 0 shows three decimals, so 0.2 becomes "0.200", and the ribbed marker
                    ' is replaced by text.
                    row1.Cells(0).Value = Format(tdif_UDL(i - 1), "0.000")
                    If tdif_UDL(i - 1) = 1111 Then
                        row1.Cells(0).Value = "Ribbed"
                    End If

                ElseIf tableType = 1 Then
                    row1.Cells(0).Value = Format(tdif_UDL(i - 1), "0")

                ElseIf tableType = 2 Then

                    row1.Cells(0).Value = Format(tdif_UDL(i - 1), "0.0")

                End If

                row1.Cells.Add(New DataGridViewTextBoxCell())
                row1.Cells(1).Value = ""
                ib = 0
                ic = 0
                ' ic always ends up equal to i, so row i, matching temValue i, takes palette entry
                ' i.
                If ic = 0 Then ic = i
                If ic <= 20 Then
                    rgb_C = System.Drawing.Color.FromArgb(colorCode((ic) * int_C))
                Else
                    ' Past 20 the palette repeats: ic 21 uses colour 1, ic 40 colour 20 and ic 45
                    ' colour 5.
                    rgb_C = System.Drawing.Color.FromArgb(colorCode(ic - 20 * Int((ic - 1) / 20)) * int_C)
                End If
                ' FromArgb(Integer) puts the low byte in blue. Swapping B and R reads each code
                ' with red in the low byte, and the three-argument overload gives full alpha,
                ' since the codes carry no alpha byte.
                row1.Cells(1).Style.BackColor = System.Drawing.Color.FromArgb(rgb_C.B, rgb_C.G, rgb_C.R)
                .Rows.Add(row1)
            Next

            If tdif_UDL.Count > 0 Then
                ' The height fits every row plus the header, because scroll bars are off. The
                ' guard matters because Rows(0) does not exist on an empty grid.
                .Height = .Rows(0).Height * tdif_UDL.Count + .ColumnHeadersHeight
                ' Cells hold formatted strings, so the order is textual and "Ribbed" follows the
                ' numbers. Swatches move with their rows because colours are set before sorting.
                .Sort(Form_EyeShot3D.DataGridView1.Columns(0), ListSortDirection.Ascending)
            End If

        End With
    End Sub
    Public Sub GetColorList()
        ' Entries 1 to 20 are filled and entry 0 stays 0. ColoringDGW never reads entry 0, because
        ' its index starts at 1 and wraps after 20.
        ReDim colorCode(20)
        colorCode(1) = 16766037
        colorCode(2) = 13553401
        colorCode(3) = 16510417
        colorCode(4) = 8388522
        colorCode(5) = 8642247
        colorCode(6) = 8248306
        colorCode(7) = 14270871
        colorCode(8) = 14408915
        colorCode(9) = 2149509
        colorCode(10) = 8169211
        colorCode(11) = 16700900
        colorCode(12) = 13498232
        colorCode(13) = 16097525
        colorCode(14) = 1814525
        colorCode(15) = 12750695
        colorCode(16) = 1727719
        colorCode(17) = 12569737
        colorCode(18) = 9434623
        colorCode(19) = 14928075
        colorCode(20) = 8553090

    End Sub

End Module
