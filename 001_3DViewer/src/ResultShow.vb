' Reads analysis result files and turns them into per-node values and colour contour meshes in the
' 3D viewport, looking for each file in a fixed series of folders. ReadNodalPointResults loads
' whole-model values into the LEVELS node arrays through ReadResultData_AllCases or
' ReadResultData_Envelope. The two GetResultData overloads fill the shared ResultData array, one
' for a single level and block, the other for the whole model. GenerateNoderesultFile calls the
' level overload for every level, load case and combination and writes nodalResults.$; ReadNodeRGB
' reads that file through GetMinMax to set MinV and MaxV, builds the CTRange bands with
' getColorRange, then reads it again to add coloured meshes on SurfaceLayer, which
' ClearColorSurfaceLayer removes. SetupFactors fills MULTP1, MULTP2 and UNITSM and has to run
' before results are scaled or formatted, and the last two methods fill the load case and
' combination combo boxes.
Imports _3D_Viewer.General
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.IO
Imports System.Text.RegularExpressions

Module ResultShow
    ''' <summary>
    ''' MinV and MaxV hold the bounds GetMinMax finds for the shown block. GetRegionColor uses them
    ''' for the end bands, and ReadNodeRGB scales them for the deflection legend. Both keep their
    ''' old values when GetMinMax exits early.
    ''' </summary>
    Public MinV As Single, MaxV As Single, MinVBackup As Single, MaxVBackup As Single
    ''' <summary>
    ''' NCTRange is the number of colour boundaries. CTRange is sized from it once, when the module
    ''' initialises, so changing NCTRange later does not change the array's bounds.
    ''' </summary>
    Public NCTRange As Int32 = 20
    ''' <summary>
    ''' Row k of CTRange holds a band boundary in column 1 and that boundary's colour, packed by
    ''' RGB, in column 2. Boundaries fall from the high value at row 1 to the low value at row
    ''' NCTRange; getColorRange fills neither row 0 nor column 0.
    ''' </summary>
    Public CTRange(NCTRange, 2) As Single
    ''' <summary>
    ''' SurfaceLayer is the viewport layer that ReadNodeRGB adds the contours to and
    ''' ClearColorSurfaceLayer empties; 0 turns clearing off.
    ''' </summary>
    Public SurfaceLayer As Int32 = 1
    Public ShowColorResults As Int32 = 0

    ''' <summary>
    ''' Clears v_envelope, v_loadcase and v_loadcombination for every node, then fills v_envelope
    ''' from env.$ for EnvelopeMx/EnvelopeMy or from steel.$ for Reoxx/Reoyy. Each file is looked
    ''' for in ResultFilePath, then in Path_VirtualProgramFolder; if neither has it, ierr is 99 and
    ''' the nodes keep the zeros just written. For any other iType only the clearing happens.
    ''' </summary>
    Public Sub ReadResultData_Envelope(iType As Int32, ByRef ierr As Int32, Optional topbtm As Int32 = 0) 'topbtm=0 gets max, topbtm=1 get min, topbtm=2 get all
        For i = 1 To NLEVEL()
            For n = 1 To LEVELS(i).NNode
                LEVELS(i).Nodes(n).result.v_envelope = 0.0
                For lc = 1 To LCASE_MAX
                    LEVELS(i).Nodes(n).result.v_loadcase(lc) = 0
                    LEVELS(i).Nodes(n).result.v_loadcombination(lc) = 0
                Next
            Next
        Next
        ierr = 0
        ' env.$ has one header line, then one comma-separated row per node. Column 0 is not read;
        ' columns 1 and 3 feed the maxima for Mx and My, and columns 2 and 4 the minima, as the
        ' topbtm branches below use them.
        If iType = ResultType.EnvelopeMx Or iType = ResultType.EnvelopeMy Then 'As required for enveloping surface reinforcement
            Dim fname As String = ""
            fname = ResultFilePath & "\env.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\env.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                sr.ReadLine()
                '######################################
                Form_EyeShot3D.ProgressBar1.Value = 0
                ' The file lists the top level first, so levels are walked from NLEVEL() down to
                ' 1. The progress step NLEVEL()-j+1 still counts up from 1 to NLEVEL().
                For j = NLEVEL() To 1 Step -1
                    ProgressBarUpdate(NLEVEL() - j + 1, NLEVEL(), Form_EyeShot3D.ProgressBar1)
                    For n = 1 To LEVELS(j).NNode
                        Dim line = LTrim(sr.ReadLine())
                        Dim delimiters() As Char = {","}
                        Dim words() As String = line.Split(delimiters)
                        ' topbtm 0 keeps only positive maxima: 5.2 stays 5.2, and -3.1 becomes 0.
                        If topbtm = 0 Then
                            If iType = ResultType.EnvelopeMx Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(1)))
                            If iType = ResultType.EnvelopeMy Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(3)))
                            If LEVELS(j).Nodes(n).result.v_envelope < 0 Then LEVELS(j).Nodes(n).result.v_envelope = 0
                        End If
                        ' topbtm 1 keeps only negative minima and flips their sign, so -12.5
                        ' becomes 12.5 and 3.0 becomes 0. The stored value cannot end up negative.
                        If topbtm = 1 Then
                            If iType = ResultType.EnvelopeMx Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(2)))
                            If iType = ResultType.EnvelopeMy Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(4)))
                            If LEVELS(j).Nodes(n).result.v_envelope > 0 Then LEVELS(j).Nodes(n).result.v_envelope = 0
                            LEVELS(j).Nodes(n).result.v_envelope = -LEVELS(j).Nodes(n).result.v_envelope
                        End If
                        ' topbtm 2 keeps the maximum column with its sign. Any topbtm other than
                        ' 0, 1 or 2 leaves v_envelope at 0.
                        If topbtm = 2 Then
                            If iType = ResultType.EnvelopeMx Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(1)))
                            If iType = ResultType.EnvelopeMy Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(3)))
                        End If
                    Next
                Next
            End Using
        End If
        ' steel.$ has the same header and row order as env.$. Values are multiplied by 1,000,000
        ' and not clamped, so 0.00045 becomes 450. topbtm 1 takes the bottom columns 2 and 4; any
        ' other topbtm, including 2, takes the top columns 1 and 3.
        If (iType = ResultType.Reoxx Or iType = ResultType.Reoyy) Then 'As required for enveloping steel reinforcement
            Dim fname As String = ""
            fname = ResultFilePath & "\steel.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\steel.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                sr.ReadLine()
                '######################################
                Form_EyeShot3D.ProgressBar1.Value = 0
                For j = NLEVEL() To 1 Step -1
                    ProgressBarUpdate(NLEVEL() - j + 1, NLEVEL(), Form_EyeShot3D.ProgressBar1)
                    For n = 1 To LEVELS(j).NNode
                        Dim line = LTrim(sr.ReadLine())
                        Dim delimiters() As Char = {","}
                        Dim words() As String = line.Split(delimiters)
                        If topbtm = 1 Then 'bottom reinforcement
                            If iType = ResultType.Reoxx Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(2)) * 1000000)
                            If iType = ResultType.Reoyy Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(4)) * 1000000)
                        Else 'top reinforcement
                            If iType = ResultType.Reoxx Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(1)) * 1000000)
                            If iType = ResultType.Reoyy Then LEVELS(j).Nodes(n).result.v_envelope = CSng(Val(words(3)) * 1000000)
                        End If
                    Next
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Clears v_loadcase and v_loadcombination (not v_envelope) for every node, then fills them
    ''' from a pair of files chosen by iType: the load-case file goes into v_loadcase and the
    ''' combination file into v_loadcombination. Each file holds LCASE_MAX blocks, and each block
    ''' has two header lines followed by one row per node of all levels, top level first. If the
    ''' second file is missing, ierr becomes 99 but the first file's values stay loaded.
    ''' </summary>
    Public Sub ReadResultData_AllCases(iType As Int32, ByRef ierr As Int32)
        ierr = 0
        For i = 1 To NLEVEL()
            For n = 1 To LEVELS(i).NNode
                For lc = 1 To LCASE_MAX
                    LEVELS(i).Nodes(n).result.v_loadcase(lc) = 0.0
                    LEVELS(i).Nodes(n).result.v_loadcombination(lc) = 0.0
                Next
            Next
        Next
        ierr = 0
        ' For deflections, the lookup goes on to Application.StartupPath as a third folder. Column
        ' and sign depend on programType: oxst takes column 3 negated, while ox_3d and fb_3d take
        ' column 1; any other programType leaves zeros. The value is scaled by MULTP1(UNITS). For
        ' example, oxst with -0.0042 and UNITS 0 (MULTP1 = 1000 per SetupFactors) gives 4.2.
        ' LongTermDeflections_EC then multiplies by Ig_to_Ieff_AVG.
        If iType = ResultType.Deflection Or iType = ResultType.LongTermDeflections_EC Then
            Dim fname As String = ""
            'Read Displace.txt
            fname = ResultFilePath & "\displ.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\displ.$"
                If System.IO.File.Exists(fname) = False Then
                    fname = Application.StartupPath & "\displ.$"
                    If System.IO.File.Exists(fname) = False Then
                        ierr = 99
                        Exit Sub
                    End If
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    ' The two header lines of the block are read and dropped before its node rows.
                    Dim line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    ' Node rows run from the top level down. The NNode counts must match the
                    ' file's rows, or every later block is read out of step.
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            If programType = myProgramType.oxst Then LEVELS(i).Nodes(n).result.v_loadcase(lc) = -Val(words(3)) * MULTP1(UNITS)
                            If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then LEVELS(i).Nodes(n).result.v_loadcase(lc) = Val(words(1)) * MULTP1(UNITS)
                            If iType = ResultType.LongTermDeflections_EC Then LEVELS(i).Nodes(n).result.v_loadcase(lc) = LEVELS(i).Nodes(n).result.v_loadcase(lc) * Ig_to_Ieff_AVG
                        Next
                    Next
                Next
            End Using


            'Read Displace combination.txt
            fname = ResultFilePath & "\displC.$"
            ' displC.$ has the same block layout, one block per combination, and follows the same
            ' column and scaling rules.
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\displC.$"
                If System.IO.File.Exists(fname) = False Then
                    fname = Application.StartupPath & "\displC.$"
                    If System.IO.File.Exists(fname) = False Then
                        ierr = 99
                        Exit Sub
                    End If
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            If programType = myProgramType.oxst Then LEVELS(i).Nodes(n).result.v_loadcombination(lc) = -Val(words(3)) * MULTP1(UNITS)
                            If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then LEVELS(i).Nodes(n).result.v_loadcombination(lc) = Val(words(1)) * MULTP1(UNITS)
                            If iType = ResultType.LongTermDeflections_EC Then LEVELS(i).Nodes(n).result.v_loadcombination(lc) = LEVELS(i).Nodes(n).result.v_loadcombination(lc) * Ig_to_Ieff_AVG
                        Next
                    Next
                Next
            End Using
        End If

        '###################################################################################
        If iType = ResultType.SoilPressure Then 'As required for contact pressures
            ' Soil pressures come from column 1, stored unscaled and with the sign as read.
            ' soilp1.$ feeds load cases and soilp2.$ feeds combinations, and each is searched in
            ' three folders.
            Dim fname As String
            fname = ResultFilePath & "\soilp1.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\soilp1.$"
                If System.IO.File.Exists(fname) = False Then
                    fname = Application.StartupPath & "\soilp1.$"
                    If System.IO.File.Exists(fname) = False Then
                        ierr = 99
                        Exit Sub
                    End If
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            LEVELS(i).Nodes(n).result.v_loadcase(lc) = Val(words(1))
                        Next
                    Next
                Next
            End Using
            fname = ResultFilePath & "\soilp2.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\soilp2.$"
                If System.IO.File.Exists(fname) = False Then
                    fname = Application.StartupPath & "\soilp2.$"
                    If System.IO.File.Exists(fname) = False Then
                        ierr = 99
                        Exit Sub
                    End If
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            LEVELS(i).Nodes(n).result.v_loadcombination(lc) = Val(words(1))
                        Next
                    Next
                Next
            End Using
        End If
        '###########################################################################################
        If iType = ResultType.Mxx Or iType = ResultType.Myy Or iType = ResultType.Mxy Then
            ' Moments are looked for in two folders only. Column 1, 2 or 3 gives Mxx, Myy or Mxy,
            ' and the value is stored with its sign reversed, so 8.0 in the file becomes -8.0.
            Dim fname As String = ""
            fname = ResultFilePath & "\smom1.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\smom1.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line As String = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            Dim S As Single
                            If iType = ResultType.Mxx Then S = CSng(Val(words(1)))
                            If iType = ResultType.Myy Then S = CSng(Val(words(2)))
                            If iType = ResultType.Mxy Then S = CSng(Val(words(3)))
                            LEVELS(i).Nodes(n).result.v_loadcase(lc) = -S
                        Next
                    Next
                Next
            End Using

            fname = ResultFilePath & "\smom2.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\smom2.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line As String = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            Dim S As Single
                            If iType = ResultType.Mxx Then S = CSng(Val(words(1)))
                            If iType = ResultType.Myy Then S = CSng(Val(words(2)))
                            If iType = ResultType.Mxy Then S = CSng(Val(words(3)))
                            LEVELS(i).Nodes(n).result.v_loadcombination(lc) = -S
                        Next
                    Next
                Next
            End Using
        End If
        '###########################################################################################
        If iType = ResultType.inplane_sigmaX Or iType = ResultType.inplane_sigmaY Or iType = ResultType.inplane_tauXY Then
            ' In-plane stresses: column 1, 2 or 3 gives sigmaX, sigmaY or tauXY, and S1 is stored
            ' unchanged. sStr1.$ feeds load cases and sStr2.$ feeds combinations, each searched in
            ' two folders.
            Dim S1, S2 As Single
            S1 = 0.0 : S2 = 0.0
            Dim fname As String = ""
            fname = ResultFilePath & "\sStr1.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\sStr1.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line As String = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            If iType = ResultType.inplane_sigmaX Then S1 = CSng(Val(words(1)))
                            If iType = ResultType.inplane_sigmaY Then S1 = CSng(Val(words(2)))
                            If iType = ResultType.inplane_tauXY Then S1 = CSng(Val(words(3)))
                            S2 = 0.0
                            Dim sigmaX As Single = 0.0
                            If RESULTS = ResultType.inplane_sigmaX Or RESULTS = ResultType.inplane_sigmaY Or RESULTS = ResultType.inplane_tauXY Then
                                sigmaX = CSng(Val(words(4)))
                            End If
                            S2 = S1 * sigmaX
                            Dim S1c As String = S1.ToString(UNITSM(4, UNITS))
                            Dim S2c As String = S2.ToString(UNITSM(4, UNITS))
                            LEVELS(i).Nodes(n).result.v_loadcase(lc) = S1
                        Next
                    Next
                Next
            End Using

            fname = ResultFilePath & "\sStr2.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\sStr2.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Form_EyeShot3D.ProgressBar1.Value = 0
                For lc = 1 To LCASE_MAX
                    ProgressBarUpdate(lc, LCASE_MAX, Form_EyeShot3D.ProgressBar1)
                    Dim line As String = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For i = NLEVEL() To 1 Step -1
                        For n = 1 To LEVELS(i).NNode
                            line = LTrim(sr.ReadLine())
                            Dim delimiters() As Char = {","}
                            Dim words() As String = line.Split(delimiters)
                            If iType = ResultType.inplane_sigmaX Then S1 = CSng(Val(words(1)))
                            If iType = ResultType.inplane_sigmaY Then S1 = CSng(Val(words(2)))
                            If iType = ResultType.inplane_tauXY Then S1 = CSng(Val(words(3)))
                            S2 = 0.0
                            Dim sigmaX As Single = 0.0
                            If RESULTS = ResultType.inplane_sigmaX Or RESULTS = ResultType.inplane_sigmaY Or RESULTS = ResultType.inplane_tauXY Then
                                sigmaX = CSng(Val(words(4)))
                            End If
                            S2 = S1 * sigmaX
                            Dim S1c As String = S1.ToString(UNITSM(4, UNITS))
                            Dim S2c As String = S2.ToString(UNITSM(4, UNITS))
                            LEVELS(i).Nodes(n).result.v_loadcombination(lc) = S1
                        Next
                    Next
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Fills ResultData(1..NNode) for one level and one block. lc_Or_lcombine 0 picks the load-case
    ''' file and any other value picks the combination file; index is the 0-based block number. With
    ''' LevelNumber left at 0, LEVELS(0) is used. Files are looked for in PathBRANORIOapp first,
    ''' then Path_VirtualProgramFolder, and for deflections also Application.StartupPath. A miss
    ''' sets ierr to 99 and leaves ResultData zeroed.
    ''' </summary>
    Public Sub GetResultData(iType As Int32, lc_Or_lcombine As Int32, index As Int32, ByRef ierr As Int32, Optional LevelNumber As Int32 = 0)
        Dim fname As String = ""
        Dim levelNo As Int32 = 0
        If LevelNumber > 0 Then levelNo = LevelNumber
        ' totalNodes is the row count of one whole block across all levels, used to step over
        ' earlier blocks.
        Dim totalNodes = 0
        Dim i As Int32
        For i = 1 To NLEVEL()
            totalNodes = totalNodes + LEVELS(i).NNode
        Next
        If Not ResultData Is Nothing Then
            Array.Clear(ResultData, 0, ResultData.Length)
        End If
        ' ReDim without Preserve gives a new zeroed array with indices 0 to NNode; slot 0 is not
        ' written.
        ReDim ResultData(LEVELS(levelNo).NNode)
        ierr = 0
        ' The long-term TS file has one header line and one set of rows, so lc_Or_lcombine and
        ' index are not used. Rows before the level's first node are skipped, then column 1 is
        ' negated and scaled by MULTP1(UNITS).
        If iType = ResultType.LongTermDeflections_TS Then
            fname = PathBRANORIOapp & "\displc_longterm_TS.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\displc_longterm_TS.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Dim line = sr.ReadLine()
                For j = 1 To LEVELS(levelNo).StartingNodalPointNo - 1
                    line = sr.ReadLine()
                Next
                For j = 1 To LEVELS(levelNo).NNode
                    line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    ResultData(j) = -Val(words(1)) * MULTP1(UNITS)
                Next
            End Using
        End If
        ' Here the search starts at PathBRANORIOapp rather than ResultFilePath.
        If iType = ResultType.Deflection Or iType = ResultType.LongTermDeflections_EC Then
            'Read displ.txt
            If lc_Or_lcombine = 0 Then
                fname = PathBRANORIOapp & "\displ.$"
            Else
                fname = PathBRANORIOapp & "\displC.$"
            End If
            ' targetLCLCP1 is the 1-based block number, and each earlier block is skipped as 2
            ' header lines plus totalNodes rows. For example, index 2 with totalNodes 300 skips
            ' 604 lines, then this block's 2 headers, then StartingNodalPointNo-1 rows. With
            ' StartingNodalPointNo 101 and NNode 100, the rows read are 101 to 200 of the third
            ' block.
            Dim targetLCLCP1 As Int32 = index + 1
            If System.IO.File.Exists(fname) = False Then
                If lc_Or_lcombine = 0 Then
                    fname = Path_VirtualProgramFolder & "\displ.$"
                Else
                    fname = Path_VirtualProgramFolder & "\displC.$"
                End If
                If System.IO.File.Exists(fname) = False Then
                    If lc_Or_lcombine = 0 Then
                        fname = Application.StartupPath & "\displ.$"
                    Else
                        fname = Application.StartupPath & "\displC.$"
                    End If
                    If System.IO.File.Exists(fname) = False Then
                        ierr = 99
                        Exit Sub
                    End If
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                For j = 1 To targetLCLCP1 - 1
                    Dim line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For k = 1 To totalNodes
                        line = LTrim(sr.ReadLine())
                    Next
                Next
                Dim line1 = LTrim(sr.ReadLine())
                line1 = LTrim(sr.ReadLine())
                For j = 1 To LEVELS(levelNo).StartingNodalPointNo - 1
                    sr.ReadLine()
                Next
                For j = 1 To LEVELS(levelNo).NNode
                    Dim line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    ' Unlike ReadResultData_AllCases, column 3 negated is used whatever
                    ' programType is.
                    ResultData(j) = -Val(words(3)) * MULTP1(UNITS)
                    If iType = ResultType.LongTermDeflections_EC Then 'deflections for dynamic analysis
                        ResultData(j) = ResultData(j) * Ig_to_Ieff_AVG
                    End If
                Next
            End Using
        End If
        '###################################################################################
        If iType = ResultType.SoilPressure Then 'As required for contact pressures
            Dim line As String = ""
            fname = ""
            If lc_Or_lcombine = 0 Then
                fname = PathBRANORIOapp & "\soilp1.$"
            Else
                fname = PathBRANORIOapp & "\soilp2.$"
            End If
            ' Soil pressures use the same block positioning as deflections but search only two
            ' folders; column 1 is stored as read.
            Dim targetLCLCP1 As Int32 = index + 1
            If System.IO.File.Exists(fname) = False Then
                If lc_Or_lcombine = 0 Then
                    fname = Path_VirtualProgramFolder & "\soilp1.$"
                Else
                    fname = Path_VirtualProgramFolder & "\soilp2.$"
                End If
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                For j = 1 To targetLCLCP1 - 1
                    line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For k = 1 To totalNodes
                        line = LTrim(sr.ReadLine())
                    Next
                Next
                line = LTrim(sr.ReadLine())
                line = LTrim(sr.ReadLine())
                For j = 1 To LEVELS(levelNo).StartingNodalPointNo - 1
                    sr.ReadLine()
                Next
                For j = 1 To LEVELS(levelNo).NNode
                    line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    Dim S As Single = CSng(Val(words(1)))
                    ResultData(j) = S
                Next
            End Using
        End If
        '###########################################################################################
        If iType = ResultType.Mxx Or iType = ResultType.Myy Or iType = ResultType.Mxy Then
            Dim line As String = ""
            Dim fname1 As String = ""
            If lc_Or_lcombine = 0 Then
                fname1 = PathBRANORIOapp & "\smom1.$"
            Else
                fname1 = PathBRANORIOapp & "\smom2.$"
            End If
            ' Moments use the same block positioning and the same column choice as
            ' ReadResultData_AllCases.
            Dim targetLCLCP1 As Int32 = index + 1
            If System.IO.File.Exists(fname1) = False Then
                If lc_Or_lcombine = 0 Then
                    fname1 = Path_VirtualProgramFolder & "\smom1.$"
                Else
                    fname1 = Path_VirtualProgramFolder & "\smom2.$"
                End If
                If System.IO.File.Exists(fname1) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname1)
                For j = 1 To targetLCLCP1 - 1
                    line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For k = 1 To totalNodes
                        line = LTrim(sr.ReadLine())
                    Next
                Next
                line = LTrim(sr.ReadLine())
                line = LTrim(sr.ReadLine())
                For j = 1 To LEVELS(levelNo).StartingNodalPointNo - 1
                    sr.ReadLine()
                Next
                For j = 1 To LEVELS(levelNo).NNode
                    line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    Dim S As Single
                    If iType = ResultType.Mxx Then S = CSng(Val(words(1)))
                    If iType = ResultType.Myy Then S = CSng(Val(words(2)))
                    If iType = ResultType.Mxy Then S = CSng(Val(words(3)))
                    ' The sign is reversed here as in ReadResultData_AllCases, so both paths give
                    ' nodalResults.$ and the node arrays the same sign.
                    ResultData(j) = -S
                Next
            End Using
        End If
        '###########################################################################################
        If iType = ResultType.inplane_sigmaX Or iType = ResultType.inplane_sigmaY Or iType = ResultType.inplane_tauXY Then
            Dim line As String = ""
            Dim S1, S2 As Single
            S1 = 0.0 : S2 = 0.0
            Dim fname1 As String = ""
            If lc_Or_lcombine = 0 Then
                fname1 = PathBRANORIOapp & "\sStr1.$"
            Else
                fname1 = PathBRANORIOapp & "\sStr2.$"
            End If
            ' In-plane stresses use the same block positioning; the column picked by iType goes
            ' into ResultData as S1.
            Dim targetLCLCP1 As Int32 = index + 1
            If System.IO.File.Exists(fname1) = False Then
                If lc_Or_lcombine = 0 Then
                    fname1 = Path_VirtualProgramFolder & "\sStr1.$"
                Else
                    fname1 = Path_VirtualProgramFolder & "\sStr2.$"
                End If
                If System.IO.File.Exists(fname1) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname1)
                For j = 1 To targetLCLCP1 - 1
                    line = LTrim(sr.ReadLine())
                    line = LTrim(sr.ReadLine())
                    For k = 1 To totalNodes
                        line = LTrim(sr.ReadLine())
                    Next
                Next
                line = LTrim(sr.ReadLine())
                line = LTrim(sr.ReadLine())
                For j = 1 To LEVELS(levelNo).StartingNodalPointNo - 1
                    sr.ReadLine()
                Next
                For j = 1 To LEVELS(levelNo).NNode
                    line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    If iType = ResultType.inplane_sigmaX Then S1 = CSng(Val(words(1)))
                    If iType = ResultType.inplane_sigmaY Then S1 = CSng(Val(words(2)))
                    If iType = ResultType.inplane_tauXY Then S1 = CSng(Val(words(3)))
                    S2 = 0.0
                    Dim sigmaX As Single = 0.0
                    If RESULTS = ResultType.inplane_sigmaX Or RESULTS = ResultType.inplane_sigmaY Or RESULTS = ResultType.inplane_tauXY Then
                        sigmaX = CSng(Val(words(4)))
                    End If
                    S2 = S1 * sigmaX
                    Dim S1c As String = S1.ToString(UNITSM(4, UNITS))
                    Dim S2c As String = S2.ToString(UNITSM(4, UNITS))
                    ResultData(j) = S1
                Next
            End Using
        End If
        '###########################################################################################
        If iType = ResultType.ModeShape Then
            ' eigen1 has five header lines, then one row for each node of the whole model, not
            ' just one level, so rows before this level's first node are skipped as above.
            Dim fname1 As String
            ' Only the first mode shape file is read, and lc_Or_lcombine and index are not used,
            ' so every block GenerateNoderesultFile writes for ModeShape holds the same values.
            fname1 = PathBRANORIOapp & "\eigen1.$" 'first mode shape
            If System.IO.File.Exists(fname1) = False Then
                fname1 = Path_VirtualProgramFolder & "\eigen1.$"
                If System.IO.File.Exists(fname1) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname1)
                Dim line As String = ""
                line = LTrim(sr.ReadLine()) 'Mode shape no
                line = LTrim(sr.ReadLine()) 'Time
                line = LTrim(sr.ReadLine()) 'wy
                line = LTrim(sr.ReadLine()) 'wx
                line = LTrim(sr.ReadLine()) 'Th
                For i = 1 To LEVELS(levelNo).StartingNodalPointNo - 1
                    sr.ReadLine()
                Next
                For i = 1 To LEVELS(levelNo).NNode
                    line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    ResultData(i) = Val(words(1)) 'Translation parallel to z-axis
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Whole-model overload: fills ResultData(1..NNODE) from one envelope or reinforcement file,
    ''' looking first in Application.StartupPath and then in Path_VirtualProgramFolder. It does not
    ''' resize ResultData, so the array must already hold at least NNODE+1 entries. topbtm follows
    ''' the same rules as in ReadResultData_Envelope.
    ''' </summary>
    Public Sub GetResultData(iType As Int32, ByRef ierr As Int32, Optional topbtm As Int32 = 0) 'topbtm=0 gets max, 1 gets min
        If Not ResultData Is Nothing Then
            Array.Clear(ResultData, 0, ResultData.Length)
        End If
        ierr = 0
        If iType = ResultType.EnvelopeMx Or iType = ResultType.EnvelopeMy Then 'As required for enveloping surface reinforcement
            Dim fname As String = ""
            fname = Application.StartupPath & "\env.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\env.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                sr.ReadLine()
                ' Rows are taken in file order from 1 to NNODE, without the top-level-first walk
                ' of ReadResultData_Envelope.
                For j = 1 To NNODE
                    Dim line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    If topbtm = 0 Then
                        If iType = ResultType.EnvelopeMx Then ResultData(j) = CSng(Val(words(1)))
                        If iType = ResultType.EnvelopeMy Then ResultData(j) = CSng(Val(words(3)))
                        If ResultData(j) < 0 Then ResultData(j) = 0
                    End If
                    If topbtm = 1 Then
                        If iType = ResultType.EnvelopeMx Then ResultData(j) = CSng(Val(words(2)))
                        If iType = ResultType.EnvelopeMy Then ResultData(j) = CSng(Val(words(4)))
                        If ResultData(j) > 0 Then ResultData(j) = 0
                        ResultData(j) = -ResultData(j)
                    End If
                    If topbtm = 2 Then
                        If iType = ResultType.EnvelopeMx Then ResultData(j) = CSng(Val(words(1)))
                        If iType = ResultType.EnvelopeMy Then ResultData(j) = CSng(Val(words(3)))
                    End If
                Next
            End Using
        End If
        If iType = ResultType.Reoxx Or iType = ResultType.Reoyy Then 'As required for enveloping steel reinforcement
            Dim fname As String = ""
            fname = Application.StartupPath & "\steel.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\steel.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                sr.ReadLine()
                For j = 1 To NNODE
                    Dim line = LTrim(sr.ReadLine())
                    Dim delimiters() As Char = {","}
                    Dim words() As String = line.Split(delimiters)
                    If topbtm = 1 Then 'bottom reinforcement
                        If iType = ResultType.Reoxx Then ResultData(j) = CSng(Val(words(2)) * 1000000)
                        If iType = ResultType.Reoyy Then ResultData(j) = CSng(Val(words(4)) * 1000000)
                    Else 'top reinforcement
                        If iType = ResultType.Reoxx Then ResultData(j) = CSng(Val(words(1)) * 1000000)
                        If iType = ResultType.Reoyy Then ResultData(j) = CSng(Val(words(3)) * 1000000)
                    End If
                Next
            End Using
        End If
        ' EC2_slab4.$ has whitespace-separated columns, and no header line is skipped. The level
        ' comes from LevelComboINDEX, where levelNo = NLEVEL() - SelectedIndex; with 5 levels,
        ' index 1 gives level 4. Rows before that level's first node are skipped. topbtm 1 reads
        ' columns 1 and 3, any other value reads columns 2 and 4, all unscaled.
        If iType = ResultType.Reoxx_EC Or iType = ResultType.Reoyy_EC Then 'As required for presenting concrete efw results (Permanent loads)
            Dim fname As String = ""
            fname = Application.StartupPath & "\EC2_slab4.$"
            If System.IO.File.Exists(fname) = False Then
                fname = Path_VirtualProgramFolder & "\EC2_slab4.$"
                If System.IO.File.Exists(fname) = False Then
                    ierr = 99
                    Exit Sub
                End If
            End If
            Using sr As StreamReader = New StreamReader(fname)
                Dim levelNo As Int32 = NLEVEL() - LevelComboINDEX.SelectedIndex
                Dim startNodeNo As Int32 = LEVELS(levelNo).StartingNodalPointNo
                For i = 1 To startNodeNo - 1
                    sr.ReadLine()
                Next
                For n = 1 To NNODE
                    Dim line = (LTrim(sr.ReadLine()))
                    Dim aStr() As String
                    ' Trimming before the split keeps leading spaces from turning into an empty
                    ' first field, so aStr(0) is the first value on the line.
                    aStr = Regex.Split(Trim(line), "\s+")
                    If topbtm = 1 Then
                        If iType = ResultType.Reoxx_EC Then ResultData(n) = CSng(Val(aStr(1)))
                        If iType = ResultType.Reoyy_EC Then ResultData(n) = CSng(Val(aStr(3)))
                    Else
                        If iType = ResultType.Reoxx_EC Then ResultData(n) = CSng(Val(aStr(2)))
                        If iType = ResultType.Reoyy_EC Then ResultData(n) = CSng(Val(aStr(4)))
                    End If
                Next
            End Using
        End If
        ' The TS file name carries the two-digit LevelComboINDEX, so index 3 gives steelTS03.$.
        ' The design-code test is made for any iType, but the file is only read for Reoxx_TS and
        ' Reoyy_TS.
        If DCODE = DesignCode.TS_TDY Then
            Dim index = LevelComboINDEX.SelectedIndex
            Dim fname1 As String = Application.StartupPath & "\steelTS" & index.ToString("00") & ".$"
            If iType = ResultType.Reoxx_TS Or iType = ResultType.Reoyy_TS Then
                Dim fname As String = ""
                fname = fname1
                If System.IO.File.Exists(fname) = False Then
                    fname = Path_VirtualProgramFolder & "\steelTS" & index.ToString("00") & ".$"
                    If System.IO.File.Exists(fname) = False Then
                        ierr = 99
                        Exit Sub
                    End If
                End If
                Using sr As StreamReader = New StreamReader(fname)
                    sr.ReadLine()
                    For n = 1 To NNODE
                        Dim line = LTrim(sr.ReadLine())
                        Dim words() As String = Trim(line).Split(",")
                        ' The 77777 test looks at column 2 for both directions and both faces, and
                        ' that value is stored unscaled. Other rows follow the steel.$ rules with
                        ' the factor 1,000,000.
                        If Val(words(2)) = 77777 Then 'constant earth retaing wall' moment/no reinforcement
                            ResultData(n) = CSng(Val(words(2)))
                        Else
                            If topbtm = 1 Then
                                If iType = ResultType.Reoxx_TS Then ResultData(n) = CSng(Val(words(2)) * 1000000)
                                If iType = ResultType.Reoyy_TS Then ResultData(n) = CSng(Val(words(4)) * 1000000)
                            Else
                                If iType = ResultType.Reoxx_TS Then ResultData(n) = CSng(Val(words(1)) * 1000000)
                                If iType = ResultType.Reoyy_TS Then ResultData(n) = CSng(Val(words(3)) * 1000000)
                            End If
                        End If
                    Next
                End Using
            End If
        End If
        For n = 1 To NNODE
            ResultData(n) = ResultData(n) * 1.0#
        Next
    End Sub

    ''' <summary>
    ''' Fills the per-unit-system tables indexed by UNITS (0, 1 or 2). In each system MULTP2 is the
    ''' square of MULTP1: 1000 and 1,000,000; 12 and 144; 100 and 10,000. UNITSM(k, u) holds .NET
    ''' numeric format strings, so UNITSM(4, 0) = "0.0" formats 12.345 as "12.3".
    ''' </summary>
    Sub SetupFactors()
        'varies depending on the units
        MULTP1(0) = 1000
        MULTP2(0) = 1000000
        MULTP1(1) = 12 '12 to get ft and 12^2 to get ft^2
        MULTP2(1) = 12 * 12
        MULTP1(2) = 100
        MULTP2(2) = 10000
        '#################################################################################
        UNITSM(1, 0) = "0.00"     'LENGTH/SECTION dimensions (m)
        UNITSM(2, 0) = "0.000"    'Moment of inertia MMT/LEN2 - displacements(m)
        UNITSM(3, 0) = "0" 'Concrete strains (mm/m) etc
        UNITSM(4, 0) = "0.0"  'Steel & stirrup stresses (MPA)
        UNITSM(5, 0) = "0.0"   'Section Stresses (KN/m)
        UNITSM(6, 0) = "0.0" 'section Moments
        UNITSM(7, 0) = "0" 'Section shear forces (KN/m)
        UNITSM(8, 0) = "0.000" 'Reactions/column moments (KNm)
        UNITSM(9, 0) = "0.00" 'Reactions/column moments (KNm)
        UNITSM(10, 0) = "0.00" 'Reactions/column moments (KNm)
        UNITSM(11, 0) = "0.0" 'Torsion (KNm)
        UNITSM(12, 0) = "0"   'Span Loading  
        UNITSM(13, 0) = "0.0"   'Shears demand/capacities
        ' Leading '#' placeholders add no padding, so 1234.56 formats as "1234.6".
        UNITSM(14, 0) = "########0.0" 'Reinforcement mm2
        UNITSM(15, 0) = "0" 'Stresses?
        '
        UNITSM(1, 1) = "0.00"     'LENGTH/SECTION dimensions (ft)
        UNITSM(2, 1) = "0.000"    'Moment of inertia (ft^4)
        UNITSM(3, 1) = "0.0" 'Strains % - bar size (mm)
        UNITSM(4, 1) = "0.0"  'Steel & stirrup stresses (ksi)
        UNITSM(5, 1) = "0.0"   'Section Stresses (psf)
        UNITSM(6, 1) = "0"
        UNITSM(7, 1) = "0" 'Section forces (KIPS/FT)
        UNITSM(8, 1) = "0" 'Moments (Kft)
        UNITSM(9, 1) = "0.00" 'Reactions/column moments (Kft)
        UNITSM(10, 1) = "0.00" 'Reactions/column moments (Kft)
        UNITSM(11, 1) = "0.00" 'Torsion (Kft)
        UNITSM(12, 1) = "0.000"   'Span Loading (lb/ft)
        UNITSM(13, 1) = "0.0"   'Shears demand/capacities
        UNITSM(14, 1) = "#######0.00" 'Reinforcement in2 (per ft)
        UNITSM(15, 1) = "0.0" 'Stresses (psf)
        '#################################################################################
        UNITSM(1, 2) = "0.00"     'LENGTH/SECTION dimensions (m)
        UNITSM(2, 2) = "0.000"    'Moment of inertia (mm^4?) - displacements(m)
        UNITSM(3, 2) = "0"
        UNITSM(4, 2) = "0" 'Steel & stirrup stresses (MPA)
        UNITSM(5, 2) = "0" 'Section Stresses (KN/m)
        UNITSM(6, 2) = "0" 'moments (KNm)
        UNITSM(7, 2) = "0" 'Section forces (KN/m)
        UNITSM(8, 2) = "0" 'Reactions/column moments (KNm)
        UNITSM(9, 2) = "0" 'Reactions/column moments (KNm)
        UNITSM(10, 2) = "0" 'Reactions/column moments (KNm)
        UNITSM(11, 2) = "0.00" 'Torsion (KNm)
        UNITSM(12, 2) = "0"  'Span loading (N/m or KN/m)
        UNITSM(13, 2) = "0.00"  'Reint/capacities
        UNITSM(14, 2) = "##########0"    'Reinf (mm2)
        UNITSM(15, 2) = "0"
    End Sub


    ''' <summary>
    ''' Loads the in-memory node results for one result type. The case and combination types go
    ''' through ReadResultData_AllCases, and the envelope and steel types through
    ''' ReadResultData_Envelope. LongTermDeflections_TS passes the first test, but
    ''' ReadResultData_AllCases has no branch for it, so its arrays are only cleared. Errors from
    ''' either reader are not passed on.
    ''' </summary>
    Public Sub ReadNodalPointResults(iResult As ResultType)
        'As required for nodal point results Shell elements
        If iResult = ResultType.Deflection OrElse iResult = ResultType.LongTermDeflections_EC OrElse iResult = ResultType.LongTermDeflections_TS OrElse iResult = ResultType.SoilPressure OrElse iResult = ResultType.Mxx OrElse iResult = ResultType.Myy OrElse iResult = ResultType.Mxy OrElse iResult = ResultType.inplane_sigmaX OrElse iResult = ResultType.inplane_sigmaY OrElse iResult = ResultType.inplane_tauXY Then
            Dim ierr As Int32 = 0
            ReadResultData_AllCases(iResult, ierr)
        End If
        ' topbtm = 0 selects the maximum fields in ReadResultData_Envelope.
        Dim topbtm As Int32 = 0
        If iResult = ResultType.EnvelopeMx OrElse iResult = ResultType.EnvelopeMy OrElse iResult = ResultType.Reoxx OrElse iResult = ResultType.Reoyy Then
            Dim ierr As Int32 = 0
            ' Each ReadResultData_Envelope call clears and reloads all levels by itself, so every
            ' pass of this loop ends with the same data.
            For i = 1 To NLEVEL()
                ReadResultData_Envelope(iResult, ierr, topbtm)
                If ierr <> 0 Then
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes nodalResults.$, which GetMinMax and ReadNodeRGB read back. Each level starts with a
    ''' "Level i: name &amp;&amp;   Node number = N" line. Then for each l from 1 to LCASE_MAX comes
    ''' a "Load Case l" header with its values, followed by the same for "Load Combination l".
    ''' Values are comma-separated, 20 per line, with '.' as the decimal separator whatever the
    ''' culture, as Val reads them back.
    ''' </summary>
    Public Sub GenerateNoderesultFile(iResult As ResultType)
        ' Only the types the level-aware GetResultData handles are written, and any earlier
        ' nodalResults.$ is deleted before writing starts.
        If iResult = ResultType.Deflection OrElse iResult = ResultType.LongTermDeflections_EC OrElse iResult = ResultType.LongTermDeflections_TS OrElse iResult = ResultType.SoilPressure OrElse iResult = ResultType.Mxx OrElse iResult = ResultType.Myy OrElse iResult = ResultType.Mxy OrElse iResult = ResultType.inplane_sigmaX OrElse iResult = ResultType.inplane_sigmaY OrElse iResult = ResultType.inplane_tauXY OrElse iResult = ResultType.ModeShape Then
            Dim filePath As String = PathBRANORIOapp & "\nodalResults.$"
            If System.IO.File.Exists(filePath) = True Then
                System.IO.File.Delete(filePath)
            End If
            ' Any exception is swallowed and a partly written file is deleted, so no partial results
            ' are shown. The old file has already been deleted either way.
            Try
                ' Create or overwrite the file. 
                Using sw As StreamWriter = New StreamWriter(filePath)
                    For i = 1 To NLEVEL()
                        ' This local NNODE is the level's node count and hides the module-wide
                        ' NNODE inside the loop.
                        Dim NNODE As Int32 = LEVELS(i).NNode
                        sw.WriteLine("Level " & i.ToString & ": " & LEVELS(i).Name & " &&   Node number = " & NNODE.ToString)

                        Dim line As String
                        Dim l As Int32
                        Dim ierr As Int32 = 0
                        Dim lc As Int32 = 0
                        For l = 1 To LCASE_MAX
                            sw.WriteLine("Load Case " & l.ToString)
                            ' GetResultData gets the level number, lc 0 and the 0-based index l -
                            ' 1. If it fails, the block keeps its header but no value lines, and
                            ' the readers' value loops stop at the next header line.
                            GetResultData(iResult, lc, l - 1, ierr, i)
                            If ierr = 0 Then
                                line = ""
                                Dim p As Int32
                                For p = 1 To NNODE
                                    ' Every 20th value ends a line without a trailing comma, and
                                    ' the other values get one. With 45 nodes the lines hold 20,
                                    ' 20 and 5 values; with 40 nodes the buffer is empty after the
                                    ' 40th value, so no extra line is written.
                                    If p Mod 20 = 0 Then
                                        line += ResultData(p).ToString(Globalization.CultureInfo.InvariantCulture)
                                        sw.WriteLine(line)
                                        line = ""
                                    Else
                                        line = line & ResultData(p).ToString(Globalization.CultureInfo.InvariantCulture)
                                        line = line & ","
                                    End If
                                Next
                                If line <> "" Then
                                    ' The leftover buffer ends in a comma, which is removed before
                                    ' writing.
                                    line = line.Remove(line.Length - 1, 1)
                                    sw.WriteLine(line)
                                End If
                            End If
                        Next
                        ' lc = 1 switches GetResultData to the combination files for the second
                        ' set of blocks.
                        lc = 1
                        For l = 1 To LCASE_MAX
                            sw.WriteLine("Load Combination " & l.ToString)
                            GetResultData(iResult, lc, l - 1, ierr, i)
                            If ierr = 0 Then
                                line = ""
                                For p = 1 To NNODE
                                    If p Mod 20 = 0 Then
                                        line += ResultData(p).ToString(Globalization.CultureInfo.InvariantCulture)
                                        sw.WriteLine(line)
                                        line = ""
                                    Else
                                        line = line & ResultData(p).ToString(Globalization.CultureInfo.InvariantCulture)
                                        line = line & ","
                                    End If
                                Next
                                If line <> "" Then
                                    line = line.Remove(line.Length - 1, 1)
                                    sw.WriteLine(line)
                                End If
                            End If
                        Next
                    Next
                End Using
            Catch ex As Exception
                If System.IO.File.Exists(filePath) Then System.IO.File.Delete(filePath)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Reads nodalResults.$ and collects, from every level, the values of the block numbered
    ''' loadcaseNumber. That block is in the case section when loadpatternType is 0 and in the
    ''' combination section otherwise; the number is 1-based, as GenerateNoderesultFile writes it.
    ''' Each value is divided by 1000, and min and max are set from the list. If the file is missing
    ''' or a read fails, min and max keep their previous values.
    ''' </summary>
    Private Sub GetMinMax(iResult As ResultType, loadpatternType As Int32, loadcaseNumber As Int32, ByRef min As Single, ByRef max As Single)
        Dim strPath As String = PathBRANORIOapp & "\nodalResults.$"
        If System.IO.File.Exists(strPath) = False Then Exit Sub
        Dim myList As New List(Of Single)
        Try
            Using sr As StreamReader = New StreamReader(strPath)
                Dim aline As String = ""
                For storey = 1 To NLEVEL()
                    ' The header may be in aline already: an empty last combination ends at it.
                    Do 'Level 1: Level 1 &&   Node number = 126
                        If Not aline.StartsWith("Level " & storey & ":") Then aline = sr.ReadLine()
                        If sr.EndOfStream = True Then Exit Do
                        If aline.StartsWith("Level") Then
                            Dim TotalWords() As String
                            Dim delimiters() As Char = {":"}
                            TotalWords = aline.Split(delimiters)
                            ' The text before ':' is split on whitespace, so "Level 3: ..." gives
                            ' "Level" and "3", and that number is compared with storey.
                            TotalWords = Regex.Split(TotalWords(0), "\s+")
                            If Val(TotalWords(1)) = storey Then Exit Do
                        End If
                    Loop While True
                    Dim S As Single
                    If loadpatternType = 0 Then
                        ' Each pass reads on to the next line starting with "Load". Only the "Load
                        ' Case" prefix is stripped; a "Load Combination" line keeps its text, so
                        ' Val reads 0 and cannot match a loadcaseNumber of 1 or more.
                        For lc = 1 To LCASE_MAX
                            Do
                                aline = sr.ReadLine()
                            Loop Until aline.StartsWith("Load")
                            If Trim(aline).StartsWith("Load Case") Then
                                aline = aline.Remove(0, "Load Case".Length)
                            End If
                            ' Values are read until the level's NNode have been counted or a
                            ' "Load" line appears; with NNode 45, three lines bring j to 20, 40
                            ' and 45. Exit For then leaves the reader just past this block, and
                            ' the next storey's header search starts there.
                            If Val(aline) = loadcaseNumber Then
                                Dim j = 0
                                Do
                                    aline = sr.ReadLine()
                                    If aline.StartsWith("Load") Then Exit Do
                                    Dim TotalWords() As String
                                    Dim delimiters() As Char = {","}
                                    TotalWords = aline.Split(delimiters)
                                    For n = 0 To TotalWords.Length - 1
                                        j = j + 1
                                        S = CSng(Val(TotalWords(n)))
                                        ' Dividing by 1000 matches the divisor ReadNodeRGB uses
                                        ' for vertex values, so the bands and the vertices share
                                        ' one scale.
                                        myList.Add(S / 1000) 'bending moment change on 30/10/2019
                                    Next
                                Loop While j < LEVELS(storey).NNode
                                Exit For
                            End If
                        Next
                    Else
                        ' The combination section comes after the level's case blocks, so lines
                        ' are skipped up to the first "Load Combination" header.
                        Do
                            aline = sr.ReadLine()
                            If Trim(aline).StartsWith("Load Combination") Then Exit Do
                        Loop While True
                        For lcLoadsTypeCombo = 1 To LCASE_MAX
                            Do While lcLoadsTypeCombo > 1 AndAlso Not aline.StartsWith("Load")
                                aline = sr.ReadLine()
                            Loop
                            If Trim(aline).StartsWith("Load Combination") Then
                                aline = aline.Remove(0, "Load Combination".Length)
                            End If
                            If Val(aline) = loadcaseNumber Then
                                Dim j = 0
                                Do
                                    aline = sr.ReadLine()
                                    ' This block may be the level's last, followed by the next
                                    ' "Level" header or by end of file, so both end the value
                                    ' loop. A header left in aline is reused by the next storey's
                                    ' search.
                                    If aline Is Nothing OrElse aline.StartsWith("Load") OrElse aline.StartsWith("Level") Then Exit Do
                                    Dim TotalWords() As String
                                    Dim delimiters() As Char = {","}
                                    TotalWords = aline.Split(delimiters)
                                    For n = 0 To TotalWords.Length - 1
                                        j = j + 1
                                        S = CSng(Val(TotalWords(n)))
                                        myList.Add(S / 1000) 'bending moment change on 30/10/2019
                                    Next
                                Loop While j < LEVELS(storey).NNode
                                Exit For
                            End If
                        Next
                    End If
                Next
            End Using
        Catch ex As Exception
            Exit Sub
        End Try
        min = MinValue(myList)
        max = MaxValue(myList)
    End Sub

    ''' <summary>
    ''' Finds min and max from the in-memory arrays filled by ReadResultData_AllCases, not from the
    ''' file, over the levels between two level combos. Combo index 0 is the top level: with NLEVEL
    ''' 5, Combo3 index 3 and Combo2 index 1 give levels 2 to 4. loadcaseNumber indexes v_loadcase
    ''' or v_loadcombination directly, and values are not divided by 1000 as in GetMinMax.
    ''' </summary>
    Private Sub GetMinMax_Improved(iResult As ResultType, loadpatternType As Int32, loadcaseNumber As Int32, ByRef min As Single, ByRef max As Single)
        Dim leveln0 As Int32 = NLEVEL() - Form_EyeShot3D.Combo3.SelectedIndex
        Dim leveln1 As Int32 = NLEVEL() - Form_EyeShot3D.Combo2.SelectedIndex
        ' A reversed level range returns without touching min and max.
        If leveln0 > leveln1 Then
            Exit Sub
        End If
        Dim myList As New List(Of Single)
        If loadpatternType = 0 Then
            For storey = leveln0 To leveln1
                For n = 1 To LEVELS(storey).NNode
                    myList.Add(LEVELS(storey).Nodes(n).result.v_loadcase(loadcaseNumber))
                Next
            Next
        Else
            For storey = leveln0 To leveln1
                For n = 1 To LEVELS(storey).NNode
                    myList.Add(LEVELS(storey).Nodes(n).result.v_loadcombination(loadcaseNumber))
                Next
            Next
        End If
        min = MinValue(myList)
        max = MaxValue(myList)
    End Sub


    ''' <summary>
    ''' Passes the bounds to SetColorBound, then spaces NCTRange boundaries (high - low) / (NCTRange
    ''' - 1) apart, from high at row 1 down to low at row NCTRange. With low 0, high 19 and NCTRange
    ''' 20 the step is 1, giving 19, 18, ..., 1, 0. Equal bounds give a step of 0 and identical
    ''' boundaries.
    ''' </summary>
    Public Sub getColorRange(ByVal lowValue As Single, ByVal highValue As Single)
        SetColorBound(highValue, lowValue)
        Dim interval As Single = (highValue - lowValue) / (NCTRange - 1)
        For i = 1 To NCTRange - 1
            CTRange(i, 1) = highValue - (i - 1) * interval
        Next
        ' The last boundary is set to lowValue directly, so rounding in the steps cannot leave it
        ' slightly off.
        CTRange(NCTRange, 1) = lowValue
        Dim RGBRed As Byte
        Dim RGBGreen As Byte
        Dim RGBBlue As Byte
        Dim color1 As Color
        For indx As Int32 = 1 To NCTRange
            color1 = GetColor_Color(CTRange(indx, 1))
            RGBRed = color1.R
            RGBGreen = color1.G
            RGBBlue = color1.B
            ' RGB packs the colour as red + 256 × green + 65536 × blue, and the result is stored
            ' in the Single array.
            CTRange(indx, 2) = RGB(RGBRed, RGBGreen, RGBBlue)
        Next
    End Sub

    ''' <summary>
    ''' Draws a colour contour mesh per storey for the chosen block of nodalResults.$. GetMinMax
    ''' fixes MinV and MaxV, getColorRange builds the bands, and then the file is read again level
    ''' by level. Each value becomes a vertex at the node's x and y, with the value as z and a
    ''' colour from its band, and the storey's triangles join the vertices. The mesh is raised by
    ''' the level elevation and added on SurfaceLayer, where ClearColorSurfaceLayer finds it.
    ''' </summary>
    Public Sub ReadNodeRGB(iResult As ResultType, loadpatternType As Int32, loadcaseNumber As Int32, ByRef ierr As Int32)
        Dim strPath As String = PathBRANORIOapp & "\nodalResults.$"
        If System.IO.File.Exists(strPath) = False Then Exit Sub
        Call GetMinMax(iResult, loadpatternType, loadcaseNumber, MinV, MaxV)
        Call getColorRange(MinV, MaxV)
        Dim myList As New List(Of Single)
        Try
            Using sr As StreamReader = New StreamReader(strPath)
                Dim aline As String = ""
                For storey = 1 To NLEVEL()
                    Dim meshError As Int32 = 0
                    ' The storey's mesh is read before its values, since NODE_XY, NELEMENT and
                    ' ELM_NODE are used below. For oxst, storey s reads mesh NLEVEL() - s. For the
                    ' 3D program types it reads NLEVEL() - s - 1, and the loop ends at the top
                    ' storey, so that storey gets no contour.
                    If programType = myProgramType.oxst Then FileIO.MeshRead(NLEVEL() - storey, meshError)
                    If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then
                        If storey = NLEVEL() Then Exit For
                        FileIO.MeshRead(NLEVEL() - storey - 1, meshError)
                    End If
                    Dim mesh1 As New Mesh
                    mesh1.NormalAveragingMode = Mesh.normalAveragingType.Averaged
                    mesh1.LayerIndex = SurfaceLayer
                    mesh1.EntityData = LEVELS(storey).Elevation
                    Dim myPointRGBList1 As New List(Of PointRGB)(LEVELS(storey).NNode)
                    aline = ""
                    Do 'Level 1: Level 1 &&   Node number = 126
                        aline = sr.ReadLine()
                        If sr.EndOfStream = True Then Exit Do
                        If aline.StartsWith("Level") Then
                            Dim TotalWords() As String
                            Dim delimiters() As Char = {":"}
                            TotalWords = aline.Split(delimiters)
                            TotalWords = Regex.Split(TotalWords(0), "\s+")
                            If Val(TotalWords(1)) = storey Then Exit Do
                        End If
                    Loop While True
                    If loadpatternType = 0 Then
                        For lc = 1 To LCASE_MAX
                            Do
                                aline = sr.ReadLine()
                            Loop Until aline.StartsWith("Load")
                            If Trim(aline).StartsWith("Load Case") Then
                                aline = aline.Remove(0, "Load Case".Length)
                            End If
                            If Val(aline) = loadcaseNumber Then
                                Dim j = 0
                                Do
                                    aline = sr.ReadLine()
                                    ' The value block ends after the level's NNode values, or at a
                                    ' line beginning with "Load" when the case has no values.
                                    If aline.StartsWith("Load") Then Exit Do
                                    Dim TotalWords() As String
                                    Dim delimiters() As Char = {","}
                                    TotalWords = aline.Split(delimiters)
                                    For n = 0 To TotalWords.Length - 1
                                        j = j + 1
                                        ' j counts this storey's nodes from 1 in file order, so
                                        ' NODE_XY(j) must follow the same node order as the
                                        ' written rows.
                                        Dim x As Single = NODE_XY(j).X
                                        Dim y As Single = NODE_XY(j).Y
                                        Dim S As Single = CSng(Val(TotalWords(n)) / 1000) '30/10/2019
                                        myList.Add(S)
                                        ' Values above the top boundary take band 1's colour, and
                                        ' values below the bottom boundary take band NCTRange's.
                                        ' Values in range are coloured directly from their value.
                                        If S > CTRange(1, 1) Then
                                            Dim rgbcolor1 As Color = GetRegionColor(1)
                                            myPointRGBList1.Add(New PointRGB(x, y, S, rgbcolor1.R, rgbcolor1.G, rgbcolor1.B))
                                        ElseIf S < CTRange(NCTRange, 1) Then
                                            Dim rgbcolor1 As Color = GetRegionColor(NCTRange)
                                            myPointRGBList1.Add(New PointRGB(x, y, S, rgbcolor1.R, rgbcolor1.G, rgbcolor1.B))
                                        Else
                                            Dim rgbcolor1 As Color = GetColor_Color(S)
                                            myPointRGBList1.Add(New PointRGB(x, y, S, rgbcolor1.R, rgbcolor1.G, rgbcolor1.B))
                                        End If
                                    Next
                                Loop While j < LEVELS(storey).NNode
                                Dim myTriangleList01 As New List(Of devDept.Geometry.SmoothTriangle)(NELEMENT)
                                For i = 1 To NELEMENT
                                    ' ELM_NODE holds 1-based node numbers; subtracting 1 gives
                                    ' 0-based indices into the vertex array, whose first vertex is
                                    ' node 1.
                                    Dim n1 = ELM_NODE(i, 1) - 1
                                    Dim n2 = ELM_NODE(i, 2) - 1
                                    Dim n3 = ELM_NODE(i, 3) - 1
                                    myTriangleList01.Add(New devDept.Geometry.SmoothTriangle(n1, n2, n3))
                                Next
                                ' With no elements, nothing is added for this storey and the case
                                ' loop ends.
                                If NELEMENT = 0 Then Exit For
                                mesh1.Vertices = myPointRGBList1.ToArray()
                                mesh1.Triangles = myTriangleList01.ToArray()
                                mesh1.Translate(0, 0, LEVELS(storey).Elevation)
                                Form_EyeShot3D.Viewport1.Entities.Add(mesh1)
                                ' Once the matching block is drawn the case loop stops, and the
                                ' next storey's header search skips the remaining blocks.
                                Exit For
                            End If
                        Next
                    Else '==1
                        Do
                            aline = sr.ReadLine()
                            If Trim(aline).StartsWith("Load Combination") Then Exit Do
                        Loop While True
                        For lcLoadsTypeCombo = 1 To LCASE_MAX
                            ' From the second pass on, the lines up to the next header are read
                            ' here. The first pass reuses the line found above.
                            Do While lcLoadsTypeCombo > 1 AndAlso Not aline.StartsWith("Load")
                                aline = sr.ReadLine()
                            Loop
                            If Trim(aline).StartsWith("Load Combination") Then
                                aline = aline.Remove(0, "Load Combination".Length)
                            End If
                            ' The combination branch builds, colours and places the mesh the same
                            ' way as the case branch.
                            If Val(aline) = loadcaseNumber Then
                                Dim j = 0
                                Do
                                    aline = sr.ReadLine()
                                    If aline.StartsWith("Load") Then Exit Do
                                    Dim TotalWords() As String
                                    Dim delimiters() As Char = {","}
                                    TotalWords = aline.Split(delimiters)
                                    For n = 0 To TotalWords.Length - 1
                                        j = j + 1
                                        Dim x As Single = NODE_XY(j).X
                                        Dim y As Single = NODE_XY(j).Y
                                        Dim S As Single = CSng(Val(TotalWords(n)) / 1000) '30/10/2019
                                        myList.Add(S)
                                        If S > CTRange(1, 1) Then
                                            Dim rgbcolor1 As Color = GetRegionColor(1)
                                            myPointRGBList1.Add(New PointRGB(x, y, S, rgbcolor1.R, rgbcolor1.G, rgbcolor1.B))
                                        ElseIf S < CTRange(NCTRange, 1) Then
                                            Dim rgbcolor1 As Color = GetRegionColor(NCTRange)
                                            myPointRGBList1.Add(New PointRGB(x, y, S, rgbcolor1.R, rgbcolor1.G, rgbcolor1.B))
                                        Else
                                            Dim rgbcolor1 As Color = GetColor_Color(S)
                                            myPointRGBList1.Add(New PointRGB(x, y, S, rgbcolor1.R, rgbcolor1.G, rgbcolor1.B))
                                        End If
                                    Next
                                Loop While j < LEVELS(storey).NNode
                                Dim myTriangleList01 As New List(Of devDept.Geometry.SmoothTriangle)(NELEMENT)
                                For i = 1 To NELEMENT
                                    Dim n1 = ELM_NODE(i, 1) - 1
                                    Dim n2 = ELM_NODE(i, 2) - 1
                                    Dim n3 = ELM_NODE(i, 3) - 1
                                    myTriangleList01.Add(New devDept.Geometry.SmoothTriangle(n1, n2, n3))
                                Next
                                If NELEMENT = 0 Then Exit For
                                mesh1.Vertices = myPointRGBList1.ToArray()
                                mesh1.Triangles = myTriangleList01.ToArray()
                                mesh1.Translate(0, 0, LEVELS(storey).Elevation)
                                Form_EyeShot3D.Viewport1.Entities.Add(mesh1)
                                Exit For
                            End If
                        Next
                    End If 'loadpatternType = 0 Then
                Next
            End Using
        Catch ex As Exception
            ' An exception ends the method before the legend is updated, and meshes already added
            ' for earlier storeys stay in the viewport.
            Exit Sub
        End Try
        Dim LegendTitle As String = ""
        If iResult = ResultType.Deflection OrElse iResult = ResultType.LongTermDeflections_EC OrElse iResult = ResultType.LongTermDeflections_TS OrElse iResult = ResultType.SoilPressure OrElse iResult = ResultType.Mxx OrElse iResult = ResultType.Myy OrElse iResult = ResultType.Mxy OrElse iResult = ResultType.inplane_sigmaX OrElse iResult = ResultType.inplane_sigmaY OrElse iResult = ResultType.inplane_tauXY OrElse iResult = ResultType.ModeShape Then
            ' ToString on an enum value returns the member name, which becomes the legend title.
            LegendTitle = iResult.ToString
            Form_EyeShot3D.Legend0.Title = LegendTitle
            Form_EyeShot3D.Legend0.Subtitle = ""
        End If
        ' Only deflections set the legend range here, scaled by MULTP1(UNITS). The caller
        ' (ShowNodalResults) sets the other results' range.
        If iResult = ResultType.Deflection Then
            Form_EyeShot3D.Legend0.Max = MaxV * MULTP1(UNITS)
            Form_EyeShot3D.Legend0.Min = MinV * MULTP1(UNITS)
        End If
        Form_EyeShot3D.Legend0.Visible = True
    End Sub

    ''' <summary>
    ''' Removes every entity on SurfaceLayer from the viewport and hides the legend, but only if
    ''' there are such entities. The entities are collected first, so the viewport's collection is
    ''' not changed while For Each walks it.
    ''' </summary>
    Public Sub ClearColorSurfaceLayer()
        If SurfaceLayer > 0 Then
            Dim entities1 As New List(Of Entity)
            For Each e1 As Entity In Form_EyeShot3D.Viewport1.Entities
                If e1.LayerIndex = SurfaceLayer Then
                    entities1.Add(e1)
                End If
            Next
            If entities1 IsNot Nothing AndAlso entities1.Count > 0 Then
                '#################################################################################################
                Form_EyeShot3D.Legend0.Visible = False
                '######################################################################
                For i = 1 To entities1.Count
                    Form_EyeShot3D.Viewport1.Entities.Remove(entities1(i - 1))
                Next
                ' Refresh redraws the viewport without the removed meshes.
                Form_EyeShot3D.Viewport1.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' LineIndex must lie between 1 and NCTRange. The end bands 1 and NCTRange give the colours of
    ''' MaxV and MinV, the top and bottom bounds.
    ''' </summary>
    Public Function GetRegionColor(LineIndex As Int32) As Color
        ' A band is coloured at its midpoint: band k lies between CTRange(k, 1) and CTRange(k + 1,
        ' 1), so boundaries 15 and 14 give the colour of 14.5. The end bands pair their boundary
        ' with MaxV or MinV instead of a neighbouring row.
        Dim ShadeColor As Color = New Color()
        If LineIndex = NCTRange Then
            ShadeColor = GetColor_Color((CTRange(LineIndex, 1) + MinV) / 2)
        ElseIf LineIndex = 1 Then
            ShadeColor = GetColor_Color((CTRange(LineIndex, 1) + MaxV) / 2)
        Else
            ShadeColor = GetColor_Color((CTRange(LineIndex, 1) + CTRange(LineIndex + 1, 1)) / 2)
        End If
        Return ShadeColor
    End Function


    ''' <summary>
    ''' Fills ComboBox2 with LCASE_MAX entries: load case labels when RadioButton7 is checked,
    ''' combination labels otherwise. Each entry reads "i: label", and LTrim removes the leading
    ''' space Str gives positive numbers. The self-weight case gets a suffix, and the first entry is
    ''' selected at the end.
    ''' </summary>
    Public Sub PopulateLoadCasesCombinationsCombobox()
        With Form_EyeShot3D
            .ComboBox2.Items.Clear()
            If .RadioButton7.Checked = True Then
                For i = 1 To LCASE_MAX
                    Dim autoNamao As String = ""
                    Dim SpectralAnalysisOptionCQC As String = ""
                    If i = BuildingModelSettings.LoadCaseSelfWeight Then autoNamao = " (Auto Self Weight)"
                    Dim lc_2, lc_3 As Int32
                    Dim LoadCode_For_SpectralAnalysis As Int32
                    Dim cqcDamping As Single = 0.0#
                    SpectralLoadCase_for_Results(lc_2, lc_3, LoadCode_For_SpectralAnalysis, cqcDamping)
                    ' The two spectral cases from SpectralLoadCase_for_Results are compared after
                    ' adding 1 and tagged only when SPECTRAL_INCLUDED is 1. A
                    ' LoadCode_For_SpectralAnalysis other than 0 or 1 leaves the tag empty.
                    If (i = (lc_2 + 1) Or i = (lc_3 + 1)) And SPECTRAL_INCLUDED = 1 Then
                        If LoadCode_For_SpectralAnalysis = 0 Then
                            SpectralAnalysisOptionCQC = " (Spectral - SQSS)"
                        End If
                        If LoadCode_For_SpectralAnalysis = 1 Then
                            SpectralAnalysisOptionCQC = " (Spectral - CQC)"
                        End If
                        Form_EyeShot3D.ComboBox2.Items.Add(New C1.Win.C1InputPanel.InputOption(LTrim(Str(i)) & ": " & LTrim(BuildingModelSettings.LoadCaseLabels(i)) & autoNamao & SpectralAnalysisOptionCQC))
                    Else
                        Form_EyeShot3D.ComboBox2.Items.Add(New C1.Win.C1InputPanel.InputOption(LTrim(Str(i)) & ": " & LTrim(BuildingModelSettings.LoadCaseLabels(i)) & autoNamao))
                    End If
                Next
            Else
                For i = 1 To LCASE_MAX
                    Form_EyeShot3D.ComboBox2.Items.Add(New C1.Win.C1InputPanel.InputOption(LTrim(Str(i)) & ": " & LTrim(BuildingModelSettings.LoadCombLabels(i))))
                Next
            End If
            Form_EyeShot3D.ComboBox2.SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Builds the same entries as PopulateLoadCasesCombinationsCombobox, for LoadCaseDetailCombo;
    ''' here LCLCombinationCombo index 0 selects load cases.
    ''' </summary>
    Public Sub PopulateLoadCasesCombinationsCombobox_InternalForces()
        With Form_EyeShot3D
            .LoadCaseDetailCombo.Items.Clear()
            If .LCLCombinationCombo.SelectedIndex = 0 Then
                For i = 1 To LCASE_MAX
                    Dim autoNamao As String = ""
                    Dim SpectralAnalysisOptionCQC As String = ""
                    If i = BuildingModelSettings.LoadCaseSelfWeight Then autoNamao = " (Auto Self Weight)"
                    Dim lc_2, lc_3 As Int32
                    Dim LoadCode_For_SpectralAnalysis As Int32
                    Dim cqcDamping As Single = 0.0#
                    SpectralLoadCase_for_Results(lc_2, lc_3, LoadCode_For_SpectralAnalysis, cqcDamping)
                    If (i = (lc_2 + 1) Or i = (lc_3 + 1)) And SPECTRAL_INCLUDED = 1 Then
                        If LoadCode_For_SpectralAnalysis = 0 Then
                            SpectralAnalysisOptionCQC = " (Spectral - SQSS)"
                        End If
                        If LoadCode_For_SpectralAnalysis = 1 Then
                            SpectralAnalysisOptionCQC = " (Spectral - CQC)"
                        End If
                        Form_EyeShot3D.LoadCaseDetailCombo.Items.Add(New C1.Win.C1InputPanel.InputOption(LTrim(Str(i)) & ": " & LTrim(BuildingModelSettings.LoadCaseLabels(i)) & autoNamao & SpectralAnalysisOptionCQC))
                    Else
                        Form_EyeShot3D.LoadCaseDetailCombo.Items.Add(New C1.Win.C1InputPanel.InputOption(LTrim(Str(i)) & ": " & LTrim(BuildingModelSettings.LoadCaseLabels(i)) & autoNamao))
                    End If
                Next
            Else
                For i = 1 To LCASE_MAX
                    Form_EyeShot3D.LoadCaseDetailCombo.Items.Add(New C1.Win.C1InputPanel.InputOption(LTrim(Str(i)) & ": " & LTrim(BuildingModelSettings.LoadCombLabels(i))))
                Next
            End If
            ' FormLoading is True only while SelectedIndex is set, so code that reads it during
            ' the selection change raised here sees True.
            Form_EyeShot3D.FormLoading = True
            Form_EyeShot3D.LoadCaseDetailCombo.SelectedIndex = 0
            Form_EyeShot3D.FormLoading = False
        End With
    End Sub

End Module
