''' <summary>The rules of the Mojikyo class that both conversions rest on.</summary>
Public Class MojikyoTests
    Private ReadOnly mojikyo As New Mojikyo()

    ''' <summary>
    ''' The pairs 002820/002821 cross the jump from row 45 to row 48. The pairs 005640/005641 cross
    ''' into the next font.
    ''' </summary>
    <Theory>
    <InlineData("004264", "101", "濛")>
    <InlineData("021123", "104", "溂")>
    <InlineData("045414", "109", "階")>
    <InlineData("005640", "101", "迸")>
    <InlineData("005641", "102", "亜")>
    <InlineData("002820", "101", "璃")>
    <InlineData("002821", "101", "弌")>
    Sub NumberToFontAndCharacterAndBack(number As String, font As String, character As String)
        Assert.Equal(font, mojikyo.F_MojikyoFontName(number))
        Assert.Equal(character, mojikyo.F_NumberChar(number))
        ' The round trip passes only if F_CharNumber exactly reverses the layout used by
        ' F_NumberChar.
        Assert.Equal(number, mojikyo.F_CharNumber("Mojikyo M" & font, character))
    End Sub

    ''' <summary>
    ''' These cases cover a font name with no number, a single-byte letter, and characters outside
    ''' rows 16 to 45 and 48 to 77.
    ''' </summary>
    <Theory>
    <InlineData("Mojikyo M", "濛")>
    <InlineData("Mojikyo M101", "a")>
    <InlineData("Mojikyo M101", "あ")>
    <InlineData("Mojikyo M101", "痢")>
    <InlineData("Mojikyo M101", "堯")>
    Sub NoNumberForAFontWithoutNumberOrACharacterOutsideTheLayout(font As String, character As String)
        Assert.Equal("", mojikyo.F_CharNumber(font, character))
    End Sub

    <Fact>
    Sub NoFontForTextThatIsNotANumber()
        ' "M0042" fails Integer.TryParse, so no font is named.
        Assert.Equal("", mojikyo.F_MojikyoFontName("M0042"))
    End Sub
End Class
