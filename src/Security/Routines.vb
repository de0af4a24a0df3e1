' Defines a routine identified by its name and class name, with the roles allowed to run it, and a
' list keyed on both names together.
Imports System.Collections.ObjectModel

Namespace Security
  Public Class Routine

    ''' <summary>
    ''' Must match Routines.GetKeyForItem. The colon is not escaped, so Name a:b with class c and
    ''' Name a with class b:c both give a:b:c.
    ''' </summary>
    Public Shared Function BuildKey(ByVal RoutineName As String, ByVal ClassName As String) As String
      Return RoutineName & ":" & ClassName
    End Function

    Public Sub New(ByVal Name As String, ByVal ClassName As String)
      Me._Name = Name
      Me._ClassName = ClassName
    End Sub

   
    Private _Name As String
    Public Property Name() As String
      Get
        Return _Name : End Get
      Set(ByVal value As String)
        _Name = value : End Set
    End Property

    Private _ClassName As String
    Public Property ClassName() As String
      Get
        Return _ClassName : End Get
      Set(ByVal value As String)
        _ClassName = value : End Set
    End Property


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

  End Class

  Public Class Routines
    Inherits KeyedCollection(Of String, Routine)

    Protected Overrides Function GetKeyForItem(ByVal item As Routine) As String
      ' Builds the same name:class text as BuildKey, which lookups in CodeModules rely on.
      Return item.Name & ":" & item.ClassName
    End Function

  End Class

End Namespace
