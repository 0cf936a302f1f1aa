<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmStructManager
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tv As dbTreeView_Level2
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents record As System.Windows.Forms.StatusBarPanel
    Friend WithEvents lvCManager As DataListView
    Friend WithEvents mnuPop As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuNewItem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDiscard As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDiscardAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewColl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnitType As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdvance As System.Windows.Forms.MenuItem
    Friend WithEvents tRelate As System.Windows.Forms.ToolBarButton
    Friend WithEvents tClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents spMsg As System.Windows.Forms.StatusBarPanel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lvCManager = New hr_base.DataListView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tv = New hr_base.dbTreeView_Level2
        Me.mnuPop = New System.Windows.Forms.ContextMenu
        Me.mnuNewColl = New System.Windows.Forms.MenuItem
        Me.mnuNewItem = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuDiscard = New System.Windows.Forms.MenuItem
        Me.mnuDiscardAll = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.mnuAdvance = New System.Windows.Forms.MenuItem
        Me.mnuUnitType = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tSave = New System.Windows.Forms.ToolBarButton
        Me.tRelate = New System.Windows.Forms.ToolBarButton
        Me.tClose = New System.Windows.Forms.ToolBarButton
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.record = New System.Windows.Forms.StatusBarPanel
        Me.spMsg = New System.Windows.Forms.StatusBarPanel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.record, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.tv)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(692, 399)
        Me.Panel1.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lvCManager)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(253, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(439, 399)
        Me.Panel2.TabIndex = 5
        '
        'lvCManager
        '
        Me.lvCManager.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.lvCManager.AutoArrange = False
        Me.lvCManager.ColMinWidth = 100
        Me.lvCManager.currDataRow = Nothing
        Me.lvCManager.Cursor = System.Windows.Forms.Cursors.Default
        Me.lvCManager.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvCManager.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lvCManager.HideSelection = False
        Me.lvCManager.Location = New System.Drawing.Point(0, 0)
        Me.lvCManager.MultiSelect = False
        Me.lvCManager.Name = "lvCManager"
        Me.lvCManager.OnlyRead = False
        Me.lvCManager.Size = New System.Drawing.Size(439, 399)
        Me.lvCManager.TabIndex = 7
        Me.lvCManager.View = System.Windows.Forms.View.Details
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(248, 0)
        Me.Splitter1.MinExtra = 250
        Me.Splitter1.MinSize = 200
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 399)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'tv
        '
        Me.tv.AllowEdit = True
        Me.tv.CPtrMember = Nothing
        Me.tv.DisplayMember = ""
        Me.tv.Dock = System.Windows.Forms.DockStyle.Left
        Me.tv.HasChild = False
        Me.tv.HasImage = True
        Me.tv.HideSelection = False
        Me.tv.IsCondition = False
        Me.tv.Level = 3
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.PidMember = Nothing
        Me.tv.PIDValue = -1
        Me.tv.rootText = Nothing
        Me.tv.Size = New System.Drawing.Size(248, 399)
        Me.tv.Sorted = True
        Me.tv.TabIndex = 0
        Me.tv.ValueMember = Nothing
        '
        'mnuPop
        '
        Me.mnuPop.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewColl, Me.mnuNewItem, Me.mnuDelete, Me.mnuDiscard, Me.mnuDiscardAll, Me.mnuRefresh, Me.mnuAdvance})
        Me.mnuPop.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'mnuNewColl
        '
        Me.mnuNewColl.Index = 0
        Me.mnuNewColl.Text = "新增指标集"
        '
        'mnuNewItem
        '
        Me.mnuNewItem.Index = 1
        Me.mnuNewItem.Text = "新增指标项"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 2
        Me.mnuDelete.Text = "删除"
        '
        'mnuDiscard
        '
        Me.mnuDiscard.Index = 3
        Me.mnuDiscard.Text = "取消更改"
        '
        'mnuDiscardAll
        '
        Me.mnuDiscardAll.Index = 4
        Me.mnuDiscardAll.Text = "取消所有更改"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 5
        Me.mnuRefresh.Text = "刷新"
        '
        'mnuAdvance
        '
        Me.mnuAdvance.Index = 6
        Me.mnuAdvance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUnitType})
        Me.mnuAdvance.Text = "高级"
        '
        'mnuUnitType
        '
        Me.mnuUnitType.Index = 0
        Me.mnuUnitType.Text = "新增指标集类别"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tSave, Me.tRelate, Me.tClose})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(2, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(692, 28)
        Me.ToolBar1.TabIndex = 15
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tSave
        '
        Me.tSave.ImageIndex = 0
        Me.tSave.Text = "保存"
        Me.tSave.ToolTipText = "保存所做修改"
        '
        'tRelate
        '
        Me.tRelate.ImageIndex = 1
        Me.tRelate.Text = "关联"
        Me.tRelate.ToolTipText = "设置指标间的关联"
        '
        'tClose
        '
        Me.tClose.Text = "关闭"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(2, 427)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.record, Me.spMsg})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(692, 22)
        Me.StatusBar1.TabIndex = 16
        '
        'record
        '
        Me.record.Width = 180
        '
        'spMsg
        '
        Me.spMsg.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.spMsg.Width = 496
        '
        'frmStructManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(696, 450)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar1)
        Me.DockPadding.Bottom = 1
        Me.DockPadding.Left = 2
        Me.DockPadding.Right = 2
        Me.Name = "frmStructManager"
        Me.Text = "系统结构"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.record, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
