' Stand-in for the ComponentOne C1.Win.C1SplitContainer library, written for this project; not the vendor's code.

Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1SplitContainer

    ''' <summary>Which side of the container a C1SplitterPanel sits on.</summary>
    Public Enum PanelDockStyle
        Left = 0
        Right = 1
        Top = 2
        Bottom = 3
    End Enum

    ''' <summary>
    ''' A container that lays its panels side by side, left to right: panels docked Left (or Top) first,
    ''' then those docked Right (or Bottom), each in the order they were added. Each panel but the last
    ''' gets SizeRatio percent of the width; the last panel takes what remains. A splitter bar of
    ''' SplitterWidth pixels in SplitterColor separates neighbouring panels. (The splitter cannot be dragged.)
    ''' </summary>
    Public Class C1SplitContainer
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly mPanels As C1SplitterPanelCollection
        Private ReadOnly mSplitters As New List(Of Rectangle)
        Private mInitCount As Integer
        Private mInLayout As Boolean
        Private mBorderWidth As Integer = 1
        Private mCollapsingCueColor As Color = SystemColors.ControlDark
        Private mSplitterColor As Color = SystemColors.ControlDark
        Private mSplitterWidth As Integer = 4
        Private mUseParentVisualStyle As Boolean = True

        Public Sub New()
            mPanels = New C1SplitterPanelCollection(Me)
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Panels As C1SplitterPanelCollection
            Get
                Return mPanels
            End Get
        End Property

        ''' <summary>Width of the line drawn around the container.</summary>
        Public Property BorderWidth As Integer
            Get
                Return mBorderWidth
            End Get
            Set(value As Integer)
                mBorderWidth = Math.Max(0, value)
                LayoutPanels()
            End Set
        End Property

        ''' <summary>Kept for compatibility; nothing is collapsed by this stand-in, so the colour is not drawn.</summary>
        Public Property CollapsingCueColor As Color
            Get
                Return mCollapsingCueColor
            End Get
            Set(value As Color)
                mCollapsingCueColor = value
            End Set
        End Property

        Public Property SplitterColor As Color
            Get
                Return mSplitterColor
            End Get
            Set(value As Color)
                mSplitterColor = value
                Invalidate()
            End Set
        End Property

        Public Property SplitterWidth As Integer
            Get
                Return mSplitterWidth
            End Get
            Set(value As Integer)
                mSplitterWidth = Math.Max(0, value)
                LayoutPanels()
            End Set
        End Property

        ''' <summary>Kept for compatibility; it does not change the drawing.</summary>
        Public Property UseParentVisualStyle As Boolean
            Get
                Return mUseParentVisualStyle
            End Get
            Set(value As Boolean)
                mUseParentVisualStyle = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInitCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If mInitCount > 0 Then mInitCount -= 1
            LayoutPanels()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutPanels()
        End Sub

        ''' <summary>Lays the panels out again after a layout pass (e.g. the form's scaling).</summary>
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If Not mInLayout Then
                mInLayout = True
                LayoutPanels()
                mInLayout = False
            End If
        End Sub

        ''' <summary>Gives each panel its share of the width (see the class remarks).</summary>
        Friend Sub LayoutPanels()
            If mInitCount > 0 OrElse IsDisposed Then Return
            mSplitters.Clear()
            Dim ordered As New List(Of C1SplitterPanel)
            For Each p As C1SplitterPanel In mPanels
                If p.Dock = PanelDockStyle.Left OrElse p.Dock = PanelDockStyle.Top Then ordered.Add(p)
            Next
            For Each p As C1SplitterPanel In mPanels
                If p.Dock = PanelDockStyle.Right OrElse p.Dock = PanelDockStyle.Bottom Then ordered.Add(p)
            Next
            If ordered.Count > 0 Then
                Dim area As Rectangle = ClientRectangle
                area.Inflate(-mBorderWidth, -mBorderWidth)
                Dim usable As Integer = Math.Max(0, area.Width - mSplitterWidth * (ordered.Count - 1))
                ' A panel that is not Resizable keeps its own width; the last resizable panel
                ' takes what the others leave.
                Dim lastResizable As Integer = -1
                For i As Integer = 0 To ordered.Count - 1
                    If ordered(i).Resizable Then lastResizable = i
                Next
                Dim fixedWidth As Integer = 0
                For i As Integer = 0 To ordered.Count - 1
                    If Not ordered(i).Resizable AndAlso lastResizable >= 0 Then fixedWidth += ordered(i).Width
                Next
                Dim x As Integer = area.Left
                For i As Integer = 0 To ordered.Count - 1
                    Dim p As C1SplitterPanel = ordered(i)
                    Dim w As Integer
                    If Not p.Resizable AndAlso lastResizable >= 0 Then
                        w = p.Width
                    ElseIf i = lastResizable OrElse (lastResizable < 0 AndAlso i = ordered.Count - 1) Then
                        w = area.Right - x - (If(i = lastResizable, fixedWidth, 0)) - mSplitterWidth * (ordered.Count - 1 - i)
                    ElseIf p.SizeRatio > 0 Then
                        w = CInt(usable * Math.Min(100.0, p.SizeRatio) / 100.0)
                    Else
                        w = usable \ ordered.Count
                    End If
                    w = Math.Max(0, Math.Min(w, area.Right - x))
                    p.SetBounds(x, area.Top, w, Math.Max(0, area.Height))
                    x += w
                    If i < ordered.Count - 1 Then
                        mSplitters.Add(New Rectangle(x, area.Top, mSplitterWidth, Math.Max(0, area.Height)))
                        x += mSplitterWidth
                    End If
                Next
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using b As New SolidBrush(mSplitterColor)
                For Each r As Rectangle In mSplitters
                    e.Graphics.FillRectangle(b, r)
                Next
            End Using
            If mBorderWidth > 0 Then
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid)
            End If
        End Sub

    End Class

    ''' <summary>The panels of a C1SplitContainer; adding a panel also puts it in the container's Controls.</summary>
    Public Class C1SplitterPanelCollection
        Inherits Collection(Of C1SplitterPanel)

        Private ReadOnly mOwner As C1SplitContainer

        Friend Sub New(owner As C1SplitContainer)
            mOwner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As C1SplitterPanel)
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            MyBase.InsertItem(index, item)
            mOwner.Controls.Add(item)
            mOwner.LayoutPanels()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As C1SplitterPanel)
            mOwner.Controls.Remove(Me(index))
            MyBase.SetItem(index, item)
            mOwner.Controls.Add(item)
            mOwner.LayoutPanels()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            mOwner.Controls.Remove(Me(index))
            MyBase.RemoveItem(index)
            mOwner.LayoutPanels()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each p As C1SplitterPanel In Me
                mOwner.Controls.Remove(p)
            Next
            MyBase.ClearItems()
            mOwner.LayoutPanels()
        End Sub
    End Class

End Namespace
