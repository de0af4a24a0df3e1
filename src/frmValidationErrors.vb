''' <summary>
''' Lists the validation errors that DataManager.ShowValidationErrors hands it, one row each.
''' </summary>
Public Class frmValidationErrors

  ''' <summary>
  ''' Fills the list before the form is shown; each error shows its field, message and help.
  ''' </summary>
  Public Sub InitializeErrors(ByVal ValidationErrors As ValidationErrors)
    For Each oValidationError As ValidationError In ValidationErrors
      lvwErrors.Items.Add(New ValidationErrorListViewItem(oValidationError))
    Next
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Me.Close()
  End Sub

End Class
