''' <summary>
''' 2D vector arithmetic on PointF, used by Numerics.intersect2D_Segments.
''' </summary>
Class MathUtil
    Public Function Subtract(ByVal a As PointF, ByVal b As PointF) As PointF
        Return New PointF(a.X - b.X, a.Y - b.Y)
    End Function

    Public Function Add(ByVal a As PointF, ByVal b As PointF) As PointF
        Return New PointF(a.X + b.X, a.Y + b.Y)
    End Function

    ''' <summary>The perp product (2D cross product) a.X * b.Y - a.Y * b.X.</summary>
    Public Function Perp(ByVal a As PointF, ByVal b As PointF) As Single
        Return a.X * b.Y - a.Y * b.X
    End Function

    Public Function Dot(ByVal a As PointF, ByVal b As PointF) As Single
        Return a.X * b.X + a.Y * b.Y
    End Function

    Public Function Multiply(ByVal s As Single, ByVal a As PointF) As PointF
        Return New PointF(s * a.X, s * a.Y)
    End Function
End Class
