Option Strict Off
Option Explicit On

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Math
Imports System.Diagnostics.Process

Partial Module Module1


    ''' <summary>
    ''' Fills pointset1 for a drape of type drapetype through the known point (xxn, yyn), between
    ''' end heights hleft and hright, over length ll. Column 1 is x, column 2 is y and column 3 is
    ''' the per-row curve value; row 0 and column 0 are not used. Heights and lengths are multiplied
    ''' by 1000 for the radius work and divided back before storing, so stored x and y stay in the
    ''' caller's units. ierr is 0, 1 (a guarded divisor or bound failed) or 10 (the radius could not
    ''' be relaxed enough, or it went below General.MIN_TENDON_R). hleft and hright are ByVal, so
    ''' scaling them here does not reach the caller.
    ''' </summary>
    Public Sub plotdrape_LowPnt_Known(ByVal drapetype As Single, ByVal hleft As Single, ByVal hright As Single, ByVal ll As Single, ByVal subpnt As Integer, ByRef xxn As Single, ByRef yyn As Single, ByRef pointset1(,) As Single, ByRef ierr As Integer)
        '*************************************************************************************
        '*  SUBROUTINE plotdrape_LowPnt_Known:  PLOTS DOUBLE PARBOLIC TENDON GIVEN LOW POINT    *
        '*      AND MINIMUM RADIUS  0.2*beamdepth                                           *
        '*                                                                                  *
        '*  INPUTS:                                                                         *
        '*      drapetype:      Geometry case designator                                    *
        '*      hleft:          Elevation of end 1 (mm)                                     *
        '*      hright:         Elevation of end 2 (mm)                                     *
        '*      ll:             Length of drape (mm)                                        *
        '*      subpnt:         Extra points between end and lowpoint - actual points       *
        '*                          per drape segment is subpnt+1                           *
        '*          xxn:        Low point X/L                                               *
        '*          yyn:        Low point Y/H                                               *
        '*                                                                                  *
        '*  OUTPUTS:                                                                        *
        '*      pointset1:      Y value of points separated by ll/(2*subpnt+2), Slope       *
        '*      ierr:           Error code                                                  *
        '*                                                                                  *
        '*  Calls:              Nil                                                         *
        '*                                                                                  *
        '*************************************************************************************
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        ierr = 0  ' Initialize error flag to zero
        '
        '            Setting One Minimum =to Global General.MIN_ TENDON_R
        '
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        If General.RUNNING = 0 Then
            ' Both modes show the message and return ierr = 1 before pointset1 is touched.
            If ll <= General.ZERO * 10 Then
                MsgBox("ERROR:  Profile.", MsgBoxStyle.Critical, "Error")
                ierr = 1
                Exit Sub
            End If
        Else
            If ll <= General.ZERO * 10 Then
                MsgBox("ERROR:  Profile.", MsgBoxStyle.Critical, "Error")
                ierr = 1
                Exit Sub

            End If

        End If

        Dim RMIN As Single
        ' RMIN is a working copy. The relaxation steps lower it, and comparing it with
        ' General.MIN_TENDON_R afterwards shows whether it was lowered.
        RMIN = General.MIN_TENDON_R   'Minimum Radius, All Cases


        Dim eccent_b, eccent_t, eccent_m, hdiff, curvature, cffa, cffb, cffc, cffd, dist, span, rdropHeight, rdrop, xx, yy As Single
        Dim pnts, spacing, lim As Single
        Dim cnt As Integer
        Dim points As Integer

        ' drapetype is Single, so only the exact values 2 to 6 pick their own cases. Values such
        ' as 1, 7 or 2.5 run Case Else.
        Select Case drapetype

            ' Left of the known point is a single parabola with its vertex at the known point.
            ' Right of it is a parabola for rdrop, then a curve of radius RMIN into the right end.
            Case 2
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                ' Simple Parabolic to low point, radius limited parabola to end

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                points = 3 + 2 * (subpnt - 1) ' Total number of points

                ' points = 2*subpnt + 1. For example, subpnt 3 gives rows 1 to 7: the left end at
                ' 1, the known point at 1+subpnt = 4 and the right end at 7, with the loops
                ' writing rows 2-3 and 5-6. With subpnt 0, points is 1 and the known point
                ' overwrites the left end.
                ReDim pointset1(0 To points, 0 To 3) '
                ' The end heights are stored before the scaling below, so they stay in the
                ' caller's units.
                pointset1(1, 1) = 0.0 'x-coord., left end
                pointset1(1, 2) = hleft 'y-coord., left end
                pointset1(points, 1) = ll
                pointset1(points, 2) = hright

                hdiff = hright - hleft 'Elevation Difference

                yy = yyn 'Y coordinate of low point
                xx = xxn 'X coordinate of low point
                pointset1(1 + subpnt, 1) = xx
                pointset1(1 + subpnt, 2) = yy
                pointset1(1 + subpnt, 3) = 0.0

                eccent_b = yy * 1000
                ' From here on, hleft, hright, yy*1000, span and dist are on the ×1000 scale.
                ' Every stored y is divided by 1000 again, and the x steps use spacing/1000.
                hleft = hleft * 1000
                If Abs(hright) < 1 * 10 ^ 13 Then
                    hright = hright * 1000
                Else
                    ierr = 1
                    Exit Sub
                End If

                eccent_t = xx * (hright - hleft) / ll + hleft - eccent_b

                cffa = hleft - yy * 1000  ' Denominator of R calculation
                cffb = hright - yy * 1000  ' Denominator of R calculation
                ' A zero cffa is rejected here. cffb is checked only after the right-side radius
                ' work.
                If cffa = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                span = xx * 1000 ' Length of drape from left end to low point
                ' Since cffc*span^2 = cffa, cffc*(x - span)^2 + yy reaches the known point at x =
                ' span and hleft at x = 0.
                cffc = cffa / span ^ 2

                spacing = span / (subpnt + 1) ' Number of points on span between h/2 and lowpoint
                ' 2*cffc*1000 does not depend on x, so every row of this parabola gets the same
                ' column 3 value.
                pointset1(1, 3) = 2 * cffc * 1000
                lim = 0.0
                For cnt = 1 To subpnt - 1
                    lim = spacing + lim
                    pointset1(1 + cnt, 1) = pointset1(cnt, 1) + spacing / 1000
                    pointset1(1 + cnt, 2) = cffc * (lim - span) ^ 2 / 1000.0 + yy  ' List the parabolic points
                    pointset1(1 + cnt, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                Next cnt

                ' dist is the right segment length, from the known point to the right end. These
                ' are Single values, so a zero dist gives non-finite results below rather than an
                ' exception.
                dist = (ll - xx) * 1000 ' Length of drape from low point to end

                ' rdrop is the distance from the known point at which the parabola hands over to
                ' the curve of radius RMIN. dist*rdrop equals dist^2 - 2*RMIN*cffb, which is the
                ' denominator of cffc below. Example: dist 5000, cffb 2000 and RMIN 6000 give
                ' rdrop = 5000 - 24,000,000/5000 = 200.
                rdrop = dist - (2 * RMIN * cffb) / (dist)

                ' While rdrop is no more than 20% of dist, RMIN is lowered by 1000, 1000, 500 five
                ' times, 250, 125 and 62.5, which is 4937.5 at most. A lower RMIN raises rdrop
                ' only when cffb is positive. In the example above, RMIN 5000 gives rdrop exactly
                ' 1000, which still fails; RMIN 4000 gives 1800, which passes.
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 1000
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 1000 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 250 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 125
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 62.5 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                ' This is the hard stop after the last step. pointset1 keeps only the ends and the
                ' known point, and the other rows stay zero from the ReDim. The message appears
                ' only when RUNNING = 0.
                If (rdrop <= 0.2 * dist) Then
                    If General.RUNNING = 0 Then
                        ' RMIN is shown divided by 1000 and rounded to one decimal. For example,
                        ' 5062.5 shows as 5.1.
                        MsgBox("Radius error R:  " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    End If
                    ierr = 10
                    Exit Sub
                End If

                ' Unlike the hard stop above, this path sets ierr to 10 and still fills the
                ' points. With RUNNING <> 0, a lowered RMIN leaves ierr unchanged.
                If ((RMIN < General.MIN_TENDON_R) And General.RUNNING = 0) Then
                    MsgBox("WARNING:  Radius: " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    ierr = 10
                End If

                '   Set up constants for parabolic area portions of pointset array
                cffc = cffb / (dist ^ 2 - 2 * RMIN * cffb)
                ' The denominator of cffc just above equals dist*rdrop. After the relaxation rdrop
                ' is over 0.2*dist, so that denominator is positive for positive dist.
                ' curvature*x^2 is a parabola whose radius at its vertex is RMIN.
                curvature = 1 / (2 * RMIN)

                ' rdropHeight is the parabola's value at lim = rdrop, on the ×1000 scale.
                rdropHeight = cffc * rdrop ^ 2 + yy * 1000
                ' (dist - rdrop) divides cffd next. A zero value here, or a zero cffb, returns
                ' ierr 1.
                If Val(cffb) = 0 Or Val(dist - rdrop) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                ' Establish slope of line connecting R=Radius points
                cffd = (hright - curvature * (dist - rdrop) ^ 2 - rdropHeight) / (dist - rdrop)

                ' cffd is chosen so that the end curve hright - curvature*(dist-x)^2 -
                ' cffd*(dist-x) equals rdropHeight at x = rdrop and hright at x = dist. This makes the
                ' two pieces meet.
                pnts = dist / (subpnt + 1) ' Number of points on span between h/2 and end

                pointset1(points, 3) = 0.0
                lim = 0.0

                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    ' lim is the distance from the known point. Up to rdrop the row lies on
                    ' cffc*lim^2 + yy; beyond it, the row lies on the radius-RMIN end curve.
                    If lim <= rdrop Then
                        pointset1(subpnt + cnt + 1, 1) = pointset1(subpnt + cnt, 1) + pnts / 1000 ' List the parabolic points
                        pointset1(subpnt + cnt + 1, 2) = (cffc * lim ^ 2 / 1000.0) + yy
                        pointset1(subpnt + cnt + 1, 3) = 2 * cffc * 1000 'slope
                    Else
                        pointset1(subpnt + cnt + 1, 1) = pointset1(subpnt + cnt, 1) + pnts / 1000 ' List the parabolic points
                        pointset1(subpnt + cnt + 1, 2) = (hright - curvature * (dist - lim) ^ 2 - cffd * (dist - lim)) / 1000.0
                        ' The value is -1000/RMIN for every row on the end curve.
                        pointset1(subpnt + cnt + 1, 3) = -2 * curvature * 1000 ' List the parabolic slopes
                    End If
                Next cnt

                Exit Sub

            ' This mirrors Case 2. The left segment gets the radius-limited pair: an end curve of
            ' radius RMIN from x = 0 to rdrop, then a parabola to the known point. The right
            ' segment is one plain parabola.
            Case 3

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                '   Parabolic, known lowpoint, general relationship x = f(y)

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                points = 3 + 2 * (subpnt - 1) ' Total number of points

                ReDim pointset1(0 To points, 0 To 3) '
                pointset1(1, 1) = 0.0 'x-coord., left end
                pointset1(1, 2) = hleft 'y-coord., left end
                pointset1(points, 1) = ll
                pointset1(points, 2) = hright


                hdiff = hright - hleft 'Elevation Difference

                yy = yyn  'Y coordinate of low point
                xx = xxn   'X coordinate of low point
                pointset1(1 + subpnt, 1) = xx
                pointset1(1 + subpnt, 2) = yy
                pointset1(1 + subpnt, 3) = 0.0


                eccent_b = yy * 1000
                hleft = hleft * 1000
                hright = hright * 1000

                eccent_t = xx * (hright - hleft) / ll + hleft - eccent_b

                ' RADIUS CALCULATION BEGINS HERE
                cffa = (hleft - yy * 1000)  ' Denominator of R calculation
                cffb = (hright - yy * 1000)  ' Denominator of R calculation

                If cffa = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                dist = xx * 1000 ' Point closest to low point where least radius occurs

                '
                '       SETTING RADIUS IN SECTION 1
                '
                rdrop = (2 * RMIN * cffa) / dist

                ' Here rdrop is measured from the left end and marks where the radius curve ends.
                ' The parabola keeps at least 20% of dist only while rdrop <= 0.8*dist. Example:
                ' dist 5000, cffa 2000 and RMIN 6000 give rdrop 4800, which is over 4000. One step
                ' to RMIN 5000 gives exactly 4000, which passes. A lower RMIN lowers rdrop only
                ' when cffa is positive.
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 1000
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 1000 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 250
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 125 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 62.5 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    If General.RUNNING = 0 Then
                        MsgBox("Radius error R:  " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    End If
                    ierr = 10
                    Exit Sub
                End If

                If ((RMIN < General.MIN_TENDON_R) And General.RUNNING = 0) Then
                    MsgBox("WARNING:  Radius: " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    ierr = 10
                End If

                If Val(rdrop) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                curvature = 1 / (2 * RMIN)

                ' This denominator equals dist*(dist - rdrop). After the relaxation, dist - rdrop
                ' is at least 0.2*dist, so it stays positive for positive dist.
                cffc = cffa / (dist ^ 2 - 2 * RMIN * cffa)
                ' Set up constants for parabolic area portions of pointset array

                '==========================================================================================
                '   ESTABLISH LOW POINT DEFLECTION POINTSET ((1, 2))
                '==========================================================================================
                rdropHeight = cffc * (rdrop - dist) ^ 2 + yy * 1000
                ' cffd makes hleft - curvature*x^2 - cffd*x equal rdropHeight, the parabola's height at
                ' rdrop, when x = rdrop. The end curve then joins the parabola and starts at hleft
                ' at x = 0.
                cffd = (hleft - curvature * rdrop ^ 2 - rdropHeight) / rdrop

                pnts = dist / (subpnt + 1) ' Number of points on span between h/2 and lowpoint
                pointset1(1, 3) = 0.0
                lim = 0.0

                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    ' Here lim is measured from the left end. The radius curve covers the rows up
                    ' to rdrop, and the parabola covers the rest.
                    If lim <= rdrop Then
                        pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000
                        pointset1(1 + cnt, 2) = (hleft - curvature * lim ^ 2 - cffd * lim) / 1000.0  ' List the parabolic points
                        pointset1(1 + cnt, 3) = -2 * curvature * 1000  ' List the parabolic slopes
                    Else
                        pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000  ' List the parabolic points
                        pointset1(1 + cnt, 2) = (cffc * (lim - dist) ^ 2 + yy * 1000) / 1000.0
                        pointset1(1 + cnt, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                    End If
                Next cnt

                ' The right segment restarts lim from the known point. The x steps continue from
                ' row 1+subpnt at xx.
                span = (ll - xx) * 1000 ' Length of drape from low point to end
                If span = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                ' Since cffc*span^2 = cffb, cffc*lim^2 + yy reaches hright at lim = span.
                cffc = cffb / span ^ 2

                pnts = span / (subpnt + 1) ' Number of points on span between h/2 and end

                pointset1(points, 3) = 2 * cffc * 1000
                lim = 0.0

                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    pointset1(subpnt + cnt + 1, 1) = pointset1(subpnt + cnt, 1) + pnts / 1000
                    pointset1(subpnt + cnt + 1, 2) = (cffc * lim ^ 2 + yy * 1000) / 1000.0  ' List the parabolic points
                    pointset1(subpnt + cnt + 1, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                Next cnt

                Exit Sub
            ' This covers the left segment only. The last row, points = subpnt + 1, holds the
            ' known point rather than the right end.
            Case 4

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                ' Polyline, Two points known.  Check to see whether points coincide.
                '   Points may be valid if between the two points there exists a thrawough
                '   location (inflection point with a slope of zero.  RestrictION of 2 deg. of slope

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                '
                ' Determine number of numbered points describing polyline
                points = 2 + (subpnt - 1)

                ReDim pointset1(0 To points, 0 To 3) '
                'Dimension array DRAPE
                pointset1(1, 1) = 0.0
                pointset1(1, 2) = hleft
                hdiff = hright - hleft

                yy = yyn   'Y coordinate of low point
                xx = xxn   'X coordinate of low point

                pointset1(points, 1) = xx
                pointset1(points, 2) = yy
                pointset1(points, 3) = 0.0

                ' Pointset1(i,3) is the tangent SlopeSlopeSlopeSlope.  The SlopeSlopeSlope above is
                '   limited to 2 degrees, but it need not be constant.  It may be incremented
                '   as the polyline progresses with distance.  Here it must be constant so that we can
                '   plot it this way anyway as a TENDON DESIGN option
                '******************************************************************************************
                '  Temporarily,  This option is limited to pointset1(i,3) =0.0.  That is, Horizontal tendons
                '******************************************************************************************


                If Abs(hdiff) <= 10 ^ -10 And ll <= General.LIMIT03 Then

                    ' With level ends and ll no more than General.LIMIT03, the result is a
                    ' straight run at the known point's height with every column 3 value zero and
                    ' no radius check. The level test compares hleft with hright, not with yy.
                    lim = 0
                    dist = xx * 1000

                    pnts = dist / (subpnt + 1) ' Number of points on span between h/2 and lowpoint

                    For cnt = 1 To subpnt - 1
                        lim = pnts + lim
                        pointset1(1 + cnt, 1) = lim / 1000
                        pointset1(1 + cnt, 2) = yy
                        pointset1(1 + cnt, 3) = 0.0
                    Next cnt
                    pointset1(1, 3) = 0.0
                    pointset1(points, 3) = 0.0

                    Exit Sub
                End If

                ' Simple Parabolic, slope of zero, lowpoint of "drape" at 2 inflection

                ' START OF INITIALIZATION ROUTINE FOR PARABOLIC CURVE1

                ' RADIUS CALCULATION BEGINS HERE
                If Abs(hright) > 10.0 ^ 12 Then
                    ierr = 1
                    Exit Sub

                End If

                eccent_b = yy * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                If ll > 0 Then
                    eccent_t = xx * (hright - hleft) / ll + hleft - eccent_b
                Else
                    ierr = 1
                    Exit Sub

                End If

                cffa = hleft - yy * 1000 ' Denominator of R calculation

                cffb = hright - yy * 1000 ' rest of denominator of R calculation
                If Val(cffa) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                dist = xx * 1000  ' Point closest to low point where least radius occurs (mm)

                ' dist divides rdrop and sets the step size, so it must be positive.
                If Val(dist) > 0 Then
                    rdrop = (2 * RMIN * cffa) / dist '
                Else
                    ierr = 1
                    Exit Sub
                End If

                '
                '       SETTING RADIUS IN SECTION 1
                '
                If (rdrop > 0.8 * dist) Then
                    ' This uses the same relaxation steps and 0.8*dist rule as Case 3.
                    RMIN = RMIN - 1000
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 1000 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 250
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 125 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 62.5 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    If General.RUNNING = 0 Then
                        MsgBox("Radius error R:  " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    End If
                    ierr = 10
                    Exit Sub

                End If

                If ((RMIN < General.MIN_TENDON_R) And General.RUNNING = 0) Then
                    MsgBox("WARNING:  Radius: " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    ierr = 10
                End If

                curvature = 1 / (2 * RMIN)

                cffc = cffa / (dist ^ 2 - 2 * RMIN * cffa)
                rdropHeight = cffc * (rdrop - dist) ^ 2 + yy * 1000

                If Val(rdrop) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                ' This is the same construction as the left segment of Case 3.
                cffd = (hleft - curvature * rdrop ^ 2 - rdropHeight) / rdrop

                ' Set up constants for parabolic area portions of pointset array"""
                pnts = dist / (subpnt + 1) ' Number of points on span between h/2 and lowpoint
                pointset1(1, 3) = 0.0
                lim = 0.0
                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    If lim <= rdrop Then
                        pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000
                        pointset1(1 + cnt, 2) = (hleft - curvature * lim ^ 2 - cffd * lim) / 1000.0  ' List the parabolic points
                        pointset1(1 + cnt, 3) = -2 * curvature * 1000  ' List the parabolic slopes
                    Else
                        pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000  ' List the parabolic points
                        pointset1(1 + cnt, 2) = (cffc * (lim - dist) ^ 2 + yy * 1000) / 1000.0
                        pointset1(1 + cnt, 3) = 2 * cffc * 1000
                    End If
                Next cnt
                Exit Sub

            ' This is the right-segment counterpart of Case 4, with points = subpnt + 1. Row 1 is
            ' x 0 at hleft; the other rows step from the known point to the right end, their
            ' heights from the Case 2 right-side construction measured from the known point.
            Case 5
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                '   To end PointLine, Two points known:    First point is the 1st of 2 points

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                points = 2 + (subpnt - 1)
                ReDim pointset1(0 To points, 0 To 3) '
                'Dimension array pointset1

                hdiff = hright - hleft 'Elevation Difference

                yy = yyn   'Y coordinate of low point
                xx = xxn   'X coordinate of low point
                pointset1(1, 1) = 0.0
                pointset1(1, 2) = hleft
                pointset1(1, 3) = 0.0
                pointset1(points, 1) = ll
                pointset1(points, 2) = hright
                pointset1(1, 3) = 0.0

                If Abs(hdiff) <= 10 ^ -10 And ll <= General.LIMIT03 Then

                    lim = 0
                    ' This is the same level shortcut as Case 4, but the steps use the right
                    ' segment length, ll - xx.
                    dist = (ll - xx) * 1000

                    pnts = dist / (subpnt + 1) ' Number of points on span between lowpoint and end

                    For cnt = 1 To subpnt - 1
                        lim = pnts + lim
                        pointset1(1 + cnt, 1) = xx + lim / 1000
                        pointset1(1 + cnt, 2) = yy
                        pointset1(1 + cnt, 3) = 0.0
                    Next cnt
                    pointset1(1, 3) = 0.0
                    pointset1(points, 3) = 0.0

                    Exit Sub
                End If

                ' START OF INITIALIZATION ROUTINE FOR PARABOLIC CURVE1
                eccent_b = yy * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                eccent_t = xx * (hright - hleft) / ll + hleft - eccent_b

                ' RADIUS CALCULATION BEGINS HERE
                cffa = hleft - yy * 1000  ' Denominator of R calculation
                cffb = hright - yy * 1000  ' Denominator of R calculation
                dist = (ll - xx) * 1000


                '
                '       SETTING RADIUS IN SECTION 1
                '
                rdrop = dist - (2 * RMIN * cffb) / (dist)

                ' This uses the same relaxation steps and 0.2*dist rule as the right segment of
                ' Case 2.
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 1000
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 1000 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 250 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 125 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 62.5 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    If General.RUNNING = 0 Then
                        MsgBox("Radius error R:  " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    End If
                    ierr = 10
                    Exit Sub
                End If

                If ((RMIN < General.MIN_TENDON_R) And General.RUNNING = 0) Then
                    MsgBox("WARNING:  Radius: " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    ierr = 10
                End If

                '
                ' Set up constants for parabolic area portions of pointset array """"'
                '
                cffc = cffb / (dist ^ 2 - 2 * RMIN * cffb)
                curvature = 1 / (2 * RMIN)
                rdropHeight = cffc * rdrop ^ 2 + yy * 1000
                ' Establish slope of line connecting R=Radius points
                If Val(dist - rdrop) <> 0 Then
                    cffd = (hright - curvature * (dist - rdrop) ^ 2 - rdropHeight) / (dist - rdrop)
                Else
                    ' When dist equals rdrop, cffd falls back to 0 here, whereas Case 2 and Case
                    ' Else return ierr 1.
                    cffd = 0
                End If

                ' Set up constants for parabolic area portions of pointset array"""
                pnts = dist / (subpnt + 1) ' Number of points on span between lowpoint and end
                pointset1(points, 3) = 0.0
                lim = 0.0
                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    If lim <= rdrop Then
                        pointset1(1 + cnt, 1) = xx + lim / 1000  ' List the parabolic points
                        pointset1(1 + cnt, 2) = (cffc * lim ^ 2 / 1000.0) + yy
                        pointset1(1 + cnt, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                    Else
                        pointset1(1 + cnt, 1) = xx + lim / 1000  ' List the parabolic points
                        pointset1(1 + cnt, 2) = (hright - curvature * (dist - lim) ^ 2 - cffd * (dist - lim)) / 1000.0
                        pointset1(1 + cnt, 3) = -2 * curvature * 1000  ' List the parabolic slopes
                    End If
                Next cnt
                Exit Sub


            ' Two plain parabolas meet at the known point, with no radius relaxation and no ierr
            ' 10. Each side's cffc*span^2 equals that side's end height above the known point:
            ' cffa on the left and cffb on the right.
            Case 6
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                ' Simple Parabolic on both sides of the known point

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                points = 3 + 2 * (subpnt - 1) ' Total number of points

                ReDim pointset1(0 To points, 0 To 3) '
                'Dimension array DRAPE
                pointset1(1, 1) = 0.0 'x-coord., left end
                pointset1(1, 2) = hleft 'y-coord., left end
                pointset1(points, 1) = ll '
                pointset1(points, 2) = hright

                hdiff = hright - hleft 'Elevation Difference

                yy = yyn 'Y coordinate of high point
                xx = xxn 'X coordinate of high point
                pointset1(1 + subpnt, 1) = xx
                pointset1(1 + subpnt, 2) = yy
                pointset1(1 + subpnt, 3) = 0.0

                eccent_b = yy * 1000
                hleft = hleft * 1000
                If Abs(hright) < 1 * 10 ^ 12 Then
                    hright = hright * 1000
                Else
                    ierr = 1
                    Exit Sub
                End If

                eccent_t = xx * (hright - hleft) / ll + hleft - eccent_b

                cffa = hleft - yy * 1000
                cffb = hright - yy * 1000

                span = xx * 1000 ' Length of drape from left end to known point
                cffc = cffa / span ^ 2

                pnts = span / (subpnt + 1) ' Number of points on span between h/2 and lowpoint

                ' The left end gets -2*cffc*1000, the negative of the value the loop gives the
                ' rows after it.
                pointset1(1, 3) = -2 * cffc * 1000
                lim = 0.0
                For cnt = 1 To subpnt - 1
                    lim = pnts + lim
                    pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000
                    pointset1(1 + cnt, 2) = cffc * (lim - span) ^ 2 / 1000.0 + yy  ' List the parabolic points
                    pointset1(1 + cnt, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                Next cnt

                span = (ll - xx) * 1000 ' Length of drape from known point to end

                If span > 0 Then
                    ' Set up constants for parabolic area portions of pointset array """
                    cffc = cffb / span ^ 2
                Else
                    ' When span is not positive, cffc is forced to 1000. With span 0, pnts is 0
                    ' and every right-side row repeats x = xx at height yy.
                    cffc = 1000
                End If

                pnts = span / (subpnt + 1) ' Number of points on span between h/2 and end

                pointset1(points, 3) = 2 * cffc * 1000
                lim = 0.0
                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    pointset1(subpnt + cnt + 1, 1) = pointset1(subpnt + cnt, 1) + pnts / 1000
                    pointset1(subpnt + cnt + 1, 2) = (cffc * lim ^ 2 + yy * 1000) / 1000.0  ' List the parabolic points
                    pointset1(subpnt + cnt + 1, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                Next cnt

            ' Both segments are radius-limited here: the left as in Case 3 and the right as in
            ' Case 2, each with its own relaxation. RMIN is not reset between them, so the right
            ' side starts from the value the left side lowered it to.
            Case Else
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

                ' Simple Parabolic, known lowpoint, general relationship x = f(y)

                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                points = 3 + 2 * (subpnt - 1) ' Total number of points

                ReDim pointset1(0 To points, 0 To 3) '
                pointset1(1, 1) = 0.0 'x-coord., left end
                pointset1(1, 2) = hleft 'y-coord., left end
                pointset1(points, 1) = ll
                pointset1(points, 2) = hright

                hdiff = hright - hleft 'Elevation Difference

                yy = yyn 'Y coordinate of low point
                xx = xxn  'X coordinate of low point
                pointset1(1 + subpnt, 1) = xx
                pointset1(1 + subpnt, 2) = yy
                pointset1(1 + subpnt, 3) = 0.0

                eccent_m = (ll ^ 2 * hleft - ll ^ 2 * yy + xx * ll * hdiff) / (4 * ll * xx - 4 * xx ^ 2)

                eccent_b = yy * 1000
                hleft = hleft * 1000
                hright = hright * 1000
                eccent_t = xx * (hright - hleft) / ll + hleft - eccent_b

                eccent_m = eccent_m * 1000

                ' RADIUS CALCULATION BEGINS HERE

                cffa = hleft - yy * 1000  ' Denominator of R calculation

                If Val(cffa) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                cffb = hright - yy * 1000  ' Denominator of R calculation

                dist = xx * 1000  ' Point closest to low point where least radius occurs

                '
                '       SETTING RADIUS IN SECTION 1
                '
                rdrop = (2 * RMIN * cffa) / dist

                ' This uses the same left-side relaxation as Case 3.
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 1000
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 1000 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If

                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 250
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 125 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    RMIN = RMIN - 62.5 '
                    rdrop = (2 * RMIN * cffa) / dist '

                End If
                If (rdrop > 0.8 * dist) Then
                    If General.RUNNING = 0 Then
                        MsgBox("Radius error R:  " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    End If
                    ierr = 10
                    Exit Sub
                End If

                ' A left-side warning leaves ierr at 10 while the right side is still computed.
                If ((RMIN < General.MIN_TENDON_R) And General.RUNNING = 0) Then
                    MsgBox("WARNING:  Radius: " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    ierr = 10
                End If

                curvature = 1 / (2 * RMIN)

                cffc = cffa / (dist ^ 2 - 2 * RMIN * cffa)
                ' Set up constants for parabolic area portions of pointset array


                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                '    ESTABLISH LOW POINT DEFLECTION POINTSET ((1, 2))
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                rdropHeight = cffc * (rdrop - dist) ^ 2 + yy * 1000
                cffd = (hleft - curvature * rdrop ^ 2 - rdropHeight) / rdrop


                pointset1(1, 3) = 0.0
                pnts = dist / (subpnt + 1) ' Number of points on span between h/2 and lowpoint
                lim = 0.0
                For cnt = 1 To subpnt - 1
                    lim = pnts + lim
                    If lim <= rdrop Then
                        pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000
                        pointset1(1 + cnt, 2) = (hleft - curvature * lim ^ 2 - cffd * lim) / 1000.0  ' List the parabolic points
                        pointset1(1 + cnt, 3) = -2 * curvature * 1000  ' List the parabolic slopes
                    Else
                        pointset1(1 + cnt, 1) = pointset1(cnt, 1) + pnts / 1000  ' List the parabolic points
                        pointset1(1 + cnt, 2) = (cffc * (lim - dist) ^ 2 + yy * 1000) / 1000.0
                        pointset1(1 + cnt, 3) = 2 * cffc * 1000  ' List the parabolic slopes
                    End If
                Next cnt

                ' dist and rdrop are reused for the right segment, since the left loop is finished
                ' with them.
                dist = (ll - xx) * 1000 ' Length of drape from low point to end

                rdrop = dist - (2 * RMIN * cffb) / (dist)


                ' The right side keeps lowering RMIN from its current value. Across both sides the
                ' total drop can reach 9875.
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 1000
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 1000 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If

                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 500 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 250 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 125
                    rdrop = dist - (2 * RMIN * cffb) / (dist)

                End If
                If (rdrop <= 0.2 * dist) Then
                    RMIN = RMIN - 62.5 '
                    rdrop = dist - (2 * RMIN * cffb) / (dist) '

                End If
                If (rdrop <= 0.2 * dist) Then
                    If General.RUNNING = 0 Then
                        MsgBox("Radius error R:  " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    End If
                    ierr = 10
                    Exit Sub
                End If

                If ((RMIN < General.MIN_TENDON_R) And General.RUNNING = 0) Then
                    MsgBox("WARNING:  Radius: " & Format((RMIN / 1000), "0.0"), MsgBoxStyle.Critical, "Error")
                    ierr = 10
                End If

                '
                ' Set up constants for parabolic area portions of pointset array """"'
                '
                cffc = cffb / (dist ^ 2 - 2 * RMIN * cffb)
                curvature = 1 / (2 * RMIN)

                rdropHeight = cffc * rdrop ^ 2 + yy * 1000

                If Val(cffb) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                If Val(dist - rdrop) = 0 Then
                    ierr = 1
                    Exit Sub
                End If

                ' Establish slope of line connecting R=Radius points
                cffd = (hright - curvature * (dist - rdrop) ^ 2 - rdropHeight) / (dist - rdrop)

                ' Steps are measured from the known point, as in Case 2.
                pnts = dist / (subpnt + 1) ' Number of points on span between h/2 and end

                pointset1(points, 3) = 0.0
                lim = 0.0
                For cnt = 1 To subpnt - 1

                    lim = pnts + lim
                    If lim <= rdrop Then
                        pointset1(subpnt + cnt + 1, 1) = pointset1(subpnt + cnt, 1) + pnts / 1000 ' List the parabolic points
                        pointset1(subpnt + cnt + 1, 2) = (cffc * lim ^ 2 / 1000.0) + yy
                        pointset1(subpnt + cnt + 1, 3) = 2 * cffc * 1000 'slope
                    Else
                        pointset1(subpnt + cnt + 1, 1) = pointset1(subpnt + cnt, 1) + pnts / 1000 ' List the parabolic points
                        pointset1(subpnt + cnt + 1, 2) = (hright - curvature * (dist - lim) ^ 2 - cffd * (dist - lim)) / 1000.0
                        pointset1(subpnt + cnt + 1, 3) = -2 * curvature * 1000 ' List the parabolic slopes
                    End If
                Next cnt
                Exit Sub

        End Select

    End Sub

End Module
