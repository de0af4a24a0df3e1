' Builds a small WinForms window whose text boxes edit one Customer object, which the form keeps
' for its whole lifetime. Each Customer setter raises PropertyChanged, and the attributes on each
' property declare its rules: a required name, an e-mail check, an age from 18 to 120 and a join
' date. The constructor creates each box and label and stores them in two dictionaries keyed by
' property name. On Load the Customer is handed to the DataManager, whose InitializeBindings
' handler looks those controls up by the same names, so the dictionaries must be filled first.
' Save reports success only when the manager finds no validation errors, and Admin goes through
' SecurityManager.
Imports System.ComponentModel
Imports ZenriNix.Attributes.Validation
Imports ZenriNix.Security
Imports Text = ZenriNix.Attributes.Validation.TextValidationAttribute.ValidationTypeEnum

''' <summary>
''' A customer whose properties carry the library's validation rules.
''' </summary>
Public Class Customer
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _Name As String
    Private _Email As String
    Private _Age As Integer
    ''' <summary>
    ''' Starts at today's date rather than the Date default, so a new Customer already has a join
    ''' date.
    ''' </summary>
    Private _Joined As Date = Today
    Private _Balance As Decimal

    ''' <summary>
    ''' Every setter passes its own property name as a literal, so the string must match the
    ''' property exactly or a listener that matches by name will miss the change.
    ''' </summary>
    Private Sub Changed(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    ''' <summary>
    ''' Text here is the import alias for the text-rule enum, not a Text property. The HelpText is
    ''' what the error list shows beside the message.
    ''' </summary>
    <TextValidation(Text.NotNull, "Name is required", HelpText:="Type the customer's full name")>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
            Changed("Name")
        End Set
    End Property

    <TextValidation(Text.Email)>
    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
            Changed("Email")
        End Set
    End Property

    ''' <summary>
    ''' Age begins at 0, the Integer default, which is outside 18 to 120, so a new Customer fails
    ''' this rule until an age is entered.
    ''' </summary>
    <NumericValidation(NumericValidationAttribute.ValidationTypeEnum.NumericBetween, FromValue:=18, ToValue:=120)>
    Public Property Age() As Integer
        Get
            Return _Age
        End Get
        Set(ByVal value As Integer)
            _Age = value
            Changed("Age")
        End Set
    End Property

    <DateValidation(DateValidationAttribute.ValidationTypeEnum.DateNotNull)>
    Public Property Joined() As Date
        Get
            Return _Joined
        End Get
        Set(ByVal value As Date)
            _Joined = value
            Changed("Joined")
        End Set
    End Property

    ''' <summary>
    ''' Has no rule attribute; Balance is bound with currency formatting instead.
    ''' </summary>
    Public Property Balance() As Decimal
        Get
            Return _Balance
        End Get
        Set(ByVal value As Decimal)
            _Balance = value
            Changed("Balance")
        End Set
    End Property
End Class

''' <summary>
''' One form built in code: the customer's fields bound through a DataManager, each with a CoolLabel,
''' and the Save, Admin and Error buttons.
''' </summary>
Public Class CustomerForm
    Inherits Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clause on Manager_InitializeBindings attach it.
    ''' </summary>
    Private WithEvents Manager As New ZenriNix.DataManager
    ''' <summary>
    ''' This one instance is the only one the form edits. Balance is preset so the currency binding
    ''' has something to show: under en-US, 1234.5 appears as $1,234.50.
    ''' </summary>
    Private ReadOnly Customer As New Customer With {.Balance = 1234.5D}
    Private ReadOnly Boxes As New Dictionary(Of String, TextBox)
    Private ReadOnly Labels As New Dictionary(Of String, ZenriNix.CoolLabel)

    Public Sub New()
        Text = "ZenriNix example"
        ClientSize = New Size(360, 200)
        ' Rows are 28 pixels apart starting at 12, so the five rows sit at 12, 40, 68, 96 and 124,
        ' and Top ends at 152, where the buttons go.
        Dim Top As Integer = 12
        For Each Field As String In {"Name", "Email", "Age", "Joined", "Balance"}
            Boxes(Field) = New TextBox With {.Left = 110, .Top = Top, .Width = 230}
            ' RelatedControl links the label to its box. Per ControlTests, the label's colours
            ' then follow the box's focus, and clicking the label focuses the box.
            Labels(Field) = New ZenriNix.CoolLabel With {.Text = Field, .Left = 12, .Top = Top, .Width = 80, .RelatedControl = Boxes(Field)}
            Controls.AddRange({Labels(Field), Boxes(Field)})
            Top += 28
        Next
        ' The handlers are attached in code through AddButton, because these buttons are created
        ' at run time and have no WithEvents field for a Handles clause.
        AddButton("&Save", 110, Top, AddressOf Save_Click)
        AddButton("&Admin", 190, Top, AddressOf Admin_Click)
        AddButton("&Error", 270, Top, AddressOf Error_Click)
    End Sub

    Private Sub AddButton(ByVal Caption As String, ByVal Left As Integer, ByVal Top As Integer, ByVal Click As EventHandler)
        ' Each button sits 8 pixels below the last row and is 70 wide, so Save spans 110–180,
        ' Admin 190–260 and Error 270–340, all inside the 360-pixel client width.
        Dim Button As New Button With {.Text = Caption, .Left = Left, .Top = Top + 8, .Width = 70}
        AddHandler Button.Click, Click
        Controls.Add(Button)
    End Sub

    Private Sub CustomerForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Binding starts here rather than in the constructor. The InitializeBindings handler looks
        ' up the boxes and labels that the constructor has already stored.
        Manager.DMBindableObject = Customer
    End Sub

    Private Sub Manager_InitializeBindings(ByVal sender As Object, ByVal e As EventArgs) Handles Manager.InitializeBindings
        ' Each field name is both the Customer property path and the dictionary key, so a name
        ' missing from the dictionaries throws KeyNotFoundException here.
        For Each Field As String In {"Name", "Email", "Age", "Joined"}
            Manager.AddBinding(Field, Boxes(Field), Labels(Field))
        Next
        ' Balance is bound separately so that it gets Currency formatting: 1234.5 shows as
        ' $1,234.50 under en-US and parses back from that text.
        Manager.AddBinding("Balance", Boxes("Balance"), Labels("Balance"), ZenriNix.DataManager.FormatStyleEnum.Currency)
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' ShowValidationErrors returns True when errors exist and it has listed them, so the save
        ' message appears only when there are no errors.
        If Not Manager.ShowValidationErrors() Then
            MsgBox("Saved " & Customer.Name, MsgBoxStyle.Information, "Save")
        End If
    End Sub

    Private Sub Admin_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes the Windows logon name. When access is refused, SecurityTests show that
        ' CheckSecurity displays its own Access Denied dialog, so nothing more is done here.
        If ZenriNix.SecurityManager.CheckSecurity(Environment.UserName) Then
            MsgBox("Welcome to the administration", MsgBoxStyle.Information, "Admin")
        End If
    End Sub

    Private Sub Error_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Thrown and caught at once just to show the error dialog. SecurityTests show that the
            ' braces come back filled with the support contact, e-mail and phone.
            Throw New InvalidOperationException("Something went wrong. Please tell {0} at {1} or {2}.")
        Catch ex As Exception
            ' Call New … is the VB way to run a method on a new object without keeping the object.
            Call New GenericException(ex).ShowMessage()
        End Try
    End Sub
End Class

Public Module Program
    ''' <summary>
    ''' Strict refuses every routine that Security.Xml does not list, so Admin shows Access Denied.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        ' Set before Application.Run, so the very first Admin click already runs in strict mode.
        ZenriNix.SecurityManager.CodeModules.Strict = True
        Application.Run(New CustomerForm)
    End Sub
End Module
