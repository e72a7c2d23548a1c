' Stand-in for the Eyeshot library, written for this project; this is not the vendor's code.
' Collections, blocks, camera, legend, viewport and the designer-only settings classes.

Imports System.Collections.Generic
Imports System.Drawing
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics

Namespace devDept.Eyeshot

#Region "Enumerations"

    Public Enum displayType
        Rendered
        Flat
        Shaded
        Wireframe
        HiddenLines
    End Enum

    Public Enum coordinateSystemPositionType
        BottomLeft
        BottomRight
        TopLeft
        TopRight
    End Enum

    Public Enum edgeColorMethodType
        EntityColor
        SingleColor
    End Enum

    Public Enum silhouettesDrawingType
        Never
        LastFrame
        Always
    End Enum

    Public Enum mouseButtonsZPR
        None
        Left
        Middle
        Right
    End Enum

    Public Enum modifierKeys
        None
        Ctrl
        Shift
        Alt
    End Enum

    Public Enum originSymbolStyleType
        Ball
        CoordinateSystem
    End Enum

    Public Enum toolBarButtonStyleType
        ToggleButton
        PushButton
    End Enum

    Public Enum toolBarPositionType
        HorizontalTopLeft
        HorizontalTopCenter
        HorizontalTopRight
        VerticalTopLeft
        VerticalTopRight
    End Enum

    Public Enum rotationType
        Trackball
        Turntable
    End Enum

    Public Enum rotationCenterType
        CursorLocation
        ViewportCenter
        Point
    End Enum

    Public Enum zoomStyleType
        AtCursorLocation
        ViewportCenter
    End Enum

    Public Enum viewType
        Trimetric
        Isometric
        Dimetric
        Top
        Bottom
        Front
        Rear
        Left
        Right
        Other
    End Enum

#End Region

#Region "Collections"

    ''' <summary>A list of entities.</summary>
    Public Class EntityList
        Inherits List(Of Entity)

        ''' <summary>Adds the entity and records its layer name.</summary>
        Public Overloads Sub Add(entity As Entity, layerName As String)
            If entity IsNot Nothing Then entity.LayerName = layerName
            MyBase.Add(entity)
        End Sub

        ''' <summary>Adds the entity on a layer with its own colour (ColorMethod becomes byEntity).</summary>
        Public Overloads Sub Add(entity As Entity, layerName As String, color As Color)
            If entity IsNot Nothing Then
                entity.LayerName = layerName
                entity.Color = color
                entity.ColorMethod = colorMethodType.byEntity
            End If
            MyBase.Add(entity)
        End Sub

        ''' <summary>Adds the entity on the layer of that index.</summary>
        Public Overloads Sub Add(entity As Entity, layerIndex As Integer)
            If entity IsNot Nothing Then entity.LayerIndex = layerIndex
            MyBase.Add(entity)
        End Sub

        ''' <summary>Adds the entity on the layer of that index with its own colour (ColorMethod becomes byEntity).</summary>
        Public Overloads Sub Add(entity As Entity, layerIndex As Integer, color As Color)
            Add(entity, layerIndex)
            If entity IsNot Nothing Then
                entity.Color = color
                entity.ColorMethod = colorMethodType.byEntity
            End If
        End Sub

        Public Sub ClearSelection()
            For Each e In Me
                If e IsNot Nothing Then e.Selected = False
            Next
        End Sub

        ''' <summary>Nothing to rebuild in the stand-in (painting reads the entities directly).</summary>
        Public Sub Regen()
        End Sub

        ''' <summary>Nothing to do in the stand-in (the view is fitted on every paint).</summary>
        Public Sub UpdateBoundingBox()
        End Sub
    End Class

    ''' <summary>Named blocks. Item returns Nothing for an unknown name; Add replaces an existing name;
    ''' Remove returns False for an unknown name.</summary>
    Public Class BlockDictionary
        Inherits Dictionary(Of String, Block)

        Default Public Shadows Property Item(name As String) As Block
            Get
                Dim b As Block = Nothing
                If name IsNot Nothing AndAlso TryGetValue(name, b) Then Return b
                Return Nothing
            End Get
            Set(value As Block)
                MyBase.Item(name) = value
            End Set
        End Property

        Public Shadows Sub Add(name As String, block As Block)
            MyBase.Item(name) = block
        End Sub

        Public Shadows Function Remove(name As String) As Boolean
            If name Is Nothing Then Return False
            Return MyBase.Remove(name)
        End Function

        Public Shadows Function ContainsKey(name As String) As Boolean
            If name Is Nothing Then Return False
            Return MyBase.ContainsKey(name)
        End Function
    End Class

    Public Class LabelList
        Inherits List(Of Labels.Label)
    End Class

#End Region

    ''' <summary>A named group of entities drawn through BlockReference entities.</summary>
    Public Class Block
        Public ReadOnly Property Entities As New EntityList()

        Public Sub New()
        End Sub
    End Class

    Public Class Camera
        Public Enum navigationType
            Examine
            Walk
            Fly
        End Enum

        Public Enum perspectiveFitType
            Quick
            Accurate
        End Enum

        Public Property Target As Point3D = New Point3D(0, 0, 0)
        Public Property Distance As Double = 100
        Public Property Rotation As Quaternion = New Quaternion()
        Public Property ProjectionMode As projectionType = projectionType.Orthographic
        Public Property FieldOfView As Double = 50
        Public Property ZoomFactor As Double = 1

        Public Sub New()
        End Sub

        Public Sub New(target As Point3D, distance As Double, rotation As Quaternion, projection As projectionType, fieldOfView As Double, zoomFactor As Double, flag As Boolean)
            Me.Target = target
            Me.Distance = distance
            Me.Rotation = rotation
            Me.ProjectionMode = projection
            Me.FieldOfView = fieldOfView
            Me.ZoomFactor = zoomFactor
        End Sub
    End Class

    ''' <summary>A colour legend. When Visible, the ViewportLayout paints it at the right edge.</summary>
    Public Class Legend
        Public Property Visible As Boolean
        Public Property Max As Double = 1
        Public Property Min As Double = 0
        Public Property Title As String = ""
        Public Property Subtitle As String = ""

        Public Sub New()
        End Sub
    End Class

    ''' <summary>One viewport of a ViewportLayout; holds the background, camera and legends.</summary>
    Public Class Viewport
        Public Class SavedViewsManager
            Public ReadOnly Property Capacity As Integer

            Public Sub New(capacity As Integer)
                Me.Capacity = capacity
            End Sub
        End Class

        Public Property Location As Point
        Public Property Size As Size
        Public Property Background As BackgroundSettings = New BackgroundSettings()
        Public Property Camera As Camera = New Camera()
        Public Property ToolBar As ToolBar
        Public ReadOnly Property Legends As New List(Of Legend)
        Public Property DisplayMode As displayType = displayType.Rendered
        Public ReadOnly Property Grids As New List(Of Grid)
        Public Property OriginSymbol As OriginSymbol
        Public Property Rotate As RotateSettings
        Public Property Zoom As ZoomSettings
        Public Property Pan As PanSettings
        Public Property Navigation As NavigationSettings
        Public Property CoordinateSystemIcon As CoordinateSystemIcon
        Public Property ViewCubeIcon As ViewCubeIcon
        Public Property SavedViews As SavedViewsManager
        Public Property ViewType As viewType = viewType.Trimetric

        Public Sub New()
        End Sub

        Public Sub New(location As Point, size As Size, background As BackgroundSettings, camera As Camera, toolBar As ToolBar,
                       legends As Legend(), displayMode As displayType, b1 As Boolean, b2 As Boolean, b3 As Boolean, b4 As Boolean,
                       grids As Grid(), originSymbol As OriginSymbol, b5 As Boolean, rotate As RotateSettings, zoom As ZoomSettings,
                       pan As PanSettings, navigation As NavigationSettings, coordinateSystemIcon As CoordinateSystemIcon,
                       viewCubeIcon As ViewCubeIcon, savedViews As SavedViewsManager, view As viewType)
            Me.Location = location
            Me.Size = size
            If background IsNot Nothing Then Me.Background = background
            If camera IsNot Nothing Then Me.Camera = camera
            Me.ToolBar = toolBar
            If legends IsNot Nothing Then Me.Legends.AddRange(legends)
            Me.DisplayMode = displayMode
            If grids IsNot Nothing Then Me.Grids.AddRange(grids)
            Me.OriginSymbol = originSymbol
            Me.Rotate = rotate
            Me.Zoom = zoom
            Me.Pan = pan
            Me.Navigation = navigation
            Me.CoordinateSystemIcon = coordinateSystemIcon
            Me.ViewCubeIcon = viewCubeIcon
            Me.SavedViews = savedViews
            Me.ViewType = view
        End Sub
    End Class

    Public Class DisplayModeSettingsFlat
        Public Property ShowEdges As Boolean = True
    End Class

    Public Class DisplayModeSettingsShaded
        Public Property ShowEdges As Boolean = True
        Public Property EdgeColor As Color = Color.Black
        Public Property ShowInternalWires As Boolean
    End Class

#Region "Designer-only settings (they only keep their constructor arguments)"

    ''' <summary>Base of the settings classes that the stand-in does not interpret.</summary>
    Public MustInherit Class StoredArguments
        Public ReadOnly Property Arguments As Object()

        Protected Sub New(args As Object())
            Arguments = If(args, New Object() {})
        End Sub
    End Class

    Public Class DisplayModeSettingsRendered
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class CoordinateSystemIcon
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class Grid
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class MouseButton
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class NavigationSettings
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class OriginSymbol
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class PanSettings
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class RotateSettings
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ZoomSettings
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ViewCubeIcon
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ToolBar
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ToolBarButton
        Inherits StoredArguments
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ZoomToolBarButton
        Inherits ToolBarButton
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class PanToolBarButton
        Inherits ToolBarButton
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class RotateToolBarButton
        Inherits ToolBarButton
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ZoomFitToolBarButton
        Inherits ToolBarButton
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

    Public Class ZoomWindowToolBarButton
        Inherits ToolBarButton
        Public Sub New(ParamArray args() As Object)
            MyBase.New(args)
        End Sub
    End Class

#End Region

End Namespace

Namespace devDept.Eyeshot.Translators
    ''' <summary>Placeholder so the namespace exists; the program only imports it.</summary>
    Public NotInheritable Class NamespaceMarker
        Private Sub New()
        End Sub
    End Class
End Namespace

Namespace devDept.Eyeshot.Control
    ''' <summary>Placeholder so the namespace exists; the program only imports it.</summary>
    Public NotInheritable Class NamespaceMarker
        Private Sub New()
        End Sub
    End Class
End Namespace

Namespace devDept.Serialization
    ''' <summary>Placeholder so the namespace exists; the program only imports it.</summary>
    Public NotInheritable Class NamespaceMarker
        Private Sub New()
        End Sub
    End Class
End Namespace
