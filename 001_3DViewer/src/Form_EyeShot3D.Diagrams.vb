Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ''' <summary>A column, wall or inclined column whose results are shown: its axis, the angle of
    ''' its local x axis on plan (radians), its label and its forces.</summary>
    Private Structure PlotMember
        Dim btm As Point3D
        Dim top As Point3D
        Dim theta As Double
        Dim label As String
        Dim isWall As Boolean
        Dim lcase() As InternalForce_structure
        Dim lcomb() As InternalForce_structure
    End Structure

    ''' <summary>One force diagram: the member axis, the values at its ends, the angle the diagram
    ''' is turned by about the axis, its colour and unit.</summary>
    Private Structure ForceDiagram
        Dim btm As Point3D
        Dim top As Point3D
        Dim valueBtm As Single
        Dim valueTop As Single
        Dim angle As Double
        Dim color1 As Color
        Dim unit As String
    End Structure

    ''' <summary>The signature of find_columns_aligned, find_walls_aligned and find_columnsInc_aligned.</summary>
    Private Delegate Sub FindAligned(ByRef n As Integer, ByRef members() As Integer)

    ''' <summary>Largest diagram width (m) per step of the scale track bar (InputTrackBar2).</summary>
    Private Const DiagramWidthStep As Single = 0.2

    ''' <summary>
    ''' Called by LoadModelView: fills the group's combos, reads the members' forces and sets the
    ''' detail case. The group is open, and the diagrams of the detail case are drawn once the Load
    ''' is over (its update_color would undo the fading), only when the view parameter is "3".
    ''' </summary>
    Private Sub LoadInternalForcesDiagrams()
        ' Layer 0 holds the model; the diagrams get a layer of their own, apart from SurfaceLayer.
        Layer_InternalForceDiagram = 2
        LCLCombinationCombo.Items.Clear()
        LCLCombinationCombo.Items.Add(New C1.Win.C1InputPanel.InputOption("Load Case"))
        LCLCombinationCombo.Items.Add(New C1.Win.C1InputPanel.InputOption("Load Combination"))
        LCLCombinationCombo.SelectedIndex = 0
        ResultTypeCombo.Items.Clear()
        ResultTypeCombo.Items.Add(New C1.Win.C1InputPanel.InputOption("Internal Forces"))
        ResultTypeCombo.Items.Add(New C1.Win.C1InputPanel.InputOption("Wall Stresses"))
        ResultTypeCombo.SelectedIndex = 0
        ColorRange.SetColorPalet()
        If Not (SigmaXXRadioButton.Checked Or SigmaYYRadioButton.Checked Or TaoXYRadioButton.Checked) Then SigmaYYRadioButton.Checked = True
        read_column_wall_all_results_complete(LCASE_MAX)
        WallStressAlreadyRead = Nothing
        userinputMaxMinV = False
        PopulateLoadCasesCombinationsCombobox_InternalForces()
        ' That routine ends with FormLoading False; the Load is not over yet.
        FormLoading = True
        LoadCaseDetailCombo.SelectedIndex = iLC_LCOMBINATION_DETAIL_index
        InputGroupHeader3.Collapsed = Not ShowInternalForcesDiagram
        If ShowInternalForcesDiagram Then BeginInvoke(New MethodInvoker(AddressOf ShowInternalForceResults))
    End Sub

    ''' <summary>
    ''' Draws the results chosen in the group for the case of LoadCaseDetailCombo on the diagram
    ''' layer: the force diagrams of the members to plot, or the walls' stresses (ResultTypeCombo
    ''' 1); fades the other blocks and labels the members.
    ''' </summary>
    Private Sub ShowInternalForceResults()
        SetMembersToPlot()
        ClearLayer(Layer_InternalForceDiagram)
        Viewport1.Labels.Clear()
        update_color(999)
        FadeOtherBlocks()
        If ResultTypeCombo.SelectedIndex = 1 Then
            ReadWallStresses()
            ' The routine writes its range into InputTextBox1/2, which is no user's input.
            Dim loading As Boolean = FormLoading
            FormLoading = True
            plot_Diagram_Wall_Stresses()
            FormLoading = loading
        Else
            Legend0.Visible = False
            PlotForceDiagrams()
        End If
        LabelMembers()
        Viewport1.Invalidate()
    End Sub

#Region "Members to plot"

    ''' <summary>
    ''' The found element (3dViewParam.$) goes to columns_to_plot, walls_to_plot or
    ''' columnsInc_to_plot by its type; the members to plot are all of a kind when its "All" box is
    ''' ticked, else the found one and those find_*_aligned adds at its plan position.
    ''' </summary>
    Private Sub SetMembersToPlot()
        columns_to_plot = FoundMember(3, NCOL)
        walls_to_plot = FoundMember(2, NWALL)
        columnsInc_to_plot = FoundMember(4, NCOL_INCLINED)
        icolumns_to_plot = MembersToPlot(InputCheckBox8.Checked, NCOL, columns_to_plot, AddressOf find_columns_aligned)
        iwalls_to_plot = MembersToPlot(InputCheckBox9.Checked, NWALL, walls_to_plot, AddressOf find_walls_aligned)
        icolumnsInc_to_plot = MembersToPlot(InputCheckBox8.Checked, NCOL_INCLINED, columnsInc_to_plot, AddressOf find_columnsInc_aligned)
    End Sub

    Private Function FoundMember(ByVal findType As Integer, ByVal count As Integer) As List(Of Integer)
        Dim found As New List(Of Integer)
        If iFindEyeshot And iFindtypeEyeshot = findType And iFindEyeShotNumber >= 1 And iFindEyeShotNumber <= count Then found.Add(iFindEyeShotNumber)
        Return found
    End Function

    Private Function MembersToPlot(ByVal all As Boolean, ByVal count As Integer, ByVal found As List(Of Integer), ByVal find As FindAligned) As List(Of Integer)
        If all Then Return Enumerable.Range(1, count).ToList()
        Dim n As Integer = found.Count
        Dim members(n) As Integer
        For k As Integer = 1 To n
            members(k) = found(k - 1)
        Next
        If n > 0 Then find(n, members)
        Return members.Skip(1).Take(n).ToList()
    End Function

    Private Function InLevelRange(ByVal levelIndex As Integer) As Boolean
        Return Combo2.SelectedIndex <= levelIndex And levelIndex <= Combo3.SelectedIndex
    End Function

    ''' <summary>The walls to plot within the level range (as plot_Diagram_Wall_Stresses draws them).</summary>
    Private Function WallsShown() As List(Of Integer)
        Return iwalls_to_plot.Where(Function(iw) InLevelRange(WALLS(iw).LevelINDEX)).ToList()
    End Function

    ''' <summary>The columns, walls (at their mid-length) and inclined columns to plot within the level range.</summary>
    Private Function MembersShown() As List(Of PlotMember)
        Dim members As New List(Of PlotMember)
        For Each i As Integer In icolumns_to_plot
            With COLUMNS(i)
                If InLevelRange(.LevelINDEX) Then members.Add(NewMember(.LevelINDEX, .Height(), .BelowAbove, .x, .y, .x, .y, .Angle * Math.PI / 180, .label, False, .InternalForce_lcase, .InternalForce_lcomb))
            End With
        Next
        For Each i As Integer In WallsShown()
            With WALLS(i)
                members.Add(NewMember(.LevelINDEX, .Height(), .BelowAbove, (.x1 + .x2) / 2, (.y1 + .y2) / 2, (.x1 + .x2) / 2, (.y1 + .y2) / 2, Math.Atan2(.y2 - .y1, .x2 - .x1), .label, True, .InternalForce_lcase, .InternalForce_lcomb))
            End With
        Next
        For Each i As Integer In icolumnsInc_to_plot
            With COLUMNS_INCLINED(i)
                If InLevelRange(.GeneralProperty.LevelINDEX) Then members.Add(NewMember(.GeneralProperty.LevelINDEX, .GeneralProperty.Height(), General.Location.Above, .x1, .y1, .x2, .y2, 0, .GeneralProperty.label, False, .InternalForce_lcase, .InternalForce_lcomb))
            End With
        Next
        Return members
    End Function

    ''' <summary>A member from (x1, y1) at the bottom to (x2, y2) at the top, standing on its level.</summary>
    Private Function NewMember(ByVal levelIndex As Integer, ByVal height As Single, ByVal belowAbove As General.Location, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single,
                               ByVal theta As Double, ByVal label As String, ByVal isWall As Boolean, ByVal lcase() As InternalForce_structure, ByVal lcomb() As InternalForce_structure) As PlotMember
        Dim z1, z2 As Single
        VerticalExtent(levelIndex, height, belowAbove, z1, z2)
        Return New PlotMember With {.btm = New Point3D(x1, y1, z1), .top = New Point3D(x2, y2, z2), .theta = theta, .label = label, .isWall = isWall, .lcase = lcase, .lcomb = lcomb}
    End Function

#End Region

#Region "Force diagrams"

    ''' <summary>
    ''' One PlotColumnWallInternalForceDiagram call per member and ticked force: the value line is
    ''' the axis offset by value × scale, the largest value taking InputTrackBar2 × DiagramWidthStep.
    ''' </summary>
    Private Sub PlotForceDiagrams()
        Dim diagrams As New List(Of ForceDiagram)
        For Each m As PlotMember In MembersShown()
            AddDiagrams(diagrams, m)
        Next
        Dim largest As Single = diagrams.Select(Function(d) Math.Max(Math.Abs(d.valueBtm), Math.Abs(d.valueTop))).DefaultIfEmpty(0).Max()
        If largest = 0 Then Exit Sub
        Dim scale As Single = InputTrackBar2.Value * DiagramWidthStep / largest
        For Each d As ForceDiagram In diagrams
            Dim r As Vector3D = DiagramDirection(d.btm, d.top)
            Dim v_btm As New Point3D(d.btm.X + r.X * d.valueBtm * scale, d.btm.Y + r.Y * d.valueBtm * scale, d.btm.Z)
            Dim v_top As New Point3D(d.top.X + r.X * d.valueTop * scale, d.top.Y + r.Y * d.valueTop * scale, d.top.Z)
            PlotColumnWallInternalForceDiagram(v_btm, v_top, d.btm, d.top, d.color1, d.angle, d.valueBtm, d.valueTop, d.unit)
        Next
    End Sub

    ''' <summary>
    ''' The member's ticked forces (InputCheckBox1 Mx, 3 My, 4 Vx, 2 Vy) of the detail case; Mx and
    ''' Vy are drawn in the plane of the member's local y axis, My and Vx in that of its x axis.
    ''' </summary>
    Private Sub AddDiagrams(ByVal diagrams As List(Of ForceDiagram), ByVal m As PlotMember)
        Dim forces() As InternalForce_structure = If(LCLCombinationCombo.SelectedIndex = 0, m.lcase, m.lcomb)
        Dim icase As Integer = LoadCaseDetailCombo.SelectedIndex + 1
        If forces Is Nothing OrElse icase < 1 OrElse icase > UBound(forces) Then Exit Sub
        Dim f As InternalForce_structure = forces(icase)
        Dim units As New UnitLabel(0)
        Dim yAngle As Double = m.theta + Math.PI / 2
        If InputCheckBox1.Checked Then diagrams.Add(New ForceDiagram With {.btm = m.btm, .top = m.top, .valueBtm = f.Mx_btm, .valueTop = f.Mx_top, .angle = yAngle, .color1 = Color.Blue, .unit = " " & units.Moment})
        If InputCheckBox3.Checked Then diagrams.Add(New ForceDiagram With {.btm = m.btm, .top = m.top, .valueBtm = f.My_btm, .valueTop = f.My_top, .angle = m.theta, .color1 = Color.DarkViolet, .unit = " " & units.Moment})
        If InputCheckBox4.Checked Then diagrams.Add(New ForceDiagram With {.btm = m.btm, .top = m.top, .valueBtm = f.Vx_btm, .valueTop = f.Vx_top, .angle = m.theta, .color1 = Color.Green, .unit = " " & units.Force})
        If InputCheckBox2.Checked Then diagrams.Add(New ForceDiagram With {.btm = m.btm, .top = m.top, .valueBtm = f.Vy_btm, .valueTop = f.Vy_top, .angle = yAngle, .color1 = Color.DarkOrange, .unit = " " & units.Force})
    End Sub

    ''' <summary>
    ''' The unit vector a value line is offset along before it is turned about the member axis:
    ''' world X for a vertical member, the horizontal normal of an inclined one.
    ''' </summary>
    Private Function DiagramDirection(ByVal btm As Point3D, ByVal top As Point3D) As Vector3D
        Dim r As New Vector3D(btm.Y - top.Y, top.X - btm.X, 0)
        If Not r.Normalize() Then r = New Vector3D(1, 0, 0)
        Return r
    End Function

#End Region

#Region "Wall stresses"

    ''' <summary>
    ''' Reads the wall stresses (Read_WallStress_Results) once for the walls to plot; the
    ''' fast-reading box clears WallStressAlreadyRead so they are read again.
    ''' </summary>
    Private Sub ReadWallStresses()
        If WallStressAlreadyRead IsNot Nothing AndAlso iwalls_to_plot.All(Function(iw) WallStressAlreadyRead(iw)) Then Exit Sub
        Read_WallStress_Results()
        If iwalls_to_plot.Count = 0 Then Exit Sub   ' it read nothing
        ReDim WallStressAlreadyRead(NWALL)
        For iw As Integer = 1 To NWALL
            WallStressAlreadyRead(iw) = True
        Next
    End Sub

    ''' <summary>
    ''' The smallest and largest stress the radio buttons choose over the vertices of the walls
    ''' shown, for the case of LoadCaseDetailCombo (ilc 0 load cases, else combinations); 0 and 0
    ''' when there is none.
    ''' </summary>
    Private Sub GetMinMax_WallStress(ByVal ilc As Integer, ByRef min As Single, ByRef max As Single)
        Dim icase As Integer = LoadCaseDetailCombo.SelectedIndex + 1
        Dim values As New List(Of Single)
        For Each iw As Integer In WallsShown()
            For i As Integer = 1 To WALLS(iw).n_vertices
                values.Add(WallStress(WALLS(iw).Vertices(i), ilc, icase))
            Next
        Next
        min = 0
        max = 0
        If values.Count = 0 Then Exit Sub
        min = MinValue(values)
        max = MaxValue(values)
    End Sub

    Private Function WallStress(ByVal v As Wall_FiniteElement_structure, ByVal ilc As Integer, ByVal icase As Integer) As Single
        If SigmaXXRadioButton.Checked Then Return If(ilc = 0, v.sigmax(icase), v.sigmax_comb(icase))
        If SigmaYYRadioButton.Checked Then Return If(ilc = 0, v.sigmay(icase), v.sigmay_comb(icase))
        If TaoXYRadioButton.Checked Then Return If(ilc = 0, v.taoxy(icase), v.taoxy_comb(icase))
        Return 0
    End Function

    ''' <summary>
    ''' The name of each level of the walls shown, at its elevation beside the wall end farthest to
    ''' the left.
    ''' </summary>
    Private Sub plotLevelLabelLeaderText()
        Dim shown As List(Of Integer) = WallsShown()
        If shown.Count = 0 Then Exit Sub
        Dim x As Single = Single.MaxValue, y As Single
        For Each iw As Integer In shown
            If WALLS(iw).x1 < x Then x = WALLS(iw).x1 : y = WALLS(iw).y1
            If WALLS(iw).x2 < x Then x = WALLS(iw).x2 : y = WALLS(iw).y2
        Next
        For Each levelIndex As Integer In shown.Select(Function(iw) WALLS(iw).LevelINDEX).Distinct()
            Dim label As New myLeaderAndText(New Point3D(x, y, LevelElevation(levelIndex)), LEVELS(NLEVEL() - levelIndex).Name, New Font("Tahoma", 8.25), Color.Black, New Vector2D(-30, 0))
            label.levelIndex = levelIndex
            label.TextAlign = ContentAlignment.MiddleRight
            Viewport1.Labels.Add(label)
        Next
    End Sub

#End Region

    ''' <summary>Removes the entities on that layer.</summary>
    Private Sub ClearLayer(ByVal layer As Integer)
        For Each e As Entity In Viewport1.Entities.Where(Function(en) en.LayerIndex = layer).ToList()
            Viewport1.Entities.Remove(e)
        Next
    End Sub

    ''' <summary>
    ''' Fades every block but those of the columns and walls with force diagrams (all of them for
    ''' wall stresses, whose meshes lie inside the walls) to the background fading of
    ''' InputTrackBar3 (1 to 100 per cent).
    ''' </summary>
    Private Sub FadeOtherBlocks()
        Dim alpha As Integer = CInt(255 * (100 - InputTrackBar3.Value) / 100)
        Dim plotted As New HashSet(Of String)
        If ResultTypeCombo.SelectedIndex <> 1 Then
            plotted.UnionWith(icolumns_to_plot.Select(Function(i) "Column " & i))
            plotted.UnionWith(iwalls_to_plot.Select(Function(i) "Wall" & i))
        End If
        For Each name As String In Viewport1.Blocks.Keys
            If plotted.Contains(name) Then Continue For
            For Each e As Entity In Viewport1.Blocks(name).Entities
                e.Color = Color.FromArgb(Math.Min(alpha, CInt(e.Color.A)), e.Color)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The labels of the walls shown (InputCheckBox5) and, with force diagrams, of the columns
    ''' (InputCheckBox7), at mid-height.
    ''' </summary>
    Private Sub LabelMembers()
        For Each m As PlotMember In MembersShown()
            If (m.isWall And InputCheckBox5.Checked) Or (Not m.isWall And InputCheckBox7.Checked And ResultTypeCombo.SelectedIndex <> 1) Then
                Dim middle As New Point3D((m.btm.X + m.top.X) / 2, (m.btm.Y + m.top.Y) / 2, (m.btm.Z + m.top.Z) / 2)
                Viewport1.Labels.Add(New LeaderAndText(middle, m.label, New Font("Tahoma", 8.25), Color.Black, New Vector2D(15, 0)))
            End If
        Next
    End Sub

#Region "Handlers"

    ''' <summary>The handlers do nothing while the designer sets the controls up (no handle yet) or the Load runs.</summary>
    Private Function DiagramsIdle() As Boolean
        Return FormLoading OrElse Not IsHandleCreated
    End Function

    Private Sub InternalForcesOption_Changed(sender As Object, e As EventArgs) Handles ResultTypeCombo.SelectedIndexChanged,
            InputCheckBox1.CheckedChanged, InputCheckBox2.CheckedChanged, InputCheckBox3.CheckedChanged, InputCheckBox4.CheckedChanged,
            InputCheckBox5.CheckedChanged, InputCheckBox6.CheckedChanged, InputCheckBox7.CheckedChanged, InputCheckBox8.CheckedChanged,
            InputCheckBox9.CheckedChanged, InputTrackBar2.ValueChanged, InputTrackBar3.ValueChanged
        If DiagramsIdle() Then Exit Sub
        ShowInternalForceResults()
    End Sub

    Private Sub LCLCombinationCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LCLCombinationCombo.SelectedIndexChanged
        If DiagramsIdle() Then Exit Sub
        PopulateLoadCasesCombinationsCombobox_InternalForces()
        userinputMaxMinV = False
        ShowInternalForceResults()
    End Sub

    Private Sub LoadCaseDetailCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LoadCaseDetailCombo.SelectedIndexChanged
        If DiagramsIdle() Then Exit Sub
        userinputMaxMinV = False
        ShowInternalForceResults()
    End Sub

    ''' <summary>The stress shown; checking one radio button also unchecks the one before.</summary>
    Private Sub Stress_CheckedChanged(sender As Object, e As EventArgs) Handles SigmaXXRadioButton.CheckedChanged, SigmaYYRadioButton.CheckedChanged, TaoXYRadioButton.CheckedChanged
        If DiagramsIdle() OrElse Not CType(sender, C1.Win.C1InputPanel.InputRadioButton).Checked Then Exit Sub
        userinputMaxMinV = False
        ShowInternalForceResults()
    End Sub

    Private Sub fastReadingDataCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles fastReadingDataCheckbox.CheckedChanged
        If DiagramsIdle() Then Exit Sub
        ReDim WallStressAlreadyRead(NWALL)
        ShowInternalForceResults()
    End Sub

    ''' <summary>
    ''' A user's min and max of the stress colours. The plot writes the range back into both boxes,
    ''' so only numbers written as it writes them count (not "2." or "-0" while typing).
    ''' </summary>
    Private Sub InputTextBox_TextChanged(sender As Object, e As EventArgs) Handles InputTextBox1.TextChanged, InputTextBox2.TextChanged
        If DiagramsIdle() OrElse Not IsUserValue(InputTextBox1.Text) OrElse Not IsUserValue(InputTextBox2.Text) Then Exit Sub
        userinputMaxMinV = True
        ResultShow.MinV = CSng(InputTextBox1.Text)
        ResultShow.MaxV = CSng(InputTextBox2.Text)
        ShowInternalForceResults()
    End Sub

    Private Function IsUserValue(ByVal text As String) As Boolean
        Return IsNumeric(text) AndAlso CSng(text).ToString() = text
    End Function

#End Region

End Class
