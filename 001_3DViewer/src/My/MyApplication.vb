' Runs at application startup to read the command-line arguments, derive the working and
' VirtualStore folder paths, and check the input files before choosing the main form. The first
' argument selects the view mode and the optional second one gives PathBRANORIOapp. With no
' arguments, programType becomes 4 and the input-file check is skipped. Paths are set first
' because the version header and the existence checks both read from PathBRANORIOapp.
Namespace My

    Partial Friend Class MyApplication
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim ParameterStr As String
            Dim ArgsStr As String() = Environment.GetCommandLineArgs()
            Dim newversion As String

            'default
            ParameterStr = ""

            If ArgsStr.Length > 1 Then
                '--------------------------------------RECEIVE PARAMETERS FROM BRANORIO.exe--------------------------
                ParameterStr = Trim(ArgsStr(1))
                If ArgsStr.Length > 2 Then PathBRANORIOapp = ArgsStr(2)
            Else
                '--------------------------->NO RECEIVED PARAMETER FILE OR PATH -------------------- 
                programType = 4
            End If

            ' In Visual Basic, comparing a String to Nothing with = is the same as comparing it to
            ' "", so both tests catch a missing second argument.
            If PathBRANORIOapp = "" Or PathBRANORIOapp = Nothing Then
                'Default Windows 7 BRANORIO path
                PathBRANORIOapp = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

                ' The path needs at least two backslashes. For example, C:\A\B\C with program
                ' folder D:\P\Q\ gives PathBRANORIO C:\A\B\, VirtualStore C:\A\VirtualStore\ and
                ' Path_VirtualProgramFolder C:\A\VirtualStore\P\Q\.
                Dim index As Integer = PathBRANORIOapp.LastIndexOf("\")
                PathBRANORIO = PathBRANORIOapp.Substring(0, index) + "\"
                Dim VirtualStore As String = PathBRANORIO.Substring(0, PathBRANORIO.Length - 1)
                Dim inx As Integer = VirtualStore.LastIndexOf("\")
                VirtualStore = VirtualStore.Substring(0, inx) + "\VirtualStore\"

                Dim programBase As String = AppDomain.CurrentDomain.BaseDirectory
                Dim programfolder As String = programBase.Replace(System.IO.Path.GetPathRoot(programBase), "")
                Path_VirtualProgramFolder = VirtualStore + programfolder
            Else
                ' The supplied path gets the same derivation as the default. For example, C:\X\Y\Z
                ' gives PathBRANORIO C:\X\Y\ and VirtualStore C:\X\VirtualStore\.
                Dim index As Integer = PathBRANORIOapp.LastIndexOf("\")
                PathBRANORIO = PathBRANORIOapp.Substring(0, index) + "\"
                Dim VirtualStore As String = PathBRANORIO.Substring(0, PathBRANORIO.Length - 1)
                Dim inx As Integer = VirtualStore.LastIndexOf("\")
                VirtualStore = VirtualStore.Substring(0, inx) + "\VirtualStore\"


                Dim programBase As String = AppDomain.CurrentDomain.BaseDirectory
                Dim programfolder As String = programBase.Replace(System.IO.Path.GetPathRoot(programBase), "")
                Path_VirtualProgramFolder = VirtualStore + programfolder
            End If


            BranorioNewVersion = False
            ' The header is read before the existence check below. It comes from the same
            ' temporarybackup.$ file that the check requires.
            newversion = FileIO.GetFileHeader(PathBRANORIOapp + "\temporarybackup.$")
            If newversion <> "" Then
                ' Only these three headers set BranorioNewVersion. Any other header leaves it
                ' False.
                If newversion = "SLB" OrElse newversion = "PTD" OrElse newversion = "RCB" Then
                    BranorioNewVersion = True
                End If
            End If


            '--------------------------->NO ERROR -------------------- 

            If programType <> 4 Then
                ' Both files must exist. If either one is absent, a message is shown and the
                ' process ends with exit code 1 before any form is created.
                If Not IO.File.Exists(PathBRANORIOapp + "\temporarybackup.$") Or Not IO.File.Exists(PathBRANORIOapp + "\3dViewParam.$") Then

                    MsgBox("Input file is missing. Cannot show 3D View", , "3DView")
                    Environment.Exit(1)
                End If
            End If


            'end start section
            ShowInternalForcesDiagram = False
            ' Every case opens Form_EyeShot3D. Only "3" also turns on the internal-forces diagram,
            ' since the flag is reset to False just above.
            Select Case ParameterStr
                Case "3"
                    ShowInternalForcesDiagram = True
                    My.Application.MainForm = Form_EyeShot3D
                Case "2"
                    My.Application.MainForm = Form_EyeShot3D
                Case "1"
                    My.Application.MainForm = Form_EyeShot3D
                Case Else
                    My.Application.MainForm = Form_EyeShot3D
            End Select

            Form_EyeShot3D.Label13.Text = "Version date: 20/01/2022"
        End Sub

    End Class
End Namespace
