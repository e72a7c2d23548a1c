' Declares the plain data types the program passes around. The enums name element, load, result,
' report and font kinds. The Structures hold nodes, loads, springs, piles, walls, slabs,
' materials, stored results, undo and redo snapshots, and PDF report layout. The module's types
' carry no behaviour, so callers fill the fields and keep each array in step with its matching
' count field. Because they are Structures, assigning one copies its scalar fields, while array
' and List fields still point at the same objects in both copies. The KellysMaxContrastSet class
' at the end builds two fixed colour lists once and hands them out read-only.
Partial Module General
    ''' <summary>
    ''' Backed by Short with implicit values, so Live is 0 and Dead is 1, and a field of this type
    ''' that is never set reads as Live.
    ''' </summary>
    Enum TendonEndType As Short

        Live

        Dead

    End Enum
    ''' <summary>
    ''' Holds a plan position in X and Y together with an element kind, an element number and a node
    ''' number; the coordinates are Single, so they keep only about seven significant digits.
    ''' </summary>
    Structure Nodes_Structure
        Dim X As Single
        Dim Y As Single
        Dim mark1 As Integer
        Dim mark2 As Integer
        Dim mark3 As Integer
        Dim onElement As ElementType
        Dim elementNo As Integer
        Dim nodeNo As Integer
        Dim temx As Single
        Dim temy As Single
        Dim tem As Single
    End Structure
    ''' <summary>
    ''' Records a position x together with a strand count and a tendon corner index.
    ''' </summary>
    Structure PointsCut_Structure
        Dim NStrands As Integer
        Dim x As Single
        Dim iTendoncorner As Integer
    End Structure
    ''' <summary>
    ''' Gathers concrete, reinforcement, shear, soil, load-combination, pile and mesh settings into
    ''' one value. Its array fields are Nothing until sized with ReDim, so code reading them needs
    ''' them sized first, and copying the structure leaves both copies sharing those arrays.
    ''' </summary>
    Structure Material_structure
        Dim ConcreteFc As Single
        Dim ConcreteE As Single
        Dim ConcreteNi As Single
        Dim ConcreteDensity As Single
        Dim ConcreteGravity As Single
        Dim WeatherExposure As Integer
        Dim SlabSteelGrade As Single
        Dim SlabBarD As Single
        Dim SlabCoverAVG As Single
        Dim SlabAstCompress As Integer
        Dim SlabShrinkageStrain As Single
        Dim SlabAstMinIncluded As Integer
        Dim SlabAstMin As Integer
        Dim SlabOneWayFactor As Integer
        Dim BeamSteelGrade As Single
        Dim BeamBarD As Single
        Dim BeamAstCompress As Integer
        Dim BeamCover As Integer
        Dim BeamStiffFactorIndex As Integer
        Dim BeamStiffFactor As Single
        Dim BeamTorsionInclude As Integer
        Dim BeamShrinkageStrain As Single

        Dim BeamAstMin As Integer
        Dim BeamIgross As Integer


        'basic tables for design
        Dim BasicAstTable As Integer
        ''' <summary>
        ''' Two-dimensional, unlike the BasicAstBtm and BasicAstTop scalars beside it; the
        ''' BasicAstTable integer is kept separately from these values.
        ''' </summary>
        Dim BasicAstTableValues(,) As Single
        Dim BasicAstBtm As Single
        Dim BasicAstTop As Single


        Dim BeamShearSteel As Single
        Dim BeamShearCover As Single
        Dim BeamShearBar As Integer
        Dim BeamShearEvenNoBars As Integer
        Dim BeamShear08spacing As Integer
        Dim PunchingShearSteel As Single
        Dim PunchingShearBar As Integer
        Dim PunchingShearTopCover As Single
        Dim PunchingShearBtmCover As Single
        Dim PunchingShearIncludeMinMoment As Integer
        Dim NPunchingShearBarSize As Integer

        Dim SoilContact As Integer
        Dim SoilStiffness As Single
        Dim SoilGradient As Single
        Dim SoilStiffType() As Single
        Dim SoilStiffModelling As Integer
        Dim SoilAutoExcludeTension As Integer


        ''' <summary>
        ''' LoadCombFactors is two-dimensional, while the envelope, label and nature arrays that
        ''' follow are one-dimensional. Nothing here ties their sizes together, so resizing one set
        ''' means resizing the others by hand.
        ''' </summary>
        Dim LoadCombFactors(,) As Single
        Dim LoadCombEnvelope() As Integer
        Dim LoadCaseLabels() As String
        Dim LoadCombLabels() As String
        Dim LoadCaseSelfWeight As Integer
        Dim LoadCaseNature() As LoadNature

        Dim LoadCombMs As Integer
        Dim LoadCombMs1 As Integer

        Dim IeffMethod As Integer

        Dim ReactionsMethod As Integer

        Dim Relaxation As Integer


        'factor
        Dim IeffUpperLimit As Single
        Dim BandBeamsCompensation As Integer
        Dim MxyInclude As Integer
        Dim SlabStiffFactors(,) As Single

        'soil layer
        Dim SoilLayers(,,) As Single
        Dim SoilLayers_Form4(,,) As Single
        Dim Cobo3_Form4 As Integer

        Dim nSoilLayers As Integer
        Dim SoilSlope As Integer
        Dim SoilX1slp As Single
        Dim SoilY1slp As Single
        Dim SoilX2slp As Single
        Dim SoilY2slp As Single
        Dim SoilX3slp As Single
        Dim SoilY3slp As Single

        'form 4

        Dim SoilX1slp_F4 As Single
        Dim SoilY1slp_F4 As Single
        Dim SoilX2slp_F4 As Single
        Dim SoilY2slp_F4 As Single
        Dim SoilX3slp_F4 As Single
        Dim SoilY3slp_F4 As Single


        'soil equilibrium stiffness
        Dim SoilEqstiff1 As Single
        Dim SoilEqstiff2 As Single
        Dim SoilEqstiff3 As Single

        'piles
        Dim ColumnsAsPiles As Integer
        Dim nPiles As Integer
        ''' <summary>
        ''' A two-dimensional Single table with its own nPiles count, separate from the
        ''' Piles_Structure type declared later in this module.
        ''' </summary>
        Dim Piles(,) As Single

        'mesh
        Dim SmoothM As Integer

        Dim SlabBarD_CSA_ComboIndex As Integer
        Dim BeamBarD_CSA_ComboIndex As Integer

        Dim BeamNoLegs_CSA As Integer

    End Structure
    ''' <summary>
    ''' Names a material by label and holds its modulus, Poisson ratio, weight, strength and final
    ''' basic shrinkage strain as Single values.
    ''' </summary>
    Structure ModelMaterialTypes_Structure
        Dim label As String
        Dim E As Single
        Dim PoissonRatio As Single
        Dim Weight As Single
        Dim Strength As Single
        Dim FinalBasicShrinkageStrain As Single
    End Structure
    ''' <summary>
    ''' Holds a handle, a label, a plan position, a magnitude, a load case and a level index; tagged
    ''' and mark are plain integers that default to 0.
    ''' </summary>
    Structure PointLoad_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim x As Single
        Dim y As Single
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases

        Dim tagged As Integer
        Dim LevelINDEX As Integer
        Dim mark As Integer
    End Structure
    ''' <summary>
    ''' Carries the same fields as PointLoad_Structure plus a Moment_Direction, which defaults to X
    ''' when never set.
    ''' </summary>
    Structure MomentLoad_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim x As Single
        Dim y As Single
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases
        Dim direction As Moment_Direction
        Dim tagged As Integer
        Dim LevelINDEX As Integer
        Dim mark As Integer
    End Structure
    ''' <summary>
    ''' Uses Double for position and stiffness, unlike the Single fields of the load structures, and
    ''' keeps two handles, labelHwd and Hwd.
    ''' </summary>
    Structure Spring_Structure
        Dim labelHwd As Integer
        Dim Hwd As Integer
        Dim label As String
        Dim x As Double
        Dim y As Double
        Dim k As Double
        Dim mark As Integer
    End Structure
    ''' <summary>
    ''' Keeps a subset of PointLoad_Structure beside an isAvailable flag. A Boolean defaults to
    ''' False, so a freshly declared value reports nothing stored until code sets the flag; the
    ''' other _Last structures below follow the same pattern.
    ''' </summary>
    Structure PointLoad_Structure_Last
        Dim isAvailable As Boolean
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases

    End Structure
    Structure MomentLoad_Structure_Last
        Dim isAvailable As Boolean
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases
        Dim direction As Moment_Direction
    End Structure
    Structure Spring_Structure_Last
        Dim isAvailable As Boolean
        Dim k As Double

    End Structure

    ''' <summary>
    ''' When never set, soilContact reads as Yes and OneTwoWay as TwoWay, because both enums put
    ''' those members at 0.
    ''' </summary>
    Structure Slabs_Structure_Last
        Dim isAvailable As Boolean
        Dim thickness As Single
        Dim type As Integer
        Dim offset As Single
        Dim soilContact As YesNo
        Dim OneTwoWay As OneWay
        Dim stiffnessFactor As Single
    End Structure

    ''' <summary>
    ''' PartialFixity is kept as a String, while the other wall settings are numbers or enums.
    ''' </summary>
    Structure Walls_Structure_Last
        Dim isAvailable As Boolean
        Dim thickness As Single
        Dim EndFixity As EndFixity
        Dim type As Integer
        Dim Height As Single
        Dim BelowAbove As Location
        Dim PartialFixity As String
        Dim VerticalSupport As Integer
        Dim t1 As Single
        Dim L1 As Single
    End Structure

    ''' <summary>
    ''' The Boolean switches UserDefined, AutoIncreaseBarSize and FixedBarConfig default to False;
    ''' nA and nB are integer counts alongside the Single dimensions A and B.
    ''' </summary>
    Structure UserDefinedColumnDesign_Structure
        Dim UserDefined As Boolean
        Dim Strength As Single
        Dim A As Single
        Dim B As Single
        Dim AutoIncreaseBarSize As Boolean
        Dim Min_AutoIncreaseBarSize As Integer
        Dim FixedBarConfig As Boolean
        Dim nA As Integer
        Dim nB As Integer
    End Structure

    ''' <summary>
    ''' x and y are arrays sized apart from ncorner. wallgrouplist is a List reference that stays
    ''' Nothing until created with New, and copying the structure shares the same list.
    ''' </summary>
    Structure ShearWallCore_Structure
        Dim Label As String
        Dim StartLevelIndex As Integer
        Dim ncorner As Integer
        Dim x() As Single
        Dim y() As Single
        Dim wallgrouplist As List(Of Integer)

    End Structure
    ''' <summary>
    ''' Pairs each element array with a separate count field, so the count rather than the array
    ''' length says how many entries are in use. Because array fields are references, a snapshot
    ''' stays independent of the live model only if its arrays are distinct objects.
    ''' </summary>
    Structure RedoImage_Structure
        Dim type As Integer
        Dim AREALOADS() As AreaLoad_Structure
        Dim Ast_ZONE() As Ast_Zone_Structure
        Dim LINELOADS() As LineLoad_Structure
        Dim HorLINELOADS() As LineLoad_Structure
        Dim SLABGEOMETRYLINES() As SlabGeometryLine_Structure
        Dim POINTLOADS() As PointLoad_Structure
        Dim MOMENTLOADS() As MomentLoad_Structure
        Dim SLABS() As Slabs_Structure
        Dim BEAMS() As Beams_Structure
        Dim BEAMStrip() As BeamStrip_Structure
        Dim WALLS() As Walls_Structure
        Dim COLUMNS() As Cols_Structure

        Dim SlabGeometryLineGroup() As String
        Dim GeometryLineGroup() As GeometryLineGroup_Structure
        Dim COLUMNS_INCLINED() As InclinedColumn_Structure
        Dim PILES() As Piles_Structure
        Dim BRACINGS() As Bracing_Structure
        Dim RLEVELS() As Level_Structure

        Dim SLABMESHGROUP() As SlabMeshGroup_Structure

        Dim nAreaload As Integer
        Dim nSlab As Integer
        Dim nAst_ZONES As Integer
        Dim nLINELOAD As Integer
        Dim nHorLINELOAD As Integer
        Dim nSLABGEOMETRYLINE As Integer
        Dim nPOINTLOAD As Integer
        Dim nMOMENTLOAD As Integer
        Dim nBEAM As Integer
        Dim nBEAMStrip As Integer
        Dim nWall As Integer
        Dim nCol As Integer
        Dim nSlabGeometryLineGroup As Integer
        Dim nGeometryLineGroup As Integer
        Dim NCOL_INCLINED As Integer
        Dim NPiles As Integer
        Dim NBRACING As Integer
        Dim nLevel As Integer

        Dim NWALL_G As Integer
        Dim nSlabMeshGroup As Integer

    End Structure

    ''' <summary>
    ''' Mirrors RedoImage_Structure field for field and adds the UndoGeometryLinesEditing flag.
    ''' </summary>
    Structure UndoImage_Structure
        Dim type As Integer
        Dim AREALOADS() As AreaLoad_Structure
        Dim Ast_ZONE() As Ast_Zone_Structure
        Dim LINELOADS() As LineLoad_Structure
        Dim HorLINELOADS() As LineLoad_Structure
        Dim SLABGEOMETRYLINES() As SlabGeometryLine_Structure
        Dim POINTLOADS() As PointLoad_Structure
        Dim MOMENTLOADS() As MomentLoad_Structure
        Dim SLABS() As Slabs_Structure
        Dim BEAMS() As Beams_Structure
        Dim BEAMStrip() As BeamStrip_Structure
        Dim WALLS() As Walls_Structure
        Dim COLUMNS() As Cols_Structure

        Dim SlabGeometryLineGroup() As String
        Dim GeometryLineGroup() As GeometryLineGroup_Structure
        Dim COLUMNS_INCLINED() As InclinedColumn_Structure
        Dim PILES() As Piles_Structure
        Dim BRACINGS() As Bracing_Structure
        Dim RLEVELS() As Level_Structure

        Dim SLABMESHGROUP() As SlabMeshGroup_Structure

        Dim nAreaload As Integer
        Dim nSlab As Integer
        Dim nAst_ZONES As Integer
        Dim nLINELOAD As Integer
        Dim nHorLINELOAD As Integer
        Dim nSLABGEOMETRYLINE As Integer
        Dim nPOINTLOAD As Integer
        Dim nMOMENTLOAD As Integer
        Dim nBEAM As Integer
        Dim nBEAMStrip As Integer
        Dim nWall As Integer
        Dim nCol As Integer
        Dim nSlabGeometryLineGroup As Integer
        Dim nGeometryLineGroup As Integer
        Dim NCOL_INCLINED As Integer
        Dim nPiles As Integer
        Dim NBRACING As Integer
        Dim nLevel As Integer

        Dim NWALL_G As Integer
        Dim nSlabMeshGroup As Integer

        ''' <summary>
        ''' Defaults to False like any Boolean, so an image reads as not geometry-line editing
        ''' unless it is set.
        ''' </summary>
        Dim UndoGeometryLinesEditing As Boolean

    End Structure

    ''' <summary>
    ''' Holds one value per load case and one per load combination in arrays, plus a single envelope
    ''' value.
    ''' </summary>
    Structure NodalResult
        Dim v_loadcase() As Single
        Dim v_loadcombination() As Single
        Dim v_envelope As Single
    End Structure
    Structure SingleValuePair
        Dim singlevalue1 As Single
        Dim singlevalue2 As Single
    End Structure

    'shear wall structure
    Structure ShearWall_Structure
        Dim nwall As Integer
        Dim walls() As Integer
        Dim Hcr As Single
    End Structure
    ''' <summary>
    ''' Each stress quantity comes as a plain array and a _comb array. The two sets are parallel, so
    ''' code filling one set needs the matching set sized alike. Position, level index and border
    ''' flags are held once per structure.
    ''' </summary>
    Structure Wall_FiniteElement_structure
        Dim sigma1() As Single
        Dim sigma2() As Single
        Dim angle() As Single
        Dim dx As Single
        Dim dy As Single

        Dim sigma1_comb() As Single
        Dim sigma2_comb() As Single
        Dim angle_comb() As Single

        Dim sigmax() As Single
        Dim sigmay() As Single
        Dim taoxy() As Single

        Dim sigmax_comb() As Single
        Dim sigmay_comb() As Single
        Dim taoxy_comb() As Single

        Dim X As Single
        Dim Y As Single
        Dim Z As Single
        Dim levelIndex As Integer
        Dim isBorderNode As Boolean
        Dim borderlocation As PlaneDirection '0= left, 1= right, 2= top,3= bottom

        Dim counter As Integer

    End Structure
    ''' <summary>
    ''' Implicit values run 0 to 3 in declaration order, matching the note on borderlocation above.
    ''' </summary>
    Enum PlaneDirection As Short
        left
        right
        top
        bottom
    End Enum

    ''' <summary>
    ''' Keeps top and bottom values side by side for reinforcement, total shear and a Lamda factor.
    ''' </summary>
    Structure WallDesignStructure_Eurocode
        Dim ReoTop As Single
        Dim ReoBtm As Single
        Dim TotShearTop As Single
        Dim LamdaTop As Single
        Dim TotShearBtm As Single
        Dim LamdaBtm As Single
    End Structure
    ''' <summary>
    ''' Performed, Pass, ShearPerformed and ShearPass all default to False. Each bar count nA, nA1,
    ''' nA2, nB, nB1, nB2 and nbarHor... has a matching spacing field spcA... or spcHor..., all
    ''' stored as integers.
    ''' </summary>
    Structure WallDesignStructure_TDY
        Dim Performed As Boolean
        Dim Pass As Boolean
        Dim HighDuctile As Boolean
        Dim Mdesign_btm() As Single
        Dim Mdesign_top() As Single
        Dim nA As Integer
        Dim nA1 As Integer
        Dim nA2 As Integer
        Dim nB As Integer
        Dim nB1 As Integer
        Dim nB2 As Integer
        Dim spcA As Integer
        Dim spcA1 As Integer
        Dim spcA2 As Integer
        Dim spcB As Integer
        Dim spcB1 As Integer
        Dim spcB2 As Integer
        Dim bars As Single
        Dim Strength As Single
        Dim cover As Single
        Dim Mux As Single
        Dim Muy As Single
        Dim fyk As Single
        Dim wall_h As Single


        'Shear property



        Dim ShearPerformed As Boolean
        Dim ShearPass As Boolean

        Dim bars_shear As Single
        Dim fykHor As Single
        Dim nbarHor As Integer
        Dim nbarHor1 As Integer
        Dim nbarHor2 As Integer
        Dim spcHor As Integer
        Dim spcHor1 As Integer
        Dim spcHor2 As Integer

    End Structure

    ''' <summary>
    ''' One Boolean per report section; all start False, so a new value selects no sections until
    ''' flags are set.
    ''' </summary>
    Structure doPrint_Structure
        Dim StructureSummary As Boolean
        Dim GravitySummary As Boolean
        Dim Frequency As Boolean
        Dim HorizontalDisplacements As Boolean
        Dim OverturningMoment As Boolean
        Dim Irregularity As Boolean
        Dim EQLoads As Boolean
        Dim Spectral As Boolean
        Dim CompleteSpectral As Boolean
        Dim WindLoads As Boolean
        Dim LateralLoadLocations As Boolean
        Dim ReactionStatic As Boolean
        Dim ReactionArea As Boolean
        Dim BeamR As Boolean
        Dim BeamForces As Boolean
        Dim ColumnForces As Boolean
        Dim WallForces As Boolean
        Dim SlabNodalMoments As Boolean
        Dim BeamDesign As Boolean
        Dim BeamCheck_TDY As Boolean
        Dim ColumnDesign As Boolean
        Dim ColumnSummary As Boolean
        Dim ColumnShear_TDY As Boolean
        Dim ColumnCheck_TDY As Boolean
        Dim WallDesign As Boolean
        Dim ShearWallDesignMoments_TDY As Boolean
        Dim JointCheck_TDY As Boolean
        Dim PunchingShearCheck As Boolean
        Dim SlabDesign As Boolean
        Dim ColumnWallShortening As Boolean

    End Structure

    ''' <summary>
    ''' Every member carries an explicit number, so stored or compared integers keep their meaning
    ''' even if members are reordered; the values run without gaps from 0 to 34.
    ''' </summary>
    Enum ResultType As Short
        None = 0
        Deflection = 1
        Mxx = 2
        Myy = 3
        EnvelopeMx = 4
        EnvelopeMy = 5
        Reoxx = 6
        Reoyy = 7
        BeamMoment = 8
        ReactionsByArea = 9
        ReactionsByStatic = 10
        SoilPressure = 11
        PunchingShear = 12
        ModeShape = 13
        HorizontalDeflection = 14
        'Stress Normal
        AxialStresses = 15
        inplane_sigmaX = 16
        inplane_sigmaY = 17
        inplane_tauXY = 18
        '
        Steel_EuroCode = 19
        Reoxx_EC = 20
        Reoyy_EC = 21
        LongTermDeflections_EC = 22
        Reoxx_TS = 23
        Reoyy_TS = 24
        LongTermDeflections_TS = 25
        ColumnsWallsInternaForces = 26
        ''' <summary>
        ''' blank19 to blank22 hold the values 27 to 30, so their names do not match their numbers.
        ''' </summary>
        blank19 = 27
        blank20 = 28
        blank21 = 29
        blank22 = 30
        Mxy = 31
        wallSigmaX = 32
        wallSigmaY = 33
        wallTaoXY = 34
    End Enum

    ''' <summary>
    ''' Rectangular is 0, so an unset Shape field reads as Rectangular.
    ''' </summary>
    Enum Shape As Short
        Rectangular
        Circular
        Complex
    End Enum

    ''' <summary>
    ''' Wall is 0, so an unset SupportElement_Type reads as Wall.
    ''' </summary>
    Enum SupportElement_Type As Short
        Wall
        Column
        Supportline

    End Enum
    ''' <summary>
    ''' Combines a support kind with a position x and the number of that element.
    ''' </summary>
    Structure SupportInfo_Structure
        Dim type As SupportElement_Type
        Dim x As Single
        Dim elementNo As Integer
    End Structure

    Structure WindloadSettings_Structure
        Dim WindLoadGroundLevelNo As Integer
    End Structure

    ''' <summary>
    ''' Holds a pile's handle, label, position, diameter, length, force and settlement. R_lcase and
    ''' R_lcomb keep one reaction pair per load case and per combination.
    ''' </summary>
    Structure Piles_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim x As Single
        Dim y As Single
        Dim diameter As Single
        Dim Length As Single
        Dim force As Single
        Dim settlement As Single
        Dim LastIsAvailable As Boolean
        Dim LevelINDEX As Integer
        Dim mark As Integer
        'for graphic
        Dim EyeShotProfile() As devDept.Geometry.Point3D 'eyeshot profile
        ''' <summary>
        ''' Each ReactionbyType_structure entry keeps both the by-area and by-static value, matching
        ''' the ReactionsByArea and ReactionsByStatic result types.
        ''' </summary>
        Dim R_lcase() As ReactionbyType_structure
        Dim R_lcomb() As ReactionbyType_structure
    End Structure
    ''' <summary>
    ''' A lighter record of a pile's handle, position and level index, with PileNo giving its
    ''' number.
    ''' </summary>
    Structure PilesCurrent_Structure
        Dim Hwd As Integer
        Dim x As Single
        Dim y As Single
        Dim LevelINDEX As Integer
        Dim PileNo As Integer
    End Structure

    ''' <summary>
    ''' ncorner is a Short, which caps the count at 32767, while the x and y arrays are sized on
    ''' their own.
    ''' </summary>
    Structure ReferenceLine_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim ncorner As Short
        Dim x() As Single
        Dim y() As Single
        Dim closed_line_groupNo As Integer
        Dim marked As Integer
        Dim ReferenceLineLayerNumber As Integer
        Dim LevelINDEX As Integer
    End Structure

    Structure SlabGeometryLine_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim ncorner As Short
        Dim x() As Single
        Dim y() As Single
        Dim closed_line_groupNo As Integer
        Dim LevelINDEX As Integer
    End Structure

    ''' <summary>
    ''' Holds a slab outline as ncorner points in x and y together with SlabNo and a level index.
    ''' </summary>
    Structure SlabsCurrent_Structure
        Dim Hwd As Integer
        Dim ncorner As Short
        Dim x() As Single
        Dim y() As Single
        Dim SlabNo As Integer
        Dim LevelINDEX As Integer
    End Structure
    ''' <summary>
    ''' Holds a wall as one segment from x1,y1 to x2,y2 with its level index and WallNo.
    ''' </summary>
    Structure WallsCurrent_Structure
        Dim Hwd As Integer
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim LevelINDEX As Integer

        Dim WallNo As Integer
    End Structure

    ''' <summary>
    ''' A straight segment with reaction arrays per load case and per combination, shaped like those
    ''' on Piles_Structure.
    ''' </summary>
    Structure Segments_AreaMethod_Structure
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim R_lcase() As ReactionbyType_structure
        Dim R_lcomb() As ReactionbyType_structure
    End Structure
    ''' <summary>
    ''' p is a System.Drawing.PointF, so the position is kept in single precision.
    ''' </summary>
    Structure nodalPoint_Structure
        Dim soilFrictionLoss As Single
        Dim p As PointF
        Dim result As NodalResult
    End Structure

    ''' <summary>
    ''' Keeps the same reaction worked out by area and by static method side by side.
    ''' </summary>
    Structure ReactionbyType_structure
        Dim by_area As Single
        Dim by_static As Single
    End Structure

    'Polyline Structure
    Structure Polyline_Structure
        Dim ncorner As Integer
        Dim x() As Single
        Dim y() As Single
    End Structure
    'MeshImageStructure
    Structure MeshImage_Structure
        Dim POINTLOADS() As PointLoad_Structure
        Dim MOMENTLOADS() As MomentLoad_Structure
        Dim SLABS() As Slabs_Structure
        Dim BEAMS() As Beams_Structure
        Dim WALLS() As Walls_Structure
        Dim COLUMNS() As Cols_Structure
        Dim GeometryLineGroup() As GeometryLineGroup_Structure
        Dim COLUMNS_INCLINED() As InclinedColumn_Structure
        Dim PILES() As Piles_Structure
        Dim BRACINGS() As Bracing_Structure
        Dim nPOINTLOAD As Integer
        Dim nMOMENTLOAD As Integer
        Dim nSlab As Integer
        Dim nBEAM As Integer
        Dim nWall As Integer
        Dim nCol As Integer
        Dim nGeometryLineGroup As Integer
        Dim NCOL_INCLINED As Integer
        Dim nPiles As Integer
        Dim nBracing As Integer

    End Structure

    Enum WideBeamDefinedMethod As Short
        Auto
        Manual
        UserDefined
    End Enum

    ''' <summary>
    ''' TwoWay is 0, so an unset value reads as two-way.
    ''' </summary>
    Enum OneWay As Short
        TwoWay
        OneWayX
        OneWayY
    End Enum
    ''' <summary>
    ''' Yes is 0 and No is 1, the reverse of a Boolean stored as an integer, so an unset field reads
    ''' as Yes.
    ''' </summary>
    Enum YesNo As Short
        Yes
        No
    End Enum
    Enum Moment_Direction As Short
        X
        Y
    End Enum
    ''' <summary>
    ''' The Rib_ fields carry the same four quantities as RibLibrary_Structure (hf, d, e, bw), so a
    ''' library entry can be copied field by field.
    ''' </summary>
    Structure SlabStructureTypes_Structure
        Dim label As String
        Dim DirectionRibType As SlabDirectionRibTypes
        Dim Angle As Single

        Dim k As Single
        Dim I1 As Single
        Dim I2 As Single

        Dim weight As Single
        Dim teff As Single

        Dim Rib_hf As Single
        Dim Rib_d As Single
        Dim Rib_e As Single
        Dim Rib_bw As Single
    End Structure
    Structure RibLibrary_Structure
        Dim label As String
        Dim hf As Single
        Dim d As Single
        Dim e As Single
        Dim bw As Single
    End Structure

    ''' <summary>
    ''' textlines holds the blocks, and blockprinted is an integer counter kept beside them.
    ''' </summary>
    Structure TextBlockToPrint_Structure
        Dim textlines() As TextBlock_Structure
        Dim blockprinted As Integer
    End Structure
    Structure TextBlock_Structure

        Dim text As String
        Dim lineprinted As Integer
    End Structure
    ''' <summary>
    ''' Groups a manual switch with an address, a port, a domain and credentials held as plain
    ''' strings.
    ''' </summary>
    Structure ProxySetting
        Dim manual As Boolean
        Dim address As String
        Dim port As Integer
        Dim domain As String
        Dim username As String
        Dim password As String
    End Structure
    ''' <summary>
    ''' Explicit values 0 and 1, so PDF is also the default for an unset field.
    ''' </summary>
    Enum ReportTypes As Short
        PDF = 0
        TXT = 1
    End Enum
    Structure ReportSettingsStructure
        Dim ReportType As ReportTypes
        Dim PrintCoverPage As Boolean
        Dim PrintPageNumer As Boolean
        Dim StartingPageNumer As Integer
    End Structure
    ''' <summary>
    ''' Backed by Integer rather than Short like the other enums here. No_Set is 0, so an unset
    ''' value reads as No_Set.
    ''' </summary>
    Enum SlabDirectionRibTypes As Integer
        No_Set = 0
        TwoWay_Flat = 1
        OneWay_Flat = 2
        OneWay_Ribbed = 3
        TwoWay_Ribbed = 4
    End Enum
    ''' <summary>
    ''' The first member is 0, so an unset StrandSize reads as Size_12_7_mm.
    ''' </summary>
    Enum StrandSize As Short

        Size_12_7_mm

        Size_15_2_mm

        Size_15_2HS_mm

    End Enum
    Enum PDFFontNames As Short
        TimesNewRoman
        Arial
        CourierNew
        Calibri
    End Enum
    Enum PDFFontTypes As Short
        Normal
        Italic
        Bold
        BoldItalic
    End Enum
    ''' <summary>
    ''' Lists the same sections as the doPrint_Structure fields plus a leading All, though
    ''' SlabDesign, JointCheck_TDY and PunchingShearCheck come in a different order than in
    ''' doPrint_Structure.
    ''' </summary>
    Enum PDFReportType As Short
        All
        StructureSummary
        GravitySummary
        Frequency
        HorizontalDisplacements
        OverturningMoment
        Irregularity
        EQLoads
        Spectral
        CompleteSpectral
        WindLoads
        LateralLoadLocations
        ReactionStatic
        ReactionArea
        BeamR
        BeamForces
        ColumnForces
        WallForces
        SlabNodalMoments
        BeamDesign
        BeamCheck_TDY
        ColumnDesign
        ColumnSummary
        ColumnShear_TDY
        ColumnCheck_TDY
        WallDesign
        ShearWallDesignMoments_TDY
        SlabDesign
        JointCheck_TDY
        PunchingShearCheck
        ColumnWallShortening
    End Enum
    ''' <summary>
    ''' Holds a title, a list of positioned strings with a spacing value, and nTable tables; the
    ''' nested types below describe one string, one table and one cell.
    ''' </summary>
    Structure PDFReportStructure
        Dim ReportTitle As String
        '---------------------------------
        Dim report_str() As PDFStringStructure
        Dim spac_str As Single
        '---------------------------------
        Dim nTable As Integer
        Dim tables() As PDFTableStructure
        '---------------------------------
        Structure PDFStringStructure
            Dim str As String
            Dim x0 As Single
            Dim y0 As Single
            Dim text_color As Long
            Dim text_fontsize As Integer
            Dim text_fontname As PDFFontNames
            Dim text_type As PDFFontTypes
            Dim text_alignment As Integer
        End Structure
        '---------------------------------
        Structure PDFTableStructure
            Dim x0 As Single
            Dim y0 As Single
            Dim nColT As Integer
            Dim nRowT As Integer
            Dim cells(,) As CellStructure
            Dim cols_width() As Single
            Dim rows_height() As Single
            Dim rows_title() As Boolean
            Dim line_weight As Integer
            Dim line_color As Long
            Dim doCut As Boolean
        End Structure
        '---------------------------------
        Structure CellStructure
            Dim dX As Single
            Dim dY As Single
            Dim doPlot As Boolean

            Dim nTextLine As Integer
            Dim TextLines() As String

            Dim background_color As Long
            Dim text_color() As Long
            Dim text_fontsize() As Integer
            Dim text_fontname() As PDFFontNames
            Dim text_type() As PDFFontTypes
            Dim text_alignment() As Integer
        End Structure
    End Structure

End Module
''' <summary>
''' Builds two fixed colour lists in its constructor and exposes each one only through a read-only
''' view.
''' </summary>
Class KellysMaxContrastSet
    ''' <summary>
    ''' ReadOnly, so each field can be assigned only in the constructor; the lists themselves are
    ''' never changed after it finishes.
    ''' </summary>
    Private ReadOnly _kellysMaxContrastSet As List(Of Color)
    Private ReadOnly _boyntonOptimized As List(Of Color)
    ''' <summary>
    ''' Fills the first list with 22 colours converted from UInteger literals through UIntToColor,
    ''' then fills a second list with 9 colours given as RGB triples.
    ''' </summary>
    Sub New()
        Dim list As List(Of System.Drawing.Color) = New List(Of Color)()
        list.Add(UIntToColor(&HFFF2F3F4UI))
        list.Add(UIntToColor(&HFF222222UI))
        list.Add(UIntToColor(&HFFF3C300UI))
        list.Add(UIntToColor(&HFF875692UI))
        list.Add(UIntToColor(&HFFF38400UI))
        list.Add(UIntToColor(&HFFA1CAF1UI))
        list.Add(UIntToColor(&HFFBE0032UI))
        list.Add(UIntToColor(&HFFC2B280UI))
        list.Add(UIntToColor(&HFF848482UI))
        list.Add(UIntToColor(&HFF008856UI))
        list.Add(UIntToColor(&HFFE68FACUI))
        list.Add(UIntToColor(&HFF0067A5UI))
        list.Add(UIntToColor(&HFFF99379UI))
        list.Add(UIntToColor(&HFF604E97UI))
        list.Add(UIntToColor(&HFFF6A600UI))
        list.Add(UIntToColor(&HFFB3446CUI))
        list.Add(UIntToColor(&HFFDCD300UI))
        list.Add(UIntToColor(&HFF882D17UI))
        list.Add(UIntToColor(&HFF8DB600UI))
        list.Add(UIntToColor(&HFF654522UI))
        list.Add(UIntToColor(&HFFE25822UI))
        list.Add(UIntToColor(&HFF2B3D26UI))
        _kellysMaxContrastSet = list
        ' A new List is created before reuse so the second field does not share the object already
        ' stored in _kellysMaxContrastSet.
        list = New List(Of Color)()
        ' The three-argument Color.FromArgb takes red, green and blue and sets alpha to 255, so
        ' these colours are fully opaque.
        list.Add(System.Drawing.Color.FromArgb(0, 0, 255))
        list.Add(System.Drawing.Color.FromArgb(255, 0, 0))
        list.Add(System.Drawing.Color.FromArgb(0, 255, 0))
        list.Add(System.Drawing.Color.FromArgb(255, 255, 0))
        list.Add(System.Drawing.Color.FromArgb(255, 0, 255))
        list.Add(System.Drawing.Color.FromArgb(255, 128, 128))
        list.Add(System.Drawing.Color.FromArgb(128, 128, 128))
        list.Add(System.Drawing.Color.FromArgb(128, 0, 0))
        list.Add(System.Drawing.Color.FromArgb(255, 128, 0))
        _boyntonOptimized = list
    End Sub
    ''' <summary>
    ''' AsReadOnly wraps the private list without copying it, so callers can read and index the
    ''' colours but cannot add or remove any.
    ''' </summary>
    Public ReadOnly Property kellysMaxContrastSet() As System.Collections.ObjectModel.ReadOnlyCollection(Of Color)
        Get
            Return _kellysMaxContrastSet.AsReadOnly()
        End Get
    End Property
    ''' <summary>
    ''' Returns the 9-colour list through the same read-only wrapper, so this list cannot be changed
    ''' from outside either.
    ''' </summary>
    Public ReadOnly Property BoyntonOptimized() As System.Collections.ObjectModel.ReadOnlyCollection(Of Color)
        Get
            Return _boyntonOptimized.AsReadOnly()
        End Get
    End Property
    ''' <summary>
    ''' Widens the UInteger to the Long argument of Numerics.ConvertLongToColor and returns whatever
    ''' Color that function produces.
    ''' </summary>
    Public Function UIntToColor(ByVal colorValue As UInteger) As Color
        Return Numerics.ConvertLongToColor(colorValue)
    End Function
End Class
