Namespace Attributes.Validation
    ''' <summary>
    ''' Base for the property rules: each subclass implements IsValid and shares the message, help
    ''' text and severity kept here. AttributeUsage limits it to properties, and because
    ''' AllowMultiple is left at its default, a property can carry only one of each rule type.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> Public MustInherit Class DataValidationAttribute
        Inherits Attribute

        ''' <summary>
        ''' Receives the entered text rather than a typed value, so each rule does its own parsing.
        ''' The subclasses shown may also change MessageText while checking, so read the message
        ''' after calling this.
        ''' </summary>
        MustOverride Function IsValid(ByVal FieldValue As String) As Boolean
        ''' <summary>
        ''' Error is the default severity for every rule, and Warning is the only other level.
        ''' </summary>
        Public Enum WarningTypeEnum As Integer
            [Error] = 0
            Warning = 1
        End Enum

        Private _MessageText As String = String.Empty
        Private _HelpText As String = String.Empty
        Private _WarningType As WarningTypeEnum = WarningTypeEnum.Error
        Private _ForceRevalidation As Boolean = False


        ''' <summary>
        ''' Keeps the values from the field initialisers: empty message and help text, Error
        ''' severity and ForceRevalidation off.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal MessageText As String, _
          Optional ByVal WarningType As WarningTypeEnum = WarningTypeEnum.Error, _
          Optional ByVal HelpText As String = "", _
          Optional ByVal ForceRevalidation As Boolean = False)

            _WarningType = WarningType
            _MessageText = MessageText
            _HelpText = HelpText
            _ForceRevalidation = ForceRevalidation
        End Sub


#Region "Properties to set warning type and message displayed"
        'This property will validate all fields when set to true.
        Property ForceRevalidation() As Boolean
            Get
                Return _ForceRevalidation
            End Get
            Set(ByVal value As Boolean)
                _ForceRevalidation = value
            End Set
        End Property

        'This is used to specify if field is optional or not
        Property WarningType() As WarningTypeEnum
            Get
                Return _WarningType
            End Get
            Set(ByVal Value As WarningTypeEnum)
                _WarningType = Value
            End Set
        End Property

        'message to display to the user
        Property MessageText() As String
            Get
                Return _MessageText
            End Get
            Set(ByVal Value As String)
                _MessageText = Value
            End Set
        End Property

        'message to display to the user
        Property HelpText() As String
            Get
                Return _HelpText
            End Get
            Set(ByVal Value As String)
                _HelpText = Value
            End Set
        End Property
#End Region


    End Class
End Namespace
