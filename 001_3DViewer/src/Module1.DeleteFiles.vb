' Clears a working folder of the files a run leaves behind by checking each name under
' PathBRANORIOapp and deleting it when it is there. DeleteUserFolderFiles reports back only
' through its ByRef ierr, which it sets to a step number before each file or group of files.
' NLEVEL() supplies the count that builds the per-level file names, so it has to match the levels
' whose files should go when this runs.
Imports System.IO
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Reflection
Partial Module Module1

    ''' <summary>
    ''' Deletes the fixed work files and the per-level files under PathBRANORIOapp, in the order
    ''' listed. Missing files are skipped, so a partly cleaned folder can be run through again. The
    ''' first delete that throws ends the run and leaves every later file in place.
    ''' </summary>
    Public Sub DeleteUserFolderFiles(ByRef ierr As Integer)


        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer
        Dim iV As Integer
        Dim V As Integer
        Dim Vi As Integer
        ' ierr is reset here, but step 1 overwrites it before any delete can throw, so a caller
        ' never gets 0 back from this method.
        ierr = 0

        Try

            ' Each ierr assignment marks the step about to run; the loops further down count as
            ' one step per file family.
            ierr = 1
            ' Names are appended after a backslash, so PathBRANORIOapp is used as the folder path
            ' itself.
            If File.Exists(PathBRANORIOapp & "\temporarybackup.$") Then File.Delete(PathBRANORIOapp & "\temporarybackup.$")
            ierr = 2
            If File.Exists(PathBRANORIOapp & "\3dViewParam.$") Then File.Delete(PathBRANORIOapp & "\3dViewParam.$")
            ierr = 3
            If File.Exists(PathBRANORIOapp & "\eig05.$") Then File.Delete(PathBRANORIOapp & "\eig05.$")
            ierr = 4
            If File.Exists(PathBRANORIOapp & "\geometry_nodes.$") Then File.Delete(PathBRANORIOapp & "\geometry_nodes.$")
            ierr = 5
            If File.Exists(PathBRANORIOapp & "\col_d.$") Then File.Delete(PathBRANORIOapp & "\col_d.$")
            ierr = 6
            If File.Exists(PathBRANORIOapp & "\wall_d.$") Then File.Delete(PathBRANORIOapp & "\wall_d.$")
            ierr = 7
            If File.Exists(PathBRANORIOapp & "\triangl.$") Then File.Delete(PathBRANORIOapp & "\triangl.$")
            ierr = 8
            ' Walks the levels downward: with NLEVEL() = 3 the index NLEVEL() - i gives 2, 1, 0,
            ' so mesh02.$, mesh01.$ and mesh00.$ are removed. If NLEVEL() is 0 or less, the loop
            ' body never runs. ToString("00") pads to two digits but does not truncate, so index
            ' 100 gives mesh100.$.
            For i = 1 To NLEVEL()
                If File.Exists(PathBRANORIOapp & "\mesh" & (NLEVEL() - i).ToString("00") & ".$") Then File.Delete(PathBRANORIOapp & "\mesh" & (NLEVEL() - i).ToString("00") & ".$")
            Next i
            ierr = 9
            ' Uses the same descending, two-digit level numbering as the mesh loop, for the hdispl
            ' files.
            For ii = 1 To NLEVEL()
                If File.Exists(PathBRANORIOapp & "\hdispl" & (NLEVEL() - ii).ToString("00") & ".$") Then File.Delete(PathBRANORIOapp & "\hdispl" & (NLEVEL() - ii).ToString("00") & ".$")
            Next ii
            ierr = 10
            If File.Exists(PathBRANORIOapp & "\w08f.$") Then File.Delete(PathBRANORIOapp & "\w08f.$")
            ierr = 11
            If File.Exists(PathBRANORIOapp & "\w09f.$") Then File.Delete(PathBRANORIOapp & "\w09f.$")
            ierr = 12
            If File.Exists(PathBRANORIOapp & "\brand.1st") Then File.Delete(PathBRANORIOapp & "\brand.1st")
            ierr = 13
            If File.Exists(PathBRANORIOapp & "\SpectralX.$") Then File.Delete(PathBRANORIOapp & "\SpectralX.$")
            ierr = 14
            If File.Exists(PathBRANORIOapp & "\SpectralY.$") Then File.Delete(PathBRANORIOapp & "\SpectralY.$")
            ierr = 15
            If File.Exists(PathBRANORIOapp & "\column1.$") Then File.Delete(PathBRANORIOapp & "\column1.$")
            ierr = 16
            If File.Exists(PathBRANORIOapp & "\column2.$") Then File.Delete(PathBRANORIOapp & "\column2.$")
            ierr = 17
            If File.Exists(PathBRANORIOapp & "\wall1.$") Then File.Delete(PathBRANORIOapp & "\wall1.$")
            ierr = 18
            If File.Exists(PathBRANORIOapp & "\wall2.$") Then File.Delete(PathBRANORIOapp & "\wall2.$")
            ierr = 19
            If File.Exists(PathBRANORIOapp & "\node_ld2.$") Then File.Delete(PathBRANORIOapp & "\node_ld2.$")
            ierr = 20
            If File.Exists(PathBRANORIOapp & "\node_ld3.$") Then File.Delete(PathBRANORIOapp & "\node_ld3.$")
            ierr = 21
            If File.Exists(PathBRANORIOapp & "\beam1.$") Then File.Delete(PathBRANORIOapp & "\beam1.$")
            ierr = 22
            If File.Exists(PathBRANORIOapp & "\beam2.$") Then File.Delete(PathBRANORIOapp & "\beam2.$")
            ierr = 23
            If File.Exists(PathBRANORIOapp & "\column_stages.$") Then File.Delete(PathBRANORIOapp & "\column_stages.$")
            ierr = 24
            If File.Exists(PathBRANORIOapp & "\wall_stages.$") Then File.Delete(PathBRANORIOapp & "\wall_stages.$")
            ierr = 25
            If File.Exists(PathBRANORIOapp & "\meshimage.$") Then File.Delete(PathBRANORIOapp & "\meshimage.$")
            ierr = 26
            ' The four error families share that scheme. For level 2 they yield mesh_errors02.$,
            ' mesh_errors202.$, mesh_errors302.$ and mesh_errors402.$, in that step order.
            For iii = 1 To NLEVEL()
                If File.Exists(PathBRANORIOapp & "\mesh_errors" & (NLEVEL() - iii).ToString("00") & ".$") Then File.Delete(PathBRANORIOapp & "\mesh_errors" & (NLEVEL() - iii).ToString("00") & ".$")
            Next iii
            ierr = 27
            For iV = 1 To NLEVEL()
                If File.Exists(PathBRANORIOapp & "\mesh_errors2" & (NLEVEL() - iV).ToString("00") & ".$") Then File.Delete(PathBRANORIOapp & "\mesh_errors2" & (NLEVEL() - iV).ToString("00") & ".$")
            Next iV
            ierr = 28
            For V = 1 To NLEVEL()
                If File.Exists(PathBRANORIOapp & "\mesh_errors3" & (NLEVEL() - V).ToString("00") & ".$") Then File.Delete(PathBRANORIOapp & "\mesh_errors3" & (NLEVEL() - V).ToString("00") & ".$")
            Next V
            ierr = 29
            For Vi = 1 To NLEVEL()
                If File.Exists(PathBRANORIOapp & "\mesh_errors4" & (NLEVEL() - Vi).ToString("00") & ".$") Then File.Delete(PathBRANORIOapp & "\mesh_errors4" & (NLEVEL() - Vi).ToString("00") & ".$")
            Next Vi
            ierr = 30
            ' mesh.$ carries no level number, so it is a separate file from the mesh00.$ to
            ' meshNN.$ set removed at step 8.
            If File.Exists(PathBRANORIOapp & "\mesh.$") Then File.Delete(PathBRANORIOapp & "\mesh.$")
            ierr = 31
            If File.Exists(PathBRANORIOapp & "\displ.$") Then File.Delete(PathBRANORIOapp & "\displ.$")
            ierr = 32
            If File.Exists(PathBRANORIOapp & "\displc.$") Then File.Delete(PathBRANORIOapp & "\displc.$")
            ierr = 33
            ' This is the last step, so a run that reaches the end without an exception returns
            ' ierr = 33.
            If File.Exists(PathBRANORIOapp & "\drape_vrml.$") Then File.Delete(PathBRANORIOapp & "\drape_vrml.$")

        Catch ex As Exception

            ' Any exception, whichever step raised it, leaves ierr at 1. That is the same value
            ' step 1 sets, so the number of the step that failed is not passed back to the caller.
            ierr = 1

            Return

        End Try

    End Sub


End Module
