' Models the members of a floor plan: slab mesh groups, polygon slabs, beams, beam strips, wall
' openings, walls, columns, reinforcement zones and line loads, plus a set of display flags. Each
' structure stores its geometry as end coordinates or 1-based corner arrays and computes area,
' centroid, length, volume or weight when asked. To get a weight, a member finds its type by a
' linear search of the matching type table on TypeNo, then reads the unit weight from
' BuildingMaterialTypes or SlabStructureTypes. Some results depend on call order: a mesh group's
' area field must be set before Weight, an opening's corners must exist before CreateEdge, and in
' the 3d program types Height(h) must store a height before Height(0) can read it.
Imports System.Math
Imports devDept.Geometry


Partial Module General

#Region "membership"

    ''' <summary>
    ''' A slab defined by a list of triangular finite elements rather than by corners; its geometry
    ''' comes from NODE_XY through the three node numbers of each element in ELM_NODE.
    ''' </summary>
    Structure SlabMeshGroup_Structure
        Dim label As String
        Dim nelement As Short
        ''' <summary>
        ''' Entries 1 to nelement hold element numbers used as the first index of ELM_NODE; index 0
        ''' is not read by the methods here.
        ''' </summary>
        Dim elemNo() As Integer
        Dim xmark As Single
        Dim ymark As Single
        Dim thickness As Single
        ''' <summary>
        ''' Every lookup in this structure compares this value with Slabs_Type(n).TypeNo, so it has
        ''' to hold a TypeNo value for those lookups to match.
        ''' </summary>
        Dim type As Integer 'point to the index of type, not typeNo of type
        Dim offset As Single
        Dim soilContact As YesNo
        Dim pressure() As Single
        Dim OneTwoWay As OneWay
        Dim LevelINDEX As Integer
        Dim temValue As Integer
        'Beging Calculated value
        Dim area As Single
        ''' <summary>
        ''' Get_Centroid's ByRef parameters are also named xc and yc and hide these fields inside
        ''' it, so these fields are filled only when a caller passes them in as the arguments.
        ''' </summary>
        Dim xc As Single
        Dim yc As Single
        Dim stiffnessFactor As Single
        Dim color As Color
        Dim xc_1stElement As Single
        Dim yc_1stElement As Single
        Dim DefaulThicknessChanged As Boolean
        'danh cho Eyeshot
        Dim nProfile As Integer
        Dim Profile() As ClosedLine_Structure
        Dim EyeShotProfile() As Point3D
        Dim EyeShotProfilesInner()() As Point3D
        '
        'End Calculated Value

        Function GetMaterialLabel() As String
            Dim n As Integer
            Dim materialLabel As String = ""
            For n = 1 To NSlab_Type
                If Slabs_Type(n).TypeNo = type Then
                    materialLabel = Slabs_Type(n).GetMaterialLabel()
                    Exit For
                End If
            Next n

            Return materialLabel
        End Function
        ''' <summary>
        ''' Same search as GetMaterialLabel, but returns the structure label of the matching slab
        ''' type, or an empty string when there is no match.
        ''' </summary>
        Function GetStructureLabel() As String
            Dim n As Integer
            Dim structureLabel As String = ""
            For n = 1 To NSlab_Type
                If Slabs_Type(n).TypeNo = type Then
                    structureLabel = Slabs_Type(n).GetStructureLabel()
                    Exit For
                End If
            Next n

            Return structureLabel
        End Function
        ''' <summary>
        ''' Area-weighted mean of the triangle centroids. Example: triangles of area 1 centred at
        ''' (0,0) and area 3 centred at (4,0) give sum_x 12 over total area 4, so xc is 3 and yc is
        ''' 0.
        ''' </summary>
        Sub Get_Centroid(ByRef xc As Single, ByRef yc As Single)
            Dim i As Integer
            Dim ielement As Integer
            ' With no elements the sub returns at once, and the caller's xc and yc keep whatever
            ' values they held before.
            If nelement <= 0 Then Exit Sub
            Dim sum_x As Single = 0
            Dim sum_y As Single = 0
            Dim A As Single
            Dim x1, x2, x3 As Single
            Dim y1, y2, y3 As Single
            Dim x_g As Single, y_g As Single
            For i = 1 To nelement
                ielement = elemNo(i)
                x1 = NODE_XY(ELM_NODE(ielement, 1)).X
                y1 = NODE_XY(ELM_NODE(ielement, 1)).Y
                x2 = NODE_XY(ELM_NODE(ielement, 2)).X
                y2 = NODE_XY(ELM_NODE(ielement, 2)).Y
                x3 = NODE_XY(ELM_NODE(ielement, 3)).X
                y3 = NODE_XY(ELM_NODE(ielement, 3)).Y
                x_g = (x1 + x2 + x3) / 3
                y_g = (y1 + y2 + y3) / 3
                ' The absolute area is used so that a triangle with clockwise node order still
                ' adds positive weight instead of cancelling part of the sum.
                A = AreaTriangleXYAbs(x1, y1, x2, y2, x3, y3)
                sum_x += x_g * A
                sum_y += y_g * A
            Next i

            ' Divides by the full group area from GetArea. If every triangle has zero area, the
            ' Single division gives NaN and raises no error.
            xc = sum_x / GetArea()
            yc = sum_y / GetArea()
        End Sub
        ''' <summary>
        ''' Adds the absolute area of each listed element. The result is 0 when nelement is 0,
        ''' because the loop body never runs.
        ''' </summary>
        Function GetArea() As Single
            Dim i As Integer
            GetArea = 0
            For i = 1 To nelement
                GetArea += AreaTriangleElmAbs(elemNo(i))
            Next i
        End Function

        Function Weight() As Single
            Dim isFlatSlab As Boolean
            Dim i As Integer
            ' Assumes a match exists; i keeps the value it had when Exit For fired and is used
            ' straight away as the Slabs_Type index.
            For i = 1 To NSlab_Type
                If type = Slabs_Type(i).TypeNo Then
                    Exit For
                End If
            Next i
            ' Both numbers are used directly as indexes into BuildingMaterialTypes and
            ' SlabStructureTypes, not searched for by a type number.
            Dim materialTypeNo As Integer = Slabs_Type(i).MaterialTypeNo
            Dim structureTypeNo As Integer = Slabs_Type(i).StructureTypeNo

            Dim Teff As Single = 0
            Dim unitWeight As Single

            ' Only the flat types and No_Set take the material weight. Any other rib type leaves
            ' unitWeight at 0, so the weight comes out 0.
            isFlatSlab = SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.TwoWay_Flat Or _
                SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.OneWay_Flat Or _
                SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.No_Set

            If isFlatSlab = True Then
                unitWeight = BuildingMaterialTypes(materialTypeNo).Weight
            ElseIf SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.OneWay_Ribbed Or _
                    SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.TwoWay_Ribbed Then
                ' Ribbed types take their unit weight and effective thickness from the structure
                ' type itself, not from the material.
                unitWeight = SlabStructureTypes(structureTypeNo).weight
                Teff = SlabStructureTypes(structureTypeNo).Teff
            End If
            Dim Tinc As Single = Me.thickness
            ' A positive Teff replaces the slab thickness. Example: thickness 0.3 with Teff 0.15
            ' uses 0.15, while Teff 0 keeps 0.3.
            If Teff > 0 Then Tinc = Teff

            ' This uses the stored area field, not GetArea(), so area must be filled in before
            ' Weight is called. Example: area 20, Tinc 0.2, unitWeight 25 gives 100.
            Weight = Me.area * Tinc * unitWeight
        End Function

    End Structure
    ''' <summary>
    ''' A slab given directly as a closed polygon of corner coordinates; area and centroid are
    ''' recomputed from the corners on every call.
    ''' </summary>
    Structure Slabs_Structure
        Dim Hwd As Integer ' pointer to Layout handle, 0 represents that the object has not been drawn
        Dim label As String
        Dim ncorner As Short
        ''' <summary>
        ''' Corners are read from index 1 to ncorner in both arrays; index 0 is not used by the
        ''' methods here.
        ''' </summary>
        Dim x() As Single
        Dim y() As Single
        Dim thickness As Single
        Dim type As Integer 'point to the index of typeNo, not index!
        Dim offset As Single
        Dim soilContact As YesNo
        Dim pressure() As Single
        Dim OneTwoWay As OneWay    'this is not used up-to-2010/02/19

        Dim stiffnessFactor As Single
        Dim labelHwd As Integer
        Dim LevelINDEX As Integer

        Dim EyeShotProfile() As Point3D

        Function GetMaterialLabel() As String
            Dim n As Integer
            Dim materialLabel As String = ""
            For n = 1 To NSlab_Type
                If Slabs_Type(n).TypeNo = type Then
                    materialLabel = Slabs_Type(n).GetMaterialLabel()
                    Exit For
                End If
            Next n

            Return materialLabel
        End Function
        ''' <summary>
        ''' Copies the corners into an (ncorner, 2) array, with column 1 for x and column 2 for y
        ''' and row 0 left unused, then lets AreaPolygon write the centroid into the caller's ByRef
        ''' xc and yc.
        ''' </summary>
        Sub Get_Centroid(ByRef xc As Single, ByRef yc As Single)
            Dim i As Integer
            Dim xy(ncorner, 2) As Single
            For i = 1 To ncorner
                xy(i, 1) = x(i)
                xy(i, 2) = y(i)
            Next i
            AreaPolygon(ncorner, xy, 0, Nothing, Nothing, xc, yc)
        End Sub

        ''' <summary>
        ''' The function's own return variable Area is passed to AreaPolygon, which is where the
        ''' result comes from; no other line assigns it.
        ''' </summary>
        Function Area() As Single
            Dim i As Integer
            Dim xy(ncorner, 2) As Single
            For i = 1 To ncorner
                xy(i, 1) = x(i)
                xy(i, 2) = y(i)
            Next i
            Dim xc, yc As Single
            AreaPolygon(ncorner, xy, 0, Area, 0, xc, yc)
        End Function

        ''' <summary>
        ''' Follows the same type lookup and flat-versus-ribbed classification as the mesh group's
        ''' Weight, so the same rules for Teff and a zero unit weight apply.
        ''' </summary>
        Function Weight() As Single
            Dim isFlatSlab As Boolean
            Dim i As Integer
            For i = 1 To NSlab_Type
                If type = Slabs_Type(i).TypeNo Then
                    Exit For
                End If
            Next i
            Dim materialTypeNo As Integer = Slabs_Type(i).materialTypeNo
            Dim structureTypeNo As Integer = Slabs_Type(i).structureTypeNo

            Dim Teff As Single = 0
            Dim unitWeight As Single

            isFlatSlab = SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.TwoWay_Flat Or _
                SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.OneWay_Flat Or _
                SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.No_Set

            If isFlatSlab = True Then
                unitWeight = BuildingMaterialTypes(materialTypeNo).Weight
            ElseIf SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.OneWay_Ribbed Or _
                    SlabStructureTypes(structureTypeNo).DirectionRibType = SlabDirectionRibTypes.TwoWay_Ribbed Then
                unitWeight = SlabStructureTypes(structureTypeNo).weight
                Teff = SlabStructureTypes(structureTypeNo).Teff
            End If
            Dim Tinc As Single = Me.thickness
            If Teff > 0 Then Tinc = Teff

            ' Example: Area() 20, Tinc 0.2, unitWeight 25 gives 100. Unlike the mesh group, the area is
            ' recomputed from the corners on every call.
            Weight = Me.Area() * Tinc * unitWeight
        End Function


    End Structure
    ''' <summary>
    ''' A straight beam from (x1,y1) to (x2,y2) with a rectangular section of width by depth; its
    ''' weight comes from the material of its beam type.
    ''' </summary>
    Structure Beams_Structure
        Dim Hwd As Integer  'pointer to line handle, 0 represents the object has not been drawn
        Dim label As String
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim width As Single
        Dim depth As Single
        Dim depth_overlap As Single    'align by top only
        Dim EndFixity As BeamEndFixity
        Dim type As Integer 'point to the index of typeNo, not index!
        Dim offset As Single
        Dim labelHwd As Integer
        Dim LevelINDEX As Integer
        Dim mark As Integer

        Dim EyeShotProfile() As Point3D
        '
        'First index represent loadcase,
        ' i=1: DEAD
        ' i=2: LIVE
        ' i=3: EQX
        ' i=4: EQY
        ' i=5: WIND
        Dim Design_TS_TDY As BeamDesign_Structure_TDY

        'Start - Calculated variable
        Dim Mpositve_lcase() As Single
        Dim Mnegtive_lcase() As Single
        Dim Mpositive_lcombination() As Single
        Dim Mnegtive_lcombination() As Single
        Dim Shear_lcase() As Single
        Dim Shear_lcombination() As Single

        ''' <summary>
        ''' Linear search of Beams_Type on TypeNo; returns an empty string if no entry matches.
        ''' </summary>
        Function GetMaterialLabel() As String
            Dim n As Integer
            Dim materialLabel As String = ""
            For n = 1 To NBeam_Type
                If Beams_Type(n).TypeNo = type Then
                    materialLabel = Beams_Type(n).GetMaterialLabel()
                    Exit For
                End If
            Next n

            Return materialLabel
        End Function

        ''' <summary>
        ''' Plan length between the two end points, so the beam's length, mid-point and weight all
        ''' follow the current end coordinates.
        ''' </summary>
        Function length() As Single
            Return get_distance_two_points(x1, y1, x2, y2)
        End Function

        Sub GetMidPoint(ByRef xc As Single, ByRef yc As Single)
            xc = (x1 + x2) / 2
            yc = (y1 + y2) / 2
        End Sub

        ''' <summary>
        ''' Abs keeps the area positive even if one dimension is stored with a negative sign.
        ''' </summary>
        Function CrossSectionArea() As Single
            Return Abs(width * depth)
        End Function
        ''' <summary>
        ''' Example: width 0.3, depth 0.5, length 6 and unit weight 25 give 0.3 × 0.5 × 6 × 25 =
        ''' 22.5. The lookup expects a matching TypeNo in the same way as the slab Weight.
        ''' </summary>
        Function Weight() As Single
            Dim i As Integer
            For i = 1 To NBeam_Type
                If type = Beams_Type(i).TypeNo Then
                    Exit For
                End If
            Next i
            Dim materialTypeNo As Integer = Beams_Type(i).MaterialTypeNo

            Dim denSity As Single = BuildingMaterialTypes(materialTypeNo).Weight

            Weight = width * depth * length() * denSity
        End Function


    End Structure
    ''' <summary>
    ''' A strip of given width along the line (x1,y1)–(x2,y2), divided into nDivision parts; it has
    ''' only length and mid-point helpers and no weight.
    ''' </summary>
    Structure BeamStrip_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim width As Single
        Dim nDivision As Integer
        Dim DefineMethod As WideBeamDefinedMethod

        Dim panelString As String

        Dim labelHwd As Integer
        Dim LevelINDEX As Integer

        Function length() As Single
            Return get_distance_two_points(x1, y1, x2, y2)
        End Function

        Sub GetMidPoint(ByRef xc As Single, ByRef yc As Single)
            xc = (x1 + x2) / 2
            yc = (y1 + y2) / 2
        End Sub
    End Structure
    ''' <summary>
    ''' An opening placed in the host wall's own 2D frame. The code compares x0 + width with the
    ''' wall length and y0 + height with the wall height, so x runs along the wall and y runs up
    ''' from its base.
    ''' </summary>
    Structure Wall_DoorWindow_structure
        Implements IComparable
        Dim x0 As Single    'align by left top
        Dim y0 As Single    'align by left top
        Dim width As Single
        Dim height As Single

        Dim EyeShotProfile() As Point3D
        ''' <summary>
        ''' Index into WALLS. It must point at a valid wall before IsEdgeWindowOrDoor runs, because
        ''' that method reads the wall's length and height through it.
        ''' </summary>
        Dim HostWallNumber As Integer
        'start - calculated variables
        Dim ncorner As Integer  'same as nstep
        Dim x() As Single
        Dim y() As Single

        Dim nEdge As Integer
        Dim Edge() As Line_Structure
        ''' <summary>
        ''' True when the opening touches any side of its wall: the base (y0 = 0), the left end (x0
        ''' = 0), or within ZERO of the right end or the top.
        ''' </summary>
        Function IsEdgeWindowOrDoor() As Boolean
            Dim isEdge As Boolean = False

            If y0 = 0 Then
                isEdge = True

            Else
                ' Gap between the right side of the opening and the wall end. Example: wall length
                ' 5, x0 3.5 and width 1 leave a gap of 0.5, which counts as an edge only if it is
                ' below ZERO.
                If WALLS(HostWallNumber).length - (x0 + width) < ZERO Then
                    isEdge = True

                Else
                    ' Height is called with no argument here, so in the 3d program types it reads
                    ' the wall's cached Height_file_open, and in oxst it reads the level height.
                    If WALLS(HostWallNumber).Height - (y0 + height) < zero Then
                        isEdge = True

                    Else
                        If x0 = 0 Then isEdge = True

                    End If

                End If

            End If

            Return isEdge
        End Function

        ''Only apply for window
        Sub GetXY()
            ' Corners run anticlockwise from the lower-left corner. Example: x0 1, y0 0, width 2
            ' and height 1.5 give (1,0), (3,0), (3,1.5) and (1,1.5).
            ncorner = 4
            ReDim x(4)
            ReDim y(4)
            x(1) = x0
            y(1) = y0
            x(2) = x0 + width
            y(2) = y0
            x(3) = x0 + width
            y(3) = y0 + height
            x(4) = x0
            y(4) = y0 + height

            Call CreateEdge()
        End Sub
        ''' <summary>
        ''' Builds one edge per corner and closes the loop, so 4 corners give the edges 1–2, 2–3,
        ''' 3–4 and 4–1. Needs ncorner and the x and y arrays filled first, which GetXY does.
        ''' </summary>
        Sub CreateEdge()
            nEdge = 0

            For i As Integer = 1 To ncorner - 1
                nEdge += 1
                ' The array grows by one slot per edge while keeping earlier edges; slot 0 stays
                ' unused, so edges sit at indices 1 to nEdge.
                ReDim Preserve Edge(nEdge)
                Edge(nEdge).x1 = x(i)
                Edge(nEdge).y1 = y(i)
                Edge(nEdge).x2 = x(i + 1)
                Edge(nEdge).y2 = y(i + 1)
            Next i
            ' The closing edge joins the last corner back to corner 1. Without it the outline
            ' would stay open.
            nEdge += 1
            ReDim Preserve Edge(nEdge)
            Edge(nEdge).x1 = x(ncorner)
            Edge(nEdge).y1 = y(ncorner)
            Edge(nEdge).x2 = x(1)
            Edge(nEdge).y2 = y(1)
        End Sub

        ''' <summary>
        ''' Orders openings by x0 alone, so sorting an array of them places the openings left to
        ''' right along the wall; openings with the same x0 compare as equal. CType throws
        ''' InvalidCastException if obj is a different type.
        ''' </summary>
        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Dim b As Wall_DoorWindow_structure = CType(obj, Wall_DoorWindow_structure)
            Return Me.x0.CompareTo(b.x0)

        End Function
    End Structure
    ''' <summary>
    ''' A wall segment from (x1,y1) to (x2,y2) with its openings, finite-element data and design
    ''' results; its weight comes from the plan area times the height.
    ''' </summary>
    Structure Walls_Structure
        Dim Hwd As Integer 'pointer to line handle, 0 represents that the object has not been drawn
        Dim label As String
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim thickness As Single
        Dim EndFixity As EndFixity
        Dim type As Integer 'point to the index of typeNo, not index!
        Dim BelowAbove As Location
        Dim PartialFixity As String
        Dim labelHwd As Integer
        Dim LevelINDEX As Integer
        Dim VerticalSupport As Integer
        Dim footingHwd As Integer
        Dim hasDoorWindow As Integer        '1: yes; 0: no
        Dim nDoorWindows As Integer
        ''' <summary>
        ''' The openings of this wall; their CompareTo lets the array be sorted by position along
        ''' the wall.
        ''' </summary>
        Dim DoorWindows() As Wall_DoorWindow_structure
        Dim end1Extended As Integer
        Dim end1OriginalX As Single
        Dim end1OriginalY As Single
        Dim end2Extended As Integer
        Dim end2OriginalX As Single
        Dim end2OriginalY As Single
        Dim topMeshGroups As String
        Dim btmMeshGroups As String

        Dim mark As Integer

        Dim EyeShotProfile() As Point3D
        'Start-Calculated Variable
        '  bum field
        Dim nEdge As Integer
        Dim Edge() As Line_Structure
        ' Finite Element Layer
        ' for 12-jan-2015
        Dim Edge3D() As Line_Structure3D
        Dim GroupNumber As Integer
        Dim N_reactionString As String
        Dim InternalForcesString() As String
        Dim InternalForce_lcase() As InternalForce_structure
        Dim InternalForce_lcomb() As InternalForce_structure
        Dim n_vertices As Integer
        Dim nInternalVertices As Integer
        '
        Dim dx_FE_size As Single
        Dim dy_FE_size As Single
        Dim InternalVertices() As Wall_FiniteElement_structure
        Dim Vertices() As Wall_FiniteElement_structure
        Dim R_lcase() As ReactionbyType_structure

        Dim R_lcomb() As ReactionbyType_structure
        Dim Design_Eurocode As WallDesignStructure_Eurocode 'for each combination
        Dim Design_TS_TDY As WallDesignStructure_TDY

        Dim NSegArea As Integer
        Dim SegArea() As Segments_AreaMethod_Structure

        ''' <summary>
        ''' Two end zones of lengths L1 and L2 with their own thicknesses t1 and t2. volume uses
        ''' them in place of the main thickness over those lengths.
        ''' </summary>
        Dim t1 As Single
        Dim t2 As Single
        Dim L1 As Single
        Dim L2 As Single

        Dim btmInSlab As Boolean
        Dim topInSlab As Boolean
        Dim steelRatio As Single
        Dim exposureType As ConcreteExposureType

        ''' <summary>
        ''' Cached height for the 3d program types. Height(h) with a nonzero h writes it, and
        ''' Height(0) reads it back.
        ''' </summary>
        Dim Height_file_open As Single
        ''' <summary>
        ''' Has no As clause, so it returns Object. A nonzero iHeight sets the value and a zero
        ''' iHeight reads it, but the stored value changes only in the structure instance the call
        ''' is made on.
        ''' </summary>
        Function Height(Optional ByVal iHeight As Single = 0)

            ' Fallback of 3 for any programType not handled below.
            Dim myHeight As Object = 3

            If programType = myProgramType.oxst Then
                ' Maps LevelINDEX to the LEVELS table counted back from NLEVEL. Example: NLEVEL 5
                ' and LevelINDEX 1 read LEVELS(4).
                myHeight = LEVELS(NLEVEL - LevelINDEX).Height
            End If

            If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then
                ' A zero argument means "read", so a wall can never store a height of 0 through
                ' this method.
                If iHeight = 0 Then
                    myHeight = Height_file_open
                Else
                    myHeight = iHeight
                    Height_file_open = iHeight
                End If
            End If

            Return myHeight
        End Function
        ''' <summary>
        ''' Tests whether a point lies inside a box around the wall axis that extends past both ends
        ''' and to both sides by iedgeD.
        ''' </summary>
        Function pointIn(ByVal x0 As Single, ByVal y0 As Single, ByVal iedgeD As Single) As Boolean
            Dim myOutput As Boolean = False

            Dim bounDaryPolygon As New ClosedLine_Structure
            bounDaryPolygon.ncorner = 4
            ReDim bounDaryPolygon.x(4)
            ReDim bounDaryPolygon.y(4)
            Dim wallLength As Single = length()

            ' Example: a wall 4 long with iedgeD 0.1 gives a box 4.2 long and 0.2 wide, centred on
            ' the wall.
            node_bw_2pointsY(x1, y1, x2, y2, -iedgeD, iedgeD, bounDaryPolygon.x(1), bounDaryPolygon.y(1))
            node_bw_2pointsY(x1, y1, x2, y2, wallLength + iedgeD, iedgeD, bounDaryPolygon.x(2), bounDaryPolygon.y(2))
            node_bw_2pointsY(x1, y1, x2, y2, wallLength + iedgeD, -iedgeD, bounDaryPolygon.x(3), bounDaryPolygon.y(3))
            node_bw_2pointsY(x1, y1, x2, y2, -iedgeD, -iedgeD, bounDaryPolygon.x(4), bounDaryPolygon.y(4))

            ' The box is tested with PointInside on the four corners built above, whose extent is
            ' set by the ±iedgeD offsets and by -iedgeD and wallLength + iedgeD along the wall.
            If bounDaryPolygon.PointInside(x0, y0, 1) Then
                myOutput = True
            End If

            Return myOutput
        End Function
        Function GetMaterialLabel() As String
            Dim n As Integer
            Dim materialLabel As String = ""
            For n = 1 To NWall_Type
                If Walls_Type(n).TypeNo = type Then
                    materialLabel = Walls_Type(n).GetMaterialLabel()
                    Exit For
                End If
            Next n

            Return materialLabel
        End Function
        ''' <summary>
        ''' Packs the wall end points into a Segment for the segment routines, with P0 at end 1 and
        ''' P1 at end 2.
        ''' </summary>
        Function get_Segment() As Segment
            Dim seg0 As Segment
            seg0.P0.X = x1
            seg0.P0.Y = y1
            seg0.P1.X = x2
            seg0.P1.Y = y2

            Return seg0
        End Function
        Function isPointOnLine(ByVal p As System.Drawing.PointF) As Boolean
            Dim myOutput As Boolean = False

            Dim seg0 As Segment = get_Segment()

            ' Only a result of 1 from inSegment_advanced counts as on the line; any other value
            ' returns False.
            If inSegment_advanced(p, seg0) = 1 Then
                myOutput = True
            End If

            Return myOutput
        End Function
        Function isPointOnTwoEnds(ByVal p As System.Drawing.PointF) As Boolean
            Dim myOutput As Boolean = False

            ' True if the point is within ZERO of either end. Or, unlike OrElse, computes both
            ' distances every time.
            If get_distance_two_points(p.X, p.Y, x1, y1) <= ZERO Or _
            get_distance_two_points(p.X, p.Y, x2, y2) <= ZERO Then
                myOutput = True
            End If

            Return myOutput
        End Function
        Function length() As Single
            Return get_distance_two_points(x1, y1, x2, y2)
        End Function

        Sub GetMidPoint(ByRef xc As Single, ByRef yc As Single)
            xc = (x1 + x2) / 2
            yc = (y1 + y2) / 2
        End Sub
        ''' <summary>
        ''' Plan area is the middle part at the main thickness plus the two end zones. Example:
        ''' length 5, L1 = L2 = 0.5, thickness 0.2 and t1 = t2 = 0.3 give 4 × 0.2 + 0.15 + 0.15 =
        ''' 1.1; with height 3 the volume is 3.3.
        ''' </summary>
        Function volume() As Single
            Dim planArea As Single = 0
            planArea = planArea + (length() - L1 - L2) * thickness
            planArea = planArea + L1 * t1
            planArea = planArea + L2 * t2
            ' Height returns Object, so this product is computed through late binding and
            ' converted back to Single on return.
            Return planArea * Height(0)
        End Function
        ''' <summary>
        ''' Volume times the unit weight of the material of the wall type found by TypeNo; a
        ''' matching type is expected, as in the other Weight methods.
        ''' </summary>
        Function Weight() As Single
            Dim i As Integer
            For i = 1 To NWall_Type
                If type = Walls_Type(i).TypeNo Then
                    Exit For
                End If
            Next i
            Dim materialTypeNo As Integer = Walls_Type(i).MaterialTypeNo

            Dim denSity As Single = BuildingMaterialTypes(materialTypeNo).Weight

            Return volume() * denSity
        End Function
    End Structure
    ''' <summary>
    ''' A column at plan point (x,y) whose section depends on Shape: A by B for rectangular, A as
    ''' the diameter for circular, and CurveArray for complex.
    ''' </summary>
    Structure Cols_Structure
        Dim Hwd As Integer 'pointer to line handle, 0 represents that the object has not been drawn
        Dim label As String
        Dim x As Single
        Dim y As Single
        Dim Shape As Shape
        Dim A As Single 'parameter 1
        Dim B As Single 'parameter 2
        Dim Angle As Single
        Dim EndFixity As EndFixity
        Dim type As Integer 'point to the index of column_type, not index!
        Dim BelowAbove As Location
        Dim PartialFixity As String
        Dim labelHwd As Integer

        Dim NoCurves As Integer
        ''' <summary>
        ''' volume and Area read only CurveArray(1), so for a complex section every other curve is
        ''' left out of those results.
        ''' </summary>
        Dim CurveArray() As ClosedLine_Structure
        Dim LastIsAvailable As Boolean

        Dim LevelINDEX As Integer
        Dim VerticalSupport As Integer
        Dim footingHwd As Integer
        Dim topMeshGroups As String
        Dim btmMeshGroups As String

        Dim SelectedForPointLoad As Boolean

        Dim mark As Integer
        Dim string1 As String

        Dim EyeShotProfile() As Point3D
        ''' <summary>
        ''' Filled at indices 1 to 4 by GetRectangularCornerCoordinates; it stays unset for shapes
        ''' other than rectangular.
        ''' </summary>
        Dim recCorner() As PointF
        ' Finite Element Layer
        ' for 12-jan-2015
        ' este I de dung cho thu gon ten
        Dim N_reactionString As String
        ' den day
        Dim averageSlabConcreteStrength_Bottom As Integer
        Dim averageSlabConcreteStrength_Top As Integer
        Dim UserDefinedDesign As UserDefinedColumnDesign_Structure      'UpTo2008
        Dim UserDefinedDesign_TS_TDY As UserDefinedColumnDesign_Structure
        Dim Design As ColumnDesign_Structure    'UpTo2008
        '
        'Design_TS_TDY(1): _lcase
        'Design_TS_TDY(2): _lcomb
        '
        Dim Design_TS_TDY As ColumnDesignStructure_TDY

        'Start - variable Calculated
        Dim LocationOnPlan As Integer
        Dim perimeter_length As Single
        Dim R_lcase() As ReactionbyType_structure
        Dim R_lcomb() As ReactionbyType_structure
        Dim InternalForce_lcase() As InternalForce_structure
        Dim InternalForce_lcomb() As InternalForce_structure


        Dim Design_Eurocode As ColumnDesignStructure_Eurocode

        Dim topInSlab As Boolean
        Dim btmInSlab As Boolean
        Dim mass_level_btm As Integer  '(0,1,2,...)
        Dim mass_level_top As Integer  '(0,1,2,...)

        Dim Height_file_open As Single
        Dim steelRatio As Single
        Dim ExposureType As ConcreteExposureType


        ''' <summary>
        ''' Same scheme as the wall's Height: oxst reads the level height, the 3d types read or set
        ''' Height_file_open, and any other type gets 3.
        ''' </summary>
        Function Height(Optional ByVal iHeight As Single = 0)
            Dim myHeight As Object = 3

            If programType = myProgramType.oxst Then
                myHeight = LEVELS(NLEVEL - LevelINDEX).Height
            End If

            If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then
                If iHeight = 0 Then
                    myHeight = Height_file_open
                Else
                    myHeight = iHeight
                    Height_file_open = iHeight
                End If
            End If

            Return myHeight
        End Function

        Function GetMaterialLabel() As String
            Dim n As Integer
            Dim materialLabel As String = ""
            For n = 1 To NColumn_Type
                If Columns_Type(n).TypeNo = type Then
                    materialLabel = Columns_Type(n).GetMaterialLabel()
                    Exit For
                End If
            Next n

            Return materialLabel
        End Function

        ''' <summary>
        ''' Leaves non-rectangular columns untouched. For rectangular ones, column_angle turns the
        ''' centre, dimensions A and B and Angle into the four corner points.
        ''' </summary>
        Sub GetRectangularCornerCoordinates()
            If Shape <> Shape.Rectangular Then Exit Sub

            ReDim recCorner(4)
            column_angle(x, y, A, B, Angle, recCorner(1).X, recCorner(1).Y, _
                recCorner(2).X, recCorner(2).Y, _
                recCorner(3).X, recCorner(3).Y, _
                recCorner(4).X, recCorner(4).Y)

        End Sub

        ''' <summary>
        ''' Section area times Height(0). Example: a circular column with A 0.4 gives π × 0.2² ≈
        ''' 0.1257, and a height of 3 gives about 0.377. A shape that none of the three blocks
        ''' handles leaves the volume at 0.
        ''' </summary>
        Function volume() As Single
            Dim columnVolume As Single
            If Shape = Shape.Rectangular Then
                columnVolume = A * B * Height(0)
            End If
            If Shape = Shape.Circular Then
                columnVolume = (Pi * (A / 2) ^ 2) * Height(0)
            End If
            If Shape = Shape.Complex Then
                ' Uses the area of the first closed curve only.
                columnVolume = CurveArray(1).GetArea * Height(0)
            End If

            Return columnVolume
        End Function

        ''' <summary>
        ''' The same shape cases as volume, but without the height. A shape that none of the cases
        ''' handles returns 0.
        ''' </summary>
        Function Area() As Single
            Dim sectionArea As Single
            If Shape = Shape.Rectangular Then
                sectionArea = A * B
            End If
            If Shape = Shape.Circular Then
                sectionArea = (Pi * (A / 2) ^ 2)
            End If
            If Shape = Shape.Complex Then
                sectionArea = CurveArray(1).GetArea
            End If

            Area = sectionArea
        End Function

        ''' <summary>
        ''' Volume times the unit weight of the material of the column type found by TypeNo; a
        ''' matching type is expected to exist.
        ''' </summary>
        Function Weight() As Single
            Dim i As Integer
            For i = 1 To NColumn_Type
                If type = Columns_Type(i).TypeNo Then
                    Exit For
                End If
            Next i
            Dim materialTypeNo As Integer = Columns_Type(i).MaterialTypeNo

            Dim denSity As Single = BuildingMaterialTypes(materialTypeNo).weight

            Weight = Me.volume() * denSity
        End Function
    End Structure
    ''' <summary>
    ''' A polygon zone for reinforcement stored as 1-based corners; its area and centroid come from
    ''' AreaPolygon the same way as for Slabs_Structure.
    ''' </summary>
    Structure Ast_Zone_Structure
        Dim Hwd As Integer 'pointer to line handle, 0 represents that the object has not been drawn
        Dim label As String
        Dim x() As Single
        Dim y() As Single
        Dim ncorner As Short

        Dim location As Ast_Location

        Dim labelHwd As Integer
        Dim LevelINDEX As Integer
        ''' <summary>
        ''' Copies the corners into a 1-based (ncorner, 2) array. The return variable Area is passed
        ''' to AreaPolygon, which supplies the result.
        ''' </summary>
        Function Area() As Single
            Dim i As Integer
            Dim xy(ncorner, 2) As Single
            For i = 1 To ncorner
                xy(i, 1) = x(i)
                xy(i, 2) = y(i)
            Next i
            Dim xc, yc As Single
            AreaPolygon(ncorner, xy, 0, Area, 0, xc, yc)
        End Function
        ''' <summary>
        ''' Same corner copy as Area; AreaPolygon writes the centroid into the caller's ByRef xc and
        ''' yc.
        ''' </summary>
        Sub Get_Centroid(ByRef xc As Single, ByRef yc As Single)
            Dim i As Integer
            Dim xy(ncorner, 2) As Single
            For i = 1 To ncorner
                xy(i, 1) = x(i)
                xy(i, 2) = y(i)
            Next i
            AreaPolygon(ncorner, xy, 0, Nothing, Nothing, xc, yc)
        End Sub
    End Structure
    ''' <summary>
    ''' A load along the line (x1,y1)–(x2,y2) in one basic load case; its total comes from Weight as
    ''' length times magnitude.
    ''' </summary>
    Structure LineLoad_Structure
        Dim Hwd As Integer 'pointer to Layout handle, 0 represents thatthe object has not been drawn
        Dim label As String
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases
        Dim tagged As Integer
        Dim LevelINDEX As Integer
        Dim loadtype As LineLoadType
        Dim magnitude1 As Single
        Dim magnitude2 As Single

        Dim end1Extended As Integer
        Dim end1OriginalX As Single
        Dim end1OriginalY As Single
        Dim end2Extended As Integer
        Dim end2OriginalX As Single
        Dim end2OriginalY As Single
        Dim isHorizontalLL As Integer

        Dim mark As Integer

        ''' <summary>
        ''' Plan length between the end points; Weight depends on it.
        ''' </summary>
        Function length() As Single
            Return get_distance_two_points(x1, y1, x2, y2)
        End Function

        ''' <summary>
        ''' Mid-point of the load line, found by averaging the two end points.
        ''' </summary>
        Sub GetMidPoint(ByRef xc As Single, ByRef yc As Single)
            xc = (x1 + x2) / 2
            yc = (y1 + y2) / 2
        End Sub
        Function Weight() As Single
            ' Only magnitude is used. magnitude1, magnitude2 and loadtype do not enter the total.
            ' Example: length 4 and magnitude 5 give 20.
            Return length() * magnitude
        End Function
    End Structure
#End Region

#Region "variable_declaration"
    'add 2014-mar-19
    Partial Structure ViewingOption
        ''' <summary>
        ''' Each flag switches one label or display option. Boolean fields start as False in a new
        ''' value, so every option is off until it is set.
        ''' </summary>
        Dim slabNumber As Boolean
        Dim slabLabel As Boolean
        Dim slabCornerShow As Boolean
        Dim slabType As Boolean
        Dim slabMaterial As Boolean
        Dim slabMomentstep As Boolean
        '
        Dim columnNumber As Boolean
        Dim columnLabel As Boolean
        Dim columnDimensions As Boolean
        Dim columnFixity As Boolean
        Dim columnGroupName As Boolean
        Dim columnType As Boolean
        Dim columnGroupNo As Boolean

        Dim wallNumber As Boolean
        Dim wallLabel As Boolean
        Dim wallThickness As Boolean
        Dim wallFixity As Boolean
        Dim wallReactionInGroup As Boolean
        Dim wallLength As Boolean
        Dim wallType As Boolean
        Dim wallMaterial As Boolean

        Dim beamNumber As Boolean
        Dim beamLabel As Boolean
        Dim beamDimension As Boolean
        Dim beamFixity As Boolean
        Dim beamType As Boolean
        Dim beamMaterial As Boolean
        Dim beamBendingMomentLabels As Boolean

        Dim astzoneNumber As Boolean
        Dim astzoneLabel As Boolean

        Dim beamstripNumber As Boolean
        Dim beamstripLabel As Boolean

        ' there are 2 following clauses for FE
        Dim nodeNumber As Boolean
        Dim elementNumber As Boolean
        Dim initialSettlement As Boolean
        Dim floorCentre As Boolean
        Dim showAreaStaticR As Boolean
        Dim showAreaStaticRMAX As Boolean

        Dim disableHardwareAcceleration As Boolean
        Dim columnwallElasticShorteningParam As Boolean

    End Structure


#End Region

End Module
