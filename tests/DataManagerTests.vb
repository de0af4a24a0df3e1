' Tests DataManager against a Customer whose attributes cover each kind of rule: a required name
' with help text, an e-mail check raised only as a warning, a custom rule paired with a required
' one, and a nested Address.City. xUnit builds a new instance for each test, so every test starts
' from a fresh form, manager and Customer, and the constructor's InitializeBindings handler binds
' four fields. Tests assign DMBindableObject, then read the manager's private ErrorProvider fields
' to see which label carries an error or a warning. Leave types into a box and moves focus away,
' since values reach the object and are checked when focus leaves.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports ZenriNix
Imports ZenriNix.Attributes.Validation
Imports Text = ZenriNix.Attributes.Validation.TextValidationAttribute.ValidationTypeEnum

''' <summary>
''' Bound through the path Address.City, so the rules on a nested object are read too.
''' </summary>
Public Class Address
    <TextValidation(Text.NotNull, "City is required")>
    Public Property City As String
End Class

Public Class Customer
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _Name As String
    ''' <summary>
    ''' The HelpText comes back on the ValidationError and as the third column of the errors dialog.
    ''' </summary>
    <TextValidation(Text.NotNull, "Name is required", HelpText:="Type the full name", ForceRevalidation:=True)>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Name"))
        End Set
    End Property

    ''' <summary>
    ''' As a Warning, this failure goes to the warning provider and is left out of
    ''' GetValidationErrors.
    ''' </summary>
    <TextValidation(Text.Email, "Check the e-mail", WarningType:=DataValidationAttribute.WarningTypeEnum.Warning)>
    Public Property Email As String = "ann@example.com"
    ''' <summary>
    ''' Pairs a custom rule, decided by the form's handler, with a required rule on the same
    ''' property; the handler can override the required one.
    ''' </summary>
    <CustomValidation("Code is checked by the form"), TextValidation(Text.NotNull, "Code is required")>
    Public Property Code As String
    ''' <summary>
    ''' Address starts non-null with a city, so the nested binding has a value on first load.
    ''' </summary>
    Public Property Address As New Address With {.City = "Paris"}
    Public Property Balance As Decimal = 1234.5D
    Public Property Photo As Byte()
End Class

''' <summary>
''' Each test binds a Customer through a DataManager on a form shown under Xvfb, as a caller does in
''' its InitializeBindings handler.
''' </summary>
Public Class DataManagerTests
    Implements IDisposable

    Private ReadOnly Manager As New DataManager
    Private ReadOnly Data As New Customer
    Private ReadOnly txtName As New TextBox, lblName As New Label, txtEmail As New TextBox, lblEmail As New Label
    Private ReadOnly txtCity As New TextBox, lblCity As New Label, txtCode As New TextBox, Other As New TextBox
    ''' <summary>
    ''' The form holds every control before any test binds. Other is there only to take focus.
    ''' </summary>
    Private ReadOnly Form As Form = ShowOnForm(txtName, lblName, txtEmail, lblEmail, txtCity, lblCity, txtCode, Other)

    Public Sub New()
        ' en-US fixes the currency text as $1,234.50 for the formatting test.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        ' Registered here, so every test binds these four fields whenever it assigns
        ' DMBindableObject. Code is bound with no label.
        AddHandler Manager.InitializeBindings,
            Sub()
                Manager.AddBinding("Name", txtName, lblName)
                Manager.AddBinding("Email", txtEmail, lblEmail)
                Manager.AddBinding("Address.City", txtCity, lblCity)
                Manager.AddBinding("Code", txtCode)
            End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the manager's private error provider by field name. An empty string means that label
    ''' has no error.
    ''' </summary>
    Private Function ErrorOn(ByVal Label As Control) As String
        Return Field(Of ErrorProvider)(Manager, "_ErrProvider").GetError(Label)
    End Function

    Private Function WarningOn(ByVal Label As Control) As String
        Return Field(Of ErrorProvider)(Manager, "_WarnProvider").GetError(Label)
    End Function

    ''' <summary>
    ''' Focus must enter and then leave the box for the typed text to reach the object and be
    ''' checked.
    ''' </summary>
    Private Sub Leave(ByVal Box As TextBox, ByVal Typed As String)
        Box.Focus()
        Box.Text = Typed
        Other.Focus()
    End Sub

    Private Function Fields(ByVal Errors As ValidationErrors) As String()
        Return Errors.Select(Function(e) e.FieldName).ToArray()
    End Function

    <Fact>
    Public Sub BindingsFollowTheObject()
        Dim Before As Integer, Changed As New List(Of String)
        AddHandler Manager.BeforeBindingsAttached, Sub() Before += 1
        AddHandler Manager.DataChanged, Sub(Name) Changed.Add(Name)
        ' Code is filled so that its required rule passes and only the behaviour under test
        ' remains.
        Data.Name = "Ann"
        Data.Code = "A1"
        Manager.DMBindableObject = Data
        ' Assigning the object fills the boxes, including the nested city.
        Assert.Equal("Ann", txtName.Text)
        Assert.Equal("Paris", txtCity.Text)

        Leave(txtName, "Bob")
        Assert.Equal("Bob", Data.Name)
        ' Only the edit made through the box is reported by DataChanged.
        Assert.Equal({"Name"}, Changed)

        ' An empty city and a missing Address both count as an Address.City error; a Nothing step
        ' in the path is reported as an error, not thrown.
        Data.Address.City = ""
        Assert.Equal({"Address.City"}, Fields(Manager.GetValidationErrors()))
        Data.Address = Nothing
        Assert.Equal({"Address.City"}, Fields(Manager.GetValidationErrors()))
        ' RemoveBinding clears the box's bindings and drops its rule from the checks. Typing into
        ' the box afterwards must go through without error.
        Manager.RemoveBinding(txtCity)
        Assert.Equal(0, txtCity.DataBindings.Count)
        Assert.Empty(Manager.GetValidationErrors())
        Leave(txtCity, "Rome")

        ' A second object rebinds the same controls, yet BeforeBindingsAttached fired only once
        ' across both assignments.
        Manager.DMBindableObject = New Customer With {.Name = "Cy"}
        Assert.Equal("Cy", txtName.Text)
        Assert.Equal(1, Before)
    End Sub

    <Fact>
    Public Sub RulesAreCheckedOnLoadOnLeavingAndOnRequest()
        ' With the e-mail invalid and the name empty, loading shows one error and one warning
        ' together.
        Data.Email = "nobody"
        Data.Code = "A1"
        Manager.DMBindableObject = Data
        Assert.Equal("Name is required", ErrorOn(lblName))
        Assert.Equal("Check the e-mail", WarningOn(lblEmail))
        Dim Errors As ValidationErrors = Manager.GetValidationErrors()
        ' The e-mail warning is left out; only the Name error is returned.
        Assert.Equal({"Name"}, Fields(Errors))
        Assert.Equal("Type the full name", Errors(0).HelpText)

        ' The warning clears when the name box is left, even though the e-mail box itself was
        ' never touched.
        Data.Email = "ann@example.com"
        Leave(txtName, "Ann")
        Assert.Equal("", ErrorOn(lblName))
        Assert.Equal("", WarningOn(lblEmail))

        ' Changing a property in code alone does not update the error label; RefreshValidation
        ' does.
        Data.Name = ""
        Assert.Equal("", ErrorOn(lblName))
        Manager.RefreshValidation()
        Assert.Equal("Name is required", ErrorOn(lblName))

        ' With ValidateOnLoad False, an empty name loads with no error shown. This manager has its
        ' own provider, so the label it was given is read from that provider.
        Dim Quiet As New DataManager With {.ValidateOnLoad = False}
        AddHandler Quiet.InitializeBindings, Sub() Quiet.AddBinding("Name", New TextBox With {.Parent = Form}, lblEmail)
        Quiet.DMBindableObject = New Customer
        Assert.Equal("", Field(Of ErrorProvider)(Quiet, "_ErrProvider").GetError(lblEmail))
    End Sub

    <Fact>
    Public Sub CustomRulesAskTheFormAndMayOverrideTheOthers()
        Dim Answer As Boolean, Override As Boolean
        ' The handler takes e ByRef and sets its answer on the same arguments the manager reads
        ' back. FieldValue holds the bound value, so the message reads "Code A1 is taken".
        AddHandler Manager.PerformCustomValidation,
            Sub(sender As Object, ByRef e As CustomValidationEventArgs)
                e.IsValid = Answer
                e.OverRideOtherValidation = Override
                e.MessageText = "Code " & e.FieldValue & " is taken"
            End Sub
        Data.Name = "Ann"
        Data.Code = "A1"
        Manager.DMBindableObject = Data
        Dim Errors As ValidationErrors = Manager.GetValidationErrors()
        ' Answer starts False, so the custom rule fails even though Code is filled.
        Assert.Equal({"Code"}, Fields(Errors))
        Assert.Equal("Code A1 is taken", Errors(0).ValidationText)

        ' With the custom rule passing, an empty Code still fails the required rule. Once
        ' OverRideOtherValidation is set, the custom answer alone decides and no error remains.
        Answer = True
        Data.Code = Nothing
        Assert.Equal({"Code"}, Fields(Manager.GetValidationErrors()))
        Override = True
        Assert.Empty(Manager.GetValidationErrors())
    End Sub

    <Fact>
    Public Sub MisspeltFieldsAreReportedAndStylesReachTheIcons()
        Dim Missing As New List(Of String)
        AddHandler Manager.PropertyNotFound, Sub(s, e) Missing.Add(e.PropertyName)
        ' A second InitializeBindings handler binds a lower-case name while the property is
        ' Balance, so the lookup must miss and PropertyNotFound reports it. Distinct is used
        ' because the event may fire more than once for one name.
        AddHandler Manager.InitializeBindings, Sub() Manager.AddBinding("balance", Other)
        Manager.DMBindableObject = Data
        Assert.Equal({"balance"}, Missing.Distinct())

        Dim Provider As ErrorProvider = Field(Of ErrorProvider)(Manager, "_ErrProvider")
        ' Each StopStyle value must give the error provider a new 16-pixel icon.
        For Each Style As DataManager.StopStyleEnum In [Enum].GetValues(GetType(DataManager.StopStyleEnum))
            Dim Previous As Icon = Provider.Icon
            Manager.StopStyle = Style
            Assert.NotSame(Previous, Provider.Icon)
            Assert.Equal(16, Provider.Icon.Width)
        Next
        ' BlinkStyle must reach the warning provider as well.
        Manager.BlinkStyle = ErrorBlinkStyle.AlwaysBlink
        Assert.Equal(ErrorBlinkStyle.AlwaysBlink, Field(Of ErrorProvider)(Manager, "_WarnProvider").BlinkStyle)
    End Sub

    <Fact>
    Public Sub ShowValidationErrorsListsTheErrorsUnlessCancelled()
        Dim Rows As New List(Of String), Cancel As Boolean, Seen As Integer
        ' The handler sees the error count before any dialog appears, and CancelDialog stops the
        ' dialog.
        AddHandler Manager.BeforeShowValidationErrors, Sub(s, e)
                                                           Seen = e.ValidationErrors.Count
                                                           e.CancelDialog = Cancel
                                                       End Sub
        Data.Code = "A1"
        Manager.DMBindableObject = Data
        ' The rows are read and OK is clicked from the watcher, since ShowValidationErrors returns
        ' only after the dialog closes.
        OnDialog(Function(f) TypeOf f Is frmValidationErrors,
                 Sub(f)
                     For Each Item As ListViewItem In Find(Of ListView)(f, "lvwErrors").Items
                         Rows.Add(String.Join("|", Item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(i) i.Text)))
                     Next
                     Find(Of Button)(f, "btnOK").PerformClick()
                 End Sub)
        Assert.True(Manager.ShowValidationErrors())
        Assert.Equal({"Name|Name is required|Type the full name"}, Rows)
        Assert.Equal(1, Seen)

        Cancel = True
        ' When cancelled, the call still returns True because errors exist, but no dialog appears;
        ' DoEvents gives the watcher a chance to see one.
        Dim Watch As Windows.Forms.Timer = OnDialog(Function(f) TypeOf f Is frmValidationErrors, Sub(f) Rows.Add("shown"))
        Assert.True(Manager.ShowValidationErrors())
        Application.DoEvents()
        Watch.Stop()
        Assert.Equal(1, Rows.Count)

        ' Once the name is valid, False means nothing was shown.
        Data.Name = "Ann"
        Assert.False(Manager.ShowValidationErrors())
    End Sub

    ''' <summary>
    ''' Encodes a blank image of the given width and height 3, so a decoded picture's width shows
    ''' which bytes it came from.
    ''' </summary>
    Private Shared Function Png(ByVal Width As Integer) As Byte()
        Using Picture As New Bitmap(Width, 3), Stream As New MemoryStream
            Picture.Save(Stream, Imaging.ImageFormat.Png)
            Return Stream.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub CurrencyAndPicturesAreFormattedBothWays()
        ' Both controls join the shared form and are bound with explicit formats: Currency, and
        ' Picture on the Image property with no label.
        Dim txtBalance As New TextBox With {.Parent = Form}, Picture As New BoundPictureBox With {.Parent = Form}
        Dim Fallback As New Bitmap(7, 7)
        ' Photo starts as Nothing, so PictureNotFound supplies the image shown. The ByRef
        ' parameter lets the handler replace it.
        AddHandler Manager.PictureNotFound, Sub(s As Object, ByRef DefaultImage As Image) DefaultImage = Fallback
        AddHandler Manager.InitializeBindings,
            Sub()
                Manager.AddBinding("Balance", txtBalance, DataManager.FormatStyleEnum.Currency)
                Manager.AddBinding("Photo", Picture, Nothing, DataManager.FormatStyleEnum.Picture, "Image")
            End Sub
        Manager.DMBindableObject = Data
        ' 1234.5 shows as $1,234.50, and typing $2,000.25 back must parse to 2000.25.
        Assert.Equal("$1,234.50", txtBalance.Text)
        Assert.Same(Fallback, Picture.Image)
        Leave(txtBalance, "$2,000.25")
        Assert.Equal(2000.25D, Data.Balance)

        ' Setting the picture writes bytes back to Photo that decode to an image 5 pixels wide.
        Picture.Image = Image.FromStream(New MemoryStream(Png(5)))
        Assert.Equal(5, Image.FromStream(New MemoryStream(Data.Photo)).Width)

        ' Reassigning the same object reloads its new bytes into the picture.
        Data.Photo = Png(9)
        Manager.DMBindableObject = Data
        Assert.Equal(9, Picture.Image.Width)
    End Sub

End Class
