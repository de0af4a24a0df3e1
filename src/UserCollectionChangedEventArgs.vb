Imports ZenriNix.Security

''' <summary>
''' Carries the user involved in a collection change together with the kind of change.
''' </summary>
Public Class UserCollectionChangedEventArgs
	Inherits EventArgs

	''' <summary>
	''' With default numbering Added is 0, so an unset ChangeType reads as Added.
	''' </summary>
	Public Enum ChangeTypeEnum
		Added
		Removed
		Changed
	End Enum

	Private _User As User
	Private _ChangeType As ChangeTypeEnum

	''' <summary>
	''' Both values are stored as given; the user may be Nothing.
	''' </summary>
	Public Sub New(ByVal User As User, ByVal ChangeType As ChangeTypeEnum)
		_User = User
		_ChangeType = ChangeType
	End Sub

	Public Property User() As User
		Get
			Return _User
		End Get
		Set(ByVal value As User)
			_User = value
		End Set
	End Property

	Public Property ChangeType() As ChangeTypeEnum
		Get
			Return _ChangeType
		End Get
		Set(ByVal value As ChangeTypeEnum)
			_ChangeType = value
		End Set
	End Property
End Class
