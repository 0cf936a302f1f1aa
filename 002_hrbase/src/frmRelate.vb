Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data


Public Class frmRelate
    ''' <summary>
    ''' Separator between the left and right field texts in every relation string.
    ''' lbRelateFlds_SelectedIndexChanged splits on it to find both fields again, so stored
    ''' relastring values must keep this exact form.
    ''' </summary>
    Private Const RelateCaret As String = " <--> "
    ''' <summary>
    ''' Label1 shows this help text while the master/subset mode button (touter) is pushed.
    ''' ToolBar1_ButtonClick swaps it with SingleRelateMessage when the inner-set mode is chosen.
    ''' </summary>
    Private Const MultiRelateMessage As String = "为了保存变动信息，常将变动情况放入子集中，但有时也需要在主集中看到当前信息，（例如部门，既需要记录历史变动情况，又要在主集看到当前部门）。这样就会做两次工作：在子集中进行数据变动后，再对主集中的相关指标项进行修改。通过设置关联，可以做到在对子集进行变动后，数据即时更新到主集中去，这样只需一步即可。但同时，主集中的该指标项不再允许直接修改。"
    Private Const SingleRelateMessage As String = "要求在录入身份证号后，由身份证号生成出生日期、性别、年龄，或者由进单位时间生成工龄等，可以通过指标集内部关联来实现。"
    ''' <summary>
    ''' Relations of the selected unit type, reloaded by AddRelatedFields2lb. create_relate searches
    ''' it for an existing trigger name, and delete_relate finds the row to remove by its display
    ''' text.
    ''' </summary>
    Private dt As DataTable

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        SetToolbarImage_frmViewWizard(Me.ToolBar1)
        Dim dv As DataView
        ' Both trees are built from the same structitem view, showing "fname;fcname" and keyed by
        ' id. Setting PIDValue later decides which subtree each one shows.
        dv = GetDataView("structitem", True)
        With Me.tvLeft
            .Init("fname;fcname", "id", dv, "", False, True)
        End With
        With Me.tvRight
            .Init("fname;fcname", "id", dv, "", False, True)
        End With
        With Me.cbUnitType
            .DisplayMember = "fcname"
            ' cbUnitType_SelectedIndexChanged and the relate queries read SelectedValue as the
            ' unit type id, so ValueMember has to stay id.
            .ValueMember = "id"
            .DataSource = GetUnitTypeDataTable()
        End With
        Me.Label1.Text = MultiRelateMessage
        ' Only administrators may create or delete relations. Browsing them stays open to every
        ' user.
        Me.Button1.Enabled = UserIsAdmin
        Me.Button2.Enabled = UserIsAdmin
    End Sub

    Private Sub AddRelatedFields2lb()
        Dim strSQL As String
        Dim r As DataRow
        Me.lbRelateFlds.Items.Clear()
        ' Rows come back sorted by origfld. delete_relate matches list entries to rows by text
        ' rather than by index.
        strSQL = "select id,relastring,trigname,origfld,destfld from relate where unittype=@unittype order by origfld"
        dt = SqlHelper.ExecuteDataset(ConnectionString, CommandType.Text, strSQL, New SqlParameter("@unittype", Me.cbUnitType.SelectedValue)).Tables(0)
        For Each r In dt.Rows
            Me.lbRelateFlds.Items.Add(r("relastring"))
        Next
    End Sub
    '#########################################################################
    Private Sub tvLeft_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvLeft.AfterSelect, tvRight.AfterSelect
        '响应tvleft和tvright的节点选择变更，显示用户所选择的字段
        Dim strRelateField, strOrgField As String
        strOrgField = ""
        strRelateField = ""
        ' Any exception is ignored. For example, inner mode with nothing selected on the left
        ' fails when it reads SelectedNode.Nodes, and the label simply keeps the text already set.
        Try
            If Not Me.tvLeft.SelectedNode Is Nothing Then
                strOrgField = Me.tvLeft.SelectedNode.Text
            End If
            ' The right side counts only when a leaf node, which is a field rather than a set, is
            ' selected.
            If Not Me.tvRight.SelectedNode Is Nothing AndAlso Me.tvRight.SelectedNode.Nodes.Count = 0 Then
                strRelateField = Me.tvRight.SelectedNode.Text
            End If
            Me.lblRelate.Text = "准备关联字段：" & strOrgField & RelateCaret & strRelateField
            ' In inner mode the right tree lists the fields of the set that holds the left
            ' selection. That set is a leaf's parent, or the selected set node itself. The tree is
            ' rebuilt only when that set changes.
            If Me.tinner.Pushed Then
                Dim pFld As Integer
                If Me.tvLeft.SelectedNode.Nodes.Count = 0 Then
                    pFld = CType(CType(Me.tvLeft.SelectedNode.Parent, myTreeNode).Value, Integer)
                Else
                    pFld = CType(CType(Me.tvLeft.SelectedNode, myTreeNode).Value, Integer)
                End If
                If pFld <> Me.tvRight.PIDValue Then
                    Me.tvRight.PIDValue = pFld
                    Me.tvRight.UpdateTreeView()
                End If
            End If
        Catch ex As Exception
            '忽略
        End Try
    End Sub

    ''' <summary>
    ''' Builds a trigger on the source field's table that writes the source value, or a formula of
    ''' it, into the target field. It then records the relation. A non-leaf or missing selection
    ''' leaves localField or relativeField at 0, and the check below stops.
    ''' </summary>
    Private Sub create_relate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strFromTable, strToTable As String
        Dim strLocalFld, strLocalFields, strRelativeFld As String
        Dim localField As Integer
        Dim relativeField As Integer
        If Not Me.tvLeft.SelectedNode Is Nothing AndAlso Me.tvLeft.SelectedNode.Nodes.Count = 0 Then
            localField = CType(CType(Me.tvLeft.SelectedNode, myTreeNode).Value, Integer)
        End If
        If Not Me.tvRight.SelectedNode Is Nothing AndAlso Me.tvRight.SelectedNode.Nodes.Count = 0 Then
            relativeField = CType(CType(Me.tvRight.SelectedNode, myTreeNode).Value, Integer)
        End If
        If localField = 0 OrElse relativeField = 0 Then
            MsgBox("还未选择好关联字段！")
            Exit Sub
        End If

        ' Node text starts with fname, and the first five characters are taken as the column name.
        ' Field names are therefore expected to be five characters long.
        strRelativeFld = Strings.Left(Me.tvRight.SelectedNode.Text, 5)
        strFromTable = GetStructItemTableName(strRelativeFld)

        strLocalFld = Strings.Left(Me.tvLeft.SelectedNode.Text, 5)
        strToTable = GetStructItemTableName(strLocalFld)
        Dim triggername As String
        ' For example, source table T1, source field F0001 and target field F0002 give the name
        ' "T1_F0001_update_F0002".
        triggername = strFromTable & "_" & strRelativeFld & "_update_" & strLocalFld
        If dt.Select(String.Format("trigname='{0}'", triggername)).Length > 0 Then
            MsgBox("已经存在该关联，删除后才能重建关联。")
            Exit Sub
        End If
        Dim condstr As String
        Dim formulastr As String
        Dim frm As frmFormula
        ' Inner mode lets the user write a formula in frmFormula, starting from "inserted.<source
        ' field>". The formula's return type must equal the target field's small type, or nothing
        ' is created.
        If Me.tinner.Pushed Then
            MsgBox("警告：程序不能对此操作的正确性进行完全的检查，请你谨慎操作。", MsgBoxStyle.Exclamation)
            frm = New frmFormula(False, GetStructItemSmallType(strLocalFld))
            frm.Statement = "inserted." & strRelativeFld
            frm.ShowDialog(Me)
            If Not frm.IsFinish Then
                frm.Dispose()
                Exit Sub
            End If
            If frm.ReturnType <> GetStructItemSmallType(strLocalFld) Then
                MsgBox("公式定义返回的类型与要关联的字段类型不一致，请重新选择。")
                frm.Dispose()
                Exit Sub
            End If
            formulastr = frm.Statement
            frm.Dispose()
        Else
            '当用户选择主集或子集字段时，需要检查两个字段的类型，必须一致
            If GetStructItemTypeID(strRelativeFld) <> GetStructItemTypeID(strLocalFld) Then
                MsgBox("主集与子集之间的字段关联要求两个字段的类型一致，而当前的两个字段类型不一致，请重新选择。")
                Exit Sub
            End If
            '下面进行关联分类对比，如果是代码选择框，要求字段的分类主键相同，否则如果关联则无法保证
            If GetStructItemTypeID(strLocalFld) = EditType.TreeViewBox AndAlso GetStructItemData(strRelativeFld, "collectid") <> GetStructItemData(strLocalFld, "collectid") Then
                MsgBox("主集与子集之间的字段关联要求两个字段的使用相同的代码类，而当前的两个字段的代码类不一致，请重新选择。")
                Exit Sub
            End If
            ' Master/subset mode copies the value unchanged.
            formulastr = "inserted." & strRelativeFld

        End If
        condstr = " TRIGGER " & triggername & " ON dbo." & strFromTable & " FOR insert,update AS BEGIN"
        ' The trigger returns when no row or more than one row changed, so multi-row statements
        ' are not carried over.
        condstr = condstr & " if @@rowcount=0 or (select count(*) from inserted) >1 return "
        ' The update runs only when the source column was updated and the changed row has status
        ' 1. Inner mode joins inserted.id to the target's id, which is the same record. Master
        ' mode joins inserted.pid to the master row's id.
        condstr = condstr & "if update(" & strRelativeFld & ") and (select status from inserted) =1 " & _
                    " update " & strToTable & " set " & strLocalFld & "=" & formulastr & _
                    " from inserted where inserted." & IIf(tinner.Pushed, "", "p") & "id=" & strToTable & ".id end "
        ' CREATE is tried first, and if it fails, ALTER replaces an existing trigger with this
        ' name. With Resume Next, Err afterwards holds the result of the last statement that ran,
        ' and that value decides whether the relation is recorded.
        On Error Resume Next
        ExecuteNonQuery("create" & condstr, CommandType.Text)
        If Err.Number <> 0 Then
            Err.Clear()
            ExecuteNonQuery("alter" & condstr, CommandType.Text)
        End If
        Dim relastring As String
        If Err.Number = 0 Then
            ' The stored text is "left text <--> right text", in the same form the list shows and
            ' lbRelateFlds_SelectedIndexChanged parses.
            relastring = Me.tvLeft.SelectedNode.Text & RelateCaret & Me.tvRight.SelectedNode.Text
            AddRelate(relastring, triggername, strRelativeFld, strLocalFld)
            Me.AddRelatedFields2lb()
        Else
            Err.Clear()
            MsgBox("建立关联字段失败！", MsgBoxStyle.Critical)
        End If

    End Sub

    ''' <summary>
    ''' Records a relation under the current unit type. ReDim sqlparams(4) creates five slots,
    ''' numbered 0 to 4, one for each column.
    ''' </summary>
    Private Sub AddRelate(ByVal relastring As String, ByVal triggername As String, ByVal origfld As String, ByVal destfld As String)
        Dim cmdText As String
        Dim sqlparams() As SqlParameter
        cmdText = "insert relate (unittype,relastring,trigname,origfld,destfld) values (@unittype,@relastring,@trigname,@origfld,@destfld)"
        ReDim sqlparams(4)
        sqlparams(0) = New SqlParameter("@unittype", SqlDbType.Int, 4)
        sqlparams(0).Value = Me.cbUnitType.SelectedValue
        sqlparams(1) = New SqlParameter("@relastring", SqlDbType.NVarChar, 200)
        sqlparams(1).Value = relastring
        sqlparams(2) = New SqlParameter("@trigname", SqlDbType.NVarChar, 50)
        sqlparams(2).Value = triggername
        sqlparams(3) = New SqlParameter("@origfld", SqlDbType.NVarChar, 50)
        sqlparams(3).Value = origfld
        sqlparams(4) = New SqlParameter("@destfld", SqlDbType.NVarChar, 50)
        sqlparams(4).Value = destfld
        SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, cmdText, sqlparams)
    End Sub

    Private Sub delete_relate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Me.lbRelateFlds.SelectedIndex > -1 Then
            Dim relateid As Integer
            Dim r As DataRow
            ' The first row whose relastring equals the selected list text is used.
            r = dt.Select("relastring='" & Me.lbRelateFlds.Text & "'")(0)
            relateid = CType(r("id"), Integer)
            Dim delcmd As String
            Dim triggername As String
            triggername = CType(r("trigname"), String)
            ' The trigger is dropped only if sysobjects lists it, so a trigger that is already
            ' gone does not stop the relate row from being deleted.
            delcmd = "IF EXISTS (SELECT name FROM sysobjects WHERE name = '" & triggername & "' AND type = 'TR') DROP TRIGGER " & triggername
            ExecuteNonQuery(delcmd, CommandType.Text)
            delcmd = "delete from relate where id =" & relateid.ToString
            ExecuteNonQuery(delcmd, CommandType.Text)
            Me.AddRelatedFields2lb()
        End If
    End Sub

    Private Sub lbRelateFlds_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbRelateFlds.SelectedIndexChanged
        '显示已关联的字段于两棵树中
        Dim tmpstr() As String
        ' Recovers the two field texts written by create_relate.
        tmpstr = Split(Me.lbRelateFlds.Text, RelateCaret)
        ' An emptied list raises this with no relation selected.
        If tmpstr.Length < 2 Then Exit Sub
        '如果所选的两个字段的pid相同，说明为单集关联，反之则为主子集关联
        Dim structpid As Object
        ' The first space-separated word of each side is its fname. Equal pid values mean both
        ' fields belong to the same set, which is inner mode.
        structpid = GetStructItemData(Split(tmpstr(0), " ")(0), "pid")
        Dim tmpinner As Boolean
        tmpinner = (structpid = GetStructItemData(Split(tmpstr(1), " ")(0), "pid"))
        Dim e1 As ToolBarButtonClickEventArgs
        If tmpinner Then
            e1 = New ToolBarButtonClickEventArgs(Me.tinner)
        Else
            e1 = New ToolBarButtonClickEventArgs(Me.touter)
        End If
        ' Calls the toolbar handler directly to switch modes. If that mode's button is already
        ' pushed, the handler returns without rebuilding the trees.
        ToolBar1_ButtonClick(Nothing, e1)
        ' The left node is selected first because its AfterSelect, in inner mode, rebuilds
        ' tvRight. Only after that can the right node be found.
        Me.tvLeft.SelectedNode = FindNodeByText(tmpstr(0), Me.tvLeft.Nodes)
        Me.tvRight.SelectedNode = FindNodeByText(tmpstr(1), Me.tvRight.Nodes)
    End Sub

    Private Sub cbUnitType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUnitType.SelectedIndexChanged
        ' Inner mode shows the unit type's whole tree on the left and empties the right tree until
        ' a left selection fills it.
        If Me.tinner.Pushed Then
            Me.tvLeft.PIDValue = Me.cbUnitType.SelectedValue
            Me.tvLeft.UpdateTreeView()
            Me.tvLeft.ShowLines = True
            Me.tvLeft.ShowPlusMinus = True
            Me.tvLeft.ShowRootLines = True

            Me.tvRight.Nodes.Clear()
            Me.tvRight.ShowRootLines = False
            Me.tvRight.ShowPlusMinus = False
            Me.tvRight.ShowLines = False
        Else
            ' Master/subset mode shows the master set's fields on the left and the unit type's
            ' sets on the right, with the first top-level node removed from the right tree.
            Me.tvLeft.PIDValue = GetMasterCollID(CType(Me.cbUnitType.SelectedValue, Integer))
            Me.tvLeft.UpdateTreeView()
            Me.tvLeft.ShowRootLines = False
            Me.tvLeft.ShowPlusMinus = False
            Me.tvLeft.ShowLines = False

            Me.tvRight.PIDValue = Me.cbUnitType.SelectedValue
            Me.tvRight.UpdateTreeView()
            Me.tvRight.Nodes(0).Remove()

            Me.tvRight.ShowRootLines = True
            Me.tvRight.ShowPlusMinus = True
            Me.tvRight.ShowLines = True
        End If
        Me.AddRelatedFields2lb()
    End Sub

    ''' <summary>
    ''' Works as a two-button toggle. Clicking the pushed button does nothing. Otherwise the clicked
    ''' button is pushed, the other is released, the help text changes and the trees are rebuilt.
    ''' ImageIndex tells the buttons apart, and Buttons(0) and Buttons(1) are assumed to be the
    ''' single and multi buttons.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        If e.Button.Pushed Then
            Exit Sub
        End If

        e.Button.Pushed = True
        If e.Button.ImageIndex = IMG_SINGLEFORM Then
            Me.ToolBar1.Buttons(1).Pushed = False
            Me.Label1.Text = SingleRelateMessage
        ElseIf e.Button.ImageIndex = IMG_MULTIFORM Then
            Me.ToolBar1.Buttons(0).Pushed = False
            Me.Label1.Text = MultiRelateMessage
        End If

        ' Passing Nothing is enough because that handler never reads its arguments.
        cbUnitType_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
End Class
