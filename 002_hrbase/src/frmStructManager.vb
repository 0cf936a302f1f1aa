' Edits a three-level structure of unit types, tables and items held in a StructManager data view,
' shown as a tree with a property list for the selected row. Selecting a node points the property
' list at the same row and loads the property definitions for that node's depth. Menu commands add
' rows with a new id and a generated name, delete rows, roll back changes and reload. Changing an
' item's type in the list resets its length, decimals and read-only fields. Saving ends any
' pending edit, writes through StructManager.Update, then reloads and reselects the node by its
' full path.
Option Explicit On 

Public Class frmStructManager

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' The toolbar exists only after InitializeComponent, so its images are set here.
        SetToolbarImage_frmStructManager(Me.ToolBar1)
    End Sub

    ''' <summary>
    ''' One StructManager serves every handler: rows, new ids, saving and reloading.
    ''' </summary>
    Private xStructM As New StructManager
    ''' <summary>
    ''' Property definitions for all levels, filtered by pid in tv_AfterSelect; it is Nothing until
    ''' the form's Load handler runs.
    ''' </summary>
    Private dvCollectStruct As DataView
    ''' <summary>
    ''' Pid of the property set now loaded in lvCManager. It also decides which context-menu entries
    ''' tv_MouseUp shows.
    ''' </summary>
    Private OldPID As Integer

#Region "lvCManager事件"
    '在指标值检查之后,指标值检查之前进行,检查不通过的放弃检查
    Private Sub lvCManager_Validating(ByVal row As System.Data.DataRow, ByRef haserror As Boolean) Handles lvCManager.Validating
        '数据验证
        If Not (mBase.GetText(row("ftype")) = "从代码中选择") Then Return
        ' GetInt yields 0 when no code class is chosen; only rows of type "从代码中选择" need one.
        If mBase.GetInt(row("collectid")) = 0 Then
            row.SetColumnError("collectid", "请选择代码类")
            haserror = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up the type by its display name in b_fieldtype and copies its length and decimals. val
    ''' must match a type, since dv(0) is read without a check. The filter is cleared afterwards so
    ''' the view is left unfiltered.
    ''' </summary>
    Private Sub SetFlenFdec(ByVal dr As DataRow, ByVal val As String)
        Dim dv As DataView
        dv = cBase.GetDataView("b_fieldtype", False)
        dv.RowFilter = "typecname='" & val & "'"
        dr("flen") = dv(0)("length")
        dr("fdec") = dv(0)("decimal")
        dv.RowFilter = ""
    End Sub

    'pass
    Private Sub lvCManager_AfterSave(ByVal fldp As hr_base.FldProp, ByVal currVal As Object) Handles lvCManager.AfterSave
        With lvCManager
            'set flen&fdec
            If fldp.FldName = "ftype" Then
                ' A type change first resets which properties are locked. For a non-empty type it
                ' fills flen and fdec, then rebinds so the new values show.
                UpdateListViewItemReadOnly(currVal.ToString)
                '对fdec,flen处理
                If currVal.ToString <> "" Then
                    SetFlenFdec(.currDataRow, currVal.ToString)
                    .DataBind()
                End If
            ElseIf fldp.FldName = "collectid" AndAlso currVal > 0 Then
                ' Choosing a code class (id above 0) gives dispmember the default "code;name".
                .SetValue("dispmember", "code;name", True)
            End If
        End With
    End Sub

    '编辑单元前(根据指标来源确定dispmember是否只读)
    Private Sub lvCManager_BeforeEdit(ByVal fldp As hr_base.FldProp) Handles lvCManager.BeforeEdit
        ' dispmember is editable only when the row has a code class. CollectID then gets
        ' -collectid - 1, so collectid 5 gives -6.
        If fldp.FldName = "dispmember" And Not fldp.OnlyRead Then '展现字段
            Dim collectid As Integer = mBase.GetInt(lvCManager.currDataRow("collectid"))
            If collectid > 0 Then
                fldp.OnlyRead = False
                fldp.CollectID = -collectid - 1
            Else
                fldp.OnlyRead = True
            End If
        End If
    End Sub

#End Region

#Region "准备结构数据"
    'pass
    'maxFName
    Private Function GetMaxFName(ByVal currNode As TreeNode, ByVal flag As Char) As String
        Dim t As String
        If flag = "t" Then              '数据表
            ' A unit type with no table gets its master table, the letter plus "01": "B" gives "B01".
            If currNode.Nodes.Count = 0 Then Return Strings.Left(currNode.Text, 1) & "01"
            t = Strings.Left(currNode.Nodes(currNode.Nodes.Count - 1).Text, 3)
            ' The next table name comes from the last child's first three characters, for example
            ' "A05" gives "A06".
            Return Strings.Left(t, 1) & (CInt(Mid(t, 2)) + 1).ToString.PadLeft(2, "0")
        ElseIf flag = "f" Then          '指标项
            ' An empty table's first item takes the table's first three characters plus "01", so
            ' "A05" gives "A0501".
            If currNode.Nodes.Count = 0 Then
                t = Strings.Left(currNode.Text, 3) & "01"
                Return t
            Else
                t = Strings.Left(currNode.Nodes(currNode.Nodes.Count - 1).Text, 5)
                ' Characters 2 and 3 are the table number. When they are "99", the letter moves on
                ' by two: a last item "A9905" gives "C9901". Otherwise the four digits are
                ' incremented, so "A0507" gives "A0508".
                If Mid(t, 2, 2) = "99" Then
                    Return Chr(Asc(Strings.Left(t, 1)) + 2).ToString() & Mid(currNode.Text, 2, 2) & "01"
                End If
                Return Strings.Left(t, 1) & (CInt(Mid(t, 2)) + 1).ToString.PadLeft(4, "0")
            End If
        ElseIf flag = "u" Then          'unittype
            ' Uses the last root node, not the selected one. "B" jumps 15 letters to "Q"; any
            ' other letter moves on by one, so "C" gives "D".
            t = Strings.Left(tv.Nodes(tv.Nodes.Count - 1).Text, 1)
            If t = "B" Then        'B:,
                Return Chr(Asc(t) + 15).ToString()
            Else
                Return Chr(Asc(t) + 1).ToString()
            End If
        End If
    End Function

    '获得准备添加一个结构的初始时id,fname,pid
    'new table
    Private Sub mnuNewColl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewColl.Click
        If (tv.SelectedNode Is Nothing) Then Return
        ' The row is filled before AddNode so the new node shows its values. The property list
        ' then takes its defaults for the new row.
        Dim dr As DataRow = tv.AddNewRow
        dr("id") = xStructM.GetMaxID
        dr("fname") = GetMaxFName(tv.SelectedNode, "t")
        dr("pid") = (CType(tv.SelectedNode, myTreeNode)).Value
        dr("ftype") = "table"
        tv.AddNode(tv.SelectedNode, True)
        lvCManager.SetDefaultValWhenAddRow()
    End Sub

    'new field
    Private Sub mnuNewItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewItem.Click
        ' New items start as nullable. The menu is offered only on tables with fewer than 90
        ' items.
        If (tv.SelectedNode Is Nothing) Then Return
        Dim dr As DataRow = tv.AddNewRow
        dr("id") = xStructM.GetMaxID
        dr("fname") = GetMaxFName(tv.SelectedNode, "f")
        dr("pid") = (CType(tv.SelectedNode, myTreeNode)).Value
        dr("nullable") = True
        tv.AddNode(tv.SelectedNode, True)
        lvCManager.SetDefaultValWhenAddRow()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        If tv.SelectedNode Is Nothing Then Return
        ' The index is captured before deletion. Afterwards the sibling that took its place is
        ' selected, or the previous one if the node was last. With three siblings, deleting index
        ' 2 leaves two, so index 1 is selected. If no siblings remain, the selection is left
        ' alone.
        Dim index As Integer = tv.SelectedNode.Index
        Dim coll As TreeNodeCollection
        If tv.SelectedNode.Parent Is Nothing Then
            coll = tv.Nodes
        Else
            coll = tv.SelectedNode.Parent.Nodes
        End If
        tv.DeleteNode(CType(tv.SelectedNode, myTreeNode))
        If coll.Count > 0 Then
            If index = coll.Count Then
                tv.SelectedNode = coll(index - 1)
            Else
                tv.SelectedNode = coll(index)
            End If
        End If
    End Sub

    '放弃更改
    Private Sub mnuDiscard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscard.Click
        With tv
            ' Only the current row is rolled back; the tree is not rebuilt.
            .currDataRow.RejectChanges()
        End With
    End Sub

    '放弃所有
    Private Sub mnuDiscardAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscardAll.Click
        With tv
            ' Rolling back the whole table can drop or restore rows, so the tree is rebuilt.
            .currDataRow.Table.RejectChanges()
            .UpdateTreeView()
        End With
    End Sub

    'xStructM.ReloadItem
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        ' Reloads from StructManager and rebuilds the tree; local unsaved edits are not kept in
        ' the tree.
        xStructM.ReloadItem()
        tv.UpdateTreeView()
    End Sub
#End Region

    '加载窗体时
    Private Sub frmStruct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dv As DataView = xStructM.GetDataView
        tv.Level = 3
        ' Nodes show fname and fcname and are keyed by id; the tree is limited to three levels.
        tv.Init("fname;fcname", "id", dv, "", False, True)
        dvCollectStruct = cBase.GetDataView("collectstruct", False)
    End Sub

#Region " 处理树状结构"
    Private Sub tv_AfterPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.AfterPositionChanged
        StatusBar1.Panels(0).Text = tv.LocationInfo
    End Sub

    Private Sub tv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        If e.Button = MouseButtons.Right Then
            ' A right click selects the node under the pointer first. That fires AfterSelect, so
            ' OldPID matches the node's depth before the menu checks run.
            tv.SelectedNode = tv.GetNodeAt(New Point(e.X, e.Y))
            If tv.SelectedNode Is Nothing Then Return
            mnuDiscard.Visible = Not (tv.SelectedNode.ImageIndex = NodeImageIndex.NewNode)
            ' New tables are offered only on saved unit types. The advanced menu follows the same
            ' rule.
            mnuNewColl.Visible = OldPID = StructUnitType_PID And (Not (tv.SelectedNode.ImageIndex = NodeImageIndex.NewNode))
            mnuNewItem.Visible = (OldPID = StructColl_PID) AndAlso (Not (tv.SelectedNode.ImageIndex = NodeImageIndex.NewNode)) AndAlso (tv.SelectedNode.GetNodeCount(False) < 90)
            mnuAdvance.Visible = mnuNewColl.Visible
            ' Under each unit type, the first table holds system items and cannot be deleted.
            If (OldPID = StructColl_PID) AndAlso (tv.SelectedNode.Index = 0) Then     '基本信息的系统指标只能显示不能删除
                mnuDelete.Visible = False
            Else
                mnuDelete.Visible = True
            End If
            mnuPop.Show(tv, New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If (e.Node Is Nothing) Then Return
        Dim pid As Integer

        With e.Node
            ' The node's depth decides which property list applies: a unit type at the root, a set
            ' at the second level, an item deeper. The list is reloaded only when the depth changes.
            If .Parent Is Nothing Then
                pid = StructUnitType_PID
            Else
                If .Parent.Parent Is Nothing Then
                    pid = StructColl_PID
                Else
                    pid = StructItem_PID
                End If
            End If
        End With
        ' Reloading the property definitions only on a depth change avoids rebuilding the list on
        ' every click within one level.
        If pid <> OldPID Then
            dvCollectStruct.RowFilter = "pid=" & pid
            lvCManager.LoadFldProp(dvCollectStruct)
            OldPID = pid
        End If
        lvCManager.currDataRow = tv.currDataRow
        Dim ft As String = mBase.GetText(lvCManager.currDataRow("ftype"))
        ' Unsaved rows lock fname and then lock the rest according to their type. Saved rows pass
        ' a fixed list, plus dispmember or data depending on the type, with False.
        If lvCManager.currDataRow.RowState = DataRowState.Added Then
            lvCManager.SetFldOnlyRead("fname", True, True)
            UpdateListViewItemReadOnly(ft)
        Else
            Dim s As String = "fcname,memo,isstop,defaultval,nullable,funique,"
            If ft = "从代码中选择" Then
                s = s & "dispmember,"
            ElseIf ft = "选项" Then
                s = s & "data,"
            End If
            lvCManager.SetFldOnlyRead(s, False, True)
        End If
    End Sub

    '15个
    Private Sub UpdateListViewItemReadOnly(ByVal ftypename As String)
        Dim s As String
        With lvCManager
            s = ""
            Select Case ftypename
                Case "单行文字"
                    .SetFldOnlyRead("fname,data,collectid,fdec,dispmember,formula" & s, True, True)
                Case "多行文字"
                    .SetFldOnlyRead("fname,data,collectid,fdec,dispmember,formula" & s, True, True)
                Case "整数"
                    .SetFldOnlyRead("fname,data,collectid,flen,fdec,dispmember,formula" & s, True, True)
                Case "小数"
                    .SetFldOnlyRead("fname,data,collectid,flen,dispmember,formula" & s, True, True)
                Case "日期"
                    .SetFldOnlyRead("fname,data,collectid,flen,fdec,dispmember,checkrule,formula" & s, True, True)
                Case "复选框"
                    .SetFldOnlyRead("fname,data,collectid,flen,fdec,dispmember,checkrule,formula" & s, True, True)
                Case "选项"
                    .SetFldOnlyRead("fname,collectid,fdec,dispmember,formula" & s, True, True)
                Case "从代码中选择"
                    .SetFldOnlyRead("fname,data,flen,fdec,checkrule,formula,dispmember" & s, True, True)
                Case "图片", "文档"
                    .SetFldOnlyRead("fname,data,collectid,flen,fdec,dispmember,funique,nullable,defaultval,checkrule", True, True)
            End Select
        End With
    End Sub
#End Region

    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        ' Ends any edit in progress so the value is stored on the row being left, not the next
        ' one.
        lvCManager.dataLv_Leave(Nothing, Nothing)
    End Sub

    '保存
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.ImageIndex
            Case IMG_SAVE
                lvCManager.dataLv_Leave(Nothing, Nothing)
                ' The path is taken before saving because the refresh rebuilds every node. With no
                ' selection it stays empty.
                Dim fullpath As String = ""
                If (tv.SelectedNode Is Nothing) Then
                Else
                    fullpath = tv.SelectedNode.FullPath
                End If
                blnSaved = xStructM.Update()
                If blnSaved Then
                    ' After a successful save, the tree is reloaded and the node is found again by
                    ' its path. The structitem table is also requested from cBase again.
                    mnuRefresh_Click(Nothing, Nothing)
                    SelectNodeByFullpath(tv, fullpath, False)
                    spMsg.Text = "特别提示：如果你删除了某些指标集或指标项，必须对使用了这些指标集或指标项的视图重新进行设置。"
                    cBase.GetDataTable("structitem", True, False)
                End If
            Case IMG_RELATE
                Dim rf As New frmRelate()
                rf.ShowDialog(Me)
                rf = Nothing
            Case IMG_CLOSE
                Me.Close()
        End Select
    End Sub

    'NewUnitType
    Private Sub mnuUnitType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnitType.Click
        If (tv.SelectedNode Is Nothing) Then Return
        ' pid -1 marks a root row and AddNode(Nothing) adds it at the root. A selection is still
        ' required, though the name comes from the last root node.
        Dim dr As DataRow = tv.AddNewRow
        dr("id") = xStructM.GetMaxID
        dr("fname") = GetMaxFName(tv.SelectedNode, "u")
        dr("pid") = -1
        dr("ftype") = "unittype"
        tv.AddNode(Nothing, True)
        lvCManager.SetDefaultValWhenAddRow()
    End Sub


    ''' <summary>
    ''' Result of the last save, set only by the save button.
    ''' </summary>
    Dim blnSaved As Boolean
 
End Class
