Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ''' <summary>The mesh nodes of each level (by LEVELS index) the deformed shape was built on.</summary>
    Private deformedMeshNodes()() As Nodes_Structure
    ''' <summary>The x, y, z displacements of the deformed shape's load case, one row per node of displ.$.</summary>
    Private deformedDispl(,) As Single

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If FormLoading Then Return
        ShowDeformedShape()
    End Sub

    Private Sub DeformedOptions_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged, RadioButton13.CheckedChanged, RadioButton14.CheckedChanged
        If FormLoading Or Not CheckBox1.Checked Then Return
        update_visibility(17)
    End Sub

    ''' <summary>
    ''' CheckBox1 ticked: builds the deformed shape of the detail load case (once per model), hides
    ''' the building and shows the deformed shape (code 17), as triangles unless the outline is
    ''' chosen. Unticked: hides the deformed shape and shows the building again.
    ''' </summary>
    Private Sub ShowDeformedShape()
        If CheckBox1.Checked Then
            If NLEVEL() > 0 AndAlso b_slab_undeformed_wire(1) Is Nothing Then plot_deformed_shape(iLC_LCOMBINATION_DETAIL_index)
            If Not RadioButton14.Checked Then RadioButton13.Checked = True
            HideBuilding()
            update_color(17)
            update_visibility(17)
        Else
            update_visibility(17)
            update_visibility(999)
        End If
    End Sub

    ''' <summary>Hides every entity of the building's element blocks (code 999 shows them again).</summary>
    Private Sub HideBuilding()
        For Each blocks As myBlock() In {b_slab, b_slabmeshgroup, b_soil, b_geometrylinegroups, b_beam, b_wall, b_col, b_col_inc, b_pile, b_spring, b_br}
            For Each blk As myBlock In blocks
                If blk Is Nothing Then Continue For
                For Each ent As Entity In blk.Entities
                    ent.Visible = False
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the deformed shape of load case lcIndex (0-based) from the result folder: each
    ''' level's mesh (meshNN.$) moved by its nodal displacements (displ.$) as triangles, each
    ''' level's slab outlines moved by its storey drift (hdisplNN.$), the walls and columns between
    ''' their moved end nodes, and the undeformed wireframes. One scale (scale_factor) draws the
    ''' largest displacement (dmax) at a twentieth of the model's size. Nothing without displ.$.
    ''' </summary>
    Private Sub plot_deformed_shape(ByVal lcIndex As Integer)
        If Not IO.File.Exists(ResultFilePath & "\displ.$") Then Return
        deformedDispl = ReadNodalDisplacements(lcIndex)
        dmax = 0
        For Each d As Single In deformedDispl
            dmax = Math.Max(dmax, Math.Abs(d))
        Next
        Dim xmin, ymin, xmax, ymax As Single
        GetModelExtent(xmin, ymin, xmax, ymax)
        Dim size As Single = Math.Max(Math.Max(xmax - xmin, ymax - ymin), LEVELS(NLEVEL()).Elevation - LEVELS(1).Elevation)
        scale_factor = If(dmax > 0, size / 20 / dmax, 0)

        plot_slabs_deformed(lcIndex + 1)
        plot_walls_deformed()
        plot_columns_deformed()
        plot_inclined_columns_deformed()
    End Sub

    ''' <summary>
    ''' The x, y, z displacements (columns 1 to 3) of every node for load case lcIndex from displ.$:
    ''' per load case two header lines, then one "node, dx, dy, dz" row per node of every level,
    ''' levels from the top.
    ''' </summary>
    Private Function ReadNodalDisplacements(ByVal lcIndex As Integer) As Single(,)
        Dim total As Integer = 0
        For i As Integer = 1 To NLEVEL()
            total += LEVELS(i).NNode
        Next
        Dim displ(total, 3) As Single
        Dim lines() As String = IO.File.ReadAllLines(ResultFilePath & "\displ.$")
        Dim first As Integer = lcIndex * (2 + total) + 2
        For n As Integer = 1 To Math.Min(total, lines.Length - first)
            Dim words() As String = lines(first + n - 1).Split(","c)
            For k As Integer = 1 To 3
                displ(n, k) = Val(words(k))
            Next
        Next
        Return displ
    End Function

    ''' <summary>
    ''' Per level (LEVELS index i): the mesh's triangles moved (b_slab_deformed_triangle), the slab
    ''' outlines moved by the level's largest X and Y storey drift of load case lc
    ''' (b_slab_deformed_hor; ReadStoreyDrifts keeps magnitudes, row LevelINDEX + 1, none for the
    ''' lowest level) and the outlines in place (b_slab_undeformed_wire).
    ''' </summary>
    Private Sub plot_slabs_deformed(ByVal lc As Integer)
        Dim dx(NLEVEL(), 4) As Single, dy(NLEVEL(), 4) As Single, ierr As Integer
        ' ReadStoreyDrifts reads the grid, which this viewer lacks.
        If Grid Is Nothing Then ReDim Grid(1)
        ReadStoreyDrifts(0, lc, dx, dy, ierr)

        ReDim deformedMeshNodes(NLEVEL())
        For i As Integer = 1 To NLEVEL()
            Dim levelIndex As Integer = NLEVEL() - i
            Dim z As Single = LEVELS(i).Elevation
            b_slab_deformed_triangle(i) = LevelBlock(levelIndex)
            FileIO.MeshRead(levelIndex, ierr)
            If ierr = 0 Then
                deformedMeshNodes(i) = NODE_XY
                For e As Integer = 1 To NELEMENT
                    b_slab_deformed_triangle(i).Entities.Add(New Triangle(MovedNode(i, ELM_NODE(e, 1)), MovedNode(i, ELM_NODE(e, 2)), MovedNode(i, ELM_NODE(e, 3))))
                Next
            End If
            b_slab_deformed_hor(i) = LevelBlock(levelIndex)
            b_slab_undeformed_wire(i) = LevelBlock(levelIndex)
            For Each outline As List(Of PointF) In LevelOutlines(levelIndex)
                Dim moved As LinearPath = EdgeLine(outline, z)
                moved.Translate(dx(levelIndex + 1, 4) * scale_factor, dy(levelIndex + 1, 4) * scale_factor, 0)
                b_slab_deformed_hor(i).Entities.Add(moved)
                b_slab_undeformed_wire(i).Entities.Add(EdgeLine(outline, z))
            Next
            AddBlock("Deformed slab " & i, b_slab_deformed_triangle(i))
            AddBlock("Drift outline " & i, b_slab_deformed_hor(i))
            AddBlock("Undeformed slab " & i, b_slab_undeformed_wire(i))
        Next
    End Sub

    ''' <summary>Each wall as a quad between its moved end nodes, and its undeformed outline.</summary>
    Private Sub plot_walls_deformed()
        For w As Integer = 1 To NWALL
            Dim wall As Walls_Structure = WALLS(w)
            Dim z1, z2 As Single
            VerticalExtent(wall.LevelINDEX, wall.Height(), wall.BelowAbove, z1, z2)
            Dim deformed As New Quad(DeformedPoint(wall.x1, wall.y1, z1), DeformedPoint(wall.x2, wall.y2, z1), DeformedPoint(wall.x2, wall.y2, z2), DeformedPoint(wall.x1, wall.y1, z2))
            Dim wire As New LinearPath({New Point3D(wall.x1, wall.y1, z1), New Point3D(wall.x2, wall.y2, z1), New Point3D(wall.x2, wall.y2, z2), New Point3D(wall.x1, wall.y1, z2), New Point3D(wall.x1, wall.y1, z1)})
            AddDeformedPair("wall " & w, wall.LevelINDEX, AboveBelow(wall.BelowAbove), deformed, wire, b_wall_deformed(w), b_wall_undeformed_wire(w))
        Next
    End Sub

    ''' <summary>Each column as a line between its moved end nodes, and its undeformed axis.</summary>
    Private Sub plot_columns_deformed()
        For c As Integer = 1 To NCOL
            Dim col As Cols_Structure = COLUMNS(c)
            Dim z1, z2 As Single
            VerticalExtent(col.LevelINDEX, col.Height(), col.BelowAbove, z1, z2)
            AddDeformedPair("column " & c, col.LevelINDEX, AboveBelow(col.BelowAbove), New Line(DeformedPoint(col.x, col.y, z1), DeformedPoint(col.x, col.y, z2)),
                            New Line(col.x, col.y, z1, col.x, col.y, z2), b_col_deformed(c), b_col_undeformed_wire(c))
        Next
    End Sub

    ''' <summary>
    ''' Each inclined column from its level to the level above, its ends moved by the deflections
    ''' read_inclined_column_deflections finds, and its undeformed axis (blue: update_color(17) has
    ''' no colour for it).
    ''' </summary>
    Private Sub plot_inclined_columns_deformed()
        If NCOL_INCLINED <= 0 Then Return
        Dim x1(NCOL_INCLINED), y1(NCOL_INCLINED), z1(NCOL_INCLINED), x2(NCOL_INCLINED), y2(NCOL_INCLINED), z2(NCOL_INCLINED) As Single
        Dim message As String = ""
        ilevelComboindexCount = NLEVEL()
        read_inclined_column_deflections(x1, y1, z1, x2, y2, z2, message)
        Dim s As Single = scale_factor
        For c As Integer = 1 To NCOL_INCLINED
            Dim col As InclinedColumn_Structure = COLUMNS_INCLINED(c)
            Dim levelIndex As Integer = col.GeneralProperty.LevelINDEX
            Dim za As Single = LevelElevation(levelIndex)
            Dim zb As Single = za + LEVELS(NLEVEL() - levelIndex).Height
            Dim deformed As New Line(col.x1 + x1(c) * s, col.y1 + y1(c) * s, za + z1(c) * s, col.x2 + x2(c) * s, col.y2 + y2(c) * s, zb + z2(c) * s)
            Dim wire As New Line(col.x1, col.y1, za, col.x2, col.y2, zb)
            wire.ColorMethod = colorMethodType.byEntity
            wire.Color = Color.Blue
            AddDeformedPair("inclined column " & c, levelIndex, "", deformed, wire, b_col_inc_deformed(c), b_col_inc_undeformed_wire(c))
        Next
    End Sub

    ''' <summary>
    ''' The blocks "Deformed " &amp; name and "Undeformed " &amp; name of one element, holding its
    ''' deformed and its undeformed entity.
    ''' </summary>
    Private Sub AddDeformedPair(ByVal name As String, ByVal levelIndex As Integer, ByVal description As String, ByVal deformed As Entity, ByVal wire As Entity, ByRef deformedBlock As myBlock, ByRef wireBlock As myBlock)
        deformedBlock = LevelBlock(levelIndex, description)
        deformedBlock.Entities.Add(deformed)
        wireBlock = LevelBlock(levelIndex, description)
        wireBlock.Entities.Add(wire)
        AddBlock("Deformed " & name, deformedBlock)
        AddBlock("Undeformed " & name, wireBlock)
    End Sub

    Private Function LevelBlock(ByVal levelIndex As Integer, Optional ByVal description As String = "") As myBlock
        Dim blk As New myBlock
        blk.levelIndex = levelIndex
        blk.Description = description
        Return blk
    End Function

    ''' <summary>
    ''' Node n of the mesh of LEVELS(i) moved by scale_factor times its displacement, the row
    ''' StartingNodalPointNo + n - 1 of displ.$.
    ''' </summary>
    Private Function MovedNode(ByVal i As Integer, ByVal n As Integer) As Point3D
        Dim node As Nodes_Structure = deformedMeshNodes(i)(n)
        Dim row As Integer = LEVELS(i).StartingNodalPointNo + n - 1
        If row < 1 Or row > UBound(deformedDispl, 1) Then Return New Point3D(node.X, node.Y, LEVELS(i).Elevation)
        Return New Point3D(node.X + deformedDispl(row, 1) * scale_factor, node.Y + deformedDispl(row, 2) * scale_factor, LEVELS(i).Elevation + deformedDispl(row, 3) * scale_factor)
    End Function

    ''' <summary>
    ''' The point (x, y, z) moved with the mesh node at its plan position (within ZERO) on the
    ''' level at elevation z; unmoved when that level's mesh has no node there.
    ''' </summary>
    Private Function DeformedPoint(ByVal x As Single, ByVal y As Single, ByVal z As Single) As Point3D
        For i As Integer = 1 To NLEVEL()
            If deformedMeshNodes(i) Is Nothing OrElse Math.Abs(LEVELS(i).Elevation - z) > ZERO Then Continue For
            For n As Integer = 1 To UBound(deformedMeshNodes(i))
                If get_distance_two_points(x, y, deformedMeshNodes(i)(n).X, deformedMeshNodes(i)(n).Y) < ZERO Then Return MovedNode(i, n)
            Next
        Next
        Return New Point3D(x, y, z)
    End Function

    ''' <summary>
    ''' The plan outlines of one level's slabs: every profile of its slab mesh groups that have a
    ''' thickness (Mesh2009), else its slabs' outlines.
    ''' </summary>
    Private Function LevelOutlines(ByVal levelIndex As Integer) As List(Of List(Of PointF))
        Dim outlines As New List(Of List(Of PointF))
        If Mesh2009 Then
            For g As Integer = 1 To NSlabMeshGroup
                If SlabMeshGroups(g).LevelINDEX <> levelIndex Or SlabMeshGroups(g).thickness <= 0 Then Continue For
                For p As Integer = 1 To SlabMeshGroups(g).nProfile
                    outlines.Add(Corners(SlabMeshGroups(g).Profile(p).ncorner, SlabMeshGroups(g).Profile(p).x, SlabMeshGroups(g).Profile(p).y))
                Next
            Next
        Else
            For s As Integer = 1 To NSLAB
                If SLABS(s).LevelINDEX = levelIndex Then outlines.Add(Corners(SLABS(s).ncorner, SLABS(s).x, SLABS(s).y))
            Next
        End If
        outlines.RemoveAll(Function(o) o.Count < 2)
        Return outlines
    End Function

End Class
