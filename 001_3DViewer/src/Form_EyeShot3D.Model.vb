Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    Private Sub Form_EyeShot3D_Load(sender As Object, e As EventArgs) Handles Me.Load
        BrandLocality.InitializeValue()
        LoadModelView()
    End Sub

    ''' <summary>
    ''' Reads temporarybackup.$ and 3dViewParam.$ from the input folder (PathBRANORIOapp), sizes the
    ''' block and label arrays, fills the level and load case combos and builds the model's blocks.
    ''' Without the two files (only possible without arguments, programType 4) the view stays
    ''' empty.
    ''' </summary>
    Friend Sub LoadModelView()
        ' A running animation (File > Open) stops first: its handler stops the timer and restores the view.
        Check5.Checked = False
        Check9.Checked = False
        FormLoading = True
        Viewport1.Entities.Clear()
        Viewport1.Blocks.Clear()
        Viewport1.Labels.Clear()

        Dim levelFrom As Integer = 0
        Dim levelTo As Integer = 0
        If IO.File.Exists(PathBRANORIOapp & "\temporarybackup.$") And IO.File.Exists(PathBRANORIOapp & "\3dViewParam.$") Then
            FileIO.ReadModel(PathBRANORIOapp & "\temporarybackup.$")
            FileIO.ReadViewParam(PathBRANORIOapp & "\3dViewParam.$", levelFrom, levelTo)
        End If
        make_zero()

        SizeModelArrays()
        SetViewColors()

        Legend0 = New Legend()
        Legend0.Visible = False
        Viewport1.Viewports(0).Legends.Clear()
        Viewport1.Viewports(0).Legends.Add(Legend0)

        Combo2.Items.Clear()
        Combo3.Items.Clear()
        For levelIndex As Integer = 0 To NLEVEL() - 1
            Combo2.Items.Add(New C1.Win.C1InputPanel.InputOption(LEVELS(NLEVEL() - levelIndex).Name))
            Combo3.Items.Add(New C1.Win.C1InputPanel.InputOption(LEVELS(NLEVEL() - levelIndex).Name))
        Next
        Combo2.SelectedIndex = levelFrom
        Combo3.SelectedIndex = levelTo

        ComboBox1.Items.Clear()
        For lc As Integer = 1 To LCASE_MAX
            ComboBox1.Items.Add(New C1.Win.C1InputPanel.InputOption(lc.ToString() & ": " & BuildingModelSettings.LoadCaseLabels(lc)))
        Next
        If LCASE_MAX > 0 Then ComboBox1.SelectedIndex = 0

        plot_ground()
        If Mesh2009 Then plot_slabmeshgroups() Else plot_slabs()
        plot_beams()
        plot_walls()
        plot_columns()
        plot_inclined_columns()
        plot_piles()
        plot_springs()
        plot_bracings()
        If Mesh2009 Then
            plot_soil()
            plot_geometrylinegroups()
        End If
        plot_level_lines()
        Dim error_message As String = ""
        If programType = myProgramType.fb_3d Then plot_tendons(error_message)
        If Check52.Checked Then plot_level_label(error_message)

        FillAnimationCombos()
        LoadInternalForcesDiagrams()
        SetLoadSizes()
        SetupResultsGroup()
        update_color(999)
        update_visibility(999)
        DisplayMode()
        FormLoading = False
    End Sub

    ''' <summary>
    ''' Sizes every block and label array the update routines index: the element arrays to their
    ''' counts (slot 0 unused), the load arrays to slot 0 alone (unbuilt, as update_plotting tests).
    ''' </summary>
    Private Sub SizeModelArrays()
        ReDim b_slab(NSLAB) : ReDim m_slab_label(NSLAB)
        ReDim b_slabmeshgroup(NSlabMeshGroup) : ReDim m_slabmeshgroup_label(NSlabMeshGroup)
        ReDim b_soil(NSlabMeshGroup)
        ReDim b_geometrylinegroups(NGeometryLineGroup) : ReDim m_geometrylinegroups_label(NGeometryLineGroup)
        ReDim b_beam(NBEAM) : ReDim m_beam_label(NBEAM)
        ReDim b_wall(NWALL) : ReDim m_wall_label(NWALL)
        ReDim m_SWC_label(nSWC)
        ReDim b_br(NBRACING) : ReDim m_br_label(NBRACING)
        ReDim b_col(NCOL) : ReDim m_col_label(NCOL)
        ReDim b_col_inc(NCOL_INCLINED) : ReDim m_col_inc_label(NCOL_INCLINED)
        ReDim b_pile(NPiles) : ReDim m_pile_label(NPiles)
        ReDim b_spring(NSPRING) : ReDim m_spring_label(NSPRING)
        ReDim b_tendon(NTENDON) : ReDim m_tendon_label(NTENDON)
        ReDim b_supportline(NSupportLine) : ReDim m_supportline_label(NSupportLine)
        ReDim b_PL(0) : ReDim m_PL_label(0)
        ReDim b_LL(0) : ReDim m_LL_label(0)
        ReDim b_HL(0) : ReDim m_HL_label(0)
        ReDim b_PP(0) : ReDim m_PP_label(0)
        ReDim b_AL(0) : ReDim m_AL_label(0)
        ReDim b_level_lines(NLEVEL())
        ReDim m_level_labels(NLEVEL(), 2)

        ReDim b_slab_deformed_hor(NLEVEL())
        ReDim b_slab_deformed_triangle(NLEVEL())
        ReDim b_slab_undeformed_wire(NLEVEL())
        ReDim b_wall_deformed(NWALL) : ReDim b_wall_undeformed_wire(NWALL)
        ReDim b_col_deformed(NCOL) : ReDim b_col_undeformed_wire(NCOL)
        ReDim b_col_inc_deformed(NCOL_INCLINED) : ReDim b_col_inc_undeformed_wire(NCOL_INCLINED)

        ReDim b_slab_modeshape(Math.Max(NSLAB, NGeometryLineGroup))
        ReDim b_col_modeshape(NCOL)
        ReDim b_wall_modeshape(NWALL)
        b_jointbox_modeshape = Nothing
    End Sub

    ''' <summary>The element colours, and the transparencies from their track bars.</summary>
    Private Sub SetViewColors()
        slab_color = Color.FromArgb(190, 190, 190)
        slab_void_color = Color.White
        ribbed_slab_color = Color.FromArgb(222, 205, 140)
        beam_color = Color.FromArgb(70, 110, 170)
        wall_color = Color.FromArgb(205, 170, 125)
        wall_core_color = Color.FromArgb(220, 80, 40)
        wall_void_color = Color.White
        column_color = Color.FromArgb(90, 90, 100)
        columncircle_color = column_color
        columncomplex_color = column_color
        columninclined_color = Color.FromArgb(120, 80, 150)
        pile_color = Color.FromArgb(140, 90, 50)
        bracing_color = Color.FromArgb(150, 60, 150)
        spring_color = Color.FromArgb(40, 140, 60)
        soil_color = Color.FromArgb(150, 110, 70)
        geometryline_color = Color.Black
        tendon_color = Color.Blue
        supportline_color = Color.DarkGreen
        PL_color = Color.Red
        LL_color = Color.OrangeRed
        PP_color = Color.DeepSkyBlue
        HL_color = Color.DarkOrange
        find_color = Color.Red
        findtendon_color = Color.Magenta
        find_load_color = Color.Magenta

        building_transparent = TrackBar1.Value
        slab_transparent = TrackBar2.Value
        beam_transparent = TrackBar3.Value
        wall_transparent = TrackBar4.Value
        column_transparent = TrackBar5.Value
        soil_transparent = 120
    End Sub

#Region "Geometry builders"

    ''' <summary>Elevation of a level given by its LevelINDEX (0 = top).</summary>
    Private Function LevelElevation(ByVal levelIndex As Integer) As Single
        Return LEVELS(NLEVEL() - levelIndex).Elevation
    End Function

    ''' <summary>
    ''' Bottom and top of a wall or column standing on its level: the storey above the level for
    ''' programType 1, the element's own height above or below the slab for programType 2 and 3.
    ''' </summary>
    Private Sub VerticalExtent(ByVal levelIndex As Integer, ByVal height As Single, ByVal belowAbove As General.Location, ByRef z1 As Single, ByRef z2 As Single)
        z1 = LevelElevation(levelIndex)
        z2 = z1 + height
        If programType <> myProgramType.oxst And belowAbove = General.Location.Below Then
            z2 = z1
            z1 = z1 - height
        End If
    End Sub

    ''' <summary>The tag update_visibility reads for a wall or column of programType 2 and 3.</summary>
    Private Function AboveBelow(ByVal belowAbove As General.Location) As String
        If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then
            If belowAbove = General.Location.Above Then Return "above"
            Return "below"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Adds the block to the viewport under its name and places it with a block reference at the
    ''' identity transformation.
    ''' </summary>
    Private Sub AddBlock(ByVal name As String, ByVal blk As myBlock)
        Viewport1.Blocks.Add(name, blk)
        Dim trans As New Transformation
        trans.Identity()
        Viewport1.Entities.Add(New BlockReference(trans, name))
    End Sub

    ''' <summary>
    ''' A closed solid: the plan outline (any orientation, not closed) extruded from z1 to z2, its
    ''' top moved by (dx, dy), as one mesh of bottom, top and side faces.
    ''' </summary>
    Private Function Prism(ByVal outline As IList(Of PointF), ByVal z1 As Single, ByVal z2 As Single, Optional ByVal dx As Single = 0, Optional ByVal dy As Single = 0) As Mesh
        Dim n As Integer = outline.Count
        Dim flat(n - 1) As Point3D
        For j As Integer = 0 To n - 1
            flat(j) = New Point3D(outline(j).X, outline(j).Y, 0)
        Next
        Dim face As Mesh = Mesh.CreatePlanar(Plane.XY, flat, Mesh.natureType.Plain)
        Dim solid As New Mesh(Mesh.natureType.Plain)
        ReDim solid.Vertices(2 * n - 1)
        For j As Integer = 0 To n - 1
            solid.Vertices(j) = New Point3D(outline(j).X, outline(j).Y, z1)
            solid.Vertices(n + j) = New Point3D(outline(j).X + dx, outline(j).Y + dy, z2)
        Next
        Dim triangles As New List(Of IndexTriangle)
        For Each t As IndexTriangle In face.Triangles
            triangles.Add(New IndexTriangle(t.V1, t.V3, t.V2))
            triangles.Add(New IndexTriangle(n + t.V1, n + t.V2, n + t.V3))
        Next
        For j As Integer = 0 To n - 1
            Dim k As Integer = (j + 1) Mod n
            triangles.Add(New IndexTriangle(j, k, n + k))
            triangles.Add(New IndexTriangle(j, n + k, n + j))
        Next
        solid.Triangles = triangles.ToArray()
        Return solid
    End Function

    ''' <summary>The plan rectangle of a straight member of width w from (x1,y1) to (x2,y2).</summary>
    Private Function MemberOutline(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal w As Single) As PointF()
        Dim p(3) As PointF
        Dim length As Single = get_distance_two_points(x1, y1, x2, y2)
        node_bw_2pointsY(x1, y1, x2, y2, 0, w / 2, p(0).X, p(0).Y)
        node_bw_2pointsY(x1, y1, x2, y2, length, w / 2, p(1).X, p(1).Y)
        node_bw_2pointsY(x1, y1, x2, y2, length, -w / 2, p(2).X, p(2).Y)
        node_bw_2pointsY(x1, y1, x2, y2, 0, -w / 2, p(3).X, p(3).Y)
        Return p
    End Function

    Private Function Corners(ByVal n As Integer, ByVal x() As Single, ByVal y() As Single) As List(Of PointF)
        Dim outline As New List(Of PointF)
        For j As Integer = 1 To n
            ' An outline may repeat its first corner at the end.
            If j = n And n > 3 And x(j) = x(1) And y(j) = y(1) Then Exit For
            outline.Add(New PointF(x(j), y(j)))
        Next
        Return outline
    End Function

    ''' <summary>The outline drawn in black (GroupIndex 888) at height z.</summary>
    Private Function EdgeLine(ByVal outline As IList(Of PointF), ByVal z As Single) As LinearPath
        Dim pts(outline.Count) As Point3D
        For j As Integer = 0 To outline.Count
            pts(j) = New Point3D(outline(j Mod outline.Count).X, outline(j Mod outline.Count).Y, z)
        Next
        Dim edge As New LinearPath(pts)
        edge.GroupIndex = 888
        Return edge
    End Function

    ''' <summary>
    ''' The ground: a quad under the lowest level, a fifth larger than the model's plan extent.
    ''' </summary>
    Private Sub plot_ground()
        Dim xmin, ymin, xmax, ymax As Single
        GetModelExtent(xmin, ymin, xmax, ymax)
        Dim dx As Single = (xmax - xmin) * 0.2 + 1
        Dim dy As Single = (ymax - ymin) * 0.2 + 1
        Dim z As Single = 0
        If NLEVEL() > 0 Then z = LEVELS(1).Elevation
        m_ground = New Quad(New Point3D(xmin - dx, ymin - dy, z), New Point3D(xmax + dx, ymin - dy, z), New Point3D(xmax + dx, ymax + dy, z), New Point3D(xmin - dx, ymax + dy, z))
        Viewport1.Entities.Add(m_ground)
    End Sub

    ''' <summary>
    ''' The plan extent of the model over all levels (GetModelBoundary_Level); 0 to 1 when empty.
    ''' </summary>
    Private Sub GetModelExtent(ByRef xmin As Single, ByRef ymin As Single, ByRef xmax As Single, ByRef ymax As Single)
        xmin = Single.MaxValue : ymin = Single.MaxValue
        xmax = Single.MinValue : ymax = Single.MinValue
        For levelIndex As Integer = 0 To NLEVEL() - 1
            Dim a, b, c, d As Single
            GetModelBoundary_Level(levelIndex, a, b, c, d)
            If a <= c Then
                xmin = Math.Min(xmin, a) : ymin = Math.Min(ymin, b)
                xmax = Math.Max(xmax, c) : ymax = Math.Max(ymax, d)
            End If
        Next
        If xmin > xmax Then
            xmin = 0 : ymin = 0 : xmax = 1 : ymax = 1
        End If
    End Sub

    ''' <summary>
    ''' One block per slab (Mesh2009 off): the outline extruded down from the level by its
    ''' thickness, with a black top edge; "ribbed" when its slab type is ribbed.
    ''' </summary>
    Private Sub plot_slabs()
        For i As Integer = 1 To NSLAB
            Dim outline As List(Of PointF) = Corners(SLABS(i).ncorner, SLABS(i).x, SLABS(i).y)
            If outline.Count < 3 Then Continue For
            Dim z As Single = LevelElevation(SLABS(i).LevelINDEX)
            b_slab(i) = New myBlock
            b_slab(i).levelIndex = SLABS(i).LevelINDEX
            Dim structureType As Integer, ribbed As Boolean
            isRibbedSlab(i, structureType, ribbed)
            If ribbed Then b_slab(i).Description = "ribbed"
            b_slab(i).Entities.Add(Prism(outline, z - SLABS(i).thickness, z))
            b_slab(i).Entities.Add(EdgeLine(outline, z))
            AddBlock("Slab " & i, b_slab(i))
        Next
    End Sub

    ''' <summary>
    ''' One block per slab mesh group (Mesh2009): its outline (the last profile) extruded down
    ''' from the level by its thickness, a black top edge, and its holes as black outlines. A group
    ''' of no thickness is a "void" (drawn flat); a ribbed slab type gives "ribbed".
    ''' </summary>
    Private Sub plot_slabmeshgroups()
        For i As Integer = 1 To NSlabMeshGroup
            Dim group As SlabMeshGroup_Structure = SlabMeshGroups(i)
            If group.nProfile < 1 Then Continue For
            Dim outer As ClosedLine_Structure = group.Profile(group.nProfile)
            Dim outline As List(Of PointF) = Corners(outer.ncorner, outer.x, outer.y)
            If outline.Count < 3 Then Continue For
            Dim z As Single = LevelElevation(group.LevelINDEX)
            b_slabmeshgroup(i) = New myBlock
            b_slabmeshgroup(i).levelIndex = group.LevelINDEX
            Dim structureType As Integer, ribbed As Boolean
            isRibbedSlab(i, structureType, ribbed)
            If group.thickness <= 0 Then
                b_slabmeshgroup(i).Description = "void"
            ElseIf ribbed Then
                b_slabmeshgroup(i).Description = "ribbed"
            End If
            b_slabmeshgroup(i).Entities.Add(Prism(outline, z - Math.Max(group.thickness, 0), z))
            b_slabmeshgroup(i).Entities.Add(EdgeLine(outline, z))
            For p As Integer = 1 To group.nProfile - 1
                b_slabmeshgroup(i).Entities.Add(EdgeLine(Corners(group.Profile(p).ncorner, group.Profile(p).x, group.Profile(p).y), z))
            Next
            AddBlock("SlabMeshGroup " & i, b_slabmeshgroup(i))
        Next
    End Sub

    ''' <summary>One block per beam: a box of its width, hanging its depth below the level.</summary>
    Private Sub plot_beams()
        For i As Integer = 1 To NBEAM
            Dim z As Single = LevelElevation(BEAMS(i).LevelINDEX)
            b_beam(i) = New myBlock
            b_beam(i).levelIndex = BEAMS(i).LevelINDEX
            b_beam(i).Entities.Add(Prism(MemberOutline(BEAMS(i).x1, BEAMS(i).y1, BEAMS(i).x2, BEAMS(i).y2, BEAMS(i).width), z - BEAMS(i).depth, z))
            AddBlock("Beam " & i, b_beam(i))
        Next
    End Sub

    ''' <summary>
    ''' One block per wall, named "Wall" &amp; n: the wall body (entity 0) of its thickness over
    ''' its height, and each door or window as a void (GroupIndex 999) on both faces. "pin-pin"
    ''' (programType 1) or "above"/"below" (programType 2 and 3) as update_visibility reads them.
    ''' </summary>
    Private Sub plot_walls()
        For i As Integer = 1 To NWALL
            Dim wall As Walls_Structure = WALLS(i)
            Dim z1, z2 As Single
            VerticalExtent(wall.LevelINDEX, wall.Height(), wall.BelowAbove, z1, z2)
            b_wall(i) = New myBlock
            b_wall(i).levelIndex = wall.LevelINDEX
            b_wall(i).Description = AboveBelow(wall.BelowAbove)
            If programType = myProgramType.oxst And wall.EndFixity = EndFixity.PinTop_PinBottom Then b_wall(i).Description = "pin-pin"
            b_wall(i).Entities.Add(Prism(MemberOutline(wall.x1, wall.y1, wall.x2, wall.y2, wall.thickness), z1, z2))
            For k As Integer = 1 To wall.nDoorWindows
                Dim opening As Wall_DoorWindow_structure = wall.DoorWindows(k)
                For Each side As Single In {wall.thickness / 2 + 0.001!, -wall.thickness / 2 - 0.001!}
                    Dim xa, ya, xb, yb As Single
                    node_bw_2pointsY(wall.x1, wall.y1, wall.x2, wall.y2, opening.x0, side, xa, ya)
                    node_bw_2pointsY(wall.x1, wall.y1, wall.x2, wall.y2, opening.x0 + opening.width, side, xb, yb)
                    Dim void As New Quad(New Point3D(xa, ya, z1 + opening.y0), New Point3D(xb, yb, z1 + opening.y0),
                                         New Point3D(xb, yb, z1 + opening.y0 + opening.height), New Point3D(xa, ya, z1 + opening.y0 + opening.height))
                    void.GroupIndex = 999
                    b_wall(i).Entities.Add(void)
                Next
            Next
            AddBlock("Wall" & i, b_wall(i))
        Next
    End Sub

    ''' <summary>
    ''' One block per column over its height: a rectangle A x B turned by Angle, a circle of
    ''' diameter A, or a complex outline (CurveArray(1), relative to the column's point).
    ''' </summary>
    Private Sub plot_columns()
        For i As Integer = 1 To NCOL
            Dim col As Cols_Structure = COLUMNS(i)
            Dim z1, z2 As Single
            VerticalExtent(col.LevelINDEX, col.Height(), col.BelowAbove, z1, z2)
            b_col(i) = New myBlock
            b_col(i).levelIndex = col.LevelINDEX
            b_col(i).Description = AboveBelow(col.BelowAbove)
            b_col(i).Entities.Add(Prism(ColumnOutline(col), z1, z2))
            AddBlock("Column " & i, b_col(i))
        Next
    End Sub

    ''' <summary>The plan outline of a column section centred on (x, y).</summary>
    Private Function ColumnOutline(ByVal col As Cols_Structure) As List(Of PointF)
        Dim outline As New List(Of PointF)
        Select Case col.Shape
            Case Shape.Circular
                For j As Integer = 0 To 15
                    outline.Add(New PointF(col.x + col.A / 2 * Math.Cos(j * Math.PI / 8), col.y + col.A / 2 * Math.Sin(j * Math.PI / 8)))
                Next
            Case Shape.Complex
                For Each p As PointF In Corners(col.CurveArray(1).ncorner, col.CurveArray(1).x, col.CurveArray(1).y)
                    outline.Add(New PointF(col.x + p.X, col.y + p.Y))
                Next
            Case Else
                Dim c(3) As PointF
                column_angle(col.x, col.y, col.A, col.B, col.Angle, c(0).X, c(0).Y, c(1).X, c(1).Y, c(2).X, c(2).Y, c(3).X, c(3).Y)
                outline.AddRange(c)
        End Select
        Return outline
    End Function

#End Region

End Class
