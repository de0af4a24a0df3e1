' Tests for the text, numeric and date validation attributes and for the list view item that shows
' a validation error. Each test builds an attribute from a rule type or flag set plus any bounds,
' checks IsValid on sample strings, and then checks MessageText after those calls. Every date and
' number string here assumes the en-US culture, which the constructor sets. The last test covers
' how a ValidationError maps to the columns of a list view item and to its popup help.
Imports System.Globalization
Imports System.Threading
Imports ZenriNix.Attributes.Validation
Imports Text = ZenriNix.Attributes.Validation.TextValidationAttribute.ValidationTypeEnum
Imports Numeric = ZenriNix.Attributes.Validation.NumericValidationAttribute.ValidationTypeEnum
Imports DateRule = ZenriNix.Attributes.Validation.DateValidationAttribute.ValidationTypeEnum

Public Class ValidationRuleTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every one. It makes "1/2/2020"
    ''' mean January 2, lets "1,000" parse as one thousand, and makes ToShortDateString produce
    ''' month/day/year strings that parse back.
    ''' </summary>
    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    <Fact>
    Public Sub TextRulesJudgeEachFlag()
        ' Each row holds a rule flag, an input and the expected result. "  ab  " failing MinLength
        ' 3 means length is judged after trimming. AllowNull with Email accepts a blank "  " but
        ' still rejects a non-blank "x".
        Dim Cases As Object(,) = {
            {Text.NotNull, "", False}, {Text.NotNull, "x", True},
            {Text.AllowNull Or Text.Email, "  ", True}, {Text.AllowNull Or Text.Email, "x", False},
            {Text.SSN, "123-45-6789", True}, {Text.SSN, "123456789", True}, {Text.SSN, "123-456-789", False},
            {Text.Phone, "(800) 555-1234", True}, {Text.Phone, "(800)555-1234", False},
            {Text.Email, "a@b", True}, {Text.Email, "@b", False},
            {Text.ZipCode, "12345-6789", True}, {Text.ZipCode, "12345-678", False},
            {Text.NumericOnly, "-15", True}, {Text.NumericOnly, "1a", False},
            {Text.AlphaOnly, "York", True}, {Text.AlphaOnly, "New York", False},
            {Text.MinLength, "  ab  ", False}, {Text.MinLength, "abc", True},
            {Text.MaxLength, "abc", True}, {Text.MaxLength, "abcd", False}}
        For i As Integer = 0 To Cases.GetUpperBound(0)
            ' Every row gets a fresh attribute with MinLength and MaxLength both 3, so "abcd"
            ' fails MaxLength. The assertion text names the flag and input, so a failing row
            ' identifies itself.
            Dim Rule As New TextValidationAttribute(CType(Cases(i, 0), Text), MinLength:=3, MaxLength:=3)
            Assert.True(CBool(Cases(i, 2)) = Rule.IsValid(CStr(Cases(i, 1))), Cases(i, 0).ToString & " " & CStr(Cases(i, 1)))
        Next

        ' Under the mask "A##", "A12" passes and "B12" fails. The default message ends in vbCrLf,
        ' just as the per-flag messages do.
        Dim Mask As New TextValidationAttribute(Text.CustomMask, CustomMask:="A##")
        Assert.True(Mask.IsValid("A12"))
        Assert.False(Mask.IsValid("B12"))
        Assert.Equal("This field does not match the mask 'A##'" & vbCrLf, Mask.MessageText)
    End Sub

    <Fact>
    Public Sub TextRulesAddDefaultMessagesButKeepAGivenOne()
        ' Both flags fail on "", and their default messages are joined in flag order, each
        ' followed by ". " and vbCrLf.
        Dim Rule As New TextValidationAttribute(Text.NotNull Or Text.Email)
        Assert.False(Rule.IsValid(""))
        Assert.Equal("This field cannot be blank. " & vbCrLf & "This field is not a properly formatted email address. " & vbCrLf, Rule.MessageText)

        ' The positional "Too short" is the given message and 5 is the minimum length. A given
        ' message replaces the defaults exactly, with no line break added.
        Dim Given As New TextValidationAttribute(Text.MinLength, "Too short", 5)
        Assert.False(Given.IsValid("abc"))
        Assert.Equal("Too short", Given.MessageText)
    End Sub

    <Fact>
    Public Sub NumericRulesJudgeEachTypeWithTheirDefaultMessages()
        Dim Rule As New NumericValidationAttribute(Numeric.Numeric)
        Assert.True(Rule.IsValid("1.5"))
        Assert.False(Rule.IsValid("abc"))
        Assert.Equal("This field must be numeric", Rule.MessageText)

        Rule = New NumericValidationAttribute(Numeric.NumericPositive)
        Assert.False(Rule.IsValid("0"))
        Assert.True(Rule.IsValid("0.01"))
        Assert.Equal("This field requires a positive number", Rule.MessageText)

        ' GreaterThan is strict: 5 fails and 5.1 passes. "1,000" passes because of the culture set
        ' in the constructor.
        Rule = New NumericValidationAttribute(Numeric.NumericGreaterThan, FromValue:=5)
        Assert.False(Rule.IsValid("5"))
        Assert.True(Rule.IsValid("5.1"))
        Assert.True(Rule.IsValid("1,000"))
        Assert.Equal("This field must be greater than 5", Rule.MessageText)

        ' Between includes its upper bound: 10 passes and 10.5 fails.
        Rule = New NumericValidationAttribute(Numeric.NumericBetween, FromValue:=1, ToValue:=10)
        Assert.True(Rule.IsValid("10"))
        Assert.False(Rule.IsValid("10.5"))
        Assert.Equal("The range of values for this field are between 1 and 10", Rule.MessageText)

        Rule = New NumericValidationAttribute(Numeric.Numeric, "Numbers please")
        Assert.False(Rule.IsValid("x"))
        Assert.Equal("Numbers please", Rule.MessageText)
    End Sub

    <Fact>
    Public Sub DateRulesJudgeEachFlagWithTheirMessages()
        ' DateAllowNull treats whitespace-only input as empty, so it passes.
        Dim Rule As New DateValidationAttribute(DateRule.DateAllowNull)
        Assert.True(Rule.IsValid(" "))
        Assert.True(Rule.IsValid("1/2/2020"))
        Assert.False(Rule.IsValid("soon"))
        Assert.Equal("This field must be a date or empty", Rule.MessageText)

        Rule = New DateValidationAttribute(DateRule.DateNotNull)
        Assert.False(Rule.IsValid(""))
        Assert.True(Rule.IsValid("1/2/2020"))
        Assert.Equal("This field requires a valid date", Rule.MessageText)

        ' GreaterThan and LessThan exclude the bound itself. The equal-to variants below include
        ' it.
        Rule = New DateValidationAttribute(DateRule.DateGreaterThan, FromValue:="1/1/2020")
        Assert.False(Rule.IsValid("1/1/2020"))
        Assert.True(Rule.IsValid("1/2/2020"))
        Assert.Equal("This field must be greater than 1/1/2020", Rule.MessageText)

        Rule = New DateValidationAttribute(DateRule.DateLessThan, ToValue:="1/1/2020")
        Assert.False(Rule.IsValid("1/1/2020"))
        Assert.True(Rule.IsValid("12/31/2019"))
        Assert.Equal("This field must be less than 1/1/2020", Rule.MessageText)

        Rule = New DateValidationAttribute(DateRule.DateBetween, FromValue:="1/1/2020", ToValue:="12/31/2020")
        Assert.True(Rule.IsValid("12/31/2020"))
        Assert.False(Rule.IsValid("1/1/2021"))
        Assert.Equal("The range of values for this field are between 1/1/2020 and 12/31/2020", Rule.MessageText)

        Rule = New DateValidationAttribute(DateRule.DateGreaterThanEqualTo, FromValue:="1/1/2020")
        Assert.True(Rule.IsValid("1/1/2020"))
        Assert.False(Rule.IsValid("12/31/2019"))
        Assert.Equal("This field must be greater than or equal to 1/1/2020", Rule.MessageText)

        Rule = New DateValidationAttribute(DateRule.DateLessThanEqualTo, ToValue:="1/1/2020")
        Assert.True(Rule.IsValid("1/1/2020"))
        Assert.False(Rule.IsValid("1/2/2020"))
        Assert.Equal("This field must be less than or equal to 1/1/2020", Rule.MessageText)
    End Sub

    <Fact>
    Public Sub NowFlagsMoveTheBoundsToToday()
        Dim Today As String = Now.ToShortDateString
        ' FromValueNow replaces the 1/1/2000 lower bound with today. Yesterday is after 2000 but
        ' still fails.
        Dim Rule As New DateValidationAttribute(DateRule.DateGreaterThanEqualTo Or DateRule.FromValueNow, FromValue:="1/1/2000")
        Assert.True(Rule.IsValid(Today))
        Assert.False(Rule.IsValid(Now.AddDays(-1).ToShortDateString))

        ' ToValueNow replaces the 1/1/2001 upper bound with today. Today passes even though it is
        ' past 2001, and tomorrow fails.
        Rule = New DateValidationAttribute(DateRule.DateBetween Or DateRule.ToValueNow, FromValue:="1/1/2000", ToValue:="1/1/2001")
        Assert.True(Rule.IsValid(Today))
        Assert.False(Rule.IsValid(Now.AddDays(1).ToShortDateString))

        ' No ToValue is passed, so the upper bound comes only from ToValueNow.
        Rule = New DateValidationAttribute(DateRule.DateLessThanEqualTo Or DateRule.ToValueNow)
        Assert.True(Rule.IsValid("1/1/2020"))
        Assert.False(Rule.IsValid(Now.AddDays(1).ToShortDateString))
    End Sub

    <Fact>
    Public Sub ListViewItemShowsFieldMessageAndHelp()
        ' The field, message and help arguments appear as the three subitems in that order.
        Dim Item As New ZenriNix.ValidationErrorListViewItem(New ZenriNix.ValidationError("City", "Required", "Type a city"))
        Assert.Equal({"City", "Required", "Type a city"}, Item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
        Assert.Equal("Type a city", Item.PopupHelpText)
        ' Reassigning ValidationError refreshes the item's Text. When the help is empty,
        ' PopupHelpText falls back to the message.
        Item.ValidationError = New ZenriNix.ValidationError("Zip", "Bad zip", "")
        Assert.Equal("Bad zip", Item.PopupHelpText)
        Assert.Equal("Zip", Item.Text)
    End Sub

End Class
