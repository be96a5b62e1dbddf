<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 as the program does and uses it as a person would: clicks its buttons, and answers each
''' dialog that opens with the next of the answers given, keeping the text of every message box.
''' A dialog that no answer was given for is cancelled, so no test hangs on it.
''' </summary>
Friend Class Ui
    Implements IDisposable

    Public ReadOnly Form As New Form1()
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private WithEvents answerTimer As New Timer With {.Interval = 50}

    Public Sub New()
        answerTimer.Start()
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Function Control(name As String) As Control
        Return Form.Controls.Find(name, True)(0)
    End Function

    Public Sub Click(name As String, ParamArray answersInTurn() As Action(Of Form))
        Array.ForEach(answersInTurn, AddressOf answers.Enqueue)
        CType(Control(name), Button).PerformClick()
        Application.DoEvents()
        Assert.Empty(answers)
    End Sub

    ''' <summary>An answer that presses the first of the dialog's buttons with one of these texts (Yes, No, Cancel, OK, Open, Save).</summary>
    Public Shared Function Press(ParamArray texts() As String) As Action(Of Form)
        Return Sub(dialog) AllControls(dialog).OfType(Of Button)().First(Function(b) texts.Contains(b.Text.Replace("&", ""))).PerformClick()
    End Function

    ''' <summary>An answer that types the file name into a file dialog and presses its Open or Save button.</summary>
    Public Shared Function ChooseFile(path As String) As Action(Of Form)
        Return Sub(dialog)
                   AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   Press("Open", "Save")(dialog)
               End Sub
    End Function

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c).Prepend(c))
    End Function

    Private Sub AnswerDialogs() Handles answerTimer.Tick
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot Form AndAlso f.Visible)
        If dialog Is Nothing Then Return
        Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(dialog)
        If text IsNot Nothing Then Messages.Add(CStr(text))
        If answers.Count > 0 Then
            answers.Dequeue()(dialog)
        Else
            Press("Cancel", "OK")(dialog)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerTimer.Dispose()
        Form.Dispose()
    End Sub
End Class
