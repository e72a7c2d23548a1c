Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Class Form_EyeShot3D

    ''' <summary>The result types of InputComboBox1, in its order: those GenerateNoderesultFile writes.</summary>
    Private ReadOnly contourTypes() As ResultType = {ResultType.Deflection, ResultType.LongTermDeflections_EC, ResultType.LongTermDeflections_TS,
        ResultType.Mxx, ResultType.Myy, ResultType.Mxy, ResultType.SoilPressure, ResultType.inplane_sigmaX, ResultType.inplane_sigmaY, ResultType.inplane_tauXY}
    Private ReadOnly contourNames() As String = {"Deflection", "Long-term deflection (EC)", "Long-term deflection (TS)",
        "Moment Mxx", "Moment Myy", "Moment Mxy", "Soil pressure", "Stress sigma-x", "Stress sigma-y", "Stress tau-xy"}
    ''' <summary>The factor the contour surfaces' height above their level is drawn at.</summary>
    Private contourScale As Single = 1

    ''' <summary>
    ''' Load: the contours' colour palette, and the result types and the load cases (or
    ''' combinations) of the Results group.
    ''' </summary>
    Private Sub SetupResultsGroup()
        ColorRange.SetColorPalet()
        InputComboBox1.Items.Clear()
        For Each name As String In contourNames
            InputComboBox1.Items.Add(New C1.Win.C1InputPanel.InputOption(name))
        Next
        InputComboBox1.SelectedIndex = 0
        If LCASE_MAX > 0 Then PopulateLoadCasesCombinationsCombobox()
    End Sub

    Private Sub ResultCases_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton7.CheckedChanged, RadioButton8.CheckedChanged
        ' On both radios' change: whichever comes last sees both settled.
        If FormLoading Or LCASE_MAX <= 0 Then Return
        PopulateLoadCasesCombinationsCombobox()
    End Sub

    Private Sub InputButton1_Click(sender As Object, e As EventArgs) Handles InputButton1.Click
        If FormLoading Then Return
        ShowNodalResults()
    End Sub

    Private Sub InputButton2_Click(sender As Object, e As EventArgs) Handles InputButton2.Click
        If FormLoading Then Return
        ClearColorSurfaceLayer()
        Viewport1.Invalidate()
    End Sub

    Private Sub TrackBar6_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar6.ValueChanged
        If FormLoading Then Return
        Label15.Text = "x" & TrackBar6.Value
        ScaleContours(TrackBar6.Value)
        Viewport1.Invalidate()
    End Sub

    ''' <summary>
    ''' Show: reads the chosen result (ReadNodalPointResults), writes nodalResults.$
    ''' (GenerateNoderesultFile) and colours each level's mesh with the chosen load case or
    ''' combination (ReadNodeRGB), replacing the contours shown before; the legend shows the min and
    ''' max. A result whose files are missing shows nothing.
    ''' </summary>
    Private Sub ShowNodalResults()
        If InputComboBox1.SelectedIndex < 0 Or ComboBox2.SelectedIndex < 0 Then Return
        Dim iResult As ResultType = contourTypes(InputComboBox1.SelectedIndex)
        SizeResultArrays()
        ClearColorSurfaceLayer()
        RESULTS = iResult
        ReadNodalPointResults(iResult)
        GenerateNoderesultFile(iResult)
        Dim ierr As Integer
        Try
            ReadNodeRGB(iResult, If(RadioButton7.Checked, 0, 1), ComboBox2.SelectedIndex + 1, ierr)
            ' ReadNodeRGB sets the legend's range for deflections only; the others show their own.
            If iResult <> ResultType.Deflection Then
                Legend0.Min = MinV
                Legend0.Max = MaxV
            End If
        Catch ex As InvalidOperationException
            ' No value of this case in nodalResults.$ (its result file is missing): nothing to colour.
        End Try
        contourScale = 1
        ScaleContours(TrackBar6.Value)
        Viewport1.Invalidate()
    End Sub

    ''' <summary>
    ''' The unit factors (SetupFactors) and each node's result arrays, which the readers fill.
    ''' </summary>
    Private Sub SizeResultArrays()
        If MULTP1 Is Nothing Then
            ReDim MULTP1(2) : ReDim MULTP2(2) : ReDim UNITSM(15, 2)
            SetupFactors()
        End If
        For i As Integer = 1 To NLEVEL()
            ReDim LEVELS(i).Nodes(LEVELS(i).NNode)
            For n As Integer = 1 To LEVELS(i).NNode
                ReDim LEVELS(i).Nodes(n).result.v_loadcase(LCASE_MAX)
                ReDim LEVELS(i).Nodes(n).result.v_loadcombination(LCASE_MAX)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the contour surfaces (SurfaceLayer) at factor times their height above their level
    ''' (the elevation ReadNodeRGB keeps in EntityData).
    ''' </summary>
    Private Sub ScaleContours(ByVal factor As Single)
        For Each ent As Entity In Viewport1.Entities
            If ent.LayerIndex <> SurfaceLayer OrElse Not TypeOf ent Is Mesh OrElse ent.EntityData Is Nothing Then Continue For
            Dim level As Single = CSng(ent.EntityData)
            For Each p As Point3D In CType(ent, Mesh).Vertices
                p.Z = level + (p.Z - level) * factor / contourScale
            Next
        Next
        contourScale = factor
    End Sub

End Class
