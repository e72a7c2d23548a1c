' Stand-in for the Eyeshot library, written for this project; this is not the vendor's code.
' Drawable entities: lines, polylines, quads, triangles, meshes and block references.

Imports System.Collections.Generic
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports devDept.Geometry

Namespace devDept.Eyeshot.Entities

    Public Enum colorMethodType
        byLayer
        byEntity
        byParent
    End Enum

    ''' <summary>Base of every entity. An entity exposes its points (GetPoints), the line segments
    ''' between them (GetSegments, index pairs into GetPoints) and optional filled faces (GetFaces);
    ''' painting and transforming work on these.</summary>
    Public MustInherit Class Entity
        Public Property Visible As Boolean = True
        Public Property Color As Color = Color.Empty
        Public Property ColorMethod As colorMethodType = colorMethodType.byLayer
        Public Property GroupIndex As Integer
        Public Property Selected As Boolean
        Public Property LayerIndex As Integer
        Public Property LayerName As String
        Public Property EntityData As Object

        ''' <summary>The entity's points (array slots may be Nothing). The same object may appear twice.</summary>
        Public MustOverride Function GetPoints() As Point3D()

        ''' <summary>Line segments to draw, as pairs of indices into GetPoints(). Default: a polyline through all points.</summary>
        Public Overridable Function GetSegments() As List(Of Integer())
            Dim result As New List(Of Integer())
            Dim pts = GetPoints()
            If pts Is Nothing Then Return result
            For i = 0 To pts.Length - 2
                result.Add(New Integer() {i, i + 1})
            Next
            Return result
        End Function

        ''' <summary>Polygons that may be filled, as index lists into GetPoints(). Default: none.</summary>
        Public Overridable Function GetFaces() As List(Of Integer())
            Return New List(Of Integer())
        End Function

        ''' <summary>Applies the transformation to every point of the entity, in place (each point object once).</summary>
        Public Overridable Sub TransformBy(t As Transformation)
            Dim pts = GetPoints()
            If pts Is Nothing Then Return
            Dim done As New HashSet(Of Point3D)(ReferenceComparer.Instance)
            For Each p In pts
                If p IsNot Nothing AndAlso done.Add(p) Then t.Apply(p)
            Next
        End Sub

        ''' <summary>Moves every point of the entity by (dx, dy, dz).</summary>
        Public Overridable Sub Translate(dx As Double, dy As Double, dz As Double)
            TransformBy(Transformation.Translation(dx, dy, dz))
        End Sub

        ''' <summary>Rotates the entity by angle (radians) about the axis through center.</summary>
        Public Overridable Sub Rotate(angle As Double, axis As Vector3D, center As Point3D)
            TransformBy(Transformation.Rotation(angle, axis, center))
        End Sub

        Protected Shared Function CopyPoint(p As Point3D) As Point3D
            If p Is Nothing Then Return Nothing
            Return p.Clone()
        End Function

        Protected Shared Function CopyPoints(pts As Point3D()) As Point3D()
            If pts Is Nothing Then Return New Point3D() {}
            Dim result(pts.Length - 1) As Point3D
            For i = 0 To pts.Length - 1
                result(i) = CopyPoint(pts(i))
            Next
            Return result
        End Function
    End Class

    ''' <summary>Compares points by object identity.</summary>
    Friend NotInheritable Class ReferenceComparer
        Implements IEqualityComparer(Of Point3D)

        Public Shared ReadOnly Instance As New ReferenceComparer()

        Public Overloads Function Equals(a As Point3D, b As Point3D) As Boolean Implements IEqualityComparer(Of Point3D).Equals
            Return a Is b
        End Function

        Public Overloads Function GetHashCode(p As Point3D) As Integer Implements IEqualityComparer(Of Point3D).GetHashCode
            Return RuntimeHelpers.GetHashCode(p)
        End Function
    End Class

    Public Class Line
        Inherits Entity

        Public Property StartPoint As Point3D
        Public Property EndPoint As Point3D

        Public Sub New(p1 As Point3D, p2 As Point3D)
            StartPoint = CopyPoint(p1)
            EndPoint = CopyPoint(p2)
        End Sub

        Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
            StartPoint = New Point3D(x1, y1, z1)
            EndPoint = New Point3D(x2, y2, z2)
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Point3D.Distance(StartPoint, EndPoint)
            End Get
        End Property

        Public Overrides Function GetPoints() As Point3D()
            Return New Point3D() {StartPoint, EndPoint}
        End Function
    End Class

    ''' <summary>An open polyline through its vertices.</summary>
    Public Class LinearPath
        Inherits Entity

        ''' <summary>A public field so callers can ReDim it.</summary>
        Public Vertices As Point3D()

        Public Sub New()
            Vertices = New Point3D() {}
        End Sub

        Public Sub New(points As Point3D())
            Vertices = CopyPoints(points)
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Dim sum = 0.0
                For i = 0 To Vertices.Length - 2
                    If Vertices(i) IsNot Nothing AndAlso Vertices(i + 1) IsNot Nothing Then sum += Point3D.Distance(Vertices(i), Vertices(i + 1))
                Next
                Return sum
            End Get
        End Property

        Public Overrides Function GetPoints() As Point3D()
            Return If(Vertices, New Point3D() {})
        End Function
    End Class

    ''' <summary>A closed four-sided polygon p1-p2-p3-p4.</summary>
    Public Class Quad
        Inherits Entity

        Public Vertices As Point3D()

        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D, p4 As Point3D)
            Vertices = New Point3D() {CopyPoint(p1), CopyPoint(p2), CopyPoint(p3), CopyPoint(p4)}
        End Sub

        Public Overrides Function GetPoints() As Point3D()
            Return Vertices
        End Function

        Public Overrides Function GetSegments() As List(Of Integer())
            Return ClosedLoop(Vertices.Length)
        End Function

        Public Overrides Function GetFaces() As List(Of Integer())
            Return New List(Of Integer()) From {New Integer() {0, 1, 2, 3}}
        End Function

        Friend Shared Function ClosedLoop(n As Integer) As List(Of Integer())
            Dim result As New List(Of Integer())
            For i = 0 To n - 1
                result.Add(New Integer() {i, (i + 1) Mod n})
            Next
            Return result
        End Function
    End Class

    Public Class Triangle
        Inherits Entity

        Public Vertices As Point3D()

        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D)
            Vertices = New Point3D() {CopyPoint(p1), CopyPoint(p2), CopyPoint(p3)}
        End Sub

        Public Overrides Function GetPoints() As Point3D()
            Return Vertices
        End Function

        Public Overrides Function GetSegments() As List(Of Integer())
            Return Quad.ClosedLoop(Vertices.Length)
        End Function

        Public Overrides Function GetFaces() As List(Of Integer())
            Return New List(Of Integer()) From {New Integer() {0, 1, 2}}
        End Function
    End Class

    ''' <summary>A triangle mesh: a vertex array and triangles indexing into it.</summary>
    Public Class Mesh
        Inherits Entity

        Public Enum natureType
            Plain
            ColorPlain
            Smooth
            RichPlain
        End Enum

        Public Enum normalAveragingType
            None
            Averaged
        End Enum

        ''' <summary>Public fields so callers can ReDim them or assign whole arrays.</summary>
        Public Vertices As Point3D()
        Public Triangles As IndexTriangle()

        Public Property Nature As natureType
        Public Property NormalAveragingMode As normalAveragingType

        Public Sub New()
            Me.New(natureType.Plain)
        End Sub

        Public Sub New(nature As natureType)
            Me.Nature = nature
            Vertices = New Point3D() {}
            Triangles = New IndexTriangle() {}
        End Sub

        ''' <summary>Reverses the winding of every triangle (swaps its second and third index).</summary>
        Public Sub FlipNormal()
            If Triangles Is Nothing Then Return
            For Each t In Triangles
                If t Is Nothing Then Continue For
                Dim tmp = t.V2
                t.V2 = t.V3
                t.V3 = tmp
            Next
        End Sub

        Public Overrides Function GetPoints() As Point3D()
            Return If(Vertices, New Point3D() {})
        End Function

        ''' <summary>Each distinct triangle edge once.</summary>
        Public Overrides Function GetSegments() As List(Of Integer())
            Dim result As New List(Of Integer())
            If Triangles Is Nothing Then Return result
            Dim seen As New HashSet(Of Long)
            For Each t In Triangles
                If t Is Nothing Then Continue For
                Dim idx = {t.V1, t.V2, t.V3}
                For k = 0 To 2
                    Dim a = idx(k), b = idx((k + 1) Mod 3)
                    Dim key = (CLng(Math.Min(a, b)) << 32) Or (CLng(Math.Max(a, b)) And &HFFFFFFFFL)
                    If seen.Add(key) Then result.Add(New Integer() {a, b})
                Next
            Next
            Return result
        End Function

        Public Overrides Function GetFaces() As List(Of Integer())
            Dim result As New List(Of Integer())
            If Triangles Is Nothing Then Return result
            For Each t In Triangles
                If t IsNot Nothing Then result.Add(New Integer() {t.V1, t.V2, t.V3})
            Next
            Return result
        End Function

        ''' <summary>Triangulates a planar polygon by ear clipping. Mesh vertex j is a copy of outline
        ''' point j; a closing point equal to the first one is dropped. Works for clockwise and
        ''' counter-clockwise outlines; the triangles are wound counter-clockwise about the plane normal.</summary>
        Public Shared Function CreatePlanar(plane As Plane, outline As Point3D(), nature As natureType) As Mesh
            Dim mesh As New Mesh(nature)
            If outline Is Nothing Then Return mesh
            Dim n = outline.Length
            For i = 0 To n - 1
                If outline(i) Is Nothing Then Throw New ArgumentException("Outline point " & i & " is Nothing.", NameOf(outline))
            Next
            If n >= 2 AndAlso SamePoint(outline(0), outline(n - 1)) Then n -= 1

            Dim verts(n - 1) As Point3D
            For i = 0 To n - 1
                verts(i) = outline(i).Clone()
            Next
            mesh.Vertices = verts
            If n < 3 Then Return mesh

            Dim pl = plane
            If pl Is Nothing OrElse Not pl.IsValid Then pl = New Plane(verts(0), NewellNormal(verts))

            Dim u(n - 1) As Double, v(n - 1) As Double
            Dim minU = Double.MaxValue, maxU = Double.MinValue, minV = Double.MaxValue, maxV = Double.MinValue
            For i = 0 To n - 1
                pl.ToPlane(verts(i), u(i), v(i))
                minU = Math.Min(minU, u(i)) : maxU = Math.Max(maxU, u(i))
                minV = Math.Min(minV, v(i)) : maxV = Math.Max(maxV, v(i))
            Next
            Dim size = Math.Max(maxU - minU, maxV - minV)
            Dim eps = 1.0E-12 * size * size

            ' Orientation of the outline in the plane: +1 counter-clockwise, -1 clockwise.
            Dim area = 0.0
            For i = 0 To n - 1
                Dim j = (i + 1) Mod n
                area += u(i) * v(j) - u(j) * v(i)
            Next
            Dim orient = If(area < 0, -1.0, 1.0)

            Dim tris As New List(Of IndexTriangle)
            Dim ring As New List(Of Integer)
            For i = 0 To n - 1
                ring.Add(i)
            Next

            Dim cross As Func(Of Integer, Integer, Integer, Double) =
                Function(a, b, c) ((u(b) - u(a)) * (v(c) - v(a)) - (v(b) - v(a)) * (u(c) - u(a))) * orient

            While ring.Count > 3
                Dim c = ring.Count
                Dim clipped = -1
                For i = 0 To c - 1
                    Dim a = ring((i + c - 1) Mod c), b = ring(i), d = ring((i + 1) Mod c)
                    If cross(a, b, d) <= eps Then Continue For
                    Dim isEar = True
                    For Each p In ring
                        If p = a OrElse p = b OrElse p = d Then Continue For
                        If SameUV(u, v, p, a) OrElse SameUV(u, v, p, b) OrElse SameUV(u, v, p, d) Then Continue For
                        If cross(a, b, p) >= -eps AndAlso cross(b, d, p) >= -eps AndAlso cross(d, a, p) >= -eps Then
                            isEar = False
                            Exit For
                        End If
                    Next
                    If isEar Then
                        clipped = i
                        Exit For
                    End If
                Next
                If clipped < 0 Then
                    ' No proper ear (collinear or degenerate corners): clip the flattest corner.
                    Dim best = Double.MaxValue
                    For i = 0 To c - 1
                        Dim w = Math.Abs(cross(ring((i + c - 1) Mod c), ring(i), ring((i + 1) Mod c)))
                        If w < best Then best = w : clipped = i
                    Next
                End If
                Dim ta = ring((clipped + c - 1) Mod c), tb = ring(clipped), td = ring((clipped + 1) Mod c)
                tris.Add(MakeTriangle(ta, tb, td, orient, nature))
                ring.RemoveAt(clipped)
            End While
            tris.Add(MakeTriangle(ring(0), ring(1), ring(2), orient, nature))
            mesh.Triangles = tris.ToArray()
            Return mesh
        End Function

        Private Shared Function MakeTriangle(a As Integer, b As Integer, c As Integer, orient As Double, nature As natureType) As IndexTriangle
            If orient < 0 Then
                Dim tmp = b : b = c : c = tmp
            End If
            If nature = natureType.Smooth Then Return New SmoothTriangle(a, b, c)
            Return New IndexTriangle(a, b, c)
        End Function

        Private Shared Function SameUV(u As Double(), v As Double(), i As Integer, j As Integer) As Boolean
            Return u(i) = u(j) AndAlso v(i) = v(j)
        End Function

        Private Shared Function SamePoint(a As Point3D, b As Point3D) As Boolean
            If a Is b Then Return True
            Dim scale = 1.0 + Math.Max(Math.Abs(a.X), Math.Max(Math.Abs(a.Y), Math.Abs(a.Z)))
            Dim tol = 1.0E-9 * scale
            Return Math.Abs(a.X - b.X) <= tol AndAlso Math.Abs(a.Y - b.Y) <= tol AndAlso Math.Abs(a.Z - b.Z) <= tol
        End Function

        Private Shared Function NewellNormal(pts As Point3D()) As Vector3D
            Dim nx = 0.0, ny = 0.0, nz = 0.0
            For i = 0 To pts.Length - 1
                Dim p = pts(i), q = pts((i + 1) Mod pts.Length)
                nx += (p.Y - q.Y) * (p.Z + q.Z)
                ny += (p.Z - q.Z) * (p.X + q.X)
                nz += (p.X - q.X) * (p.Y + q.Y)
            Next
            Return New Vector3D(nx, ny, nz)
        End Function
    End Class

    ''' <summary>Curves; the program only intersects lines with it.</summary>
    Public Class CompositeCurve

        ''' <summary>Intersection of the two infinite lines through l1 and l2, both projected onto
        ''' the plane. Returns False (and leaves inters) when they are parallel or degenerate.
        ''' When the plane is degenerate (built from collinear points) the lines are intersected in
        ''' 3D (midpoint of the closest approach).</summary>
        Public Shared Function IntersectionLineLine(l1 As Line, l2 As Line, plane As Plane, ByRef inters As Point3D) As Boolean
            If l1 Is Nothing OrElse l2 Is Nothing Then Return False
            If plane IsNot Nothing AndAlso plane.IsValid Then
                Dim ax, ay, bx, by, cx, cy, dx, dy As Double
                plane.ToPlane(l1.StartPoint, ax, ay)
                plane.ToPlane(l1.EndPoint, bx, by)
                plane.ToPlane(l2.StartPoint, cx, cy)
                plane.ToPlane(l2.EndPoint, dx, dy)
                Dim rx = bx - ax, ry = by - ay, sx = dx - cx, sy = dy - cy
                Dim den = rx * sy - ry * sx
                Dim lr = Math.Sqrt(rx * rx + ry * ry), ls = Math.Sqrt(sx * sx + sy * sy)
                If lr = 0 OrElse ls = 0 OrElse Math.Abs(den) <= 1.0E-10 * lr * ls Then Return False
                Dim t = ((cx - ax) * sy - (cy - ay) * sx) / den
                inters = plane.PointAt(ax + t * rx, ay + t * ry)
                Return True
            End If
            ' 3D closest approach of P = p + t r and Q = q + s d.
            Dim p = l1.StartPoint, q = l2.StartPoint
            Dim r = New Vector3D(l1.StartPoint, l1.EndPoint), d = New Vector3D(l2.StartPoint, l2.EndPoint)
            Dim w = New Vector3D(q, p)
            Dim a = Vector3D.Dot(r, r), b = Vector3D.Dot(r, d), c = Vector3D.Dot(d, d)
            Dim e = Vector3D.Dot(r, w), f = Vector3D.Dot(d, w)
            Dim denom = a * c - b * b
            If a = 0 OrElse c = 0 OrElse Math.Abs(denom) <= 1.0E-20 * a * c Then Return False
            Dim tt = (b * f - c * e) / denom
            Dim ss = (a * f - b * e) / denom
            inters = New Point3D((p.X + tt * r.X + q.X + ss * d.X) / 2, (p.Y + tt * r.Y + q.Y + ss * d.Y) / 2, (p.Z + tt * r.Z + q.Z + ss * d.Z) / 2)
            Return True
        End Function
    End Class

    ''' <summary>An instance of a named block, placed by a transformation. Its geometry is the
    ''' block's entities (looked up by the ViewportLayout that draws it).</summary>
    Public Class BlockReference
        Inherits Entity

        Public Property BlockName As String
        Public Property Transformation As Transformation

        Public Sub New(blockName As String)
            Me.New(New Transformation(), blockName)
        End Sub

        Public Sub New(t As Transformation, blockName As String)
            Transformation = If(t, New Transformation())
            Me.BlockName = blockName
        End Sub

        Public Overrides Function GetPoints() As Point3D()
            Return New Point3D() {}
        End Function

        ''' <summary>Composes the transformation with the reference's placement.</summary>
        Public Overrides Sub TransformBy(t As Transformation)
            Transformation = t * Transformation
        End Sub
    End Class

End Namespace
