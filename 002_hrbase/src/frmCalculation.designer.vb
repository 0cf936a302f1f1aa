<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents tvStructItem As dbTreeView_Level2
    Friend WithEvents cbUnitType As myCombobox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlCalculateType As System.Windows.Forms.Panel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents tOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tCalculate As System.Windows.Forms.ToolBarButton
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents spGroupByItem As System.Windows.Forms.StatusBarPanel
    Friend WithEvents spCalcuItem As System.Windows.Forms.StatusBarPanel
    Friend WithEvents lbGroupbyItem As System.Windows.Forms.CheckedListBox
    Friend WithEvents cbKeepTreeLevel As myCombobox
    Friend WithEvents tSaveAs As System.Windows.Forms.ToolBarButton
    Friend WithEvents tvGroupbyItem As dbTreeView_CodeItem
    Friend WithEvents tSearch As System.Windows.Forms.ToolBarButton
    Friend WithEvents tvCalcuItem As dbTreeView_Level2
    Friend WithEvents cbCalcuType As myCombobox
    Friend WithEvents tMakeNull As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkincludehistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkincludesub As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents spMessage As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Friend WithEvents tOk As System.Windows.Forms.ToolBarButton
    Friend WithEvents tCancel As System.Windows.Forms.ToolBarButton
    Friend WithEvents spConds As System.Windows.Forms.StatusBarPanel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlTree = New System.Windows.Forms.Panel
        Me.tvStructItem = New dbTreeView_Level2
        Me.cbCalcuType = New myCombobox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.tvCalcuItem = New dbTreeView_Level2
        Me.chkincludehistory = New System.Windows.Forms.CheckBox
        Me.cbUnitType = New myCombobox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlCalculateType = New System.Windows.Forms.Panel
        Me.lbGroupbyItem = New System.Windows.Forms.CheckedListBox
        Me.tvGroupbyItem = New dbTreeView_CodeItem
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.chkincludesub = New System.Windows.Forms.CheckBox
        Me.cbKeepTreeLevel = New myCombobox
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tOpen = New System.Windows.Forms.ToolBarButton
        Me.tSave = New System.Windows.Forms.ToolBarButton
        Me.tSaveAs = New System.Windows.Forms.ToolBarButton
        Me.tSearch = New System.Windows.Forms.ToolBarButton
        Me.tMakeNull = New System.Windows.Forms.ToolBarButton
        Me.tCalculate = New System.Windows.Forms.ToolBarButton
        Me.tClose = New System.Windows.Forms.ToolBarButton
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.spMessage = New System.Windows.Forms.StatusBarPanel
        Me.spGroupByItem = New System.Windows.Forms.StatusBarPanel
        Me.spCalcuItem = New System.Windows.Forms.StatusBarPanel
        Me.spConds = New System.Windows.Forms.StatusBarPanel
        Me.ToolBar2 = New System.Windows.Forms.ToolBar
        Me.tOk = New System.Windows.Forms.ToolBarButton
        Me.tCancel = New System.Windows.Forms.ToolBarButton
        Me.pnlTree.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlCalculateType.SuspendLayout()
        CType(Me.spMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spGroupByItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spCalcuItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spConds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTree
        '
        Me.pnlTree.Controls.Add(Me.tvStructItem)
        Me.pnlTree.Controls.Add(Me.cbCalcuType)
        Me.pnlTree.Controls.Add(Me.Splitter2)
        Me.pnlTree.Controls.Add(Me.tvCalcuItem)
        Me.pnlTree.Controls.Add(Me.chkincludehistory)
        Me.pnlTree.Controls.Add(Me.cbUnitType)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTree.Location = New System.Drawing.Point(3, 56)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(253, 343)
        Me.pnlTree.TabIndex = 5
        '
        'tvStructItem
        '
        Me.tvStructItem.AllowEdit = False
        Me.tvStructItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvStructItem.CPtrMember = Nothing
        Me.tvStructItem.DisplayMember = ""
        Me.tvStructItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStructItem.HasChild = False
        Me.tvStructItem.HasImage = False
        Me.tvStructItem.HideSelection = False
        Me.tvStructItem.ImageIndex = -1
        Me.tvStructItem.IsCondition = True
        Me.tvStructItem.Level = 3
        Me.tvStructItem.Location = New System.Drawing.Point(0, 38)
        Me.tvStructItem.Name = "tvStructItem"
        Me.tvStructItem.PidMember = Nothing
        Me.tvStructItem.PIDValue = -1
        Me.tvStructItem.rootText = Nothing
        Me.tvStructItem.SelectedImageIndex = -1
        Me.tvStructItem.Size = New System.Drawing.Size(253, 130)
        Me.tvStructItem.Sorted = True
        Me.tvStructItem.TabIndex = 2
        Me.tvStructItem.ValueMember = Nothing
        '
        'cbCalcuType
        '
        Me.cbCalcuType.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cbCalcuType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCalcuType.Items.AddRange(New Object() {"计数", "求合计值", "求平均值", "求最大值", "求最小值"})
        Me.cbCalcuType.Location = New System.Drawing.Point(0, 168)
        Me.cbCalcuType.MaxDropDownItems = 15
        Me.cbCalcuType.Name = "cbCalcuType"
        Me.cbCalcuType.Size = New System.Drawing.Size(253, 20)
        Me.cbCalcuType.TabIndex = 13
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 188)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(253, 3)
        Me.Splitter2.TabIndex = 8
        Me.Splitter2.TabStop = False
        '
        'tvCalcuItem
        '
        Me.tvCalcuItem.AllowEdit = False
        Me.tvCalcuItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvCalcuItem.CPtrMember = Nothing
        Me.tvCalcuItem.DisplayMember = ""
        Me.tvCalcuItem.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tvCalcuItem.HasChild = False
        Me.tvCalcuItem.HasImage = False
        Me.tvCalcuItem.HideSelection = False
        Me.tvCalcuItem.ImageIndex = -1
        Me.tvCalcuItem.IsCondition = True
        Me.tvCalcuItem.Level = 3
        Me.tvCalcuItem.Location = New System.Drawing.Point(0, 191)
        Me.tvCalcuItem.Name = "tvCalcuItem"
        Me.tvCalcuItem.PidMember = Nothing
        Me.tvCalcuItem.PIDValue = -1
        Me.tvCalcuItem.rootText = Nothing
        Me.tvCalcuItem.SelectedImageIndex = -1
        Me.tvCalcuItem.Size = New System.Drawing.Size(253, 152)
        Me.tvCalcuItem.Sorted = True
        Me.tvCalcuItem.TabIndex = 14
        Me.tvCalcuItem.ValueMember = Nothing
        Me.tvCalcuItem.Visible = False
        '
        'chkincludehistory
        '
        Me.chkincludehistory.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkincludehistory.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkincludehistory.Location = New System.Drawing.Point(0, 20)
        Me.chkincludehistory.Name = "chkincludehistory"
        Me.chkincludehistory.Size = New System.Drawing.Size(253, 18)
        Me.chkincludehistory.TabIndex = 15
        Me.chkincludehistory.Text = "包含历史数据"
        Me.chkincludehistory.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkincludehistory.Visible = False
        '
        'cbUnitType
        '
        Me.cbUnitType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbUnitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnitType.ItemHeight = 12
        Me.cbUnitType.Location = New System.Drawing.Point(0, 0)
        Me.cbUnitType.MaxDropDownItems = 15
        Me.cbUnitType.Name = "cbUnitType"
        Me.cbUnitType.Size = New System.Drawing.Size(253, 20)
        Me.cbUnitType.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(256, 56)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 343)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlCalculateType)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(259, 56)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(330, 343)
        Me.Panel1.TabIndex = 8
        '
        'pnlCalculateType
        '
        Me.pnlCalculateType.Controls.Add(Me.lbGroupbyItem)
        Me.pnlCalculateType.Controls.Add(Me.tvGroupbyItem)
        Me.pnlCalculateType.Controls.Add(Me.chkSelectAll)
        Me.pnlCalculateType.Controls.Add(Me.chkincludesub)
        Me.pnlCalculateType.Controls.Add(Me.cbKeepTreeLevel)
        Me.pnlCalculateType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCalculateType.Location = New System.Drawing.Point(0, 0)
        Me.pnlCalculateType.Name = "pnlCalculateType"
        Me.pnlCalculateType.Size = New System.Drawing.Size(330, 343)
        Me.pnlCalculateType.TabIndex = 0
        '
        'lbGroupbyItem
        '
        Me.lbGroupbyItem.CheckOnClick = True
        Me.lbGroupbyItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbGroupbyItem.Location = New System.Drawing.Point(0, 38)
        Me.lbGroupbyItem.Name = "lbGroupbyItem"
        Me.lbGroupbyItem.Size = New System.Drawing.Size(330, 276)
        Me.lbGroupbyItem.TabIndex = 14
        Me.lbGroupbyItem.Visible = False
        '
        'tvGroupbyItem
        '
        Me.tvGroupbyItem.AllowEdit = False
        Me.tvGroupbyItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvGroupbyItem.CheckBoxes = True
        Me.tvGroupbyItem.CollectID = 0
        Me.tvGroupbyItem.CPtrMember = Nothing
        Me.tvGroupbyItem.DisplayMember = ""
        Me.tvGroupbyItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvGroupbyItem.HasChild = False
        Me.tvGroupbyItem.HasImage = False
        Me.tvGroupbyItem.HideSelection = False
        Me.tvGroupbyItem.ImageIndex = -1
        Me.tvGroupbyItem.KeepLevel = -1
        Me.tvGroupbyItem.Location = New System.Drawing.Point(0, 38)
        Me.tvGroupbyItem.Name = "tvGroupbyItem"
        Me.tvGroupbyItem.PidMember = Nothing
        Me.tvGroupbyItem.rootText = Nothing
        Me.tvGroupbyItem.SelectedImageIndex = -1
        Me.tvGroupbyItem.Size = New System.Drawing.Size(330, 284)
        Me.tvGroupbyItem.TabIndex = 16
        Me.tvGroupbyItem.ValueMember = Nothing
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkSelectAll.Location = New System.Drawing.Point(0, 322)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(330, 21)
        Me.chkSelectAll.TabIndex = 18
        Me.chkSelectAll.Text = "全选"
        '
        'chkincludesub
        '
        Me.chkincludesub.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkincludesub.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkincludesub.Location = New System.Drawing.Point(0, 20)
        Me.chkincludesub.Name = "chkincludesub"
        Me.chkincludesub.Size = New System.Drawing.Size(330, 18)
        Me.chkincludesub.TabIndex = 17
        Me.chkincludesub.Text = "包含下级数据"
        Me.chkincludesub.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkincludesub.Visible = False
        '
        'cbKeepTreeLevel
        '
        Me.cbKeepTreeLevel.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbKeepTreeLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbKeepTreeLevel.Items.AddRange(New Object() {"第一级", "第二级", "第三级", "所有级次"})
        Me.cbKeepTreeLevel.Location = New System.Drawing.Point(0, 0)
        Me.cbKeepTreeLevel.MaxDropDownItems = 15
        Me.cbKeepTreeLevel.Name = "cbKeepTreeLevel"
        Me.cbKeepTreeLevel.Size = New System.Drawing.Size(330, 20)
        Me.cbKeepTreeLevel.TabIndex = 15
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tOpen, Me.tSave, Me.tSaveAs, Me.tSearch, Me.tMakeNull, Me.tCalculate, Me.tClose})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(3, 28)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(586, 28)
        Me.ToolBar1.TabIndex = 16
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tOpen
        '
        Me.tOpen.Text = "打开"
        Me.tOpen.ToolTipText = "打开以前保存的统计设置"
        '
        'tSave
        '
        Me.tSave.Text = "保存"
        Me.tSave.ToolTipText = "保存当前统计设置"
        '
        'tSaveAs
        '
        Me.tSaveAs.Text = "另存"
        '
        'tSearch
        '
        Me.tSearch.Text = "筛选"
        '
        'tMakeNull
        '
        Me.tMakeNull.Text = "清空"
        '
        'tCalculate
        '
        Me.tCalculate.Text = "统计"
        Me.tCalculate.ToolTipText = "开始执行统计"
        '
        'tClose
        '
        Me.tClose.Text = "关闭"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(3, 399)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.spMessage, Me.spGroupByItem, Me.spCalcuItem, Me.spConds})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(586, 20)
        Me.StatusBar1.TabIndex = 17
        Me.StatusBar1.Text = "StatusBar1"
        '
        'spMessage
        '
        Me.spMessage.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.spMessage.Width = 10
        '
        'spGroupByItem
        '
        Me.spGroupByItem.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.spGroupByItem.Width = 10
        '
        'spCalcuItem
        '
        Me.spCalcuItem.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.spCalcuItem.Width = 10
        '
        'spConds
        '
        Me.spConds.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.spConds.Width = 540
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tOk, Me.tCancel})
        Me.ToolBar2.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.Location = New System.Drawing.Point(3, 0)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(586, 28)
        Me.ToolBar2.TabIndex = 20
        Me.ToolBar2.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ToolBar2.Visible = False
        '
        'tOk
        '
        Me.tOk.Text = "确定"
        '
        'tCancel
        '
        Me.tCancel.Text = "关闭"
        '
        'frmCalculation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(592, 421)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlTree)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar2)
        Me.DockPadding.Bottom = 2
        Me.DockPadding.Left = 3
        Me.DockPadding.Right = 3
        Me.Name = "frmCalculation"
        Me.ShowInTaskbar = False
        Me.Text = "简单统计"
        Me.pnlTree.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlCalculateType.ResumeLayout(False)
        CType(Me.spMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spGroupByItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spCalcuItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spConds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
