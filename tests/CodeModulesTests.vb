' Tests CodeModules, the store behind security checks. In it, roles hold users, code modules hold
' routines keyed by method and class name, and each routine lists the roles that may run it. A new
' CodeModules reads the saved settings, and granting access or creating a role writes them back.
' That is why the tests that persist changes run inside WithSecurityFileRestored.
Imports ZenriNix.Security

Public Class CodeModulesTests

    <Fact>
    Public Sub PermissionsSurviveASaveAndALoad()
        WithSecurityFileRestored(
            Sub()
                Dim Modules As New CodeModules
                Modules.Strict = True
                Modules.PassKey = "K"
                Modules.SupportInformation = New CodeModules.SupportStructure With {.Contact = "Ann", .Email = "ann@example.com", .Phone = "100"}
                ' SetAccess takes a role, created here on demand, then the user, module, method
                ' and class. Its True result and the reload below show that it both grants and
                ' saves.
                Assert.True(Modules.SetAccess(Modules.GetRole("Clerks", True), "bob", "Orders", "Save", "Invoice"))

                ' Nothing here saves explicitly, yet by the time Loaded reads the file it must
                ' also contain the strict flag, pass key and support details set above.
                Dim Loaded As New CodeModules
                Assert.True(Loaded.Strict)
                Assert.Equal("K", Loaded.PassKey)
                Assert.Equal("Ann", Loaded.SupportInformation.Contact)
                Assert.Equal("ann@example.com", Loaded.SupportInformation.Email)
                Assert.Equal("100", Loaded.SupportInformation.Phone)
                Assert.NotNull(Loaded.GetUser(Loaded.GetRole("Clerks"), "bob"))
                Dim Routine As Routine = Loaded.GetRoutine(Loaded.GetCodeModule("Orders"), "Save", "Invoice")
                Assert.True(Routine.Roles.Contains("Clerks"))
                Assert.True(Loaded.HasPermissions("bob", "Orders", "Save", "Invoice"))
                ' A user who is in no role on the routine is refused, even though the routine is
                ' listed.
                Assert.False(Loaded.HasPermissions("eve", "Orders", "Save", "Invoice"))

                ' Replaces the file with one that keeps the role but has no users or routines.
                ' Reading it must produce a message box, and the user granted above is then
                ' refused even though this file says Strict is False.
                IO.File.WriteAllText(SecurityFile, "<Security Strict=""False"" PassKey=""K""><Role Name=""Clerks"" /></Security>")
                Dim Said As String = Nothing
                ' The watcher is registered before the constructor runs, because the message box
                ' appears during construction.
                OnDialog(AddressOf IsMessageBox, Sub(d) Said = MessageText(d))
                Dim Broken As New CodeModules
                Assert.NotNull(Said)
                Assert.False(Broken.HasPermissions("bob", "Orders", "Save", "Invoice"))
            End Sub)
    End Sub

    <Fact>
    Public Sub StrictDecidesUnknownRoutinesAndRolesDecideKnownOnes()
        Dim Modules As New CodeModules
        ' The role is never added to Modules.Roles. It is reached only through the routine's
        ' Roles, and that is enough for the grant below.
        Dim Role As New Role("Clerks")
        Modules.GetUser(Role, "bob", True)
        Modules.GetRoutine(Modules.GetCodeModule("Orders", True), "Save", "Invoice", True).Roles.Add(Role)

        ' An unknown module, method or class makes the routine unknown, and then Strict alone
        ' decides: allowed when False, refused when True. A known routine ignores Strict and goes
        ' by its roles in both passes.
        For Each Strict As Boolean In {False, True}
            Modules.Strict = Strict
            Assert.Equal(Not Strict, Modules.HasPermissions("bob", "NoSuchModule", "Save", "Invoice"))
            Assert.Equal(Not Strict, Modules.HasPermissions("bob", "Orders", "Load", "Invoice"))
            Assert.Equal(Not Strict, Modules.HasPermissions("bob", "Orders", "Save", "OtherClass"))
            Assert.True(Modules.HasPermissions("bob", "Orders", "Save", "Invoice"))
            Assert.False(Modules.HasPermissions("eve", "Orders", "Save", "Invoice"))
        Next
    End Sub

    <Fact>
    Public Sub GetHelpersCreateOnlyWhenAsked()
        WithSecurityFileRestored(
            Sub()
                Dim Modules As New CodeModules
                ' Without the create flag, each getter returns Nothing for a missing name and adds
                ' nothing.
                Assert.Null(Modules.GetRole("Auditors"))
                Dim Role As Role = Modules.GetRole("Auditors", True)
                Assert.Same(Role, Modules.GetRole("Auditors"))
                ' A brand-new instance already sees the role, so creating a role is saved
                ' immediately; that is why this test restores the file.
                Assert.True(New CodeModules().Roles.Contains("Auditors"))

                Assert.Null(Modules.GetCodeModule("Ledger"))
                Dim CodeModule As CodeModule = Modules.GetCodeModule("Ledger", True)
                Assert.Same(CodeModule, Modules.GetCodeModule("Ledger"))

                Assert.Null(Modules.GetRoutine(CodeModule, "Post", "Entry"))
                Dim Routine As Routine = Modules.GetRoutine(CodeModule, "Post", "Entry", True)
                Assert.Same(Routine, Modules.GetRoutine(CodeModule, "Post", "Entry"))
                ' A routine is keyed by method and class together, so the same method on another
                ' class is a different routine, and that one is missing.
                Assert.Null(Modules.GetRoutine(CodeModule, "Post", "Other"))

                Assert.Null(Modules.GetUser(Role, "ann"))
                Assert.Same(Modules.GetUser(Role, "ann", True), Modules.GetUser(Role, "ann"))
            End Sub)
    End Sub

    <Fact>
    Public Sub HashedPassKeyVerifiesOnlyItsOwnKey()
        ' HashPassKey is Shared, and the lower-case check shows that verification is
        ' case-sensitive.
        Dim Hashed As String = CodeModules.HashPassKey("K")
        Assert.True(CodeModules.VerifyHashedPassKey("K", Hashed))
        Assert.False(CodeModules.VerifyHashedPassKey("k", Hashed))
    End Sub

End Class
