' Tests the library's controls and an editor by driving them directly: protected On… methods are
' raised by name, and painting goes into an off-screen bitmap whose pixels are then scanned.
' Painted clears that bitmap to pure red first, so red left over marks pixels the control did not
' cover; controls drawing red text are found with the same IsRed check. Controls that take focus
' or paint are placed on a shown form first.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports ZenriNix

Public Class ControlTests

    ''' <summary>
    ''' Returns back and fore colour in the same order as the Normal, Active and Hover arrays, so
    ''' one Assert.Equal compares the whole pair.
    ''' </summary>
    Private Shared Function Shown(ByVal Label As Label) As Color()
        Return {Label.BackColor, Label.ForeColor}
    End Function

    <Fact>
    Public Sub CoolLabelFollowsFocusHoverAndClick()
        ' Other is there only to take focus away from Box.
        Dim Box As New TextBox, Other As New TextBox With {.Top = 40}
        Dim Label As New CoolLabel With {.Top = 80, .RelatedControl = Box}
        Dim Normal As Color() = {Label.BackColor, Label.ForeColor}
        Dim Active As Color() = {Label.BackColorActive, Label.ForeColorActive}
        Dim Hover As Color() = {Label.BackColorHover, Label.ForeColorHover}
        Using f As Form = ShowOnForm(Other, Box, Label)
            ' Focusing the related box switches the label to its active colours, and moving focus
            ' away restores the normal ones.
            Box.Focus()
            Assert.Equal(Active, Shown(Label))
            Other.Focus()
            Assert.Equal(Normal, Shown(Label))

            Raise(Label, "OnMouseEnter", EventArgs.Empty)
            Assert.Equal(Hover, Shown(Label))
            Raise(Label, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal(Normal, Shown(Label))

            ' A left click on the label moves focus to its box. While the box has focus, hovering
            ' keeps the active colours, so focus takes precedence over hover.
            Raise(Label, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
            Assert.True(Box.Focused)
            Assert.Equal(Active, Shown(Label))
            Raise(Label, "OnMouseEnter", EventArgs.Empty)
            Assert.Equal(Active, Shown(Label))
        End Using
    End Sub

    ''' <summary>
    ''' Background and foreground are painted with one PaintEventArgs, in the order a control paints
    ''' itself. The bitmap is the control's size, so pixel coordinates match its client area.
    ''' </summary>
    Private Shared Function Painted(ByVal Target As Control) As Bitmap
        Dim Canvas As New Bitmap(Target.Width, Target.Height)
        Using g As Graphics = Graphics.FromImage(Canvas)
            ' Pure red marks untouched pixels: any red left after painting is a place the control
            ' did not paint, unless it drew red itself.
            g.Clear(Color.Red)
            Dim e As New PaintEventArgs(g, Target.ClientRectangle)
            Raise(Target, "OnPaintBackground", e)
            Raise(Target, "OnPaint", e)
        End Using
        Return Canvas
    End Function

    ''' <summary>
    ''' The x of every pixel that matches, scanning the whole picture.
    ''' </summary>
    Private Shared Function Columns(ByVal Canvas As Bitmap, ByVal Match As Func(Of Color, Boolean)) As List(Of Integer)
        ' An x is added once for each matching pixel, so the list can repeat values. The tests use
        ' only its emptiness, Min and Max.
        Dim Found As New List(Of Integer)
        For x As Integer = 0 To Canvas.Width - 1
            For y As Integer = 0 To Canvas.Height - 1
                If Match(Canvas.GetPixel(x, y)) Then Found.Add(x)
            Next
        Next
        Return Found
    End Function

    ''' <summary>
    ''' Thresholds rather than exact colours let antialiased text edges count: (230, 40, 30) passes
    ''' as red and (80, 80, 90) as dark.
    ''' </summary>
    Private Shared ReadOnly IsRed As Func(Of Color, Boolean) = Function(c) c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60
    Private Shared ReadOnly IsDark As Func(Of Color, Boolean) = Function(c) c.R < 100 AndAlso c.G < 100 AndAlso c.B < 100

    <Fact>
    Public Sub SkinLabelPaintsItsSkinStripAndTextForEachState()
        ' At 100 by 24, the skin must cover every pixel, so no red may remain, and in the normal
        ' state the text must leave dark pixels.
        Dim Label As New SkinLabel With {.Size = New Size(100, 24), .Text = "Go"}
        Using f As Form = ShowOnForm(Label)
            Dim Canvas As Bitmap = Painted(Label)
            Assert.Empty(Columns(Canvas, IsRed))
            Assert.NotEmpty(Columns(Canvas, IsDark))

            ' While the mouse is held down no dark pixel may appear, and releasing it must bring
            ' the dark pixels back.
            Raise(Label, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.Empty(Columns(Painted(Label), IsDark))
            Raise(Label, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.NotEmpty(Columns(Painted(Label), IsDark))
        End Using
    End Sub

    <Fact>
    Public Sub ProgressBarKeepsItsValueInRange()
        ' With range 20 to 120 and value 70 the bar is halfway: (70 − 20) / (120 − 20) = 0.5.
        Dim Bar As New CBProgressBar With {.MinValue = 20, .MaxValue = 120, .Value = 70}
        Assert.Equal(0.5, Bar.Percent)
        ' An out-of-range value is ignored rather than clamped, so setting 150 leaves the value at
        ' 70.
        Bar.Value = 150
        Assert.Equal(70, Bar.Value)
        ' Moving a bound pulls the value inside: raising MinValue to 80 lifts 70 to 80, and below,
        ' lowering MaxValue to 100 brings 110 down to 100.
        Bar.MinValue = 80
        Assert.Equal(80, Bar.Value)
        Bar.Value = 110
        Bar.MaxValue = 100
        Assert.Equal(100, Bar.Value)
    End Sub

    <Fact>
    Public Sub ProgressBarFillsItsPercentAndPlacesItsText()
        ' Lime for both top and bottom makes the fill one exact colour, and the red text colour is
        ' found by IsRed. TextStyle None keeps text out of the first picture.
        Dim Bar As New CBProgressBar With {.Size = New Size(200, 24), .Value = 50, .TopColor = Color.Lime, .BottomColor = Color.Lime,
                                           .BackColor = Color.Blue, .TextColor = Color.Red, .TextStyle = CBProgressBar.TextStyleEnum.None}
        Using f As Form = ShowOnForm(Bar)
            Dim Canvas As Bitmap = Painted(Bar)
            ' With the range left at its defaults, value 50 must fill x = 50 and leave x = 150 as
            ' blue background.
            Assert.Equal(Color.Lime.ToArgb, Canvas.GetPixel(50, 12).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, Canvas.GetPixel(150, 12).ToArgb)
            ' The bottom-right corner pixel must be black, not fill or background.
            Assert.Equal(Color.Black.ToArgb, Canvas.GetPixel(199, 23).ToArgb)
            Assert.Empty(Columns(Canvas, IsRed))

            Bar.TextStyle = CBProgressBar.TextStyleEnum.Value
            ' A 30-pixel left padding moves the value text, so every red column must lie from 30
            ' up to 99.
            Bar.Padding = New Padding(30, 0, 0, 0)
            Dim Text As List(Of Integer) = Columns(Painted(Bar), IsRed)
            Assert.True(Text.Min >= 30 AndAlso Text.Max < 100)

            Bar.TextStyle = CBProgressBar.TextStyleEnum.Text
            Bar.Text = "Copying"
            ' Right-aligned text must lie entirely to the right of x = 100.
            Bar.TextAlign = CBProgressBar.TextAlignEnum.Right
            Text = Columns(Painted(Bar), IsRed)
            Assert.True(Text.Min > 100)

            Bar.TextStyle = CBProgressBar.TextStyleEnum.None
            ' 1 out of 1000 is 0.1 percent of 200 pixels, less than one pixel, so no lime may
            ' appear. With MaxValue 0 the bar must still paint with no lime.
            Bar.MaxValue = 1000
            Bar.Value = 1
            Assert.Empty(Columns(Painted(Bar), Function(c) c.ToArgb = Color.Lime.ToArgb))
            Bar.MaxValue = 0
            Assert.Empty(Columns(Painted(Bar), Function(c) c.ToArgb = Color.Lime.ToArgb))
        End Using
    End Sub

    ''' <summary>
    ''' Region carries RelatedObjectOptional and MainRegion does not; the combo-box test relies on
    ''' this to show Delete clearing only the optional object.
    ''' </summary>
    Public Class Holder
        Public Property Photo As Image
        Public Property RegionID As Integer
        <ZenriNix.Attributes.Misc.RelatedObjectOptional>
        Public Property Region As Area
        Public Property MainRegion As Area
    End Class

    ''' <summary>
    ''' DataField names ID as the value, and the combo is expected to pick Description as its
    ''' display member by itself.
    ''' </summary>
    Public Class Area
        Public Property ID As Integer
        Public Property Description As String
    End Class

    <Fact>
    Public Sub BoundPictureBoxShowsNoImageOnErrorAndWritesItsImageBack()
        Dim Box As New BoundPictureBox
        ' Even before any binding, the error image must already be 32 by 32.
        Assert.Equal(New Size(32, 32), Box.ErrorImage.Size)
        Dim Data As New Holder With {.Photo = New Bitmap(2, 2)}
        Box.DataBindings.Add("Image", Data, "Photo")
        Using f As Form = ShowOnForm(Box)
            Dim Picture As New Bitmap(4, 4)
            ' Setting Image on the control must write that same Bitmap object back to the bound
            ' property.
            Box.Image = Picture
            Assert.Same(Picture, Data.Photo)
        End Using
    End Sub

    <Fact>
    Public Sub DataComboBoxWritesTheChosenObjectBackAndDeleteClearsAnOptionalOne()
        Dim Areas As New List(Of Area) From {New Area With {.ID = 1, .Description = "South"}, New Area With {.ID = 2, .Description = "North"}}
        Dim Data As New Holder
        ' DataField names the value member. ObjectField names the property on the bound object
        ' that receives the whole chosen item, while SelectedValue is bound to RegionID.
        Dim Combo As New DataComboBox With {.DataSource = Areas, .DataField = "ID", .ObjectField = "Region"}
        Dim Other As New TextBox With {.Top = 40}
        Assert.Equal("ID", Combo.ValueMember)
        Assert.Equal("Description", Combo.DisplayMember)
        Combo.DataBindings.Add("SelectedValue", Data, "RegionID")
        Using f As Form = ShowOnForm(Combo, Other)
            Combo.SelectedIndex = 0
            ' Committing the first item must write that very Area into Region.
            Raise(Combo, "OnSelectionChangeCommitted", EventArgs.Empty)
            Assert.Same(Areas(0), Data.Region)

            Combo.Focus()
            ' Typed text is matched without regard to case once focus leaves, so "north" selects
            ' the second item.
            Combo.Text = "north"
            Other.Focus()
            Assert.Same(Areas(1), Data.Region)

            ' Delete clears the selection and, because Region is optional, sets Region to Nothing.
            Raise(Combo, "OnKeyUp", New KeyEventArgs(Keys.Delete))
            Assert.Equal(-1, Combo.SelectedIndex)
            Assert.Null(Data.Region)

            ' MainRegion lacks the optional attribute, so Delete must leave both the selection and
            ' the object in place.
            Combo.ObjectField = "MainRegion"
            Combo.SelectedIndex = 1
            Raise(Combo, "OnSelectionChangeCommitted", EventArgs.Empty)
            Raise(Combo, "OnKeyUp", New KeyEventArgs(Keys.Delete))
            Assert.Same(Areas(1), Data.MainRegion)
            Assert.Equal(1, Combo.SelectedIndex)

            ' Photo is an Image, so writing an Area into it fails. The error arrives wrapped in
            ' TargetInvocationException, the wrapper a reflected call adds.
            Combo.ObjectField = "Photo"
            Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Raise(Combo, "OnSelectionChangeCommitted", EventArgs.Empty))
        End Using
    End Sub

    ''' <summary>
    ''' The property grid's side of the drop-down: it finds the slider at the old value and moves it.
    ''' </summary>
    Private Class SliderMover
        Implements IServiceProvider, IWindowsFormsEditorService
        ''' <summary>
        ''' Records the slider's value when the drop-down opens, so the test can see which value the
        ''' editor handed in.
        ''' </summary>
        Public StartValue As Byte
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Only the editor service is offered; any other request gets Nothing.
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            Dim Slider As AlphaColorSlider = CType(control, AlphaColorSlider)
            StartValue = Slider.Value
            ' Moves the inner TrackBar the way a user drag would; the editor must return 200 as
            ' its result.
            Slider.TrackBar.Value = 200
        End Sub
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return DialogResult.None
        End Function
    End Class

    <Fact>
    Public Sub AlphaEditorEditsAByteWithTheSlider()
        Dim Editor As New AlphaEditor
        Dim Service As New SliderMover
        Assert.Equal(UITypeEditorEditStyle.DropDown, Editor.GetEditStyle(Nothing))
        ' A Byte 10 goes in and comes back as Byte 200 after the slider moves. An Integer 10 comes
        ' back unchanged, so only Byte values are edited.
        Assert.Equal(CByte(200), Editor.EditValue(Nothing, Service, CByte(10)))
        Assert.Equal(CByte(10), Service.StartValue)
        Assert.Equal(10, Editor.EditValue(Nothing, Service, 10))
    End Sub

End Class
