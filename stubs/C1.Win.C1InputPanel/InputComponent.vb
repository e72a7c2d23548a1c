' Stand-in for the ComponentOne C1.Win.C1InputPanel library, written for this project; not the vendor's code.

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1InputPanel

    ''' <summary>
    ''' Base of every item of a C1InputPanel. Each item wraps one ordinary WinForms control,
    ''' which the owning panel places on its surface.
    ''' </summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class InputComponent
        Inherits Component

        Private ReadOnly mInner As Control
        Private mOwner As C1InputPanel
        Private mName As String = ""
        Private mWidth As Integer
        Private mHeight As Integer
        Private mBreak As BreakType = BreakType.Row
        Private mPadding As Padding = Padding.Empty
        Private mVisibility As Visibility = Visibility.Visible

        Protected Sub New(inner As Control)
            mInner = inner
        End Sub

        ''' <summary>The WinForms control that shows this item.</summary>
        Friend ReadOnly Property InnerControl As Control
            Get
                Return mInner
            End Get
        End Property

        ''' <summary>The panel the item was added to (Nothing before that).</summary>
        Friend Property Owner As C1InputPanel
            Get
                Return mOwner
            End Get
            Set(value As C1InputPanel)
                mOwner = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = If(value, "")
                mInner.Name = mName
            End Set
        End Property

        Public Overridable Property Text As String
            Get
                Return mInner.Text
            End Get
            Set(value As String)
                mInner.Text = value
                RequestLayout()
            End Set
        End Property

        ''' <summary>Width in pixels; 0 (the default) means a size fitted to the content.</summary>
        Public Property Width As Integer
            Get
                Return If(mWidth > 0, mWidth, mInner.Width)
            End Get
            Set(value As Integer)
                mWidth = Math.Max(0, value)
                RequestLayout()
            End Set
        End Property

        ''' <summary>Height in pixels; 0 (the default) means a size fitted to the content.</summary>
        Public Property Height As Integer
            Get
                Return If(mHeight > 0, mHeight, mInner.Height)
            End Get
            Set(value As Integer)
                mHeight = Math.Max(0, value)
                RequestLayout()
            End Set
        End Property

        Public Property Break As BreakType
            Get
                Return mBreak
            End Get
            Set(value As BreakType)
                mBreak = value
                RequestLayout()
            End Set
        End Property

        ''' <summary>Extra space kept around the item inside its row.</summary>
        Public Property Padding As Padding
            Get
                Return mPadding
            End Get
            Set(value As Padding)
                mPadding = value
                RequestLayout()
            End Set
        End Property

        Public Property Visibility As Visibility
            Get
                Return mVisibility
            End Get
            Set(value As Visibility)
                If mVisibility <> value Then
                    mVisibility = value
                    RequestLayout()
                End If
            End Set
        End Property

        Public Property Font As Font
            Get
                Return mInner.Font
            End Get
            Set(value As Font)
                mInner.Font = value
                RequestLayout()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return mInner.ForeColor
            End Get
            Set(value As Color)
                mInner.ForeColor = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mInner.Enabled
            End Get
            Set(value As Boolean)
                mInner.Enabled = value
            End Set
        End Property

        ''' <summary>The size the item takes: Width/Height when set, otherwise its default size.</summary>
        Friend Function GetItemSize() As Size
            Dim natural As Size = DefaultItemSize()
            Dim w As Integer = If(mWidth > 0, mWidth, natural.Width)
            ' Text items never cut their text: the fonts under Mono are often wider than the designer's.
            If WidthFitsText Then w = Math.Max(w, natural.Width)
            Return New Size(w, If(mHeight > 0, mHeight, natural.Height))
        End Function

        ''' <summary>True for items whose width grows past Width when their text needs more room.</summary>
        Friend Overridable ReadOnly Property WidthFitsText As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Size used when Width/Height are not set; by default the control's preferred size.</summary>
        Protected Overridable Function DefaultItemSize() As Size
            Return mInner.GetPreferredSize(Size.Empty)
        End Function

        Protected Sub RequestLayout()
            If mOwner IsNot Nothing Then mOwner.RequestLayout()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then mInner.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function ToString() As String
            Return Me.GetType().Name & ": " & mName
        End Function

    End Class

End Namespace
