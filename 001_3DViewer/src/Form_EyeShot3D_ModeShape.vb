' Draws the deformed shape of one vibration mode in the Eyeshot viewport, with slab panels or
' closed line groups as planar meshes and columns as straight lines. Each routine first reads node
' numbers for its members from the heading-marked section of geometry_nodes.$ in ResultFilePath.
' It then moves every node by its ModeShape row scaled by maxAmplitude / maxXYZ and wraps each
' member's entity in its own named block, placed through an identity block reference. Both
' routines share ProgressBar1 and Label11 and write the member being drawn into imessage_error.
' The member counts, member tables and block arrays must be filled before either is called.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.IO
Imports System.Text.RegularExpressions

Partial Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one deformed surface per slab panel, or per closed geometry line group when Mesh2009
    ''' is set. Each node moves by its mode displacement scaled by maxAmplitude / maxXYZ. Example: x
    ''' = 10, displacement 0.02, maxXYZ 0.04 and maxAmplitude 2 give 10 + 0.02 / 0.04 * 2 = 11, so a
    ''' displacement equal to maxXYZ moves the node by exactly maxAmplitude. b_slab_modeshape must
    ''' already hold at least NSLAB or NGeometryLineGroup + 1 entries, because it is never resized
    ''' here.
    ''' </summary>
    Sub plot_slabs_modeshape(ByVal Xn_GL() As Single, ByVal Yn_GL() As Single, ByVal Zn_GL() As Single, ByVal ModeShape(,) As Single, ByVal maxXYZ As Single, ByVal maxAmplitude As Single, ByRef imessage_error As String)
        ' Declared outside the Try so the Finally block can close the reader on every exit,
        ' including exceptions and the early Exit Sub paths.
        Dim nOutput As StreamReader = Nothing
        Try
            Dim Slab_GL(,) As Object
            Dim GL_GL() As GeometryLineGroup_Structure
            Dim isClockwise As Boolean
            ProgressBar1.Value = 0
            Label11.Text = "Slabs"
            Label11.Refresh()
            ' With no results file the sub returns at once and draws nothing, leaving Label11
            ' showing "Slabs".
            If (File.Exists(ResultFilePath & "\geometry_nodes.$") = False) Then Exit Sub
            Dim line, txt As String
            line = ""
            nOutput = New StreamReader(ResultFilePath & "\geometry_nodes.$")
            ' Mesh2009 decides which section is read and drawn: slab panel rows when False,
            ' geometry line group rows when True.
            If Mesh2009 = False Then
                ' Looks for an exact match of the heading, leading space included; reaching end of
                ' file first is reported as missing frequency results.
                Do
                    line = nOutput.ReadLine
                    If line = " SLAB PANEL NODES" Then Exit Do
                    If nOutput.EndOfStream = True Then
                        MsgBox("No Frequency Analysis Results.", vbCritical + vbOKOnly, "ERROR")
                        nOutput.Close()
                        Exit Sub
                    End If
                Loop
                ' Discards the line right after the heading, before the NSLAB data rows.
                line = nOutput.ReadLine
                ' The widest panel sets the second dimension. For corner counts 3, 4 and 4 this
                ' gives Slab_GL(NSLAB, 4), and the 3-corner panel leaves slot 4 empty.
                Dim ncorner As Int16 = SLABS.Max(Function(slab) slab.ncorner)
                ReDim Slab_GL(NSLAB, ncorner)
                Dim n As Integer
                Dim nInteger() As Integer
                For i = 1 To NSLAB
                    ' Rows are matched to SLABS(i) by position, not by the number in field 0. A
                    ' row with fewer fields than SLABS(i).ncorner + 1 throws, and the outer Catch
                    ' then ends the whole routine.
                    txt = nOutput.ReadLine
                    Dim elements As String() = Regex.Split(Trim(txt), "\s+") ' line separator
                    n = Val(elements(0))
                    ReDim nInteger(ncorner)
                    For j = 1 To SLABS(i).ncorner
                        ' Node numbers are stored as strings in the Object array and converted
                        ' when they are later used as array indices.
                        Slab_GL(i, j) = elements(j)
                    Next
                Next
            Else
                Do
                    line = nOutput.ReadLine
                    If line = " GEOMETRY LINE GROUPS" Then Exit Do
                    If nOutput.EndOfStream = True Then
                        MsgBox("No Frequency Analysis Results.", vbCritical + vbOKOnly, "ERROR")
                        nOutput.Close()
                        Exit Sub
                    End If
                Loop
                ' Discards the line right after the heading before the group blocks.
                line = nOutput.ReadLine
                ReDim GL_GL(NGeometryLineGroup)
                For i = 1 To NGeometryLineGroup
                    ' Each group takes 1 + ncorner lines: this header row, then one row per corner
                    ' whose second field is the node number.
                    txt = nOutput.ReadLine
                    Dim ncorner As Integer = GeometryLineGroups(i).ncorner
                    ' nInteger is used from index 1; slot 0 stays 0.
                    ReDim GL_GL(i).nInteger(ncorner)
                    For j = 1 To ncorner
                        txt = nOutput.ReadLine
                        Dim elements As String() = Regex.Split(Trim(txt), "\s+")    ' line separator
                        ' CInt throws on a non-numeric field, and the outer Catch then ends the
                        ' routine before anything is drawn.
                        GL_GL(i).nInteger(j) = CInt(elements(1))
                    Next
                Next
            End If
            ' All node numbers are now in Slab_GL or GL_GL, so the file is closed before any
            ' drawing.
            nOutput.Close()
            Dim xmax, xmin, ymax, ymin As Single
            xmin = 10 ^ 30
            xmax = -xmin
            ymin = xmin
            ymax = -xmin

            If Mesh2009 = False Then
                Dim sO As Mesh = Nothing
                Dim pO As LinearPath = Nothing
                Dim xs_r() As Single
                Dim ys_r() As Single
                Dim zs_r() As Single
                For i = 1 To NSLAB
                    ProgressBarUpdate(i, NSLAB, ProgressBar1)
                    ' Because errors are swallowed below, a caller can read this value afterwards
                    ' to see which panel was in progress when drawing stopped.
                    imessage_error = "Slab_ModeShape: " & i.ToString
                    b_slab_modeshape(i) = New myBlock
                    b_slab_modeshape(i).levelIndex = SLABS(i).LevelINDEX
                    sO = New Mesh
                    ' pO is the flat outline used for triangulation, one slot longer than the
                    ' corner count so corner 0 can be repeated to close it.
                    pO = New LinearPath(New Point3D() {})
                    Dim ncorner As Integer = SLABS(i).ncorner
                    ReDim pO.Vertices(ncorner)
                    ReDim sO.Vertices(ncorner - 1)
                    ReDim xs_r(ncorner - 1)
                    ReDim ys_r(ncorner - 1)
                    ReDim zs_r(ncorner - 1)
                    For j = 0 To ncorner - 1
                        ' ModeShape is indexed by global node number, with columns 1 to 3 holding
                        ' the x, y and z displacements. A maxXYZ of zero gives infinite or NaN
                        ' coordinates rather than an exception, because this is Single arithmetic.
                        xs_r(j) = Xn_GL(Slab_GL(i, j + 1)) + ModeShape(Slab_GL(i, j + 1), 1) / maxXYZ * maxAmplitude
                        ys_r(j) = Yn_GL(Slab_GL(i, j + 1)) + ModeShape(Slab_GL(i, j + 1), 2) / maxXYZ * maxAmplitude
                        zs_r(j) = Zn_GL(Slab_GL(i, j + 1)) + ModeShape(Slab_GL(i, j + 1), 3) / maxXYZ * maxAmplitude
                        ' The outline drops z so triangulation works in the XY plane even when the
                        ' deformed corners are not coplanar.
                        pO.Vertices(j) = New Point3D(xs_r(j), ys_r(j), 0)
                    Next
                    Dim istop = 0
                    If ncorner = 4 Then
                        ' A four-corner panel whose first and fourth nodes share undeformed
                        ' coordinates is a triangle. The closing slot is dropped, the fourth corner
                        ' closing the outline, so it goes on with three corners, and istop = 1
                        ' limits the 3D vertex copy to those three points.
                        If Xn_GL(Slab_GL(i, 1)) = Xn_GL(Slab_GL(i, 4)) And Yn_GL(Slab_GL(i, 1)) = Yn_GL(Slab_GL(i, 4)) And _
                            Zn_GL(Slab_GL(i, 1)) = Zn_GL(Slab_GL(i, 4)) Then
                            ReDim Preserve pO.Vertices(ncorner - 1)
                            istop = 1
                            ncorner = ncorner - 1
                        Else
                            ' Closes the ring. With four distinct corners the slots run 0, 1, 2,
                            ' 3, 0.
                            pO.Vertices(ncorner) = pO.Vertices(0)
                        End If
                    Else
                        pO.Vertices(ncorner) = pO.Vertices(0)
                    End If

                    ' The closed ring, ncorner + 1 points, is copied into PointF form for the
                    ' orientation test.
                    Dim apoly() As System.Drawing.PointF = Nothing
                    ReDim apoly(ncorner)
                    For j = 0 To ncorner
                        apoly(j).X = pO.Vertices(j).X
                        apoly(j).Y = pO.Vertices(j).Y
                    Next
                    Call isPolygoneClockwise(ncorner, apoly, isClockwise)
                    ' A clockwise ring is reversed, and the 3D corner arrays are reordered to
                    ' match. With three corners, the ring v0 v1 v2 v0 becomes v0 v2 v1 v0, and
                    ' xs_r becomes corners 0, 2, 1, so each 3D corner stays paired with its 2D
                    ' slot.
                    If isClockwise = True Then
                        Dim xs_r_c(ncorner) As Point3D
                        Dim xs_r_r(ncorner) As Point3D
                        For j = 0 To ncorner
                            xs_r_c(j) = pO.Vertices(j)
                            xs_r_r(j) = New Point3D(Nothing, Nothing, Nothing)
                            If j <> ncorner Then
                                xs_r_r(j).x = xs_r(j)
                                xs_r_r(j).y = ys_r(j)
                                xs_r_r(j).z = zs_r(j)
                            Else
                                ' Slot ncorner copies corner 0 so that reading index ncorner - 0
                                ' in the next loop puts corner 0 back at position 0.
                                xs_r_r(ncorner).x = xs_r_r(0).x
                                xs_r_r(ncorner).y = xs_r_r(0).y
                                xs_r_r(ncorner).z = xs_r_r(0).z
                            End If
                        Next
                        For j = 0 To ncorner
                            pO.Vertices(j) = xs_r_c(ncorner - j)
                            If j <> ncorner Then
                                xs_r(j) = xs_r_r(ncorner - j).x
                                ys_r(j) = xs_r_r(ncorner - j).y
                                zs_r(j) = xs_r_r(ncorner - j).z
                            End If
                        Next
                    End If

                    ' CreatePlanar triangulates the flat ring. The following loop overwrites
                    ' vertex slots 0 to ncorner - 1 with the deformed 3D corners in ring order, so
                    ' the mesh takes on the deformed shape.
                    sO = Mesh.CreatePlanar(Plane.XY, pO.Vertices, Mesh.natureType.Plain)
                    ' For a triangle, ncorner is already 3 here, so either branch writes exactly
                    ' the three corners the ring was built from.
                    If istop = 0 Then
                        For j = 0 To ncorner - 1
                            Dim Vertices3D As Point3D = New Point3D
                            Vertices3D.x = xs_r(j)
                            Vertices3D.y = ys_r(j)
                            Vertices3D.z = zs_r(j)
                            sO.Vertices(j) = Vertices3D
                        Next
                    ElseIf istop = 1 Then
                        For j = 0 To ncorner - 1
                            Dim Vertices3D As Point3D = New Point3D
                            Vertices3D.x = xs_r(j)
                            Vertices3D.y = ys_r(j)
                            Vertices3D.z = zs_r(j)
                            sO.Vertices(j) = Vertices3D
                        Next
                    End If
                    sO.FlipNormal()

                    b_slab_modeshape(i).Entities.Add(sO)
                    ' Blocks are named Slab_ModeShape1, Slab_ModeShape2 and so on. Both branches
                    ' use the same scheme, and the reference below finds its block by that name.
                    Viewport1.Blocks.Add("Slab_ModeShape" + i.ToString, b_slab_modeshape(i))

                    ' Add a block reference to the block preserving the Entity attributes
                    Dim trans As New Transformation
                    ' An identity transform puts the block at its own coordinates, so the mesh
                    ' appears exactly where its vertices lie.
                    trans.Identity()
                    Dim block1Instance As New BlockReference(trans, "Slab_ModeShape" + i.ToString)
                    Viewport1.Entities.Add(block1Instance)
                Next
            Else
                For i = 1 To NGeometryLineGroup
                    Dim sO As Mesh = Nothing
                    Dim pO As LinearPath = Nothing
                    ProgressBarUpdate(i, NGeometryLineGroup, ProgressBar1)
                    ' Each group has its own Try, so a failing group is skipped and the loop goes
                    ' on. In the slab branch, any error ends all remaining drawing.
                    Try
                        ' Two-corner groups have no area and are skipped. Groups whose
                        ' closed_line_groupNo is not 1 are also skipped, and their
                        ' b_slab_modeshape slots are left as they were.
                        If GeometryLineGroups(i).ncorner = 2 Then GoTo go_next
                        If GeometryLineGroups(i).closed_line_groupNo = 1 Then
                            imessage_error = "GL: " & i.ToString
                            b_slab_modeshape(i) = New myBlock
                            b_slab_modeshape(i).levelIndex = GeometryLineGroups(i).LevelINDEX
                            sO = New Mesh
                            pO = New LinearPath(New Point3D() {})
                            Dim ncorner As Integer = GeometryLineGroups(i).ncorner
                            ReDim pO.Vertices(ncorner)
                            ReDim sO.Vertices(ncorner - 1)
                            Dim xs_r() As Single
                            ReDim xs_r(ncorner - 1)
                            Dim ys_r() As Single
                            ReDim ys_r(ncorner - 1)
                            Dim zs_r() As Single
                            ReDim zs_r(ncorner - 1)
                            For j = 0 To ncorner - 1
                                xs_r(j) = Xn_GL(GL_GL(i).nInteger(j + 1)) + ModeShape(GL_GL(i).nInteger(j + 1), 1) / maxXYZ * maxAmplitude
                                ys_r(j) = Yn_GL(GL_GL(i).nInteger(j + 1)) + ModeShape(GL_GL(i).nInteger(j + 1), 2) / maxXYZ * maxAmplitude
                                zs_r(j) = Zn_GL(GL_GL(i).nInteger(j + 1)) + ModeShape(GL_GL(i).nInteger(j + 1), 3) / maxXYZ * maxAmplitude
                                ' A point at the origin (all three coordinates zero) is replaced
                                ' by the previous point, but only from the third corner on; corners
                                ' 0 and 1 are kept as computed.
                                If xs_r(j) = 0 And ys_r(j) = 0 And zs_r(j) = 0 Then
                                    If j > 1 Then
                                        xs_r(j) = xs_r(j - 1)
                                        ys_r(j) = ys_r(j - 1)
                                        zs_r(j) = zs_r(j - 1)
                                    End If
                                End If
                                pO.Vertices(j) = New Point3D(xs_r(j), ys_r(j), 0)
                            Next
                            Dim istop = 0
                            ' Same triangle test as in the slab branch, on the undeformed
                            ' coordinates of the group's first and fourth nodes.
                            If ncorner = 4 Then
                                If Xn_GL(GL_GL(i).nInteger(1)) = Xn_GL(GL_GL(i).nInteger(4)) And Yn_GL(GL_GL(i).nInteger(1)) = Yn_GL(GL_GL(i).nInteger(4)) And _
                                    Zn_GL(GL_GL(i).nInteger(1)) = Zn_GL(GL_GL(i).nInteger(4)) Then
                                    ReDim Preserve pO.Vertices(ncorner - 1)
                                    istop = 1
                                    ncorner = ncorner - 1
                                Else
                                    pO.Vertices(ncorner) = pO.Vertices(0)
                                End If
                            Else
                                pO.Vertices(ncorner) = pO.Vertices(0)
                            End If
                            Dim apoly() As System.Drawing.PointF
                            apoly = Nothing
                            ReDim apoly(ncorner)
                            For j = 0 To ncorner
                                apoly(j).X = pO.Vertices(j).X
                                apoly(j).Y = pO.Vertices(j).Y
                            Next
                            Call isPolygoneClockwise(ncorner, apoly, isClockwise)
                            If isClockwise = True Then
                                Dim xs_r_c(ncorner) As Point3D
                                Dim xs_r_r(ncorner) As Point3D
                                For j = 0 To ncorner
                                    xs_r_c(j) = pO.Vertices(j)
                                    xs_r_r(j) = New Point3D(Nothing, Nothing, Nothing)
                                    If j <> ncorner Then
                                        xs_r_r(j).x = xs_r(j)
                                        xs_r_r(j).y = ys_r(j)
                                        xs_r_r(j).z = zs_r(j)
                                    Else
                                        xs_r_r(ncorner).x = xs_r_r(0).x
                                        xs_r_r(ncorner).y = xs_r_r(0).y
                                        xs_r_r(ncorner).z = xs_r_r(0).z
                                    End If
                                Next
                                For j = 0 To ncorner
                                    pO.Vertices(j) = xs_r_c(ncorner - j)
                                    If j <> ncorner Then
                                        xs_r(j) = xs_r_r(ncorner - j).x
                                        ys_r(j) = xs_r_r(ncorner - j).y
                                        zs_r(j) = xs_r_r(ncorner - j).z
                                    End If
                                Next
                            End If
                            ' If triangulation throws, sO stays the Mesh created above, whose
                            ' Vertices array already has ncorner slots. The copy below then still
                            ' fits and that mesh is added.
                            Try
                                sO = Mesh.CreatePlanar(Plane.XY, pO.Vertices, Mesh.natureType.Plain)
                            Catch ex As Exception
                            End Try
                            If istop = 0 Then
                                For j = 0 To ncorner - 1
                                    Dim Vertices3D As Point3D = New Point3D
                                    Vertices3D.x = xs_r(j)
                                    Vertices3D.y = ys_r(j)
                                    Vertices3D.z = zs_r(j)
                                    sO.Vertices(j) = Vertices3D
                                Next
                            ElseIf istop = 1 Then
                                For j = 0 To ncorner - 1
                                    Dim Vertices3D As Point3D = New Point3D
                                    Vertices3D.x = xs_r(j)
                                    Vertices3D.y = ys_r(j)
                                    Vertices3D.z = zs_r(j)
                                    sO.Vertices(j) = Vertices3D
                                Next
                            End If
                            b_slab_modeshape(i).Entities.Add(sO)
                            Viewport1.Blocks.Add("Slab_ModeShape" + i.ToString, b_slab_modeshape(i))

                            ' Add a block reference to the block preserving the Entity attributes
                            Dim trans As New Transformation
                            trans.Identity()
                            Dim block1Instance As New BlockReference(trans, "Slab_ModeShape" + i.ToString)
                            Viewport1.Entities.Add(block1Instance)
                        End If
                    Catch ex As Exception

                    End Try
' Target for the two-corner skip above, which jumps past the group's Try block.
go_next:
                Next
            End If
            ' Reached only if no exception escaped, so after a failure imessage_error keeps the
            ' last member name.
            imessage_error = ""
            Label11.Text = ""
        Catch ex As Exception
        Finally
            If nOutput IsNot Nothing Then nOutput.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Draws each column as a Line between its two deformed end nodes, using the same scaling as
    ''' the slab routine. Row i of the COLUMN NODES section supplies the two node numbers for
    ''' COLUMNS(i), matched by position.
    ''' </summary>
    Sub plot_columns_modeshape(ByVal Xn_GL() As Single, ByVal Yn_GL() As Single, ByVal Zn_GL() As Single, ByVal ModeShape(,) As Single, ByVal maxXYZ As Single, ByVal maxAmplitude As Single, ByRef imessage_error As String)
        Dim nOutput As StreamReader = Nothing
        Try
            Dim line, txt As String
            ProgressBar1.Value = 0
            ' The label changes only when there are columns, but it is refreshed either way.
            If NCOL > 0 Then Label11.Text = "Columns"
            Label11.Refresh()
            line = 0
            If (Not File.Exists(ResultFilePath & "\geometry_nodes.$")) Then Exit Sub
            nOutput = New StreamReader(ResultFilePath & "\geometry_nodes.$")
            Do
                line = nOutput.ReadLine
                ' Compares only the first 13 characters, so text after " COLUMN NODES" on the
                ' heading line still matches, unlike the exact match in the slab routine.
                If Strings.Left(line, 13) = " COLUMN NODES" Then Exit Do
                If nOutput.EndOfStream = True Then
                    MsgBox("No Frequency Analysis Results.", vbCritical + vbOKOnly, "ERROR")
                    nOutput.Close()
                    Exit Sub
                End If
            Loop
            line = nOutput.ReadLine
            Dim Col_GL(,)
            ReDim Col_GL(NCOL, 2)
            Dim n As Integer
            For i = 1 To NCOL
                txt = nOutput.ReadLine
                Dim elements As String() = Regex.Split(Trim(txt), "\s+") ' line separator
                n = Val(elements(0))
                ' Val returns 0 for a non-numeric field, so a bad row points at node 0 instead of
                ' raising an error here.
                Col_GL(i, 1) = Val(elements(1))
                Col_GL(i, 2) = Val(elements(2))
            Next
            nOutput.Close()
            Dim xs, xe, ys, ye, zs, ze As Single
            For i = 1 To NCOL
                ProgressBarUpdate(i, NCOL, ProgressBar1)
                imessage_error = "Col_Mode_Shape: " & i.ToString
                b_col_modeshape(i) = New myBlock
                b_col_modeshape(i).levelIndex = COLUMNS(i).LevelINDEX
                ' Each column has its own Try, so a failing column is skipped. Its block was
                ' already created and stays without entities and is never registered.
                Try
                    ' Example: a start node at z = 3 with z displacement -0.01, maxXYZ 0.05 and
                    ' maxAmplitude 1 gives 3 + (-0.01 / 0.05) * 1 = 2.8.
                    xs = Xn_GL(Col_GL(i, 1)) + ModeShape(Col_GL(i, 1), 1) / maxXYZ * maxAmplitude
                    ys = Yn_GL(Col_GL(i, 1)) + ModeShape(Col_GL(i, 1), 2) / maxXYZ * maxAmplitude
                    zs = Zn_GL(Col_GL(i, 1)) + ModeShape(Col_GL(i, 1), 3) / maxXYZ * maxAmplitude
                    xe = Xn_GL(Col_GL(i, 2)) + ModeShape(Col_GL(i, 2), 1) / maxXYZ * maxAmplitude
                    ye = Yn_GL(Col_GL(i, 2)) + ModeShape(Col_GL(i, 2), 2) / maxXYZ * maxAmplitude
                    ze = Zn_GL(Col_GL(i, 2)) + ModeShape(Col_GL(i, 2), 3) / maxXYZ * maxAmplitude
                    Dim line1 As New Line(xs, ys, zs, xe, ye, ze)

                    b_col_modeshape(i).Entities.Add(line1)
                    ' Only for the ox_3d and fb_3d program types is Description set to "above" or
                    ' "below" from COLUMNS(i).BelowAbove. Any other location value leaves it
                    ' unchanged.
                    If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then
                        If COLUMNS(i).BelowAbove = General.Location.Above Then b_col_modeshape(i).Description = "above"
                        If COLUMNS(i).BelowAbove = General.Location.Below Then b_col_modeshape(i).Description = "below"
                    End If
                    ' Column block names have a space before the index, unlike the slab block
                    ' names, and the reference below must use the same string.
                    Viewport1.Blocks.Add("Col_Mode_Shape " + i.ToString, b_col_modeshape(i))

                    ' Add a block reference to the block preserving the Entity attributes
                    Dim trans As New Transformation
                    trans.Identity()
                    Dim block1Instance As New BlockReference(trans, "Col_Mode_Shape " + i.ToString)
                    Viewport1.Entities.Add(block1Instance)
                Catch ex As Exception
                End Try
            Next
            ' As in the slab routine, this runs only when no exception escaped, so a failure
            ' leaves the last column name in imessage_error.
            imessage_error = ""
            Label11.Text = ""
        Catch ex As Exception
        Finally
            ' Closes the reader when an exception interrupted the read before the explicit Close
            ' above.
            If nOutput IsNot Nothing Then nOutput.Close()
        End Try
    End Sub
End Class
