Imports ZenriNix.Attributes.Validation
Namespace Attributes.Validation
    Public Class CustomValidationAttribute
        Inherits DataValidationAttribute
        ''' <summary>
        ''' Assigns through the properties after the parameterless base constructor runs, so
        ''' ForceRevalidation stays False.
        ''' </summary>
        Public Sub New(Optional ByVal Message As String = "", Optional ByVal WarningType As WarningTypeEnum = WarningTypeEnum.Error, _
            Optional ByVal HelpText As String = "")
            MessageText = Message
            Me.WarningType = WarningType
            Me.HelpText = HelpText
        End Sub
        ''' <summary>
        ''' Accepts every value, so this rule never fails; it only carries a message, a severity and
        ''' help text.
        ''' </summary>
        Public Overrides Function IsValid(ByVal FieldValue As String) As Boolean
            Return True
        End Function
    End Class
End Namespace
