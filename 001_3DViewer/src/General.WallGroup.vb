' Combines a group of walls, given as indices into the shared WALLS array, into one section: it
' computes net length, area, centroid, second moments and resultant bottom forces. getCentroid
' divides first moments by getSectionArea, and both get_Local_IxIy and get_WallGroupReactions
' measure their lever arms from that centroid. getLength, getSectionArea, getCentroid and
' ReduceWallDoorIxIy discount only openings whose bottom lies below 5% of a level height. Second
' moments come from point samples produced by get_Wall_Points, first in global axes and then,
' through RotateIx_Iy, after rotating the walls by the angle from getGroupAngle. Every method
' reads WALLS and LEVELS directly, so those arrays must already hold the group's walls and levels.
Option Strict Off
Option Explicit On
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Runtime.InteropServices
Imports C1.Win.C1InputPanel
Partial Module General

#Region "Objects_b"

    Partial Structure WallGroup_Structure
        ''' <summary>
        ''' Zero-based list of indices into WALLS; every loop walks it with a one-based counter and
        ''' reads WallList(iwall - 1).
        ''' </summary>
        Public WallList As List(Of Integer)
        ''' <summary>
        ''' get_WallGroupReactions overwrites this with each wall's level in turn, so afterwards it
        ''' holds the level of the last wall in WallList.
        ''' </summary>
        Public LevelINDEX As Integer
        ''' <summary>
        ''' get_Local_IxIy fills globalAxisValue with the centroidal sum in unrotated axes, and
        ''' localAxisValue with the same sum after rotating the walls by getGroupAngle.
        ''' </summary>
        Public Ix As LocalGlobal_Structure
        Public Iy As LocalGlobal_Structure
        ''' <summary>
        ''' Used from index 1 to the load case count; slot 0 is allocated by ReDim but never
        ''' written, and both arrays are rebuilt on every get_WallGroupReactions call.
        ''' </summary>
        Public InternalForce_lcase() As InternalForce_structure
        Public InternalForce_lcomb() As InternalForce_structure
        ''' <summary>
        ''' Sums each wall's bottom forces into group resultants per load case and per combination.
        ''' Axial forces and shears are moved from each wall midpoint to the group centroid, so
        ''' their eccentricity adds moment and torsion. Every wall's own InternalForce arrays must
        ''' hold at least nloadcases + 1 entries.
        ''' </summary>
        Public Sub get_WallGroupReactions(Optional ByVal nloadcases As Integer = 1)
            Dim iWall As Integer
            Dim c As Single
            Dim s As Single
            Dim x2, y2 As Single
            Dim x0, y0 As Single
            Dim xc, yc As Single
            Dim iLcase, ncomp As Integer
            ' An argument of 1, including the default, is widened to LCASE_MAX, so a call always
            ' fills LCASE_MAX cases in that situation.
            If nloadcases = 1 Then nloadcases = LCASE_MAX
            ReDim InternalForce_lcase(nloadcases)
            ReDim InternalForce_lcomb(nloadcases)
            x0 = 0.0#
            y0 = 0.0#
            Dim p As Drawing.PointF
            ' The centroid is computed once, before both loops, and every lever arm below runs
            ' from it to a wall midpoint.
            p = getCentroid()
            x0 = p.X
            y0 = p.Y
            For iLcase = 1 To nloadcases
                'LoadCase
                InternalForce_lcase(iLcase).N_btm = 0.0#
                InternalForce_lcomb(iLcase).N_btm = 0.0#
                InternalForce_lcase(iLcase).Mx_btm = 0.0#
                InternalForce_lcase(iLcase).My_btm = 0.0#
                InternalForce_lcomb(iLcase).Mx_btm = 0.0#
                InternalForce_lcomb(iLcase).My_btm = 0.0#
                InternalForce_lcase(iLcase).Mzz_btm = 0.0#
                InternalForce_lcase(iLcase).Mzz_btm = 0.0#
                InternalForce_lcomb(iLcase).Mzz_btm = 0.0#
                InternalForce_lcomb(iLcase).Mzz_btm = 0.0#
                InternalForce_lcase(iLcase).Vx_btm = 0.0#
                InternalForce_lcomb(iLcase).Vx_btm = 0.0#
                InternalForce_lcase(iLcase).Vy_btm = 0.0#
                InternalForce_lcomb(iLcase).Vy_btm = 0.0#
                For iwall = 1 To WallList.Count
                    Dim iobj As Integer
                    iobj = WallList(iwall - 1)
                    LevelINDEX = WALLS(iobj).LevelINDEX
                    Dim x1 As Single
                    Dim y1 As Single
                    Dim x2_ As Single
                    Dim y2_ As Single
                    x1 = WALLS(iobj).x1
                    y1 = WALLS(iobj).y1
                    x2_ = WALLS(iobj).x2
                    y2_ = WALLS(iobj).y2
                    WALLS(iobj).GetMidPoint(xc, yc)
                    ' Sine and cosine of the wall direction; for example, a wall from (0,0) to
                    ' (3,4) with length 5 gives s = 0.8 and c = 0.6. A wall length of zero would
                    ' make both non-finite.
                    s = (y2_ - y1) / WALLS(iobj).length
                    c = (x2_ - x1) / WALLS(iobj).length

                    InternalForce_lcase(iLcase).N_btm += WALLS(iobj).InternalForce_lcase(iLcase).N_btm

                    InternalForce_lcomb(iLcase).N_btm += WALLS(iobj).InternalForce_lcomb(iLcase).N_btm

                    Dim MxL, MyL, MxG, MyG As Single
                    MxG = 0
                    MyG = 0
                    ' The wall's local Mx is passed negated. MxG and MyG are reset to 0 before
                    ' each call and receive the rotated global pair.
                    RotateM_L_to_G(-WALLS(iobj).InternalForce_lcase(iLcase).Mx_btm, WALLS(iobj).InternalForce_lcase(iLcase).My_btm, MxG, MyG, s, c)
                    InternalForce_lcase(iLcase).Mx_btm += MxG
                    InternalForce_lcase(iLcase).My_btm += MyG
                    MxG = 0
                    MyG = 0
                    RotateM_L_to_G(-WALLS(iobj).InternalForce_lcomb(iLcase).Mx_btm, WALLS(iobj).InternalForce_lcomb(iLcase).My_btm, MxG, MyG, s, c)
                    InternalForce_lcomb(iLcase).Mx_btm += MxG
                    InternalForce_lcomb(iLcase).My_btm += MyG
                    ' Axial force acting at an offset midpoint adds moment, with Mx paired to the
                    ' x offset and My to the y offset; for example, N = 100 with x0 - xc = -2
                    ' raises Mx by 200.
                    InternalForce_lcase(iLcase).Mx_btm = InternalForce_lcase(iLcase).Mx_btm - WALLS(iobj).InternalForce_lcase(iLcase).N_btm * (x0 - xc)
                    InternalForce_lcase(iLcase).My_btm = InternalForce_lcase(iLcase).My_btm - WALLS(iobj).InternalForce_lcase(iLcase).N_btm * (y0 - yc)

                    InternalForce_lcomb(iLcase).Mx_btm = InternalForce_lcomb(iLcase).Mx_btm - WALLS(iobj).InternalForce_lcomb(iLcase).N_btm * (x0 - xc)
                    InternalForce_lcomb(iLcase).My_btm = InternalForce_lcomb(iLcase).My_btm - WALLS(iobj).InternalForce_lcomb(iLcase).N_btm * (y0 - yc)

                    ' Wall shears acting away from the group centroid add torsion. For example, Vx
                    ' = 10 with y0 - yc = 3 adds 30 to Mzz, and Vy = 10 with x0 - xc = -2 adds
                    ' 20.
                    InternalForce_lcase(iLcase).Mzz_btm = InternalForce_lcase(iLcase).Mzz_btm + WALLS(iobj).InternalForce_lcase(iLcase).Vx_global * (y0 - yc)
                    InternalForce_lcase(iLcase).Mzz_btm = InternalForce_lcase(iLcase).Mzz_btm - WALLS(iobj).InternalForce_lcase(iLcase).Vy_global * (x0 - xc)


                    InternalForce_lcomb(iLcase).Mzz_btm = InternalForce_lcomb(iLcase).Mzz_btm + WALLS(iobj).InternalForce_lcomb(iLcase).Vx_global * (y0 - yc)
                    InternalForce_lcomb(iLcase).Mzz_btm = InternalForce_lcomb(iLcase).Mzz_btm - WALLS(iobj).InternalForce_lcomb(iLcase).Vy_global * (x0 - xc)

                    ' Shears are summed as the global components each wall already supplies, so no
                    ' rotation is needed here.
                    InternalForce_lcase(iLcase).Vx_btm += WALLS(iobj).InternalForce_lcase(iLcase).Vx_global
                    InternalForce_lcase(iLcase).Vy_btm += WALLS(iobj).InternalForce_lcase(iLcase).Vy_global
                    InternalForce_lcomb(iLcase).Vx_btm += WALLS(iobj).InternalForce_lcomb(iLcase).Vx_global
                    InternalForce_lcomb(iLcase).Vy_btm += WALLS(iobj).InternalForce_lcomb(iLcase).Vy_global
                Next
            Next

        End Sub
        ''' <summary>
        ''' Total centreline length of all walls with openings ignored, rounded to 3 decimals; an
        ''' empty group returns 0.
        ''' </summary>
        Public Function getGrossLength() As Single
            Dim l, x1, y1, x2, y2 As Single

            l = 0

            For iwall = 1 To WallList.Count
                Dim iobj As Integer
                iobj = WallList(iwall - 1)
                x1 = WALLS(iobj).x1
                y1 = WALLS(iobj).y1
                x2 = WALLS(iobj).x2
                y2 = WALLS(iobj).y2

                l = l + WALLS(iobj).length
            Next

            Return Math.Round(l, 3)
        End Function
        ''' <summary>
        ''' Net length: gross length minus the width of every opening that starts near the floor,
        ''' rounded to 3 decimals.
        ''' </summary>
        Public Function getLength() As Single
            Dim l, x1, y1, x2, y2 As Single

            l = 0

            For iwall = 1 To WallList.Count
                Dim iobj As Integer
                iobj = WallList(iwall - 1)
                x1 = WALLS(iobj).x1
                y1 = WALLS(iobj).y1
                x2 = WALLS(iobj).x2
                y2 = WALLS(iobj).y2

                l = l + WALLS(iobj).length

                If WALLS(iobj).hasDoorWindow Then
                    Dim level_height As Single
                    Dim xdoor, ydoor As Single
                    ' The level height is read at NLEVEL() minus the wall's LevelINDEX;
                    ' getSectionArea and getCentroid use the same lookup.
                    level_height = LEVELS(NLEVEL() - WALLS(iobj).LevelINDEX).Height
                    For idoor = 1 To WALLS(iobj).nDoorWindows
                        ' Only openings whose bottom y0 is below 5% of the level height reduce the
                        ' section. For a height of 3.0 the threshold is 0.15, so a door at y0 = 0
                        ' counts and a window at y0 = 0.9 does not.
                        If WALLS(iobj).DoorWindows(idoor).y0 < level_height * 0.05 Then
                            Dim xdoor_, ydoor_ As Single
                            node_bw_2points(x1, y1, x2, y2, WALLS(iobj).DoorWindows(idoor).x0, xdoor, ydoor)
                            node_bw_2points(x1, y1, x2, y2, WALLS(iobj).DoorWindows(idoor).x0 + WALLS(iobj).DoorWindows(idoor).width, xdoor_, ydoor_)
                            xdoor = (xdoor + xdoor_) / 2
                            ydoor = (ydoor + ydoor_) / 2
                            'reduce gross length
                            l = l - WALLS(iobj).DoorWindows(idoor).width
                        End If
                    Next
                End If
            Next

            Return Math.Round(l, 3)
        End Function
        ''' <summary>
        ''' Net horizontal area: each wall's length, reduced by the same opening rule as getLength,
        ''' times its thickness, summed and rounded to 3 decimals. For example, a 4.0 by 0.2 wall
        ''' with a 1.0 wide floor door gives (4.0 - 1.0) * 0.2 = 0.6. Thickness is used as stored,
        ''' while the inertia methods divide it by UNITS_SECT_FACTOR.
        ''' </summary>
        Public Function getSectionArea() As Single
            Dim a As Single
            Dim x1, y1, x2, y2 As Single
            Dim l As Single
            a = 0
            For iwall = 1 To WallList.Count
                Dim iobj As Integer
                iobj = WallList(iwall - 1)
                x1 = WALLS(iobj).x1
                y1 = WALLS(iobj).y1
                x2 = WALLS(iobj).x2
                y2 = WALLS(iobj).y2
                l = WALLS(iobj).length

                If WALLS(iobj).hasDoorWindow Then
                    Dim level_height As Single
                    Dim xdoor, ydoor As Single
                    level_height = LEVELS(NLEVEL() - WALLS(iobj).LevelINDEX).Height
                    For idoor = 1 To WALLS(iobj).nDoorWindows
                        If WALLS(iobj).DoorWindows(idoor).y0 < level_height * 0.05 Then
                            Dim xdoor_, ydoor_ As Single
                            node_bw_2points(x1, y1, x2, y2, WALLS(iobj).DoorWindows(idoor).x0, xdoor, ydoor)
                            node_bw_2points(x1, y1, x2, y2, WALLS(iobj).DoorWindows(idoor).x0 + WALLS(iobj).DoorWindows(idoor).width, xdoor_, ydoor_)
                            'reduce gross length by window area width
                            l = l - WALLS(iobj).DoorWindows(idoor).width
                        End If
                    Next
                End If

                a = a + l * WALLS(iobj).thickness
            Next

            Return Math.Round(a, 3)
        End Function
        ''' <summary>
        ''' Area-weighted centroid. Each wall adds length * thickness times its midpoint; each
        ''' floor-level opening removes width * thickness times its own midpoint. For example, walls
        ''' (0,0)-(4,0) and (0,0)-(0,2), both 0.2 thick, give SX = 1.6, SY = 0.4 and area 1.2, so
        ''' the centroid is about (1.333, 0.333).
        ''' </summary>
        Public Function getCentroid() As Drawing.PointF

            Dim item As New Drawing.PointF
            Dim xc, yc, xg, yg As Single
            Dim ATOT, SX, SY, xmid, ymid As Single
            xmid = 0.0#
            ymid = 0.0#
            For iwall = 1 To WallList.Count
                Dim iobj As Integer
                iobj = WallList(iwall - 1)
                Dim x1 As Single
                Dim y1 As Single
                Dim x2 As Single
                Dim y2 As Single
                x1 = WALLS(iobj).x1
                y1 = WALLS(iobj).y1
                x2 = WALLS(iobj).x2
                y2 = WALLS(iobj).y2
                xmid = (WALLS(iobj).x1 + WALLS(iobj).x2) / 2
                ymid = (WALLS(iobj).y1 + WALLS(iobj).y2) / 2
                xg = WALLS(iobj).length * WALLS(iobj).thickness * xmid
                yg = WALLS(iobj).length * WALLS(iobj).thickness * ymid

                'remove doors and windows
                If WALLS(iobj).hasDoorWindow Then
                    Dim level_height As Single
                    level_height = LEVELS(NLEVEL() - WALLS(iobj).LevelINDEX).Height
                    Dim xdoor, ydoor As Single

                    For idoor = 1 To WALLS(iobj).nDoorWindows
                        If WALLS(iobj).DoorWindows(idoor).y0 < level_height * 0.05 Then
                            Dim xdoor_, ydoor_ As Single
                            ' The opening's two ends are found along the wall at distances x0 and
                            ' x0 + width, and their average is the opening's midpoint.
                            node_bw_2points(x1, y1, x2, y2, WALLS(iobj).DoorWindows(idoor).x0, xdoor, ydoor)
                            node_bw_2points(x1, y1, x2, y2, WALLS(iobj).DoorWindows(idoor).x0 + WALLS(iobj).DoorWindows(idoor).width, xdoor_, ydoor_)
                            xdoor = (xdoor + xdoor_) / 2
                            ydoor = (ydoor + ydoor_) / 2
                            'reduce area-Omega
                            xg = xg - WALLS(iobj).DoorWindows(idoor).width * WALLS(iobj).thickness * xdoor
                            yg = yg - WALLS(iobj).DoorWindows(idoor).width * WALLS(iobj).thickness * ydoor
                        End If
                    Next
                End If

                ' SX and SY start at the default value 0 for locals.
                SX = SX + xg
                SY = SY + yg

            Next
            ' The divisor is the rounded area from getSectionArea. An empty group gives 0/0 in
            ' Single division, so both coordinates come out NaN.
            ATOT = getSectionArea()
            xc = SX / ATOT
            yc = SY / ATOT
            item.X = xc
            item.Y = yc
            getCentroid = item

        End Function

        ''' <summary>
        ''' Computes second moments about the centroid in global axes and stores them as
        ''' globalAxisValue. It then recomputes them with the walls rotated by getGroupAngle and
        ''' stores them as localAxisValue. Floor-level openings are subtracted through
        ''' ReduceWallDoorIxIy in both passes.
        ''' </summary>
        Public Sub get_Local_IxIy()
            Dim xc, yc As Single
            Dim p As Drawing.PointF
            p = getCentroid()
            xc = p.X
            yc = p.Y

            Dim l, ds As Single
            Dim wd As Single
            Dim x1, y1, x2, y2 As Single
            Dim Imy As Single
            Dim Imx As Single
            Dim Ixy As Single
            Imy = 0.0#
            Imx = 0.0#
            Ixy = 0.0#

            '#######################################################################
            '################# add doors/openings in height--24/08/2016
            Dim icord As Single
            Dim ipoint As Integer
            Dim xw1, yw1, xwm, ywm As Single
            Dim Ixyc(,) As Object
            'type of layers=20
            'points in each layer=100
            Dim Nlayer, Mlayer As Integer
            ' Room for 2000 sample points, matching Nlayer * Mlayer = 20 * 100; column 1 holds x
            ' and column 2 holds y. The loops read rows 1 to icord, and the Object element type
            ' makes the arithmetic late-bound under Option Strict Off.
            ReDim Ixyc(2000, 2)
            Nlayer = 20
            Mlayer = 100
            Dim cellArea As Single
            For iwall = 1 To WallList.Count
                Dim iobj As Integer
                iobj = WallList(iwall - 1)

                xw1 = WALLS(iobj).x1
                yw1 = WALLS(iobj).y1
                x2 = WALLS(iobj).x2
                y2 = WALLS(iobj).y2

                wd = get_distance_two_points(WALLS(iobj).x1, WALLS(iobj).y1, WALLS(iobj).x2, WALLS(iobj).y2)
                ' The sampling width is thickness / UNITS_SECT_FACTOR, the same conversion used in
                ' ReduceWallDoorIxIy and RotateIx_Iy.
                ds = (WALLS(iobj).thickness) / UNITS_SECT_FACTOR
                If UNITS_LENGTH = "mm" Then wd = wd / 1000

                ' get_Wall_Points returns icord sample points over the wall strip in Ixyc, plus
                ' cellArea, the weight applied to each point.
                Call get_Wall_Points(xw1, yw1, x2, y2, ds, Nlayer, Mlayer, icord, Ixyc, cellArea)
                For ipoint = 1 To icord
                    ' Each sample point is weighted by the cell area returned from
                    ' get_Wall_Points. Imx sums squared x-offsets from the centroid, and Imy sums
                    ' squared y-offsets.
                    Imx = Imx + ((xc - Ixyc(ipoint, 1)) ^ 2) * cellArea
                    Imy = Imy + ((yc - Ixyc(ipoint, 2)) ^ 2) * cellArea
                    Ixy = Ixy - (Ixyc(ipoint, 1) - xc) * (Ixyc(ipoint, 2) - yc) * cellArea
                Next

                If WALLS(iobj).hasDoorWindow Then
                    ' Openings are handled after the whole wall has been sampled, by subtracting a
                    ' sampled opening strip from the running sums.
                    ReduceWallDoorIxIy(iobj, xw1, yw1, x2, y2, xc, yc, Imx, Imy, Ixy)
                End If
            Next
            ' The global values are stored here, before RotateIx_Iy overwrites Imx and Imy with
            ' the local ones.
            Ix.globalAxisValue = Imx
            Iy.globalAxisValue = Imy

            'get main direction angle
            Dim iAngle As Single
            iAngle = 0
            Dim iCounter As Integer
            iCounter = 0
            getDominant_X_axis_Angle(iAngle, iCounter)
            Dim jcounter As Integer
            jcounter = 0
            If iAngle < 0 Then
                iAngle = Math.PI / 2 + iAngle
                jcounter = 1
            End If

            ' The local axes use the angle from getGroupAngle, which applies the same
            ' negative-angle shift as the lines above.
            iAngle = getGroupAngle()
            'get local Ix Iy
            RotateIx_Iy(xc, yc, iAngle, Imx, Imy)
            Ix.localAxisValue = Imx
            Iy.localAxisValue = Imy

        End Sub
        ''' <summary>
        ''' Group angle in radians: the dominant direction from getDominant_X_axis_Angle, with a
        ''' negative result shifted by pi/2, so -30 degrees becomes 60 degrees. The wall index
        ''' returned with it is discarded.
        ''' </summary>
        Public Function getGroupAngle() As Single

            Dim iAngle As Single
            Dim iwall As Integer
            iAngle = 0
            Dim iCounter As Integer
            iCounter = 0
            getDominant_X_axis_Angle(iAngle, iCounter)
            Dim jcounter As Integer
            jcounter = 0
            If iAngle < 0 Then
                iAngle = Math.PI / 2 + iAngle
                jcounter = 1
            End If
            Return iAngle
        End Function

        ''' <summary>
        ''' Subtracts, from sums passed ByRef, the share of each floor-level opening of wall iwall.
        ''' It samples the strip between the opening's ends at the wall's thickness, using the same
        ''' 20 by 100 grid. x1 to y2 must be the wall ends in the same frame as cx and cy.
        ''' </summary>
        Private Sub ReduceWallDoorIxIy(ByVal iwall As Integer, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal cx As Single, ByVal cy As Single, ByRef Ix1 As Single, ByRef Iy1 As Single, ByRef Ixy1 As Single)
            'reduce Ix-Iy
            Dim level_height As Single
            Dim xdoor_, ydoor_ As Single
            Dim xdoor, ydoor As Single

            Dim Nlayer, Mlayer As Integer
            'type of layers=20
            'points in each layer=100
            Dim Ixyc(,) As Object
            ReDim Ixyc(2000, 2)
            Nlayer = 20
            Mlayer = 100
            Dim ds As Single
            Dim icord As Single
            Dim ipoint As Integer

            ' The 5% threshold here uses the level at ilevelComboindex, whereas getLength and
            ' getSectionArea use the wall's own LevelINDEX.
            level_height = LEVELS(ilevelComboindex).Height

            ds = (WALLS(iwall).thickness) / UNITS_SECT_FACTOR
            For idoor = 1 To WALLS(iwall).nDoorWindows
                If WALLS(iwall).DoorWindows(idoor).y0 < level_height * 0.05 Then
                    node_bw_2points(x1, y1, x2, y2, WALLS(iwall).DoorWindows(idoor).x0, xdoor, ydoor)
                    node_bw_2points(x1, y1, x2, y2, WALLS(iwall).DoorWindows(idoor).x0 + WALLS(iwall).DoorWindows(idoor).width, xdoor_, ydoor_)
                    Dim cellArea As Single
                    ' The endpoints are the opening's ends on the wall line, so the sampler covers
                    ' only the opening's part of the wall.
                    Call get_Wall_Points(xdoor, ydoor, xdoor_, ydoor_, ds, Nlayer, Mlayer, icord, Ixyc, cellArea)
                    For ipoint = 1 To icord
                        Ix1 = Ix1 - ((cx - Ixyc(ipoint, 1)) ^ 2) * cellArea
                        Iy1 = Iy1 - ((cy - Ixyc(ipoint, 2)) ^ 2) * cellArea
                        ' Ixy1 is added because the caller accumulates Ixy with a minus sign, so
                        ' adding removes the opening's share.
                        Ixy1 = Ixy1 + (Ixyc(ipoint, 1) - cx) * (Ixyc(ipoint, 2) - cy) * cellArea
                    Next
                End If
            Next
        End Sub


        ''' <summary>
        ''' Finds the governing wall direction. Each wall's angle comes from ATan3, and any value
        ''' above pi is reduced by pi. A wall within 5 degrees of a recorded direction joins it.
        ''' With several directions, the first in WallList order between 0 and about 90.9 degrees
        ''' wins. If all directions are negative, the first is used; otherwise iAngle stays 0 and
        ''' iwall is left unchanged. With a single direction, a negative angle is shifted by pi/2.
        ''' </summary>
        Private Sub getDominant_X_axis_Angle(ByRef iAngle As Single, ByRef iwall As Integer)
            'one type normal axis to smaller section
            Dim pi_step As Single
            Dim pi_ As Single

            pi_ = Math.PI
            Dim wAngle As Single
            iAngle = 0
            Dim nobgroup As Integer
            Dim workAngle() As Single

            Dim arealength As Single
            Dim x1_, y1_, x2_, y2_, l_, angle_ As Single
            Dim iw, jcounter As Integer
            nobgroup = 0
            arealength = 0
            Dim ang_() As Single
            ReDim ang_(WallList.Count)

            For iw = 1 To WallList.Count
                Dim iobj As Integer
                iobj = WallList(iw - 1)
                x1_ = WALLS(iobj).x1
                y1_ = WALLS(iobj).y1
                x2_ = WALLS(iobj).x2
                y2_ = WALLS(iobj).y2
                l_ = WALLS(iobj).thickness / UNITS_SECT_FACTOR
                l_ = get_distance_two_points(x1_, y1_, x2_, y2_)
                nobgroup = nobgroup + l_

                Dim dsin, dcos As Single

                dcos = (x2_ - x1_) / l_
                dsin = (y2_ - y1_) / l_
                ' ang_ is filled from index 1, matching iw.
                ang_(iw) = ATan3(dsin, dcos)
                ' Subtracting pi gives both senses of one line the same angle; for example, 200
                ' degrees becomes 20 degrees.
                If ang_(iw) > pi_ Then ang_(iw) = ang_(iw) - pi_
            Next

            Dim ang_new(,) As Single

            ' One row per distinct direction, at most one per wall, from row 1. Column 1 is the
            ' angle, column 2 the wall count, and column 3 the first wall's object index.
            ReDim ang_new(WallList.Count, 3)

            Dim n As Integer
            n = 0

            For iw = 1 To WallList.Count
                Dim i As Integer
                Dim found As Boolean
                found = False
                For i = 1 To n
                    ' The 5 degree (about 0.0873 rad) tolerance is measured against the angle of
                    ' each row's first wall, not a running mean. Walls at 0, 4 and 8 degrees
                    ' therefore give a row at 0 with two walls and a row at 8.
                    If Math.Abs(ang_(iw) - ang_new(i, 1)) <= 5 * pi_ / 180 Then
                        ang_new(i, 2) = ang_new(i, 2) + 1
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    n = n + 1
                    ang_new(n, 1) = ang_(iw)
                    ang_new(n, 2) = ang_new(n, 2) + 1
                    ' Column 3 keeps the object index of the first wall in that direction, stored
                    ' as a Single.
                    ang_new(n, 3) = WallList(iw - 1)
                End If
            Next

            ' An empty WallList gives n = 0, enters this branch and reads ang_new(1, 1), outside
            ' the bounds set by ReDim, so a group needs at least one wall.
            If n <> 1 Then
                Dim ii As Integer
                For ii = 1 To n
                    ' The test angle * 0.99 < pi/2 accepts angles up to about 1.587 rad, so
                    ' exactly 90 degrees passes; rows at 90 and 135 degrees select 90.
                    If ang_new(ii, 1) * 0.99 < pi_ / 2.0# And ang_new(ii, 1) >= 0 Then
                        iAngle = ang_new(ii, 1)
                        iwall = ang_new(ii, 3)
                        Exit Sub
                    End If
                Next
                Dim ncheck As Integer
                ncheck = 0
                For ii = 1 To n
                    If ang_new(ii, 1) < 0 Then ncheck = ncheck + 1
                Next
                ' When every direction is negative, the first is returned unshifted here;
                ' getGroupAngle adds pi/2 afterwards.
                If ncheck = n Then
                    iAngle = ang_new(1, 1)
                    iwall = ang_new(1, 3)
                Else
                End If
            Else
                iAngle = ang_new(n, 1)
                If iAngle < 0 Then iAngle = pi_ / 2 + iAngle
                iwall = ang_new(n, 3)
            End If
        End Sub

        ''' <summary>
        ''' Rotates each wall's ends about (x0, y0) by iAngle, so a wall lying at angle iAngle
        ''' becomes parallel to x. It then samples the rotated walls and sums squared offsets from
        ''' (x0, y0) into Ix1 and Iy1, replacing their incoming values. Floor-level openings are
        ''' removed through ReduceWallDoorIxIy; its Ixy argument is the literal 0, so that output is
        ''' not kept.
        ''' </summary>
        Public Sub RotateIx_Iy(ByVal x0 As Single, ByVal y0 As Single, ByVal iAngle As Single, ByRef Ix1 As Single, ByRef Iy1 As Single)
            Dim x2_, y2_ As Single
            Dim y1_, x1_ As Single

            Dim findAngle As Single

            Dim walltobeCalculate() As Walls_Structure
            ' Filled from index 1; only the endpoint fields are set.
            ReDim walltobeCalculate(WallList.Count)
            Dim iwall, iobj As Integer
            Dim x1, x2, y1, y2 As Single
            For iwall = 1 To WallList.Count
                iobj = WallList(iwall - 1)
                x1 = WALLS(iobj).x1
                y1 = WALLS(iobj).y1
                x2 = WALLS(iobj).x2
                y2 = WALLS(iobj).y2

                ' For example, with iAngle = 90 degrees a point one unit right of (x0, y0) maps to
                ' one unit below it.
                walltobeCalculate(iwall).x1 = x0 + (x1 - x0) * Math.Cos(iAngle) + (y1 - y0) * Math.Sin(iAngle)
                walltobeCalculate(iwall).y1 = y0 - (x1 - x0) * Math.Sin(iAngle) + (y1 - y0) * Math.Cos(iAngle)

                walltobeCalculate(iwall).x2 = x0 + (x2 - x0) * Math.Cos(iAngle) + (y2 - y0) * Math.Sin(iAngle)
                walltobeCalculate(iwall).y2 = y0 - (x2 - x0) * Math.Sin(iAngle) + (y2 - y0) * Math.Cos(iAngle)
            Next

            '*********************** find rotated Ix1 Iy1
            Dim dcheck As Single
            Dim xc As Single
            Dim yc As Single
            Dim irr As Integer
            Dim ds As Single
            Dim thickness As Single

            Dim ipoint As Integer
            Dim jcord As Single

            Dim Ixyc(,) As Object
            Dim Ixyy As Object
            Dim Nlayer, Mlayer As Integer
            'type of layers=20
            'points in each layer=100

            ReDim Ixyc(2000, 2)
            Nlayer = 20
            Mlayer = 100

            Ix1 = 0
            Iy1 = 0
            For iwall = 1 To WallList.Count
                iobj = WallList(iwall - 1)
                Dim x1_new, x2_new, y1_new, y2_new As Single
                Dim Ix1_new, Iy1_new As Single
                x1_new = walltobeCalculate(iwall).x1
                y1_new = walltobeCalculate(iwall).y1
                x2_new = walltobeCalculate(iwall).x2
                y2_new = walltobeCalculate(iwall).y2
                ds = WALLS(iobj).thickness / UNITS_SECT_FACTOR
                Dim cellArea As Single
                Call get_Wall_Points(x1_new, y1_new, x2_new, y2_new, ds, Nlayer, Mlayer, jcord, Ixyc, cellArea)
                '----------------------------------------------------------------------------
                Ix1_new = 0
                Iy1_new = 0
                '----------------------------------------------------------------------------
                For ipoint = 1 To jcord
                    Ix1_new = Ix1_new + ((x0 - Ixyc(ipoint, 1)) ^ 2) * cellArea
                    Iy1_new = Iy1_new + ((y0 - Ixyc(ipoint, 2)) ^ 2) * cellArea
                Next
                ' Each wall's gross sum is added first, and its openings are subtracted
                ' immediately after, so the running totals stay net.
                Ix1 = Ix1 + Ix1_new
                Iy1 = Iy1 + Iy1_new
                If WALLS(iobj).hasDoorWindow Then ReduceWallDoorIxIy(iobj, x1_new, y1_new, x2_new, y2_new, x0, y0, Ix1, Iy1, 0)
            Next

        End Sub

        ''' <summary>
        ''' Converts global moments to local ones: MyL = MyG*c - MxG*S and MxL = MyG*S + MxG*c. With
        ''' S = 1 and c = 0 this gives MyL = -MxG and MxL = MyG. The Object parameters make the
        ''' arithmetic late-bound.
        ''' </summary>
        Public Sub RotateM_G_to_L(ByVal MxG As Object, ByVal MyG As Object, ByRef MxL As Object, ByRef MyL As Object, ByVal S As Object, ByVal c As Object)

            MyL = -(-MyG * c + MxG * S)
            MxL = -MyG * -S + MxG * c
        End Sub
    End Structure


#End Region
End Module
