Imports System.IO

Partial Module Module1

    ''' <summary>
    ''' Reads the walls' internal forces of load cases 1 to ilcaseMax from wall1.$ and of load
    ''' combinations from wall2.$, laid out as column1.$ and column2.$ are (see ReadColumn_results):
    ''' per case three separator lines, then one line per wall in WALLS order.
    ''' </summary>
    Sub ReadWall_results(ByVal ilcaseMax As Integer)
        Try
            Dim lcase(,) As InternalForce_structure = ReadMemberForceFile(PathBRANORIOapp + "\wall1.$", NWALL, ilcaseMax)
            Dim lcomb(,) As InternalForce_structure = ReadMemberForceFile(PathBRANORIOapp + "\wall2.$", NWALL, ilcaseMax)
            For j As Integer = 1 To NWALL
                CopyMemberForces(lcase, j, WALLS(j).InternalForce_lcase, WALLS(j).R_lcase)
                CopyMemberForces(lcomb, j, WALLS(j).InternalForce_lcomb, WALLS(j).R_lcomb)
            Next
        Catch ex As Exception
            Throw New System.SystemException("Error reading walls static results")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the inclined columns' internal forces from columninc1.$ (load cases) and
    ''' columninc2.$ (load combinations), laid out as column1.$ and column2.$ are.
    ''' </summary>
    Sub ReadInclinedColumn_results(ByVal ilcaseMax As Integer)
        Try
            Dim lcase(,) As InternalForce_structure = ReadMemberForceFile(PathBRANORIOapp + "\columninc1.$", NCOL_INCLINED, ilcaseMax)
            Dim lcomb(,) As InternalForce_structure = ReadMemberForceFile(PathBRANORIOapp + "\columninc2.$", NCOL_INCLINED, ilcaseMax)
            For j As Integer = 1 To NCOL_INCLINED
                CopyMemberForces(lcase, j, COLUMNS_INCLINED(j).InternalForce_lcase, COLUMNS_INCLINED(j).R_lcase)
                CopyMemberForces(lcomb, j, COLUMNS_INCLINED(j).InternalForce_lcomb, COLUMNS_INCLINED(j).R_lcomb)
            Next
        Catch ex As Exception
            Throw New System.SystemException("Error reading inclined columns static results")
        End Try
    End Sub

    ''' <summary>
    ''' Forces(case, member) of cases 1 to ilcaseMax from a file laid out as column1.$: fields 2 to 6
    ''' are bottom N, Mx, My, Vx, Vy and fields 7 to 11 the same at the top. Nothing when the file
    ''' is missing or empty.
    ''' </summary>
    Private Function ReadMemberForceFile(ByVal fileName As String, ByVal nMember As Integer, ByVal ilcaseMax As Integer) As InternalForce_structure(,)
        If nMember = 0 OrElse Not File.Exists(fileName) OrElse New FileInfo(fileName).Length = 0 Then Return Nothing
        Dim forces(ilcaseMax, nMember) As InternalForce_structure
        Using sr As New StreamReader(fileName)
            For ilc As Integer = 1 To ilcaseMax
                sr.ReadLine() 'this is line separator
                sr.ReadLine() 'this is line separator
                sr.ReadLine() 'this is line separator
                For j As Integer = 1 To nMember
                    Dim astr() As String = LTrim(sr.ReadLine()).Split(New Char() {","c})
                    With forces(ilc, j)
                        .N_btm = Val(astr(2))
                        .Mx_btm = Val(astr(3))
                        .My_btm = Val(astr(4))
                        .Vx_btm = Val(astr(5))
                        .Vy_btm = Val(astr(6))
                        .N_top = Val(astr(7))
                        .Mx_top = Val(astr(8))
                        .My_top = Val(astr(9))
                        .Vx_top = Val(astr(10))
                        .Vy_top = Val(astr(11))
                    End With
                Next
            Next
        End Using
        Return forces
    End Function

    ''' <summary>
    ''' Stores member j's forces of every case read into its force array, and the bottom axial
    ''' force as its static reaction, as ReadColumn_results does.
    ''' </summary>
    Private Sub CopyMemberForces(ByVal forces(,) As InternalForce_structure, ByVal j As Integer, ByRef memberForces() As InternalForce_structure, ByRef reactions() As ReactionbyType_structure)
        If forces Is Nothing Then Exit Sub
        ReDim Preserve memberForces(LCASE_MAX)
        ReDim Preserve reactions(LCASE_MAX)
        For ilc As Integer = 1 To forces.GetUpperBound(0)
            memberForces(ilc) = forces(ilc, j)
            reactions(ilc).by_static = forces(ilc, j).N_btm
        Next
    End Sub

End Module
