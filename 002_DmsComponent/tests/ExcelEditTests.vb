''' <summary>
''' Runs clsExcelEdit against Book.xls in a temporary folder. The book is a text file in which each
''' "[Name]" line starts a sheet and each tab-separated line gives a row, a column and a value. The
''' constructor writes the folder and the file before each test, and Dispose deletes the folder
''' afterwards, so every test starts from the same book.
''' </summary>
Public Class ExcelEditTests
    Implements IDisposable

    Private ReadOnly Folda As String = Path.Combine(Path.GetTempPath(), "ExcelEditTests")
    Private ReadOnly edit As New clsExcelEdit

    Public Sub New()
        Directory.CreateDirectory(Folda)
        File.WriteAllText(Path.Combine(Folda, "Book.xls"), "[Data]" & vbLf & "1" & vbTab & "1" & vbTab & "Name" & vbLf &
                          "2" & vbTab & "1" & vbTab & "Tea" & vbLf & "2" & vbTab & "2" & vbTab & "120" & vbLf & "[Report]" & vbLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folda, True)
    End Sub

    <Fact>
    Public Sub BookIsOpenedEditedAndSaved()
        Dim app As Excel.Application = edit.Execute()
        Dim book As Excel.Workbook = edit.BookOpen(app, Folda, "Book.xls")
        Assert.True(app.Visible)
        ' A book that is already open is returned again by its file name, even when another folder
        ' is given.
        Assert.Same(book, edit.BookOpen(app, "elsewhere", "Book.xls"))
        Assert.Equal(New String() {"Data", "Report"}, edit.GetSheetName(book))
        Assert.Equal("Report", edit.SheetSelect(book, "Report").Name)
        ' Sheet names are matched with case, so "report" does not find Report.
        Assert.Null(edit.SheetSelect(book, "report"))

        Assert.Equal("Summary", edit.SheetsAdd(book, "Summary").Name)
        Assert.Null(edit.SheetsAdd(book, "Data"))
        Assert.True(edit.SheetsCopy(book, "Data", "Data2"))
        ' A1:B2 of Data lands on Report starting at row 3, column 2, as the saved text checks
        ' below show.
        Assert.True(edit.RangeCopy(book, "Data", "Report", "A1:B2", 3, 2))
        Assert.True(edit.RangeCopy(edit.SheetSelect(book, "Data"), edit.SheetSelect(book, "Summary"), "B2", 1, 1))
        Assert.False(edit.SheetsCopy(book, "Nothing", "Copy"))
        Assert.False(edit.RangeCopy(book, "Data", "Nothing", "A1", 1, 1))
        Assert.True(edit.BookSave(book, Folda, "Saved.xls"))

        Assert.Equal(New String() {"Summary", "Data2", "Data", "Report"}, edit.GetSheetName(edit.BookOpen(edit.Execute(), Folda, "Saved.xls")))
        Dim saved As String = File.ReadAllText(Path.Combine(Folda, "Saved.xls"))
        ' Summary holds B2 of Data, the 120, at row 1, column 1.
        Assert.Contains("[Summary]" & vbLf & "1" & vbTab & "1" & vbTab & "120", saved.Replace(vbCrLf, vbLf))
        Assert.Contains("[Report]" & vbLf & "3" & vbTab & "2" & vbTab & "Name" & vbLf & "4" & vbTab & "2" & vbTab & "Tea" & vbLf & "4" & vbTab & "3" & vbTab & "120", saved.Replace(vbCrLf, vbLf))
        Assert.Contains("[Data2]" & vbLf & "1" & vbTab & "1" & vbTab & "Name", saved.Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub MissingBookGivesNothing()
        Assert.Null(edit.BookOpen(edit.Execute(), Folda, "Missing.xls"))
    End Sub
End Class
