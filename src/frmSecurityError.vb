Imports System.Windows.Forms.Application
Imports System.Security.Principal
Imports ZenriNix.Security.CodeModules

''' <summary>
''' The form must be given its exception through Initialize before it is shown, because the Load
''' handler reads that exception's fields with no check for Nothing.
''' </summary>
Public Class frmSecurityError

    'Passed in security exception information
    Private _SecurityException As Security.SecurityException

    'Public routine to intialize the errors
    Public Sub Initialize(ByVal ex As Security.SecurityException)
        ' Only a reference is kept; Load, the request button and the access-code button all read
        ' the procedure details and support contact from it.
        _SecurityException = ex
    End Sub


    Private Sub lblHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHeader.Click

    End Sub

    'Set up the support stucture
    Private Sub frmSecurityError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strMessage As String

        'By default is does give access
        strMessage = "You have been denied access to the following  procedure. If you feel this is in error, please Email {0} at {1} or call {2}"
        With _SecurityException
            'Copy the security information
            With .SupportInformation
                strMessage = String.Format(strMessage, .Contact, .Email, .Phone)
            End With

            'move to the text boxes
            txtClass.Text = .ClassName
            txtLineNumber.Text = .LineNumber.ToString
            txtModule.Text = .ModuleName
            txtRoutine.Text = .RoutineName
        End With

        lblContactInfo.Text = strMessage

        ' The designer hides this button, so it appears only when a support e-mail address exists
        ' for the mailto recipient. Len counts a missing address, Nothing, as empty.
        btnRequestAccess.Visible = Len(_SecurityException.SupportInformation.Email) > 0

    End Sub

    Private Sub btnRequestAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestAccess.Click
        Dim strMailCommand As String

        ' %0A is an encoded line feed in the mailto body, so for module Sales the body gains a
        ' blank line and then "Module: Sales" on its own line.
        strMailCommand = "mailto:" & _SecurityException.SupportInformation.Email
        strMailCommand = strMailCommand & "?Subject=Access Violation. Permission Requested" & _
                         "&body=Please give this user access to the " & _
                         "following procedure. "
        strMailCommand = strMailCommand & "%0A%0AApplication: " & Application.ProductName & " " & Application.ProductVersion
        strMailCommand = strMailCommand & "%0A%0AModule: " & txtModule.Text & "%0ARoutine: " & txtRoutine.Text & _
                                          "%0AClassName: " & txtClass.Text & "%0ALine Number: " & txtLineNumber.Text & _
                                          "%0AUserName: " & GetUserName()
        strMailCommand = strMailCommand & "%0A%0A(To the user: Do Not Modify this email or access may not be granted)"

        Try
            ' The mailto link goes to the system's default mail handler; when none can be started,
            ' the user is told that no request was sent.
            Process.Start(strMailCommand)
        Catch ex As Exception
            MsgBox("The request could not be sent: " & ex.Message, MsgBoxStyle.Exclamation, "Request Access")
        End Try
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub btnEnterAccessCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnterAccessCode.Click
        With _SecurityException
            EnterAccessCode(GetUserName(), .ModuleName, .RoutineName, .ClassName)
        End With
    End Sub

    ''' <summary>
    ''' Asks for an access code and grants it for the routine; frmException's button uses it too.
    ''' </summary>
    Friend Shared Sub EnterAccessCode(ByVal strUserName As String, ByVal ModuleName As String, ByVal RoutineName As String, ByVal ClassName As String)
        Dim strValidationCode As String = String.Empty

        ' InputBox returns an empty string on Cancel, so cancelling and submitting nothing are
        ' both ignored by the length check.
        strValidationCode = InputBox("Enter validation code", "Validation Code")

        If strValidationCode.Length > 0 Then
            ' The code is checked together with the user name and the module, routine and
            ' class of the refused procedure.
            If SecurityManager.AllowSecurityAccess(strUserName, ModuleName, RoutineName, ClassName, strValidationCode) Then
                MsgBox("Access has been granted")
            Else
                MsgBox("Authorization code was not accepted. Please ensure it was copied and pasted correctly" & _
                       " and is used for the procedure it was requested for. Codes are only good for the routine in which they were requested.", _
                       MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Authorization Denied")
            End If
        End If

    End Sub


    Private Function GetUserName() As String
        Dim currentName As String = WindowsIdentity.GetCurrent().Name
        Dim intPosition As Integer
        intPosition = InStrRev(currentName, "\")
        If intPosition > 0 Then
            currentName = currentName.Substring(intPosition)
        End If

        Return currentName
    End Function

End Class
