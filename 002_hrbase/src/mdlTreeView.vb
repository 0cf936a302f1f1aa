''' <summary>
''' Holds general helpers for TreeView nodes and a DataView. The helpers set checks recursively and
''' gather checked nodes. They search a tree depth-first by tag, by text prefix or by myTreeNode
''' value, find a row position in a DataView, and select a node by its full path. Every search
''' visits a parent before its children and returns the first match, so a higher or earlier node
''' shadows later ones with the same key. Nothing is cached, and each call walks the live node
''' collections.
''' </summary>
Module mdlTreeView
    ''' <summary>
    ''' When includesub is False, only the given level changes and children keep their check state.
    ''' </summary>
    Public Sub SetNodesChecked(ByVal nodes As TreeNodeCollection, ByVal [checked] As Boolean, ByVal includesub As Boolean)
        Dim node As TreeNode
        For Each node In nodes
            node.Checked = [checked]
            If node.Nodes.Count > 0 And includesub Then SetNodesChecked(node.Nodes, [checked], includesub)
        Next
    End Sub
    ''' <summary>
    ''' Adds checked nodes to the caller's collection in pre-order, each parent before its
    ''' descendants, without clearing the collection first. Children of unchecked nodes are still
    ''' searched.
    ''' </summary>
    Public Sub GetCheckedNodes(ByRef nodes As Collection, ByVal NodesToSearch As TreeNodeCollection)
        Dim node As TreeNode
        Dim I As Integer
        While (I < NodesToSearch.Count)
            node = NodesToSearch(I)
            I += 1
            If node.Checked Then nodes.Add(node)
            If node.Nodes.Count > 0 Then GetCheckedNodes(nodes, node.Nodes)
        End While
    End Sub
    Public Function FindNodeByTag(ByVal tag As String, ByVal NodesToSearch As TreeNodeCollection) As TreeNode
        Dim I As Integer
        Dim node As TreeNode
        While (I < NodesToSearch.Count)
            node = NodesToSearch(I)
            I += 1
            ' Compares exactly against GetText of the tag.
            If GetText(node.Tag) = tag Then Return node
            If node.Nodes.Count > 0 Then
                node = FindNodeByTag(tag, node.Nodes)
                If Not node Is Nothing Then Return node
            End If
        End While
        Return Nothing
    End Function
    Public Function FindNodeByText(ByVal text As String, ByVal NodesToSearch As TreeNodeCollection) As TreeNode
        Dim node As TreeNode
        Dim I As Integer
        While (I < NodesToSearch.Count)
            node = NodesToSearch(I)
            I += 1
            ' Matches on prefix, so "Sales" finds "Sales Dept". An empty string matches the first
            ' node visited.
            If node.Text.StartsWith(text) Then
                Return node
            End If
            If node.Nodes.Count > 0 Then
                node = FindNodeByText(text, node.Nodes)
                If Not node Is Nothing Then Return node
            End If
        End While
        Return Nothing
    End Function
    Public Function FindNodeByValue(ByVal val As Object, ByVal NodesToSearch As TreeNodeCollection) As myTreeNode
        Dim I As Integer
        Dim node As myTreeNode
        While (I < NodesToSearch.Count)
            ' Each node is converted to myTreeNode, so every node in the searched tree must be
            ' one.
            node = NodesToSearch(I)
            I += 1
            If node.Value.Equals(val) Then Return node
            If node.Nodes.Count > 0 Then
                node = FindNodeByValue(val, node.Nodes)
                If Not node Is Nothing Then Return node
            End If
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Sorts the view only when it has no sort yet, by the given key or else by "id". The sort
    ''' stays on the view afterwards. The value is looked up against whatever key the view is sorted
    ''' by, and -1 is returned when nothing matches.
    ''' </summary>
    Public Function GetPosition(ByVal dv As DataView, ByVal value As Object, Optional ByVal sort As String = "") As Integer
        If dv.Sort = "" Then
            If sort = "" Then
                dv.Sort = "id"
            Else
                dv.Sort = sort
            End If
        End If
        Return dv.Find(value)
    End Function
    Public Sub SelectNodeByFullpath(ByVal tv As TreeView, ByVal fullpath As String, Optional ByVal ExpandNode As Boolean = False)
        If fullpath = "" Then Exit Sub
        Dim nodes As TreeNodeCollection
        ' Example: "Staff\Sales" with separator "\" first looks for a root starting with "Staff",
        ' expands it, then looks among its children for one starting with "Sales".
        Dim paths() As String = Split(fullpath, tv.PathSeparator)
        Dim i As Integer
        Dim node As TreeNode
        For i = 0 To paths.Length - 1
            ' The first segment searches the roots, and each later segment searches the children
            ' of the previous match.
            If node Is Nothing Then
                nodes = tv.Nodes
            Else
                If Not node.IsExpanded Then
                    node.Expand()
                End If
                nodes = node.Nodes
            End If
            For Each node In nodes
                If node.Text.StartsWith(paths(i)) Then
                    Exit For
                End If
            Next
            ' A segment that no child matches leaves nothing selected.
            If node IsNot Nothing AndAlso Not node.Text.StartsWith(paths(i)) Then node = Nothing : Exit For
        Next
        ' Assigning Nothing clears the tree's selection.
        tv.SelectedNode = node
    End Sub
End Module
