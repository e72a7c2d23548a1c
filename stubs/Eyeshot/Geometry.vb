' Stand-in for the Eyeshot library, written for this project; this is not the vendor's code.
' Basic geometry types: points, vectors, planes, triangles and 4x4 transformations.

Imports System.Drawing
Imports System.Globalization

Namespace devDept.Geometry

    ''' <summary>A point in 3D space. A class, so a variable of this type can be Nothing.</summary>
    Public Class Point3D
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        ''' <summary>Euclidean distance between two points.</summary>
        Public Shared Function Distance(a As Point3D, b As Point3D) As Double
            Dim dx = b.X - a.X
            Dim dy = b.Y - a.Y
            Dim dz = b.Z - a.Z
            Return Math.Sqrt(dx * dx + dy * dy + dz * dz)
        End Function

        ''' <summary>A new point with the same coordinates (and the same colour for a PointRGB).</summary>
        Public Overridable Function Clone() As Point3D
            Return New Point3D(X, Y, Z)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}", X, Y, Z)
        End Function
    End Class

    ''' <summary>A point that carries a colour (used for per-vertex mesh colouring).</summary>
    Public Class PointRGB
        Inherits Point3D

        Public Property R As Byte
        Public Property G As Byte
        Public Property B As Byte

        Public Sub New()
        End Sub

        Public Sub New(x As Single, y As Single, z As Single, r As Byte, g As Byte, b As Byte)
            MyBase.New(x, y, z)
            Me.R = r
            Me.G = g
            Me.B = b
        End Sub

        Public Sub New(x As Double, y As Double, z As Double, r As Byte, g As Byte, b As Byte)
            MyBase.New(x, y, z)
            Me.R = r
            Me.G = g
            Me.B = b
        End Sub

        Public Property Color As Color
            Get
                Return Color.FromArgb(R, G, B)
            End Get
            Set(value As Color)
                R = value.R
                G = value.G
                B = value.B
            End Set
        End Property

        Public Overrides Function Clone() As Point3D
            Return New PointRGB(X, Y, Z, R, G, B)
        End Function
    End Class

    Public Class Vector3D
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        ''' <summary>The vector from one point to another (toPoint - fromPoint).</summary>
        Public Sub New(fromPoint As Point3D, toPoint As Point3D)
            X = toPoint.X - fromPoint.X
            Y = toPoint.Y - fromPoint.Y
            Z = toPoint.Z - fromPoint.Z
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        ''' <summary>Scales the vector to unit length; returns False (and leaves it) when it is zero.</summary>
        Public Function Normalize() As Boolean
            Dim l = Length
            If l = 0 OrElse Double.IsNaN(l) OrElse Double.IsInfinity(l) Then Return False
            X /= l
            Y /= l
            Z /= l
            Return True
        End Function

        Public Shared Function Dot(a As Vector3D, b As Vector3D) As Double
            Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
        End Function

        Public Shared Function Cross(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}", X, Y, Z)
        End Function
    End Class

    Public Class Vector2D
        Public Property X As Double
        Public Property Y As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    Public Class Quaternion
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Property W As Double

        Public Sub New()
            W = 1
        End Sub

        Public Sub New(x As Double, y As Double, z As Double, w As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
            Me.W = w
        End Sub
    End Class

    ''' <summary>A plane given by an origin, a unit normal and two unit in-plane axes.</summary>
    Public Class Plane
        Public Property Origin As Point3D
        Public Property Normal As Vector3D
        Public Property AxisX As Vector3D
        Public Property AxisY As Vector3D

        ''' <summary>The XY plane through the world origin (a new object each time, so callers cannot change a shared one).</summary>
        Public Shared ReadOnly Property XY As Plane
            Get
                Return New Plane(New Point3D(0, 0, 0), New Vector3D(1, 0, 0), New Vector3D(0, 1, 0), New Vector3D(0, 0, 1))
            End Get
        End Property

        Private Sub New(origin As Point3D, axisX As Vector3D, axisY As Vector3D, normal As Vector3D)
            Me.Origin = origin
            Me.AxisX = axisX
            Me.AxisY = axisY
            Me.Normal = normal
        End Sub

        ''' <summary>The plane through origin with the given normal.</summary>
        Public Sub New(origin As Point3D, normal As Vector3D)
            Me.Origin = New Point3D(origin.X, origin.Y, origin.Z)
            Dim n = New Vector3D(normal.X, normal.Y, normal.Z)
            If Not n.Normalize() Then n = New Vector3D(0, 0, 1)
            Me.Normal = n
            ' In-plane X axis: world X (or world Y when the normal is close to X) made orthogonal to the normal.
            Dim helper = If(Math.Abs(n.X) < 0.9, New Vector3D(1, 0, 0), New Vector3D(0, 1, 0))
            Dim d = Vector3D.Dot(helper, n)
            Dim ax = New Vector3D(helper.X - d * n.X, helper.Y - d * n.Y, helper.Z - d * n.Z)
            ax.Normalize()
            Dim ay = Vector3D.Cross(n, ax)
            ay.Normalize()
            Me.AxisX = ax
            Me.AxisY = ay
        End Sub

        ''' <summary>The plane through three points: origin p1, X axis towards p2, normal (p2-p1)x(p3-p1).
        ''' When the points are collinear the normal is left as the zero vector (IsValid = False).</summary>
        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D)
            Origin = New Point3D(p1.X, p1.Y, p1.Z)
            Dim u = New Vector3D(p1, p2)
            Dim v = New Vector3D(p1, p3)
            Dim n = Vector3D.Cross(u, v)
            Dim scale = u.Length * v.Length
            If scale > 0 AndAlso n.Length > 1.0E-12 * scale AndAlso n.Normalize() Then
                u.Normalize()
                Normal = n
                AxisX = u
                AxisY = Vector3D.Cross(n, u)
                AxisY.Normalize()
            Else
                Normal = New Vector3D(0, 0, 0)
                AxisX = New Vector3D(0, 0, 0)
                AxisY = New Vector3D(0, 0, 0)
            End If
        End Sub

        ''' <summary>False when the plane was built from collinear points.</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Normal IsNot Nothing AndAlso Normal.Length > 0.5
            End Get
        End Property

        ''' <summary>In-plane coordinates (u along AxisX, v along AxisY) of the point's projection.</summary>
        Public Sub ToPlane(p As Point3D, ByRef u As Double, ByRef v As Double)
            Dim dx = p.X - Origin.X, dy = p.Y - Origin.Y, dz = p.Z - Origin.Z
            u = dx * AxisX.X + dy * AxisX.Y + dz * AxisX.Z
            v = dx * AxisY.X + dy * AxisY.Y + dz * AxisY.Z
        End Sub

        ''' <summary>The 3D point at in-plane coordinates (u, v).</summary>
        Public Function PointAt(u As Double, v As Double) As Point3D
            Return New Point3D(Origin.X + u * AxisX.X + v * AxisY.X,
                               Origin.Y + u * AxisX.Y + v * AxisY.Y,
                               Origin.Z + u * AxisX.Z + v * AxisY.Z)
        End Function
    End Class

    ''' <summary>A triangle given by three indices into a vertex array.</summary>
    Public Class IndexTriangle
        Public Property V1 As Integer
        Public Property V2 As Integer
        Public Property V3 As Integer

        Public Sub New()
        End Sub

        Public Sub New(v1 As Integer, v2 As Integer, v3 As Integer)
            Me.V1 = v1
            Me.V2 = v2
            Me.V3 = v3
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0}, {1}, {2}", V1, V2, V3)
        End Function
    End Class

    Public Class SmoothTriangle
        Inherits IndexTriangle

        Public Sub New()
        End Sub

        Public Sub New(v1 As Integer, v2 As Integer, v3 As Integer)
            MyBase.New(v1, v2, v3)
        End Sub
    End Class

    ''' <summary>A 4x4 affine transformation acting on column vectors (p' = M * p).</summary>
    Public Class Transformation
        Private ReadOnly m(3, 3) As Double

        ''' <summary>A new identity transformation.</summary>
        Public Sub New()
            Identity()
        End Sub

        ''' <summary>Resets the matrix to the identity.</summary>
        Public Sub Identity()
            For r = 0 To 3
                For c = 0 To 3
                    m(r, c) = If(r = c, 1.0, 0.0)
                Next
            Next
        End Sub

        Default Public Property Item(row As Integer, col As Integer) As Double
            Get
                Return m(row, col)
            End Get
            Set(value As Double)
                m(row, col) = value
            End Set
        End Property

        Public Shared Function Translation(dx As Double, dy As Double, dz As Double) As Transformation
            Dim t As New Transformation()
            t(0, 3) = dx
            t(1, 3) = dy
            t(2, 3) = dz
            Return t
        End Function

        ''' <summary>Rotation by angle (radians, right-hand rule) about the axis through center (Rodrigues' formula).
        ''' A zero axis gives the identity.</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3D, center As Point3D) As Transformation
            Dim t As New Transformation()
            Dim k = New Vector3D(axis.X, axis.Y, axis.Z)
            If Not k.Normalize() Then Return t
            Dim c = Math.Cos(angle), s = Math.Sin(angle), v = 1 - c
            Dim x = k.X, y = k.Y, z = k.Z
            t(0, 0) = c + x * x * v : t(0, 1) = x * y * v - z * s : t(0, 2) = x * z * v + y * s
            t(1, 0) = y * x * v + z * s : t(1, 1) = c + y * y * v : t(1, 2) = y * z * v - x * s
            t(2, 0) = z * x * v - y * s : t(2, 1) = z * y * v + x * s : t(2, 2) = c + z * z * v
            ' Keep the centre fixed: p' = R (p - c) + c.
            Dim cx = If(center Is Nothing, 0.0, center.X)
            Dim cy = If(center Is Nothing, 0.0, center.Y)
            Dim cz = If(center Is Nothing, 0.0, center.Z)
            For r = 0 To 2
                t(r, 3) = (If(r = 0, cx, If(r = 1, cy, cz))) - (t(r, 0) * cx + t(r, 1) * cy + t(r, 2) * cz)
            Next
            Return t
        End Function

        ''' <summary>The product a * b (apply b first, then a).</summary>
        Public Shared Operator *(a As Transformation, b As Transformation) As Transformation
            Dim t As New Transformation()
            For r = 0 To 3
                For c = 0 To 3
                    Dim sum = 0.0
                    For k = 0 To 3
                        sum += a(r, k) * b(k, c)
                    Next
                    t(r, c) = sum
                Next
            Next
            Return t
        End Operator

        ''' <summary>Transforms a point into a new point (a PointRGB keeps its colour).</summary>
        Public Function TransformPoint(p As Point3D) As Point3D
            Dim q = p.Clone()
            Apply(q)
            Return q
        End Function

        ''' <summary>Transforms the given point in place.</summary>
        Public Sub Apply(p As Point3D)
            Dim x = p.X, y = p.Y, z = p.Z
            Dim w = m(3, 0) * x + m(3, 1) * y + m(3, 2) * z + m(3, 3)
            If w = 0 Then w = 1
            p.X = (m(0, 0) * x + m(0, 1) * y + m(0, 2) * z + m(0, 3)) / w
            p.Y = (m(1, 0) * x + m(1, 1) * y + m(1, 2) * z + m(1, 3)) / w
            p.Z = (m(2, 0) * x + m(2, 1) * y + m(2, 2) * z + m(2, 3)) / w
        End Sub
    End Class

End Namespace
