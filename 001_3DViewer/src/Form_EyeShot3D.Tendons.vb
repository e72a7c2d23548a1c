Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ''' <summary>
    ''' The level of the tendons and support lines: the one slab of programType 2 and 3, taken
    ''' from the first geometry line group as get_pointload_dd_zz does; the top level without one.
    ''' </summary>
    Private Function TendonLevel() As Integer
        If NGeometryLineGroup > 0 Then Return GeometryLineGroups(1).LevelINDEX
        Return 0
    End Function

    ''' <summary>
    ''' The zero line the tendon heights (c4_Offset_zeroline) are measured from: the lowest soffit
    ''' of the slabs on the level.
    ''' </summary>
    Private Function ZeroLine(ByVal levelIndex As Integer) As Single
        Dim z As Single = LevelElevation(levelIndex)
        Dim zero As Single = z
        For i As Integer = 1 To If(Mesh2009, NSlabMeshGroup, NSLAB)
            If Mesh2009 AndAlso SlabMeshGroups(i).LevelINDEX = levelIndex Then zero = Math.Min(zero, z - SlabMeshGroups(i).thickness)
            If Not Mesh2009 AndAlso SLABS(i).LevelINDEX = levelIndex Then zero = Math.Min(zero, z - SLABS(i).thickness)
        Next
        Return zero
    End Function

    ''' <summary>
    ''' Adds the block under its name, and a reference to it only when none draws that name yet,
    ''' so a block rebuilt under the same name (code 8) is drawn once.
    ''' </summary>
    Private Sub PlaceBlock(ByVal name As String, ByVal blk As myBlock)
        If Viewport1.Entities.OfType(Of BlockReference)().Any(Function(r) r.BlockName = name) Then
            Viewport1.Blocks.Add(name, blk)
        Else
            AddBlock(name, blk)
        End If
    End Sub

    ''' <summary>
    ''' One block "Tendon " &amp; k per tendon: its 3D profile as a line, the plan position from the
    ''' tendon's line (getXY) and the height above the zero line from tendon_detail_points (the
    ''' drapes of plotdrape). A tendon whose profile cannot be made (no control point positions)
    ''' is left out and sets TendonShow_Error. The support lines are built too, once.
    ''' </summary>
    Private Sub plot_tendons(ByRef error_message As String)
        Dim level As Integer = TendonLevel()
        Dim zero As Single = ZeroLine(level)
        TendonShow_Error = False
        For k As Integer = 1 To NTENDON
            error_message = "Tendon " & k
            ProgressBarUpdate(k, NTENDON, ProgressBar1)
            Dim points(1000, 3) As Single
            Dim n, ierr As Integer
            tendon_detail_points(k, points, n, ierr)
            If ierr <> 0 Or n < 2 Then
                TendonShow_Error = True
                Continue For
            End If
            Dim profile(n - 1) As Point3D
            For j As Integer = 1 To n
                Dim x, y As Single
                TENDONS(k).getXY(k, points(j, 1), x, y)
                profile(j - 1) = New Point3D(x, y, zero + points(j, 2))
            Next
            b_tendon(k) = New myBlock
            b_tendon(k).levelIndex = level
            b_tendon(k).Entities.Add(New LinearPath(profile))
            PlaceBlock("Tendon " & k, b_tendon(k))
        Next
        If NSupportLine > 0 AndAlso b_supportline(1) Is Nothing Then plot_supportlines(level)
        error_message = ""
    End Sub

    ''' <summary>One block "SupportLine " &amp; i per support line: its polyline on the slab's level.</summary>
    Private Sub plot_supportlines(ByVal levelIndex As Integer)
        Dim z As Single = LevelElevation(levelIndex)
        For i As Integer = 1 To NSupportLine
            Dim line As SupportLine_Structure = SUPPORTLINES(i)
            If line.ncorner < 2 Then Continue For
            Dim points(line.ncorner - 1) As Point3D
            For j As Integer = 1 To line.ncorner
                points(j - 1) = New Point3D(line.x(j), line.y(j), z)
            Next
            b_supportline(i) = New myBlock
            b_supportline(i).levelIndex = levelIndex
            b_supportline(i).Entities.Add(New LinearPath(points))
            AddBlock("SupportLine " & i, b_supportline(i))
        Next
    End Sub

End Class
