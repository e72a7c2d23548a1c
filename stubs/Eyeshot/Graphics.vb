' Stand-in for the Eyeshot library, written for this project; this is not the vendor's code.
' Display settings and enumerations of the devDept.Graphics namespace.

Imports System.Drawing

Namespace devDept.Graphics

    Public Enum backgroundStyleType
        None
        Solid
        LinearGradient
        CubicGradient
        Image
    End Enum

    Public Enum projectionType
        Perspective
        Orthographic
    End Enum

    Public Enum shadowType
        None
        Planar
        Realistic
    End Enum

    Public Enum realisticShadowQualityType
        Low
        Medium
        High
    End Enum

    ''' <summary>Background of a viewport. The stand-in paints a vertical gradient from Color1 (top)
    ''' to Color2 (bottom) when Style is a gradient, Color1 when Solid, and white otherwise.</summary>
    Public Class BackgroundSettings
        Public Property Style As backgroundStyleType
        Public Property Color1 As Color = Color.White
        Public Property Color2 As Color = Color.White
        Public Property Color3 As Color = Color.White
        Public Property Amount As Double
        Public Property Tag As Object

        Public Sub New()
        End Sub

        Public Sub New(style As backgroundStyleType, color1 As Color, color2 As Color, color3 As Color, amount As Double, tag As Object)
            Me.Style = style
            Me.Color1 = color1
            Me.Color2 = color2
            Me.Color3 = color3
            Me.Amount = amount
            Me.Tag = tag
        End Sub
    End Class

End Namespace
