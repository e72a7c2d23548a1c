' Holds shared global settings for the viewer, lookup functions that turn small integer codes into
' display labels, and a serializable three-component vector. Each lookup runs its If tests in
' turn, so the last test that matches sets the result, and a code no test matches gives an empty
' string. getLoadNatureString and getLoadnatureIndex, and getSlabDirectionRibTypeString and
' getSlabDirectionRibTypeIndex, use the same numbering, so a code and its label convert both ways.
' NLEVEL derives a level count from NSTOREY. Vector3 keeps its components in private fields, and
' its X, Y, Z, Magnitude and Array members all read or rewrite those same three fields.
Option Strict On
Imports System.Xml.Serialization
Partial Module General
    Public REVIT_COMPATIBLE As Integer = 0
    Public Revit_ThicknessRecoverDone As Boolean = False
    Public iFindtypeEyeshot As Integer = 0
    Public iFindEyeshot As Boolean = False
    Public iFindEyeShotNumber As Integer = 0
    Public MoveColumnFlag As Integer = 0
    Public ColumnSelected As Integer = 0

    ''' <summary>
    ''' The VB bounds are inclusive, so this is a 3 by 21 table of integers.
    ''' </summary>
    Public ColorList(2, 20) As Integer
    Public CurrentColorScheme As Integer = 1

    Public CADImportWallEndsExtend As Integer = 1

    Public ImportWallWindowOrWall As Integer = 0

    ''' <summary>
    ''' Only codes 0 and 1 have labels; any other code returns an empty string, which callers must
    ''' handle.
    ''' </summary>
    Public Function getLineLoadTypeString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Uniform"
        If i = 1 Then result = "Traperzoidal"
        Return result
    End Function

    Public Function getExposureTypeString(ByVal i As Integer) As String
        Dim result As String = ""
        ' Each label includes its numeric factor in the text, so code that compares these labels
        ' as strings must use the full text, e.g. "Interior - 0.65", not "Interior".
        If i = 0 Then result = "Arid - 0.7"
        If i = 1 Then result = "Interior - 0.65"
        If i = 2 Then result = "Temperate Inland - 0.6"
        If i = 3 Then result = "Tropical/Near Coastal - 0.5"
        Return result
    End Function

    ''' <summary>
    ''' Codes 0 to 8 map to labels, and 8 is "Not Set"; getLoadnatureIndex maps them back, e.g. 2
    ''' gives "Wind" and "Wind" gives 2.
    ''' </summary>
    Public Function getLoadNatureString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Dead"
        If i = 1 Then result = "Live"
        If i = 2 Then result = "Wind"
        If i = 3 Then result = "Seismic"
        If i = 4 Then result = "Snow"
        If i = 5 Then result = "RoofLive"
        If i = 6 Then result = "Accidental"
        If i = 7 Then result = "Temperature"
        If i = 8 Then result = "Not Set"
        Return result
    End Function

    ''' <summary>
    ''' Starts at 8 so that empty text, or any label that does not match exactly, becomes "Not Set";
    ''' no trimming is done, so "Dead " with a trailing space also gives 8.
    ''' </summary>
    Public Function getLoadnatureIndex(ByVal str As String) As Integer
        Dim result As Integer = 8
        If str = "" Then result = 8
        If str = "Dead" Then result = 0
        If str = "Live" Then result = 1
        If str = "Wind" Then result = 2
        If str = "Seismic" Then result = 3
        If str = "Snow" Then result = 4
        If str = "RoofLive" Then result = 5
        If str = "Accidental" Then result = 6
        If str = "Temperature" Then result = 7
        If str = "Not Set" Then result = 8
        Return result
    End Function

    Public Function getWideBeamDefinedMethodString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Auto"
        If i = 1 Then result = "Manual"
        If i = 2 Then result = "User Defined"
        Return result
    End Function

    ''' <summary>
    ''' Only 1 and 0 are mapped, so any other nonzero value such as 2 or -1 returns an empty string
    ''' rather than "Yes".
    ''' </summary>
    Public Function getYesNoString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 1 Then result = "Yes"
        If i = 0 Then result = "No"
        Return result
    End Function

    Public Function getOneWayString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Two-Way"
        If i = 1 Then result = "One-Way X-X"
        If i = 2 Then result = "One-Way Y-Y"
        Return result
    End Function

    Public Function getLocationString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Below"
        If i = 1 Then result = "Above"
        Return result
    End Function

    Public Function getShapeString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Rectangular"
        If i = 1 Then result = "Circular"
        If i = 2 Then result = "Complex"
        Return result
    End Function

    Public Function getEndFixityString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Fix Top and Btm"
        If i = 1 Then result = "Fix Top - Pin Btm"
        If i = 2 Then result = "Pin Top - Fix Btm"
        If i = 3 Then result = "Pin Top and Btm"
        Return result
    End Function

    Public Function getBeamEndFixityString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Fix - Fix"
        If i = 1 Then result = "Fix - Pin"
        If i = 2 Then result = "Pin - Fix"
        If i = 3 Then result = "Pin - Pin"
        Return result
    End Function

    Public Function getAstLocationString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "X-X Top"
        If i = 1 Then result = "X-X Bottom"
        If i = 2 Then result = "Y-Y Top"
        If i = 3 Then result = "Y-Y Bottom"
        Return result
    End Function

    Public Function getMomentDirectionString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "X-X"
        If i = 1 Then result = "Y-Y"
        Return result
    End Function

    ''' <summary>
    ''' The code is zero-based while the label is one-based: code i gives "LC" followed by i + 1,
    ''' e.g. 4 gives "LC5". Codes outside 0 to 19 return an empty string.
    ''' </summary>
    Public Function getBasicLoadCasesString(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "LC1"
        If i = 1 Then result = "LC2"
        If i = 2 Then result = "LC3"
        If i = 3 Then result = "LC4"
        If i = 4 Then result = "LC5"
        If i = 5 Then result = "LC6"
        If i = 6 Then result = "LC7"
        If i = 7 Then result = "LC8"
        If i = 8 Then result = "LC9"
        If i = 9 Then result = "LC10"
        If i = 10 Then result = "LC11"
        If i = 11 Then result = "LC12"
        If i = 12 Then result = "LC13"
        If i = 13 Then result = "LC14"
        If i = 14 Then result = "LC15"
        If i = 15 Then result = "LC16"
        If i = 16 Then result = "LC17"
        If i = 17 Then result = "LC18"
        If i = 18 Then result = "LC19"
        If i = 19 Then result = "LC20"
        Return result
    End Function

    Public Function getSlabDirectionRibTypeString(ByVal i As Integer) As String
        Dim result As String = ""
        ' Out-of-range codes are forced to 1 before the lookup, so -3 or 7 return "TwoWay_Flat";
        ' unlike the other lookups, this one never returns an empty string.
        If i < 0 Or i > 4 Then i = 1
        If i = 0 Then result = "No_Set"
        If i = 1 Then result = "TwoWay_Flat"
        If i = 2 Then result = "OneWay_Flat"
        If i = 3 Then result = "OneWay_Ribbed"
        If i = 4 Then result = "TwoWay_Ribbed"
        Return result
    End Function

    ''' <summary>
    ''' Trims both ends before comparing, so " OneWay_Flat " gives 2; text that matches no label
    ''' keeps the starting 0, i.e. "No_Set".
    ''' </summary>
    Public Function getSlabDirectionRibTypeIndex_OLD(ByVal str As String) As Integer
        Dim result As Integer = 0
        If RTrim(LTrim(str)) = "No_Set" Then result = 0
        If RTrim(LTrim(str)) = "TwoWay_Flat" Then result = 1
        If RTrim(LTrim(str)) = "OneWay_Flat" Then result = 2
        If RTrim(LTrim(str)) = "OneWay_Ribbed" Then result = 3
        If RTrim(LTrim(str)) = "TwoWay_Ribbed" Then result = 4
        If result < 0 Or result > 4 Then result = 1
        Return result
    End Function

    ''' <summary>
    ''' Reads the enum member instead of text and uses the same numbering as
    ''' getSlabDirectionRibTypeString, e.g. OneWay_Ribbed gives 3 and 3 gives "OneWay_Ribbed"; a
    ''' DirectionRibType that matches none of the five tests keeps the default 1.
    ''' </summary>
    Public Function getSlabDirectionRibTypeIndex(ByVal itype As SlabStructureTypes_Structure) As Integer
        Dim result As Integer = 1
        If itype.DirectionRibType = SlabDirectionRibTypes.No_Set Then result = 0
        If itype.DirectionRibType = SlabDirectionRibTypes.TwoWay_Flat Then result = 1
        If itype.DirectionRibType = SlabDirectionRibTypes.OneWay_Flat Then result = 2
        If itype.DirectionRibType = SlabDirectionRibTypes.OneWay_Ribbed Then result = 3
        If itype.DirectionRibType = SlabDirectionRibTypes.TwoWay_Ribbed Then result = 4
        Return result
    End Function

    Public Function getTendonEndType(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "Live End"
        If i = 1 Then result = "Dead End"
        Return result
    End Function

    ''' <summary>
    ''' A higher code gives a lower percentage, in steps of five: 0 is "85%" and 3 is "70%". The
    ''' result is label text, not a number.
    ''' </summary>
    Public Function getJackingForcePercentage(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "85%"
        If i = 1 Then result = "80%"
        If i = 2 Then result = "75%"
        If i = 3 Then result = "70%"
        Return result
    End Function

    ''' <summary>
    ''' The labels are returned as text, so "15.2HS" can sit beside the plain sizes.
    ''' </summary>
    Public Function getStrandSize(ByVal i As Integer) As String
        Dim result As String = ""
        If i = 0 Then result = "12.7"
        If i = 1 Then result = "15.2"
        If i = 2 Then result = "15.2HS"
        Return result
    End Function

    ''' <summary>
    ''' Returns NSTOREY + 1 when NSTOREY is positive, e.g. 4 gives 5; zero or a negative NSTOREY
    ''' gives 0 rather than 1.
    ''' </summary>
    Public Function NLEVEL() As Integer
        If Not NSTOREY > 0 Then
            Return 0
        Else
            Return NSTOREY + 1
        End If
    End Function

    <Serializable()> _
    Partial Friend Structure Vector3
        Implements IComparable, IFormattable

        ''' <summary>
        ''' The components live only in these fields. The Array property carries XmlIgnore, so XML
        ''' serialization sees the components through X, Y and Z and does not write them a second
        ''' time.
        ''' </summary>
        Private m_x As Double
        Private m_y As Double
        Private m_z As Double

#Region "	constructors "

        ''' <summary>
        ''' All three fields are zeroed before the property setters run, so every field holds a
        ''' value before Me is used.
        ''' </summary>
        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            m_x = 0.0
            m_y = 0.0
            m_z = 0.0
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        ''' <summary>
        ''' Goes through the Array setter, so an array without exactly three elements throws
        ''' ArgumentException here.
        ''' </summary>
        Public Sub New(ByVal xyz As Double())
            m_x = 0.0
            m_y = 0.0
            m_z = 0.0
            Me.Array = xyz
        End Sub
        ''' <summary>
        ''' Copies the component values, so the new vector does not depend on v1 after it is built.
        ''' </summary>
        Public Sub New(ByVal v1 As Vector3)
            m_x = 0.0
            m_y = 0.0
            m_z = 0.0
            Me.X = v1.X
            Me.Y = v1.Y
            Me.Z = v1.Z
        End Sub
#End Region

#Region "	components "

        Public Property X() As Double
            Get
                Return m_x
            End Get
            Set(ByVal value As Double)
                m_x = value
            End Set
        End Property

        Public Property Y() As Double
            Get
                Return m_y
            End Get
            Set(ByVal value As Double)
                m_y = value
            End Set
        End Property

        Public Property Z() As Double
            Get
                Return m_z
            End Get
            Set(ByVal value As Double)
                m_z = value
            End Set
        End Property

        Public Shared ReadOnly origin As Vector3
        Public Shared ReadOnly xAxis As Vector3
        Public Shared ReadOnly yAxis As Vector3
        Public Shared ReadOnly zAxis As Vector3
        Public Shared ReadOnly MinValue As Vector3
        Public Shared ReadOnly MaxValue As Vector3
        Public Shared ReadOnly Epsilon As Vector3
#End Region

#Region "	additional properties "

        ' Get or set the magnitude of the current Vector.
        ' If the magnitude is set to zero, then all the proportions of the vector
        ' components, along each axis, are maintained while all of the components
        ' are set to zero.
        ' Throws an ArgumentOutOfRangeException if the magnitude is negative (less than 0).
        '*Should* throw a DivideByZeroException if the magnitude is set and the current
        ' Vector equates to (0, 0, 0) but this is prevented by throwing an ArgumentException instead.
        Public Property Magnitude() As Double
            Get
                ' The magnitude is the square root of the value SumComponentSqrs returns.
                Return Math.Sqrt(SumComponentSqrs())
            End Get
            Set(ByVal value As Double)
                ' A negative value is rejected before any field is touched, so the vector keeps
                ' its old components.
                If value < 0.0 Then
                    Throw New ArgumentOutOfRangeException("value", value, "The magnitude of a Vector3 must be a positive value, (i.e. greater than 0)")
                End If

                If Me = New Vector3(0.0, 0.0, 0.0) Then
                    Throw New ArgumentException("Cannot change the magnitude of Vector3(0,0,0)", "this")
                Else
                    ' Every component is scaled by the same factor, which keeps the direction: if
                    ' the current magnitude is 5 and value is 10, the factor is 2 and (3, 4, 0)
                    ' becomes (6, 8, 0). The zero-vector check above keeps this division from
                    ' dividing by zero.
                    Dim factor As Double = value / Me.Magnitude
                    m_x *= factor
                    m_y *= factor
                    m_z *= factor
                End If
            End Set
        End Property

#End Region


        ' Get or set the vector as an array of its three components (x, y, z).
        ' Setting an array that does not hold exactly three elements
        ' throws an ArgumentException.

        <XmlIgnore()> _
        Public Property Array() As Double()
            Get
                ' A new array is built on every read, so writing into the returned array does not
                ' change the vector; assign a whole array back through the setter to change it.
                Dim components(2) As Double
                components(0) = m_x
                components(1) = m_y
                components(2) = m_z
                Return components
            End Get

            Set(ByVal value As Double())
                ' The length is checked before any field is written, so an array of the wrong
                ' length leaves all three components unchanged.
                If value.Length = 3 Then
                    m_x = value(0)
                    m_y = value(1)
                    m_z = value(2)
                Else
                    Throw New ArgumentException("Array must contain exactly three components , (x,y,z)")
                End If
            End Set
        End Property
    End Structure

End Module
