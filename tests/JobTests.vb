''' <summary>Each job of the window, on books that the tests make with ClosedXML and open through the file dialog.</summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own random folder under the temp path, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' Creating Ui shows Form1 and starts answering its dialogs.
    ''' </summary>
    Private ReadOnly ui As New Ui()

    ''' <summary>Saves a one-sheet book that fill has written, with A1:A3 selected, and returns its path.</summary>
    Private Function MakeBook(fill As Action(Of IXLWorksheet)) As String
        ' Every call writes the same file name, so a second call in one test overwrites the first
        ' book.
        Dim path As String = IO.Path.Combine(folder, "book.xlsx")
        Using book As New XLWorkbook()
            Dim sheet = book.AddWorksheet("Sheet1")
            fill(sheet)
            ' Application.Selection reads this saved selection, so only A1:A3 is converted and B1
            ' stays as typed.
            sheet.SelectedRanges.Add(sheet.Range("A1:A3"))
            book.SaveAs(path)
        End Using
        Return path
    End Function

    ''' <summary>Saves the open book through 閉じる, Yes and the Save As dialog, and gives each cell's text runs as "text@font|…".</summary>
    Private Function SaveAndRead(ParamArray addresses() As String) As String()
        Dim path As String = IO.Path.Combine(folder, "saved.xlsx")
        ' The answers come in turn: Yes to the save question, then the path typed into the Save As
        ' dialog.
        ui.Click("btExcelSaveFileDialog", Ui.Press("Yes"), Ui.ChooseFile(path))
        ' The saved copy is reopened with ClosedXML, so the assertions see what was written to
        ' disk.
        Using book As New XLWorkbook(path)
            Return addresses.Select(Function(a) Runs(book.Worksheet(1).Cell(a))).ToArray()
        End Using
    End Function

    Private Shared Function Runs(cell As IXLCell) As String
        ' A plain cell is reported as one run in the cell's font. A new ClosedXML book uses
        ' Calibri.
        If Not cell.HasRichText Then Return cell.GetString() & "@" & cell.Style.Font.FontName
        Return String.Join("|", cell.RichText.Select(Function(r) r.Text & "@" & r.FontName))
    End Function

    Private Sub AssertButtons(open As Boolean, close As Boolean, convert As Boolean)
        ' The order is Open, Close, Exit and the convert group, and Exit is expected to be enabled
        ' every time.
        Assert.Equal({open, close, True, convert}, {ui.Control("btExcelOpenFileDialog").Enabled, ui.Control("btExcelSaveFileDialog").Enabled, ui.Control("btAppClose").Enabled, ui.Control("gbxConvert").Enabled})
    End Sub

    <Fact>
    Sub StartOpensTheWindowWithOnlyOpenAndExit()
        Assert.True(ui.Form.Visible)
        Assert.Empty(ui.Messages)
        AssertButtons(open:=True, close:=False, convert:=False)
    End Sub

    <Fact>
    Sub ExitClosesTheWindow()
        ui.Click("btAppClose")
        Assert.True(ui.Form.IsDisposed)
    End Sub

    <Fact>
    Sub OpenShowsTheErrorOfAnotherKindOfFileThenOpensABook()
        Dim text As String = IO.Path.Combine(folder, "notes.txt")
        IO.File.WriteAllText(text, "&M004264;")
        ui.Click("btExcelOpenFileDialog", Ui.ChooseFile(text))
        ' Opening a text file shows one error message and leaves the buttons as they were at
        ' start.
        Assert.Single(ui.Messages)
        AssertButtons(open:=True, close:=False, convert:=False)

        ui.Click("btExcelOpenFileDialog", Ui.ChooseFile(MakeBook(Sub(s) s.Cell("A1").Value = "x")))
        ' The count is still one, so opening a real book adds no message.
        Assert.Single(ui.Messages)
        AssertButtons(open:=False, close:=True, convert:=True)
    End Sub

    <Fact>
    Sub CloseAsksToSaveAndCancelKeepsNoDropsYesSavesAs()
        Dim book As String = MakeBook(Sub(s) s.Cell("A1").Value = "x")
        ui.Click("btExcelOpenFileDialog", Ui.ChooseFile(book))

        ui.Click("btExcelSaveFileDialog", Ui.Press("Cancel"))
        ' Cancel keeps the book open and shows only the save question.
        Assert.Equal({"book.xlsx を保存しますか？"}, ui.Messages)
        AssertButtons(open:=False, close:=True, convert:=True)

        ui.Click("btExcelSaveFileDialog", Ui.Press("No"))
        AssertButtons(open:=True, close:=False, convert:=False)
        ' No closes the book without writing any file, so the folder still holds only book.xlsx.
        Assert.Equal({book}, IO.Directory.GetFiles(folder))

        ui.Click("btExcelOpenFileDialog", Ui.ChooseFile(book))
        Assert.Equal({"x@Calibri"}, SaveAndRead("A1"))
        AssertButtons(open:=True, close:=False, convert:=False)
        ' There are three messages, one save question for each click of the close button.
        Assert.Equal(3, ui.Messages.Count)
    End Sub

    <Fact>
    Sub NumbersToCharactersInTheSelectionWhereTheFontIsInstalled()
        ui.Click("btExcelOpenFileDialog", Ui.ChooseFile(MakeBook(Sub(s)
                                                                      s.Cell("A1").Value = "a&M004264;b"
                                                                      s.Cell("A2").Value = "&M004264;&M021123;"
                                                                      ' This number falls in font 101 + 118440 \ 5640 =
                                                                      ' 122. The test expects it to stay as text, which
                                                                      ' holds only where that font is not installed.
                                                                      s.Cell("A3").Value = "&M118441;"
                                                                      s.Cell("B1").Value = "&M004264;"
                                                                  End Sub)))
        ui.Click("btMojikyoNumToChar")
        Assert.Equal({"a@Calibri|濛@Mojikyo M101|b@Calibri", "濛@Mojikyo M101|溂@Mojikyo M104", "&M118441;@Calibri", "&M004264;@Calibri"},
                     SaveAndRead("A1", "A2", "A3", "B1"))
        ' The single message is the save question from SaveAndRead, so the conversion itself shows
        ' none.
        Assert.Single(ui.Messages)
    End Sub

    <Fact>
    Sub CharactersToNumbersInTheSelectionWhereTheFontIsMojikyo()
        ui.Click("btExcelOpenFileDialog", Ui.ChooseFile(MakeBook(Sub(s)
                                                                      Dim rich = s.Cell("A1").RichText
                                                                      rich.AddText("x")
                                                                      rich.AddText("濛").SetFontName("Mojikyo M101")
                                                                      rich.AddText("溂").SetFontName("Mojikyo M104")
                                                                      rich.AddText("濛")
                                                                  End Sub)))
        ui.Click("btMojikyoCharToNum")
        ' The two Mojikyo characters become numbers in one Century run. The last 濛 in Calibri is
        ' left alone because its font is not a Mojikyo font.
        Assert.Equal({"x@Calibri|&M004264;&M021123;@Century|濛@Calibri"}, SaveAndRead("A1"))
        Assert.Single(ui.Messages)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ui.Dispose()
        ' The true argument also removes the books that the test saved.
        IO.Directory.Delete(folder, True)
    End Sub
End Class
