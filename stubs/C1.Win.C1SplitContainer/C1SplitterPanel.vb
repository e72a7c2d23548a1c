' Stand-in for the ComponentOne C1.Win.C1SplitContainer library, written for this project; not the vendor's code.

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1SplitContainer

    ''' <summary>One panel of a C1SplitContainer. Its caption (Text) is kept but not drawn.</summary>
    <ToolboxItem(False)>
    Public Class C1SplitterPanel
        Inherits Panel

        Private mBorderWidth As Integer
        Private mDock As PanelDockStyle = PanelDockStyle.Left
        Private mSizeRatio As Double
        Private mCollapsible As Boolean
        Private mKeepRelativeSize As Boolean = True
        Private mResizable As Boolean = True
        Private mResizeWhileDragging As Boolean

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>Width of the line drawn around the panel.</summary>
        Public Property BorderWidth As Integer
            Get
                Return mBorderWidth
            End Get
            Set(value As Integer)
                mBorderWidth = Math.Max(0, value)
                Invalidate()
            End Set
        End Property

        ''' <summary>The side of the container the panel sits on (hides Control.Dock).</summary>
        Public Shadows Property Dock As PanelDockStyle
            Get
                Return mDock
            End Get
            Set(value As PanelDockStyle)
                mDock = value
                RelayoutContainer()
            End Set
        End Property

        ''' <summary>Share of the container's width, in percent (0-100); 0 means an equal share.</summary>
        Public Property SizeRatio As Double
            Get
                Return mSizeRatio
            End Get
            Set(value As Double)
                mSizeRatio = Math.Max(0.0, Math.Min(100.0, value))
                RelayoutContainer()
            End Set
        End Property

        ''' <summary>Kept for compatibility; the stand-in never collapses a panel.</summary>
        Public Property Collapsible As Boolean
            Get
                Return mCollapsible
            End Get
            Set(value As Boolean)
                mCollapsible = value
            End Set
        End Property

        ''' <summary>Kept for compatibility; the width always follows SizeRatio.</summary>
        Public Property KeepRelativeSize As Boolean
            Get
                Return mKeepRelativeSize
            End Get
            Set(value As Boolean)
                mKeepRelativeSize = value
            End Set
        End Property

        ''' <summary>Kept for compatibility; the splitter cannot be dragged in the stand-in.</summary>
        Public Property Resizable As Boolean
            Get
                Return mResizable
            End Get
            Set(value As Boolean)
                mResizable = value
            End Set
        End Property

        ''' <summary>Kept for compatibility; the splitter cannot be dragged in the stand-in.</summary>
        Public Property ResizeWhileDragging As Boolean
            Get
                Return mResizeWhileDragging
            End Get
            Set(value As Boolean)
                mResizeWhileDragging = value
            End Set
        End Property

        Private Sub RelayoutContainer()
            Dim owner As C1SplitContainer = TryCast(Parent, C1SplitContainer)
            If owner IsNot Nothing Then owner.LayoutPanels()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mBorderWidth > 0 Then
                ControlPaint.DrawBorder(e.Graphics, ClientRectangle,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid,
                    SystemColors.ControlDark, mBorderWidth, ButtonBorderStyle.Solid)
            End If
        End Sub

    End Class

End Namespace
