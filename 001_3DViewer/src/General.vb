' Holds the program's shared state as Public fields of a module, so each field is one process-wide
' instance that any code in the project reads and writes by its bare name, with no object passed
' around. No field has an initializer: numbers start at 0, Booleans at False, and strings, arrays,
' objects and control references at Nothing. Each array must therefore be sized with ReDim, and
' each object created with New, before first use. Many arrays sit beside an Integer count, and
' sometimes a _LAST or _temp value of a related type. The language does not link these, so
' resizing an array and changing its count are separate steps that callers must keep in step. The
' Imports line serves the FileInfo field, and the single external function, SetCurrentDirectoryA,
' calls into the Windows kernel.
Imports System.IO

Partial Module General

    Public iProxy As ProxySetting

    Public RUNNING As Integer
    ''' <summary>
    ''' With no initializer this starts False, so the second mode named in the comment is in effect
    ''' until some code sets it True.
    ''' </summary>
    Public EIGEN As Boolean ' pri True, Eksaktno resuvanje na EIGENvrednosti, pri False KRYLOV base-n generiranje
    ''' <summary>
    ''' Starts at 0, so the case the comment labels as the normal one applies until something
    ''' assigns 1.
    ''' </summary>
    Public MassLoadCombination As Integer 'PEERDuctility='1; Normalzadaca='0
    ''' <summary>
    ''' At program start this holds False, not the True the comment mentions; that value exists only
    ''' after the assignment the comment points to has run, so any read before then sees False.
    ''' </summary>
    Public OVER_REIN_IGNORE As Boolean ' default =true  vo ModelEvaluation
    ''' <summary>
    ''' Each name on this line carries its own As clause, so IntegrateMn is an Integer and the other
    ''' four are Single, holding about seven significant digits.
    ''' </summary>
    Public IntegrateMn As Integer, IntegrateM1x As Single, IntegrateM2x As Single, IntegrateM1y As Single, IntegrateM2y As Single
    ''' <summary>
    ''' Holds a directory path and is Nothing until assigned. The comment's example ends with a
    ''' backslash; if that form is kept, a file name can be appended directly without adding a
    ''' separator.
    ''' </summary>
    Public DRIVEC_D As String ' = path za 3D-DATA  e.g.'C:\3DViewer\3D-Data\'
    '***Izgradba na slen na katovi
    Public NSTOREY As Integer
    Public NSTOREYG As Integer
    Public NSTOREY_MAX As Integer
    Public NLEVEL_MAX As Integer
    Public NLEVEL_MAX_FOR_ANALYSIS As Integer
    ''' <summary>
    ''' Indexing this before a ReDim throws NullReferenceException. ReDim without Preserve discards
    ''' existing elements, so growing a filled level list needs ReDim Preserve, which keeps elements
    ''' up to the smaller of the old and new upper bounds.
    ''' </summary>
    Public LEVELS() As Level_Structure
    ''' <summary>
    ''' Arrays are reference types, so LEVELS_sort = LEVELS would make both names refer to one
    ''' array, and sorting one would reorder the other. An independent sorted copy needs its own
    ''' ReDim and an element-by-element copy, or Clone.
    ''' </summary>
    Public LEVELS_sort() As Level_Structure

    Public AREALOADS() As AreaLoad_Structure
    ''' <summary>
    ''' This count is a separate Integer that the language does not tie to AREALOADS. ReDim Preserve
    ''' changes the array length but leaves NAREALOAD unchanged, and the reverse is also true, so
    ''' loops that stop at the count stay in range only while the count is at most the array's upper
    ''' bound plus one.
    ''' </summary>
    Public NAREALOAD As Integer
    Public SlabMeshGroups() As SlabMeshGroup_Structure
    Public NSlabMeshGroup As Integer
    ''' <summary>
    ''' Has the same element type as SlabMeshGroups, so whole elements can be assigned between the
    ''' two arrays one index at a time, with no field-by-field copying.
    ''' </summary>
    Public temSlabMeshGroups() As SlabMeshGroup_Structure
    Public NtemSlabMeshGroups As Integer
    Public THEGROUP As Integer ' se koristi kaj set group
    Public Ast_ZONE() As Ast_Zone_Structure
    Public NAst_ZONES As Integer 'broj na zoni
    Public Ast_LAST As Ast_Zone_Structure_Last

    Public LINELOADS() As LineLoad_Structure
    Public NLINELOAD As Integer
    Public LineLoad_LAST As LineLoad_Structure_Last
    ''' <summary>
    ''' Shares LineLoad_Structure for its elements and LineLoad_Structure_Last for its _LAST value
    ''' with the vertical line-load fields above. Any routine typed on those structures accepts
    ''' either set, as long as it is passed the matching count.
    ''' </summary>
    Public HorLINELOADS() As LineLoad_Structure
    Public NHorLINELOAD As Integer
    Public HorLineLoad_LAST As LineLoad_Structure_Last

    Public GeometryLineGroups() As GeometryLineGroup_Structure
    Public NGeometryLineGroup As Integer
    Public GeometryLineGroup_LAST As GeometryLineGroup_Structure_Last
    Public SLABGEOMETRYLINES() As SlabGeometryLine_Structure
    Public NSLABGEOMETRYLINE As Integer

    Public SLABGEOMETRYLINES_OLD() As SlabGeometryLine_Structure
    ''' <summary>
    ''' A rectangular two-dimensional Integer array. ReDim Preserve can change only its last
    ''' dimension, so enlarging the first dimension needs a plain ReDim and refilling, which loses
    ''' the existing contents.
    ''' </summary>
    Public SLABGEOMETRYLINES_I(,) As Integer

    Public POINTLOADS() As PointLoad_Structure
    Public NPOINTLOAD As Integer
    Public PointLoad_LAST As PointLoad_Structure_Last
    Public HLOADS() As HLoad_Structure
    Public NHLOAD As Integer
    Public MOMENTLOADS() As MomentLoad_Structure
    Public NMOMENTLOAD As Integer
    Public MomentLoad_LAST As MomentLoad_Structure_Last

    Public SLABS() As Slabs_Structure
    Public NSLAB As Integer
    Public SLAB_ON_GROUND As Integer ' O kaj ima
    Public SLABS_LAST As Slabs_Structure_Last

    Public BEAMS() As Beams_Structure
    Public NBEAM As Integer
    Public Beams_LAST As Beams_Structure_Last
    Public BEAMStrip() As BeamStrip_Structure
    Public NBEAMStrip As Integer
    Public BeamStrip_LAST As BeamStrip_Structure_Last

    Public NWALL_MAX As Integer
    Public WALLS() As Walls_Structure
    Public NWALL As Integer
    Public Walls_LAST As Walls_Structure_Last

    Public N_shearwall As Integer
    Public ShearWalls() As ShearWall_Structure

    Public NCOL_MAX As Integer
    Public COLUMNS() As Cols_Structure
    Public NCOL As Integer ' kumulativen broj na koloni od site sprat
    ''' <summary>
    ''' Unlike the beam and wall _LAST values, this uses Cols_Structure, the same type as the
    ''' COLUMNS elements. A column can therefore be stored into it, or restored from it, by direct
    ''' assignment.
    ''' </summary>
    Public Columns_LAST As Cols_Structure

    Public COLUMNS_INCLINED() As InclinedColumn_Structure
    Public NCOL_INCLINED As Integer ' kumulativen broj na koloni od site sprat
    Public Columns_Inc_LAST As InclinedColumn_Structure

    Public PILES() As Piles_Structure
    Public NPiles As Integer
    ''' <summary>
    ''' Piles_LAST, BRACINGS_LAST and Columns_Inc_LAST likewise share the element type of their
    ''' arrays, so each can hold an exact copy of one array element.
    ''' </summary>
    Public Piles_LAST As Piles_Structure
    Public BRACINGS() As Bracing_Structure
    Public NBRACING As Integer
    Public BRACINGS_LAST As Bracing_Structure
    Public SPRINGS() As Spring_Structure
    Public NSPRING As Integer
    Public Spring_LAST As Spring_Structure_Last

    Public TENDONS() As Tendon_Structure
    Public NTENDON As Integer
    Public SUPPORTLINES() As SupportLine_Structure
    Public NSupportLine As Integer

    Public NODE_XY() As Nodes_Structure
    Public NNODE As Integer  'broj na node XY
    ''' <summary>
    ''' A two-dimensional Integer table sized separately from NODE_XY. NELEMENT and NNODE are plain
    ''' Integers that do not track either array's bounds, so the two arrays and both counts have to
    ''' be kept consistent by the code that fills them.
    ''' </summary>
    Public ELM_NODE(,) As Integer
    Public NELEMENT As Integer

    Public Material As Material_structure
    Public ViewOption As ViewingOption

    Public QBColors As Qbcolor_Structure
    Public CADExportOption As CADExportingOption 'now used in public sub LoadCADLayer -so save and load file
    Public CADImportOption As CADImportingOption 'now used in public sub LoadCADLayer -so save and load file
    Public BuildingModelSettings As BuildingModelSettings_Structure
    Public BuildingMaterialTypes() As ModelMaterialTypes_Structure
    Public NBuildingMaterialTypes As Integer
    Public SlabStructureTypes() As SlabStructureTypes_Structure
    Public NSlabStructureTypes As Integer
    'For compatiblity
    Public Temp_SlabStructureTypeNumber As Integer
    ''' <summary>
    ''' Shares its element type with SlabStructureTypes and sits beside a separate Integer, so
    ''' elements move between the two arrays by direct assignment. The two counts have to be copied
    ''' as well.
    ''' </summary>
    Public Temp_SlabStructureTypes() As SlabStructureTypes_Structure
    Public RibLibrary() As RibLibrary_Structure
    Public NRibLibrary As Integer
    Public BuildingEarthquakeloadSettings As EarthquakeloadSetting_Structure
    Public BuildingEarthquakeloadSettings_3DSpectral As EarthquakeloadSetting_3DSpectral_Structure
    Public BuildingEarthquakeloadSettings_TDY As EarthquakeloadSetting_TDY_Structure
    Public BuildingEarthquakeloadSettings_3DSpectral_TDY As EarthquakeloadSetting_TDY_3DSpectral_Structure
    Public BuildingEarthquakeloadSettings_EC8 As EarthquakeloadSetting_EC8_Structure
    Public BuildingEarthquakeloadSettings_3DSpectral_EC8 As EarthquakeloadSetting_EC8_3DSpectral_Structure
    Public BuildingEarthquakeloadSettings_PNGS As EarthquakeloadSetting_PNGS_Structure
    Public BuildingEarthquakeloadSettings_3DSpectral_PNGS As EarthquakeloadSetting_PNGS_3DSpectral_Structure
    Public BuildingEarthquakeloadSettings_BS As EarthquakeloadSetting_BS_Structure
    Public Auto_Offset As Boolean
    Public BuildingWindloadSettings As WindloadSettings_Structure
    ''' <summary>
    ''' These settings are String arrays, so any number stored in them has to be parsed on use. VB's
    ''' CSng follows the current culture's decimal separator, while Val always expects a period, so
    ''' the two can read the same text differently.
    ''' </summary>
    Public Form_WallDeepBeamDesign_Parameters() As String ' vaka jas gi snimam oficijalno
    Public Form_ColumnDesign_Parameters() As String
    Public Form_BeamDesign_Parameters() As String ' vaka jas gi snimam oficijalno
    Public Form_EuroCodeSectionDesign_Parameters() As String 'vaka jas gi snimam oficijalno (  CHS-35-SR) parametrite
    Public Form_EuroCodeSectionDesign_Parameters_C() As String 'vaka jas gi snimam oficijalno (  circular) parametrite
    Public Form_EuroCodeSectionDesign_Parameters_S() As String 'vaka jas gi snimam oficijalno (  square) parametrite
    Public Form_EuroCodeSectionDesign_Parameters_W() As String 'vaka jas gi snimam oficijalno (  Walls) parametrite
    Public Form_EuroCodeSectionDesign_Parameters_B() As String 'vaka jas gi snimam oficijalno (  square) parametrite
    ''' <summary>
    ''' A two-dimensional String table. Only its last dimension can be grown with ReDim Preserve,
    ''' which limits how it can be extended without losing its contents.
    ''' </summary>
    Public Form_ColumnDesign_Parameters_G(,) As String
    '**Deep Wall Design vo TDY
    Public Form_BeamDesign_Parameters_TS_TDY() As String
    Public Form_SlabDesign_Deflection_Parameters_TS_TDY() As String
    Public N_All_types_MAX As Integer ' ovoj maksimum e za sekoj

    Public Columns_Type() As ColumnMaterialType_Structure
    Public Walls_Type() As WallMaterialType_Structure
    Public Beams_Type() As BeamMaterialType_Structure
    Public Slabs_Type() As SlabType_Structure
    Public GeometryLineGroup_Type() As GeometryLineGroupMaterialType_Structure
    Public NColumn_Type As Integer
    Public NWall_Type As Integer
    Public NSlab_Type As Integer
    Public NBeam_Type As Integer
    Public NGeometryLineGroup_Type As Integer

    Public ReferenceLines() As ReferenceLine_Structure
    Public NReferenceLine As Integer
  
    Public NCOLWALLG As Integer
    Public COLWALLG() As ColumnWallGroup_Structure
    ''' <summary>
    ''' Has the same element type as COLWALLG, so groups can be copied between the two arrays
    ''' element by element. Each array is sized on its own, and NCOLWALLG is one Integer declared
    ''' next to them.
    ''' </summary>
    Public COLWALLG_N() As ColumnWallGroup_Structure 'ova za ostanatite sto se zema za rep. sprat
    Public COLWALLG_i As Integer
    Public NWALL_G As Integer ' broj na brojki slovo definirani grupi zid (za zid snimanje)
    Public Wallgroups() As WallGroup_Structure
  
    Public NCW_SETT As Integer
    Public CW_SETT() As String
    ''' <summary>
    ''' C_AXIALSHORT, W_AXIALSHORT and the two _F_ arrays are separate Single arrays. Each needs its
    ''' own ReDim, so reading them with a shared index requires all of them to have been sized at
    ''' least that far.
    ''' </summary>
    Public C_AXIALSHORT() As Single
    Public W_AXIALSHORT() As Single
    Public C_F_AXIALSHORT() As Single
    Public W_F_AXIALSHORT() As Single
    Public AxialShorteningParameters() As String
    '***************************************************************************************
    'Current form
    '***************************************************************************************
  

    Public SLABSCurrent() As SlabsCurrent_Structure
    Public NSLABCurrent As Integer
    Public NGeometryLineGroupCurrent_MAX As Integer 'maxium number for current level
    Public GeometryLineGroupsCurrent() As GeometryLineGroupCurrent_Structure
    Public NGeometryLineGroupCurrent As Integer
    ''' <summary>
    ''' The current-level arrays use their own element types, such as BeamsCurrent_Structure and
    ''' SlabsCurrent_Structure, not the types of the main model arrays. Unless a conversion is
    ''' defined between them, data moves between the two sets field by field, not by assigning whole
    ''' elements.
    ''' </summary>
    Public BEAMSCurrent() As BeamsCurrent_Structure
    Public NBEAMCurrent As Integer
    Public BEAMStripCurrent() As BeamsStripCurrent_Structure
    Public NBEAMStripCurrent As Integer
    Public COLUMNSCurrent() As ColsCurrent_Structure
    Public NCOLCurrent As Integer
    Public COLUMNSIncCurrent() As ColsIncCurrent_Structure
    Public NCOLIncCurrent As Integer

    Public WALLSCurrent() As WallsCurrent_Structure
    Public NWALLCurrent As Integer
    Public PilesCurrent() As PilesCurrent_Structure
    Public NPilesCurrent As Integer
    Public BRACINGSCurrent() As BracingsCurrent_Structure
    Public NBRACINGCurrent As Integer
    'Current level-but only above floor-not include Ground floor
    Public NSLABCurrent_abovefloor As Integer
    Public NGeometryLineGroupCurrent_abovefloor As Integer
    Public NBEAMCurrent_abovefloor As Integer
    Public NCOLCurrent_abovefloor As Integer
    Public NCOLIncCurrent_abovefloor As Integer
    Public NWALLCurrent_abovefloor As Integer
    Public FORM14_SHOW As Integer ' The first time when the form will be show
    Public FORM14_COMBO1 As Integer
    Public FORM14_COMBO2 As Integer
    Public PRESS_INCLUDE_COPY As Integer
  
    Public LAST_ROTATION As String ' format for rotation from centroid or origin
    'new units
    ' select (MeCHANIcal PROPERTIes), case between standard section or custom
    Public UNITS As Integer
    'custom==UNITS=0 then menu units enable UNITS_LENGTH,UNITS_SECTION,UNITS_DEFLECTION,UNITS_FORCE,UNITS_MASS
    Public UNITS_SECT_FACTOR
    ''' <summary>
    ''' Like UNITS_SECT_FACTOR above and UNITS_STRESS_FACTOR below, this has no As clause, so it is
    ''' typed Object. Arithmetic with it is resolved at run time and compiles only with Option
    ''' Strict Off; whatever numeric type is assigned decides the precision of later results.
    ''' </summary>
    Public UNITS_DEFLECTION_FACTOR
    Public UNITS_LENGTH As String
    Public UNITS_SECTION As String
    Public UNITS_DEFLECTION As String
    Public UNITS_FORCE As String
    Public UNITS_MASS As String
    Public UNITS_M_BEAM As String
    Public UNITS_M_SLAB As String
    Public UNITS_LINE_LOAD As String
    Public UNITS_FLOOR_PRESSURE As String
    Public UNITS_STRESS As String
    Public UNITS_DENSITY As String
    Public UNITS_SELF_WEIGHT As String
    Public UNITS_1a As Integer 'L
    Public UNITS_2a As Integer 'L
    Public UNITS_3a As Integer 'L
    Public UNITS_4a As Integer 'L
    Public UNITS_5a As Integer 'L
    Public UNITS_1b As Integer 'f
    Public UNITS_2b As Integer 'f
    Public UNITS_3b As Integer 'f
    Public UNITS_4b As Integer 'f
    Public UNITS_5b As Integer 'f
    Public UNITS_STRESS_FACTOR
    ''' <summary>
    ''' UNITSL and UNITSM hold text and UNITSF holds Single values, each sized by its own ReDim.
    ''' Reading the three with the same pair of indices works only if all three were dimensioned at
    ''' least that large.
    ''' </summary>
    Public UNITSL(,) As String
    Public UNITSF(,) As Single
    Public UNITSM(,) As String
    ''' <summary>
    ''' These fields store references to controls, not copies. They are Nothing until a form assigns
    ''' them. While assigned, they keep the control object from being garbage-collected, even after
    ''' the form that owns it has closed.
    ''' </summary>
    Public CADLayersList As ToolStripComboBox
    Public LC_LCOMBINATION_SWITCH As ToolStripComboBox
    Public LC_LCOMBINATION_DETAIL As ToolStripComboBox
    Public LevelComboINDEX As ToolStripComboBox
    Public LevelComboINDEX_below As ToolStripComboBox
    Public LevelComboBitmap As ToolStripComboBox
    Public ReferenceLineCombo As ToolStripComboBox
    Public Form1_Text As String
    Public BrandLocality As BrandLocality_Structure
    Public HANDLE_FontBySize(,) As String
    Public HANDLE_FontBySizeN As Integer
    Public HANDLE_FontByPixel(,) As String
    Public HANDLE_FontByPixelN As Integer
    ''' <summary>
    ''' Starts at 0, which is neither value listed in the comment, so code that tests only for 1 or
    ''' 2 takes neither branch until this is set.
    ''' </summary>
    Public FontSizeOrPixel As Integer ' 1- means by size 2-by pixel
    Public FontSizeBySize As Integer ' the index in HANDLE_FontBySize to be used from
    Public FontSizeByPixel As Integer ' the index in HANDLE_FontByPixel to be used
    Public FontSizeHwd As Integer ' the index to be used from
    Public HANDLE_Font(,) As String
    Public HANDLE_FontN As Integer
    Public FontHandle_CURRENT As Integer
    Public hFortLabels As Integer
    Public FORM4_TABLE As Integer
    Public MOZAIK_LOADED As Boolean
    Public FORM1_SIZE As Integer

    ''' <summary>
    ''' A non-generic Hashtable, so keys and values come back as Object and need conversion on read.
    ''' It is Nothing until created with New Hashtable. Add with a key that is already present
    ''' throws ArgumentException, while assigning through the indexer overwrites the existing entry.
    ''' </summary>
    Public LAST_FILES As Hashtable ' - lista na posledno otvoreni modeli
    Public LAYER As Layer_Structure ' - current attributes For a layer
    Public LCASE_MAX As Integer
    Public LCASE_MAX_Index As Integer ' this Is lcase_max with 4 artificale cases -1,-2,-3,-4
    Public LCASE_MAX_SLABS As Integer ' this is with mrmberi
    Public INTELLI_MESH1 As Integer
    Public INTELLI_MESH2 As Integer
    Public ElementSize As Integer

    Public FORM1_KEY_PRESSED As Integer ' so toa i1 i i2
    Public DCODE As DesignCode
    Public EQCODE As EarthquakeCode

    Public ZERO As Single
    Public ZeroAngle As Single '180/pah-new definition of 0 for length angles
    Public MULTP1() As Single
    Public MULTP2() As Single
    Public FILE_NAME As String
    Public DIR_FILE_NAME As String
    Public DATA_DIR As String ' path to data directory
    Public SLABS_DATA_DIR As String ' path to slabs directory
    Public VERSION_DATE As String
    Public VERSION_NUMBER As String
    Public LAST_ANALYSIS As String
    Public COLORT() As String ' = text name of colors
    ''' <summary>
    ''' COLORV, COLORV1 and COLORV5 have no As clause, so they are Object arrays; NO_COLORS is a
    ''' single Object. Each element can hold any value, such as a boxed Integer colour, and
    ''' assigning one to an Integer variable converts it at run time.
    ''' </summary>
    Public COLORV() ' = actual colors
    Public COLORV1() ' = actual colors
    Public COLORV5() ' = actual colors
    Public NO_COLORS
    Public col_GRID_LINE As Integer
    Public col_COL_ACT_LINE As Integer
    Public col_COL_ACT_FILL As Integer
    Public col_COL_TRAN As Integer
    Public col_WALL_ACT_FILL As Integer
    Public col_WALL_ACT_LINE As Integer
    Public col_WALL_TRAN As Integer
    Public col_BEAM_ACT_FILL As Integer
    Public col_BEAM_ACT_LINE As Integer
    Public col_BEAM_TRAN As Integer
    Public col_SLAB_ACT_FILL As Integer
    Public col_SLAB_ACT_LINE As Integer
    Public col_SLAB_TRAN As Integer
    Public col_FOOTING As Integer
    Public col_REF_LINES As Integer
    Public col_SLAB_PATTERN As Integer
    Public col_PRESSURE As Integer
    Public col_LINELOAD As Integer
    Public SLAB_PATTERN As Integer ' Scheme user selection
    ' 0==draw filled polygon in slab spanning direction with SolidBrush
    ' 1==draw outline of polygon with Pen with OUTLINE_FILL Attributes or DashDotDot (defined locally)
    Public OUTLINE_FILL As Integer ' Scheme user selection
    '1=boja razlicna od slab color dash-dot-dot for Drawing spanning In DrawInit
    Public COLOR_RED As Integer, COLOR_YELLOW As Integer, COLOR_GRAY As Integer, COLOR_WHITE As Integer
    Public SNAP_COLOR As Boolean ' Scheme user selection
    ' if true then SNAP locations are signified as white
    Public DRAW_IN_SCALE As Integer
    ''' <summary>
    ''' Declared as Double, unlike the Single coordinates elsewhere in this module. Storing either
    ''' value into a Single rounds it to about seven significant digits.
    ''' </summary>
    Public MouseXX As Double
    Public MouseYY As Double
    Public RESULTS As ResultType
    Public ResultsWideBeams As ResultType
    ' scheme
    Public LAST_SHAPE_NO As Integer
    Public SNAP_MODE As Integer
    ' scheme
    Public MAKED_LINE As Integer ' This line was already made - loops are not allowed
    Public BREAK_FORTRAN As Boolean ' da presmetuva ili ne vo Fortran
    Public FortranRuning As String ' DA SE SCEKUVA MESSAGEBOX ZA POVTOREN RAN ODHT
    Public DXF_DIR As String
    ''' <summary>
    ''' The values in the comment are powers of two, &amp;H100000 = 1048576 and &amp;H200000 =
    ''' 2097152. A Single represents both exactly, so they compare equal after storage. Zero stands
    ''' for the case where neither button is pressed.
    ''' </summary>
    Public LAST_BUTTON As Single ' Pressed mouse values MouseLeft = & H100000 MouseRight = & H200000 else 0
    Public SHIFTING_STATUS As String ' the last SHIFT

    Public LAST_SHAPE_SELECTED As Integer ' from MouseMove so DblClick
    Public WALLS_BEAMS_SCALE As Integer

    Public lastHitShapeNo As Integer ' for finding last pline selected
    Public ToolTip_CAD As ToolTip

    Public preCADx As Single
    Public preCADy As Single

    Public ResultData() As Single ' = array of integrated results at COG
    Public SLABBRUSHCOLOR() As Integer
    Public SLABPENCOLOR() As Integer

    '**** Building Model Settings
    Public ModelInfo As Model_Info

    ''' <summary>
    ''' Two fields share this line: ZERO_REACTION_AREA is a Boolean and act_tocka is an Integer,
    ''' each with its own As clause.
    ''' </summary>
    Public ZERO_REACTION_AREA As Boolean, act_tocka As Integer
    Public max_tocka As Integer
    ''' <summary>
    ''' mqt and mqt8m have no As clause, so they are Object arrays whose elements may hold values of
    ''' any type. Numeric reads from them are late-bound conversions.
    ''' </summary>
    Public mqt(,)
    Public mqt8m()
    Public inenv() As Integer
    Public log_on As Integer
    Public BEAMS_ENVELOPE As Boolean
    ''' <summary>
    ''' Four Single arrays declared on one line, each sized by its own ReDim. Reading them with one
    ''' shared index needs every array to have been sized that far.
    ''' </summary>
    Public MuP() As Single, MuN() As Single, Senv() As Single, Tenv() As Single
    Public BEAM_RESULT_POINTS As Integer
    Public BEAM_SELECTED_FOR_RESULT As Integer

    Public G1_scale1 As Single
    Public G1_scale2 As Single
    Public G2_scale1 As Single
    Public G2_scale2 As Single
    Public G3_scale1 As Single
    Public G3_scale2 As Single
    Public iMar As Single 'left margin
    ''' <summary>
    ''' Declared As Object, the same element type mqt gets from having no As clause, so the two
    ''' arrays are assignment-compatible. A plain assignment makes both names point to one array, so
    ''' a backup that must survive later changes to mqt needs Clone or an element copy. The same
    ''' applies to Mup_BK, MuN_BK, Senv_BK and Tenv_BK against MuP, MuN, Senv and Tenv.
    ''' </summary>
    Public mqt_BK(,) As Object
    Public Mup_BK() As Single
    Public MuN_BK() As Single
    Public Senv_BK() As Single
    Public Tenv_BK() As Single
    Public colour_Caption As String
    Public iForm14Select As Integer
    Public STEP_Color(,) As Single
    '***********************************************************************************
    ' View Option settings
    Public CHS35_1 As Boolean, CHS35_2 As Boolean, CHS35_3 As Boolean, CHS35_4 As Boolean, CHS35_5 As Boolean
    Public CHS35_6 As Boolean, CHS35_7 As Boolean, CHS35_8 As Boolean, CHS35_9 As Boolean, CHS35_10 As Boolean
    ''' <summary>
    ''' CHS35_16 here and CHS35_18 below are Integers, unlike the Boolean options around them, so
    ''' they can hold more than two states and start at 0 instead of False.
    ''' </summary>
    Public CHS35_11 As Boolean, CHS35_12 As Boolean, CHS35_13 As Boolean, CHS35_14 As Boolean, CHS35_15 As Boolean, CHS35_16 As Integer
    Public CHS35_17 As Boolean, CHS35_18 As Integer
    Public CHS35_20 As Boolean, CHS35_21 As Boolean
    Public iV_COL_NO As Boolean
    Public iV_COL_LABEL As Boolean
    Public iV_WALL_NO As Boolean
    Public iV_WALL_LABEL As Boolean
    Public iV_01 As Boolean
    Public iV_02 As String
    Public iV_03 As Boolean
    Public iV_04 As String

    '**********************************************************************************
    ' Labels,lables and Grid numbers
    Public Grid() As Single
    Public GRID_ON As Boolean ' TRUE -Control Of DRAWING Of GRID
    ' Grid should be drawn once YES, Second Time Already Given NO. col_grid = -1 Is Clear For New DRAWING
    Public SHOW_MINOR_GRID As Integer ' 0  - Control Of DRAWING Of MINOR GRID
    Public SHOW_MAJOR_GRID As Integer ' 0  - Control Of DRAWING Of MAJOR GRID
    Public MINORGRID_INDEX As Integer
    Public MINORGRID_VALUE As Single
    Public GRID_AUTO_LIMITS As Single
    '*********************************************************************************
    'structure for checking
    Public checkSlab_zeroarea As Boolean
    ''' <summary>
    ''' Every check flag from checkSlab_zeroarea to checkSlabArea_toosmall is a Boolean with no
    ''' initializer, so each one reads False until some code assigns it.
    ''' </summary>
    Public checkWall_zerolength As Boolean
    Public checkBeam_zerolength As Boolean
    Public checkLinelaod_zerolength As Boolean
    Public checkHorLinelaod_zerolength As Boolean
    Public checkAstzone_zeroarea As Boolean
    Public checkColumn_double As Boolean
    Public checkWall_double As Boolean
    Public checkBeam_double As Boolean
    Public checkSlab_double As Boolean
    Public checkLineload_double As Boolean
    Public checkHorLineload_double As Boolean
    Public checkPointload_double As Boolean
    Public checkInclinedColumn_double As Boolean
    Public checkLineload_outsideslab As Boolean
    Public checkHorLineload_outsideslab As Boolean
    Public checkPointload_outsideslab As Boolean
    Public checkMomentload_outsideslab As Boolean
    Public checkBeam_outsideslab As Boolean
    Public checkWall_outsideslab As Boolean
    Public checkSlab_overlap As Boolean
    Public checkSlab_cornergap As Boolean
    Public checkSlab_closeNode As Boolean
    Public checkPointLoadGap As Boolean
    Public checkLineLoadGap As Boolean
    Public checkHorLineLoadGap As Boolean
    Public checkWallend2SlabEdge As Boolean
    Public checkBeamend2SlabEdge As Boolean
    Public checkColumnCrossSection_toosmall As Boolean
    Public checkWallCrossSection_toosmall As Boolean
    Public checkBeamCrossSection_toosmall As Boolean
    Public checkWalllength_toosmall As Boolean
    Public checkBeamlength_toosmall As Boolean
    Public checkSlabArea_toosmall As Boolean
    ''' <summary>
    ''' Starts at 0. Any comparison of the form distance &lt;= check_Tolerance would then accept
    ''' only exact coincidence until a tolerance is assigned.
    ''' </summary>
    Public check_Tolerance As Single
    '*********************************************************************************
    'Slab Interaction consant related
    Public M_RANGE_SH As String ' the number of sl  "1-23" e.g.
    Public NSlabType_Max As Integer
    ''' <summary>
    ''' Has the same element type as SLABS, so a working copy can be built by ReDim to the same size
    ''' followed by an element-wise assignment. Assigning the array itself would alias SLABS, not
    ''' copy it.
    ''' </summary>
    Public SLABS_temp() As Slabs_Structure
    Public NSLABS_temp As Integer
    ''' <summary>
    ''' Four fields with different types share this line: an AreaMethod value, an Integer and two
    ''' Single coordinates.
    ''' </summary>
    Public AREA_METHOD As AreaMethod, ShortBeamsAsCORBEL As Integer, DOWN_X As Single, DOWN_Y As Single
    Public Mesh2009 As Boolean
    ' slab reinforcement
    Public FORM14_CLOSED As Boolean, FORM14_XX As Single, FORM14_YY As Single, FORM14_LoadCaseIndex As Integer
    Public FORM8_CLOSED As Boolean
    Public FORM8_FName As String
    Public FORM8_OPENING As Boolean
    Public FORM1_FILEOPENING As Boolean
    Public FORM1_FName As String
    Public FORM1_FILESAVING As Boolean
    Public FORM1_FILESAVING_ONEXIT As Boolean
    Public FORM_CHECKSTRUCTURE As Boolean
    Public FORM_PUNCHINGSHEAR As Boolean
    Public FORM_WIDEBEAMEXTRACT As Boolean
    Public FORM_INTEGRATEMLINE As Boolean
    Public FORM_FLOODEDAREAPLOT As Boolean
    Public FORM_CONTOURLINEPLOT As Boolean
    Public FORM_CADDRAWINGIMPORTING As Boolean
    Public FORM8_FILELIST As Boolean
    Public FORM_CHECKCLOSEDNODE As Boolean
    Public FORM_ImportWallCentreLine As Boolean
    Public FORM_BeforeAnalysing As Boolean

    Public PUNCHING_RESULTS As Integer
    Public BEAM_NODENO_ALONG As Integer
    Public Form13Top As Integer ' keep the locations of Form 13
    Public Form13Left As Integer
    Public INTEGRATE_Method As Integer
    Public RESULT_DIRECTION_XY As Integer
    Public Form1_HWD_N_temp As Integer
    ''' <summary>
    ''' An Integer array with its own count in Form1_HWD_N_temp. The count changes only when code
    ''' assigns it, not when the array is resized.
    ''' </summary>
    Public Form1_HWD_temp() As Integer
    Public WideBeamsLoadCaseOrEnvelope As Boolean
    Public WideBeamLastNo As Integer
    Public MomentOrShearLine As Integer
    Public CLOSE_APP_After_DOWNLOAD_FINISHED As Boolean
    Public DOWNLOADEDUPDATE_FILE As String
    Public DOWNLOADFROMSERVERBEGIN As Boolean
    Public ContextMenu_Click As Integer
    ' Slab Geometry Line
    Public NSLABGEOMETRYLINEGROUP_Max As Integer
    Public NSLABGEOMETRYLINEGROUP As Integer
    ''' <summary>
    ''' Group names are held as Strings. NSLABGEOMETRYLINEGROUP and NSLABGEOMETRYLINEGROUP_Max are
    ''' separate Integers, so neither limits the array's real size unless the code that resizes it
    ''' uses them.
    ''' </summary>
    Public SLABGEOMETRYLINEGROUP() As String
    Public ShowDropDownBox As Integer
    Public ShowDropDownBox_A As Single
    Public ShowDropDownBox_B As Single
    Public ShowDropDownBox_MatchwithColAngle As Integer
    Public ABOVE_BELOW_HatchSolid As Integer
    Public WallColumnLineSize As Integer
    Public SelectedSGLineGroup As Integer
    Public SelectedSGLineGroupShapeNo As Long
    ''' <summary>
    ''' PointF is a structure, so the elements are stored inline. After ReDim, every new element is
    ''' a point at (0, 0), not Nothing.
    ''' </summary>
    Public SelectedSGLineGroupXY() As PointF
    ' Slab Geometry Line
    Public SelectedMeshGroups() As Integer
    ''' <summary>
    ''' Selections are stored as Integer arrays paired with counts. A ReDim to a smaller size
    ''' followed by no count update would leave the count pointing past the end.
    ''' </summary>
    Public NSelectedMeshGroups As Integer
    Public SelectedSlabGeometryLineGroup() As Integer
    Public NSelectedSlabGeometryLineGroup As Integer
    Public LastIntegrateShapeNo As Integer
    Public ShrinkageCreep As Boolean
    Public LastAnalysisDeflectionsMethod As Integer
    Public ShrinkageCreepMethod As Integer
    ''' <summary>
    ''' ShrnkCreep1 and ShrnkCreep2 are Single, while ShrnkCreep3 to ShrnkCreep6 are Integer, so
    ''' values assigned to the latter four are rounded to whole numbers by implicit conversion.
    ''' </summary>
    Public ShrnkCreep1 As Single
    Public ShrnkCreep2 As Single
    Public ShrnkCreep3 As Integer
    Public ShrnkCreep4 As Integer
    Public ShrnkCreep5 As Integer
    Public ShrnkCreep6 As Integer
    '------------------------
    Public DesigShrinkageStrain As Single
    Public DesigCreepFactor As Single
    '------------------------
    Public DECIMALS() As Integer
    Public SpectralMethod As Integer
    ''' <summary>
    ''' Undo and redo buffers are arrays of structures, each with its own level and counter
    ''' Integers. ReDim Preserve copies the existing elements into a new array, so growing these
    ''' repeatedly costs time in proportion to their current size.
    ''' </summary>
    Public UndoImage() As UndoImage_Structure
    Public UndoImageLevel As Integer ' obratno rang
    Public RedoImage() As RedoImage_Structure
    Public RedoImageLevel As Integer
    Public ImageCounterRedo As Integer
    Public ImageCounterUndo As Integer
    Public isEditDone As Boolean

    Public m_Page() As Integer
    Public Nm_Page As Integer
    Public PrintButtonClicked As Integer
    Public ReactionIncludeWallColWeight As Integer

    ' Option for extents of end moved elements
    Public Flag_AllowWallEndMoved As Integer
    Public Flag_AllowBeamEndMoved As Integer
    Public Flag_AllowBeamStripEndMoved As Integer
    Public Flag_AllowLineloadEndMoved As Integer
    Public Flag_AllowHorizontalLineloadEndMoved As Integer

    Public WALL_SELECTED_shapeNo As Integer
    Public WALL_SELECTED_OLD_shapeNo As Integer
    Public BEAM_SELECTED_shapeNo As Integer
    Public BEAM_SELECTED_OLD_shapeNo As Integer
    Public BEAMStrip_SELECTED_shapeNo As Integer
    Public BEAMStrip_SELECTED_OLD_shapeNo As Integer
    Public LINELOAD_SELECTED_shapeNo As Integer
    Public LINELOAD_SELECTED_OLD_shapeNo As Integer
    Public HOR_LINELOAD_SELECTED_shapeNo As Integer
    Public HOR_LINELOAD_SELECTED_OLD_shapeNo As Integer
    '  *************************************************
    Public SelectedGeometryLineGroup As Integer
    Public SelectedBeam As Integer
    Public SelectedWall As Integer
    Public SelectedLineLoad As Integer
    Public SelectedHorizontalLineLoad As Integer
    'Geomety Line extended
    Public ExtendByInput As Integer
    Public ExtendByMouseMove As Integer
    Public ExtendByMouseMoveNClip As Integer
    Public ExtendEndsSelected As Integer
    Public ExtendEndsX1 As Single
    Public ExtendEndsY1 As Single
    Public ExtendEndsX2 As Single
    Public ExtendEndsY2 As Single
    Public ExtendEndsXnn As Single
    Public ExtendEndsYnn As Single
    Public MasterObjectSet As Boolean
    Public MasterElmentType As Integer
    Public MasterPointX As Single
    Public MasterPointY As Single
    Public MasterPointX1 As Single
    Public MasterPointY1 As Single
    Public MasterPointX2 As Single
    Public MasterPointY2 As Single
    ''' <summary>
    ''' Each _tem field repeats MasterElmentType or one of the Master point fields with an identical
    ''' type. A one-to-one copy between the two sets therefore needs no conversion.
    ''' </summary>
    Public MasterElmentType_tem As Integer
    Public MasterPointX_tem As Single
    Public MasterPointY_tem As Single
    Public MasterPointX1_tem As Single
    Public MasterPointY1_tem As Single
    Public MasterPointX2_tem As Single
    Public MasterPointY2_tem As Single
    'Variables For Selecting Edge should be started from Selected Corner
    Public SelectedEdgeStartCorner As Integer
    Public ImportUsingSingleLines As Integer
    Public ImportUsingCentreLines As Integer
    Public ImportLineloadMagnitude As Single
    Public ImportElementType As Integer
    'Safeguard Points
    Public TextBox1UserEnterMode As Boolean
    ''' <summary>
    ''' Single coordinates that start at 0, so a first comparison against them before any node is
    ''' entered uses the origin.
    ''' </summary>
    Public PreviousNodeEntered_X As Single
    Public PreviousNodeEntered_Y As Single
    Public TextBox2UserEnterMode As Boolean
    'Record User Click for UnDo Deal
    Public CursorPosition() As PointF
    ''' <summary>
    ''' Positions are PointF values and snapping modes are Integers, held in separate arrays with
    ''' one count, NCursorPosition. An index is valid for both only if both were sized to at least
    ''' that count; the _store arrays and NCursorPosition_store follow the same rule.
    ''' </summary>
    Public CursorPosition_snappingmode() As Integer
    Public NCursorPosition As Integer
    Public CursorPosition_store() As PointF
    Public CursorPosition_store_snappingmode() As Integer
    Public NCursorPosition_store As Integer
    'Simulate Mouse Click
    Public SimulateMouseClick As Boolean
    Public SimulateMouseClickTimes As Integer
    'Form3D Opened
    Public FormOpenGL_iWhat As Integer ' 0: paint normally      =1 by result of punching shear ratio  =2 by bending ratio
    Public zmax_factor As Single ' usod za vreduvanje na pritisok na site pritisoci razlicni od max
    Public MoveCornerAction As Integer
    Public clickPoint1X As Single
    Public clickPoint1Y As Single
    Public clickPoint2X As Single
    Public clickPoint2Y As Single
    'Shape No
    Public LAST_SHAPE_NO_Slab As Integer
    Public LAST_SHAPE_NO_BeamWallLine As Integer
    Public EC2Defalts() As String ' the default values for the design of a section = fck sigel fy FI, coverx, covery, EC91n,EC92n,EC95n
    '**********************************************************
    'Process for feeding the selected element for soil pressure mesh
    Public SelectElmType_Contextmenu As Integer
    Public REFERENCEPNT_Match As Integer

    'The safeguard points Structure
    Public pointSafe() As Nodes_Structure
    Public NpointSafe As Integer
    ''' <summary>
    ''' Uses Nodes_Structure, the same type as NODE_XY, pointSafe and imemList, so single nodes can
    ''' be assigned between any of these arrays directly.
    ''' </summary>
    Public pointSafe_CloseEdge() As Nodes_Structure
    Public NpointSafe_CloseEdge As Integer
    Public FixErrorType As Integer
    Public imemList() As Nodes_Structure

    Public ComboClickFlag As Boolean
    Public ComboBimapClickFlag As Boolean
    Public VisibleFloor As Integer
    Public SelectedColumnAlign As Integer

    ''' <summary>
    ''' Holds a reference to a Button control; it is Nothing until assigned, and event handlers
    ''' wired to that button stay attached while the control exists.
    ''' </summary>
    Public DoorBtn As Button
    Public iflag_CopyAllSlabmesh As Integer
    Public ShowCADMessage As Boolean
    Public ShowMeshMessage As Boolean
    ''' <summary>
    ''' A three-dimensional Object array. Only its last dimension can be grown with ReDim Preserve,
    ''' and every element read back needs a runtime conversion to its numeric type.
    ''' </summary>
    Public TempLateralLoads(,,) As Object 'temp matriza ..ResultE(0)
    ''' <summary>
    ''' A two-dimensional PointF array, so freshly dimensioned entries hold (0, 0) until filled.
    ''' </summary>
    Public Temp_EarthquakeForceCentroids(,) As PointF 'temp matriza
    Public msg_storeyheights1 As Integer
    Public msg_storeyheights2 As Integer
    Public tolerance_closednodes As Single
    Public MessageFormType As Single
    Public TorleranceK As Single
    Public OneWallGroupSelected As Integer
    Public IGeometrylinegrouplist() As Integer
    Public NGeometrylinegrouplist As Integer
    Public Currentlinegroup As Integer
    Public IGeometrylinegrouplist_X As Single
    Public IGeometrylinegrouplist_Y As Single
    Public IColumnlist() As Integer
    Public NColumnlist As Integer
    Public CurrentColumnInList As Integer
    Public IColumnlist_X As Single
    Public IColumnlist_Y As Single
    Public EyeShotBackground As Integer
    Public Color_for_SecondaryGeometryLine As Integer
    'New
    'Eyeshot
    Public iFlag_CLIP As Integer
    Public iFlag_COPYPRESSURE_SLABZONES As Integer
    Public programType As Integer
    'Parent form
    Public ParentForm_Left As Integer
    Public ParentForm_Top As Integer
    Public ParentForm_Width As Integer
    Public ParentForm_Height As Integer
    Public iColumn_Wall As Integer
    Public TransparentFloorBelow As Boolean
    'IntellM
    Public MeshImage As MeshImage_Structure
    Public LevelsChangedforMeshUpdate() As Integer
    Public UpdateMesh As Boolean
    Public IntelliMesh2forMeshUpdate As Integer
    'Timer for BackUp
    Public StartBackupTimer As Boolean
    ''' <summary>
    ''' Nothing until created with New or Stopwatch.StartNew, so calling Start, Stop or Elapsed on
    ''' it earlier throws NullReferenceException. BackUpInterval below is a separate Single that the
    ''' stopwatch does not read by itself.
    ''' </summary>
    Public StopWatchforFileBackup As System.Diagnostics.Stopwatch
    Public iflagSaveAsforBackUp As Integer
    ''' <summary>
    ''' Stored as Single; comparing it with a stopwatch reading means converting one side, for
    ''' example Elapsed.TotalSeconds, which is a Double.
    ''' </summary>
    Public BackUpInterval As Single
    Public OpenFromBackupList As Integer
    Public UserTerminate As Integer
    'column
    Public EnableSnapColumnCorner As Boolean
    Public EnableSnapWallMidPoint As Boolean
    Public inputMagnitute As Single
    'Select Mesh
    Public SEList() As Integer ' list of selected elements
    Public NSElist As Integer ' number of selected elements
    Public CopytoAnotherFloor_Flag As Integer
    'Pressure
    Public EXPORT_SLAB_PT_DIR As String
    'CADSnap
    Public SubShapeSetforCADSnap() As Integer
    ''' <summary>
    ''' The set of sub-shapes is an Integer array with its count in NSubShapeSetforCADSnap, and the
    ''' four _old Single fields below keep one rectangle's edges for comparison with a later one.
    ''' </summary>
    Public NSubShapeSetforCADSnap As Integer
    Public flpCADXleft_old As Single
    Public flpCADXright_old As Single
    Public flpCADXtop_old As Single
    Public flpCADXbottom_old As Single
    ''' <summary>
    ''' The same rule as StopWatchforFileBackup applies: the field is Nothing until a Stopwatch is
    ''' created and assigned.
    ''' </summary>
    Public StopWatchCADSnap As Stopwatch
    Public iflagCADSnapUpdatefinished As Boolean
    Public iflagFindClosestPointSubSetfinished As Boolean
    Public SPECTRAL_INCLUDED As Integer
    '----Printing Prepare ----
    Public TextBlockToPrint() As TextBlockToPrint_Structure
    ''' <summary>
    ''' Arrays of print structures, with the row position and page number kept in plain Integers
    ''' that start at 0 and are not reset unless code assigns them.
    ''' </summary>
    Public DataGridView_Print() As DataGridViewforPrint_Structure
    Public mPrint_rowPosition As Integer
    Public mPrint_pageNumber As Integer
    Public CONCRETE_FLAT As Boolean
    Public ACTION_TYPE As ActionType
    '-----------------------------------
    Public Form_ColumnDesign_Parameters_2009() As String
    Public Form_ColumnDesign_Parameters_G_2009(,) As String
    Public Form_ColumnDesign_Parameters_BS8110() As String
    Public Form_ColumnDesign_Parameters_G_BS8110(,) As String
    Public Form_ColumnDesign_Parameters_TS_TDY() As String
    Public Form_ColumnDesign_Parameters_G_TS_TDY(,) As String
    Public Ku_Ductility As Single
    Public COLUMNorWALL As Integer
    Public UserDefinedSavingMessage As Boolean
    Public ColumnDesignSummarySelectedIndex As Integer
    'PRINTING REPORT
    Public doPrintReport As doPrint_Structure
    ''' <summary>
    ''' Report counts sit beside the arrays they accompany, and each array is sized on its own.
    ''' Several reports, such as PDFReport_Summary, are single structures, not arrays, and need no
    ''' count.
    ''' </summary>
    Public NReport_Hor_Displ As Integer
    Public PDFReport_Hor_Displ() As PDFReportStructure
    Public PDFReport_Summary As PDFReportStructure
    Public PDFReport_Gravity As PDFReportStructure
    Public PDFReport_Frequency As PDFReportStructure
    Public NReport_Overturning As Integer
    Public PDFReport_Overturning() As PDFReportStructure
    Public PDFReport_Irregularity As PDFReportStructure
    Public NReport_ReactionStatic As Integer
    Public PDFReport_ReactionStatic() As PDFReportStructure
    Public NReport_ReactionArea As Integer
    Public PDFReport_ReactionArea() As PDFReportStructure
    Public NReport_BeamR As Integer
    Public PDFReport_BeamR() As PDFReportStructure
    Public NReport_EQLoad As Integer
    Public PDFReport_EQLoads() As PDFReportStructure
    Public NReport_Spectral As Integer
    Public PDFReport_Spectral() As PDFReportStructure
    Public NReport_CompleteSpectral As Integer
    Public PDFReport_CompleteSpectral As PDFReportStructure
    Public NReport_WindLoad As Integer
    Public PDFReport_WindLoads() As PDFReportStructure
    Public PDFReport_LateralLoadLocations As PDFReportStructure
    Public PDFReport_BeamForces_LCase As PDFReportStructure
    Public PDFReport_BeamForces_LComb As PDFReportStructure
    Public PDFReport_ColumnForces_LCase As PDFReportStructure
    Public PDFReport_ColumnForces_LComb As PDFReportStructure
    Public PDFReport_WallForces_LCase As PDFReportStructure
    Public PDFReport_WallForces_LComb As PDFReportStructure
    Public PDFReport_SlabNodalMoments_LCase As PDFReportStructure
    Public PDFReport_SlabNodalMoments_LComb As PDFReportStructure
    Public PDFReportDesign_BeamDesign As PDFReportStructure
    Public PDFReportDesign_BeamCheck_TDY As PDFReportStructure
    Public PDFReportDesign_ColumnDesign As PDFReportStructure
    Public PDFReportDesign_ColumnSummary As PDFReportStructure
    Public PDFReportDesign_ColumnShear_TDY As PDFReportStructure
    Public PDFReportDesign_ColumnCheck_TDY As PDFReportStructure
    Public PDFReportDesign_SlabDesign As PDFReportStructure
    Public PDFReportDesign_WallDesign As PDFReportStructure
    Public PDFReportDesign_ShearWallMoments_TDY As PDFReportStructure
    Public PDFReportDesign_JointCheck_TDY As PDFReportStructure
    Public PDFReportDesign_PunchingShearCheck As PDFReportStructure
    Public PDFReport_ColumnWallShortening As PDFReportStructure
    Public ReportSettings As ReportSettingsStructure
    Public CompleteSpectral_Msg_SpecDispl As Integer
    Public CompleteSpectral_Msg_WallStress As Integer
    Public CompleteSpectral_Msg_ThicknessReport As Integer

    Public ValuesEvenlySpread As Integer
    Public MinResultValue As Single
    Public MaxResultValue As Single
    Public PickResultIndex As Integer
    Public ExtraReoContourFlag As Integer
    Public ElementTypeEC2 As Integer
    Public Ig_to_Ieff_AVG As Single
    '-------wall thickness
    Public UserEnterWallThickness As Integer
    Public ProtectThickness_copytoantoherfloor As Integer
    '-------Deflections due to DuctilityFactor
    Public Analysis_DuctilityFactor As Single
    ''' <summary>
    ''' One Single per entry, sized separately from Analysis_DuctilityFactor, which is a single
    ''' value.
    ''' </summary>
    Public Analysis_DuctilityFactorLC() As Single
    Public Analysis_DuctilityFactorSpectral As Single
    ''' <summary>
    ''' VB array bounds are inclusive, so the ReDim shape named in the comment, with LCASE_MAX as 5,
    ''' gives 6 rows of 2 columns, or 12 entries. Each new entry starts at 0, which the comment's
    ''' scheme maps to the first of its three values.
    ''' </summary>
    Public Wind_Along_or_Cross(,) As Integer 'Wind_Along_or_Cross(LCase_max,1) 0 deafult none 1 long  2 trans
    ''' <summary>
    ''' A DateTime with no initializer holds DateTime.MinValue, so any elapsed-time check against it
    ''' sees a very large interval until a real value is stored.
    ''' </summary>
    Public LastUpdateCheckDate As DateTime
    '---Solver
    Public IntelOnly As Boolean
    Public Lahey32_Allowed As Boolean
    Public Intel32_Allowed As Boolean
    Public Intel64_Allowed As Boolean
    Public SystemSolverSetting As Integer ' for the current settings
    Public SystemSolverSetting_LastAnalysis As Integer ' last analyis
    ''' <summary>
    ''' Held as an Integer array, sized by ReDim like the others, with no separate count declared
    ''' for it.
    ''' </summary>
    Public Compiler_USB_Dongle_List() As Integer
    '--Internal Use Only
    Public IntelOnlyNewFeature As Boolean
    Public InternaUseOnly As Boolean
    Public NICUsed_Name As String
    Public LANEnable As Boolean
    Public PathBRANORIOapp As String 'application path. This path will not changed
    Public PathBRANORIO As String 'program path. This path will be changed based on the setting
    Public Path_VirtualProgramFolder As String
    Public UseLicenseFile As Boolean
    '--GRAPH TEMPERATURE CONTOUR USE TEMP FORM 36
    Public DGV_ClosedButton As System.Windows.Forms.Button ' next is defined in subshowdisplacements
    Public ExportedElement_DIR As String
    '-----
    Public vPetit As Boolean
    ''' <summary>
    ''' FileInfo comes from System.IO, imported at the top. It caches file attributes on first
    ''' access, so Length or LastWriteTime can be stale until Refresh is called.
    ''' </summary>
    Public iFileInfo As FileInfo
    Public iversionLatest As String
    ''' <summary>
    ''' Like LastUpdateCheckDate, this starts at DateTime.MinValue until assigned.
    ''' </summary>
    Public latestVersionReleaseDate As DateTime
    Public checkUpdateFormClosed As Integer

    Public previousColorScheme As String
    '3D Spectrum Combination
    Public SpectralLoadCase_XX As Integer
    Public SpectralLoadCase_YY As Integer
    Public gSQSS_or_CQC As Integer
    Public gCQCDamping As Single
    Public SpectralResultExists As Integer
    Public REFERENCEPOINT_X As Single, REFERENCEPOINT_Y As Single
    '----modification---
    'these values wil be update when user changing level or load combinaiton, intialize when click menu result and show result
    Public ilevelComboindex As Integer
    Public ilevelComboindexCount As Integer
    Public iLC_LCOMBINATION_DETAIL_index As Integer
    Public iLC_LCOMBINATION_SWITCH_index As Integer
    Public FORM18_PAR() As String ' TENDON
    Public TENDON_PROFILE_DONE As Boolean
    Public MIN_TENDON_R As Single
    Public MIN_TENDON_R25 As Single
    Public LIMIT03 As Single
    Public iTotalROW As Integer
    '----
    'Auto Slab Offset Control
    Public EnableSlabOffset As Boolean
    Public nSWC As Integer ' number of shear wall core
    ''' <summary>
    ''' The number of entries is kept in nSWC, and SWC_nwall and SWC_selected_walls are sized
    ''' separately. Indexing them with the same core number requires all three to have been
    ''' dimensioned that far.
    ''' </summary>
    Public SWC() As ShearWallCore_Structure 'fourmain3 - wall core
    Public SWC_nwall() As Integer
    Public SWC_selected_walls(,) As Integer
    '
    Public tdif_UDL As List(Of Single)
    ''' <summary>
    ''' tdif_UDL, declared just above, is a List(Of Single): it is Nothing until created with New,
    ''' after which Add grows it and Count reports its size, so unlike the arrays here it needs no
    ''' separate counter.
    ''' </summary>
    Public colorCode() As Integer
    ''' <summary>
    ''' Three fields of different types share this line: two Booleans and a String path that starts
    ''' as Nothing.
    ''' </summary>
    Public ResultAvailable As Boolean, FormDisable As Boolean, ResultFilePath As String
    ''' <summary>
    ''' AnimationSpeed is a Single and the two flags are Booleans, each with its own As clause on
    ''' this line.
    ''' </summary>
    Public AnimationSpeed As Single, ShowInternalForcesDiagram As Boolean, ShowWallStresses As Boolean
    Public Layer_InternalForceDiagram As Integer
    Public WallStressAlreadyRead() As Boolean
    '----
    Public BranorioNewVersion As Boolean
    Public iDebug As Boolean
    ''' <summary>
    ''' Calls the Win32 function SetCurrentDirectoryA. A Declare without Unicode or Auto passes the
    ''' String as ANSI, so characters outside the current code page may not reach the call
    ''' unchanged. The Integer result is nonzero on success and zero on failure. The change applies
    ''' to the whole process and so affects relative paths used by every thread.
    ''' </summary>
    Public Declare Function SetCurrentDirectoryA Lib "KERNEL32" (
                        ByVal lpPathName As String) As Integer

End Module
