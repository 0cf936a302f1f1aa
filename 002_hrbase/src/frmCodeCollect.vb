''' <summary>
''' Edits code classes and their fields, which live in one DataView and show as a two-level tree:
''' top-level nodes are classes (pid -1), and child nodes are fields. Load takes the view from a
''' CodeCollect, hooks row validation, fills the tree, binds the editor controls and takes the
''' CurrencyManager whose Current row the editor shows. Selecting a node drives UpdateControlState,
''' which switches the editor between the class layout and the field layout. Menu handlers add,
''' delete or discard rows through cm and tv. Save commits through xCollect.Update, reloads and
''' reselects the node; when an admin closes the form after a save, changed structure may lead to a
''' regenerated procedure.
''' </summary>
Public Class frmCodeCollect

#Region "com"
    'Declare the data access objects.
    Private xCollect As CodeCollect
    ''' <summary>
    ''' The view from xCollect.GetDv, shared by the tree, the bound controls, the error provider and
    ''' cm.
    ''' </summary>
    Private dv As DataView
    ''' <summary>
    ''' Its Current row is the row the editor shows and the row the menu and combo handlers write
    ''' into.
    ''' </summary>
    Private cm As CurrencyManager
#End Region

    Public Sub New()
        InitializeComponent()
        SetToolbarImage(Me.ToolBar1)
    End Sub

    ''' <summary>
    ''' These values are also kept in pnlEditForm.Tag to remember which layout is showing.
    ''' </summary>
    Private Enum NodeType
        Collect = 1
        Field = 2
    End Enum

    ''' <summary>
    ''' Checks code, then name, then fieldtype (fieldtype only for rows with pid &gt; 0, so never
    ''' for classes at -1). A later empty column overwrites strCurrCol, so only the last empty one
    ''' gets the error: with code and name both empty, only name is marked. When none is empty,
    ''' every error on the row is cleared.
    ''' </summary>
    Private Sub Row_Changed(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        If e.Action = DataRowAction.Add OrElse e.Action = DataRowAction.Change Then
            Dim strCurrCol As String = ""
            If GetText(e.Row("code")).Equals("") Then
                strCurrCol = "code"
            End If
            If GetText(e.Row("name")).Equals("") Then
                strCurrCol = "name"
            End If
            If e.Row("pid") > 0 Then
                If GetText(e.Row("fieldtype")).Equals("") Then
                    strCurrCol = "fieldtype"
                End If
            End If
            If strCurrCol = "" Then
                e.Row.ClearErrors()
            Else
                e.Row.SetColumnError(strCurrCol, "该输入框不能为空")
            End If

        End If
    End Sub

    ''' <summary>
    ''' One box serves two field types. For multi-line text it is a 21-high single-line box holding
    ''' a line count; for a choice list it is a 63-high multiline box with one item per line. Other
    ''' types hide Panel2; with no selection, Panel2 is left as it was.
    ''' </summary>
    Private Sub SetcListItemVisible()
        If cbFieldType.SelectedIndex = -1 Then Exit Sub
        Dim booVisible As Boolean = (cbFieldType.Items(cbFieldType.SelectedIndex) = "选项" _
            Or cbFieldType.Items(cbFieldType.SelectedIndex) = "多行文字")

        If booVisible Then
            If cbFieldType.Items(cbFieldType.SelectedIndex) = "多行文字" Then
                cListItem.Height = 21
                lblListItem.Text = "要在文本框中显示的行数"
                cListItem.Multiline = False
            ElseIf cbFieldType.Items(cbFieldType.SelectedIndex) = "选项" Then
                cListItem.Height = 63
                lblListItem.Text = "待选择项(每行一项)"
                cListItem.Multiline = True
            End If
        End If

        Me.Panel2.Visible = booVisible
    End Sub

    ''' <summary>
    ''' Text columns show null as text through Null2String and write empty text back through
    ''' String2Null; the check boxes convert only on Format.
    ''' </summary>
    Private Sub BindingControl()
        Dim bCode As Binding
        Dim bAllowNull As Binding
        Dim bIsTree As Binding
        Dim bNullable As Binding
        Dim bDefault As Binding
        Dim bName As Binding

        ' bCode first carries fieldtype, with no conversion handlers, and is reassigned to code
        ' below.
        bCode = New Binding("text", dv, "fieldtype")
        Me.cbFieldType.DataBindings.Add(bCode)
        bDefault = New Binding("text", dv, "cdefault")
        AddHandler bDefault.Format, AddressOf Null2String
        AddHandler bDefault.Parse, AddressOf String2Null
        cDefault.DataBindings.Add(bDefault)

        bAllowNull = New Binding("checked", dv, "allownull")
        AddHandler bAllowNull.Format, AddressOf NullToBoolean
        cAllowNull.DataBindings.Add(bAllowNull)

        bIsTree = New Binding("checked", dv, "istree")
        AddHandler bIsTree.Format, AddressOf NullToBoolean
        cIsTree.DataBindings.Add(bIsTree)
        bNullable = New Binding("checked", dv, "nullable")
        AddHandler bNullable.Format, AddressOf NullToBoolean
        cNullable.DataBindings.Add(bNullable)

        bCode = New Binding("text", dv, "code")
        AddHandler bCode.Format, AddressOf Null2String
        AddHandler bCode.Parse, AddressOf String2Null
        Me.cbCode.DataBindings.Add(bCode)

        bName = New Binding("text", dv, "name")
        AddHandler bName.Format, AddressOf Null2String
        AddHandler bName.Parse, AddressOf String2Null
        cName.DataBindings.Add(bName)

        Dim bListItem As Binding = New Binding("text", dv, "listitem")
        AddHandler bListItem.Format, AddressOf Null2String
        ' Parse handlers run in the order they are added, so LfToCrLf sees the typed text before
        ' String2Null.
        AddHandler bListItem.Parse, AddressOf LfToCrLf
        AddHandler bListItem.Parse, AddressOf String2Null
        cListItem.DataBindings.Add(bListItem)

        ' An empty number is stored as null: Mono validates every bound box on close, hidden ones
        ' too, and "" is no integer.
        Dim bDecimal As Binding = New Binding("text", dv, "cdecimal")
        AddHandler bDecimal.Parse, AddressOf String2Null
        Me.cDecimal.DataBindings.Add(bDecimal)

        Dim bOrder As Binding = New Binding("text", dv, "colorder")
        AddHandler bOrder.Parse, AddressOf String2Null
        Me.colorder.DataBindings.Add(bOrder)

        Dim bLen As Binding = New Binding("text", dv, "length")
        AddHandler bLen.Parse, AddressOf String2Null
        cLength.DataBindings.Add(bLen)

        ' Errors that Row_Changed sets on dv's rows appear next to the controls bound to those
        ' columns.
        ErrP.ContainerControl = Me
        ErrP.DataSource = dv
    End Sub

    Private Sub frmcodecollect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        xCollect = New CodeCollect
        dv = xCollect.GetDv

        AddHandler dv.Table.RowChanged, AddressOf Row_Changed
        tv.Init("code;name", "id", dv, "", True, True)
        BindingControl()
        cm = CType(BindingContext(dv), CurrencyManager)
        xCollect.AddFieldType2Combo(cbFieldType)
        tv.SelectedNode = tv.Nodes(0)
        tv_AfterPositionChanged(Nothing, Nothing) '更新location信息
    End Sub

    ''' <summary>
    ''' The result of the most recent save; a later failed save resets it, and the Closed handler
    ''' reads it.
    ''' </summary>
    Dim blnSaved As Boolean = False
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Select Case e.Button.ImageIndex
            Case IMG_SAVE '保存
                ' The path is captured before saving because the refresh rebuilds the tree;
                ' SelectNodeByFullpath then finds the same node again.
                Dim strPath As String = ""
                If Not tv.SelectedNode Is Nothing Then
                    strPath = tv.SelectedNode.FullPath
                End If
                cm.Position = 0 ' to end a field if a field is editing
                blnSaved = xCollect.Update()
                If blnSaved Then
                    mnuRefresh_Click(Nothing, Nothing)
                    'refresh TreeView
                    SelectNodeByFullpath(tv, strPath, False)
                    'update codecollect
                    GetDataTable("codecollect", True, False)
                    'refresh collect
                    GetDataTable("collectstruct", True, False)
                End If

            Case IMG_CLOSE
                Me.Close()
        End Select
    End Sub


    ''' <summary>
    ''' Runs only after a successful save in this session, for an admin, and only when
    ''' GetStructChanged reports that codeitem changed.
    ''' </summary>
    Private Sub frmCodeCollect_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If blnSaved AndAlso mBase.UserIsAdmin Then
            If GetStructChanged("codeitem") Then
                GenerateProcedure("codeitem")
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right-click first selects the node under the pointer; over empty space no menu opens.
    ''' </summary>
    Private Sub tv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        If e.Button = MouseButtons.Right Then
            tv.SelectedNode = tv.GetNodeAt(New Point(e.X, e.Y))
            If tv.SelectedNode Is Nothing Then Exit Sub

            'test if the collect is a tree
            If Not tv.SelectedNode.Parent Is Nothing AndAlso cIsTree.Checked Then
                mnuDelete.Visible = False
            Else
                mnuDelete.Visible = True
            End If
            mnuAdvance.Visible = tv.SelectedNode.Parent Is Nothing
            ' New nodes, not yet saved, are offered neither New Field nor Discard.
            mnuNewField.Visible = tv.SelectedNode.Parent Is Nothing And tv.SelectedNode.ImageIndex <> NodeImageIndex.NewNode
            mnuDiscard.Visible = tv.SelectedNode.ImageIndex <> NodeImageIndex.NewNode
            mnuP.Show(tv, New Point(e.X, e.Y))
        End If

    End Sub

    ''' <summary>
    ''' Enabled states are set on every call. Visibility and labels are redone only when the node
    ''' type differs from the one stored in pnlEditForm.Tag. For a new field, cbCode lists the
    ''' parent class's unused columns: admins may type a new name, others must pick one. For a saved
    ''' field, only the list-item box stays editable.
    ''' </summary>
    Private Sub UpdateControlState(ByVal CurrNodeType As NodeType)
        Dim drc As DataRowView

        If CurrNodeType = NodeType.Field Then
            drc = cm.Current
            If drc.Row.RowState = DataRowState.Added Then
                If tv.SelectedNode Is Nothing Then Exit Sub
                Dim mc As myTreeNode = tv.SelectedNode
                xCollect.AddUnusedColumn2Combo(cbCode, CInt(mc.PID))
                Me.cbCode.Enabled = True
                If mBase.UserIsAdmin Then
                    Me.cbCode.DropDownStyle = ComboBoxStyle.DropDown
                Else
                    Me.cbCode.DropDownStyle = ComboBoxStyle.DropDownList
                End If
                Me.cListItem.Enabled = True
                ' Sets the enabled state of the property controls for whatever text cbCode now
                ' holds.
                cbCode_TextChanged(Nothing, Nothing)

            Else
                SetcListItemVisible()
                Me.cbCode.Items.Clear()
                Me.cbCode.Enabled = False
                Me.cbCode.DropDownStyle = ComboBoxStyle.DropDown
                Me.cListItem.Enabled = True
                Me.cAllowNull.Enabled = False
                Me.cbFieldType.Enabled = False
                Me.cDecimal.Enabled = False
                Me.cLength.Enabled = False
            End If
        ElseIf CurrNodeType = NodeType.Collect Then
            Me.cbCode.Items.Clear()
            Me.cbCode.Enabled = True
        End If

        ' Tag is compared through CInt; a value matching neither NodeType, such as the 0 that CInt
        ' gives for Nothing, forces the layout below.
        If CInt(pnlEditForm.Tag) = CurrNodeType Then Exit Sub

        If CurrNodeType = NodeType.Field Then
            cIsTree.Visible = False
            Panel4.Visible = True
            cAllowNull.Visible = True
            cbFieldType.Visible = True
            cDecimal.Visible = True
            cDefault.Visible = True
            cLength.Visible = True
            colorder.Visible = True
            lblcode.Text = "字段名称"
            lblname.Text = "字段中文名"
        ElseIf CurrNodeType = NodeType.Collect Then
            cIsTree.Visible = True
            Panel4.Visible = False
            cAllowNull.Visible = False
            cbFieldType.Visible = False
            cDecimal.Visible = False
            cDefault.Visible = False
            cLength.Visible = False
            colorder.Visible = False
            ' In the field layout, Panel2 is left to SetcListItemVisible.
            Panel2.Visible = False
            lblcode.Text = "代码类编码"
            lblname.Text = "代码类名称"
        End If
        pnlEditForm.Tag = CurrNodeType
    End Sub

    ''' <summary>
    ''' Commits any pending edit before adding the row. A new class gets pid -1, the next id from
    ''' GetMaxID and istree True. Setting cbCode.Text gives the bound code column a starting name.
    ''' The editor is switched before the tree node is added and synced.
    ''' </summary>
    Private Sub mnuNewCollect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewCollect.Click
        cm.EndCurrentEdit()
        cm.AddNew()
        Dim drc As DataRowView = cm.Current
        drc.Item("pid") = -1 '增加代码类为-1
        drc.Item("id") = xCollect.GetMaxID
        drc.Item("istree") = True
        cbCode.Text = "NewCollect"
        UpdateControlState(NodeType.Collect)
        tv.AddNode(Nothing, True)
        tv.cm_PositionChanged(Nothing, Nothing)
    End Sub

    Private Sub mnuNewField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewField.Click
        If tv.SelectedNode Is Nothing Then Exit Sub
        Dim mc As myTreeNode = tv.SelectedNode
        cm.EndCurrentEdit()
        cm.AddNew()
        Dim drc As DataRow = CType(cm.Current, DataRowView).Row
        ' A class node has PID -1, so its Value becomes the parent id: selecting class 12 gives
        ' pid 12. From a field node, the field's own PID is used.
        drc.Item("pid") = IIf(mc.PID = -1, mc.Value, mc.PID)
        drc.Item("id") = xCollect.GetMaxID
        drc.Item("istree") = False
        drc.Item("nullable") = True
        ' The new field is ordered after its siblings, numbered from 1: with three fields it gets
        ' 4, in an empty class 1 (0 means not displayed).
        drc.Item("colorder") = mc.Nodes.Count + 1

        ' The editor still shows the class's checkbox, so it is unchecked to match the new row's
        ' istree of False.
        cIsTree.Checked = False
        tv.AddNode(tv.SelectedNode, True)
    End Sub

    ''' <summary>
    ''' True only when no structitem row refers to the class id.
    ''' </summary>
    Private Function CanDelete(ByVal collectid As Integer) As Boolean
        Dim count As Integer
        count = CInt(ExecuteScalar("select count(id) from structitem where collectid=" & collectid.ToString, CommandType.Text))
        Return count = 0
    End Function

    ''' <summary>
    ''' Only a class is checked for use; fields are removed without that check. Afterwards the node
    ''' that moved into the deleted index is selected, or the new last node. For example, deleting
    ''' index 2 of three siblings leaves a count of 2, so index 1 is selected. When no siblings
    ''' remain, the selection is left to tv.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click

        If Not tv.SelectedNode Is Nothing Then
            ' A position of -1 means there is no current row to delete.
            If cm.Position = -1 Then Exit Sub
            Dim mc As myTreeNode = tv.SelectedNode
            If mc.Parent Is Nothing And Not CanDelete(mc.Value) Then
                MsgBox("当前要删除的代码类正在使用，请先删除使用该代码类的指标项(字段)！")
                Exit Sub
            End If

            Dim indexSelected As Integer = (tv.SelectedNode).Index
            Dim nc As System.Windows.Forms.TreeNodeCollection
            If tv.SelectedNode.Parent Is Nothing Then
                nc = tv.Nodes
            Else
                nc = tv.SelectedNode.Parent.Nodes
            End If
            tv.DeleteNode(CType(tv.SelectedNode, myTreeNode))
            If nc.Count > 0 Then
                If indexSelected = nc.Count Then
                    tv.SelectedNode = nc.Item(indexSelected - 1)
                Else
                    tv.SelectedNode = nc.Item(indexSelected)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the data and rebuilds the tree; Save and Discard All both reuse this.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        xCollect.ReloadCollect()
        tv.UpdateTreeView()
    End Sub

    Private Sub mnuDiscard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscard.Click
        ' Undoes only the pending edit of the current row; changes already ended stay until
        ' Discard All.
        cm.CancelCurrentEdit()
    End Sub
    Private Sub mnuDiscardAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscardAll.Click
        ' Every unsaved add, edit and delete in the table is dropped before the tree is rebuilt.
        dv.Table.RejectChanges()
        mnuRefresh_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Acts only on unsaved rows. The defaults come from the DataView in cbFieldType.Tag at the
    ''' same index as the item, so its order must match the combo's items. Length is enabled only
    ''' for varchar and decimal only for numeric.
    ''' </summary>
    Private Sub cbFieldType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFieldType.SelectedIndexChanged
        If cbFieldType.SelectedIndex = -1 Then Exit Sub
        If (cm.Current.Row.RowState = DataRowState.Added) Then
            cm.Current.Row("fieldtype") = cbFieldType.Text
            Dim rc As DataRowView = CType(cbFieldType.Tag, DataView).Item(cbFieldType.SelectedIndex)
            cDecimal.Text = rc("decimal").ToString
            cLength.Text = rc("length").ToString
            cLength.Enabled = (rc("type") = "varchar")
            cDecimal.Enabled = (rc("type") = "numeric")
            SetcListItemVisible()
        End If

    End Sub

    Private Sub cbCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCode.SelectedIndexChanged
        If cbCode.SelectedIndex = -1 Then Exit Sub
        ' The column details come from the DataTable in cbCode.Tag at the same index as the item.
        ' Unlike the field-type handler, length stays enabled for numeric as well as varchar.
        Dim dra As DataRow = CType(cbCode.Tag, DataTable).Rows(cbCode.SelectedIndex)

        cbFieldType.Text = dra("type")
        cLength.Text = dra("length")
        cDecimal.Text = dra("decimal")
        cLength.Enabled = (dra("type") = "varchar") Or (dra("type") = "numeric")
        cDecimal.Enabled = (dra("type") = "numeric")
        Dim drc As DataRowView = cm.Current
        drc.Item("code") = cbCode.Items(cbCode.SelectedIndex)
    End Sub
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If tv.SelectedNode Is Nothing Then
            Exit Sub
        End If
        ' Top-level nodes are classes; any node with a parent is a field.
        UpdateControlState(IIf(tv.SelectedNode.Parent Is Nothing, NodeType.Collect, NodeType.Field))
    End Sub

    Private Sub tv_AfterPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.AfterPositionChanged
        Me.StatusBar1.Panels(0).Text = tv.LocationInfo()
    End Sub

    ''' <summary>
    ''' Text not found in the list is a new column, so its properties can be edited. A listed
    ''' column's properties come from that column through cbCode_SelectedIndexChanged and stay
    ''' locked. cDefault is enabled or disabled only here.
    ''' </summary>
    Private Sub cbCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCode.TextChanged
        If cbCode.FindStringExact(cbCode.Text) < 0 Then
            Me.cAllowNull.Enabled = True
            Me.cbFieldType.Enabled = True
            Me.cDecimal.Enabled = True
            Me.cDefault.Enabled = True
            Me.cLength.Enabled = True
        Else
            Me.cAllowNull.Enabled = False
            Me.cbFieldType.Enabled = False
            Me.cDecimal.Enabled = False
            Me.cDefault.Enabled = False
            Me.cLength.Enabled = False
        End If
    End Sub
End Class
