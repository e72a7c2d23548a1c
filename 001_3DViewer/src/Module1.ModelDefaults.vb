' Resets the shared BuildingModelSettings record and several module-level arrays to their starting
' values for a new building model. These cover soil layers, load cases and combinations, staging,
' wall parameters and slab parameters. Set_BuildingModelSetting_Properties sizes each array with
' ReDim before filling it, so it has to run before other code indexes those arrays. Partway
' through, it calls SlabStructureTypesDefaultSettings to reset the slab structure type table.
' LCASE_MAX, NSlabType_Max and NLEVEL_MAX_FOR_ANALYSIS set the array sizes, and most fill loops
' start at index 1, leaving slot 0 as ReDim allocated it.
Option Strict Off
Option Explicit On

Imports DevDept.Geometry
Imports DevDept.Eyeshot
Imports DevDept.Eyeshot.Entities

Imports DevDept.Eyeshot.Translators

Partial Module Module1

    Public Sub Set_BuildingModelSetting_Properties()

        'Sets the initial values of the building model settings
        Dim j, k, i, ic As Integer

        '-----------------------------------------------------------------------------------------------------------
        '          Properties
        '-----------------------------------------------------------------------------------------------------------

        Try


            ' Multiple Soil Layers
            ReDim BuildingModelSettings.SoilLayers(10, 5, 3)
            ' ReDim discards any earlier contents. The arrays are bounded 0..10, 0..5 and 0..3,
            ' but the loops below write zeros only from index 1 in each dimension.
            ReDim BuildingModelSettings.SoilLayers_Form4(10, 5, 3)
            For j = 1 To 10
                For k = 1 To 5
                    For ic = 1 To 3
                        BuildingModelSettings.SoilLayers(j, k, ic) = 0
                        BuildingModelSettings.SoilLayers_Form4(j, k, ic) = 0
                    Next ic
                Next k
            Next j
            ' With the layer count at zero, the soil layer tables hold no active layers even
            ' though they are already sized.
            BuildingModelSettings.nSoilLayers = 0
            BuildingModelSettings.iSoil = 0
            BuildingModelSettings.SoilStiffness = 1000
            'Preparation of SoilStiffType(ipoint)
            ReDim BuildingModelSettings.SoilStiffType(NSlabType_Max)
            ' One soil stiffness type entry is reset for each slab type up to NSlabType_Max.
            For j = 1 To NSlabType_Max
                BuildingModelSettings.SoilStiffType(j) = 0
            Next
            BuildingModelSettings.SoilStiffModelling = 2
            BuildingModelSettings.SoilAutoExcludeTension = 0


            'LOAD Cases required for 3D Model
            BuildingModelSettings.LoadCaseSelfWeight = 1

            ReDim BuildingModelSettings.LoadCaseLabels(LCASE_MAX)
            For j = 1 To LCASE_MAX
                BuildingModelSettings.LoadCaseLabels(j) = ""
            Next j
            ' Only the first two load cases get names. They line up with the Dead and Live natures
            ' set just below, and every other label stays empty.
            BuildingModelSettings.LoadCaseLabels(1) = "Dead Load"
            BuildingModelSettings.LoadCaseLabels(2) = "Live Load"


            ReDim BuildingModelSettings.LoadCaseNature(LCASE_MAX)
            BuildingModelSettings.LoadCaseNature(1) = LoadNature.Dead
            BuildingModelSettings.LoadCaseNature(2) = LoadNature.Live

            ReDim BuildingModelSettings.LoadCombLabels(LCASE_MAX)
            For j = 1 To LCASE_MAX
                BuildingModelSettings.LoadCombLabels(j) = ""
            Next j

            ReDim BuildingModelSettings.LoadCombEnvelope(LCASE_MAX)
            For j = 1 To LCASE_MAX
                BuildingModelSettings.LoadCombEnvelope(j) = 0
            Next j

            ReDim BuildingModelSettings.LoadCaseLateralLoadType(LCASE_MAX)
            ' Unlike the other tables, this loop also fills index 0. Every slot gets 999, so no
            ' case has lateral type 0 when the search at the end of this sub runs.
            For j = 0 To LCASE_MAX
                BuildingModelSettings.LoadCaseLateralLoadType(j) = 999
            Next j

            'DEFAULT LCOMBINATIONS DEFINITION
            ReDim BuildingModelSettings.LoadCombFactors(LCASE_MAX, LCASE_MAX)
            ' Rows are load combinations and columns are load cases. A zeroed row therefore adds
            ' nothing from any case.
            For j = 1 To LCASE_MAX
                For k = 1 To LCASE_MAX
                    BuildingModelSettings.LoadCombFactors(j, k) = 0
                Next k
            Next j

            ReDim BuildingModelSettings.LoadCaseNegativeLoad(LCASE_MAX)
            For j = 1 To LCASE_MAX
                BuildingModelSettings.LoadCaseNegativeLoad(j) = 0
            Next j
            BuildingModelSettings.CHECK_OVERLAPED_ELEMENTS = 0

            ReDim BuildingModelSettings.EC2LoadCombinTypes(LCASE_MAX)


            ' STAGES gets one slot more than the analysis level limit, and no values are assigned
            ' to it here.
            ReDim BuildingModelSettings.STAGES(NLEVEL_MAX_FOR_ANALYSIS + 1)


            BuildingModelSettings.InplaneSlabAction_Param1 = 0.00085
            BuildingModelSettings.InplaneSlabAction_Param2 = 0
            BuildingModelSettings.InplaneSlabAction_Param3 = 30
            BuildingModelSettings.InplaneSlabAction_Param4 = 0

            BuildingModelSettings.StagesColHISTORY = ""
            BuildingModelSettings.NODES_SORT = 0

            BuildingModelSettings.EARTHQ_X = 999
            BuildingModelSettings.EARTHQ_Y = 999
            BuildingModelSettings.EARTHQ_X_Analysis = 999
            BuildingModelSettings.EARTHQ_Y_Analysis = 999

            BuildingModelSettings.AVL_MEMORY = 4

            BuildingModelSettings.PREF_COL_SIZE_FAC = 2

            BuildingModelSettings.WALL_SHEAR_DEF = 1
            BuildingModelSettings.WallStiffnessFactor = 5.0#
            BuildingModelSettings.STRONG_WALLS = 1


            ' Each combination label is kept separate from its factors. The text here has to match
            ' the LoadCombFactors rows set below by hand.
            BuildingModelSettings.LoadCombLabels(1) = "1.2G + 1.5Q"
            BuildingModelSettings.LoadCombLabels(2) = "1.0G + 0.6Q"

            ' For example, combination 1 is 1.2 times case 1 (Dead) plus 1.5 times case 2 (Live),
            ' which gives 1.2G + 1.5Q. Combination 2 is 1.0 times Dead plus 0.6 times Live.
            BuildingModelSettings.LoadCombFactors(1, 1) = 1.2
            BuildingModelSettings.LoadCombFactors(1, 2) = 1.5
            BuildingModelSettings.LoadCombFactors(2, 1) = 1.0#
            BuildingModelSettings.LoadCombFactors(2, 2) = 0.6

            'new settings-copy from form 1
            SlabStructureTypesDefaultSettings()

            '---------------------------new--------------------------
            BuildingModelSettings.INCLUDE_M_SLABS_EXPORT = 0
            BuildingModelSettings.INCLUDE_M_SLABS_EXPORT_DISTRIBUTED = 0
            BuildingModelSettings.LAST_SLABS_EXPORT = "file.dat"
            BuildingModelSettings.SLABS_REACT_EXPORT = 1
            BuildingModelSettings.InPlaneStiffnessFactorx10 = 1
            '''----------------------------------------------------------

            BuildingModelSettings.InPlaneStress = 0


        Catch ex As Exception
            ' The assert only shows in debug builds, and execution then continues after the Try.
            ' Any settings after the failing line keep their earlier values, but the arrays below
            ' are still sized.
            Debug.Assert(False, "Error in Sub set_buildingmaterial_properties")
        End Try

        ' This runs outside the Try, so the ductility and wind arrays are sized even when the
        ' settings block failed.
        ReDim Analysis_DuctilityFactorLC(LCASE_MAX)

        ReDim Wind_Along_or_Cross(2, LCASE_MAX)
        For j = 1 To LCASE_MAX
            Wind_Along_or_Cross(1, j) = 999
            Wind_Along_or_Cross(2, j) = 999
        Next j

        ' The default is case 1, which is then replaced by the first case whose lateral type is 0.
        ' Because every type was set to 999 above, no case matches and the value stays 1. Exit Sub
        ' is safe here only because this search is the final step.
        BuildingModelSettings.LoadCaseIndex_UserDefinedMassLocation = 1
        For i = 1 To LCASE_MAX
            If BuildingModelSettings.LoadCaseLateralLoadType(i) = 0 Then
                BuildingModelSettings.LoadCaseIndex_UserDefinedMassLocation = i
                Exit Sub
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Clears entries 1 to 20 of SlabStructureTypes and then defines entry 1 as a two-way flat
    ''' slab. The array is not resized here, so it must already reach index 20.
    ''' </summary>
    Public Sub SlabStructureTypesDefaultSettings()

        Dim i As Integer

        For i = 1 To 20
            SlabStructureTypes(i).label = ""
            SlabStructureTypes(i).DirectionRibType = SlabDirectionRibTypes.No_Set
            SlabStructureTypes(i).Angle = 0
            SlabStructureTypes(i).k = 0
            SlabStructureTypes(i).I1 = 0
            SlabStructureTypes(i).I2 = 0
            SlabStructureTypes(i).teff = 0
            SlabStructureTypes(i).Rib_hf = 0
            SlabStructureTypes(i).Rib_d = 0
            SlabStructureTypes(i).Rib_e = 0
            SlabStructureTypes(i).Rib_bw = 0
            SlabStructureTypes(i).weight = 0
        Next i

        ' The count also serves as the index of the entry being defined, which leaves exactly one
        ' slab type active.
        NSlabStructureTypes = 1
        SlabStructureTypes(NSlabStructureTypes).label = "Two-Way Flat Slab"
        SlabStructureTypes(NSlabStructureTypes).DirectionRibType = SlabDirectionRibTypes.TwoWay_Flat
        SlabStructureTypes(NSlabStructureTypes).Angle = 0
        SlabStructureTypes(NSlabStructureTypes).k = 0
        SlabStructureTypes(NSlabStructureTypes).I1 = 0
        SlabStructureTypes(NSlabStructureTypes).I2 = 0
        SlabStructureTypes(NSlabStructureTypes).teff = 0
        SlabStructureTypes(NSlabStructureTypes).Rib_hf = 0
        SlabStructureTypes(NSlabStructureTypes).Rib_d = 0
        SlabStructureTypes(NSlabStructureTypes).Rib_e = 0
        SlabStructureTypes(NSlabStructureTypes).Rib_bw = 0
        SlabStructureTypes(NSlabStructureTypes).weight = 0

    End Sub
End Module
