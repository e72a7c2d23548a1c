' Renders wall stress contour meshes and column or wall internal-force diagrams into an Eyeshot
' viewport. The stress routine first resets the viewport to flat display and clears the
' force-diagram layer and all labels. It then fixes a min/max colour range and builds one
' vertex-coloured mesh per qualifying wall from stored per-vertex stress values, and finally sets
' up the legend. The diagram routine draws a quad, or two triangles where the value line crosses
' the member axis, rotates it about that axis and can label the end values. Both routines add
' their geometry to General.Layer_InternalForceDiagram, and only the stress routine clears that
' layer beforehand.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Graphics

Partial Friend Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws stress contours for every wall whose LevelINDEX lies between the Combo2 and Combo3
    ''' selections, inclusive. When InputCheckBox9 is unchecked, only walls listed in iwalls_to_plot
    ''' are drawn.
    ''' </summary>
    Private Sub plot_Diagram_Wall_Stresses()
        Viewport1.Background.Style = backgroundStyleType.None
        Viewport1.Flat.ShowEdges = False
        Viewport1.Entities.ClearSelection()

        Viewport1.PlanarShadowOpacity = 0
        ClearLayer(General.Layer_InternalForceDiagram)
        Viewport1.Labels.Clear()
        Viewport1.Invalidate()
        Viewport1.DisplayMode = displayType.Flat
        Legend0.Visible = False

        ' Spectral results are offered only as SigmaY, so any other component aborts here, after
        ' the viewport has been cleared but before anything is drawn.
        Dim IS_spectral As Boolean = Module1.isSpectral_lcase_lcomb(Me.LCLCombinationCombo.SelectedIndex, Me.LoadCaseDetailCombo.SelectedIndex + 1, False)
        If IS_spectral = True Then
            If (Me.SigmaYYRadioButton.Checked = False) Then
                MessageBox.Show("Only Spectral SigmaY Stresses are available.", "Wall Stresses", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        ' Marks each listed wall's block entity as selected and resets its alpha to 100 while
        ' keeping its RGB. The block is looked up by the name "Wall" plus the wall number.
        If Me.InputCheckBox9.Checked = False Then
            For i = 1 To iwalls_to_plot.Count
                Dim wall_name = "Wall" + iwalls_to_plot(i - 1).ToString

                If Not Viewport1.Blocks(wall_name) Is Nothing Then
                    Viewport1.Blocks(wall_name).Entities(0).Selected = True
                    Dim R1 = Viewport1.Blocks(wall_name).Entities(0).Color.R
                    Dim G1 = Viewport1.Blocks(wall_name).Entities(0).Color.G
                    Dim B1 = Viewport1.Blocks(wall_name).Entities(0).Color.B
                    Viewport1.Blocks(wall_name).Entities(0).Color = Color.FromArgb(100, R1, G1, B1)
                End If
            Next
        End If

        plotLevelLabelLeaderText()

        Dim ilc = Me.LCLCombinationCombo.SelectedIndex
        ' Without a user-entered range, the range is computed from the results and kept as a
        ' backup; otherwise the user's MinV/MaxV stay as they are. The colour regions are rebuilt
        ' from the range in both cases.
        If userinputMaxMinV = False Then
            GetMinMax_WallStress(ilc, ResultShow.MinV, ResultShow.MaxV)
            ResultShow.MaxVBackup = ResultShow.MaxV
            ResultShow.MinVBackup = ResultShow.MinV
        End If
        ResultShow.getColorRange(ResultShow.MinV, ResultShow.MaxV)

        ' A range of exactly 0 to 0 ends the routine with nothing drawn and the legend left
        ' hidden.
        If ResultShow.MinV = 0 And ResultShow.MaxV = 0 Then Exit Sub

        Me.InputTextBox1.Text = ResultShow.MinV
        Me.InputTextBox2.Text = ResultShow.MaxV

        Dim values_text As New List(Of Single)
        Dim icounter = 0

        Me.ProgressBar1.Value = 0
        Dim nwall_total = 0

        Me.Label11.Text = "Plot wall stresses..."
        Me.Label11.Refresh()
        ' This first pass only counts the walls that the second pass will draw, so the progress
        ' bar has a total to measure against.
        For IW = 1 To General.NWALL
            Dim level_condition = False
            ' Combo2 is the lower and Combo3 the upper level bound; for example, selections 1 and
            ' 3 accept walls on levels 1, 2 and 3.
            If General.WALLS(IW).LevelINDEX <= Me.Combo3.SelectedIndex And Me.Combo2.SelectedIndex <= General.WALLS(IW).LevelINDEX Then
                level_condition = True
            End If

            If level_condition = True Then

                If Me.InputCheckBox9.Checked = False Then
                    If iwalls_to_plot.Contains(IW) = False Then GoTo 1000
                End If

                nwall_total = nwall_total + 1
            End If
1000:
        Next

        For IW = 1 To General.NWALL

            If Me.InputCheckBox9.Checked = False Then
                If iwalls_to_plot.Contains(IW) = False Then GoTo 10
            End If

            Dim level_condition = False
            If General.WALLS(IW).LevelINDEX <= Me.Combo3.SelectedIndex And Me.Combo2.SelectedIndex <= General.WALLS(IW).LevelINDEX Then
                level_condition = True
            End If

            If level_condition = True Then
                icounter = icounter + 1
                Call ProgressBarUpdate(icounter, nwall_total, Me.ProgressBar1)
                ' Lets the progress bar and status label repaint during the long loop.
                Application.DoEvents()

                Dim height_local As Double = General.WALLS(IW).Height(0)
                ' The combo index is 0-based while the stored result arrays are read from index 1.
                ' An ilc of 0 reads load-case arrays, and any other value reads the _comb
                ' combination arrays.
                Dim RESULT_CASE = Me.LoadCaseDetailCombo.SelectedIndex + 1

                Dim nvertices = General.WALLS(IW).n_vertices
                If nvertices = 0 Then GoTo 10
                Dim mymesh1 As Entities.Mesh = New Entities.Mesh(Entities.Mesh.natureType.ColorPlain)
                mymesh1.NormalAveragingMode = Entities.Mesh.normalAveragingType.Averaged

                Dim meshVertices As List(Of PointRGB) = New List(Of PointRGB)(nvertices)

                Dim idxx_node, idxy_node As Integer
                idxx_node = 0
                idxy_node = 0
                ' The grid size is rebuilt from the wall geometry and must match the order and
                ' count of the stored vertices. For example, length 3.0 and dx_FE_size 0.5 give
                ' idxx_node = 6 + 2 = 8.
                idxx_node = Math.Round(General.WALLS(IW).length / General.WALLS(IW).dx_FE_size) + 2
                idxy_node = Math.Round(General.WALLS(IW).Height(0) / General.WALLS(IW).dy_FE_size) + 2
                For i = 1 To nvertices
                    Dim x = General.WALLS(IW).Vertices(i).X
                    Dim y = General.WALLS(IW).Vertices(i).Y
                    Dim z = General.WALLS(IW).Vertices(i).Z
                    Dim qq As Single
                    If Me.SigmaXXRadioButton.Checked = True Then
                        If ilc = 0 Then
                            qq = General.WALLS(IW).Vertices(i).sigmax(RESULT_CASE)
                        Else
                            qq = General.WALLS(IW).Vertices(i).sigmax_comb(RESULT_CASE)
                        End If
                    End If
                    If Me.SigmaYYRadioButton.Checked = True Then
                        If ilc = 0 Then
                            qq = General.WALLS(IW).Vertices(i).sigmay(RESULT_CASE)
                        Else
                            qq = General.WALLS(IW).Vertices(i).sigmay_comb(RESULT_CASE)
                        End If
                    End If
                    If Me.TaoXYRadioButton.Checked = True Then
                        If ilc = 0 Then
                            qq = General.WALLS(IW).Vertices(i).taoxy(RESULT_CASE)
                        Else
                            qq = General.WALLS(IW).Vertices(i).taoxy_comb(RESULT_CASE)
                        End If
                    End If

                    ' With a user range, out-of-range values are set to 0 and painted black, and
                    ' they get no label. They are still added to values_text, so that list stays
                    ' aligned with the vertex order.
                    If userinputMaxMinV = True Then
                        If qq > ResultShow.MaxV Or qq < ResultShow.MinV Then
                            qq = 0
                            values_text.Add(qq)
                            Dim valuecolor0 = Color.Black
                            meshVertices.Add(New PointRGB(x, y, z, valuecolor0.R, valuecolor0.G, valuecolor0.B))
                            GoTo 888
                        End If
                    End If

                    values_text.Add(qq)
                    ' Values above the first region's bound take the first region's colour, and
                    ' values below the last region's bound take the last region's colour. Only
                    ' values between the two are mapped through ColorRange, and only those can get
                    ' a label when InputCheckBox6 is checked.
                    If qq > ResultShow.CTRange(1, 1) Then
                        Dim valuecolor0 As Color = ResultShow.GetRegionColor(1)
                        meshVertices.Add(New PointRGB(x, y, z, valuecolor0.R, valuecolor0.G, valuecolor0.B))
                    ElseIf qq < ResultShow.CTRange(ResultShow.NCTRange, 1) Then
                        Dim valuecolor0 As Color = ResultShow.GetRegionColor(ResultShow.NCTRange)
                        meshVertices.Add(New PointRGB(x, y, z, valuecolor0.R, valuecolor0.G, valuecolor0.B))
                    Else
                        Dim valuecolor0 As Color = ColorRange.GetColor_Color(qq)
                        meshVertices.Add(New PointRGB(x, y, z, valuecolor0.R, valuecolor0.G, valuecolor0.B))
                        If Me.InputCheckBox6.Checked = True AndAlso Not qq = 0 Then
                            'given value
                            Dim tl As New LeaderAndText(New Point3D(x, y, z), qq.ToString("0.000"), New Font("Tahoma", 7.25), Color.White, New Vector2D(0, 1))
                            tl.Fill = True
                            tl.FillColor = Color.Gray
                            tl.TextAlign = System.Drawing.ContentAlignment.BottomCenter
                            Viewport1.Labels.Add(tl)
                        End If
                    End If
888:            Next

                'creation of triangles
                Dim meshTriangles As List(Of SmoothTriangle) = New List(Of SmoothTriangle)(2 * (idxy_node - 1) * (idxx_node - 1))
                ' Vertices are indexed row by row, with idxx_node points per row. Each grid cell
                ' is split along its diagonal from (i, j) to (i+1, j+1). With idxx_node = 8, cell
                ' (0, 0) gives triangles (0, 1, 9) and (0, 9, 8). With idxy_node = 5 the loops
                ' make 2·4·7 = 56 triangles that use vertices 0 to 39.
                For i As Integer = 0 To idxy_node - 1 - 1
                    For j As Integer = 0 To idxx_node - 1 - 1
                        meshTriangles.Add(New SmoothTriangle(j + i * idxx_node, j + i * idxx_node + 1, j + (i + 1) * idxx_node + 1))
                        meshTriangles.Add(New SmoothTriangle(j + i * idxx_node, j + (i + 1) * idxx_node + 1, j + (i + 1) * idxx_node))
                    Next j
                Next i

                mymesh1.Vertices = meshVertices.ToArray()
                mymesh1.Triangles = meshTriangles.ToArray()
                mymesh1.Color = Color.White
                mymesh1.ColorMethod = colorMethodType.byLayer
                ' Tags the mesh with the wall number, for example "w12", so the entity can be
                ' traced back to its wall.
                mymesh1.EntityData = "w" & IW.ToString

                Me.Viewport1.Entities.Add(mymesh1, General.Layer_InternalForceDiagram)
            End If
10:     Next

        Me.ProgressBar1.Value = 0
        Me.Label11.Text = ""
        Me.Label11.Refresh()

        ' The legend spans the same MinV/MaxV used for the colours. The title follows the checked
        ' radio button and stays empty if none is checked.
        Legend0.Max = ResultShow.MaxV
        Legend0.Min = ResultShow.MinV
        Legend0.Title = ""
        Legend0.Subtitle = ""
        If TaoXYRadioButton.Checked = True Then Legend0.Title = "τxy (MPa)"
        If SigmaXXRadioButton.Checked = True Then Legend0.Title = "σx (MPa)"
        If SigmaYYRadioButton.Checked = True Then Legend0.Title = "σy (MPa)"
        Legend0.Visible = True
        ' Regen builds the graphics data for the newly added meshes before the redraw is
        ' requested.
        Viewport1.Entities.Regen()
        Viewport1.Invalidate()

    End Sub

    ''' <summary>
    ''' Draws a force diagram between the value line (v_btm to v_top) and the member axis (p_btm to
    ''' p_top). If the two lines cross within the axis segment, the values change sign, and two
    ''' triangles meeting at the crossing are drawn instead of one quad. The shape is then turned by
    ''' angle (radians) about the member axis.
    ''' </summary>
    Public Sub PlotColumnWallInternalForceDiagram(ByVal v_btm As Point3D, ByVal v_top As Point3D, _
                                                  ByVal p_btm As Point3D, ByVal p_top As Point3D, _
                                                 ByVal color1 As Color, ByVal angle As Single, ByVal valuebtm As Single, ByVal valuetop As Single, ByVal unitstring As String)

        Dim value_line As Entities.Line = New Entities.Line(v_btm, v_top)
        Dim axis_line As Entities.Line = New Entities.Line(p_btm, p_top)
        Dim interPoint As Point3D
        ' The plane holds both lines, and the line-line intersection is computed within it.
        Dim myplane As New Plane(v_btm, v_top, p_btm)
        Dim value_text As LeaderAndText
        interPoint = New Point3D()
        Dim IS_intersected As Boolean = Entities.CompositeCurve.IntersectionLineLine(value_line, axis_line, myplane, interPoint)
        If IS_intersected = True Then
            ' The intersection is found on the infinite lines, so a point farther from either axis
            ' end than the axis is long lies outside the segment. For example, with an axis length
            ' of 3 and a crossing 4 from p_btm, the crossing is discarded and a single quad is
            ' drawn.
            If (axis_line.Length < Point3D.Distance(p_btm, interPoint) OrElse axis_line.Length < Point3D.Distance(p_top, interPoint)) Then
                IS_intersected = False
            End If
        End If

        Dim axis = New Vector3D(p_btm, p_top)
        ' The diagram colour keeps the RGB of color1 with alpha 200, and the same colour fills the
        ' value labels.
        Dim newcolor As Color = Color.FromArgb(200, color1)
        If IS_intersected = False Then
            Dim force_quad As Entities.Quad = New Entities.Quad(v_btm, p_btm, p_top, v_top)
            ' The quad is rotated about the member axis through p_btm. v_btm and v_top are then
            ' reread from quad vertices 0 and 3, which matches the construction order, so labels
            ' sit at the rotated corners. The parameters are ByVal, so the caller's points are
            ' unchanged.
            force_quad.Rotate(angle, axis, p_btm)
            v_btm = force_quad.Vertices(0)
            v_top = force_quad.Vertices(3)
            Me.Viewport1.Entities.Add(force_quad, General.Layer_InternalForceDiagram, newcolor)
        Else
            Dim force_triangle_btm As Entities.Triangle = New Entities.Triangle(v_btm, p_btm, interPoint)
            Dim force_triangle_top As Entities.Triangle = New Entities.Triangle(v_top, p_top, interPoint)
            force_triangle_btm.Rotate(angle, axis, p_btm)
            ' Both triangles turn about the same axis point, so they stay joined at interPoint.
            ' Vertex 0 of each triangle is its value point.
            force_triangle_top.Rotate(angle, axis, p_btm)
            v_btm = force_triangle_btm.Vertices(0)
            v_top = force_triangle_top.Vertices(0)
            Me.Viewport1.Entities.Add(force_triangle_btm, General.Layer_InternalForceDiagram, newcolor)
            Me.Viewport1.Entities.Add(force_triangle_top, General.Layer_InternalForceDiagram, newcolor)
        End If

        If Me.InputCheckBox6.Checked = True Then
            ' Labels are skipped when the value is within 10·General.ZERO of zero. They are shown
            ' with one decimal followed by unitstring.
            If Math.Abs(valuebtm) > General.ZERO * 10 Then
                value_text = New LeaderAndText(v_btm, valuebtm.ToString("0.0") + unitstring, New Font("Tahoma", 7.25), Color.White, New Vector2D(0, 10))
                value_text.Fill = True
                value_text.FillColor = newcolor
                value_text.TextAlign = System.Drawing.ContentAlignment.BottomCenter
                Me.Viewport1.Labels.Add(value_text)
            End If

            If Math.Abs(valuetop) > General.ZERO * 10 Then
                value_text = New LeaderAndText(v_top, valuetop.ToString("0.0") + unitstring, New Font("Tahoma", 7.25), Color.White, New Vector2D(0, 10))
                value_text.Fill = True
                value_text.FillColor = newcolor
                value_text.TextAlign = System.Drawing.ContentAlignment.BottomCenter
                Me.Viewport1.Labels.Add(value_text)
            End If
        End If
    End Sub

End Class
