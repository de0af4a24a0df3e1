Imports System.Windows.Forms
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports ZenriNix.Attributes

''' <summary>
''' All checks are Shared and go through the one Shared CodeModules instance; placing the component
''' on a form only adds design-time verbs through SecurityManagerDesigner.
''' </summary>
<Designer(GetType(SecurityManagerDesigner))> _
Public Class SecurityManager
    Inherits Component

    ''' <summary>
    ''' Designer-container constructor: runs the parameterless constructor, then registers with the
    ''' form's container so the component is disposed with it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
     Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub


    'Make Codemodules Global
    Public Shared CodeModules As New Security.CodeModules


    ''' <summary>
    ''' Grants access only after the offered hash matches the pass key built from the same user,
    ''' module, routine and class; the grant goes to the role CodeModules returns for SYSTEM, and
    ''' SetAccess's result is returned. With an invalid key the function reaches its end and returns
    ''' the Boolean default, False.
    ''' </summary>
    Public Shared Function AllowSecurityAccess(ByVal UserName As String, ByVal ModuleName As String, ByVal Routinename As String, ByVal Classname As String, ByVal HashCode As String) As Boolean
        If IsPassKeyValid(HashCode, UserName, ModuleName, Routinename, Classname) Then
            'Grant the temp access for the user
            Dim Role As Security.Role = CodeModules.GetRole("SYSTEM", True)
            Return CodeModules.SetAccess(Role, UserName, ModuleName, Routinename, Classname)
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the pass key from the four names and checks the offered hash against it with SHA1.
    ''' Any exception is written to the console and the result stays False, so a malformed hash
    ''' simply fails.
    ''' </summary>
    Public Shared Function IsPassKeyValid(
                ByVal UserHash As String,
                ByVal UserName As String,
                ByVal ModuleName As String,
                ByVal RoutineName As String,
                ByVal ClassName As String) As Boolean

        Dim sPasskey As String = Nothing
        Dim bKeyIsValid As Boolean

        Try
            'Determine the pre-hashed value
            sPasskey = BuildPassKey(UserName, ModuleName, RoutineName, ClassName)

            'Verify the offered hash (one way) against the passKey (two way)
            bKeyIsValid = VerifyPasswordHash(sPasskey, UserHash)

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            'problem with your hash!!
        End Try

        Return bKeyIsValid
    End Function

    ''' <summary>
    ''' Joins the shared PassKey and the four names with colons in this fixed order; the hash being
    ''' checked must come from exactly this string. Example: PassKey K, user ann, module Orders,
    ''' routine Save, class Invoice gives K:ann:Orders:Save:Invoice.
    ''' </summary>
    Public Shared Function BuildPassKey(ByVal UserName As String, ByVal ModuleName As String, ByVal RoutineName As String, ByVal ClassName As String) As String
        Return CodeModules.PassKey & ":" & UserName & ":" & ModuleName & ":" & RoutineName & ":" & ClassName
    End Function


    ''' <summary>
    ''' Both hash helpers go through SimpleHash with the SHA1 algorithm name, so hashing and
    ''' verifying use the same algorithm.
    ''' </summary>
    Public Shared Function GetPasswordHash(ByVal Password As String) As String
        GetPasswordHash = SimpleHash.ComputeHash(Password, "SHA1", Nothing)
    End Function

    Public Shared Function VerifyPasswordHash(ByVal PassWord As String, ByVal Hash As String) As Boolean
        VerifyPasswordHash = SimpleHash.VerifyHash(PassWord, "SHA1", Hash)
    End Function

    ''' <summary>
    ''' Checks whether User may run the method that called CheckSecurity, identified from the call
    ''' stack rather than passed in; on refusal it shows frmSecurityError modally, unless SupressError
    ''' is True, and returns False.
    ''' </summary>
    Public Shared Function CheckSecurity(
                ByVal User As String,
                Optional ByVal ClassName As String = "",
                Optional SupressError As Boolean = False
                    ) As Boolean

        Dim StackTrace As New StackTrace(1, True)
        Dim frame As StackFrame = StackTrace.GetFrame(0)
        Dim ModuleName As String = frame.GetMethod().DeclaringType.Name
        Dim MethodName As String = frame.GetMethod().Name
        Dim ErrMsg As String = ModuleName & ":" & MethodName
        Dim Line As Integer = frame.GetFileLineNumber()

        ' ClassName is passed through as given, separate from the caller's type name held in
        ' ModuleName.
        If CodeModules.HasPermissions(User, ModuleName, MethodName, ClassName) Then
            Return True
        ElseIf SupressError Then
            Return False
        Else
            ' Using disposes the error form once the modal dialog closes.
            Using frmSecErr As New frmSecurityError
                frmSecErr.Initialize(New Security.SecurityException("Sorry, you do not have access to " & ErrMsg, Line, ModuleName, MethodName, CodeModules.SupportInformation, ClassName))
                frmSecErr.ShowDialog()
            End Using
            Return False
        End If
    End Function

End Class

#Region "SecurityManagerDesigner"
''' <summary>
''' Designer adding Edit Security and About verbs, built on first request and then cached.
''' </summary>
Public Class SecurityManagerDesigner
    Inherits System.ComponentModel.Design.ComponentDesigner

    Private _Verbs As DesignerVerbCollection


    Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
        Get
            If _Verbs Is Nothing Then
                _Verbs = New DesignerVerbCollection
                _Verbs.Add(New DesignerVerb("Edit Security", New EventHandler(AddressOf OnEditSecurity)))
                _Verbs.Add(New DesignerVerb("About", New EventHandler(AddressOf OnShowAbout)))
            End If
            Return _Verbs
        End Get
    End Property


    ''' <summary>
    ''' Opens the security editor modally from the design surface, and disposes it once closed.
    ''' </summary>
    Private Sub OnEditSecurity(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using f As New frmSecurityEditor
            f.ShowDialog()
        End Using
    End Sub

    Private Sub OnShowAbout(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("ZenriNix Trinkets" & vbCrLf & "Created by Morgan Tate", MsgBoxStyle.Information, "About")
    End Sub

    Private Function GetPropertyByName(ByVal propName As String) As PropertyDescriptor
        Return GetPropertyByName(Me.Component, propName)
    End Function

    ''' <summary>
    ''' Looks up a descriptor by name on the component and throws ArgumentException naming PropName
    ''' when none matches.
    ''' </summary>
    Private Function GetPropertyByName(ByVal Component As IComponent, ByVal PropName As String) As PropertyDescriptor
        Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(Component)(PropName)
        If prop Is Nothing Then
            Throw New ArgumentException("Matching DataManager property not found!", PropName)
        End If
        Return prop
    End Function


End Class
#End Region
