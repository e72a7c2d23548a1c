' Checks whether the column and wall stage files in the PathBRANORIOapp folder still describe the
' current model. Each file starts with a header line whose third comma field is the record count.
' Two more lines follow, then one record per member whose first field indexes COLUMNS or WALLS.
' The function returns True only when each needed file exists, each count equals NCOL or NWALL,
' and every stored level and coordinate matches the model within ZERO. Any mismatch, read error or
' bad field gives False.
Imports System.Math
Imports System.IO
Imports C1.Win.C1InputPanel
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports devDept.Eyeshot.Labels
Imports devDept.Serialization
Imports C1.Win.C1SplitContainer

Partial Module FileIO

    ''' <summary>
    ''' The result starts as True and is set to False on each failed check, so every Exit Function
    ''' below leaves it False.
    ''' </summary>
    Public Function isColumnWallLoadHistoryDone() As Boolean
        'Load Column and Wall history data
        isColumnWallLoadHistoryDone = True
        ' With no columns and no walls there is no history to match, so the result is False.
        If NCOL = 0 And NWALL = 0 Then
            isColumnWallLoadHistoryDone = False
        Else
            If NCOL > 0 Then
                If Not File.Exists(PathBRANORIOapp + "\column_stages.$") Then
                    isColumnWallLoadHistoryDone = False
                    Exit Function
                End If
            End If
            If NWALL > 0 Then
                If Not File.Exists(PathBRANORIOapp + "\wall_stages.$") Then
                    isColumnWallLoadHistoryDone = False
                    Exit Function
                End If
            End If
            Dim infile As StreamReader = Nothing

            'Columns Load and Stage History
            Dim tempstr As String
            Dim cont() As String
            Dim i As Integer, j As Integer, KK As Integer
            ' A model without columns (or walls) may lack their stage file (see the checks above);
            ' a stage file that is there is compared with the model.
            If File.Exists(PathBRANORIOapp + "\column_stages.$") Then
                infile = New StreamReader(PathBRANORIOapp + "\column_stages.$")
                ' Exit Function inside this Try still runs Finally, so the reader is closed on
                ' every path out.
                Try
                    tempstr = LTrim(infile.ReadLine)
                    cont = tempstr.Split(",")
                    ' The header's third field holds the record count; a value of 12 passes only
                    ' when NCOL is 12.
                    If NCOL <> Val(LTrim(cont(2))) Then
                        isColumnWallLoadHistoryDone = False
                        Exit Function
                    End If
                    ' The two lines after the header are not checked, so records start on the
                    ' fourth line.
                    infile.ReadLine()
                    infile.ReadLine()
                    ' The loop bound is evaluated once at loop entry, so reusing cont for each
                    ' record below does not change the count.
                    For KK = 1 To Val(cont(2))
                        tempstr = LTrim(infile.ReadLine)
                        cont = tempstr.Split(",")
                        ' Record fields are index, level, x and y. A record "3, 2, 10.5, 4" passes
                        ' only if COLUMNS(3) has LevelINDEX 2, x 10.5 and y 4, each differing by
                        ' no more than ZERO.
                        If Abs(COLUMNS(Val(LTrim(cont(0)))).LevelINDEX - Val(LTrim(cont(1)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                        If Abs(COLUMNS(Val(LTrim(cont(0)))).x - Val(LTrim(cont(2)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                        If Abs(COLUMNS(Val(LTrim(cont(0)))).y - Val(LTrim(cont(3)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                    Next
                Catch ex As Exception
                    ' A short file, a missing field or an index outside COLUMNS raises an
                    ' exception that lands here and counts as a mismatch.
                    isColumnWallLoadHistoryDone = False
                    Exit Function
                Finally
                    infile.Close()
                End Try
            End If

            'Walls Load and Stage History
            If File.Exists(PathBRANORIOapp + "\wall_stages.$") Then
                infile = Nothing
                infile = New StreamReader(PathBRANORIOapp + "\wall_stages.$")
                Try
                    tempstr = LTrim(infile.ReadLine)
                    cont = tempstr.Split(",")
                    If NWALL <> Val(LTrim(cont(2))) Then
                        isColumnWallLoadHistoryDone = False
                        Exit Function
                    End If
                    infile.ReadLine()
                    infile.ReadLine()
                    For j = 1 To Val(cont(2))
                        tempstr = LTrim(infile.ReadLine)
                        cont = tempstr.Split(",")
                        ' Wall records carry index, level and both end points x1, y1, x2 and y2,
                        ' checked with the same ZERO tolerance.
                        If Abs(WALLS(Val(LTrim(cont(0)))).LevelINDEX - Val(LTrim(cont(1)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                        If Abs(WALLS(Val(LTrim(cont(0)))).x1 - Val(LTrim(cont(2)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                        If Abs(WALLS(Val(LTrim(cont(0)))).y1 - Val(LTrim(cont(3)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                        If Abs(WALLS(Val(LTrim(cont(0)))).x2 - Val(LTrim(cont(4)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                        If Abs(WALLS(Val(LTrim(cont(0)))).y2 - Val(LTrim(cont(5)))) > ZERO Then
                            isColumnWallLoadHistoryDone = False
                            Exit Function
                        End If
                    Next
                Catch ex As Exception
                    isColumnWallLoadHistoryDone = False
                    Exit Function
                Finally
                    infile.Close()
                End Try
            End If

            ' This is reached only after every stage file that exists has passed all its checks.
            isColumnWallLoadHistoryDone = True
        End If
    End Function

End Module
