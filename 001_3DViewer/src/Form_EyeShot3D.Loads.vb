Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ''' <summary>
    ''' The sizes of the load symbols from the model's extent (max_dim: the largest of its plan
    ''' sides and height, min_dim: the shorter plan side), and the smallest and largest load
    ''' magnitudes of each kind over all load cases (point and line loads signed, as
    ''' get_pointload_dd_zz reads them; lateral, pressure and area loads by size).
    ''' </summary>
    Private Sub SetLoadSizes()
        Dim xmin, ymin, xmax, ymax As Single
        GetModelExtent(xmin, ymin, xmax, ymax)
        Dim height As Single = 0
        If NLEVEL() > 0 Then height = LEVELS(NLEVEL()).Elevation - LEVELS(1).Elevation
        max_dim = Math.Max(Math.Max(xmax - xmin, ymax - ymin), height)
        min_dim = Math.Min(xmax - xmin, ymax - ymin)

        max_PL_length = max_dim / 8 : min_PL_length = max_PL_length / 3
        arrow_length_PL = max_PL_length / 6 : arrow_dia_PL = arrow_length_PL / 2 : line_dia_PL = arrow_dia_PL / 3
        max_LL_length = max_PL_length : min_LL_length = min_PL_length
        arrow_length_LL = arrow_length_PL : arrow_dia_LL = arrow_dia_PL : line_dia_LL = line_dia_PL
        slices_load = 8
        max_PP_length = max_dim / 20 : min_PP_length = max_PP_length / 4
        max_AL_length = max_PP_length : min_AL_length = min_PP_length

        MagnitudeRange(NPOINTLOAD, Function(i) POINTLOADS(i).magnitude, min_PL_mag, max_PL_mag)
        MagnitudeRange(NLINELOAD, Function(i) LINELOADS(i).magnitude, min_LL_mag, max_LL_mag)
        MagnitudeRange(NHLOAD, Function(i) Math.Abs(HLOADS(i).magnitude), min_HL_mag, max_HL_mag)
        MagnitudeRange(NAREALOAD, Function(i) Math.Abs(AREALOADS(i).magnitude), min_AL_mag, max_AL_mag)
        Dim pressures As List(Of Integer()) = PressureLoads()
        MagnitudeRange(pressures.Count, Function(i) Math.Abs(SlabPressure(pressures(i - 1))), min_PP_mag, max_PP_mag)
    End Sub

    Private Sub MagnitudeRange(ByVal n As Integer, ByVal magnitude As Func(Of Integer, Single), ByRef min As Single, ByRef max As Single)
        min = 0 : max = 0
        For i As Integer = 1 To n
            Dim m As Single = magnitude(i)
            If i = 1 Or m < min Then min = m
            If i = 1 Or m > max Then max = m
        Next
    End Sub

    ''' <summary>The length for a magnitude, linear from minLength (minMag) to maxLength (maxMag).</summary>
    Private Function ScaledLength(ByVal mag As Single, ByVal minMag As Single, ByVal maxMag As Single, ByVal minLength As Single, ByVal maxLength As Single) As Single
        If maxMag = minMag Then Return maxLength
        Return minLength + (mag - minMag) * (maxLength - minLength) / (maxMag - minMag)
    End Function

    ''' <summary>
    ''' An arrow from tail to tip: a shaft of diameter lineDia and a cone head of diameter
    ''' arrowDia and length arrowLength at the tip, each round as a polygon of slices sides.
    ''' </summary>
    Private Function Arrow(ByVal tail As Point3D, ByVal tip As Point3D, ByVal lineDia As Single, ByVal arrowDia As Single, ByVal arrowLength As Single, ByVal slices As Integer) As Mesh
        Dim axis As New Vector3D(tip, tail)
        Dim length As Double = axis.Length
        axis.Normalize()
        Dim u As Vector3D = Vector3D.Cross(axis, If(Math.Abs(axis.Z) < 0.9, New Vector3D(0, 0, 1), New Vector3D(1, 0, 0)))
        u.Normalize()
        Dim v As Vector3D = Vector3D.Cross(axis, u)
        Dim at = Function(along As Double, a As Double, b As Double) New Point3D(tip.X + axis.X * along + u.X * a + v.X * b, tip.Y + axis.Y * along + u.Y * a + v.Y * b, tip.Z + axis.Z * along + u.Z * a + v.Z * b)

        ' Rings of slices points: 0 the shaft at the tail, 1 the shaft at the head, 2 the head's
        ' base; then the tip and the tail's centre.
        Dim head As Double = Math.Min(arrowLength, length)
        Dim arrowMesh As New Mesh(Mesh.natureType.Plain)
        ReDim arrowMesh.Vertices(3 * slices + 1)
        For s As Integer = 0 To slices - 1
            Dim c As Double = Math.Cos(2 * Math.PI * s / slices), d As Double = Math.Sin(2 * Math.PI * s / slices)
            arrowMesh.Vertices(s) = at(length, c * lineDia / 2, d * lineDia / 2)
            arrowMesh.Vertices(slices + s) = at(head, c * lineDia / 2, d * lineDia / 2)
            arrowMesh.Vertices(2 * slices + s) = at(head, c * arrowDia / 2, d * arrowDia / 2)
        Next
        arrowMesh.Vertices(3 * slices) = at(0, 0, 0)
        arrowMesh.Vertices(3 * slices + 1) = at(length, 0, 0)
        Dim triangles As New List(Of IndexTriangle)
        For s As Integer = 0 To slices - 1
            Dim t As Integer = (s + 1) Mod slices
            triangles.Add(New IndexTriangle(s, t, slices + t))
            triangles.Add(New IndexTriangle(s, slices + t, slices + s))
            triangles.Add(New IndexTriangle(3 * slices + 1, t, s))
            triangles.Add(New IndexTriangle(slices + s, slices + t, 2 * slices + t))
            triangles.Add(New IndexTriangle(slices + s, 2 * slices + t, 2 * slices + s))
            triangles.Add(New IndexTriangle(2 * slices + s, 2 * slices + t, 3 * slices))
        Next
        arrowMesh.Triangles = triangles.ToArray()
        Return arrowMesh
    End Function

    Private Function LoadBlock(ByVal levelIndex As Integer, ByVal loadCase As Integer) As myBlock
        Dim blk As New myBlock
        blk.levelIndex = levelIndex
        blk.loadCaseNo = loadCase
        Return blk
    End Function

    ''' <summary>A load's magnitude as a label of its load case.</summary>
    Private Function LoadLabel(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal magnitude As Single, ByVal levelIndex As Integer, ByVal loadCase As Integer, ByVal fill As Color) As myLeaderAndText
        Dim label As myLeaderAndText = AddLabel(x, y, z, magnitude.ToString("0.##"), levelIndex, fill)
        label.loadCaseNo = loadCase
        Return label
    End Function

    ''' <summary>
    ''' One block per point load, of every load case (update_visibility shows the selected one):
    ''' an arrow down onto the load's point, its length from get_pointload_dd_zz.
    ''' </summary>
    Private Sub plot_pointloads(ByVal maxLength As Single, ByVal minLength As Single, ByVal lineDia As Single, ByVal arrowDia As Single, ByVal arrowLength As Single, ByVal slices As Integer, ByRef error_message As String)
        ReDim b_PL(NPOINTLOAD)
        For i As Integer = 1 To NPOINTLOAD
            error_message = "Point load " & i
            Dim shaft, dd, zz As Single
            get_pointload_dd_zz(i, shaft, dd, zz)
            Dim load As PointLoad_Structure = POINTLOADS(i)
            b_PL(i) = LoadBlock(load.LevelINDEX, load.loadcase)
            b_PL(i).Entities.Add(Arrow(New Point3D(load.x, load.y, zz), New Point3D(load.x, load.y, zz - shaft - arrowLength), lineDia, arrowDia, arrowLength, slices))
            AddBlock("PointLoad " & i, b_PL(i))
        Next
        error_message = ""
    End Sub

    Private Sub plot_pointloads_label(ByRef error_message As String)
        m_PL_label = NewLabels(m_PL_label, NPOINTLOAD)
        For i As Integer = 1 To NPOINTLOAD
            error_message = "Point load label " & i
            Dim shaft, dd, zz As Single
            get_pointload_dd_zz(i, shaft, dd, zz)
            Dim load As PointLoad_Structure = POINTLOADS(i)
            m_PL_label(i) = LoadLabel(load.x, load.y, zz, load.magnitude, load.LevelINDEX, load.loadcase, PL_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>
    ''' One block per line load: arrows down onto the line, dd (get_lineload_dd_zz) apart, and
    ''' the line joining their tails.
    ''' </summary>
    Private Sub plot_lineloads(ByVal maxLength As Single, ByVal minLength As Single, ByVal lineDia As Single, ByVal arrowDia As Single, ByVal arrowLength As Single, ByVal slices As Integer, ByRef error_message As String)
        ReDim b_LL(NLINELOAD)
        For i As Integer = 1 To NLINELOAD
            error_message = "Line load " & i
            Dim shaft, dd, zz As Single
            get_lineload_dd_zz(i, shaft, dd, zz)
            Dim load As LineLoad_Structure = LINELOADS(i)
            Dim n As Integer = 1
            If dd > 0 Then n = Math.Max(1, CInt(Math.Round(load.length() / dd)))
            b_LL(i) = LoadBlock(load.LevelINDEX, load.loadcase)
            For j As Integer = 0 To n
                Dim x As Single = load.x1 + (load.x2 - load.x1) * j / n
                Dim y As Single = load.y1 + (load.y2 - load.y1) * j / n
                b_LL(i).Entities.Add(Arrow(New Point3D(x, y, zz), New Point3D(x, y, zz - shaft - arrowLength), lineDia, arrowDia, arrowLength, slices))
            Next
            b_LL(i).Entities.Add(New Line(load.x1, load.y1, zz, load.x2, load.y2, zz))
            AddBlock("LineLoad " & i, b_LL(i))
        Next
        error_message = ""
    End Sub

    Private Sub plot_lineloads_label(ByRef error_message As String)
        m_LL_label = NewLabels(m_LL_label, NLINELOAD)
        For i As Integer = 1 To NLINELOAD
            error_message = "Line load label " & i
            Dim shaft, dd, zz, xc, yc As Single
            get_lineload_dd_zz(i, shaft, dd, zz)
            LINELOADS(i).GetMidPoint(xc, yc)
            m_LL_label(i) = LoadLabel(xc, yc, zz, LINELOADS(i).magnitude, LINELOADS(i).LevelINDEX, LINELOADS(i).loadcase, LL_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>
    ''' A lateral load's arrow: on its level, pointing at its point along X (direction 0) or Y,
    ''' backwards for a negative magnitude; from minDim / 8 to minDim / 4 long by magnitude.
    ''' </summary>
    Private Sub LateralArrow(ByVal i As Integer, ByVal minDim As Single, ByRef tail As Point3D, ByRef tip As Point3D)
        Dim load As HLoad_Structure = HLOADS(i)
        Dim length As Single = ScaledLength(Math.Abs(load.magnitude), min_HL_mag, max_HL_mag, minDim / 8, minDim / 4)
        If load.magnitude < 0 Then length = -length
        Dim z As Single = LevelElevation(load.LevelINDEX)
        tip = New Point3D(load.x, load.y, z)
        If load.direction = 0 Then tail = New Point3D(load.x - length, load.y, z) Else tail = New Point3D(load.x, load.y - length, z)
    End Sub

    ''' <summary>One block per lateral load (HLOADS): its arrow, with a head a fifth of its length.</summary>
    Private Sub plot_horizontalloads(ByVal minDim As Single, ByVal slices As Integer, ByRef error_message As String)
        ReDim b_HL(NHLOAD)
        For i As Integer = 1 To NHLOAD
            error_message = "Lateral load " & i
            Dim tail As Point3D = Nothing, tip As Point3D = Nothing
            LateralArrow(i, minDim, tail, tip)
            Dim length As Single = Point3D.Distance(tail, tip)
            b_HL(i) = LoadBlock(HLOADS(i).LevelINDEX, HLOADS(i).loadcase)
            b_HL(i).Entities.Add(Arrow(tail, tip, length / 25, length / 10, length / 5, slices))
            AddBlock("LateralLoad " & i, b_HL(i))
        Next
        error_message = ""
    End Sub

    Private Sub plot_horizontalloads_label(ByRef error_message As String)
        m_HL_label = NewLabels(m_HL_label, NHLOAD)
        For i As Integer = 1 To NHLOAD
            error_message = "Lateral load label " & i
            Dim tail As Point3D = Nothing, tip As Point3D = Nothing
            LateralArrow(i, min_dim, tail, tip)
            m_HL_label(i) = LoadLabel(tail.X, tail.Y, tail.Z, HLOADS(i).magnitude, HLOADS(i).LevelINDEX, HLOADS(i).loadcase, HL_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>
    ''' The pressures (PRESSURES) as {slab, load case}, slab by slab, those not zero; a slab is a
    ''' slab mesh group when Mesh2009.
    ''' </summary>
    Private Function PressureLoads() As List(Of Integer())
        Dim loads As New List(Of Integer())
        For i As Integer = 1 To If(Mesh2009, NSlabMeshGroup, NSLAB)
            For lc As Integer = 1 To LCASE_MAX
                If SlabPressure({i, lc}) <> 0 Then loads.Add({i, lc})
            Next
        Next
        Return loads
    End Function

    Private Function SlabPressure(ByVal load() As Integer) As Single
        Dim pressure() As Single = If(Mesh2009, SlabMeshGroups(load(0)).pressure, SLABS(load(0)).pressure)
        If pressure Is Nothing OrElse load(1) > UBound(pressure) Then Return 0
        Return pressure(load(1))
    End Function

    ''' <summary>The plan outline and level of a slab (the outer profile of a slab mesh group).</summary>
    Private Function SlabOutline(ByVal i As Integer, ByRef levelIndex As Integer) As List(Of PointF)
        If Mesh2009 Then
            levelIndex = SlabMeshGroups(i).LevelINDEX
            If SlabMeshGroups(i).nProfile < 1 Then Return New List(Of PointF)
            Dim outer As ClosedLine_Structure = SlabMeshGroups(i).Profile(SlabMeshGroups(i).nProfile)
            Return Corners(outer.ncorner, outer.x, outer.y)
        End If
        levelIndex = SLABS(i).LevelINDEX
        Return Corners(SLABS(i).ncorner, SLABS(i).x, SLABS(i).y)
    End Function

    ''' <summary>
    ''' One block per slab and load case with a pressure: the slab's outline raised from its top,
    ''' min_PP_length to maxLength high by the pressure.
    ''' </summary>
    Private Sub plot_pressureload(ByVal maxLength As Single, ByRef error_message As String)
        Dim loads As List(Of Integer()) = PressureLoads()
        ReDim b_PP(loads.Count)
        For k As Integer = 1 To loads.Count
            error_message = "Pressure " & k
            Dim level As Integer
            Dim outline As List(Of PointF) = SlabOutline(loads(k - 1)(0), level)
            If outline.Count < 3 Then Continue For
            Dim z As Single = LevelElevation(level)
            b_PP(k) = LoadBlock(level, loads(k - 1)(1))
            b_PP(k).Entities.Add(Prism(outline, z, z + ScaledLength(Math.Abs(SlabPressure(loads(k - 1))), min_PP_mag, max_PP_mag, min_PP_length, maxLength)))
            AddBlock("Pressure " & k, b_PP(k))
        Next
        error_message = ""
    End Sub

    Private Sub plot_pressureloads_label(ByRef error_message As String)
        Dim loads As List(Of Integer()) = PressureLoads()
        m_PP_label = NewLabels(m_PP_label, loads.Count)
        For k As Integer = 1 To loads.Count
            error_message = "Pressure label " & k
            Dim level As Integer, xc, yc As Single
            Dim outline As List(Of PointF) = SlabOutline(loads(k - 1)(0), level)
            If outline.Count < 3 Then Continue For
            Centroid(outline, xc, yc)
            Dim magnitude As Single = SlabPressure(loads(k - 1))
            Dim z As Single = LevelElevation(level) + ScaledLength(Math.Abs(magnitude), min_PP_mag, max_PP_mag, min_PP_length, max_PP_length)
            m_PP_label(k) = LoadLabel(xc, yc, z, magnitude, level, loads(k - 1)(1), PP_color)
        Next
        error_message = ""
    End Sub

    ''' <summary>One block per area load: its outline raised from its level, min_AL_length to maxLength high.</summary>
    Private Sub plot_arealoads(ByVal maxLength As Single, ByRef error_message As String)
        ReDim b_AL(NAREALOAD)
        For i As Integer = 1 To NAREALOAD
            error_message = "Area load " & i
            Dim load As AreaLoad_Structure = AREALOADS(i)
            Dim outline As List(Of PointF) = Corners(load.ncorner, load.x, load.y)
            If outline.Count < 3 Then Continue For
            Dim z As Single = LevelElevation(load.LevelINDEX)
            b_AL(i) = LoadBlock(load.LevelINDEX, load.loadcase)
            b_AL(i).Entities.Add(Prism(outline, z, z + ScaledLength(Math.Abs(load.magnitude), min_AL_mag, max_AL_mag, min_AL_length, maxLength)))
            AddBlock("AreaLoad " & i, b_AL(i))
        Next
        error_message = ""
    End Sub

    Private Sub plot_arealoads_label(ByRef error_message As String)
        m_AL_label = NewLabels(m_AL_label, NAREALOAD)
        For i As Integer = 1 To NAREALOAD
            error_message = "Area load label " & i
            Dim load As AreaLoad_Structure = AREALOADS(i)
            Dim outline As List(Of PointF) = Corners(load.ncorner, load.x, load.y)
            If outline.Count < 3 Then Continue For
            Dim xc, yc As Single
            Centroid(outline, xc, yc)
            Dim z As Single = LevelElevation(load.LevelINDEX) + ScaledLength(Math.Abs(load.magnitude), min_AL_mag, max_AL_mag, min_AL_length, max_AL_length)
            m_AL_label(i) = LoadLabel(xc, yc, z, load.magnitude, load.LevelINDEX, load.loadcase, PP_color)
        Next
        error_message = ""
    End Sub

End Class
