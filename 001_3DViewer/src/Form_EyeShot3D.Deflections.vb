' Reads the x, y and z displacements of both ends of each inclined column for one load case from
' the displ.$ results file, and sets the shaded viewport style. The displacement block for the
' chosen case is loaded once into a table indexed by global node number. Each level's mesh is then
' read in turn. Each column end is matched by plan position to a mesh node on the level at the
' end's elevation, and that node's row in the table supplies the deflection.
Imports devDept.Graphics
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Partial Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the six 1-based arrays, indexed by inclined column number, with end-1 and end-2
    ''' displacements. On a mesh read failure it sets imessage_error and returns with only the
    ''' levels already processed filled in.
    ''' </summary>
    Private Sub read_inclined_column_deflections(ByRef inc_col_def_x1() As Single, ByRef inc_col_def_y1() As Single, ByRef inc_col_def_z1() As Single,
                                                 ByRef inc_col_def_x2() As Single, ByRef inc_col_def_y2() As Single, ByRef inc_col_def_z2() As Single,
                                                 ByRef imessage_error As String)

        Dim line_from_displ_string As String
        Dim line_split() As String
        Dim imod As Integer
        Dim displ_level_values(,) As Single
        Dim reader_mr As System.IO.StreamReader
        Dim i As Integer
        Dim icase As Integer
        Dim j As Integer
        Dim k As Integer
        Dim n As Integer
        Dim elev As Single
        Dim ic As Integer
        Dim ierr As Integer
        Dim distance As Single
        Dim iNode_interval As Integer
        Dim node_row As Integer

        Dim nnode_check As Integer

        ' With no inclined columns nothing is read and the output arrays are left untouched.
        If NCOL_INCLINED <= 0 Then
            Exit Sub
        End If

        ' Zeroing first means an end that matches no mesh node, or lies outside the selected level
        ' range, reports zero deflection.
        For n = 1 To NCOL_INCLINED
            inc_col_def_x1(n) = 0
            inc_col_def_y1(n) = 0
            inc_col_def_z1(n) = 0
            inc_col_def_x2(n) = 0
            inc_col_def_y2(n) = 0
            inc_col_def_z2(n) = 0
        Next n

        '  read displ file
        reader_mr = New System.IO.StreamReader((ResultFilePath & "\displ.$"))
        Try

            ' find number of nodal displacements per level
            nnode_check = 0
            ' The summed node count over all levels is the number of data lines in one load case
            ' block of the file.
            For i = 1 To NLEVEL()
                nnode_check = nnode_check + LEVELS(i).NNode
            Next i

            '  read node displacements
            icase = iLC_LCOMBINATION_DETAIL_index + 1

            '  skip to start level
            For i = 1 To icase - 1
                ' Each earlier block is two heading lines plus one line per node. For example,
                ' icase 3 with 100 nodes skips 2 × 102 = 204 lines.
                line_from_displ_string = reader_mr.ReadLine
                line_from_displ_string = reader_mr.ReadLine
                '  skip load type line & column headings
                For k = 1 To nnode_check
                    line_from_displ_string = reader_mr.ReadLine
                Next k

            Next i
            ' These two reads skip the heading lines of the selected case's block.
            line_from_displ_string = reader_mr.ReadLine

            line_from_displ_string = reader_mr.ReadLine

            ReDim displ_level_values(nnode_check, 3)

            For j = 1 To nnode_check
                ' Only fields 1 to 3 are used, as x, y and z; field 0 is ignored. If the file ends
                ' early, ReadLine returns Nothing and Split throws, but Finally still closes the
                ' reader.
                line_split = reader_mr.ReadLine.Split(","c)

                ' Val yields 0 for text that does not start with a number.
                displ_level_values(j, 1) = Val(line_split(1))
                displ_level_values(j, 2) = Val(line_split(2))
                displ_level_values(j, 3) = Val(line_split(3))
            Next j
        Finally
            reader_mr.Close()
        End Try

        For imod = 0 To ilevelComboindexCount - 1
            FileIO.MeshRead(imod, ierr)

            If ierr <> 0 Then
                imessage_error = "Inclined column deflections - Reading Mesh Level: " & imod.ToString
                Exit Sub
            End If

            elev = 0
            ' Levels are taken from the top of LEVELS downward, so imod 0 maps to
            ' LEVELS(NLEVEL()).
            elev = LEVELS(NLEVEL() - imod).Elevation

            ' reading inclined columns
            For ic = 1 To NCOL_INCLINED
                '  get sticks within CSO/CS1 bounds
                If COLUMNS_INCLINED(ic).GeneralProperty.LevelINDEX >= Combo2.SelectedIndex And COLUMNS_INCLINED(ic).GeneralProperty.LevelINDEX <= Combo3.SelectedIndex Then
                    ' End 1 belongs to the level at LevelINDEX, and only when that level's
                    ' elevation exactly equals the mesh level just read.
                    If LEVELS(NLEVEL() - COLUMNS_INCLINED(ic).GeneralProperty.LevelINDEX).Elevation = elev Then
                        For iNode_interval = 1 To NNODE
                            ' This converts a local mesh node number to a global row. For example,
                            ' StartingNodalPointNo 41 and interval 3 give row 43.
                            node_row = LEVELS(NLEVEL() - COLUMNS_INCLINED(ic).GeneralProperty.LevelINDEX).StartingNodalPointNo + iNode_interval - 1

                            distance = get_distance_two_points(COLUMNS_INCLINED(ic).x1, COLUMNS_INCLINED(ic).y1, NODE_XY(iNode_interval).X, NODE_XY(iNode_interval).Y)
                            ' The first node within ZERO of the end's plan position wins, and the
                            ' scan stops there.
                            If distance < ZERO Then
                                inc_col_def_x1(ic) = displ_level_values(node_row, 1)
                                inc_col_def_y1(ic) = displ_level_values(node_row, 2)
                                inc_col_def_z1(ic) = displ_level_values(node_row, 3)
                                Exit For
                            End If
                        Next iNode_interval
                    End If
                    ' End 2 is matched on the level one index above, at LevelINDEX - 1, using the
                    ' same node search.
                    If LEVELS(NLEVEL() - (COLUMNS_INCLINED(ic).GeneralProperty.LevelINDEX - 1)).Elevation = elev Then

                        For iNode_interval = 1 To NNODE
                            node_row = LEVELS(NLEVEL() - (COLUMNS_INCLINED(ic).GeneralProperty.LevelINDEX - 1)).StartingNodalPointNo + iNode_interval - 1

                            distance = get_distance_two_points(COLUMNS_INCLINED(ic).x2, COLUMNS_INCLINED(ic).y2, NODE_XY(iNode_interval).X, NODE_XY(iNode_interval).Y)
                            If distance < ZERO Then
                                inc_col_def_x2(ic) = displ_level_values(node_row, 1)
                                inc_col_def_y2(ic) = displ_level_values(node_row, 2)
                                inc_col_def_z2(ic) = displ_level_values(node_row, 3)
                                Exit For
                            End If
                        Next iNode_interval
                    End If
                End If
            Next ic
        Next imod
    End Sub

    Private Sub DisplayMode()
        ' Shows solid shading with black edges and hides internal wires.
        Viewport1.DisplayMode = displayType.Shaded
        Viewport1.Shaded.ShowEdges = True
        Viewport1.Shaded.EdgeColor = System.Drawing.Color.Black
        Viewport1.Shaded.ShowInternalWires = False
        Dim pause_write As Color

    End Sub
End Class
