Namespace Attributes.Validation
    'Date validation attribute
    Public Class DateValidationAttribute
        Inherits DataValidationAttribute
        Private _MessageText As String = String.Empty
        ''' <summary>
        ''' Defaults to DateAllowNull. The flags can be combined, and IsValid checks them in a fixed
        ''' order, returning at the first flag that reaches a verdict.
        ''' </summary>
        Private _ValidationType As ValidationTypeEnum = ValidationTypeEnum.DateAllowNull
        <Flags()> Enum ValidationTypeEnum
            DateAllowNull = 1
            DateNotNull = 2
            DateGreaterThan = 4
            DateLessThan = 8
            DateBetween = 16
            FromValueNow = 32
            ToValueNow = 64
            DateGreaterThanEqualTo = 128
            DateLessThanEqualTo = 256
        End Enum

        Property ValidationType() As ValidationTypeEnum
            Get
                Return _ValidationType
            End Get
            Set(ByVal value As ValidationTypeEnum)
                _ValidationType = value
            End Set
        End Property


        Private _FromValue As Date
        Property FromValue() As Date
            Get
                Return _FromValue
            End Get
            Set(ByVal value As Date)
                _FromValue = value
            End Set
        End Property

        Private _ToValue As Date
        Property ToValue() As Date
            Get
                Return _ToValue
            End Get
            Set(ByVal value As Date)
                _ToValue = value
            End Set
        End Property

        ''' <summary>
        ''' Attribute arguments cannot be Date values, so the bounds arrive as strings. An empty or
        ''' unparseable string leaves that bound at the default Date value.
        ''' </summary>
        Public Sub New(ByVal ValidationType As ValidationTypeEnum, _
            Optional ByVal MessageText As String = "", _
            Optional ByVal FromValue As String = "", _
            Optional ByVal ToValue As String = "", _
            Optional ByVal WarningType As WarningTypeEnum = WarningTypeEnum.Error)

            MyBase.New(MessageText, WarningType)

            _ValidationType = ValidationType
            If IsDate(FromValue) Then
                _FromValue = CDate(FromValue)
            End If
            If IsDate(ToValue) Then
                _ToValue = CDate(ToValue)
            End If
            _MessageText = MessageText
        End Sub

        Public Overrides Function IsValid(ByVal FieldValue As String) As Boolean
            Dim FieldIsDate As Boolean = IsDate(FieldValue)

            Dim OriginalMessageText As String = Me.MessageText

            ' FromValueNow and ToValueNow replace the stored bound on every call with today's date
            ' at midnight. At 3:45 PM the ToShortDateString round trip drops the time, so a value
            ' entered as today compares equal to the bound.
            If (_ValidationType And ValidationTypeEnum.FromValueNow) = ValidationTypeEnum.FromValueNow Then
                _FromValue = CDate(Now.ToShortDateString)
            End If
            If (_ValidationType And ValidationTypeEnum.ToValueNow) = ValidationTypeEnum.ToValueNow Then
                _ToValue = CDate(Now.ToShortDateString)
            End If

            ' A date or blank value returns True here, before any range flag below is looked at.
            ' Otherwise the message stays set and the later flags are tried.
            If (_ValidationType And ValidationTypeEnum.DateAllowNull) = ValidationTypeEnum.DateAllowNull Then
                MessageText = If(_MessageText = "", "This field must be a date or empty", _MessageText)
                If FieldIsDate Or FieldValue.Trim.Length = 0 Then
                    Return True
                End If
            End If

            ' Returns at once whether the text is a date, so no range flag after this one is
            ' checked when DateNotNull is set.
            If (_ValidationType And ValidationTypeEnum.DateNotNull) = ValidationTypeEnum.DateNotNull Then
                MessageText = If(_MessageText = "", "This field requires a valid date", _MessageText)
                Return FieldIsDate
            End If
            ' The value must be strictly after FromValue: with FromValue 1/1/2020, the value
            ' 1/1/2020 fails and 1/2/2020 passes. Text that is not a date skips the return and
            ' moves on to the next flag.
            If (_ValidationType And ValidationTypeEnum.DateGreaterThan) = ValidationTypeEnum.DateGreaterThan Then
                MessageText = If(_MessageText = "", String.Format("This field must be greater than {0}", _FromValue.ToShortDateString), _MessageText)
                If FieldIsDate Then
                    Return CDate(FieldValue) > FromValue
                End If

            End If

            ' The value must be strictly before ToValue, the upper bound that ToValueNow sets.
            If (_ValidationType And ValidationTypeEnum.DateLessThan) = ValidationTypeEnum.DateLessThan Then
                MessageText = If(_MessageText = "", String.Format("This field must be less than {0}", _ToValue.ToShortDateString), _MessageText)
                If FieldIsDate Then
                    Return CDate(FieldValue) < ToValue
                End If

            End If

            ' Both bounds are inclusive: with 1/1/2020 and 12/31/2020, either end date passes.
            If (_ValidationType And ValidationTypeEnum.DateBetween) = ValidationTypeEnum.DateBetween Then
                MessageText = If(_MessageText = "", String.Format("The range of values for this field are between {0} and {1}", _FromValue.ToShortDateString, _ToValue.ToShortDateString), _MessageText)
                If FieldIsDate Then
                    Return CDate(FieldValue) >= _FromValue And CDate(FieldValue) <= _ToValue
                End If
            End If

            ' Works like DateGreaterThan but also accepts a value equal to FromValue.
            If (_ValidationType And ValidationTypeEnum.DateGreaterThanEqualTo) = ValidationTypeEnum.DateGreaterThanEqualTo Then
                MessageText = If(_MessageText = "", String.Format("This field must be greater than or equal to {0}", _FromValue.ToShortDateString), _MessageText)
                If FieldIsDate Then
                    Return CDate(FieldValue) >= FromValue
                End If

            End If

            ' When no flag returns, including when the text is not a date here, the function ends
            ' without a Return and yields False, the Boolean default.
            If (_ValidationType And ValidationTypeEnum.DateLessThanEqualTo) = ValidationTypeEnum.DateLessThanEqualTo Then
                MessageText = If(_MessageText = "", String.Format("This field must be less than or equal to {0}", _ToValue.ToShortDateString), _MessageText)
                If FieldIsDate Then
                    Return CDate(FieldValue) <= ToValue
                End If

            End If


        End Function

    End Class
End Namespace
