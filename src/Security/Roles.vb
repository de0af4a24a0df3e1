' Defines a named role holding its users, and the list of roles looked up by role name.
Imports System.Collections.ObjectModel

Namespace Security
  Public Class Role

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

    Private _Users As New Users()
    Public Property Users() As Users
      Get
        Return _Users
      End Get
      Set(ByVal value As Users)
        ' Nothing becomes an empty list, so Users is never Nothing.
        If value IsNot Nothing Then
          _Users = value
        Else
          _Users = New Users()
        End If
      End Set
    End Property

  End Class

  Public Class Roles
    Inherits KeyedCollection(Of String, Role)

    ''' <summary>
    ''' The key is the name at Add time, so renaming a role afterwards leaves it under the old key.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As Role) As String
      Return item.Name
    End Function

  End Class

End Namespace
