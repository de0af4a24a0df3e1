Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' A PictureBox that paints a stretchable skin from a resource bitmap plus its own text, taking the
''' artwork from a strip chosen by button state.
''' </summary>
Public Class SkinLabel
    Inherits PictureBox


    ''' <summary>
    ''' Each value is the X offset of that state's 72-pixel-wide strip in the skin bitmap, since
    ''' OnPaint uses it as the source X and adds 72 for the strip's end.
    ''' </summary>
    Protected Enum ButtonStateEnum
        Normal = 0
        Hover = 72
        Pressed = 144
    End Enum

    Private _ButtonState As ButtonStateEnum = ButtonStateEnum.Normal
    Private _Text As String = "Skin Label"
    Private _IsOver As Boolean

    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            Me.Invalidate()
        End Set
    End Property


#Region " Overrides "

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        Me._ButtonState = ButtonStateEnum.Hover
        Me.Invalidate()
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' Keeps the back colour transparent so that the areas of the skin made transparent show
        ' what lies behind the control.
        If Not Me.BackColor.Equals(Color.Transparent) Then
            Me.BackColor = Color.Transparent
        End If
        ' Magenta pixels in the skin become transparent before drawing, and the bitmap is disposed
        ' at the end of the paint.
        Dim SkinImage As Bitmap = My.Resources.CoolLabel3
        SkinImage.MakeTransparent(Color.Magenta)
        Dim Lab As Graphics = pe.Graphics
        Dim x As Int32 = CInt(_ButtonState)
        Dim HorizontalPos As Int32 = x + 72
        Dim SolidBrush As SolidBrush = New SolidBrush(Color.Black)
        ' Left cap: the first 25 pixels of the strip are drawn at the control's left edge.
        Dim R1 As New Rectangle(x, 0, 25, 24)
        Dim R2 As New Rectangle(0, 0, 25, 24)

        Lab.DrawImage(SkinImage, R2, R1, GraphicsUnit.Pixel)

        Dim Z As Int32
        ' The 17-pixel slice after the cap is tiled from x = 25 up to Width - 30. For width 100,
        ' tiles start at 25, 42 and 59, and the right cap drawn next covers any overlap.
        For Z = 25 To Me.Width - 30 Step 17
            R1 = New Rectangle(x + 25, 0, 17, 24)
            R2 = New Rectangle(Z, 0, 17, 24)
            Lab.DrawImage(SkinImage, R2, R1, GraphicsUnit.Pixel)
        Next

        ' Right cap: the last 30 pixels of the strip are pinned to the control's right edge.
        R1 = New Rectangle(HorizontalPos - 30, 0, 30, 24)
        R2 = New Rectangle(Me.Width - 30, 0, 30, 24)
        Lab.DrawImage(SkinImage, R2, R1, GraphicsUnit.Pixel)

        ' Pressed uses white text; normal and hover use black. Each state makes a new brush, so the
        ' first one is disposed here.
        SolidBrush.Dispose()
        Select Case _ButtonState
            Case ButtonStateEnum.Hover
                SolidBrush = New SolidBrush(Color.Black)
            Case ButtonStateEnum.Normal
                SolidBrush = New SolidBrush(Color.Black)
            Case ButtonStateEnum.Pressed
                SolidBrush = New SolidBrush(Color.White)
        End Select
        ' Text is drawn at a fixed 17, 5 offset, whatever the control's size.
        Lab.DrawString(_Text, Me.Font, SolidBrush, 17, 5)
        SkinImage.Dispose()
        SolidBrush.Dispose()
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        Me._ButtonState = ButtonStateEnum.Hover
        Me._IsOver = True
        Me.Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        Me._ButtonState = ButtonStateEnum.Normal
        Me._IsOver = False
        Me.Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only the left button shows the pressed strip; other buttons go straight to the base
        ' handler.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            Me._ButtonState = ButtonStateEnum.Pressed
            Me.Invalidate()
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' On release, the state returns to hover if the pointer is still inside, as tracked by
        ' _IsOver from the enter and leave overrides, and otherwise to normal.
        If Me._IsOver Then
            Me._ButtonState = ButtonStateEnum.Hover
        Else
            Me._ButtonState = ButtonStateEnum.Normal
        End If
        Me.Invalidate()
        MyBase.OnMouseUp(e)
    End Sub

#End Region


End Class
