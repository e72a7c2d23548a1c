' Loads finite element stress results for walls into the shared Walls array. They come from two
' text files in PathBRANORIOapp: w08f.$ for load cases and w09f.$ for load combinations. Both
' files use one layout: a six-field header naming a wall, then two lines per element centre. Each
' centre's principal stresses are turned into sigmax, sigmay and taoxy. Each wall named in a load
' case header then has its Vertices grid rebuilt from its centres, with edge points added along
' the bottom, sides and top. When the fast reading checkbox is shown and unchecked, edge points of
' different walls that fall at the same position are averaged. Form_EyeShot3D's label and progress
' bar report each stage, and its splitter panel stays disabled until the end.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Environment
Imports System.IO
Imports System.IO.Path
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization

Partial Module Module1

    ''' <summary>
    ''' Runs up to four stages in a fixed order: load cases, then combinations, then the Vertices
    ''' build, then the optional averaging. The build covers only walls whose index appeared in a
    ''' w08f.$ header, so a wall present only in w09f.$ gets combination values on its centres but
    ''' no rebuilt edge points. w09f.$ never resizes a wall, so the combination stage works with
    ''' whatever vertex counts the load case stage, or earlier state, left on each wall.
    ''' </summary>
    Public Sub Read_WallStress_Results()
        Dim NEntities As Integer = Form_EyeShot3D.iwalls_to_plot.Count
        ' Nothing is read when no walls are queued for plotting. Only the count of iwalls_to_plot
        ' is consulted here, not which walls it holds.
        If NEntities <= 0 Then Exit Sub
        ' The panel is enabled again at the very end of the method, after the progress bar is
        ' hidden.
        Form_EyeShot3D.C1SplitterPanel2.Enabled = False

        ' Both counts start at zero and are handed to GetMaxNumberOfLoadcasesAndLoadCombinations.
        ' Whatever they hold afterwards bounds the load case numbers accepted from w08f.$. It also
        ' sets the combination total used for progress and for the early stop in w09f.$.
        Dim Ncombinations As Integer = 0
        Dim Nloads As Integer = 0
        GetMaxNumberOfLoadcasesAndLoadCombinations(Nloads, Ncombinations)

        ' Indices of walls named in w08f.$ headers, each kept once. The Vertices build and both
        ' averaging loops handle only these walls.
        Dim Walls_read As New List(Of Integer)
        ' The progress bar stays visible through every stage and is reset to zero before each one.
        Form_EyeShot3D.ProgressBar1.Visible = True
        ''Read loads deriving from walls finite element analysis
        If File.Exists((PathBRANORIOapp & "\" & "w08f.$")) Then
            ' nload_input is the load case number of the block being read. It is also the slot
            ' that every stress array of that block is written at.
            Dim nload_input As Integer = 0
            Form_EyeShot3D.ProgressBar1.Value = 0
            Dim iload As Integer = 0
            Form_EyeShot3D.Label11.Text = "Read wall stresses (load case)..."
            Form_EyeShot3D.Label11.Refresh()
            ' Any exception ends reading of this file with a message. Values stored up to that
            ' point stay.
            Dim objReader As System.IO.StreamReader = Nothing
            Try
                Dim FILE_NAME As String = PathBRANORIOapp & "\" & "w08f.$"
                objReader = New System.IO.StreamReader(FILE_NAME)
                Dim tokens() As String
                Dim iWall As Integer = 0

                Do
                    ' Each line is trimmed and split on runs of whitespace, so column spacing does
                    ' not matter. Only a line with exactly six fields is taken as a block header;
                    ' any other line met here is passed over.
                    tokens = Regex.Split(Trim(objReader.ReadLine()), "\s+")
                    If objReader.EndOfStream Then Exit Do
                    If tokens.Length = 6 Then
                        Form_EyeShot3D.ProgressBar1.Refresh()
                        ' Header fields as used here: field 0 is the load case number and field 2
                        ' the wall index into Walls. Field 3 is the count of element centres, and
                        ' fields 4 and 5 are the element sizes along the wall and up it. Field 1
                        ' is not read.
                        nload_input = Val(tokens(0))
                        iWall = Val(tokens(2))
                        If Not Walls_read.Contains(iWall) Then
                            Walls_read.Add(iWall)
                        End If
                        iload = iload + 1
                        ' A load case number above Nloads ends reading of the whole file, not just
                        ' this block. Values already stored stay, and the Finally block closes the
                        ' reader once more.
                        If nload_input <= Nloads Then
                            ProgressBarUpdate(nload_input, Nloads, Form_EyeShot3D.ProgressBar1)
                        Else
                            objReader.Close()
                            Exit Do
                        End If
                        Dim nwalls_to_read As Integer = 0
                        ''If the number of final divisions is not modeled and defined by the user
                        ''Verify the elements created during the reading of internal forces
                        If Val(tokens(3)) > 0 Then
                            Dim Xdivisions, Ydivisions, numberfinitevert As Integer
                            ''Redefine the wall by setting the dimensions of the FINITE_ELEMENTS
                            Xdivisions = Round(Walls(iWall).length() / Val(tokens(4))) + 2

                            Ydivisions = Round((Walls(iWall).Height(0) / Val(tokens(5)))) + 2
                            numberfinitevert = Xdivisions * Ydivisions
                            ' The reading loop below takes exactly this many two-line entries, so
                            ' a count that differs from the lines actually present moves every
                            ' later header out of step.
                            Walls(iWall).nInternalVertices = Val(tokens(3))
                            Walls(iWall).n_vertices = numberfinitevert
                            ' ReDim Preserve keeps existing entries and makes both arrays one
                            ' longer than their counts, because every loop here starts at 1 and
                            ' slot 0 is unused.
                            ReDim Preserve Walls(iWall).InternalVertices(Walls(iWall).nInternalVertices)
                            ReDim Preserve Walls(iWall).Vertices(numberfinitevert)
                            ' The sizes are kept because the Vertices build compares each centre's
                            ' offsets with half of each size to find the first and last rows and
                            ' columns.
                            Walls(iWall).dx_FE_size = CSng(Val(tokens(4)))
                            Walls(iWall).dy_FE_size = CSng(Val(tokens(5)))
                        End If
                        ' Stress arrays are created only for points that have none yet, checked on
                        ' sigma1 alone, so values from earlier load case blocks survive. Each
                        ' array has LCASE_MAX + 1 slots indexed by load case number. isBorderNode
                        ' is cleared only at that first creation.
                        For ivert As Integer = 1 To Walls(iWall).n_vertices
                            If Walls(iWall).Vertices(ivert).sigma1 Is Nothing Then
                                ReDim Walls(iWall).Vertices(ivert).sigma1(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).sigma2(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).angle(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).sigmax(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).sigmay(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).taoxy(LCASE_MAX)
                                Walls(iWall).Vertices(ivert).isBorderNode = False
                            End If
                        Next
                        For ivert As Integer = 1 To Walls(iWall).nInternalVertices
                            If Walls(iWall).InternalVertices(ivert).sigma1 Is Nothing Then
                                ReDim Walls(iWall).InternalVertices(ivert).sigma1(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).sigma2(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).angle(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).sigmax(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).sigmay(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).taoxy(LCASE_MAX)
                            End If
                        Next
                        ' Each centre takes two lines. The first gives its offsets: field 1 is the
                        ' distance along the wall and field 2 the height above the wall's base,
                        ' while field 0 is unused. The second line gives sigma1, sigma2 and the
                        ' angle in degrees.
                        Dim tx2, sx2, alfa2 As Single
                        For ivert As Integer = 1 To Walls(iWall).nInternalVertices
                            tokens = Regex.Split(Trim(objReader.ReadLine()), "\s+")
                            Walls(iWall).InternalVertices(ivert).dx = Val(tokens(1))
                            Walls(iWall).InternalVertices(ivert).dy = Val(tokens(2))
                            Dim x As Single = 0
                            Dim y As Single = 0
                            ' X and Y come back through the last two arguments of node_bw_2points,
                            ' which is given the wall's two end points and the distance along the
                            ' wall.
                            node_bw_2points(Walls(iWall).x1, Walls(iWall).y1, Walls(iWall).x2, Walls(iWall).y2, Walls(iWall).InternalVertices(ivert).dx, x, y)
                            Walls(iWall).InternalVertices(ivert).X = x
                            Walls(iWall).InternalVertices(ivert).Y = y
                            ' Z adds the height within the wall to the elevation of LEVELS(NLEVEL
                            ' - LevelINDEX), so wall level indices run opposite to the LEVELS
                            ' array. With NLEVEL 5 and LevelINDEX 2, the base is LEVELS(3).
                            Walls(iWall).InternalVertices(ivert).Z = Walls(iWall).InternalVertices(ivert).dy + LEVELS(NLEVEL - Walls(iWall).LevelINDEX).Elevation
                            tokens = Regex.Split(Trim(objReader.ReadLine()), "\s+")
                            ' sigma1, sigma2 and angle are stored as read, with no scaling or sign
                            ' change, in the slot of this load case.
                            Walls(iWall).InternalVertices(ivert).sigma1(nload_input) = Val(tokens(0))
                            Walls(iWall).InternalVertices(ivert).sigma2(nload_input) = Val(tokens(1))
                            Walls(iWall).InternalVertices(ivert).angle(nload_input) = Val(tokens(2))
                            tx2 = 0
                            sx2 = 0
                            alfa2 = 0
                            ' The lines below rotate the principal stresses through the angle
                            ' using half their difference (tx2) and half their sum (sx2). sigmax =
                            ' sx2 + tx2 cos 2a, sigmay = sx2 - tx2 cos 2a and taoxy = tx2 sin 2a,
                            ' each divided by 1000 and rounded to three decimals. Example: sigma1
                            ' 3000, sigma2 1000, angle 0 gives tx2 1000 and sx2 2000, so 3.0, 1.0
                            ' and 0. At 45 degrees the cosine term drops out, giving 2.0, 2.0 and
                            ' 1.0.
                            tx2 = (Walls(iWall).InternalVertices(ivert).sigma1(nload_input) - Walls(iWall).InternalVertices(ivert).sigma2(nload_input)) / 2
                            sx2 = (Walls(iWall).InternalVertices(ivert).sigma1(nload_input) + Walls(iWall).InternalVertices(ivert).sigma2(nload_input)) / 2
                            ' The angle from the file is in degrees. Its radian value is doubled
                            ' inside the cosine and sine, so an angle and that angle plus 180
                            ' degrees give the same result.
                            alfa2 = Walls(iWall).InternalVertices(ivert).angle(nload_input) * Math.PI / 180
                            Walls(iWall).InternalVertices(ivert).sigmax(nload_input) = Round(((sx2 + tx2 * Cos(2 * alfa2)) / 1000), 3)
                            Walls(iWall).InternalVertices(ivert).sigmay(nload_input) = Round(((sx2 - tx2 * Cos(2 * alfa2)) / 1000), 3)
                            Walls(iWall).InternalVertices(ivert).taoxy(nload_input) = Round((tx2 * Sin(2 * alfa2) / 1000), 3)

                            ' The three derived components are negated after rounding, so the
                            ' example above ends as -3.0, -1.0 and 0, or -2.0, -2.0 and -1.0 at 45
                            ' degrees. sigma1, sigma2 and angle keep the file's own signs.
                            Walls(iWall).InternalVertices(ivert).sigmax(nload_input) *= -1
                            Walls(iWall).InternalVertices(ivert).sigmay(nload_input) *= -1
                            Walls(iWall).InternalVertices(ivert).taoxy(nload_input) *= -1
                        Next
                    End If
                Loop Until objReader.EndOfStream

            Catch ex As Exception
                MsgBox("Wall stresses: w08f.$ read only in part. " & ex.Message, MsgBoxStyle.Critical, "Error")
            Finally
                ' This also runs after the early Close on a load case beyond Nloads. Closing a
                ' StreamReader a second time has no further effect.
                If objReader IsNot Nothing Then objReader.Close()
            End Try
        End If
        System.Threading.Thread.Sleep(30)

        ''Read combinations deriving from finite element analysis
        If File.Exists((PathBRANORIOapp & "\" & "w09f.$")) Then
            ' ncomb_input is the slot in the *_comb arrays that this block's values are written
            ' at.
            Dim ncomb_input As Integer = 0
            Form_EyeShot3D.ProgressBar1.Value = 0
            Dim icomb As Integer = 0
            Form_EyeShot3D.Label11.Text = "Read wall stresses (load combination)..."
            Form_EyeShot3D.Label11.Refresh()
            ' A separate reader from the load case stage, closed in Finally on every way out of
            ' the Try.
            Dim objReader As System.IO.StreamReader = Nothing
            Try
                Dim FILE_NAME As String = PathBRANORIOapp & "\" & "w09f.$"
                objReader = New System.IO.StreamReader(FILE_NAME)
                Dim words() As String
                Dim tokens() As String
                Dim iWall As Integer = 0
                Do
                    ' Header fields in this file as used here: field 1 is the combination number,
                    ' whereas the load case file gives its number in field 0. Field 2 is the wall
                    ' index. The centre count and element sizes in fields 3 to 5 are not read, so
                    ' the number of entries per block comes from the wall's existing
                    ' nInternalVertices.
                    words = Regex.Split(Trim(objReader.ReadLine()), "\s+")
                    If objReader.EndOfStream Then Exit Do
                    If words.Length = 6 Then
                        Form_EyeShot3D.ProgressBar1.Refresh()
                        ncomb_input = Val(words(1))
                        iWall = Val(words(2))
                        icomb = icomb + 1
                        ' A combination number above Ncombinations only skips the progress update.
                        ' Unlike in the load case file, reading goes on and values are still
                        ' stored at that slot.
                        If ncomb_input <= Ncombinations Then
                            ProgressBarUpdate(ncomb_input, Ncombinations, Form_EyeShot3D.ProgressBar1)
                        End If
                        ' Combination arrays are created once per point, checked on sigma1_comb,
                        ' with LCASE_MAX + 1 slots like the load case arrays. This is done for the
                        ' centres and for the current Vertices grid, so repeated blocks for a wall
                        ' keep values stored earlier.
                        For ivert As Integer = 1 To Walls(iWall).nInternalVertices
                            If Walls(iWall).InternalVertices(ivert).sigma1_comb Is Nothing Then
                                ReDim Walls(iWall).InternalVertices(ivert).sigma1_comb(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).sigma2_comb(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).angle_comb(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).sigmax_comb(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).sigmay_comb(LCASE_MAX)
                                ReDim Walls(iWall).InternalVertices(ivert).taoxy_comb(LCASE_MAX)
                            End If
                        Next

                        For ivert As Integer = 1 To Walls(iWall).n_vertices
                            If Walls(iWall).Vertices(ivert).sigma1_comb Is Nothing Then
                                ReDim Walls(iWall).Vertices(ivert).sigma1_comb(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).sigma2_comb(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).angle_comb(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).sigmax_comb(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).sigmay_comb(LCASE_MAX)
                                ReDim Walls(iWall).Vertices(ivert).taoxy_comb(LCASE_MAX)
                            End If
                        Next
                        Dim tx2, sx2, alfa2 As Single
                        For ivert As Integer = 1 To Walls(iWall).nInternalVertices
                            ' The first of each centre's two lines is read and dropped, since
                            ' positions were already set from the load case file. Only the second
                            ' line, with sigma1, sigma2 and angle, is used.
                            tokens = Regex.Split(Trim(objReader.ReadLine()), "\s+")
                            tokens = Regex.Split(Trim(objReader.ReadLine()), "\s+")
                            Walls(iWall).InternalVertices(ivert).sigma1_comb(ncomb_input) = Val(tokens(0))
                            Walls(iWall).InternalVertices(ivert).sigma2_comb(ncomb_input) = Val(tokens(1))
                            Walls(iWall).InternalVertices(ivert).angle_comb(ncomb_input) = Val(tokens(2))
                            tx2 = 0
                            sx2 = 0
                            alfa2 = 0
                            ' Same rotation, division by 1000, rounding and negation as for load
                            ' cases, written to the *_comb arrays. Example: sigma1 -500, sigma2
                            ' -1500, angle 90 gives tx2 500 and sx2 -1000, and cos 180 is -1. That
                            ' makes sigmax -1.5, sigmay -0.5 and taoxy 0 after rounding, then 1.5,
                            ' 0.5 and 0 after negation.
                            tx2 = (Walls(iWall).InternalVertices(ivert).sigma1_comb(ncomb_input) - Walls(iWall).InternalVertices(ivert).sigma2_comb(ncomb_input)) / 2
                            sx2 = (Walls(iWall).InternalVertices(ivert).sigma1_comb(ncomb_input) + Walls(iWall).InternalVertices(ivert).sigma2_comb(ncomb_input)) / 2
                            alfa2 = Walls(iWall).InternalVertices(ivert).angle_comb(ncomb_input) * Math.PI / 180
                            Walls(iWall).InternalVertices(ivert).sigmax_comb(ncomb_input) = Round(((sx2 + tx2 * Cos(2 * alfa2)) / 1000), 3)
                            Walls(iWall).InternalVertices(ivert).sigmay_comb(ncomb_input) = Round(((sx2 - tx2 * Cos(2 * alfa2)) / 1000), 3)
                            Walls(iWall).InternalVertices(ivert).taoxy_comb(ncomb_input) = Round((tx2 * Sin(2 * alfa2) / 1000), 3)

                            Walls(iWall).InternalVertices(ivert).sigmax_comb(ncomb_input) *= -1
                            Walls(iWall).InternalVertices(ivert).sigmay_comb(ncomb_input) *= -1
                            Walls(iWall).InternalVertices(ivert).taoxy_comb(ncomb_input) *= -1
                        Next
                        ' Reading stops early once the last wall's block of the last combination
                        ' is read, whether the file lists its blocks by wall or by combination.
                        If iWall = NWALL And ncomb_input = Ncombinations Then
                            objReader.Close()
                            Exit Do
                        End If
                    End If
                Loop Until objReader.EndOfStream

            Catch ex As Exception
                MsgBox("Wall stresses: w09f.$ read only in part. " & ex.Message, MsgBoxStyle.Critical, "Error")
            Finally
                If objReader IsNot Nothing Then objReader.Close()
            End Try
        End If

        ' Each read wall's Vertices array is rebuilt from position 1 in three passes over its
        ' centres. First come bottom edge points, then every centre with side edge points beside
        ' the first and last columns, then top edge points. A centre is in the first column when
        ' its dx is within ZERO of half dx_FE_size, and in the last when dx plus half the size is
        ' within ZERO of the wall length. Rows are found the same way from dy, dy_FE_size and
        ' Height(0).
        Dim tot_elements, nel As Integer
        tot_elements = 0
        Form_EyeShot3D.ProgressBar1.Value = 0
        Form_EyeShot3D.Label11.Text = "Store vertices value..."
        Form_EyeShot3D.Label11.Refresh()
        ' tot_elements is only a progress counter and runs over all NWALL walls, read or not.
        For iw As Integer = 1 To NWALL
            tot_elements = tot_elements + 1
            ProgressBarUpdate(tot_elements, NWALL, Form_EyeShot3D.ProgressBar1)
            ' Walls not named in a w08f.$ header keep their Vertices exactly as they were.
            If Walls_read.Contains(iw) Then
                ' nel is the write position in Vertices. The array was sized to n_vertices in the
                ' load case stage, and the three passes fill it exactly when the centres form a
                ' full grid.
                nel = 0
                With Walls(iw)
                    For j As Integer = 1 To .nInternalVertices
                        Dim dx_FE_size As Single = .dx_FE_size, dy_FE_size As Single = .dy_FE_size
                        ' Bottom pass, first-row centres only. Each gives a point on the base (dy
                        ' 0) at its own dx. The corner at dx 0 is added before it when the centre
                        ' is in the first column, and the corner at the wall length after it when
                        ' it is in the last. Example: length 3, size 1, centres at 0.5, 1.5 and
                        ' 2.5 give base points at 0, 0.5, 1.5, 2.5 and 3, which is five points,
                        ' Round(3 / 1) + 2.
                        If Abs(dy_FE_size / 2 - .InternalVertices(j).dy) <= ZERO Then
                            Dim x As Single = 0, y As Single = 0
                            If Abs(dx_FE_size / 2 - .InternalVertices(j).dx) <= ZERO Then
                                nel = nel + 1
                                ' Each new point starts from copywallelement of its centre, and
                                ' only position and border fields are overwritten afterwards. Its
                                ' stress values are therefore whatever copywallelement returns for
                                ' that centre.
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = 0
                                .Vertices(nel).dy = 0
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x, y)

                                Walls(iw).Vertices(nel).X = x
                                Walls(iw).Vertices(nel).Y = y
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.bottom
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .InternalVertices(j).dx
                                .Vertices(nel).dy = 0
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x, y)

                                Walls(iw).Vertices(nel).X = x
                                Walls(iw).Vertices(nel).Y = y
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.bottom
                                ' A wall only one element long has a centre that is both first and
                                ' last column, so it yields all three base points: 0, its own dx
                                ' and the length.
                                If Abs(.length - (.InternalVertices(j).dx + dx_FE_size / 2)) <= ZERO Then
                                    nel = nel + 1
                                    Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                    .Vertices(nel).dx = .length
                                    .Vertices(nel).dy = 0
                                    node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x, y)

                                    Walls(iw).Vertices(nel).X = x
                                    Walls(iw).Vertices(nel).Y = y
                                    Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                    Walls(iw).Vertices(nel).isBorderNode = True
                                    Walls(iw).Vertices(nel).borderlocation = PlaneDirection.bottom
                                End If
                            ElseIf Abs(.length - (.InternalVertices(j).dx + dx_FE_size / 2)) <= ZERO Then
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .InternalVertices(j).dx
                                .Vertices(nel).dy = 0
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x, y)

                                Walls(iw).Vertices(nel).X = x
                                Walls(iw).Vertices(nel).Y = y
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.bottom
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .length
                                .Vertices(nel).dy = 0
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x, y)

                                Walls(iw).Vertices(nel).X = x
                                Walls(iw).Vertices(nel).Y = y
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.bottom
                            Else
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .InternalVertices(j).dx
                                .Vertices(nel).dy = 0
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x, y)

                                Walls(iw).Vertices(nel).X = x
                                Walls(iw).Vertices(nel).Y = y
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.bottom
                            End If
                        End If
                    Next j
                    ' Every row gets a left edge point for a first-column centre, then the centre
                    ' itself, and then a right edge point for a last-column centre.
                    For j As Integer = 1 To .nInternalVertices
                        Dim dx_FE_size As Single = .dx_FE_size, dy_FE_size As Single = .dy_FE_size
                        Dim x1 As Single = 0, y1 As Single = 0
                        Dim isect As Integer = 0
                        If Abs(dx_FE_size / 2 - .InternalVertices(j).dx) <= ZERO Then
                            nel = nel + 1
                            Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                            .Vertices(nel).dx = 0
                            .Vertices(nel).dy = .InternalVertices(j).dy
                            node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x1, y1)

                            Walls(iw).Vertices(nel).X = x1
                            Walls(iw).Vertices(nel).Y = y1
                            Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                            Walls(iw).Vertices(nel).isBorderNode = True
                            Walls(iw).Vertices(nel).borderlocation = PlaneDirection.left
                        End If
                        ' The centre's own copy gets its grid position here but no isBorderNode or
                        ' borderlocation, so those flags come from what copywallelement returns.
                        nel = nel + 1
                        Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                        .Vertices(nel).dx = .InternalVertices(j).dx
                        .Vertices(nel).dy = .InternalVertices(j).dy
                        node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x1, y1)

                        Walls(iw).Vertices(nel).X = x1
                        Walls(iw).Vertices(nel).Y = y1
                        Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                        If Abs(.length - (.InternalVertices(j).dx + dx_FE_size / 2)) <= ZERO Then
                            nel = nel + 1
                            Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                            .Vertices(nel).dx = .length
                            .Vertices(nel).dy = .InternalVertices(j).dy
                            node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x1, y1)

                            Walls(iw).Vertices(nel).X = x1
                            Walls(iw).Vertices(nel).Y = y1
                            Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                            Walls(iw).Vertices(nel).isBorderNode = True
                            Walls(iw).Vertices(nel).borderlocation = PlaneDirection.right
                        End If
                    Next
                    For j As Integer = 1 To .nInternalVertices
                        Dim dx_FE_size As Single = .dx_FE_size, dy_FE_size As Single = .dy_FE_size
                        ' Top pass, last-row centres only: those where dy plus half the element
                        ' height is within ZERO of Height(0). Points go at dy = Height(0) with
                        ' borderlocation top, using the same first-column, last-column and middle
                        ' cases as the bottom pass.
                        If Abs(.Height(0) - (.InternalVertices(j).dy + dy_FE_size / 2)) <= ZERO Then
                            Dim x3 As Single = 0, y3 As Single = 0
                            If Abs(dx_FE_size / 2 - .InternalVertices(j).dx) <= ZERO Then
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = 0
                                ' dy is the full wall height, so Z is the level elevation plus
                                ' Height(0).
                                .Vertices(nel).dy = .Height(0)
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x3, y3)

                                Walls(iw).Vertices(nel).X = x3
                                Walls(iw).Vertices(nel).Y = y3
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.top
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .InternalVertices(j).dx
                                .Vertices(nel).dy = .Height(0)
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x3, y3)

                                Walls(iw).Vertices(nel).X = x3
                                Walls(iw).Vertices(nel).Y = y3
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.top
                                If Abs(.length - (.InternalVertices(j).dx + dx_FE_size / 2)) <= ZERO Then
                                    nel = nel + 1
                                    Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                    .Vertices(nel).dx = .length
                                    .Vertices(nel).dy = .Height(0)
                                    node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x3, y3)

                                    Walls(iw).Vertices(nel).X = x3
                                    Walls(iw).Vertices(nel).Y = y3
                                    Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                    Walls(iw).Vertices(nel).isBorderNode = True
                                    Walls(iw).Vertices(nel).borderlocation = PlaneDirection.top

                                End If
                            ElseIf Abs(.length - (.InternalVertices(j).dx + dx_FE_size / 2)) <= ZERO Then
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .InternalVertices(j).dx
                                .Vertices(nel).dy = .Height(0)
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x3, y3)

                                Walls(iw).Vertices(nel).X = x3
                                Walls(iw).Vertices(nel).Y = y3
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.top
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .length
                                .Vertices(nel).dy = .Height(0)
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x3, y3)

                                Walls(iw).Vertices(nel).X = x3
                                Walls(iw).Vertices(nel).Y = y3
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.top
                            Else
                                nel = nel + 1
                                Walls(iw).Vertices(nel) = copywallelement(Walls(iw).InternalVertices(j))
                                .Vertices(nel).dx = .InternalVertices(j).dx
                                .Vertices(nel).dy = .Height(0)
                                node_bw_2points(Walls(iw).x1, Walls(iw).y1, Walls(iw).x2, Walls(iw).y2, Walls(iw).Vertices(nel).dx, x3, y3)

                                Walls(iw).Vertices(nel).X = x3
                                Walls(iw).Vertices(nel).Y = y3
                                Walls(iw).Vertices(nel).Z = Walls(iw).Vertices(nel).dy + LEVELS(NLEVEL - Walls(iw).LevelINDEX).Elevation
                                Walls(iw).Vertices(nel).isBorderNode = True
                                Walls(iw).Vertices(nel).borderlocation = PlaneDirection.top
                            End If
                        End If
                    Next
                End With
            End If
        Next

        ' Averaging runs only when the fast reading checkbox is visible and unchecked. Otherwise
        ' edge points keep the values of the centres they were made from. Two loops follow: the
        ' first gathers every edge point of every read wall into listwall, summing the values of
        ' points that coincide. The second writes each sum divided by its count back into every
        ' point that shares that entry.
        If Form_EyeShot3D.fastReadingDataCheckbox.Visibility = C1.Win.C1InputPanel.Visibility.Visible AndAlso Not Form_EyeShot3D.fastReadingDataCheckbox.Checked Then
            ' One entry per distinct edge position, holding running sums in its twelve stress
            ' arrays and the number of points summed in counter. It also keeps the LevelINDEX of
            ' the wall that first created it.
            Dim listwall As New List(Of Wall_FiniteElement_structure)
            tot_elements = 0
            Form_EyeShot3D.ProgressBar1.Value = 0
            Form_EyeShot3D.Label11.Text = "Store vertices value..."
            Form_EyeShot3D.Label11.Refresh()
            ' Walls are visited in index order. That order decides which wall creates each shared
            ' entry, and so which levelIndex the entry keeps.
            For iw As Integer = 1 To NWALL
                tot_elements = tot_elements + 1
                ProgressBarUpdate(tot_elements, NWALL, Form_EyeShot3D.ProgressBar1)
                If Walls_read.Contains(iw) Then
                    ' The larger of the two element sizes is a plan distance beyond which listed
                    ' entries are skipped before the exact test.
                    Dim max_FE_size As Single = Walls(iw).dx_FE_size
                    If Walls(iw).dy_FE_size > max_FE_size Then max_FE_size = Walls(iw).dy_FE_size
                    For iel As Integer = 1 To Walls(iw).n_vertices
                        ' Only points flagged as edge points take part; centres copied into
                        ' Vertices are skipped unless flagged.
                        If Walls(iw).Vertices(iel).isBorderNode Then
                            Dim x1, y1, z1 As Single
                            Dim isect As Integer = 0
                            x1 = Walls(iw).Vertices(iel).X
                            y1 = Walls(iw).Vertices(iel).Y
                            z1 = Walls(iw).Vertices(iel).Z
                            ' Top edge points only match entries recorded with this wall's
                            ' LevelINDEX or one less (the level above).
                            If Walls(iw).Vertices(iel).borderlocation = PlaneDirection.top Then
                                ' An entry matches only if it lies within ZERO of this point in
                                ' plan, by get_distance_two_points on X and Y, and within ZERO in
                                ' Z. The search stops at the first matching entry in list order.
                                For i As Integer = 1 To listwall.Count
                                    If listwall(i - 1).levelIndex = Walls(iw).LevelINDEX - 1 OrElse
                                       listwall(i - 1).levelIndex = Walls(iw).LevelINDEX Then
                                        Dim dist, x2, y2, z2 As Single
                                        x2 = listwall(i - 1).X
                                        y2 = listwall(i - 1).Y
                                        z2 = listwall(i - 1).Z
                                        dist = get_distance_two_points(x1, y1, x2, y2)
                                        If dist > max_FE_size Then
                                            Continue For
                                        ElseIf dist <= ZERO AndAlso Abs(z1 - z2) <= ZERO Then
                                            isect = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Side points are matched only against entries from the same level.
                            ' Side points of walls on one level that fall at the same position are
                            ' therefore joined into one entry.
                            If Walls(iw).Vertices(iel).borderlocation = PlaneDirection.left Or
                               Walls(iw).Vertices(iel).borderlocation = PlaneDirection.right Then
                                For i As Integer = 1 To listwall.Count
                                    If listwall(i - 1).levelIndex = Walls(iw).LevelINDEX Then
                                        Dim dist, x2, y2, z2 As Single
                                        x2 = listwall(i - 1).X
                                        y2 = listwall(i - 1).Y
                                        z2 = listwall(i - 1).Z
                                        dist = get_distance_two_points(x1, y1, x2, y2)
                                        If dist > max_FE_size Then
                                            Continue For
                                        ElseIf dist <= ZERO AndAlso Abs(z1 - z2) <= ZERO Then
                                            isect = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Walls(iw).Vertices(iel).borderlocation = PlaneDirection.bottom Then
                                For i As Integer = 1 To listwall.Count
                                    ' Bottom points match entries from the same LevelINDEX or one
                                    ' more. A top point at level n and a bottom point at level n-1
                                    ' therefore meet whichever wall is visited first, since each
                                    ' searches the other's level as well as its own, and the
                                    ' entry is kept under the level of the one visited first.
                                    If listwall(i - 1).levelIndex = Walls(iw).LevelINDEX + 1 OrElse
                                       listwall(i - 1).levelIndex = Walls(iw).LevelINDEX Then
                                        Dim dist, x3, y3, z3 As Single
                                        x3 = listwall(i - 1).X
                                        y3 = listwall(i - 1).Y
                                        z3 = listwall(i - 1).Z
                                        dist = get_distance_two_points(x1, y1, x3, y3)
                                        If dist > max_FE_size Then
                                            Continue For
                                        ElseIf dist <= ZERO AndAlso Abs(z1 - z3) <= ZERO Then
                                            isect = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Joined point: slots 1 to LCASE_MAX of all twelve arrays are added
                            ' into the entry, and its counter goes up by one; slot 0 is never
                            ' touched. The entry is read out, changed and stored back at the same
                            ' index, so the new counter reaches the list whether the type is a
                            ' structure or a class.
                            If isect > 0 Then
                                Dim wall_element As Wall_FiniteElement_structure = Nothing
                                wall_element = listwall(isect - 1)
                                wall_element.counter += 1
                                For iload As Integer = 1 To LCASE_MAX
                                    wall_element.sigma1(iload) += Walls(iw).Vertices(iel).sigma1(iload)
                                    wall_element.sigma2(iload) += Walls(iw).Vertices(iel).sigma2(iload)
                                    wall_element.angle(iload) += Walls(iw).Vertices(iel).angle(iload)
                                    wall_element.sigmax(iload) += Walls(iw).Vertices(iel).sigmax(iload)
                                    wall_element.sigmay(iload) += Walls(iw).Vertices(iel).sigmay(iload)
                                    wall_element.taoxy(iload) += Walls(iw).Vertices(iel).taoxy(iload)
                                    wall_element.sigma1_comb(iload) += Walls(iw).Vertices(iel).sigma1_comb(iload)
                                    wall_element.sigma2_comb(iload) += Walls(iw).Vertices(iel).sigma2_comb(iload)
                                    wall_element.angle_comb(iload) += Walls(iw).Vertices(iel).angle_comb(iload)
                                    wall_element.sigmax_comb(iload) += Walls(iw).Vertices(iel).sigmax_comb(iload)
                                    wall_element.sigmay_comb(iload) += Walls(iw).Vertices(iel).sigmay_comb(iload)
                                    wall_element.taoxy_comb(iload) += Walls(iw).Vertices(iel).taoxy_comb(iload)
                                Next
                                listwall(isect - 1) = wall_element
                            ElseIf isect = 0 Then
                                Dim wall_element As New Wall_FiniteElement_structure
                                With wall_element
                                    ReDim .sigma1(LCASE_MAX)
                                    ReDim .sigma2(LCASE_MAX)
                                    ReDim .angle(LCASE_MAX)
                                    ReDim .sigmax(LCASE_MAX)
                                    ReDim .sigmay(LCASE_MAX)
                                    ReDim .taoxy(LCASE_MAX)
                                    ReDim .sigma1_comb(LCASE_MAX)
                                    ReDim .sigma2_comb(LCASE_MAX)
                                    ReDim .angle_comb(LCASE_MAX)
                                    ReDim .sigmax_comb(LCASE_MAX)
                                    ReDim .sigmay_comb(LCASE_MAX)
                                    ReDim .taoxy_comb(LCASE_MAX)
                                    For iload As Integer = 1 To LCASE_MAX
                                        .sigma1(iload) = Walls(iw).Vertices(iel).sigma1(iload)
                                        .sigma2(iload) = Walls(iw).Vertices(iel).sigma2(iload)
                                        .angle(iload) = Walls(iw).Vertices(iel).angle(iload)
                                        .sigmax(iload) = Walls(iw).Vertices(iel).sigmax(iload)
                                        .sigmay(iload) = Walls(iw).Vertices(iel).sigmay(iload)
                                        .taoxy(iload) = Walls(iw).Vertices(iel).taoxy(iload)
                                        .sigma1_comb(iload) = Walls(iw).Vertices(iel).sigma1_comb(iload)
                                        .sigma2_comb(iload) = Walls(iw).Vertices(iel).sigma2_comb(iload)
                                        .angle_comb(iload) = Walls(iw).Vertices(iel).angle_comb(iload)
                                        .sigmax_comb(iload) = Walls(iw).Vertices(iel).sigmax_comb(iload)
                                        .sigmay_comb(iload) = Walls(iw).Vertices(iel).sigmay_comb(iload)
                                        .taoxy_comb(iload) = Walls(iw).Vertices(iel).taoxy_comb(iload)
                                    Next
                                    .X = Walls(iw).Vertices(iel).X
                                    .Y = Walls(iw).Vertices(iel).Y
                                    .Z = Walls(iw).Vertices(iel).Z
                                    .levelIndex = Walls(iw).LevelINDEX
                                    .counter = 1
                                    listwall.Add(wall_element)
                                End With
                            End If
                        End If
                    Next
                End If
            Next
            ' Second loop: the same search over the finished list. The list only grows at its end
            ' and no entry moves. So for a point marked top, bottom, left or right, this search
            ' finds the entry the first loop joined or created for it.
            tot_elements = 0
            Form_EyeShot3D.ProgressBar1.Value = 0
            Form_EyeShot3D.Label11.Text = "Store vertices value..."
            Form_EyeShot3D.Label11.Refresh()
            For iw As Integer = 1 To NWALL
                tot_elements = tot_elements + 1
                ProgressBarUpdate(tot_elements, NWALL, Form_EyeShot3D.ProgressBar1)
                If Walls_read.Contains(iw) Then
                    ' Recomputed per wall exactly as in the first loop, so both searches skip the
                    ' same entries.
                    Dim max_FE_size As Single = Walls(iw).dx_FE_size
                    If Walls(iw).dy_FE_size > max_FE_size Then max_FE_size = Walls(iw).dy_FE_size
                    For iel As Integer = 1 To Walls(iw).n_vertices
                        If Walls(iw).Vertices(iel).isBorderNode Then
                            Dim x1, y1, z1 As Single
                            Dim isect As Integer = 0
                            x1 = Walls(iw).Vertices(iel).X
                            y1 = Walls(iw).Vertices(iel).Y
                            z1 = Walls(iw).Vertices(iel).Z
                            If Walls(iw).Vertices(iel).borderlocation = PlaneDirection.top Then
                                For i As Integer = 1 To listwall.Count
                                    If listwall(i - 1).levelIndex = Walls(iw).LevelINDEX - 1 OrElse
                                       listwall(i - 1).levelIndex = Walls(iw).LevelINDEX Then
                                        Dim dist, x2, y2, z2 As Single
                                        x2 = listwall(i - 1).X
                                        y2 = listwall(i - 1).Y
                                        z2 = listwall(i - 1).Z
                                        dist = get_distance_two_points(x1, y1, x2, y2)
                                        If dist > max_FE_size Then
                                            Continue For
                                        ElseIf dist <= ZERO AndAlso Abs(z1 - z2) <= ZERO Then
                                            isect = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Walls(iw).Vertices(iel).borderlocation = PlaneDirection.left Or
                               Walls(iw).Vertices(iel).borderlocation = PlaneDirection.right Then
                                For i As Integer = 1 To listwall.Count
                                    If listwall(i - 1).levelIndex = Walls(iw).LevelINDEX Then
                                        Dim dist, x2, y2, z2 As Single
                                        x2 = listwall(i - 1).X
                                        y2 = listwall(i - 1).Y
                                        z2 = listwall(i - 1).Z
                                        dist = get_distance_two_points(x1, y1, x2, y2)
                                        If dist > max_FE_size Then
                                            Continue For
                                        ElseIf dist <= ZERO AndAlso Abs(z1 - z2) <= ZERO Then
                                            isect = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If Walls(iw).Vertices(iel).borderlocation = PlaneDirection.bottom Then
                                For i As Integer = 1 To listwall.Count
                                    If listwall(i - 1).levelIndex = Walls(iw).LevelINDEX + 1 OrElse
                                       listwall(i - 1).levelIndex = Walls(iw).LevelINDEX Then
                                        Dim dist, x3, y3, z3 As Single
                                        x3 = listwall(i - 1).X
                                        y3 = listwall(i - 1).Y
                                        z3 = listwall(i - 1).Z
                                        dist = get_distance_two_points(x1, y1, x3, y3)
                                        If dist > max_FE_size Then
                                            Continue For
                                        ElseIf dist <= ZERO AndAlso Abs(z1 - z3) <= ZERO Then
                                            isect = i
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Each of the point's twelve arrays, slots 1 to LCASE_MAX, gets the
                            ' entry's sum divided by counter. Example: a top point of one wall
                            ' with sigmax -2.0 and a bottom point of another wall at the same
                            ' place with -1.0 give a sum of -3.0 and counter 2, so both end with
                            ' -1.5. A point with no partner gets its own value back, divided by 1.
                            If isect > 0 Then
                                Dim wall_element As Wall_FiniteElement_structure = Nothing
                                wall_element = Walls(iw).Vertices(iel)
                                For iload As Integer = 1 To LCASE_MAX
                                    wall_element.sigma1(iload) = listwall(isect - 1).sigma1(iload) / listwall(isect - 1).counter
                                    wall_element.sigma2(iload) = listwall(isect - 1).sigma2(iload) / listwall(isect - 1).counter
                                    wall_element.angle(iload) = listwall(isect - 1).angle(iload) / listwall(isect - 1).counter
                                    wall_element.sigmax(iload) = listwall(isect - 1).sigmax(iload) / listwall(isect - 1).counter
                                    wall_element.sigmay(iload) = listwall(isect - 1).sigmay(iload) / listwall(isect - 1).counter
                                    wall_element.taoxy(iload) = listwall(isect - 1).taoxy(iload) / listwall(isect - 1).counter
                                    wall_element.sigma1_comb(iload) = listwall(isect - 1).sigma1_comb(iload) / listwall(isect - 1).counter
                                    wall_element.sigma2_comb(iload) = listwall(isect - 1).sigma2_comb(iload) / listwall(isect - 1).counter
                                    wall_element.angle_comb(iload) = listwall(isect - 1).angle_comb(iload) / listwall(isect - 1).counter
                                    wall_element.sigmax_comb(iload) = listwall(isect - 1).sigmax_comb(iload) / listwall(isect - 1).counter
                                    wall_element.sigmay_comb(iload) = listwall(isect - 1).sigmay_comb(iload) / listwall(isect - 1).counter
                                    wall_element.taoxy_comb(iload) = listwall(isect - 1).taoxy_comb(iload) / listwall(isect - 1).counter
                                Next
                                ' Storing the changed element back keeps every field written in
                                ' Walls, whether the element type is a structure or a class.
                                Walls(iw).Vertices(iel) = wall_element
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' The progress bar is reset and hidden, then the panel disabled at the start is enabled
        ' again.
        System.Threading.Thread.Sleep(30)
        Form_EyeShot3D.ProgressBar1.Value = 0
        Form_EyeShot3D.ProgressBar1.Visible = False
        Form_EyeShot3D.C1SplitterPanel2.Enabled = True

    End Sub
End Module
