' Defines a named user and a list of users keyed by that name, which HasPermissions searches
' within each role.
Imports System.Collections.ObjectModel


Namespace Security
  Public Class User
    Private _Name As String

    Public Sub New(ByVal Name As String)
      Me._Name = Name
    End Sub

    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

  End Class


  Public Class Users
    Inherits KeyedCollection(Of String, User)

    ''' <summary>
    ''' Keys are exact, case-sensitive names taken at Add time.
    ''' </summary>
    Protected Overrides Function GetKeyForItem(ByVal item As User) As String
      Return item.Name
    End Function

  End Class

End Namespace
