Imports devDept.Eyeshot.Entities

Public Class ModelTests

    <Fact>
    Public Sub ModelReaderReadsEverySectionOfTheSample()
        General.PathBRANORIOapp = Sample.Folder
        FileIO.ReadModel(Path.Combine(Sample.Folder, "temporarybackup.$"))

        Assert.Equal(2, General.NSTOREY)
        Assert.Equal("Roof", General.LEVELS(3).Name)
        Assert.Equal(3.0!, General.LEVELS(2).Elevation)
        Assert.True(General.Mesh2009)
        Assert.Equal(2, General.LCASE_MAX)
        Assert.Equal("Live load", General.BuildingModelSettings.LoadCaseLabels(2))
        Assert.Equal("ULS 1.2G+1.5Q", General.BuildingModelSettings.LoadCombLabels(1))
        Assert.Equal(1.5!, General.BuildingModelSettings.LoadCombFactors(1, 2))

        Assert.Equal(5, General.NSlabMeshGroup)
        Assert.Equal(2, General.SlabMeshGroups(1).nProfile)
        Assert.Equal(10.5!, General.SlabMeshGroups(1).Profile(2).x(2))
        Assert.Equal(4, General.NBEAM)
        Assert.Equal(0.6!, General.BEAMS(3).depth)
        Assert.Equal(3, General.NWALL)
        Assert.Equal(1, General.WALLS(2).nDoorWindows)
        Assert.Equal(0.9!, General.WALLS(2).DoorWindows(1).y0)
        Assert.Equal(General.EndFixity.PinTop_PinBottom, General.WALLS(3).EndFixity)
        Assert.Equal(8, General.NCOL)
        Assert.Equal(General.Shape.Circular, General.COLUMNS(3).Shape)
        Assert.Equal(30.0!, General.COLUMNS(2).Angle)
        Assert.Equal(6, General.COLUMNS(4).CurveArray(1).ncorner)
        ' A section the file lacks leaves its count 0.
        Assert.Equal(0, General.NSLAB)
    End Sub

    <Fact>
    Public Sub DuplicateCornersAndRowsAreRemovedKeepingTheFirst()
        FileIO.ReadModel(Path.Combine(Sample.Folder, "temporarybackup.$"))
        Numerics.make_zero()
        ' Corners A B B A C: the inner repeat (3) is recorded after the outer one (4).
        With General.COLUMNS(4).CurveArray(1)
            .ncorner = 5 : .x = {0, 0, 1, 1, 0, 1} : .y = {0, 0, 0, 0, 0, 1}
        End With
        With General.GeometryLineGroups(1)
            .ncorner = 5 : .x = {0, 0, 1, 1, 0, 1} : .y = {0, 0, 0, 0, 0, 1}
        End With
        Module1.DeleteDuplicateCornersinComplexColumns()
        Module1.DeleteDuplicateGeometryLineNode2()
        Assert.Equal({0!, 0!, 1!, 1!}, General.COLUMNS(4).CurveArray(1).x)
        Assert.Equal({0!, 0!, 0!, 1!}, General.COLUMNS(4).CurveArray(1).y)
        Assert.Equal({0!, 0!, 1!, 1!}, General.GeometryLineGroups(1).x)
        Assert.Equal({0!, 0!, 0!, 1!}, General.GeometryLineGroups(1).y)

        ' Rows (1,1) (0,0) (1,1) (2,2) into an output holding older rows: the count is of the rows
        ' kept, the origin among them (the second routine leaves the first and last row unsearched).
        Dim rows(,) As Single = {{0, 0, 0}, {0, 1, 1}, {0, 0, 0}, {0, 1, 1}, {0, 2, 2}}
        Dim out1(6, 2) As Single, out2(6, 2) As Single, n1, n2 As Integer
        For i = 1 To 6
            out1(i, 1) = 9 : out1(i, 2) = 9 : out2(i, 1) = 9 : out2(i, 2) = 9
        Next
        Module1.delete_duplicate_elements_in_array_Type2(4, rows, n1, out1)
        Module1.delete_duplicate_elements_in_array_Type2_version2(4, rows, n2, out2)
        Assert.Equal(3, n1)
        Assert.Equal(4, n2)
    End Sub

    <Fact>
    Public Sub SeismicChecksCountEverySlabGroupAndWallOfALevel()
        General.PathBRANORIOapp = Sample.Folder
        FileIO.ReadModel(Path.Combine(Sample.Folder, "temporarybackup.$"))
        Numerics.make_zero()
        ' Level_1 (LevelINDEX 1): the void V1 (4 m2) is under a third of its slabs S1 and S4
        ' (99 + 8.25 m2), though above a third of S4 alone.
        General.SlabMeshGroups(2).area = 99 : General.SlabMeshGroups(3).area = 4 : General.SlabMeshGroups(4).area = 8.25
        Dim imsg = ""
        Module1.Check_A2_I_TDY(imsg)
        Assert.Equal("", imsg)

        ' Ground (LevelINDEX 2) keeps wall 1, (0, 8) to (5, 8), and no column; column 5 of
        ' Level_1 moves onto that wall's end.
        For i = 1 To 4
            General.COLUMNS(i).LevelINDEX = 0
        Next
        General.COLUMNS(5).y = 8
        Dim msg1 = "", msg2 = "", msg3 = ""
        Module1.Check_B3_TDY(msg1, msg2, msg3)
        Assert.Equal("6,  7,  8,  ", msg1)
    End Sub

    <Fact>
    Public Sub LoadBuildsOneBlockPerElementAtItsLevel()
        Dim form = Sample.OpenForm()

        For i = 1 To General.NSlabMeshGroup
            Assert.Equal(General.SlabMeshGroups(i).LevelINDEX, CType(form.Viewport1.Blocks("SlabMeshGroup " & i), myBlock).levelIndex)
        Next
        For i = 1 To General.NBEAM
            Assert.Equal(General.BEAMS(i).LevelINDEX, CType(form.Viewport1.Blocks("Beam " & i), myBlock).levelIndex)
        Next
        For i = 1 To General.NWALL
            Assert.Equal(General.WALLS(i).LevelINDEX, CType(form.Viewport1.Blocks("Wall" & i), myBlock).levelIndex)
        Next
        For i = 1 To General.NCOL
            Assert.Equal(General.COLUMNS(i).LevelINDEX, CType(form.Viewport1.Blocks("Column " & i), myBlock).levelIndex)
        Next
        ' The void group, the ribbed roof, the pin-pin wall and its door as a void.
        Assert.Equal("void", CType(form.Viewport1.Blocks("SlabMeshGroup 3"), myBlock).Description)
        Assert.Equal("ribbed", CType(form.Viewport1.Blocks("SlabMeshGroup 1"), myBlock).Description)
        Assert.Equal("pin-pin", CType(form.Viewport1.Blocks("Wall3"), myBlock).Description)
        Assert.Equal(999, form.Viewport1.Blocks("Wall1").Entities(1).GroupIndex)

        ' A ground-storey column stands from level "Ground" (0) to level 1 (3).
        Dim column = CType(form.Viewport1.Blocks("Column 1").Entities(0), Mesh)
        Assert.Equal(0.0, column.Vertices.Min(Function(p) p.Z), 3)
        Assert.Equal(3.0, column.Vertices.Max(Function(p) p.Z), 3)
        form.Close()
    End Sub

    <Fact>
    Public Sub LevelRangeShowsOnlyThoseLevels()
        Dim form = Sample.OpenForm()
        ' The combos' handler updates colours and visibility.
        form.Combo2.SelectedIndex = 1
        form.Combo3.SelectedIndex = 1

        Assert.True(Sample.BlockShown(form, "Column 5"))      ' level 1
        Assert.False(Sample.BlockShown(form, "Column 1"))     ' level 2
        Assert.False(Sample.BlockShown(form, "Beam 3"))       ' level 0
        Assert.True(Sample.BlockShown(form, "Wall2"))

        ' Check10: the unselected levels stay shown.
        form.Check10.Checked = True
        Assert.True(Sample.BlockShown(form, "Column 1"))
        form.Close()
    End Sub

    <Fact>
    Public Sub FindSettingsColourTheFoundElement()
        Dim form = Sample.OpenForm()
        ' 3dViewParam.$ asks for column 2 (iFindtypeEyeshot 3).
        Assert.Equal(Color.Red.ToArgb(), form.Viewport1.Blocks("Column 2").Entities(0).Color.ToArgb())
        Assert.NotEqual(Color.Red.ToArgb(), form.Viewport1.Blocks("Column 1").Entities(0).Color.ToArgb())
        form.Close()

        ' A support line (type 9) of sample_pt.
        form = Sample.OpenForm(Sample.FolderPT)
        General.iFindtypeEyeshot = 9 : General.iFindEyeshot = True : General.iFindEyeShotNumber = 2
        Sample.CallForm(form, "update_color", 9, "")
        Assert.Equal(Color.Red.ToArgb(), form.Viewport1.Blocks("SupportLine 2").Entities(0).Color.ToArgb())
        Assert.NotEqual(Color.Red.ToArgb(), form.Viewport1.Blocks("SupportLine 1").Entities(0).Color.ToArgb())
        form.Close()
    End Sub

    <Fact>
    Public Sub ColumnWallHistoryIsComparedWithTheModel()
        Dim folder = Sample.CopyOf({"temporarybackup.$"})
        General.PathBRANORIOapp = folder
        FileIO.ReadModel(Path.Combine(folder, "temporarybackup.$"))
        Numerics.make_zero()
        Dim ncol = General.NCOL, nwall = General.NWALL
        Dim colFile = Path.Combine(folder, "column_stages.$"), wallFile = Path.Combine(folder, "wall_stages.$")
        ' A stage file: the count in the third field of the first line, two more header lines,
        ' then index, level and coordinates per member.
        Dim columns = {"0,0," & ncol, "-", "-"}.Concat(Enumerable.Range(1, ncol).Select(Function(c) String.Join(",", c, General.COLUMNS(c).LevelINDEX, General.COLUMNS(c).x, General.COLUMNS(c).y))).ToArray()
        Dim walls = {"0,0," & nwall, "-", "-"}.Concat(Enumerable.Range(1, nwall).Select(Function(w) String.Join(",", w, General.WALLS(w).LevelINDEX, General.WALLS(w).x1, General.WALLS(w).y1, General.WALLS(w).x2, General.WALLS(w).y2))).ToArray()

        ' A model without columns needs no column stage file, one without walls no wall file.
        File.WriteAllLines(wallFile, walls)
        General.NCOL = 0
        Assert.True(FileIO.isColumnWallLoadHistoryDone())
        File.Delete(wallFile)
        File.WriteAllLines(colFile, columns)
        General.NCOL = ncol : General.NWALL = 0
        Assert.True(FileIO.isColumnWallLoadHistoryDone())

        ' A moved column, then a moved wall: no match, and each stage file is closed again.
        General.COLUMNS(1).x += 1
        Assert.False(FileIO.isColumnWallLoadHistoryDone())
        File.Open(colFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        General.COLUMNS(1).x -= 1 : General.NWALL = nwall
        File.WriteAllLines(wallFile, walls)
        General.WALLS(2).y2 += 1
        Assert.False(FileIO.isColumnWallLoadHistoryDone())
        File.Open(wallFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Directory.Delete(folder, True)
    End Sub
End Class
