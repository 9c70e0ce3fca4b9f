''' <summary>
''' Exercises SpiralTreeView against the small two-table DataSet from NewSpiralData. xUnit builds a
''' new instance for each test, so every test gets a fresh data set, form and tree, and Dispose
''' closes the form and deletes the undo log. The constructor binds the Spiral table as groups and
''' the Item table as leaves, shows the form, and builds and expands the whole tree before any test
''' runs. Tests find nodes through Node, which resolves a backslash path with GetNodeNormal. They
''' drive edits, key presses and drags through the nested TestTree, then check both the nodes and
''' the table cells.
''' </summary>
Public Class SpiralTreeViewTests
    Implements IDisposable

    ''' <summary>Raises the events a user's keys, label edits and drags raise.</summary>
    Private Class TestTree
        Inherits SpiralTreeView

        ''' <summary>Double-clicks the node, types the label and ends the edit.</summary>
        Public Function EditLabel(ByVal node As TreeNode, ByVal label As String) As Boolean
            ' Selecting the node first aims the double-click at it. The next line relies on that
            ' click leaving a TextBox among the tree's child controls, and First throws if there
            ' is none.
            SelectedNode = node
            OnDoubleClick(EventArgs.Empty)
            Controls.OfType(Of TextBox)().First().Text = label
            ' EndEdit(False) commits the typed label instead of cancelling it. Success is judged
            ' by whether the node text now equals the label, so a refused rename returns False.
            node.EndEdit(False)
            Return node.Text = label
        End Function

        Public Sub Press(ByVal key As Keys)
            ' Calling the protected handler directly delivers the key without the tree needing
            ' focus or a real keyboard.
            OnKeyDown(New KeyEventArgs(key))
        End Sub

        Public Function DragOnto(ByVal source As TreeNode, ByVal target As TreeNode, ByVal keyState As Integer) As DragEventArgs
            ' Aiming two pixels inside the target's top-left corner makes the hit test land on the
            ' target row. The point is converted to screen coordinates because DragEventArgs
            ' carries screen positions.
            Dim at As Point = PointToScreen(New Point(target.Bounds.X + 2, target.Bounds.Y + 2))
            ' keyState is passed through as raw key-state bits, where 8 is the Ctrl bit the tests
            ' use to ask for a copy. Effect starts at None, so only the tree's DragOver can allow
            ' the drop.
            Dim e As New DragEventArgs(New DataObject(source), keyState, at.X, at.Y, DragDropEffects.All, DragDropEffects.None)
            OnDragOver(e)
            ' As with a real drag, the drop only follows when DragOver set an effect, so a refused
            ' drag returns Effect None and changes nothing.
            If e.Effect <> DragDropEffects.None Then OnDragDrop(e)
            Return e
        End Function
    End Class

    Private ReadOnly dst As DataSet = NewSpiralData()
    Private ReadOnly frm As New Form With {.ClientSize = New Size(300, 400)}
    ''' <summary>
    ''' Spiral rows are groups whose ParentID is the position column, with 0 meaning top level. Item
    ''' rows are leaves whose SpiralID names their group, matching the columns NewSpiralData
    ''' creates.
    ''' </summary>
    Private ReadOnly tv As New TestTree With {.Dock = DockStyle.Fill, .SpiralTable = dst.Tables("Spiral"),
        .SpiralIDColumn = "SpiralID", .SpiralSortIDColumn = "SortID", .SpiralNameColumn = "SpiralName",
        .SpiralPositionColumn = "ParentID", .ItemTable = dst.Tables("Item"), .ItemIDColumn = "ItemID",
        .ItemSortIDColumn = "SortID", .ItemNameColumn = "ItemName", .ItemPositionColumn = "SpiralID"}

    Public Sub New()
        tv.LabelEdit = True
        frm.Controls.Add(tv)
        ' Showing the form gives the tree a window, so nodes have on-screen bounds for DragOnto.
        frm.Show()
        ' The icon asserts in the first test expect groups to get image 0 (1 when selected) and
        ' items image 2 after this call.
        tv.CreateTreeView(True, 0, 1, 2, 3)
        ' Every test starts fully expanded, so Tokyo's items are visible and the key test can step
        ' down into them.
        tv.ExpandAll()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
        File.Delete(LogPath)
    End Sub

    Private Function Node(ByVal path As String) As TreeNode
        ' Splitting on a backslash matches TreeNode.FullPath's default separator. Tests treat a
        ' Nothing result as a node that is not there.
        Return tv.GetNodeNormal(tv.Nodes, Split(path, "\"))
    End Function

    Private Function Texts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    Private Function Cell(ByVal table As String, ByVal filter As String, ByVal column As String) As Object
        ' Only the first matching row is read, and no match throws, so callers filter on unique
        ' IDs or names.
        Return dst.Tables(table).Select(filter)(0)(column)
    End Function

    <Fact>
    Public Sub CreateTreeViewBuildsSortedGroupsThenItemsWithIcons()
        ' Ordering follows SortID, not ID or insertion order. Sales (1) comes before Dev (2), and
        ' Bob (SortID 1) before Ann (SortID 2) even though Ann has the lower ItemID.
        Assert.Equal(New String() {"Sales", "Dev"}, Texts(tv.Nodes))
        Assert.Equal(New String() {"Tokyo", "Osaka"}, Texts(Node("Sales").Nodes))
        Assert.Equal(New String() {"Bob", "Ann"}, Texts(Node("Sales\Tokyo").Nodes))
        Assert.Equal(New String() {"Cid"}, Texts(Node("Dev").Nodes))
        Assert.Equal(0, Node("Sales\Osaka").ImageIndex)
        Assert.Equal(1, Node("Sales\Osaka").SelectedImageIndex)
        Assert.Equal(2, Node("Dev\Cid").ImageIndex)
        Assert.Equal(New Object() {1, 2}, tv.GetTopRows().Select(Function(r) r("SpiralID")).ToArray())
        tv.SelectedNode = Node("Sales")
        ' With no argument GetChildRows uses the selected group: Sales gives Tokyo 3 and Osaka 4.
        ' Dev (2), which holds only items, gives an empty result, and a selected item gives
        ' Nothing.
        Assert.Equal(New Object() {3, 4}, tv.GetChildRows().Select(Function(r) r("SpiralID")).ToArray())
        Assert.Empty(tv.GetChildRows(2))
        tv.SelectedNode = Node("Dev\Cid")
        Assert.Null(tv.GetChildRows())
    End Sub

    <Fact>
    Public Sub LabelEditRenamesRowsStraightWithoutUndoAndRefusesASiblingsName()
        ' Bob is ItemID 2; with no Undo set, the rename must land in that row directly. Renaming
        ' to Ann, a sibling's name, is refused and the cell keeps Bea.
        Assert.True(tv.EditLabel(Node("Sales\Tokyo\Bob"), "Bea"))
        Assert.Equal("Bea", Cell("Item", "ItemID = 2", "ItemName"))
        Assert.Equal("Bea", Node("Sales\Tokyo\Bea").Text)
        Assert.False(tv.EditLabel(Node("Sales\Tokyo\Bea"), "Ann"))
        Assert.Equal("Bea", Cell("Item", "ItemID = 2", "ItemName"))

        ' Groups follow the same rule: Tokyo already sits under Sales, so Kobe cannot take that
        ' name.
        Assert.True(tv.EditLabel(Node("Sales\Osaka"), "Kobe"))
        Assert.Equal("Kobe", Cell("Spiral", "SpiralID = 4", "SpiralName"))
        Assert.False(tv.EditLabel(Node("Sales\Kobe"), "Tokyo"))
        Assert.Equal("Kobe", Cell("Spiral", "SpiralID = 4", "SpiralName"))

        ' A quote in a name is taken as text.
        Assert.True(tv.EditLabel(Node("Dev"), "R'D"))
        Assert.True(tv.EditLabel(Node("R'D\Cid"), "D'Arcy"))
        Assert.Equal("D'Arcy", Cell("Item", "ItemID = 3", "ItemName"))
    End Sub

    <Fact>
    Public Sub LabelEditGoesThroughTheUndoLogWhenUndoIsSet()
        ' With Undo set, the rename is expected to be logged under the RenameNodeUndo title and
        ' reversed by undoing the latest undo number.
        tv.Undo = NewUndo(dst)
        tv.RenameNodeUndo = "rename"
        Assert.True(tv.EditLabel(Node("Dev"), "Ops"))
        Assert.Equal("Ops", Cell("Spiral", "SpiralID = 2", "SpiralName"))
        Assert.Equal("rename", tv.Undo.GetOperation()(0)("OperationTitle"))
        tv.Undo.Undo(tv.Undo.GetUndoNo())
        Assert.Equal("Dev", Cell("Spiral", "SpiralID = 2", "SpiralName"))
    End Sub

    <Fact>
    Public Sub DropIsRefusedOntoItemsTheParentAndSameNamedGroups()
        ' Each refused case returns Effect None. They are a group dropped onto an item, onto its
        ' own parent, onto its own descendant, and onto a group already holding a same-named
        ' child.
        Assert.Equal(DragDropEffects.None, tv.DragOnto(Node("Sales\Osaka"), Node("Dev\Cid"), 0).Effect)
        Assert.Equal(DragDropEffects.None, tv.DragOnto(Node("Sales\Osaka"), Node("Sales"), 0).Effect)
        ' Ginza (ID 6, ParentID 3) is added to both the table and the tree by hand, so the
        ' descendant check has a target under Tokyo.
        dst.Tables("Spiral").Rows.Add(6, 1, "Ginza", 3)
        Node("Sales\Tokyo").Nodes.Add("Ginza")
        Assert.Equal(DragDropEffects.None, tv.DragOnto(Node("Sales"), Node("Sales\Tokyo\Ginza"), 0).Effect)
        ' A second Osaka (ID 5) under Dev makes Dev already hold that name, so moving Sales\Osaka
        ' there is refused.
        dst.Tables("Spiral").Rows.Add(5, 1, "Osaka", 2)
        Assert.Equal(DragDropEffects.None, tv.DragOnto(Node("Sales\Osaka"), Node("Dev"), 0).Effect)
        ' Key state 8 (Ctrl) turns dropping item Ann into a copy. Dev gains an Ann node, while
        ' ItemID 1 still belongs to Tokyo (SpiralID 3).
        Assert.Equal(DragDropEffects.Copy, tv.DragOnto(Node("Sales\Tokyo\Ann"), Node("Dev"), 8).Effect)
        Assert.NotNull(Node("Dev\Ann"))
        Assert.Equal(3, Cell("Item", "ItemID = 1", "SpiralID"))
    End Sub

    <Fact>
    Public Sub DropMovesTheNodeAndMoveRowsRewriteTheParent()
        Assert.Equal(DragDropEffects.Move, tv.DragOnto(Node("Sales\Osaka"), Node("Dev"), 0).Effect)
        Assert.Same(tv.SelectedNode, Node("Dev\Osaka"))
        ' The row-level moves rewrite the position column directly, ParentID for a group and
        ' SpiralID for an item, as the cell checks show.
        Assert.True(tv.MoveSpiralRow(dst.Tables("Spiral").Select("SpiralID = 4")(0), 2))
        Assert.Equal(2, Cell("Spiral", "SpiralID = 4", "ParentID"))
        Assert.True(tv.MoveItemRow(dst.Tables("Item").Select("ItemID = 3")(0), 4))
        Assert.Equal(4, Cell("Item", "ItemID = 3", "SpiralID"))

        tv.Undo = NewUndo(dst)
        ' SpiralMoveTop sets ParentID to 0. With a fresh log this move is undo number 1, and
        ' undoing it restores Tokyo's parent 1.
        Assert.True(tv.SpiralMoveTop(dst.Tables("Spiral").Select("SpiralID = 3")(0)))
        Assert.Equal(0, Cell("Spiral", "SpiralID = 3", "ParentID"))
        tv.Undo.Undo(1)
        Assert.Equal(1, Cell("Spiral", "SpiralID = 3", "ParentID"))
    End Sub

    <Fact>
    Public Sub UpAndDownSwapSortValuesAndRedrawTheSiblings()
        tv.Undo = NewUndo(dst)
        tv.SelectedNode = Node("Sales\Tokyo\Ann")
        ' Ann (SortID 2) rises above Bob (SortID 1) by swapping their SortID values, so Ann ends
        ' with 1. A second UpNode at the top leaves the value at 1.
        tv.UpNode(True)
        Assert.Equal(New String() {"Ann", "Bob"}, Texts(Node("Sales\Tokyo").Nodes))
        Assert.Equal("Ann", tv.SelectedNode.Text)
        Assert.Equal(1, Cell("Item", "ItemID = 1", "SortID"))
        tv.UpNode(True)
        Assert.Equal(1, Cell("Item", "ItemID = 1", "SortID"))

        tv.SelectedNode = Node("Sales")
        ' Moving Sales down swaps it with Dev, giving Sales SortID 2, and Tokyo's reordered items
        ' survive the top-level redraw.
        tv.DownNode(True)
        Assert.Equal(New String() {"Dev", "Sales"}, Texts(tv.Nodes))
        Assert.Equal(New String() {"Ann", "Bob"}, Texts(Node("Sales\Tokyo").Nodes))
        Assert.Equal(2, Cell("Spiral", "SpiralID = 1", "SortID"))
    End Sub

    <Fact>
    Public Sub AddAndDeleteGoThroughTheUndoLog()
        tv.Undo = NewUndo(dst)
        tv.AddSpiral("Legal", 0)
        Assert.Equal(0, Cell("Spiral", "SpiralName = 'Legal'", "ParentID"))
        tv.SelectedNode = Node("Dev")
        ' The second argument is the parent ID, 0 for top level. AddItem then places Eve under the
        ' selected group, Dev (2).
        tv.AddSpiral("QA", 2)
        Assert.Equal(2, Cell("Spiral", "SpiralName = 'QA'", "ParentID"))
        tv.AddItem("Eve")
        Assert.Equal(2, Cell("Item", "ItemName = 'Eve'", "SpiralID"))

        tv.SelectedNode = Node("Sales\Tokyo\Bob")
        tv.DeleteUnder()
        Assert.Empty(dst.Tables("Item").Select("ItemName = 'Bob'"))
        Assert.Null(Node("Sales\Tokyo\Bob"))

        tv.SelectedNode = Node("Sales")
        ' Deleting Sales removes its subtree: Tokyo, Osaka and the items Ann and Bob. This leaves
        ' the groups Dev, Legal and QA and the items Cid and Eve.
        tv.DeleteUnder()
        Assert.Null(Node("Sales"))
        Assert.Equal(New String() {"Dev", "Legal", "QA"}, dst.Tables("Spiral").Select(Nothing, "SpiralName").Select(Function(r) CStr(r("SpiralName"))).ToArray())
        Assert.Equal(New String() {"Cid", "Eve"}, dst.Tables("Item").Select(Nothing, "ItemName").Select(Function(r) CStr(r("ItemName"))).ToArray())
        ' Undoing the last entry restores Sales, Tokyo and Osaka. That gives 6 Spiral rows: the
        ' four seeds plus Legal and QA.
        tv.Undo.Undo(tv.Undo.GetUndoNo())
        Assert.Equal(6, dst.Tables("Spiral").Select().Length)

        ' Once the deleted rows are gone, a new row still takes an ID nobody holds.
        tv.SelectedNode = Node("Dev")
        ' Deleting Dev and accepting the changes drops its rows outright. The new group must still
        ' end up as the only row holding SpiralID 6.
        tv.DeleteUnder()
        dst.AcceptChanges()
        tv.AddSpiral("Ops", 0)
        Assert.Single(dst.Tables("Spiral").Select("SpiralID = 6"))
    End Sub

    <Fact>
    Public Sub LookupsResolveGroupsItemsAndPaths()
        tv.SelectedNode = Node("Sales\Osaka")
        ' A group reports its own ID (Osaka 4) and its parent (Sales 1). An item reports -1 as its
        ' own group ID and its owning group (Tokyo 3) as its parent.
        Assert.Equal(4, tv.GetSpiralID())
        Assert.Equal(1, tv.GetSpiralParentID())
        Assert.Same(dst.Tables("Spiral").Select("SpiralID = 4")(0), tv.GetSelectSpiralRow())
        tv.SelectedNode = Node("Sales\Tokyo\Ann")
        Assert.Equal(-1, tv.GetSpiralID())
        Assert.Equal(3, tv.GetSpiralParentID())
        Assert.Null(tv.GetSelectSpiralRow())
        Assert.Same(dst.Tables("Item").Select("ItemID = 1")(0), tv.GetSelectItemRow())
        ' GetTargetParentID gives an item's group and -1 for a group, while GetTargetID gives a
        ' group's own ID.
        Assert.Equal(3, tv.GetTargetParentID(Node("Sales\Tokyo\Bob")))
        Assert.Equal(-1, tv.GetTargetParentID(Node("Dev")))
        Assert.Equal(2, tv.GetTargetID(Node("Dev")))

        ' AddNodeNormal creates any missing nodes root-first along the path. The Revers variants
        ' take the same path leaf-first, so Twig, New adds Twig under the existing New.
        Dim added As TreeNode = tv.AddNodeNormal(tv.Nodes, New String() {"New", "Leaf"})
        Assert.Same(added, tv.GetNodeNormal(tv.Nodes, New String() {"New", "Leaf"}))
        Assert.Same(added, tv.GetNodeRevers(tv.Nodes, New String() {"Leaf", "New"}))
        Assert.Same(Node("New"), tv.GetChildNode(tv.Nodes, "New"))
        Dim reversed As TreeNode = tv.NodeAddRevers(tv.Nodes, New String() {"Twig", "New"})
        Assert.Equal("New\Twig", reversed.FullPath)
        ' A Nothing part ends the walk, returning the node reached so far.
        Assert.Same(Node("New"), tv.GetNodeNormal(tv.Nodes, New String() {"New", Nothing}))
    End Sub

    <Fact>
    Public Sub TenKeysMoveCollapseAndExpandOnlyWhenEnabled()
        ' NumPad keys are ignored until TenKeyEnable is set. After that, 2 and 8 step down and up,
        ' 4 collapses and 6 expands the selected node.
        tv.SelectedNode = Node("Sales\Tokyo")
        tv.Press(Keys.NumPad2)
        Assert.Equal("Tokyo", tv.SelectedNode.Text)
        tv.TenKeyEnable = True
        tv.Press(Keys.NumPad2)
        Assert.Equal("Bob", tv.SelectedNode.Text)
        tv.Press(Keys.NumPad8)
        Assert.Equal("Tokyo", tv.SelectedNode.Text)
        tv.Press(Keys.NumPad4)
        Assert.False(tv.SelectedNode.IsExpanded)
        ' Once Tokyo is collapsed, 2 skips its hidden items and goes to the next visible node,
        ' Osaka.
        tv.Press(Keys.NumPad2)
        Assert.Equal("Osaka", tv.SelectedNode.Text)
        tv.SelectedNode = Node("Sales\Tokyo")
        tv.Press(Keys.NumPad6)
        Assert.True(tv.SelectedNode.IsExpanded)
    End Sub
End Class
