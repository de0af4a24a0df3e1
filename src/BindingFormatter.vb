Imports System.Windows.Forms

Public Class BindingFormatter

    ''' <summary>
    ''' The signature matches Binding.Format. It converts to display text only when a string is
    ''' wanted, using the current culture's currency format, so 1234.5 shows as $1,234.50 under
    ''' en-US.
    ''' </summary>
    Public Shared Sub FormatAsCurrency(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.DesiredType Is GetType(String) Then
            e.Value = CDec(e.Value).ToString("c")
        End If
    End Sub

    Public Shared Sub ParseAsCurrency(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.DesiredType Is GetType(Decimal) Then
            ' NumberStyles.Currency accepts the currency symbol, group separators and parentheses,
            ' and Nothing as provider means the current culture.
            e.Value = Decimal.Parse(e.Value.ToString(), System.Globalization.NumberStyles.Currency, Nothing)
        End If
    End Sub

    Public Shared Sub FormatAsCurrencyNoDecimal(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.DesiredType Is GetType(String) Then
            ' A custom format made only of # placeholders prints no digits for zero, so 0 would
            ' show as a bare $; 1234567.6 shows as $1,234,568.
            If Val(e.Value) = 0 Then
                e.Value = "0"
            Else
                e.Value = CDec(e.Value).ToString("$###,###,###,###,###,###")
            End If
        End If
    End Sub

    Public Shared Sub ParseAsCurrencyNoDecimal(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If e.DesiredType Is GetType(Decimal) Then
            e.Value = Decimal.Parse(e.Value.ToString(), System.Globalization.NumberStyles.Currency, Nothing)
        End If
    End Sub

End Class
