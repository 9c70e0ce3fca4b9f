''' <summary>
''' Drives Excel automation. Execute starts an Excel instance, and BookOpen makes it visible.
''' BookOpen returns an open workbook whose Name equals file, otherwise it opens folda combined with
''' file. BookSave saves the workbook under a new path. The sheet methods find sheets by name
''' through SheetSelect and walk Excel's 1-based collections. SheetsAdd refuses a name already in
''' use, and SheetsCopy renames the active copy. RangeCopy pastes a range at a row and column cell.
''' Errors are written to the console and return Nothing or False; RangeCopy returns False by
''' default.
''' </summary>
Public Class clsExcelEdit

    Public Function Execute() As Excel.Application

        Dim objExcelApp As Excel.Application

        Try
            'エクセルアプリケーションオブジェクトの生成
            objExcelApp = New Excel.ApplicationClass
            Return objExcelApp

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return Nothing
        End Try

    End Function

    Public Function BookOpen(ByVal objExcelApp As Excel.Application, ByVal folda As String, ByVal file As String) As Excel.Workbook

        Dim objBooks As Excel.Workbooks
        Dim objBook As Excel.Workbook
        Dim objDummy As Object
        Dim i As Integer

        Try
            objDummy = System.Reflection.Missing.Value

            If objExcelApp.Visible = False Then
                objExcelApp.Visible = True
            End If

            'ブックオブジェクトの生成
            objBooks = objExcelApp.Workbooks()
            For i = 1 To objBooks.Count
                If objBooks(i).Name = file Then
                    objBook = objBooks(i)
                    Return objBook
                End If
            Next
            objBook = objBooks.Open(System.IO.Path.Combine(folda, file), _
                                    objDummy, objDummy, objDummy, _
                                    objDummy, objDummy, objDummy, _
                                    objDummy, objDummy, objDummy, _
                                    objDummy, objDummy, objDummy, _
                                    objDummy, objDummy)
            Return objBook

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return Nothing
        End Try

    End Function

    Public Function BookSave(ByVal objBook As Excel.Workbook, ByVal folda As String, ByVal file As String) As Boolean

        Dim objDummy As Object

        Try
            objDummy = System.Reflection.Missing.Value

            'ワークブックの保存(名前を付けて保存)
            objBook.SaveAs(System.IO.Path.Combine(folda, file), _
                                objDummy, objDummy, objDummy, objDummy, _
                                objDummy, Excel.XlSaveAsAccessMode.xlNoChange, objDummy, objDummy, _
                                objDummy, objDummy, objDummy)


            Return True

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return False
        End Try

    End Function

    Public Function GetSheetName(ByVal objBook As Excel.Workbook) As String()
        '一覧表を得るクラス。

        Dim i As Integer
        Dim sName() As String

        Try
            ReDim sName(objBook.Sheets.Count - 1)

            For i = 1 To objBook.Sheets.Count
                sName(i - 1) = objBook.Sheets(i).Name
            Next

            Return sName

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return Nothing
        End Try

    End Function

    Public Function SheetSelect(ByVal objBook As Excel.Workbook, ByVal sName As String) As Excel.Worksheet

        Dim i As Integer

        Try
            For i = 1 To objBook.Sheets.Count
                If sName = objBook.Sheets(i).name Then
                    Return CType(objBook.Sheets(i), Excel.Worksheet)
                End If
            Next

            Return Nothing

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return Nothing
        End Try

    End Function

    Public Function SheetsAdd(ByVal objBook As Excel.Workbook, ByVal sName As String) As Excel.Worksheet

        Try
            'シートの追加
            If SheetSelect(objBook, sName) IsNot Nothing Then
                Return Nothing
            End If
            objBook.Sheets.Add()
            objBook.ActiveSheet.Name = sName
            Return CType(objBook.ActiveSheet, Excel.Worksheet)

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return Nothing
        End Try

    End Function

    Public Function SheetsCopy(ByVal objBook As Excel.Workbook, ByVal baseName As String, ByVal pasteName As String) As Boolean
        'ブック無駄データの挿入
        Try
            'シートのコピー
            If SheetSelect(objBook, baseName) Is Nothing Then Return False
            objBook.Sheets(baseName).Copy(objBook.Sheets(baseName))
            objBook.ActiveSheet.Name = pasteName
            Return True

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
            Return False
        End Try

    End Function

    Public Function RangeCopy(ByVal objBook As Excel.Workbook, ByVal baseName As String, ByVal pasteName As String, ByVal rangeString As String, ByVal RowNo As Integer, ByVal ColNo As Integer) As Boolean
        'ブック無駄データの挿入

        Try
            'シートのコピーその1(同一ブック)
            If SheetSelect(objBook, baseName) Is Nothing Then Return False
            If SheetSelect(objBook, pasteName) Is Nothing Then Return False
            Dim objBaseSheet As Excel.Worksheet = CType(objBook.Sheets(baseName), Excel.Worksheet)
            Dim objPasteSheet As Excel.Worksheet = CType(objBook.Sheets(pasteName), Excel.Worksheet)

            objBaseSheet.Range(rangeString).Copy()
            objPasteSheet.Paste(objPasteSheet.Cells(RowNo, ColNo))
            Return True

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
        End Try

    End Function

    Public Function RangeCopy(ByVal baseSheet As Excel.Worksheet, ByVal pasteSheet As Excel.Worksheet, ByVal rangeString As String, ByVal RowNo As Integer, ByVal ColNo As Integer) As Boolean
        'ブック無駄データの挿入
        Try
            'シートのコピーその1(同一ブック)
            baseSheet.Range(rangeString).Copy()
            pasteSheet.Paste(pasteSheet.Cells(RowNo, ColNo))
            Return True

        Catch e As Exception
            Console.WriteLine(e.Message)
            Console.WriteLine(e.StackTrace)
        End Try

    End Function


End Class
