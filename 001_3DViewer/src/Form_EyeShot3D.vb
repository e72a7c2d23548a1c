' Declares the controls and working state of a Windows Forms window that draws a model in an
' Eyeshot ViewportLayout, with ComponentOne input panels, two grids, a menu, toolbar, timers and a
' print document. Next to the controls it holds per-category settings: colours, transparency
' integers, minimum and maximum bounds, and sizes for several load categories. Model geometry is
' kept in arrays of myBlock, most paired with a label array of myLeaderAndText. Every array and
' list here starts as Nothing, and every number, flag and colour starts at its type default, until
' some code assigns it.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Form_EyeShot3D
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control visible to the whole assembly. WithEvents lets methods in this
    ''' class attach to its events through Handles clauses. Assigning a new instance to one of these
    ''' fields moves those handlers from the old object to the new one.
    ''' </summary>
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Picture5 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BRANORIOHomeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ComponentOne split container with its two splitter panels, which hold the parts of the
    ''' window laid side by side.
    ''' </summary>
    Friend WithEvents C1SplitContainer1 As C1.Win.C1SplitContainer.C1SplitContainer
    Friend WithEvents C1SplitterPanel1 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents C1SplitterPanel2 As C1.Win.C1SplitContainer.C1SplitterPanel
    Friend WithEvents SSCommand1 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The InputLabel, InputComboBox, InputCheckBox, InputTrackBar, InputRadioButton, InputButton,
    ''' InputTextBox, InputSeparator and InputGroupHeader fields are items hosted by a C1InputPanel
    ''' rather than standalone WinForms controls, so their properties and events follow the
    ''' ComponentOne input panel API.
    ''' </summary>
    Friend WithEvents C1InputPanel2 As C1.Win.C1InputPanel.C1InputPanel
    Friend WithEvents InputGroupHeader2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents Label7 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents Label5 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents Combo2 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents Label6 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents Combo3 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents CheckBox2 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox12 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check52 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check10 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents TrackBar1 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents CheckBox13 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputGroupHeader5 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents Check51 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox1 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents RadioButton13 As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents CheckBox8 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents RadioButton14 As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents GroupBox1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents RadioButton7 As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents ComboBox2 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents RadioButton8 As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents TrackBar6 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents Label15 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputButton2 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents InputButton1 As C1.Win.C1InputPanel.InputButton
    Friend WithEvents Group2 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents InputLabel6 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents Check1 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check12 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents TrackBar2 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents Check2 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check22 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents TrackBar3 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents Check3 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check32 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents TrackBar4 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents Check31 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check33 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox3 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check4 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check42 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents TrackBar5 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents Check41 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check8 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check82 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check7 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Check72 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents ComboBox11 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents GroupBox5 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents ComboBox1 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel2 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputLabel1 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents CheckBox33 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox6 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox4 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox7 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox5 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox9 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox10 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox11 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputLabel3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputComboBox1 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputSeparator1 As C1.Win.C1InputPanel.InputSeparator
    Friend WithEvents InputLabel4 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputGroupHeader1 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents Label3 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents Check5 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Combo1 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents Check9 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Combo4 As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputLabel5 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputTrackBar1 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents InputGroupHeader3 As C1.Win.C1InputPanel.InputGroupHeader
    Friend WithEvents LCLCombinationCombo As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents LoadCaseDetailCombo As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputSeparator2 As C1.Win.C1InputPanel.InputSeparator
    Friend WithEvents ResultTypeCombo As C1.Win.C1InputPanel.InputComboBox
    Friend WithEvents InputCheckBox1 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputCheckBox3 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputCheckBox4 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputCheckBox2 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents SigmaXXRadioButton As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents TaoXYRadioButton As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputLabel9 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputTextBox2 As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents InputLabel7 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputTextBox1 As C1.Win.C1InputPanel.InputTextBox
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents InputCheckBox6 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputCheckBox5 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputCheckBox7 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputLabel8 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputTrackBar2 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents SigmaYYRadioButton As C1.Win.C1InputPanel.InputRadioButton
    Friend WithEvents InputCheckBox8 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents InputCheckBox9 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InputLabel10 As C1.Win.C1InputPanel.InputLabel
    Friend WithEvents InputTrackBar3 As C1.Win.C1InputPanel.InputTrackBar
    Friend WithEvents InputCheckBox10 As C1.Win.C1InputPanel.InputCheckBox
    ''' <summary>
    ''' The only Eyeshot ViewportLayout declared in this class.
    ''' </summary>
    Friend WithEvents Viewport1 As devDept.Eyeshot.ViewportLayout
    ''' <summary>
    ''' TrackBar7 to TrackBar12 are standard WinForms TrackBar controls, unlike the C1 InputTrackBar
    ''' items above. Their Value is an Integer bounded by Minimum and Maximum.
    ''' </summary>
    Friend WithEvents TrackBar12 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar11 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar10 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar9 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar8 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar7 As System.Windows.Forms.TrackBar
    Friend WithEvents fastReadingDataCheckbox As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox14 As C1.Win.C1InputPanel.InputCheckBox
    Friend WithEvents CheckBox15 As C1.Win.C1InputPanel.InputCheckBox

    ''' <summary>
    ''' A Dim at class level is Private, so these fields are reachable only inside Form_EyeShot3D.
    ''' The Boolean starts False and the Integer starts 0.
    ''' </summary>
    Dim plot_label_with_elements As Boolean
    Dim ESC_key As Integer

    ''' <summary>
    ''' Single fields start at 0 until assigned, so dividing by dmax before it is set yields
    ''' Infinity or NaN rather than an exception.
    ''' </summary>
    Private totHht As Single
    Private dmax As Single

    ''' <summary>
    ''' Lower and upper bounds on x, y and z. All six stay 0 until assigned, so any min-to-max span
    ''' is 0 before then.
    ''' </summary>
    Private xmaxL As Single
    Private xminL As Single
    Private ymaxL As Single
    Private yminL As Single
    Private zmaxL As Single
    Private zminL As Single

    ''' <summary>
    ''' WithEvents lets this class handle the PrintDocument's BeginPrint, PrintPage and EndPrint
    ''' events through Handles clauses. m_PagesPrinted is a plain counter that starts at 0.
    ''' </summary>
    Private WithEvents m_PrintScreenShot As PrintDocument
    Private m_PagesPrinted As Integer

    ''' <summary>
    ''' Holds a Bitmap and is Nothing until one is assigned.
    ''' </summary>
    Dim bm_Viewport As Bitmap

    ''' <summary>
    ''' Transparency settings for six element categories, stored as Integer and each starting at 0.
    ''' </summary>
    Dim slab_transparent As Integer
    Dim beam_transparent As Integer
    Dim wall_transparent As Integer
    Dim column_transparent As Integer
    Dim building_transparent As Integer
    Dim soil_transparent As Integer

    ''' <summary>
    ''' One colour per element category. Color is a structure, so each field starts as Color.Empty,
    ''' whose alpha is 0, until a colour is assigned.
    ''' </summary>
    Dim wall_color As Color
    Dim wall_core_color As Color
    Dim wall_void_color As Color
    Dim slab_void_color As Color
    Dim slab_color As Color
    Dim column_color As Color
    Dim columncircle_color As Color
    Dim columncomplex_color As Color
    Dim beam_color As Color
    Dim geometryline_color As Color
    Dim pile_color As Color
    Dim bracing_color As Color
    Dim columninclined_color As Color
    Dim find_color As Color
    Dim findtendon_color As Color
    Dim find_load_color As Color
    Dim soil_color As Color

    ''' <summary>
    ''' More per-category colours, including the PL, LL, PP and HL load categories. Their magnitude
    ''' bounds and sizes are declared further down.
    ''' </summary>
    Dim ribbed_slab_color As Color
    Dim spring_color As Color
    Dim tendon_color As Color
    Dim supportline_color As Color
    Dim PL_color As Color

    Dim LL_color As Color

    Dim PP_color As Color
    Dim HL_color As Color


    ''' <summary>
    ''' This field is Public, unlike most of the state here, so other classes can read or change it.
    ''' True until the Load has run, so handlers raised while the designer sets the controls return.
    ''' </summary>
    Public FormLoading As Boolean = True

    ''' <summary>
    ''' Boolean flag that starts False.
    ''' </summary>
    Dim TendonShow_Error As Boolean

    ''' <summary>
    ''' Integer and Single settings that start at 0 until assigned.
    ''' </summary>
    Dim drape_factor As Integer

    Dim zG As Single

    ''' <summary>
    ''' Magnitude and length bounds come in min and max pairs for the HL, PP, AL, PL and LL
    ''' categories. Not every category has both kinds: HL has magnitude bounds only, while AL, PP,
    ''' PL and LL have both. Adding a category means adding both fields of each pair it needs.
    ''' </summary>
    Dim max_HL_mag As Single
    Dim min_HL_mag As Single
    Dim max_PP_mag As Single
    Dim min_PP_mag As Single
    Dim max_AL_mag As Single
    Dim min_AL_mag As Single
    Dim min_AL_length As Single
    Dim max_AL_length As Single
    Dim min_PP_length As Single
    Dim max_PP_length As Single
    Dim min_LL_length As Single
    Dim max_LL_length As Single
    Dim min_PL_length As Single
    Dim max_PL_length As Single

    Dim max_PL_mag As Single
    Dim min_PL_mag As Single
    Dim max_LL_mag As Single
    Dim min_LL_mag As Single


    ''' <summary>
    ''' Three Single sizes for the PL category, with a matching three for LL below. HL, PP and AL
    ''' have no such fields here.
    ''' </summary>
    Dim line_dia_PL As Single
    Dim arrow_dia_PL As Single
    Dim arrow_length_PL As Single

    Dim line_dia_LL As Single
    Dim arrow_dia_LL As Single
    Dim arrow_length_LL As Single

    ''' <summary>
    ''' Integer settings that start at 0, as does iloadcase below.
    ''' </summary>
    Dim slices_load As Integer

    Dim max_dim As Single
    Dim min_dim As Single

    Dim iloadcase As Integer

    ''' <summary>
    ''' An Eyeshot Quad entity, Nothing until one is created.
    ''' </summary>
    Dim m_ground As Quad


    ''' <summary>
    ''' Arrays are declared without bounds, so each is Nothing until created with ReDim or
    ''' assignment. Reading Length or an element before that throws NullReferenceException. ReDim
    ''' Preserve keeps existing elements when an array grows.
    ''' </summary>
    Dim b_slabmeshgroup() As myBlock
    Dim m_slabmeshgroup_label() As myLeaderAndText

    Dim b_slab() As myBlock
    Dim m_slab_label() As myLeaderAndText

    Dim b_geometrylinegroups() As myBlock
    Dim m_geometrylinegroups_label() As myLeaderAndText

    Dim b_PP() As myBlock
    Dim m_PP_label() As myLeaderAndText

    ''' <summary>
    ''' b_soil has no label array beside it, unlike most categories here.
    ''' </summary>
    Dim b_soil() As myBlock

    Dim b_beam() As myBlock
    Dim m_beam_label() As myLeaderAndText

    Dim b_wall() As myBlock
    Dim m_wall_label() As myLeaderAndText
    ''' <summary>
    ''' A second label array for the wall category, with no myBlock array of its own.
    ''' </summary>
    Dim m_SWC_label() As myLeaderAndText

    Dim b_br() As myBlock
    Dim m_br_label() As myLeaderAndText

    Dim b_col() As myBlock
    Dim m_col_label() As myLeaderAndText

    Dim b_col_inc() As myBlock
    Dim m_col_inc_label() As myLeaderAndText

    Dim b_pile() As myBlock
    Dim m_pile_label() As myLeaderAndText

    Dim b_spring() As myBlock
    Dim m_spring_label() As myLeaderAndText

    Dim b_PL() As myBlock
    Dim m_PL_label() As myLeaderAndText

    Dim b_LL() As myBlock
    Dim m_LL_label() As myLeaderAndText

    Dim b_HL() As myBlock
    Dim m_HL_label() As myLeaderAndText

    Dim b_AL() As myBlock
    Dim m_AL_label() As myLeaderAndText

    Dim b_tendon() As myBlock
    Dim m_tendon_label() As myLeaderAndText

    Dim b_supportline() As myBlock
    Dim m_supportline_label() As myLeaderAndText

    ''' <summary>
    ''' Level lines have no one-dimensional label array. Their labels sit in the two-dimensional
    ''' m_level_labels below.
    ''' </summary>
    Dim b_level_lines() As myBlock

    ''' <summary>
    ''' Rank-two array of Eyeshot TextOnly labels. Each access needs two subscripts, and ReDim
    ''' Preserve on it may change only the last dimension; changing the first throws at run time.
    ''' </summary>
    Dim m_level_labels(,) As devDept.Eyeshot.Labels.TextOnly


    ''' <summary>
    ''' Deformed-shape arrays for slabs, walls, columns and inclined columns. Slabs have two arrays,
    ''' with hor and triangle suffixes, while the other categories have one.
    ''' </summary>
    Dim b_slab_deformed_hor() As myBlock
    Dim b_slab_deformed_triangle() As myBlock
    Dim b_wall_deformed() As myBlock
    Dim b_col_deformed() As myBlock
    Dim b_col_inc_deformed() As myBlock

    ''' <summary>
    ''' Undeformed wire arrays for the same four categories as the deformed arrays above.
    ''' </summary>
    Dim b_slab_undeformed_wire() As myBlock
    Dim b_wall_undeformed_wire() As myBlock
    Dim b_col_undeformed_wire() As myBlock
    Dim b_col_inc_undeformed_wire() As myBlock

    'Mode shape

    Dim b_jointbox_modeshape As myBlock
    ''' <summary>
    ''' Unlike the single b_jointbox_modeshape, these are arrays for columns, walls and slabs.
    ''' Inclined columns have no mode-shape array.
    ''' </summary>
    Dim b_col_modeshape() As myBlock
    Dim b_wall_modeshape() As myBlock
    Dim b_slab_modeshape() As myBlock

    ''' <summary>
    ''' Starts at 0, so any value multiplied by scale_factor before it is set comes out as 0.
    ''' </summary>
    Dim scale_factor As Single

    ''' <summary>
    ''' Six integer lists, each Nothing until created with New. Calling Add or Count on one before
    ''' that throws NullReferenceException. Among them only iwalls_to_plot is Public.
    ''' </summary>
    Dim columns_to_plot As System.Collections.Generic.List(Of Integer)
    Dim walls_to_plot As System.Collections.Generic.List(Of Integer)
    Dim columnsInc_to_plot As System.Collections.Generic.List(Of Integer)
    Dim icolumns_to_plot As System.Collections.Generic.List(Of Integer)
    Public iwalls_to_plot As System.Collections.Generic.List(Of Integer)
    Dim icolumnsInc_to_plot As System.Collections.Generic.List(Of Integer)
    ''' <summary>
    ''' Integer that starts at 0.
    ''' </summary>
    Dim Column_or_Wall As Integer

    ''' <summary>
    ''' Public Eyeshot Legend, so code outside this class can read or replace it.
    ''' </summary>
    Public Legend0 As devDept.Eyeshot.Legend

    ''' <summary>
    ''' WithEvents lets this class handle MessageRelay events through Handles clauses once an
    ''' instance is assigned.
    ''' </summary>
    Dim WithEvents receiveMsg As MessageRelay

    ''' <summary>
    ''' List of Single values, Nothing until created.
    ''' </summary>
    Dim pointList As List(Of Single)

    ''' <summary>
    ''' Boolean starting False and Integer starting 0 until assigned.
    ''' </summary>
    Dim userinputMaxMinV As Boolean
    Dim OpenFilterIndex As Integer
End Class
