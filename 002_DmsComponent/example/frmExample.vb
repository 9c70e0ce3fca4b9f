''' <summary>
''' Example for DmsComponent: a SpiralTreeView over a table of groups and a table of items, its
''' edits recorded by a FlexUndo. Double-click a node to rename it, drag it onto a group to move it,
''' and use the number pad (8, 2, 4, 6) to move through the tree.
''' </summary>
Public Class frmExample
    Inherits Form

    Private ReadOnly Dst As New DataSet
    Private ReadOnly Undo As FlexUndo
    Private ReadOnly tvSpiral As New SpiralTreeView
    Private NewNo As Integer

    Public Sub New()
        Dim tblSpiral As DataTable = Dst.Tables.Add("Spiral")
        tblSpiral.Columns.Add("SpiralID", GetType(Integer))
        tblSpiral.Columns.Add("SortID", GetType(Integer)).AutoIncrement = True
        tblSpiral.Columns.Add("SpiralName", GetType(String))
        tblSpiral.Columns.Add("ParentID", GetType(Integer))
        tblSpiral.Rows.Add(1, 1, "Sales", 0)
        tblSpiral.Rows.Add(2, 2, "Development", 0)
        tblSpiral.Rows.Add(3, 1, "Tokyo", 1)
        tblSpiral.Rows.Add(4, 2, "Osaka", 1)
        Dim tblItem As DataTable = Dst.Tables.Add("Item")
        tblItem.Columns.Add("ItemID", GetType(Integer))
        tblItem.Columns.Add("SortID", GetType(Integer)).AutoIncrement = True
        tblItem.Columns.Add("ItemName", GetType(String))
        tblItem.Columns.Add("SpiralID", GetType(Integer))
        tblItem.Rows.Add(1, 1, "Sato", 3)
        tblItem.Rows.Add(2, 2, "Suzuki", 3)
        tblItem.Rows.Add(3, 1, "Tanaka", 4)
        tblItem.Rows.Add(4, 1, "Ito", 2)

        ' The log of an earlier run does not fit this new data.
        Undo = New FlexUndo(Dst)
        Undo.OperationClear()

        With tvSpiral
            .Dock = DockStyle.Fill
            .SpiralTable = tblSpiral
            .SpiralIDColumn = "SpiralID"
            .SpiralSortIDColumn = "SortID"
            .SpiralNameColumn = "SpiralName"
            .SpiralPositionColumn = "ParentID"
            .ItemTable = tblItem
            .ItemIDColumn = "ItemID"
            .ItemSortIDColumn = "SortID"
            .ItemNameColumn = "ItemName"
            .ItemPositionColumn = "SpiralID"
            .Undo = Undo
            .AddNodeUndo = "Add"
            .MoveNodeUndo = "Move"
            .RenameNodeUndo = "Rename"
            .DeleteNodeUndo = "Delete"
            .LabelEdit = True
            .TenKeyEnable = True
        End With

        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 64}
        AddButton(pnlButtons, "Add Group", Sub()
                                               NewNo += 1
                                               tvSpiral.AddSpiral("Group " & NewNo, Math.Max(tvSpiral.GetSpiralID(), 0))
                                           End Sub)
        AddButton(pnlButtons, "Add Item", Sub()
                                              NewNo += 1
                                              If tvSpiral.GetSpiralID() > 0 Then tvSpiral.AddItem("Item " & NewNo)
                                          End Sub)
        AddButton(pnlButtons, "Delete", AddressOf tvSpiral.DeleteUnder)
        AddButton(pnlButtons, "Up", Sub() If tvSpiral.SelectedNode IsNot Nothing Then tvSpiral.UpNode(True))
        AddButton(pnlButtons, "Down", Sub() If tvSpiral.SelectedNode IsNot Nothing Then tvSpiral.DownNode(True))
        AddButton(pnlButtons, "Undo", Sub() Undo.Undo(Undo.GetUndoNo()))
        AddButton(pnlButtons, "Redo", Sub() Undo.Redo(Undo.GetRedoNo()))

        ' Mono's TreeNodeCollection.Remove leaves a dragged child node in place, so the tree is
        ' built again once a drag has moved its row.
        AddHandler tvSpiral.ItemDrag, Sub() Rebuild()

        Controls.Add(tvSpiral)
        Controls.Add(pnlButtons)
        ClientSize = New Drawing.Size(400, 360)
        Text = "SpiralTreeView example"
        Rebuild()
    End Sub

    ''' <summary>Each button acts on the selected node, then the tree is built again from the rows.</summary>
    Private Sub AddButton(ByVal pnlButtons As FlowLayoutPanel, ByVal Caption As String, ByVal Action As Action)
        Dim btn As New Button With {.Text = Caption, .AutoSize = True}
        AddHandler btn.Click, Sub()
                                  Action()
                                  Rebuild()
                              End Sub
        pnlButtons.Controls.Add(btn)
    End Sub

    Private Sub Rebuild()
        Dim SelectedPath As String = If(tvSpiral.SelectedNode Is Nothing, Nothing, tvSpiral.SelectedNode.FullPath)
        tvSpiral.Nodes.Clear()
        tvSpiral.CreateTreeView(True)
        tvSpiral.ExpandAll()
        ' Selects the same path again, as far as it still stands.
        If SelectedPath Is Nothing Then Exit Sub
        Dim Nodes As TreeNodeCollection = tvSpiral.Nodes
        For Each Name As String In Split(SelectedPath, tvSpiral.PathSeparator)
            Dim Node As TreeNode = tvSpiral.GetChildNode(Nodes, Name)
            If Node Is Nothing Then Exit For
            tvSpiral.SelectedNode = Node
            Nodes = Node.Nodes
        Next
    End Sub

    Public Shared Sub Main()
        Application.Run(New frmExample)
    End Sub
End Class
