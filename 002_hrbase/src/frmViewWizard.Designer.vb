Partial Public Class frmViewWizard
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '此项是 Windows 窗体设计器所必需的。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents tvStructItem As hr_base.dbTreeView_Level2
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents cbUnitType As hr_base.myCombobox
    Friend WithEvents mnuAsc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDesc As System.Windows.Forms.MenuItem
    Friend WithEvents mnupop As System.Windows.Forms.ContextMenu
    Friend WithEvents lbShowFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents pnl2 As System.Windows.Forms.Panel
    Friend WithEvents linkFinish As System.Windows.Forms.LinkLabel
    Friend WithEvents linkNext As System.Windows.Forms.LinkLabel
    Friend WithEvents linkCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents linkPrev As System.Windows.Forms.LinkLabel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tSingle As System.Windows.Forms.ToolBarButton
    Friend WithEvents tComplex As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents mnuTv As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuSelectColl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteColl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSplit As System.Windows.Forms.MenuItem
    Friend WithEvents pnlSingle As System.Windows.Forms.Panel
    Friend WithEvents chkLeftJoin As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBoth As System.Windows.Forms.Panel
    Friend WithEvents Splitter5 As System.Windows.Forms.Splitter
    Friend WithEvents pnlComplex As System.Windows.Forms.Panel
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnCondition As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbFilterFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents lbIncludeHistoryTables As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbTables As System.Windows.Forms.ListBox
    Friend WithEvents chkSelectMust As System.Windows.Forms.CheckBox
    Friend WithEvents mnuCancelOrder As System.Windows.Forms.MenuItem

    'Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.pnl2 = New System.Windows.Forms.Panel
        Me.pnlBoth = New System.Windows.Forms.Panel
        Me.lbFilterFields = New System.Windows.Forms.CheckedListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnCondition = New System.Windows.Forms.Button
        Me.lbTables = New System.Windows.Forms.ListBox
        Me.lblTable = New System.Windows.Forms.Label
        Me.Splitter5 = New System.Windows.Forms.Splitter
        Me.pnlComplex = New System.Windows.Forms.Panel
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlSingle = New System.Windows.Forms.Panel
        Me.lbIncludeHistoryTables = New System.Windows.Forms.CheckedListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkLeftJoin = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnl1 = New System.Windows.Forms.Panel
        Me.lbShowFields = New System.Windows.Forms.CheckedListBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.chkSelectMust = New System.Windows.Forms.CheckBox
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlTree = New System.Windows.Forms.Panel
        Me.tvStructItem = New hr_base.dbTreeView_Level2
        Me.cbUnitType = New hr_base.myCombobox
        Me.Splitter4 = New System.Windows.Forms.Splitter
        Me.mnupop = New System.Windows.Forms.ContextMenu
        Me.mnuAsc = New System.Windows.Forms.MenuItem
        Me.mnuDesc = New System.Windows.Forms.MenuItem
        Me.mnuSplit = New System.Windows.Forms.MenuItem
        Me.mnuDeleteAll = New System.Windows.Forms.MenuItem
        Me.lblMessage = New System.Windows.Forms.Label
        Me.linkNext = New System.Windows.Forms.LinkLabel
        Me.linkPrev = New System.Windows.Forms.LinkLabel
        Me.linkFinish = New System.Windows.Forms.LinkLabel
        Me.linkCancel = New System.Windows.Forms.LinkLabel
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tSingle = New System.Windows.Forms.ToolBarButton
        Me.tComplex = New System.Windows.Forms.ToolBarButton
        Me.mnuTv = New System.Windows.Forms.ContextMenu
        Me.mnuSelectColl = New System.Windows.Forms.MenuItem
        Me.mnuDeleteColl = New System.Windows.Forms.MenuItem
        Me.mnuCancelOrder = New System.Windows.Forms.MenuItem
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnl2.SuspendLayout()
        Me.pnlBoth.SuspendLayout()
        Me.pnlComplex.SuspendLayout()
        Me.pnlSingle.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(0, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(704, 420)
        Me.Panel1.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Controls.Add(Me.pnlTree)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(704, 420)
        Me.Panel2.TabIndex = 5
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.pnl2)
        Me.Panel4.Controls.Add(Me.pnl1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(275, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(429, 420)
        Me.Panel4.TabIndex = 6
        '
        'pnl2
        '
        Me.pnl2.BackColor = System.Drawing.SystemColors.Control
        Me.pnl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl2.Controls.Add(Me.pnlBoth)
        Me.pnl2.Controls.Add(Me.Splitter5)
        Me.pnl2.Controls.Add(Me.pnlComplex)
        Me.pnl2.Controls.Add(Me.Splitter3)
        Me.pnl2.Controls.Add(Me.pnlSingle)
        Me.pnl2.Controls.Add(Me.Label3)
        Me.pnl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl2.Location = New System.Drawing.Point(0, 0)
        Me.pnl2.Name = "pnl2"
        Me.pnl2.Size = New System.Drawing.Size(429, 420)
        Me.pnl2.TabIndex = 8
        '
        'pnlBoth
        '
        Me.pnlBoth.Controls.Add(Me.lbFilterFields)
        Me.pnlBoth.Controls.Add(Me.Label4)
        Me.pnlBoth.Controls.Add(Me.btnCondition)
        Me.pnlBoth.Controls.Add(Me.lbTables)
        Me.pnlBoth.Controls.Add(Me.lblTable)
        Me.pnlBoth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBoth.Location = New System.Drawing.Point(0, 163)
        Me.pnlBoth.Name = "pnlBoth"
        Me.pnlBoth.Size = New System.Drawing.Size(411, 255)
        Me.pnlBoth.TabIndex = 12
        '
        'lbFilterFields
        '
        Me.lbFilterFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbFilterFields.Location = New System.Drawing.Point(0, 124)
        Me.lbFilterFields.Name = "lbFilterFields"
        Me.lbFilterFields.Size = New System.Drawing.Size(411, 100)
        Me.lbFilterFields.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(411, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "可用于数据筛选的字段"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCondition
        '
        Me.btnCondition.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCondition.Location = New System.Drawing.Point(0, 232)
        Me.btnCondition.Name = "btnCondition"
        Me.btnCondition.Size = New System.Drawing.Size(411, 23)
        Me.btnCondition.TabIndex = 3
        Me.btnCondition.Text = "定义过滤条件"
        '
        'lbTables
        '
        Me.lbTables.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbTables.ItemHeight = 12
        Me.lbTables.Location = New System.Drawing.Point(0, 16)
        Me.lbTables.Name = "lbTables"
        Me.lbTables.Size = New System.Drawing.Size(411, 88)
        Me.lbTables.TabIndex = 8
        '
        'lblTable
        '
        Me.lblTable.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTable.Location = New System.Drawing.Point(0, 0)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(411, 16)
        Me.lblTable.TabIndex = 5
        Me.lblTable.Text = "指标集排序"
        '
        'Splitter5
        '
        Me.Splitter5.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter5.Location = New System.Drawing.Point(0, 160)
        Me.Splitter5.MinExtra = 0
        Me.Splitter5.MinSize = 0
        Me.Splitter5.Name = "Splitter5"
        Me.Splitter5.Size = New System.Drawing.Size(411, 3)
        Me.Splitter5.TabIndex = 13
        Me.Splitter5.TabStop = False
        '
        'pnlComplex
        '
        Me.pnlComplex.Controls.Add(Me.CheckBox1)
        Me.pnlComplex.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlComplex.Location = New System.Drawing.Point(0, 115)
        Me.pnlComplex.Name = "pnlComplex"
        Me.pnlComplex.Size = New System.Drawing.Size(411, 45)
        Me.pnlComplex.TabIndex = 14
        '
        'CheckBox1
        '
        Me.CheckBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CheckBox1.Location = New System.Drawing.Point(0, 0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(411, 24)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "是否生成录入模板"
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(0, 112)
        Me.Splitter3.MinExtra = 0
        Me.Splitter3.MinSize = 0
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(411, 3)
        Me.Splitter3.TabIndex = 10
        Me.Splitter3.TabStop = False
        '
        'pnlSingle
        '
        Me.pnlSingle.Controls.Add(Me.lbIncludeHistoryTables)
        Me.pnlSingle.Controls.Add(Me.Label2)
        Me.pnlSingle.Controls.Add(Me.chkLeftJoin)
        Me.pnlSingle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSingle.Location = New System.Drawing.Point(0, 0)
        Me.pnlSingle.Name = "pnlSingle"
        Me.pnlSingle.Size = New System.Drawing.Size(411, 112)
        Me.pnlSingle.TabIndex = 11
        '
        'lbIncludeHistoryTables
        '
        Me.lbIncludeHistoryTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbIncludeHistoryTables.Location = New System.Drawing.Point(0, 40)
        Me.lbIncludeHistoryTables.Name = "lbIncludeHistoryTables"
        Me.lbIncludeHistoryTables.Size = New System.Drawing.Size(411, 68)
        Me.lbIncludeHistoryTables.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(411, 18)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "包含历史记录"
        '
        'chkLeftJoin
        '
        Me.chkLeftJoin.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkLeftJoin.Location = New System.Drawing.Point(0, 0)
        Me.chkLeftJoin.Name = "chkLeftJoin"
        Me.chkLeftJoin.Size = New System.Drawing.Size(411, 22)
        Me.chkLeftJoin.TabIndex = 14
        Me.chkLeftJoin.Text = "子集中没有记录时，是否显示主集记录"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.GreenYellow
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label3.Location = New System.Drawing.Point(411, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 418)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "第2步 设置参数及条件"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl1
        '
        Me.pnl1.BackColor = System.Drawing.Color.GreenYellow
        Me.pnl1.Controls.Add(Me.lbShowFields)
        Me.pnl1.Controls.Add(Me.Panel3)
        Me.pnl1.Controls.Add(Me.Label1)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Location = New System.Drawing.Point(0, 0)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(429, 420)
        Me.pnl1.TabIndex = 0
        '
        'lbShowFields
        '
        Me.lbShowFields.BackColor = System.Drawing.SystemColors.Window
        Me.lbShowFields.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbShowFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbShowFields.Location = New System.Drawing.Point(0, 0)
        Me.lbShowFields.Name = "lbShowFields"
        Me.lbShowFields.Size = New System.Drawing.Size(413, 386)
        Me.lbShowFields.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.chkSelectMust)
        Me.Panel3.Controls.Add(Me.chkSelectAll)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 396)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(413, 24)
        Me.Panel3.TabIndex = 8
        '
        'chkSelectMust
        '
        Me.chkSelectMust.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSelectMust.BackColor = System.Drawing.Color.GreenYellow
        Me.chkSelectMust.Location = New System.Drawing.Point(77, 0)
        Me.chkSelectMust.Name = "chkSelectMust"
        Me.chkSelectMust.Size = New System.Drawing.Size(299, 22)
        Me.chkSelectMust.TabIndex = 10
        Me.chkSelectMust.Text = "必选项(不能为空的字段)"
        Me.chkSelectMust.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkSelectAll
        '
        Me.chkSelectAll.BackColor = System.Drawing.Color.GreenYellow
        Me.chkSelectAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkSelectAll.Location = New System.Drawing.Point(0, 0)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(411, 22)
        Me.chkSelectAll.TabIndex = 9
        Me.chkSelectAll.Text = "全部打勾"
        Me.chkSelectAll.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.GreenYellow
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Location = New System.Drawing.Point(413, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 420)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "第1步 选择显示字段    "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(272, 0)
        Me.Splitter2.MinExtra = 100
        Me.Splitter2.MinSize = 100
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 420)
        Me.Splitter2.TabIndex = 5
        Me.Splitter2.TabStop = False
        '
        'pnlTree
        '
        Me.pnlTree.Controls.Add(Me.tvStructItem)
        Me.pnlTree.Controls.Add(Me.cbUnitType)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTree.Location = New System.Drawing.Point(0, 0)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(272, 420)
        Me.pnlTree.TabIndex = 4
        '
        'tvStructItem
        '
        Me.tvStructItem.AllowEdit = False
        Me.tvStructItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvStructItem.CPtrMember = Nothing
        Me.tvStructItem.DisplayMember = ""
        Me.tvStructItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStructItem.HasChild = False
        Me.tvStructItem.HasImage = True
        Me.tvStructItem.HideSelection = False
        Me.tvStructItem.IsCondition = False
        Me.tvStructItem.Level = 3
        Me.tvStructItem.Location = New System.Drawing.Point(0, 20)
        Me.tvStructItem.Name = "tvStructItem"
        Me.tvStructItem.PidMember = Nothing
        Me.tvStructItem.PIDValue = -1
        Me.tvStructItem.rootText = Nothing
        Me.tvStructItem.Size = New System.Drawing.Size(272, 400)
        Me.tvStructItem.Sorted = True
        Me.tvStructItem.TabIndex = 2
        Me.tvStructItem.ValueMember = Nothing
        '
        'cbUnitType
        '
        Me.cbUnitType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbUnitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnitType.ItemHeight = 12
        Me.cbUnitType.Location = New System.Drawing.Point(0, 0)
        Me.cbUnitType.MaxDropDownItems = 15
        Me.cbUnitType.Name = "cbUnitType"
        Me.cbUnitType.Size = New System.Drawing.Size(272, 20)
        Me.cbUnitType.TabIndex = 0
        '
        'Splitter4
        '
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Location = New System.Drawing.Point(0, 216)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(405, 3)
        Me.Splitter4.TabIndex = 3
        Me.Splitter4.TabStop = False
        '
        'mnupop
        '
        Me.mnupop.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAsc, Me.mnuDesc, Me.mnuCancelOrder, Me.mnuSplit, Me.mnuDeleteAll})
        '
        'mnuAsc
        '
        Me.mnuAsc.Index = 0
        Me.mnuAsc.Text = "升序"
        '
        'mnuDesc
        '
        Me.mnuDesc.Index = 1
        Me.mnuDesc.Text = "降序"
        '
        'mnuSplit
        '
        Me.mnuSplit.Index = 3
        Me.mnuSplit.Text = "-"
        '
        'mnuDeleteAll
        '
        Me.mnuDeleteAll.Index = 4
        Me.mnuDeleteAll.Text = "删除所有已选指标项"
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.Location = New System.Drawing.Point(0, 456)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(592, 16)
        Me.lblMessage.TabIndex = 4
        '
        'linkNext
        '
        Me.linkNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkNext.AutoSize = True
        Me.linkNext.BackColor = System.Drawing.SystemColors.Control
        Me.linkNext.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.linkNext.Location = New System.Drawing.Point(600, 455)
        Me.linkNext.Name = "linkNext"
        Me.linkNext.Size = New System.Drawing.Size(48, 16)
        Me.linkNext.TabIndex = 5
        Me.linkNext.TabStop = True
        Me.linkNext.Text = "下一步"
        Me.linkNext.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'linkPrev
        '
        Me.linkPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkPrev.AutoSize = True
        Me.linkPrev.BackColor = System.Drawing.SystemColors.Control
        Me.linkPrev.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.linkPrev.Location = New System.Drawing.Point(560, 456)
        Me.linkPrev.Name = "linkPrev"
        Me.linkPrev.Size = New System.Drawing.Size(42, 17)
        Me.linkPrev.TabIndex = 6
        Me.linkPrev.TabStop = True
        Me.linkPrev.Text = "上一步"
        '
        'linkFinish
        '
        Me.linkFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkFinish.AutoSize = True
        Me.linkFinish.BackColor = System.Drawing.SystemColors.Control
        Me.linkFinish.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.linkFinish.Location = New System.Drawing.Point(614, 455)
        Me.linkFinish.Name = "linkFinish"
        Me.linkFinish.Size = New System.Drawing.Size(29, 17)
        Me.linkFinish.TabIndex = 7
        Me.linkFinish.TabStop = True
        Me.linkFinish.Text = "完成"
        Me.linkFinish.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'linkCancel
        '
        Me.linkCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkCancel.AutoSize = True
        Me.linkCancel.BackColor = System.Drawing.SystemColors.Control
        Me.linkCancel.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.linkCancel.Location = New System.Drawing.Point(655, 456)
        Me.linkCancel.Name = "linkCancel"
        Me.linkCancel.Size = New System.Drawing.Size(29, 17)
        Me.linkCancel.TabIndex = 8
        Me.linkCancel.TabStop = True
        Me.linkCancel.Text = "取消"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tSingle, Me.tComplex})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(704, 28)
        Me.ToolBar1.TabIndex = 15
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tSingle
        '
        Me.tSingle.ImageIndex = 0
        Me.tSingle.Text = "单视图模式"
        Me.tSingle.ToolTipText = "只建立一个视图，可从多个指标集中选择所需指标项。"
        '
        'tComplex
        '
        Me.tComplex.ImageIndex = 1
        Me.tComplex.Text = "多视图模式"
        Me.tComplex.ToolTipText = "建立多个视图，每个视图只能从一个指标集中选择。"
        '
        'mnuTv
        '
        Me.mnuTv.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSelectColl, Me.mnuDeleteColl})
        '
        'mnuSelectColl
        '
        Me.mnuSelectColl.Index = 0
        Me.mnuSelectColl.Text = "选取本指标集的所有指标项"
        '
        'mnuDeleteColl
        '
        Me.mnuDeleteColl.Index = 1
        Me.mnuDeleteColl.Text = "删除本指标集的已选指标项"
        '
        'mnuCancelOrder
        '
        Me.mnuCancelOrder.Index = 2
        Me.mnuCancelOrder.Text = "取消排序"
        '
        'frmViewWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(704, 472)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.linkCancel)
        Me.Controls.Add(Me.linkPrev)
        Me.Controls.Add(Me.linkFinish)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.linkNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "frmViewWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnl2.ResumeLayout(False)
        Me.pnlBoth.ResumeLayout(False)
        Me.pnlComplex.ResumeLayout(False)
        Me.pnlSingle.ResumeLayout(False)
        Me.pnl1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
