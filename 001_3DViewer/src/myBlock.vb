Imports devDept.Eyeshot
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry

''' <summary>
''' A block of the model view with the level, tag and load case that update_visibility and
''' update_color read.
''' </summary>
Class myBlock
    Inherits Block

    ''' <summary>LevelINDEX of the element (0 = top level).</summary>
    Public levelIndex As Integer
    ''' <summary>"void", "ribbed", "pin-pin", "above" or "below".</summary>
    Public Description As String = ""
    ''' <summary>Load case of a load block (1-based).</summary>
    Public loadCaseNo As Integer
End Class

''' <summary>
''' A leader label of the model view with the level and load case that update_visibility reads.
''' </summary>
Class myLeaderAndText
    Inherits LeaderAndText

    Public levelIndex As Integer
    Public loadCaseNo As Integer

    Public Sub New(ByVal position As Point3D, ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal offset As Vector2D)
        MyBase.New(position, text, font, color, offset)
    End Sub
End Class
