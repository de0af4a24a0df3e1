Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Public Class CBProgressBar

#Region " Private Variables "
    ''' <summary>
    ''' Range and position. Value is pulled into the range when a bound is moved past it, and
    ''' Percent is derived from these three fields.
    ''' </summary>
    Private _MinValue As Integer = 0
    Private _MaxValue As Integer = 100
    Private _Value As Integer = 0
    Private _TopColor As Color = Color.Silver
    Private _BottomColor As Color = Color.Gray
    ''' <summary>
    ''' Painting uses this field rather than the inherited back colour, because the overridden
    ''' BackColor property reads and writes it.
    ''' </summary>
    Private _BackColor As Color = Color.SteelBlue
    Private _TextColor As Color = Color.Black
    ''' <summary>
    ''' Holds the control's own text; the overridden Text property uses this field instead of the
    ''' base control text.
    ''' </summary>
    Private _Text As String = String.Empty
    Private _TextAlign As TextAlignEnum = TextAlignEnum.Left
    Private _TextStyle As TextStyleEnum = TextStyleEnum.Text
    Private _BorderColor As Color = Color.Black
#End Region

#Region " Enums "
    ''' <summary>
    ''' Horizontal placement used by DrawText: Left is inset by Padding.Left, Right by
    ''' Padding.Right, and Center ignores padding.
    ''' </summary>
    Public Enum TextAlignEnum
        Left = 0
        Center = 1
        Right = 2
    End Enum
    ''' <summary>
    ''' Chooses the string DrawText shows: nothing, the Text property, or Percent formatted as a
    ''' percentage.
    ''' </summary>
    Public Enum TextStyleEnum
        None = 0
        Text = 1
        Value = 2
    End Enum

#End Region

#Region " New "
    Public Sub New()

        InitializeComponent()

    End Sub
#End Region

#Region " Properties "

    ' Standard Window Properties

    ''' <summary>
    ''' Get or Set the Minimum Allowable Value
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Integer), "0")> _
    Public Property MinValue() As Integer
        Get
            Return _MinValue
        End Get
        Set(ByVal value As Integer)
            ' Raising the minimum above the current value drags the value up by writing the field
            ' directly, which bypasses the Value setter's range check. For example, Value 10 with
            ' a new MinValue of 20 gives Value 20.
            _MinValue = value
            If _MinValue > Me.Value Then
                _Value = _MinValue
            End If
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Get or Set the Maximum Allowable Value
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Integer), "100")> _
    Public Property MaxValue() As Integer
        Get
            Return _MaxValue
        End Get
        Set(ByVal value As Integer)
            ' Lowering the maximum below the value clamps through the Value setter, which accepts
            ' the new maximum only if it is not below MinValue. For example, range 0 to 100 at
            ' Value 80 with MaxValue set to 50 gives Value 50.
            _MaxValue = value
            If _MaxValue < Me.Value Then
                Me.Value = _MaxValue
            End If
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Get or set the Current Value.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Integer), "0")> _
    Public Property Value() As Integer
        Get
            Return _Value
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values are ignored, not clamped. With range 0 to 100, setting 150
            ' leaves Value unchanged and causes no repaint.
            If value <= Me.MaxValue AndAlso value >= Me.MinValue Then
                _Value = value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    '''     Gets the Calculated Value relative to the Min
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly Property CalcValue() As Integer
        Get
            ' Offset from the minimum. With range 20 to 120 and value 70, this gives 50.
            Return _Value - _MinValue
        End Get
    End Property

    ''' <summary>
    '''     Gets the Current Value as a Percentage of the Total Range
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Percent() As Double
        Get
            ' Returns a fraction from 0.0 to 1.0, not 0 to 100. With range 20 to 120 and value 70,
            ' this gives 50 / 100 = 0.5, which both the fill width and the Value text style use.
            Dim DRange As Integer = _MaxValue - _MinValue
            Return Me.CalcValue / DRange
        End Get
    End Property

    ''' <summary>
    '''     Current Text or Info Text for the ProgressBar
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(GetType(String), "")> _
    Public Overrides Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            ' Like every appearance setter here, this calls Invalidate so the next paint cycle
            ' redraws the bar with the change.
            _Text = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Align Text in Progress Bar Left, Center or Right
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(TextAlignEnum), "Left")> _
    Public Property TextAlign() As TextAlignEnum
        Get
            Return _TextAlign
        End Get
        Set(ByVal value As TextAlignEnum)
            _TextAlign = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Show None, Text or Percent Text in the ProgressBar.
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(TextStyleEnum), "Text")> _
    Public Property TextStyle() As TextStyleEnum
        Get
            Return _TextStyle
        End Get
        Set(ByVal value As TextStyleEnum)
            _TextStyle = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Gradient Top Color for the "Filled In" Part of the ProgressBar
    '''     Combines with the Bottom Color for the Gradient
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Color), "Silver")> _
    Public Property TopColor() As Color
        Get
            Return _TopColor
        End Get
        Set(ByVal value As Color)
            _TopColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Gradient Bottom Color for the "Filled In" Part of the ProgressBar
    '''     Combines with the Top Color for the Gradient
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Color), "Gray")> _
    Public Property BottomColor() As Color
        Get
            Return _BottomColor
        End Get
        Set(ByVal value As Color)
            _BottomColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Background Color of the ProgressBar.  Think of this as the color for the "Non" Part of the ProgressBar
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Color), "SteelBlue")> _
    Public Overrides Property BackColor() As Color
        Get
            ' Overrides the base property with the private field, so setting it does not change
            ' the base control's colour; OnPaintBackground reads this value.
            Return _BackColor
        End Get
        Set(ByVal value As Color)
            _BackColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Border Color of the ProgressBar. Hide Border by setting it to the Same as the BackColor
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)
            ' One colour is used both for the outer frame and for the outline around the filled
            ' part.
            _BorderColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     Text Color for the Text set within the ProgressBar
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(Color), "Black")> _
    Public Property TextColor() As Color
        Get
            Return _TextColor
        End Get
        Set(ByVal value As Color)
            _TextColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    '''     ReOverride the Padding Property since the Base Implementation does not
    '''     handle Control Painting
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Property Padding() As System.Windows.Forms.Padding
        Get
            ' Shadowed only to add a repaint. DrawText reads Padding.Left and Padding.Right to
            ' inset left- and right-aligned text.
            Return MyBase.Padding
        End Get
        Set(ByVal value As System.Windows.Forms.Padding)
            MyBase.Padding = value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region " Drawing "

    ''' <summary>
    '''     Handles the Drawing of the ProgressBar Background
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        ' Fills the whole client area, then draws the frame one pixel smaller, because
        ' DrawRectangle's outline covers width + 1 and height + 1 pixels. Without the shrink, the
        ' right and bottom edges would fall outside the control.
        Dim B As New SolidBrush(_BackColor)
        Dim R As New Rectangle(0, 0, Me.Width, Me.Height)
        Dim P As New Pen(Me.BorderColor)

        e.Graphics.FillRectangle(B, R)
        R.Height -= 1
        R.Width -= 1
        e.Graphics.DrawRectangle(P, R)

        B.Dispose()
        P.Dispose()
    End Sub

    ''' <summary>
    '''     Handles the Main Drawing of the ProgressBar.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)


        Dim B As LinearGradientBrush
        Dim R As New Rectangle(0, 0, Me.Width, Me.Height)
        Dim P As New Pen(Me.BorderColor)

        ' The filled part is drawn only when it is at least one pixel wide, because the gradient
        ' brush cannot take an empty rectangle. Its width is the control width scaled by Percent:
        ' width 212 at 0.5 gives 106 pixels. An empty range (MinValue = MaxValue) has no Percent
        ' and no fill.
        Dim DPercent As Double = Me.Percent
        If Double.IsNaN(DPercent) Then DPercent = 0
        R.Width = CInt(Me.Width * DPercent)
        If R.Width > 0 Then

            ' The gradient runs from TopColor at the top to BottomColor at the bottom of the
            ' filled rectangle.
            B = New LinearGradientBrush(R, _TopColor, _BottomColor, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(B, R)
            ' Shrunk by one pixel for the same reason as the outer frame, so the fill gets its own
            ' outline ending at the fill's right edge.
            R.Height -= 1
            R.Width -= 1
            e.Graphics.DrawRectangle(P, R)
            B.Dispose()
        End If
        ' Text is drawn last so that it lies over both the filled and the unfilled parts.
        DrawText(e.Graphics)

        P.Dispose()
    End Sub

    ''' <summary>
    '''     Handles the Drawing of the Text
    ''' </summary>
    ''' <param name="Grp"></param>
    ''' <remarks></remarks>
    Private Sub DrawText(ByRef Grp As Graphics)

        ' Style None leaves the string empty, and the length check below then skips drawing.
        Dim SText As String = String.Empty
        Select Case Me.TextStyle
            Case TextStyleEnum.Text
                SText = Me.Text
            Case TextStyleEnum.Value
                ' FormatPercent multiplies the fraction by 100 and adds a percent sign, so a
                ' Percent of 0.5 shows as 50%, with decimals following regional settings.
                SText = FormatPercent(Me.Percent)
        End Select

        If SText.Length > 0 Then

            Dim B As New SolidBrush(_TextColor)
            ' The measured size is converted to whole pixels before it is used for positioning.
            Dim SFSize As SizeF = Grp.MeasureString(SText, Me.Font)
            Dim Y, X, H, W As Integer

            H = CInt(SFSize.Height)
            W = CInt(SFSize.Width)

            ' Vertical centring uses integer division: height 23 and text height 14 give Y = 11 -
            ' 7 = 4.
            Y = Me.Height \ 2 - H \ 2

            Select Case Me.TextAlign
                Case TextAlignEnum.Left
                    X = Me.Padding.Left
                Case TextAlignEnum.Center
                    ' With width 212 and text width 60, this gives X = 106 - 30 = 76.
                    X = Me.Width \ 2 - W \ 2
                Case TextAlignEnum.Right
                    ' With the same sizes, X = 212 - 60 - Padding.Right, so the default zero
                    ' padding puts the text flush against the right edge.
                    X = Me.Width - W - Me.Padding.Right
            End Select
            Grp.DrawString(SText, Me.Font, B, New Point(X, Y))

            B.Dispose()
        End If

    End Sub
#End Region

End Class
