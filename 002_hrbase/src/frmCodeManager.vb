' Edits a tree of code items grouped by collection and the field values of the selected item. The
' tree control shows CodeManager's "collect" rows as roots and its "item" rows as children, and
' the list control edits the selected row. Selecting a node reloads the list's field layout only
' when the collection changes, then hands the node's row to the list. The context menu adds,
' deletes or discards rows, and dragging moves an item under another node of the same collection
' by rewriting its pid. Saving writes through CodeManager, reloads, reselects the previous path
' and clears the shared "codeitem" cache.
Partial Public Class frmCodeManager

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()
        ' Must follow InitializeComponent, because ToolBar1 only exists after that call.
        mdlImageData.SetToolbarImage(Me.ToolBar1)
        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

    Dim xCManager As New CodeManager
    Dim dvCollectStruct As DataView
    Dim cm As CurrencyManager
    ''' <summary>
    ''' Starts at 0, so the first selection reloads the field layout unless the collection id is 0.
    ''' </summary>
    Dim oldCollectID As Integer
    Dim blnSaved As Boolean
    Const CtrlMask As Byte = 8
    Private Sub frmcodemanager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Holds the field structure of every collection; its RowFilter is narrowed per collection
        ' in tv_AfterSelect.
        dvCollectStruct = cBase.GetDataView("collectstruct", False)
        With xCManager
            Dim dv As DataView = .DataSet.Tables("collect").DefaultView
            '加载一个空的tv结构
            tv.Init("code;name", "id", dv, "", True, True)
            tv.ValueMember = "id"
            tv.PidMember = "pid"
            tv.CPtrMember = "cptr"
            Dim v As DataView = .DataSet.Tables("item").DefaultView
            tv.ChildView = v
            cm = BindingContext(v)
        End With
    End Sub


    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If e.Node Is Nothing Then Exit Sub
        With CType(e.Node, myTreeNode)
            ' The list's columns depend only on the collection, so they are rebuilt once per
            ' collection change and not on every node change.
            If tv.CollectID <> oldCollectID Then
                oldCollectID = tv.CollectID
                dvCollectStruct.RowFilter = "pid=" & tv.CollectID
                lvCManager.LoadFldProp(dvCollectStruct)
            End If
            ' A PID of -1 marks a root (collection) node, which has no item row to show in the
            ' list.
            If .PID <> -1 Then
                lvCManager.currDataRow = tv.currDataRow
            End If
        End With
    End Sub

    Private Sub tv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        If e.Button = MouseButtons.Right Then
            tv.SelectedNode = tv.GetNodeAt(New Point(e.X, e.Y))
            If tv.SelectedNode Is Nothing Then Exit Sub
            ' Roots cannot be deleted or discarded, and a new node has no original values to
            ' reject. An unsaved new node also cannot take children.
            mnuDelete.Visible = Not tv.SelectedNode.Parent Is Nothing
            mnuDiscard.Visible = Not tv.SelectedNode.Parent Is Nothing And tv.SelectedNode.ImageIndex <> NodeImageIndex.NewNode
            mnuNew.Visible = tv.SelectedNode.ImageIndex <> NodeImageIndex.NewNode
            mnuP.Show(tv, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        If tv.SelectedNode Is Nothing Then Exit Sub
        With CType(tv.SelectedNode, myTreeNode)
            ' Expanding first fills the children, so LastNode below gives the true last sibling
            ' code.
            If .IsExpanded = False Then
                .Expand()
                If .Nodes.Count = 0 Then
                    If .PID = -1 Then
                        '这是根节点
                    End If
                End If
            End If
            '这是单个节点
            Dim dr As DataRow
            dr = tv.AddNewRow()
            Dim lastcode As String = ""
            If .Nodes.Count > 0 Then
                ' The code is the first space-separated word of the node text, e.g. "0102 Name"
                ' gives "0102".
                lastcode = Split(.LastNode.Text, " ", -1)(0)
            End If

            ' Under a root the new row gets pid 0 and its collection from the root's Value. Deeper
            ' down it takes the parent's id as pid and inherits the parent's Tag as collection.
            If .PID = -1 Then
                dr("pid") = 0
                dr("collectid") = .Value
                dr("code") = mdlCodeItem.GetNewCode("", lastcode)
            Else
                dr("pid") = .Value
                dr("collectid") = .Tag
                '切换代码信息,要从元素主码开始
                Dim partcode As String = Split(.Text, " ", -1)(0)
                ' The new code is built from the parent's code prefix and the last sibling's code.
                dr("code") = mdlCodeItem.GetNewCode(partcode, lastcode)
            End If
            dr("id") = xCManager.GetMaxID
            dr("cptr") = False
            tv.AddNode(CType(tv.SelectedNode, myTreeNode), True)
            ' Defaults are applied after AddNode, once the new row is the list's current row.
            lvCManager.SetDefaultValWhenAddRow()
        End With

    End Sub

    Private Sub tv_AfterPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.AfterPositionChanged
        StatusBar1.Panels(0).Text = tv.LocationInfo()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Dim buddy As System.Windows.Forms.TreeNodeCollection
        If tv.SelectedNode Is Nothing Then Exit Sub
        ' The index and sibling collection are captured before deleting, since the node leaves its
        ' parent afterwards. Parent is never Nothing here because Delete is hidden for roots.
        Dim selectIndex As Integer = tv.SelectedNode.Index
        buddy = tv.SelectedNode.Parent.Nodes
        tv.DeleteNode(CType(tv.SelectedNode, myTreeNode))
        If buddy.Count > 0 Then
            ' If the deleted node was last, the previous sibling is selected. For example, with 3
            ' siblings, deleting index 2 leaves count 2, so index 1 is chosen. Otherwise the node
            ' that moved into its place is selected.
            If selectIndex = buddy.Count Then
                tv.SelectedNode = buddy(selectIndex - 1)
            Else
                tv.SelectedNode = buddy(selectIndex)
            End If
        End If
    End Sub

    Private Sub mnuDiscard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscard.Click
        ' Reverts only the selected row's edits. The tree text is not rebuilt here.
        tv.currDataRow.RejectChanges()
    End Sub

    Private Sub mnuDiscardAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscardAll.Click
        ' Rejects every pending change in the table, so the tree is rebuilt to drop added nodes
        ' and restore edited ones.
        tv.currDataRow.Table.RejectChanges()
        tv.UpdateTreeView()
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        ' Reloads items from the data source and discards any unsaved edits.
        xCManager.ReloadItem()
        tv.UpdateTreeView()
    End Sub

    Private Sub tv_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        ' Pending edits in the list are committed to the old row before the selection moves.
        lvCManager.dataLv_Leave(Nothing, Nothing)
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Dim curPath As String
        Select Case e.Button.ImageIndex
            Case IMG_SAVE
                '主窗口保存
                lvCManager.dataLv_Leave(Nothing, Nothing)
                curPath = ""
                If Not tv.SelectedNode Is Nothing Then
                    ' The path is remembered so the same node can be reselected after the reload
                    ' rebuilds the tree.
                    curPath = tv.SelectedNode.FullPath
                End If
                blnSaved = xCManager.Update
                If blnSaved Then
                    mnuRefresh_Click(Nothing, Nothing)
                    mdlTreeView.SelectNodeByFullpath(tv, curPath, True)
                    ' The cache is cleared only when the update succeeded: the cached rows go with
                    ' the list of loaded classes, so the next use loads each class once again.
                    cBase.GetDataTable("codeitem").Clear()
                    cBase.AlreadyLoadCollectID.Clear()
                End If
            Case IMG_CLOSE
                Me.Close()
        End Select

    End Sub



    Private Sub tv_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv.DragDrop
        Dim DraggedNode As myTreeNode = CType(e.Data.GetData("hr_base.myTreeNode"), myTreeNode)
        If e.Data.GetDataPresent("hr_base.myTreeNode", True) Then
            Dim DestinationNode As myTreeNode = _
            CType(sender, TreeView).GetNodeAt( _
            CType(sender, TreeView).PointToClient(New Point(e.X, e.Y)))
            If DestinationNode Is Nothing Then Exit Sub

            ' A drop is accepted only inside the dragged node's own group: the target shares its
            ' Tag, or is the root whose Value equals that Tag. Dropping onto itself, onto its
            ' current parent or onto a node under it does nothing.
            If (DraggedNode.Tag = DestinationNode.Tag Or _
                      (DestinationNode.Parent Is Nothing _
                       And DestinationNode.Value = DraggedNode.Tag)) _
                  And Not DraggedNode Is DestinationNode _
                  And Not DestinationNode.FullPath.StartsWith(DraggedNode.FullPath & tv.PathSeparator) _
                  And Not DraggedNode.Parent Is DestinationNode Then

                If Not DestinationNode.IsExpanded Then
                    DestinationNode.Expand()
                End If

                ' A clone goes under the destination while the original node still carries the
                ' row. Its pid is then changed to the destination's id, or 0 for a root, matching
                ' mnuNew_Click, before the original is removed.
                DestinationNode.Nodes.Add(CType(DraggedNode.Clone, myTreeNode))
                tv.ChangePID(DraggedNode, IIf(DestinationNode.Parent Is Nothing, 0, DestinationNode.Value))
                DraggedNode.Remove()
            End If
        End If
    End Sub

    Private Sub tv_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tv.DragEnter
        ' Only nodes that have a parent can be dragged onto the tree; dragging a root, or anything
        ' that is not a node, is refused.
        If Not e.Data.GetDataPresent("hr_base.myTreeNode", True) Then e.Effect = DragDropEffects.None : Exit Sub
        Dim tmpNode As myTreeNode = _
        CType(CType(e.Data.GetData("hr_base.myTreeNode"), myTreeNode).Parent, myTreeNode)
        If Not tmpNode Is Nothing Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub tv_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tv.ItemDrag
        If e.Button = MouseButtons.Left Then
            ' Copy is offered, but tv_DragEnter only ever grants Move or None.
            DoDragDrop(e.Item, DragDropEffects.Move Or DragDropEffects.Copy)
        End If
    End Sub
End Class
