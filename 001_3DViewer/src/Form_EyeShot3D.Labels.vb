Imports devDept.Eyeshot
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ' The plot_ routines update_plotting calls name the element they build in error_message, so a
    ' failure is told, and clear it when done.

    ''' <summary>The font of the element and load labels.</summary>
    Private ReadOnly labelFont As New Font("Tahoma", 7.25)

    ''' <summary>
    ''' A label of the view: white text (black on a light colour) on the element's colour, on a
    ''' short leader above the point, with the level update_visibility filters it by; added to
    ''' Viewport1.Labels.
    ''' </summary>
    Private Function AddLabel(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal text As String, ByVal levelIndex As Integer, ByVal fill As Color) As myLeaderAndText
        Dim label As New myLeaderAndText(New Point3D(x, y, z), text, labelFont, If(fill.GetBrightness() > 0.6, Color.Black, Color.White), New Vector2D(0, 10))
        label.levelIndex = levelIndex
        label.Fill = True
        label.FillColor = fill
        label.TextAlign = ContentAlignment.BottomCenter
        Viewport1.Labels.Add(label)
        Return label
    End Function

    ''' <summary>
    ''' Takes the labels out of the viewport and gives back a fresh array of n labels (slot 0
    ''' unused), so a routine that is called again does not draw a second set.
    ''' </summary>
    Private Function NewLabels(ByVal labels() As myLeaderAndText, ByVal n As Integer) As myLeaderAndText()
        If Not labels Is Nothing Then
            For Each label As myLeaderAndText In labels
                If Not label Is Nothing Then Viewport1.Labels.Remove(label)
            Next
        End If
        Dim fresh(n) As myLeaderAndText
        Return fresh
    End Function

    ''' <summary>The centroid of a plan outline (AreaPolygon); its first corner when it has no area.</summary>
    Private Sub Centroid(ByVal outline As IList(Of PointF), ByRef xc As Single, ByRef yc As Single)
        Dim xyz(outline.Count, 2) As Single
        For j As Integer = 1 To outline.Count
            xyz(j, 1) = outline(j - 1).X
            xyz(j, 2) = outline(j - 1).Y
        Next
        xc = outline(0).X : yc = outline(0).Y
        Dim area, volume As Single
        AreaPolygon(outline.Count, xyz, 0, area, volume, xc, yc)
    End Sub

    ''' <summary>
    ''' Slab labels at the centre of each slab on its level: the slab mesh groups and the geometry
    ''' line groups (Mesh2009), else the slabs.
    ''' </summary>
    Private Sub plot_slabs_label(ByRef error_message As String)
        Dim xc, yc As Single
        If Mesh2009 Then
            m_slabmeshgroup_label = NewLabels(m_slabmeshgroup_label, NSlabMeshGroup)
            For i As Integer = 1 To NSlabMeshGroup
                error_message = "Slab label " & i
                Dim group As SlabMeshGroup_Structure = SlabMeshGroups(i)
                If group.nProfile < 1 Then Continue For
                Centroid(Corners(group.Profile(group.nProfile).ncorner, group.Profile(group.nProfile).x, group.Profile(group.nProfile).y), xc, yc)
                m_slabmeshgroup_label(i) = AddLabel(xc, yc, LevelElevation(group.LevelINDEX), group.label, group.LevelINDEX, slab_color)
            Next
            m_geometrylinegroups_label = NewLabels(m_geometrylinegroups_label, NGeometryLineGroup)
            For i As Integer = 1 To NGeometryLineGroup
                Dim line As GeometryLineGroup_Structure = GeometryLineGroups(i)
                If line.ncorner < 1 Then Continue For
                m_geometrylinegroups_label(i) = AddLabel(line.x(1), line.y(1), LevelElevation(line.LevelINDEX), line.label, line.LevelINDEX, geometryline_color)
            Next
        Else
            m_slab_label = NewLabels(m_slab_label, NSLAB)
            For i As Integer = 1 To NSLAB
                error_message = "Slab label " & i
                If SLABS(i).ncorner < 1 Then Continue For
                Centroid(Corners(SLABS(i).ncorner, SLABS(i).x, SLABS(i).y), xc, yc)
                m_slab_label(i) = AddLabel(xc, yc, LevelElevation(SLABS(i).LevelINDEX), SLABS(i).label, SLABS(i).LevelINDEX, slab_color)
            Next
        End If
        error_message = ""
    End Sub

    ''' <summary>Beam labels at the middle of each beam, on its level.</summary>
    Private Sub plot_beams_label(ByRef error_message As String)
        m_beam_label = NewLabels(m_beam_label, NBEAM)
        For i As Integer = 1 To NBEAM
            error_message = "Beam label " & i
            m_beam_label(i) = AddLabel((BEAMS(i).x1 + BEAMS(i).x2) / 2, (BEAMS(i).y1 + BEAMS(i).y2) / 2, LevelElevation(BEAMS(i).LevelINDEX), BEAMS(i).label, BEAMS(i).LevelINDEX, beam_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Wall labels at the middle of each wall, half way up.</summary>
    Private Sub plot_walls_label(ByRef error_message As String)
        m_wall_label = NewLabels(m_wall_label, NWALL)
        For i As Integer = 1 To NWALL
            error_message = "Wall label " & i
            Dim wall As Walls_Structure = WALLS(i)
            Dim z1, z2 As Single
            VerticalExtent(wall.LevelINDEX, wall.Height(), wall.BelowAbove, z1, z2)
            m_wall_label(i) = AddLabel((wall.x1 + wall.x2) / 2, (wall.y1 + wall.y2) / 2, (z1 + z2) / 2, wall.label, wall.LevelINDEX, wall_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Brace labels at the middle of each brace (get_bracing_height_storey).</summary>
    Private Sub plot_bracings_label(ByRef error_message As String)
        m_br_label = NewLabels(m_br_label, NBRACING)
        For i As Integer = 1 To NBRACING
            error_message = "Bracing label " & i
            Dim tt, z1, z2 As Single
            get_bracing_height_storey(i, tt, z1, z2)
            Dim xc, yc As Single
            BRACINGS(i).GetMidPoint(xc, yc)
            m_br_label(i) = AddLabel(xc, yc, (z1 + z2) / 2, BRACINGS(i).label, BRACINGS(i).LevelINDEX, bracing_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Shear-wall core labels at the centre of each core's plan box, on its start level.</summary>
    Private Sub plot_SWC_labels(ByRef error_message As String)
        m_SWC_label = NewLabels(m_SWC_label, nSWC)
        For i As Integer = 1 To nSWC
            error_message = "Core label " & i
            Dim xc, yc As Single
            Centroid(Corners(SWC(i).ncorner, SWC(i).x, SWC(i).y), xc, yc)
            m_SWC_label(i) = AddLabel(xc, yc, LevelElevation(SWC(i).StartLevelIndex), SWC(i).Label, SWC(i).StartLevelIndex, wall_core_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Column labels on each column's axis, half way up.</summary>
    Private Sub plot_columns_label(ByRef error_message As String)
        m_col_label = NewLabels(m_col_label, NCOL)
        For i As Integer = 1 To NCOL
            error_message = "Column label " & i
            Dim col As Cols_Structure = COLUMNS(i)
            Dim z1, z2 As Single
            VerticalExtent(col.LevelINDEX, col.Height(), col.BelowAbove, z1, z2)
            m_col_label(i) = AddLabel(col.x, col.y, (z1 + z2) / 2, col.label, col.LevelINDEX, column_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Inclined column labels half way between end 1 on its level and end 2 a storey up.</summary>
    Private Sub plot_inclined_columns_label(ByRef error_message As String)
        m_col_inc_label = NewLabels(m_col_inc_label, NCOL_INCLINED)
        For i As Integer = 1 To NCOL_INCLINED
            error_message = "Inclined column label " & i
            Dim col As InclinedColumn_Structure = COLUMNS_INCLINED(i)
            Dim level As Integer = col.GeneralProperty.LevelINDEX
            Dim z As Single = LevelElevation(level) + LEVELS(NLEVEL() - level).Height / 2
            m_col_inc_label(i) = AddLabel((col.x1 + col.x2) / 2, (col.y1 + col.y2) / 2, z, col.GeneralProperty.label, level, columninclined_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Pile labels half way down each pile from its level.</summary>
    Private Sub plot_piles_label(ByRef error_message As String)
        m_pile_label = NewLabels(m_pile_label, NPiles)
        For i As Integer = 1 To NPiles
            error_message = "Pile label " & i
            m_pile_label(i) = AddLabel(PILES(i).x, PILES(i).y, LevelElevation(PILES(i).LevelINDEX) - PILES(i).Length / 2, PILES(i).label, PILES(i).LevelINDEX, pile_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Spring labels at each spring under the lowest level.</summary>
    Private Sub plot_springs_label(ByRef error_message As String)
        m_spring_label = NewLabels(m_spring_label, NSPRING)
        For i As Integer = 1 To NSPRING
            error_message = "Spring label " & i
            m_spring_label(i) = AddLabel(SPRINGS(i).x, SPRINGS(i).y, LEVELS(1).Elevation, SPRINGS(i).label, NLEVEL() - 1, spring_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Tendon labels at the first end of each tendon, on the slab.</summary>
    Private Sub plot_tendons_label(ByRef error_message As String)
        m_tendon_label = NewLabels(m_tendon_label, NTENDON)
        Dim level As Integer = TendonLevel()
        For k As Integer = 1 To NTENDON
            error_message = "Tendon label " & k
            m_tendon_label(k) = AddLabel(TENDONS(k).x1, TENDONS(k).y1, LevelElevation(level), TENDONS(k).label, level, tendon_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>Support line labels at the middle of each line's first segment, on the slab.</summary>
    Private Sub plot_supportline_label(ByRef error_message As String)
        m_supportline_label = NewLabels(m_supportline_label, NSupportLine)
        Dim level As Integer = TendonLevel()
        For i As Integer = 1 To NSupportLine
            error_message = "Support line label " & i
            Dim line As SupportLine_Structure = SUPPORTLINES(i)
            If line.ncorner < 1 Then Continue For
            Dim j As Integer = Math.Min(2, line.ncorner)
            m_supportline_label(i) = AddLabel((line.x(1) + line.x(j)) / 2, (line.y(1) + line.y(j)) / 2, LevelElevation(level), line.label, level, supportline_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>
    ''' Two texts beside each level (LEVELS index 1 .. NLEVEL, as b_level_lines), left of the
    ''' model's plan: (i, 1) the level's name above, (i, 2) its elevation below.
    ''' </summary>
    Private Sub plot_level_label(ByRef error_message As String)
        Dim xmin, ymin, xmax, ymax As Single
        GetModelExtent(xmin, ymin, xmax, ymax)
        Dim x As Single = xmin - (xmax - xmin) * 0.05!
        If m_level_labels Is Nothing Then ReDim m_level_labels(NLEVEL(), 2)
        For i As Integer = 1 To NLEVEL()
            error_message = "Level label " & i
            For j As Integer = 1 To 2
                If Not m_level_labels(i, j) Is Nothing Then Viewport1.Labels.Remove(m_level_labels(i, j))
            Next
            Dim at As New Point3D(x, ymin, LEVELS(i).Elevation)
            m_level_labels(i, 1) = New TextOnly(at, LEVELS(i).Name, labelFont, Color.Black, ContentAlignment.BottomRight)
            m_level_labels(i, 2) = New TextOnly(at, LEVELS(i).Elevation.ToString("+0.00;-0.00"), labelFont, Color.Black, ContentAlignment.TopRight)
            Viewport1.Labels.Add(m_level_labels(i, 1))
            Viewport1.Labels.Add(m_level_labels(i, 2))
        Next
        error_message = ""
    End Sub

End Class
