Partial Class frmStatistic
	Inherits System.Windows.Forms.Form

	'窗体重写 dispose 以清理组件列表。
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

	Friend WithEvents dg As System.Windows.Forms.DataGrid
	Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
	Friend WithEvents tOpen As System.Windows.Forms.ToolBarButton
	Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
	Friend WithEvents tSaveAs As System.Windows.Forms.ToolBarButton
	Friend WithEvents tSearch As System.Windows.Forms.ToolBarButton
	Friend WithEvents tMakeNull As System.Windows.Forms.ToolBarButton
	Friend WithEvents tCalculate As System.Windows.Forms.ToolBarButton
	Friend WithEvents tClose As System.Windows.Forms.ToolBarButton
	Friend WithEvents tRowCond As System.Windows.Forms.ToolBarButton
	Friend WithEvents tColumnCond As System.Windows.Forms.ToolBarButton
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
	Friend WithEvents spMessage As System.Windows.Forms.StatusBarPanel
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents cbUnitType As myCombobox
	Friend WithEvents rbStatTypeOnCol As System.Windows.Forms.RadioButton
	Friend WithEvents rbStatTypeOnRow As System.Windows.Forms.RadioButton
	Friend WithEvents spConds As System.Windows.Forms.StatusBarPanel
	Friend WithEvents spGridInfo As System.Windows.Forms.StatusBarPanel
	Friend WithEvents tExport As System.Windows.Forms.ToolBarButton
	'注意: 以下过程是 Windows 窗体设计器所必需的
	'可以使用 Windows 窗体设计器修改它的位置。
	'不要使用代码编辑器修改它的位置。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.dg = New System.Windows.Forms.DataGrid()
		Me.ToolBar1 = New System.Windows.Forms.ToolBar()
		Me.tOpen = New System.Windows.Forms.ToolBarButton()
		Me.tSave = New System.Windows.Forms.ToolBarButton()
		Me.tSaveAs = New System.Windows.Forms.ToolBarButton()
		Me.tRowCond = New System.Windows.Forms.ToolBarButton()
		Me.tColumnCond = New System.Windows.Forms.ToolBarButton()
		Me.tSearch = New System.Windows.Forms.ToolBarButton()
		Me.tMakeNull = New System.Windows.Forms.ToolBarButton()
		Me.tCalculate = New System.Windows.Forms.ToolBarButton()
		Me.tClose = New System.Windows.Forms.ToolBarButton()
		Me.StatusBar1 = New System.Windows.Forms.StatusBar()
		Me.spMessage = New System.Windows.Forms.StatusBarPanel()
		Me.spGridInfo = New System.Windows.Forms.StatusBarPanel()
		Me.spConds = New System.Windows.Forms.StatusBarPanel()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.rbStatTypeOnCol = New System.Windows.Forms.RadioButton()
		Me.rbStatTypeOnRow = New System.Windows.Forms.RadioButton()
		Me.cbUnitType = New myCombobox()
		Me.tExport = New System.Windows.Forms.ToolBarButton()
		CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.spMessage, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.spGridInfo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.spConds, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'dg
		'
		Me.dg.BackgroundColor = System.Drawing.SystemColors.Window
		Me.dg.CaptionVisible = False
		Me.dg.DataMember = ""
		Me.dg.Dock = System.Windows.Forms.DockStyle.Fill
		Me.dg.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.dg.Location = New System.Drawing.Point(3, 56)
		Me.dg.Name = "dg"
		Me.dg.Size = New System.Drawing.Size(690, 415)
		Me.dg.TabIndex = 18
		'
		'ToolBar1
		'
		Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
		Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tOpen, Me.tSave, Me.tSaveAs, Me.tRowCond, Me.tColumnCond, Me.tSearch, Me.tMakeNull, Me.tCalculate, Me.tExport, Me.tClose})
		Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
		Me.ToolBar1.DropDownArrows = True
		Me.ToolBar1.Location = New System.Drawing.Point(3, 0)
		Me.ToolBar1.Name = "ToolBar1"
		Me.ToolBar1.ShowToolTips = True
		Me.ToolBar1.Size = New System.Drawing.Size(690, 28)
		Me.ToolBar1.TabIndex = 19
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
		'tRowCond
		'
		Me.tRowCond.Text = "行集"
		'
		'tColumnCond
		'
		Me.tColumnCond.Text = "列集"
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
		Me.StatusBar1.Location = New System.Drawing.Point(3, 471)
		Me.StatusBar1.Name = "StatusBar1"
		Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.spMessage, Me.spGridInfo, Me.spConds})
		Me.StatusBar1.ShowPanels = True
		Me.StatusBar1.Size = New System.Drawing.Size(690, 20)
		Me.StatusBar1.TabIndex = 20
		Me.StatusBar1.Text = "StatusBar1"
		'
		'spMessage
		'
		Me.spMessage.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.spMessage.Width = 10
		'
		'spGridInfo
		'
		Me.spGridInfo.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
		Me.spGridInfo.Width = 10
		'
		'spConds
		'
		Me.spConds.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
		Me.spConds.Width = 654
		'
		'Panel1
		'
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel1.Controls.Add(Me.rbStatTypeOnCol)
		Me.Panel1.Controls.Add(Me.rbStatTypeOnRow)
		Me.Panel1.Controls.Add(Me.cbUnitType)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel1.Location = New System.Drawing.Point(3, 28)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(690, 28)
		Me.Panel1.TabIndex = 24
		'
		'rbStatTypeOnCol
		'
		Me.rbStatTypeOnCol.Checked = True
		Me.rbStatTypeOnCol.Location = New System.Drawing.Point(396, 3)
		Me.rbStatTypeOnCol.Name = "rbStatTypeOnCol"
		Me.rbStatTypeOnCol.Size = New System.Drawing.Size(173, 21)
		Me.rbStatTypeOnCol.TabIndex = 25
		Me.rbStatTypeOnCol.TabStop = True
		Me.rbStatTypeOnCol.Text = "在列条件中定义统计方式"
		'
		'rbStatTypeOnRow
		'
		Me.rbStatTypeOnRow.Location = New System.Drawing.Point(231, 3)
		Me.rbStatTypeOnRow.Name = "rbStatTypeOnRow"
		Me.rbStatTypeOnRow.Size = New System.Drawing.Size(162, 21)
		Me.rbStatTypeOnRow.TabIndex = 24
		Me.rbStatTypeOnRow.Text = "在行条件中定义统计方式"
		'
		'cbUnitType
		'
		Me.cbUnitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbUnitType.ItemHeight = 12
		Me.cbUnitType.Location = New System.Drawing.Point(3, 3)
		Me.cbUnitType.MaxDropDownItems = 15
		Me.cbUnitType.Name = "cbUnitType"
		Me.cbUnitType.Size = New System.Drawing.Size(218, 20)
		Me.cbUnitType.TabIndex = 23
		'
		'tExport
		'
		Me.tExport.Text = "导出"
		'
		'frmStatistic
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
		Me.ClientSize = New System.Drawing.Size(696, 450)
		Me.Controls.Add(Me.dg)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.StatusBar1)
		Me.Controls.Add(Me.ToolBar1)
		Me.DockPadding.Bottom = 2
		Me.DockPadding.Left = 3
		Me.DockPadding.Right = 3
		Me.Name = "frmStatistic"
		Me.ShowInTaskbar = False
		Me.Text = "综合统计"
		CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.spMessage, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.spGridInfo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.spConds, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
