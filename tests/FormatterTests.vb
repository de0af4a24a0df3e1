' Tests the currency format and parse handlers under en-US, which fixes the symbol and separators.
' Each handler rewrites the Value of the ConvertEventArgs it is given, and these tests pass the
' sender as Nothing.
Imports System.Globalization
Imports System.Threading
Imports ZenriNix

Public Class FormatterTests

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    <Fact>
    Public Sub CurrencyFormatsForDisplayAndParsesBack()
        Dim e As New ConvertEventArgs(1234.5D, GetType(String))
        BindingFormatter.FormatAsCurrency(Nothing, e)
        Assert.Equal("$1,234.50", e.Value)
        ' Parentheses mark a negative amount, so ($1,234.50) parses to -1234.5.
        e = New ConvertEventArgs("($1,234.50)", GetType(Decimal))
        BindingFormatter.ParseAsCurrency(Nothing, e)
        Assert.Equal(-1234.5D, CDec(e.Value))
    End Sub

    <Fact>
    Public Sub CurrencyWithoutDecimalsRoundsAndShowsZeroPlainly()
        Dim e As New ConvertEventArgs(1234567.6D, GetType(String))
        BindingFormatter.FormatAsCurrencyNoDecimal(Nothing, e)
        ' 1234567.6 rounds up to $1,234,568, while zero is shown as a plain 0 with no symbol.
        Assert.Equal("$1,234,568", e.Value)
        e = New ConvertEventArgs(0D, GetType(String))
        BindingFormatter.FormatAsCurrencyNoDecimal(Nothing, e)
        Assert.Equal("0", e.Value)
        e = New ConvertEventArgs("$1,234,568", GetType(Decimal))
        BindingFormatter.ParseAsCurrencyNoDecimal(Nothing, e)
        Assert.Equal(1234568D, CDec(e.Value))
    End Sub

End Class
