''' <summary>
''' Mojikyo numbers ("&amp;M012345;") and the characters that stand for them in the "Mojikyo M1xx" fonts.
''' Each font holds 5,640 numbers on the kanji rows of JIS X 0208 (rows 16 to 45, then 48 to 77),
''' reached through their Shift_JIS codes (code page 932).
''' </summary>
Public Class Mojikyo

    ''' <summary>
    ''' Two blocks of 30 rows with 94 cells each give 60 × 94 = 5,640 numbers per font.
    ''' </summary>
    Const NUMBERS_PER_FONT As Integer = 5640
    ''' <summary>
    ''' Numbers 1 to 5,640 go to font 101, numbers 5,641 to 11,280 go to font 102, and so on.
    ''' </summary>
    Const FIRST_FONT As Integer = 101

    Shared ReadOnly ShiftJis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

    '----------------------------------------------------------------------------------------------------
    '文字鏡番号を収めるフォントの番号（"Mojikyo M" に続く部分）を返す。番号でなければ ""
    '----------------------------------------------------------------------------------------------------
    Public Function F_MojikyoFontName(strNumber As String) As String
        Dim intNumber As Integer
        ' Text that does not parse gives an empty font name, and so do zero and negative numbers.
        If Not Integer.TryParse(strNumber, intNumber) OrElse intNumber < 1 Then Return ""
        ' For example, 21123 gives 21122 \ 5640 = 3, which is font 104.
        Return (FIRST_FONT + (intNumber - 1) \ NUMBERS_PER_FONT).ToString()
    End Function

    '----------------------------------------------------------------------------------------------------
    '文字鏡番号をそのフォントの中の文字に変換する
    '----------------------------------------------------------------------------------------------------
    Public Function F_NumberChar(strNumber As String) As String
        ' This is the position within the font, 0 to 5,639. CInt raises an exception for text that
        ' is not a number.
        Dim intPlace As Integer = (CInt(strNumber) - 1) Mod NUMBERS_PER_FONT
        ' Positions 0 to 2,819 fall on rows 16 to 45, and later positions shift two more rows,
        ' which skips rows 46 and 47. For example, 4264 gives place 4263 and 4263 \ 94 = 45, so it
        ' lands on row 63, cell 34.
        Dim intRow As Integer = intPlace \ 94 + If(intPlace \ 94 < 30, 16, 18)
        Dim intCell As Integer = intPlace Mod 94 + 1

        ' Shift_JIS puts two rows on each lead byte, starting at &H81, and jumps to &HE0 after row
        ' 62. Row 63 gives 31 + &HC1 = &HE0.
        Dim intLead As Integer = (intRow - 1) \ 2 + If(intRow <= 62, &H81, &HC1)
        ' Even rows take trail bytes from &H9F up. Odd rows start at &H40 and skip &H7F from cell
        ' 64 on, so row 63, cell 34 gives &H61.
        Dim intTrail As Integer = intCell + If(intRow Mod 2 = 0, &H9E, If(intCell < 64, &H3F, &H40))
        Return ShiftJis.GetString(New Byte() {CByte(intLead), CByte(intTrail)})
    End Function

    '----------------------------------------------------------------------------------------------------
    'Mojikyo フォントの文字を6桁の文字鏡番号に変換する。番号の無い文字は ""
    '----------------------------------------------------------------------------------------------------
    Public Function F_CharNumber(strFontName As String, strChar As String) As String
        Dim intFont As Integer
        ' The font number follows the nine characters of "Mojikyo M". A name with nothing there,
        ' or no digits, gives "".
        If Not Integer.TryParse(Mid(strFontName, Len("Mojikyo M") + 1), intFont) Then Return ""

        Dim bytChar() As Byte = ShiftJis.GetBytes(strChar)
        ' Only double-byte Shift_JIS characters can sit on a kanji row, and a letter such as "a"
        ' encodes to one byte.
        If bytChar.Length <> 2 Then Return ""
        Dim intLead As Integer = bytChar(0) - If(bytChar(0) >= &HE0, &HC1, &H81)
        Dim intTrail As Integer = bytChar(1)
        ' This reverses F_NumberChar: &HE0 &H61 gives lead 31, row 63 and cell 34. Below, that
        ' becomes place 4263, so in font 101 the number is 004264.
        Dim intRow As Integer = intLead * 2 + If(intTrail >= &H9F, 2, 1)
        Dim intCell As Integer = intTrail - If(intTrail >= &H9F, &H9E, If(intTrail < &H80, &H3F, &H40))

        Dim intPlace As Integer
        ' Rows outside the two blocks have no number, and that includes rows 46 and 47.
        If intRow >= 16 And intRow <= 45 Then
            intPlace = (intRow - 16) * 94 + intCell - 1
        ElseIf intRow >= 48 And intRow <= 77 Then
            intPlace = (intRow - 18) * 94 + intCell - 1
        Else
            Return ""
        End If
        ' The font comes from the name, not the character, so one character gives a different
        ' number in each font.
        Return ((intFont - FIRST_FONT) * NUMBERS_PER_FONT + intPlace + 1).ToString("000000")
    End Function

End Class
