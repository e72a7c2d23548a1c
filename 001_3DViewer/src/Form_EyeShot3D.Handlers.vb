Imports System.Drawing.Printing
Imports devDept.Graphics

Partial Class Form_EyeShot3D

#Region "Range"

    Private Sub LevelRange_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combo2.SelectedIndexChanged, Combo3.SelectedIndexChanged
        ' Every handler here returns at once while FormLoading is set, so controls set up during
        ' loading do not trigger the update routines.
        If FormLoading Then Return
        ' Both range combos share this handler; update_color runs before update_visibility with
        ' the same 999 code, so one change of range both recolours and refilters the model.
        update_color(999)
        update_visibility(999)
    End Sub

    Private Sub Check10_CheckedChanged(sender As Object, e As EventArgs) Handles Check10.CheckedChanged
        If FormLoading Then Return
        update_visibility(999)
    End Sub

    Private Sub TrackBar1_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar1.ValueChanged
        If FormLoading Then Return
        ' update_color reads building_transparent, so the slider value has to be stored before the
        ' call.
        building_transparent = TrackBar1.Value
        update_color(999)
    End Sub

    Private Sub Check52_CheckedChanged(sender As Object, e As EventArgs) Handles Check52.CheckedChanged
        If FormLoading Then Return
        update_plotting(115)
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If FormLoading Then Return
        update_visibility(16)
    End Sub

    ''' <summary>
    ''' Slab thickness in colour: the legend of the slab groups' thicknesses in DataGridView1, each
    ''' group in its legend row's colour; unticked, the legend is closed.
    ''' </summary>
    Private Sub CheckBox13_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox13.CheckedChanged
        If FormLoading Then Return
        If CheckBox13.Checked Then
            ' The colour list, the group thicknesses and the legend grid are prepared in this
            ' order, and the loop below then matches groups against the grid's rows.
            GetColorList()
            GetModelSlabMeshGroupThicknesses()
            DataGridViewSetup_ColoringTitle(0)
            ColoringDGW(0)
            ' A group whose temValue is 0 is skipped and keeps its current colour; otherwise
            ' temValue counts from 1 into tdif_UDL, so temValue 3 reads tdif_UDL(2).
            For i As Integer = 1 To NSlabMeshGroup
                If SlabMeshGroups(i).temValue = 0 Then Continue For
                Dim thickness As Single = tdif_UDL(SlabMeshGroups(i).temValue - 1)
                ' The label has to equal a legend row's text exactly: a thickness of 0.25 becomes
                ' "0.250", and the value 1111 becomes "Ribbed"; a group whose label matches no row
                ' keeps its colour.
                Dim label As String = If(thickness = 1111, "Ribbed", Format(thickness, "0.000"))
                For Each row As DataGridViewRow In DataGridView1.Rows
                    ' The row loop does not stop at a match, so if two rows carry the same text
                    ' the later row's colour wins.
                    If CStr(row.Cells(0).Value) = label Then SlabMeshGroups(i).color = row.Cells(1).Style.BackColor
                Next
            Next
        Else
            close_DGV2(CheckBox13, EventArgs.Empty)
        End If
        ' The slab recolour runs in both branches, so unticking also redraws the slabs through
        ' update_color(0).
        update_color(0)
    End Sub

#End Region

#Region "View"

    Private Sub Check51_CheckedChanged(sender As Object, e As EventArgs) Handles Check51.CheckedChanged
        If FormLoading Then Return
        If Check51.Checked Then
            Viewport1.Camera.ProjectionMode = projectionType.Perspective
        Else
            Viewport1.Camera.ProjectionMode = projectionType.Orthographic
        End If
        ' Changing the projection does not redraw by itself; Invalidate makes the viewport repaint
        ' with the new camera mode.
        Viewport1.Invalidate()
    End Sub

#End Region

#Region "Element visibility"

    Private Sub Check1_CheckedChanged(sender As Object, e As EventArgs) Handles Check1.CheckedChanged
        If FormLoading Then Return
        update_visibility(0)
    End Sub

    Private Sub Check2_CheckedChanged(sender As Object, e As EventArgs) Handles Check2.CheckedChanged
        If FormLoading Then Return
        update_visibility(1)
    End Sub

    Private Sub Walls_CheckedChanged(sender As Object, e As EventArgs) Handles Check3.CheckedChanged, Check31.CheckedChanged, CheckBox3.CheckedChanged
        If FormLoading Then Return
        update_visibility(2)
    End Sub

    Private Sub Columns_CheckedChanged(sender As Object, e As EventArgs) Handles Check4.CheckedChanged, Check41.CheckedChanged
        If FormLoading Then Return
        update_visibility(3)
    End Sub

    Private Sub Check8_CheckedChanged(sender As Object, e As EventArgs) Handles Check8.CheckedChanged
        If FormLoading Then Return
        update_visibility(9)
    End Sub

    ''' <summary>Tendons: ticked, they are drawn again (update_plotting 8) with their labels (108); unticked, hidden.</summary>
    Private Sub Check7_CheckedChanged(sender As Object, e As EventArgs) Handles Check7.CheckedChanged
        If FormLoading Then Return
        If Check7.Checked Then
            update_plotting(8)
            update_plotting(108)
        Else
            update_visibility(8)
        End If
    End Sub

    ''' <summary>The label boxes build their labels once (update_plotting) and show or hide them.</summary>
    Private Sub Labels_CheckedChanged(sender As Object, e As EventArgs) Handles Check12.CheckedChanged, Check22.CheckedChanged, Check32.CheckedChanged, Check33.CheckedChanged, Check42.CheckedChanged, Check82.CheckedChanged, Check72.CheckedChanged
        If FormLoading Then Return
        ' These are separate If tests rather than ElseIf, and Check32 and Check33 both rebuild
        ' through code 102.
        If sender Is Check12 Then update_plotting(100)
        If sender Is Check22 Then update_plotting(101)
        If sender Is Check32 Or sender Is Check33 Then update_plotting(102)
        If sender Is Check42 Then update_plotting(103)
        If sender Is Check82 Then update_plotting(109)
        If sender Is Check72 Then update_plotting(108)
    End Sub

    Private Sub Transparency_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar2.ValueChanged, TrackBar3.ValueChanged, TrackBar4.ValueChanged, TrackBar5.ValueChanged
        If FormLoading Then Return
        ' All four transparency fields are copied on every change, whichever slider moved, but
        ' only the moved slider's element kinds are recoloured below.
        slab_transparent = TrackBar2.Value
        beam_transparent = TrackBar3.Value
        wall_transparent = TrackBar4.Value
        column_transparent = TrackBar5.Value
        If sender Is TrackBar2 Then update_color(0)
        If sender Is TrackBar3 Then update_color(1)
        ' Braces take wall_transparent; inclined columns, piles and springs column_transparent.
        If sender Is TrackBar4 Then
            update_color(2)
            update_color(6)
        End If
        If sender Is TrackBar5 Then
            ' A column slider change recolours four codes in turn, one update_color call each.
            For Each code As Integer In {3, 4, 5, 7}
                update_color(code)
            Next
        End If
    End Sub

#End Region

#Region "Load visibility"

    ''' <summary>A load box builds its loads once (update_plotting) and shows those of the load case.</summary>
    Private Sub Loads_Changed(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged, CheckBox33.CheckedChanged, CheckBox6.CheckedChanged, CheckBox4.CheckedChanged, CheckBox7.CheckedChanged, CheckBox10.CheckedChanged, CheckBox11.CheckedChanged, CheckBox5.CheckedChanged, CheckBox9.CheckedChanged, CheckBox14.CheckedChanged, CheckBox15.CheckedChanged
        If FormLoading Then Return
        ' Senders are handled in pairs; ComboBox1, CheckBox33 and CheckBox6 fall through to the
        ' Else branch and code 10.
        If sender Is CheckBox4 Or sender Is CheckBox7 Then
            update_plotting(11)
        ElseIf sender Is CheckBox10 Or sender Is CheckBox11 Then
            update_plotting(12)
        ElseIf sender Is CheckBox5 Or sender Is CheckBox9 Then
            update_plotting(13)
        ElseIf sender Is CheckBox14 Or sender Is CheckBox15 Then
            update_plotting(200)
        Else
            update_plotting(10)
        End If
    End Sub

#End Region

#Region "Menus, keys and print"

    ''' <summary>File > Open: the temporarybackup.$ of another input folder; the view is reloaded from it.</summary>
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog1.Filter = "Model (temporarybackup.$)|temporarybackup.$|All files (*.*)|*.*"
        ' FilterIndex is 1-based, and Math.Max keeps it at least 1 when OpenFilterIndex is still 0
        ' or below.
        OpenFileDialog1.FilterIndex = Math.Max(OpenFilterIndex, 1)
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Return
        ' The chosen filter is remembered only after OK, so a cancelled dialog leaves
        ' OpenFilterIndex unchanged.
        OpenFilterIndex = OpenFileDialog1.FilterIndex
        ' Only the folder of the chosen file is kept, and it is set before LoadModelView runs.
        PathBRANORIOapp = IO.Path.GetDirectoryName(OpenFileDialog1.FileName)
        LoadModelView()
    End Sub

    ''' <summary>File > Save to image: a screenshot of the view saved as PNG where the user says.</summary>
    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        Dim fileName As String
        ' The name is copied out before Using disposes the dialog, and the image is saved only
        ' after the dialog is closed.
        Using dialog As New SaveFileDialog
            dialog.Filter = "PNG image (*.png)|*.png"
            dialog.FileName = "3DView.png"
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            fileName = dialog.FileName
        End Using
        SaveViewImage(fileName)
    End Sub

    ''' <summary>Saves what the view shows (a screenshot of it, once the dialog is gone) as PNG.</summary>
    Friend Sub SaveViewImage(ByVal fileName As String)
        ' DoEvents followed by Refresh lets the form repaint the area the dialog covered, so the
        ' screenshot does not show it.
        Application.DoEvents()
        Me.Refresh()
        ScreenShotforViewport(Viewport1, bm_Viewport)
        bm_Viewport.Save(fileName, System.Drawing.Imaging.ImageFormat.Png)
    End Sub

    Private Sub Close_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click, Command2.Click
        Me.Close()
    End Sub

    Private Sub Form_EyeShot3D_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' ESC_key stores whichever key was pressed, not only Escape; the form closes only on
        ' Escape.
        ESC_key = e.KeyCode
        If ESC_key = Keys.Escape Then Me.Close()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox(BrandLocality.programName & vbCrLf & BrandLocality.companyNameLocation & vbCrLf & BrandLocality.supportEmail & vbCrLf & Label13.Text, , "About")
    End Sub

    Private Sub HomeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BRANORIOHomeToolStripMenuItem.Click
        ' Any failure of Process.Start is caught and reported in a message box, so the menu click
        ' never throws.
        Try
            Process.Start(BrandLocality.website)
        Catch ex As Exception
            MsgBox("Cannot open " & BrandLocality.website, , "3DView")
        End Try
    End Sub

    ''' <summary>Button1 prints the view as a screenshot.</summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The form is refreshed before the capture so bm_Viewport holds the current view, which
        ' PrintPage then draws.
        Me.Refresh()
        ScreenShotforViewport(Viewport1, bm_Viewport)
        ' A new PrintDocument is made on each click and assigned to the event-handling field, so
        ' the Handles clause wires its PrintPage to the routine below; Print uses the document's
        ' default printer settings.
        m_PrintScreenShot = New PrintDocument
        m_PagesPrinted = 0
        Try
            m_PrintScreenShot.Print()
        Catch ex As Exception
            MsgBox("Cannot print: " & ex.Message, , "3DView")
        End Try
    End Sub

    ''' <summary>Draws the screenshot fitted to the page's margins, keeping its proportions.</summary>
    Private Sub m_PrintScreenShot_PrintPage(sender As Object, e As PrintPageEventArgs) Handles m_PrintScreenShot.PrintPage
        ' The smaller of the two ratios keeps the image inside the margins: margins of 650 by 900
        ' and a 1300 by 900 bitmap give Min(0.5, 1.0) = 0.5, so it is drawn 650 by 450 from the
        ' top-left margin corner.
        Dim scale As Single = Math.Min(e.MarginBounds.Width / bm_Viewport.Width, e.MarginBounds.Height / bm_Viewport.Height)
        e.Graphics.DrawImage(bm_Viewport, e.MarginBounds.Left, e.MarginBounds.Top, bm_Viewport.Width * scale, bm_Viewport.Height * scale)
        m_PagesPrinted += 1
        ' Setting HasMorePages to False ends the job after this one page, so each print produces a
        ' single page.
        e.HasMorePages = False
    End Sub

#End Region

End Class
