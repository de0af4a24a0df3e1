' Tests SecurityManager and its dialogs. The shared CodeModules decides access, and a refusal
' opens the Access Denied form. An access code built from user, module, method and class grants
' that routine and is saved, and designer verbs open the security editor and other tools. Modal
' dialogs are handled through OnDialog watchers, registered before the call that shows them, which
' read controls by name and click buttons. Tests that save settings run inside
' WithSecurityFileRestored; tests that touch the shared store in memory reset Strict or remove
' their role in a Finally block.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports ZenriNix
Imports ZenriNix.Security

Public Class SecurityTests

    ''' <summary>
    ''' Must match the dialog exactly, double space included. The contact, e-mail and phone in it
    ''' come from the support settings.
    ''' </summary>
    Private Shared ReadOnly Denied As String = "You have been denied access to the following  procedure. If you feel this is in error, please Email Support Desk at support@example.com or call 555-0100"

    ''' <summary>
    ''' Returns each named control's Text in the order given, so the array lines up with the
    ''' expected one.
    ''' </summary>
    Private Shared Function Texts(ByVal f As Form, ByVal ParamArray Names As String()) As String()
        Return Names.Select(Function(n) Find(Of Control)(f, n).Text).ToArray()
    End Function

    ''' <summary>
    ''' GetItemText applies the list's display member, giving the text a user sees.
    ''' </summary>
    Private Shared Function Names(ByVal List As ListBox) As String()
        Return List.Items.Cast(Of Object).Select(Function(i) List.GetItemText(i)).ToArray()
    End Function

    <Fact>
    Public Sub CheckSecurityAllowsOrShowsAccessDenied()
        ' CheckSecurity is given only the user and class; the dialog shows this test's module and
        ' method, so the routine set up here is named after this very test.
        Dim Modules As CodeModules = SecurityManager.CodeModules
        Dim Role As New Role("Clerks")
        Modules.GetUser(Role, "bob", True)
        Modules.GetRoutine(Modules.GetCodeModule("SecurityTests", True), "CheckSecurityAllowsOrShowsAccessDenied", "Invoice", True).Roles.Add(Role)
        ' Before Strict is turned on, an unknown class is allowed even for a user in no role.
        Assert.True(SecurityManager.CheckSecurity("eve", "Receipt"))
        Modules.Strict = True
        Try
            ' The routine is listed and the user is in its role, so access is allowed without a
            ' dialog.
            Assert.True(SecurityManager.CheckSecurity("bob", "Invoice"))
            Dim Seen As String() = Nothing, CanRequest As Boolean
            OnDialog(Function(f) TypeOf f Is frmSecurityError,
                     Sub(f)
                         Seen = Texts(f, "txtModule", "txtRoutine", "txtClass", "lblContactInfo")
                         CanRequest = Find(Of Button)(f, "btnRequestAccess").Visible
                         ' Request Access opens a message box of its own, which a second watcher
                         ' closes at once. That watcher is stopped after the click so it cannot
                         ' catch a later box.
                         Dim NoMail As Timer = OnDialog(AddressOf IsMessageBox, Sub(d) d.Close())
                         Find(Of Button)(f, "btnRequestAccess").PerformClick()
                         NoMail.Stop()
                     End Sub)
            ' A refused user gets the dialog, which names the module, method and class and offers
            ' Request Access.
            Assert.False(SecurityManager.CheckSecurity("eve", "Invoice"))
            Assert.Equal({"SecurityTests", "CheckSecurityAllowsOrShowsAccessDenied", "Invoice", Denied}, Seen)
            Assert.True(CanRequest)

            Seen = Nothing
            ' A third argument of True must refuse silently, so a watcher that accepts any form
            ' sees none.
            Dim Watch As Timer = OnDialog(Function(f) True, Sub(f) Seen = {f.Text})
            Assert.False(SecurityManager.CheckSecurity("eve", "Invoice", True))
            Application.DoEvents()
            Watch.Stop()
            Assert.Null(Seen)
        Finally
            ' Strict lives in the shared store, so it is reset even when an assertion fails.
            Modules.Strict = False
        End Try
    End Sub

    <Fact>
    Public Sub AnAccessCodeGrantsItsRoutineAndIsSaved()
        WithSecurityFileRestored(
            Sub()
                ' A valid code is the password hash of the pass key built from the user and the
                ' exact routine, so it fits no other routine.
                Dim Code As String = SecurityManager.GetPasswordHash(SecurityManager.BuildPassKey("ann", "Orders", "Save", "Invoice"))
                ' Three refusals: a hash of other text, a code used for Load instead of Save, and
                ' text that is not a hash at all.
                Assert.False(SecurityManager.AllowSecurityAccess("ann", "Orders", "Save", "Invoice", SecurityManager.GetPasswordHash("wrong")))
                Assert.False(SecurityManager.AllowSecurityAccess("ann", "Orders", "Load", "Invoice", Code))
                Assert.False(SecurityManager.AllowSecurityAccess("ann", "Orders", "Save", "Invoice", "not a code"))
                Assert.True(SecurityManager.AllowSecurityAccess("ann", "Orders", "Save", "Invoice", Code))

                ' Reloading from the file shows the grant was saved by adding the user to the
                ' SYSTEM role, which reaches only the Save routine even with Strict on.
                Dim Saved As New CodeModules With {.Strict = True}
                Assert.True(Saved.GetRole("SYSTEM").Users.Contains("ann"))
                Assert.True(Saved.HasPermissions("ann", "Orders", "Save", "Invoice"))
                Assert.False(Saved.HasPermissions("ann", "Orders", "Load", "Invoice"))
            End Sub)
    End Sub

    <Fact>
    Public Sub SecurityExceptionShowsAccessDeniedWhoseButtonTakesAnAccessCode()
        WithSecurityFileRestored(
            Sub()
                ' The code is built for the current Windows user, and that is the user the
                ' dialog's button grants.
                Dim Code As String = SecurityManager.GetPasswordHash(SecurityManager.BuildPassKey(Environment.UserName, "Orders", "Ship", "Parcel"))
                ' The support details have no e-mail, so the expected text has an empty gap where
                ' it would go.
                Dim Support As New CodeModules.SupportStructure With {.Contact = "Ann", .Phone = "100"}
                Dim Seen As String() = Nothing, CanRequest As Boolean = True, Said As String = Nothing
                OnDialog(Function(f) TypeOf f Is frmSecurityError,
                         Sub(f)
                             Seen = Texts(f, "txtModule", "txtRoutine", "txtClass", "txtLineNumber", "lblContactInfo")
                             CanRequest = Find(Of Button)(f, "btnRequestAccess").Visible
                             ' Both answers are set up before the click: the click asks for the
                             ' code in an input box and then reports the result in a message box.
                             AnswerInputBox("Validation Code", Code)
                             OnDialog(AddressOf IsMessageBox, Sub(d) Said = MessageText(d))
                             Find(Of Button)(f, "btnEnterAccessCode").PerformClick()
                         End Sub)
                ' The arguments are message, line number 12, module, method, support and class, as
                ' the dialog's fields echo them back.
                Call New SecurityException("Denied", 12, "Orders", "Ship", Support, "Parcel").ShowMessage()
                Assert.Equal({"Orders", "Ship", "Parcel", "12", "You have been denied access to the following  procedure. If you feel this is in error, please Email Ann at  or call 100"}, Seen)
                ' Unlike the dialog CheckSecurity shows, this one hides Request Access.
                Assert.False(CanRequest)
                Assert.Equal("Access has been granted", Said)
                ' A new CodeModules finds the granted user saved in SYSTEM.
                Assert.True(New CodeModules().GetRole("SYSTEM").Users.Contains(Environment.UserName))
            End Sub)
    End Sub

    ''' <summary>
    ''' NoInlining keeps Fails as its own stack frame, so the error dialog can report SecurityTests
    ''' and Fails as module and routine.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Sub Fails()
        ' The placeholders come back filled with the support contact, e-mail and phone.
        Throw New InvalidOperationException("Call {0} at {1} or {2}")
    End Sub

    <Fact>
    Public Sub GenericExceptionShowsTheApplicationErrorDialog()
        Dim Problem As GenericException = Nothing
        Try
            Fails()
        Catch ex As Exception
            Problem = New GenericException(ex)
        End Try
        Dim Seen As String() = Nothing, CanRequest As Boolean, Said As String = Nothing
        OnDialog(Function(f) TypeOf f Is frmException,
                 Sub(f)
                     Seen = Texts(f, "lblContactInfo", "txtModule", "txtRoutine", "txtLineNumber")
                     CanRequest = Find(Of Button)(f, "btnRequestAccess").Visible
                     ' A wrong access code is given, so the dialog must report that it was not
                     ' accepted.
                     AnswerInputBox("Validation Code", "wrong")
                     OnDialog(AddressOf IsMessageBox, Sub(d) Said = MessageText(d))
                     Find(Of Button)(f, "btnEnterAccessCode").PerformClick()
                 End Sub)
        Problem.ShowMessage()
        ' Only the first three fields are compared exactly; the line number is only checked to be
        ' positive.
        Assert.Equal({"Call Support Desk at support@example.com or 555-0100", "SecurityTests", "Fails"}, Seen.Take(3))
        Assert.True(CInt(Seen(3)) > 0)
        Assert.True(CanRequest)
        Assert.StartsWith("Authorization code was not accepted.", Said)
    End Sub

    ''' <summary>
    ''' First throws when no verb has that text, so a renamed verb makes the test fail at once.
    ''' </summary>
    Private Shared Function Verb(ByVal Host As IDesignerHost, ByVal Component As IComponent, ByVal Text As String) As DesignerVerb
        Return Host.GetDesigner(Component).Verbs.Cast(Of DesignerVerb).First(Function(v) v.Text = Text)
    End Function

    <Fact>
    Public Sub EditSecurityVerbListsRolesUsersTypesAndMethods()
        ' The role goes straight into the shared Roles in memory only, and Finally removes it.
        Dim Role As New Role("Editors")
        SecurityManager.CodeModules.GetUser(Role, "dora", True)
        SecurityManager.CodeModules.Roles.Add(Role)
        Try
            ' A DesignSurface hosts a form so that components created through its host get
            ' designers and verbs.
            Using Surface As New DesignSurface(GetType(Form))
                Dim Host As IDesignerHost = CType(Surface.GetService(GetType(IDesignerHost)), IDesignerHost)
                Dim Roles As String() = Nothing, Users As String() = Nothing, Types As String() = Nothing, Methods As String() = Nothing
                OnDialog(Function(f) TypeOf f Is frmSecurityEditor,
                         Sub(f)
                             Dim lstRoles As ListBox = Find(Of ListBox)(f, "lstRoles"), lstComponents As ListBox = Find(Of ListBox)(f, "lstComponents")
                             Roles = Names(lstRoles)
                             ' Selecting the role must fill the user list with that role's users.
                             lstRoles.SelectedIndex = Array.IndexOf(Roles, "Editors")
                             Users = Names(Find(Of ListBox)(f, "lstUsers"))
                             ' Answers the open-file dialog by typing the library's own assembly
                             ' path into its editable combo box and clicking Open.
                             OnDialog(Function(d) d.Text = "Open",
                                      Sub(d)
                                          d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = GetType(SecurityManager).Assembly.Location
                                          d.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                      End Sub)
                             Find(Of Button)(f, "btnOpenAssembly").PerformClick()
                             Types = Names(lstComponents)
                             ' Selecting a type lists its methods. The lists must include types
                             ' such as CoolLabel and methods such as InitializeComponent, but not
                             ' ToString.
                             lstComponents.SelectedIndex = Array.IndexOf(Types, "SecurityManager")
                             Methods = Names(Find(Of ListBox)(f, "lstMethods"))
                         End Sub)
                ' The verb runs last, after its dialog watchers are in place.
                Verb(Host, Host.CreateComponent(GetType(SecurityManager)), "Edit Security").Invoke()
                Assert.Contains("Editors", Roles)
                Assert.Equal({"dora"}, Users)
                Assert.Contains("CoolLabel", Types)
                Assert.Contains("frmSecurityEditor", Types)
                Assert.Contains("CheckSecurity", Methods)
                Assert.Contains("InitializeComponent", Methods)
                Assert.DoesNotContain("ToString", Methods)
            End Using
        Finally
            SecurityManager.CodeModules.Roles.Remove("Editors")
        End Try
    End Sub

    <Fact>
    Public Sub DesignerVerbsRenameCopyColoursAndShowAbout()
        Using Surface As New DesignSurface(GetType(Form))
            Dim Host As IDesignerHost = CType(Surface.GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim Root As Form = CType(Host.RootComponent, Form)
            Dim Box As New TextBox With {.Name = "txtCity"}
            ' The labels are created through the host so they are sited and get designer verbs;
            ' the box is added plainly.
            Dim Labels As CoolLabel() = Enumerable.Range(0, 3).Select(Function(i) CType(Host.CreateComponent(GetType(CoolLabel)), CoolLabel)).ToArray()
            Root.Controls.Add(Box)
            Root.Controls.AddRange(Labels)
            Labels(0).RelatedControl = Box
            Labels(0).BackColorHover = Color.Gold
            Labels(0).Padding = New Padding(4)

            ' Change Name builds the new site name from the label's type and its related control's
            ' name: CoolLabel plus txtCity.
            Verb(Host, Labels(0), "Change Name").Invoke()
            Assert.Equal("CoolLabeltxtCity", Labels(0).Site.Name)

            Dim Said As String = Nothing
            OnDialog(AddressOf IsMessageBox, Sub(d) Said = MessageText(d))
            ' Replicate Colors copies the first label's colours and padding to the other labels.
            ' The reported count of 3 matches all three labels.
            Verb(Host, Labels(0), "Replicate Colors").Invoke()
            Assert.Equal("Changed 3 controls", Said)
            Assert.Equal(Color.Gold, Labels(2).BackColorHover)
            Assert.Equal(New Padding(4), Labels(2).Padding)

            ' Both designers offer About, and the text of its message box must start with the
            ' library's name.
            For Each Component As IComponent In {Host.CreateComponent(GetType(SecurityManager)), Host.CreateComponent(GetType(DataManager))}
                Said = Nothing
                OnDialog(AddressOf IsMessageBox, Sub(d) Said = MessageText(d))
                Verb(Host, Component, "About").Invoke()
                Assert.StartsWith("ZenriNix Trinkets", Said)
            Next
        End Using
    End Sub

End Class
