' Carries a field name, validation message and help text for one failed check, collects these
' errors in a list, and shows one as a ListView row. ValidationErrorListViewItem copies the three
' texts into its subitems whenever its error is set, and PopupHelpText picks which text to show.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

''' <summary>
  ''' An Xml-serializable class for tracking validation errors returned by the 
  ''' data access layer of BOL and/or SOL.
  ''' </summary>
<Serializable()> _
Public Class ValidationError
  ''' <summary>
  ''' Fields start as empty strings, so PopupHelpText can read Length on an error built with New().
  ''' </summary>
  Private _FieldName As String = String.Empty
  Private _ValidationText As String = String.Empty
  Private _HelpText As String = String.Empty

  ''' <summary>
  ''' XmlSerializer needs this parameterless constructor to rebuild the object.
  ''' </summary>
  Public Sub New()

  End Sub

  Public Sub New(ByVal FieldName As String, ByVal ValidationText As String, ByVal HelpText As String)
    _FieldName = FieldName
    _ValidationText = ValidationText
    _HelpText = HelpText
  End Sub

  Public Property FieldName() As String
    Get
      Return _FieldName
    End Get
    Set(ByVal value As String)
      _FieldName = value
    End Set
  End Property

  Public Property ValidationText() As String
    Get
      Return _ValidationText
    End Get
    Set(ByVal value As String)
      _ValidationText = value
    End Set
  End Property

  Public Property HelpText() As String
    Get
      Return _HelpText
    End Get
    Set(ByVal value As String)
      _HelpText = value
    End Set
  End Property

End Class

<Serializable()> _
Public Class ValidationErrors
  Inherits Collection(Of ValidationError)
  ' note: must set XMLInclude attribute on "InnerObject", e.g. <XmlInclude(GetType(ValidationError))> Public InnerObject As ValidationError
End Class

' *** Class used to display validation error messages in ListView objects
Public Class ValidationErrorListViewItem
  Inherits System.Windows.Forms.ListViewItem

  Private _ValidationError As ValidationError

  ''' <summary>
  ''' The error must not be Nothing, since SetSubItems reads its fields at once.
  ''' </summary>
  Public Sub New(ByVal ValidationError As ValidationError)
    _ValidationError = ValidationError
    Me.SetSubItems()
  End Sub

  Public Property ValidationError() As ValidationError
    Get
      Return _ValidationError
    End Get
    Set(ByVal value As ValidationError)
      _ValidationError = value
      Me.SetSubItems()
    End Set
  End Property

  ''' <summary>
  ''' Clears before adding, so setting ValidationError again replaces the three texts instead of
  ''' appending them.
  ''' </summary>
  Private Sub SetSubItems()
    With Me.SubItems
      .Clear()
      .Add(_ValidationError.FieldName)
      .Add(_ValidationError.ValidationText)
      .Add(_ValidationError.HelpText)
    End With
  End Sub

  Public ReadOnly Property PopupHelpText() As String
    Get
      ' Falls back to the validation text when no help is given: an empty HelpText with
      ' ValidationText Required gives Required.
      If _ValidationError.HelpText.Length > 0 Then
        Return _ValidationError.HelpText
      Else
        Return _ValidationError.ValidationText
      End If
    End Get
  End Property


End Class
