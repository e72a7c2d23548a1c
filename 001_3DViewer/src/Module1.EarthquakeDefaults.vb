' Fills the module's earthquake-load settings variables with their starting values, one block per
' design code and, for most codes, a second block for that code's 3D spectral variant. A single
' routine does all the work by direct assignment. Apart from the LCASE_MAX bound that sizes the
' per-load-case arrays, it reads no input and no earlier state. Each call allocates fresh per-case
' arrays, which replaces any per-case values stored before the call. Code that indexes those
' arrays needs them to exist first, and the shown code creates them only here.
Imports devDept
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports devDept.Geometry

Imports C1.Win.C1SplitContainer
Imports C1.Win.C1InputPanel

''' <summary>
''' Module for input data class variables and functions definition
''' </summary>
''' <remarks></remarks>
Module Module1

#Region "- Functions"

    ''' <summary>
    ''' Takes no arguments and returns nothing; it writes nine settings variables in a fixed order:
    ''' AS1170 static, its 3D spectral variant, EC8, EC8 3D, TDY, TDY 3D, PNGS, PNGS 3D, and finally
    ''' BS. The values are plain literals, so calling it again resets every member it touches.
    ''' Members that a block does not assign keep whatever they held before.
    ''' </summary>
    Sub set_BuildingEarthquakeloadSettings_Properties()

        ' One Try covers every block. An exception on any assignment skips all later assignments,
        ' while the values already written stay in place, so a failure leaves the variables partly
        ' reset.
        Try

            ' One counter serves every For loop below; each loop restarts it at 0, so no loop
            ' depends on the value left by the previous one.
            Dim i As Integer
            '==================================================================
            '          Static Building EarhtQuake Load Settings
            '==================================================================

            BuildingEarthquakeloadSettings.CodeClauseName = "AS1170.4-2007"
            ' Method and direction indices start at 0. The same 0 is used for the EC8, TDY and
            ' PNGS static blocks, so switching code does not change the starting method.
            BuildingEarthquakeloadSettings.designMethodIndex = 0
            BuildingEarthquakeloadSettings.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings.Earthquake_Load_Location = 1 'Earthquake_Load_Location_Aust 
            BuildingEarthquakeloadSettings.ImportanceLevelIndex = 2 'Importance level 2
            BuildingEarthquakeloadSettings.DesignWorkingLifeIndex = 4 '50 Years Design Working life
            BuildingEarthquakeloadSettings.AnnualProbabilityOfExceedanceIndex = 9 '1/500
            BuildingEarthquakeloadSettings.LoadCombinationForGravityLoadIndex = 0
            ' Hazard factor 0.08 and ductility value 4.5 are repeated in the AS 3D spectral block,
            ' so the static and 3D variants start from identical seismic inputs.
            BuildingEarthquakeloadSettings.HazardFactor = 0.08
            BuildingEarthquakeloadSettings.DuctilityOverPerformance = 4.5
            BuildingEarthquakeloadSettings.SiteSubSoilClassIndex = 2 'SubSoilClass B
            ' The base shear flag starts False and its percentage starts at 0. Every block except
            ' BS starts with this same pair.
            BuildingEarthquakeloadSettings.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings.DefinedBaseShearPercentage = 0

            'Dynamic Analysis Spectral Curve Related 
            BuildingEarthquakeloadSettings.DynamicAnalysis_SpectralCurveIndex = 1 ' 1: As1170.4
            ' Curve factor 1.0, auto factor True, mode combination index 0 and 5 percent damping
            ' are given identically to all eight non-BS blocks. Only the curve index differs
            ' between codes (1 here, 14 for both PNGS blocks).
            BuildingEarthquakeloadSettings.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings.DynamicAnalysis_ModeShapeCombinationIndex = 0
            BuildingEarthquakeloadSettings.DynamicAnalysis_DampingPercentage = 5

            'Dynamic Analysis Fundamenta Period Related 
            BuildingEarthquakeloadSettings.AutoPeriodCheckedStatus = True
            ' Period1_X and period1_Y differ only in letter case. Visual Basic names are
            ' case-insensitive, so both refer to members exactly as written in the settings type.
            ' The periods start at 0.0 with automatic period on.
            BuildingEarthquakeloadSettings.Period1_X = 0.0
            BuildingEarthquakeloadSettings.period1_Y = 0.0

            'Dynamic Analysis Spectral Curve Factor kt- T_posCheckedStatus
            BuildingEarthquakeloadSettings.AutoktFactorCheckedStatus = True
            ' The kt factor and its auto flag are set only in this AS static block. No other block
            ' in this routine assigns them.
            BuildingEarthquakeloadSettings.ktFactor = 0.0

            ' Visual Basic array bounds are inclusive, so this allocates LCASE_MAX + 1 slots,
            ' indices 0 to LCASE_MAX. For example, a bound of 10 gives 11 slots, and the loop
            ' writes 999 into each one.
            BuildingEarthquakeloadSettings.DuctilityOverPerformanceLC = New Single(LCASE_MAX) {}
            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings.DuctilityOverPerformanceLC(i) = 999
            Next

            ' Sign and ratio arrays are allocated with the same bound and filled in one loop, so
            ' an index valid for one is valid for the other. Every sign starts at 0, and every
            ' ratio starts at 0.1 for AS and BS, 0.05 for EC8 and TDY, and 0.07 for PNGS.
            BuildingEarthquakeloadSettings.EQ_OffsetSign = New Integer(LCASE_MAX) {}
            BuildingEarthquakeloadSettings.EQ_OffsetRatio = New Single(LCASE_MAX) {}

            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings.EQ_OffsetSign(i) = 0
                BuildingEarthquakeloadSettings.EQ_OffsetRatio(i) = 0.1
            Next

            '==================================================================
            '          Dynamnic 3D Spectral Building EarhtQuake Load 
            '==================================================================

            BuildingEarthquakeloadSettings_3DSpectral.CodeClauseName = "Spectral3D"
            ' The 3D spectral blocks set no design method, load location, period or per-case
            ' arrays, so those members keep their earlier values. Code reading them from a 3D
            ' settings variable cannot rely on this routine to initialise them.
            BuildingEarthquakeloadSettings_3DSpectral.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral.ImportanceLevelIndex = 2 'Importance level 2
            BuildingEarthquakeloadSettings_3DSpectral.DesignWorkingLifeIndex = 4 '50 Years Design Working life
            BuildingEarthquakeloadSettings_3DSpectral.AnnualProbabilityOfExceedanceIndex = 9 '1/500
            BuildingEarthquakeloadSettings_3DSpectral.LoadCombinationForGravityLoadIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral.HazardFactor = 0.08
            BuildingEarthquakeloadSettings_3DSpectral.DuctilityOverPerformance = 4.5
            BuildingEarthquakeloadSettings_3DSpectral.SiteSubSoilClassIndex = 2 'SubSoilClass B
            BuildingEarthquakeloadSettings_3DSpectral.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_3DSpectral.DefinedBaseShearPercentage = 0

            'Dynamic Analysis Spectral Curve Related 
            BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_SpectralCurveIndex = 1 'As1170.4 curve
            BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Damping percentage 
            BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_DampingPercentage = 5
            'Spectral Analysis 
            BuildingEarthquakeloadSettings_3DSpectral.SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
            BuildingEarthquakeloadSettings_3DSpectral.SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

            '==================================================================
            '          EC8 Static/Dynamic/3D_Spectral 
            '==================================================================

            BuildingEarthquakeloadSettings_EC8.CodeClauseName = "EC8"
            ' EC8 static mirrors the AS layout for the shared members, except that its importance
            ' index starts at 1 rather than 2.
            BuildingEarthquakeloadSettings_EC8.designMethodIndex = 0
            BuildingEarthquakeloadSettings_EC8.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_EC8.Earthquake_Load_Location = 1 'Earthquake_Load_Location_Aust (MC,CM)
            BuildingEarthquakeloadSettings_EC8.ImportanceLevelIndex = 1  'Building Importance class II,  
            BuildingEarthquakeloadSettings_EC8.LoadCombinationForGravityLoadIndex = 0
            BuildingEarthquakeloadSettings_EC8.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_EC8.DefinedBaseShearPercentage = 0


            'Dynamic Analysis Spectral Curve Related 
            BuildingEarthquakeloadSettings_EC8.DynamicAnalysis_SpectralCurveIndex = 1 '1: NAL spectra
            BuildingEarthquakeloadSettings_EC8.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_EC8.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_EC8.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Dampingpercentage 
            BuildingEarthquakeloadSettings_EC8.DynamicAnalysis_DampingPercentage = 5

            'Dynamic Analysis Fundamenta Period Related 
            BuildingEarthquakeloadSettings_EC8.AutoPeriodCheckedStatus = True
            BuildingEarthquakeloadSettings_EC8.Period1_X = 0.0
            BuildingEarthquakeloadSettings_EC8.period1_Y = 0.0
            ' AutoPeriodIndex is set to 1 for EC8 and TDY and to 0 for PNGS. The AS static block
            ' does not assign it.
            BuildingEarthquakeloadSettings_EC8.AutoPeriodIndex = 1

            ' Ground type index 3 is given to both EC8 blocks, so the static and 3D variants start
            ' on the same ground type.
            BuildingEarthquakeloadSettings_EC8.GroundTypeIndex = 3 'GroundType D, TB = 0.2, TC = 0.8, TD = 3.0 Sec
            ' The ductility class index starts at -999, a negative fill, unlike the positive 999
            ' used for other indices in this routine. Any check on this member must therefore test
            ' for the negative value.
            BuildingEarthquakeloadSettings_EC8.DuctilityClassIndex_EQ = -999
            BuildingEarthquakeloadSettings_EC8.PGA = 0.2
            ' Magnitude index starts at 0 here but at 2 in the EC8 3D block. This is the only
            ' member where the two EC8 blocks begin with different values.
            BuildingEarthquakeloadSettings_EC8.MagnitudeIndex = 0
            BuildingEarthquakeloadSettings_EC8.StructuralTypeIndex = 0
            BuildingEarthquakeloadSettings_EC8.SystemTypeIndex = 2

            ' The EC8 per-case array holds drift factors rather than the ductility values used by
            ' AS. It gets the same LCASE_MAX + 1 length and 999 fill.
            BuildingEarthquakeloadSettings_EC8.DriftFactorLC = New Single(LCASE_MAX) {}
            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_EC8.DriftFactorLC(i) = 999
            Next

            BuildingEarthquakeloadSettings_EC8.EQ_OffsetSign = New Integer(LCASE_MAX) {}
            BuildingEarthquakeloadSettings_EC8.EQ_OffsetRatio = New Single(LCASE_MAX) {}

            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_EC8.EQ_OffsetSign(i) = 0
                ' EC8 offset ratios start at 0.05, half the AS value of 0.1. Each of the LCASE_MAX
                ' + 1 entries gets it, with sign 0.
                BuildingEarthquakeloadSettings_EC8.EQ_OffsetRatio(i) = 0.05
            Next

            '==================================================================
            '==================================================================
            '          EC8 Dynamnic 3D Spectral Building EarhtQuake Load 
            '==================================================================

            BuildingEarthquakeloadSettings_3DSpectral_EC8.CodeClauseName = "Spectral3D"
            ' The EC8 3D block repeats the static EC8 ground type, ductility index, PGA 0.2,
            ' structural type and system type. It adds its own drift building type and a single
            ' drift factor.
            BuildingEarthquakeloadSettings_3DSpectral_EC8.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral_EC8.ImportanceLevelIndex = 1  'Building Importance class II,  
            BuildingEarthquakeloadSettings_3DSpectral_EC8.LoadCombinationForGravityLoadIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DefinedBaseShearPercentage = 0

            'Dynamic Analysis Spectral Curve Related 
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_SpectralCurveIndex = 1  '1: NAL spectra
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Dampingpercentage 
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_DampingPercentage = 5

            'Spectral Analysis 
            BuildingEarthquakeloadSettings_3DSpectral_EC8.SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
            BuildingEarthquakeloadSettings_3DSpectral_EC8.SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

            BuildingEarthquakeloadSettings_3DSpectral_EC8.GroundTypeIndex = 3 'GroundType D, TB = 0.2, TC = 0.8, TD = 3.0 Sec
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DuctilityClassIndex_EQ = -999
            BuildingEarthquakeloadSettings_3DSpectral_EC8.PGA = 0.2
            BuildingEarthquakeloadSettings_3DSpectral_EC8.MagnitudeIndex = 2
            BuildingEarthquakeloadSettings_3DSpectral_EC8.StructuralTypeIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral_EC8.SystemTypeIndex = 2
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DriftBuildingTypeIndex = 0

            ' The 3D EC8 block has one scalar drift factor for the whole model, whereas the static
            ' EC8 block holds drift factors per load case in DriftFactorLC.
            BuildingEarthquakeloadSettings_3DSpectral_EC8.DriftFactor = 1.3 ' For IT limit =1.3, For DR IMP 1, others = 1.2

            '==================================================================
            '          TDY User Defined 2015 Static/Dynamic/3D_Spectral 
            '==================================================================

            BuildingEarthquakeloadSettings_TDY.CodeClauseName = "TDY 2007"
            ' The TDY static block follows the EC8 layout for method, direction, load location and
            ' gravity combination. It also sets a subsoil class index of 2 like the AS block.
            BuildingEarthquakeloadSettings_TDY.designMethodIndex = 0
            BuildingEarthquakeloadSettings_TDY.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_TDY.Earthquake_Load_Location = 1 'Earthquake_Load_Location_Aust (MC,CM)
            BuildingEarthquakeloadSettings_TDY.ImportanceLevelIndex = 3  'Daily service occupancy category, important category "1.5",  
            BuildingEarthquakeloadSettings_TDY.LoadCombinationForGravityLoadIndex = 0
            BuildingEarthquakeloadSettings_TDY.SiteSubSoilClassIndex = 2 'SubSoilClass B
            BuildingEarthquakeloadSettings_TDY.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_TDY.DefinedBaseShearPercentage = 0


            'Dynamic Analysis Spectral Curve Related 
            BuildingEarthquakeloadSettings_TDY.DynamicAnalysis_SpectralCurveIndex = 1 '1: NAL spectra
            BuildingEarthquakeloadSettings_TDY.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_TDY.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_TDY.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Dampingpercentage 
            BuildingEarthquakeloadSettings_TDY.DynamicAnalysis_DampingPercentage = 5

            'Dynamic Analysis Fundamenta Period Related 
            BuildingEarthquakeloadSettings_TDY.AutoPeriodCheckedStatus = True
            BuildingEarthquakeloadSettings_TDY.Period1_X = 0.0
            BuildingEarthquakeloadSettings_TDY.period1_Y = 0.0
            BuildingEarthquakeloadSettings_TDY.AutoPeriodIndex = 1

            BuildingEarthquakeloadSettings_TDY.SeismicZoneIndex = 2 'GroundType B, TB = 0.1, TC = 0.3, TD = 2.0 Sec
            ' The behaviour factor starts at 8.0 as a single value. Its per-case array below gets
            ' LCASE_MAX + 1 entries of 999, matching the other per-case factor arrays.
            BuildingEarthquakeloadSettings_TDY.StructuralBehaviorFactor = 8.0
            'StructuralBehaviorFactorLC
            BuildingEarthquakeloadSettings_TDY.StructuralBehaviorFactorLC = New Single(LCASE_MAX) {}
            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_TDY.StructuralBehaviorFactorLC(i) = 999
            Next

            ' TDY offsets use the same 0.05 ratio and 0 sign as EC8, filled over indices 0 to
            ' LCASE_MAX.
            BuildingEarthquakeloadSettings_TDY.EQ_OffsetSign = New Integer(LCASE_MAX) {}
            BuildingEarthquakeloadSettings_TDY.EQ_OffsetRatio = New Single(LCASE_MAX) {}

            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_TDY.EQ_OffsetSign(i) = 0
                BuildingEarthquakeloadSettings_TDY.EQ_OffsetRatio(i) = 0.05
            Next

            '==================================================================
            '          TDY User Defined 2015 3 D SPectrla 

            BuildingEarthquakeloadSettings_3DSpectral_TDY.CodeClauseName = "Spectral3D"
            BuildingEarthquakeloadSettings_3DSpectral_TDY.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral_TDY.ImportanceLevelIndex = 3  'Daily service occupancy category, important category "1.5",  
            BuildingEarthquakeloadSettings_3DSpectral_TDY.LoadCombinationForGravityLoadIndex = 0
            ' The TDY 3D block starts the subsoil class index at 999 instead of the static block's
            ' 2. The PNGS 3D block uses 999 in the same place.
            BuildingEarthquakeloadSettings_3DSpectral_TDY.SiteSubSoilClassIndex = 999
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DefinedBaseShearPercentage = 0

            'Dynamic Analysis Spectral Curve Related 
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_SpectralCurveIndex = 1 '1: NAL spectra
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Dampingpercentage 
            BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_DampingPercentage = 5
            'Spectral Analysis 
            BuildingEarthquakeloadSettings_3DSpectral_TDY.SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
            BuildingEarthquakeloadSettings_3DSpectral_TDY.SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

            ' The seismic zone index 2 and behaviour factor 8.0 match the TDY static block, so the
            ' two TDY variants start from the same zone and factor.
            BuildingEarthquakeloadSettings_3DSpectral_TDY.SeismicZoneIndex = 2 'GroundType B, TB = 0.1, TC = 0.3, TD = 2.0 Sec
            BuildingEarthquakeloadSettings_3DSpectral_TDY.StructuralBehaviorFactor = 8.0

            '==================================================================
            '          PNGS 2018 Static/Dynamic/3D_Spectral 
            '==================================================================

            BuildingEarthquakeloadSettings_PNGS.CodeClauseName = "PNGS 1001"
            BuildingEarthquakeloadSettings_PNGS.designMethodIndex = 0
            BuildingEarthquakeloadSettings_PNGS.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_PNGS.Earthquake_Load_Location = 1 'Earthquake_Load_Location_Aust (MC,CM)
            ' PNGS uses importance index 4 and subsoil class index 0, both different from every
            ' other code block in this routine.
            BuildingEarthquakeloadSettings_PNGS.ImportanceLevelIndex = 4 'acceptable risk level
            BuildingEarthquakeloadSettings_PNGS.LoadCombinationForGravityLoadIndex = 0
            BuildingEarthquakeloadSettings_PNGS.SiteSubSoilClassIndex = 0
            BuildingEarthquakeloadSettings_PNGS.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_PNGS.DefinedBaseShearPercentage = 0
            ' Curve index 14 is used by both PNGS blocks. All other blocks use 1.
            BuildingEarthquakeloadSettings_PNGS.DynamicAnalysis_SpectralCurveIndex = 14 ' PNGs 2018 Spectra
            BuildingEarthquakeloadSettings_PNGS.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_PNGS.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_PNGS.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Damping percentage 
            BuildingEarthquakeloadSettings_PNGS.DynamicAnalysis_DampingPercentage = 5

            BuildingEarthquakeloadSettings_PNGS.AutoPeriodCheckedStatus = True
            BuildingEarthquakeloadSettings_PNGS.Period1_X = 0.0
            BuildingEarthquakeloadSettings_PNGS.period1_Y = 0.0
            ' PNGS is the only block whose automatic period index starts at 0.
            BuildingEarthquakeloadSettings_PNGS.AutoPeriodIndex = 0
            BuildingEarthquakeloadSettings_PNGS.SeismicZoneIndex = 2 'Intermediate Zone, TB = 0.1, TC = 0.3, TD = 2.0 Sec
            ' The structural type factor starts at 1.0 as a single value. Its per-case array is
            ' filled with 999 over indices 0 to LCASE_MAX.
            BuildingEarthquakeloadSettings_PNGS.StructuralTypeFactor = 1.0
            'StructuralTypeFactorLC
            BuildingEarthquakeloadSettings_PNGS.StructuralTypeFactorLC = New Single(LCASE_MAX) {}
            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_PNGS.StructuralTypeFactorLC(i) = 999
            Next

            BuildingEarthquakeloadSettings_PNGS.EQ_OffsetSign = New Integer(LCASE_MAX) {}
            BuildingEarthquakeloadSettings_PNGS.EQ_OffsetRatio = New Single(LCASE_MAX) {}

            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_PNGS.EQ_OffsetSign(i) = 0
                ' PNGS offset ratios start at 0.07, between the EC8/TDY value of 0.05 and the
                ' AS/BS value of 0.1.
                BuildingEarthquakeloadSettings_PNGS.EQ_OffsetRatio(i) = 0.07
            Next

            '==================================================================
            '          PNGS 2018 3D Spectral 
            '==================================================================

            BuildingEarthquakeloadSettings_3DSpectral_PNGS.CodeClauseName = "Spectral3D"
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.ApplyDirectionGlobalIndex = 0
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.ImportanceLevelIndex = 4 'acceptable risk level
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.LoadCombinationForGravityLoadIndex = 0
            ' As in the TDY 3D block, the subsoil class index starts at 999 here, while the PNGS
            ' static block uses 0.
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.SiteSubSoilClassIndex = 999
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DefinedBaseShearPercentageCheckedStatus = False
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DefinedBaseShearPercentage = 0
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_SpectralCurveIndex = 14 ' PNGs 2018 Spectra
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_SpectralCurveFactor = 1.0
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_AutoFactorCheckedStatus = True
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_ModeShapeCombinationIndex = 0
            'Damping percentage 
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_DampingPercentage = 5

            'Spectral Analysis 
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

            ' The zone index and structural type factor repeat the PNGS static values, 2 and 1.0.
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.SeismicZoneIndex = 2
            BuildingEarthquakeloadSettings_3DSpectral_PNGS.StructuralTypeFactor = 1.0

            ' BS receives only its load location and offset arrays here. Every other BS member
            ' keeps its previous value.
            BuildingEarthquakeloadSettings_BS.Earthquake_Load_Location = 1 'Earthquake_Load_Location_Aust

            ' BS offsets use the same bound, 0 sign and 0.1 ratio as the AS block.
            BuildingEarthquakeloadSettings_BS.EQ_OffsetSign = New Integer(LCASE_MAX) {}
            BuildingEarthquakeloadSettings_BS.EQ_OffsetRatio = New Single(LCASE_MAX) {}

            For i = 0 To LCASE_MAX
                BuildingEarthquakeloadSettings_BS.EQ_OffsetSign(i) = 0
                BuildingEarthquakeloadSettings_BS.EQ_OffsetRatio(i) = 0.1
            Next


        Catch ex As Exception
            ' Debug.Assert is compiled only when DEBUG is defined. Outside such builds the
            ' exception is swallowed and the routine returns normally with the variables partly
            ' set. The message does not include the exception details.
            Debug.Assert(False, "Error in Sub set_BuildingEarthquakeLoadSettings_Properties")
        End Try
    End Sub


#End Region 'Functions

End Module
