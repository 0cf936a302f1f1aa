Partial Public Class frmInputTemplate
    Inherits System.Windows.Forms.Form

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

    'Windows 窗体设计器需要以下过程
    'Windows 窗体设计器可以用来修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents record As System.Windows.Forms.StatusBarPanel
    Friend WithEvents spMsg As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents cbUnitType As myCombobox
    Friend WithEvents tv As hr_base.dbTreeView_Level2
    Friend WithEvents pnlParent As System.Windows.Forms.Panel
    Friend WithEvents mnuDeleteCtrl As System.Windows.Forms.MenuItem
    Friend WithEvents ctrlpopMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tSaveAs As System.Windows.Forms.ToolBarButton
    Friend WithEvents tOk As System.Windows.Forms.ToolBarButton
    Friend WithEvents tMakeNull As System.Windows.Forms.ToolBarButton
    Friend WithEvents tCancel As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlParent = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.tv = New hr_base.dbTreeView_Level2
        Me.cbUnitType = New hr_base.myCombobox
        Me.mnuDeleteCtrl = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.record = New System.Windows.Forms.StatusBarPanel
        Me.spMsg = New System.Windows.Forms.StatusBarPanel
        Me.ctrlpopMenu = New System.Windows.Forms.ContextMenu
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tOpen = New System.Windows.Forms.ToolBarButton
        Me.tSave = New System.Windows.Forms.ToolBarButton
        Me.tSaveAs = New System.Windows.Forms.ToolBarButton
        Me.tOk = New System.Windows.Forms.ToolBarButton
        Me.tMakeNull = New System.Windows.Forms.ToolBarButton
        Me.tCancel = New System.Windows.Forms.ToolBarButton
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        CType(Me.record, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.pnlLeft)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(692, 399)
        Me.Panel1.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.pnlParent)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(188, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(504, 399)
        Me.Panel2.TabIndex = 5
        '
        'pnlParent
        '
        Me.pnlParent.AllowDrop = True
        Me.pnlParent.AutoScroll = True
        Me.pnlParent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlParent.Location = New System.Drawing.Point(8, 8)
        Me.pnlParent.Name = "pnlParent"
        Me.pnlParent.Size = New System.Drawing.Size(488, 384)
        Me.pnlParent.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(184, 0)
        Me.Splitter1.MinExtra = 150
        Me.Splitter1.MinSize = 80
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 399)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.tv)
        Me.pnlLeft.Controls.Add(Me.cbUnitType)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(184, 399)
        Me.pnlLeft.TabIndex = 6
        '
        'tv
        '
        Me.tv.AllowDrop = True
        Me.tv.AllowEdit = False
        Me.tv.CPtrMember = Nothing
        Me.tv.DisplayMember = ""
        Me.tv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv.HasChild = False
        Me.tv.HasImage = False
        Me.tv.HideSelection = False
        Me.tv.ImageIndex = -1
        Me.tv.IsCondition = True
        Me.tv.Level = 3
        Me.tv.Location = New System.Drawing.Point(0, 20)
        Me.tv.Name = "tv"
        Me.tv.PidMember = Nothing
        Me.tv.PIDValue = -1
        Me.tv.rootText = Nothing
        Me.tv.SelectedImageIndex = -1
        Me.tv.Size = New System.Drawing.Size(184, 379)
        Me.tv.Sorted = True
        Me.tv.TabIndex = 9
        Me.tv.ValueMember = Nothing
        '
        'cbUnitType
        '
        Me.cbUnitType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbUnitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnitType.ItemHeight = 12
        Me.cbUnitType.Location = New System.Drawing.Point(0, 0)
        Me.cbUnitType.MaxDropDownItems = 15
        Me.cbUnitType.Name = "cbUnitType"
        Me.cbUnitType.Size = New System.Drawing.Size(184, 20)
        Me.cbUnitType.TabIndex = 8
        '
        'mnuDeleteCtrl
        '
        Me.mnuDeleteCtrl.Index = 0
        Me.mnuDeleteCtrl.Text = "删除"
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
        'ctrlpopMenu
        '
        Me.ctrlpopMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDeleteCtrl})
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tOpen, Me.tSave, Me.tSaveAs, Me.tOk, Me.tMakeNull, Me.tCancel})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 18)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(2, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(692, 28)
        Me.ToolBar1.TabIndex = 17
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ToolBar1.Wrappable = False
        '
        'tOpen
        '
        Me.tOpen.ImageIndex = 0
        Me.tOpen.Text = "打开"
        Me.tOpen.ToolTipText = "打开条件"
        '
        'tSave
        '
        Me.tSave.ImageIndex = 1
        Me.tSave.Text = "保存"
        Me.tSave.ToolTipText = "保存条件"
        '
        'tSaveAs
        '
        Me.tSaveAs.Text = "另存"
        Me.tSaveAs.ToolTipText = "条件另存为"
        '
        'tOk
        '
        Me.tOk.Text = "确定"
        Me.tOk.ToolTipText = "确定返回"
        '
        'tMakeNull
        '
        Me.tMakeNull.Text = "清空"
        '
        'tCancel
        '
        Me.tCancel.Text = "取消"
        '
        'frmInputTemplate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(696, 450)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.DockPadding.Bottom = 1
        Me.DockPadding.Left = 2
        Me.DockPadding.Right = 2
        Me.Name = "frmInputTemplate"
        Me.Text = "定义录入模板"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        CType(Me.record, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
