' Shared numeric and geometry helpers for a 2D plan model. They cover colour packing, placing
' points along and beside lines and tendon polylines, distances and angles, triangle and polygon
' areas and centroids, point-in-triangle and point-in-polygon tests, segment intersection, convex
' hulls, text-input validation and form centring. Almost every tolerance comparison uses the
' module-level ZERO, which make_zero sets from UNITS, so results scale with the unit setting.
' Polygon routines take 1-based arrays indexed (corner, 1) for x and (corner, 2) for y, while the
' hull and orientation routines take 0-based PointF arrays. The slab and mesh-group tests read the
' global SLABS, SlabMeshGroups, ELM_NODE and NODE_XY tables and pass the actual work to
' CheckPointInsideClosedPolygon and PointInsideTriangle.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Drawing.Text

Imports System.Text.RegularExpressions

Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot

''' <summary>
''' Public members of a Module are reachable project-wide without qualification, so callers
''' elsewhere use these helpers by bare name.
''' </summary>
Module Numerics
    'USE IN FUNCTION GETUSERNAME
    Declare Ansi Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    'GENERAL ENCRYPTION CONSTANTS
    Public TheKey(7) As Byte
    Dim Vector() As Byte = {0, 0, 0, 0, 0, 0, 0, 0} 'In Bytes


    'THOSE TWO VARIABLES ARE USED FOR PROGRESS BAR UPDATE
    Public DOS_PROG_OLD As Integer
    Public DOS_PROG As Integer

    ''' <summary>
    ''' Reads the account name through the two-argument API import above, which overload resolution
    ''' picks because this function takes no arguments. The API writes a null-terminated name into
    ''' the 50-space buffer, and the text before the first null is returned.
    ''' </summary>
    Public Function GetUserName() As String

        Dim a As Integer
        Dim sHolder As String
        Dim c As Integer

        'Give sHolder spaces...

        sHolder = New String(" ", 50)

        'Set length for API...

        c = 50

        'Place the username into 'sHolder' using the API function 'GetUserName'...

        a = GetUserName(sHolder, c)

        'Cut 'sHolder' at the terminating null character and return it...

        GetUserName = sHolder.Substring(0, sHolder.IndexOf(Chr(0)))


    End Function



    ''' <summary>
    ''' Turns a packed colour integer, red in the lowest byte as ConvertRGBToLong builds it, into an
    ''' opaque Color. Example: 255 + 128*256 = 33023 gives R=255, G=128, B=0.
    ''' </summary>
    Public Function ConvertLongToColor(ByVal value As Long) As Color
        ' Covert long value to Color
        Dim red As Byte
        Dim green As Byte
        Dim blue As Byte
        ConvertLongToRGB(value, red, green, blue)
        ' create the color
        Dim result As Color = Color.FromArgb(red, green, blue)
        Return result

    End Function
    ''' <summary>
    ''' Splits Value into three bytes, red lowest. For 33023: R = 33023 Mod 256 = 255, G =
    ''' Int(33023/256) = 128, Mod 256 = 128, B = Int(33023/65536) = 0. The final Mod 256 discards
    ''' any bits above the third byte.
    ''' </summary>
    Public Sub ConvertLongToRGB(ByVal Value As Long, ByRef R As Byte, ByRef G As Byte, ByRef B As Byte)
        '   no paramarray
        R = Value Mod 256
        G = Int(Value / 256) Mod 256
        B = Int(Value / 256 / 256) Mod 256
    End Sub


    ''' <summary>
    ''' Packs in the order blue*65536 + green*256 + red, the inverse of ConvertLongToRGB; R=255,
    ''' G=128, B=0 gives 33023. A component above 255 spills into the next byte up.
    ''' </summary>
    Public Function ConvertRGBToLong(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer) As Long
        ' Method 2  - arithmetic operations
        Dim theColor As Long

        theColor = B * &H10000 + G * &H100 + R
        ConvertRGBToLong = theColor

    End Function

    ''' <summary>
    ''' Same blue-high, red-low packing as ConvertRGBToLong, read from a Color; the alpha channel is
    ''' dropped.
    ''' </summary>
    Public Function ConvertColorToLong(ByVal icolor As Color) As Long
        ' Method 2  - arithmetic operations
        Dim theColor As Long
        '   backward conversion
        '   Not recommended if the original system used BGR instead of RGB
        theColor = icolor.B * &H10000 + icolor.G * &H100 + icolor.R
        ConvertColorToLong = theColor

    End Function


    ''' <summary>
    ''' Round-trips through the packed integer, so R, G and B come back equal to the Color's own
    ''' red, green and blue.
    ''' </summary>
    Public Sub ConvertColorToRGB(ByVal icolor As Color, ByRef R As Byte, ByRef G As Byte, ByRef B As Byte)
        '   no paramarray
        Dim Value As Long
        Value = ConvertColorToLong(icolor)
        ConvertLongToRGB(Value, R, G, B)
    End Sub


    ''' <summary>
    ''' Parameters are untyped and Option Strict is Off, so they travel as Object and are combined
    ''' late-bound. iAngle is in radians, counter-clockwise from +x. Example: angle PI/2, origin (1,
    ''' 2), radius 3 gives (1, 5) up to floating rounding.
    ''' </summary>
    Public Sub Get_XY_PolarSystem(iAngle, x0, y0, iRadius, ByRef xi, ByRef yi)
        'input : iAngle (rad), x0, y0 (origin coordinate input), radius of circle.
        'output : xi, yi (x,y coordinate in polar system)

        xi = x0 + iRadius * Math.Cos(iAngle)
        yi = y0 + iRadius * Math.Sin(iAngle)

    End Sub


    ''' <summary>
    ''' Steps dds from point 1 toward point 2 using the unit direction cosines. dds is not clipped,
    ''' so a negative value or one beyond the segment length lands on the line's extension. Example:
    ''' (0,0) to (3,4) with dds = 2.5: distance 5, cosines 0.6 and 0.8, result (1.5, 2).
    ''' </summary>
    Public Function Node_bw_2points_Point(x11 As Single, y11 As Single, x22 As Single, y22 As Single, dds As Single) As System.Drawing.PointF
        'Get a node interval dd on the line by the coordinate of two node 1 & 2
        Dim distance As Single
        Dim xCos, yCos, x0, y0 As Single

        distance = get_distance_two_points(x11, y11, x22, y22)
        xCos = (x22 - x11) / distance
        yCos = (y22 - y11) / distance

        Node_bw_2points_Point = New System.Drawing.PointF

        x0 = x11 + dds * xCos
        y0 = y11 + dds * yCos
        Node_bw_2points_Point.X = x0
        Node_bw_2points_Point.Y = y0


    End Function

    ''' <summary>
    ''' Places a point relative to point 1 in a local frame whose axis runs toward point 2: dds
    ''' along that axis and ddP across it, with positive ddP to the left of the 1-to-2 direction.
    ''' Example: (0,0) to (10,0), dds = 4, ddP = 2 gives (4, 2). getParallelLine and the
    ''' tendon-offset routine use this for sideways shifts.
    ''' </summary>
    Public Sub node_bw_2pointsY(x11 As Single, y11 As Single, x22 As Single, y22 As Single, dds As Single, ddP As Single, ByRef xn11 As Single, ByRef yn11 As Single)

        'get coordinate of node 1; with respect to node 2, (at distance dds & at angle ddp from line 1-2)

        Dim xb, yb, distance, xCos, yCos As Single
        Dim t1, t2 As Single


        distance = get_distance_two_points(x11, y11, x22, y22)

        ' Coincident points have no direction, so point 1 is returned unchanged instead of
        ' dividing by zero.
        If distance <= 0 Then
            xn11 = x11
            yn11 = y11
            Exit Sub
        End If

        xCos = (x22 - x11) / distance
        yCos = (y22 - y11) / distance

        ' t1 and t2 rotate the local offset (dds, ddP) by the line direction: x = dds*cos -
        ' ddP*sin and y = dds*sin + ddP*cos.
        t1 = dds * xCos - ddP * yCos
        xn11 = x11 + t1


        t2 = dds * yCos + ddP * xCos
        yn11 = y11 + t2

        Exit Sub

    End Sub



    ''' <summary>
    ''' Euclidean distance in Single precision; (0,0) to (3,4) gives 5. Most tolerance tests in this
    ''' module compare sums of these distances.
    ''' </summary>
    Public Function get_distance_two_points(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As Single
        'define distance of two point
        Dim t1 As Single
        t1 = 0
        t1 = Math.Sqrt(Math.Pow(x1 - x2, 2) + Math.Pow(y1 - y2, 2))


        ' A result whose text form is "NaN" is replaced by 0, so tolerance comparisons downstream
        ' see 0 instead of NaN.
        If LTrim(t1.ToString) = "NaN" Then t1 = 0 ' if points are equals, return 0

        get_distance_two_points = t1

    End Function

    ''' <summary>
    ''' Same placement as Node_bw_2points_Point, with the coordinates returned through ByRef
    ''' arguments. The curved-tendon walk uses it to place a point dds along one polygon leg.
    ''' </summary>
    Public Sub node_bw_2points(ByVal x11 As Single, ByVal y11 As Single, ByVal x22 As Single, ByVal y22 As Single, ByVal dds As Single, ByRef xn11 As Single, ByRef yn11 As Single)
        'this function get a node interval dd on the line by the coordinate of two node 1 & 2
        Dim distance As Single
        Dim xCos, yCos As Single

        distance = get_distance_two_points(x11, y11, x22, y22)
        xCos = (x22 - x11) / distance
        yCos = (y22 - y11) / distance
        xn11 = x11 + dds * xCos
        yn11 = y11 + dds * yCos

    End Sub

    ''' <summary>
    ''' Treats the tendon as a polyline through its corners x(1..ncorner), y(1..ncorner) and finds
    ''' the leg that contains arc length dis, summing finished leg lengths in dd. Example: corners
    ''' (0,0), (3,0), (3,4) with dis = 5: leg 1 spans 0..3, so dd becomes 3; leg 2 spans 3..7 and
    ''' the point lies 2 along it, at (3, 2). When dis is negative or beyond the total length no leg
    ''' matches, and xout, yout keep their incoming values.
    ''' </summary>
    Public Sub Node_bw_2Points_CurvedTendon(iTnd As Integer, dis As Single, ByRef xout As Single, ByRef yout As Single)
        'determine the xy-coor. of a point on a curved tendon at distance dis from the start point
        Dim x11, y11, x22, y22 As Single
        Dim dd, p1, xa, ya, xb, yb, a As Single

        x11 = Val(TENDONS(iTnd).x1)
        y11 = Val(TENDONS(iTnd).y1)
        x22 = Val(TENDONS(iTnd).x2)
        y22 = Val(TENDONS(iTnd).y2)


        dd = 0
        For i = 1 To TENDONS(iTnd).ncorner - 1
            p1 = 0
            xa = TENDONS(iTnd).x(i)
            ya = TENDONS(iTnd).y(i)
            xb = TENDONS(iTnd).x(i + 1)
            yb = TENDONS(iTnd).y(i + 1)

            a = get_distance_two_points(xa, ya, xb, yb)
            ' The ZERO tolerance lets a dis equal to the end of a leg resolve to that leg's end
            ' point, so the last corner of the tendon can be reached.
            If (dis >= dd And (dis < (dd + a) Or Math.Abs(dis - dd - a) <= ZERO)) Then
                node_bw_2points(xa, ya, xb, yb, dis - dd, xout, yout)
                Exit Sub

            Else
                dd = dd + a
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Runs the same leg search as Node_bw_2Points_CurvedTendon, then offsets the found point by dV
    ''' perpendicular to the leg it lies on, positive to the left of the tendon's direction, through
    ''' node_bw_2pointsY.
    ''' </summary>
    Public Sub Node_bw_2Points_CurvedTendonY(iTnd As Integer, dis As Single, dV As Single, ByRef xout As Single, ByRef yout As Single)
        'determine the xy-coor. of a point on a curved tendon at distance dis from the start point with vertical distance dV
        Dim x11, y11, x22, y22 As Single
        Dim dd, p1, xa, ya, xb, yb, a As Single

        x11 = Val(TENDONS(iTnd).x1)
        y11 = Val(TENDONS(iTnd).y1)
        x22 = Val(TENDONS(iTnd).x2)
        y22 = Val(TENDONS(iTnd).y2)


        dd = 0
        For i = 1 To TENDONS(iTnd).ncorner - 1
            p1 = 0
            xa = TENDONS(iTnd).x(i)
            ya = TENDONS(iTnd).y(i)
            xb = TENDONS(iTnd).x(i + 1)
            yb = TENDONS(iTnd).y(i + 1)


            a = get_distance_two_points(xa, ya, xb, yb)
            ' Same end-of-leg tolerance as the unoffset walk, so both routines choose the same leg
            ' for a given dis.
            If (dis >= dd And (dis < (dd + a) Or Math.Abs(dis - dd - a) <= ZERO)) Then
                node_bw_2pointsY(xa, ya, xb, yb, dis - dd, dV, xout, yout)
                Exit Sub

            Else
                dd = dd + a
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Shows i as a percentage of iMax; i = 3 and iMax = 8 give 37.5, stored as 38 because Integer
    ''' conversion rounds half to even. When the percentage is below the previous call's value, the
    ''' bar is first set to 0. With the default 0..100 bar range, i has to stay within 0..iMax,
    ''' because ProgressBar.Value throws outside its range.
    ''' </summary>
    Public Sub ProgressBarUpdate(ByVal i As Integer, ByVal iMax As Integer, ByRef iprogressbar As ProgressBar)

        DOS_PROG = i / iMax * 100

        If DOS_PROG < DOS_PROG_OLD Then
            iprogressbar.Value = 0
        End If

        iprogressbar.Value = DOS_PROG
        DOS_PROG_OLD = DOS_PROG


    End Sub
    ''' <summary>
    ''' Returns the four corners of an a2 by b2 rectangle centred at (Gx, Gy) and rotated Angle
    ''' degrees counter-clockwise. In the rectangle's own axes the corners are taken in the order
    ''' (+a/2, +b/2), (-a/2, +b/2), (-a/2, -b/2), (+a/2, -b/2), so they run around the outline
    ''' without crossing. Example: centre (0,0), a2 = 4, b2 = 2, Angle = 0 gives (2,1), (-2,1),
    ''' (-2,-1), (2,-1).
    ''' </summary>
    Public Sub column_angle(Gx, Gy, a2, b2, Angle, ByRef xx1, ByRef yy1, ByRef xx2, ByRef yy2, ByRef xx3, ByRef yy3, ByRef xx4, ByRef yy4)

        Dim angleRad, halfA, halfB As Single
        angleRad = Angle * Math.PI / 180

        halfA = a2 / 2
        halfB = b2 / 2

        xx1 = Gx + halfA * Math.Cos(angleRad) - halfB * Math.Sin(angleRad)
        yy1 = Gy + halfA * Math.Sin(angleRad) + halfB * Math.Cos(angleRad)

        xx2 = Gx - halfA * Math.Cos(angleRad) - halfB * Math.Sin(angleRad)
        yy2 = Gy - halfA * Math.Sin(angleRad) + halfB * Math.Cos(angleRad)

        xx3 = Gx - halfA * Math.Cos(angleRad) + halfB * Math.Sin(angleRad)
        yy3 = Gy - halfA * Math.Sin(angleRad) - halfB * Math.Cos(angleRad)

        xx4 = Gx + halfA * Math.Cos(angleRad) + halfB * Math.Sin(angleRad)
        yy4 = Gy + halfA * Math.Sin(angleRad) - halfB * Math.Cos(angleRad)


    End Sub

    ''' <summary>
    ''' Spreads sample points over a wall strip of thickness tt centred on segment 1-2. Each point
    ''' sits at the centre of one cell of a subN_width by subN_height grid, and cellA is the area of
    ''' one cell. Points are built in a local frame (x across the thickness, y along the length,
    ''' origin at the wall midpoint) and then rotated and moved into place. WP must be a 1-based (n,
    ''' 2) array with room for Nwp = 4*dx1*dy1 rows.
    ''' </summary>
    Public Sub get_Wall_Points(x1, y1, x2, y2, tt, subN_width, subN_height, ByRef Nwp, ByRef WP, ByRef cellA)
        'Nwp as number of whole walls
        Dim wt As Single
        Dim hh, Cx, Cy, xLocal, yLocal, dx, dy, idx As Single
        Dim dx1, dy1, i, k0, j, k1, k3, k4 As Integer

        hh = get_distance_two_points(x1, y1, x2, y2)
        ' Example: a wall from (0,0) to (2,0) with tt = 0.2 and a 2 by 4 grid gives cellA = (2/4)
        ' * 0.2/2 = 0.05.
        cellA = (hh / subN_height) * tt / subN_width
        Cx = (x1 + x2) / 2
        Cy = (y1 + y2) / 2
        dy = (y2 - y1) / tt
        dx = (x2 - x1) / tt
        ' A vertical wall keeps wt = 0, because its length already runs along the local y axis.
        ' Otherwise wt = slope angle - PI/2 turns local +y onto the wall direction.
        If dx = 0 Then
            wt = 0
        Else
            wt = Math.Atan(dy / dx)
            wt = wt - Math.PI / 2
        End If

        ' Only one quarter of the grid is generated and then mirrored. Storing the halves in
        ' Integers rounds half to even, so 2 gives 1, and both 3 and 5 give 2.
        dx1 = subN_width / 2
        dy1 = subN_height / 2

        k0 = 0
        ' First quadrant: cell centres across half the thickness at (tt/2)/dx1*(j - 0.5) and along
        ' half the length at (hh/2)/dy1*(i - 0.5). For the example wall these are (0.05, 0.25) and
        ' (0.05, 0.75).
        For j = 1 To dx1
            For i = 1 To dy1
                k0 = k0 + 1
                WP(k0, 1) = (tt / 2) / (2 * dx1) * (2 * j - 1) ' thickness direction
                WP(k0, 2) = hh / 2 / (2 * dy1) * (2 * i - 1) ' length direction
            Next i
        Next j

        ' The three blocks below copy the first quadrant with the thickness sign flipped, then
        ' both signs flipped, then the length sign flipped. They fill rows k0+1 to 4*k0.
        For k1 = 1 To k0
            WP(k0 + k1, 1) = -WP(k1, 1) ' Right Face
            WP(k0 + k1, 2) = WP(k1, 2)
        Next k1


        k3 = 2 * k0
        For k1 = 1 To k0
            WP(k3 + k1, 1) = -WP(k1, 1) '' Left face
            WP(k3 + k1, 2) = -WP(k1, 2)
        Next k1

        k3 = 3 * k0
        For k1 = 1 To k0
            WP(k3 + k1, 1) = WP(k1, 1) ' lower face
            WP(k3 + k1, 2) = -WP(k1, 2)
        Next k1

        Nwp = 4 * k0
        ' Rotating by wt and shifting to the midpoint puts every point in global coordinates. For
        ' the horizontal example wt = -PI/2 maps (x, y) to (y + 1, -x), so (0.05, 0.25) becomes
        ' (1.25, -0.05).
        For k1 = 1 To Nwp
            xLocal = WP(k1, 1)
            yLocal = WP(k1, 2)


            WP(k1, 1) = RotateX(xLocal, yLocal, wt, Cx, Cy)
            WP(k1, 2) = RotateY(xLocal, yLocal, wt, Cx, Cy)

        Next k1


    End Sub
    ''' <summary>
    ''' x component of rotating (X, Y) counter-clockwise by w radians and then shifting by (a, b); b
    ''' does not enter the x result.
    ''' </summary>
    Public Function RotateX(ByVal X As Single, ByVal Y As Single, ByVal w As Single, ByVal a As Single, ByVal b As Single) As Single
        'Matrix multiplication for rotation and translation along x & y axes
        RotateX = X * Math.Cos(w) - Y * Math.Sin(w) + a
    End Function
    ''' <summary>
    ''' y component of the same rotation and shift. Together with RotateX, (1, 0) rotated by PI/2
    ''' maps to (a, 1 + b).
    ''' </summary>
    Public Function RotateY(ByVal X As Single, ByVal Y As Single, ByVal w As Single, ByVal a As Single, ByVal b As Single) As Single
        'Matrix multiplication for rotation and translation along x & y axes
        RotateY = X * Math.Sin(w) + Y * Math.Cos(w) + b
    End Function
    ''' <summary>
    ''' Drops a perpendicular from (xb, yb) onto the infinite line through points 1 and 2. u is the
    ''' cross product of the line direction (xo, yo) with the vector to the point, so t = -u / |d|²
    ''' moves the point along (-yo, xo) by exactly its signed distance. Example: line (0,0)-(4,0)
    ''' and point (1,3): u = 12, t = -0.75, foot (1, 0), d4 = 3, and 1 + 3 = 4 = L, so on_line = 1.
    ''' </summary>
    Public Sub closest_point_to_line(xb As Single, yb As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, ByRef x0 As Single, ByRef y0 As Single, ByRef d4 As Single, ByRef on_line As Integer)

        'coordinate of pint x0,y0
        'this function get the coordinate of the closest point to a given line
        'x1,y1,x2,y2 is line 1-2; xb,yb is the given point; the function return x0 and y0 and d4 (distance between point xb, yb and x0, y0
        ' if the closest point lies on the given line, on_line = 1; otherwise, on_line = 0


        Dim L, t, dd, xo, yo, r1, u, s, d1, d2, c As Single
        Dim w14 As Single
        Dim i As Integer

        on_line = 0

        xo = x2 - x1
        yo = y2 - y1
        u = (x2 - x1) * (yb - y1) - (y2 - y1) * (xb - x1)


        ' A zero-length line defines no direction, so x0, y0 and d4 keep their incoming values and
        ' on_line stays 0.
        If (Math.Pow(xo, 2) + Math.Pow(yo, 2)) = 0 Then

        Else
            t = -u / (Math.Pow(xo, 2) + Math.Pow(yo, 2))
            x0 = xb - t * yo
            y0 = yb + t * xo

            'distance line12 & distance
            L = get_distance_two_points(x1, y1, x2, y2)
            'distance from x1 y1 to x0 y0
            r1 = get_distance_two_points(x1, y1, x0, y0)
            'distance from x2 y2 to x0 y0
            u = get_distance_two_points(x2, y2, x0, y0)
            s = r1 + u

            ' u now holds the distance from point 2 to the foot. The foot is between the end
            ' points exactly when r1 + u equals L; a foot past either end makes the sum larger.
            If Math.Abs(s - L) < ZERO Then on_line = 1

            d4 = get_distance_two_points(xb, yb, x0, y0)
        End If



    End Sub

    ''' <summary>
    ''' Shifts the elements after index one place left over it and clears the last slot to its
    ''' default, so the array keeps its length. Example: {a, b, c, d} with index 1 becomes {a, c, d,
    ''' Nothing}; UBound(arr) - index = 2 elements move. Arrays of rank other than 1 are rejected
    ''' with ArgumentException.
    ''' </summary>
    Public Sub ArrayDeleteElement(arr As Array, index As Integer)
        If (arr.Rank <> 1) Then
            Throw New ArgumentException("Invalid Rank")
        End If
        System.Array.Copy(arr, index + 1, arr, index, UBound(arr) - index)
        System.Array.Clear(arr, arr.Length - 1, 1)

    End Sub

    '/// <summary>
    '/// Inserts an element into a one-dimensional array by index.
    '/// </summary>
    Public Sub ArrayInsertElement(arr As Array, index As Integer, Optional newValue As Object = Nothing)
        ' Shifts elements from index onward one place right, dropping the last one, then writes
        ' newValue at index; the length is unchanged. Example: {a, b, c, d}, index 1, x gives {a,
        ' x, b, c}. Array.Copy handles the overlapping source and destination within one array
        ' correctly.
        Array.Copy(arr, index, arr, index + 1, (arr.Length - index) - 1)
        arr.SetValue(newValue, index)
    End Sub


    ''' <summary>
    ''' Area test: the point is inside when the three triangles it forms with the sides add up to
    ''' the whole triangle's area within ZERO/10, since a point outside makes the sum larger. A
    ''' point on an edge gives one zero sub-area and still matches, so edges count as inside.
    ''' Example: triangle (0,0), (4,0), (0,4) has area 8; point (1,1) gives 4 + 2 + 2 = 8, so it is
    ''' inside.
    ''' </summary>
    Public Sub PointInsideTriangle(xc As Single, yc As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single, ByRef IsInside As Boolean)
        'OK! this function calculate the area of triangle, then get the area of
        'triangles l23d, l13d, l12d and compares their sum with area123

        'x3,y3 is center of polygone & x1,y1; x2,y2 is in circumference
        'IsInside As Boolean depends on xc,yc is in polygon or not


        Dim aa, bb, cc, dd, area123, Area123_Float As Single

        IsInside = False
        Area123 = AreaTriangleXYAbs(x1, y1, x2, y2, x3, y3)
        ' A triangle of area at most ZERO is treated as degenerate and reports outside for every
        ' point.
        If Area123 <= ZERO Then Exit Sub


        aa = AreaTriangleXYAbs(xc, yc, x2, y2, x3, y3) ' l23d
        cc = AreaTriangleXYAbs(x1, y1, xc, yc, x3, y3) ' l13d
        dd = AreaTriangleXYAbs(x1, y1, x2, y2, xc, yc) ' l12d

        bb = aa + cc + dd

        If Math.Abs(Area123 - bb) < ZERO / 10 Then IsInside = True

        Exit Sub

    End Sub


    ''' <summary>
    ''' Horizontal-ray crossing test run on three scan lines at y - 10*ZERO, y and y + 10*ZERO. A
    ''' scan line counts as "inside" when the edge crossings both right and left of the point are
    ''' odd, and the point is inside when at least two of the three scan lines agree. A scan line
    ''' that passes exactly through a vertex can miscount, and this vote outweighs that one line.
    ''' Example: square (0,0), (4,0), (4,4), (0,4) and point (1,1): on each scan line the right edge
    ''' crosses at x = 4 and the left edge at x = 0, one crossing on each side, so all three vote
    ''' inside. includeEdge then adjusts the result for boundary points.
    ''' </summary>
    Public Sub CheckPointInsideClosedPolygon(xin As Single, yin As Single, N_polygon_corner As Integer, polygonArray As Single(,), ByRef iReturn As Boolean, ByRef onedge As Integer, ByRef ierr As Integer, Optional includeEdge As Integer = 1)
        ' by using ray tracing method
        ' inputs:Xin,Yin,N_polygon_corner,polygonArray(3,N_polygon_corner)
        'outputs: iReturn as Boolean, iErr As Integer
        ' if Pont(Xin,Yin) is inside N_polygon_corner, iReturn = True# & iErr=0
        ' if Pont(Xin,Yin) is OUT of N_polygon_corner, iReturn = False# & iErr=0
        ' if Pont(Xin,Yin) Is ON the edge, iReturn = True & iErr = 1
        'Onedge = 1 means that the point lies on the edge. NOTE : if on edge, always iReturn is True
        'OnEdge = 0 mean that the point lies inside the polygon (not on the edge);
        ' if onedge = 0 then iReturn may be True or False

        'NOTE: if includeEdge =1, iReturn = True#, includeEdge = 0, iReturns False
        'NOTE: iReturn = True when point is on edge and includeEdge = 1

        ' x3,y3 is center of polygone & x1,y1; x2,y2 is in circumference
        'IsInside As Boolean depends on xc,yc is in polygon or not


        Dim AreaNew, AreaOld, AreaPolygon2, AreaPN As Single

        Dim x, y, x1, y1, x2, y2, y0, distP, x0, ymin, ymax, xp12, c As Single
        Dim i, j As Integer
        Dim ip, jp, NCross, NCross_X_equal_x As Integer
        Dim AreaPL As Single()
        Dim OnLine As Boolean


        ' With no corners the routine returns before touching iReturn, onedge or ierr, so they
        ' keep the caller's values.
        If (N_polygon_corner = 0) Then Exit Sub

        ierr = 0
        iReturn = False

        onedge = 0


        x = xin
        y = yin

        Dim NNi(3) As Integer
        Dim NNj(3) As Integer


        For j = 1 To 3
            NNi(j) = 0
            NNj(j) = 0
        Next j


        ' Edge i runs from corner i to corner i+1, and the last edge closes back to corner 1.
        For i = 1 To N_polygon_corner


            x1 = polygonArray(i, 1)
            y1 = polygonArray(i, 2)


            If (i < N_polygon_corner) Then
                x2 = polygonArray(i + 1, 1)
                y2 = polygonArray(i + 1, 2)
            Else
                x2 = polygonArray(1, 1)
                y2 = polygonArray(1, 2)
            End If

            distP = get_distance_two_points(x1, y1, x2, y2)
            ' Zero-length edges, such as a repeated closing corner, add no crossings.
            If distP <= ZERO Then GoTo Last_i


            ' Swapping so that y1 <= y2 lets a single range test and intercept formula serve edges
            ' of either direction.
            If (y1 > y2) Then
                c = y1
                y1 = y2
                y2 = c
                c = x1
                x1 = x2
                x2 = c
            End If

            ymin = y - ZERO * 10
            For j = 1 To 3


                ' Horizontal edges are skipped; their neighbouring edges supply the crossings at
                ' that height.
                If ((y2 - y1) > 0#) Then


                    If (ymin > (y1 - ZERO) And ymin < (y2 + ZERO)) Then
                        ' find intercept of line and line parallel to x axis thru ymin
                        x0 = x1 + (x2 - x1) * (ymin - y1) / (y2 - y1)

                        'determine if intercept is + or - x-wise
                        If ((x - ZERO) < x0) Then NNi(j) = NNi(j) + 1
                        ' Both counters widen the comparison by ZERO, so an intercept within ZERO
                        ' of the point counts on both sides and marks the point as lying on that
                        ' edge.
                        If ((x + ZERO) > x0) Then NNj(j) = NNj(j) + 1
                    End If

                End If

                ymin = ymin + ZERO * 10
            Next j


Last_i:     Next i


        'determine if inside or outside
        'even if N-S intercepts is odd, if outside values will possibly evaluate to even
        NCross = 0
        For i = 1 To 3

            If NNi(i) > 0 Then
                ' A scan line votes only when both side counts are odd. With the square example,
                ' NNi = NNj = 1 on every line, giving NCross = 3.
                If Int(NNi(i) / 2) <> NNi(i) / 2 And Int(NNj(i) / 2) <> NNj(i) / 2 Then
                    NCross = NCross + 1
                End If


            End If
        Next i


        ReDim AreaPL(N_polygon_corner)

        ' At least two of the three votes are needed; a single vote is treated as outside.
        If NCross >= 2 Then

            iReturn = True

            ' For includeEdge = 0 a point found inside is checked against the boundary. If the
            ' edge-to-point triangles sum to the polygon area, the point is inside or on an edge,
            ' and a near-zero triangle means it lies on that edge.
            If includeEdge = 0 Then

                ' AreaPolygon writes the area into AreaPolygon2 and also overwrites distP, AreaNew
                ' and AreaOld, which serve only as scratch outputs here.
                AreaPolygon(N_polygon_corner, polygonArray, 1, AreaPolygon2, distP, AreaNew, AreaOld)

                AreaPN = 0
                For ip = 1 To N_polygon_corner

                    x1 = polygonArray(ip, 1)
                    y1 = polygonArray(ip, 2)


                    If ip < N_polygon_corner Then
                        x2 = polygonArray(ip + 1, 1)
                        y2 = polygonArray(ip + 1, 2)
                    Else
                        x2 = polygonArray(1, 1)
                        y2 = polygonArray(1, 2)
                    End If


                    AreaPL(ip) = AreaTriangleXYAbs(x1, y1, x2, y2, xin, yin)

                    AreaPN = AreaPN + AreaTriangleXYAbs(x1, y1, x2, y2, xin, yin)
                Next ip

                If Math.Abs(AreaPolygon2 - AreaPN) <= ZERO Then
                    iReturn = True

                    x1 = polygonArray(1, 1)
                    y1 = polygonArray(1, 2)
                    x2 = polygonArray(N_polygon_corner, 1)
                    y2 = polygonArray(N_polygon_corner, 2)

                    ' When the first and last corners are the same point the closing edge has zero
                    ' length, so its triangle is left out of the on-edge check.
                    If x1 = x2 And y1 = y2 Then
                        For ip = 1 To N_polygon_corner - 1
                            If AreaPL(ip) <= ZERO Then
                                iReturn = False
                                onedge = 1
                                Exit Sub

                            End If
                        Next ip
                    Else
                        For ip = 1 To N_polygon_corner
                            If AreaPL(ip) <= ZERO Then
                                iReturn = False
                                onedge = 1
                                Exit Sub

                            End If
                        Next ip
                    End If

                End If
            End If

        Else

            iReturn = False

            ' For includeEdge = 1 a point the ray test rejected is still accepted when it lies on
            ' an edge within ZERO/100, and onedge is set to 1.
            If includeEdge = 1 Then
                OnLine = False
                CheckPointOnClosedPolygonEdge(xin, yin, N_polygon_corner, polygonArray, OnLine)
                If OnLine Then
                    iReturn = True
                    onedge = 1
                Else

                End If

            Else

            End If

        End If

    End Sub

    ''' <summary>
    ''' Walks every edge, including the closing edge from the last corner to the first, and stops at
    ''' the first one where PointOnLineStrict returns 1 or 2. That means the point lies on the
    ''' segment, its end points included, within ZERO/100.
    ''' </summary>
    Public Sub CheckPointOnClosedPolygonEdge(xin As Single, yin As Single, N_polygon_corner As Integer, polygonArray As Single(,), ByRef iReturn As Boolean)
        'NOTE: iReturn = True when point is on edge

        Dim x1, y1, x2, y2, D10 As Single

        iReturn = False

        Dim D_corner As Single()
        Dim MLineSide As Integer

        ReDim D_corner(N_polygon_corner)

        Dim i As Integer

        For i = 1 To N_polygon_corner


            x1 = polygonArray(i, 1)
            y1 = polygonArray(i, 2)


            If (i < N_polygon_corner) Then
                x2 = polygonArray(i + 1, 1)
                y2 = polygonArray(i + 1, 2)
            Else
                x2 = polygonArray(1, 1)
                y2 = polygonArray(1, 2)
            End If


            PointOnLineStrict(xin, yin, x1, y1, x2, y2, MLineSide)

            If MLineSide > 0 Then
                iReturn = True
                Exit Sub
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Puts the four corners into the 1-based (corner, x|y) layout and reuses the closed-polygon
    ''' edge test. Any quadrilateral works, provided its corners are given in order around the
    ''' outline.
    ''' </summary>
    Public Sub PointOnRectangularBox(xc As Single, yc As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single, x4 As Single, y4 As Single, ByRef Onedge As Boolean)
        'NOTE: iReturn = True when point is on edge

        Onedge = False


        Dim N1 As Integer = 4
        Dim p11(N1, 2) As Single
        p11(1, 1) = x1
        p11(1, 2) = y1
        p11(2, 1) = x2
        p11(2, 2) = y2
        p11(3, 1) = x3
        p11(3, 2) = y3
        p11(4, 1) = x4
        p11(4, 2) = y4
        CheckPointOnClosedPolygonEdge(xc, yc, N1, p11, Onedge)


    End Sub
    ''' <summary>
    ''' Collinear-and-between test by distances: s1 + s2 equals the segment length rs within
    ''' tolerance only for points on the segment. As the code sets them, the result is -1 off the
    ''' segment, 1 on it but within tolerance of an end point, and 2 on it and farther than
    ''' tolerance from both ends. Example: segment (0,0)-(4,0) and point (1,0): 1 + 3 = 4 gives 1,
    ''' and both distances exceed the tolerance, so the result is 2.
    ''' </summary>
    Public Sub PointOnLine(tolerance As Single, x As Single, y As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, ByRef onLine As Integer)
        'onLine = -1 means on line but not on end points of line
        'onLine = 1 means on the line exactly
        'onLine = 2 means on the line exactly or on end points of line

        Dim rs, s1, s2 As Single

        onLine = -1

        rs = get_distance_two_points(x1, y1, x2, y2)
        s1 = get_distance_two_points(x1, y1, x, y)
        s2 = get_distance_two_points(x2, y2, x, y)

        If Math.Abs(s1 + s2 - rs) <= tolerance Then onLine = 1


        If onLine = 1 Then
            If s1 > tolerance And s2 > tolerance Then onLine = 2

        End If

    End Sub
    ''' <summary>
    ''' Same result codes as PointOnLine, with the tolerance fixed at ZERO/100; the closed-polygon
    ''' edge test relies on it.
    ''' </summary>
    Public Sub PointOnLineStrict(x As Single, y As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, ByRef onLine As Integer)
        'onLine = -1 means on line but not on end points of line
        'onLine = 1 means on the line exactly
        'onLine = 2 means on the line exactly or on end points of line

        Dim rs, s1, s2 As Single

        onLine = -1

        rs = get_distance_two_points(x1, y1, x2, y2)
        s1 = get_distance_two_points(x1, y1, x, y)
        s2 = get_distance_two_points(x2, y2, x, y)

        If Math.Abs(s1 + s2 - rs) <= ZERO / 100 Then onLine = 1


        If onLine = 1 Then
            If s1 > ZERO / 100 And s2 > ZERO / 100 Then onLine = 2

        End If

    End Sub


    ''' <summary>
    ''' Computes the signed area as a fan of triangles (1, i, i+1) from the first vertex. Triangles
    ''' that fall outside a non-convex polygon carry the opposite sign and cancel, so the total is
    ''' right for any simple polygon. The centroid is the area-weighted mean of the triangle
    ''' centroids. Example: square (0,0), (2,0), (2,2), (0,2) gives two triangles of area 2 with
    ''' centroids (4/3, 2/3) and (2/3, 4/3), so the area is 4 and the centroid (1, 1).
    ''' </summary>
    Public Sub AreaPolygon(VertexNo As Integer, vertexArray As Single(,), thPolygon As Single, ByRef pArea As Single, ByRef pVolume As Single, ByRef xc As Single, ByRef yc As Single)
        'x1, y1: coord. of the vertex NO. i
        'x2, y2: coord. of the vertex NO. i+1



        Dim x1, y1, x2, y2, area As Single
        Dim xSum, ySum As Single
        Dim i As Integer


        ' With no vertices every output keeps the caller's value.
        If VertexNo = 0 Then Exit Sub

        pArea = 0.0
        xSum = 0.0
        ySum = 0.0


        x1 = vertexArray(1, 1)
        y1 = vertexArray(1, 2)


        For i = 2 To VertexNo - 1

            x2 = vertexArray(i, 1)
            y2 = vertexArray(i, 2)


            area = AreaTriangleXYSign(x1, y1, x2, y2,
                                      vertexArray(i + 1, 1), vertexArray(i + 1, 2))

            xSum = xSum + area * (x1 + x2 + vertexArray(i + 1, 1)) / 3
            ySum = ySum + area * (y1 + y2 + vertexArray(i + 1, 2)) / 3
            pArea = pArea + area

        Next i


        ' The centroid divides by the signed area, so orientation cancels out. When the area is
        ' zero, as with fewer than three vertices or collinear points, xc and yc keep their
        ' incoming values.
        If pArea <> 0 Then
            xc = xSum / pArea
            yc = ySum / pArea
        End If

        ' pVolume is assigned only for a positive thickness; otherwise it keeps its incoming
        ' value, which is still passed through Abs below.
        If thPolygon > 0 Then pVolume = thPolygon * pArea


        ' Absolute values are taken after the centroid step, so a clockwise polygon still reports
        ' positive area and volume.
        pArea = Math.Abs(pArea)
        pVolume = Math.Abs(pVolume)

        Exit Sub

    End Sub


    ''' <summary>
    ''' Signed area of mesh element i from the first three node numbers in ELM_NODE and the
    ''' coordinates in NODE_XY; it is positive when the nodes run counter-clockwise. The result is 0
    ''' when NELEMENT is 0 or when reading the tables throws, because the Try absorbs the exception.
    ''' With no As clause the Single is returned as Object. Example: nodes (0,0), (2,0), (0,2) give
    ''' 2.
    ''' </summary>
    Public Function AreaTriangleElmSign(i As Integer)

        Dim x1, y1, x2, y2, x3, y3, Area As Single

        Area = 0

        If NELEMENT > 0 Then

            Try
                x1 = NODE_XY(ELM_NODE(i, 1)).X
                y1 = NODE_XY(ELM_NODE(i, 1)).Y
                x2 = NODE_XY(ELM_NODE(i, 2)).X
                y2 = NODE_XY(ELM_NODE(i, 2)).Y
                x3 = NODE_XY(ELM_NODE(i, 3)).X
                y3 = NODE_XY(ELM_NODE(i, 3)).Y

                Area = 0.5 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))

            Catch ex As Exception

            End Try

        End If

        Return Area


    End Function

    ''' <summary>
    ''' Magnitude of the element's area, the same whichever way its nodes are ordered.
    ''' </summary>
    Public Function AreaTriangleElmAbs(i As Integer)

        Dim x1, y1, x2, y2, x3, y3, Area As Single

        Area = Math.Abs(AreaTriangleElmSign(i))

        Return Area


    End Function

    ''' <summary>
    ''' Shoelace formula for one triangle: positive for counter-clockwise points, negative for
    ''' clockwise, 0 for collinear. Example: (0,0), (2,0), (0,2) gives 2, and swapping the last two
    ''' points gives -2. The polygon fan, the clockwise test and the element areas all build on this
    ''' sign.
    ''' </summary>
    Public Function AreaTriangleXYSign(x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single) As Single

        Dim Area As Single

        Area = 0

        Try
            Area = 0.5 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))

        Catch ex As Exception

        End Try


        Return Area


    End Function
    ''' <summary>
    ''' Unsigned form of the same formula; the point-in-triangle and on-edge checks compare these
    ''' magnitudes against tolerances.
    ''' </summary>
    Public Function AreaTriangleXYAbs(x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single) As Single

        Dim Area As Single

        Area = 0

        Try

            Area = Math.Abs(0.5 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2)))
        Catch ex As Exception

        End Try


        Return Area


    End Function

    ''' <summary>
    ''' PointF form of AreaTriangleXYSign, with the same sign convention.
    ''' </summary>
    Public Function AreaTrianglePointsSign(p1 As PointF, p2 As PointF, p3 As PointF) As Single

        Dim x1, y1, x2, y2, x3, y3, Area As Single

        Area = 0


        x1 = p1.X
        y1 = p1.Y

        x2 = p2.X
        y2 = p2.Y


        x3 = p3.X
        y3 = p3.Y

        Area = AreaTriangleXYSign(x1, y1, x2, y2, x3, y3)

        Return Area


    End Function

    ''' <summary>
    ''' Unsigned area of three PointF corners.
    ''' </summary>
    Public Function AreaTrianglePointsAbs(p1 As PointF, p2 As PointF, p3 As PointF) As Single

        Dim Area As Single

        Area = 0


        Area = Math.Abs(AreaTrianglePointsSign(p1, p2, p3))

        Return Area


    End Function

    ''' <summary>
    ''' Area magnitude and vertex-average centroid of element iElem. An index outside 1..NELEMENT
    ''' leaves all three outputs at 0. Example: nodes (0,0), (3,0), (0,3) give area 4.5 and centroid
    ''' (1, 1).
    ''' </summary>
    Public Sub AreaAndCetroidTriangleElmAbs(iElem As Integer, ByRef area As Single, ByRef xc As Single, ByRef yc As Single)

        Dim x1, y1, x2, y2, x3, y3 As Single

        area = 0
        xc = 0
        yc = 0

        If iElem > 0 And iElem <= NELEMENT Then

            x1 = NODE_XY(ELM_NODE(iElem, 1)).X
            y1 = NODE_XY(ELM_NODE(iElem, 1)).Y
            x2 = NODE_XY(ELM_NODE(iElem, 2)).X
            y2 = NODE_XY(ELM_NODE(iElem, 2)).Y
            x3 = NODE_XY(ELM_NODE(iElem, 3)).X
            y3 = NODE_XY(ELM_NODE(iElem, 3)).Y

            area = AreaTriangleXYAbs(x1, y1, x2, y2, x3, y3)

            xc = (x1 + x2 + x3) / 3
            yc = (y1 + y2 + y3) / 3
        End If
    End Sub


    ''' <summary>
    ''' On ties the earlier argument is kept, since only strictly smaller values replace sMin.
    ''' </summary>
    Public Sub MinOfThreeValues(s1 As Single, s2 As Single, s3 As Single, ByRef sMin As Single)

        sMin = s1
        If s2 < sMin Then sMin = s2
        If s3 < sMin Then sMin = s3
    End Sub

    ''' <summary>
    ''' Direction from (x00, y00) to (x, y) in degrees, counter-clockwise from +x, within 0..360.
    ''' Atan covers only -90..90, so the sign of x_Cos picks the half-plane. Example: (-1,-1) from
    ''' the origin gives Atan(1) = 45, which becomes 225 because x_Cos &lt; 0. A vertical direction
    ''' skips the division and returns 90 when the point is above the centre and 270 otherwise.
    ''' </summary>
    Public Sub GetLineAngle_2PI_Range(x00 As Single, y00 As Single, x As Single, y As Single, ByRef angle_Degree As Single)
        'Get a Line angle at 2PI Range between point at center of circle (x00,y00)
        'and a point in circumference of circle, (x,y)
        'x0, x store the coordinate of points, L store the distance between two point and dx, dy are angle
        Dim distance, x_Cos, y_Cos, angleRadian As Single
        distance = get_distance_two_points(x00, y00, x, y)
        x_Cos = (x - x00) / distance
        y_Cos = (y - y00) / distance

        If (x_Cos <> 0) Then
            angleRadian = Math.Atan(y_Cos / x_Cos)
            angleRadian = angleRadian * 180 / Math.PI

            If (angleRadian >= 0) Then  ' For (+) Angle

                If x_Cos > 0 Then
                    angle_Degree = angleRadian     '0 - 90 grad
                Else
                    angle_Degree = angleRadian + 180  '180 - 270
                End If
            Else
                If (x_Cos > 0) Then
                    angle_Degree = 360 - Math.Abs(angleRadian) '270-360 grad
                Else
                    angle_Degree = 180 - Math.Abs(angleRadian)  '90-180 grad 
                End If
            End If
            angleRadian = Math.Abs(angleRadian)
        Else
            If (y > y00) Then
                angle_Degree = 90
            Else
                angle_Degree = 270
            End If
        End If
    End Sub

    Public Sub GetLineAngle2(x11 As Single, y11 As Single, x22 As Single, y22 As Single, ByRef angle As Single)
        Dim distance, xCos, yCos, angleRadian As Single

        distance = get_distance_two_points(x11, y11, x22, y22)
        xCos = (x11 - x22) / distance
        yCos = (y11 - y22) / distance

        'if angle> 90 the  180 - angle   ( the mirror angle at the Y-Axes)


        If (xCos <> 0) Then

            angle = Math.Atan(yCos / xCos)
            angle = angle * 180 / Math.PI

            If (angle >= 0) Then
                angle = -angle '(The clockwise angle from x axis)
                If xCos > 0 And yCos > 0 Then '1-4 section
                    angle = 180 - Math.Abs(angle)
                End If

            Else
                angle = 180 + angle
                If xCos < 0 And yCos > 0 Then '2-3 section
                    angle = 180 - angle
                End If
            End If

            ' Up to here the Q2 and Q3 branches leave negative or mirrored values, and this Abs
            ' folds them into 0..180.
            angle = Math.Abs(angle)

        Else
            angle = 90
        End If

    End Sub
    Public Sub GetLineAngle(x11 As Single, y11 As Single, x22 As Single, y22 As Single, ByRef angle As Single)
        'Get a Line angle at Standard AutoCAD System between two points
        'x11,y11 is 1st point, x22, y22 is 2nd point

        'this sub get a angle between 0 grad & 360 grad
        'if angle between 0 - 180 then angle is positive but
        'if angle between 180 - 360 then angle is negative
        'and we return the absolute value of angle

        Dim distance, xCos, yCos As Single
        distance = get_distance_two_points(x11, y11, x22, y22)
        xCos = (x11 - x22) / distance
        yCos = (y11 - y22) / distance

        If (xCos <> 0) Then

            angle = Math.Atan(yCos / xCos)
            angle = angle * 180 / Math.PI

            If (angle >= 0) Then
                angle = -angle '(The clockwise angle from x axis)


            Else
                angle = 180 + angle
            End If

            angle = Math.Abs(angle)

        Else
            angle = 90
        End If
    End Sub

    ''' <summary>
    ''' Returns the end points of a copy of segment 1-2 shifted sideways by flyD. With
    ''' samesideAsX0Y0 = 1 the copy moves toward (x0, y0), and with 0 it moves away; any other flag
    ''' keeps flyD's sign, so positive values go to the left of the 1-to-2 direction. A reference
    ''' point on the line is handled as if it were to the left. Example: segment (0,0)-(10,0), point
    ''' (5,-3), flag 1, flyD = 2: isLeft is -30, flyD becomes -2, and the result is (0,-2) to
    ''' (10,-2).
    ''' </summary>
    Public Sub getParallelLine(flyD As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, x0 As Single, y0 As Single, samesideAsX0Y0 As Integer, ByRef xa As Single, ByRef ya As Single, ByRef xb As Single, ByRef yb As Single)
        'input data: fly & x1,y1,x2,y2,x0,y0
        'output: xa,ya,xb,yb

        Dim p0, p1, p2 As PointF
        Dim L0 As Single

        p1 = New PointF(x1, y1)
        p2 = New PointF(x2, y2)
        p0 = New PointF(x0, y0)

        If isLeft(p1, p2, p0) < 0 Then
            If samesideAsX0Y0 = 1 Then
                flyD = -flyD
            End If
        Else
            If samesideAsX0Y0 = 0 Then
                flyD = -flyD
            End If
        End If

        L0 = get_distance_two_points(x1, y1, x2, y2)

        node_bw_2pointsY(x1, y1, x2, y2, 0, flyD, xa, ya)
        node_bw_2pointsY(x1, y1, x2, y2, L0, flyD, xb, yb)
    End Sub

    ''' <summary>
    ''' Cross product of (p1 - p0) and (p2 - p0), which is twice the signed triangle area; it is
    ''' positive when p2 lies left of the direction p0 to p1. Example: (0,0), (1,0), (0,1) gives 1.
    ''' Magnitudes under ZERO/10 are snapped to 0, so chainHull_2D treats nearly collinear points as
    ''' collinear.
    ''' </summary>
    Public Function isLeft(p0 As PointF, p1 As PointF, p2 As PointF) As Single

        'isleft = >0 for P2 left "in" the line through P0 to P1
        '=0 for P2 on the line
        '<0 for P2 is right to the line

        'isLeft(): tests if a point is Left|On|Right of an infinite line.
        '    Input:  three points P0, P1, and P2
        '    Return: >0 for P2 left of the line through P0 and P1
        '            =0 for P2  on the line
        '            <0 for P2  right of the line

        isLeft = (p1.X - p0.X) * (p2.Y - p0.Y) - (p2.X - p0.X) * (p1.Y - p0.Y)

        If Math.Abs(isLeft) < ZERO / 10 Then isLeft = 0

        isLeft = isLeft

        Exit Function
    End Function

    ''' <summary>
    ''' Returns the first slab on level ilevel that contains the point, or 0 when none does. Slab
    ''' numbers start at 1, so 0 cannot be mistaken for a slab.
    ''' </summary>
    Public Sub PointInsideSlabOneLevel(ilevel As Integer, xx As Single, yy As Single, ByRef the_slab As Integer)
        'xx and yy is the given point in the a floor (ilevel).
        'The function returns the slab number if the point is INSIDE a SLAB; the_slab = 0 otherwise.

        Dim InsidePolygon As Boolean
        Dim im, ilst, j, N1 As Integer
        the_slab = 0

        ' With Mesh2009 set, mesh groups stand in for slabs; empty groups and groups on other
        ' levels are skipped.
        If Mesh2009 = True Then
            If NSlabMeshGroup = 0 Then Exit Sub

            For im = 1 To NSlabMeshGroup
                If SlabMeshGroups(im).nelement = 0 Then GoTo last1
                If SlabMeshGroups(im).LevelINDEX <> ilevel Then GoTo last1
                If CheckPointInMeshGroup(xx, yy, im) Then

                    the_slab = im
                    Exit Sub
                End If
last1:      Next im


        Else

            If NSLAB = 0 Then Exit Sub

            ' In the SLABS table a boundary point counts as inside, because includeEdge = 1 is
            ' passed.
            For ilst = 1 To NSLAB

                If SLABS(ilst).LevelINDEX <> ilevel Then GoTo last2
                PointInsideSlab(xx, yy, ilst, InsidePolygon, 1)

                If InsidePolygon = True Then

                    the_slab = ilst
                    Exit Sub
                End If
last2:      Next ilst

        End If

    End Sub
    ''' <summary>
    ''' Without profiles (nProfile = 0) the group contains the point when any of its triangle
    ''' elements does. With profiles, the profile at index nProfile is the outer boundary, tested
    ''' with edges included, and profiles 1 to nProfile-1 are holes. A point strictly inside a hole
    ''' is outside the group, while a point on a hole's edge stays inside.
    ''' </summary>
    Public Function CheckPointInMeshGroup(x As Single, y As Single, igroup As Integer) As Boolean
        Dim InsidePolygon As Boolean = False
        If SlabMeshGroups(igroup).nProfile = 0 Then
            ' first use triangle elements - found in October 2012 an example in which Meshgroup creation does not use triangle element
            Dim i, elm_Node1, elm_Node2, elm_Node3 As Integer
            Dim x1, y1, x2, y2, x3, y3 As Single
            Dim inTri As Boolean
            For i = 1 To SlabMeshGroups(igroup).nelement

                elm_Node1 = ELM_NODE(SlabMeshGroups(igroup).elemNo(i), 1)
                elm_Node2 = ELM_NODE(SlabMeshGroups(igroup).elemNo(i), 2)
                elm_Node3 = ELM_NODE(SlabMeshGroups(igroup).elemNo(i), 3)

                x1 = NODE_XY(elm_Node1).X
                y1 = NODE_XY(elm_Node1).Y
                x2 = NODE_XY(elm_Node2).X
                y2 = NODE_XY(elm_Node2).Y
                x3 = NODE_XY(elm_Node3).X
                y3 = NODE_XY(elm_Node3).Y
                inTri = False
                PointInsideTriangle(x, y, x1, y1, x2, y2, x3, y3, inTri)
                If inTri = True Then
                    InsidePolygon = True


                    Exit For
                End If

            Next i
        Else
            Dim N_polygon_corner As Integer
            Dim profile_No As Integer
            profile_No = SlabMeshGroups(igroup).nProfile
            N_polygon_corner = SlabMeshGroups(igroup).Profile(profile_No).ncorner
            Dim polygonArray(N_polygon_corner, 2) As Single
            For I = 1 To N_polygon_corner
                polygonArray(I, 1) = SlabMeshGroups(igroup).Profile(profile_No).x(I)
                polygonArray(I, 2) = SlabMeshGroups(igroup).Profile(profile_No).y(I)
            Next I
            Dim ierr As Integer = 0
            Dim inProfile As Boolean = False
            Dim onedge As Integer = 0
            CheckPointInsideClosedPolygon(x, y, N_polygon_corner, polygonArray, inProfile, onedge, ierr)
            If inProfile = True Then
                InsidePolygon = True
            End If

            'also check profile holes 
            Dim ipro As Integer
            ' Holes are tested even when the outer check failed; they can only set the result to
            ' False, so an outside answer stays outside.
            For ipro = 1 To profile_No - 1
                N_polygon_corner = SlabMeshGroups(igroup).Profile(ipro).ncorner
                ReDim polygonArray(N_polygon_corner, 2)
                For I = 1 To N_polygon_corner
                    polygonArray(I, 1) = SlabMeshGroups(igroup).Profile(ipro).x(I)
                    polygonArray(I, 2) = SlabMeshGroups(igroup).Profile(ipro).y(I)
                Next I
                ierr = 0
                inProfile = False
                onedge = 0
                CheckPointInsideClosedPolygon(x, y, N_polygon_corner, polygonArray, inProfile, onedge, ierr)
                Dim onHoleEdge As Boolean = False
                CheckPointOnClosedPolygonEdge(x, y, N_polygon_corner, polygonArray, onHoleEdge)
                If inProfile = True And Not onHoleEdge Then
                    InsidePolygon = False
                    Exit For
                End If
            Next ipro
        End If
        CheckPointInMeshGroup = InsidePolygon

    End Function

    ''' <summary>
    ''' Same test as the three-argument overload, with onedge passed on to the polygon routines.
    ''' onedge is a ByVal parameter here, so the calls below update only the local copy.
    ''' </summary>
    Public Function CheckPointInMeshGroup(x As Single, y As Single, igroup As Integer, onedge As Integer) As Boolean
        Dim InsidePolygon As Boolean = False
        If SlabMeshGroups(igroup).nProfile = 0 Then
            ' first use triangle elements - found in October 2012 an example in which Meshgroup creation does not use triangle element
            Dim i, elm_Node1, elm_Node2, elm_Node3 As Integer
            Dim x1, y1, x2, y2, x3, y3 As Single
            Dim inTri As Boolean
            For i = 1 To SlabMeshGroups(igroup).nelement

                elm_Node1 = ELM_NODE(SlabMeshGroups(igroup).elemNo(i), 1)
                elm_Node2 = ELM_NODE(SlabMeshGroups(igroup).elemNo(i), 2)
                elm_Node3 = ELM_NODE(SlabMeshGroups(igroup).elemNo(i), 3)

                x1 = NODE_XY(elm_Node1).X
                y1 = NODE_XY(elm_Node1).Y
                x2 = NODE_XY(elm_Node2).X
                y2 = NODE_XY(elm_Node2).Y
                x3 = NODE_XY(elm_Node3).X
                y3 = NODE_XY(elm_Node3).Y
                inTri = False
                PointInsideTriangle(x, y, x1, y1, x2, y2, x3, y3, inTri)
                If inTri = True Then
                    InsidePolygon = True


                    Exit For
                End If

            Next i
        Else
            Dim N_polygon_corner As Integer
            Dim profile_No As Integer
            profile_No = SlabMeshGroups(igroup).nProfile
            N_polygon_corner = SlabMeshGroups(igroup).Profile(profile_No).ncorner
            Dim polygonArray(N_polygon_corner, 2) As Single
            For I = 1 To N_polygon_corner
                polygonArray(I, 1) = SlabMeshGroups(igroup).Profile(profile_No).x(I)
                polygonArray(I, 2) = SlabMeshGroups(igroup).Profile(profile_No).y(I)
            Next I
            Dim ierr As Integer = 0
            Dim inProfile As Boolean = False

            CheckPointInsideClosedPolygon(x, y, N_polygon_corner, polygonArray, inProfile, onedge, ierr)
            If inProfile = True Then
                InsidePolygon = True
            End If

            'also check profile holes 
            Dim ipro As Integer
            For ipro = 1 To profile_No - 1
                N_polygon_corner = SlabMeshGroups(igroup).Profile(ipro).ncorner
                ReDim polygonArray(N_polygon_corner, 2)
                For I = 1 To N_polygon_corner
                    polygonArray(I, 1) = SlabMeshGroups(igroup).Profile(ipro).x(I)
                    polygonArray(I, 2) = SlabMeshGroups(igroup).Profile(ipro).y(I)
                Next I
                ierr = 0
                inProfile = False
                onedge = 0
                CheckPointInsideClosedPolygon(x, y, N_polygon_corner, polygonArray, inProfile, onedge, ierr)
                Dim onHoleEdge As Boolean = False
                CheckPointOnClosedPolygonEdge(x, y, N_polygon_corner, polygonArray, onHoleEdge)
                If inProfile = True And Not onHoleEdge Then
                    InsidePolygon = False
                    Exit For
                End If
            Next ipro
        End If
        CheckPointInMeshGroup = InsidePolygon

    End Function


    ''' <summary>
    ''' Copies slab iSlab's corners into the 1-based (corner, x|y) array and passes them to
    ''' CheckPointInsideClosedPolygon. includeEdge chooses whether boundary points count (1, the
    ''' default) or not (0).
    ''' </summary>
    Public Sub PointInsideSlab(xc As Single, yc As Single, iSlab As Integer, ByRef IsInside As Boolean, Optional includeEdge As Integer = 1)
        Dim NN As Integer
        Dim ierr, onedge As Integer

        NN = SLABS(iSlab).ncorner

        Dim ArrayO(NN, 2) As Single
        Dim ii As Integer

        For ii = 1 To NN
            ArrayO(ii, 1) = SLABS(iSlab).x(ii)
            ArrayO(ii, 2) = SLABS(iSlab).y(ii)
        Next ii


        CheckPointInsideClosedPolygon(xc, yc, NN, ArrayO, IsInside, onedge, ierr, includeEdge)


    End Sub
    ''' <summary>
    ''' Four-corner wrapper around CheckPointInsideClosedPolygon with the default includeEdge = 1,
    ''' so boundary points count as inside. The corners must be given in order around the shape. The
    ''' call overwrites the onedge value set before it.
    ''' </summary>
    Public Sub PointInsideRectangularArea(xc As Single, yc As Single, x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single, x4 As Single, y4 As Single, ByRef IsInside As Boolean)
        Dim N1, ierr As Integer

        N1 = 4
        Dim p11(N1, 2) As Single
        Dim onedge As Integer
        onedge = 1
        p11(1, 1) = x1
        p11(1, 2) = y1
        p11(2, 1) = x2
        p11(2, 2) = y2
        p11(3, 1) = x3
        p11(3, 2) = y3
        p11(4, 1) = x4
        p11(4, 2) = y4

        CheckPointInsideClosedPolygon(xc, yc, N1, p11, IsInside, onedge, ierr)


    End Sub

    ''' <summary>
    ''' Meant for a point already known to be collinear with S: it only checks that P lies between
    ''' the end points, by x, or by y when the segment is vertical. The end points may come in
    ''' either order.
    ''' </summary>
    Private Function inSegment(ByVal P As PointF, ByVal S As Segment) As Integer

        If S.P0.X <> S.P1.X Then

            If (S.P0.X <= P.X And P.X <= S.P1.X) Then
                Return 1
            End If

            If (S.P0.X >= P.X And P.X >= S.P1.X) Then
                Return 1
            End If

        Else
            If (S.P0.Y <= P.Y And P.Y <= S.P1.Y) Then
                Return 1
            End If

            If (S.P0.Y >= P.Y And P.Y >= S.P1.Y) Then
                Return 1
            End If
        End If


        Return 0

    End Function

    ''' <summary>
    ''' Parametric segment intersection returning 0 for none, 1 with the point in I0, or 2 with the
    ''' collinear overlap running from I0 to I1. I1 is written only in the overlap case. Parameters
    ''' are rounded to three decimals before the 0..1 range checks, so a crossing within 0.0005
    ''' beyond an end point still counts.
    ''' </summary>
    Public Function intersect2D_Segments(ByVal S1 As Segment, ByVal S2 As Segment, ByRef I0 As PointF, ByRef I1 As PointF) As Integer


        Dim u As PointF = Nothing
        Dim v As PointF = Nothing
        Dim w As PointF = Nothing
        Dim D As Single
        Dim sI As Single
        Dim tI As Single
        Dim util As MathUtil = New MathUtil()

        u = util.Subtract(S1.P1, S1.P0)
        v = util.Subtract(S2.P1, S2.P0)
        w = util.Subtract(S1.P0, S2.P0)
        D = util.Perp(u, v)

        ' test if  they are parallel (includes either being a point)
        If (System.Math.Abs(D) < ZERO) Then ' Check for zero


            If System.Math.Round(util.Perp(u, w), 3) <> 0 OrElse System.Math.Round(util.Perp(v, w), 3) <> 0 Then

                Return 0 ' they are NOT collinear

            End If
            ' they are collinear or degenerate
            ' check if they are degenerate  points
            Dim du As Single = util.Dot(u, u)
            Dim dv As Single = util.Dot(v, v)
            ' Both segments reduced to points intersect only when the points are equal.
            If du = 0 AndAlso dv = 0 Then

                If S1.P0 <> S2.P0 Then

                    Return 0
                End If
                I0 = S1.P0

                Return 1

            End If
            ' When only S1 is a point, it intersects if it lies within S2's extent; the next block
            ' handles the reverse case.
            If du = 0 Then

                If inSegment(S1.P0, S2) = 0 Then
                    Return 0
                End If
                I0 = S1.P0

                Return 1
            End If
            If dv = 0 Then

                If inSegment(S2.P0, S1) = 0 Then
                    Return 0
                End If
                I0 = S2.P0
                Return 1
            End If


            ' they are collinear segments - get  overlap , if it exists) 

            Dim t0 As Single
            Dim t1 As Single
            Dim w2 As PointF = util.Subtract(S1.P1, S2.P0)
            ' t0 and t1 place S1's end points along S2 as fractions of v, using x unless v is
            ' vertical.
            If System.Math.Round(v.X, 3) <> 0 Then

                t0 = w.X / v.X
                t1 = w2.X / v.X
            Else
                t0 = w.Y / v.Y
                t1 = w2.Y / v.Y
            End If
            If (t0 > t1) Then

                ' must have t0 smaller than t1
                Dim t As Single = t0 ' swap if not
                t0 = t1
                t1 = t

            End If
            ' If the interval [t0, t1] misses [0, 1] the collinear segments do not overlap;
            ' otherwise it is clipped to [0, 1].
            If System.Math.Round(t0, 3) > 1 OrElse System.Math.Round(t1, 3) < 0 Then

                Return 0 ' NO overlap

            End If
            t0 = IIf(t0 < 0, 0, t0) ' Clip to min 0
            t1 = IIf(t1 > 1, 1, t1) ' Clip to max 1
            ' Equal clipped parameters mean the segments only touch end to end at one point.
            If t0 = t1 Then ' intersect  is a point

                I0 = util.Add(S2.P0, util.Multiply(t0, v))
                Return 1

            End If

            ' they overlap in a valid subsegment
            I0 = util.Add(S2.P0, util.Multiply(t0, v))
            I1 = util.Add(S2.P0, util.Multiply(t1, v))
            Return 2

        End If
        ' the segments are skew  and may intersect in a point
        ' get the intersect  parameter for S1
        sI = util.Perp(v, w) / D


        ' sI is the fraction along S1 where the lines cross, as the final I0 = S1.P0 + sI*u shows;
        ' tI below is the matching check on S2. Both must fall within 0..1 after rounding.
        If System.Math.Round(sI, 3) < 0 OrElse System.Math.Round(sI, 3) > 1 Then

            Return 0 ' no intersect


        End If
        ' get the intersect  parameter for S2
        tI = util.Perp(u, w) / D

        If System.Math.Round(tI, 3) < 0 OrElse System.Math.Round(tI, 3) > 1 Then

            Return 0 ' no intersect


        End If
        I0 = util.Add(S1.P0, util.Multiply(sI, u)) ' compute S1 intersect  point
        Return 1

    End Function

    ''' <summary>
    ''' Distance-sum test: P counts as on S when its distances to S.P0 and S.P1 add up to S.distance
    ''' within ZERO.
    ''' </summary>
    Public Function inSegment_advanced(ByVal P As PointF, ByVal S As Segment) As Integer

        Dim s1, s2, l, L_Check As Single


        l = S.distance

        s1 = get_distance_two_points(P.X, P.Y, S.P0.X, S.P0.Y)
        s2 = get_distance_two_points(P.X, P.Y, S.P1.X, S.P1.Y)


        L_Check = s1 + s2


        If Math.Abs(L_Check - l) <= ZERO Then
            Return 1
        Else
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Segment-segment intersection with x_sec, y_sec = (-1, -1) and isec = 0 as the "none" result.
    ''' Coinciding segments are rejected first. A strict interior crossing from Section_Dll is
    ''' accepted, then a crossing at an end point by distance sums. Last come collinear segments
    ''' that meet end to end at a shared corner. Example: (0,0)-(2,0) and (2,0)-(5,0) are parallel,
    ''' so Section_Dll finds nothing, but corner 2 equals corner 3 and neither segment overlaps the
    ''' other, giving (2, 0) with isec 1.
    ''' </summary>
    Public Sub IntersectionPNT_twoLines(x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single, x4 As Single, y4 As Single, ByRef isec As Integer, ByRef x_sec As Single, ByRef y_sec As Single)

        'this sub find the intersection point (x_sec, y_sec) of line 1 point 1 = x1, y1 and
        'point 2 = x2, y2 with line 2 coordinates 3,4; if they are intersected, the intersection
        'point coordinate will be returned and isec will be 1,
        'otherwise, the intersection point lies on the extension of both lines
        'and isec will be returned as 0

        'input : x1,y1,x2,y2,x3,y3,x4,y4
        'output: x_sec, y_sec, isec

        Dim L1, L2, L3, L4, L As Single
        Dim s1, s2, s3, s4, sum As Single
        Dim xCross, yCross, ly3, ly4, lx1, lx2, lx3, lx4 As Single
        Dim S As Integer

        Dim j, k As Integer

        isec = 0
        x_sec = -1
        y_sec = -1


        'first check if lines are identical
        L1 = get_distance_two_points(x1, y1, x3, y3)
        L3 = get_distance_two_points(x2, y2, x4, y4)


        ' Segments with the same end points, in the same or reversed order, are reported as not
        ' intersecting.
        If (L1 + L3) <= ZERO Then
            'identical lines
            Exit Sub
        Else

            L1 = get_distance_two_points(x1, y1, x4, y4)
            L3 = get_distance_two_points(x2, y2, x3, y3)
            If (L1 + L3) <= ZERO Then
                'identical lines
                Exit Sub
            End If
        End If


        L = get_distance_two_points(x1, y1, x2, y2)
        L3 = get_distance_two_points(x3, y3, x4, y4)

        ' Section_Dll returns the crossing of the infinite lines whenever they are not parallel,
        ' with S = 1 only for a crossing strictly inside both segments.
        Section_Dll(x1, y1, x2, y2, x3, y3, x4, y4, S, xCross, yCross)

        If S = 1 Then
            isec = 1
            x_sec = xCross
            y_sec = yCross
        End If


        ' A crossing at or within ZERO of an end point comes back from Section_Dll with S = 0; the
        ' distance sums accept it when the point lies on both segments.
        If S = 0 And (xCross <> -1 Or yCross <> -1) Then

            s1 = get_distance_two_points(x1, y1, xCross, yCross)
            s2 = get_distance_two_points(x2, y2, xCross, yCross)
            s3 = get_distance_two_points(x3, y3, xCross, yCross)
            s4 = get_distance_two_points(x4, y4, xCross, yCross)

            j = 0
            If Math.Abs(s1 + s2 - L) <= ZERO Then j = 1
            k = 0
            If Math.Abs(s3 + s4 - L3) <= ZERO Then k = 1
            If (j = 1 And k = 1) Then
                isec = 1
                x_sec = xCross
                y_sec = yCross
            End If
        End If

        ' Only parallel or collinear inputs reach here. Each block below accepts a shared corner
        ' when the far end of each segment lies off the other segment. Overlapping collinear
        ' segments fail that check, for example (0,0)-(3,0) with (3,0)-(1,0).
        If (isec = 0 And xCross = -1 And yCross = -1) Then
            If (Math.Abs(x1 - x3) <= ZERO And Math.Abs(y1 - y3) <= ZERO) Then
                sum = get_distance_two_points(x2, y2, x3, y3)
                s1 = get_distance_two_points(x2, y2, x4, y4)
                s2 = get_distance_two_points(x4, y4, x1, y1)
                s3 = get_distance_two_points(x4, y4, x2, y2)


                If (Math.Abs(sum + s1 - L3) > ZERO And Math.Abs(s2 + s3 - L) > ZERO) Then
                    isec = 1
                    x_sec = x1
                    y_sec = y1
                    Exit Sub
                End If
            End If

            If (Math.Abs(x1 - x4) <= ZERO And Math.Abs(y1 - y4) <= ZERO) Then
                sum = get_distance_two_points(x2, y2, x3, y3)
                s1 = get_distance_two_points(x2, y2, x4, y4)
                s2 = get_distance_two_points(x3, y3, x1, y1)
                s3 = get_distance_two_points(x3, y3, x2, y2)

                If (Math.Abs(sum + s1 - L3) > ZERO And Math.Abs(s2 + s3 - L) > ZERO) Then
                    isec = 1
                    x_sec = x1
                    y_sec = y1
                    Exit Sub
                End If
            End If

            If (Math.Abs(x2 - x3) <= ZERO And Math.Abs(y2 - y3) <= ZERO) Then
                sum = get_distance_two_points(x1, y1, x3, y3)
                s1 = get_distance_two_points(x1, y1, x4, y4)
                s2 = get_distance_two_points(x4, y4, x1, y1)
                s3 = get_distance_two_points(x4, y4, x2, y2)

                If (Math.Abs(sum + s1 - L3) > ZERO And Math.Abs(s2 + s3 - L) > ZERO) Then
                    isec = 1
                    x_sec = x2
                    y_sec = y2
                    Exit Sub
                End If
            End If


            If (Math.Abs(x2 - x4) <= ZERO And Math.Abs(y2 - y4) <= ZERO) Then
                sum = get_distance_two_points(x1, y1, x3, y3)
                s1 = get_distance_two_points(x1, y1, x4, y4)
                s2 = get_distance_two_points(x3, y3, x1, y1)
                s3 = get_distance_two_points(x3, y3, x2, y2)

                If (Math.Abs(sum + s1 - L3) > ZERO And Math.Abs(s2 + s3 - L) > ZERO) Then
                    isec = 1
                    x_sec = x2
                    y_sec = y2
                    Exit Sub
                End If
            End If

            If (Math.Abs(x3 - x1) <= ZERO And Math.Abs(y3 - y1) <= ZERO) Then
                sum = get_distance_two_points(x4, y4, x1, y1)
                s1 = get_distance_two_points(x4, y4, x2, y2)
                s2 = get_distance_two_points(x2, y2, x3, y3)
                s3 = get_distance_two_points(x2, y2, x4, y4)

                If (Math.Abs(sum + s1 - L) > ZERO And Math.Abs(s2 + s3 - L3) > ZERO) Then
                    isec = 1
                    x_sec = x3
                    y_sec = y3
                    Exit Sub
                End If
            End If


            If (Math.Abs(x3 - x2) <= ZERO And Math.Abs(y3 - y2) <= ZERO) Then
                sum = get_distance_two_points(x4, y4, x1, y1)
                s1 = get_distance_two_points(x4, y4, x2, y2)
                s2 = get_distance_two_points(x1, y1, x3, y3)
                s3 = get_distance_two_points(x1, y1, x4, y4)

                If (Math.Abs(sum + s1 - L) > ZERO And Math.Abs(s2 + s3 - L3) > ZERO) Then
                    isec = 1
                    x_sec = x3
                    y_sec = y3
                    Exit Sub
                End If
            End If


            If (Math.Abs(x4 - x1) <= ZERO And Math.Abs(y4 - y1) <= ZERO) Then
                sum = get_distance_two_points(x3, y3, x1, y1)
                s1 = get_distance_two_points(x3, y3, x2, y2)
                s2 = get_distance_two_points(x2, y2, x3, y3)
                s3 = get_distance_two_points(x2, y2, x4, y4)

                If (Math.Abs(sum + s1 - L) > ZERO And Math.Abs(s2 + s3 - L3) > ZERO) Then
                    isec = 1
                    x_sec = x4
                    y_sec = y4
                    Exit Sub
                End If
            End If


            If (Math.Abs(x4 - x2) <= ZERO And Math.Abs(y4 - y2) <= ZERO) Then
                sum = get_distance_two_points(x3, y3, x1, y1)
                s1 = get_distance_two_points(x3, y3, x2, y2)
                s2 = get_distance_two_points(x1, y1, x3, y3)
                s3 = get_distance_two_points(x1, y1, x4, y4)

                If (Math.Abs(sum + s1 - L) > ZERO And Math.Abs(s2 + s3 - L3) > ZERO) Then
                    isec = 1
                    x_sec = x4
                    y_sec = y4
                    Exit Sub
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Full-circle arctangent in radians, -PI..PI, from the signs of opp and adj. The
    ''' first-quadrant angle from the absolute ratio is reflected to PI minus itself for negative
    ''' adj, then negated for negative opp. Example: opp = 1, adj = -1 gives PI - PI/4 = 3*PI/4. An
    ''' adj within 0.0001 of zero gives +PI/2 or -PI/2 by the sign of opp. halfCircle is Single, so
    ''' results carry Single precision.
    ''' </summary>
    Public Function ATan3(ByVal opp As Single, ByVal adj As Single) As Double
        'Calculate the arc tangent of opp / adj.  Result is between -Pi and Pi radians.
        Dim res As Double
        Dim halfCircle As Single = Math.PI
        Dim tmp As Single
        If Math.Abs(adj) < 0.0001 Then
            ' Avoid divide by 0.  ArcTan(infinity) = 90 degrees
            res = halfCircle / 2
        Else
            res = Math.Abs(Math.Atan(opp / adj))
            If (adj < 0) Then res = halfCircle - res
        End If

        If (opp < 0) Then res = -res
        tmp = res * 180 / halfCircle
        ATan3 = res
        Exit Function
    End Function


    ''' <summary>
    ''' Captures the screen pixels under the viewport into a new 32-bit ARGB bitmap the size of its
    ''' bounds, converting its location to screen coordinates through the parent control.
    ''' CopyFromScreen reads what is currently visible, so any window covering the viewport is
    ''' captured too. The caller owns the returned bitmap and disposes it.
    ''' </summary>
    Public Sub ScreenShotforViewport(iViewport As ViewportLayout, ByRef bm As Bitmap)

        bm = New Bitmap(iViewport.Bounds.Width, iViewport.Bounds.Height, PixelFormat.Format32bppArgb)
        Dim gr As Graphics
        gr = Graphics.FromImage(bm)
        gr.CopyFromScreen(iViewport.Parent.PointToScreen(iViewport.Location).X,
                          iViewport.Parent.PointToScreen(iViewport.Location).Y,
                          0, 0,
                          iViewport.Bounds.Size,
                          CopyPixelOperation.SourceCopy)
        ' Only the Graphics wrapper is released; bm stays usable by the caller.
        gr.Dispose()
    End Sub


    ''' <summary>
    ''' Reduces p to its convex hull through CreateConvexPointSet_version2, puts the hull points
    ''' back in the order they occur in p, and sums fan-triangle signed areas. A negative sum means
    ''' the listed corners run clockwise in y-up coordinates. Only corners on the hull take part in
    ''' the test.
    ''' </summary>
    Sub isPolygoneClockwise(ncorner As Integer, p As PointF(), ByRef clockwise As Boolean)
        'Polygon has N vertex ; An OrderedByYVertexPoly(1) 1 To N-1) defines the polygon;

        Dim n1 As Integer
        Dim areapoly As Single
        Dim i, j As Integer
        Dim OrderedByYVertexPoly As PointF()
        CreateConvexPointSet_version2(p, ncorner, OrderedByYVertexPoly, n1)

        Dim verticesPolygon As PointF()
        verticesPolygon = New PointF(n1) {}

        j = 0
        For i = 0 To ncorner - 1
            For k = 0 To n1 - 1
                If Math.Abs(p(i).X - OrderedByYVertexPoly(k).X) < ZERO And Math.Abs(p(i).Y - OrderedByYVertexPoly(k).Y) < ZERO Then
                    verticesPolygon(j).X = OrderedByYVertexPoly(k).X
                    verticesPolygon(j).Y = OrderedByYVertexPoly(k).Y
                    j = j + 1
                End If
            Next k
        Next i


        areapoly = 0
        ' A fan from the first vertex over n1 points gives n1 - 2 triangles.
        For i = 0 To n1 - 3
            areapoly = areapoly + AreaTriangleXYSign(verticesPolygon(0).X, verticesPolygon(0).Y, verticesPolygon(i + 1).X, verticesPolygon(i + 1).Y, verticesPolygon(i + 2).X, verticesPolygon(i + 2).Y)
        Next i

        If areapoly < 0 Then
            clockwise = True
        Else
            clockwise = False
        End If


    End Sub

    ''' <summary>
    ''' Builds the convex hull of p in four steps. It insertion-sorts the points by x, then sorts
    ''' each run of equal x (within ZERO) by y. It runs chainHull_2D on the sorted points, then
    ''' removes hull points within ZERO of one already kept. The result in pArray runs
    ''' counter-clockwise without the closing repeat, and nNode is its count. Example: the corners
    ''' of a 2 by 2 square come back as (0,0), (2,0), (2,2), (0,2).
    ''' </summary>
    Public Sub CreateConvexPointSet_version2(p As PointF(), nn As Integer, ByRef pArray As PointF(), ByRef nNode As Integer)

        Dim q() As PointF
        Dim qt As Integer
        Dim j, m As Integer
        Dim flag As Integer

        qt = 0

        For j = 0 To nn - 1

            Dim x1 As Single = p(j).X
            Dim y1 As Single = p(j).Y

            Dim k As Integer = -1
            ' A new point goes in front of the first stored point with a strictly larger x. Equal
            ' x values therefore keep their input order; x values 3, 1, 2 end up as 1, 2, 3.
            For i As Integer = 0 To qt - 1
                If x1 < q(i).X Then

                    k = i
                    Exit For
                End If
            Next i


            If k > -1 Then
                qt += 1
                ReDim Preserve q(qt)

                For m = qt - 1 To k Step -1
                    q(m + 1).X = q(m).X
                    q(m + 1).Y = q(m).Y
                Next m

                q(k).X = x1
                q(k).Y = y1

            Else
                ' No larger x was found, so the point goes at the end.
                qt += 1
                ReDim Preserve q(qt)
                q(qt - 1).X = x1
                q(qt - 1).Y = y1
            End If

        Next j

        j = 0
        ' Each pass finds the next run of points whose x values match within ZERO and sorts that
        ' run by y. The hull routine needs points ordered by x and then y.
        Do
            flag = 1
            Dim indexSameX As Integer = -1
            For i As Integer = j To qt - 2
                Dim deltaX As Single = Math.Abs(q(i).X - q(i + 1).X)

                If deltaX <= ZERO Then
                    indexSameX = i
                    Exit For
                End If

            Next i

            If indexSameX > -1 Then

                ' The Hashtable maps each position in the run to its y. Its Keys and Values
                ' collections enumerate in matching order, so the two arrays below stay paired.
                Dim hash As New Hashtable
                hash.Add(indexSameX, q(indexSameX).Y)


                Dim count As Integer = 0
                For i As Integer = indexSameX + 1 To qt - 1
                    Dim deltaX As Single = Math.Abs(q(i).X - q(indexSameX).X)

                    If deltaX <= ZERO Then

                        hash.Add(i, q(i).Y)
                        count += 1
                    Else

                    End If

                Next i

                Dim keys As Integer()
                ReDim keys(count)
                Dim ii = 0
                For Each k As Integer In hash.Keys
                    keys(ii) = k
                    ii += 1
                Next k


                Dim vals As Single()
                ReDim vals(count)
                ii = 0
                For Each v As Single In hash.Values
                    vals(ii) = v
                    ii += 1
                Next v

                ' Sorting y values with their positions as companion keys orders the run by
                ' ascending y.
                Array.Sort(vals, keys)


                ii = 0
                For i As Integer = indexSameX To indexSameX + count
                    q(i).X = q(keys(ii)).X
                    q(i).Y = vals(ii)
                    ii += 1
                Next i


                ' The next search starts after this run; when the run reaches the end of q, the
                ' loop stops.
                If indexSameX + count + 1 < qt - 1 Then
                    j = indexSameX + count + 1
                Else
                    j = qt - 1
                    flag = 0
                End If


            End If
            If indexSameX = -1 Then flag = 0
        Loop While (flag <> 0)

        ' chainHull_2D repeats its first point to close the hull, so the buffer needs room beyond
        ' nn points.
        Dim HH As PointF() = New PointF(nn + 1) {}

        nNode = chainHull_2D(q, nn, HH)


        ' Hull points within ZERO of an already kept point are dropped, which removes the closing
        ' repeat and near-duplicate corners.
        Dim pt As Integer = 0
        For ii2 As Integer = 0 To nNode - 1

            Dim HHx As Single = HH(ii2).X
            Dim HHy As Single = HH(ii2).Y
            Dim kk = 0

            For m1 = 0 To pt - 1
                Dim mindis As Single = get_distance_two_points(HHx, HHy, pArray(m1).X, pArray(m1).Y)
                If mindis <= ZERO Then kk = 1
            Next m1

            If kk = 0 Then
                If pt > 1 Then
                    Dim dis As Single = get_distance_two_points(HHx, HHy, pArray(1).X, pArray(1).Y)
                    If dis <= ZERO Then
                        kk = 1
                        Exit For
                    End If
                End If
            End If


            If kk = 0 Then 'HH(ii2) value is not equals to any pArray
                ReDim Preserve pArray(pt)
                pArray(pt).X = HHx
                pArray(pt).Y = HHy
                pt = pt + 1
            End If

        Next ii2

        ' pArray is trimmed to the points actually kept.
        Array.Resize(pArray, pt)
        nNode = pt


        Exit Sub


    End Sub

    ''' <summary>
    ''' Monotone-chain convex hull. p must already be sorted by x and then by y. It builds the lower
    ''' hull left to right and the upper hull right to left on the stack H, and returns the point
    ''' count, with the first point repeated at the end. Example: sorted (0,0), (0,2), (2,0), (2,2)
    ''' gives (0,0), (2,0), (2,2), (0,2), (0,0) and returns 5. n = 0 returns 0.
    ''' </summary>
    Public Function chainHull_2D(p As PointF(), n As Integer, ByRef H As PointF()) As Integer

        Dim i, bot, top As Integer
        Dim minmin, minmax, maxmin, maxmax As Integer
        Dim xmin, xmax As Single


        If n = 0 Then Exit Function

        bot = 0
        top = -1

        'sort points lexicographically...which is already done in firstSortType
        ' First, find the lower hull
        ' Get the indices of points with min x-coord and min|max y-coord

        minmin = 0
        xmin = p(0).X

        ' minmax ends as the last index sharing the smallest x; those points form the left
        ' vertical edge.
        For i = 1 To n - 1
            If p(i).X <> xmin Then Exit For
        Next i

        minmax = i - 1

        ' When every point has the same x, the hull is the vertical segment from the lowest to the
        ' highest point, closed back to the lowest.
        If minmax = n - 1 Then    ' all points have the same x-coord

            top = top + 1
            H(top).X = p(minmin).X
            H(top).Y = p(minmin).Y

            If p(minmax).Y <> p(minmin).Y Then    ' a nontrivial segment
                top = top + 1
                H(top).X = p(minmax).X
                H(top).Y = p(minmax).Y
            End If

            top = top + 1
            H(top).X = p(minmin).X
            H(top).Y = p(minmin).Y
            Return top + 1
        End If

        ' Get the indices of points with max x-coord and min|max y-coord
        maxmax = n - 1
        xmax = p(n - 1).X

        ' maxmin ends as the first index sharing the largest x; those points form the right
        ' vertical edge.
        For i = n - 2 To 0 Step -1
            If p(i).X <> xmax Then Exit For
        Next i
        maxmin = i + 1

        ' Compute the lower hull on the stack H
        top = top + 1
        H(top).X = p(minmin).X
        H(top).Y = p(minmin).Y

        i = minmax
        i += 1  ' start from next after minmax

        While i <= maxmin
            ' Ignore points on or above the segment joining P(minmin) to P(maxmin)
            If isLeft(p(minmin), p(maxmin), p(i)) >= 0 And i < maxmin Then
                i += 1
                Continue While
            End If

            ' Test if the current point is convex with respect to the
            ' last two points in hull
            While top > 0
                ' Pops stack points until the last two hull points and p(i) make a strict left
                ' turn. Collinear middle points are dropped, so only corners remain.
                If isLeft(H(top - 1), H(top), p(i)) > 0 Then
                    Exit While
                End If
                top -= 1
            End While
            top += 1
            H(top).X = p(i).X
            H(top).Y = p(i).Y
            i += 1
        End While

        ' Next, compute the upper hull on the stack H above the bottom hull

        If maxmax <> maxmin Then    ' if distinct xmax points
            ' With several points at the largest x, the topmost one joins the hull here before the
            ' upper chain starts.
            top += 1
            H(top).X = p(maxmax).X
            H(top).Y = p(maxmax).Y  ' push maxmax point
        End If

        ' bot marks where the upper chain starts, so its pops never remove lower-hull points.
        bot = top ' the bottom hull endpoint

        i = maxmin
        i -= 1

        While i >= minmax
            ' Ignore points on or below the segment joining P(maxmax) to P(minmax)
            If isLeft(p(maxmax), p(minmax), p(i)) >= 0 And i > minmax Then
                i -= 1
                Continue While
            End If

            ' Test is p(i) convex to last 2 points in stack ?
            While top > bot
                If isLeft(H(top - 1), H(top), p(i)) > 0 Then
                    Exit While
                End If
                top -= 1
            End While
            ' Push p(i) onto stack
            top += 1
            H(top).X = p(i).X
            H(top).Y = p(i).Y
            i -= 1
        End While

        ' Closes the hull back at the lowest leftmost point when the left edge has more than one
        ' point.
        If minmax <> minmin Then
            top += 1
            H(top).X = p(minmin).X
            H(top).Y = p(minmin).Y  ' push joining endpoint
        End If

        Return top + 1

    End Function


    ''' <summary>
    ''' Finds the slab's type number in the active table: SlabMeshGroups, or temSlabMeshGroups if
    ''' that is empty, when Mesh2009 is set, and SLABS otherwise. It then looks that type up in
    ''' Slabs_Type and reports the structure type and whether its rib direction is one-way or
    ''' two-way ribbed. When nothing matches, iStrucType stays 1 and RibbedSlab stays False. If
    ''' several entries match, the last one wins.
    ''' </summary>
    Public Sub isRibbedSlab(iSlab As Integer, ByRef iStrucType As Integer, ByRef RibbedSlab As Boolean)

        Dim i, iType As Integer

        RibbedSlab = False


        iStrucType = 1

        iType = 1

        If Mesh2009 = True Then

            ' On a single-line If, every colon-separated statement belongs to Then, so the GoTo
            ' runs only when the group table is populated.
            If NSlabMeshGroup > 0 Then iType = SlabMeshGroups(iSlab).Type : GoTo Last_1

            If NtemSlabMeshGroups > 0 Then iType = temSlabMeshGroups(iSlab).Type : GoTo Last_1

        Else

            iType = SLABS(iSlab).Type

        End If

Last_1:

        For i = 1 To NSlab_Type
            If Slabs_Type(i).TypeNo = iType Then

                iStrucType = Slabs_Type(i).StructureTypeNo

                If SlabStructureTypes(iStrucType).DirectionRibType = SlabDirectionRibTypes.OneWay_Ribbed Or SlabStructureTypes(iStrucType).DirectionRibType = SlabDirectionRibTypes.TwoWay_Ribbed Then
                    RibbedSlab = True
                End If

            End If
        Next i

    End Sub

    ''' <summary>
    ''' Accepts an optionally signed decimal with at most one point, after removing a single
    ''' trailing dot and trimming spaces. Every part of the pattern is optional, so an empty string
    ''' or a lone sign also matches. Example: " -12.5 " and "3." pass, while "1.2.3" and "1e5" fail.
    ''' </summary>
    Public Function ValidateInputToValue(ByVal inputStr As String) As Boolean
        Dim str As String = inputStr
        If str.EndsWith(".") Then
            str = str.Substring(0, str.Length - 1)
        End If
        str = LTrim(str)
        str = RTrim(str)

        Dim pattern As String = "[+-]?[0-9]*\.?[0-9]*"

        Dim reg As Regex = New Regex("^" & pattern & "$")
        Return reg.IsMatch(str)
    End Function

    ''' <summary>
    ''' Normalises the caller's string in place, because it is ByRef, and then requires exactly two
    ''' comma-separated optionally signed decimals. Input with a comma has its whitespace removed;
    ''' input without one has its whitespace-separated words joined by commas. Example: "3  4"
    ''' becomes "3,4" and passes, and "3, 4" also becomes "3,4". An empty input becomes "" and
    ''' fails.
    ''' </summary>
    Public Function ValidateInputToValue2(ByRef inputStr As String) As Boolean
        'USED ONLY FOR POLAR SYSTEM 

        inputStr = LTrim(inputStr)
        inputStr = RTrim(inputStr)

        Dim str2() As String
        Dim ii As Integer

        str2 = Regex.Split(inputStr, "\s+")


        If inputStr.Contains(",") Then
            inputStr = ""
            For ii = 1 To str2.Length
                inputStr = inputStr & str2(ii - 1)
            Next ii

        Else

            inputStr = ""
            For ii = 1 To str2.Length
                inputStr = inputStr & str2(ii - 1) & ","
            Next ii

            ' The join loop leaves a trailing comma, which this removes.
            inputStr = inputStr.Substring(0, inputStr.Length - 1) 'DELETE THE LAST CHARACTER IN STRING

        End If

        Dim pattern1, pattern As String

        pattern1 = "[+-]?[0-9]*\.?[0-9]*"

        pattern = pattern1 & "\," & pattern1

        Dim reg As Regex = New Regex("^" & pattern & "$")
        Return reg.IsMatch(inputStr)

    End Function


    ''' <summary>
    ''' Accepts three comma-separated optionally signed decimals after trimming outer spaces, with
    ''' no spaces allowed next to the commas. Each number may be empty. Example: "1,-2.5,3" and ",,"
    ''' pass, while "1, 2, 3" fails.
    ''' </summary>
    Public Function ValidateInputToValue3(ByVal inputStr As String) As Boolean
        'used for MSC only
        inputStr = LTrim(inputStr)
        inputStr = RTrim(inputStr)


        Dim pattern1, pattern3 As String

        pattern1 = "[+-]?[0-9]*\.?[0-9]*"

        pattern3 = pattern1 & "\," & pattern1 & "\," & pattern1

        Dim reg As Regex = New Regex("^" & pattern3 & "$")
        Return reg.IsMatch(inputStr)


    End Function

    ''' <summary>
    ''' Unsigned decimal with optional surrounding whitespace and no sign; one trailing dot is
    ''' removed first. \b requires the text to end in a digit, so an empty or all-blank string
    ''' fails. Example: "12.5", " 7 " and "3." pass, while "-3" and "123456.5" fail, since at most
    ''' five digits may come before a point.
    ''' </summary>
    Public Function ValidateInputToPositiveValue(ByVal inputStr As String) As Boolean

        Dim str As String = inputStr

        If str.EndsWith(".") Then
            str = str.Substring(0, str.Length - 1)
        End If

        Dim pattern As String
        pattern = "\s*\d{0,5}\.?\d*\b\s*"


        Dim reg As Regex = New Regex("^" & pattern & "$")
        Return reg.IsMatch(str)
    End Function

    ''' <summary>
    ''' The "depth" field drops one leading minus, so negative depths are checked by their
    ''' magnitude; inputStr is ByVal, so the caller's string is unchanged. A bad format or an
    ''' out-of-range value shows a critical message box and returns False. The range applies only
    ''' when at least one bound is non-zero, and then zero is also rejected. Example: with range
    ''' 0..100, "0" fails and "50" passes; with range 0..0, any well-formed value passes.
    ''' </summary>
    Public Function ValidateTextBoxContent_PositiveValueOnly(ByVal inputStr As String, ByVal correctRangeStart As Single, ByVal correctRangeEnd As Single, ByVal messageInput As String) As Boolean

        Dim str As String

        If messageInput = "depth" Then
            If inputStr.StartsWith("-") Then
                inputStr = Microsoft.VisualBasic.Right(inputStr, inputStr.Length - 1)
            End If
        End If

        If ValidateInputToPositiveValue(inputStr) Then
            str = ""
            str = "Enter value between " & correctRangeStart.ToString & " to " & correctRangeEnd.ToString
            If Not (correctRangeStart = 0) Or Not (correctRangeEnd = 0) Then
                ' CSng is safe to reach here only because the pattern check above guarantees a
                ' numeric form.
                If CSng(inputStr) < correctRangeStart Or CSng(inputStr) > correctRangeEnd Or CSng(inputStr) = 0 Then
                    MsgBox("Invalid input for " & messageInput & "." & vbCrLf & str, MsgBoxStyle.Critical)
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Else
            MsgBox("Invalid input for " & messageInput & ".", MsgBoxStyle.Critical)
            Return False
        End If

    End Function

    ''' <summary>
    ''' With allowZero False this calls the four-argument version. With True it runs the same checks
    ''' but accepts zero when it lies within the range. Example: with range 0..100, "0" passes.
    ''' </summary>
    Public Function ValidateTextBoxContent_PositiveValueOnly(ByVal inputStr As String, ByVal correctRangeStart As Single, ByVal correctRangeEnd As Single, ByVal messageInput As String, ByVal allowZero As Boolean) As Boolean

        Dim str As String

        If Not allowZero Then
            Return ValidateTextBoxContent_PositiveValueOnly(inputStr, correctRangeStart, correctRangeEnd, messageInput)
        End If

        If messageInput = "depth" Then
            If inputStr.StartsWith("-") Then
                inputStr = Microsoft.VisualBasic.Right(inputStr, inputStr.Length - 1)
            End If
        End If

        If ValidateInputToPositiveValue(inputStr) Then
            str = ""
            str = "Enter value between " & correctRangeStart.ToString & " to " & correctRangeEnd.ToString
            If Not (correctRangeStart = 0) Or Not (correctRangeEnd = 0) Then
                If CSng(inputStr) < correctRangeStart Or CSng(inputStr) > correctRangeEnd Then
                    MsgBox("Invalid input for " & messageInput & "." & vbCrLf & str, MsgBoxStyle.Critical)
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Else
            MsgBox("Invalid input for " & messageInput & ".", MsgBoxStyle.Critical)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Shrinks frmTarget to fit inside frm, centres it over frm, and clamps a negative left or top
    ''' to 0. Example: frm at (100, 50) sized 800x600 with a 400x300 target places the target at
    ''' (300, 200). Halves of odd differences round to even when stored in Left and Top.
    ''' </summary>
    Sub CentreingForm(ByRef frmTarget As Form, ByVal frm As Form)

        Dim formWidth As Integer
        Dim formHeight As Integer
        Dim targetWidth As Integer
        Dim targetHeight As Integer

        If frmTarget.Width > frm.Width Then frmTarget.Width = frm.Width
        If frmTarget.Height > frm.Height Then frmTarget.Height = frm.Height

        formWidth = frm.Width
        formHeight = frm.Height
        targetWidth = frmTarget.Width
        targetHeight = frmTarget.Height
        frmTarget.Left = frm.Left + (formWidth - targetWidth) / 2
        frmTarget.Top = frm.Top + (formHeight - targetHeight) / 2

        If frmTarget.Left < 0 Then frmTarget.Left = 0
        If frmTarget.Top < 0 Then frmTarget.Top = 0
    End Sub

    ''' <summary>
    ''' Centres frmTarget in the primary screen's working area, which excludes taskbars. This
    ''' version does not shrink the form or clamp negative positions.
    ''' </summary>
    Sub CentreingForm(ByRef frmTarget As Form)

        Dim formWidth As Integer
        Dim formHeight As Integer
        Dim targetWidth As Integer
        Dim targetHeight As Integer

        formWidth = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
        formHeight = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        targetWidth = frmTarget.Width
        targetHeight = frmTarget.Height


        frmTarget.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left + (formWidth - targetWidth) / 2
        frmTarget.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top + (formHeight - targetHeight) / 2


    End Sub

    ''' <summary>
    ''' Solves P1 + k2*(P2 - P1) = P3 + k1*(P4 - P3) by Cramer's rule, with the cross product of the
    ''' two directions as the denominator. For non-parallel lines the crossing point is returned
    ''' even when it lies on the extensions. isec is 1 only when both parameters are strictly
    ''' between 0 and 1, so a touch at an end point gives 0. Parallel or degenerate input leaves
    ''' isec 0 and the point at (-1, -1). Example: (0,0)-(2,2) with (0,2)-(2,0): denominator -8, k2
    ''' = k1 = 0.5, point (1, 1), isec 1.
    ''' </summary>
    Public Sub Section_Dll(
                      ByVal x1 As Single,
                      ByVal y1 As Single,
                      ByVal x2 As Single,
                      ByVal y2 As Single,
                      ByVal x3 As Single,
                      ByVal y3 As Single,
                      ByVal x4 As Single,
                      ByVal y4 As Single,
                      ByRef isec As Integer,
                      ByRef xsec0 As Single,
                      ByRef ysec0 As Single)
        isec = 0
        xsec0 = -1
        ysec0 = -1

        Dim den, apart, k1, k2, xsec, ysec As Single
        Dim x21 As Single = (x2 - x1)
        Dim y21 As Single = (y2 - y1)
        Dim x43 As Single = (x4 - x3)
        Dim y43 As Single = (y4 - y3)

        If (x21 * y43 - y21 * x43) <> 0 Then
            k2 = ((x3 - x1) * y43 - (y3 - y1) * x43) / (x21 * y43 - y21 * x43)
            k1 = ((x3 - x1) * y21 - (y3 - y1) * x21) / (x21 * y43 - y21 * x43) 'the equation of sec point


            xsec = x1 + k2 * x21
            ysec = y1 + k2 * y21

            If k2 > 0.0 And k2 < 1.0 And k1 > 0.0 And k1 < 1.0 Then
                isec = 1
            End If

            xsec0 = xsec
            ysec0 = ysec
        End If

    End Sub
    ''' <summary>
    ''' Replaces each comma with a space rather than deleting it, so "1,2" becomes "1 2" and the
    ''' length is unchanged. Mid and Len are 1-based. With no As clause the String is returned as
    ''' Object.
    ''' </summary>
    Public Function removeCommas(ByVal a As String)
        Dim b As String = ""
        Dim i As Integer
        For i = 1 To Len(a)
            If Mid(a, i, 1) = "," Then b += " " Else b += Mid(a, i, 1)
        Next i
        Return b
    End Function
    ''' <summary>
    ''' Sets the module-wide ZERO tolerance from UNITS; any code other than 0, 1 or 2 leaves ZERO
    ''' unchanged. ZeroAngle is set to 0.01 in every case.
    ''' </summary>
    Public Sub make_zero()

        If UNITS = 0 Then ZERO = 0.001 ' (mm m)=0.001, (cm)=0.01, (dm) =0.1
        If UNITS = 1 Then ZERO = 0.01
        If UNITS = 2 Then ZERO = 0.1
        ZeroAngle = 0.01 'in radian
    End Sub


End Module
