' Drives Excel through COM from a Windows form. Within the cells the user has selected, it
' converts between nine-character tokens that begin with "&" and end with ";" and single
' characters set in fonts whose names start with "Mojikyo M". At load the form collects the
' installed fonts with that prefix, and number-to-character conversion only happens when the font
' it derives is in that list. Opening a workbook starts Excel once, shows it and enables the
' conversion group; closing asks about saving, quits Excel and clears the shared references. Both
' conversions read and write text through Excel Characters ranges, which are 1-based, so every
' index is offset by one.
Imports Excel = Microsoft.Office.Interop.Excel 'Excel2013のオートメーション(COMライブラリを参照)
Imports System.Drawing.Text

Public Class Form1

    ''' <summary>
    ''' xlApp, xlBooks and xlBook1 are set when a workbook is opened and cleared after Quit on
    ''' close. The conversions read the selection through xlApp, so a workbook must be opened before
    ''' they run.
    ''' </summary>
    Dim xlApp As Excel.Application 'Excel2013アプリケーション
    Dim xlBooks As Excel.Workbooks 'Excel2013ブックスコレクション
    Dim xlBook1 As Excel.Workbook  'Excel2013ブック
    Dim xlSheet1 As Excel.Worksheet 'Excel2013ワークシート
    Dim xlSheet2 As Excel.Worksheet 'Excel2013ワークシート
    Dim xlSheet3 As Excel.Worksheet 'Excel2013ワークシート
    ''' <summary>
    ''' Tells the open handler whether an Excel instance already exists, so a later open reuses
    ''' xlBooks instead of starting another Excel.
    ''' </summary>
    Dim blXlApp As Boolean = False  'Excel2013アプリケーション起動フラグ

    Const NUMFONT As String = "Century"
    ''' <summary>
    ''' Font given to the nine characters that ExcelMojikyoCharToNum writes. Being Public, it can be
    ''' changed from outside the form.
    ''' </summary>
    Public NumberFontName As String = NUMFONT

    ''' <summary>
    ''' Filled once at load by splitting strMojikyoFonts. Because that string ends with a comma, the
    ''' last element is always empty. It stays Nothing when no matching font is installed.
    ''' </summary>
    Dim MojikyoFont() As String
    Dim strMojikyoFonts As String = ""

    Dim strFileName As String = ""

    '----------------------------------------------------------------------------------------------------
    'Excelファイルを開く [ Excelブックを選択して、開く ] イベント
    '----------------------------------------------------------------------------------------------------
    Private Sub btExcelOpenFileDialog_Click(sender As Object, e As EventArgs) Handles btExcelOpenFileDialog.Click

        Try
            Dim pint As Integer  '位置情報を格納してる
            Dim pstrFileType As String  'ファイル拡張子情報を格納している
            Dim pstrFileName As String  '選択されたファイル名を格納している

            With OpenFileDialog1
                .FileName = ""
                .Filter = "Excelファイル(*.xlsx;*.xlsm;*.xls)|*.xlsx;*.xlsm;*.xls|すべてのファイル(*.*)|*.*"
                .FilterIndex = 0
                .Title = "開くファイルを選択してください"
                .RestoreDirectory = True
                .CheckFileExists = True
                .CheckPathExists = True
                If (.ShowDialog() = DialogResult.OK) Then
                    pstrFileName = .FileName
                    ' With no dot in the path, LastIndexOf returns -1 and the whole name is
                    ' compared. The extension is compared in lower case, so "BOOK.XLSX" opens too.
                    pint = pstrFileName.LastIndexOf("."c)
                    pstrFileType = pstrFileName.Substring(pint + 1).ToLower()

                    ' Accepts txt and ods besides the extensions in the dialog filter. Any other
                    ' choice is ignored and the buttons keep their state.
                    If (pstrFileType = "xlsx" Or pstrFileType = "xlsm" Or pstrFileType = "xls" Or pstrFileType = "txt" Or pstrFileType = "ods") Then
                        If (blXlApp = False) Then
                            xlApp = New Excel.Application()
                            xlBooks = xlApp.Workbooks

                            xlBook1 = xlBooks.Open(pstrFileName)

                            ' Excel becomes visible so the user can select the cells that the
                            ' conversions act on.
                            xlApp.Visible = True
                            blXlApp = True
                        Else
                            xlBook1 = xlBooks.Open(pstrFileName)
                        End If

                        btExcelOpenFileDialog.Enabled = False
                        btExcelSaveFileDialog.Enabled = True
                        btAppClose.Enabled = True
                        gbxConvert.Enabled = True
                    End If
                End If
            End With

            ' Brings the form back in front of the Excel window that was just shown.
            Me.Activate()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    'アプリケーション終了
    '----------------------------------------------------------------------------------------------------
    Private Sub btAppClose_Click(sender As Object, e As EventArgs) Handles btAppClose.Click

        Try
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    '----------------------------------------------------------------------------------------------------
    'Excelファイルを閉じる [ Excelブックを閉じる ] イベント
    '----------------------------------------------------------------------------------------------------
    Private Sub btExcelSaveFileDialog_Click(sender As Object, e As EventArgs) Handles btExcelSaveFileDialog.Click

        Try
            ' If the workbook was already closed inside Excel, reading its Name throws and the
            ' Catch below reports that case.
            Dim intQRet As DialogResult = MessageBox.Show(xlBook1.Name + " を保存しますか？", "Excelブックの保存", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            If intQRet = DialogResult.Yes Then
                SaveFileDialogShow()
            ElseIf intQRet = DialogResult.No Then
                xlBook1.Close(False)
            ElseIf intQRet = DialogResult.Cancel Then
                Exit Sub
            End If

            ' Reached for both Yes and No. Quit ends Excel, and together with resetting blXlApp
            ' below, the next open starts a new instance.
            If (xlApp IsNot Nothing) Then
                xlApp.Quit()
                xlBook1 = Nothing
                xlBooks = Nothing
                xlApp = Nothing
            End If

            btExcelOpenFileDialog.Enabled = True
            btExcelSaveFileDialog.Enabled = False
            btAppClose.Enabled = True
            gbxConvert.Enabled = False
            blXlApp = False
        Catch ex As Exception
            ' Leaves the open button disabled, so only closing the application remains possible in
            ' this session.
            MessageBox.Show("Excelの機能でブックが閉じられてしまいました。" + vbCrLf + vbCrLf + "本アプリケーションでは、アプリケーションから開いたブックはアプリケーションから" + vbCrLf + "閉じることになっています。" + vbCrLf + "作業を続ける場合には、アプリケーションを終了して再度起動してください。", "[閉じる] エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            btExcelSaveFileDialog.Enabled = False
            btAppClose.Enabled = True
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    'Excelファイル保存ダイアログ
    '----------------------------------------------------------------------------------------------------
    Private Sub SaveFileDialogShow()
        Try
            With SaveFileDialog1
                ' Proposes the workbook's current name. If the dialog is cancelled nothing is
                ' saved, but the caller still goes on to quit Excel.
                .FileName = xlBook1.Name
                .Filter = "Excelファイル(*.xlsx;*.xlsm;*.xls)|*.xlsx;*.xlsm;*.xls|すべてのファイル(*.*)|*.*"
                .FilterIndex = 0
                .Title = "名前を付けて保存"
                .RestoreDirectory = True
                .OverwritePrompt = True
                .CheckPathExists = True
                .CheckFileExists = False
                If (.ShowDialog() = DialogResult.OK) Then
                    xlBook1.SaveAs(.FileName)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    '文字鏡番号を文字鏡文字に変換する
    '----------------------------------------------------------------------------------------------------
    Private Sub btMojikyoNumToChar_Click(sender As Object, e As EventArgs) Handles btMojikyoNumToChar.Click
        Try
            ExcelMojikyoNumToChar()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    '文字鏡番号を文字鏡文字に変換する
    '----------------------------------------------------------------------------------------------------
    Private Sub ExcelMojikyoNumToChar()
        Try
            Dim MJK As New Mojikyo()
            ' Works on whatever is selected in the Excel window. If the selection is not a range
            ' of cells, this assignment fails and the Catch shows the error.
            Dim rngSelect As Excel.Range = xlApp.Selection
            '20151101追加'
            Dim vChars As Excel.Characters = rngSelect.Characters()


            '----------------------------------------------------------------------------------------------------
            'Mojikyoコード番号のChar 版
            '----------------------------------------------------------------------------------------------------
            Dim cntCells As Integer
            Dim tmpChars As String
            Dim tmpLastChars As String

            Dim blMojikyoFontInstalled As Boolean
            Dim strMojikyoChar As String
            Dim strMojikyoFontName As String
            Dim idxFontNM As Integer
            Dim strMojikyoNumber As String

            For Each rngCell As Excel.Range In rngSelect
                With rngCell
                    ' cntCells counts the characters from the current position to the end of the
                    ' cell.
                    cntCells = .Characters.Count
                    Dim idxMojiCnt As Integer = 0

                    ' Runs while more than 8 characters remain, so a full nine-character token can
                    ' still start at the current position.
                    Do While cntCells > 8
                        tmpChars = .Characters(idxMojiCnt + 1, 1).Text
                        tmpLastChars = .Characters(idxMojiCnt + 9, 1).Text
                        ' Only the first and ninth characters are tested. For the cell
                        ' "a&M012345;b", the check fails at position 1 ("a" and "5") and matches
                        ' at position 2 ("&" and ";").
                        If tmpChars = "&" And tmpLastChars = ";" Then
                            strMojikyoNumber = .Characters(idxMojiCnt + 1, 9).Text
                            blMojikyoFontInstalled = False

                            ' Substring(2, 6) takes the six characters after "&" and the following
                            ' character; for "&M012345;" that is "012345". F_MojikyoFontName's
                            ' result completes the font name.
                            strMojikyoFontName = "Mojikyo M" + MJK.F_MojikyoFontName(strMojikyoNumber.Substring(2, 6))

                            ' The bound stops one short of the end, which skips the empty element
                            ' left by the trailing comma.
                            For idxFontNM = 0 To (MojikyoFont.Length - 1) - 1
                                If strMojikyoFontName = MojikyoFont(idxFontNM) Then
                                    blMojikyoFontInstalled = True
                                    Exit For
                                End If
                            Next

                            ' If the font is not installed, the token stays as text and the scan
                            ' moves on by one character.
                            If blMojikyoFontInstalled = True Then
                                strMojikyoChar = MJK.F_NumberChar(strMojikyoNumber.Substring(2, 6))
                                ' Writing to the nine-character range replaces the token with the
                                ' returned string, and only the first character gets the derived
                                ' font.
                                .Characters(idxMojiCnt + 1, 9).Text = strMojikyoChar
                                .Characters(idxMojiCnt + 1, 1).Font.Name = strMojikyoFontName
                                ' Nine characters became one, so 8 come off the remaining count,
                                ' besides the 1 below. In the example, 10 remain at position 2;
                                ' after replacement 10 − 8 − 1 = 1 remains, the loop ends and "b"
                                ' is kept.
                                cntCells = cntCells - 8

                            End If
                        End If
                        cntCells = cntCells - 1

                        idxMojiCnt = idxMojiCnt + 1

                    Loop
                End With
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    '文字鏡文字を文字鏡番号に変換する
    '----------------------------------------------------------------------------------------------------
    Private Sub btMojikyoCharToNum_Click(sender As Object, e As EventArgs) Handles btMojikyoCharToNum.Click
        Try
            ExcelMojikyoCharToNum()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    '文字鏡文字を文字鏡番号に変換する
    '----------------------------------------------------------------------------------------------------
    Private Sub ExcelMojikyoCharToNum()
        Try
            Dim MJK As New Mojikyo()
            Dim rngSelect As Excel.Range = xlApp.Selection

            '----------------------------------------------------------------------------------------------------
            'MojikyoコードのChar 版(Ver 1.0.5 20151101 新規追加)
            '----------------------------------------------------------------------------------------------------
            Dim cntCells As Integer
            Dim tmpChars As String
            Dim fontMojikyoName As String

            For Each rngCell As Excel.Range In rngSelect
                With rngCell
                    ' The For bound is fixed from the original count, and each pass consumes
                    ' exactly one original character, even after tokens have lengthened the text.
                    cntCells = .Characters.Count
                    Dim idxCells As Integer = 0

                    'Mojikyo m4
                    For i = 0 To cntCells - 1
                        tmpChars = .Characters(idxCells + 1, 1).Text

                        fontMojikyoName = .Characters(idxCells + 1, 1).Font.Name.ToString()


                        ' IndexOf で "Mojikyo M" を検索して、先頭(0)にあれば変換する（見つかる位置を返し、無いときは-1を返す）
                        If fontMojikyoName.IndexOf("Mojikyo M") = 0 Then

                            ' An empty result means no number was found, and the character is left
                            ' untouched.
                            Dim strNoM4 As String = MJK.F_CharNumber(fontMojikyoName, tmpChars)

                            If strNoM4 <> "" Then
                                ' Writing a longer string into a one-character range inserts the
                                ' extra characters. The font of all nine positions is then set to
                                ' NumberFontName.
                                .Characters(idxCells + 1, 1).Text = "&M" + strNoM4 + ";"
                                .Characters(idxCells + 1, 9).Font.Name = NumberFontName
                                ' Skips the eight characters that were added. Together with the
                                ' increment below, this lands on the next original character when
                                ' the returned number is six characters long, which gives the same
                                ' nine-character token that ExcelMojikyoNumToChar reads.
                                idxCells = idxCells + 8
                            End If
                        End If


                        idxCells = idxCells + 1
                    Next
                End With
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    'Form1 起動
    '----------------------------------------------------------------------------------------------------
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' Runs before the buttons are set, so MojikyoFont is ready before any conversion can
            ' be triggered.
            InstalledMojikyoFontCheck()

            btExcelOpenFileDialog.Enabled = True
            btExcelSaveFileDialog.Enabled = False
            btAppClose.Enabled = True
            gbxConvert.Enabled = False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------------
    'インストールされている Mojikyo フォントを調べる
    '----------------------------------------------------------------------------------------------------
    Private Sub InstalledMojikyoFontCheck()
        Try
            Dim ifc As New InstalledFontCollection()
            Dim ff As FontFamily

            For Each ff In ifc.Families
                ' Requires the prefix at position 0, so names that only contain "Mojikyo M"
                ' further on are not collected.
                If ff.Name.IndexOf("Mojikyo M") = 0 Then
                    ' Each name is followed by a comma; two fonts A and B give "A,B,". Since
                    ' strMojikyoFonts is a field, this must run only once or names would repeat.
                    strMojikyoFonts = strMojikyoFonts + ff.Name + ","
                End If
            Next

            '20151101追加
            If strMojikyoFonts <> "" Then
                MojikyoFont = strMojikyoFonts.Split(","c)
            Else
                ' With no matching font, MojikyoFont stays Nothing and the user is only warned.
                MessageBox.Show("Mojikyoフォントがありません。", "Mojikyoフォント")
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
