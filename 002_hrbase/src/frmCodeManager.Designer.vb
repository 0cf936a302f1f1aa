Partial Public Class frmCodeManager
    Inherits System.Windows.Forms.Form

    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tv As hr_base.dbTreeView_V2
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents mnuDiscard As System.Windows.Forms.MenuItem
    Friend WithEvents record As System.Windows.Forms.StatusBarPanel
    Friend WithEvents lvCManager As hr_base.DataListView
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuP As System.Windows.Forms.ContextMenu
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents mnuDiscardAll As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    '窗体重写 dispose，以清理组件列表。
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lvCManager = New hr_base.DataListView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tv = New hr_base.dbTreeView_V2
        Me.mnuP = New System.Windows.Forms.ContextMenu
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuDiscard = New System.Windows.Forms.MenuItem
        Me.mnuDiscardAll = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.record = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tSave = New System.Windows.Forms.ToolBarButton
        Me.tExit = New System.Windows.Forms.ToolBarButton
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.record, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lvCManager)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(239, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(453, 399)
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
        Me.lvCManager.Size = New System.Drawing.Size(453, 399)
        Me.lvCManager.TabIndex = 6
        Me.lvCManager.View = System.Windows.Forms.View.Details
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(234, 0)
        Me.Splitter1.MinExtra = 250
        Me.Splitter1.MinSize = 200
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(5, 399)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'tv
        '
        Me.tv.AllowDrop = True
        Me.tv.AllowEdit = True
        Me.tv.ChildView = Nothing
        Me.tv.CPtrMember = Nothing
        Me.tv.DisplayMember = ""
        Me.tv.Dock = System.Windows.Forms.DockStyle.Left
        Me.tv.HasChild = False
        Me.tv.HasImage = True
        Me.tv.HideSelection = False
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.PidMember = Nothing
        Me.tv.rootText = Nothing
        Me.tv.Size = New System.Drawing.Size(234, 399)
        Me.tv.Sorted = True
        Me.tv.TabIndex = 3
        Me.tv.ValueMember = Nothing
        '
        'mnuP
        '
        Me.mnuP.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuDelete, Me.mnuDiscard, Me.mnuDiscardAll, Me.mnuRefresh})
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Text = "新增"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 1
        Me.mnuDelete.Text = "删除"
        '
        'mnuDiscard
        '
        Me.mnuDiscard.Index = 2
        Me.mnuDiscard.Text = "取消更改"
        '
        'mnuDiscardAll
        '
        Me.mnuDiscardAll.Index = 3
        Me.mnuDiscardAll.Text = "取消所有更改"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 4
        Me.mnuRefresh.Text = "刷新"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(2, 427)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.record, Me.StatusBarPanel1})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(692, 22)
        Me.StatusBar1.TabIndex = 13
        '
        'record
        '
        Me.record.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.record.Width = 10
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Width = 666
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tSave, Me.tExit})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(2, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(692, 28)
        Me.ToolBar1.TabIndex = 14
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tSave
        '
        Me.tSave.ImageIndex = 0
        Me.tSave.Text = "保存"
        Me.tSave.ToolTipText = "保存所做修改"
        '
        'tExit
        '
        Me.tExit.ImageIndex = 1
        Me.tExit.Text = "关闭"
        Me.tExit.ToolTipText = "关闭"
        '
        'frmCodeManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(696, 450)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar1)
        Me.DockPadding.Bottom = 1
        Me.DockPadding.Left = 2
        Me.DockPadding.Right = 2
        Me.Name = "frmCodeManager"
        Me.Text = "代码管理"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.record, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
