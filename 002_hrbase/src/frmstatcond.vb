' A dialog for editing the row or column conditions stored in the DataView given to the
' constructor. The list box and edit controls are all bound to that view, and one CurrencyManager
' (cm) moves them together. CondType must be set before the toolbar or the condition button is
' used, because it filters the view, sets the name prefix and creates cm. The toolbar adds,
' deletes, clears or calculates conditions. On OK it saves each row's list position to "order" and
' sets Tag to "ok" for the caller to read.
Option Strict Off
Option Explicit On 
Public Class frmStatCond
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New(ByVal dv As DataView)

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        SetToolbarImage_frmStatCond(ToolBar1)

        ' dvConds is shared by every handler below, and the rows edited here are the caller's own
        ' rows.
        dvConds = dv

        Dim dvStatItem As DataView = cBase.GetDataView("structitem", False) '得到需要的统计项目
        tvStatItem.Init("fname;fcname", "id", dvStatItem, "", False, False)

        'init listbox
        '用listbox来显示所有的定义列，使用listbox的目的是为了方便“用listbox中所定义列进行定义列计算”的实现
        With lbConds
            .DisplayMember = "cname"
            .DataSource = dvConds
        End With

        'bind
        txtcname.DataBindings.Add(New Binding("text", dvConds, "cname"))
        txtCondition.DataBindings.Add(New Binding("text", dvConds, "depict"))
        ' The combo box's index is stored as the "stattype" value, so entry 0 stores 0, which a
        ' new row uses.
        cbStatType.DataBindings.Add(New Binding("selectedindex", dvConds, "stattype"))
        tvStatItem.DataBindings.Add(New Binding("tag", dvConds, "statitem"))

        ' The stat type starts on the first entry, which hides the item tree until another type is
        ' picked.
        cbStatType.SelectedIndex = 0
    End Sub

#End Region

    '1表示行条件，2表示列条件
    Private mCondType As Byte
    Property CondType() As Byte
        Get
            Return mCondType
        End Get
        Set(ByVal Value As Byte)
            mCondType = Value
            If Value = 1 Then
                Me.Text = "行条件管理"
                lblcname.Text = "行"
                btnCondition.Text = "点击此处定义行条件"
                cname_prefix = "行条件"
            ElseIf Value = 2 Then
                Me.Text = "列条件管理"
                lblcname.Text = "列标题"
                btnCondition.Text = "点击此处定义列条件"
                cname_prefix = "列"
            End If

            ' After this filter the view holds only rows of this type; for example, Value 2 keeps
            ' rows whose condtype equals the quoted "2".
            dvConds.RowFilter = "condtype=" & AddInvertedComma(Value.ToString)
            cm = Nothing
            ' cm is read again after the filter, so Position and Count refer to the filtered rows
            ' that the list shows.
            cm = CType(Me.BindingContext(dvConds), CurrencyManager)
        End Set
    End Property

    Dim cm As CurrencyManager
    Dim dvConds As DataView
    Dim cname_prefix As String

    Property ShowStatType() As Boolean
        Get
            Return pnlStatType.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnlStatType.Visible = Value
        End Set
    End Property

    Private mUnitType As Integer
    Property UnitType() As Integer
        Get
            Return mUnitType
        End Get
        Set(ByVal Value As Integer)
            mUnitType = Value
        End Set
    End Property

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.ImageIndex
            Case IMG_NEW
                'insert 
                Dim dr As DataRow = dvConds.Table.NewRow
                dr("condtype") = mCondType
                ' New names are the prefix plus a number, starting at the list's count: with
                ' prefix "列" and three rows listed, it tries "列3". If that name exists anywhere in
                ' the table, including rows of the other type, it moves on to "列4", and so on.
                Dim condcount As Integer = lbConds.Items.Count
                Dim cname As String = cname_prefix & condcount.ToString
                While dvConds.Table.Select("cname=" & AddInvertedComma(cname)).Length > 0
                    condcount += 1
                    cname = cname_prefix & condcount.ToString
                End While
                dr("cname") = cname
                dr("stattype") = 0 '计数
                dr("statitem") = ""
                dr("statstr") = ""
                dr("depict") = ""
                dr("condxml") = ""
                dr("tbl") = ""
                dvConds.Table.Rows.Add(dr)
                ' Accepting changes leaves the new row Unchanged rather than Added.
                dvConds.Table.AcceptChanges()
                ' Selects the last row of the view, so the bound controls show it.
                cm.Position = cm.Count - 1
            Case IMG_CLOSE1
                'del
                If cm.Position > -1 Then
                    cm.RemoveAt(cm.Position)
                End If
            Case IMG_CLEAR
                '删除所有条件
                Dim i As Integer
                ' The loop runs backwards so that each deletion does not shift the indexes still
                ' to be visited.
                For i = dvConds.Count - 1 To 0 Step -1
                    dvConds(i).Delete()
                Next
                dvConds.Table.AcceptChanges()
            Case IMG_GO
                Dim f As New frmCalculation(UnitType, ShowStatType, dvConds.Table, CondType)
                f.ShowDialog(Me)
            Case IMG_OK
                'ok
                cm.EndCurrentEdit()

                '将列表中的顺序记录下来,'序号从0开始
                Dim i As Integer
                ' Each row's "order" becomes its current index in the filtered view, starting at
                ' 0.
                For i = dvConds.Count - 1 To 0 Step -1
                    dvConds(i).Item("order") = i
                Next

                dvConds.Table.AcceptChanges()
                ' Load clears Tag to "", so the caller sees "ok" only after this button.
                Me.Tag = "ok"
                Me.Close()
            Case IMG_CLOSE
                Me.Tag = "cancel"
                Me.Close()
        End Select
    End Sub

    Private Sub txtcname_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtcname.Validating
        Try
            ' The name is written into the current row directly; if that throws, Validating is
            ' cancelled and focus stays in the text box.
            Dim drv As DataRowView = CType(cm.Current, DataRowView)
            drv.Item("cname") = txtcname.Text
            drv.EndEdit()
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    '设置条件
    Private Sub btnCondition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCondition.Click

        If cm.Position = -1 Then Exit Sub

        ' The Tag holds the selected row's condition XML, which lbConds_SelectedIndexChanged keeps
        ' in step.
        Dim exp As String = mBase.GetText(btnCondition.Tag)

        Dim f As New frmCondition(exp, UnitType, GetMasterCollID(UnitType), True)
        f.ShowDialog(Me)

        ' The editor's XML and description go both to the Tag and to the current row.
        btnCondition.Tag = f.GetConditionXml()
        Dim drv As DataRowView = CType(cm.Current, DataRowView)
        drv.Item("condxml") = btnCondition.Tag
        drv.Item("depict") = f.GetDepict()
        ' Mono's binding does not see a change to the row being edited: show it here.
        txtCondition.DataBindings("text").ReadValue()
    End Sub

    Private Sub frmStatCond_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Tag = "" '为了表办是否需要验证过滤条件的合法性
    End Sub

    '统计方式改变后, 改变行的项目显示
    Private Sub cbStatType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStatType.SelectedIndexChanged
        Dim index As Integer = cbStatType.SelectedIndex
        If index = -1 Then Exit Sub

        ' Any type other than the first needs a stat item, so the tree is loaded once for
        ' UnitType. Nodes whose edit type is not numeric or integer are then removed.
        If index > 0 Then
            '如果当前已经显示了，则不重新得到
            If Not tvStatItem.Visible Then
                tvStatItem.PIDValue = UnitType
                tvStatItem.UpdateTreeView()
                '只接收计数、数值得到值
                RemoveNodes(tvStatItem.Nodes, CStr(EditType.NumericTextBox) & "," & CStr(EditType.IntegerTextBox))
            End If
        Else
            ' The first type uses no item, so the bound "statitem" is cleared.
            tvStatItem.Tag = ""
        End If
        tvStatItem.Visible = index > 0

        If index > 0 Then
            ' The panel is made taller only while the tree is visible.
            pnlStatType.Height = 160
        Else
            pnlStatType.Height = 45
        End If

        cbStatType.Tag = CalcuType(index)
    End Sub

    Private Sub tvStatItem_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStatItem.AfterSelect
        Dim n As myTreeNode = CType(tvStatItem.SelectedNode, myTreeNode)
        Dim et As EditType = CType(n.PID, EditType)  '变量类型
        ' Only nodes with an edit type above None are stored as the chosen item; other nodes leave
        ' the Tag as it was.
        If et > EditType.None Then
            tvStatItem.Tag = n.Tag
        End If
    End Sub

    '改变当前测量的 条件 
    Private Sub lbConds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbConds.SelectedIndexChanged
        ' This keeps the button's Tag in step with the selected row, so the condition editor opens
        ' with that row's XML. Under Mono the list raises this while the constructor binds it,
        ' before Load sets cm, and once the last condition is deleted, with no row left.
        If cm Is Nothing OrElse cm.Count = 0 Then Exit Sub
        ' The list and cm share the same bound view, so cm.Current is the row just selected.
        Dim drv As DataRowView = CType(cm.Current, DataRowView)
        btnCondition.Tag = drv.Item("condxml")
    End Sub

End Class
