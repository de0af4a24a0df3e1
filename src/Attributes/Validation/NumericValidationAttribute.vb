Namespace Attributes.Validation
    'Numeric Validation
    Public Class NumericValidationAttribute
        Inherits DataValidationAttribute
        ''' <summary>
        ''' Unlike the date and text enums, these values are not flags, so exactly one check applies
        ''' per attribute.
        ''' </summary>
        Public Enum ValidationTypeEnum
            Numeric
            NumericPositive
            NumericGreaterThan
            NumericBetween
        End Enum

        Private _ValidationType As ValidationTypeEnum = ValidationTypeEnum.Numeric
        Property ValidationType() As ValidationTypeEnum
            Get
                Return _ValidationType
            End Get
            Set(ByVal value As ValidationTypeEnum)
                _ValidationType = value
            End Set
        End Property


        Private _FromValue As Double = 0
        Property FromValue() As Double
            Get
                Return _FromValue
            End Get
            Set(ByVal value As Double)
                _FromValue = value
            End Set
        End Property

        Private _ToValue As Double = 0
        Property ToValue() As Double
            Get
                Return _ToValue
            End Get
            Set(ByVal value As Double)
                _ToValue = value
            End Set
        End Property

        ''' <summary>
        ''' FromValue and ToValue default to 0. So NumericGreaterThan with no bound means greater
        ''' than zero, and NumericBetween with no bounds accepts only 0.
        ''' </summary>
        Public Sub New(ByVal ValidationType As ValidationTypeEnum, _
            Optional ByVal MessageText As String = "", _
            Optional ByVal FromValue As Double = 0, _
            Optional ByVal ToValue As Double = 0, _
            Optional ByVal WarningType As WarningTypeEnum = WarningTypeEnum.Error)

            MyBase.New(MessageText, WarningType)

            _ValidationType = ValidationType
            _FromValue = FromValue
            _ToValue = ToValue
        End Sub


        Public Overrides Function IsValid(ByVal FieldValue As String) As Boolean
            ' A default message for the rule type is filled in only when none was given. It is
            ' stored on the attribute, so later calls keep it.
            If MessageText.Trim.Length = 0 Then
                Select Case ValidationType
                    Case ValidationTypeEnum.Numeric
                        MessageText = "This field must be numeric"
                    Case ValidationTypeEnum.NumericBetween
                        MessageText = String.Format("The range of values for this field are between {0} and {1}", _FromValue, _ToValue)
                    Case ValidationTypeEnum.NumericGreaterThan
                        MessageText = String.Format("This field must be greater than {0}", _FromValue)
                    Case ValidationTypeEnum.NumericPositive
                        MessageText = "This field requires a positive number"
                End Select
            End If

            ' Text that IsNumeric rejects skips the Select and reaches the end of the function,
            ' which yields the Boolean default, False. CDbl reads the whole text as IsNumeric does,
            ' thousands separators included.
            If IsNumeric(FieldValue) Then
                Dim FieldNumeric As Double = CDbl(FieldValue)
                Select Case _ValidationType
                    Case ValidationTypeEnum.Numeric
                        Return True
                    Case ValidationTypeEnum.NumericPositive
                        ' Zero is not positive: "0" returns False and "0.01" returns True.
                        Return FieldNumeric > 0
                    Case ValidationTypeEnum.NumericGreaterThan
                        ' The comparison is strict: with FromValue 5, "5" fails and "5.1" passes.
                        Return FieldNumeric > _FromValue
                    Case ValidationTypeEnum.NumericBetween
                        ' Both ends are inclusive: with FromValue 1 and ToValue 10, "10" passes
                        ' and "10.5" fails.
                        Return FieldNumeric >= _FromValue And FieldNumeric <= _ToValue
                End Select
            End If
        End Function

    End Class
End Namespace
