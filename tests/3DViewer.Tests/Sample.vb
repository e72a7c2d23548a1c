Imports System.Reflection
Imports _3D_Viewer.My

''' <summary>Opens the main form on an input folder (the sample by default), as the start does.</summary>
Module Sample
    Public ReadOnly Folder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "001_3DViewer", "sample"))
    ''' <summary>The second sample folder (programType 3, tendons).</summary>
    Public ReadOnly FolderPT As String = Path.Combine(Path.GetDirectoryName(Folder), "sample_pt")

    ''' <summary>A new temporary input folder holding only these files of the sample (or of from).</summary>
    Public Function CopyOf(ByVal names As String(), Optional ByVal from As String = Nothing) As String
        Dim target = Path.Combine(Path.GetTempPath(), "3dview_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(target)
        For Each name In names
            File.Copy(Path.Combine(If(from, Folder), name), Path.Combine(target, name))
        Next
        Return target
    End Function

    ''' <summary>A new main form (the default instance) shown, so its Load has run.</summary>
    Public Function OpenForm(Optional ByVal inputFolder As String = Nothing) As Form_EyeShot3D
        MyProject.Forms.Form_EyeShot3D = Nothing
        General.PathBRANORIOapp = If(inputFolder, Folder)
        Dim form As Form_EyeShot3D = MyProject.Forms.Form_EyeShot3D
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Calls one of the form's private routines.</summary>
    Public Function CallForm(ByVal form As Form_EyeShot3D, ByVal name As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = GetType(Form_EyeShot3D).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return m.Invoke(form, args)
    End Function

    ''' <summary>A private field of the form.</summary>
    Public Function FormField(ByVal form As Form_EyeShot3D, ByVal name As String) As Object
        Return GetType(Form_EyeShot3D).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    ''' <summary>The block of that name and whether all its entities are visible.</summary>
    Public Function BlockShown(ByVal form As Form_EyeShot3D, ByVal name As String) As Boolean
        Return form.Viewport1.Blocks(name).Entities.Cast(Of devDept.Eyeshot.Entities.Entity).All(Function(e) e.Visible)
    End Function
End Module
