' Plain stand-in for Excel, a host program that is not on these machines (and there is no COM):
' the members clsExcelEdit calls, keeping workbooks in memory. A book is saved in a small text form
' of this stand-in's own: a line "[sheet name]" for each sheet in order, then a line
' "row<TAB>column<TAB>value" for each of its non-empty cells.
Imports System.IO

Public Enum XlSaveAsAccessMode
    xlNoChange = 1
End Enum

Public Class Application
    Friend Clipboard As Object(,)
    Public Property Visible As Boolean
    Public ReadOnly Property Workbooks As New Workbooks(Me)
End Class

Public Class ApplicationClass
    Inherits Application
End Class

Public Class Workbooks
    Private ReadOnly App As Application
    Private ReadOnly Books As New List(Of Workbook)

    Friend Sub New(ByVal App As Application)
        Me.App = App
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Books.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Workbook
        Get
            Return Books(Index - 1)
        End Get
    End Property

    ''' <summary>Reads a book saved by SaveAs; a missing file throws.</summary>
    Public Function Open(ByVal Filename As String, ByVal UpdateLinks As Object, ByVal [ReadOnly] As Object, _
                         ByVal Format As Object, ByVal Password As Object, ByVal WriteResPassword As Object, _
                         ByVal IgnoreReadOnlyRecommended As Object, ByVal Origin As Object, ByVal Delimiter As Object, _
                         ByVal Editable As Object, ByVal Notify As Object, ByVal Converter As Object, _
                         ByVal AddToMru As Object, ByVal Local As Object, ByVal CorruptLoad As Object) As Workbook
        ' Only this stub's text form is read, and every argument but Filename is ignored, while
        ' Excel reads real workbook files and honours ReadOnly, Password and the rest.
        Dim Book As New Workbook(App, Path.GetFileName(Filename))
        Dim Sheet As Worksheet = Nothing
        For Each Line As String In File.ReadAllLines(Filename)
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                Sheet = New Worksheet(Book, Line.Substring(1, Line.Length - 2))
                Book.Sheets.List.Add(Sheet)
            ElseIf Line <> "" Then
                Dim Parts() As String = Line.Split(New Char() {ControlChars.Tab}, 3)
                Sheet.Cells(CInt(Parts(0)), CInt(Parts(1))).Value = Parts(2)
            End If
        Next
        If Book.Sheets.Count > 0 Then Book.ActiveSheet = Book.Sheets(1)
        Books.Add(Book)
        Return Book
    End Function
End Class

Public Class Workbook
    Friend ReadOnly App As Application
    Public Property Name As String
    Public ReadOnly Property Sheets As New Sheets(Me)
    Public Property ActiveSheet As Object

    Friend Sub New(ByVal App As Application, ByVal Name As String)
        Me.App = App
        Me.Name = Name
    End Sub

    Public Sub SaveAs(ByVal Filename As String, ByVal FileFormat As Object, ByVal Password As Object, _
                      ByVal WriteResPassword As Object, ByVal ReadOnlyRecommended As Object, ByVal CreateBackup As Object, _
                      ByVal AccessMode As XlSaveAsAccessMode, ByVal ConflictResolution As Object, ByVal AddToMru As Object, _
                      ByVal TextCodepage As Object, ByVal TextVisualLayout As Object, ByVal Local As Object)
        ' FileFormat, passwords and AccessMode are ignored here and only the text form is written,
        ' whereas Excel applies them.
        Dim Lines As New List(Of String)
        For Each Sheet As Worksheet In Sheets.List
            Lines.Add("[" & Sheet.Name & "]")
            For Each Cell As KeyValuePair(Of CellAddress, Object) In Sheet.Values
                Lines.Add(Cell.Key.Row & ControlChars.Tab & Cell.Key.Column & ControlChars.Tab & CStr(Cell.Value))
            Next
        Next
        File.WriteAllLines(Filename, Lines.ToArray())
        Name = Path.GetFileName(Filename)
    End Sub
End Class

Public Class Sheets
    Private ReadOnly Book As Workbook
    Friend ReadOnly List As New List(Of Worksheet)

    Friend Sub New(ByVal Book As Workbook)
        Me.Book = Book
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>A sheet by its 1-based position or by its name.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
        Get
            If TypeOf Index Is String Then
                ' A name no sheet holds gives Nothing here, whereas Excel raises a
                ' subscript-out-of-range error.
                Return List.Find(Function(Sheet) Sheet.Name = CStr(Index))
            End If
            Return List(CInt(Index) - 1)
        End Get
    End Property

    ''' <summary>Puts a new sheet with a fresh name before the active one, and activates it.</summary>
    Public Function Add() As Worksheet
        Dim No As Integer = List.Count + 1
        While Item("Sheet" & No) IsNot Nothing
            No += 1
        End While
        Return Insert(New Worksheet(Book, "Sheet" & No), CType(Book.ActiveSheet, Worksheet))
    End Function

    Friend Function Insert(ByVal Sheet As Worksheet, ByVal Before As Worksheet) As Worksheet
        Dim Index As Integer = List.IndexOf(Before)
        List.Insert(If(Index < 0, List.Count, Index), Sheet)
        Book.ActiveSheet = Sheet
        Return Sheet
    End Function
End Class

Friend Structure CellAddress
    Public Row As Integer
    Public Column As Integer
End Structure

Public Class Worksheet
    Friend ReadOnly Book As Workbook
    Private _Name As String
    Friend ReadOnly Values As New SortedDictionary(Of CellAddress, Object)(Comparer(Of CellAddress).Create( _
        Function(a, b) If(a.Row <> b.Row, a.Row.CompareTo(b.Row), a.Column.CompareTo(b.Column))))

    Friend Sub New(ByVal Book As Workbook, ByVal Name As String)
        Me.Book = Book
        _Name = Name
    End Sub

    ''' <summary>A name another sheet of the book holds is refused.</summary>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            Dim Other As Worksheet = Book.Sheets(Value)
            If Other IsNot Nothing AndAlso Other IsNot Me Then
                Throw New ArgumentException("A sheet named " & Value & " is already in the book.")
            End If
            _Name = Value
        End Set
    End Property

    ''' <summary>Puts a copy of this sheet before Before, named as Excel does, and activates it.</summary>
    Public Sub Copy(ByVal Before As Object)
        Dim No As Integer = 2
        While Book.Sheets(_Name & " (" & No & ")") IsNot Nothing
            No += 1
        End While
        Dim Sheet As New Worksheet(Book, _Name & " (" & No & ")")
        For Each Cell As KeyValuePair(Of CellAddress, Object) In Values
            Sheet.Values.Add(Cell.Key, Cell.Value)
        Next
        Book.Sheets.Insert(Sheet, CType(Before, Worksheet))
    End Sub

    ''' <summary>An address such as "A1" or "A1:C3".</summary>
    Public ReadOnly Property Range(ByVal Address As String) As Range
        Get
            Dim Corners() As String = Address.Split(":"c)
            Dim First As CellAddress = ToPoint(Corners(0))
            Dim Last As CellAddress = ToPoint(Corners(Corners.Length - 1))
            Return New Range(Me, First, Last)
        End Get
    End Property

    Public ReadOnly Property Cells(ByVal Row As Integer, ByVal Column As Integer) As Range
        Get
            Dim Cell As New CellAddress With {.Row = Row, .Column = Column}
            Return New Range(Me, Cell, Cell)
        End Get
    End Property

    ''' <summary>Writes the copied cells from the destination's top-left cell.</summary>
    Public Sub Paste(ByVal Destination As Object)
        Dim Target As Range = CType(Destination, Range)
        Dim Copied As Object(,) = Book.App.Clipboard
        For r As Integer = 0 To Copied.GetLength(0) - 1
            For c As Integer = 0 To Copied.GetLength(1) - 1
                Cells(Target.First.Row + r, Target.First.Column + c).Value = Copied(r, c)
            Next
        Next
    End Sub

    Private Shared Function ToPoint(ByVal Address As String) As CellAddress
        Dim Cell As New CellAddress
        For Each Letter As Char In Address.ToUpper()
            If Char.IsLetter(Letter) Then
                Cell.Column = Cell.Column * 26 + AscW(Letter) - AscW("A"c) + 1
            Else
                Cell.Row = Cell.Row * 10 + AscW(Letter) - AscW("0"c)
            End If
        Next
        Return Cell
    End Function
End Class

Public Class Range
    Private ReadOnly Sheet As Worksheet
    Friend ReadOnly First As CellAddress
    Private ReadOnly Last As CellAddress

    Friend Sub New(ByVal Sheet As Worksheet, ByVal First As CellAddress, ByVal Last As CellAddress)
        Me.Sheet = Sheet
        Me.First = First
        Me.Last = Last
    End Sub

    ''' <summary>The value of the range's top-left cell; Nothing empties it.</summary>
    Friend Property Value As Object
        Get
            ' Only the top-left cell is read, whereas in Excel a multi-cell range's Value is a
            ' two-dimensional array.
            Dim Found As Object = Nothing
            Sheet.Values.TryGetValue(First, Found)
            Return Found
        End Get
        Set(ByVal Value As Object)
            If Value Is Nothing OrElse CStr(Value) = "" Then
                Sheet.Values.Remove(First)
            Else
                Sheet.Values(First) = Value
            End If
        End Set
    End Property

    ''' <summary>Holds the range's cells on the stand-in's clipboard.</summary>
    Public Sub Copy()
        Dim Copied(Last.Row - First.Row, Last.Column - First.Column) As Object
        For r As Integer = 0 To Last.Row - First.Row
            For c As Integer = 0 To Last.Column - First.Column
                Copied(r, c) = Sheet.Cells(First.Row + r, First.Column + c).Value
            Next
        Next
        ' Values are kept on this Application only, without formats, whereas Excel copies to the
        ' system clipboard.
        Sheet.Book.App.Clipboard = Copied
    End Sub
End Class
