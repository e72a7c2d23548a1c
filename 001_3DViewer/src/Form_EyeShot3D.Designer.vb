Partial Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_EyeShot3D))
        Dim BackgroundSettings1 As devDept.Graphics.BackgroundSettings = New devDept.Graphics.BackgroundSettings(devDept.Graphics.backgroundStyleType.LinearGradient, System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer)), System.Drawing.Color.White, System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(210, Byte), Integer)), 0.75R, Nothing)
        Dim Camera1 As devDept.Eyeshot.Camera = New devDept.Eyeshot.Camera(New devDept.Geometry.Point3D(0R, 0R, 50R), 600R, New devDept.Geometry.Quaternion(0.08682408883346517R, 0.15038373318043533R, 0.492403876506104R, 0.8528685319524434R), devDept.Graphics.projectionType.Perspective, 50R, 6.259998518696647R, False)
        Dim CoordinateSystemIcon1 As devDept.Eyeshot.CoordinateSystemIcon = New devDept.Eyeshot.CoordinateSystemIcon(New System.Drawing.Font("Tahoma", 8.25!), System.Drawing.Color.Black, System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer)), System.Drawing.Color.OrangeRed, "Origin", "X", "Y", "Z", True, devDept.Eyeshot.coordinateSystemPositionType.BottomLeft, 37)
        Dim DisplayModeSettingsRendered1 As devDept.Eyeshot.DisplayModeSettingsRendered = New devDept.Eyeshot.DisplayModeSettingsRendered(True, devDept.Eyeshot.edgeColorMethodType.EntityColor, System.Drawing.Color.Black, 1.0!, 2.0!, devDept.Eyeshot.silhouettesDrawingType.LastFrame, False, devDept.Graphics.shadowType.Realistic, Nothing, False, True, 0.3!, devDept.Graphics.realisticShadowQualityType.High)
        Dim Grid1 As devDept.Eyeshot.Grid = New devDept.Eyeshot.Grid(New devDept.Geometry.Point3D(-100R, -100R, 0R), New devDept.Geometry.Point3D(100R, 100R, 0R), 5R, New devDept.Geometry.Plane(New devDept.Geometry.Point3D(0R, 0R, 0R), New devDept.Geometry.Vector3D(0R, 0R, 1R)), System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer)), False, True, False, False, 10, 100, 5, System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer)), System.Drawing.Color.Transparent)
        Dim NavigationSettings1 As devDept.Eyeshot.NavigationSettings = New devDept.Eyeshot.NavigationSettings(devDept.Eyeshot.Camera.navigationType.Examine, New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Left, devDept.Eyeshot.modifierKeys.None), New devDept.Geometry.Point3D(-1000R, -1000R, -1000R), New devDept.Geometry.Point3D(1000R, 1000R, 1000R), 8R, 50R, 50R)
        Dim OriginSymbol1 As devDept.Eyeshot.OriginSymbol = New devDept.Eyeshot.OriginSymbol(10, devDept.Eyeshot.originSymbolStyleType.Ball, New System.Drawing.Font("Tahoma", 8.25!), System.Drawing.Color.Black, System.Drawing.Color.Red, System.Drawing.Color.Green, System.Drawing.Color.Blue, "Origin", "X", "Y", "Z", True)
        Dim PanSettings1 As devDept.Eyeshot.PanSettings = New devDept.Eyeshot.PanSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Ctrl), 25, True)
        Dim ZoomToolBarButton1 As devDept.Eyeshot.ZoomToolBarButton = New devDept.Eyeshot.ZoomToolBarButton("Zoom", devDept.Eyeshot.toolBarButtonStyleType.ToggleButton, True, True)
        Dim PanToolBarButton1 As devDept.Eyeshot.PanToolBarButton = New devDept.Eyeshot.PanToolBarButton("Pan", devDept.Eyeshot.toolBarButtonStyleType.ToggleButton, True, True)
        Dim RotateToolBarButton1 As devDept.Eyeshot.RotateToolBarButton = New devDept.Eyeshot.RotateToolBarButton("Rotate", devDept.Eyeshot.toolBarButtonStyleType.ToggleButton, True, True)
        Dim ZoomFitToolBarButton1 As devDept.Eyeshot.ZoomFitToolBarButton = New devDept.Eyeshot.ZoomFitToolBarButton("Zoom Fit", devDept.Eyeshot.toolBarButtonStyleType.PushButton, True, True)
        Dim ZoomToolBarButton2 As devDept.Eyeshot.ZoomWindowToolBarButton = New devDept.Eyeshot.ZoomWindowToolBarButton("Zoom Window", devDept.Eyeshot.toolBarButtonStyleType.ToggleButton, True, True)
        Dim ToolBar1 As devDept.Eyeshot.ToolBar = New devDept.Eyeshot.ToolBar(devDept.Eyeshot.toolBarPositionType.HorizontalTopCenter, True, New devDept.Eyeshot.ToolBarButton() {ZoomToolBarButton2, ZoomToolBarButton1, PanToolBarButton1, RotateToolBarButton1, ZoomFitToolBarButton1})
        Dim RotateSettings1 As devDept.Eyeshot.RotateSettings = New devDept.Eyeshot.RotateSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.None), 10.0R, True, 1.0R, devDept.Eyeshot.rotationType.Trackball, devDept.Eyeshot.rotationCenterType.CursorLocation, New devDept.Geometry.Point3D(0R, 0R, 0R))
        Dim ViewCubeIcon1 As devDept.Eyeshot.ViewCubeIcon = New devDept.Eyeshot.ViewCubeIcon(devDept.Eyeshot.coordinateSystemPositionType.TopRight, True, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(69, Byte), Integer), CType(CType(0, Byte), Integer)), True, 300, "FRONT", "BACK", "LEFT", "RIGHT", "TOP", "BOTTOM", System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer), CType(CType(77, Byte), Integer)), "S"c, "N"c, "W"c, "E"c, True, Nothing, System.Drawing.Color.White, System.Drawing.Color.Black, 120, True, True, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim SavedViewsManager1 As devDept.Eyeshot.Viewport.SavedViewsManager = New devDept.Eyeshot.Viewport.SavedViewsManager(8)
        Dim ZoomSettings1 As devDept.Eyeshot.ZoomSettings = New devDept.Eyeshot.ZoomSettings(New devDept.Eyeshot.MouseButton(devDept.Eyeshot.mouseButtonsZPR.Middle, devDept.Eyeshot.modifierKeys.Shift), 25, True, devDept.Eyeshot.zoomStyleType.AtCursorLocation, False, 1.0R, System.Drawing.Color.DeepSkyBlue, devDept.Eyeshot.Camera.perspectiveFitType.Accurate, False, 10)
        Dim Viewport1 As devDept.Eyeshot.Viewport = New devDept.Eyeshot.Viewport(New System.Drawing.Point(0, 0), New System.Drawing.Size(714, 626), BackgroundSettings1, Camera1, ToolBar1, New devDept.Eyeshot.Legend() {}, devDept.Eyeshot.displayType.Rendered, True, False, False, False, New devDept.Eyeshot.Grid() {Grid1}, OriginSymbol1, False, RotateSettings1, ZoomSettings1, PanSettings1, NavigationSettings1, CoordinateSystemIcon1, ViewCubeIcon1, SavedViewsManager1, devDept.Eyeshot.viewType.Trimetric)
        Me.Command2 = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.C1SplitContainer1 = New C1.Win.C1SplitContainer.C1SplitContainer
        Me.C1SplitterPanel2 = New C1.Win.C1SplitContainer.C1SplitterPanel
        Me.C1InputPanel2 = New C1.Win.C1InputPanel.C1InputPanel
        Me.InputGroupHeader2 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.Label7 = New C1.Win.C1InputPanel.InputLabel
        Me.Label5 = New C1.Win.C1InputPanel.InputLabel
        Me.Combo2 = New C1.Win.C1InputPanel.InputComboBox
        Me.Label6 = New C1.Win.C1InputPanel.InputLabel
        Me.Combo3 = New C1.Win.C1InputPanel.InputComboBox
        Me.Check52 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox12 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check10 = New C1.Win.C1InputPanel.InputCheckBox
        Me.TrackBar1 = New C1.Win.C1InputPanel.InputTrackBar
        Me.CheckBox2 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox13 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox10 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputGroupHeader5 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.Check51 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox1 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox8 = New C1.Win.C1InputPanel.InputCheckBox
        Me.RadioButton13 = New C1.Win.C1InputPanel.InputRadioButton
        Me.RadioButton14 = New C1.Win.C1InputPanel.InputRadioButton
        Me.GroupBox1 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.InputLabel3 = New C1.Win.C1InputPanel.InputLabel
        Me.InputComboBox1 = New C1.Win.C1InputPanel.InputComboBox
        Me.InputSeparator1 = New C1.Win.C1InputPanel.InputSeparator
        Me.RadioButton7 = New C1.Win.C1InputPanel.InputRadioButton
        Me.ComboBox2 = New C1.Win.C1InputPanel.InputComboBox
        Me.RadioButton8 = New C1.Win.C1InputPanel.InputRadioButton
        Me.TrackBar6 = New C1.Win.C1InputPanel.InputTrackBar
        Me.Label15 = New C1.Win.C1InputPanel.InputLabel
        Me.InputButton2 = New C1.Win.C1InputPanel.InputButton
        Me.InputButton1 = New C1.Win.C1InputPanel.InputButton
        Me.Group2 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.InputLabel6 = New C1.Win.C1InputPanel.InputLabel
        Me.Check1 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check12 = New C1.Win.C1InputPanel.InputCheckBox
        Me.TrackBar2 = New C1.Win.C1InputPanel.InputTrackBar
        Me.Check2 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check22 = New C1.Win.C1InputPanel.InputCheckBox
        Me.TrackBar3 = New C1.Win.C1InputPanel.InputTrackBar
        Me.Check3 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check32 = New C1.Win.C1InputPanel.InputCheckBox
        Me.TrackBar4 = New C1.Win.C1InputPanel.InputTrackBar
        Me.Check31 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check33 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox3 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check4 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check42 = New C1.Win.C1InputPanel.InputCheckBox
        Me.TrackBar5 = New C1.Win.C1InputPanel.InputTrackBar
        Me.Check41 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check8 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check82 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check7 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Check72 = New C1.Win.C1InputPanel.InputCheckBox
        Me.ComboBox11 = New C1.Win.C1InputPanel.InputComboBox
        Me.GroupBox5 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.InputLabel4 = New C1.Win.C1InputPanel.InputLabel
        Me.ComboBox1 = New C1.Win.C1InputPanel.InputComboBox
        Me.InputLabel2 = New C1.Win.C1InputPanel.InputLabel
        Me.InputLabel1 = New C1.Win.C1InputPanel.InputLabel
        Me.CheckBox33 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox6 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox4 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox7 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox5 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox9 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox10 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox11 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox14 = New C1.Win.C1InputPanel.InputCheckBox
        Me.CheckBox15 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputGroupHeader1 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.Label3 = New C1.Win.C1InputPanel.InputLabel
        Me.Check5 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Combo1 = New C1.Win.C1InputPanel.InputComboBox
        Me.Check9 = New C1.Win.C1InputPanel.InputCheckBox
        Me.Combo4 = New C1.Win.C1InputPanel.InputComboBox
        Me.InputLabel5 = New C1.Win.C1InputPanel.InputLabel
        Me.InputTrackBar1 = New C1.Win.C1InputPanel.InputTrackBar
        Me.InputGroupHeader3 = New C1.Win.C1InputPanel.InputGroupHeader
        Me.LCLCombinationCombo = New C1.Win.C1InputPanel.InputComboBox
        Me.LoadCaseDetailCombo = New C1.Win.C1InputPanel.InputComboBox
        Me.InputSeparator2 = New C1.Win.C1InputPanel.InputSeparator
        Me.ResultTypeCombo = New C1.Win.C1InputPanel.InputComboBox
        Me.InputCheckBox1 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox3 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox4 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox2 = New C1.Win.C1InputPanel.InputCheckBox
        Me.SigmaXXRadioButton = New C1.Win.C1InputPanel.InputRadioButton
        Me.SigmaYYRadioButton = New C1.Win.C1InputPanel.InputRadioButton
        Me.TaoXYRadioButton = New C1.Win.C1InputPanel.InputRadioButton
        Me.fastReadingDataCheckbox = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputLabel8 = New C1.Win.C1InputPanel.InputLabel
        Me.InputTrackBar2 = New C1.Win.C1InputPanel.InputTrackBar
        Me.InputLabel9 = New C1.Win.C1InputPanel.InputLabel
        Me.InputTextBox2 = New C1.Win.C1InputPanel.InputTextBox
        Me.InputLabel7 = New C1.Win.C1InputPanel.InputLabel
        Me.InputTextBox1 = New C1.Win.C1InputPanel.InputTextBox
        Me.InputCheckBox6 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox7 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox5 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox8 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputCheckBox9 = New C1.Win.C1InputPanel.InputCheckBox
        Me.InputLabel10 = New C1.Win.C1InputPanel.InputLabel
        Me.InputTrackBar3 = New C1.Win.C1InputPanel.InputTrackBar
        Me.C1SplitterPanel1 = New C1.Win.C1SplitContainer.C1SplitterPanel
        Me.TrackBar12 = New System.Windows.Forms.TrackBar
        Me.TrackBar11 = New System.Windows.Forms.TrackBar
        Me.TrackBar10 = New System.Windows.Forms.TrackBar
        Me.TrackBar9 = New System.Windows.Forms.TrackBar
        Me.TrackBar8 = New System.Windows.Forms.TrackBar
        Me.TrackBar7 = New System.Windows.Forms.TrackBar
        Me.Button1 = New System.Windows.Forms.Button
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.DataGridView2 = New System.Windows.Forms.DataGridView
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.SSCommand1 = New System.Windows.Forms.Button
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Viewport1 = New devDept.Eyeshot.ViewportLayout
        Me.Picture5 = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label13 = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BRANORIOHomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Panel1.SuspendLayout()
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitContainer1.SuspendLayout()
        Me.C1SplitterPanel2.SuspendLayout()
        CType(Me.C1InputPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1SplitterPanel1.SuspendLayout()
        CType(Me.TrackBar12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.Viewport1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Command2.Location = New System.Drawing.Point(956, 746)
        Me.Command2.Name = "Command2"
        Me.Command2.Size = New System.Drawing.Size(114, 30)
        Me.Command2.TabIndex = 30
        Me.Command2.Text = "Close>>>"
        Me.Command2.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 766)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(0, 13)
        Me.Label12.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.C1SplitContainer1)
        Me.Panel1.Controls.Add(Me.Picture5)
        Me.Panel1.Location = New System.Drawing.Point(12, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1075, 713)
        Me.Panel1.TabIndex = 4
        '
        'C1SplitContainer1
        '
        Me.C1SplitContainer1.BackColor = System.Drawing.SystemColors.Control
        Me.C1SplitContainer1.BorderWidth = 1
        Me.C1SplitContainer1.CausesValidation = False
        Me.C1SplitContainer1.CollapsingCueColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.C1SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1SplitContainer1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.C1SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.C1SplitContainer1.Name = "C1SplitContainer1"
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel2)
        Me.C1SplitContainer1.Panels.Add(Me.C1SplitterPanel1)
        Me.C1SplitContainer1.Size = New System.Drawing.Size(1075, 713)
        Me.C1SplitContainer1.SplitterColor = System.Drawing.Color.SlateGray
        Me.C1SplitContainer1.SplitterWidth = 2
        Me.C1SplitContainer1.TabIndex = 5
        Me.C1SplitContainer1.UseParentVisualStyle = False
        '
        'C1SplitterPanel2
        '
        Me.C1SplitterPanel2.BackColor = System.Drawing.SystemColors.Control
        Me.C1SplitterPanel2.BorderWidth = 1
        Me.C1SplitterPanel2.Collapsible = True
        Me.C1SplitterPanel2.Controls.Add(Me.C1InputPanel2)
        Me.C1SplitterPanel2.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Right
        Me.C1SplitterPanel2.KeepRelativeSize = False
        Me.C1SplitterPanel2.Location = New System.Drawing.Point(732, 23)
        Me.C1SplitterPanel2.Name = "C1SplitterPanel2"
        Me.C1SplitterPanel2.Resizable = False
        Me.C1SplitterPanel2.Size = New System.Drawing.Size(341, 688)
        Me.C1SplitterPanel2.SizeRatio = 33.719R
        Me.C1SplitterPanel2.TabIndex = 1
        Me.C1SplitterPanel2.Text = "Viewing Option"
        Me.C1SplitterPanel2.Width = 350
        '
        'C1InputPanel2
        '
        Me.C1InputPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.C1InputPanel2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.C1InputPanel2.Items.Add(Me.InputGroupHeader2)
        Me.C1InputPanel2.Items.Add(Me.Label7)
        Me.C1InputPanel2.Items.Add(Me.Label5)
        Me.C1InputPanel2.Items.Add(Me.Combo2)
        Me.C1InputPanel2.Items.Add(Me.Label6)
        Me.C1InputPanel2.Items.Add(Me.Combo3)
        Me.C1InputPanel2.Items.Add(Me.Check52)
        Me.C1InputPanel2.Items.Add(Me.CheckBox12)
        Me.C1InputPanel2.Items.Add(Me.Check10)
        Me.C1InputPanel2.Items.Add(Me.TrackBar1)
        Me.C1InputPanel2.Items.Add(Me.CheckBox2)
        Me.C1InputPanel2.Items.Add(Me.CheckBox13)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox10)
        Me.C1InputPanel2.Items.Add(Me.InputGroupHeader5)
        Me.C1InputPanel2.Items.Add(Me.Check51)
        Me.C1InputPanel2.Items.Add(Me.CheckBox1)
        Me.C1InputPanel2.Items.Add(Me.CheckBox8)
        Me.C1InputPanel2.Items.Add(Me.RadioButton13)
        Me.C1InputPanel2.Items.Add(Me.RadioButton14)
        Me.C1InputPanel2.Items.Add(Me.GroupBox1)
        Me.C1InputPanel2.Items.Add(Me.InputLabel3)
        Me.C1InputPanel2.Items.Add(Me.InputComboBox1)
        Me.C1InputPanel2.Items.Add(Me.InputSeparator1)
        Me.C1InputPanel2.Items.Add(Me.RadioButton7)
        Me.C1InputPanel2.Items.Add(Me.ComboBox2)
        Me.C1InputPanel2.Items.Add(Me.RadioButton8)
        Me.C1InputPanel2.Items.Add(Me.TrackBar6)
        Me.C1InputPanel2.Items.Add(Me.Label15)
        Me.C1InputPanel2.Items.Add(Me.InputButton2)
        Me.C1InputPanel2.Items.Add(Me.InputButton1)
        Me.C1InputPanel2.Items.Add(Me.Group2)
        Me.C1InputPanel2.Items.Add(Me.InputLabel6)
        Me.C1InputPanel2.Items.Add(Me.Check1)
        Me.C1InputPanel2.Items.Add(Me.Check12)
        Me.C1InputPanel2.Items.Add(Me.TrackBar2)
        Me.C1InputPanel2.Items.Add(Me.Check2)
        Me.C1InputPanel2.Items.Add(Me.Check22)
        Me.C1InputPanel2.Items.Add(Me.TrackBar3)
        Me.C1InputPanel2.Items.Add(Me.Check3)
        Me.C1InputPanel2.Items.Add(Me.Check32)
        Me.C1InputPanel2.Items.Add(Me.TrackBar4)
        Me.C1InputPanel2.Items.Add(Me.Check31)
        Me.C1InputPanel2.Items.Add(Me.Check33)
        Me.C1InputPanel2.Items.Add(Me.CheckBox3)
        Me.C1InputPanel2.Items.Add(Me.Check4)
        Me.C1InputPanel2.Items.Add(Me.Check42)
        Me.C1InputPanel2.Items.Add(Me.TrackBar5)
        Me.C1InputPanel2.Items.Add(Me.Check41)
        Me.C1InputPanel2.Items.Add(Me.Check8)
        Me.C1InputPanel2.Items.Add(Me.Check82)
        Me.C1InputPanel2.Items.Add(Me.Check7)
        Me.C1InputPanel2.Items.Add(Me.Check72)
        Me.C1InputPanel2.Items.Add(Me.ComboBox11)
        Me.C1InputPanel2.Items.Add(Me.GroupBox5)
        Me.C1InputPanel2.Items.Add(Me.InputLabel4)
        Me.C1InputPanel2.Items.Add(Me.ComboBox1)
        Me.C1InputPanel2.Items.Add(Me.InputLabel2)
        Me.C1InputPanel2.Items.Add(Me.InputLabel1)
        Me.C1InputPanel2.Items.Add(Me.CheckBox33)
        Me.C1InputPanel2.Items.Add(Me.CheckBox6)
        Me.C1InputPanel2.Items.Add(Me.CheckBox4)
        Me.C1InputPanel2.Items.Add(Me.CheckBox7)
        Me.C1InputPanel2.Items.Add(Me.CheckBox5)
        Me.C1InputPanel2.Items.Add(Me.CheckBox9)
        Me.C1InputPanel2.Items.Add(Me.CheckBox10)
        Me.C1InputPanel2.Items.Add(Me.CheckBox11)
        Me.C1InputPanel2.Items.Add(Me.CheckBox14)
        Me.C1InputPanel2.Items.Add(Me.CheckBox15)
        Me.C1InputPanel2.Items.Add(Me.InputGroupHeader1)
        Me.C1InputPanel2.Items.Add(Me.Label3)
        Me.C1InputPanel2.Items.Add(Me.Check5)
        Me.C1InputPanel2.Items.Add(Me.Combo1)
        Me.C1InputPanel2.Items.Add(Me.Check9)
        Me.C1InputPanel2.Items.Add(Me.Combo4)
        Me.C1InputPanel2.Items.Add(Me.InputLabel5)
        Me.C1InputPanel2.Items.Add(Me.InputTrackBar1)
        Me.C1InputPanel2.Items.Add(Me.InputGroupHeader3)
        Me.C1InputPanel2.Items.Add(Me.LCLCombinationCombo)
        Me.C1InputPanel2.Items.Add(Me.LoadCaseDetailCombo)
        Me.C1InputPanel2.Items.Add(Me.InputSeparator2)
        Me.C1InputPanel2.Items.Add(Me.ResultTypeCombo)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox1)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox3)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox4)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox2)
        Me.C1InputPanel2.Items.Add(Me.SigmaXXRadioButton)
        Me.C1InputPanel2.Items.Add(Me.SigmaYYRadioButton)
        Me.C1InputPanel2.Items.Add(Me.TaoXYRadioButton)
        Me.C1InputPanel2.Items.Add(Me.fastReadingDataCheckbox)
        Me.C1InputPanel2.Items.Add(Me.InputLabel8)
        Me.C1InputPanel2.Items.Add(Me.InputTrackBar2)
        Me.C1InputPanel2.Items.Add(Me.InputLabel9)
        Me.C1InputPanel2.Items.Add(Me.InputTextBox2)
        Me.C1InputPanel2.Items.Add(Me.InputLabel7)
        Me.C1InputPanel2.Items.Add(Me.InputTextBox1)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox6)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox7)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox5)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox8)
        Me.C1InputPanel2.Items.Add(Me.InputCheckBox9)
        Me.C1InputPanel2.Items.Add(Me.InputLabel10)
        Me.C1InputPanel2.Items.Add(Me.InputTrackBar3)
        Me.C1InputPanel2.Location = New System.Drawing.Point(3, 3)
        Me.C1InputPanel2.Name = "C1InputPanel2"
        Me.C1InputPanel2.Size = New System.Drawing.Size(333, 682)
        Me.C1InputPanel2.TabIndex = 62
        '
        'InputGroupHeader2
        '
        Me.InputGroupHeader2.Collapsible = True
        Me.InputGroupHeader2.Name = "InputGroupHeader2"
        Me.InputGroupHeader2.Text = "Range"
        '
        'Label7
        '
        Me.Label7.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(50, 0, 0, 0)
        Me.Label7.Text = "Select Level Range"
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "From"
        Me.Label5.Width = 40
        '
        'Combo2
        '
        Me.Combo2.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Width = 125
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "To"
        Me.Label6.Width = 40
        '
        'Combo3
        '
        Me.Combo3.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.Combo3.Name = "Combo3"
        Me.Combo3.Width = 125
        '
        'Check52
        '
        Me.Check52.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check52.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check52.Name = "Check52"
        Me.Check52.Text = "Height labels"
        Me.Check52.Width = 91
        '
        'CheckBox12
        '
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Text = "Plan View"
        Me.CheckBox12.Visibility = C1.Win.C1InputPanel.Visibility.Hidden
        Me.CheckBox12.Width = 105
        '
        'Check10
        '
        Me.Check10.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check10.Name = "Check10"
        Me.Check10.Text = " Unselected Levels as Transparent"
        '
        'TrackBar1
        '
        Me.TrackBar1.Maximum = 255
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.StepFrequency = 50
        Me.TrackBar1.Value = 255
        Me.TrackBar1.Width = 71
        '
        'CheckBox2
        '
        Me.CheckBox2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Text = "Show ground"
        Me.CheckBox2.Width = 92
        '
        'CheckBox13
        '
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Text = "Slab thickness in color"
        '
        'InputCheckBox10
        '
        Me.InputCheckBox10.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputCheckBox10.Name = "InputCheckBox10"
        Me.InputCheckBox10.Text = "White background"
        Me.InputCheckBox10.Visibility = C1.Win.C1InputPanel.Visibility.Collapsed
        '
        'InputGroupHeader5
        '
        Me.InputGroupHeader5.Collapsed = True
        Me.InputGroupHeader5.Collapsible = True
        Me.InputGroupHeader5.Name = "InputGroupHeader5"
        Me.InputGroupHeader5.Text = "View"
        '
        'Check51
        '
        Me.Check51.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check51.Name = "Check51"
        Me.Check51.Text = "Perspective"
        Me.Check51.Width = 105
        '
        'CheckBox1
        '
        Me.CheckBox1.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "Deformed"
        Me.CheckBox1.Width = 85
        '
        'CheckBox8
        '
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Text = "with Undeformed Shape"
        Me.CheckBox8.Width = 150
        '
        'RadioButton13
        '
        Me.RadioButton13.Break = C1.Win.C1InputPanel.BreakType.None
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Text = "Triangles"
        Me.RadioButton13.Width = 85
        '
        'RadioButton14
        '
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Text = "Outline (Horizontal Drift)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Collapsed = True
        Me.GroupBox1.Collapsible = True
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Text = "Results"
        '
        'InputLabel3
        '
        Me.InputLabel3.Name = "InputLabel3"
        Me.InputLabel3.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.InputLabel3.Text = "Select Result Type"
        Me.InputLabel3.Width = 164
        '
        'InputComboBox1
        '
        Me.InputComboBox1.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.InputComboBox1.Name = "InputComboBox1"
        Me.InputComboBox1.Width = 127
        '
        'InputSeparator1
        '
        Me.InputSeparator1.Name = "InputSeparator1"
        '
        'RadioButton7
        '
        Me.RadioButton7.Break = C1.Win.C1InputPanel.BreakType.None
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Text = "Load case"
        Me.RadioButton7.Width = 165
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Width = 127
        '
        'RadioButton8
        '
        Me.RadioButton8.Break = C1.Win.C1InputPanel.BreakType.None
        Me.RadioButton8.Checked = True
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Text = "Load combination"
        Me.RadioButton8.Width = 153
        '
        'TrackBar6
        '
        Me.TrackBar6.Break = C1.Win.C1InputPanel.BreakType.None
        Me.TrackBar6.Minimum = 1
        Me.TrackBar6.Name = "TrackBar6"
        Me.TrackBar6.StepFrequency = 5
        Me.TrackBar6.Value = 1
        Me.TrackBar6.Width = 70
        '
        'Label15
        '
        Me.Label15.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.Label15.Name = "Label15"
        Me.Label15.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Label15.Text = "x1"
        '
        'InputButton2
        '
        Me.InputButton2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputButton2.Name = "InputButton2"
        Me.InputButton2.Padding = New System.Windows.Forms.Padding(2)
        Me.InputButton2.Text = "Clear"
        Me.InputButton2.Width = 80
        '
        'InputButton1
        '
        Me.InputButton1.Name = "InputButton1"
        Me.InputButton1.Text = "Show"
        Me.InputButton1.Width = 80
        '
        'Group2
        '
        Me.Group2.Collapsed = True
        Me.Group2.Collapsible = True
        Me.Group2.Name = "Group2"
        Me.Group2.Text = "Element Visibility"
        '
        'InputLabel6
        '
        Me.InputLabel6.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel6.Name = "InputLabel6"
        Me.InputLabel6.Padding = New System.Windows.Forms.Padding(105, 0, 0, 0)
        Me.InputLabel6.Text = "Label"
        '
        'Check1
        '
        Me.Check1.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Name = "Check1"
        Me.Check1.Text = "Slabs"
        Me.Check1.Width = 105
        '
        'Check12
        '
        Me.Check12.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check12.Name = "Check12"
        Me.Check12.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
        '
        'TrackBar2
        '
        Me.TrackBar2.Maximum = 255
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.StepFrequency = 50
        Me.TrackBar2.Value = 255
        Me.TrackBar2.Width = 70
        '
        'Check2
        '
        Me.Check2.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Name = "Check2"
        Me.Check2.Text = "Beams"
        Me.Check2.Width = 105
        '
        'Check22
        '
        Me.Check22.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check22.Name = "Check22"
        '
        'TrackBar3
        '
        Me.TrackBar3.Maximum = 255
        Me.TrackBar3.Name = "TrackBar3"
        Me.TrackBar3.StepFrequency = 50
        Me.TrackBar3.Value = 255
        Me.TrackBar3.Width = 70
        '
        'Check3
        '
        Me.Check3.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check3.Name = "Check3"
        Me.Check3.Text = "Walls above"
        Me.Check3.Width = 105
        '
        'Check32
        '
        Me.Check32.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check32.Name = "Check32"
        '
        'TrackBar4
        '
        Me.TrackBar4.Break = C1.Win.C1InputPanel.BreakType.None
        Me.TrackBar4.Maximum = 255
        Me.TrackBar4.Name = "TrackBar4"
        Me.TrackBar4.StepFrequency = 50
        Me.TrackBar4.Value = 255
        Me.TrackBar4.Width = 70
        '
        'Check31
        '
        Me.Check31.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check31.Name = "Check31"
        Me.Check31.Text = "Walls below"
        Me.Check31.Width = 87
        '
        'Check33
        '
        Me.Check33.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check33.Name = "Check33"
        Me.Check33.Text = "Core"
        Me.Check33.Width = 204
        '
        'CheckBox3
        '
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Text = "Hide Pin-Pin"
        '
        'Check4
        '
        Me.Check4.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check4.Name = "Check4"
        Me.Check4.Text = "Columns above"
        Me.Check4.Width = 105
        '
        'Check42
        '
        Me.Check42.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check42.Name = "Check42"
        '
        'TrackBar5
        '
        Me.TrackBar5.Break = C1.Win.C1InputPanel.BreakType.None
        Me.TrackBar5.Maximum = 255
        Me.TrackBar5.Name = "TrackBar5"
        Me.TrackBar5.StepFrequency = 50
        Me.TrackBar5.Value = 255
        Me.TrackBar5.Width = 70
        '
        'Check41
        '
        Me.Check41.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check41.Name = "Check41"
        Me.Check41.Text = "Columns below"
        Me.Check41.Width = 105
        '
        'Check8
        '
        Me.Check8.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check8.Name = "Check8"
        Me.Check8.Text = "Support lines"
        Me.Check8.Width = 105
        '
        'Check82
        '
        Me.Check82.Name = "Check82"
        Me.Check82.Padding = New System.Windows.Forms.Padding(2, 2, 75, 2)
        '
        'Check7
        '
        Me.Check7.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check7.Name = "Check7"
        Me.Check7.Text = "Tendons"
        Me.Check7.Width = 105
        '
        'Check72
        '
        Me.Check72.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check72.Name = "Check72"
        '
        'ComboBox11
        '
        Me.ComboBox11.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.ComboBox11.Height = 25
        Me.ComboBox11.Name = "ComboBox11"
        Me.ComboBox11.Width = 164
        '
        'GroupBox5
        '
        Me.GroupBox5.Collapsible = True
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Text = "Load Visibility"
        '
        'InputLabel4
        '
        Me.InputLabel4.Name = "InputLabel4"
        Me.InputLabel4.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.InputLabel4.Text = "Select load case"
        Me.InputLabel4.Width = 152
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.ComboBox1.MaxDropDownItems = 80
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Width = 130
        '
        'InputLabel2
        '
        Me.InputLabel2.Name = "InputLabel2"
        Me.InputLabel2.Padding = New System.Windows.Forms.Padding(80, 0, 0, 0)
        Me.InputLabel2.Text = "Magnitude"
        '
        'InputLabel1
        '
        Me.InputLabel1.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.InputLabel1.Name = "InputLabel1"
        Me.InputLabel1.Padding = New System.Windows.Forms.Padding(80, 0, 0, 0)
        Me.InputLabel1.Text = "Magnitude"
        '
        'CheckBox33
        '
        Me.CheckBox33.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox33.Name = "CheckBox33"
        Me.CheckBox33.Text = "Point loads"
        Me.CheckBox33.Width = 87
        '
        'CheckBox6
        '
        Me.CheckBox6.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Width = 55
        '
        'CheckBox4
        '
        Me.CheckBox4.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Text = "Line loads"
        Me.CheckBox4.Width = 105
        '
        'CheckBox7
        '
        Me.CheckBox7.Name = "CheckBox7"
        '
        'CheckBox5
        '
        Me.CheckBox5.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Text = "Pressure"
        Me.CheckBox5.Width = 87
        '
        'CheckBox9
        '
        Me.CheckBox9.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Width = 55
        '
        'CheckBox10
        '
        Me.CheckBox10.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Text = "Lateral loads"
        Me.CheckBox10.Width = 105
        '
        'CheckBox11
        '
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Width = 55
        '
        'CheckBox14
        '
        Me.CheckBox14.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Text = "Area loads"
        Me.CheckBox14.Width = 87
        '
        'CheckBox15
        '
        Me.CheckBox15.Break = C1.Win.C1InputPanel.BreakType.None
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Width = 55
        '
        'InputGroupHeader1
        '
        Me.InputGroupHeader1.Collapsed = True
        Me.InputGroupHeader1.Collapsible = True
        Me.InputGroupHeader1.Name = "InputGroupHeader1"
        Me.InputGroupHeader1.Text = "Animation"
        '
        'Label3
        '
        Me.Label3.Break = C1.Win.C1InputPanel.BreakType.Row
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Floor Mass Centroid"
        Me.Label3.Width = 200
        '
        'Check5
        '
        Me.Check5.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check5.Name = "Check5"
        Me.Check5.Text = "Animate"
        Me.Check5.Width = 129
        '
        'Combo1
        '
        Me.Combo1.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.Combo1.Height = 25
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Width = 154
        '
        'Check9
        '
        Me.Check9.Break = C1.Win.C1InputPanel.BreakType.None
        Me.Check9.Name = "Check9"
        Me.Check9.Text = "Build"
        Me.Check9.Width = 129
        '
        'Combo4
        '
        Me.Combo4.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.Combo4.Height = 25
        Me.Combo4.Name = "Combo4"
        Me.Combo4.Width = 154
        '
        'InputLabel5
        '
        Me.InputLabel5.Name = "InputLabel5"
        Me.InputLabel5.Text = "Speed"
        Me.InputLabel5.Width = 43
        '
        'InputTrackBar1
        '
        Me.InputTrackBar1.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputTrackBar1.Maximum = 5
        Me.InputTrackBar1.Minimum = 1
        Me.InputTrackBar1.Name = "InputTrackBar1"
        Me.InputTrackBar1.StepFrequency = 5
        Me.InputTrackBar1.Value = 3
        Me.InputTrackBar1.Width = 59
        '
        'InputGroupHeader3
        '
        Me.InputGroupHeader3.Collapsible = True
        Me.InputGroupHeader3.Name = "InputGroupHeader3"
        Me.InputGroupHeader3.Text = "Internal Forces Diagrams"
        '
        'LCLCombinationCombo
        '
        Me.LCLCombinationCombo.Break = C1.Win.C1InputPanel.BreakType.None
        Me.LCLCombinationCombo.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.LCLCombinationCombo.Name = "LCLCombinationCombo"
        Me.LCLCombinationCombo.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.LCLCombinationCombo.Width = 112
        '
        'LoadCaseDetailCombo
        '
        Me.LoadCaseDetailCombo.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.LoadCaseDetailCombo.Name = "LoadCaseDetailCombo"
        Me.LoadCaseDetailCombo.Width = 183
        '
        'InputSeparator2
        '
        Me.InputSeparator2.Name = "InputSeparator2"
        '
        'ResultTypeCombo
        '
        Me.ResultTypeCombo.DropDownStyle = C1.Win.C1InputPanel.InputComboBoxStyle.DropDownList
        Me.ResultTypeCombo.Name = "ResultTypeCombo"
        Me.ResultTypeCombo.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.ResultTypeCombo.Width = 141
        '
        'InputCheckBox1
        '
        Me.InputCheckBox1.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputCheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InputCheckBox1.Name = "InputCheckBox1"
        Me.InputCheckBox1.Text = "Mx"
        Me.InputCheckBox1.Width = 39
        '
        'InputCheckBox3
        '
        Me.InputCheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.InputCheckBox3.Name = "InputCheckBox3"
        Me.InputCheckBox3.Text = "My"
        Me.InputCheckBox3.Width = 39
        '
        'InputCheckBox4
        '
        Me.InputCheckBox4.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputCheckBox4.Name = "InputCheckBox4"
        Me.InputCheckBox4.Text = "Vx"
        Me.InputCheckBox4.Width = 36
        '
        'InputCheckBox2
        '
        Me.InputCheckBox2.Name = "InputCheckBox2"
        Me.InputCheckBox2.Text = "Vy"
        Me.InputCheckBox2.Width = 39
        '
        'SigmaXXRadioButton
        '
        Me.SigmaXXRadioButton.Break = C1.Win.C1InputPanel.BreakType.None
        Me.SigmaXXRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SigmaXXRadioButton.Name = "SigmaXXRadioButton"
        Me.SigmaXXRadioButton.Text = "σx"
        Me.SigmaXXRadioButton.Width = 40
        '
        'SigmaYYRadioButton
        '
        Me.SigmaYYRadioButton.Break = C1.Win.C1InputPanel.BreakType.None
        Me.SigmaYYRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SigmaYYRadioButton.Name = "SigmaYYRadioButton"
        Me.SigmaYYRadioButton.Text = "σy"
        Me.SigmaYYRadioButton.Width = 40
        '
        'TaoXYRadioButton
        '
        Me.TaoXYRadioButton.Break = C1.Win.C1InputPanel.BreakType.None
        Me.TaoXYRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TaoXYRadioButton.Name = "TaoXYRadioButton"
        Me.TaoXYRadioButton.Text = "τxy"
        Me.TaoXYRadioButton.Width = 49
        '
        'fastReadingDataCheckbox
        '
        Me.fastReadingDataCheckbox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.fastReadingDataCheckbox.Name = "fastReadingDataCheckbox"
        Me.fastReadingDataCheckbox.Text = "fast read data"
        Me.fastReadingDataCheckbox.Width = 98
        '
        'InputLabel8
        '
        Me.InputLabel8.Name = "InputLabel8"
        Me.InputLabel8.Text = "Scale"
        Me.InputLabel8.Width = 35
        '
        'InputTrackBar2
        '
        Me.InputTrackBar2.Minimum = 1
        Me.InputTrackBar2.Name = "InputTrackBar2"
        Me.InputTrackBar2.TickFrequency = 2
        Me.InputTrackBar2.Value = 5
        Me.InputTrackBar2.Width = 70
        '
        'InputLabel9
        '
        Me.InputLabel9.Name = "InputLabel9"
        Me.InputLabel9.Text = "Max. Value (MPa)"
        Me.InputLabel9.Width = 108
        '
        'InputTextBox2
        '
        Me.InputTextBox2.Height = 26
        Me.InputTextBox2.Name = "InputTextBox2"
        Me.InputTextBox2.Width = 50
        '
        'InputLabel7
        '
        Me.InputLabel7.Name = "InputLabel7"
        Me.InputLabel7.Text = "Min. Value (MPa)"
        Me.InputLabel7.Width = 108
        '
        'InputTextBox1
        '
        Me.InputTextBox1.Height = 26
        Me.InputTextBox1.Name = "InputTextBox1"
        Me.InputTextBox1.Width = 50
        '
        'InputCheckBox6
        '
        Me.InputCheckBox6.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputCheckBox6.Name = "InputCheckBox6"
        Me.InputCheckBox6.Text = "value"
        Me.InputCheckBox6.Width = 50
        '
        'InputCheckBox7
        '
        Me.InputCheckBox7.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputCheckBox7.Name = "InputCheckBox7"
        Me.InputCheckBox7.Text = "column label"
        Me.InputCheckBox7.Width = 93
        '
        'InputCheckBox5
        '
        Me.InputCheckBox5.Name = "InputCheckBox5"
        Me.InputCheckBox5.Text = "wall label"
        Me.InputCheckBox5.Width = 113
        '
        'InputCheckBox8
        '
        Me.InputCheckBox8.Break = C1.Win.C1InputPanel.BreakType.None
        Me.InputCheckBox8.Name = "InputCheckBox8"
        Me.InputCheckBox8.Text = "All columns"
        Me.InputCheckBox8.Width = 96
        '
        'InputCheckBox9
        '
        Me.InputCheckBox9.Name = "InputCheckBox9"
        Me.InputCheckBox9.Text = "All walls"
        Me.InputCheckBox9.Width = 96
        '
        'InputLabel10
        '
        Me.InputLabel10.Name = "InputLabel10"
        Me.InputLabel10.Text = "Background Fading"
        Me.InputLabel10.Width = 114
        '
        'InputTrackBar3
        '
        Me.InputTrackBar3.Maximum = 100
        Me.InputTrackBar3.Minimum = 1
        Me.InputTrackBar3.Name = "InputTrackBar3"
        Me.InputTrackBar3.TickFrequency = 2
        Me.InputTrackBar3.Value = 40
        Me.InputTrackBar3.Width = 70
        '
        'C1SplitterPanel1
        '
        Me.C1SplitterPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.C1SplitterPanel1.BorderWidth = 1
        Me.C1SplitterPanel1.Controls.Add(Me.TrackBar12)
        Me.C1SplitterPanel1.Controls.Add(Me.TrackBar11)
        Me.C1SplitterPanel1.Controls.Add(Me.TrackBar10)
        Me.C1SplitterPanel1.Controls.Add(Me.TrackBar9)
        Me.C1SplitterPanel1.Controls.Add(Me.TrackBar8)
        Me.C1SplitterPanel1.Controls.Add(Me.TrackBar7)
        Me.C1SplitterPanel1.Controls.Add(Me.Button1)
        Me.C1SplitterPanel1.Controls.Add(Me.PictureBox3)
        Me.C1SplitterPanel1.Controls.Add(Me.PictureBox1)
        Me.C1SplitterPanel1.Controls.Add(Me.PictureBox2)
        Me.C1SplitterPanel1.Controls.Add(Me.DataGridView2)
        Me.C1SplitterPanel1.Controls.Add(Me.DataGridView1)
        Me.C1SplitterPanel1.Controls.Add(Me.SSCommand1)
        Me.C1SplitterPanel1.Controls.Add(Me.ToolStrip1)
        Me.C1SplitterPanel1.Controls.Add(Me.Label11)
        Me.C1SplitterPanel1.Controls.Add(Me.Label4)
        Me.C1SplitterPanel1.Controls.Add(Me.ProgressBar1)
        Me.C1SplitterPanel1.Controls.Add(Me.Viewport1)
        Me.C1SplitterPanel1.Dock = C1.Win.C1SplitContainer.PanelDockStyle.Left
        Me.C1SplitterPanel1.KeepRelativeSize = False
        Me.C1SplitterPanel1.Location = New System.Drawing.Point(2, 23)
        Me.C1SplitterPanel1.Name = "C1SplitterPanel1"
        Me.C1SplitterPanel1.ResizeWhileDragging = True
        Me.C1SplitterPanel1.Size = New System.Drawing.Size(720, 688)
        Me.C1SplitterPanel1.SizeRatio = 53.368R
        Me.C1SplitterPanel1.TabIndex = 0
        Me.C1SplitterPanel1.Text = "3D View"
        Me.C1SplitterPanel1.Width = 722
        '
        'TrackBar12
        '
        Me.TrackBar12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar12.Location = New System.Drawing.Point(117, 568)
        Me.TrackBar12.Maximum = 20
        Me.TrackBar12.Minimum = 1
        Me.TrackBar12.Name = "TrackBar12"
        Me.TrackBar12.Size = New System.Drawing.Size(91, 45)
        Me.TrackBar12.TabIndex = 73
        Me.TrackBar12.Value = 1
        Me.TrackBar12.Visible = False
        '
        'TrackBar11
        '
        Me.TrackBar11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar11.Location = New System.Drawing.Point(117, 517)
        Me.TrackBar11.Maximum = 20
        Me.TrackBar11.Minimum = 1
        Me.TrackBar11.Name = "TrackBar11"
        Me.TrackBar11.Size = New System.Drawing.Size(94, 45)
        Me.TrackBar11.TabIndex = 72
        Me.TrackBar11.Value = 1
        Me.TrackBar11.Visible = False
        '
        'TrackBar10
        '
        Me.TrackBar10.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar10.Location = New System.Drawing.Point(117, 466)
        Me.TrackBar10.Maximum = 20
        Me.TrackBar10.Minimum = 1
        Me.TrackBar10.Name = "TrackBar10"
        Me.TrackBar10.Size = New System.Drawing.Size(94, 45)
        Me.TrackBar10.TabIndex = 71
        Me.TrackBar10.Value = 1
        Me.TrackBar10.Visible = False
        '
        'TrackBar9
        '
        Me.TrackBar9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar9.Location = New System.Drawing.Point(21, 568)
        Me.TrackBar9.Maximum = 20
        Me.TrackBar9.Minimum = 1
        Me.TrackBar9.Name = "TrackBar9"
        Me.TrackBar9.Size = New System.Drawing.Size(75, 45)
        Me.TrackBar9.TabIndex = 70
        Me.TrackBar9.Value = 1
        Me.TrackBar9.Visible = False
        '
        'TrackBar8
        '
        Me.TrackBar8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar8.Location = New System.Drawing.Point(21, 517)
        Me.TrackBar8.Maximum = 20
        Me.TrackBar8.Minimum = 1
        Me.TrackBar8.Name = "TrackBar8"
        Me.TrackBar8.Size = New System.Drawing.Size(75, 45)
        Me.TrackBar8.TabIndex = 69
        Me.TrackBar8.Value = 1
        Me.TrackBar8.Visible = False
        '
        'TrackBar7
        '
        Me.TrackBar7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TrackBar7.Location = New System.Drawing.Point(21, 466)
        Me.TrackBar7.Maximum = 20
        Me.TrackBar7.Minimum = 1
        Me.TrackBar7.Name = "TrackBar7"
        Me.TrackBar7.Size = New System.Drawing.Size(75, 45)
        Me.TrackBar7.TabIndex = 68
        Me.TrackBar7.Value = 1
        Me.TrackBar7.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(563, 644)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 27)
        Me.Button1.TabIndex = 66
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(8, 12)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(87, 41)
        Me.PictureBox3.TabIndex = 65
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(8, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(85, 41)
        Me.PictureBox1.TabIndex = 63
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(6, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(134, 46)
        Me.PictureBox2.TabIndex = 64
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.AllowUserToResizeColumns = False
        Me.DataGridView2.AllowUserToResizeRows = False
        Me.DataGridView2.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(8, 12)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.Size = New System.Drawing.Size(118, 531)
        Me.DataGridView2.TabIndex = 62
        Me.DataGridView2.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(6, 12)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(120, 180)
        Me.DataGridView1.TabIndex = 61
        Me.DataGridView1.Visible = False
        '
        'SSCommand1
        '
        Me.SSCommand1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SSCommand1.Image = CType(resources.GetObject("SSCommand1.Image"), System.Drawing.Image)
        Me.SSCommand1.Location = New System.Drawing.Point(644, 643)
        Me.SSCommand1.Name = "SSCommand1"
        Me.SSCommand1.Size = New System.Drawing.Size(73, 28)
        Me.SSCommand1.TabIndex = 60
        Me.SSCommand1.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 639)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(42, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.CheckOnClick = True
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "ToolStripButton4"
        Me.ToolStripButton4.ToolTipText = "Zoom"
        Me.ToolStripButton4.Visible = False
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.CheckOnClick = True
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "ToolStripButton5"
        Me.ToolStripButton5.ToolTipText = "Zoom Window"
        Me.ToolStripButton5.Visible = False
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.CheckOnClick = True
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton6.Text = "ToolStripButton6"
        Me.ToolStripButton6.ToolTipText = "Pan"
        Me.ToolStripButton6.Visible = False
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.CheckOnClick = True
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = CType(resources.GetObject("ToolStripButton7.Image"), System.Drawing.Image)
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton7.Text = "ToolStripButton7"
        Me.ToolStripButton7.ToolTipText = "Rotate"
        Me.ToolStripButton7.Visible = False
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(30, 22)
        Me.ToolStripLabel1.Text = "Find"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator2.Visible = False
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.CheckOnClick = True
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Select"
        Me.ToolStripButton1.Visible = False
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.CheckOnClick = True
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Net Select"
        Me.ToolStripButton2.Visible = False
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.CheckOnClick = True
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Delete"
        Me.ToolStripButton3.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 670)
        Me.Label11.MaximumSize = New System.Drawing.Size(300, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(45, 13)
        Me.Label11.TabIndex = 59
        Me.Label11.Text = "Label11"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 670)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "Label4"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(152, 644)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(356, 20)
        Me.ProgressBar1.TabIndex = 6
        Me.ProgressBar1.Visible = False
        '
        'Viewport1
        '
        Me.Viewport1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Viewport1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Viewport1.Location = New System.Drawing.Point(3, 3)
        Me.Viewport1.Name = "Viewport1"
        Me.Viewport1.Rendered = DisplayModeSettingsRendered1
        Me.Viewport1.Size = New System.Drawing.Size(714, 626)
        Me.Viewport1.TabIndex = 67
        Me.Viewport1.Text = "ViewportLayout1"
        Me.Viewport1.Viewports.Add(Viewport1)
        '
        'Picture5
        '
        Me.Picture5.Location = New System.Drawing.Point(509, 515)
        Me.Picture5.Name = "Picture5"
        Me.Picture5.Size = New System.Drawing.Size(23, 19)
        Me.Picture5.TabIndex = 1
        Me.Picture5.TabStop = False
        Me.Picture5.Visible = False
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 746)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 13)
        Me.Label13.TabIndex = 60
        Me.Label13.Text = "Label13"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1099, 24)
        Me.MenuStrip1.TabIndex = 61
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ToolStripSeparator3, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SaveToolStripMenuItem.Text = "&Save to image"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(185, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BRANORIOHomeToolStripMenuItem, Me.ToolStripSeparator1, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'BRANORIOHomeToolStripMenuItem
        '
        Me.BRANORIOHomeToolStripMenuItem.Image = CType(resources.GetObject("BRANORIOHomeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BRANORIOHomeToolStripMenuItem.Name = "BRANORIOHomeToolStripMenuItem"
        Me.BRANORIOHomeToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.BRANORIOHomeToolStripMenuItem.Text = "BRANORIO Home"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(157, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Form_EyeShot3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1099, 788)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Command2)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(933, 685)
        Me.Name = "Form_EyeShot3D"
        Me.Text = "Form2"
        Me.Panel1.ResumeLayout(False)
        CType(Me.C1SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitContainer1.ResumeLayout(False)
        Me.C1SplitterPanel2.ResumeLayout(False)
        CType(Me.C1InputPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1SplitterPanel1.ResumeLayout(False)
        Me.C1SplitterPanel1.PerformLayout()
        CType(Me.TrackBar12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.Viewport1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
