' Loads a plain-text mesh image file from the application folder into the shared MeshImage
' structure, one section at a time. The sections are point loads, moment loads, slabs or geometry
' line groups, beams, walls, columns, inclined columns, piles and bracings. For each section the
' routine opens the file again, scans for the section's marker line, reads a count line, resizes
' the matching 1-based array and parses that many records. A section that is absent is skipped and
' leaves its MeshImage fields as they were. Any exception while parsing deletes the file and calls
' ClearMeshImage, so a bad file is not kept for a later load.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Math
Imports System.IO
Imports C1.Win.C1InputPanel

Partial Module FileIO

    ''' <summary>
    ''' Takes no arguments and reads its input only from PathBRANORIOapp, Mesh2009 and the file on
    ''' disk. Its only result is what it writes into MeshImage, or the cleanup done in the Catch.
    ''' </summary>
    Public Sub file_open_meshimage()

        Dim str As String
        Dim str1() As String

        ' A missing file is not an error here: the routine returns without touching MeshImage or
        ' calling ClearMeshImage.
        If Not File.Exists(PathBRANORIOapp & "\meshimage.$") Then
            Exit Sub
        End If

        ' One Try covers all nine sections, so a failure in any section abandons the later ones
        ' and goes to the single cleanup below.
        Try

            ' A new reader is opened for every section, so the sections can appear in the file in
            ' any order and each search starts again from the first line.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                ' The marker is compared after Trim, so leading or trailing spaces around a
                ' section name still match. The end-of-stream test comes after the comparison, so
                ' a marker on the very last line is still found.
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "POINTLOADS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                ' The line right after the marker is the record count, and the next count lines
                ' are the records. A count of 3 reads exactly three more lines, whatever follows
                ' them.
                If (found = 1) Then
                    str = sr.ReadLine
                    ' The count line is assigned straight to the count field through implicit
                    ' conversion. Text that is not a number therefore throws and leads to the
                    ' outer Catch.
                    MeshImage.nPOINTLOAD = str
                    ' Arrays are sized with the count as the upper bound and filled from index 1,
                    ' so element 0 stays unused. ReDim Preserve keeps any existing entries up to
                    ' that bound.
                    ReDim Preserve MeshImage.POINTLOADS(MeshImage.nPOINTLOAD)
                    For i1 = 1 To MeshImage.nPOINTLOAD
                        str = sr.ReadLine
                        ' Spaces and commas both separate fields, and empty entries are dropped,
                        ' so "1, 2.5,3" and "1 2.5 3" split the same way into three tokens.
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            ' Double quotes are removed from every token, so quoted numbers such
                            ' as "2.5" still convert with CSng below.
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        ' Point load records are level index, x and y. A line with fewer than
                        ' three tokens raises an index error, and a missing line (ReadLine
                        ' returning Nothing) fails on Split. Both lead to the outer Catch.
                        MeshImage.POINTLOADS(i1).LevelINDEX = CInt(str1(0))
                        MeshImage.POINTLOADS(i1).x = CSng(Trim(str1(1)))
                        MeshImage.POINTLOADS(i1).y = CSng(Trim(str1(2)))
                    Next
                End If
            End Using
            ' Moment loads use the same record layout as point loads: level index, then x and y.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "MOMENTLOADS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.nMOMENTLOAD = str
                    ReDim Preserve MeshImage.MOMENTLOADS(MeshImage.nMOMENTLOAD)
                    For i1 = 1 To MeshImage.nMOMENTLOAD
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        MeshImage.MOMENTLOADS(i1).LevelINDEX = CInt(str1(0))
                        MeshImage.MOMENTLOADS(i1).x = CSng(Trim(str1(1)))
                        MeshImage.MOMENTLOADS(i1).y = CSng(Trim(str1(2)))
                    Next
                End If
            End Using
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "SLABS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    ' When Mesh2009 is set, the SLABS section fills GeometryLineGroup instead of
                    ' SLABS, using the same polygon record layout.
                    If Not Mesh2009 Then
                        ' Errors inside the slab block go on to the outer Catch, as in every other
                        ' section, so nSlab never counts slabs that were not read.
                        Try
                            str = sr.ReadLine
                            MeshImage.nSlab = str
                            ReDim Preserve MeshImage.SLABS(MeshImage.nSlab)
                            For i1 = 1 To MeshImage.nSlab
                                str = sr.ReadLine
                                str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                                For i2 = 1 To str1.Length
                                    str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                                Next
                                MeshImage.SLABS(i1).LevelINDEX = CInt(str1(0))
                                MeshImage.SLABS(i1).ncorner = CInt(str1(1))
                                ' The per-slab x and y arrays are sized to the corner count and,
                                ' like the outer array, are filled from index 1.
                                ReDim Preserve MeshImage.SLABS(i1).x(MeshImage.SLABS(i1).ncorner)
                                ReDim Preserve MeshImage.SLABS(i1).y(MeshImage.SLABS(i1).ncorner)
                                ' Coordinates follow the level and corner count as x,y pairs. j
                                ' starts at 1 and is raised before each read, so corner 1 takes
                                ' tokens 2 and 3. For example, "1, 3, 0,0, 5,0, 5,4" gives level 1
                                ' and three corners with x = 0,5,5 and y = 0,0,4.
                                Dim j As Integer = 1
                                For j1 = 1 To MeshImage.SLABS(i1).ncorner
                                    j = j + 1
                                    MeshImage.SLABS(i1).x(j1) = CSng(Trim(str1(j)))
                                    j = j + 1
                                    MeshImage.SLABS(i1).y(j1) = CSng(Trim(str1(j)))
                                Next
                            Next
                        Catch ex As Exception
                            Throw
                        End Try
                    Else
                        ' Unlike the slab branch, this branch has no inner Try. Errors here reach
                        ' the outer Catch directly.
                        str = sr.ReadLine
                        MeshImage.nGeometryLineGroup = str
                        ReDim Preserve MeshImage.GeometryLineGroup(MeshImage.nGeometryLineGroup)
                        For i1 = 1 To MeshImage.nGeometryLineGroup
                            str = sr.ReadLine
                            str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                            For i2 = 1 To str1.Length
                                str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                            Next
                            MeshImage.GeometryLineGroup(i1).LevelINDEX = CInt(str1(0))
                            MeshImage.GeometryLineGroup(i1).ncorner = CInt(str1(1))
                            ReDim Preserve MeshImage.GeometryLineGroup(i1).x(MeshImage.GeometryLineGroup(i1).ncorner)
                            ReDim Preserve MeshImage.GeometryLineGroup(i1).y(MeshImage.GeometryLineGroup(i1).ncorner)
                            ' The same pairing as for slabs: a record with ncorner n must hold 2 +
                            ' 2n tokens.
                            Dim j As Integer = 1
                            For j1 = 1 To MeshImage.GeometryLineGroup(i1).ncorner
                                j = j + 1
                                MeshImage.GeometryLineGroup(i1).x(j1) = CSng(Trim(str1(j)))
                                j = j + 1
                                MeshImage.GeometryLineGroup(i1).y(j1) = CSng(Trim(str1(j)))
                            Next
                        Next

                    End If
                End If
            End Using
            ' Beam records are level index followed by the two end points x1, y1, x2, y2, so five
            ' tokens in all.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "BEAMS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.nBEAM = str
                    ReDim Preserve MeshImage.BEAMS(MeshImage.nBEAM)
                    For i1 = 1 To MeshImage.nBEAM
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        MeshImage.BEAMS(i1).LevelINDEX = CInt(str1(0))
                        MeshImage.BEAMS(i1).x1 = CSng(Trim(str1(1)))
                        MeshImage.BEAMS(i1).y1 = CSng(Trim(str1(2)))
                        MeshImage.BEAMS(i1).x2 = CSng(Trim(str1(3)))
                        MeshImage.BEAMS(i1).y2 = CSng(Trim(str1(4)))
                    Next
                End If
            End Using
            ' Wall records hold seven tokens: level index, two end points, then L1 and L2.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "WALLS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.nWall = str
                    ReDim Preserve MeshImage.WALLS(MeshImage.nWall)
                    For i1 = 1 To MeshImage.nWall
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        MeshImage.WALLS(i1).LevelINDEX = CInt(str1(0))
                        MeshImage.WALLS(i1).x1 = CSng(Trim(str1(1)))
                        MeshImage.WALLS(i1).y1 = CSng(Trim(str1(2)))
                        MeshImage.WALLS(i1).x2 = CSng(Trim(str1(3)))
                        MeshImage.WALLS(i1).y2 = CSng(Trim(str1(4)))
                        ' L1 and L2 are parsed with CSng like the coordinates. Nothing here checks
                        ' their values against the end points.
                        MeshImage.WALLS(i1).L1 = CSng(Trim(str1(5)))
                        MeshImage.WALLS(i1).L2 = CSng(Trim(str1(6)))
                    Next
                End If
            End Using
            ' Column records are point entries: level index, x and y.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "COLUMNS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.nCol = str
                    ReDim Preserve MeshImage.COLUMNS(MeshImage.nCol)
                    For i1 = 1 To MeshImage.nCol
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        MeshImage.COLUMNS(i1).LevelINDEX = CInt(str1(0))
                        MeshImage.COLUMNS(i1).x = CSng(Trim(str1(1)))
                        MeshImage.COLUMNS(i1).y = CSng(Trim(str1(2)))
                    Next
                End If
            End Using
            ' The marker is INC_COLUMNS, but the count goes to NCOL_INCLINED and the records to
            ' COLUMNS_INCLINED.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "INC_COLUMNS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.NCOL_INCLINED = str
                    ReDim Preserve MeshImage.COLUMNS_INCLINED(MeshImage.NCOL_INCLINED)
                    For i1 = 1 To MeshImage.NCOL_INCLINED
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        ' For inclined columns the level index is stored under GeneralProperty,
                        ' not directly on the record as in the other sections.
                        MeshImage.COLUMNS_INCLINED(i1).GeneralProperty.LevelINDEX = CInt(str1(0))
                        MeshImage.COLUMNS_INCLINED(i1).x1 = CSng(Trim(str1(1)))
                        MeshImage.COLUMNS_INCLINED(i1).y1 = CSng(Trim(str1(2)))
                        MeshImage.COLUMNS_INCLINED(i1).x2 = CSng(Trim(str1(3)))
                        MeshImage.COLUMNS_INCLINED(i1).y2 = CSng(Trim(str1(4)))
                    Next
                End If
            End Using
            ' Pile records carry no level index, so x and y are tokens 0 and 1 rather than 1 and
            ' 2.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "PILES") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.nPiles = str
                    ReDim Preserve MeshImage.PILES(MeshImage.nPiles)
                    For i1 = 1 To MeshImage.nPiles
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        MeshImage.PILES(i1).x = CSng(Trim(str1(0)))
                        MeshImage.PILES(i1).y = CSng(Trim(str1(1)))
                    Next
                End If
            End Using
            ' Bracing records share the beam layout: level index, then x1, y1, x2, y2.
            Using sr As StreamReader = New StreamReader(PathBRANORIOapp & "\meshimage.$")
                Dim found As Integer = 0
                Do
                    ' Read the line from the file.
                    str = sr.ReadLine()
                    If (Trim(str) = "BRACINGS") Then
                        found = 1
                        Exit Do
                    End If
                    If sr.EndOfStream Then Exit Do
                Loop
                If (found = 1) Then
                    str = sr.ReadLine
                    MeshImage.nBracing = str
                    ReDim Preserve MeshImage.BRACINGS(MeshImage.nBracing)
                    For i1 = 1 To MeshImage.nBracing
                        str = sr.ReadLine
                        str1 = str.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                        For i2 = 1 To str1.Length
                            str1(i2 - 1) = str1(i2 - 1).Replace("""", "")
                        Next
                        MeshImage.BRACINGS(i1).LevelINDEX = CInt(str1(0))
                        MeshImage.BRACINGS(i1).x1 = CSng(Trim(str1(1)))
                        MeshImage.BRACINGS(i1).y1 = CSng(Trim(str1(2)))
                        MeshImage.BRACINGS(i1).x2 = CSng(Trim(str1(3)))
                        MeshImage.BRACINGS(i1).y2 = CSng(Trim(str1(4)))
                    Next
                End If
            End Using
        Catch ex As Exception
            ' The file is deleted so the same bad input is not read again. A failure to delete is
            ' swallowed so that ClearMeshImage still runs.
            Try
                File.Delete(PathBRANORIOapp & "\meshimage.$")
            Catch ex1 As Exception
            End Try
            ' ClearMeshImage is called after any parse failure. Without it, the sections read
            ' before the failing one would remain in MeshImage next to stale data in the later
            ' ones.
            Call ClearMeshImage()
        End Try

    End Sub


End Module
