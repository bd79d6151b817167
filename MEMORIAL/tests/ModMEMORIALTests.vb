''' <summary>
''' Checks that CONVNUMMIL and CONVSTRMIL produce pt-BR text with dot thousands and comma decimals,
''' and that text input is parsed as Val parses it.
''' </summary>
Public Class ModMEMORIALTests

    <Fact>
    Public Sub CONVNUMMIL_GroupsThousandsWithDotsAndDecimalsWithComma()
        Assert.Equal("1.234.567,89", CONVNUMMIL(1234567.891, 2))
    End Sub

    <Theory>
    <InlineData("1.234,56", "1,23")>
    <InlineData("1234.5", "1.234,50")>
    <InlineData("", "0,00")>
    Public Sub CONVSTRMIL_ReadsTextAsValDoes(VV As String, Esperado As String)
        Assert.Equal(Esperado, CONVSTRMIL(VV, 2))
    End Sub

End Class
