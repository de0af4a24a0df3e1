Namespace Attributes.Validation
    'Text Validation
    Public Class TextValidationAttribute
        Inherits DataValidationAttribute

        ''' <summary>
        ''' Flags that combine with Or. IsValid runs every set check in turn rather than stopping at
        ''' the first failure, except that AllowNull ends early on blank text.
        ''' </summary>
        <Flags()> Public Enum ValidationTypeEnum
            NotNull = 1
            AllowNull = 2
            SSN = 4
            Phone = 8
            Email = 16
            ZipCode = 32
            NumericOnly = 64
            AlphaOnly = 128
            MinLength = 256
            MaxLength = 512
            CustomMask = 1024
        End Enum

        ''' <summary>
        ''' Both lengths default to 0, so the MaxLength flag set without a value rejects any text
        ''' that is not blank after trimming.
        ''' </summary>
        Private _MinLength As Integer = 0
        Private _MaxLength As Integer = 0
        Private _CustomMask As String = String.Empty
        'Validation type enumeration
        Private _ValidationType As ValidationTypeEnum = ValidationTypeEnum.NotNull
        Private _AllowBlank As Boolean = True

        Property ValidationType() As ValidationTypeEnum
            Get
                Return _ValidationType
            End Get
            Set(ByVal value As ValidationTypeEnum)
                _ValidationType = value
            End Set
        End Property


        'Minimum length of the field
        Property MinLength() As Integer
            Get
                Return _MinLength
            End Get
            Set(ByVal value As Integer)
                _MinLength = value
            End Set
        End Property

        'Maximum length of the field
        Property MaxLength() As Integer
            Get
                Return _MaxLength
            End Get
            Set(ByVal value As Integer)
                _MaxLength = value
            End Set
        End Property

        ''' <summary>
        ''' Uses Like syntax: ? matches any one character, * any run of characters, # one digit, and
        ''' brackets a character list.
        ''' </summary>
        Property CustomMask() As String
            Get
                Return _CustomMask
            End Get
            Set(ByVal value As String)
                _CustomMask = value
            End Set
        End Property

        '--Constuctors
        Public Sub New(ByVal ValidationType As ValidationTypeEnum, _
            Optional ByVal MessageText As String = "", _
            Optional ByVal MinLength As Integer = 0, _
            Optional ByVal MaxLength As Integer = 0, _
            Optional ByVal WarningType As WarningTypeEnum = WarningTypeEnum.Error, _
            Optional ByVal CustomMask As String = "")

            MyBase.New(MessageText, WarningType)

            _ValidationType = ValidationType
            If ValidationType = ValidationTypeEnum.NotNull Then
                _AllowBlank = False
            End If
            _MinLength = MinLength
            _MaxLength = MaxLength
            _CustomMask = CustomMask
        End Sub

        'Checks and validates a given string
        Public Overrides Function IsValid(ByVal FieldValue As String) As Boolean
            ' FieldValue must not be Nothing, because Trim and IndexOf are called on it. Generated
            ' messages are appended only when no message was supplied. Because the appended text
            ' stays in MessageText, a later call finds it non-empty and adds nothing, so the
            ' message from the first failing call remains.
            Dim GenericMessage As Boolean = MessageText.Trim.Length = 0
            Dim Valid As Boolean = True

            ' Runs before the AllowNull check. A blank value that fails the mask has its message
            ' appended, and AllowNull then drops that message again as it returns True.
            If (ValidationType And ValidationTypeEnum.CustomMask) = ValidationTypeEnum.CustomMask Then
                If Not FieldValue Like CustomMask Then
                    If GenericMessage Then
                        MessageText += String.Format("This field does not match the mask '{0}'", CustomMask) _
                                       & vbCrLf
                    End If
                    ' A failed check only clears Valid, so later checks still run and can append
                    ' more messages, each ending in CrLf.
                    Valid = False
                End If
            End If
            'If the field is nullable, and field is empty, then dont check the rest of the data.
            '--Is null
            If (ValidationType And ValidationTypeEnum.AllowNull) = ValidationTypeEnum.AllowNull Then
                ' Blank means nothing is left after Trim, so all-space text counts as empty and
                ' skips every later check.
                If FieldValue.Trim.Length = 0 Then
                    If GenericMessage Then MessageText = String.Empty
                    Return True
                End If
            End If

            '-- Not null (primarily for Custom masks)
            If (ValidationType And ValidationTypeEnum.NotNull) = ValidationTypeEnum.NotNull Then
                ' Unlike AllowNull, this does not return: the format checks below still run and
                ' may add their own messages for the same blank value.
                If FieldValue.Trim.Length <= 0 Then
                    Valid = False
                    If GenericMessage Then
                        MessageText += "This field cannot be blank. " & vbCrLf
                    End If
                End If
            End If


            '--SSN?
            If (ValidationType And ValidationTypeEnum.SSN) = ValidationTypeEnum.SSN Then
                ' In a Like pattern each # matches one digit: "123-45-6789" and "123456789" pass,
                ' and "123-456-789" fails.
                If FieldValue Like "###-##-####" Or FieldValue Like "###/##/####" Or FieldValue Like "#########" Then
                Else
                    If GenericMessage Then
                        MessageText += "This field is not a properly formatted Social Security Number. " & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '--Phone?
            If (ValidationType And ValidationTypeEnum.Phone) = ValidationTypeEnum.Phone Then
                ' Spacing must match exactly: "(800) 555-1234" passes and "(800)555-1234" fails.
                If FieldValue Like "###-###-####" Or FieldValue Like "(###) ###-####" Or FieldValue Like "### ###-####" Then
                Else
                    If GenericMessage Then
                        MessageText += "This field is not a properly formatted Phone Number. " & "format like the following: 800-555-1234" & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '--Zipcode
            If (ValidationType And ValidationTypeEnum.ZipCode) = ValidationTypeEnum.ZipCode Then
                ' Accepts five digits, or five digits plus four after a hyphen, so "12345-678"
                ' fails.
                If FieldValue Like "#####" Or FieldValue Like "#####-####" Then
                Else
                    If GenericMessage Then
                        MessageText += "This field is not a properly formatted Zip code. " & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '--Email. This just checks for an @ sign.
            If (ValidationType And ValidationTypeEnum.Email) = ValidationTypeEnum.Email Then
                ' IndexOf gives -1 when there is no @ and 0 when the @ comes first, so both fail,
                ' while "a@b" passes.
                If FieldValue.IndexOf("@") <= 0 Then
                    If GenericMessage Then
                        MessageText += "This field is not a properly formatted email address. " & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '-- Min Length
            If (ValidationType And ValidationTypeEnum.MinLength) = ValidationTypeEnum.MinLength Then
                ' Length is measured after trimming: with MinLength 3, "  ab  " counts as 2 and
                ' fails.
                If FieldValue.Trim.Length < _MinLength Then
                    If GenericMessage Then
                        MessageText += String.Format("This field must be at least {0} characters long. ", _MinLength.ToString) & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '-- Max Length
            If (ValidationType And ValidationTypeEnum.MaxLength) = ValidationTypeEnum.MaxLength Then
                If FieldValue.Trim.Length > _MaxLength Then
                    ' Also uses the trimmed length, so surrounding spaces never count toward the
                    ' limit.
                    If GenericMessage Then
                        MessageText += String.Format("This field can only be {0} characters long. ", _MaxLength.ToString) & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '--Numeric only
            If (ValidationType And ValidationTypeEnum.NumericOnly) = ValidationTypeEnum.NumericOnly Then
                ' IsNumeric accepts more than bare digits, so signed text such as "-15" passes.
                If Not IsNumeric(FieldValue) Then
                    If GenericMessage Then
                        MessageText += "This field requires numbers only. " & vbCrLf
                    End If
                    Valid = False
                End If
            End If

            '-- Alpha only?
            If (ValidationType And ValidationTypeEnum.AlphaOnly) = ValidationTypeEnum.AlphaOnly Then
                ' A space or hyphen also fails, so "New York" is rejected. Exit For keeps the
                ' message to one line, and an empty value passes because the loop never runs.
                For Each c As Char In FieldValue
                    If Not (Char.IsLetter(c)) Then
                        If GenericMessage Then
                            MessageText += "This field requires characters only (no numbers). " & vbCrLf
                        End If
                        Valid = False
                        Exit For
                    End If
                Next
            End If

            '--return our evaluation
            Return Valid

        End Function


    End Class
End Namespace
