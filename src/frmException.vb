Imports ZenriNix.Security
''' <summary>
''' The generic error form to show the error description
''' </summary>
Public Class frmException


  ''' <summary>
  ''' Set by Initialize; Load reads it, so the form must not be shown before Initialize is called.
  ''' </summary>
  Private _GenericException As GenericException
  Public Sub Initialize(ByVal ex As ZenriNix.Security.GenericException)
    _GenericException = ex
  End Sub

  Private Sub frmException_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Dim strText As String = _GenericException.Message
    Dim sp As CodeModules.SupportStructure

    With _GenericException
      sp = .SupportInformation

      ' The exception message acts as a format string: {0} takes Contact, {1} Email and {2} Phone;
      ' for example "Call {0} on {2}" with Contact "Help Desk" and Phone "100" gives "Call Help
      ' Desk on 100".
      strText = String.Format(strText, sp.Contact, sp.Email, sp.Phone)

      txtLineNumber.Text = .LineNumber.ToString
      txtModule.Text = .ModuleName
      txtRoutine.Text = .RoutineName
    End With

    lblContactInfo.Text = strText

    ' The button starts hidden and is shown only when a support e-mail address exists, since the
    ' request is sent to that address. Len counts a missing address, Nothing, as empty.
    btnRequestAccess.Visible = Len(_GenericException.SupportInformation.Email) > 0
  End Sub

#Region "Control Events"
  Private Sub btnRequestAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestAccess.Click
    Dim strText As String

    ' Builds a mailto link; each %0A is an encoded line feed, so each detail lands on its own line
    ' of the message body.
    strText = "mailto:" & _GenericException.SupportInformation.Email
    strText = strText & "?Subject=Access Violation. Permission Requested&body=Please give this user access to the following procedure. "
    strText = strText & "%0A%0AApplication: " & Application.ProductName & " " & Application.ProductVersion
    ' Module, routine and line number are read back from the text boxes that Load filled.
    strText = strText & "%0A%0AModule: " & txtModule.Text
    strText = strText & "%0ARoutine: " & txtRoutine.Text
    strText = strText & "%0ALine Number: " & txtLineNumber.Text
    strText = strText & "%0AUserName: " & GetUserName()
    strText = strText & "%0A%0A(To the user: Do Not Modify this email or access may not be granted)"

    ' When no mail handler can be started, the user is told that no request was sent.
    Try
      Process.Start(strText)
    Catch ex As Exception
      MsgBox("The request could not be sent: " & ex.Message, MsgBoxStyle.Exclamation, "Request Access")
    End Try
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Grants the routine shown for an access code, as frmSecurityError does; an application error
  ''' has no class name, so the code is checked with an empty one.
  ''' </summary>
  Private Sub btnEnterAccessCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnterAccessCode.Click
    frmSecurityError.EnterAccessCode(GetUserName(), txtModule.Text, txtRoutine.Text, String.Empty)
  End Sub

  ''' <summary>
  ''' Strips the domain from the Windows account name.
  ''' </summary>
  Private Function GetUserName() As String
    Dim strText As String
    Dim n As Integer

    strText = System.Security.Principal.WindowsIdentity.GetCurrent.Name
    n = InStrRev(strText, "\")
    If n > 0 Then
      strText = strText.Substring(n)
    End If

    Return strText
  End Function
#End Region

End Class
