' Stand-in for the Eyeshot library, written for this project; this is not the vendor's code.
' The viewport control. It is not a renderer: it paints a flat wireframe of the entities in one
' fixed trimetric-like orthographic view, fitted to the control on every paint, plus the labels
' and a visible legend.

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics

Namespace devDept.Eyeshot

    ''' <summary>
    ''' Each paint turns the visible entities into points in world space, expanding block references
    ''' up to eight levels deep. It projects those points through one fixed orthographic view and
    ''' scales them to fit the client area, leaving out the legend strip. It then draws faces from
    ''' back to front, then edges, labels and legends, in that order. Eyeshot's control renders the
    ''' model through its camera and display-mode settings; no painting code here reads the camera,
    ''' lighting or shadow settings, and DisplayMode is only compared with Wireframe.
    ''' </summary>
    Public Class ViewportLayout
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize

        ' Fixed view: rotate about Z by -35 degrees, then tilt by 30 degrees (orthographic).
        Private Const ViewSpin As Double = -35.0 * Math.PI / 180.0
        Private Const ViewTilt As Double = 30.0 * Math.PI / 180.0
        Private Const FitMargin As Single = 20.0F
        Private Const MaxCoordinate As Double = 1.0E+15
        Private Const MaxBlockDepth As Integer = 8
        Private Const LegendWidth As Integer = 110

        Private ReadOnly _entities As New EntityList()
        Private ReadOnly _blocks As New BlockDictionary()
        Private ReadOnly _labels As New LabelList()
        Private ReadOnly _viewports As New List(Of Viewport)
        Private ReadOnly _legends As New List(Of Legend)
        Private _background As New BackgroundSettings(backgroundStyleType.LinearGradient, Color.FromArgb(245, 245, 245), Color.White, Color.White, 0.75, Nothing)
        Private _camera As New Camera()

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            DoubleBuffered = True
        End Sub

#Region "Properties"

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Entities As EntityList
            Get
                Return _entities
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Blocks As BlockDictionary
            Get
                Return _blocks
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property Labels As LabelList
            Get
                Return _labels
            End Get
        End Property

        Public ReadOnly Property Viewports As List(Of Viewport)
            Get
                Return _viewports
            End Get
        End Property

        ''' <summary>The legends of the first viewport (or of the control itself when it has no viewport).</summary>
        Private ReadOnly Property Legends As List(Of Legend)
            Get
                If _viewports.Count > 0 AndAlso _viewports(0) IsNot Nothing Then Return _viewports(0).Legends
                Return _legends
            End Get
        End Property

        ''' <summary>
        ''' Rendered, Flat, Shaded and PlanarShadowOpacity are only stored here; Eyeshot uses such
        ''' settings to style its rendered, flat and shaded views and planar shadows, but nothing in
        ''' this painter reads them.
        ''' </summary>
        Public Property Rendered As DisplayModeSettingsRendered
        Public Property Flat As New DisplayModeSettingsFlat()
        Public Property Shaded As New DisplayModeSettingsShaded()
        Public Property PlanarShadowOpacity As Double
        Public Property DisplayMode As displayType = displayType.Rendered

        ''' <summary>The background of the first viewport (or of the control itself).</summary>
        Public Property Background As BackgroundSettings
            Get
                If _viewports.Count > 0 AndAlso _viewports(0) IsNot Nothing AndAlso _viewports(0).Background IsNot Nothing Then Return _viewports(0).Background
                Return _background
            End Get
            Set(value As BackgroundSettings)
                If _viewports.Count > 0 AndAlso _viewports(0) IsNot Nothing Then _viewports(0).Background = value Else _background = value
            End Set
        End Property

        ''' <summary>The camera of the first viewport (or of the control itself). Only ProjectionMode
        ''' is kept; the stand-in always paints the same orthographic view.</summary>
        Public Property Camera As Camera
            Get
                If _viewports.Count > 0 AndAlso _viewports(0) IsNot Nothing AndAlso _viewports(0).Camera IsNot Nothing Then Return _viewports(0).Camera
                Return _camera
            End Get
            Set(value As Camera)
                If _viewports.Count > 0 AndAlso _viewports(0) IsNot Nothing Then _viewports(0).Camera = value Else _camera = value
            End Set
        End Property

#End Region

#Region "Methods"

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>
        ''' The body is empty here, unlike Eyeshot, where this call moves the camera's near and far
        ''' clipping planes to fit the scene.
        ''' </summary>
        Public Sub AdjustNearAndFarPlanes()
        End Sub

#End Region

#Region "Painting"

        ''' <summary>One entity to draw, with its points already placed in world coordinates.</summary>
        Private Class DrawItem
            Public Entity As Entity
            Public Points As Point3D()
            Public Color As Color
        End Class

        ''' <summary>Projects a world point to view coordinates (u right, v up, depth away from the viewer).</summary>
        Private Shared Sub Project(p As Point3D, ByRef u As Double, ByRef v As Double, ByRef depth As Double)
            Dim xr = p.X * Math.Cos(ViewSpin) - p.Y * Math.Sin(ViewSpin)
            Dim yr = p.X * Math.Sin(ViewSpin) + p.Y * Math.Cos(ViewSpin)
            u = xr
            v = p.Z * Math.Cos(ViewTilt) + yr * Math.Sin(ViewTilt)
            depth = yr * Math.Cos(ViewTilt) - p.Z * Math.Sin(ViewTilt)
        End Sub

        Private Shared Function Usable(p As Point3D) As Boolean
            If p Is Nothing Then Return False
            For Each c In {p.X, p.Y, p.Z}
                If Double.IsNaN(c) OrElse Double.IsInfinity(c) OrElse Math.Abs(c) > MaxCoordinate Then Return False
            Next
            Return True
        End Function

        Private Shared Function EffectiveColor(e As Entity, parentColor As Color) As Color
            Select Case e.ColorMethod
                Case colorMethodType.byEntity
                    If Not e.Color.IsEmpty Then Return e.Color
                Case colorMethodType.byParent
                    If Not parentColor.IsEmpty Then Return parentColor
            End Select
            Return Color.Gray
        End Function

        ''' <summary>Collects the visible entities (expanding block references) with world-space points.</summary>
        Private Sub Collect(list As IEnumerable(Of Entity), t As Transformation, parentColor As Color, depth As Integer, items As List(Of DrawItem))
            For Each e In list
                If e Is Nothing OrElse Not e.Visible Then Continue For
                Dim color = EffectiveColor(e, parentColor)
                Dim br = TryCast(e, BlockReference)
                If br IsNot Nothing Then
                    If depth >= MaxBlockDepth Then Continue For
                    Dim blk = _blocks(br.BlockName)
                    If blk Is Nothing Then Continue For
                    Dim placement = If(br.Transformation, New Transformation())
                    Dim combined = If(t Is Nothing, placement, t * placement)
                    Collect(blk.Entities, combined, If(e.ColorMethod = colorMethodType.byEntity, e.Color, parentColor), depth + 1, items)
                    Continue For
                End If
                Dim pts = e.GetPoints()
                If pts Is Nothing OrElse pts.Length = 0 Then Continue For
                If t IsNot Nothing Then
                    Dim moved(pts.Length - 1) As Point3D
                    For i = 0 To pts.Length - 1
                        If pts(i) IsNot Nothing Then moved(i) = t.TransformPoint(pts(i))
                    Next
                    pts = moved
                End If
                items.Add(New DrawItem With {.Entity = e, .Points = pts, .Color = color})
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Try
                PaintScene(e.Graphics, ClientRectangle)
            Catch ex As Exception
                ' Painting must never bring the program down; show what went wrong instead.
                e.Graphics.DrawString("Paint error: " & ex.Message, SystemFonts.DefaultFont, Brushes.Red, 4, 4)
            End Try
        End Sub

        ''' <summary>Paints background, entities, labels and legends into the rectangle.</summary>
        Protected Overridable Sub PaintScene(g As System.Drawing.Graphics, bounds As Rectangle)
            If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return
            PaintBackground(g, bounds)
            g.SmoothingMode = SmoothingMode.AntiAlias

            Dim items As New List(Of DrawItem)
            Try
                Collect(_entities, Nothing, Color.Empty, 0, items)
            Catch ex As InvalidOperationException
                ' A collection changed while painting; paint what was gathered.
            End Try

            ' Bounding box of everything visible, in view coordinates.
            Dim minU = Double.MaxValue, maxU = Double.MinValue, minV = Double.MaxValue, maxV = Double.MinValue
            Dim u, v, d As Double
            For Each it In items
                For Each p In it.Points
                    If Not Usable(p) Then Continue For
                    Project(p, u, v, d)
                    minU = Math.Min(minU, u) : maxU = Math.Max(maxU, u)
                    minV = Math.Min(minV, v) : maxV = Math.Max(maxV, v)
                Next
            Next
            For Each lbl In _labels
                If lbl Is Nothing OrElse Not lbl.Visible OrElse Not Usable(lbl.Position) Then Continue For
                Project(lbl.Position, u, v, d)
                minU = Math.Min(minU, u) : maxU = Math.Max(maxU, u)
                minV = Math.Min(minV, v) : maxV = Math.Max(maxV, v)
            Next

            If minU <= maxU Then
                Dim legendRoom = 0
                For Each lg In Legends
                    If lg IsNot Nothing AndAlso lg.Visible Then legendRoom += LegendWidth
                Next
                If legendRoom > bounds.Width / 2 Then legendRoom = 0
                Dim availW = Math.Max(1.0, bounds.Width - legendRoom - 2 * FitMargin)
                Dim availH = Math.Max(1.0, bounds.Height - 2 * FitMargin)
                Dim spanU = maxU - minU, spanV = maxV - minV
                Dim scale As Double
                If spanU <= 0 AndAlso spanV <= 0 Then
                    scale = 1
                ElseIf spanU <= 0 Then
                    scale = availH / spanV
                ElseIf spanV <= 0 Then
                    scale = availW / spanU
                Else
                    scale = Math.Min(availW / spanU, availH / spanV)
                End If
                Dim cu = (minU + maxU) / 2, cv = (minV + maxV) / 2
                Dim cx = bounds.Left + (bounds.Width - legendRoom) / 2.0, cy = bounds.Top + bounds.Height / 2.0
                Dim toScreen As Func(Of Point3D, PointF) =
                    Function(p)
                        Dim pu, pv, pd As Double
                        Project(p, pu, pv, pd)
                        Return New PointF(CSng(cx + (pu - cu) * scale), CSng(cy - (pv - cv) * scale))
                    End Function
                PaintItems(g, items, toScreen)
                PaintLabels(g, toScreen)
            End If
            PaintLegends(g, bounds)
        End Sub

        Private Sub PaintBackground(g As System.Drawing.Graphics, bounds As Rectangle)
            Dim bg = Background
            If bg IsNot Nothing AndAlso bg.Style <> backgroundStyleType.None AndAlso bg.Style <> backgroundStyleType.Solid AndAlso bg.Style <> backgroundStyleType.Image Then
                Using b As New LinearGradientBrush(bounds, bg.Color1, bg.Color2, LinearGradientMode.Vertical)
                    g.FillRectangle(b, bounds)
                End Using
            ElseIf bg IsNot Nothing AndAlso bg.Style = backgroundStyleType.Solid Then
                Using b As New SolidBrush(bg.Color1)
                    g.FillRectangle(b, bounds)
                End Using
            Else
                g.FillRectangle(Brushes.White, bounds)
            End If
        End Sub

        Private Sub PaintItems(g As System.Drawing.Graphics, items As List(Of DrawItem), toScreen As Func(Of Point3D, PointF))
            ' Faces first (farthest first), lightly filled; then all edges on top.
            If DisplayMode <> displayType.Wireframe Then
                Dim faces As New List(Of Face)
                For Each it In items
                    Dim vertexColored = TypeOf it.Entity Is Mesh
                    For Each f In it.Entity.GetFaces()
                        Dim poly(f.Length - 1) As PointF
                        Dim ok = True, depthSum = 0.0, r = 0, gg = 0, b = 0, colored = 0
                        For k = 0 To f.Length - 1
                            Dim idx = f(k)
                            If idx < 0 OrElse idx >= it.Points.Length OrElse Not Usable(it.Points(idx)) Then ok = False : Exit For
                            Dim p = it.Points(idx)
                            Dim pu, pv, pd As Double
                            Project(p, pu, pv, pd)
                            depthSum += pd
                            poly(k) = toScreen(p)
                            Dim rgb = TryCast(p, PointRGB)
                            If rgb IsNot Nothing Then r += rgb.R : gg += rgb.G : b += rgb.B : colored += 1
                        Next
                        If Not ok Then Continue For
                        Dim fill As Color
                        If vertexColored AndAlso colored = f.Length Then
                            ' Per-vertex colours (result contours): the average vertex colour.
                            fill = Color.FromArgb(it.Color.A, r \ colored, gg \ colored, b \ colored)
                        Else
                            fill = Color.FromArgb(CInt(it.Color.A * 0.35), it.Color)
                        End If
                        faces.Add(New Face With {.Depth = depthSum / f.Length, .Polygon = poly, .Fill = fill})
                    Next
                Next
                faces.Sort(Function(a, b) b.Depth.CompareTo(a.Depth))
                For Each f In faces
                    Using br As New SolidBrush(f.Fill)
                        g.FillPolygon(br, f.Polygon)
                    End Using
                Next
            End If

            For Each it In items
                Dim hasVertexColors = TypeOf it.Entity Is Mesh AndAlso it.Points.Length > 0 AndAlso TypeOf it.Points(0) Is PointRGB
                If hasVertexColors AndAlso DisplayMode <> displayType.Wireframe Then Continue For
                Dim width = If(it.Entity.Selected, 2.5F, 1.0F)
                Using pen As New Pen(it.Color, width)
                    For Each s In it.Entity.GetSegments()
                        If s Is Nothing OrElse s.Length < 2 Then Continue For
                        Dim a = s(0), b = s(1)
                        If a < 0 OrElse b < 0 OrElse a >= it.Points.Length OrElse b >= it.Points.Length Then Continue For
                        If Not Usable(it.Points(a)) OrElse Not Usable(it.Points(b)) Then Continue For
                        g.DrawLine(pen, toScreen(it.Points(a)), toScreen(it.Points(b)))
                    Next
                End Using
            Next
        End Sub

        Private Class Face
            Public Depth As Double
            Public Polygon As PointF()
            Public Fill As Color
        End Class

        Private Sub PaintLabels(g As System.Drawing.Graphics, toScreen As Func(Of Point3D, PointF))
            For Each lbl In _labels
                If lbl Is Nothing OrElse Not lbl.Visible OrElse Not Usable(lbl.Position) Then Continue For
                lbl.Draw(g, toScreen(lbl.Position))
            Next
        End Sub

        Private Sub PaintLegends(g As System.Drawing.Graphics, bounds As Rectangle)
            Dim x = bounds.Right - LegendWidth
            For Each lg In Legends
                If lg Is Nothing OrElse Not lg.Visible Then Continue For
                Dim top = bounds.Top + 20
                Using f As New Font("Tahoma", 8.25F), titleFont As New Font("Tahoma", 9.0F, FontStyle.Bold)
                    If Not String.IsNullOrEmpty(lg.Title) Then
                        g.DrawString(lg.Title, titleFont, Brushes.Black, x, top)
                        top += 18
                    End If
                    If Not String.IsNullOrEmpty(lg.Subtitle) Then
                        g.DrawString(lg.Subtitle, f, Brushes.Black, x, top)
                        top += 16
                    End If
                    Dim barH = Math.Max(40, Math.Min(200, bounds.Height - (top - bounds.Top) - 30))
                    Dim bar As New Rectangle(x, top + 6, 18, barH)
                    Using br As New LinearGradientBrush(bar, Color.Red, Color.Blue, LinearGradientMode.Vertical)
                        Dim blend As New ColorBlend()
                        blend.Colors = {Color.Red, Color.Yellow, Color.Lime, Color.Cyan, Color.Blue}
                        blend.Positions = {0.0F, 0.25F, 0.5F, 0.75F, 1.0F}
                        br.InterpolationColors = blend
                        g.FillRectangle(br, bar)
                    End Using
                    g.DrawRectangle(Pens.Black, bar)
                    g.DrawString(lg.Max.ToString("0.###"), f, Brushes.Black, bar.Right + 4, bar.Top - 6)
                    g.DrawString(lg.Min.ToString("0.###"), f, Brushes.Black, bar.Right + 4, bar.Bottom - 8)
                End Using
                x -= LegendWidth
            Next
        End Sub

#End Region

    End Class

End Namespace
