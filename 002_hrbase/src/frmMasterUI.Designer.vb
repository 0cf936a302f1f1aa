Partial Class frmMasterUI
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents record As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuDiscardAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuP As System.Windows.Forms.ContextMenu
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents tback As System.Windows.Forms.ToolBarButton
    Friend WithEvents tvFilter As hr_base.dbTreeView_CodeItem
    Friend WithEvents lbFilter As System.Windows.Forms.ListBox
    Friend WithEvents tView As System.Windows.Forms.ToolBarButton
    Friend WithEvents tSearch As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkIncludeSub As System.Windows.Forms.CheckBox
    Friend WithEvents cbXGridFormat As System.Windows.Forms.ComboBox
    Friend WithEvents mnuSearch As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuSearch1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSearch2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSearch3 As System.Windows.Forms.MenuItem
    Friend WithEvents cbFilterFields As System.Windows.Forms.ComboBox
    Friend WithEvents tExport As System.Windows.Forms.ToolBarButton
    Friend WithEvents tEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAllData As System.Windows.Forms.MenuItem
    Friend WithEvents tConfig As System.Windows.Forms.ToolBarButton
    Friend WithEvents currDataMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents dgMasterData As hr_base.MyDataGrid

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.dgMasterData = New hr_base.MyDataGrid
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.tvFilter = New hr_base.dbTreeView_CodeItem
        Me.lbFilter = New System.Windows.Forms.ListBox
        Me.chkIncludeSub = New System.Windows.Forms.CheckBox
        Me.cbFilterFields = New System.Windows.Forms.ComboBox
        Me.mnuSearch1 = New System.Windows.Forms.MenuItem
        Me.mnuSearch2 = New System.Windows.Forms.MenuItem
        Me.mnuSearch3 = New System.Windows.Forms.MenuItem
        Me.mnuAllData = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuDel = New System.Windows.Forms.MenuItem
        Me.mnuDiscardAll = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.record = New System.Windows.Forms.StatusBarPanel
        Me.currDataMsg = New System.Windows.Forms.StatusBarPanel
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tView = New System.Windows.Forms.ToolBarButton
        Me.tSave = New System.Windows.Forms.ToolBarButton
        Me.tSearch = New System.Windows.Forms.ToolBarButton
        Me.mnuSearch = New System.Windows.Forms.ContextMenu
        Me.tExport = New System.Windows.Forms.ToolBarButton
        Me.tEdit = New System.Windows.Forms.ToolBarButton
        Me.mnuP = New System.Windows.Forms.ContextMenu
        Me.tConfig = New System.Windows.Forms.ToolBarButton
        Me.tback = New System.Windows.Forms.ToolBarButton
        Me.tExit = New System.Windows.Forms.ToolBarButton
        Me.cbXGridFormat = New System.Windows.Forms.ComboBox
        Me.Panel1.SuspendLayout()
        CType(Me.dgMasterData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        CType(Me.record, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.currDataMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.dgMasterData)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.pnlLeft)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(688, 403)
        Me.Panel1.TabIndex = 0
        '
        'dgMasterData
        '
        Me.dgMasterData.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgMasterData.CanMoveRow = False
        Me.dgMasterData.CaptionVisible = False
        Me.dgMasterData.DataMember = ""
        Me.dgMasterData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgMasterData.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgMasterData.Location = New System.Drawing.Point(205, 0)
        Me.dgMasterData.Name = "dgMasterData"
        Me.dgMasterData.Size = New System.Drawing.Size(483, 403)
        Me.dgMasterData.TabIndex = 6
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 0)
        Me.Splitter1.MinExtra = 250
        Me.Splitter1.MinSize = 0
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 403)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.tvFilter)
        Me.pnlLeft.Controls.Add(Me.lbFilter)
        Me.pnlLeft.Controls.Add(Me.chkIncludeSub)
        Me.pnlLeft.Controls.Add(Me.cbFilterFields)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(200, 403)
        Me.pnlLeft.TabIndex = 5
        '
        'tvFilter
        '
        Me.tvFilter.AllowEdit = False
        Me.tvFilter.CollectID = 0
        Me.tvFilter.CPtrMember = Nothing
        Me.tvFilter.DisplayMember = ""
        Me.tvFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFilter.HasChild = False
        Me.tvFilter.HasImage = True
        Me.tvFilter.KeepLevel = -1
        Me.tvFilter.Location = New System.Drawing.Point(0, 20)
        Me.tvFilter.Name = "tvFilter"
        Me.tvFilter.PidMember = Nothing
        Me.tvFilter.rootText = Nothing
        Me.tvFilter.Size = New System.Drawing.Size(200, 363)
        Me.tvFilter.Sorted = True
        Me.tvFilter.TabIndex = 0
        Me.tvFilter.ValueMember = Nothing
        '
        'lbFilter
        '
        Me.lbFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbFilter.ItemHeight = 12
        Me.lbFilter.Location = New System.Drawing.Point(0, 20)
        Me.lbFilter.Name = "lbFilter"
        Me.lbFilter.Size = New System.Drawing.Size(200, 352)
        Me.lbFilter.TabIndex = 2
        Me.lbFilter.Visible = False
        '
        'chkIncludeSub
        '
        Me.chkIncludeSub.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.chkIncludeSub.Location = New System.Drawing.Point(0, 383)
        Me.chkIncludeSub.Name = "chkIncludeSub"
        Me.chkIncludeSub.Size = New System.Drawing.Size(200, 20)
        Me.chkIncludeSub.TabIndex = 1
        Me.chkIncludeSub.Text = "包含下级数据"
        '
        'cbFilterFields
        '
        Me.cbFilterFields.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbFilterFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFilterFields.Location = New System.Drawing.Point(0, 0)
        Me.cbFilterFields.MaxDropDownItems = 10
        Me.cbFilterFields.Name = "cbFilterFields"
        Me.cbFilterFields.Size = New System.Drawing.Size(200, 20)
        Me.cbFilterFields.TabIndex = 3
        '
        'mnuSearch1
        '
        Me.mnuSearch1.Index = 0
        Me.mnuSearch1.Text = "简单查询"
        '
        'mnuSearch2
        '
        Me.mnuSearch2.Index = 1
        Me.mnuSearch2.Text = "复合查询"
        '
        'mnuSearch3
        '
        Me.mnuSearch3.Index = 2
        Me.mnuSearch3.Text = "二次查询"
        '
        'mnuAllData
        '
        Me.mnuAllData.Index = 3
        Me.mnuAllData.Text = "所有数据"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Text = "新增"
        Me.mnuNew.Visible = False
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.Text = "修改"
        '
        'mnuDel
        '
        Me.mnuDel.Index = 2
        Me.mnuDel.Text = "删除"
        Me.mnuDel.Visible = False
        '
        'mnuDiscardAll
        '
        Me.mnuDiscardAll.Index = 3
        Me.mnuDiscardAll.Text = "取消更改"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 4
        Me.mnuRefresh.Text = "刷新"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(2, 431)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.record, Me.currDataMsg})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(688, 22)
        Me.StatusBar1.TabIndex = 13
        '
        'record
        '
        Me.record.Width = 180
        '
        'currDataMsg
        '
        Me.currDataMsg.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.currDataMsg.Width = 492
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tView, Me.tSave, Me.tSearch, Me.tExport, Me.tEdit, Me.tConfig, Me.tback, Me.tExit})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(2, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(688, 28)
        Me.ToolBar1.TabIndex = 14
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tView
        '
        Me.tView.Text = "视图"
        '
        'tSave
        '
        Me.tSave.ImageIndex = 0
        Me.tSave.Text = "保存"
        Me.tSave.ToolTipText = "保存所做修改"
        '
        'tSearch
        '
        Me.tSearch.DropDownMenu = Me.mnuSearch
        Me.tSearch.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tSearch.Tag = "1"
        Me.tSearch.Text = "查询"
        '
        'mnuSearch
        '
        Me.mnuSearch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSearch1, Me.mnuSearch2, Me.mnuSearch3, Me.mnuAllData})
        '
        'tExport
        '
        Me.tExport.Text = "导出"
        '
        'tEdit
        '
        Me.tEdit.DropDownMenu = Me.mnuP
        Me.tEdit.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tEdit.Text = "编辑"
        '
        'mnuP
        '
        Me.mnuP.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuEdit, Me.mnuDel, Me.mnuDiscardAll, Me.mnuRefresh})
        '
        'tConfig
        '
        Me.tConfig.Text = "设置"
        '
        'tback
        '
        Me.tback.Text = "后退"
        '
        'tExit
        '
        Me.tExit.ImageIndex = 1
        Me.tExit.Text = "关闭"
        Me.tExit.ToolTipText = "关闭"
        '
        'cbXGridFormat
        '
        Me.cbXGridFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbXGridFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbXGridFormat.Location = New System.Drawing.Point(567, 4)
        Me.cbXGridFormat.Name = "cbXGridFormat"
        Me.cbXGridFormat.Size = New System.Drawing.Size(121, 20)
        Me.cbXGridFormat.TabIndex = 15
        '
        'frmMasterUI
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(692, 455)
        Me.Controls.Add(Me.cbXGridFormat)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar1)
        Me.DockPadding.Bottom = 2
        Me.DockPadding.Left = 2
        Me.DockPadding.Right = 2
        Me.Name = "frmMasterUI"
        Me.Text = "数据管理主窗口"
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgMasterData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeft.ResumeLayout(False)
        CType(Me.record, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.currDataMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
