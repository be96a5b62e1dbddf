' Stand-in for Microsoft Excel, which cannot run here: only the members of its automation library
' (Microsoft.Office.Interop.Excel) that Form1 calls. There is no Excel window; the books are real
' .xlsx/.xlsm files, read and written through ClosedXML, with a font for each character of a cell.

Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks()
    Public Property Visible As Boolean

    ''' <summary>The cells selected on the active sheet of the book opened last, as the book was saved; A1 where it saved none.</summary>
    Public ReadOnly Property Selection As Object
        Get
            Dim book As XLWorkbook = Workbooks.Items.Last().Book
            Dim sheet As IXLWorksheet = If(book.Worksheets.FirstOrDefault(Function(s) s.TabActive), book.Worksheet(1))
            Dim ranges As IXLRanges = If(sheet.SelectedRanges.Any(), sheet.SelectedRanges, sheet.Ranges("A1"))
            Return New Range(ranges.First().FirstCell(), ranges.CellsUsed().ToList())
        End Get
    End Property

    Public Sub Quit()
        For Each book In Workbooks.Items.ToList()
            book.Close(False)
        Next
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly Items As New List(Of Workbook)

    Public Function Open(Filename As String) As Workbook
        Dim book As New Workbook(Me, New XLWorkbook(Filename), Filename)
        Items.Add(book)
        Return book
    End Function
End Class

Public Class Workbook
    Private ReadOnly owner As Workbooks
    Friend ReadOnly Book As XLWorkbook
    Private path As String

    Friend Sub New(owner As Workbooks, book As XLWorkbook, path As String)
        Me.owner = owner
        Me.Book = book
        Me.path = path
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(path)
        End Get
    End Property

    Public Sub SaveAs(Filename As String)
        Book.SaveAs(Filename)
        path = Filename
    End Sub

    Public Sub Close(SaveChanges As Boolean)
        If SaveChanges Then Book.Save()
        Book.Dispose()
        owner.Items.Remove(Me)
    End Sub
End Class

Public Class Worksheet
End Class

Public Class Range
    Implements IEnumerable

    Private ReadOnly first As IXLCell
    Private ReadOnly cells As IEnumerable(Of IXLCell)

    Friend Sub New(first As IXLCell, cells As IEnumerable(Of IXLCell))
        Me.first = first
        Me.cells = cells
    End Sub

    ''' <summary>Characters of the first cell, from Start (1 for the first) for Length characters (to the end when left out).</summary>
    Public ReadOnly Property Characters(Optional Start As Integer = 1, Optional Length As Integer = Integer.MaxValue) As Characters
        Get
            Return New Characters(first, Start - 1, Length)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return cells.Select(Function(c) New Range(c, {c})).GetEnumerator()
    End Function
End Class

Public Class Characters
    Private ReadOnly cell As IXLCell
    Private ReadOnly start As Integer
    Private ReadOnly length As Integer

    Friend Sub New(cell As IXLCell, start As Integer, length As Integer)
        Me.cell = cell
        Me.start = start
        Me.length = length
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Slice(Read()).Count
        End Get
    End Property

    Public Property Text As String
        Get
            Return New String(Slice(Read()).Select(Function(c) c.Letter).ToArray())
        End Get
        Set(value As String)
            ' The new text takes the font of the first character it replaces, as in Excel.
            Dim chars = Read()
            Dim at As Integer = Math.Min(start, chars.Count)
            Dim font As String = If(at < chars.Count, chars(at).Font, cell.Style.Font.FontName)
            chars.RemoveRange(at, Slice(chars).Count)
            chars.InsertRange(at, value.Select(Function(c) (c, font)))
            Write(chars)
        End Set
    End Property

    Public ReadOnly Property Font As New Font(Me)

    Friend Property FontName As String
        Get
            Return Slice(Read())(0).Font
        End Get
        Set(value As String)
            Dim chars = Read()
            For i = start To start + Slice(chars).Count - 1
                chars(i) = (chars(i).Letter, value)
            Next
            Write(chars)
        End Set
    End Property

    Private Function Slice(chars As List(Of (Letter As Char, Font As String))) As List(Of (Letter As Char, Font As String))
        Return chars.Skip(start).Take(length).ToList()
    End Function

    ''' <summary>Each character of the cell with its font: the runs of a rich-text cell, else the cell's font.</summary>
    Private Function Read() As List(Of (Letter As Char, Font As String))
        Dim chars As New List(Of (Letter As Char, Font As String))
        If cell.HasRichText Then
            For Each run In cell.RichText
                chars.AddRange(run.Text.Select(Function(c) (c, run.FontName)))
            Next
        Else
            chars.AddRange(cell.GetString().Select(Function(c) (c, cell.Style.Font.FontName)))
        End If
        Return chars
    End Function

    Private Sub Write(chars As List(Of (Letter As Char, Font As String)))
        cell.Value = ""
        Dim i As Integer = 0
        Do While i < chars.Count
            Dim j As Integer = i
            Do While j < chars.Count AndAlso chars(j).Font = chars(i).Font
                j += 1
            Loop
            cell.RichText.AddText(New String(chars.Skip(i).Take(j - i).Select(Function(c) c.Letter).ToArray())).SetFontName(chars(i).Font)
            i = j
        Loop
    End Sub
End Class

Public Class Font
    Private ReadOnly characters As Characters

    Friend Sub New(characters As Characters)
        Me.characters = characters
    End Sub

    Public Property Name As String
        Get
            Return characters.FontName
        End Get
        Set(value As String)
            characters.FontName = value
        End Set
    End Property
End Class
