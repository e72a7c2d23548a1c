' Stand-in for the Eyeshot library, written for this project; this is not the vendor's code.
' Screen-space text labels anchored at 3D points.

Imports System.Drawing
Imports devDept.Geometry

Namespace devDept.Eyeshot.Labels

    ''' <summary>Base of all labels: text drawn at the screen projection of a 3D position.</summary>
    Public MustInherit Class Label
        Public Property Visible As Boolean = True
        Public Property Position As Point3D
        Public Property Text As String = ""
        Public Property Font As Font
        Public Property Color As Color = Color.Black
        ''' <summary>Which point of the text box sits at the anchor (e.g. BottomCenter: the text is above it).</summary>
        Public Property TextAlign As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property Fill As Boolean
        Public Property FillColor As Color = Color.White

        Protected Sub New()
        End Sub

        Protected Sub New(position As Point3D, text As String, font As Font, color As Color)
            Me.Position = position
            Me.Text = text
            Me.Font = font
            Me.Color = color
        End Sub

        ''' <summary>Paints the label; anchor is the projected Position in control pixels.</summary>
        Protected Friend Overridable Sub Draw(g As System.Drawing.Graphics, anchor As PointF)
            DrawText(g, anchor)
        End Sub

        ''' <summary>Draws Text (with its Fill box if Fill) so that the TextAlign point of the box is at anchor.</summary>
        Protected Sub DrawText(g As System.Drawing.Graphics, anchor As PointF)
            If String.IsNullOrEmpty(Text) Then Return
            Dim f = If(Font, SystemFonts.DefaultFont)
            Dim size = g.MeasureString(Text, f)
            size.Width += 0.15F * f.Size * 2
            Dim x = anchor.X, y = anchor.Y
            Select Case TextAlign
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    x -= size.Width / 2
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    x -= size.Width
            End Select
            Select Case TextAlign
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                    y -= size.Height / 2
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    y -= size.Height
            End Select
            If Fill Then
                ' A little padding: some MeasureString implementations come out slightly short.
                Using b As New SolidBrush(FillColor)
                    g.FillRectangle(b, x - 2, y, size.Width + 4, size.Height)
                End Using
            End If
            Using b As New SolidBrush(Color)
                g.DrawString(Text, f, b, x, y)
            End Using
        End Sub
    End Class

    ''' <summary>Plain text at a 3D position.</summary>
    Public Class TextOnly
        Inherits Label

        Public Sub New(position As Point3D, text As String, font As Font, color As Color)
            MyBase.New(position, text, font, color)
        End Sub

        Public Sub New(position As Point3D, text As String, font As Font, color As Color, alignment As ContentAlignment)
            MyBase.New(position, text, font, color)
            TextAlign = alignment
        End Sub
    End Class

    ''' <summary>Text at the end of a short leader line starting at a 3D position.
    ''' Offset is in pixels, X to the right and Y upwards.</summary>
    Public Class LeaderAndText
        Inherits Label

        Public Property Offset As Vector2D

        Public Sub New(position As Point3D, text As String, font As Font, color As Color, offset As Vector2D)
            MyBase.New(position, text, font, color)
            Me.Offset = If(offset, New Vector2D(0, 0))
            TextAlign = ContentAlignment.BottomLeft
        End Sub

        Protected Friend Overrides Sub Draw(g As System.Drawing.Graphics, anchor As PointF)
            Dim endPt = New PointF(CSng(anchor.X + Offset.X), CSng(anchor.Y - Offset.Y))
            If Offset.X <> 0 OrElse Offset.Y <> 0 Then
                Using p As New Pen(If(Fill, FillColor, Color))
                    g.DrawLine(p, anchor, endPt)
                End Using
            End If
            DrawText(g, endPt)
        End Sub
    End Class

End Namespace
