' Stand-in for the ComponentOne C1.Win.C1InputPanel library, written for this project; not the vendor's code.

Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1InputPanel

    ''' <summary>
    ''' A scrolling panel that lays out its Items in rows, top to bottom.
    ''' An item with Break = Row ends its row; Break = None keeps the next item on the same row.
    ''' Group headers and separators take a whole row; a collapsed header hides the items up to the next header.
    ''' </summary>
    Public Class C1InputPanel
        Inherits Panel
        Implements ISupportInitialize

        Private Const OuterMargin As Integer = 4
        Private Const ItemGap As Integer = 4
        Private Const RowGap As Integer = 3

        Private ReadOnly mItems As InputComponentCollection
        Private mInitCount As Integer
        Private mArranging As Boolean

        Public Sub New()
            mItems = New InputComponentCollection(Me)
            AutoScroll = True
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property Items As InputComponentCollection
            Get
                Return mItems
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInitCount += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If mInitCount > 0 Then mInitCount -= 1
            RequestLayout()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            RequestLayout()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            RequestLayout()
        End Sub

        ''' <summary>Lays the items out again unless the panel is between BeginInit and EndInit.</summary>
        Friend Sub RequestLayout()
            If mInitCount > 0 OrElse mArranging OrElse IsDisposed Then Return
            mArranging = True
            SuspendLayout()
            Try
                Dim avail As Integer = ClientSize.Width
                Dim contentHeight As Integer = ArrangeItems(avail, False)
                ' Leave room for the vertical scroll bar when the content will need one.
                ' (Measured from the outer width: Mono does not take the bar off ClientSize, .NET does.)
                If contentHeight > ClientSize.Height Then
                    Dim border As Integer = If(BorderStyle = BorderStyle.None, 0, If(BorderStyle = BorderStyle.Fixed3D, 4, 2))
                    avail = Math.Min(avail, Width - border - SystemInformation.VerticalScrollBarWidth)
                End If
                ArrangeItems(avail, True)
            Finally
                ResumeLayout(True)
                mArranging = False
            End Try
        End Sub

        ' Places (or, when apply is False, only measures) the items; returns the height used.
        Private Function ArrangeItems(avail As Integer, apply As Boolean) As Integer
            Dim scroll As Point = AutoScrollPosition
            Dim fullWidth As Integer = Math.Max(10, avail - 2 * OuterMargin)
            Dim row As New List(Of InputComponent)
            Dim rowX As New List(Of Integer)
            Dim rowSize As New List(Of Size)
            Dim x As Integer = OuterMargin
            Dim y As Integer = OuterMargin
            Dim inClosedGroup As Boolean = False

            For Each item As InputComponent In mItems
                Dim header As InputGroupHeader = TryCast(item, InputGroupHeader)
                If header IsNot Nothing Then
                    y = FlushRow(row, rowX, rowSize, y, scroll, apply)
                    x = OuterMargin
                    inClosedGroup = header.Collapsed
                    If header.Visibility = Visibility.Visible Then
                        Dim h As Integer = header.GetItemSize().Height
                        If apply Then PlaceControl(header, OuterMargin, y, fullWidth, h, scroll)
                        y += h + RowGap
                    ElseIf apply Then
                        header.InnerControl.Visible = False
                    End If
                    Continue For
                End If

                If inClosedGroup OrElse item.Visibility <> Visibility.Visible Then
                    If apply Then item.InnerControl.Visible = False
                    ' A hidden item still ends the row it would have ended.
                    If Not inClosedGroup AndAlso item.Break = BreakType.Row Then
                        y = FlushRow(row, rowX, rowSize, y, scroll, apply)
                        x = OuterMargin
                    End If
                    Continue For
                End If

                If TypeOf item Is InputSeparator Then
                    y = FlushRow(row, rowX, rowSize, y, scroll, apply)
                    x = OuterMargin
                    If apply Then PlaceControl(item, OuterMargin, y + 2, fullWidth, 2, scroll)
                    y += 6 + RowGap
                    Continue For
                End If

                Dim size As Size = item.GetItemSize()
                Dim outerWidth As Integer = size.Width + item.Padding.Horizontal
                ' Wrap when the row is already full.
                If row.Count > 0 AndAlso x + outerWidth > avail - OuterMargin Then
                    y = FlushRow(row, rowX, rowSize, y, scroll, apply)
                    x = OuterMargin
                End If
                row.Add(item)
                rowX.Add(x)
                rowSize.Add(size)
                x += outerWidth + ItemGap
                If item.Break = BreakType.Row Then
                    y = FlushRow(row, rowX, rowSize, y, scroll, apply)
                    x = OuterMargin
                End If
            Next
            y = FlushRow(row, rowX, rowSize, y, scroll, apply)
            Return y + OuterMargin
        End Function

        ' Places the items of the current row, centred vertically in it, and returns the top of the next row.
        Private Shared Function FlushRow(row As List(Of InputComponent), rowX As List(Of Integer), rowSize As List(Of Size),
                                         y As Integer, scroll As Point, apply As Boolean) As Integer
            If row.Count = 0 Then Return y
            Dim rowHeight As Integer = 0
            For i As Integer = 0 To row.Count - 1
                rowHeight = Math.Max(rowHeight, rowSize(i).Height + row(i).Padding.Vertical)
            Next
            If apply Then
                For i As Integer = 0 To row.Count - 1
                    Dim item As InputComponent = row(i)
                    Dim outerHeight As Integer = rowSize(i).Height + item.Padding.Vertical
                    Dim top As Integer = y + (rowHeight - outerHeight) \ 2 + item.Padding.Top
                    PlaceControl(item, rowX(i) + item.Padding.Left, top, rowSize(i).Width, rowSize(i).Height, scroll)
                Next
            End If
            row.Clear()
            rowX.Clear()
            rowSize.Clear()
            Return y + rowHeight + RowGap
        End Function

        Private Shared Sub PlaceControl(item As InputComponent, x As Integer, y As Integer, w As Integer, h As Integer, scroll As Point)
            Dim c As Control = item.InnerControl
            c.SetBounds(x + scroll.X, y + scroll.Y, w, h)
            c.Visible = True
        End Sub

        ''' <summary>Unchecks the other radio buttons of the group of <paramref name="radio"/>
        ''' (all radio buttons between the same two group headers).</summary>
        Friend Sub UncheckRadioGroup(radio As InputRadioButton)
            Dim index As Integer = mItems.IndexOf(radio)
            If index < 0 Then Return
            Dim first As Integer = index
            While first > 0 AndAlso Not TypeOf mItems(first - 1) Is InputGroupHeader
                first -= 1
            End While
            Dim i As Integer = first
            While i < mItems.Count AndAlso (i = first OrElse Not TypeOf mItems(i) Is InputGroupHeader)
                Dim other As InputRadioButton = TryCast(mItems(i), InputRadioButton)
                If other IsNot Nothing AndAlso other IsNot radio Then other.Checked = False
                i += 1
            End While
        End Sub

    End Class

    ''' <summary>The items of a C1InputPanel, in layout order.</summary>
    Public Class InputComponentCollection
        Inherits Collection(Of InputComponent)

        Private ReadOnly mOwner As C1InputPanel

        Friend Sub New(owner As C1InputPanel)
            mOwner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As InputComponent)
            If item Is Nothing Then Throw New ArgumentNullException(NameOf(item))
            MyBase.InsertItem(index, item)
            item.Owner = mOwner
            mOwner.Controls.Add(item.InnerControl)
            mOwner.RequestLayout()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As InputComponent)
            Detach(Me(index))
            MyBase.SetItem(index, item)
            item.Owner = mOwner
            mOwner.Controls.Add(item.InnerControl)
            mOwner.RequestLayout()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            mOwner.RequestLayout()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As InputComponent In Me
                Detach(item)
            Next
            MyBase.ClearItems()
            mOwner.RequestLayout()
        End Sub

        Private Sub Detach(item As InputComponent)
            mOwner.Controls.Remove(item.InnerControl)
            item.Owner = Nothing
        End Sub
    End Class

End Namespace
