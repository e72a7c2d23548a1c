Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ''' <summary>
    ''' One block per inclined column: its section (as a column's) from end 1 on its level to end 2
    ''' on the level above.
    ''' </summary>
    Private Sub plot_inclined_columns()
        For i As Integer = 1 To NCOL_INCLINED
            Dim col As InclinedColumn_Structure = COLUMNS_INCLINED(i)
            Dim section As Cols_Structure = col.GeneralProperty
            section.x = col.x1
            section.y = col.y1
            Dim z1 As Single = LevelElevation(section.LevelINDEX)
            Dim z2 As Single = LevelElevation(section.LevelINDEX - 1)
            b_col_inc(i) = New myBlock
            b_col_inc(i).levelIndex = section.LevelINDEX
            b_col_inc(i).Entities.Add(Prism(ColumnOutline(section), z1, z2, col.x2 - col.x1, col.y2 - col.y1))
            AddBlock("InclinedColumn " & i, b_col_inc(i))
        Next
    End Sub

    ''' <summary>One block per pile: a cylinder of its diameter hanging its length below its level.</summary>
    Private Sub plot_piles()
        For i As Integer = 1 To NPiles
            Dim section As New Cols_Structure
            section.Shape = Shape.Circular
            section.x = PILES(i).x
            section.y = PILES(i).y
            section.A = PILES(i).diameter
            Dim z As Single = LevelElevation(PILES(i).LevelINDEX)
            b_pile(i) = New myBlock
            b_pile(i).levelIndex = PILES(i).LevelINDEX
            b_pile(i).Entities.Add(Prism(ColumnOutline(section), z - PILES(i).Length, z))
            AddBlock("Pile " & i, b_pile(i))
        Next
    End Sub

    ''' <summary>One block per spring: a zigzag of 0.6 under its point on the lowest level.</summary>
    Private Sub plot_springs()
        For i As Integer = 1 To NSPRING
            Dim z As Single = LEVELS(1).Elevation
            Dim pts(7) As Point3D
            For j As Integer = 0 To 7
                Dim side As Single = If(j = 0 Or j = 7, 0, If(j Mod 2 = 1, 0.1!, -0.1!))
                pts(j) = New Point3D(SPRINGS(i).x + side, SPRINGS(i).y, z - j * 0.6 / 7)
            Next
            b_spring(i) = New myBlock
            b_spring(i).levelIndex = NLEVEL() - 1
            b_spring(i).Entities.Add(New LinearPath(pts))
            AddBlock("Spring " & i, b_spring(i))
        Next
    End Sub

    ''' <summary>
    ''' One block per brace: a line from its first end on its level to its second end on the level
    ''' FloorsAbove storeys up (get_bracing_height_storey).
    ''' </summary>
    Private Sub plot_bracings()
        For i As Integer = 1 To NBRACING
            Dim tt, z1, z2 As Single
            get_bracing_height_storey(i, tt, z1, z2)
            b_br(i) = New myBlock
            b_br(i).levelIndex = BRACINGS(i).LevelINDEX
            b_br(i).Entities.Add(New Line(BRACINGS(i).x1, BRACINGS(i).y1, z1, BRACINGS(i).x2, BRACINGS(i).y2, z2))
            AddBlock("Bracing " & i, b_br(i))
        Next
    End Sub

    ''' <summary>
    ''' One block per slab mesh group in contact with the soil: a layer of soil 0.3 deep under the
    ''' slab.
    ''' </summary>
    Private Sub plot_soil()
        For i As Integer = 1 To NSlabMeshGroup
            Dim group As SlabMeshGroup_Structure = SlabMeshGroups(i)
            If group.soilContact <> YesNo.Yes Or group.nProfile < 1 Or group.thickness <= 0 Then Continue For
            Dim outer As ClosedLine_Structure = group.Profile(group.nProfile)
            Dim z As Single = LevelElevation(group.LevelINDEX) - group.thickness
            b_soil(i) = New myBlock
            b_soil(i).levelIndex = group.LevelINDEX
            b_soil(i).Entities.Add(Prism(Corners(outer.ncorner, outer.x, outer.y), z - 0.3!, z))
            AddBlock("Soil " & i, b_soil(i))
        Next
    End Sub

    ''' <summary>One block per geometry line group: its outline at its level, closed when it is.</summary>
    Private Sub plot_geometrylinegroups()
        For i As Integer = 1 To NGeometryLineGroup
            Dim group As GeometryLineGroup_Structure = GeometryLineGroups(i)
            Dim outline As List(Of PointF) = Corners(group.ncorner, group.x, group.y)
            If outline.Count < 2 Then Continue For
            Dim z As Single = LevelElevation(group.LevelINDEX)
            Dim n As Integer = If(group.closed_line_groupNo = 1, outline.Count, outline.Count - 1)
            Dim pts(n) As Point3D
            For j As Integer = 0 To n
                pts(j) = New Point3D(outline(j Mod outline.Count).X, outline(j Mod outline.Count).Y, z)
            Next
            b_geometrylinegroups(i) = New myBlock
            b_geometrylinegroups(i).levelIndex = group.LevelINDEX
            b_geometrylinegroups(i).Entities.Add(New LinearPath(pts))
            AddBlock("GeometryLineGroup " & i, b_geometrylinegroups(i))
        Next
    End Sub

    ''' <summary>
    ''' One level line per level, b_level_lines(i) for LEVELS(i): a line at the level's elevation
    ''' along the front of the model, a metre beyond its plan extent.
    ''' </summary>
    Private Sub plot_level_lines()
        Dim xmin, ymin, xmax, ymax As Single
        GetModelExtent(xmin, ymin, xmax, ymax)
        For i As Integer = 1 To NLEVEL()
            b_level_lines(i) = New myBlock
            b_level_lines(i).levelIndex = NLEVEL() - i
            b_level_lines(i).Entities.Add(New Line(xmin - 1, ymin - 1, LEVELS(i).Elevation, xmax + 1, ymin - 1, LEVELS(i).Elevation))
            AddBlock("LevelLine " & i, b_level_lines(i))
        Next
    End Sub

End Class
