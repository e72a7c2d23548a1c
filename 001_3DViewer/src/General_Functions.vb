Imports System.Math
Partial Module General


#Region "Structures"

#Region "Vecor3"

    Partial Structure Vector3
        Implements IComparable
        Implements IFormattable
#Region "Fields"
#End Region
#Region "Operator Overloads"
        Public Shared Operator +(ByVal v1 As Vector3, ByVal v2 As Vector3) As Vector3
            Return New Vector3(v1.X + v2.X, v1.Y + v2.Y, v1.Z + v2.Z)
        End Operator
        Public Shared Operator -(ByVal v1 As Vector3, ByVal v2 As Vector3) As Vector3
            Return New Vector3(v1.X - v2.X, v1.Y - v2.Y, v1.Z - v2.Z)
        End Operator
        Public Shared Operator *(ByVal v1 As Vector3, ByVal s2 As Double) As Vector3
            Return New Vector3(v1.X * s2, v1.Y * s2, v1.Z * s2)
        End Operator
        Public Shared Operator *(ByVal s1 As Double, ByVal v2 As Vector3) As Vector3
            Return v2 * s1
        End Operator
        Public Shared Operator /(ByVal v1 As Vector3, ByVal s2 As Double) As Vector3
            Return New Vector3(v1.X / s2, v1.Y / s2, v1.Z / s2)
        End Operator
        Public Shared Operator -(ByVal v1 As Vector3) As Vector3
            Return New Vector3(-v1.X, -v1.Y, -v1.Z)
        End Operator
        Public Shared Operator +(ByVal v1 As Vector3) As Vector3
            Return New Vector3(v1.X, v1.Y, v1.Z)
        End Operator
        ''' <summary>
        ''' Ordering compares squared magnitudes only, so two different vectors of equal length are
        ''' neither less nor greater than each other, yet they are still unequal under the =
        ''' operator below.
        ''' </summary>
        Public Shared Operator <(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            Return v1.SumComponentSqrs() < v2.SumComponentSqrs()
        End Operator
        Public Shared Operator >(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            Return v1.SumComponentSqrs() > v2.SumComponentSqrs()
        End Operator
        Public Shared Operator <=(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            Return v1.SumComponentSqrs() <= v2.SumComponentSqrs()
        End Operator
        Public Shared Operator >=(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            Return v1.SumComponentSqrs() >= v2.SumComponentSqrs()
        End Operator
        ''' <summary>
        ''' Each component may differ by no more than Double.Epsilon, the smallest positive Double,
        ''' so in practice only identical components compare equal. GetHashCode relies on this.
        ''' </summary>
        Public Shared Operator =(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            If Math.Abs(v1.X - v2.X) <= Double.Epsilon AndAlso _
               Math.Abs(v1.Y - v2.Y) <= Double.Epsilon AndAlso _
               Math.Abs(v1.Z - v2.Z) <= Double.Epsilon Then Return True
            Return False
        End Operator
        Public Shared Operator <>(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            Return Not v1 = v2
        End Operator
#End Region
#Region "Public Methods"
#Region "Product Management"
        ''' <summary>
        ''' Right-handed: (1,0,0) cross (0,1,0) gives (0,0,1). Swapping the arguments negates the
        ''' result.
        ''' </summary>
        Public Shared Function CrossProduct(ByVal v1 As Vector3, ByVal v2 As Vector3) As Vector3
            Return New Vector3( _
            v1.Y * v2.Z - v1.Z * v2.Y, _
            v1.Z * v2.X - v1.X * v2.Z, _
            v1.X * v2.Y - v1.Y * v2.X)
        End Function
        Public Function CrossProduct(ByVal other As Vector3) As Vector3
            Return CrossProduct(Me, other)
        End Function
        Public Shared Function DotProduct(ByVal v1 As Vector3, ByVal v2 As Vector3) As Double
            Return v1.X * v2.X + v1.Y * v2.Y + v1.Z * v2.Z
        End Function
        Public Function DotProduct(ByVal other As Vector3) As Double
            Return DotProduct(Me, other)
        End Function
        ''' <summary>
        ''' Signed volume of the parallelepiped spanned by the three vectors. The unit axes in order
        ''' give 1, and any two parallel vectors give 0.
        ''' </summary>
        Public Shared Function MixedProduct(ByVal v1 As Vector3, ByVal v2 As Vector3, ByVal v3 As Vector3) As Double
            Return DotProduct(CrossProduct(v1, v2), v3)
        End Function
        Public Function MixedProduct(ByVal other_v1 As Vector3, ByVal other_v2 As Vector3) As Double
            Return DotProduct(CrossProduct(Me, other_v1), other_v2)
        End Function
#End Region
#Region "Vector Interpolation and Normalization"
        ''' <summary>
        ''' Throws for the zero vector rather than returning NaN components. Angle inherits this, so
        ''' it throws if either argument is zero.
        ''' </summary>
        Public Shared Function Normalize(ByVal v1 As Vector3) As Vector3
            If v1.Magnitude = 0 Then Throw New DivideByZeroException("Can not normalize a vector when it's magnitude is zero")
            Dim fFactor As Double = 1.0F / v1.Magnitude
            Normalize = New Vector3(v1.X * fFactor, v1.Y * fFactor, v1.Z * fFactor)
        End Function
        ''' <summary>
        ''' Control 0 gives v1 and control 1 gives v2. For example, 0.25 between (0,0,0) and (4,8,0)
        ''' gives (1,2,0). Without extrapolation, values outside 0 to 1 throw.
        ''' </summary>
        Public Shared Function Interpolate(ByVal v1 As Vector3, ByVal v2 As Vector3, ByVal control As Double, ByVal allowExtrapolation As Boolean) As Vector3
            If Not allowExtrapolation AndAlso (control > 1 OrElse control < 0) Then Throw New ArgumentOutOfRangeException("control", control, "Control parameter must be a value between 0 & 1" & vbLf & "The argument provided has a value of " & control)
            Return New Vector3(v1.X * (1F - control) + v2.X * control, v1.Y * (1F - control) + v2.Y * control, v1.Z * (1F - control) + v2.Z * control)
        End Function
        Public Shared Function Interpolate(ByVal v1 As Vector3, ByVal v2 As Vector3, ByVal control As Double) As Vector3
            Return Interpolate(v1, v2, control, False)
        End Function
        Public Function Interpolate(ByVal other As Vector3, ByVal control As Double) As Vector3
            Return Interpolate(Me, other, control)
        End Function
        Public Function Interpolate(ByVal other As Vector3, ByVal control As Double, ByVal allowExtrapolation As Boolean) As Vector3
            Return Interpolate(Me, other, control, allowExtrapolation)
        End Function
#End Region
#Region "Distance and Rotational Management"
        ''' <summary>
        ''' For example, the distance from (0,0,0) to (1,2,2) is 3.
        ''' </summary>
        Public Shared Function Distance(ByVal v1 As Vector3, ByVal v2 As Vector3) As Double
            Return Math.Sqrt((v1.X - v2.X) * (v1.X - v2.X) + (v1.Y - v2.Y) * (v1.Y - v2.Y) + (v1.Z - v2.Z) * (v1.Z - v2.Z))
        End Function
        Public Function Distance(ByVal other As Vector3) As Double
            Return Distance(Me, other)
        End Function
        Public Shared Function Angle(ByVal v1 As Vector3, ByVal v2 As Vector3) As Double
            Return Math.Acos(Normalize(v1).DotProduct(Normalize(v2)))
        End Function
        Public Function Angle(ByVal other As Vector3) As Double
            Return Angle(Me, other)
        End Function

        ''' <summary>
        ''' When the lengths are equal, v1 is returned even if the vectors differ.
        ''' </summary>
        Public Shared Function Max(ByVal v1 As Vector3, ByVal v2 As Vector3) As Vector3
            If v1 >= v2 Then Return v1
            Return v2
        End Function
        Public Function Max(ByVal other As Vector3) As Vector3
            Return Max(Me, other)
        End Function
        ''' <summary>
        ''' When the lengths are equal, v1 is returned even if the vectors differ.
        ''' </summary>
        Public Shared Function Min(ByVal v1 As Vector3, ByVal v2 As Vector3) As Vector3
            If v1 <= v2 Then Return v1
            Return v2
        End Function
        Public Function Min(ByVal other As Vector3) As Vector3
            Return Min(Me, other)
        End Function
        ''' <summary>
        ''' Sin and Cos take radians, so the value named degree is used as radians. Yaw turns about
        ''' the Y axis and leaves Y unchanged.
        ''' </summary>
        Public Shared Function Yaw(ByVal v1 As Vector3, ByVal degree As Double) As Vector3
            Dim _x As Double = v1.Z * Sin(degree) + v1.X * Cos(degree)
            Dim _y As Double = v1.Y
            Dim _z As Double = v1.Z * Cos(degree) - v1.X * Sin(degree)
            Return New Vector3(_x, _y, _z)
        End Function
        ''' <summary>
        ''' Turns about the X axis and leaves X unchanged. The angle is in radians, as in Yaw.
        ''' </summary>
        Public Shared Function Pitch(ByVal v1 As Vector3, ByVal degree As Double) As Vector3
            Dim _x As Double = v1.X
            Dim _y As Double = v1.Y * Cos(degree) - v1.Z * Sin(degree)
            Dim _z As Double = v1.Y * Sin(degree) + v1.Z * Cos(degree)
            Return New Vector3(_x, _y, _z)
        End Function
        ''' <summary>
        ''' Turns about the Z axis. For example, Roll((1,0,0), Pi / 2) gives (0,1,0) up to rounding.
        ''' </summary>
        Public Shared Function Roll(ByVal v1 As Vector3, ByVal degree As Double) As Vector3
            Dim _x As Double = v1.X * Cos(degree) - v1.Y * Sin(degree)
            Dim _y As Double = v1.X * Sin(degree) + v1.Y * Cos(degree)
            Dim _z As Double = v1.Z
            Return New Vector3(_x, _y, _z)
        End Function
#End Region
#Region "Vector Arithmetics"
        Public Shared Function Abs(ByVal v1 As Vector3) As Double
            Return v1.Magnitude
        End Function
        Public Function Abs() As Double
            Return Me.Magnitude
        End Function
        Public Shared Function SumComponents(ByVal v1 As Vector3) As Double
            Return v1.X + v1.Y + v1.Z
        End Function
        Public Function SumComponents() As Double
            Return SumComponents(Me)
        End Function
        ''' <summary>
        ''' Squared magnitude without a square root, used by the ordering operators. (1,2,2) gives
        ''' 9.
        ''' </summary>
        Public Shared Function SumComponentSqrs(ByVal v1 As Vector3) As Double
            Return SqrComponents(v1).SumComponents
        End Function
        Public Function SumComponentSqrs() As Double
            Return SumComponentSqrs(Me)
        End Function
        Public Shared Function PowComponents(ByVal v1 As Vector3, ByVal power As Double) As Vector3
            Return New Vector3(Pow(v1.X, power), Pow(v1.Y, power), Pow(v1.Z, power))
        End Function
        Public Shared Function SqrtComponents(ByVal v1 As Vector3) As Vector3
            Return New Vector3(Sqrt(v1.X), Sqrt(v1.Y), Sqrt(v1.Z))
        End Function
        Public Shared Function SqrComponents(ByVal v1 As Vector3) As Vector3
            Return New Vector3(v1.X * v1.X, v1.Y * v1.Y, v1.Z * v1.Z)
        End Function
#End Region
#Region "General Function Overridings"
#Region "String formatting and presentation"
        Public Overrides Function ToString() As String
            Return ToString(Nothing, Nothing)
        End Function
        Public Function ToVerbString() As String
            ' The &= below treats this initial Nothing as an empty string.
            ToVerbString = Nothing
            If Me.IsUnitVector Then
                ToVerbString &= "Unit vector composing of "
            Else
                ToVerbString &= "Positional vector composing of  "
            End If
            ToVerbString &= String.Format("( x={0}, y={1}, z={2} )", X, Y, Z)
            ToVerbString &= " of magnitude " & Magnitude
        End Function
        ''' <summary>
        ''' A format starting with x, y or z returns only that component, and the rest of the string
        ''' is its numeric format, so "x0.00" gives X to two places. Any other format is applied
        ''' whole to all three components.
        ''' </summary>
        Public Overloads Function ToString(ByVal format As String, ByVal formatProvider As IFormatProvider) As String Implements IFormattable.ToString
            If format Is Nothing OrElse format = "" Then Return String.Format("({0}, {1}, {2})", X, Y, Z)

            Dim _formatcharacter As Char = format(0)
            Dim _formatOption As String = Nothing
            If format.Length > 1 Then _formatOption = format.Substring(1)
            Select Case _formatcharacter
                Case "x"c
                    Return X.ToString(_formatOption, formatProvider)
                Case "y"c
                    Return Y.ToString(_formatOption, formatProvider)
                Case "z"c
                    Return Z.ToString(_formatOption, formatProvider)
                Case Else
                    Return String.Format("({0}, {1}, {2})", X.ToString(format, formatProvider), Y.ToString(format, formatProvider), Z.ToString(format, formatProvider))
            End Select
        End Function
#End Region
#Region "Comparing and Equality Management"
        ''' <summary>
        ''' Hashes the sum of the components, so (1.5, 2.5, 3) hashes to 7. Mod keeps the value
        ''' inside the Integer range before the implicit conversion. Vectors that compare equal have
        ''' identical components, so they hash alike.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Truncate((X + Y + Z) Mod Int32.MaxValue)
        End Function
        Public Overrides Function Equals(ByVal other As Object) As Boolean
            If Not TypeOf other Is Vector3 Then Return False
            Return DirectCast(other, Vector3) = Me
        End Function
        Public Overloads Function Equals(ByVal other As Vector3) As Boolean
            Return other = Me
        End Function
        ''' <summary>
        ''' Returns 0 for any two vectors of the same length, for example (3,0,0) and (0,3,0), even
        ''' though Equals reports them as different. Sorting with this orders by length only.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As Vector3) As Integer
            If Me < other Then Return -1
            If Me > other Then Return 1
            Return 0
        End Function
        Public Overloads Function CompareTo(ByVal other As Object) As Integer Implements IComparable.CompareTo
            If TypeOf other Is Vector3 Then Return CompareTo(DirectCast(other, Vector3))
            ' A Nothing argument fails at other.GetType with a NullReferenceException before this
            ' ArgumentException is built.
            Throw New ArgumentException("Cannot compare a Vector3 to a non-Vector3" & vbLf & "The argument provided is a type of " & other.GetType.ToString, "other")
        End Function
#End Region
#End Region

#Region "Vector Comparison Functions"
        ''' <summary>
        ''' The magnitude must equal 1 to within Double.Epsilon, so in practice it must be exactly
        ''' 1.
        ''' </summary>
        Public Shared Function IsUnitVector(ByVal v1 As Vector3) As Boolean
            Return Math.Abs(v1.Magnitude - 1) <= Double.Epsilon
        End Function
        Public Function IsUnitVector() As Boolean
            Return IsUnitVector(Me)
        End Function
        ''' <summary>
        ''' A zero dot product, a face seen edge-on, does not count as a back face.
        ''' </summary>
        Public Shared Function IsBackFace(ByVal normal As Vector3, ByVal lineOfSight As Vector3) As Boolean
            Return normal.DotProduct(lineOfSight) < 0
        End Function
        Public Function IsBackFace(ByVal lineOfSight As Vector3) As Boolean
            Return IsBackFace(Me, lineOfSight)
        End Function
        ''' <summary>
        ''' Only an exactly zero dot product counts.
        ''' </summary>
        Public Shared Function IsPerpendicular(ByVal v1 As Vector3, ByVal v2 As Vector3) As Boolean
            Return v1.DotProduct(v2) = 0.0
        End Function
        Public Function IsPerpendicular(ByVal other As Vector3) As Boolean
            Return IsPerpendicular(Me, other)
        End Function
#End Region
#End Region
    End Structure

#End Region

#Region "Vector3 custom"
    Partial Structure Vector3
#Region "Fields"
#Region "Code Model at a glance"

        ''' <summary>
        ''' Indexes 0, 1 and 2 map to X, Y and Z. Any other index throws ArgumentException rather
        ''' than IndexOutOfRangeException. Setting a value on a copy of the structure, such as an
        ''' element read from a List, changes only that copy.
        ''' </summary>
        Default Public Property Item(ByVal index As Int32) As Double
            Get
                Select Case index
                    Case 0
                        Return Me.X
                    Case 1
                        Return Me.Y
                    Case 2
                        Return Me.Z
                    Case Else
                        Throw New ArgumentException("Array must contain exactly three components , (x,y,z)", "index")
                End Select
            End Get
            Set(ByVal value As Double)
                Select Case index
                    Case 0
                        Me.X = value
                    Case 1
                        Me.Y = value
                    Case 2
                        Me.Z = value
                    Case Else
                        Throw New ArgumentException("Array must contain exactly three components , (x,y,z)", "index")
                End Select
            End Set
        End Property
#End Region

#End Region

    End Structure

#End Region

#Region "BrandLocality_Structure"
    Structure BrandLocality_Structure

        Dim programName As String
        Dim programName_short As String
        Dim programDescription As String
        Dim companyNameLocation As String
        Dim supportPhone As String
        Dim supportEmail As String
        Dim website As String
        Dim website2 As String
        Dim companyName_Short As String
        Dim programName_executable As String

        Sub InitializeValue()

            programName = "R/C Building"
            programName_short = "R/C Building"
            programName_executable = "rc building"
            website = "http://vendor.example"
            website2 = "www.vendor.example"
            supportEmail = "info@vendor.example"
            companyNameLocation = "Vendor Company"
            companyName_Short = "Vendor Company"

            ' The defaults above stay in force unless brand.1st exists and its first line reads as
            ' 1. Read errors are swallowed, and Val gives 0 for text that is not a number, so
            ' either case keeps the defaults. supportPhone and programDescription stay Nothing
            ' unless the alternate branding applies, and website2 is never changed here.
            If System.IO.File.Exists(PathBRANORIOapp & "\brand.1st") Then
                Dim pluginid As Integer
                pluginid = 0
                Try
                    Using fileReader = New System.IO.StreamReader(PathBRANORIOapp & "\brand.1st")
                        pluginid = Val(fileReader.ReadLine())
                    End Using
                Catch ex As Exception
                End Try
                If pluginid = 1 Then
                    programName = "Partner SAGA-B"
                    programName_short = "SAGA-B"
                    programName_executable = "saga-b"
                    website = "http://www.partner.example"
                    supportEmail = "support@partner.example"
                    supportPhone = "555-0100"
                    companyNameLocation = "Partner Research Centre, Sample City"
                    companyName_Short = "Partner"
                    programDescription = "Structural Analysis General Approach for Buildings"

                End If
            End If

        End Sub

    End Structure
#End Region

#Region "Line_Structure"
    Structure Line_Structure
        Dim x1, y1 As Single
        Dim x2, y2 As Single
        Dim nTem As Integer     'so luong cac duong tam, nam trong linehas nay
        Dim temList() As Integer  'danh sach duong tam

        ''' <summary>
        ''' Straight distance from x1, y1 to x2, y2.
        ''' </summary>
        Function length() As Single
            Dim leng As Single
            leng = get_distance_two_points(Me.x1, y1, x2, y2)
            Return leng
        End Function

        ''' <summary>
        ''' The point is tested against a four-corner polygon built from the segment and iedgeD. The
        ''' corner arrays are filled from index 1 with slot 0 unused, matching ncorner 4.
        ''' </summary>
        Function pointIn(ByVal x0 As Single, ByVal y0 As Single, ByVal iedgeD As Single) As Boolean
            pointIn = False
            Dim closedLine As ClosedLine_Structure

            closedLine = New ClosedLine_Structure
            With closedLine

                .ncorner = 4
                ReDim .x(4)     '4 đinh
                ReDim .y(4)
                Dim xNode1, xNode2, xNode3, xNode4 As Single
                Dim yNode1, yNode2, yNode3, yNode4 As Single
                Dim lengthDuct As Single
                lengthDuct = Me.length

                node_bw_2pointsY(x1, y1, x2, y2, -iedgeD, iedgeD, xNode1, yNode1)
                node_bw_2pointsY(x1, y1, x2, y2, lengthDuct, iedgeD, xNode2, yNode2)
                node_bw_2pointsY(x1, y1, x2, y2, lengthDuct, -iedgeD, xNode3, yNode3)
                node_bw_2pointsY(x1, y1, x2, y2, -iedgeD, -iedgeD, xNode4, yNode4)
                .x(1) = xNode1
                .y(1) = yNode1
                .x(2) = xNode2
                .y(2) = yNode2
                .x(3) = xNode3
                .y(3) = yNode3
                .x(4) = xNode4
                .y(4) = yNode4
                If .PointInside(x0, y0, 1) Then
                    pointIn = True
                End If
            End With


            Return pointIn
        End Function

    End Structure
#End Region

#Region "Structure PointF"
    Structure pointF_structure : Implements IComparable
        Public p As PointF
        Public distance As Single
        Public temp1 As Integer
        Public label As String

        ''' <summary>
        ''' Orders by distance alone, so sorting puts the nearest point first. An argument of
        ''' another type fails the CType conversion.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim temp As pointF_structure = CType(obj, pointF_structure)
            Return distance.CompareTo(temp.distance)
        End Function
    End Structure
#End Region

#Region "Bracing_Structure"
    Structure Bracing_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim x1, y1 As Single
        Dim x2, y2 As Single
        Dim LevelINDEX As Integer
        Dim Area As Single
        Dim FloorsAbove As Integer
        Dim LastIsAvailable As Boolean
        Dim labelHwd As Integer
        Dim mark As Integer
        Dim EyeShotProfile() As devDept.Geometry.Point3D
        Sub GetMidPoint(ByRef xc As Single, ByRef yc As Single)
            xc = (x1 + x2) / 2
            yc = (y1 + y2) / 2
        End Sub
    End Structure
#End Region

#Region "Tendon_Structure"
    Structure Tendon_Structure
        Dim Hwd As Integer  'handle cua duong tam
        Dim label As String     'tai 2 dau mut cang
        Dim x1, y1 As Single
        Dim x2, y2 As Single
        Dim Type As Integer '1:normal tendon,  0: couple tendon, -1: chose tendon
        Dim FirstEnd As TendonEndType   'de trong, cap, tuong, cot, cong son
        Dim SecondEnd As TendonEndType   'de trong, cap, tuong, cot, cong son
        Dim JackingForce As JackingForcePercentage  'jacking force
        Dim StrandSize As StrandSize
        Dim NStrands As Integer     'Number of strands   
        Dim DuctDepth As Single
        Dim FrictionCoeff As Single
        Dim WobbleFactor As Single
        Dim WedgeDraw As Single
        Dim AnchorageLoss As Single
        Dim DuctEccentricity As Single
        Dim labelHwd As Integer     'handle cua label

        Dim GroupNumber As Integer  'Group number without duplication
        Dim isCurveTendon As Boolean
        Dim isFlatProfileTendon As Boolean     'This is not drape tendon but it is not zero

        Dim ncorner As Integer      'duong banh
        Dim x(), y() As Single     'duong cong
        Dim EachCornerInfo() As Integer
        Dim EyeShotProfile() As PointF
        Dim NIntersection As Integer
        Dim Intersection_X(), Intersection_Y() As Single
        Dim IntersectionTendonNo() As Integer
        Dim isShown As Boolean
        Dim Ncontrolpoint As Integer    'number of controlpoints
        Dim nspan As Integer
        Dim isReverseProfile As Integer     'neu x(i>x(i-1), profile quay nguoc chieu mui ten 2nd end
        Dim controlpoint() As ControlPoint_Structure

        '************************************** not neccessary
        Dim isFirstSpanSpecial As Integer   'spanThe
        Dim isLastSpanSpecial As Integer
        Dim SlabZoneAlong As String
        Dim InsideOrIntersectWithSelectedSlabZone As Integer    'trong khoang cac slabzone vua duoc chon
        '************************************** not neccessary *************************************

        Dim NSupport As Integer
        Dim Supports() As SupportInfo_Structure
        Dim NSupport_NoDuplicate As Integer     'also checked whether it is inside slabzone or not
        Dim Supports_NoDuplicate() As PointF
        Dim nDetailPointCoverTooSmall As Integer    'phuc vu viec noi voi label duoc ve tu dau. ji check gia tri nay va noi voi label
        Dim DetailPointCoverTooSmall_shape() As Integer
        Dim firstspanTurned As Integer 'twist the first split portion of the split drape/special tendon up to increase eccentricity in the first span to reduce the deflection
        Dim lastspanTurned As Integer
        Dim NnodalPoint As Integer
        Dim nodalPoints() As nodalPoint_Structure
        Dim Hwd_end As String
        Dim lineloadLength As Single

        Dim Npoints_cut As Integer
        Dim points_cut() As PointsCut_Structure

        ''' <summary>
        ''' Cut points are read from index 1 and in ascending x. A position exactly at a cut's x
        ''' already counts as past that cut. Example: NStrands 5, with points_cut(1) at x 3 removing
        ''' 2 and points_cut(2) at x 7 removing 1, gives 5 at xx 2, 3 at xx 5 and 2 at xx 8. A
        ''' position off the tendon gives 99999.
        ''' </summary>
        Function Get_NStrands_Remaining(ByVal xx As Single)

            Get_NStrands_Remaining = 0
            If xx < 0.0! Or xx > length() Then Return 99999
            Select Case Npoints_cut
                Case 0
                    Get_NStrands_Remaining = NStrands
                Case 1
                    If xx >= 0.0! And xx < points_cut(1).x Then
                        Get_NStrands_Remaining = NStrands
                    Else
                        Get_NStrands_Remaining = NStrands - points_cut(1).NStrands
                    End If
                Case 2
                    If xx >= 0.0! And xx < points_cut(1).x Then
                        Get_NStrands_Remaining = NStrands
                    ElseIf xx >= points_cut(1).x And xx < points_cut(2).x Then
                        Get_NStrands_Remaining = NStrands - points_cut(1).NStrands
                    Else
                        Get_NStrands_Remaining = NStrands - points_cut(1).NStrands - points_cut(2).NStrands
                    End If
            End Select

        End Function

        'find the point di from the beginning of the profile
        Sub GetPointOnLineXY(ByVal dis As Single, ByRef xout As Single, ByRef yout As Single)
            Dim distance1 As Single
            Dim i, j1 As Integer
            Dim xx1, yy1 As Single
            Dim xx2, yy2 As Single
            Dim lenn As Single


            ' Segments are walked in corner order while their lengths are summed. The first
            ' segment whose span holds dis places the point at dis minus the length already
            ' walked, measured from that segment's start corner. The ZERO tolerance lets a dis
            ' equal to the full length land on the last segment. Example: with corners (0,0),
            ' (3,0), (3,4), a dis of 5 lands on the second segment at offset 2. If dis is negative
            ' or beyond the end, xout and yout keep the values passed in.
            distance1 = 0.0
            For i = 1 To Me.ncorner - 1
                j1 = 0
                xx1 = Me.x(i)
                yy1 = Me.y(i)
                xx2 = Me.x(i + 1)
                yy2 = Me.y(i + 1)
                lenn = get_distance_two_points(xx1, yy1, xx2, yy2)
                If dis >= distance1 And (dis < (distance1 + lenn) Or Math.Abs(dis - distance1 - lenn) <= ZERO) Then
                    node_bw_2points(xx1, yy1, xx2, yy2, dis - distance1, xout, yout)
                    Exit Sub
                End If

                distance1 = distance1 + lenn
            Next
        End Sub

        ''' <summary>
        ''' Sums the polyline from x(1), y(1) to x(ncorner), y(ncorner); slot 0 is not used. With
        ''' fewer than two corners the result is 0. Example: corners (0,0), (3,0), (3,4) give 7.
        ''' </summary>
        Function length() As Single
            Dim tong As Single
            Dim ii As Integer
            tong = 0.0
            For ii = 1 To Me.ncorner - 1
                tong = tong + get_distance_two_points(Me.x(ii), Me.y(ii), x(ii + 1), y(ii + 1))
            Next
            Return tong
        End Function

        ''' <summary>
        ''' Straight tendons use only the end points x1, y1 and x2, y2 and ignore the corner arrays.
        ''' The curved branch receives only itendon, not this instance, so itendon must be the index
        ''' in TENDONS of this same tendon.
        ''' </summary>
        Sub getXY(ByVal itendon As Integer, ByVal d1 As Single, ByRef x0 As Single, ByRef y0 As Single)
            If Not isCurveTendon Then
                node_bw_2points(x1, y1, Me.x2, y2, d1, x0, y0)
            Else
                Node_bw_2Points_CurvedTendon(itendon, d1, x0, y0)
            End If

        End Sub

        Function isPointOn(ByVal xm As Single, ByVal ym As Single) As Boolean
            'It is not good method. Should find vector from (xm,ym) to (xI,yI) cut tiendung, (tendon's profile). If the dot<0, then on
            Dim ipositiononline As Integer
            Dim i As Integer
            isPointOn = False
            For i = 1 To Me.ncorner - 1
                ' Reset for each segment so that a result from an earlier segment is not carried
                ' over. The first segment with a positive result ends the search.
                ipositiononline = 0
                PointOnLine(ZERO, xm, ym, Me.x(i), Me.y(i), Me.x(i + 1), Me.y(i + 1), ipositiononline)
                If ipositiononline > 0 Then
                    isPointOn = True
                    Exit For
                End If
            Next i
        End Function

    End Structure
#End Region

#Region "ControlPoint_Structure"
    Structure ControlPoint_Structure
        Dim c1_X As Single
        Dim c2_Position As Integer
        Dim c3_Offset_soffit As Single
        Dim c4_Offset_zeroline As Single
        Dim c5_SupportInfo As Integer
        Dim c14_flatzone As Integer

        Dim drapevalue As Single
        Dim drapevalue_5mm As Single
        Dim eccentricity As Single      'Formular for calculating moment = tendon force x eccentricity. Unit of eccentricity shold be mm
        Dim isAtSlabStep As Boolean
        Dim isDrapevalueAtLeftSideSlab As Boolean   'if there is slab step then there are supports at the top of two sides of the step. the support at the left would be higher than the support at the right so this left support is considered to be important

        Dim Left_v As Single    'for synchronizing eccentricities
        Dim smallerThickness As Single

        Dim Radius As Single
        Dim Radius_hwd As Integer

        Dim topCover As Single  'useful for drawing
        Dim bottomCover As Single
        Dim Cover_hwd As Integer
        Dim btmCoverSmall As Boolean 'check=true spec: 60 mm
        Dim cover_Square_hwd, Radius_Circle_hwd, mid_drape_wrongvalue_hwd, mid_drape_wrongvalue As Integer

        ''' <summary>
        ''' c1_X is a distance along the owning tendon, not a coordinate. X and Y each locate the
        ''' full point and keep one coordinate. Both read TENDONS(itendon), so itendon must be the
        ''' tendon that holds this control point.
        ''' </summary>
        Function X(ByVal itendon As Integer) As Single
            Dim xx, yy As Single
            If Not TENDONS(itendon).isCurveTendon Then
                node_bw_2points(TENDONS(itendon).x1, TENDONS(itendon).y1, TENDONS(itendon).x2, TENDONS(itendon).y2, c1_X, xx, yy)
            Else
                Node_bw_2Points_CurvedTendon(itendon, c1_X, xx, yy)
            End If
            Return xx
        End Function
        Function Y(ByVal itendon As Integer) As Single
            Dim xx, yy As Single
            If Not TENDONS(itendon).isCurveTendon Then
                node_bw_2points(TENDONS(itendon).x1, TENDONS(itendon).y1, TENDONS(itendon).x2, TENDONS(itendon).y2, c1_X, xx, yy)
            Else
                Node_bw_2Points_CurvedTendon(itendon, c1_X, xx, yy)
            End If
            Return yy
        End Function
        ''' <summary>
        ''' The 0.1 tolerance is in the same units as the plan coordinates. A point farther away
        ''' leaves the preset False as the result.
        ''' </summary>
        Function isPointOnMe(ByVal itendon As Integer, ByVal xt As Single, ByVal yt As Single) As Boolean
            isPointOnMe = False
            Dim err As Single
            err = 0.1
            'judge whether point ( xt,yt) is the control point itendon
            Dim xx, yy As Single
            If Not TENDONS(itendon).isCurveTendon Then
                node_bw_2points(TENDONS(itendon).x1, TENDONS(itendon).y1, TENDONS(itendon).x2, TENDONS(itendon).y2, c1_X, xx, yy)
            Else
                Node_bw_2Points_CurvedTendon(itendon, c1_X, xx, yy)
            End If
            If get_distance_two_points(xx, yy, xt, yt) <= err Then
                isPointOnMe = True
                Return True
            End If
        End Function
    End Structure
#End Region

#Region "SupportLine_Structure"
    Structure SupportLine_Structure
        Dim Hwd As Integer
        Dim label As String
        Dim x1, y1 As Single
        Dim x2, y2 As Single
        Dim ncorner As Short
        Dim x(), y() As Single
        Dim mark As Integer        'index so thu tu 
        Dim isDeSupportLine As Integer
        Dim EyeShotProfile() As System.Drawing.PointF

        'find the point di from the beginning of the profile
        Sub GetPointOnLineXY(ByVal dis As Single, ByRef xout As Single, ByRef yout As Single)
            Dim distance1 As Single
            Dim i, j1 As Integer
            Dim xx1, yy1 As Single
            Dim xx2, yy2 As Single
            Dim lenn As Single


            ' Same walk as the tendon version: the first segment holding dis places the point, and
            ' a dis outside the line leaves xout and yout unchanged.
            distance1 = 0.0
            For i = 1 To Me.ncorner - 1
                j1 = 0
                xx1 = Me.x(i)
                yy1 = Me.y(i)
                xx2 = Me.x(i + 1)
                yy2 = Me.y(i + 1)
                lenn = get_distance_two_points(xx1, yy1, xx2, yy2)
                If dis >= distance1 And (dis < (distance1 + lenn) Or Math.Abs(dis - distance1 - lenn) <= ZERO) Then
                    node_bw_2points(xx1, yy1, xx2, yy2, dis - distance1, xout, yout)
                    Exit Sub
                End If

                distance1 = distance1 + lenn
            Next
        End Sub

        ''' <summary>
        ''' Sums the polyline over corners 1 to ncorner; fewer than two corners give 0.
        ''' </summary>
        Function length() As Single
            Dim tong As Single
            Dim ii As Integer
            tong = 0.0
            For ii = 1 To Me.ncorner - 1
                tong = tong + get_distance_two_points(Me.x(ii), Me.y(ii), x(ii + 1), y(ii + 1))
            Next
            Return tong
        End Function

        ''' <summary>
        ''' Uses only the end points x1, y1 and x2, y2, not the corner arrays.
        ''' </summary>
        Sub GetMidPoint(ByRef xc As Single, ByRef yc As Single)
            xc = (x1 + x2) / 2
            yc = (y1 + y2) / 2
        End Sub

    End Structure
#End Region

#Region "WallGroup_Structure"
    Partial Structure WallGroup_Structure
        Dim label As String
        Dim Ixy As LocalGlobal_Structure

        Dim InternalForce_lcase_Spectral() As InternalForce_structure    'at the joint
        Dim InternalForce_lcomb_Spectral() As InternalForce_structure

        ''' <summary>
        ''' Every id is followed by the delimiter and a space, including the last, so ids 3 and 7
        ''' with "," give "3, 7, ". An empty list gives "".
        ''' </summary>
        Function getGroupElements(ByVal delimiter As String) As String
            getGroupElements = ""
            Dim numW, numWall As Integer
            numW = WallList.Count
            For numWall = 1 To numW
                getGroupElements &= WallList(numWall - 1).ToString & delimiter & " "
            Next
        End Function

    End Structure
#End Region

#End Region

End Module
