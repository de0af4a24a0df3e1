''' <summary>
''' An instance of this is passed to the show validation errors method o fthe datasource object.
''' Add errors specific to business rules to the collection the comes with this
''' </summary>
Public Class ShowValidationEventArgs
  Inherits EventArgs
  ''' <summary>
  ''' Replaced by whatever the constructor receives, since the only constructor assigns this field.
  ''' </summary>
  Private _ValidationErrors As New ValidationErrors
  ''' <summary>
  ''' Defaults to False, so nothing here asks for the dialog to be skipped until a handler sets
  ''' CancelDialog.
  ''' </summary>
  Private _CancelDialog As Boolean = False

  ''' <summary>
  ''' The caller supplies the error collection up front, so handlers work on the errors already
  ''' gathered rather than an empty set.
  ''' </summary>
  Public Sub New(ByVal ValidationErrors As ValidationErrors)
    _ValidationErrors = ValidationErrors
  End Sub


  ''' <summary>
  ''' The setter lets a handler swap in a different collection entirely instead of adding to the one
  ''' it was given.
  ''' </summary>
  Public Property ValidationErrors() As ValidationErrors
    Get
      Return _ValidationErrors
    End Get
    Set(ByVal value As ValidationErrors)
      _ValidationErrors = value
    End Set
  End Property

  Public Property CancelDialog() As Boolean
    Get
      Return _CancelDialog
    End Get
    Set(ByVal value As Boolean)
      _CancelDialog = value
    End Set
  End Property
End Class

''' <summary>
''' ALlows the developer to create custom validation return values. This was developed to allow the developer to handle vlaidation errors...
''' and provide a means of overriding its decision. Example rounding errors on fields that do not meet al lthe standardized rules,..
''' </summary>
Public Class CustomValidationEventArgs
  Inherits EventArgs
  ''' <summary>
  ''' Field name and value arrive as strings, whatever the underlying property type, so comparisons
  ''' a handler makes are text comparisons unless it converts them.
  ''' </summary>
  Private _FieldName As String
  Private _FieldValue As String
  ''' <summary>
  ''' Starts as True, so the field counts as valid unless a handler explicitly sets IsValid to
  ''' False.
  ''' </summary>
  Private _IsValid As Boolean = True
  ''' <summary>
  ''' Initialised to empty here, but always overwritten by the constructor's MessageText argument.
  ''' </summary>
  Private _MessageText As String = String.Empty
  ''' <summary>
  ''' Receives an empty string when the optional HelpText argument is omitted.
  ''' </summary>
  Private _HelpText As String
  ''' <summary>
  ''' Holds the object being validated, so a handler can inspect other fields before deciding.
  ''' </summary>
  Private _DataSource As Object = Nothing
  ''' <summary>
  ''' Backs the OverRideOtherValidation property; it starts False.
  ''' </summary>
  Private _OverRideOtherValidation As Boolean = False

  ''' <summary>
  ''' Create a event argument
  ''' </summary>
  ''' <param name="DataSource">The data source o nwhihc the validation event occured</param>
  ''' <param name="FieldName">The field that needs to be validated (DataSourceObjects)</param>
  ''' <param name="FieldValue">The field value that needs to be validated (DataSourceObjects)</param>
  ''' <param name="HelpText">A default, or instructions to the user for hints</param>
  Public Sub New(ByVal DataSource As Object, ByVal FieldName As String, ByVal FieldValue As String, ByVal MessageText As String, ByVal Optional HelpText As String = "")
    ' Each argument is stored as given, with no checks, so Nothing is accepted for any of them.
    _DataSource = DataSource
    _FieldName = FieldName
    _FieldValue = FieldValue
    _MessageText = MessageText
    _HelpText = HelpText

  End Sub

  ''' <summary>
  ''' Typed as Object, so a handler must cast it to the concrete data-source type to use its
  ''' members.
  ''' </summary>
  Public Property DataSource() As Object
    Get
      Return _DataSource
    End Get
    Set(ByVal value As Object)
      _DataSource = value
    End Set
  End Property

  Public Property FieldName() As String
    Get
      Return _FieldName
    End Get
    Set(ByVal value As String)
      _FieldName = value
    End Set
  End Property
  Public Property FieldValue() As String
    Get
      Return _FieldValue
    End Get
    Set(ByVal value As String)
      _FieldValue = value
    End Set
  End Property

  ''' <summary>
  ''' A handler sets this to False to reject the value, or leaves True to accept it, for example to
  ''' tolerate a rounding difference.
  ''' </summary>
  Public Property IsValid() As Boolean
    Get
      Return _IsValid
    End Get
    Set(ByVal value As Boolean)
      _IsValid = value
    End Set
  End Property

  Public Property MessageText() As String
    Get
      Return _MessageText
    End Get
    Set(ByVal value As String)
      _MessageText = value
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

  ''' <summary>
  ''' If ths is set to true, then all other cleared validation will be cleared for this data object
  ''' </summary>
  Public Property OverRideOtherValidation() As Boolean
    Get
      Return _OverRideOtherValidation
    End Get
    Set(ByVal value As Boolean)
      _OverRideOtherValidation = value
    End Set
  End Property

End Class


''' <summary>
''' Raised when a binding names a property that cannot be matched, with matching being case
''' sensitive.
''' </summary>
<System.ComponentModel.Description("Used to inform the developer that the propertyu name for the class is Case sensitive and not found")> _
Public Class PropertyNotFoundEventArgs
  Inherits EventArgs
  Private _PropertyName As String
  ''' <summary>
  ''' Preset guidance text that every instance carries unless a handler overwrites it.
  ''' </summary>
  Private _HelpText As String = "Check the InitializeBindings event for a misspelling or improper case. These are case sensitive so they must maych the class property name EXACTLY"


  ''' <summary>
  ''' Only the property name is required; HelpText keeps its preset default.
  ''' </summary>
  Public Sub New(ByVal PropertyName As String)
    _PropertyName = PropertyName
  End Sub


  Public Property PropertyName() As String
    Get
      Return _PropertyName
    End Get
    Set(ByVal value As String)
      _PropertyName = value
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
