' Helpers that work on the module's shared arrays of wall elements, walls, shear wall cores and
' tendons, with their counts LCASE_MAX, NWALL and NLEVEL. One routine deep-copies a wall element's
' stress results for each load case. Another finds the walls on a level that lie in a core's
' four-cornered area. A third clears a tendon's support lists.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Math
Imports System.Reflection

Partial Module Module1

    ''' <summary>
    ''' Builds a fresh element whose twelve stress arrays are sized 0 to LCASE_MAX, so the copy
    ''' shares no array with the source. Only indices 1 to LCASE_MAX are copied, so index 0 keeps
    ''' its default. Fields other than these arrays keep the values New gives them.
    ''' </summary>
    Private Function copywallelement(walE As Wall_FiniteElement_structure) As Wall_FiniteElement_structure
        copywallelement = New Wall_FiniteElement_structure
        ReDim copywallelement.sigma1(LCASE_MAX)
        ReDim copywallelement.sigma2(LCASE_MAX)
        ReDim copywallelement.angle(LCASE_MAX)
        ReDim copywallelement.sigmax(LCASE_MAX)
        ReDim copywallelement.sigmay(LCASE_MAX)
        ReDim copywallelement.taoxy(LCASE_MAX)

        ReDim copywallelement.sigma1_comb(LCASE_MAX)
        ReDim copywallelement.sigma2_comb(LCASE_MAX)
        ReDim copywallelement.angle_comb(LCASE_MAX)
        ReDim copywallelement.sigmax_comb(LCASE_MAX)
        ReDim copywallelement.sigmay_comb(LCASE_MAX)
        ReDim copywallelement.taoxy_comb(LCASE_MAX)

        For i = 1 To LCASE_MAX
            copywallelement.sigma1(i) = walE.sigma1(i)
            copywallelement.sigma2(i) = walE.sigma2(i)
            copywallelement.angle(i) = walE.angle(i)
            copywallelement.sigmax(i) = walE.sigmax(i)
            copywallelement.sigmay(i) = walE.sigmay(i)
            copywallelement.taoxy(i) = walE.taoxy(i)
            copywallelement.sigma1_comb(i) = walE.sigma1_comb(i)
            copywallelement.sigma2_comb(i) = walE.sigma2_comb(i)
            copywallelement.angle_comb(i) = walE.angle_comb(i)
            copywallelement.sigmax_comb(i) = walE.sigmax_comb(i)
            copywallelement.sigmay_comb(i) = walE.sigmay_comb(i)
            copywallelement.taoxy_comb(i) = walE.taoxy_comb(i)
        Next

    End Function
    ''' <summary>
    ''' The caller's selected_walls must reach at least index 50, because the reset loop writes
    ''' indices 1 to 50; nsel returns how many entries were filled from index 1.
    ''' </summary>
    Sub get_SelectedWalls_for_ShearWallCores(ByVal iSWC As Integer, ByVal iLevel As Integer, ByRef nsel As Integer, ByRef selected_walls() As Integer)
        Dim i As Integer
        Dim count As Integer
        Dim success As Boolean
        Dim x() As Single
        Dim y() As Single

        nsel = 0
        For i = 1 To 50
            selected_walls(i) = 0
        Next i

        For i = 1 To NWALL
            ' Levels are matched in reverse order; with NLEVEL = 5 and iLevel = 2, only walls with
            ' LevelINDEX 3 are tested.
            If WALLS(i).LevelINDEX = NLEVEL - iLevel Then
                ReDim x(3), y(3)
                'point 1
                x(1) = WALLS(i).x1
                y(1) = WALLS(i).y1
                'point2
                x(2) = (WALLS(i).x1 + WALLS(i).x2) / 2
                y(2) = (WALLS(i).y1 + WALLS(i).y2) / 2
                'point 3
                x(3) = WALLS(i).x2
                y(3) = WALLS(i).y2

                ' success is set to False before each test, so each of the three counts reflects
                ' only that point's result.
                count = 0
                success = False
                PointInsideRectangularArea(x(1), y(1), SWC(iSWC).x(1), SWC(iSWC).y(1), SWC(iSWC).x(2), SWC(iSWC).y(2), SWC(iSWC).x(3), SWC(iSWC).y(3), SWC(iSWC).x(4), SWC(iSWC).y(4), success)
                If success = True Then count = count + 1
                success = False
                PointInsideRectangularArea(x(2), y(2), SWC(iSWC).x(1), SWC(iSWC).y(1), SWC(iSWC).x(2), SWC(iSWC).y(2), SWC(iSWC).x(3), SWC(iSWC).y(3), SWC(iSWC).x(4), SWC(iSWC).y(4), success)
                If success = True Then count = count + 1
                success = False
                PointInsideRectangularArea(x(3), y(3), SWC(iSWC).x(1), SWC(iSWC).y(1), SWC(iSWC).x(2), SWC(iSWC).y(2), SWC(iSWC).x(3), SWC(iSWC).y(3), SWC(iSWC).x(4), SWC(iSWC).y(4), success)
                If success = True Then count = count + 1
                ' A wall is kept when at least two of its three points (both ends and the
                ' midpoint) fall inside the core; a wall with only one end inside is skipped.
                If count > 1 Then
                    nsel = nsel + 1
                    selected_walls(nsel) = i
                End If
            End If
        Next i


    End Sub
    ''' <summary>
    ''' Zeroes both support counts and drops both support arrays of tendon i.
    ''' </summary>
    Sub RemoveSupportInfo(ByVal i As Integer)
        TENDONS(i).NSupport = 0
        If Not TENDONS(i).Supports Is Nothing Then TENDONS(i).Supports = Nothing
        TENDONS(i).NSupport_NoDuplicate = 0
        If Not TENDONS(i).Supports_NoDuplicate Is Nothing Then TENDONS(i).Supports_NoDuplicate = Nothing

    End Sub
End Module
