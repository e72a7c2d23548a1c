' Declares the shared data shapes of the General module: value-type structures for model settings,
' earthquake parameters, CAD options, element snapshots, design results and layer numbers, and
' Short-backed enums that tag elements, loads, codes and fixities. Behaviour is limited to
' InitializeValue subs on four structures, and each one writes a fixed default set into the
' instance it is called on. Because these are structures, assigning one copies its fields, but
' array and object fields copy only the reference, so two copies share the same array contents.
' Arrays declared without bounds stay Nothing until a ReDim sizes them. Several types refer to
' each other, for example LoadNature inside the building settings and Basic_Load_Cases inside the
' load structures.
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports System
Imports System.Windows.Forms
Imports System.Resources
Imports System.Math
Imports System.Drawing


Partial Module General


#Region "Structures"

    ''' <summary>
    ''' Holds the sixteen QBColor palette entries as named Integer RGB values. A new instance reads
    ''' 0 in every field until InitializeValue is called on it.
    ''' </summary>
    Friend Structure Qbcolor_Structure
        Dim Black As Integer
        Dim Blue As Integer
        Dim Green As Integer
        Dim Cyan As Integer
        Dim Red As Integer
        Dim Magenta As Integer
        Dim Yellow As Integer
        Dim White As Integer ' Values from 0 to 15
        Dim Gray As Integer
        Dim LightBlue As Integer
        Dim LightGreen As Integer
        Dim LightCyan As Integer
        Dim LightRed As Integer
        Dim LightMagenta As Integer   ' Values from 0 to 15
        Dim LightYellow As Integer
        Dim BrightWhite As Integer

        ''' <summary>
        ''' Assigns QBColor(0) through QBColor(15) in declaration order, so a field's palette number
        ''' is its position counting Black as 0; Gray is the ninth field and gets QBColor(8).
        ''' QBColor throws an ArgumentException for numbers outside 0 to 15, so any new entry must
        ''' stay in that range. Because the structure is a value type, calling this on a copy leaves
        ''' the original untouched.
        ''' </summary>
        Friend Sub InitializeValue()

            ' Before this sub runs every field is 0, the same value QBColor(0) gives Black, so an
            ' uninitialized table makes every colour equal to Black without raising any error.
            Black = QBColor(0)
            Blue = QBColor(1)
            Green = QBColor(2)
            Cyan = QBColor(3)
            Red = QBColor(4)
            Magenta = QBColor(5)
            Yellow = QBColor(6)
            White = QBColor(7) ' Values from 0 to 15
            Gray = QBColor(8)
            LightBlue = QBColor(9)
            LightGreen = QBColor(10)
            LightCyan = QBColor(11)
            LightRed = QBColor(12)
            LightMagenta = QBColor(13)   ' Values from 0 to 15
            LightYellow = QBColor(14)
            BrightWhite = QBColor(15)

        End Sub
    End Structure

    ''' <summary>
    ''' Groups the switches used when a CAD drawing is imported. A New instance has every flag False
    ''' and ScalingFactor 0, so InitializeValue must run to get the working defaults.
    ''' </summary>
    Friend Structure CADImportingOption
        Dim ExcludeText As Boolean
        Dim ExcludeHatching As Boolean
        ''' <summary>
        ''' Single keeps about seven significant digits, so 0.001 is stored as the nearest Single
        ''' and not exactly.
        ''' </summary>
        Dim ScalingFactor As Single
        Dim DisableNIC As Boolean
        Dim DisableNIC_time As Integer
        ''' <summary>
        ''' Resets all five fields at once: text and hatching exclusion on, scaling factor 0.001,
        ''' the NIC switch off and its time value 5. Any caller-chosen value must therefore be
        ''' written after this call, or it is overwritten.
        ''' </summary>
        Friend Sub InitializeValue()
            ExcludeText = True
            ExcludeHatching = True
            ScalingFactor = 0.001
            DisableNIC = False
            DisableNIC_time = 5
        End Sub
    End Structure

    ''' <summary>
    ''' Each flag chooses whether one item goes into an export. Unlike the import options, the
    ''' defaults match the zero state of the structure, so a fresh instance already reads the same
    ''' as an initialized one.
    ''' </summary>
    Friend Structure CADExportingOption
        Dim jobTitlePage As Boolean
        Dim filename As Boolean
        Dim datatime As Boolean
        Dim loadCaseCombination As Boolean
        Dim resultType As Boolean
        Dim includeCADBackground As Boolean
        ''' <summary>
        ''' Writes False to all six flags. This matches a fresh instance and clears an instance that
        ''' was changed earlier.
        ''' </summary>
        Friend Sub InitializeValue()
            jobTitlePage = False
            filename = False
            datatime = False
            loadCaseCombination = False
            resultType = False
            includeCADBackground = False
        End Sub
    End Structure


    Partial Friend Structure ViewingOption

        ''' <summary>
        ''' Sets every display flag listed here to False, except beamBendingMomentLabels, which
        ''' starts True. A flag added to the structure keeps its earlier value on re-initialization
        ''' unless a line for it is added here.
        ''' </summary>
        Sub InitializeValue()
            slabNumber = False
            slabLabel = False
            slabCornerShow = False
            slabType = False
            slabMaterial = False
            slabMomentstep = False
            columnNumber = False
            columnLabel = False
            columnDimensions = False
            columnFixity = False
            columnGroupName = False
            columnType = False
            columnGroupNo = False
            wallNumber = False
            wallLabel = False
            wallThickness = False
            wallFixity = False
            wallReactionInGroup = False
            wallLength = False
            wallType = False
            wallMaterial = False
            beamNumber = False
            beamLabel = False
            beamDimension = False
            beamFixity = False
            beamType = False
            beamMaterial = False
            beamBendingMomentLabels = True  'to be consistent with viewingoption form initial setting
            astzoneNumber = False
            astzoneLabel = False
            beamstripNumber = False
            beamstripLabel = False
            nodeNumber = False
            elementNumber = False
            initialSettlement = False
            floorCentre = False
            showAreaStaticR = False
            showAreaStaticRMAX = False
            ' Resetting this here means that re-initializing the viewing options also clears any
            ' earlier choice about hardware acceleration.
            disableHardwareAcceleration = False
        End Sub

    End Structure

    ''' <summary>
    ''' Collects model-wide analysis settings in one value. Its arrays (factor tables, labels,
    ''' natures, soil layers, stages and others) are Nothing on a new instance and must be sized
    ''' with ReDim before they are indexed. Copying the structure shares those arrays between the
    ''' copies.
    ''' </summary>
    Friend Structure BuildingModelSettings_Structure
        ''' <summary>
        ''' Two-dimensional, so both bounds are fixed by a single ReDim. Growing it later without
        ''' losing data needs ReDim Preserve, which can change only the last dimension.
        ''' </summary>
        Dim LoadCombFactors(,) As Single
        Dim LoadCombEnvelope() As Integer
        Dim LoadCaseLabels() As String
        Dim LoadCombLabels() As String
        Dim LoadCaseSelfWeight As Integer
        ''' <summary>
        ''' Holds one LoadNature per entry, stored as Short. An element that was never assigned
        ''' reads Dead, because Dead is 0 in the enum.
        ''' </summary>
        Dim LoadCaseNature() As LoadNature
        ''' <summary>
        ''' Declared without an As clause, so the field is typed Object and holds whatever is
        ''' assigned to it, with value types boxed.
        ''' </summary>
        Dim LoadCombinationIndex_MassCentroid
        Dim LoadCaseLateralLoadType() As Integer
        Dim LoadCaseNegativeLoad() As Integer
        Dim AreaMethod_DividedWalls As Integer
        Dim EC2LoadCombinTypes() As Integer ' k: basic load case index; item = 0 stability, item =1 strength combination,etc
        Dim LoadCombMs As Integer
        Dim LoadCombMs1 As Integer
        Dim IeffMethod As Integer
        Dim ReactionsMethod As Integer
        Dim Relaxation As Integer
        Dim IeffUpperLimit As Single
        Dim BandBeamsCompensation As Integer
        Dim MxyInclude As Integer
        Dim SlabStiffFactors(,) As Single
        Dim iSoil As Integer
        ''' <summary>
        ''' A three-dimensional Single array. SoilLayers_Form4 and the slope fields ending in _F4
        ''' form a second set of the same shapes stored separately, so writing one set does not
        ''' update the other.
        ''' </summary>
        Dim SoilLayers(,,) As Single
        Dim SoilLayers_Form4(,,) As Single
        Dim Cobo3_Form4 As Integer
        Dim nSoilLayers As Integer
        Dim SoilSlope As Integer
        ''' <summary>
        ''' The six slope Singles are independent fields with no array behind them. Code that treats
        ''' them as three X/Y pairs must address each name explicitly.
        ''' </summary>
        Dim SoilX1slp As Single
        Dim SoilY1slp As Single
        Dim SoilX2slp As Single
        Dim SoilY2slp As Single
        Dim SoilX3slp As Single
        Dim SoilY3slp As Single
        Dim SoilX1slp_F4 As Single
        Dim SoilY1slp_F4 As Single
        Dim SoilX2slp_F4 As Single
        Dim SoilY2slp_F4 As Single
        Dim SoilX3slp_F4 As Single
        Dim SoilY3slp_F4 As Single
        Dim SoilEqstiff1 As Single
        Dim SoilEqstiff2 As Single
        Dim SoilEqstiff3 As Single
        Dim SoilContact As Integer
        Dim SoilStiffness As Single
        Dim SoilGradient As Single
        ''' <summary>
        ''' Unlike most soil settings this is an array, so it is Nothing until sized, even when the
        ''' scalar soil fields are already set.
        ''' </summary>
        Dim SoilStiffType() As Single


        Dim SoilStiffModelling As Integer
        Dim SoilAutoExcludeTension As Integer
        Dim Dyn2D3D As Integer
        Dim WallStiffnessFactor As Single
        Dim WallPerpendicularStiffness As Single
        Dim ReactionReportSetting_PutCommaAfterNumber As Integer
        Dim ReactionReportSetting_GroupLCLCom As Integer
        Dim DefaultExportToSlabsAreaMethod As Integer
        Dim CompressOnlyWall As Integer
        Dim CompressOnlyCol As Integer
        Dim MODE_SHAPES As Integer
        Dim PERIOD_SHIFT As Single
        Dim BEAM_WEIGHT As Integer
        Dim ShearPinWallExclude As String
        Dim AVL_MEMORY As Integer
        Dim CHECK_OVERLAPED_ELEMENTS As Integer
        Dim isWallFE As Integer
        Dim WallStressSave As Integer
        Dim InPlaneStiffnessFactorx10 As Integer
        Dim InPlaneStress As Integer
        Dim iBeamT As Integer
        Dim iBeamTorsion As Single
        Dim CNT_ADV As Integer
        Dim Dyn3D As Integer
        ''' <summary>
        ''' Switches in this structure mix Boolean and Integer types. A fresh instance reads False
        ''' for this one and 0 for the Integer switches around it.
        ''' </summary>
        Dim FloorCentreAutoUpdate As Boolean
        Dim STRONG_WALLS As Integer
        Dim COLUMNS_STIFF_FACTOR As Integer
        Dim BEAMS_STIFF_FACTOR As Integer
        Dim NODES_SORT As Integer
        Dim INCREASED_AXL_STIFF As Integer
        Dim LC_2nd_ODRED_AXL As Integer
        Dim LAST_ANALYSIS As Integer
        ''' <summary>
        ''' String fields such as this one are Nothing, not empty, on a new instance, so string
        ''' methods called on them before assignment throw a NullReferenceException.
        ''' </summary>
        Dim LAST_ANALYSIS_DATE As String
        Dim PREF_COL_SIZE_FAC As Integer
        Dim INCREASED_AXL_STIFF_100 As Integer

        Dim SHORT_BEAM_J1 As Integer
        Dim SHORT_BEAM_J2 As Integer
        Dim SHORT_BEAM_J3 As Single
        Dim SHORT_BEAM_J4 As Single
        Dim SHORT_BEAM_J5 As Single

        Dim EARTHQ_X As Integer
        Dim EARTHQ_Y As Integer
        Dim EARTHQ_X_Analysis As Integer
        Dim EARTHQ_Y_Analysis As Integer

        Dim SLABS_STIFF_FACTOR As Integer

        Dim AREA_METHOD_ADVANCED As Integer

        Dim WALL_SHEAR_PIN_PIN As Integer
        Dim WALL_SHEAR_DEF As Integer

        Dim REFINED_MESH As String

        Dim InplaneSlabAction_Param1 As Single
        Dim InplaneSlabAction_Param2 As Integer
        Dim InplaneSlabAction_Param3 As Single
        Dim InplaneSlabAction_Param4 As Integer

        ''' <summary>
        ''' The stage labels live in an unsized String array, while StagesColHISTORY is a single
        ''' string. The two are stored independently.
        ''' </summary>
        Dim STAGES() As String
        Dim StagesColHISTORY As String

        Dim aveSlabStrength As Single

        Dim ELEM_LOCATION_CHECK As Integer
        Dim SlabTypeOneWayX As Integer
        Dim SlabTypeOneWayY As Integer
        Dim SlabOneWayFactor As Integer

        Dim INCLUDE_M_SLABS_EXPORT As Integer

        Dim INCLUDE_M_SLABS_EXPORT_DISTRIBUTED As Integer

        Dim SLABS_IMPORT_REPLACE As Integer

        Dim SLABS_EXP_AREA As Integer
        Dim PT3D_EXPORT As Integer
        Dim LAST_SLABS_EXPORT As String
        Dim SLAB4_DIR As String
        Dim SLAB4_FILE_NAME As String

        Dim SLABS_REACT_EXPORT As Integer
        Dim Precise_Mass_Centroid As Boolean
        Dim LoadCaseIndex_UserDefinedMassLocation As Integer

    End Structure

    ''' <summary>
    ''' General earthquake settings: Integer selection indices, Single factors and three unsized
    ''' arrays. Besides the members common to the other earthquake structures, it carries hazard,
    ''' design-life, probability and kt fields.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_Structure

        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim Earthquake_Load_Location As Integer
        Dim ImportanceLevelIndex As Integer
        Dim DesignWorkingLifeIndex As Integer
        Dim AnnualProbabilityOfExceedanceIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim HazardFactor As Single
        Dim DuctilityOverPerformance As Single

        'Parameter for TDY01-2007
        Dim SiteSubSoilClassIndex As Integer
        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        Dim AutoPeriodCheckedStatus As Boolean
        Dim Period1_X As Single
        Dim period1_Y As Single

        Dim AutoktFactorCheckedStatus As Boolean
        Dim ktFactor As Single


        'Parameters for all other codes except BS8118
        Dim DuctilityOverPerformanceLC() As Single
        ''' <summary>
        ''' EQ_OffsetSign and EQ_OffsetRatio are separate arrays read as a pair. Nothing links their
        ''' lengths, so code that ReDims one must ReDim the other to the same bound. The same pair
        ''' appears in several earthquake structures below.
        ''' </summary>
        Dim EQ_OffsetSign() As Integer
        Dim EQ_OffsetRatio() As Single
    End Structure

    ''' <summary>
    ''' Carries only the load location and the offset pair, using the same member names as the
    ''' general earthquake structure, so these three values can be copied across field by field.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_BS_Structure

        Dim Earthquake_Load_Location As Integer
        Dim EQ_OffsetSign() As Integer
        Dim EQ_OffsetRatio() As Single

    End Structure


    ''' <summary>
    ''' Compared with the general earthquake settings, it holds PositionActingOnFloorIndex instead
    ''' of Earthquake_Load_Location. It adds the two SpectralAnalysis_ApplyInBasicLoadCaseIndex
    ''' fields and has no period, kt or offset members.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_3DSpectral_Structure
        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim PositionActingOnFloorIndex As Integer
        Dim ImportanceLevelIndex As Integer
        Dim DesignWorkingLifeIndex As Integer
        Dim AnnualProbabilityOfExceedanceIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim HazardFactor As Single
        Dim DuctilityOverPerformance As Single

        'Parameter for TDY01-2007
        Dim SiteSubSoilClassIndex As Integer
        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_X As Integer
        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y As Integer
    End Structure


    ''' <summary>
    ''' Shares the common spectral block with the 3D spectral settings. It drops the design-life,
    ''' probability, hazard and ductility fields and uses SeismicZoneIndex and
    ''' StructuralBehaviorFactor instead.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_TDY_3DSpectral_Structure
        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim PositionActingOnFloorIndex As Integer
        Dim ImportanceLevelIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_X As Integer
        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y As Integer

        'Parameter for TDY
        Dim SeismicZoneIndex As Integer
        Dim StructuralBehaviorFactor As Single
        Dim SiteSubSoilClassIndex As Integer
    End Structure

    ''' <summary>
    ''' Non-spectral counterpart of the TDY spectral settings. It keeps Earthquake_Load_Location and
    ''' adds the period fields, AutoPeriodIndex, a per-entry StructuralBehaviorFactorLC array and
    ''' the offset pair.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_TDY_Structure

        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim Earthquake_Load_Location As Integer
        Dim ImportanceLevelIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        Dim AutoPeriodCheckedStatus As Boolean
        Dim Period1_X As Single
        Dim period1_Y As Single

        Dim SeismicZoneIndex As Integer
        Dim StructuralBehaviorFactor As Single
        Dim SiteSubSoilClassIndex As Integer

        Dim AutoPeriodIndex As Integer
        ''' <summary>
        ''' An unsized array that sits beside the scalar StructuralBehaviorFactor. The two are
        ''' stored separately, so setting the scalar leaves the array unchanged.
        ''' </summary>
        Dim StructuralBehaviorFactorLC() As Single

        Dim EQ_OffsetSign() As Integer
        Dim EQ_OffsetRatio() As Single
    End Structure

    ''' <summary>
    ''' Extends the common spectral block with ground type, ductility class, PGA and four type
    ''' indices, plus displacement and drift factors. PGA is a Double in both EC8 structures, while
    ''' the other factors are Singles.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_EC8_3DSpectral_Structure
        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim PositionActingOnFloorIndex As Integer
        Dim ImportanceLevelIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_X As Integer
        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y As Integer

        Dim GroundTypeIndex As Integer
        Dim DuctilityClassIndex_EQ As Integer

        Dim PGA As Double
        Dim MagnitudeIndex As Integer
        Dim StructuralTypeIndex As Integer
        Dim SystemTypeIndex As Integer
        Dim DriftBuildingTypeIndex As Integer

        Dim DisplacementBehaviorFactor As Single
        Dim DriftFactor As Single
    End Structure

    ''' <summary>
    ''' Non-spectral EC8 settings. It carries the same ground, ductility, PGA and type-index group
    ''' as the spectral variant, plus AutoPeriodIndex, the DriftFactorLC array, qo, Tc and the
    ''' offset pair.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_EC8_Structure

        'Parameters common to all earthquale codes with 3Dspectral method

        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim Earthquake_Load_Location As Integer
        Dim ImportanceLevelIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        'Parameters common to static equivalent and dynamic
        Dim AutoPeriodCheckedStatus As Boolean
        Dim Period1_X As Single
        Dim period1_Y As Single
        Dim DisplacementBehaviorFactor As Single

        Dim GroundTypeIndex As Integer
        Dim DuctilityClassIndex_EQ As Integer
        Dim DriftFactor As Integer

        'Parameters for EN1998-1:2004  only 
        Dim PGA As Double
        Dim MagnitudeIndex As Integer
        Dim StructuralTypeIndex As Integer
        Dim SystemTypeIndex As Integer
        Dim DriftBuildingTypeIndex As Integer

        'Parameters for static equivalent analysis only
        Dim AutoPeriodIndex As Integer
        Dim DriftFactorLC() As Single

        Dim qo As Single
        Dim Tc As Single

        'Parameters for all other codes except BS8118
        Dim EQ_OffsetSign() As Integer
        Dim EQ_OffsetRatio() As Single

    End Structure
    ''' <summary>
    ''' Same common spectral block as the TDY spectral settings, with StructuralTypeFactor where
    ''' that structure has StructuralBehaviorFactor.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_PNGS_3DSpectral_Structure
        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim PositionActingOnFloorIndex As Integer
        Dim ImportanceLevelIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_X As Integer
        Dim SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y As Integer

        'Parameter for PNGS
        Dim SeismicZoneIndex As Integer
        Dim StructuralTypeFactor As Single
        Dim SiteSubSoilClassIndex As Integer

    End Structure

    ''' <summary>
    ''' Follows the non-spectral TDY layout member for member. It uses StructuralTypeFactor and
    ''' StructuralTypeFactorLC where the TDY settings use the behaviour factor names.
    ''' </summary>
    Friend Structure EarthquakeloadSetting_PNGS_Structure

        Dim CodeClauseName As String
        Dim designMethodIndex As Integer
        Dim ApplyDirectionGlobalIndex As Integer
        Dim Earthquake_Load_Location As Integer
        Dim ImportanceLevelIndex As Integer
        Dim LoadCombinationForGravityLoadIndex As Integer

        'Parameter for all 3D spectral earthquake codes
        Dim DefinedBaseShearPercentageCheckedStatus As Boolean
        Dim DefinedBaseShearPercentage As Single

        Dim DynamicAnalysis_SpectralCurveIndex As Integer
        Dim DynamicAnalysis_SpectralCurveFactor As Single
        Dim DynamicAnalysis_AutoFactorCheckedStatus As Boolean
        Dim DynamicAnalysis_ModeShapeCombinationIndex As Integer
        Dim DynamicAnalysis_DampingPercentage As Single

        'Parameters common to static equivelent and dynamic
        Dim AutoPeriodCheckedStatus As Boolean
        Dim Period1_X As Single
        Dim period1_Y As Single

        ' Parameter for PNGS
        Dim SeismicZoneIndex As Integer
        Dim StructuralTypeFactor As Single
        Dim SiteSubSoilClassIndex As Integer

        'Parameters for static equivalent analysis only
        Dim AutoPeriodIndex As Integer
        Dim StructuralTypeFactorLC() As Single

        'Parameters for all other codes except BS8118
        Dim EQ_OffsetSign() As Integer
        Dim EQ_OffsetRatio() As Single
    End Structure

    ''' <summary>
    ''' Like the other structures ending in _Last, it starts with an isAvailable flag, which is
    ''' False on a fresh instance until a value is stored.
    ''' </summary>
    Friend Structure BeamStrip_Structure_Last

        Dim isAvailable As Boolean
        Dim width As Single
        Dim nDivision As Integer
        Dim DefineMethod As WideBeamDefinedMethod

    End Structure

    ''' <summary>
    ''' ncorner is a Short, so the corner count it records cannot exceed 32767.
    ''' </summary>
    Friend Structure Ast_Zone_Structure_Last
        Dim isAvailable As Boolean
        Dim ncorner As Short
        Dim location As Ast_Location
    End Structure

    ''' <summary>
    ''' Values run 0 to 3 by implicit increment, with Top before Bottom within each axis pair. Value
    ''' Mod 2 is 0 for Top and 1 for Bottom, and value \ 2 picks the pair: YY_Bottom is 3, giving 1
    ''' and 1.
    ''' </summary>
    Friend Enum Ast_Location As Short
        XX_Top = 0
        XX_Bottom
        YY_Top
        YY_Bottom
    End Enum
    ''' <summary>
    ''' Copying this structure copies only the grid reference, so every copy points to the same
    ''' DataGridView and only blockprinted is held per copy.
    ''' </summary>
    Friend Structure DataGridViewforPrint_Structure
        Dim datagridview As DataGridView
        Dim blockprinted As Boolean
    End Structure

    Friend Structure GeometryLineGroup_Structure_Last

        Dim isAvailable As Boolean
        Dim colorScheme As Integer

    End Structure

    ''' <summary>
    ''' x() and y() are parallel coordinate arrays with ncorner as their count. Nothing ties the
    ''' array bounds to ncorner, so the arrays must be sized at least to ncorner before the points
    ''' are read.
    ''' </summary>
    Friend Structure GeometryLineGroupCurrent_Structure

        Dim Hwd As Integer ' handle to the current line segment
        Dim ncorner As Short
        Dim x() As Single
        Dim y() As Single
        Dim closed_line_groupNo As Integer
        Dim LevelINDEX As Integer

    End Structure

    Friend Structure GeometryLineGroupMaterialType_Structure
        Dim MaterialTypeNo As Integer
        Dim TypeNo As Integer
        Dim MeshSize As Single
    End Structure

    ''' <summary>
    ''' The handle is stored as a plain Integer beside the four Single coordinates. The structure
    ''' holds no object reference, so copies carry the same number and do not manage the bitmap's
    ''' lifetime.
    ''' </summary>
    Friend Structure Bitmap_Structure
        Dim handle As Integer ' handle of the bitmap stored somewhere in the memory
        Dim xLeft As Single ' left end
        Dim yLeft As Single ' left end
        Dim xTop As Single ' right end
        Dim yTop As Single ' right end
    End Structure


    Friend Structure IntergerPair
        Dim integer1 As Integer
        Dim integer2 As Integer
        Dim integer3 As Integer
        Dim iflag1 As Integer
    End Structure

    ''' <summary>
    ''' Values are explicit from 0 to 8, with None last, so a zero-initialized field or array
    ''' element of this type reads Dead, not None.
    ''' </summary>
    Friend Enum LoadNature As Short
        Dead = 0 ' G dead load
        Live = 1 ' Q live load
        Wind = 2 ' W wind load
        Seismic = 3 ' E seismic load
        Snow = 4 ' snow load
        RoofLive = 5 ' winter live load
        Accidental = 6 ' A: accidental combination of actions
        Temperature = 7 'T: temperature
        None = 8
    End Enum

    ''' <summary>
    ''' Shape, EndFixity and BelowAbove are enum-typed, so a fresh instance reads their 0 members.
    ''' EndFixity defaults to FixTop_FixBottom and BelowAbove to Below, while PartialFixity is
    ''' Nothing.
    ''' </summary>
    Friend Structure Cols_Structure_Last
        Dim isAvailable As Boolean ' not deleted
        Dim Shape As Shape 'rectangle =0, ellipse = 1    , trapezoidal =2,                                     circle = 3  , Composite = 4
        Dim A As Single 'SHAPE =0 --> length A SHAPE=1 --> major axis length,                                   SHAPE =2 --> size A, SHAPE=3 --> radius,  SHAPE =4 -> Ac%
        Dim B As Single 'Shape = 0 --> length B SHAPE = 1 --> minor axis length       ,                         Shape = 2 --> size B, SHAPE = 3, --> radius, SHAPE =4 -> Sidx
        Dim Angle As Single ' angle in degrees SHAPE = 0 -> angle between rectangle and horizontal
        Dim EndFixity As EndFixity
        Dim type As Integer
        Dim Height As Single
        Dim BelowAbove As Location
        Dim PartialFixity As String
        Dim VerticalSupport As Integer
    End Structure

    ''' <summary>
    ''' Nelement is kept apart from ElementList, and the structure does not link the two. Code that
    ''' resizes ElementList must update Nelement to match. fromFloor and toFloor are independent
    ''' Integers that start at 0.
    ''' </summary>
    Friend Structure ColumnWallGroup_Structure
        Dim Type As Integer
        Dim ElementList() As Integer
        Dim Nelement As Integer
        Dim Name As String
        Dim Parameters() As String
        Dim fromFloor As Integer
        Dim toFloor As Integer
    End Structure

    ''' <summary>
    ''' Above gets 1 by implicit increment, so Below is what a zero-initialized field of this type
    ''' reads.
    ''' </summary>
    Friend Enum Location As Short
        Below = 0
        Above
    End Enum

    'corresponds to 'end restraint'
    Friend Enum EndFixity As Short
        FixTop_FixBottom = 0
        FixTop_PinBottom
        PinTop_FixBottom
        PinTop_PinBottom
    End Enum

    ''' <summary>
    ''' EndFixity here uses BeamEndFixity, not the column EndFixity enum, so a fresh instance reads
    ''' Fix_Fix.
    ''' </summary>
    Friend Structure Beams_Structure_Last
        Dim isAvailable As Boolean
        Dim width As Single
        Dim depth As Single
        Dim EndFixity As BeamEndFixity
        Dim type As Integer
        Dim offset As Single
    End Structure


    ''' <summary>
    ''' Follows the same pattern as the column fixity: the first end pinned adds 2 and the second
    ''' adds 1, so Pin_Fix is 2.
    ''' </summary>
    Friend Enum BeamEndFixity As Short
        Fix_Fix = 0
        Fix_Pin
        Pin_Fix
        Pin_Pin
    End Enum

    ''' <summary>
    ''' Numbering here differs from ElementType: LineLoad is 4 in this enum but 8 in ElementType.
    ''' Values cannot be cast from one enum to the other and must be mapped by name.
    ''' </summary>
    Friend Enum LoadingType As Short
        AllLoads = 0
        PressureLoad
        MomentLoad
        PointLoad
        LineLoad
        HorizontalLineLoad
        PressureLoad_Meshgroup
        AreaLoad
        Pointload_tagged
        Lineload_tagged
        Momentload_tagged
        Allloads_tagged
    End Enum

    ''' <summary>
    ''' None is 0 and LC1 to LC20 follow by implicit increment, so the Short value of LCn is n. A
    ''' zero-initialized loadcase reads None, and 20 is the highest case this enum can name.
    ''' </summary>
    Friend Enum Basic_Load_Cases As Short
        None = 0
        LC1
        LC2
        LC3
        LC4
        LC5
        LC6
        LC7
        LC8
        LC9
        LC10
        LC11
        LC12
        LC13
        LC14
        LC15
        LC16
        LC17
        LC18
        LC19
        LC20
    End Enum


    ''' <summary>
    ''' loadcase is a Basic_Load_Cases value and direction and type are plain Integers. A fresh
    ''' instance therefore has no load case (None) and 0 for the rest.
    ''' </summary>
    Friend Structure HLoad_Structure
        Dim x As Single
        Dim y As Single
        Dim z As Single
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases
        Dim LevelINDEX As Integer
        Dim type As Integer
        Dim direction As Integer
    End Structure


    Friend Structure LineLoad_Structure_Last
        Dim isAvailable As Boolean
        Dim magnitude As Single
        Dim loadcase As Basic_Load_Cases
    End Structure

    ''' <summary>
    ''' Most entries are single Short layer numbers. The LayerProperties_structure entries pair a
    ''' label with the number, and layer_ElementGroup and layer_ReferenceLine are arrays that stay
    ''' Nothing until sized. On a new instance every Short reads 0, so all layers coincide until
    ''' each is assigned.
    ''' </summary>
    Friend Structure Layer_Structure

        Dim Layer_SLABS_A As Short
        Dim Layer_SLABS_T As Short
        Dim Layer_BEAMS_A As Short
        Dim Layer_BEAMS_T As Short
        Dim Layer_WALLS_A As Short
        Dim Layer_COLUMNS_A As Short
        Dim Layer_WALLS_T As Short
        Dim Layer_COLUMNS_T As Short
        Dim Layer_COLUMNS_INC_A As Short
        Dim Layer_COLUMNS_INC_T As Short
        Dim layer_COLUMNS_INC_LINE_A As Short
        Dim layer_COLUMNS_INC_LINE_T As Short
        Dim layer_BRACINGS_A As Short
        Dim layer_BRACINGS_T As Short
        Dim Layer_BMP As Short
        Dim Layer_Ast As Short
        Dim Layer_LINELOAD As Short
        Dim Layer_HOR_LINELOAD As Short
        Dim Layer_POINTLOAD As Short
        Dim Layer_MOMENTLOAD As Short
        Dim layer_PRESSURELOAD As Short
        Dim layer_NODE_NO As Short
        Dim layer_MESH As Short
        Dim layer_CONTOUR As Short
        Dim layer_TEXT_RESULTS As Short
        Dim layer_DISTANCE As Short
        Dim layer_SPECIAL As Short
        Dim layer_AXIS As Short
        Dim layer_Beam_Strip As Short

        Dim layer_Integrate As Short
        Dim layer_TMP As Short
        Dim layer_Step_Top As Short
        Dim layer_Step_Bottom As Short
        Dim layer_SLAB_Oneway_Indicator As Short
        Dim layer_AnalyticalModel As Short
        Dim layer_SlabFrame As Short
        Dim layer_DXFExportInfo As Short
        Dim layer_MajorGrid As Short
        Dim layer_SlabGeometryLine As Short
        Dim layer_ElementGroup() As LayerProperties_structure
        Dim layer_SlabEdge As Short
        Dim layer_AreaLoad As Short
        Dim layer_CrossHair As Short
        Dim layer_GeometryLineGroup As Short
        Dim layer_ReferenceLine() As LayerProperties_structure
        Dim layer_Footing As LayerProperties_structure
        Dim layer_Footing_Inc As LayerProperties_structure
        Dim layer_ElementGroup_select As Short
        Dim layer_AllLoads As Short
        Dim Layer_TemporaryGeometrylinegroup As LayerProperties_structure
        Dim Layer_RedCircleforGeometryLineCorner As LayerProperties_structure
        Dim layer_SlabZoneBoundary As LayerProperties_structure
        Dim layer_Pile As Short
    End Structure

    ''' <summary>
    ''' label is Nothing until assigned, separately from layerNumber, which starts at 0.
    ''' </summary>
    Friend Structure LayerProperties_structure

        Dim label As String
        Dim layerNumber As Short

    End Structure

    ''' <summary>
    ''' Two endpoints stored as six Singles, in x, y, z order for each end.
    ''' </summary>
    Friend Structure Line_Structure3D
        Dim x1 As Single
        Dim y1 As Single
        Dim z1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim z2 As Single
    End Structure

    'CL13.2.1

    Friend Structure ColumnDesign_Structure

        'CL9 General principle
        Dim Performed As Boolean

        'CL9 General principle
        Dim Pass As Boolean

        'CL10.1.2
        Dim A As Single ' the column dimensions
        Dim B As Single ' the column dimensions
        ''' <summary>
        ''' The bar counts nA and nB are Integers, while the dimensions A and B above are Singles.
        ''' </summary>
        Dim nA As Integer ' the column dimensions
        Dim nB As Integer ' the column dimensions
        Dim spcA As Integer ' the column dimensions
        Dim spcB As Integer ' the column dimensions

        Dim bars As Single ' bar diameter
        Dim Strength As Single 'concrete compressive strength
        Dim ReinfRatio As Single 'reinforcement ratio
        Dim cover As Single 'concrete cover to main (longitudinal) reinforcement
        Dim MomentCapacityPercentage As Single
        Dim AxialCapacityPercentage As Single

        Dim nLegA As Integer
        Dim nLegB As Integer

        Dim LegSpcA As Integer
        Dim LegSpcB As Integer
        Dim bars_shear As Integer

    End Structure


    ''' <summary>
    ''' Extends the column design record with ductility and short-column flags, capacity moments,
    ''' strong-column values and a separate shear section whose leg spacings come in r1 and r2 pairs
    ''' for each direction.
    ''' </summary>
    Friend Structure ColumnDesignStructure_TDY
        'CL9 General principle     

        Dim Performed As Boolean
        Dim Pass As Boolean
        Dim HighDuctile As Boolean
        Dim ShortColumn As Boolean

        'CL10.1.2
        Dim A As Single ' the column dimensions
        Dim B As Single ' the column dimensions
        Dim nA As Integer ' the column dimensions
        Dim nB As Integer ' the column dimensions

        Dim bars As Single ' bar diameter
        Dim Strength As Single 'concrete compressive strength
        Dim ReinfRatio As Single 'reinforcement ratio
        Dim cover As Single 'concrete cover to main (longitudinal) reinforcement
        Dim MomentCapacityPercentage As Single
        Dim AxialCapacityPercentage As Single

        Dim Mux As Single
        Dim Muy As Single
        Dim fyk As Single
        Dim col_h As Single
        Dim spcA As Single
        Dim spcB As Single
        Dim StrongColumn_X As Single
        Dim StrongColumn_Y As Single

        Dim ShearPerformed As Boolean
        Dim ShearPass As Boolean
        Dim bars_shear As Single ' bar diameter
        Dim nLegA As Integer
        Dim nLegB As Integer
        Dim r_length As Single 'length of r
        Dim LegSpcA_r1 As Single 'length between tie legs
        Dim LegSpcB_r1 As Single 'length between tie legs
        Dim LegSpcA_r2 As Single 'length between tie legs
        Dim LegSpcB_r2 As Single 'length between tie legs
        Dim tie_fyk As Single
    End Structure
    'Structure for Top and Bottom Item of a Column
    Friend Structure ColumnDesignStructure_Eurocode
        ''' <summary>
        ''' Top and bottom each get a reinforcement value, a total shear and a lamda value, stored
        ''' as separate Single fields and not as arrays.
        ''' </summary>
        Dim ReoTop As Single
        Dim ReoBtm As Single


        Dim TotShearTop As Single
        Dim LamdaTop As Single

        Dim TotShearBtm As Single
        Dim LamdaBtm As Single

    End Structure

    ''' <summary>
    ''' NSection is kept apart from the per-section arrays (nbar, Mup, Mun, Ln, nLeg and others).
    ''' Nothing in the structure ties their bounds to it, so each array must be sized to match
    ''' before it is indexed. bn and by are two-dimensional.
    ''' </summary>
    Friend Structure BeamDesign_Structure_TDY
        'CL9 General principle
        Dim Performed As Boolean

        'CL9 General principle
        Dim Pass As Boolean

        'CL9 General principle
        Dim HighDuctile As Boolean

        'CL9 General principle
        Dim NSection As Integer

        'CL10.1.2
        Dim nbar() As Integer
        Dim nbarC() As Integer
        Dim nbarW() As Integer

        Dim lines() As Integer

        Dim ReinfRatioTension() As Single


        'CL10.1.2
        Dim bn(,) As Integer
        ''' <summary>
        ''' by is Single while bn beside it is Integer, so the two tables cannot share element
        ''' values without conversion.
        ''' </summary>
        Dim by(,) As Single ' should define here to avoid many comparing

        'CL10.1.2
        Dim Mup() As Single
        Dim Mun() As Single

        'CL11.1.3
        ' Width of column and wall longer than 1/4rectanglar side are treated as support
        Dim isColumnBtm() As Integer
        Dim isColumnTop() As Integer

        ''' <summary>
        ''' These per-section flags are Booleans, while isColumnBtm and isColumnTop above are
        ''' Integers, so each pair has to be read with its own type.
        ''' </summary>
        Dim isColumnBtm_A_parallel() As Boolean ' as assembly of beams and columns are checked
        Dim isColumnTop_A_parallel() As Boolean ' as assembly of beams and columns are checked

        Dim isWallBtm() As Integer
        Dim Ln() As Single
        Dim xx() As Single

        Dim bars As Single ' bar diameter
        Dim Strength As Single 'concrete compressive strength
        Dim cover As Single 'concrete cover to main (longitudinal) reinforcement

        Dim fyk As Single
        Dim t_min_slab As Single

        Dim ShearPerformed As Boolean
        Dim ShearPass As Boolean

        Dim bars_shear As Single ' bar diameter
        Dim nLeg() As Integer
        Dim r_length() As Single 'length of r
        Dim LegSpc() As Single 'length between tie legs
        Dim tie_fyk As Single

        Dim nbarT() As Single
    End Structure


    ''' <summary>
    ''' The same layout of a segment from x1,y1 to x2,y2 plus LevelINDEX is used by the strip and
    ''' bracing structures below. Only the name of the final number field differs.
    ''' </summary>
    Friend Structure BeamsCurrent_Structure

        Dim Hwd As Integer ' handle to the current line segment
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim LevelINDEX As Integer
        Dim BeamNo As Integer

    End Structure

    Friend Structure BeamsStripCurrent_Structure

        Dim Hwd As Integer ' handle to the current line segment
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim LevelINDEX As Integer
        Dim BeamStripNo As Integer

    End Structure

    Friend Structure BracingsCurrent_Structure

        Dim Hwd As Integer ' handle to the current line segment
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim LevelINDEX As Integer
        Dim BracingNo As Integer

    End Structure

    ''' <summary>
    ''' Holds a single point with no second endpoint, unlike the inclined-column record below, which
    ''' stores both ends.
    ''' </summary>
    Friend Structure ColsCurrent_Structure

        Dim Hwd As Integer ' handle to the current line segment
        Dim x As Single
        Dim y As Single
        Dim LevelINDEX As Integer
        Dim ColNo As Integer

    End Structure

    Friend Structure ColsIncCurrent_Structure

        Dim Hwd As Integer ' handle to the current line segment

        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim LevelINDEX As Integer
        Dim ColNo As Integer

    End Structure
    ''' <summary>
    ''' Keeps two counted lists: nColumn with ColumnNo and ColumnTopBtm, and nBeam with BeamNo and
    ''' BeamSec. The counts are separate from the arrays, so code that grows a list must update its
    ''' count and keep its paired arrays the same length.
    ''' </summary>
    Friend Structure Joint_Structure
        Dim x As Single
        Dim y As Single
        Dim LevelINDEX As Integer
        Dim nColumn As Integer
        Dim ColumnNo() As Integer
        Dim ColumnTopBtm() As Integer
        Dim nBeam As Integer
        Dim BeamNo() As Integer
        Dim BeamSec() As Integer


        Dim beamX() As Integer
        Dim beamY() As Integer

        Dim StrongColumn_Pass_X As Boolean
        Dim StrongColumn_Pass_Y As Boolean
        Dim Confined As Boolean

        ''' <summary>
        ''' The shear-safety results are Integers, while the strong-column results above are
        ''' Booleans, so the two kinds of check are stored with different types.
        ''' </summary>
        Dim ShearSafety_Pass_X As Integer
        Dim ShearSafety_Pass_Y As Integer
    End Structure

    ''' <summary>
    ''' Each force or moment has a top and a bottom value, except Vx_global and Vy_global, which
    ''' hold one value each.
    ''' </summary>
    Friend Structure InternalForce_structure
        Dim N_top As Single
        Dim N_btm As Single
        Dim Mx_top As Single
        Dim Mx_btm As Single
        Dim My_top As Single
        Dim My_btm As Single
        Dim Vx_top As Single
        Dim Vx_btm As Single
        Dim Vy_top As Single
        Dim Vy_btm As Single
        Dim Mzz_btm As Single
        Dim Mzz_top As Single
        Dim Vx_global As Single
        Dim Vy_global As Single

    End Structure

    ''' <summary>
    ''' Combines a nested column record with two endpoints, Eyeshot Point3D profile arrays, and
    ''' force and reaction arrays per load case and per combination. All the arrays are Nothing
    ''' until sized. Copying the structure copies GeneralProperty's fields but shares every array.
    ''' </summary>
    Friend Structure InclinedColumn_Structure
        Dim GeneralProperty As Cols_Structure
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim mark As Integer

        Dim tm1 As Integer 'Current column at top
        Dim tm2 As Integer 'Current column at bottom
        Dim tm3 As Integer 'Only for beam profile creation & modification

        Dim EyeShotProfilebottom() As Point3D
        Dim EyeShotProfiletop() As Point3D
        Dim InternalForce_lcase() As InternalForce_structure
        Dim InternalForce_lcomb() As InternalForce_structure

        Dim R_lcase() As ReactionbyType_structure
        Dim R_lcomb() As ReactionbyType_structure

        Dim R_lcase_vertical() As ReactionbyType_structure
        Dim R_lcomb_vertical() As ReactionbyType_structure


    End Structure

    ''' <summary>
    ''' Values are explicit from 0 to 24. Each tagged load kind is one more than its untagged kind:
    ''' LineLoad is 8 and LineLoad_tagged is 9, and the same holds for the horizontal, moment and
    ''' point loads.
    ''' </summary>
    Friend Enum ElementType As Short
        Slab = 0
        Column = 1
        Wall = 2
        Beam = 3
        ColumnAbove = 4
        ColumnBelow = 5
        WallAbove = 6
        WallBelow = 7
        LineLoad = 8
        LineLoad_tagged = 9
        Hor_LineLoad = 10
        Hor_LineLoad_tagged = 11
        MomentLoad = 12
        MomentLoad_tagged = 13
        PointLoad = 14
        PointLoad_tagged = 15
        BeamStrip = 16       ' doesn't need to be edited
        AstZone = 17
        SlabGeometryLine = 18
        AreaLoad = 19
        MeshGroup = 20
        GeometryLineGroup = 21
        InclinedColumn = 22
        Pile = 23
        Bracing = 24

    End Enum


    ''' <summary>
    ''' Implicit values run 0 to 5, so AS3600 is what a zero-initialized field of this type reads.
    ''' </summary>
    Friend Enum DesignCode As Short
        AS3600
        ACI318
        CSA_A23_3
        BS8110
        EC2_EC8
        TS_TDY
    End Enum

    ''' <summary>
    ''' A separate enum from DesignCode, although both have an AS3600 member worth 0. PNGS1001 is 1
    ''' here, while 1 in DesignCode is ACI318.
    ''' </summary>
    Friend Enum EarthquakeCode As Short
        AS3600
        PNGS1001
    End Enum

    ''' <summary>
    ''' Implicit values run 0 to 5, with Shear last at 5.
    ''' </summary>
    Friend Enum ActionType As Short
        Tension_ZeroM
        Compression_ZeroM
        Bending_Tension
        Bending_Compression_Brittle
        Bending_Compression_Ductile

        Shear

    End Enum


    Friend Enum ConcreteExposureType As Short
        Arid
        Interior
        TemporateInland
        Tropical_NearCoastal
    End Enum

    Friend Enum LineLoadType As Short
        Uniform
        Traperzoidal
    End Enum

    Friend Enum AreaMethod As Short
        Basic
        Advanced
    End Enum

    ''' <summary>
    ''' Values step by one while the percentages in the names step down by five, so percentage_75 is
    ''' 2.
    ''' </summary>
    Friend Enum JackingForcePercentage As Short
        percentage_85 = 0
        percentage_80
        percentage_75
        percentage_70
    End Enum


    ''' <summary>
    ''' ROTATION_INFO is an ArrayList reference that is Nothing until created and is shared by every
    ''' copy of the structure. CAD_type and CADType are two distinct fields, so setting one leaves
    ''' the other unchanged.
    ''' </summary>
    Friend Structure CADDrawing_Structure
        Dim HasCADBackGround As Integer
        Dim CAD_OffsetX As Single
        Dim CAD_OffsetY As Single
        Dim preCADx As Single
        Dim preCADy As Single
        Dim ROTATION_INFO As ArrayList
        Dim CAD_type As Integer
        Dim FileName As String
        Dim CADType As Integer
        Dim NCadLayer As Integer
        Dim CADScaleFactor As Single
    End Structure

    ''' <summary>
    ''' Pairs a local-axis value with its global-axis value as two independent Singles. Nothing in
    ''' the structure converts between them.
    ''' </summary>
    Friend Structure LocalGlobal_Structure
        Dim localAxisValue As Single
        Dim globalAxisValue As Single
    End Structure


#End Region
   
End Module
