''' <summary>
''' Runs FlexUndo over the Item table, whose rows start as Ann, Bob and Cid. Each edit goes between
''' BeginEdit and EndEdit, changes the rows and is logged as one numbered operation. Undo and Redo
''' each take an operation number. The log is kept in the file at LogPath, which Dispose deletes
''' after each test.
''' </summary>
Public Class FlexUndoTests
    Implements IDisposable

    Private ReadOnly dst As DataSet = NewSpiralData()
    Private ReadOnly tblItem As DataTable = dst.Tables("Item")

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(LogPath)
    End Sub

    ''' <summary>
    ''' Returns a new detached row with the given ID and name, SortID 9 and SpiralID 2, with the
    ''' values in the table's column order.
    ''' </summary>
    Private Function NewItem(ByVal ID As Integer, ByVal Name As String) As DataRow
        Dim row As DataRow = tblItem.NewRow
        row.ItemArray = New Object() {ID, 9, Name, 2}
        Return row
    End Function

    Private Function UndoWithDanAdded() As FlexUndo
        Dim undo As FlexUndo = NewUndo(dst)
        undo.BeginEdit("add")
        undo.AddRow("ItemID", NewItem(4, "Dan"))
        undo.EndEdit()
        Return undo
    End Function

    ''' <summary>
    ''' Sorted by ItemID, so the check does not depend on where a restored row lands in the table.
    ''' </summary>
    Private Function Names() As String()
        Return tblItem.Select(Nothing, "ItemID").Select(Function(r) CStr(r("ItemName"))).ToArray()
    End Function

    <Fact>
    Public Sub EditsApplyAndUndoRedoStepThroughThem()
        Dim undo As FlexUndo = UndoWithDanAdded()
        undo.BeginEdit("modify")
        Dim renamed As DataRow = NewItem(1, "Amy")
        renamed("SpiralID") = 3
        ' The first row is replaced by Amy under SpiralID 3.
        undo.EditRow("ItemID", tblItem.Select("ItemID = 1")(0), renamed)
        undo.EndEdit()
        undo.BeginEdit("delete")
        undo.DeleteRow("ItemID", tblItem.Select("ItemID = 2")(0))
        undo.EndEdit()
        Assert.Equal(New String() {"Amy", "Cid", "Dan"}, Names())
        Assert.Equal(New String() {"add", "modify", "delete"}, undo.GetOperation().Select(Function(r) CStr(r("OperationTitle"))).ToArray())

        ' With three operations logged, the next undo is number 3. Each undo lowers this by one
        ' and leaves that number for Redo, which then counts up again.
        Assert.Equal(3, undo.GetUndoNo())
        Assert.Equal(0, undo.Undo(3))
        Assert.Equal(New String() {"Amy", "Bob", "Cid", "Dan"}, Names())
        Assert.Equal(2, undo.GetUndoNo())
        undo.Undo(2)
        Assert.Equal(1, undo.GetUndoNo())
        undo.Undo(1)
        Assert.Equal(New String() {"Ann", "Bob", "Cid"}, Names())

        Assert.Equal(1, undo.GetRedoNo())
        undo.Redo(1)
        Assert.Equal(2, undo.GetRedoNo())
        undo.Redo(2)
        Assert.Equal(3, undo.GetRedoNo())
        undo.Redo(3)
        Assert.Equal(New String() {"Amy", "Cid", "Dan"}, Names())

        undo.OperationClear()
        Assert.Empty(undo.GetOperation())
    End Sub

    <Fact>
    Public Sub EditsOutsideBeginEditAreDroppedAndBeginEditOnAnOpenOneStartsAnother()
        Dim undo As FlexUndo = NewUndo(dst)
        ' Outside BeginEdit the row is neither added nor logged.
        undo.AddRow("ItemID", NewItem(4, "Dan"))
        Assert.Equal(3, tblItem.Rows.Count)
        Assert.Empty(undo.GetOperation())

        undo.BeginEdit("open")
        ' The second BeginEdit starts a new operation, and the add is applied and titled with its
        ' name.
        undo.BeginEdit("add")
        undo.AddRow("ItemID", NewItem(4, "Dan"))
        undo.EndEdit()
        Assert.Equal(4, tblItem.Rows.Count)
        Assert.Equal("add", undo.GetOperation().Last()("OperationTitle"))
    End Sub

    <Fact>
    Public Sub TheSavedLogIsReplayedByTheNextFlexUndoUntilMarkedSaved()
        Dim undo As FlexUndo = UndoWithDanAdded()
        Assert.True(File.Exists(LogPath))
        ' The log does not hold the row's text in plain form.
        Assert.DoesNotContain("Dan", File.ReadAllText(LogPath))

        Dim reopened As DataSet = NewSpiralData()
        ' A new FlexUndo over fresh data finds the logged operation as lost data and can apply it
        ' again.
        Dim recovery As New FlexUndo(reopened)
        Assert.Single(recovery.GetLostData())
        recovery.RecoveryLostData()
        Assert.Single(reopened.Tables("Item").Select("ItemName = 'Dan'"))

        ' After MainSystemSaved, a later FlexUndo finds nothing lost, though the operation stays
        ' in the log.
        recovery.MainSystemSaved()
        Assert.Empty(New FlexUndo(NewSpiralData()).GetLostData())
        Assert.Single(New FlexUndo(NewSpiralData()).GetOperation())
    End Sub

    <Fact>
    Public Sub MainSystemSavedClearsTheLogWithClearOnSave()
        Dim undo As FlexUndo = UndoWithDanAdded()
        ' With ClearOnSave set, MainSystemSaved empties the log on disk as well.
        undo.ClearOnSave = True
        undo.MainSystemSaved()
        Assert.Empty(undo.GetOperation())
        Assert.Empty(New FlexUndo(NewSpiralData()).GetOperation())

        ' The counters start again too, so the next edit is recovered and undone.
        undo.BeginEdit("add")
        undo.AddRow("ItemID", NewItem(5, "Eve"))
        undo.EndEdit()
        Dim reopened As DataSet = NewSpiralData()
        Call New FlexUndo(reopened).RecoveryLostData()
        Assert.Single(reopened.Tables("Item").Select("ItemName = 'Eve'"))
        undo.Undo(undo.GetUndoNo())
        Assert.Equal(New String() {"Ann", "Bob", "Cid", "Dan"}, Names())
    End Sub
End Class
