' Reads a level's finite element mesh from a mesh*.$ text file into the global node, element and
' slab-group arrays. Both MeshRead overloads read a header of node and element counts, then node
' coordinates and triangle connectivity, setting ierr to 0 only after a complete read.
' Mesh_read_MeshGroupElement then reopens the same file, finds the "SLAB Mesh Group" section and
' fills this level's slots in SlabMeshGroups, tagging each element in ELM_NODE column 4 with its
' group slot. GetGroupOnFloor supplies the group indices for the level, and must agree with the
' counts in the file.
Option Explicit On
Imports System.Text.RegularExpressions

Partial Module FileIO
    '
    '*****************************************************************************
    '
#Region "READ FILE: MESH.$"
    '
    '==============================================================================
    '   - SUBROUTINE TO READ THE FINITE ELEMENT MESH (NEW VERSION)
    '==============================================================================
    Public Sub MeshRead(ByRef ierr As Integer)
        ' The level comes from the global combo index, and the file name pads it to two digits, so
        ' level 3 reads "mesh03.$".
        Dim ilevelIndex As Integer = General.ilevelComboindex
        Dim icount As Integer = 1
        ' ierr starts at 1, so a missing file, an empty mesh or any exception caught below all
        ' report failure; only a finished read sets it to 0.
        ierr = 1
        Dim sFn As String = PathBRANORIOapp + "\mesh" + ilevelIndex.ToString("00") + ".$"

        If IO.File.Exists(sFn) = False Then
            Exit Sub
        End If

        Dim file1 As IO.FileStream = Nothing
        Try
            file1 = IO.File.OpenRead(sFn)
            Dim sr1 As IO.StreamReader = New IO.StreamReader(file1)
            ' The first line is skipped; the second holds the node and element counts as its first
            ' two whitespace-separated tokens, and Val turns a non-numeric token into 0.
            Dim line1 As String = sr1.ReadLine()
            Dim substr1() As String = Regex.Split(Trim(sr1.ReadLine()), "\s+")
            NNODE = Val(substr1(0))
            NELEMENT = Val(substr1(1))
            ' For oxst a 0/0 mesh is not rejected: the read goes on with empty arrays and ends
            ' with ierr 0.
            If (programType <> myProgramType.oxst) And (NNODE = 0) And (NELEMENT = 0) Then
                sr1.Close()
                Exit Sub
            End If

            ' Both arrays are used from index 1; column 4 of ELM_NODE is left at 0 here and later
            ' set to a group slot by Mesh_read_MeshGroupElement.
            ReDim NODE_XY(NNODE)
            ReDim ELM_NODE(NELEMENT, 4)
            '-------------- Reading nodal coordinates -------------------------------------
            For i = 1 To NNODE
                ' The first token of a node line is skipped and the node is stored at position i,
                ' so "  7  1.5  2.0" gives X = 1.5 and Y = 2.0 for the i-th node whatever its
                ' first token.
                substr1 = Regex.Split(Trim(sr1.ReadLine()), "\s+")
                NODE_XY(i).X = Val(substr1(1))
                NODE_XY(i).Y = Val(substr1(2))
            Next i

            '------------- Reading element connection ----------------------------------
            For i = 1 To NELEMENT
                substr1 = Regex.Split(Trim(sr1.ReadLine()), "\s+")
                ELM_NODE(i, 1) = Val(substr1(1))
                ELM_NODE(i, 2) = Val(substr1(2))
                ELM_NODE(i, 3) = Val(substr1(3))
                ' If the file ends early the loop stops, leaving the remaining ELM_NODE rows zero
                ' while NELEMENT keeps the header value.
                If (sr1.EndOfStream) Then Exit For
            Next i
            sr1.Close()
            file1.Close()

            icount = 1
            ierr = 0
            ' ReDim without Preserve discards any results held for the previous mesh and sizes the
            ' array to the new node count.
            If NNODE <> 0 Then ReDim ResultData(NNODE)
        Catch ex As Exception
        Finally
            If file1 IsNot Nothing Then file1.Close()
        End Try

        ' Groups are read only after a successful mesh read, and that call can set ierr back to 1.
        If ierr = 0 Then Mesh_read_MeshGroupElement(ilevelIndex, ierr)

    End Sub
    Public Sub MeshRead(ByVal ilevelIndex As Integer, ByRef ierr As Integer)
        Dim icount As Integer = 1
        Dim sFn As String
        Dim isAboveGrade As Integer
        ierr = 1
        ' The two 3D program types share a single "mesh.$" file for all levels, while other types
        ' use one file per level.
        isAboveGrade = If(programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d, 1, 0)

        If isAboveGrade Then

            'all upper levels are above grade
            sFn = PathBRANORIOapp + "\mesh.$"
            'append levels for ABOVE grade analysis
        Else
            sFn = PathBRANORIOapp + "\mesh" + ilevelIndex.ToString("00") + ".$"
        End If

        If IO.File.Exists(sFn) = False Then
            Exit Sub
        End If

        Dim file1 As IO.FileStream = Nothing
        Try
            file1 = IO.File.OpenRead(sFn)
            Dim sr1 As IO.StreamReader = New IO.StreamReader(file1)
            Dim line1 As String = sr1.ReadLine()
            Dim substr1() As String = Regex.Split(Trim(sr1.ReadLine()), "\s+")
            NNODE = Val(substr1(0))
            NELEMENT = Val(substr1(1))

            ' In 3D files one extra line follows the counts and is read past before the node list.
            If (programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d) Then
                'read the above grade mesh info
                line1 = sr1.ReadLine()

            End If


            ReDim NODE_XY(NNODE)
            ReDim ELM_NODE(NELEMENT, 4)
            '-------------- Reading nodal coordinates -------------------------------------
            For i = 1 To NNODE
                substr1 = Regex.Split(Trim(sr1.ReadLine()), "\s+")
                NODE_XY(i).X = Val(substr1(1))
                NODE_XY(i).Y = Val(substr1(2))
            Next i

            '------------- Reading element connection ----------------------------------
            For i = 1 To NELEMENT
                substr1 = Regex.Split(Trim(sr1.ReadLine()), "\s+")
                ELM_NODE(i, 1) = Val(substr1(1))
                ELM_NODE(i, 2) = Val(substr1(2))
                ELM_NODE(i, 3) = Val(substr1(3))
                If (sr1.EndOfStream) Then Exit For
            Next i

            sr1.Close()
            file1.Close()

            icount = 1

            ierr = 0

        Catch ex As Exception
        Finally
            If file1 IsNot Nothing Then file1.Close()
        End Try

        ' Groups are only read for the Mesh2009 format, once the mesh itself was read.
        If Mesh2009 And ierr = 0 Then
            Mesh_read_MeshGroupElement(ilevelIndex, ierr)
        End If

    End Sub
    Public Sub Mesh_read_MeshGroupElement(ByVal ilevelindex As Integer, ByRef ierr As Integer)
        ' With no groups in memory ierr becomes 1 even when the mesh itself was read.
        If NSlabMeshGroup <= 0 Then ierr = 1 : Exit Sub

        Dim sFn As String
        Dim count As Integer

        ' For a program type other than these three, sFn stays Nothing, File.Exists returns False
        ' for it and the sub ends with ierr unchanged.
        If programType = myProgramType.oxst Then
            'all mesh are based on levelIndex
            sFn = PathBRANORIOapp + "\mesh" + Format(ilevelindex, "00") + ".$"
        End If
        If programType = myProgramType.ox_3d Or programType = myProgramType.fb_3d Then
            sFn = PathBRANORIOapp + "\mesh.$"
            'append levels for ABOVE grade analysis
        End If

        If IO.File.Exists(sFn) = False Then
            Exit Sub
        End If

        ' Groups on lower levels come first in SlabMeshGroups. This level's groups are written to
        ' slots count+1 through count+ngroup, so that ordering must hold. Outside programType 1 a
        ' level's groups carry LevelINDEX one higher (see GetGroupOnFloor).
        For i = 1 To NSlabMeshGroup
            ' Example outside oxst: groups with LevelINDEX 1, 2, 2, 3 and ilevelindex 1 give count
            ' = 1, so this level's two groups (LevelINDEX 2) go to slots 2 and 3.
            If SlabMeshGroups(i).LevelINDEX < ilevelindex + If(programType = myProgramType.oxst, 0, 1) Then
                count = count + 1
            End If
        Next

        Using sr1 As IO.StreamReader = New IO.StreamReader(sFn)

            Dim line1 As String, substr1() As String

            Dim i, k As Integer

            i = 0
            ' If the marker line is never found, i stays 0 and the sub ends without reading any
            ' group and with ierr unchanged.
            Do
                If sr1.EndOfStream Then Exit Do
                line1 = LTrim(sr1.ReadLine())
                If line1 = "SLAB Mesh Group" Then
                    i = 1
                    Exit Do
                End If
            Loop
            If i = 1 Then
                If sr1.EndOfStream Then ierr = 1 : Exit Sub

                Dim ngroup As Integer
                Dim xGroup() As Integer
                Call GetGroupOnFloor(ilevelindex, ngroup, xGroup)
                If ngroup <= 0 Then
                    sr1.Close()
                    Exit Sub
                End If

                ' The line after the marker holds the group count for this file.
                line1 = LTrim(sr1.ReadLine())
                ' The group count stored in the file must equal the number of groups held in
                ' memory for this level. On a mismatch the user is warned, the error files of
                ' every level are deleted, and the groups stay unread, with ierr set to 1.
                If Val(line1) <> ngroup Then
                    Dim result As DialogResult = System.Windows.Forms.MessageBox.Show( _
                    "Mesh result file corrupted.  All mesh files will be deleted.", _
                     "", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                    sr1.Close()
                    ' For every level from 1 to NLEVEL() the four error-file variants are deleted
                    ' if present; a failure on one level is ignored and the loop goes on.
                    For i = 1 To NLEVEL()
                        Try
                            If System.IO.File.Exists(PathBRANORIOapp + "\mesh_errors" + i.ToString("00") + ".$") Then
                                System.IO.File.Delete(PathBRANORIOapp + "\mesh_errors" + i.ToString("00") + ".$")
                            End If
                            If System.IO.File.Exists(PathBRANORIOapp + "\mesh_errors2" + i.ToString("00") + ".$") Then
                                System.IO.File.Delete(PathBRANORIOapp + "\mesh_errors2" + i.ToString("00") + ".$")
                            End If
                            If System.IO.File.Exists(PathBRANORIOapp + "\mesh_errors3" + i.ToString("00") + ".$") Then
                                System.IO.File.Delete(PathBRANORIOapp + "\mesh_errors3" + i.ToString("00") + ".$")
                            End If
                            If System.IO.File.Exists(PathBRANORIOapp + "\mesh_errors4" + i.ToString("00") + ".$") Then
                                System.IO.File.Delete(PathBRANORIOapp + "\mesh_errors4" + i.ToString("00") + ".$")
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ierr = 1 : Exit Sub
                End If

                Dim imesh As Integer

                For i = 1 To ngroup
                    imesh = xGroup(i)

                    ' Each group starts with a comma-separated line whose second field is its
                    ' element count, so "4, 3" sizes elemNo to hold elements 1 to 3.
                    line1 = LTrim(sr1.ReadLine())
                    substr1 = line1.Split(",")
                    SlabMeshGroups(count + i).nelement = CType(LTrim(substr1(1)), Integer)
                    ReDim SlabMeshGroups(count + i).elemNo(SlabMeshGroups(count + i).nelement)

                    k = 0

                    Do

                        ' Element lines follow until a line reading "0"; the first field of each
                        ' is skipped and every later field is an element number, appended to
                        ' elemNo and, when a mesh is loaded, written as the group slot into
                        ' ELM_NODE column 4.
                        line1 = LTrim(sr1.ReadLine())
                        If line1 <> "0" Then
                            substr1 = line1.Split(",")

                            For j = 1 To UBound(substr1) Step 1
                                k = k + 1
                                SlabMeshGroups(count + i).elemNo(k) = CType(LTrim(substr1(j)), Integer)
                                If NELEMENT > 0 Then ELM_NODE(LTrim(substr1(j)), 4) = count + i

                            Next j
                        Else
                            Exit Do
                        End If
                        If sr1.EndOfStream Then Exit Do
                    Loop

                    ' Area and centroid are derived from the elemNo list just filled, so they must
                    ' come after the element loop.
                    SlabMeshGroups(count + i).area = SlabMeshGroups(count + i).GetArea()
                    Dim xc, yc As Single
                    Call SlabMeshGroups(count + i).Get_Centroid(xc, yc)
                    SlabMeshGroups(count + i).xc = xc
                    SlabMeshGroups(count + i).yc = yc
                Next i

                ' Unlike count above, this tally applies no programType offset to LevelINDEX.
                Dim slabcount As Integer = 0
                For i = 1 To NSlabMeshGroup
                    If SlabMeshGroups(i).LevelINDEX < ilevelindex Then
                        slabcount = slabcount + 1
                    End If
                Next

                ' LEVELS is indexed in reverse of ilevelindex: with NLEVEL() = 5, level 2 updates
                ' LEVELS(3).
                LEVELS(NLEVEL() - ilevelindex).Nslabzone = slabcount
            End If
        End Using
    End Sub
    Public Sub GetGroupOnFloor(ByVal ilevelIndex As Integer, ByRef ngroup As Integer, ByRef xGroup() As Integer)
        ' The indices of matching groups are appended to xGroup from slot 1, growing it by one per
        ' match; with no match ngroup is 0 and xGroup is left as passed in.
        ngroup = 0
        For i = 1 To NSlabMeshGroup
            If (programType = myProgramType.oxst And SlabMeshGroups(i).LevelINDEX = ilevelIndex) Or _
               (programType <> myProgramType.oxst And SlabMeshGroups(i).LevelINDEX - 1 = ilevelIndex) Then
                ngroup = ngroup + 1
                ReDim Preserve xGroup(ngroup)
                xGroup(ngroup) = i
            End If
        Next
    End Sub
    Public Sub GetGroupOnCurrentFloor(ByRef ngroup As Integer, ByRef xGroup() As Integer)
        ngroup = 0
        For i = 1 To NSlabMeshGroup
            ' No programType offset is applied here, so for types other than oxst this can select
            ' different groups than GetGroupOnFloor for the same level.
            If SlabMeshGroups(i).LevelINDEX = ilevelComboindex Then
                ngroup = ngroup + 1
                ReDim Preserve xGroup(ngroup)
                xGroup(ngroup) = i
            End If
        Next
    End Sub
    Public Function GetFileHeader(ByVal fn As String) As String
        Dim pos As String
        Try
            Using sr As New System.IO.StreamReader(fn)
                ' Returns the first space-separated token of the first line, so "  ABC def" gives
                ' "ABC"; an empty file gives "", and any exception, such as a missing file, falls
                ' through to return "".
                pos = (Trim(sr.ReadLine())).Split(" ")(0)
                Return (Trim(pos))
            End Using
        Catch ex As Exception

        End Try
        Return ""
    End Function

#End Region
    '
    '*****************************************************************************
    '

End Module
