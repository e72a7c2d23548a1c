' Holds, for a chosen unit system, the unit label and the number-format pattern of fifteen
' engineering quantities, among them length, force, moment, pressure and reinforcement area.
' Units_Type is the entry point: its constructor passes one integer to both UnitLabel and
' UnitFormatting, so at creation both describe the same system. Index 0 is the kN-and-metre
' system, 1 the US kip-and-foot system and 2 a kg-based metric system. Any other index leaves
' every string Nothing. After construction any string can be replaced through its property setter,
' which refuses empty text.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
''' <summary>
''' Pairs the labels and the formats of one unit system so that callers need to pass only a single
''' index.
''' </summary>
Class Units_Type
    ''' <summary>
    ''' The index is kept as given, with no range check; out-of-range values flow into both child
    ''' constructors unchanged.
    ''' </summary>
    Private unitIndex As Integer
    Private m_label As UnitLabel
    Private m_formatting As UnitFormatting

    ''' <summary>
    ''' Both children get the same index, which keeps labels and formats in step. For example, New
    ''' Units_Type(1) yields Label.Force = "kip" and Formatting.Force = "0.0".
    ''' </summary>
    Public Sub New(iUnit As Integer)
        unitIndex = iUnit
        m_label = New UnitLabel(unitIndex)
        m_formatting = New UnitFormatting(unitIndex)
    End Sub

    ''' <summary>
    ''' Read-only returns the same mutable UnitLabel on each call, so setting Label.Length on it
    ''' changes what every later reader of this Units_Type sees.
    ''' </summary>
    Public ReadOnly Property Label() As UnitLabel
        Get
            Return m_label
        End Get
    End Property

    ''' <summary>
    ''' Like Label, this hands out the one shared UnitFormatting instance, whose setters remain
    ''' usable by callers.
    ''' </summary>
    Public ReadOnly Property Formatting() As UnitFormatting
        Get
            Return m_formatting
        End Get
    End Property
End Class

''' <summary>
''' Maps each quantity to the unit text for the system chosen in the constructor. Every property
''' follows the same pattern: the getter returns the field, and the setter stores a non-empty value
''' or throws.
''' </summary>
Class UnitLabel
    Public Property Area() As String
        Get
            Return m_Area
        End Get
        Set(value As String)
            ' In Visual Basic a string compared to "" also matches Nothing, so both an empty
            ' string and Nothing throw ArgumentException here, and the stored label is left
            ' unchanged. The same rule applies to every setter in this class and in
            ' UnitFormatting.
            If value <> "" Then
                m_Area = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Length() As String
        Get
            Return m_length
        End Get
        Set(value As String)
            If value <> "" Then
                m_length = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property SectionGeometry() As String
        Get
            Return m_sectiongeometry
        End Get
        Set(value As String)
            If value <> "" Then
                m_sectiongeometry = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Force() As String
        Get
            Return m_force
        End Get
        Set(value As String)
            If value <> "" Then
                m_force = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Moment() As String
        Get
            Return m_moment
        End Get
        Set(value As String)
            If value <> "" Then
                m_moment = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Lineload() As String
        Get
            Return m_lineload
        End Get
        Set(value As String)
            If value <> "" Then
                m_lineload = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Pressure() As String
        Get
            Return m_pressure
        End Get
        Set(value As String)
            If value <> "" Then
                m_pressure = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property MaterialStrength() As String
        Get
            Return m_matStrength
        End Get
        Set(value As String)
            If value <> "" Then
                m_matStrength = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property E() As String
        Get
            Return m_E
        End Get
        Set(value As String)
            If value <> "" Then
                m_E = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Density() As String
        Get
            Return m_density
        End Get
        Set(value As String)
            If value <> "" Then
                m_density = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Mass() As String
        Get
            Return m_mass
        End Get
        Set(value As String)
            If value <> "" Then
                m_mass = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Deflection() As String
        Get
            Return m_deflection
        End Get
        Set(value As String)
            If value <> "" Then
                m_deflection = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Reinforcement() As String
        Get
            Return m_reinforcement
        End Get
        Set(value As String)
            If value <> "" Then
                m_reinforcement = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property ConcreteCover() As String
        Get
            Return m_concretecover
        End Get
        Set(value As String)
            If value <> "" Then
                m_concretecover = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Volume() As String
        Get
            Return m_volume
        End Get
        Set(value As String)
            If value <> "" Then
                m_volume = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three If blocks are independent rather than an If/ElseIf chain, but only one can match a
    ''' given iUnit. An index such as 3 or -1 matches none of them, so every field stays Nothing,
    ''' and reading any property then returns Nothing without error.
    ''' </summary>
    Public Sub New(iUnit As Integer)
        ' Section geometry uses m here like length, while deflection and concrete cover use mm.
        If iUnit = 0 Then 'For MetricKN Mm
            m_Area = "m^2"
            m_length = "m"
            m_sectiongeometry = "m"
            m_force = "kN"
            m_moment = "kNm"
            m_lineload = "kN/m"
            m_pressure = "kPa"
            m_matStrength = "MPa"
            m_E = "GPa"
            m_density = "t/m^3"
            m_mass = "kg"
            m_deflection = "mm"
            ' General.DCODE is read only once, while this constructor runs. EC2_EC8 gives "cm^2"
            ' and any other design code gives "mm^2". A later change of the design code does not
            ' update a UnitLabel that already exists, so a new one must be built to pick it up.
            m_reinforcement = If(General.DCODE = General.DesignCode.EC2_EC8, "cm^2", "mm^2")
            m_concretecover = "mm"
            m_volume = "m^3"
        End If

        ' Both material strength and E use "psi" here, and mass uses "kip", the same text as
        ' force.
        If iUnit = 1 Then 'For US
            m_Area = "ft^2"
            m_length = "ft"
            m_sectiongeometry = "in"
            m_force = "kip"
            m_moment = "kip-ft"
            m_lineload = "kip/ft"
            m_pressure = "psf"
            m_matStrength = "psi"
            m_E = "psi"
            m_density = "lb/ft^3"
            m_mass = "kip"
            m_deflection = "in"
            m_reinforcement = "in^2"
            m_concretecover = "in"
            m_volume = "ft^3"
        End If

        ' A kg-based system: force is "kg", and the stress-like quantities use kg over an area.
        ' Section geometry, deflection and concrete cover use cm, while reinforcement stays at
        ' "mm^2" whatever the design code.
        If iUnit = 2 Then
            m_length = "m"
            m_Area = "m^2"
            m_sectiongeometry = "cm"
            m_force = "kg"
            m_moment = "kg-m"
            m_lineload = "kg/m"
            m_pressure = "kg/m^2"
            m_matStrength = "kg/cm^2"
            m_E = "kg/cm^2"
            m_density = "kg/m^3"
            m_mass = "kg"
            m_deflection = "cm"
            m_reinforcement = "mm^2"
            m_concretecover = "cm"
            m_volume = "m^3"
        End If


    End Sub

#Region "Private variables"
    ''' <summary>
    ''' These fields are declared after the constructor, but field position has no effect in Visual
    ''' Basic. Each starts as Nothing until the constructor or a setter assigns it.
    ''' </summary>
    Private m_Area As String
    Private m_length As String
    Private m_sectiongeometry As String
    Private m_force As String
    Private m_moment As String
    Private m_lineload As String
    Private m_pressure As String
    Private m_matStrength As String
    Private m_E As String
    Private m_density As String
    Private m_mass As String
    Private m_deflection As String
    Private m_reinforcement As String
    Private m_concretecover As String
    Private m_volume As String
#End Region
End Class

''' <summary>
''' Holds, for each quantity, a pattern string that mirrors the UnitLabel properties one for one and
''' uses the same index. The setters follow the same non-empty rule as UnitLabel, and there is no
''' check that a new value is a valid pattern.
''' </summary>
Class UnitFormatting
    Public Property Area() As String
        Get
            Return m_Area
        End Get
        Set(value As String)
            If value <> "" Then
                m_Area = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Length() As String
        Get
            Return m_length
        End Get
        Set(value As String)
            If value <> "" Then
                m_length = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property SectionGeometry() As String
        Get
            Return m_sectiongeometry
        End Get
        Set(value As String)
            If value <> "" Then
                m_sectiongeometry = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Force() As String
        Get
            Return m_force
        End Get
        Set(value As String)
            If value <> "" Then
                m_force = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Moment() As String
        Get
            Return m_moment
        End Get
        Set(value As String)
            If value <> "" Then
                m_moment = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Lineload() As String
        Get
            Return m_lineload
        End Get
        Set(value As String)
            If value <> "" Then
                m_lineload = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Pressure() As String
        Get
            Return m_pressure
        End Get
        Set(value As String)
            If value <> "" Then
                m_pressure = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property MaterialStrength() As String
        Get
            Return m_matStrength
        End Get
        Set(value As String)
            If value <> "" Then
                m_matStrength = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property E() As String
        Get
            Return m_E
        End Get
        Set(value As String)
            If value <> "" Then
                m_E = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Density() As String
        Get
            Return m_density
        End Get
        Set(value As String)
            If value <> "" Then
                m_density = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Mass() As String
        Get
            Return m_mass
        End Get
        Set(value As String)
            If value <> "" Then
                m_mass = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Deflection() As String
        Get
            Return m_deflection
        End Get
        Set(value As String)
            If value <> "" Then
                m_deflection = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Reinforcement() As String
        Get
            Return m_reinforcement
        End Get
        Set(value As String)
            If value <> "" Then
                m_reinforcement = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property ConcreteCover() As String
        Get
            Return m_concretecover
        End Get
        Set(value As String)
            If value <> "" Then
                m_concretecover = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property
    Public Property Volume() As String
        Get
            Return m_volume
        End Get
        Set(value As String)
            If value <> "" Then
                m_volume = value
            Else
                Throw New ArgumentException("Invalid unit value")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The strings have the shape of .NET custom numeric format patterns. If used with ToString,
    ''' "0.00" would show 12.345 as "12.35" and "0" would show it as "12". As in UnitLabel, an index
    ''' other than 0, 1 or 2 leaves every pattern Nothing.
    ''' </summary>
    Public Sub New(iUnit As Integer)
        If iUnit = 0 Then 'For MetricKN Mm
            m_Area = "0.00"
            m_length = "0.00"
            m_sectiongeometry = "0.000"
            m_force = "0"
            m_moment = "0.0"
            m_lineload = "0.0"
            m_pressure = "0.0"
            m_matStrength = "0"
            ' Three decimals for E here, while index 1 uses "0" for E. The differing precision
            ' tracks the different magnitudes of each label system rather than one shared rule.
            m_E = "0.000"
            m_density = "0.00"
            m_mass = "0.00"
            m_deflection = "0.0"
            m_reinforcement = "0"
            m_concretecover = "0.0"
            m_volume = "0.00"
        End If

        ' Reinforcement gets three decimals here, matching the "in^2" label, while index 0 shows
        ' it with none.
        If iUnit = 1 Then 'For US
            m_Area = "0.00"
            m_length = "0.00"
            m_sectiongeometry = "0.000"
            m_force = "0.0"
            m_moment = "0.0"
            m_lineload = "0.0"
            m_pressure = "0"
            m_matStrength = "0"
            m_E = "0"
            m_density = "0.00"
            m_mass = "0.00"
            m_deflection = "0.00"
            ' With "0.000", a value of 0.3125 would show as "0.313", whereas the "0" used by index
            ' 0 would round it to "0".
            m_reinforcement = "0.000"
            m_concretecover = "0.0"
            m_volume = "0.00"
        End If

        ' Most quantities here use whole numbers. Only length, area, section geometry, deflection,
        ' concrete cover and volume keep decimals, two or three each.
        If iUnit = 2 Then
            m_length = "0.00"
            m_Area = "0.00"
            m_sectiongeometry = "0.000"
            m_force = "0"
            m_moment = "0"
            m_lineload = "0"
            m_pressure = "0"
            m_matStrength = "0"
            m_E = "0"
            m_density = "0"
            m_mass = "0"
            m_deflection = "0.00"
            m_reinforcement = "0"
            m_concretecover = "0.00"
            m_volume = "0.00"
        End If


    End Sub

#Region "Private variables"
    ''' <summary>
    ''' These fields are separate from UnitLabel's fields of the same names, so changing a format
    ''' never changes a label, and the reverse also holds.
    ''' </summary>
    Private m_Area As String
    Private m_length As String
    Private m_sectiongeometry As String
    Private m_force As String
    Private m_moment As String
    Private m_lineload As String
    Private m_pressure As String
    Private m_matStrength As String
    Private m_E As String
    Private m_density As String
    Private m_mass As String
    Private m_deflection As String
    Private m_reinforcement As String
    Private m_concretecover As String
    Private m_volume As String
#End Region

End Class
