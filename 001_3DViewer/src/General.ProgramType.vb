Partial Module General
    ''' <summary>
    ''' The values of programType: oxst has one slab mesh per level; ox_3d and fb_3d are the
    ''' above-grade ones (columns and walls above and below one slab).
    ''' </summary>
    Enum myProgramType
        oxst = 1
        ox_3d = 2
        fb_3d = 3
    End Enum

    Public Function MinValue(ByVal values As List(Of Single)) As Single
        Return values.Min()
    End Function

    Public Function MaxValue(ByVal values As List(Of Single)) As Single
        Return values.Max()
    End Function
End Module
