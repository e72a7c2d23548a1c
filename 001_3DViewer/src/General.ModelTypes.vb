' Defines the model's value types for levels, material and section types, wall rotation, parallel
' segment pairs, polygons, area loads and geometry line groups, together with the geometry
' routines that work on them. Many of the polygon methods copy their own 1-based corner arrays
' into a fresh matrix and pass it to module-level routines such as AreaPolygon and
' CheckPointInsideClosedPolygon, so slot 0 of these arrays is never filled. Several members read
' shared module state, among them BuildingMaterialTypes, SlabStructureTypes, Mesh2009 and ZERO, so
' that state must be set before the label, boundary or node lookups run. The CompareTo members let
' arrays of these structures be sorted with Array.Sort by type number, elevation or area.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Linq
Partial Module General

    Partial Friend Structure WallGroup_Structure
        ''' <summary>
        ''' With Option Strict Off the untyped parameters are Object and are resolved at run time.
        ''' The expressions reduce to MxG = MxL*c - MyL*S and MyG = MxL*S + MyL*c, a rotation when S
        ''' and c are the sine and cosine of one angle; e.g. S = 1, c = 0 turns local (1, 0) into
        ''' global (0, 1).
        ''' </summary>
        Sub RotateM_L_to_G(ByVal MxL, ByVal MyL, ByRef MxG, ByRef MyG, ByVal S, ByVal c)
            MyG = -(-MyL * c + MxL * (-S))
            MxG = -MyL * S + MxL * c
        End Sub

        ''' <summary>
        ''' Undoes RotateM_L_to_G for the same S and c by turning the opposite way, so global (0, 1)
        ''' with S = 1, c = 0 comes back as local (1, 0). The results are written to the caller's
        ''' variables through the untyped ByRef VxL and VyL.
        ''' </summary>
        Sub RotateV_G_to_L(ByVal VxG, ByVal VyG, ByRef VxL, ByRef VyL, ByVal S, ByVal c)
            VxL = VxG * c + VyG * S
            VyL = VxG * -S + VyG * c
        End Sub

    End Structure

    ''' <summary>
    ''' Section type record for columns; MaterialTypeNo indexes the shared BuildingMaterialTypes
    ''' array and TypeNo is the only sort key.
    ''' </summary>
    Friend Structure ColumnMaterialType_Structure
        Implements IComparable

        Dim MaterialTypeNo As Integer
        Dim TypeNo As Integer 'section type no.(1,2,3....)
        Dim MeshSize As Single 'mm

        Function GetMaterialLabel() As String
            GetMaterialLabel = Trim(BuildingMaterialTypes(MaterialTypeNo).label)
        End Function

        ''' <summary>
        ''' Orders by TypeNo alone, so two records with the same TypeNo compare equal whatever their
        ''' material or mesh size; an obj of another type fails the conversion to this structure.
        ''' </summary>
        Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim othercolumntype As ColumnMaterialType_Structure = obj
            Return (Me.TypeNo.CompareTo(othercolumntype.TypeNo))
        End Function

    End Structure

    Friend Structure WallMaterialType_Structure
        Implements IComparable
        Dim MaterialTypeNo As Integer
        Dim TypeNo As Integer
        Dim MeshSize As Single 'mm
        Dim NominalCapacity As Single

        ''' <summary>
        ''' MaterialTypeNo must be a valid index into BuildingMaterialTypes or the lookup throws;
        ''' Trim strips padding around the stored label.
        ''' </summary>
        Function GetMaterialLabel() As String
            GetMaterialLabel = Trim(BuildingMaterialTypes(MaterialTypeNo).label)
        End Function
        ''' <summary>
        ''' Same TypeNo ordering as the column record.
        ''' </summary>
        Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim otherwalltype As WallMaterialType_Structure = obj
            Return (Me.TypeNo.CompareTo(otherwalltype.TypeNo))
        End Function
    End Structure

    ''' <summary>
    ''' Slab type record with two lookups: MaterialTypeNo into BuildingMaterialTypes and
    ''' StructureTypeNo into SlabStructureTypes.
    ''' </summary>
    Friend Structure SlabType_Structure
        Implements IComparable
        Dim MaterialTypeNo As Integer
        Dim TypeNo As Integer
        Dim MeshSize As Single 'mm
        Dim StructureTypeNo As Integer
        Function GetMaterialLabel() As String
            GetMaterialLabel = Trim(BuildingMaterialTypes(MaterialTypeNo).label)
        End Function
        Function GetStructureLabel() As String
            GetStructureLabel = Trim(SlabStructureTypes(StructureTypeNo).label)
        End Function

        Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim otherslabtype As SlabType_Structure = obj
            Return (Me.TypeNo.CompareTo(otherslabtype.TypeNo))
        End Function
    End Structure

    ''' <summary>
    ''' Beam section record, sorted by TypeNo like the other type records.
    ''' </summary>
    Friend Structure BeamMaterialType_Structure
        Implements IComparable
        Dim MaterialTypeNo As Integer
        Dim TypeNo As Integer
        Dim MeshSize As Single  'mm

        Function GetMaterialLabel() As String
            GetMaterialLabel = Trim(BuildingMaterialTypes(MaterialTypeNo).label)
        End Function

        Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim otherbeamtype As BeamMaterialType_Structure = obj
            Return (Me.TypeNo.CompareTo(otherbeamtype.TypeNo))
        End Function
    End Structure

    ''' <summary>
    ''' One storey of the model: elevation and height, lateral load arrays, several named centroids,
    ''' the drawn content in CAD, mesh numbering and the plan bounds filled by gettingBoundary.
    ''' </summary>
    Friend Structure Level_Structure
        Implements IComparable

        Dim ID As Integer
        Dim Name As String
        Dim Elevation As Single
        Dim Height As Single
        Dim Mark As String
        Dim Elevation_Relative As Single
        '-------------------------------
        ' define the loading
        Dim WindLoadX() As Single 'Kn
        Dim WindLoadY() As Single 'Kn
        Dim WindLoadMz() As Single 'KN.mm
        Dim EarthquakeLoadX() As Single
        Dim EarthquakeLoadY() As Single
        Dim EarthquakeLoadMz() As Single
        Dim EarthquakeLoadX_Analysis() As Single
        Dim EarthquakeLoadY_Analysis() As Single
        Dim EarthquakeLoadMz_Analysis() As Single
        Dim LateralforceType() As Integer 'indictes whether the load is inputed/calculated
        '0 toward + , 1 toward -
        Dim InterStoreyDrift_X As Single
        Dim InterStoreyDrift_Y As Single
        '--------------------------------------------------
        'define different centroids

        Dim MassCentroid As PointF
        Dim WindForceCentroid As PointF
        Dim WindForceCentroid_ecc As PointF 'user specified
        Dim ShearCentroid As PointF  'floor layout
        Dim EarthquakeForceCentroids() As PointF
        Dim EarthquakeForceCentroid_Auto As PointF  'automatically determined, apply to CDT
        '--------------------------------------------------
        'This contains all the wall, slabs, beams, columns, stairs, footings and lift...
        Dim CAD As CADDrawing_Structure
        Dim Bitmap As Bitmap_Structure

        Dim StartingNodalPointNo As Integer 'starting nodal point no
        Dim StartingElementNo As Integer
        Dim NNode As Integer
        Dim Nodes() As nodalPoint_Structure
        Dim Nelement As Integer 'NODE NUMBER OF ELEMENTS
        Dim ElementMeshGroupNo() As Integer 'stores the element group of the element
        '====================================
        Dim cadFlag As Integer
        Dim NMeshElement As Integer
        Dim MeshElementShapeNumber() As Integer
        Dim Nslabzone As Integer 'number of slab zones
        '==================================================
        Dim xmin As Single 'in this level
        Dim ymin As Single
        Dim xmax As Single
        Dim ymax As Single

        ''' <summary>
        ''' Resets the bounds to inverted extremes, xmin at Single.MaxValue and xmax at
        ''' Single.MinValue, so any real coordinate compared against them replaces them. The global
        ''' Mesh2009 picks the source: slabs when False, geometry line groups otherwise. The error
        ''' code returned in ierr is not checked.
        ''' </summary>
        Sub gettingBoundary()
            xmin = Single.MaxValue
            ymin = Single.MaxValue
            xmax = Single.MinValue
            ymax = Single.MinValue

            Dim ierr As Integer = 0

            If Mesh2009 = False Then
                Call GetSlabsBoundary(ID, xmin, ymin, xmax, ymax, ierr)
            Else
                Call GetGeometryLineGroupsBoundary(ID, xmin, ymin, xmax, ymax, ierr)
            End If

        End Sub

        ''' <summary>
        ''' Sorting an array of levels with this comparer puts them in ascending Elevation, lowest
        ''' storey first; equal elevations compare as 0.
        ''' </summary>
        Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim otherlevel As Level_Structure = obj
            Return (Me.Elevation.CompareTo(otherlevel.Elevation))
        End Function

    End Structure

    ''' <summary>
    ''' Pair of segments; getDistance fills distance, and GetCenterLine fills LineCentre and the two
    ''' side lengths.
    ''' </summary>
    Friend Structure ParallelLine_Structure
        Dim Line1 As Segment
        Dim Line2 As Segment
        Dim distance As Single
        Dim LineCentre As Segment
        Dim LineCentreSideLength1 As Single
        Dim LineCentreSideLength2 As Single

        ''' <summary>
        ''' The gap is measured from Line2's end points to Line1 only; the later two checks of
        ''' Line1's ends against Line2 add only their onLine flags to the result.
        ''' </summary>
        Sub getDistance()
            Dim distance1 As Single
            Dim dmin1, dmin2, dmin3, dmin4 As Single
            dmin1 = 1.0E+30
            dmin2 = 1.0E+30
            dmin3 = 1.0E+30
            dmin4 = 1.0E+30

            Dim onLine1 As Integer, onLine2 As Integer, onLine3 As Integer, onLine4 As Integer
            Dim NEAR_POINTX As Single, NEAR_POINTy As Single
            Dim P1 As PointF, P2 As PointF, PP1 As PointF, PP2 As PointF

            '(1). check #1 point
            Call node_bw_2points(Line1.P0.X, Line1.P0.Y, Line1.P1.X, Line1.P1.Y, Line1.distance, P1.X, P1.Y)
            Call node_bw_2points(Line1.P1.X, Line1.P1.Y, Line1.P0.X, Line1.P0.Y, Line1.distance, P2.X, P2.Y)

            ' PP1 and PP2 hold the segment being projected onto, Line1 here and Line2 after the
            ' reassignment below.
            PP1.X = Line1.P0.X
            PP1.Y = Line1.P0.Y

            PP2.X = Line1.P1.X
            PP2.Y = Line1.P1.Y

            '===================================================================

            Call closest_point_to_line(Line2.P0.X, Line2.P0.Y, PP1.X, PP1.Y, PP2.X, PP2.Y, NEAR_POINTX, NEAR_POINTy, distance1, onLine1)
            ' The first gap also becomes the bound of the second test, so distance ends as the
            ' smaller gap from Line2's ends to Line1.
            If distance1 < dmin1 Then
                distance = distance1
                dmin2 = distance1
            End If
            '(2). check #2 point
            Call closest_point_to_line(Line2.P1.X, Line2.P1.Y, PP1.X, PP1.Y, PP2.X, PP2.Y, NEAR_POINTX, NEAR_POINTy, distance1, onLine2)
            ' Keeps the smaller of the two end gaps; e.g. gaps of 200 and 150 leave distance at
            ' 150.
            If distance1 < dmin2 Then
                distance = distance1
            End If
            '========================================================================

            PP1.X = Line2.P0.X
            PP1.Y = Line2.P0.Y

            PP2.X = Line2.P1.X
            PP2.Y = Line2.P1.Y

            '(3). check #1 point
            Call closest_point_to_line(Line1.P0.X, Line1.P0.Y, PP1.X, PP1.Y, PP2.X, PP2.Y, NEAR_POINTX, NEAR_POINTy, distance1, onLine3)
            '(4). check #2 point
            Call closest_point_to_line(Line1.P1.X, Line1.P1.Y, PP1.X, PP1.Y, PP2.X, PP2.Y, NEAR_POINTX, NEAR_POINTy, distance1, onLine4)

            ' Overrides the measured gap with 0 when all four projection calls return onLine = 0,
            ' whatever distances they found.
            If onLine1 = 0 And onLine2 = 0 And onLine3 = 0 And onLine4 = 0 Then distance = 0.0F
        End Sub

        ''' <summary>
        ''' Builds LineCentre from the midpoints of paired end points and records in
        ''' LineCentreSideLength1 and 2 the distance between each pair. LineCentre is changed only
        ''' on branches that assign it, so callers see its previous value when no branch matches.
        ''' </summary>
        Sub GetCenterLine()
            'obtain the mid-line of the two parallel line
            Dim midLineLength As Single, P_intersect_X, P_intersect_y As Single
            Dim L1 As Single, L2 As Single
            L1 = get_distance_two_points(Line1.P0.X, Line1.P0.Y, Line1.P1.X, Line1.P1.Y)
            L2 = get_distance_two_points(Line2.P0.X, Line2.P0.Y, Line2.P1.X, Line2.P1.Y)
            ' Both lengths are rounded to two decimals, as midLineLength is later, so the range test
            ' tolerates float noise.
            L1 = Math.Round(L1, 2)
            L2 = Math.Round(L2, 2)

            Dim flag As Integer = 0

            Dim P0x, P0y, P1x, P1y As Single
            ' Default pairing is P0 with P0 and P1 with P1, which suits two segments drawn in the
            ' same direction.
            P0x = (Line1.P0.X + Line2.P0.X) / 2
            P0y = (Line1.P0.Y + Line2.P0.Y) / 2
            P1x = (Line1.P1.X + Line2.P1.X) / 2
            P1y = (Line1.P1.Y + Line2.P1.Y) / 2

            'check whether two line insect----------------------
            Dim index As Integer = 0
            Call IntersectionPNT_twoLines(Line1.P0.X, Line1.P0.Y, Line2.P0.X, Line2.P0.Y, Line1.P1.X, Line1.P1.Y, Line2.P1.X, Line2.P1.Y, index, P_intersect_X, P_intersect_y)
            ' When the test reports index 1, or index 0 with both intersection coordinates other
            ' than -1, the ends are paired crosswise and LineCentre is set without any length
            ' check. E.g. Line1 (0,0)-(3000,0) with Line2 (3000,200)-(0,200) paired crosswise
            ' gives a centre line (0,100)-(3000,100) and side lengths of 200.
            If index = 1 Or (index = 0 And P_intersect_X <> -1 And P_intersect_y <> -1) Then
                P0x = (Line1.P0.X + Line2.P1.X) / 2
                P0y = (Line1.P0.Y + Line2.P1.Y) / 2
                P1x = (Line1.P1.X + Line2.P0.X) / 2
                P1y = (Line1.P1.Y + Line2.P0.Y) / 2
                LineCentre.P0.X = P0x
                LineCentre.P0.Y = P0y
                LineCentre.P1.X = P1x
                LineCentre.P1.Y = P1y
                LineCentreSideLength1 = get_distance_two_points(Line1.P0.X, Line1.P0.Y, Line2.P1.X, Line2.P1.Y)
                LineCentreSideLength2 = get_distance_two_points(Line1.P1.X, Line1.P1.Y, Line2.P0.X, Line2.P0.Y)
            Else
                ' Here the side lengths measure the straight pairs, Line1.P0 to Line2.P0 and
                ' Line1.P1 to Line2.P1.
                LineCentreSideLength1 = get_distance_two_points(Line1.P0.X, Line1.P0.Y, Line2.P0.X, Line2.P0.Y)
                LineCentreSideLength2 = get_distance_two_points(Line1.P1.X, Line1.P1.Y, Line2.P1.X, Line2.P1.Y)

                ' midLineLength holds the length of the straight midpoint line. LineCentre
                ' is set only when that length lies between L1 and L2, otherwise it keeps its
                ' previous value. E.g. L1 = 3000, L2 = 2000: a midpoint line of 2500 is kept, one
                ' of 3200 is not.
                midLineLength = get_distance_two_points(P0x, P0y, P1x, P1y)
                midLineLength = Math.Round(midLineLength, 2)

                ' Accepts a midpoint line whose length lies between the shorter and the longer
                ' input, checked in whichever order L1 and L2 fall; both bounds are inclusive, so
                ' equal inputs need an exact match after rounding.
                If L1 >= L2 Then
                    If midLineLength <= L1 And midLineLength >= L2 Then
                        flag = 1
                        LineCentre.P0.X = P0x
                        LineCentre.P0.Y = P0y
                        LineCentre.P1.X = P1x
                        LineCentre.P1.Y = P1y
                    ElseIf L1 = L2 Then
                        If midLineLength = L1 Then
                            flag = 1
                            LineCentre.P0.X = P0x
                            LineCentre.P0.Y = P0y
                            LineCentre.P1.X = P1x
                            LineCentre.P1.Y = P1y
                        Else

                        End If
                    Else

                    End If
                Else
                    If midLineLength >= L1 And midLineLength <= L2 Then
                        flag = 1
                        LineCentre.P0.X = P0x
                        LineCentre.P0.Y = P0y
                        LineCentre.P1.X = P1x
                        LineCentre.P1.Y = P1y
                    Else

                    End If
                End If
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' Two-point segment with two marker flags; its length is always computed from P0 and P1.
    ''' </summary>
    Friend Structure Segment
        Dim P0 As PointF
        Dim P1 As PointF
        Dim Flag1 As Integer 'PARALEL LINE
        Dim Flag_door As Integer  '0-NO DOOR 1-HAS DOOR 2-SELECT
        Private dd As Single
        ''' <summary>
        ''' Each read recomputes the length and stores it in dd; the setter discards its value, so
        ''' assigning distance leaves the reported length unchanged.
        ''' </summary>
        Public Property distance() As Single
            Get
                dd = get_distance_two_points(P0.X, P0.Y, P1.X, P1.Y)
                Return dd
            End Get
            Set(ByVal Value As Single)

            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Project header text plus two lists of distinct values, thicknesses and pressures, each
    ''' stored from index 1 with a separate count.
    ''' </summary>
    Friend Structure Model_Info
        Dim CompanyName As String
        Dim ProjectName As String
        Dim Location As String
        Dim JobName As String
        Dim ClientName As String
        Dim Notes1 As String
        Dim Notes2 As String
        Dim Notes3 As String
        Dim DATE_TIME As Integer
        Dim NThickness As Integer
        Dim ThicknessValue() As Single
        Dim NPressure As Integer 'number of possible pressure values
        Dim PressureValue() As Single

        ''' <summary>
        ''' Returns the 1-based position of ivalue plus one, or 1 when the list is empty or holds no
        ''' exact match. E.g. ThicknessValue(1) = 200 and ThicknessValue(2) = 250: 250 gives 3, 200
        ''' gives 2 and 300 gives 1.
        ''' </summary>
        Function GetThicknessIndex(ByVal ivalue As Single) As Integer

            Dim i As Integer = 1

            If NThickness = 0 Then
                i = i
            Else
                For i1 = 1 To NThickness
                    ' Exact Single equality, so a value that differs only in its last bits is
                    ' treated as absent.
                    If (ThicknessValue(i1) = ivalue) Then
                        i = i1 + 1
                        Return i
                    End If
                Next i1
            End If

            Return i

        End Function

        ''' <summary>
        ''' Appends ivalue only when no exactly equal value is stored, so the list holds no
        ''' duplicates; insertion order is kept and nothing is sorted.
        ''' </summary>
        Sub InsertThickness(ByVal ivalue As Single)

            Dim Flag As Integer = 0
            For i = 1 To NThickness
                If (ThicknessValue(i) = ivalue) Then
                    Flag = 1
                    Exit For
                End If
            Next i

            If Flag = 0 Then
                NThickness = NThickness + 1
                ' ReDim Preserve keeps the earlier values; on a list set to Nothing by
                ' InitializeValue it creates a new array.
                ReDim Preserve ThicknessValue(ModelInfo.NThickness)
                ThicknessValue(NThickness) = ivalue
            End If

        End Sub

        ''' <summary>
        ''' Removes the first exact match through ArrayDeleteElement and lowers the count by one; an
        ''' empty list or a value not present changes nothing.
        ''' </summary>
        Sub DeleteThickness(ByVal ivalue As Single)

            Dim index As Integer, i1 As Integer

            If NThickness = 0 Then
            Else
                index = 0

                For i1 = 1 To NThickness
                    If ThicknessValue(i1) = ivalue Then
                        index = i1
                        Exit For
                    End If
                Next i1

                If index > 0 Then
                    ArrayDeleteElement(ThicknessValue, index)
                    NThickness = NThickness - 1
                End If
            End If

        End Sub

        ''' <summary>
        ''' Same numbering as GetThicknessIndex: match position plus one, or 1 when not found or
        ''' when there are no pressures.
        ''' </summary>
        Function GetPressureIndex(ByVal ivalue As Single) As Integer

            Dim index As Integer = 1

            If NPressure = 0 Then
                index = index
            Else
                For i1 = 1 To NPressure
                    If (PressureValue(i1) = ivalue) Then
                        index = i1 + 1
                        Return index
                    End If
                Next i1
            End If

            Return index

        End Function

        ''' <summary>
        ''' Appends a pressure only when no exactly equal value is already stored.
        ''' </summary>
        Sub InsertPressure(ByVal ivalue As Single)

            Dim Flag As Integer = 0
            For i = 1 To NPressure
                If (PressureValue(i) = ivalue) Then
                    Flag = 1
                    Exit For
                End If
            Next i

            If Flag = 0 Then
                NPressure = NPressure + 1
                ReDim Preserve PressureValue(ModelInfo.NPressure)
                PressureValue(NPressure) = ivalue
            End If
        End Sub

        ''' <summary>
        ''' Mirrors DeleteThickness for the pressure list.
        ''' </summary>
        Sub DeletePressure(ByVal ivalue As Single)

            Dim index As Integer, i1 As Integer

            If NPressure = 0 Then
            Else
                index = 0

                For i1 = 1 To NPressure
                    If PressureValue(i1) = ivalue Then
                        index = i1
                        Exit For
                    End If
                Next i1

                If index > 0 Then
                    ArrayDeleteElement(PressureValue, index)
                    NPressure = NPressure - 1
                End If
            End If

        End Sub

        ''' <summary>
        ''' Clears the text fields and both value lists; DATE_TIME is left as it was. With the
        ''' counts at 0 the loops above never index the Nothing arrays.
        ''' </summary>
        Sub InitializeValue()
            CompanyName = ""
            ProjectName = ""
            Location = ""
            JobName = ""
            ClientName = ""
            Notes1 = ""
            Notes2 = ""
            Notes3 = ""
            NPressure = 0
            PressureValue = Nothing
            NThickness = 0
            ThicknessValue = Nothing
        End Sub

    End Structure

    ''' <summary>
    ''' Closed polygon in 1-based x and y arrays, with cached centroid and bounds fields that
    ''' several methods refresh as a side effect; CompareTo orders polygons by area.
    ''' </summary>
    Friend Structure ClosedLine_Structure
        Implements IComparable

        Dim ncorner As Integer '5 corners,the last one is the same as the first one      
        Dim x() As Single 'global coordinate system
        Dim y() As Single ' 
        Dim xc As Single 'centroid of the polygon
        Dim yc As Single
        '------
        Dim xmin As Single 'boundary
        Dim xmax As Single
        Dim ymin As Single
        Dim ymax As Single
        '--------------
        Dim Area As Single 'calculated area
        '--------------
        Dim xrelative() As Single 'for column, relative to the attached closed line
        Dim yrelative() As Single
        Dim columnLocation As Integer '1-corner, 2- edge, 3-centre
        '---
        Dim FootingShapeNumber As Integer

        ''' <summary>
        ''' Returns True only when ierr comes back 0 and InOutFlag is set; any other
        ''' ierr gives False. includeEdge is passed through unchanged.
        ''' </summary>
        Function PointInside(ByVal x0 As Single, ByVal y0 As Single, Optional ByVal includeEdge As Integer = 1) As Boolean
            Dim isInside As Boolean = False
            Dim xyz_vertices(,) As Single
            ' Corners are copied into a 1-based matrix, column 1 holding x and column 2 holding y,
            ' the layout the polygon routines read.
            ReDim xyz_vertices(Me.ncorner, 2)

            For k7 = 1 To Me.ncorner
                xyz_vertices(k7, 1) = Me.x(k7)
                xyz_vertices(k7, 2) = Me.y(k7)
            Next k7

            Dim InOutFlag As Boolean = False
            Dim onedge As Integer = 0
            Dim ierr As Integer = 0
            Call CheckPointInsideClosedPolygon(x0, y0, Me.ncorner, xyz_vertices, InOutFlag, onedge, ierr, includeEdge)
            If ierr = 0 Then isInside = InOutFlag
            Return isInside
        End Function

        ''' <summary>
        ''' Writes the centroid both to the ByRef arguments and to the xc and yc fields; the three
        ''' literal 0.0F arguments take AreaPolygon's other outputs, which are dropped.
        ''' </summary>
        Sub GetCentroid(ByRef xc1 As Single, ByRef yc1 As Single)
            'note the point is indexed from 1 to N
            'the first point and the last point are the same
            Dim xyz(,) As Single
            ReDim xyz(Me.ncorner, 2)
            For i = 1 To ncorner
                xyz(i, 1) = x(i)
                xyz(i, 2) = y(i)
            Next
            Call AreaPolygon(Me.ncorner, xyz, 0.0F, 0.0F, 0.0F, xc1, yc1)
            xc = xc1
            yc = yc1
        End Sub

        Function GetArea() As Single 'get the area of polygon
            Dim xyz(,) As Single
            ReDim xyz(Me.ncorner, 2)
            For i = 1 To ncorner
                xyz(i, 1) = Me.x(i)
                xyz(i, 2) = Me.y(i)
            Next
            Dim area1 As Single
            ' The last two arguments are the fields xc and yc, so reading the area also refreshes
            ' the stored centroid; the Area field itself is not written.
            Call AreaPolygon(Me.ncorner, xyz, 0.0F, area1, 0.0F, Me.xc, Me.yc)
            Return area1
        End Function

        ''' <summary>
        ''' The ByRef parameters hide the fields of the same names, so the fields change only when a
        ''' caller passes them, as GetIxIy does. A repeated closing corner is scanned too but cannot
        ''' move the bounds.
        ''' </summary>
        Sub GetBoundary(ByRef xmin As Single, ByRef ymin As Single, ByRef xmax As Single, ByRef ymax As Single)
            Dim xyz As New List(Of Single)
            For i = 1 To ncorner
                xyz.Add(x(i))
            Next
            xmin = MinValue(xyz)
            xmax = MaxValue(xyz)

            xyz.Clear()
            For i = 1 To ncorner
                xyz.Add(y(i))
            Next
            ymin = MinValue(xyz)
            ymax = MaxValue(xyz)
        End Sub

        ''' <summary>
        ''' Second moments about centroidal axes parallel to x and y, summed over a 20 by 20 grid of
        ''' cells spanning the bounding box. Each cell whose centre tests inside adds its own moment
        ''' plus cellArea times its centre offset squared. For an axis-aligned 2000 by 1000
        ''' rectangle every cell counts and Ix comes to 2000 * 1000^3 / 12, about 1.67e11; cells cut
        ''' by a slanted edge count whole or not at all.
        ''' </summary>
        Sub GetIxIy(ByRef Ix As Single, ByRef Iy As Single)
            'Note: For non-rectangular shape, such as L shaped, interla corner point should be avoided
            Dim num As Integer = 20
            Dim k1, k2, cellArea, xx, yy As Single
            Dim onedge, ierr As Integer
            ' Refreshes the stored centroid and bounds first, because the grid and the offsets are
            ' built from those fields.
            Call GetCentroid(xc, yc)
            Call GetBoundary(xmin, ymin, xmax, ymax)
            cellArea = ((xmax - xmin) / num) * ((ymax - ymin) / num)
            k1 = (xmax - xmin) / num
            k2 = (ymax - ymin) / num
            Ix = 0
            Iy = 0
            For i = 1 To num
                For j = 1 To num
                    'Find a point that's insde the convex shape
                    xx = xmin + (i - 1) * k1 + k1 / 2
                    yy = ymin + (j - 1) * k2 + k2 / 2
                    Dim isInside As Boolean = False
                    Dim xyz(,) As Single
                    ReDim xyz(Me.ncorner, 2)
                    For ii = 1 To ncorner
                        xyz(ii, 1) = x(ii)
                        xyz(ii, 2) = y(ii)
                    Next ii
                    Call CheckPointInsideClosedPolygon(xx, yy, Me.ncorner, xyz, isInside, onedge, ierr, 1)
                    If isInside = True Then
                        Dim Ix1 As Single, Iy1 As Single
                        ' Ix takes the vertical offset yc - yy and Iy the horizontal offset xc -
                        ' xx.
                        Ix1 = k1 * k2 ^ 3 / 12 + cellArea * Math.Abs(yc - yy) ^ 2
                        Iy1 = k2 * k1 ^ 3 / 12 + cellArea * Math.Abs(xc - xx) ^ 2
                        Ix = Ix + Ix1
                        Iy = Iy + Iy1
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Radius of gyration sqrt(J / A) over a 50 x 50 grid. Each inside cell adds its area times
        ''' (k1^2 + k2^2)/12 plus its centre distance squared to the polar moment J, and the root of J
        ''' over the polygon area is returned. A 100 x 100 cell at the centroid adds 10000 * 20000/12,
        ''' about 10000 * 1667.
        ''' </summary>
        Sub GetGyrationAboutCentroidalZAxis(ByRef Rz_mass As Single)
            Dim num As Integer = 50
            Dim k1, k2, cellArea, xx, yy As Single
            Dim onedge, ierr As Integer
            ' Same refresh of centroid and bounds as GetIxIy, here feeding a finer 50 by 50 grid.
            Call GetCentroid(xc, yc)
            Call GetBoundary(xmin, ymin, xmax, ymax)
            cellArea = ((xmax - xmin) / num) * ((ymax - ymin) / num)
            k1 = (xmax - xmin) / num
            k2 = (ymax - ymin) / num
            Rz_mass = 0
            For i = 1 To num
                For j = 1 To num
                    xx = xmin + (i - 1) * k1 + k1 / 2
                    yy = ymin + (j - 1) * k2 + k2 / 2
                    Dim isInside As Boolean = False
                    Dim xyz(,) As Single
                    ReDim xyz(ncorner, 2)
                    For ii = 1 To ncorner
                        xyz(ii, 1) = x(ii)
                        xyz(ii, 2) = y(ii)
                    Next
                    Call CheckPointInsideClosedPolygon(xx, yy, Me.ncorner, xyz, isInside, onedge, ierr, 1)
                    If isInside = True Then
                        Dim R1 As Single
                        R1 = k1 * k2 * ((k1 ^ 2 + k2 ^ 2) / 12 + get_distance_two_points(xx, yy, xc, yc) ^ 2)
                        Rz_mass = Rz_mass + R1
                    End If
                Next
            Next
            ' GetArea also rewrites xc and yc; a zero area makes the division give a non-finite
            ' Single.
            Rz_mass = Math.Sqrt(Rz_mass / Me.GetArea)
        End Sub

        ''' <summary>
        ''' Offsets the segment (x1,y1)-(x2,y2) with getParallelLine, given (x0,y0) and the argument
        ''' 0.8, then asks PointInsideSlabOneLevel whether each new end lies in a slab on level
        ''' ilevel.
        ''' </summary>
        Private Function IsParallelLineOutsideSlab(ByVal ilevel As Integer, ByVal x0 As Single, ByVal y0 As Single, _
                                                       ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) _
                                                       As Boolean

            Dim slabAtEnd1, slabAtEnd2 As Integer
            Dim r As Boolean = False
            Dim newx1, newx2, newy1, newy2 As Single

            Call getParallelLine(0.8, x1, y1, x2, y2, x0, y0, 0, newx1, newy1, newx2, newy2)

            'check whether either end of the parallel line is out side the slab
            slabAtEnd1 = 0
            ' slabAtEnd1 and slabAtEnd2 are reset before each call. The result is True only when
            ' both ends of the offset line leave their flag at 0.
            Call PointInsideSlabOneLevel(ilevel, newx1, newy1, slabAtEnd1)
            slabAtEnd2 = 0
            Call PointInsideSlabOneLevel(ilevel, newx2, newy2, slabAtEnd2)
            If slabAtEnd1 = 0 And slabAtEnd2 = 0 Then r = True
            Return r
        End Function

        ''' <summary>
        ''' Recomputes both areas on every comparison, so a sort runs AreaPolygon many times and
        ''' refreshes Me's centroid fields each time.
        ''' </summary>
        Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim otherclosedline As ClosedLine_Structure = obj
            Return (Me.GetArea.CompareTo(otherclosedline.GetArea))
        End Function

    End Structure

    ''' <summary>
    ''' Polygonal area load on one level: corners, magnitude and load case, edges built by
    ''' CreateEdge and a profile array of devDept Point3D values.
    ''' </summary>
    Friend Structure AreaLoad_Structure
        '------------
        Dim Hwd As Integer
        Dim label As String
        Dim ncorner As Int16 '5 corners,the last one is the same as the first one      
        Dim x() As Single 'global coordinate system
        Dim y() As Single
        Dim xc As Single
        Dim yc As Single
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases
        Dim FontHwd As Integer
        Dim LevelINDEX As Integer
        '-----------
        Dim nEdge As Integer
        Dim Edge() As Line_Structure
        '--------------
        Dim EyeShotProfile() As devDept.Geometry.Point3D
        '-----------------------

        Sub CreateEdge()
            ' Builds one edge per consecutive corner pair and then a closing edge from the last
            ' corner to the first, so nEdge ends equal to ncorner; with five corners whose fifth
            ' repeats the first, that closing edge has zero length. Restarting at nEdge = 0 with
            ' ReDim Preserve trims any longer array left by an earlier call, and Edge(0) is never
            ' written.
            Dim i As Integer

            nEdge = 0
            For i = 1 To Me.ncorner - 1
                nEdge = nEdge + 1
                ReDim Preserve Me.Edge(nEdge)
                Me.Edge(nEdge).x1 = Me.x(i)
                Me.Edge(nEdge).y1 = Me.y(i)
                Me.Edge(nEdge).x2 = Me.x(i + 1)
                Me.Edge(nEdge).y2 = Me.y(i + 1)
            Next i
            nEdge = nEdge + 1
            ReDim Preserve Me.Edge(Me.nEdge)
            Me.Edge(nEdge).x1 = Me.x(Me.ncorner)
            Me.Edge(nEdge).y1 = Me.y(Me.ncorner)
            Me.Edge(nEdge).x2 = Me.x(1)
            Me.Edge(nEdge).y2 = Me.y(1)
        End Sub

        ''' <summary>
        ''' Writes the centroid straight into xc and yc; the area outputs are passed as literal
        ''' zeros and dropped.
        ''' </summary>
        Sub GetCentroid()
            Dim xyz(,) As Single
            ReDim xyz(Me.ncorner, 2)
            Dim i As Integer
            For i = 1 To ncorner
                xyz(i, 1) = Me.x(i)
                xyz(i, 2) = Me.y(i)
            Next
            Call AreaPolygon(Me.ncorner, xyz, 0, 0, 0, Me.xc, Me.yc)
        End Sub

        ''' <summary>
        ''' Returns AREAP from AreaPolygon; AREAD and the centroid outputs land in locals, so xc and
        ''' yc keep their values, unlike ClosedLine_Structure.GetArea.
        ''' </summary>
        Function Area() As Single 'get the area of polygon
            Dim xyz(,) As Single
            ReDim xyz(Me.ncorner, 2)
            Dim i As Integer
            For i = 1 To Me.ncorner
                xyz(i, 1) = Me.x(i)
                xyz(i, 2) = Me.y(i)
            Next
            Dim AREAP, AREAD, Xg, Yg As Single
            Call AreaPolygon(Me.ncorner, xyz, 0.0F, AREAP, AREAD, Xg, Yg)
            Return AREAP
        End Function

    End Structure

    ''' <summary>
    ''' Drawn polyline or polygon on a level carrying slab attributes such as thickness, type,
    ''' offset, soil contact and pressures; closed_line_groupNo decides in CreateEdge whether the
    ''' outline is closed.
    ''' </summary>
    Friend Structure GeometryLineGroup_Structure
        '------------
        Dim Hwd As Integer
        Dim label As String
        Dim ncorner As Int16 '5 corners,the last one is the same as the first one      
        Dim x() As Single 'global coordinate system
        Dim y() As Single
        Dim closed_line_groupNo As Integer 'linegroup number
        '----marked state-----------------------
        Dim marked As Integer

        '----Slab loading-----------------------
        Dim nInteger() As Integer  ' ,0-type code,1-order,2-isequal,3-idirection,4-relative_slab_no
        Dim colorScheme As Integer
        '----dropdown box----------------------
        Dim isDropdownbox As Integer 'whether it's dropdown box
        Dim dropdown_p1 As PointF 'x1,y1,x2,y2--these are coordinates of the dropdown line 
        Dim dropdown_p2 As PointF
        Dim dropdown_p3 As PointF
        Dim dropdown_p4 As PointF
        Dim LevelINDEX As Integer
        '==================================
        Dim RevitFlag As Integer
        Dim thickness As Single
        Dim type As Integer 'global-1, suspended-2, external-3
        Dim offset As Single
        Dim soilContact As YesNo
        Dim pressure() As Single
        Dim OneTwoWay As OneWay
        Dim temValue As Integer
        Dim stiffnessFactor As Single
        '--------------------------------------
        Dim tested As Integer 'used to indicate the polygon has been tested.
        Dim masternodeMark() As Integer
        '-----------------------
        Dim EyeShotProfile() As devDept.Geometry.Point3D
        '-----------------------

        Dim nEdge As Integer
        Dim Edge() As Line_Structure

        ''' <summary>
        ''' When closed_line_groupNo is 0 the corners form an open chain of ncorner - 1 edges; any
        ''' other value adds the closing edge from the last corner to the first. E.g. four corners
        ''' give three edges when open and four when closed.
        ''' </summary>
        Sub CreateEdge()
            Dim i As Integer
            nEdge = 0
            If Me.closed_line_groupNo = 0 Then
                For i = 1 To Me.ncorner - 1
                    nEdge = nEdge + 1
                    ReDim Preserve Me.Edge(nEdge)
                    Me.Edge(nEdge).x1 = Me.x(i)
                    Me.Edge(nEdge).y1 = Me.y(i)
                    Me.Edge(nEdge).x2 = Me.x(i + 1)
                    Me.Edge(nEdge).y2 = Me.y(i + 1)
                Next i
            Else
                For i = 1 To Me.ncorner - 1
                    nEdge = nEdge + 1
                    ReDim Preserve Me.Edge(nEdge)
                    Me.Edge(nEdge).x1 = Me.x(i)
                    Me.Edge(nEdge).y1 = Me.y(i)
                    Me.Edge(nEdge).x2 = Me.x(i + 1)
                    Me.Edge(nEdge).y2 = Me.y(i + 1)
                Next i

                nEdge = nEdge + 1
                ReDim Preserve Me.Edge(Me.nEdge)
                Me.Edge(nEdge).x1 = Me.x(Me.ncorner)
                Me.Edge(nEdge).y1 = Me.y(Me.ncorner)
                Me.Edge(nEdge).x2 = Me.x(1)
                Me.Edge(nEdge).y2 = Me.y(1)
            End If
        End Sub

        ''' <summary>
        ''' Returns the index of the first corner within ZERO of (x1, y1), or 0 when none is that
        ''' close; as corners start at 1, 0 always means no match. On an outline whose last corner
        ''' repeats the first, a hit on that point returns 1.
        ''' </summary>
        Function isMasterNode(ByVal x1 As Single, ByVal y1 As Single) As Integer
            ' check if the point exist alreay, if it does, return index 
            Dim matchIndex As Integer = 0
            Dim ip As Integer
            Dim px As Single
            Dim Py As Single
            Dim dis As Single
            For ip = 1 To Me.ncorner
                px = Me.x(ip)
                Py = Me.y(ip)
                dis = get_distance_two_points(px, Py, x1, y1)
                If dis <= ZERO Then
                    matchIndex = ip
                    Exit For
                End If
            Next ip
            Return matchIndex
        End Function

    End Structure

End Module
