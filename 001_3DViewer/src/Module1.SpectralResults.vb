' Seeds default spectral earthquake settings for four code variants, empties the cached mesh
' image, and loads spectral and column analysis results from text files in the PathBRANORIOapp
' folder. SpectralLoadCase_for_Results reads the third line of SpectralX.$ and SpectralY.$ to find
' the zero-based spectral load cases. It uses 999 as the "no spectral case" value and then asks
' Spectral_ModeShape_Combination for the mode combination choice of the active code.
' isSpectral_lcase_lcomb builds on that to test load cases, combinations or the envelope.
' read_column_wall_all_results_complete must size the per-member result arrays before
' ReadColumn_results and the other readers fill them.
Option Explicit On

Imports System.IO
Imports System.Text.RegularExpressions

Partial Module Module1


    ''' <summary>
    ''' Writes fixed defaults into the four settings structures, with a code-specific block of extra
    ''' fields after the shared ones. The apply-in-load-case fields get 999, the same value
    ''' SpectralLoadCase_for_Results treats as "no spectral load case".
    ''' </summary>
    Public Sub set_BuildingEarthquakeloadSettings_3DSpectral_Properties()
        Try
            With BuildingEarthquakeloadSettings_3DSpectral
                .CodeClauseName = "Spectral3D"
                .ApplyDirectionGlobalIndex = 0
                .ImportanceLevelIndex = 2
                .DesignWorkingLifeIndex = 4
                .AnnualProbabilityOfExceedanceIndex = 9
                .LoadCombinationForGravityLoadIndex = 0
                .HazardFactor = 0.08
                .DuctilityOverPerformance = 4.5
                .SiteSubSoilClassIndex = 2
                .DefinedBaseShearPercentageCheckedStatus = False
                .DefinedBaseShearPercentage = 0
                .DynamicAnalysis_SpectralCurveIndex = 1
                .DynamicAnalysis_SpectralCurveFactor = 1
                .DynamicAnalysis_AutoFactorCheckedStatus = True
                .DynamicAnalysis_ModeShapeCombinationIndex = 0
                .DynamicAnalysis_DampingPercentage = 5
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999
            End With

            With BuildingEarthquakeloadSettings_3DSpectral_EC8
                .CodeClauseName = "Spectral3D"
                .ApplyDirectionGlobalIndex = 0
                .ImportanceLevelIndex = 1
                .LoadCombinationForGravityLoadIndex = 0
                .DefinedBaseShearPercentageCheckedStatus = False
                .DefinedBaseShearPercentage = 0
                .DynamicAnalysis_SpectralCurveIndex = 1
                .DynamicAnalysis_SpectralCurveFactor = 1
                .DynamicAnalysis_AutoFactorCheckedStatus = True
                .DynamicAnalysis_ModeShapeCombinationIndex = 0
                .DynamicAnalysis_DampingPercentage = 5
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

                .GroundTypeIndex = 3
                .DuctilityClassIndex_EQ = 1
                .PGA = 0.2
                .MagnitudeIndex = 0
                .StructuralTypeIndex = 0
                .SystemTypeIndex = 2
                .DriftBuildingTypeIndex = 0
                .DriftFactor = 1.3
            End With

            With BuildingEarthquakeloadSettings_3DSpectral_TDY
                .CodeClauseName = "Spectral3D"
                .ApplyDirectionGlobalIndex = 0
                .ImportanceLevelIndex = 3
                .LoadCombinationForGravityLoadIndex = 0
                .SiteSubSoilClassIndex = 2
                .DefinedBaseShearPercentageCheckedStatus = False
                .DefinedBaseShearPercentage = 0
                .DynamicAnalysis_SpectralCurveIndex = 1
                .DynamicAnalysis_SpectralCurveFactor = 1
                .DynamicAnalysis_AutoFactorCheckedStatus = True
                .DynamicAnalysis_ModeShapeCombinationIndex = 0
                .DynamicAnalysis_DampingPercentage = 5
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

                .SeismicZoneIndex = 2
                .StructuralBehaviorFactor = 8
            End With

            With BuildingEarthquakeloadSettings_3DSpectral_PNGS
                .CodeClauseName = "Spectral3D"
                .ApplyDirectionGlobalIndex = 0
                .ImportanceLevelIndex = 3
                .LoadCombinationForGravityLoadIndex = 0
                .SiteSubSoilClassIndex = 2
                .DefinedBaseShearPercentageCheckedStatus = False
                .DefinedBaseShearPercentage = 0
                ' The PNGS set is the only one whose spectral curve index starts at 14 rather than
                ' 1.
                .DynamicAnalysis_SpectralCurveIndex = 14
                .DynamicAnalysis_SpectralCurveFactor = 1
                .DynamicAnalysis_AutoFactorCheckedStatus = True
                .DynamicAnalysis_ModeShapeCombinationIndex = 0
                .DynamicAnalysis_DampingPercentage = 5
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_X = 999
                .SpectralAnalysis_ApplyInBasicLoadCaseIndex_Y = 999

                .SeismicZoneIndex = 2
                .StructuralTypeFactor = 1
            End With
        Catch ex As Exception
            ' Debug.Assert only acts in debug builds, so in a release build an exception here is
            ' silently swallowed and any later blocks stay unset.
            Debug.Assert(False, "Error in Sub set_BuildingEarthquakeloadSettings_Properties")
        End Try
    End Sub

    ''' <summary>
    ''' Empties each MeshImage collection and resets its count. Array.Clear starts at index 0 and
    ''' clears count+1 slots, so with nBEAM = 3 slots 0 to 3 are cleared. The count is reset even
    ''' when the clear is skipped because it was already 0 or less.
    ''' </summary>
    Sub ClearMeshImage()
        If MeshImage.nPOINTLOAD > 0 Then Array.Clear(MeshImage.POINTLOADS, 0, MeshImage.nPOINTLOAD + 1)
        MeshImage.nPOINTLOAD = 0

        If MeshImage.nMOMENTLOAD > 0 Then Array.Clear(MeshImage.MOMENTLOADS, 0, MeshImage.nMOMENTLOAD + 1)
        MeshImage.nMOMENTLOAD = 0

        If MeshImage.nSlab > 0 Then Array.Clear(MeshImage.SLABS, 0, MeshImage.nSlab + 1)
        MeshImage.nSlab = 0

        If MeshImage.nGeometryLineGroup > 0 Then Array.Clear(MeshImage.GeometryLineGroup, 0, MeshImage.nGeometryLineGroup + 1)
        MeshImage.nGeometryLineGroup = 0

        If MeshImage.nBEAM > 0 Then Array.Clear(MeshImage.BEAMS, 0, MeshImage.nBEAM + 1)
        MeshImage.nBEAM = 0

        If MeshImage.nWall > 0 Then Array.Clear(MeshImage.WALLS, 0, MeshImage.nWall + 1)
        MeshImage.nWall = 0

        If MeshImage.nCol > 0 Then Array.Clear(MeshImage.COLUMNS, 0, MeshImage.nCol + 1)
        MeshImage.nCol = 0

        If MeshImage.NCOL_INCLINED > 0 Then Array.Clear(MeshImage.COLUMNS_INCLINED, 0, MeshImage.NCOL_INCLINED + 1)
        MeshImage.NCOL_INCLINED = 0

        If MeshImage.nPiles > 0 Then Array.Clear(MeshImage.PILES, 0, MeshImage.nPiles + 1)
        MeshImage.nPiles = 0

        If MeshImage.nBracing > 0 Then Array.Clear(MeshImage.BRACINGS, 0, MeshImage.nBracing + 1)
        MeshImage.nBracing = 0
    End Sub


    ''' <summary>
    ''' Waits for just over one second while pumping the message loop with Application.DoEvents, so
    ''' the window keeps repainting and handling input. The division is floating point: 1000 ms
    ''' gives 1, which is not greater than 1, while 1001 ms gives 1.001 and ends the loop.
    ''' </summary>
    Sub delay_time()
        Dim osw As New Stopwatch()

        osw.Start()

        While True
            Application.DoEvents()
            If osw.ElapsedMilliseconds / 1000 > 1 Then
                Exit While
            End If
        End While

    End Sub

    ''' <summary>
    ''' Returns True when the item touches a spectral load case. lc_or_lcomb 0 tests load case ilc
    ''' itself, 1 tests whether combination ilc has a nonzero factor on a spectral case, and
    ''' isEnvelopeCase instead checks every combination flagged in LoadCombEnvelope. With no return
    ''' type declared, the Boolean is returned as Object.
    ''' </summary>
    Public Function isSpectral_lcase_lcomb(ByVal lc_or_lcomb As Integer, ByVal ilc As Integer, ByVal isEnvelopeCase As Boolean)
        Dim iLc_Spec_x As Integer, iLc_Spec_y As Integer, Result As Object, i As Integer, j As Integer

        Result = False

        ' The results are zero-based, or 999 when absent, so the +1 below converts them to the
        ' one-based numbering of ilc and LoadCombFactors. For example, if SpectralX.$ holds 5 on
        ' its third line, iLc_Spec_x is 4 and load case 5 returns True.
        SpectralLoadCase_for_Results(iLc_Spec_x, iLc_Spec_y)

        If lc_or_lcomb = 0 Then
            If Not isEnvelopeCase Then
                If ilc = iLc_Spec_x + 1 Or ilc = iLc_Spec_y + 1 Then
                    Result = True
                    Return Result
                End If
            End If

        ElseIf lc_or_lcomb = 1 Then
            If Not isEnvelopeCase Then
                ' A column of the combination's factor row counts only when it is a spectral case
                ' and its factor is nonzero. VB's And does not short-circuit, so
                ' LoadCombFactors(ilc, i) is read for every i up to LCASE_MAX.
                For i = 1 To LCASE_MAX
                    If Not BuildingModelSettings.LoadCombFactors(ilc, i) = 0 And i = iLc_Spec_x + 1 Then
                        Result = True
                        Return Result
                    End If

                    If Not BuildingModelSettings.LoadCombFactors(ilc, i) = 0 And i = iLc_Spec_y + 1 Then
                        Result = True
                        Return Result
                    End If
                Next i
            End If
        End If

        ' When isEnvelopeCase is True, both branches above do nothing, so for envelopes only this
        ' scan decides the result and lc_or_lcomb and ilc are not used.
        If isEnvelopeCase Then
            For j = 1 To LCASE_MAX
                If BuildingModelSettings.LoadCombEnvelope(j) = 1 Then
                    ' This guard is needed here but not above because iLc_Spec_x + 1 is used as an
                    ' array index, and 999 + 1 = 1000 could fall outside LoadCombFactors.
                    If Not iLc_Spec_x = 999 Then
                        If Not BuildingModelSettings.LoadCombFactors(j, iLc_Spec_x + 1) = 0 Then
                            Result = True
                            Return Result
                        End If
                    End If

                    If Not iLc_Spec_y = 999 Then
                        If Not BuildingModelSettings.LoadCombFactors(j, iLc_Spec_y + 1) = 0 Then
                            Result = True
                            Return Result
                        End If
                    End If
                End If
            Next j
        End If

        Return Result
    End Function


    ''' <summary>
    ''' Reads the spectral X and Y load case numbers from the third line of SpectralX.$ and
    ''' SpectralY.$, skipping the first two lines, and stores each minus one. A direction gets 999
    ''' when its file is missing, when SPECTRAL_INCLUDED is not 1, or when reading or converting
    ''' fails. The optional arguments pass through to Spectral_ModeShape_Combination.
    ''' </summary>
    Sub SpectralLoadCase_for_Results(ByRef iLc_Spec_x As Integer, ByRef iLc_Spec_y As Integer, Optional ByRef SQSS_or_CQC As Integer = 0, Optional ByRef CQCDamping As Single = 0)
        'SQSSorCQC=if 0=SQSS,=if 1=CQC

        If Not File.Exists(PathBRANORIOapp + "\SpectralX.$") Then
            iLc_Spec_x = 999
        Else
            If SPECTRAL_INCLUDED = 1 Then
                Try
                    ' Using closes the reader even when the conversion below throws.
                    Using reader As New StreamReader(PathBRANORIOapp + "\SpectralX.$")
                        reader.ReadLine()
                        reader.ReadLine()

                        ' The line is implicitly converted to Integer; non-numeric text throws,
                        ' and the Catch turns that into 999.
                        iLc_Spec_x = reader.ReadLine()
                        iLc_Spec_x = iLc_Spec_x - 1
                    End Using

                Catch ex As Exception
                    iLc_Spec_x = 999
                End Try
            Else
                iLc_Spec_x = 999
            End If
        End If

        If Not File.Exists(PathBRANORIOapp + "\SpectralY.$") Then
            iLc_Spec_y = 999
        Else
            If SPECTRAL_INCLUDED = 1 Then
                Try
                    Using reader As New StreamReader(PathBRANORIOapp + "\SpectralY.$")
                        reader.ReadLine()
                        reader.ReadLine()

                        iLc_Spec_y = reader.ReadLine()
                        iLc_Spec_y = iLc_Spec_y - 1
                    End Using

                Catch ex As Exception
                    iLc_Spec_y = 999
                End Try
            Else
                iLc_Spec_y = 999
            End If
        End If

        ' This runs even when both directions are 999, so callers always receive the mode
        ' combination settings.
        Spectral_ModeShape_Combination(SQSS_or_CQC, CQCDamping)
    End Sub


    ''' <summary>
    ''' Sets SQSS_or_CQC to 0 or 1 from the mode shape combination index of the settings matching
    ''' DCODE and, under AS3600, EQCODE. CQCDamping is written only when the index is 1. For any
    ''' other code or index the ByRef arguments keep what the caller passed, which is 0 and 0 when
    ''' the optional defaults of SpectralLoadCase_for_Results are used.
    ''' </summary>
    Sub Spectral_ModeShape_Combination(ByRef SQSS_or_CQC As Integer, ByRef CQCDamping As Single)
        'SQSSorCQC=if 0=SQSS,=if 1=CQC

        If DCODE = DesignCode.AS3600 Then
            If EQCODE = EarthquakeCode.AS3600 Then
                If BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_ModeShapeCombinationIndex = 0 Then SQSS_or_CQC = 0

                If BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_ModeShapeCombinationIndex = 1 Then
                    SQSS_or_CQC = 1
                    ' The damping comes from the settings' damping percentage, which the defaults
                    ' routine above sets to 5.
                    CQCDamping = BuildingEarthquakeloadSettings_3DSpectral.DynamicAnalysis_DampingPercentage
                End If
            End If

            If EQCODE = EarthquakeCode.PNGS1001 Then
                If BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_ModeShapeCombinationIndex = 0 Then SQSS_or_CQC = 0

                If BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_ModeShapeCombinationIndex = 1 Then
                    SQSS_or_CQC = 1
                    CQCDamping = BuildingEarthquakeloadSettings_3DSpectral_PNGS.DynamicAnalysis_DampingPercentage
                End If
            End If
        End If

        If DCODE = DesignCode.EC2_EC8 Then
            If BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_ModeShapeCombinationIndex = 0 Then SQSS_or_CQC = 0

            If BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_ModeShapeCombinationIndex = 1 Then
                SQSS_or_CQC = 1
                CQCDamping = BuildingEarthquakeloadSettings_3DSpectral_EC8.DynamicAnalysis_DampingPercentage
            End If
        End If

        If DCODE = DesignCode.TS_TDY Then
            If BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_ModeShapeCombinationIndex = 0 Then SQSS_or_CQC = 0

            If BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_ModeShapeCombinationIndex = 1 Then
                SQSS_or_CQC = 1
                CQCDamping = BuildingEarthquakeloadSettings_3DSpectral_TDY.DynamicAnalysis_DampingPercentage
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reallocates the case and combination result arrays of every column, wall and inclined column
    ''' with upper bound LCASE_MAX, discarding earlier values, and then reads results. With
    ''' ilcaseMax 0 the readers are called for each ilc from 1 to LCASE_MAX. With a positive
    ''' ilcaseMax they are called once with that value.
    ''' </summary>
    Sub read_column_wall_all_results_complete(Optional ByVal ilcaseMax As Integer = 0)
        Dim i As Integer, ilc As Integer

        For i = 1 To NCOL
            ReDim COLUMNS(i).InternalForce_lcase(LCASE_MAX)
            ReDim COLUMNS(i).InternalForce_lcomb(LCASE_MAX)
            ReDim COLUMNS(i).R_lcase(LCASE_MAX)
            ReDim COLUMNS(i).R_lcomb(LCASE_MAX)
        Next

        For i = 1 To NWALL
            ReDim WALLS(i).InternalForce_lcase(LCASE_MAX)
            ReDim WALLS(i).InternalForce_lcomb(LCASE_MAX)
            ReDim WALLS(i).R_lcase(LCASE_MAX)
            ReDim WALLS(i).R_lcomb(LCASE_MAX)
        Next

        For i = 1 To NCOL_INCLINED
            ReDim COLUMNS_INCLINED(i).InternalForce_lcase(LCASE_MAX)
            ReDim COLUMNS_INCLINED(i).InternalForce_lcomb(LCASE_MAX)
            ReDim COLUMNS_INCLINED(i).R_lcase(LCASE_MAX)
            ReDim COLUMNS_INCLINED(i).R_lcomb(LCASE_MAX)
            ReDim COLUMNS_INCLINED(i).R_lcase_vertical(LCASE_MAX)
            ReDim COLUMNS_INCLINED(i).R_lcomb_vertical(LCASE_MAX)
        Next

        ' Any exception from the readers is swallowed, leaving the cases not yet read at their
        ' freshly allocated values.
        Try
            For ilc = 1 To LCASE_MAX
                ' Assigning to the loop variable jumps straight to the requested case, and the
                ' Exit For below stops after that single pass.
                If ilcaseMax > 0 Then ilc = ilcaseMax
                ReadColumn_results(ilc)
                ReadInclinedColumn_results(ilc)
                ReadWall_results(ilc)
                If ilcaseMax > 0 Then Exit For
            Next
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Fills each column's load case results from column1.$ and its combination results from
    ''' column2.$ for cases 1 to ilcaseMax. Each case block starts with three skipped lines,
    ''' followed by one comma-separated line per column in COLUMNS order. Fields 2 to 6 are the
    ''' bottom N, Mx, My, Vx and Vy, and fields 7 to 11 are the same values at the top.
    ''' </summary>
    Sub ReadColumn_results(ByVal ilcaseMax As Integer)
        Dim rstr, StructureName As String, astr() As String, astr1() As String, sr As StreamReader = Nothing, j As Integer, sr2 As StreamReader = Nothing, jLCb3D As Integer

        rstr = ""

        Try
            If NCOL > 0 Then
                If File.Exists(PathBRANORIOapp + "\column1.$") Then
                    ' An empty file is skipped, leaving that set of arrays as the caller sized
                    ' them.
                    If My.Computer.FileSystem.GetFileInfo(PathBRANORIOapp + "\column1.$").Length > 0 Then
                        sr = New StreamReader(PathBRANORIOapp + "\column1.$")
                        ' Reading restarts at the start of the file on every call, so asking for
                        ' case n parses all n case blocks and overwrites cases 1 to n.
                        For jLCb3D = 1 To ilcaseMax
                            rstr = sr.ReadLine() 'this is line separator
                            rstr = sr.ReadLine() 'this is line separator
                            rstr = sr.ReadLine() 'this is line separator

                            For j = 1 To NCOL
                                ' ReDim Preserve keeps values already stored while making sure
                                ' indices up to LCASE_MAX exist; a jLCb3D above LCASE_MAX still
                                ' throws.
                                ReDim Preserve COLUMNS(j).InternalForce_lcase(LCASE_MAX)

                                StructureName = rstr
                                rstr = sr.ReadLine()

                                Dim s As String = LTrim(rstr)
                                astr = s.Split(New Char() {","c})

                                Dim n1 As Integer = Val(astr(0))
                                Dim n2 As Integer = Val(astr(1))

                                COLUMNS(j).InternalForce_lcase(jLCb3D).N_btm = Val(astr(2))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).Mx_btm = Val(astr(3))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).My_btm = Val(astr(4))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).Vx_btm = Val(astr(5))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).Vy_btm = Val(astr(6))

                                COLUMNS(j).InternalForce_lcase(jLCb3D).N_top = Val(astr(7))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).Mx_top = Val(astr(8))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).My_top = Val(astr(9))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).Vx_top = Val(astr(10))
                                COLUMNS(j).InternalForce_lcase(jLCb3D).Vy_top = Val(astr(11))

                                ' by_static receives field 2, the same value stored as N_btm.
                                COLUMNS(j).R_lcase(jLCb3D).by_static = Val(astr(2))
                            Next
                        Next

                        sr.Close()
                    End If
                End If

                If File.Exists(PathBRANORIOapp + "\column2.$") Then
                    If My.Computer.FileSystem.GetFileInfo(PathBRANORIOapp + "\column2.$").Length > 0 Then
                        sr2 = New StreamReader(PathBRANORIOapp + "\column2.$")
                        ' column2.$ follows the same layout as column1.$ but fills the combination
                        ' arrays.
                        For jLCb3D = 1 To ilcaseMax
                            rstr = sr2.ReadLine() 'this is line separator
                            rstr = sr2.ReadLine() 'this is line separator
                            rstr = sr2.ReadLine() 'this is line separator

                            For j = 1 To NCOL
                                ReDim Preserve COLUMNS(j).InternalForce_lcomb(LCASE_MAX)

                                StructureName = rstr
                                rstr = sr2.ReadLine()

                                Dim s As String = LTrim(rstr)
                                astr1 = s.Split(New Char() {","c})

                                Dim n1 As Integer = Val(astr1(0))
                                Dim n2 As Integer = Val(astr1(1))

                                COLUMNS(j).InternalForce_lcomb(jLCb3D).N_btm = Val(astr1(2))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).Mx_btm = Val(astr1(3))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).My_btm = Val(astr1(4))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).Vx_btm = Val(astr1(5))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).Vy_btm = Val(astr1(6))

                                COLUMNS(j).InternalForce_lcomb(jLCb3D).N_top = Val(astr1(7))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).Mx_top = Val(astr1(8))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).My_top = Val(astr1(9))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).Vx_top = Val(astr1(10))
                                COLUMNS(j).InternalForce_lcomb(jLCb3D).Vy_top = Val(astr1(11))

                                COLUMNS(j).R_lcomb(jLCb3D).by_static = Val(astr1(2))
                            Next
                        Next
                        sr2.Close()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Both readers are closed before rethrowing so their file handles are released. The
            ' original exception is replaced by a SystemException that carries only this message.
            If Not sr Is Nothing Then sr.Close()
            If Not sr2 Is Nothing Then sr2.Close()

            Throw New System.SystemException("Error reading columns static results")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the first line of w04f.$, splits it on runs of whitespace, and takes the third and
    ''' fourth fields as the counts. For example, "  1 2 12 20" gives 12 load cases and 20
    ''' combinations.
    ''' </summary>
    Private Sub GetMaxNumberOfLoadcasesAndLoadCombinations(ByRef nMaxLCase As Integer, ByRef nMaxLCombination As Integer)
        Dim rstr As String, sr As System.IO.StreamReader, nf As Integer

        nMaxLCase = 0
        nMaxLCombination = 0
        Dim astr() As String

        ' Both counts were already zeroed above, so a missing file yields 0 and 0.
        If Not System.IO.File.Exists(PathBRANORIOapp & "\w04f.$") Then Exit Sub

        nf = 0
        sr = New IO.StreamReader(PathBRANORIOapp & "\w04f.$")
        rstr = sr.ReadLine
        ' Without LTrim, leading spaces would make Regex.Split return an empty first element and
        ' shift every field by one.
        rstr = LTrim(rstr)
        astr = Regex.Split(rstr, "\s+")
        nMaxLCase = Val(astr(2))
        nMaxLCombination = Val(astr(3))
        sr.Close()
    End Sub

End Module
