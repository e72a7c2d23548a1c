' Stand-in for the ComponentOne C1.Win.C1InputPanel library, written for this project; not the vendor's code.

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1InputPanel

    ''' <summary>A check box item.</summary>
    Public Class InputCheckBox
        Inherits InputComponent

        Private ReadOnly mBox As CheckBox

        Public Event CheckedChanged(sender As Object, e As EventArgs)

        Public Sub New()
            MyBase.New(New CheckBox())
            mBox = DirectCast(InnerControl, CheckBox)
            mBox.AutoSize = False
            AddHandler mBox.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(Me, e)
        End Sub

        Public Property Checked As Boolean
            Get
                Return mBox.Checked
            End Get
            Set(value As Boolean)
                mBox.Checked = value
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return mBox.CheckState
            End Get
            Set(value As CheckState)
                mBox.CheckState = value
            End Set
        End Property

        Friend Overrides ReadOnly Property WidthFitsText As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Return MeasureCheckItem(InnerControl)
        End Function

        ''' <summary>Size of a check box or radio button: the box, a gap and the text on one line.
        ''' (Mono's preferred size for these controls is only their default size.)</summary>
        Friend Shared Function MeasureCheckItem(c As Control) As Size
            Dim text As Size = TextRenderer.MeasureText(If(c.Text, ""), c.Font)
            Return New Size(text.Width + 24, Math.Max(text.Height + 6, 20))
        End Function
    End Class

    ''' <summary>
    ''' A radio button item. The radio buttons between two group headers of a panel form one group:
    ''' checking one (by click or from code) unchecks the others.
    ''' </summary>
    Public Class InputRadioButton
        Inherits InputComponent

        Private ReadOnly mRadio As RadioButton

        Public Event CheckedChanged(sender As Object, e As EventArgs)

        Public Sub New()
            MyBase.New(New RadioButton())
            mRadio = DirectCast(InnerControl, RadioButton)
            mRadio.AutoSize = False
            ' All items share one parent control, so the grouping is done here, not by WinForms.
            mRadio.AutoCheck = False
            AddHandler mRadio.Click, Sub(s, e) Checked = True
            ' The rest of the group is unchecked before the new one's CheckedChanged, so that its
            ' handler sees it alone ticked (Mono's click checks the button before Click).
            AddHandler mRadio.CheckedChanged, Sub(s, e)
                                                  If mRadio.Checked AndAlso Owner IsNot Nothing Then Owner.UncheckRadioGroup(Me)
                                                  RaiseEvent CheckedChanged(Me, e)
                                              End Sub
        End Sub

        Public Property Checked As Boolean
            Get
                Return mRadio.Checked
            End Get
            Set(value As Boolean)
                mRadio.Checked = value
            End Set
        End Property

        Friend Overrides ReadOnly Property WidthFitsText As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Return InputCheckBox.MeasureCheckItem(InnerControl)
        End Function
    End Class

    ''' <summary>One entry of an InputComboBox.</summary>
    Public Class InputOption
        Private mText As String = ""

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            mText = If(text, "")
        End Sub

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = If(value, "")
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return mText
        End Function
    End Class

    ''' <summary>The options of an InputComboBox (kept in the wrapped ComboBox's own list).</summary>
    Public Class InputOptionCollection
        Implements IEnumerable

        Private ReadOnly mCombo As ComboBox

        Friend Sub New(combo As ComboBox)
            mCombo = combo
        End Sub

        Public Function Add(item As InputOption) As Integer
            Return mCombo.Items.Add(item)
        End Function

        Public Sub Clear()
            mCombo.Items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mCombo.Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As InputOption
            Get
                Return DirectCast(mCombo.Items(index), InputOption)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mCombo.Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A combo box item whose list holds InputOption entries.</summary>
    Public Class InputComboBox
        Inherits InputComponent

        Private ReadOnly mCombo As ComboBox
        Private ReadOnly mOptions As InputOptionCollection
        Private mStyle As InputComboBoxStyle = InputComboBoxStyle.DropDown

        Public Event SelectedIndexChanged(sender As Object, e As EventArgs)
        Public Event TextChanged(sender As Object, e As EventArgs)

        Public Sub New()
            MyBase.New(New ComboBox())
            mCombo = DirectCast(InnerControl, ComboBox)
            mCombo.DropDownStyle = ComboBoxStyle.DropDown
            mOptions = New InputOptionCollection(mCombo)
            AddHandler mCombo.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(Me, e)
            AddHandler mCombo.TextChanged, Sub(s, e) RaiseEvent TextChanged(Me, e)
        End Sub

        Public ReadOnly Property Items As InputOptionCollection
            Get
                Return mOptions
            End Get
        End Property

        ''' <summary>Index of the selected option, -1 for none. An index past the end of the list is ignored.</summary>
        Public Property SelectedIndex As Integer
            Get
                Return mCombo.SelectedIndex
            End Get
            Set(value As Integer)
                If value < 0 Then
                    mCombo.SelectedIndex = -1
                ElseIf value < mCombo.Items.Count Then
                    mCombo.SelectedIndex = value
                End If
            End Set
        End Property

        Public Property SelectedOption As InputOption
            Get
                Return TryCast(mCombo.SelectedItem, InputOption)
            End Get
            Set(value As InputOption)
                mCombo.SelectedItem = value
            End Set
        End Property

        Public Property DropDownStyle As InputComboBoxStyle
            Get
                Return mStyle
            End Get
            Set(value As InputComboBoxStyle)
                mStyle = value
                mCombo.DropDownStyle = If(value = InputComboBoxStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Property MaxDropDownItems As Integer
            Get
                Return mCombo.MaxDropDownItems
            End Get
            Set(value As Integer)
                mCombo.MaxDropDownItems = Math.Max(1, Math.Min(100, value))
            End Set
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Return New Size(121, mCombo.PreferredHeight)
        End Function
    End Class

    ''' <summary>A track bar (slider) item.</summary>
    Public Class InputTrackBar
        Inherits InputComponent

        Private ReadOnly mBar As TrackBar

        Public Event ValueChanged(sender As Object, e As EventArgs)

        Public Sub New()
            MyBase.New(New TrackBar())
            mBar = DirectCast(InnerControl, TrackBar)
            mBar.AutoSize = False
            ' Tick marks only once TickFrequency is given (one tick per value is a solid bar on wide ranges).
            mBar.TickStyle = TickStyle.None
            AddHandler mBar.ValueChanged, Sub(s, e) RaiseEvent ValueChanged(Me, e)
        End Sub

        ''' <summary>The current value, kept inside [Minimum, Maximum].</summary>
        Public Property Value As Integer
            Get
                Return mBar.Value
            End Get
            Set(value As Integer)
                mBar.Value = Math.Max(mBar.Minimum, Math.Min(mBar.Maximum, value))
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return mBar.Minimum
            End Get
            Set(value As Integer)
                If mBar.Maximum < value Then mBar.Maximum = value
                If mBar.Value < value Then mBar.Value = value
                mBar.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return mBar.Maximum
            End Get
            Set(value As Integer)
                If mBar.Minimum > value Then mBar.Minimum = value
                If mBar.Value > value Then mBar.Value = value
                mBar.Maximum = value
            End Set
        End Property

        ''' <summary>The step of the arrow and page keys.</summary>
        Public Property StepFrequency As Integer
            Get
                Return mBar.SmallChange
            End Get
            Set(value As Integer)
                mBar.SmallChange = Math.Max(0, value)
                mBar.LargeChange = Math.Max(0, value)
            End Set
        End Property

        Public Property TickFrequency As Integer
            Get
                Return mBar.TickFrequency
            End Get
            Set(value As Integer)
                mBar.TickFrequency = value
                mBar.TickStyle = If(value > 0, TickStyle.BottomRight, TickStyle.None)
            End Set
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Return New Size(100, 32)
        End Function
    End Class

    ''' <summary>A single-line text box item.</summary>
    Public Class InputTextBox
        Inherits InputComponent

        Public Event TextChanged(sender As Object, e As EventArgs)

        Public Sub New()
            MyBase.New(New TextBox())
            AddHandler InnerControl.TextChanged, Sub(s, e) RaiseEvent TextChanged(Me, e)
        End Sub

        Public Overrides Property Text As String
            Get
                Return InnerControl.Text
            End Get
            Set(value As String)
                ' The text does not change the size of a text box, so no new layout is needed.
                InnerControl.Text = value
            End Set
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Return New Size(100, InnerControl.GetPreferredSize(Size.Empty).Height)
        End Function
    End Class

    ''' <summary>A text label item.</summary>
    Public Class InputLabel
        Inherits InputComponent

        Public Sub New()
            MyBase.New(New Label())
            Dim lbl As Label = DirectCast(InnerControl, Label)
            lbl.AutoSize = False
            lbl.TextAlign = ContentAlignment.MiddleLeft
        End Sub

        Friend Overrides ReadOnly Property WidthFitsText As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Dim pref As Size = InnerControl.GetPreferredSize(Size.Empty)
            Return New Size(pref.Width + 2, pref.Height)
        End Function
    End Class

    ''' <summary>A push button item.</summary>
    Public Class InputButton
        Inherits InputComponent

        Public Event Click(sender As Object, e As EventArgs)

        Public Sub New()
            MyBase.New(New Button())
            AddHandler InnerControl.Click, Sub(s, e) RaiseEvent Click(Me, e)
        End Sub

        Friend Overrides ReadOnly Property WidthFitsText As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Dim pref As Size = InnerControl.GetPreferredSize(Size.Empty)
            Return New Size(Math.Max(75, pref.Width), Math.Max(23, pref.Height))
        End Function
    End Class

    ''' <summary>A thin horizontal line that takes a whole row.</summary>
    Public Class InputSeparator
        Inherits InputComponent

        Public Sub New()
            MyBase.New(New Label())
            Dim line As Label = DirectCast(InnerControl, Label)
            line.AutoSize = False
            line.BorderStyle = BorderStyle.Fixed3D
            line.Height = 2
        End Sub
    End Class

    ''' <summary>
    ''' A caption bar that takes a whole row. When Collapsible, clicking it opens or closes the group:
    ''' the items after it up to the next group header.
    ''' </summary>
    Public Class InputGroupHeader
        Inherits InputComponent

        Private mCollapsible As Boolean
        Private mCollapsed As Boolean

        Public Sub New()
            MyBase.New(New HeaderBar())
            DirectCast(InnerControl, HeaderBar).Header = Me
        End Sub

        Public Property Collapsible As Boolean
            Get
                Return mCollapsible
            End Get
            Set(value As Boolean)
                mCollapsible = value
                InnerControl.Cursor = If(value, Cursors.Hand, Cursors.Default)
                InnerControl.Invalidate()
            End Set
        End Property

        Public Property Collapsed As Boolean
            Get
                Return mCollapsed
            End Get
            Set(value As Boolean)
                If mCollapsed <> value Then
                    mCollapsed = value
                    InnerControl.Invalidate()
                    RequestLayout()
                End If
            End Set
        End Property

        Protected Overrides Function DefaultItemSize() As Size
            Return New Size(100, InnerControl.Font.Height + 8)
        End Function

        ''' <summary>The control drawn for a group header: a tinted bar with an open/closed triangle and a bold caption.</summary>
        Private Class HeaderBar
            Inherits Control

            Friend Header As InputGroupHeader

            Public Sub New()
                SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                         ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
                BackColor = Color.FromArgb(221, 228, 238)
            End Sub

            Protected Overrides Sub OnTextChanged(e As EventArgs)
                MyBase.OnTextChanged(e)
                Invalidate()
            End Sub

            Protected Overrides Sub OnClick(e As EventArgs)
                MyBase.OnClick(e)
                If Header IsNot Nothing AndAlso Header.Collapsible Then Header.Collapsed = Not Header.Collapsed
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                MyBase.OnPaint(e)
                Dim g As Graphics = e.Graphics
                Dim textLeft As Integer = 6
                If Header IsNot Nothing AndAlso Header.Collapsible Then
                    Dim cx As Integer = 10, cy As Integer = Height \ 2
                    Dim tri As Point()
                    If Header.Collapsed Then
                        tri = {New Point(cx - 2, cy - 5), New Point(cx + 3, cy), New Point(cx - 2, cy + 5)}
                    Else
                        tri = {New Point(cx - 5, cy - 2), New Point(cx + 5, cy - 2), New Point(cx, cy + 3)}
                    End If
                    Using b As New SolidBrush(ForeColor)
                        g.FillPolygon(b, tri)
                    End Using
                    textLeft = 20
                End If
                Using bold As New Font(Font, FontStyle.Bold)
                    TextRenderer.DrawText(g, Text, bold, New Rectangle(textLeft, 0, Math.Max(0, Width - textLeft), Height),
                                          ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                End Using
                Using p As New Pen(SystemColors.ControlDark)
                    g.DrawLine(p, 0, Height - 1, Width, Height - 1)
                End Using
            End Sub
        End Class
    End Class

End Namespace
