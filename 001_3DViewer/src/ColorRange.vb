' Builds a fixed 120-entry color ramp and maps numeric values onto it, plus a small 2-D container.
' Call SetColorPalet once to fill the shared palette and SetColorBound to fix the value range.
' After that, either GetColor function turns a value into a palette entry, with the minimum
' mapping to blue and the maximum to red. Matrix(Of T) stores jagged rows addressed by row and
' column.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports System.Math
Imports System.Data.DataRowExtensions

Class ColorRange

    Private Shared mPalet(0 To 120) As Color
    Private Shared mColorStep As Double
    Private Shared mMin As Double

    Public Shared ReadOnly Property palet() As Color()
        Get
            Return mPalet
        End Get
    End Property

    Public Shared ReadOnly Property ColorStep() As Double
        Get
            Return mColorStep
        End Get
    End Property

    Public Shared ReadOnly Property Min() As Double
        Get
            Return mMin
        End Get
    End Property

    ''' <summary>
    ''' Fills indices 0 to 119 as four ramps of 30: red to yellow, yellow to green, green to cyan
    ''' and cyan to blue. Slot 120 is never set. For example, at i = 0 r is 0.03, which gives green
    ''' Int(7.65) = 7.
    ''' </summary>
    Public Shared Sub SetColorPalet()
        Dim r As Single = 0

        Dim i As Integer = 0

        '----------------------------------------------------------------------------------------
        For i = 0 To 29
            r = r + 0.03
            mPalet(i) = color.FromArgb(255, Int(r * 255), 0)
        Next
        '-----------------------------------------------------------
        r = 1
        For i = 30 To 59
            r = r - 0.03
            mPalet(i) = color.FromArgb(Int(r * 255), 255, 0)
        Next
        '-----------------------------------------------------------
        r = 0
        For i = 60 To 89
            r = r + 0.03
            mPalet(i) = color.FromArgb(0, 255, Int(r * 255))
        Next
        '-----------------------------------------------------------
        r = 1
        For i = 90 To 119
            r = r - 0.03
            mPalet(i) = color.FromArgb(0, Int(r * 255), 255)
        Next
        '-----------------------------------------------------------


    End Sub

    ''' <summary>
    ''' Divides by 119 so MinV lands on index 119 and MaxV on index 0. For example, Max 119 and Min
    ''' 0 give a step of 1, so value 30 maps to index 89.
    ''' </summary>
    Public Shared Sub SetColorBound(ByVal MaxV As Double, ByVal MinV As Double)
        mColorStep = (MaxV - MinV) / 119
        mMin = MinV
    End Sub

    Public Shared Function GetColor_ARGB(ByVal Value As Double) As Integer
        If mColorStep = 0 Then
            Return mPalet(0).ToArgb()
        End If


        ' Values below Min or above Max give an index outside 0 to 119, and the array access
        ' throws.
        Return mPalet(119 - Int((Value - mMin) / mColorStep)).ToArgb()
    End Function

    Public Shared Function GetColor_Color(ByVal Value As Double) As Color
        If mColorStep = 0 Then
            Return mPalet(0)
        End If


        ' An out-of-range index is caught here, and the function then returns the default Color.
        Try
            Return mPalet(119 - Int((Value - mMin) / mColorStep))
        Catch ex As Exception

        End Try
    End Function

End Class

Class Matrix(Of T)
    Private values As T()()


    ''' <summary>
    ''' Row 0 never gets an array, so rows are used 1 to rowmax and columns 0 to colmax.
    ''' </summary>
    Public Sub New(ByVal rowmax As Integer, ByVal colmax As Integer)
        ReDim values(rowmax)


        For row As Integer = 1 To rowmax
            Dim rows(colmax) As T
            values(row) = rows

        Next

    End Sub

    Public Default Property Item(ByVal row As Integer, ByVal col As Integer) As T
        Get
            Return values(row)(col)
        End Get
        Set(ByVal value As T)
            values(row)(col) = value
        End Set
    End Property
End Class
