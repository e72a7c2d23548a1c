Imports devDept.Eyeshot.Entities
Imports System.IO
Imports System.Text.RegularExpressions

Partial Class Form_EyeShot3D

    ' Mode shape animation: node coordinates (geometry_nodes.$, section " NODES"), the chosen
    ' mode's vectors ModeShape(node, 1..3) = x, y, z (eigenN.$) and their largest component.
    Dim Xn_GL() As Single, Yn_GL() As Single, Zn_GL() As Single
    Dim ModeShape(,) As Single
    Dim maxXYZ As Single
    ' The amplitude swings between -maxAmplitudePeak and +maxAmplitudePeak; maxAmplitude is the
    ' current frame's.
    Dim maxAmplitudePeak As Single, maxAmplitude As Single, modePhase As Single
    ' Build animation: the chosen level range, restored when Build is unticked, and the level
    ' built up to so far (-1 before the first tick).
    Dim buildFrom As Integer, buildTo As Integer, buildLevel As Integer

#Region "Handlers"

    Private Sub Check5_CheckedChanged(sender As Object, e As EventArgs) Handles Check5.CheckedChanged
        If FormLoading Then Return
        If Check5.Checked Then StartModeShapeAnimation() Else StopModeShapeAnimation()
    End Sub

    Private Sub Combo1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combo1.SelectedIndexChanged
        If FormLoading Then Return
        If Check5.Checked Then ReadModeShape(Combo1.SelectedIndex + 1)
    End Sub

    Private Sub InputTrackBar1_ValueChanged(sender As Object, e As EventArgs) Handles InputTrackBar1.ValueChanged
        If FormLoading Then Return
        AnimationSpeed = InputTrackBar1.Value
    End Sub

    ''' <summary>No tick while a frame (and a message it shows) is on; a failed frame stops the animation.</summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        If NextModeShapeFrame() Then Timer1.Start() Else Check5.Checked = False
    End Sub

    Private Sub Check9_CheckedChanged(sender As Object, e As EventArgs) Handles Check9.CheckedChanged
        If FormLoading Then Return
        If Check9.Checked Then StartBuildAnimation() Else StopBuildAnimation()
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        BuildNextLevel()
    End Sub

#End Region

    ''' <summary>
    ''' Called from the Load: Combo1 lists the modes (eigen1.$, eigen2.$, ... in ResultFilePath, up
    ''' to the first missing number), Combo4 the levels to build up to (item index = LevelINDEX,
    ''' first the top of the shown range); the speed from InputTrackBar1.
    ''' </summary>
    Private Sub FillAnimationCombos()
        Combo1.Items.Clear()
        Dim mode As Integer = 1
        While File.Exists(ResultFilePath & "\eigen" & mode & ".$")
            Combo1.Items.Add(New C1.Win.C1InputPanel.InputOption("Mode " & mode))
            mode = mode + 1
        End While
        If Combo1.Items.Count > 0 Then Combo1.SelectedIndex = 0
        Combo4.Items.Clear()
        For Each item As C1.Win.C1InputPanel.InputOption In Combo2.Items
            Combo4.Items.Add(New C1.Win.C1InputPanel.InputOption(item.Text))
        Next
        Combo4.SelectedIndex = Combo2.SelectedIndex
        AnimationSpeed = InputTrackBar1.Value
    End Sub

#Region "Mode shape animation"

    ''' <summary>Reads the nodes and the chosen mode and starts Timer1; nothing without them.</summary>
    Private Sub StartModeShapeAnimation()
        If Not ReadGeometryNodes() Then Exit Sub
        If Not ReadModeShape(Combo1.SelectedIndex + 1) Then Exit Sub
        modePhase = 0
        Timer1.Interval = 100
        Timer1.Start()
    End Sub

    ''' <summary>Stops Timer1, removes the last frame and shows the building again.</summary>
    Private Sub StopModeShapeAnimation()
        Timer1.Stop()
        ClearModeShapeFrame()
        update_visibility(999)
    End Sub

    ''' <summary>
    ''' One frame: the phase advances by AnimationSpeed x pi / 16 and the amplitude is the peak
    ''' times its sine; the previous frame is replaced and the rest of the model hidden. False when
    ''' a plot routine failed (it clears imessage_error only when it finishes).
    ''' </summary>
    Private Function NextModeShapeFrame() As Boolean
        modePhase = modePhase + AnimationSpeed * Math.PI / 16
        maxAmplitude = maxAmplitudePeak * Math.Sin(modePhase)
        ClearModeShapeFrame()
        HideModelBlocks()
        Dim imessage_error As String = "mode shape"
        plot_slabs_modeshape(Xn_GL, Yn_GL, Zn_GL, ModeShape, maxXYZ, maxAmplitude, imessage_error)
        If imessage_error <> "" Then Return False
        imessage_error = "mode shape"
        plot_columns_modeshape(Xn_GL, Yn_GL, Zn_GL, ModeShape, maxXYZ, maxAmplitude, imessage_error)
        If imessage_error <> "" Then Return False
        update_color(18)
        update_visibility(18)
        Return True
    End Function

    Private Function IsModeShapeBlock(ByVal name As String) As Boolean
        Return name.StartsWith("Slab_ModeShape") Or name.StartsWith("Col_Mode_Shape ")
    End Function

    ''' <summary>
    ''' Removes the mode-shape blocks and their block references that the plot routines add on
    ''' every frame, and empties b_slab_modeshape and b_col_modeshape.
    ''' </summary>
    Private Sub ClearModeShapeFrame()
        For k As Integer = Viewport1.Entities.Count - 1 To 0 Step -1
            If TypeOf Viewport1.Entities(k) Is BlockReference Then
                If IsModeShapeBlock(CType(Viewport1.Entities(k), BlockReference).BlockName) Then Viewport1.Entities.RemoveAt(k)
            End If
        Next
        For Each name As String In Viewport1.Blocks.Keys.Where(AddressOf IsModeShapeBlock).ToList()
            Viewport1.Blocks.Remove(name)
        Next
        Array.Clear(b_slab_modeshape, 0, b_slab_modeshape.Length)
        Array.Clear(b_col_modeshape, 0, b_col_modeshape.Length)
    End Sub

    ''' <summary>
    ''' Hides the entities of every block but the mode-shape ones, and every label;
    ''' update_visibility(18) then shows the mode shape, the level lines and the ground.
    ''' </summary>
    Private Sub HideModelBlocks()
        For Each name As String In Viewport1.Blocks.Keys
            If IsModeShapeBlock(name) Then Continue For
            For Each ent As Entity In Viewport1.Blocks(name).Entities
                ent.Visible = False
            Next
        Next
        For Each lbl As devDept.Eyeshot.Labels.Label In Viewport1.Labels
            lbl.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Xn_GL, Yn_GL, Zn_GL from the " NODES" section of geometry_nodes.$ (header, count, then
    ''' "node x y z" rows), and the peak amplitude: a tenth of the nodes' largest extent.
    ''' </summary>
    Private Function ReadGeometryNodes() As Boolean
        If Not File.Exists(ResultFilePath & "\geometry_nodes.$") Then Return False
        Try
            Using sr As New StreamReader(ResultFilePath & "\geometry_nodes.$")
                Do
                    If sr.EndOfStream Then Return False
                Loop Until sr.ReadLine() = " NODES"
                Dim nNode As Integer = CInt(Val(sr.ReadLine()))
                ReDim Xn_GL(nNode) : ReDim Yn_GL(nNode) : ReDim Zn_GL(nNode)
                For i As Integer = 1 To nNode
                    Dim words As String() = Regex.Split(Trim(sr.ReadLine()), "\s+")
                    Dim n As Integer = CInt(Val(words(0)))
                    Xn_GL(n) = Val(words(1)) : Yn_GL(n) = Val(words(2)) : Zn_GL(n) = Val(words(3))
                Next
                If nNode = 0 Then Return False
            End Using
        Catch ex As Exception
            Return False
        End Try
        maxAmplitudePeak = 0.1 * Math.Max(Xn_GL.Skip(1).Max() - Xn_GL.Skip(1).Min(), Math.Max(Yn_GL.Skip(1).Max() - Yn_GL.Skip(1).Min(), Zn_GL.Skip(1).Max() - Zn_GL.Skip(1).Min()))
        Return True
    End Function

    ''' <summary>
    ''' ModeShape from eigen{mode}.$: five header lines, then one "node, z, x, y" row per node (z
    ''' first, as GetResultData iType 13 reads it); maxXYZ is the largest component (1 if none).
    ''' </summary>
    Private Function ReadModeShape(ByVal mode As Integer) As Boolean
        Dim fname As String = ResultFilePath & "\eigen" & mode & ".$"
        If Xn_GL Is Nothing Or Not File.Exists(fname) Then Return False
        ReDim ModeShape(Xn_GL.Length - 1, 3)
        maxXYZ = 0
        Try
            Using sr As New StreamReader(fname)
                For k As Integer = 1 To 5
                    sr.ReadLine() 'mode shape no, time, wy, wx, Th
                Next
                Do Until sr.EndOfStream
                    Dim words As String() = LTrim(sr.ReadLine()).Split(","c)
                    If words.Length < 4 Then Continue Do
                    Dim n As Integer = CInt(Val(words(0)))
                    ModeShape(n, 1) = Val(words(2))
                    ModeShape(n, 2) = Val(words(3))
                    ModeShape(n, 3) = Val(words(1))
                    For k As Integer = 1 To 3
                        maxXYZ = Math.Max(maxXYZ, Math.Abs(ModeShape(n, k)))
                    Next
                Loop
            End Using
        Catch ex As Exception
            Return False
        End Try
        If maxXYZ = 0 Then maxXYZ = 1
        Return True
    End Function

#End Region

#Region "Build animation"

    ''' <summary>Keeps the chosen level range and starts Timer2 (nothing without levels).</summary>
    Private Sub StartBuildAnimation()
        If Combo4.Items.Count = 0 Then Exit Sub
        buildFrom = Combo2.SelectedIndex
        buildTo = Combo3.SelectedIndex
        buildLevel = -1
        Timer2.Interval = CInt(3000 / AnimationSpeed)
        Timer2.Start()
    End Sub

    ''' <summary>Stops Timer2 and restores the chosen level range (when a build was running).</summary>
    Private Sub StopBuildAnimation()
        If Not Timer2.Enabled Then Exit Sub
        Timer2.Stop()
        Combo2.SelectedIndex = buildFrom
        Combo3.SelectedIndex = buildTo
        update_color(999)
        update_visibility(999)
    End Sub

    ''' <summary>
    ''' One step: the range shown runs from the lowest chosen level (buildTo) up to buildLevel,
    ''' one level higher each tick; after the level chosen in Combo4 it starts again at the lowest.
    ''' </summary>
    Private Sub BuildNextLevel()
        If buildLevel <= Math.Max(Combo4.SelectedIndex, 0) Then
            buildLevel = buildTo
        Else
            buildLevel = buildLevel - 1
        End If
        Timer2.Interval = CInt(3000 / AnimationSpeed)
        Combo2.SelectedIndex = buildLevel
        update_color(999)
        update_visibility(999)
    End Sub

#End Region

End Class
