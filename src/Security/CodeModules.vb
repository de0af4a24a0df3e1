' Keeps the permission model that maps code routines to roles and roles to users, and answers
' whether a user may run a routine. CodeModules is a keyed list of CodeModule objects, each
' holding Routines, while a separate Roles list holds each Role and its Users. A routine links to
' Role objects taken from that same list, so a user added to a role counts for every routine the
' role is linked to. Creating CodeModules loads Security.Xml beside the executing assembly and
' then writes it back, and SetAccess and GetRole with creation also save. HasPermissions reads
' only memory, and Strict decides routines that nothing lists.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Windows.Forms

Namespace Security
  ''' <summary>
  ''' Groups routines under a name that serves as its key in CodeModules, so renaming it after Add
  ''' leaves it stored under the old key.
  ''' </summary>
  Public Class CodeModule

    Public Sub New(ByVal Name As String)
      Me._Name = Name
    End Sub

    Private _Name As String
    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Private _Routines As New Routines()
    Public Property Routines() As Routines
      Get
        Return _Routines
      End Get
      Set(ByVal value As Routines)
        ' Nothing is replaced by an empty list, so Routines is never Nothing and callers can use
        ' it without a check.
        If value IsNot Nothing Then
          _Routines = value
        Else
          _Routines = New Routines()
        End If
      End Set
    End Property
  End Class

  Public Class CodeModules
    Inherits KeyedCollection(Of String, CodeModule)

    ''' <summary>
    ''' Modules are found by exact, case-sensitive name, since the collection uses the default
    ''' string comparer.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As CodeModule) As String
      Return item.Name
    End Function

    ''' <summary>
    ''' Delegates to SimpleHash with the algorithm name SHA1. PassKey itself is stored exactly as
    ''' given, so a caller that wants it hashed passes this function's result to it.
    ''' </summary>
    Public Shared Function HashPassKey(ByVal UnEncryptedPassKey As String) As String
      Return SimpleHash.ComputeHash(UnEncryptedPassKey, "SHA1", Nothing)
    End Function

    ''' <summary>
    ''' Checks a plain pass key against a stored value with the same algorithm name as HashPassKey,
    ''' so values made by that function verify here.
    ''' </summary>
    Public Shared Function VerifyHashedPassKey(ByVal UnEncryptedPassKey As String, ByVal EncryptedPassKey As String) As Boolean
      Return (SimpleHash.VerifyHash(UnEncryptedPassKey, "SHA1", EncryptedPassKey))
    End Function

    ''' <summary>
    ''' When False, HasPermissions lets through any module or routine that is not listed; when True,
    ''' such calls are refused.
    ''' </summary>
    Private _Strict As Boolean = False
    Public Property Strict() As Boolean
      Get
        Return _Strict
      End Get
      Set(ByVal value As Boolean)
        _Strict = value
      End Set
    End Property

    Private _PassKey As String = String.Empty
    Public Property PassKey() As String
      Get
        Return _PassKey
      End Get
      Set(ByVal Value As String)
        _PassKey = Value
      End Set
    End Property

    ''' <summary>
    ''' Getter/Setter for Support information as a structure
    ''' </summary>
    Public Structure SupportStructure
      Public Contact As String
      Public Email As String
      Public Phone As String
    End Structure

    Public Property SupportInformation() As SupportStructure
      ' ****************************************************
      ' ***Descr: Getter/Setter for Support information 
      ' ***as a structure (in one embedded access)
      ' ****************************************************
      Get
        Return _SupportInformation
      End Get
      Set(value As SupportStructure)
        _SupportInformation = value
      End Set
    End Property

    Private _SupportInformation As SupportStructure


    Private _Roles As New Roles()
    Public Property Roles() As Roles
      Get
        Return _Roles
      End Get
      Set(ByVal value As Roles)
        If value IsNot Nothing Then
          _Roles = value
        Else
          _Roles = New Roles()
        End If
      End Set
    End Property

    ''' <summary>
    ''' Load must run before Save. A missing file leaves the defaults, so Save then creates a file
    ''' with Strict False and an empty PassKey. A present file is written back with the current
    ''' product version.
    ''' </summary>
    Public Sub New()
      Dim Loaded As Boolean = False
      Try
        Me.LoadPermissions()
        Loaded = True
        Me.SavePermissions()
      Catch ex As Exception
        ' A security file that cannot be read opens nothing: Strict then refuses every routine
        ' that is not listed. A file that was read but cannot be saved keeps its own Strict.
        If Not Loaded Then Me.Strict = True
        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Loading Security File (CodeModules::New")
      End Try
    End Sub

    ''' <summary>
    ''' Joins the executing assembly's folder with a backslash and Security.Xml, so the file sits
    ''' beside the program and moves with it.
    ''' </summary>
    Private Function GetSecurityFileName() As String
      Dim Assembly As Assembly = Assembly.GetExecutingAssembly()
      Dim Folder As String = Path.GetDirectoryName(Assembly.Location)
      Folder += "\Security.Xml"
      Return Folder
    End Function

    ''' <summary>
    ''' Adds to the current Roles and modules without clearing them, so it expects empty
    ''' collections. A second call on the same object adds names already present, and
    ''' KeyedCollection throws on the duplicate key.
    ''' </summary>
    Public Sub LoadPermissions()
      Dim XmlDocument As New XmlDocument()
      Dim XmlFileName = GetSecurityFileName()
      ' A missing file is not an error; everything keeps its current values.
      If System.IO.File.Exists(XmlFileName) Then
        XmlDocument.Load(XmlFileName)
        Dim Security As XmlElement = XmlDocument.DocumentElement
        ' CBool accepts the True or False text that SavePermissions writes. A missing Strict
        ' attribute gives an empty string, which CBool cannot convert, and the exception reaches
        ' New.
        Me.Strict = CBool(Security.GetAttribute("Strict"))
        Me.PassKey = Security.GetAttribute("PassKey")
        ' The Support element is expected here; without it SupportInfoElement is Nothing and the
        ' next line throws.
        Dim SupportInfoElement As XmlElement = Security.SelectSingleNode("./Support")
        Me._SupportInformation.Contact = SupportInfoElement.GetAttribute("Contact")
        Me._SupportInformation.Email = SupportInfoElement.GetAttribute("Email")
        Me._SupportInformation.Phone = SupportInfoElement.GetAttribute("Phone")

        ' *** load roles and their user-associations
        Dim RoleNodes As XmlNodeList = Security.SelectNodes("./Role")
        ' Roles are read before modules so that routine links below can find them by name.
        ' SelectNodes takes all Role children wherever they sit in the file.
        For Each RoleNode As XmlElement In RoleNodes
          Dim Role As New Role(RoleNode.GetAttribute("Name"))
          Me.Roles.Add(Role)
          ' Users
          Dim UserNodes As XmlNodeList = RoleNode.SelectNodes("./User")
          For Each UserNode As XmlElement In UserNodes
            Dim User As New User(UserNode.GetAttribute("Name"))
            Role.Users.Add(User)
          Next
        Next

        ' *** load modules 
        Dim ModuleNodes As XmlNodeList = Security.SelectNodes("./CodeModule")
        For Each ModuleNode As XmlElement In ModuleNodes
          Dim NewModule As New CodeModule(ModuleNode.GetAttribute("Name"))
          Me.Add(NewModule)
          ' Routines
          Dim RoutineNodes As XmlNodeList = ModuleNode.SelectNodes("./Routine")
          For Each RoutineNode As XmlElement In RoutineNodes
            Dim NewRoutine As New Routine(RoutineNode.GetAttribute("Name"), RoutineNode.GetAttribute("ClassName"))
            NewModule.Routines.Add(NewRoutine)
            ' Role Associations
            RoleNodes = RoutineNode.SelectNodes("./Role")
            For Each RoleNode As XmlElement In RoleNodes
              If Me.Roles.Contains(RoleNode.GetAttribute("Name")) Then
                Dim Role As Role = Roles(RoleNode.GetAttribute("Name"))
                NewRoutine.Roles.Add(Role)
              End If
            Next
          Next
        Next
      End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole file from memory and overwrites it, so anything in the file not held in
    ''' these objects is lost. The order is root attributes, Support, roles with their users, then
    ''' modules with their routines.
    ''' </summary>
    Public Sub SavePermissions()
      Dim XmlDocument As New XmlDocument()
      Dim XmlFileName = GetSecurityFileName()
      Dim Security As XmlElement = XmlDocument.CreateElement("Security")
      Security.SetAttribute("Strict", Me.Strict.ToString())
      Security.SetAttribute("PassKey", Me.PassKey)
      ' The product version is written for reference only; LoadPermissions does not read it back.
      Security.SetAttribute("SecurityManagerVersion", Application.ProductVersion)
      XmlDocument.AppendChild(Security)

      Dim SupportInfo As XmlElement = XmlDocument.CreateElement("Support")
      Security.AppendChild(SupportInfo)
      SupportInfo.SetAttribute("Contact", Me._SupportInformation.Contact)
      SupportInfo.SetAttribute("Email", Me._SupportInformation.Email)
      SupportInfo.SetAttribute("Phone", Me._SupportInformation.Phone)

      ' *** Save the Roles and User-Roles 
      For Each Role As Role In Me.Roles
        Dim RoleNode As XmlElement = XmlDocument.CreateElement("Role")
        RoleNode.SetAttribute("Name", Role.Name)
        Security.AppendChild(RoleNode)
        For Each User As User In Role.Users
          Dim UserNode As XmlElement = XmlDocument.CreateElement("User")
          UserNode.SetAttribute("Name", User.Name)
          RoleNode.AppendChild(UserNode)
        Next
      Next

      ' *** Next, save the code managed by any roles and users.
      For Each CodeModule As CodeModule In Me
        Dim CodeModuleNode As XmlElement = XmlDocument.CreateElement("CodeModule")
        CodeModuleNode.SetAttribute("Name", CodeModule.Name)
        Security.AppendChild(CodeModuleNode)
        For Each Routine In CodeModule.Routines
          Dim RoutineNode As XmlElement = XmlDocument.CreateElement("Routine")
          RoutineNode.SetAttribute("Name", Routine.Name)
          RoutineNode.SetAttribute("ClassName", Routine.ClassName)
          CodeModuleNode.AppendChild(RoutineNode)
          For Each Role As Role In Routine.Roles
            ' Only links to roles still in Roles are written. A role removed from that list, or a
            ' Role object never added to it, drops from every routine on the next save and reload.
            If Me.Roles.Contains(Role.Name) Then
              Dim RoleNode As XmlElement = XmlDocument.CreateElement("Role")
              RoleNode.SetAttribute("Name", Role.Name)
              RoutineNode.AppendChild(RoleNode)
            End If
          Next
        Next
      Next

      ' *** lastly, save the permissions
      XmlDocument.Save(XmlFileName)
    End Sub

    ''' <summary>
    ''' Unlike the other Get functions, creating a role here saves the file at once.
    ''' </summary>
    Public Function GetRole(ByVal Name As String, Optional ByVal CreateIfDoesntExist As Boolean = False) As Role
      If Me.Roles.Contains(Name) Then
        Return Me.Roles(Name)
      ElseIf CreateIfDoesntExist Then
        Dim Role As New Role(Name)
        Me.Roles.Add(Role)
        Me.SavePermissions()
        Return Role
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Creation adds the module to the list but does not save; SetAccess saves after its calls.
    ''' </summary>
    Public Function GetCodeModule(ByVal Name As String, Optional ByVal CreateIfDoesntExist As Boolean = False) As CodeModule
      If Me.Contains(Name) Then
        Return Me.Item(Name)
      ElseIf CreateIfDoesntExist Then
        Dim CodeModule As New CodeModule(Name)
        Me.Add(CodeModule)
        Return CodeModule
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Looks routines up by the same name:class key that Routines builds. For example, RoutineName
    ''' Save and ClassName Form1 give Save:Form1.
    ''' </summary>
    Public Function GetRoutine(ByVal CodeModule As CodeModule, ByVal RoutineName As String, ByVal ClassName As String, Optional ByVal CreateIfDoesntExist As Boolean = False) As Routine
      Dim Key As String = Routine.BuildKey(RoutineName, ClassName)
      If CodeModule.Routines.Contains(Key) Then
        Return CodeModule.Routines.Item(Key)
      ElseIf CreateIfDoesntExist Then
        Dim Routine As New Routine(RoutineName, ClassName)
        CodeModule.Routines.Add(Routine)
        Return Routine
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Looks for the user only within the given role, so the same user name can appear in several
    ''' roles as separate User objects.
    ''' </summary>
    Public Function GetUser(ByVal Role As Role, ByVal UserName As String, Optional ByVal CreateIfDoesntExist As Boolean = False) As User
      If Role.Users.Contains(UserName) Then
        Return Role.Users(UserName)
      ElseIf CreateIfDoesntExist Then
        Dim User As New User(UserName)
        Role.Users.Add(User)
        Return User
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Creates whatever is missing along the chain of user in role, module and routine, links the
    ''' role to the routine once by name, then saves. It returns True unless a step throws.
    ''' </summary>
    Public Function SetAccess(ByVal Role As Role, ByVal UserName As String, ByVal ModuleName As String, ByVal RoutineName As String, ByVal ClassName As String) As Boolean
      Dim User As User = GetUser(Role, UserName, True)
      Dim CodeModule As CodeModule = GetCodeModule(ModuleName, True)
      Dim Routine As Routine = GetRoutine(CodeModule, RoutineName, ClassName, True)
      If Routine.Roles.Contains(Role.Name) = False Then
        Routine.Roles.Add(Role)
      End If
      Me.SavePermissions()
      Return True
    End Function

    ''' <summary>
    ''' Decides among three cases. A listed routine grants access only if one of its linked roles
    ''' holds the user, so a listed routine with no roles refuses everyone even when Strict is
    ''' False. An unlisted routine or module falls back to Strict: with Strict False and no module
    ''' named Sales, any user gets True for Sales.
    ''' </summary>
    Public Function HasPermissions(ByVal UserName As String, ByVal ModuleName As String, ByVal RoutineName As String, ByVal ClassName As String) As Boolean

      Dim RoutineKey As String = Routine.BuildKey(RoutineName, ClassName)

      If Me.Contains(ModuleName) Then
        Dim CodeModule As CodeModule = Me.Item(ModuleName)
        If CodeModule.Routines.Contains(RoutineKey) Then
          Dim Routine As Routine = CodeModule.Routines(RoutineKey)
          For Each Role As Role In Routine.Roles
            ' User names are matched exactly and case-sensitively through the Users key.
            If Role.Users.Contains(UserName) Then
              Return True
            End If
          Next
          Return False
        Else
          If Me._Strict = False Then
            Return True
          Else
            Return False
          End If
        End If
      Else
        If Me._Strict = False Then
          Return True
        Else
          Return False
        End If
      End If
    End Function

  End Class

End Namespace
