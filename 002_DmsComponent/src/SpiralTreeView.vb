' A TreeView that shows a hierarchy of groups held in one DataTable, optionally with leaf items
' from a second DataTable, and writes renames, drag-and-drop moves, reordering, additions and
' deletions back to those rows. Column names are set through properties: each row has an ID, a
' name, a sort key and a position column holding its parent group's ID, with 0 marking top-level
' groups. Nodes carry no row reference, so operations on a node map it to its row by splitting
' FullPath on PathSeparator and matching names level by level through GetSpiralID and
' searchChildID. Row changes are recorded through the FlexUndo object in BeginEdit/EndEdit pairs,
' except that renames and moves write the row directly when Undo is Nothing. The tree is built
' from the tables by CreateTreeView and SetNodeName, and the node lookup and creation helpers hand
' back their result through the shared TNode field.
Imports System.ComponentModel

''' <summary>
''' Spiral管理TreeView Class
''' </summary>
''' <remarks></remarks>
Public Class SpiralTreeView
    Inherits TreeView
#Region "宣言"
    ''' <summary>
    ''' Result slot shared by AddNormal, AddRevers, SelectNormal and SelectRevers; the public
    ''' wrappers read it right after the recursive call returns, so any other such call in between
    ''' would overwrite it.
    ''' </summary>
    Private TNode As TreeNode

    'Spiralテーブルに関する設定
    Dim _SpiralTable As DataTable       'Spiral管理を行うテーブル
    ''' <summary>
    ''' Column holding the group ID; the path search treats only an ID above 0 as found, and 0 is
    ''' the top-level position, so group IDs must be positive.
    ''' </summary>
    Dim _SpiralID As String             'ID
    Dim _SpiralSortID As String         'ソートID
    Dim _SpiralName As String           'Spiral名称
    ''' <summary>
    ''' Column holding the parent group's ID; 0 marks a top-level group, which GetTopRows and the
    ''' path search start from.
    ''' </summary>
    Dim _SpiralPosition As String       'Spiral連結情報
    'Itemテーブルに関する設定
    Dim _ItemTable As DataTable         'Spiralに関連したItemテーブル
    Dim _ItemID As String               'ID
    Dim _ItemSortID As String           'ソートID
    Dim _ItemName As String             'Item名称
    ''' <summary>
    ''' Column holding the ID of the group that owns the item; an item row is found by this ID
    ''' together with its name.
    ''' </summary>
    Dim _ItemPosition As String         'Item連結情報

    'Undo/Redo設定
    Dim _Undo As FlexUndo               'Undoを設定
    ''' <summary>
    ''' Names passed to Undo.BeginEdit for each recorded step: additions use this one, while
    ''' renames, moves (including the UpNode and DownNode swaps) and deletions use the next three.
    ''' </summary>
    Dim _AddNodeUndo As String          'ノード追加時のUndo名称
    Dim _MoveNodeUndo As String         'ノード移動時のUndo名称
    Dim _RenameNodeUndo As String       'ノード名称変更時のUndo名称
    Dim _DeleteNodeUndo As String       'ノード削除時のUndo名称

    'Key設定
    Private _TenKeyEnable As Boolean    '１０キー設定

    Private TreeViewPass As String      'Undo Tag名称
#End Region

#Region "SpiralTreeView Constructor"
    Public Sub New()
        InitializeComponent()
        ' The label-edit and drag handlers have no Handles clause, so this call is what connects
        ' them.
        AddEvent()
    End Sub
#End Region

#Region "Properties"
#Region "SpiralTable設定"
    '有効なColumn名称 20080423現在
    'DS_MovingGroup_Assignment:SpiralTable = 予定組織ツリー設定.移動元組織ツリー, SpiralIDColumn = SpiralID, SpiralSortIDColumn = SortIndex, SpiralNameColumn = Department, SpiralPositionColumn = ParentSpiralID
    '           :ItemTable = 予定組織ツリー設定, ItemIDColumn = Worker.WorkerID, ItemSortIDColumn = SortIndex, ItemNameColumn = Worker.Name, ItemPositionColumn = CurrentDepartmentID

    ''' <summary>
    ''' Spiralで管理されるテーブルを設定
    ''' </summary>
    ''' <remarks></remarks> 
    <CategoryAttribute("スパイラルテーブル設定"), _
        Description("階層管理を行うデータテーブルの設定。")> _
    Public Property SpiralTable() As DataTable
        Get
            Return _SpiralTable
        End Get
        Set(ByVal Value As DataTable)
            _SpiralTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理されるテーブルのID Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("スパイラルテーブル設定"), _
        Description("階層管理を行うデータテーブルＩＤのcolumn設定。")> _
    Public Property SpiralIDColumn() As String
        Get
            Return _SpiralID
        End Get
        Set(ByVal Value As String)
            _SpiralID = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理されるテーブルのSortID Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("スパイラルテーブル設定"), _
        Description("階層管理を行うデータテーブルソートＩＤのcolumn設定。")> _
    Public Property SpiralSortIDColumn() As String
        Get
            Return _SpiralSortID
        End Get
        Set(ByVal Value As String)
            _SpiralSortID = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理されるテーブルの表示名称Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("スパイラルテーブル設定"), _
        Description("階層管理を行うデータの表示名称のcolumn設定。")> _
    Public Property SpiralNameColumn() As String
        Get
            Return _SpiralName
        End Get
        Set(ByVal Value As String)
            _SpiralName = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理されるテーブルの連結位置情報Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("スパイラルテーブル設定"), _
        Description("階層管理を行うデータの連結情報のcolumn設定。")> _
    Public Property SpiralPositionColumn() As String
        Get
            Return _SpiralPosition
        End Get
        Set(ByVal Value As String)
            _SpiralPosition = Value
        End Set
    End Property
#End Region

#Region "ItemTable設定"
    ''' <summary>
    ''' Spiralで管理するItemを持つテーブルを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("アイテムテーブル設定"), _
        Description("階層管理に付随するデータテーブルの設定。")> _
    Public Property ItemTable() As DataTable
        Get
            Return _ItemTable
        End Get
        Set(ByVal Value As DataTable)
            _ItemTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理するItemを持つテーブルのID Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("アイテムテーブル設定"), _
        Description("階層管理に付随するデータテーブルＩＤのcolumn設定。")> _
    Public Property ItemIDColumn() As String
        Get
            Return _ItemID
        End Get
        Set(ByVal Value As String)
            _ItemID = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理するItemを持つテーブルのSortID Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("アイテムテーブル設定"), _
        Description("階層管理に付随するデータテーブルソートＩＤのcolumn設定。")> _
    Public Property ItemSortIDColumn() As String
        Get
            Return _ItemSortID
        End Get
        Set(ByVal Value As String)
            _ItemSortID = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理するItemを持つテーブルの表示名称Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("アイテムテーブル設定"), _
        Description("階層管理に付随するデータの表示名称のcolumn設定。")> _
    Public Property ItemNameColumn() As String
        Get
            Return _ItemName
        End Get
        Set(ByVal Value As String)
            _ItemName = Value
        End Set
    End Property

    ''' <summary>
    ''' Spiralで管理するItemを持つテーブルの連結位置情報Columnを設定
    ''' </summary>
    ''' <remarks></remarks>
    <Category("アイテムテーブル設定"), _
        Description("階層管理を行うデータの連結情報のcolumn設定。")> _
    Public Property ItemPositionColumn() As String
        Get
            Return _ItemPosition
        End Get
        Set(ByVal Value As String)
            _ItemPosition = Value
        End Set
    End Property
#End Region

#Region "Undo関連設定"
    ''' <summary>
    ''' Undoを設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("Undo設定"), _
        Description("Undoの設定。")> _
    Public Property Undo() As FlexUndo
        Get
            Return _Undo
        End Get
        Set(ByVal Value As FlexUndo)
            _Undo = Value
        End Set
    End Property

    ''' <summary>
    '''  ノード追加時のUndo名称を設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("Undo設定"), _
        Description("AddNodeのUndo名称の設定。")> _
    Public Property AddNodeUndo() As String
        Get
            Return _AddNodeUndo
        End Get
        Set(ByVal Value As String)
            _AddNodeUndo = Value
        End Set
    End Property

    ''' <summary>
    ''' ノード移動時のUndo名称を設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("Undo設定"), _
        Description("MoveNodeのUndo名称の設定。")> _
    Public Property MoveNodeUndo() As String
        Get
            Return _MoveNodeUndo
        End Get
        Set(ByVal Value As String)
            _MoveNodeUndo = Value
        End Set
    End Property

    ''' <summary>
    ''' ノード名称変更時のUndo名称を設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("Undo設定"), _
        Description("RenameNodeのUndo名称の設定。")> _
    Public Property RenameNodeUndo() As String
        Get
            Return _RenameNodeUndo
        End Get
        Set(ByVal Value As String)
            _RenameNodeUndo = Value
        End Set
    End Property

    ''' <summary>
    ''' ノード削除時のUndo名称を設定
    ''' </summary>
    ''' <remarks></remarks>
    <CategoryAttribute("Undo設定"), _
        Description("DeleteNodeのUndo名称の設定。")> _
    Public Property DeleteNodeUndo() As String
        Get
            Return _DeleteNodeUndo
        End Get
        Set(ByVal Value As String)
            _DeleteNodeUndo = Value
        End Set
    End Property
#End Region

#Region "テンキー対応設定"
    ''' <summary>
    ''' テンキー設定
    ''' </summary>
    ''' <remarks></remarks>
    <Description("１０キーによるSpiralTreeViewのコントロール。")> _
    Public Property TenKeyEnable() As Boolean
        Get
            Return _TenKeyEnable
        End Get
        Set(ByVal Value As Boolean)
            _TenKeyEnable = Value
        End Set
    End Property
#End Region
#End Region

#Region "ノードラベル文字編集コントロール"
    ''' <summary>
    ''' Wired in AddEvent; cancelling here keeps the label editor from opening.
    ''' </summary>
    Private Sub SpiralTreeView_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
        If e.Node.FullPath = Nothing Then
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' e.Label is Nothing when the user cancels the edit, so no row is written then. A False result
    ''' from ChangeNodeName, such as for a name already used by a sibling, cancels the edit so the
    ''' node keeps its old text.
    ''' </summary>
    Private Sub SpiralTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
        If e.Label IsNot Nothing Then
            If ChangeNodeName(Me.SelectedNode.Nodes, e.Label) = False Then
                e.CancelEdit = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' ノード名称の変更。
    ''' </summary>
    ''' <param name="TargetNode">変更対象となるノードの指定</param>
    ''' <param name="NodeName">変更するノード名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ChangeNodeName(ByVal TargetNode As TreeNodeCollection, ByVal NodeName As String) As Boolean
        '先頭のNothing項目は除外
        Dim Name() As String = Split(Me.SelectedNode.FullPath, Me.PathSeparator)
        ' Name holds the path as it was before the rename; its last element is the current label.
        Dim spiralID As Integer
        Dim itemID As Integer
        Dim SpiralRow() As DataRow
        Dim strSelect As String
        Dim ItemRow() As DataRow

        ' Both IDs are taken from the path before the text changes. An ID above 0 means the
        ' selection is a group; otherwise it is an item and itemID is the ID of the group that
        ' owns it.
        spiralID = GetSpiralID()
        itemID = GetSpiralParentID()
        ' 選択されているSpiralの場合
        If spiralID > 0 Then
            ' The group's own row supplies its position, so the duplicate check below looks only
            ' among its siblings. Example: renaming group 7, whose position is 3, to "East" is
            ' refused when a row named "East" with position 3 exists. Renaming to the current name
            ' finds the row itself and also returns False.
            strSelect = SpiralIDColumn & " = '" & spiralID & "'"
            SpiralRow = SpiralTable.Select(strSelect)
            strSelect = SpiralNameColumn & " = '" & Replace(NodeName, "'", "''") & "' AND " & SpiralPositionColumn & " = '" & SpiralRow(0).Item(SpiralPositionColumn) & "'"
            Dim SpiralSelectRow() As DataRow = SpiralTable.Select(strSelect)
            ' 選択されているSpiralの場合
            If SpiralSelectRow.Length = 0 Then
                ' The node text is set here as well, so a direct call from outside a label edit
                ' also updates the tree.
                RenameSpiralRow(SpiralRow(0), NodeName)
                Me.SelectedNode.Text = NodeName
                Return True
            Else
                Return False
            End If

        Else
            ' 選択されているItemの場合
            If itemID > 0 Then
                ' itemID is the owning group's ID, so only items of that group are compared with
                ' the new name.
                strSelect = ItemPositionColumn & " = '" & itemID & "' AND " & ItemNameColumn & " = '" & Replace(NodeName, "'", "''") & "'"
                ItemRow = ItemTable.Select(strSelect)
                ' 選択されているItemの場合
                If ItemRow.Length = 0 Then
                    ' Finds the row by its current label, the last path element, which is the
                    ' item's own name at any depth.
                    strSelect = ItemPositionColumn & " = '" & itemID & "' AND " & ItemNameColumn & " = '" & Replace(Name(Name.Length - 1), "'", "''") & "'"
                    ItemRow = ItemTable.Select(strSelect)
                    RenameItemRow(ItemRow(0), NodeName)
                    Me.SelectedNode.Text = NodeName
                    Return True
                Else
                    Return False
                End If
            Else
                ''此処に入る場合はエラー
                Return False
            End If
        End If
    End Function

    '----------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' SpiralTableのRowの名称を変更
    ''' </summary>
    ''' <param name="SpiralRow"></param>
    ''' <param name="ItemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RenameSpiralRow(ByVal SpiralRow As DataRow, ByVal ItemName As String)
        ' Without an undo log the name column is written in place. With one, a full copy of the
        ' row carrying the new name is built and passed to Undo.EditRow together with the old row,
        ' keyed by the ID column, as one step named RenameNodeUndo.
        If Undo Is Nothing Then
            SpiralRow.Item(SpiralNameColumn) = ItemName
            Return Nothing
        Else
            Dim ColumnName As String
            Dim i As Integer
            Dim dr As DataRow

            ' NewRow only creates a detached row with the table's schema; it is not added to the
            ' table here.
            dr = Me.SpiralTable.NewRow

            ' Columns are copied by name, so the copy equals the source row in every column except
            ' the name.
            For i = 0 To SpiralRow.Table.Columns.Count - 1
                ColumnName = SpiralRow.Table.Columns(i).ColumnName
                If ColumnName = SpiralNameColumn Then
                    dr(ColumnName) = ItemName
                Else
                    dr(ColumnName) = SpiralRow(ColumnName)
                End If
            Next

            Undo.BeginEdit(RenameNodeUndo)
            Undo.EditRow(SpiralIDColumn, SpiralRow, dr)
            Undo.EndEdit()

        End If
    End Function

    '----------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ItemTableのRowの名称を変更
    ''' </summary>
    ''' <param name="ItemRow"></param>
    ''' <param name="ItemName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RenameItemRow(ByVal ItemRow As DataRow, ByVal ItemName As String)
        ' Same pattern as RenameSpiralRow, applied to the item name column and keyed by
        ' ItemIDColumn.
        If Undo Is Nothing Then
            ItemRow.Item(ItemNameColumn) = ItemName
            Return Nothing
        Else
            Dim ColumnName As String
            Dim i As Integer
            Dim dr As DataRow

            dr = Me.ItemTable.NewRow

            For i = 0 To ItemRow.Table.Columns.Count - 1
                ColumnName = ItemRow.Table.Columns(i).ColumnName
                If ColumnName = ItemNameColumn Then
                    dr(ColumnName) = ItemName
                Else
                    dr(ColumnName) = ItemRow(ColumnName)
                End If
            Next

            Undo.BeginEdit(RenameNodeUndo)
            Undo.EditRow(ItemIDColumn, ItemRow, dr)
            Undo.EndEdit()

        End If

    End Function

#End Region



    Private Sub SpiralTreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        ' With LabelEdit on, a double click opens the editor on the selected node, which then
        ' passes through BeforeLabelEdit and AfterLabelEdit.
        If Me.LabelEdit = True Then
            Me.SelectedNode.BeginEdit()
        End If
    End Sub

#Region "ドラッグ＆ドロップによる移動"
    ''' <summary>
    ''' Called once from the constructor; a second call would attach each handler again. AllowDrop
    ''' must be True for DragOver and DragDrop to be raised on this control.
    ''' </summary>
    Private Sub AddEvent()
        'TreeViewがドロップされることを許可
        Me.AllowDrop = True

        'DragAndDropイベントの追加
        AddHandler Me.ItemDrag, New System.Windows.Forms.ItemDragEventHandler(AddressOf Me.SpiralTreeView_ItemDrag)
        AddHandler Me.DragOver, New System.Windows.Forms.DragEventHandler(AddressOf Me.SpiralTreeView_DragOver)
        AddHandler Me.DragDrop, New System.Windows.Forms.DragEventHandler(AddressOf Me.SpiralTreeView_DragDrop)

        'イベントハンドラの追加
        AddHandler Me.BeforeLabelEdit, New System.Windows.Forms.NodeLabelEditEventHandler(AddressOf Me.SpiralTreeView_BeforeLabelEdit)
        AddHandler Me.AfterLabelEdit, New System.Windows.Forms.NodeLabelEditEventHandler(AddressOf Me.SpiralTreeView_AfterLabelEdit)
    End Sub

    Private Sub SpiralTreeView_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs)
        Dim i As Integer


        ' The whole move is driven from here: DoDragDrop returns only when the drop has ended, and
        ' the rows are updated afterwards in this handler, based on what DragOver and DragDrop
        ' did.
        Dim tv As TreeView = CType(sender, TreeView)
        'ドラッグされたアイテムを選択する
        tv.SelectedNode = CType(e.Item, TreeNode)
        tv.Focus()

        ' The dragged node's identity is taken before the drag, because DragOver moves the
        ' selection while hovering: spiralID is its group ID or -1 for an item, and itemID is the
        ' ID of the group that owns it.
        Dim NodeFullPath() As String = Split(tv.SelectedNode.FullPath, Me.PathSeparator)
        Dim spiralID As Integer
        Dim itemID As Integer
        spiralID = GetSpiralID(NodeFullPath)
        itemID = GetSpiralParentID()

        'ドラッグ＆ドロップ操作を開始する
        Dim dde As Windows.Forms.DragDropEffects = _
            tv.DoDragDrop(e.Item, Windows.Forms.DragDropEffects.All)

        'ドラッグされたノードをドロップされたノードに移動する
        If dde = DragDropEffects.Move Then
            '先頭のNothing項目は除外
            Dim DropFullPath() As String = Split(tv.SelectedNode.FullPath, Me.PathSeparator)
            ' After an accepted drop, DragDrop has selected the clone it added under the target,
            ' so dropping the last path element gives the target's path. Example: a clone at
            ' ["Sales","East","Item1"] gives ["Sales","East"], and ParentSpiralID becomes the ID
            ' of East.
            Dim NodeFullParentPath(DropFullPath.Length - 2) As String

            For i = 0 To NodeFullParentPath.Length - 1
                NodeFullParentPath(i) = DropFullPath(i)
            Next
            Dim ParentSpiralID As Integer
            ParentSpiralID = GetSpiralID(NodeFullParentPath)

            Dim strSelect As String
            '選択されているのがItemか
            If spiralID = -1 Then

                ' The item row is found by its name and the ID of the group it came from; the
                ' position is compared unquoted in this filter.
                Dim ItemRow() As DataRow
                ItemRow = ItemTable.Select(ItemNameColumn & " = '" & _
                                       Replace(NodeFullPath(NodeFullPath.Length - 1), "'", "''") & "' AND " & _
                                       ItemPositionColumn & " = " & itemID)


                ' A False result from the move ends the handler before the original node is
                ' removed.
                If ItemRow.Length > 0 Then
                    If MoveItemRow(ItemRow(0), ParentSpiralID) = False Then
                        Exit Sub
                    End If
                End If

            Else
                '選択されているのがSpiralか
                strSelect = SpiralIDColumn & " = '" & spiralID & "'"
                Dim SpiralRow() As DataRow = SpiralTable.Select(strSelect)
                If SpiralRow.Length > 0 Then
                    If MoveSpiralRow(SpiralRow(0), ParentSpiralID) = False Then
                        Exit Sub
                    End If
                End If
            End If

            ' The original node is removed only after its row has been re-parented; the clone
            ' added in DragDrop remains as the node at the new place.
            If (dde And DragDropEffects.Move) = DragDropEffects.Move Then
                '移動したノードを削除する
                tv.Nodes.Remove(CType(e.Item, TreeNode))
            End If
        End If

    End Sub
    Public Function MoveSpiralRow(ByVal SpiralRow As DataRow, ByVal PastID As Integer) As Boolean
        ' Sets the position column to the new parent ID, where 0 makes the group top-level. Both
        ' paths return True.
        If Undo Is Nothing Then
            SpiralRow.Item(SpiralPositionColumn) = PastID
            Return True
        Else
            Dim ColumnName As String
            Dim i As Integer
            Dim dr As DataRow

            dr = Me.SpiralTable.NewRow

            For i = 0 To SpiralRow.Table.Columns.Count - 1
                ColumnName = SpiralRow.Table.Columns(i).ColumnName
                If ColumnName = SpiralPositionColumn Then
                    dr(ColumnName) = PastID
                Else
                    dr(ColumnName) = SpiralRow(ColumnName)
                End If

            Next

            ' Recorded as one step named MoveNodeUndo, with the copy differing from the old row
            ' only in its position.
            Undo.BeginEdit(MoveNodeUndo)
            Undo.EditRow(SpiralIDColumn, SpiralRow, dr)
            Undo.EndEdit()
            Return True
        End If
    End Function
    '-------------------------------------------
    Public Function MoveItemRow(ByVal ItemRow As DataRow, ByVal PastID As Integer) As Boolean
        ' Same pattern as MoveSpiralRow for an item: the position becomes the ID of the group it
        ' now belongs to.
        If Undo Is Nothing Then
            ItemRow.Item(ItemPositionColumn) = PastID
            Return True
        Else
            Dim ColumnName As String
            Dim i As Integer
            Dim dr As DataRow

            dr = Me.ItemTable.NewRow

            For i = 0 To ItemRow.Table.Columns.Count - 1
                ColumnName = ItemRow.Table.Columns(i).ColumnName
                If ColumnName = ItemPositionColumn Then
                    dr(ColumnName) = PastID
                Else
                    dr(ColumnName) = ItemRow(ColumnName)
                End If

            Next

            Undo.BeginEdit(MoveNodeUndo)
            Undo.EditRow(ItemIDColumn, ItemRow, dr)
            Undo.EndEdit()
            Return True
        End If
    End Function

    Private Sub SpiralTreeView_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        'マウスがTreeViewの上部にあると更にスクロール
        ScrollCheck(sender, e)

        'ドラッグされているデータがTreeNodeか調べる
        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            ' KeyState bit 8 is the Ctrl key, so Ctrl gives Copy and no key gives Move. With Copy,
            ' DragDrop still adds a cloned node, but ItemDrag changes rows only when the result is
            ' Move.
            If (e.KeyState And 8) = 8 And (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then
                'CTRLキーが押されていればCopy
                e.Effect = DragDropEffects.Copy
            ElseIf (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
                'なにも押されていなければ移動
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            'TreeNodeでなければ受け入れない
            e.Effect = DragDropEffects.None
        End If

        ' An effect of None already refuses the drop, so the target checks below are skipped.
        If e.Effect = DragDropEffects.None Then
            Exit Sub
        End If

        Dim tv As TreeView = CType(sender, TreeView)
        'マウスカーソルの下にあるノードを取得
        Dim targetNode As TreeNode = tv.GetNodeAt(tv.PointToClient(New Point(e.X, e.Y)))
        '取得できない場合や移動中のノードと同じ場合は、ドロップできないようにする
        Dim sourceNode As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
        ' A target is refused when the cursor is over no node, over the dragged node itself, or
        ' when IsChildNode rejects it; DragDrop repeats this test at the drop point.
        If targetNode Is Nothing OrElse targetNode Is sourceNode OrElse IsChildNode(sourceNode, targetNode) = True Then
            e.Effect = DragDropEffects.None
        Else
            ' The hovered node is selected as feedback while dragging.
            If targetNode.IsSelected = False Then
                tv.SelectedNode = targetNode
            End If
        End If
    End Sub

    Private Sub SpiralTreeView_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(GetType(TreeNode)) Then
            ' Only the visible tree changes here: a clone of the dragged node, with its subtree,
            ' is added under the target and selected. The rows and the original node are handled
            ' in ItemDrag after DoDragDrop returns.
            Dim tv As TreeView = CType(sender, TreeView)
            'ドロップされたデータ(TreeNodeオブジェクト)を取得
            Dim sourceNode As TreeNode = CType(e.Data.GetData(GetType(TreeNode)), TreeNode)
            'マウスカーソルの下にあるノードを取得
            Dim targetNode As TreeNode = tv.GetNodeAt(tv.PointToClient(New Point(e.X, e.Y)))
            '取得できない場合や移動中のノードと同じ場合は、ドロップできないようにする
            If targetNode Is Nothing OrElse targetNode Is sourceNode OrElse IsChildNode(sourceNode, targetNode) = True Then
                ' A refused drop leaves the effect as None, which ItemDrag receives from
                ' DoDragDrop, so it changes neither rows nor nodes.
                e.Effect = DragDropEffects.None
            Else
                'MOVEの場合、ドラッグされたデータ(TreeNodeオブジェクト)をコピー
                Dim CopyNode As TreeNode = CType(sourceNode.Clone(), TreeNode)
                'ドロップ先のノードの子ノードとして追加
                targetNode.Nodes.Add(CopyNode)
                '追加されたノードまでスクロール
                targetNode.Expand()
                '追加されたノードを選択
                tv.SelectedNode = CopyNode
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the drop must be refused: the target is an item (ID below 0), it already
    ''' has a same-named child, or it lies anywhere under the dragged node.
    ''' </summary>
    Private Function IsChildNode(ByVal draggedNode As TreeNode, ByVal targetNode As TreeNode) As Boolean
        If GetTargetID(targetNode) < 0 Then
            Return True
        End If
        If IsOverlapNode(draggedNode, targetNode) = True Then
            Return True
        End If

        ' The separator is appended so that only real descendants match: under a dragged node
        ' "Sales", a target "Sales\East" is refused but a sibling "SalesTeam" is not.
        If targetNode.FullPath.StartsWith(draggedNode.FullPath & PathSeparator) Then
            Return True
        End If
        Return False
    End Function

    Private Function IsOverlapNode(ByVal draggedNode As TreeNode, ByVal targetNode As TreeNode) As Boolean
        Dim itemRow() As DataRow
        Dim draggedID As Integer
        Dim targetID As Integer

        ' The dragged node's kind decides which table is searched: -1 means an item, compared with
        ' the items of the target group, while a group is compared with the target's child groups.
        ' Example: dragging item "A" onto group 5 is refused when an item row has position 5 and
        ' name "A".
        draggedID = GetTargetID(draggedNode)
        targetID = GetTargetID(targetNode)

        If draggedID < 0 Then
            ' With no item table set, every item drag is refused.
            If ItemTable Is Nothing Then
                Return True
            End If
            itemRow = ItemTable.Select(ItemPositionColumn & " = '" & targetID & "' AND " & ItemNameColumn & " = '" & Replace(draggedNode.Text, "'", "''") & "'")
            If itemRow.Length = 0 Then
                Return False
            Else
                Return True
            End If
        Else
            itemRow = SpiralTable.Select(SpiralPositionColumn & " = '" & targetID & "' AND " & SpiralNameColumn & " = '" & Replace(draggedNode.Text, "'", "''") & "'")
            If itemRow.Length = 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    '-------------------------------------------
    Private Sub ScrollCheck(ByVal sender As Object, ByVal e As DragEventArgs)

        ' Selecting a node scrolls it into view, so moving the selection to the row above the top
        ' visible node, or below the node near the bottom edge, scrolls the tree while the cursor
        ' rests there during a drag.
        Dim tv As TreeView = CType(sender, TreeView)
        Dim targetNode As TreeNode = tv.GetNodeAt(tv.PointToClient(New Point(e.X, e.Y)))
        ' Nothing scrolls while the cursor is over empty space.
        If targetNode Is Nothing Then
            Return
        End If
        Dim NodeTop As TreeNode = tv.TopNode
        ' The probe point is 10 pixels in from the left and one item height plus 10 pixels above
        ' the bottom edge, so it lands on a row near the bottom.
        Dim NodeUp As TreeNode = tv.GetNodeAt(10, tv.Height - 10 - tv.ItemHeight)
        Dim NodeDown As TreeNode = tv.GetNodeAt(10, tv.Height - 10 - tv.ItemHeight)

        If NodeTop IsNot Nothing AndAlso _
            NodeTop.FullPath = targetNode.FullPath Then
            ' Scrolls the TreeView control up if the current mouse location 
            ' is within the top region of the control. 
            tv.SelectedNode = NodeTop
            If Not tv.SelectedNode.PrevVisibleNode Is Nothing Then
                tv.SelectedNode = tv.SelectedNode.PrevVisibleNode
            End If
        End If

        If NodeUp IsNot Nothing AndAlso _
            NodeUp.FullPath = targetNode.FullPath Then
            ' Scrolls the TreeView control Down if the current mouse location 
            ' is 10 pixels from the bottom of the control.
            tv.SelectedNode = NodeUp
            If Not tv.SelectedNode.NextVisibleNode Is Nothing Then
                tv.SelectedNode = tv.SelectedNode.NextVisibleNode
            End If
        End If

        If NodeDown IsNot Nothing AndAlso _
            NodeDown.FullPath = targetNode.FullPath Then
            ' Scrolls the TreeView control Down if the current mouse location 
            ' is 10 pixels from the bottom of the control. 
            tv.SelectedNode = NodeDown
            If Not tv.SelectedNode.NextVisibleNode Is Nothing Then
                tv.SelectedNode = tv.SelectedNode.NextVisibleNode
            End If
        End If


    End Sub

#End Region

#Region "ノードを上位置に移動"
    ''' <summary>ノードを上位置に移動</summary>
    ''' <param name="AddItem">Itemをツリー表示するかの設定</param>
    ''' <param name="SpiralIcon">Spiralのアイコンデバイス</param>
    ''' <param name="SpiralSelectIcon">選択時のSpiralのアイコンデバイス</param>
    ''' <param name="ItemIcon">Itemのアイコンデバイス</param>
    ''' <param name="ItemSelectIcon">選択時のItemのアイコンデバイス</param>
    ''' <remarks></remarks>
    Public Sub UpNode(ByVal AddItem As Boolean, _
                      Optional ByVal SpiralIcon As Integer = -1, _
                      Optional ByVal SpiralSelectIcon As Integer = -1, _
                      Optional ByVal ItemIcon As Integer = -1, _
                      Optional ByVal ItemSelectIcon As Integer = -1)
        Dim i As Integer

        ' Reordering works by swapping sort keys, so without ItemSortIDColumn nothing happens, for
        ' groups as well as items.
        If ItemSortIDColumn = Nothing Then
            Exit Sub
        End If

        ' Parent ID, selected name and path are taken before any node is removed, since the
        ' rebuild below deletes and recreates the selected node.
        Dim ParentNodeID As Integer = GetSpiralParentID()
        Dim SelectNode As String = Me.SelectedNode.Text
        Dim NodeFullPath() As String = Split(Me.SelectedNode.FullPath, "\")

        ' An ID below 0 means the selection is an item; items are reordered only when AddItem is
        ' True, as that is when SetNodeName puts them in the tree.
        If GetSpiralID() < 0 Then
            If Not AddItem Then
                Exit Sub
            End If

            'Item処理
            Dim SelectStr As String = ItemPositionColumn + " = '" + CStr(ParentNodeID) + "'"
            ' Siblings come back ordered by sort key, so an index in this array is their display
            ' position.
            Dim ParentItemRow() As DataRow = ItemTable.Select(SelectStr, ItemSortIDColumn)

            If ParentItemRow.Length > 0 Then
                Dim selectIndex As Integer = -1
                'まず選択中のアイテムのIndexを検索
                For i = 0 To ParentItemRow.Length - 1
                    If ParentItemRow(i).Item(ItemNameColumn) = SelectNode Then
                        selectIndex = i
                        Exit For
                    End If
                Next

                ' Index 0 is already first, so there is nothing to swap.
                If selectIndex = 0 Then
                    Exit Sub
                End If

                If selectIndex > 0 Then
                    Dim RowIndex As Integer
                    Dim col As String
                    Dim ConverSelect As DataRow

                    ' The two sort keys are swapped as one undo step: the selected row takes the
                    ' key of the row above, and that row takes the selected row's old key.
                    ' Example: keys A=1, B=2, C=3 with C selected give C=2 and B=3.
                    Undo.BeginEdit(MoveNodeUndo)

                    RowIndex = ParentItemRow(selectIndex).Item(ItemSortIDColumn)
                    'Itemを上にする
                    ConverSelect = ItemTable.NewRow
                    For i = 0 To ItemTable.Columns.Count - 1
                        col = ItemTable.Columns(i).ColumnName
                        If col = ItemSortIDColumn Then
                            ConverSelect(col) = ParentItemRow(selectIndex - 1).Item(col)
                        Else
                            ConverSelect(col) = ParentItemRow(selectIndex).Item(col)
                        End If
                    Next
                    Undo.EditRow(ItemIDColumn, ParentItemRow(selectIndex), ConverSelect)

                    'Spiralを下にする
                    ConverSelect = ItemTable.NewRow
                    For i = 0 To ItemTable.Columns.Count - 1
                        col = ItemTable.Columns(i).ColumnName
                        If col = ItemSortIDColumn Then
                            ConverSelect(col) = RowIndex
                        Else
                            ConverSelect(col) = ParentItemRow(selectIndex - 1).Item(col)
                        End If
                    Next
                    Undo.EditRow(ItemIDColumn, ParentItemRow(selectIndex - 1), ConverSelect)

                    Undo.EndEdit()
                End If


                ' Every sibling node is then removed and the siblings are added back in the new
                ' key order, because nodes do not re-sort when the table changes. Only the last
                ' path element is replaced, so each lookup stays under the same parent. When
                ' selectIndex stayed -1, no keys changed and the siblings are rebuilt in their old
                ' order.
                Dim row As DataRow

                'すべてのSpiralやItemを削除する
                For Each row In ParentItemRow
                    'Tree表示処理
                    NodeFullPath(NodeFullPath.Length - 1) = row.Item(ItemNameColumn)
                    Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)
                    Me.SelectedNode.Remove()
                Next

                'ソートしなおしてSpiralやItemを再追加する
                ParentItemRow = ItemTable.Select(SelectStr, ItemSortIDColumn)
                For Each row In ParentItemRow
                    'Tree表示処理
                    NodeFullPath(NodeFullPath.Length - 1) = row.Item(ItemNameColumn)
                    ' An ItemIcon below 0 means no image indexes were given.
                    If ItemIcon < 0 Then
                        AddNodeNormal(Me.Nodes, NodeFullPath)
                    Else
                        AddNodeNormal(Me.Nodes, NodeFullPath, ItemIcon, ItemSelectIcon)
                    End If
                Next
                'ノード選択処理
                NodeFullPath(NodeFullPath.Length - 1) = SelectNode
                ' The selection is restored by name on the newly added node.
                Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)
            End If
            Exit Sub
        End If

        ' A top-level group has no parent path; its siblings are the rows with position 0.
        If ParentNodeID < 0 Then
            ParentNodeID = 0
        End If

        ' The same swap and rebuild is done on groups; SetNodeName re-adds each group with its
        ' whole subtree, including items when AddItem is True.
        Dim SelectStrings As String = SpiralPositionColumn + " = '" + CStr(ParentNodeID) + "'"
        Dim ParentSpiralRow() As DataRow = SpiralTable.Select(SelectStrings, SpiralSortIDColumn)

        If ParentSpiralRow.Length > 0 Then
            Dim selectIndex As Integer = -1
            'まず選択中の組織のIndexを検索
            For i = 0 To ParentSpiralRow.Length - 1
                If ParentSpiralRow(i).Item(SpiralNameColumn) = SelectNode Then
                    selectIndex = i
                    Exit For
                End If
            Next

            If selectIndex = 0 Then
                'ノードの移動なしで終了
                Exit Sub
            End If

            If selectIndex > 0 Then
                Dim RowIndex As Integer
                Dim col As String
                Dim ConverSelect As DataRow

                ' Same key swap as for items. Example: keys X=10, Y=20 with Y selected give Y=10
                ' and X=20.
                Undo.BeginEdit(MoveNodeUndo)

                RowIndex = ParentSpiralRow(selectIndex).Item(SpiralSortIDColumn)
                'Itemを上にする
                ConverSelect = SpiralTable.NewRow
                For i = 0 To SpiralTable.Columns.Count - 1
                    col = SpiralTable.Columns(i).ColumnName
                    If col = SpiralSortIDColumn Then
                        ConverSelect(col) = ParentSpiralRow(selectIndex - 1).Item(col)
                    Else
                        ConverSelect(col) = ParentSpiralRow(selectIndex).Item(col)
                    End If
                Next
                Undo.EditRow(SpiralIDColumn, ParentSpiralRow(selectIndex), ConverSelect)

                'Spiralを下にする
                ConverSelect = SpiralTable.NewRow
                For i = 0 To SpiralTable.Columns.Count - 1
                    col = SpiralTable.Columns(i).ColumnName
                    If col = SpiralSortIDColumn Then
                        ConverSelect(col) = RowIndex
                    Else
                        ConverSelect(col) = ParentSpiralRow(selectIndex - 1).Item(col)
                    End If
                Next
                Undo.EditRow(SpiralIDColumn, ParentSpiralRow(selectIndex - 1), ConverSelect)

                Undo.EndEdit()
            End If


            Dim row As DataRow

            'すべてのSpiralやItemを削除する
            For Each row In ParentSpiralRow
                'Tree表示処理
                NodeFullPath(NodeFullPath.Length - 1) = row.Item(SpiralNameColumn)
                Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)
                Me.SelectedNode.Remove()
            Next

            'ソートしなおしてSpiralやItemを再追加する
            ParentSpiralRow = SpiralTable.Select(SelectStrings, SpiralSortIDColumn)

            For Each row In ParentSpiralRow

                'Tree表示処理
                NodeFullPath(NodeFullPath.Length - 1) = row.Item(SpiralNameColumn)
                SetNodeName(AddItem, row, NodeFullPath, SpiralIcon, SpiralSelectIcon, ItemIcon, ItemSelectIcon)

            Next

            'ノード選択処理
            NodeFullPath(NodeFullPath.Length - 1) = SelectNode
            Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)

        End If
    End Sub
#End Region

#Region "ノードを下位置に移動"
    ''' <summary>ノードを下位置に移動</summary>
    ''' <param name="AddItem">Itemをツリー表示するかの設定</param>
    ''' <param name="SpiralIcon">Spiralのアイコンデバイス</param>
    ''' <param name="SpiralSelectIcon">選択時のSpiralのアイコンデバイス</param>
    ''' <param name="ItemIcon">Itemのアイコンデバイス</param>
    ''' <param name="ItemSelectIcon">選択時のItemのアイコンデバイス</param>
    ''' <remarks></remarks>
    Public Sub DownNode(ByVal AddItem As Boolean, _
                        Optional ByVal SpiralIcon As Integer = -1, _
                        Optional ByVal SpiralSelectIcon As Integer = -1, _
                        Optional ByVal ItemIcon As Integer = -1, _
                        Optional ByVal ItemSelectIcon As Integer = -1)
        ' Mirror of UpNode that swaps with the next sibling instead of the previous one.
        Dim i As Integer

        If ItemSortIDColumn = Nothing Then
            Exit Sub
        End If

        Dim ParentNodeID As Integer = GetSpiralParentID()
        Dim SelectNode As String = Me.SelectedNode.Text
        Dim NodeFullPath() As String = Split(Me.SelectedNode.FullPath, "\")

        If GetSpiralID() < 0 Then
            If Not AddItem Then
                Exit Sub
            End If

            'Item処理
            Dim SelectStr As String = ItemPositionColumn + " = '" + CStr(ParentNodeID) + "'"
            Dim ParentItemRow() As DataRow = ItemTable.Select(SelectStr, ItemSortIDColumn)

            If ParentItemRow.Length > 0 Then
                Dim selectIndex As Integer = -1
                'まず選択中のアイテムのIndexを検索
                For i = 0 To ParentItemRow.Length - 1
                    If ParentItemRow(i).Item(ItemNameColumn) = SelectNode Then
                        selectIndex = i
                        Exit For
                    End If
                Next

                ' The last index is already at the bottom, so there is nothing to swap.
                If selectIndex = ParentItemRow.Length - 1 Then
                    Exit Sub
                End If

                If selectIndex < ParentItemRow.Length - 1 Then
                    Dim RowIndex As Integer
                    Dim col As String
                    Dim ConverSelect As DataRow

                    ' Example: keys A=1, B=2, C=3 with A selected give A=2 and B=1.
                    Undo.BeginEdit(MoveNodeUndo)

                    RowIndex = ParentItemRow(selectIndex).Item(ItemSortIDColumn)
                    'Itemを上にする
                    ConverSelect = ItemTable.NewRow
                    For i = 0 To ItemTable.Columns.Count - 1
                        col = ItemTable.Columns(i).ColumnName
                        If col = ItemSortIDColumn Then
                            ConverSelect(col) = ParentItemRow(selectIndex + 1).Item(col)
                        Else
                            ConverSelect(col) = ParentItemRow(selectIndex).Item(col)
                        End If
                    Next
                    Undo.EditRow(ItemIDColumn, ParentItemRow(selectIndex), ConverSelect)

                    'Spiralを下にする
                    ConverSelect = ItemTable.NewRow
                    For i = 0 To ItemTable.Columns.Count - 1
                        col = ItemTable.Columns(i).ColumnName
                        If col = ItemSortIDColumn Then
                            ConverSelect(col) = RowIndex
                        Else
                            ConverSelect(col) = ParentItemRow(selectIndex + 1).Item(col)
                        End If
                    Next
                    Undo.EditRow(ItemIDColumn, ParentItemRow(selectIndex + 1), ConverSelect)

                    Undo.EndEdit()
                End If


                Dim row As DataRow

                'すべてのSpiralやItemを削除する
                For Each row In ParentItemRow
                    'Tree表示処理
                    NodeFullPath(NodeFullPath.Length - 1) = row.Item(ItemNameColumn)
                    Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)
                    Me.SelectedNode.Remove()
                Next

                'ソートしなおしてSpiralやItemを再追加する
                ParentItemRow = ItemTable.Select(SelectStr, ItemSortIDColumn)
                For Each row In ParentItemRow
                    'Tree表示処理
                    NodeFullPath(NodeFullPath.Length - 1) = row.Item(ItemNameColumn)
                    If ItemIcon < 0 Then
                        AddNodeNormal(Me.Nodes, NodeFullPath)
                    Else
                        AddNodeNormal(Me.Nodes, NodeFullPath, ItemIcon, ItemSelectIcon)
                    End If
                Next
                'ノード選択処理
                NodeFullPath(NodeFullPath.Length - 1) = SelectNode
                Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)
            End If
            Exit Sub
        End If

        If ParentNodeID < 0 Then
            ParentNodeID = 0
        End If

        Dim SelectStrings As String = SpiralPositionColumn + " = '" + CStr(ParentNodeID) + "'"
        Dim ParentSpiralRow() As DataRow = SpiralTable.Select(SelectStrings, SpiralSortIDColumn)

        If ParentSpiralRow.Length > 0 Then
            Dim selectIndex As Integer = -1
            'まず選択中の組織のIndexを検索
            For i = 0 To ParentSpiralRow.Length - 1
                If ParentSpiralRow(i).Item(SpiralNameColumn) = SelectNode Then
                    selectIndex = i
                    Exit For
                End If
            Next

            If selectIndex = ParentSpiralRow.Length - 1 Then
                'ノードの移動なしで終了
                Exit Sub
            End If

            If selectIndex < ParentSpiralRow.Length - 1 Then
                Dim RowIndex As Integer
                Dim col As String
                Dim ConverSelect As DataRow

                ' Same key swap on the group table, using the next sibling.
                Undo.BeginEdit(MoveNodeUndo)

                RowIndex = ParentSpiralRow(selectIndex).Item(SpiralSortIDColumn)
                'Itemを上にする
                ConverSelect = SpiralTable.NewRow
                For i = 0 To SpiralTable.Columns.Count - 1
                    col = SpiralTable.Columns(i).ColumnName
                    If col = SpiralSortIDColumn Then
                        ConverSelect(col) = ParentSpiralRow(selectIndex + 1).Item(col)
                    Else
                        ConverSelect(col) = ParentSpiralRow(selectIndex).Item(col)
                    End If
                Next
                Undo.EditRow(SpiralIDColumn, ParentSpiralRow(selectIndex), ConverSelect)

                'Spiralを下にする
                ConverSelect = SpiralTable.NewRow
                For i = 0 To SpiralTable.Columns.Count - 1
                    col = SpiralTable.Columns(i).ColumnName
                    If col = SpiralSortIDColumn Then
                        ConverSelect(col) = RowIndex
                    Else
                        ConverSelect(col) = ParentSpiralRow(selectIndex + 1).Item(col)
                    End If
                Next
                Undo.EditRow(SpiralIDColumn, ParentSpiralRow(selectIndex + 1), ConverSelect)

                Undo.EndEdit()
            End If


            Dim row As DataRow

            'すべてのSpiralやItemを削除する
            For Each row In ParentSpiralRow
                'Tree表示処理
                NodeFullPath(NodeFullPath.Length - 1) = row.Item(SpiralNameColumn)
                Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)
                Me.SelectedNode.Remove()
            Next

            'ソートしなおしてSpiralやItemを再追加する
            ParentSpiralRow = SpiralTable.Select(SelectStrings, SpiralSortIDColumn)

            ' SetNodeName recreates each group and its descendants from the tables, so the
            ' children of the swapped groups move with them.
            For Each row In ParentSpiralRow

                'Tree表示処理
                NodeFullPath(NodeFullPath.Length - 1) = row.Item(SpiralNameColumn)
                SetNodeName(AddItem, row, NodeFullPath, SpiralIcon, SpiralSelectIcon, ItemIcon, ItemSelectIcon)

            Next

            'ノード選択処理
            NodeFullPath(NodeFullPath.Length - 1) = SelectNode
            Me.SelectedNode = GetNodeNormal(Me.Nodes, NodeFullPath)

        End If
    End Sub
#End Region

    Public Function SpiralMoveTop(ByVal SpiralRow As DataRow) As Boolean
        ' Position 0 makes the group a top-level row, which GetTopRows and GetSpiralID start from;
        ' going through MoveSpiralRow keeps the same undo handling as a drag move.
        Return MoveSpiralRow(SpiralRow, 0)
    End Function

#Region "ノード追加"
    ''' <summary>
    ''' スパイラルデータを設定するTreeViewの作成。
    ''' </summary>
    ''' <param name="AddItem">Itemも表示するため設定(現在はIconイメージの為にもよう)</param>
    ''' <param name="SpiralIcon">Spiralのアイコンデバイス</param>
    ''' <param name="SpiralSelectIcon">選択時のSpiralのアイコンデバイス</param>
    ''' <param name="ItemIcon">Itemのアイコンデバイス</param>
    ''' <param name="ItemSelectIcon">選択時のItemのアイコンデバイス</param>
    ''' <remarks></remarks>
    Public Sub CreateTreeView(ByVal AddItem As Boolean, _
                              Optional ByVal SpiralIcon As Integer = -1, _
                              Optional ByVal SpiralSelectIcon As Integer = -1, _
                              Optional ByVal ItemIcon As Integer = -1, _
                              Optional ByVal ItemSelectIcon As Integer = -1)
        Dim TopNodeRow() As DataRow
        Dim NodeFullPath(0) As String
        Dim row As DataRow

        ' Nodes are added to the existing Nodes collection and AddNormal reuses nodes whose names
        ' match, so calling this on a filled tree adds no duplicate nodes for paths already
        ' present.
        TopNodeRow = GetTopRows()

        For Each row In TopNodeRow
            'Tree表示処理
            NodeFullPath(0) = row.Item(SpiralNameColumn)
            ' Each top group starts a one-element path that SetNodeName extends by one name per
            ' level.
            SetNodeName(AddItem, row, NodeFullPath, SpiralIcon, SpiralSelectIcon, ItemIcon, ItemSelectIcon)
        Next

    End Sub

    Private Function SetNodeName(ByVal AddItem As Boolean, ByVal masterRow As DataRow, ByVal NodeName() As String, _
                                 Optional ByVal SpiralIcon As Integer = -1, _
                                 Optional ByVal SpiralSelectIcon As Integer = -1, _
                                 Optional ByVal ItemIcon As Integer = -1, _
                                 Optional ByVal ItemSelectIcon As Integer = -1) As Boolean
        Dim strSelect As String
        Dim ChildRow() As DataRow
        Dim ChildItemRow() As DataRow
        'Spiral処理
        strSelect = SpiralPositionColumn & " = '" & masterRow.Item(SpiralIDColumn) & "'"
        ' Both child lookups here sort only when ItemSortIDColumn is set; without it the rows come
        ' in the order Select returns them.
        If ItemSortIDColumn = Nothing Then
            ChildRow = SpiralTable.Select(strSelect)
        Else
            ChildRow = SpiralTable.Select(strSelect, SpiralSortIDColumn)
        End If

        ' A group with no child groups is added as a leaf node. A group with children gets no call
        ' of its own: AddNormal creates it as an intermediate node while adding its first
        ' descendant, using the icons passed for that descendant.
        If ChildRow.Length = 0 Then
            If SpiralIcon < 0 Then
                Me.AddNodeNormal(Me.Nodes, NodeName)
            Else
                Me.AddNodeNormal(Me.Nodes, NodeName, SpiralIcon, SpiralSelectIcon)
            End If
        Else
            For Each row As DataRow In ChildRow

                'NodeNameの高さを合わせる処理
                Dim NodeNameIndex(NodeName.Length - 1) As String
                ' Assigning the array copies only the reference; ReDim Preserve then allocates a
                ' longer copy, so the caller's NodeName stays unchanged for the next sibling.
                ' Example: ["Sales"] becomes ["Sales","East"] for child East.
                NodeNameIndex = NodeName
                ReDim Preserve NodeNameIndex(NodeNameIndex.Length)

                NodeNameIndex(NodeNameIndex.Length - 1) = row.Item(SpiralNameColumn)

                SetNodeName(AddItem, row, NodeNameIndex, SpiralIcon, SpiralSelectIcon, ItemIcon, ItemSelectIcon)

            Next
        End If

        ' Items are added after the child groups, so they appear below them under the same node.
        If AddItem Then
            'Item処理
            strSelect = ItemPositionColumn & " = '" & masterRow.Item(SpiralIDColumn) & "'"
            If ItemSortIDColumn = Nothing Then
                ChildItemRow = ItemTable.Select(strSelect)
            Else
                ChildItemRow = ItemTable.Select(strSelect, ItemSortIDColumn)
            End If

            AddTreeViewItem(ChildItemRow, NodeName, ItemIcon, ItemSelectIcon)

        End If
    End Function

    ''' <summary>
    ''' Itemの追加
    ''' </summary>
    ''' <param name="ItemRow">連結情報を含むitemのrow</param>
    ''' <param name="NodeName">表示位置情報を含めたnameの指定</param>
    ''' <param name="ItemIcon">Itemのicon設定</param>
    ''' <param name="ItemSelectIcon">選択中のItemのicon設定</param>
    ''' <remarks></remarks>
    Private Sub AddTreeViewItem(ByVal ItemRow() As DataRow, ByVal NodeName() As String, _
                                ByVal ItemIcon As Integer, ByVal ItemSelectIcon As Integer)
        'NodeNameの高さを合わせる処理
        For Each row As DataRow In ItemRow

            'NodeNameの高さを合わせる処理
            Dim NodeNameIndex() As String
            ' As in SetNodeName, ReDim Preserve makes a new array, so each item path is the group
            ' path plus the item name and NodeName is not changed.
            NodeNameIndex = NodeName
            ReDim Preserve NodeNameIndex(NodeNameIndex.Length)
            NodeNameIndex(NodeNameIndex.Length - 1) = row.Item(ItemNameColumn)

            If ItemIcon < 0 Then
                Me.AddNodeNormal(Me.Nodes, NodeNameIndex)
            Else
                Me.AddNodeNormal(Me.Nodes, NodeNameIndex, ItemIcon, ItemSelectIcon)
            End If
        Next
    End Sub

    ''' <summary>ノードの追加 通常順</summary>
    ''' <param name="TargetNode">追加するクラスノード名称の指定</param>
    ''' <param name="NodeName">追加するノード名称</param>
    ''' <remarks></remarks>
    Public Function AddNodeNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String, _
                                  Optional ByVal imageIndex As Integer = -1, Optional ByVal selectedImageIndex As Integer = -1) As TreeNode
        ' The recursive AddNormal leaves the last node of the path in TNode, which is returned.
        AddNormal(TargetNode, NodeName, imageIndex, selectedImageIndex)
        Return Me.TNode
    End Function

    Sub AddNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer)
        Dim i As Integer
        ' Walks the path from its first element: each level reuses the first child with that text
        ' or creates one, so intermediate nodes get the same icons as the leaf. Example:
        ' ["Sales","East"] finds or adds Sales in the given collection, then East under Sales.
        Dim childNode As TreeNode = GetChildNode(TargetNode, NodeName(0))

        If childNode Is Nothing Then
            Dim node As TreeNode
            If imageIndex < 0 Then
                node = New TreeNode(NodeName(0))
            Else
                node = New TreeNode(NodeName(0), imageIndex, selectedImageIndex)
            End If

            TargetNode.Add(node)
            childNode = GetChildNode(TargetNode, NodeName(0))
        End If

        If NodeName.Length - 1 = 0 Then
            TNode = childNode
            Exit Sub
        End If

        ' The first element is dropped and the rest is passed to the next level down.
        Dim SearchNodeName(NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            SearchNodeName(i) = NodeName(i + 1)
        Next

        AddNormal(childNode.Nodes, SearchNodeName, imageIndex, selectedImageIndex)

    End Sub

    ''' <summary>ノードの追加 逆順</summary>
    ''' <param name="TargetNode">追加するクラスノード名称の指定</param>
    ''' <param name="NodeName">追加するノード名称</param>
    ''' <remarks></remarks>
    Public Function NodeAddRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String, _
                                  Optional ByVal imageIndex As Integer = -1, Optional ByVal selectedImageIndex As Integer = -1) As TreeNode
        AddRevers(TargetNode, NodeName, imageIndex, selectedImageIndex)
        Return Me.TNode
    End Function

    Sub AddRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer)
        Dim i As Integer
        ' Same walk as AddNormal, but the path is read from its end, so the last element is the
        ' outermost level. Example: ["East","Sales"] handles Sales first, then East under it.
        Dim childNode As TreeNode = GetChildNode(TargetNode, NodeName(NodeName.Length - 1))

        If childNode Is Nothing Then
            Dim node As TreeNode
            If imageIndex < 0 Then
                node = New TreeNode(NodeName(NodeName.Length - 1))
            Else
                node = New TreeNode(NodeName(NodeName.Length - 1), imageIndex, selectedImageIndex)
            End If
            TargetNode.Add(node)
            childNode = GetChildNode(TargetNode, NodeName(NodeName.Length - 1))
        End If

        If NodeName.Length - 1 = 0 Then
            TNode = childNode
            Exit Sub
        End If

        Dim SearchNodeName(NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            SearchNodeName(i) = NodeName(i)
        Next
        AddRevers(childNode.Nodes, SearchNodeName, imageIndex, selectedImageIndex)
    End Sub
#End Region

#Region "データーの追加"
    ''' <summary>
    ''' Spiral追加
    ''' </summary>
    ''' <param name="newName">追加する名称</param>
    ''' <param name="parentPosition">親IDの設定</param>
    ''' <remarks></remarks>
    Public Sub AddSpiral(ByVal newName As String, ByVal parentPosition As Integer)
        Dim row As DataRow
        ' Zero adds a top-level group; any other value is the parent group's ID.
        If parentPosition = 0 Then

            row = Me.SpiralTable.NewRow

            ' A new ID is the largest ID plus one, or 1 in an empty table.
            row.Item(SpiralIDColumn) = Val(Me.SpiralTable.Compute("Max(" & SpiralIDColumn & ")", Nothing).ToString) + 1
            row.Item(SpiralNameColumn) = newName
            row.Item(SpiralPositionColumn) = 0

            ' Recorded as one step named AddNodeUndo; no tree node is added here.
            Undo.BeginEdit(AddNodeUndo)
            Undo.AddRow(SpiralIDColumn, row)
            Undo.EndEdit()
        Else
            row = Me.SpiralTable.NewRow

            row.Item(SpiralIDColumn) = Val(Me.SpiralTable.Compute("Max(" & SpiralIDColumn & ")", Nothing).ToString) + 1
            row.Item(SpiralNameColumn) = newName
            row.Item(SpiralPositionColumn) = parentPosition

            Undo.BeginEdit(AddNodeUndo)
            Undo.AddRow(SpiralIDColumn, row)
            Undo.EndEdit()

        End If
    End Sub

    ''' <summary>
    ''' Item追加
    ''' </summary>
    ''' <param name="newName">追加する名称</param>
    ''' <remarks></remarks>
    Public Function AddItem(ByVal newName As String) As DataRow
        Dim parentID As Integer = Me.GetSpiralID()

        Dim row As DataRow = Me.ItemTable.NewRow

        ' Uses the same largest-ID-plus-one rule as AddSpiral. The item is placed under the
        ' selected group.
        row.Item(ItemIDColumn) = Val(Me.ItemTable.Compute("Max(" & ItemIDColumn & ")", Nothing).ToString) + 1
        row.Item(ItemNameColumn) = newName
        row.Item(ItemPositionColumn) = parentID

        ' No tree node is added here either.
        Undo.BeginEdit(AddNodeUndo)
        Undo.AddRow(ItemIDColumn, row)
        Undo.EndEdit()
        ' The undo log adds a copy of row; that copy is the table's last row.
        Return Me.ItemTable.Rows(Me.ItemTable.Rows.Count - 1)
    End Function
#End Region

#Region "データーの削除"
    ''' <summary>
    ''' Spiral削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteUnder()
        ' With nothing selected, the method returns before any undo step is opened.
        If IsNothing(Me.SelectedNode) Then
            Exit Sub
        End If

        'Undo開始
        Undo.BeginEdit(DeleteNodeUndo)

        ' Every deletion below falls between this BeginEdit and the EndEdit at the end, under the
        ' DeleteNodeUndo name.
        Dim spiralID As Integer = GetSpiralID()
        ' An item row is deleted and its node removed here. For a group, the rows of the whole
        ' subtree are deleted and its node removed.
        If spiralID < 0 Then
            Dim ItemRow As DataRow = Me.GetSelectItemRow()
            Undo.DeleteRow(ItemIDColumn, ItemRow)

            Me.SelectedNode.Remove()
        Else
            Dim SpiralRow As DataRow = GetSelectSpiralRow()
            ' Descendant rows are deleted first, then the group's own row.
            DelUnderItem(GetSpiralID())
            Undo.DeleteRow(SpiralIDColumn, SpiralRow)

            Me.SelectedNode.Remove()
        End If

        'Undo終了
        Undo.EndEdit()
    End Sub
    ''' <summary>
    ''' Spiral削除処理(該当SpiralIDに存在するItemやSpiralの削除)
    ''' </summary>
    ''' <param name="MasterID">基点となるSpiralID</param>
    ''' <remarks></remarks>
    Private Sub DelUnderItem(ByVal MasterID As Integer)

        Dim strSelect As String
        Dim UnderSpiralRow() As DataRow
        Dim UnderItemRow() As DataRow

        ' Depth-first: the group's items first, then for each child group its subtree before its
        ' own row. Example: for group 1 with child group 2 holding item 9, the items of 1 are
        ' deleted, then item 9, then row 2; DeleteUnder then deletes row 1.
        strSelect = ItemPositionColumn + " = '" + CStr(MasterID) + "'"
        UnderItemRow = ItemTable.Select(strSelect)
        For Each item As DataRow In UnderItemRow
            Undo.DeleteRow(ItemIDColumn, item)
        Next

        strSelect = SpiralPositionColumn + " = '" + CStr(MasterID) + "'"
        UnderSpiralRow = SpiralTable.Select(strSelect)
        For Each childRow As DataRow In UnderSpiralRow
            Me.DelUnderItem(CType(childRow.Item(SpiralIDColumn), Integer))

            Undo.DeleteRow(SpiralIDColumn, childRow)
        Next
    End Sub
#End Region

#Region "ID検索処理"
    ''' <summary>
    ''' 選択されているスパイラルのID検索
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpiralID() As Integer
        ' No selection gives -1, the same value as an item or an unmatched path.
        If Me.SelectedNode Is Nothing Then
            Return -1
        Else
            Dim NodeString() As String = Split(Me.SelectedNode.FullPath, PathSeparator)
            Return GetSpiralID(NodeString)
        End If
    End Function

    ''' <summary>
    ''' スパイラルの親IDを検索
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpiralParentID() As Integer
        Dim i As Integer
        ' Requires a selected node. A one-element path is a top-level node and gives -1.
        Dim NodeFullPath() As String = Split(Me.SelectedNode.FullPath, PathSeparator)
        ' 先頭のNothing項番は除外 '
        If NodeFullPath.Length = 1 Then
            Return -1
        End If
        ' The node's own text is split as well, so a name containing PathSeparator removes as many
        ' path elements as it spans. Example: path "Sales\East\A\B" for a node whose text is "A\B"
        ' leaves ["Sales","East"].
        Dim NodeName() As String = Split(Me.SelectedNode.Text, PathSeparator)
        ' 先頭のNothing項番は除外 '
        Dim NodeNameTarget() As String
        If NodeName.Length = 1 Then
            ' A plain name drops just the last element.
            ReDim NodeNameTarget(NodeFullPath.Length - 2)
            For i = 0 To NodeNameTarget.Length - 1
                NodeNameTarget(i) = NodeFullPath(i)
            Next
        Else
            ReDim NodeNameTarget(NodeFullPath.Length - NodeName.Length - 1)
            For i = 0 To NodeNameTarget.Length - 1
                NodeNameTarget(i) = NodeFullPath(i)
            Next
        End If

        ''選択されているSelectedNodeは、Spiral扱いとなる為この判定で十分
        Return GetSpiralID(NodeNameTarget)
    End Function

    ''' <summary>
    ''' スパイラルの親IDを検索
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTargetID(ByVal parentNode As TreeNode) As Integer
        ' Resolves any node, not only the selection, through the same path search: a group gives
        ' its ID, and an item or an unmatched path gives -1.
        Dim NodeFullPath() As String = Split(parentNode.FullPath, PathSeparator)

        Return GetSpiralID(NodeFullPath)
    End Function

    ''' <summary>
    ''' スパイラルの親IDを検索
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTargetParentID(ByVal parentNode As TreeNode) As Integer
        Dim i As Integer
        ' Drops only the last path element, without the separator-in-name handling of
        ' GetSpiralParentID; a top-level node gives -1.
        Dim NodeFullPath() As String = Split(parentNode.FullPath, PathSeparator)
        ' 先頭のNothing項番は除外 '
        If NodeFullPath.Length = 1 Then
            Return -1
        End If
        Dim NodeNameTarget(NodeFullPath.Length - 2) As String
        For i = 0 To NodeNameTarget.Length - 1
            NodeNameTarget(i) = NodeFullPath(i)
        Next

        ''選択されているSelectedNodeは、Spiral扱いとなる為この判定で十分
        Return GetSpiralID(NodeNameTarget)

    End Function


    ''' <summary>スパイラルID検索メイン処理</summary>
    ''' <param name="NodeName">処理するノード名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSpiralID(ByVal NodeName() As String) As Integer
        Dim i As Integer
        Dim SpiralRow() As DataRow
        Dim localNodeName() As String
        Dim strSelect As String
        ' Quotes in a name are doubled for the filter text. Any exception in the lookup, such as
        ' for an empty path, is swallowed, and the function then returns 0, the top level.
        Try

            Dim SpiralID As Integer
            'InIndexまでの走査を実行
            strSelect = SpiralPositionColumn + " = 0 AND " + _
                        SpiralNameColumn + " = '" + Replace(NodeName(0), "'", "''") + "'"
            ' Top level: rows with position 0 and the first name. Several rows can match, and each
            ' is tried in turn below.
            SpiralRow = SpiralTable.Select(strSelect)
            ' A one-element path is a top-level group; its ID is returned, or -1 when no row
            ' matched.
            If NodeName.Length = 1 Then
                'InIndexの場合の処理
                For Each masterRow As DataRow In SpiralRow
                    If masterRow(SpiralNameColumn) = NodeName(0) Then
                        'ID取得終了
                        SpiralID = masterRow(SpiralIDColumn)
                        Return SpiralID
                    End If
                Next
                SpiralID = -1
                Return SpiralID
            Else
                'InIndex以降の処理
                ReDim localNodeName(NodeName.Length - 2)
                ' The rest of the path, without the first name, is searched under each matching
                ' top-level row.
                For i = 0 To NodeName.Length - 2
                    localNodeName(i) = NodeName(i + 1)
                Next

                For Each masterRow As DataRow In SpiralRow
                    'ID取得終了
                    SpiralID = searchChildID(localNodeName, masterRow(SpiralIDColumn))
                    ' Only an ID above 0 counts as found, so the first branch that resolves the
                    ' whole path wins.
                    If SpiralID > 0 Then
                        Return SpiralID
                    End If
                Next

                SpiralID = -1
                Return SpiralID
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' スパイラルＩＤの検索
    ''' </summary>
    ''' <param name="NodeName">処理対象ノード名称</param>
    ''' <param name="MasterID">ベースとなるスパイラルID情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function searchChildID(ByVal NodeName() As String, ByVal MasterID As Integer) As Integer
        Dim ChildRow() As DataRow
        Dim SpiralID As Integer
        'Spiral処理
        Dim strSelect As String = SpiralPositionColumn + " = '" + CStr(MasterID) + "'"
        ' Children of MasterID are read once per level and compared with NodeName(0) in code. A
        ' one-element path returns the matching child's ID; a longer one continues under every
        ' child with that name until one gives an ID above 0. Example: ["East","North"] under
        ' Sales finds East, then North under East.
        ChildRow = SpiralTable.Select(strSelect)
        'InIndex以降の処理
        If NodeName.Length = 1 Then
            'InIndexの場合の処理
            For Each masterRow As DataRow In ChildRow
                If masterRow(SpiralNameColumn) = NodeName(0) Then
                    SpiralID = masterRow(SpiralIDColumn)
                    'ID取得終了
                    Return SpiralID
                End If
            Next
            ' -1 tells the caller this branch does not contain the path.
            SpiralID = -1
            'ID取得終了
            Return SpiralID
        Else
            Dim localNodeName() As String
            'InIndex以降の処理
            ReDim localNodeName(NodeName.Length - 2)
            For i As Integer = 0 To NodeName.Length - 2
                localNodeName(i) = NodeName(i + 1)
            Next

            For Each masterRow As DataRow In ChildRow
                If masterRow(SpiralNameColumn) = NodeName(0) Then
                    SpiralID = searchChildID(localNodeName, masterRow(SpiralIDColumn))
                    If SpiralID > 0 Then

                        'ID取得終了
                        Return SpiralID
                    End If
                End If
            Next

            SpiralID = -1
            'ID取得終了
            Return SpiralID
        End If
    End Function
#End Region

#Region "リネーム等でのノード取得"
    ''' <summary>リネーム等でのノード取得</summary>
    ''' <param name="TargetNode">追加するクラスノード名称の指定</param>
    ''' <param name="NodeName">追加するノード名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChildNode(ByVal TargetNode As TreeNodeCollection, ByVal NodeName As String) As TreeNode
        ' Scans one level only; with duplicate texts the first node wins, and Nothing means no
        ' match.
        For Each tChild As TreeNode In TargetNode
            If tChild.Text = NodeName Then
                Return tChild
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>ノードの取得 通常順</summary>
    ''' <param name="TargetNode">追加するクラスノード名称の指定</param>
    ''' <param name="NodeName">追加するノード名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNodeNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String) As TreeNode
        ' SelectNormal leaves the found node in TNode, which is read here.
        SelectNormal(TargetNode, NodeName)
        Return Me.TNode
    End Function

    ''' <summary>
    ''' Stops at the first Nothing element and returns the node reached so far. TNode is Nothing
    ''' when the last name is not found. A missing intermediate name leaves childNode as Nothing,
    ''' and the next call then fails.
    ''' </summary>
    Private Sub SelectNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String)
        Dim i As Integer
        Dim childNode As TreeNode = GetChildNode(TargetNode, NodeName(0))

        If NodeName.Length - 1 = 0 Then
            TNode = childNode
            Exit Sub
        End If

        Dim SearchNodeName(NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            SearchNodeName(i) = NodeName(i + 1)
        Next
        If SearchNodeName(0) Is Nothing Then
            TNode = childNode
            Exit Sub
        End If

        SelectNormal(childNode.Nodes, SearchNodeName)
    End Sub

    ''' <summary>ノードの取得 逆順</summary>
    ''' <param name="TargetNode">追加するクラスノード名称の指定</param>
    ''' <param name="NodeName">追加するノード名称</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNodeRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String) As TreeNode
        SelectRevers(TargetNode, NodeName)
        Return Me.TNode
    End Function

    Private Sub SelectRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String)
        Dim i As Integer
        ' Mirror of SelectNormal that reads the path from its end: the last element is the
        ' outermost level, and a Nothing in the last remaining slot ends the search at the node
        ' reached.
        Dim childNode As TreeNode = GetChildNode(TargetNode, NodeName(NodeName.Length - 1))

        If NodeName.Length - 1 = 0 Then
            TNode = childNode
            Exit Sub
        End If

        Dim SearchNodeName(NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            SearchNodeName(i) = NodeName(i)
        Next
        If SearchNodeName(SearchNodeName.Length - 1) Is Nothing Then
            TNode = childNode
            Exit Sub
        End If

        SelectRevers(childNode.Nodes, SearchNodeName)
    End Sub
#End Region

#Region "選択Row等の取得"
    ''' <summary>
    ''' スパイラルのTopを処理する為のSpiralTable からDataRowの戻り
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTopRows() As DataRow()
        ' Top-level groups are the rows with position 0; they are sorted by SpiralSortIDColumn
        ' only when ItemSortIDColumn is set, as in SetNodeName.
        If ItemSortIDColumn = Nothing Then
            Return SpiralTable.Select(SpiralPositionColumn + " = 0")
        Else
            Return SpiralTable.Select(SpiralPositionColumn + " = 0", SpiralSortIDColumn)
        End If
    End Function

    ''' <summary>
    ''' SelectedNodeのSpiralRow取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectSpiralRow() As DataRow
        ' Returns Nothing when no row has the ID found for the selection, such as -1 for an item.
        Dim SpiralItemRow() As DataRow = SpiralTable.Select(SpiralIDColumn + " = " + CStr(GetSpiralID))
        If SpiralItemRow.Length = 0 Then
            Return Nothing
        Else
            Return SpiralItemRow(0)
        End If
    End Function

    ''' <summary>
    ''' SelectedNodeのItemRow取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectItemRow() As DataRow
        Dim ItemRow() As DataRow
        Dim NodeName() As String = Split(Me.SelectedNode.FullPath, PathSeparator)

        If NodeName.Length = 0 Then

        Else
            ' An item is found by the owning group's ID and its own name, the last path element;
            ' Nothing is returned when no row matches.
            Dim strSelect As String = ItemPositionColumn + " = " + CStr(GetSpiralParentID()) + " AND " + _
                                          ItemNameColumn + " = '" + Replace(NodeName(NodeName.Length - 1), "'", "''") + "'"

            ItemRow = ItemTable.Select(strSelect)
            If ItemRow.Length = 0 Then
                Return Nothing
            Else
                Return ItemRow(0)
            End If
        End If
    End Function

    ''' <summary>
    ''' SelectedNodeのChildRow群取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChildRows() As DataRow()
        'Item表示時は要注意
        If GetSpiralID() < 0 Then
            ' Returns Nothing rather than an empty array when the selection is not a group, so
            ' callers must check for Nothing.
            Return Nothing
        End If
        Return SpiralTable.Select(SpiralPositionColumn + " = '" + CStr(GetSpiralID()) + "'")
    End Function

    ''' <summary>
    ''' 指定したSpiralIDのChildRow群取得
    ''' </summary>
    ''' <param name="SpiralID">対象親ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChildRows(ByVal SpiralID As Integer) As DataRow()
        'Item表示時は要注意
        If SpiralID < 0 Then
            ' Same rule as the overload without arguments: a negative ID gives Nothing.
            Return Nothing
        End If
        Return SpiralTable.Select(SpiralPositionColumn + " = '" + CStr(SpiralID) + "'")
    End Function
#End Region


    Private Sub SpiralTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Active only when TenKeyEnable is True; every key below needs a selected node.
        If TenKeyEnable = False Then
            Exit Sub
        End If
        Select Case e.KeyCode
            ' NumPad2 and NumPad8 move the selection to the next or previous visible node and stop
            ' at the ends; NumPad4 collapses and NumPad6 expands the selected node.
            Case Keys.NumPad2
                If Not Me.SelectedNode.NextVisibleNode Is Nothing Then
                    Me.SelectedNode = Me.SelectedNode.NextVisibleNode
                End If
            Case Keys.NumPad4
                Me.SelectedNode.Collapse()
            Case Keys.NumPad6
                Me.SelectedNode.Expand()
            Case Keys.NumPad8
                If Not Me.SelectedNode.PrevVisibleNode Is Nothing Then
                    Me.SelectedNode = Me.SelectedNode.PrevVisibleNode
                End If
        End Select

    End Sub

End Class
