''' <summary>
''' Builds, finds and removes paths of nodes in a TreeView, matching nodes by Text. A path is a
''' string array: the Normal methods treat element 0 as the top level, and the Revers methods treat
''' the last element as the top. The recursive Add and Select subs use one element per level and
''' leave the node they end on in TNode, which the NodeAdd and NodeSelect wrappers then return.
''' Removal reuses NodeSelectNormal.
''' </summary>
Public Class clsTreeView
    ''' <summary>
    ''' Holds the result of the latest Add or Select walk; it is set only at the level where the
    ''' walk stops, and the wrappers read it right after the call.
    ''' </summary>
    Private TNode As TreeNode
    Public Function NodeAddNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String) As TreeNode
        AddNormal(TargetNode, NodeName)
        Return TNode
    End Function

    Public Sub AddNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String)
        Dim i As Integer
        ' Finds or creates this level: Add(text) appends a node, then the lookup fetches it, so
        ' with duplicate texts the first matching sibling is reused. An empty array throws here.
        Dim iTreeNode As TreeNode = GetTreeNode(TargetNode, NodeName(0))
        If iTreeNode Is Nothing Then
            TargetNode.Add(NodeName(0))
            iTreeNode = GetTreeNode(TargetNode, NodeName(0))
        End If
        If NodeName.Length - 1 = 0 Then
            TNode = iTreeNode
            Exit Sub
        End If
        ' E.g. {"A","B","C"}: A is found or made at this level, then {"B","C"} recurses under A,
        ' then {"C"} under B, and TNode ends as C.
        Dim NextNode(0 To NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            NextNode(i) = NodeName(i + 1)
        Next
        AddNormal(iTreeNode.Nodes, NextNode)
    End Sub

    Public Function NodeAddRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String) As TreeNode
        AddRevers(TargetNode, NodeName)
        Return TNode
    End Function

    Public Sub AddRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String)
        Dim i As Integer
        ' Same walk from the other end: {"A","B","C"} puts C at this level, B under C and A under
        ' B, and TNode ends as A.
        Dim iTreeNode As TreeNode = GetTreeNode(TargetNode, NodeName(NodeName.Length - 1))
        If iTreeNode Is Nothing Then
            TargetNode.Add(NodeName(NodeName.Length - 1))
            iTreeNode = GetTreeNode(TargetNode, NodeName(NodeName.Length - 1))
        End If
        If NodeName.Length - 1 = 0 Then
            TNode = iTreeNode
            Exit Sub
        End If
        Dim NextNode(0 To NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            ' Drops the last element, which this level used.
            NextNode(i) = NodeName(i)
        Next
        AddRevers(iTreeNode.Nodes, NextNode)
    End Sub

    Public Function GetTreeNode(ByVal TargetNode As TreeNodeCollection, ByVal NodeName As String) As TreeNode
        ' Checks only direct children and returns the first whose Text equals the name.
        For Each childNode As TreeNode In TargetNode
            If childNode.Text = NodeName Then
                GetTreeNode = childNode
                Exit Function
            End If
        Next
        Return Nothing
    End Function

    Public Function NodeSelectNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String) As TreeNode
        SelectNormal(TargetNode, NodeName)
        Return TNode
    End Function

    Private Sub SelectNormal(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String)
        Dim i As Integer
        ' Unlike AddNormal, nothing is created here; a missing level gives Nothing.
        Dim iTreeNode As TreeNode = GetTreeNode(TargetNode, NodeName(0))
        If NodeName.Length - 1 = 0 Then
            TNode = iTreeNode
            Exit Sub
        End If
        Dim NextNode(0 To NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            NextNode(i) = NodeName(i + 1)
        Next
        ' Stops with TNode Nothing when this level was missing, or with this level's node when the
        ' next name is Nothing, e.g. {"A", Nothing} returns A.
        If NextNode(0) Is Nothing OrElse iTreeNode Is Nothing Then
            TNode = iTreeNode
            Exit Sub
        End If
        SelectNormal(iTreeNode.Nodes, NextNode)
    End Sub

    Public Function NodeSelectRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String) As TreeNode
        SelectRevers(TargetNode, NodeName)
        Return TNode
    End Function

    Private Sub SelectRevers(ByVal TargetNode As TreeNodeCollection, ByVal NodeName() As String)
        Dim i As Integer
        Dim iTreeNode As TreeNode = GetTreeNode(TargetNode, NodeName(NodeName.Length - 1))
        If NodeName.Length - 1 = 0 Then
            TNode = iTreeNode
            Exit Sub
        End If
        Dim NextNode(0 To NodeName.Length - 2) As String
        For i = 0 To NodeName.Length - 2
            NextNode(i) = NodeName(i)
        Next
        ' The loop leaves i at NodeName.Length - 1, so NextNode(i - 1) is the last element, the
        ' next name to look up; for three names it is NextNode(1).
        If NextNode(i - 1) Is Nothing OrElse iTreeNode Is Nothing Then
            TNode = iTreeNode
            Exit Sub
        End If
        SelectRevers(iTreeNode.Nodes, NextNode)
    End Sub

    Public Function RemoveNormal(ByVal wTreeView As TreeView, ByVal NodeName() As String) As Boolean
        Return RemoveNodes(wTreeView, NodeName)
    End Function

    ''' <summary>
    ''' Reverses into NameList, e.g. {"C","B","A"} becomes {"A","B","C"}, so RemoveNodes can walk
    ''' from the top down.
    ''' </summary>
    Public Function RemoveRevers(ByVal wTreeView As TreeView, ByVal NodeName() As String) As Boolean
        Dim i As Integer
        Dim NameList(0 To NodeName.Length - 1) As String
        For i = 0 To NodeName.Length - 1
            NameList(NodeName.Length - 1 - i) = NodeName(i)
        Next
        Return RemoveNodes(wTreeView, NameList)
    End Function

    ''' <summary>
    ''' Removes the node at the full path with its subtree, then works up through the shorter
    ''' prefixes and removes each ancestor left without children, stopping at the first ancestor
    ''' that still has some. E.g. for A/B/C, where B holds only C and A also holds D, C and B are
    ''' removed and A stays. Returns True if anything was removed, and changes the TreeView's
    ''' SelectedNode on the way.
    ''' </summary>
    Private Function RemoveNodes(ByVal wTreeView As TreeView, ByVal NodeName() As String) As Boolean
        Dim Count As Integer
        RemoveNodes = False
        For Count = NodeName.Length - 1 To 0 Step -1
            If Count = NodeName.Length - 1 Then
                wTreeView.SelectedNode = NodeSelectNormal(wTreeView.Nodes, NodeName)
                If wTreeView.SelectedNode Is Nothing Then Exit For
                wTreeView.SelectedNode.Remove()
                RemoveNodes = True
            Else
                Dim i As Integer
                Dim NameList(0 To Count) As String
                For i = 0 To Count
                    NameList(i) = NodeName(i)
                Next
                wTreeView.SelectedNode = NodeSelectNormal(wTreeView.Nodes, NameList)
                If wTreeView.SelectedNode.GetNodeCount(False) = 0 Then
                    wTreeView.SelectedNode.Remove()
                    RemoveNodes = True
                Else
                    Exit For
                End If
            End If
        Next
    End Function
End Class
