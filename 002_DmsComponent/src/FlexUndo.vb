Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml

''' <summary>
''' Keeps an undo/redo history of edits to MasterDataSet in three linked tables: Operation has one
''' row per BeginEdit, OperationRecord has one row per changed master row (linked by
''' Operation_Follow_ID), and OperationItem has one row per column with its Before and After values
''' (linked by OperationRecord_Follow_ID). The whole history is encrypted to a file on EndEdit and
''' on MainSystemSaved.
''' </summary>
Public Class FlexUndo

    ''' <summary>
    ''' Holds the history tables built in the constructor; it is written and read as a single XML
    ''' document.
    ''' </summary>
    Private dstFlexUndo As DataSet
    ''' <summary>
    ''' Number of the latest BeginEdit; it is reloaded by LoadUndoData and copied into
    ''' Operation_Follow_ID of each record.
    ''' </summary>
    Private OperationNo As Integer
    ''' <summary>
    ''' Undo/redo cursor, moved by GetUndoNo and GetRedoNo and kept between 0 and OperationNo.
    ''' </summary>
    Private TargetOpeNo As Integer
    Private StepCount As Integer
    ''' <summary>
    ''' True between BeginEdit and EndEdit; EditRow, AddRow and DeleteRow return at once when it is
    ''' False, so nothing is recorded or applied to the master outside an operation.
    ''' </summary>
    Private OperationFlg As Boolean
    ''' <summary>
    ''' bytIV and bytKey are used by both WriteXmlSecurity and ReadXmlSecurity, so a file decrypts
    ''' only with the values it was written with.
    ''' </summary>
    Private bytIV() As Byte = New Byte(15) {}
    Private bytKey() As Byte = New Byte(15) {}


    ''' <summary>
    ''' Values stored in EditType; UndoStart and RedoStart select their action by comparing against
    ''' them.
    ''' </summary>
    Private Const modify As String = "modify"
    Private Const add As String = "add"
    Private Const delete As String = "delete"

    ''' <summary>
    ''' Data being edited; history rows name its tables by TableName, so recorded rows must come
    ''' from tables whose names exist here.
    ''' </summary>
    Public Property MasterDataSet() As DataSet

    ''' <summary>
    ''' When True, MainSystemSaved discards the whole history instead of marking it saved.
    ''' </summary>
    Public Property ClearOnSave() As Boolean = False
    Public Property RecordByStep() As Integer = 1

    ''' <summary>
    ''' Resolved under Application.StartupPath; if the folder is missing, opening the stream fails
    ''' and WriteXmlSecurity only logs the error.
    ''' </summary>
    Private Const SettingFile As String = "SettingFile\OpeRecord.dms"

#Region "コンストラクタ"
    ''' <summary>
    ''' The schema is built first because OperationClear and LoadUndoData both address the tables by
    ''' name; clearing before loading leaves only the file's rows and resets the counters.
    ''' </summary>
    Public Sub New(ByVal dst As DataSet)
        Dim TableName As String

        MasterDataSet = dst

        'DataSet生成
        dstFlexUndo = New DataSet

        TableName = "Operation"
        dstFlexUndo.Tables.Add(TableName)
        AddColumn(TableName, "OperationID", GetType(Integer))
        AddColumn(TableName, "OperationNo", GetType(Integer))
        AddColumn(TableName, "OperationTitle", GetType(String))
        AddColumn(TableName, "FlgUndo", GetType(Boolean))
        AddColumn(TableName, "FlleSave", GetType(Boolean))

        TableName = "OperationRecord"
        dstFlexUndo.Tables.Add(TableName)
        AddColumn(TableName, "OperationRecordID", GetType(Integer))
        AddColumn(TableName, "EditType", GetType(String))
        AddColumn(TableName, "TableName", GetType(String))
        AddColumn(TableName, "TableIDName", GetType(String))
        AddColumn(TableName, "TableID", GetType(String))
        AddColumn(TableName, "Operation_Follow_ID", GetType(Integer))

        TableName = "OperationItem"
        dstFlexUndo.Tables.Add(TableName)
        AddColumn(TableName, "OperationItemID", GetType(Integer))
        AddColumn(TableName, "ColumnName", GetType(String))
        ' Before and After get no explicit type, so Columns.Add gives them String type; values are
        ' kept as text and converted again when assigned back to a master column.
        AddColumn(TableName, "Before")
        AddColumn(TableName, "After")
        AddColumn(TableName, "OperationRecord_Follow_ID", GetType(Integer))

        OperationClear()

        LoadUndoData()

    End Sub
#End Region

#Region "面倒なAddColumnを１行に"
    ''' <summary>
    ''' Columns.Add with only a name creates a String column; the type is changed only when
    ''' ColumnType is given.
    ''' </summary>
    Private Sub AddColumn(ByVal TableName As String, ByVal ColumnName As String, Optional ByVal ColumnType As System.Type = Nothing)
        dstFlexUndo.Tables(TableName).Columns.Add(ColumnName)
        If Not ColumnType Is Nothing Then
            dstFlexUndo.Tables(TableName).Columns(ColumnName).DataType = ColumnType
        End If
    End Sub
#End Region

#Region "Operation 一連の動作の開始"
    '一連の動作の開始
    Public Sub BeginEdit(ByVal OperationTitle As String)
        ' An operation still open is closed, and a new one starts.
        OperationFlg = True
        ' The cursor jumps to the new operation, so the next GetUndoNo returns it; operations
        ' undone earlier keep their rows and FlgUndo flags.
        OperationNo += 1
        TargetOpeNo = OperationNo

        Dim rRow As DataRow
        rRow = dstFlexUndo.Tables("Operation").NewRow
        ' OperationID comes from GetNewID while OperationNo comes from the counter; after
        ' OperationClear both start at 1 and rise by one per call, and records rely on this
        ' because they store OperationNo but are looked up by OperationID.
        rRow("OperationID") = GetNewID("Operation", "OperationID")
        rRow("OperationNo") = OperationNo
        rRow("OperationTitle") = OperationTitle
        rRow("FlgUndo") = False
        ' FlleSave False means MainSystemSaved has not yet covered the operation, which
        ' GetLostData and RecoveryLostData select on.
        rRow("FlleSave") = False
        dstFlexUndo.Tables("Operation").Rows.Add(rRow)

    End Sub
#End Region

#Region "Operation Clear( データのCLEAR )"
    ''' <summary>
    ''' Empties the in-memory history only; the file keeps its old content until the next
    ''' SaveUndoData.
    ''' </summary>
    Public Sub OperationClear()
        dstFlexUndo.Tables("Operation").Clear()
        dstFlexUndo.Tables("OperationRecord").Clear()
        dstFlexUndo.Tables("OperationItem").Clear()
        OperationNo = 0
        TargetOpeNo = 0
        OperationFlg = False

    End Sub
#End Region

#Region "一連の動作の終了"
    '一連の動作の終了
    Public Sub EndEdit()
        ' Every finished operation rewrites the whole history file before recording is switched
        ' off.
        SaveUndoData()
        OperationFlg = False
    End Sub
#End Region

#Region "Operationデータを返す"
    'Operationデータを返す
    Public Function GetOperation() As DataRow()
        ' Includes undone operations; the caller tells them apart by FlgUndo.
        Return dstFlexUndo.Tables("Operation").Select(Nothing, "OperationID")
    End Function
#End Region

#Region "TableIDを自動生成"
    ''' <summary>
    ''' Takes the largest existing ID plus one, e.g. IDs 1, 2 and 5 give 6, and an empty table gives
    ''' 1; each call sorts the whole table.
    ''' </summary>
    Private Function GetNewID(ByVal TableName As String, ByVal IDName As String) As Integer
        Dim rRows() As DataRow
        rRows = dstFlexUndo.Tables(TableName).Select(Nothing, IDName & " DESC")
        If rRows.Length = 0 Then
            Return 1
        End If

        Return rRows(0)(IDName) + 1

    End Function
#End Region

#Region "Before行、After行を渡して、Operation情報に書き込む処理"
    '行の修正
    Public Sub EditRow(ByVal TableIDName As String, ByVal BeforeRow As DataRow, ByVal AfterRow As DataRow)
        ' The case is chosen by which row is missing: no BeforeRow means an add, no AfterRow means
        ' a delete, both present means a modify, and both missing does nothing.
        If Not OperationFlg Then
            Exit Sub
        End If

        If BeforeRow Is Nothing And AfterRow Is Nothing Then
            Exit Sub
        End If

        If BeforeRow Is Nothing Then
            AddRow(TableIDName, AfterRow)
            Exit Sub
        End If

        If AfterRow Is Nothing Then
            DeleteRow(TableIDName, BeforeRow)
            Exit Sub
        End If

        ' TableID is read from BeforeRow's key column and stored as a string; TableName is taken
        ' from BeforeRow's own table and must match a table in MasterDataSet.
        Dim rRow As DataRow = dstFlexUndo.Tables("OperationRecord").NewRow
        Dim OperationRecordID As Integer = GetNewID("OperationRecord", "OperationRecordID")
        rRow("OperationRecordID") = OperationRecordID
        rRow("EditType") = modify
        rRow("TableName") = BeforeRow.Table.TableName
        rRow("TableIDName") = TableIDName
        rRow("TableID") = BeforeRow(TableIDName)
        ' OperationNo, not OperationID, is stored here; Undo and RedoBase match it against
        ' OperationID.
        rRow("Operation_Follow_ID") = OperationNo
        dstFlexUndo.Tables("OperationRecord").Rows.Add(rRow)

        ' RecordItem both stores the column values and applies the change to MasterDataSet.
        RecordItem(OperationRecordID, BeforeRow, AfterRow)

    End Sub
#End Region

#Region "OperationRecordへの追加"
    ''' <summary>
    ''' Records an add keyed by AfterRow's key column; RecordItem then inserts a new row into the
    ''' master table of the same name.
    ''' </summary>
    Public Sub AddRow(ByVal TableIDName As String, ByVal AfterRow As DataRow)
        If Not OperationFlg Then
            Exit Sub
        End If

        If AfterRow Is Nothing Then
            Exit Sub
        End If

        Dim rRow As DataRow = dstFlexUndo.Tables("OperationRecord").NewRow
        Dim OperationRecordID As Integer = GetNewID("OperationRecord", "OperationRecordID")
        rRow("OperationRecordID") = OperationRecordID
        rRow("EditType") = add
        rRow("TableName") = AfterRow.Table.TableName
        rRow("TableIDName") = TableIDName
        rRow("TableID") = AfterRow(TableIDName)
        rRow("Operation_Follow_ID") = OperationNo
        dstFlexUndo.Tables("OperationRecord").Rows.Add(rRow)

        RecordItem(OperationRecordID, Nothing, AfterRow)

    End Sub
#End Region

#Region "OperationRecordへの削除信号の記録"
    ''' <summary>
    ''' Records a delete; RecordItem calls Delete on BeforeRow itself, so BeforeRow is expected to
    ''' be the row held in MasterDataSet.
    ''' </summary>
    Public Sub DeleteRow(ByVal TableIDName As String, ByVal BeforeRow As DataRow)
        If Not OperationFlg Then
            Exit Sub
        End If

        If BeforeRow Is Nothing Then
            Exit Sub
        End If

        Dim rRow As DataRow = dstFlexUndo.Tables("OperationRecord").NewRow
        Dim OperationRecordID As Integer = GetNewID("OperationRecord", "OperationRecordID")
        rRow("OperationRecordID") = OperationRecordID
        rRow("EditType") = delete
        rRow("TableName") = BeforeRow.Table.TableName
        rRow("TableIDName") = TableIDName
        rRow("TableID") = BeforeRow(TableIDName)
        rRow("Operation_Follow_ID") = OperationNo
        dstFlexUndo.Tables("OperationRecord").Rows.Add(rRow)

        RecordItem(OperationRecordID, BeforeRow, Nothing)

    End Sub
#End Region

#Region "OperationItemへ列単位の情報の記録"
    '列単位の情報の記録
    Public Sub RecordItem(ByVal RecordID As Integer, ByVal BeforeRow As DataRow, ByVal AfterRow As DataRow)
        Dim ColumnName As String
        Dim rRow As DataRow
        Dim ItemID As Integer

        ' The branch is chosen by which row is Nothing; if both are Nothing, the first branch
        ' dereferences AfterRow and throws, which EditRow prevents by its own check.
        If BeforeRow Is Nothing Then

            ' One item per column of AfterRow, with Before left as Nothing, so an undo can remove
            ' the row and a redo can rebuild it from After.
            For i As Integer = 0 To AfterRow.Table.Columns.Count - 1

                ColumnName = AfterRow.Table.Columns(i).ColumnName

                rRow = dstFlexUndo.Tables("OperationItem").NewRow
                ItemID = GetNewID("OperationItem", "OperationItemID")
                rRow("OperationItemID") = ItemID
                rRow("ColumnName") = ColumnName
                rRow("Before") = Nothing
                rRow("After") = AfterRow(ColumnName)
                rRow("OperationRecord_Follow_ID") = RecordID
                dstFlexUndo.Tables("OperationItem").Rows.Add(rRow)

            Next

            '行の追加
            BeforeRow = MasterDataSet.Tables(AfterRow.Table.TableName).NewRow
            ' A fresh row from the master table is passed with AfterRow to CopyDataRow and then
            ' added, so AfterRow itself is never inserted into MasterDataSet.
            StdFunction.Dataset.CopyDataRow(BeforeRow, AfterRow)
            MasterDataSet.Tables(AfterRow.Table.TableName).Rows.Add(BeforeRow)

        ElseIf AfterRow Is Nothing Then

            ' One item per column of BeforeRow, with After left as Nothing, so an undo can rebuild
            ' the deleted row.
            For i As Integer = 0 To BeforeRow.Table.Columns.Count - 1

                ColumnName = BeforeRow.Table.Columns(i).ColumnName

                rRow = dstFlexUndo.Tables("OperationItem").NewRow
                ItemID = GetNewID("OperationItem", "OperationItemID")
                rRow("OperationItemID") = ItemID
                rRow("ColumnName") = ColumnName
                rRow("Before") = BeforeRow(ColumnName)
                rRow("After") = Nothing
                rRow("OperationRecord_Follow_ID") = RecordID
                dstFlexUndo.Tables("OperationItem").Rows.Add(rRow)

            Next

            '行の削除
            BeforeRow.Delete()
        Else

            ' The column count comes from BeforeRow but names come from AfterRow by position, so
            ' both rows need the same columns in the same order, or BeforeRow(ColumnName) throws.
            For i As Integer = 0 To BeforeRow.Table.Columns.Count - 1

                ColumnName = AfterRow.Table.Columns(i).ColumnName

                rRow = dstFlexUndo.Tables("OperationItem").NewRow
                ItemID = GetNewID("OperationItem", "OperationItemID")
                rRow("OperationItemID") = ItemID
                rRow("ColumnName") = ColumnName
                rRow("Before") = BeforeRow(ColumnName)
                rRow("After") = AfterRow(ColumnName)
                rRow("OperationRecord_Follow_ID") = RecordID
                dstFlexUndo.Tables("OperationItem").Rows.Add(rRow)

            Next

            '行の修正
            StdFunction.Dataset.CopyDataRow(BeforeRow, AfterRow)

        End If

    End Sub
#End Region

#Region "GetUndoNo"
    ''' <summary>
    ''' Steps the cursor back and returns the operation to undo, e.g. with OperationNo 3 the calls
    ''' return 3, 2, 1, and then 1 again with the cursor held at 0.
    ''' </summary>
    Public Function GetUndoNo() As Integer
        TargetOpeNo -= 1
        If TargetOpeNo < 0 Then
            TargetOpeNo = 0
        End If

        ' A repeated 1 is harmless because Undo returns at once for an operation already flagged
        ' FlgUndo.
        Return TargetOpeNo + 1
    End Function
#End Region

#Region "GetRedoNo"
    ''' <summary>
    ''' Steps the cursor forward, capped at OperationNo, e.g. from 0 it returns 1; at the cap it
    ''' keeps returning OperationNo, which Redo treats as nothing to do.
    ''' </summary>
    Public Function GetRedoNo() As Integer
        TargetOpeNo += 1
        If OperationNo < TargetOpeNo Then
            TargetOpeNo = OperationNo
        End If

        Return TargetOpeNo
    End Function
#End Region

#Region "Undo Start"
    ''' <summary>
    ''' The parameter shadows the field, so the lookup uses the number passed in, normally from
    ''' GetUndoNo.
    ''' </summary>
    Public Function Undo(ByVal OperationNo As Integer) As Integer
        Dim rOperationRows As DataRow()
        Dim rOperationRecordRows As DataRow()
        Dim rOperationRow As DataRow
        Dim rOperationRecordRow As DataRow
        Dim Filter As String
        Dim Status As Integer
        Dim IntegrityStatus As Integer

        Filter = "OperationNo = " & OperationNo
        rOperationRows = dstFlexUndo.Tables("Operation").Select(Filter)
        If rOperationRows.Length = 0 Then
            Return NotFound
        End If

        rOperationRow = rOperationRows(0)

        '最後の動作じゃなければ動作しない
        If rOperationRow("FlgUndo") = True Then
            ' An operation already undone returns success without touching the master.
            Return Excellence
        End If

        ' Records are found by OperationID, relying on it equalling the OperationNo stored in
        ' Operation_Follow_ID.
        Filter = "Operation_Follow_ID = " & rOperationRow("OperationID")
        rOperationRecordRows = dstFlexUndo.Tables("OperationRecord").Select(Filter)

        ' An operation with no records returns NotFound and its FlgUndo stays False.
        If rOperationRecordRows.Length = 0 Then
            Return NotFound
        End If

        Status = Excellence

        ' Every record is attempted; the result is the first status other than Excellence, or
        ' Excellence if all succeed.
        For Each rOperationRecordRow In rOperationRecordRows

            IntegrityStatus = UndoStart(rOperationRecordRow)
            If Status = Excellence And Not IntegrityStatus = Excellence Then
                Status = IntegrityStatus
            End If

        Next

        ' The operation is flagged undone even when some records failed, so a later Undo of it
        ' does nothing and only Redo can act on it.
        rOperationRow("FlgUndo") = True

        Return Status
    End Function
#End Region

#Region "UndoStart"
    ''' <summary>
    ''' Reverses one record on MasterDataSet: a modify restores Before values, an add deletes the
    ''' row, and a delete rebuilds it.
    ''' </summary>
    Private Function UndoStart(ByVal rRow As DataRow) As Integer
        Dim Status As Integer
        Dim Filter As String
        Dim rOperationItemRows() As DataRow
        Dim rOperationItemRow As DataRow
        Dim rMasterRow As DataRow
        Dim MasterFilter As String
        Dim rMasterRows() As DataRow
        Dim AddFilter As String
        Dim rAddRows() As DataRow
        Dim rAddRow As DataRow
        Dim DeleteFilter As String
        Dim rDeleteRows() As DataRow

        Try

            Select Case rRow("EditType")
                Case modify
                    'マスタデータを検索する
                    MasterFilter = rRow("TableIDName") & " = " & rRow("TableID")
                    ' The key value is joined into the filter without quotes, so the expression
                    ' matches as written only for numeric keys.
                    rMasterRows = MasterDataSet.Tables(rRow("TableName")).Select(MasterFilter)
                    If rMasterRows.Length = 0 Then
                        Return NotFound
                    End If

                    '全ての要素の情報を書き換える
                    Filter = "OperationRecord_Follow_ID = " & rRow("OperationRecordID")
                    rOperationItemRows = dstFlexUndo.Tables("OperationItem").Select(Filter)

                    For Each rOperationItemRow In rOperationItemRows
                        ' Each recorded column gets its Before value, converted from the stored
                        ' text to the master column's type.
                        rMasterRows(0)(rOperationItemRow("ColumnName")) = rOperationItemRow("Before")
                    Next

                    Status = Excellence

                    '成功
                Case add
                    MasterFilter = rRow("TableIDName") & " = " & rRow("TableID")
                    rMasterRows = MasterDataSet.Tables(rRow("TableName")).Select(MasterFilter)

                    If rMasterRows.Length = 0 Then
                        Return NotFound
                    End If
                    ' Delete marks the row as Deleted; Select's default view skips such rows, so a
                    ' later redo of the add does not see it as a duplicate.
                    rMasterRows(0).Delete()

                    Status = Excellence

                    '成功
                Case delete

                    DeleteFilter = rRow("TableIDName") & " = " & rRow("TableID")
                    rDeleteRows = MasterDataSet.Tables(rRow("TableName")).Select(DeleteFilter)
                    ' A live row with the same key means the deleted row cannot be restored,
                    ' reported as Overlap.
                    If rDeleteRows.Length > 0 Then
                        Return Overlap
                    End If

                    '全ての要素の情報を書き換える
                    AddFilter = "OperationRecord_Follow_ID = " & rRow("OperationRecordID")
                    rAddRows = dstFlexUndo.Tables("OperationItem").Select(AddFilter)

                    ' The row is rebuilt only from the recorded Before values; columns with no
                    ' item keep the table defaults.
                    rMasterRow = MasterDataSet.Tables(rRow("TableName")).NewRow

                    For Each rAddRow In rAddRows
                        rMasterRow(rAddRow("ColumnName")) = rAddRow("Before")
                    Next

                    MasterDataSet.Tables(rRow("TableName")).Rows.Add(rMasterRow)

                    '成功
                    Return Excellence

            End Select

        Catch ex As Exception
            ' An exception is only logged, and the method then returns whatever Status holds.
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)

        End Try

        Return Status

    End Function
#End Region

#Region "Redo Start"
    ''' <summary>
    ''' Normally called with the number from GetRedoNo.
    ''' </summary>
    Public Function Redo(ByVal OperationNo As Integer) As Integer
        Dim rOperationRows() As DataRow
        Dim rOperationRow As DataRow
        Dim Filter As String

        Filter = "OperationNo = " & OperationNo
        rOperationRows = dstFlexUndo.Tables("Operation").Select(Filter)
        If rOperationRows.Length = 0 Then
            Return NotFound
        End If

        rOperationRow = rOperationRows(0)

        ' An operation that was never undone has nothing to redo, so the method reports success.
        If rOperationRow("FlgUndo") = False Then
            Return Excellence
        End If

        Return RedoBase(rOperationRow)

    End Function
#End Region

    ''' <summary>
    ''' Shared by Redo and RecoveryLostData; it does not check FlgUndo, so every record is replayed
    ''' with its After values and the operation ends marked as not undone.
    ''' </summary>
    Private Function RedoBase(ByVal RedoRow As DataRow) As Integer
        Dim Filter As String
        Dim rRows() As DataRow
        Dim rRow As DataRow
        Dim Status As Integer
        Dim IntegrityStatus As Integer
        Filter = "Operation_Follow_ID = " & RedoRow("OperationID")
        rRows = dstFlexUndo.Tables("OperationRecord").Select(Filter)
        If rRows.Length = 0 Then
            Return NotFound
        End If

        Status = Excellence

        For Each rRow In rRows

            IntegrityStatus = RedoStart(rRow)
            If Status = Excellence And Not IntegrityStatus = Excellence Then
                Status = IntegrityStatus
            End If

        Next

        ' Cleared even when some records failed, the same way Undo sets it.
        RedoRow("FlgUndo") = False

        Return Status

    End Function

#Region "ReDoStart"
    ''' <summary>
    ''' Reapplies one record: a modify writes After values, an add rebuilds the row from After, and
    ''' a delete removes the row again.
    ''' </summary>
    Private Function RedoStart(ByVal rRow As DataRow) As Integer
        Dim Filter As String
        Dim rOperationItemRows() As DataRow
        Dim rMasterRows() As DataRow
        Dim rOperationItemRow As DataRow
        Dim rMasterRow As DataRow
        Dim AddFilter As String
        Dim rAddRows() As DataRow
        Dim rAddRow As DataRow
        Dim DeleteFilter As String
        Dim rDeleteRows() As DataRow

        Try

            Select Case rRow("EditType")
                Case modify
                    'マスタデータを検索する
                    Filter = rRow("TableIDName") & " = " & rRow("TableID")
                    rMasterRows = MasterDataSet.Tables(rRow("TableName")).Select(Filter)
                    If rMasterRows.Length = 0 Then
                        Return NotFound
                    End If

                    '全ての要素の情報を書き換える
                    Filter = "OperationRecord_Follow_ID = " & rRow("OperationRecordID")
                    rOperationItemRows = dstFlexUndo.Tables("OperationItem").Select(Filter)

                    For Each rOperationItemRow In rOperationItemRows
                        rMasterRows(0)(rOperationItemRow("ColumnName")) = rOperationItemRow("After")
                    Next

                    '成功
                    Return Excellence

                Case add

                    AddFilter = rRow("TableIDName") & " = " & rRow("TableID")
                    rAddRows = MasterDataSet.Tables(rRow("TableName")).Select(AddFilter)
                    ' A live row with the key already present blocks the re-add and returns
                    ' Overlap.
                    If rAddRows.Length > 0 Then
                        Return Overlap
                    End If

                    '全ての要素の情報を書き換える
                    AddFilter = "OperationRecord_Follow_ID = " & rRow("OperationRecordID")
                    rAddRows = dstFlexUndo.Tables("OperationItem").Select(AddFilter)

                    rMasterRow = MasterDataSet.Tables(rRow("TableName")).NewRow

                    For Each rAddRow In rAddRows
                        ' Only columns recorded for the add are filled; others keep the master
                        ' table defaults.
                        rMasterRow(rAddRow("ColumnName")) = rAddRow("After")
                    Next

                    MasterDataSet.Tables(rRow("TableName")).Rows.Add(rMasterRow)

                    '成功
                    Return Excellence

                Case delete

                    'マスタデータを検索する
                    DeleteFilter = rRow("TableIDName") & " = " & rRow("TableID")
                    rDeleteRows = MasterDataSet.Tables(rRow("TableName")).Select(DeleteFilter)

                    If rDeleteRows.Length = 0 Then
                        Return NotFound
                    End If

                    ' NotFound is returned above when the row is already gone.
                    rDeleteRows(0).Delete()

                    '成功
                    Return Excellence

            End Select

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)

        End Try

    End Function
#End Region

#Region "GetLostData"
    ''' <summary>
    ''' Operations recorded since the last MainSystemSaved, in creation order.
    ''' </summary>
    Public Function GetLostData() As DataRow()
        Return dstFlexUndo.Tables("Operation").Select("FlleSave = False", "OperationID")
    End Function
#End Region

#Region "SaveUndoData"
    Private Sub SaveUndoData()
        ' The full history is rewritten on each call, from both EndEdit and MainSystemSaved.
        Dim filePath As String = IO.Path.Combine(Application.StartupPath, SettingFile)
        WriteXmlSecurity(filePath)
        StepCount = 0

    End Sub
#End Region

#Region "LoadUndoData"
    Private Sub LoadUndoData()
        Dim filePath As String = IO.Path.Combine(Application.StartupPath, SettingFile)

        If IO.File.Exists(filePath) = False Then
            Exit Sub
        End If

        ' Rows are read into tables that OperationClear has just emptied.
        ReadXmlSecurity(filePath)

        Dim rOperationRows() As DataRow

        rOperationRows = dstFlexUndo.Tables("Operation").Select(Nothing, "OperationID DESC")

        If rOperationRows.Length = 0 Then
            OperationNo = 0
        Else
            ' The counter resumes from the operation with the highest OperationID, so the next
            ' BeginEdit keeps OperationNo and OperationID equal.
            OperationNo = rOperationRows(0)("OperationNo")
        End If

    End Sub
#End Region

#Region "Failure Recovery"
    ''' <summary>
    ''' Replays the After values of every operation not yet marked saved onto MasterDataSet, in
    ''' OperationID order, ignoring each status.
    ''' </summary>
    Public Sub RecoveryLostData()
        Dim rOperationRows() As DataRow = dstFlexUndo.Tables("Operation").Select("FlleSave = False", "OperationID")

        Dim rOperationRow As DataRow
        For Each rOperationRow In rOperationRows
            RedoBase(rOperationRow)
        Next

    End Sub
#End Region

    Public Sub MainSystemSaved()
        ' Clearing also resets the counters; otherwise unsaved operations are marked saved so
        ' GetLostData and RecoveryLostData pass over them.
        If ClearOnSave Then
            '使わない時はクリア
            OperationClear()
        Else
            Dim rOperationRows() As DataRow = dstFlexUndo.Tables("Operation").Select("FlleSave = False", "OperationID")

            Dim rOperationRow As DataRow
            For Each rOperationRow In rOperationRows
                rOperationRow("FlleSave") = True
            Next

        End If

        ' The cleared or updated history is written so the file matches memory.
        SaveUndoData()

    End Sub

#Region "Xmlの暗号化保存"
    ''' <summary>
    ''' FileMode.Create truncates any existing file, and the XML is encrypted with Rijndael through
    ''' the CryptoStream as it is written.
    ''' </summary>
    Public Sub WriteXmlSecurity(ByVal filePath As String)

        ' Xml データを暗号化ストリームに渡して保存する。
        Dim rd As New RijndaelManaged
        Dim fout As FileStream
        Try
            fout = New FileStream(filePath, FileMode.Create)
            Dim encStream As New CryptoStream( _
                fout, _
                rd.CreateEncryptor(bytKey, bytIV), _
                CryptoStreamMode.Write)

            dstFlexUndo.WriteXml(encStream)

            ' The CryptoStream is closed first so its final padded block is flushed into the file
            ' before the file is closed.
            encStream.Close()
            fout.Close()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)

            If Not fout Is Nothing Then
                fout.Close()
            End If

        End Try

    End Sub
#End Region

#Region "Xmlの安全な読み込み"
    ''' <summary>
    ''' Decrypts with the same key and IV as WriteXmlSecurity; a wrong key or damaged file throws,
    ''' and the error is logged and the load ends.
    ''' </summary>
    Public Sub ReadXmlSecurity(ByVal filePath As String)

        Dim rd As New RijndaelManaged
        Dim fin As FileStream
        Try

            fin = New FileStream( _
                filePath, _
                FileMode.Open, _
                FileAccess.Read)

            Dim decStream As New CryptoStream( _
                fin, _
                rd.CreateDecryptor(Me.bytKey, bytIV), _
                CryptoStreamMode.Read)
            Dim settings As New XmlReaderSettings
            ' DTDs are refused and no resolver is set, so the reader never fetches external
            ' entities or resources.
            settings.DtdProcessing = DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            dstFlexUndo.ReadXml(XmlReader.Create(decStream, settings))
            fin.Close()
            decStream.Close()

        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Console.WriteLine(ex.StackTrace)

            If Not fin Is Nothing Then
                fin.Close()
            End If

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Status codes from Undo and Redo: 0 means success, 1 means a needed operation, record or
    ''' master row was not found, and -1 means a row with the same key already exists.
    ''' </summary>
    Private Const Excellence As Integer = 0
    Private Const NotFound As Integer = 1
    Private Const Overlap As Integer = -1

End Class
