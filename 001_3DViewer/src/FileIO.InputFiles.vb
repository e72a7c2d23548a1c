Imports System.IO
Imports devDept.Geometry

Partial Module FileIO

#Region "READ FILE: TEMPORARYBACKUP.$ AND 3DVIEWPARAM.$"

    ''' <summary>
    ''' Reads the model, temporarybackup.$: a first line with the product code and version, then
    ''' sections, each a header line, a count line and one record per line with its fields split
    ''' on spaces or commas (as meshimage.$). README.md lists the sections and their fields. A
    ''' section the file lacks leaves its count 0.
    ''' </summary>
    Public Sub ReadModel(ByVal fileName As String)
        Dim sections As Dictionary(Of String, List(Of String)) = ReadSections(fileName)
        Dim rec() As String

        ' SETTINGS: "name value" records.
        Dim settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each line As String In Section(sections, "SETTINGS")
            rec = Fields(line)
            settings(rec(0)) = rec(1)
        Next
        UNITS = SettingValue(settings, "UNITS")
        Mesh2009 = SettingValue(settings, "Mesh2009") = 1
        LCASE_MAX = SettingValue(settings, "LCASE_MAX")
        SPECTRAL_INCLUDED = SettingValue(settings, "SPECTRAL_INCLUDED")
        Ig_to_Ieff_AVG = SettingValue(settings, "Ig_to_Ieff_AVG")

        ' LEVELS, bottom level first: name elevation height NNode StartingNodalPointNo.
        Dim records As List(Of String) = Section(sections, "LEVELS")
        NSTOREY = Math.Max(records.Count - 1, 0)
        ReDim LEVELS(NLEVEL())
        For i As Integer = 1 To records.Count
            rec = Fields(records(i - 1))
            LEVELS(i).ID = NLEVEL() - i
            LEVELS(i).Name = rec(0)
            LEVELS(i).Elevation = CSng(rec(1))
            LEVELS(i).Height = CSng(rec(2))
            LEVELS(i).NNode = CInt(rec(3))
            LEVELS(i).StartingNodalPointNo = CInt(rec(4))
        Next

        ' SLABTYPES: TypeNo DirectionRibType (SlabDirectionRibTypes).
        records = Section(sections, "SLABTYPES")
        NSlab_Type = records.Count
        ReDim Slabs_Type(NSlab_Type)
        ReDim SlabStructureTypes(NSlab_Type)
        For i As Integer = 1 To NSlab_Type
            rec = Fields(records(i - 1))
            Slabs_Type(i).TypeNo = CInt(rec(0))
            Slabs_Type(i).StructureTypeNo = i
            SlabStructureTypes(i).DirectionRibType = CInt(rec(1))
        Next

        ' SLABS: label LevelINDEX thickness type ncorner x1 y1 ... (used when Mesh2009 is 0).
        records = Section(sections, "SLABS")
        NSLAB = records.Count
        ReDim SLABS(NSLAB)
        For i As Integer = 1 To NSLAB
            rec = Fields(records(i - 1))
            SLABS(i).label = rec(0)
            SLABS(i).LevelINDEX = CInt(rec(1))
            SLABS(i).thickness = CSng(rec(2))
            SLABS(i).type = CInt(rec(3))
            SLABS(i).ncorner = ReadCorners(rec, 4, SLABS(i).x, SLABS(i).y)
            ReDim SLABS(i).pressure(LCASE_MAX)
        Next

        ' SLABMESHGROUPS: label LevelINDEX thickness type soilContact nProfile, then each profile
        ' as ncorner x1 y1 ...; the last profile is the outline, the others are holes.
        records = Section(sections, "SLABMESHGROUPS")
        NSlabMeshGroup = records.Count
        ReDim SlabMeshGroups(NSlabMeshGroup)
        For i As Integer = 1 To NSlabMeshGroup
            rec = Fields(records(i - 1))
            SlabMeshGroups(i).label = rec(0)
            SlabMeshGroups(i).LevelINDEX = CInt(rec(1))
            SlabMeshGroups(i).thickness = CSng(rec(2))
            SlabMeshGroups(i).type = CInt(rec(3))
            SlabMeshGroups(i).soilContact = CInt(rec(4))
            SlabMeshGroups(i).nProfile = CInt(rec(5))
            ReDim SlabMeshGroups(i).Profile(SlabMeshGroups(i).nProfile)
            Dim k As Integer = 6
            For p As Integer = 1 To SlabMeshGroups(i).nProfile
                SlabMeshGroups(i).Profile(p).ncorner = ReadCorners(rec, k, SlabMeshGroups(i).Profile(p).x, SlabMeshGroups(i).Profile(p).y)
                k += 1 + 2 * SlabMeshGroups(i).Profile(p).ncorner
            Next
            ReDim SlabMeshGroups(i).pressure(LCASE_MAX)
        Next

        ' GEOMETRYLINEGROUPS: label LevelINDEX closed_line_groupNo ncorner x1 y1 ...
        records = Section(sections, "GEOMETRYLINEGROUPS")
        NGeometryLineGroup = records.Count
        ReDim GeometryLineGroups(NGeometryLineGroup)
        For i As Integer = 1 To NGeometryLineGroup
            rec = Fields(records(i - 1))
            GeometryLineGroups(i).label = rec(0)
            GeometryLineGroups(i).LevelINDEX = CInt(rec(1))
            GeometryLineGroups(i).closed_line_groupNo = CInt(rec(2))
            GeometryLineGroups(i).ncorner = ReadCorners(rec, 3, GeometryLineGroups(i).x, GeometryLineGroups(i).y)
        Next

        ' PRESSURES: slab (or slab mesh group when Mesh2009) loadcase magnitude.
        For Each line As String In Section(sections, "PRESSURES")
            rec = Fields(line)
            If Mesh2009 Then
                SlabMeshGroups(CInt(rec(0))).pressure(CInt(rec(1))) = CSng(rec(2))
            Else
                SLABS(CInt(rec(0))).pressure(CInt(rec(1))) = CSng(rec(2))
            End If
        Next

        ' BEAMS: label LevelINDEX x1 y1 x2 y2 width depth
        records = Section(sections, "BEAMS")
        NBEAM = records.Count
        ReDim BEAMS(NBEAM)
        For i As Integer = 1 To NBEAM
            rec = Fields(records(i - 1))
            BEAMS(i).label = rec(0)
            BEAMS(i).LevelINDEX = CInt(rec(1))
            BEAMS(i).x1 = CSng(rec(2)) : BEAMS(i).y1 = CSng(rec(3))
            BEAMS(i).x2 = CSng(rec(4)) : BEAMS(i).y2 = CSng(rec(5))
            BEAMS(i).width = CSng(rec(6))
            BEAMS(i).depth = CSng(rec(7))
        Next

        ' WALLS: label LevelINDEX x1 y1 x2 y2 thickness BelowAbove EndFixity height nDoorWindows,
        ' then each opening as x0 y0 width height (along the wall from end 1, above its base).
        records = Section(sections, "WALLS")
        NWALL = records.Count
        ReDim WALLS(NWALL)
        For i As Integer = 1 To NWALL
            rec = Fields(records(i - 1))
            WALLS(i).label = rec(0)
            WALLS(i).LevelINDEX = CInt(rec(1))
            WALLS(i).x1 = CSng(rec(2)) : WALLS(i).y1 = CSng(rec(3))
            WALLS(i).x2 = CSng(rec(4)) : WALLS(i).y2 = CSng(rec(5))
            WALLS(i).thickness = CSng(rec(6))
            WALLS(i).BelowAbove = CInt(rec(7))
            WALLS(i).EndFixity = CInt(rec(8))
            WALLS(i).Height_file_open = CSng(rec(9))
            WALLS(i).nDoorWindows = CInt(rec(10))
            WALLS(i).hasDoorWindow = If(WALLS(i).nDoorWindows > 0, 1, 0)
            ReDim WALLS(i).DoorWindows(WALLS(i).nDoorWindows)
            For k As Integer = 1 To WALLS(i).nDoorWindows
                WALLS(i).DoorWindows(k).x0 = CSng(rec(7 + 4 * k))
                WALLS(i).DoorWindows(k).y0 = CSng(rec(8 + 4 * k))
                WALLS(i).DoorWindows(k).width = CSng(rec(9 + 4 * k))
                WALLS(i).DoorWindows(k).height = CSng(rec(10 + 4 * k))
                WALLS(i).DoorWindows(k).HostWallNumber = i
            Next
        Next

        ' COLUMNS: label LevelINDEX x y Shape A B Angle BelowAbove height, and for a complex
        ' column (Shape 2) its outline as ncorner x1 y1 ... relative to (x, y).
        records = Section(sections, "COLUMNS")
        NCOL = records.Count
        ReDim COLUMNS(NCOL)
        For i As Integer = 1 To NCOL
            rec = Fields(records(i - 1))
            ReadColumn(rec, COLUMNS(i))
            COLUMNS(i).x = CSng(rec(2)) : COLUMNS(i).y = CSng(rec(3))
        Next

        ' COLUMNS_INCLINED: label LevelINDEX x1 y1 x2 y2 Shape A B Angle; end 1 at LevelINDEX,
        ' end 2 at the level above.
        records = Section(sections, "COLUMNS_INCLINED")
        NCOL_INCLINED = records.Count
        ReDim COLUMNS_INCLINED(NCOL_INCLINED)
        For i As Integer = 1 To NCOL_INCLINED
            rec = Fields(records(i - 1))
            COLUMNS_INCLINED(i).x1 = CSng(rec(2)) : COLUMNS_INCLINED(i).y1 = CSng(rec(3))
            COLUMNS_INCLINED(i).x2 = CSng(rec(4)) : COLUMNS_INCLINED(i).y2 = CSng(rec(5))
            ReadColumn({rec(0), rec(1), rec(2), rec(3), rec(6), rec(7), rec(8), rec(9), "1", "0"}, COLUMNS_INCLINED(i).GeneralProperty)
        Next

        ' PILES: label LevelINDEX x y diameter Length
        records = Section(sections, "PILES")
        NPiles = records.Count
        ReDim PILES(NPiles)
        For i As Integer = 1 To NPiles
            rec = Fields(records(i - 1))
            PILES(i).label = rec(0)
            PILES(i).LevelINDEX = CInt(rec(1))
            PILES(i).x = CSng(rec(2)) : PILES(i).y = CSng(rec(3))
            PILES(i).diameter = CSng(rec(4))
            PILES(i).Length = CSng(rec(5))
        Next

        ' SPRINGS: label x y k (at the lowest level)
        records = Section(sections, "SPRINGS")
        NSPRING = records.Count
        ReDim SPRINGS(NSPRING)
        For i As Integer = 1 To NSPRING
            rec = Fields(records(i - 1))
            SPRINGS(i).label = rec(0)
            SPRINGS(i).x = CDbl(rec(1)) : SPRINGS(i).y = CDbl(rec(2))
            SPRINGS(i).k = CDbl(rec(3))
        Next

        ' BRACINGS: label LevelINDEX x1 y1 x2 y2 FloorsAbove Area
        records = Section(sections, "BRACINGS")
        NBRACING = records.Count
        ReDim BRACINGS(NBRACING)
        For i As Integer = 1 To NBRACING
            rec = Fields(records(i - 1))
            BRACINGS(i).label = rec(0)
            BRACINGS(i).LevelINDEX = CInt(rec(1))
            BRACINGS(i).x1 = CSng(rec(2)) : BRACINGS(i).y1 = CSng(rec(3))
            BRACINGS(i).x2 = CSng(rec(4)) : BRACINGS(i).y2 = CSng(rec(5))
            BRACINGS(i).FloorsAbove = CInt(rec(6))
            BRACINGS(i).Area = CSng(rec(7))
        Next

        ' WALLGROUPS: label LevelINDEX nwall wall1 wall2 ... (WALLS indices)
        records = Section(sections, "WALLGROUPS")
        NWALL_G = records.Count
        ReDim Wallgroups(NWALL_G)
        For i As Integer = 1 To NWALL_G
            rec = Fields(records(i - 1))
            Wallgroups(i).label = rec(0)
            Wallgroups(i).LevelINDEX = CInt(rec(1))
            Wallgroups(i).WallList = ReadIndexList(rec, 2)
        Next

        ' SWC (shear-wall cores): Label StartLevelIndex x1 y1 x2 y2 x3 y3 x4 y4 ngroup group1 ...
        ' (Wallgroups indices)
        records = Section(sections, "SWC")
        nSWC = records.Count
        ReDim SWC(nSWC)
        For i As Integer = 1 To nSWC
            rec = Fields(records(i - 1))
            SWC(i).Label = rec(0)
            SWC(i).StartLevelIndex = CInt(rec(1))
            SWC(i).ncorner = 4
            ReDim SWC(i).x(4)
            ReDim SWC(i).y(4)
            For k As Integer = 1 To 4
                SWC(i).x(k) = CSng(rec(2 * k))
                SWC(i).y(k) = CSng(rec(2 * k + 1))
            Next
            SWC(i).wallgrouplist = ReadIndexList(rec, 10)
        Next

        ' TENDONS: label x1 y1 x2 y2 isFlatProfileTendon isFirstSpanSpecial isLastSpanSpecial nspan
        ' Ncontrolpoint, then per control point c1_X c2_Position c3_Offset_soffit
        ' c4_Offset_zeroline c5_SupportInfo c14_flatzone.
        records = Section(sections, "TENDONS")
        NTENDON = records.Count
        ReDim TENDONS(NTENDON)
        For i As Integer = 1 To NTENDON
            rec = Fields(records(i - 1))
            With TENDONS(i)
                .label = rec(0)
                .x1 = CSng(rec(1)) : .y1 = CSng(rec(2))
                .x2 = CSng(rec(3)) : .y2 = CSng(rec(4))
                .isFlatProfileTendon = CInt(rec(5)) = 1
                .isFirstSpanSpecial = CInt(rec(6))
                .isLastSpanSpecial = CInt(rec(7))
                .nspan = CInt(rec(8))
                .Ncontrolpoint = CInt(rec(9))
                ReDim .controlpoint(.Ncontrolpoint)
                For p As Integer = 1 To .Ncontrolpoint
                    Dim k As Integer = 4 + 6 * p
                    .controlpoint(p).c1_X = CSng(rec(k))
                    .controlpoint(p).c2_Position = CInt(rec(k + 1))
                    .controlpoint(p).c3_Offset_soffit = CSng(rec(k + 2))
                    .controlpoint(p).c4_Offset_zeroline = CSng(rec(k + 3))
                    .controlpoint(p).c5_SupportInfo = CInt(rec(k + 4))
                    .controlpoint(p).c14_flatzone = CInt(rec(k + 5))
                Next
            End With
        Next

        ' SUPPORTLINES: label ncorner x1 y1 ...
        records = Section(sections, "SUPPORTLINES")
        NSupportLine = records.Count
        ReDim SUPPORTLINES(NSupportLine)
        For i As Integer = 1 To NSupportLine
            rec = Fields(records(i - 1))
            SUPPORTLINES(i).label = rec(0)
            SUPPORTLINES(i).ncorner = ReadCorners(rec, 1, SUPPORTLINES(i).x, SUPPORTLINES(i).y)
            SUPPORTLINES(i).x1 = SUPPORTLINES(i).x(1) : SUPPORTLINES(i).y1 = SUPPORTLINES(i).y(1)
            SUPPORTLINES(i).x2 = SUPPORTLINES(i).x(SUPPORTLINES(i).ncorner) : SUPPORTLINES(i).y2 = SUPPORTLINES(i).y(SUPPORTLINES(i).ncorner)
        Next

        ' POINTLOADS: label LevelINDEX x y magnitude loadcase
        records = Section(sections, "POINTLOADS")
        NPOINTLOAD = records.Count
        ReDim POINTLOADS(NPOINTLOAD)
        For i As Integer = 1 To NPOINTLOAD
            rec = Fields(records(i - 1))
            POINTLOADS(i).label = rec(0)
            POINTLOADS(i).LevelINDEX = CInt(rec(1))
            POINTLOADS(i).x = CSng(rec(2)) : POINTLOADS(i).y = CSng(rec(3))
            POINTLOADS(i).magnitude = CSng(rec(4))
            POINTLOADS(i).loadcase = CInt(rec(5))
        Next

        ' LINELOADS: label LevelINDEX x1 y1 x2 y2 magnitude loadcase
        records = Section(sections, "LINELOADS")
        NLINELOAD = records.Count
        ReDim LINELOADS(NLINELOAD)
        For i As Integer = 1 To NLINELOAD
            rec = Fields(records(i - 1))
            LINELOADS(i).label = rec(0)
            LINELOADS(i).LevelINDEX = CInt(rec(1))
            LINELOADS(i).x1 = CSng(rec(2)) : LINELOADS(i).y1 = CSng(rec(3))
            LINELOADS(i).x2 = CSng(rec(4)) : LINELOADS(i).y2 = CSng(rec(5))
            LINELOADS(i).magnitude = CSng(rec(6))
            LINELOADS(i).loadcase = CInt(rec(7))
        Next

        ' HLOADS (lateral loads): LevelINDEX x y magnitude loadcase direction (0 = X, 1 = Y)
        records = Section(sections, "HLOADS")
        NHLOAD = records.Count
        ReDim HLOADS(NHLOAD)
        For i As Integer = 1 To NHLOAD
            rec = Fields(records(i - 1))
            HLOADS(i).LevelINDEX = CInt(rec(0))
            HLOADS(i).x = CSng(rec(1)) : HLOADS(i).y = CSng(rec(2))
            HLOADS(i).magnitude = CSng(rec(3))
            HLOADS(i).loadcase = CInt(rec(4))
            HLOADS(i).direction = CInt(rec(5))
        Next

        ' AREALOADS: label LevelINDEX magnitude loadcase ncorner x1 y1 ...
        records = Section(sections, "AREALOADS")
        NAREALOAD = records.Count
        ReDim AREALOADS(NAREALOAD)
        For i As Integer = 1 To NAREALOAD
            rec = Fields(records(i - 1))
            AREALOADS(i).label = rec(0)
            AREALOADS(i).LevelINDEX = CInt(rec(1))
            AREALOADS(i).magnitude = CSng(rec(2))
            AREALOADS(i).loadcase = CInt(rec(3))
            AREALOADS(i).ncorner = ReadCorners(rec, 4, AREALOADS(i).x, AREALOADS(i).y)
        Next

        ' LOADCASES: number label (the rest of the line); LOADCOMBINATIONS: number envelope
        ' factor1 ... factorLCASE_MAX label.
        With BuildingModelSettings
            .LoadCaseSelfWeight = SettingValue(settings, "LoadCaseSelfWeight")
            ReDim .LoadCaseLabels(LCASE_MAX)
            ReDim .LoadCombLabels(LCASE_MAX)
            ReDim .LoadCombEnvelope(LCASE_MAX)
            ReDim .LoadCombFactors(LCASE_MAX, LCASE_MAX)
            For Each line As String In Section(sections, "LOADCASES")
                rec = Fields(line)
                .LoadCaseLabels(CInt(rec(0))) = RestOfLine(line, 1)
            Next
            For Each line As String In Section(sections, "LOADCOMBINATIONS")
                rec = Fields(line)
                Dim n As Integer = CInt(rec(0))
                .LoadCombEnvelope(n) = CInt(rec(1))
                For lc As Integer = 1 To LCASE_MAX
                    .LoadCombFactors(n, lc) = CSng(rec(1 + lc))
                Next
                .LoadCombLabels(n) = RestOfLine(line, 2 + LCASE_MAX)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Reads the view settings, 3dViewParam.$: plain "name value" lines. ResultFilePath, when
    ''' missing or relative, is taken from the input folder.
    ''' </summary>
    Public Sub ReadViewParam(ByVal fileName As String, ByRef levelFrom As Integer, ByRef levelTo As Integer)
        Dim settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each line As String In File.ReadAllLines(fileName)
            If Trim(line) <> "" Then settings(Fields(line)(0)) = RestOfLine(line, 1)
        Next
        If settings.ContainsKey("programType") Then programType = SettingValue(settings, "programType")
        ResultFilePath = PathBRANORIOapp
        If settings.ContainsKey("ResultFilePath") Then
            ResultFilePath = settings("ResultFilePath")
            If Not ResultFilePath.StartsWith("\") AndAlso Not ResultFilePath.Contains(":") Then ResultFilePath = PathBRANORIOapp & "\" & ResultFilePath
        End If
        levelFrom = If(settings.ContainsKey("LevelFrom"), SettingValue(settings, "LevelFrom"), 0)
        levelTo = If(settings.ContainsKey("LevelTo"), SettingValue(settings, "LevelTo"), NLEVEL() - 1)
        iFindtypeEyeshot = SettingValue(settings, "iFindtypeEyeshot")
        iFindEyeshot = SettingValue(settings, "iFindEyeshot") = 1
        iFindEyeShotNumber = SettingValue(settings, "iFindEyeShotNumber")
        iLC_LCOMBINATION_DETAIL_index = SettingValue(settings, "iLC_LCOMBINATION_DETAIL_index")
    End Sub

    ''' <summary>
    ''' Splits a model file into its sections: name -> record lines. The first line (the product
    ''' code) is skipped.
    ''' </summary>
    Private Function ReadSections(ByVal fileName As String) As Dictionary(Of String, List(Of String))
        Dim sections As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        Dim lines() As String = File.ReadAllLines(fileName)
        Dim i As Integer = 1
        Do While i < lines.Length
            Dim name As String = Trim(lines(i))
            i += 1
            If name = "" Then Continue Do
            Dim count As Integer = CInt(Trim(lines(i)))
            i += 1
            Dim records As New List(Of String)
            For k As Integer = 1 To count
                records.Add(lines(i))
                i += 1
            Next
            sections(name) = records
        Loop
        Return sections
    End Function

    Private Function Section(ByVal sections As Dictionary(Of String, List(Of String)), ByVal name As String) As List(Of String)
        If sections.ContainsKey(name) Then Return sections(name)
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' The fields of a record, split on spaces or commas, quotes removed.
    ''' </summary>
    Private Function Fields(ByVal line As String) As String()
        Return line.Replace("""", "").Split(New Char() {" "c, ","c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>The record's text after its first n fields.</summary>
    Private Function RestOfLine(ByVal line As String, ByVal n As Integer) As String
        Dim rest As String = Trim(line)
        For k As Integer = 1 To n
            Dim cut As Integer = rest.IndexOfAny(New Char() {" "c, ","c, ControlChars.Tab})
            rest = If(cut < 0, "", rest.Substring(cut + 1).TrimStart(" "c, ","c, ControlChars.Tab))
        Next
        Return rest.Replace("""", "")
    End Function

    Private Function SettingValue(ByVal settings As Dictionary(Of String, String), ByVal name As String) As Single
        If settings.ContainsKey(name) Then Return Val(settings(name))
        Return 0
    End Function

    ''' <summary>
    ''' Reads "ncorner x1 y1 x2 y2 ..." starting at field k into the 1-based x and y; returns
    ''' ncorner.
    ''' </summary>
    Private Function ReadCorners(ByVal rec() As String, ByVal k As Integer, ByRef x() As Single, ByRef y() As Single) As Integer
        Dim n As Integer = CInt(rec(k))
        ReDim x(n)
        ReDim y(n)
        For j As Integer = 1 To n
            x(j) = CSng(rec(k + 2 * j - 1))
            y(j) = CSng(rec(k + 2 * j))
        Next
        Return n
    End Function

    ''' <summary>Reads "n i1 i2 ..." starting at field k.</summary>
    Private Function ReadIndexList(ByVal rec() As String, ByVal k As Integer) As List(Of Integer)
        Dim list As New List(Of Integer)
        For j As Integer = 1 To CInt(rec(k))
            list.Add(CInt(rec(k + j)))
        Next
        Return list
    End Function

    ''' <summary>
    ''' The column fields: label LevelINDEX x y Shape A B Angle BelowAbove height [ncorner x1 y1 ...].
    ''' </summary>
    Private Sub ReadColumn(ByVal rec() As String, ByRef col As Cols_Structure)
        col.label = rec(0)
        col.LevelINDEX = CInt(rec(1))
        col.Shape = CInt(rec(4))
        col.A = CSng(rec(5))
        col.B = CSng(rec(6))
        col.Angle = CSng(rec(7))
        col.BelowAbove = CInt(rec(8))
        col.Height_file_open = CSng(rec(9))
        If col.Shape = Shape.Complex Then
            col.NoCurves = 1
            ReDim col.CurveArray(1)
            col.CurveArray(1).ncorner = ReadCorners(rec, 10, col.CurveArray(1).x, col.CurveArray(1).y)
        End If
    End Sub

#End Region

End Module
