Option Strict Off
Option Explicit On 

Partial Public Class frmCondition
    Inherits System.Windows.Forms.Form
#Region " Windows 窗体设计器生成的代码 "

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents tvStructItem As dbTreeView_Level2
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents pnlTree As System.Windows.Forms.Panel
    Friend WithEvents tOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tSaveAs As System.Windows.Forms.ToolBarButton
    Friend WithEvents tOk As System.Windows.Forms.ToolBarButton
    Friend WithEvents tCancel As System.Windows.Forms.ToolBarButton
    Friend WithEvents dtStart As myDateTimePicker
    Friend WithEvents dtEnd As myDateTimePicker
    Friend WithEvents txtField As System.Windows.Forms.TextBox
    Friend WithEvents cbOperand As myCombobox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents txtVal1 As myTextBox
    Friend WithEvents txtVal2 As myTextBox
    Friend WithEvents cbVal As myCombobox
    Friend WithEvents tvbVal As TreeViewBox
    Friend WithEvents pnlField As System.Windows.Forms.Panel
    Friend WithEvents pnlVal As System.Windows.Forms.Panel
    Friend WithEvents chkVal As System.Windows.Forms.CheckBox
    Friend WithEvents dgConditions As System.Windows.Forms.DataGrid
    Friend WithEvents ToolBar2 As System.Windows.Forms.ToolBar
    Friend WithEvents tExtend As System.Windows.Forms.ToolBarButton
    Friend WithEvents tType As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuType As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuString As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNumeric As System.Windows.Forms.MenuItem
    Friend WithEvents lblMessage As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuDate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCode As System.Windows.Forms.MenuItem
    Friend WithEvents chkLinkType As System.Windows.Forms.CheckBox
    Friend WithEvents tMakeNull As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuAllFields As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCurrTable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCurrView As System.Windows.Forms.MenuItem
    Friend WithEvents chkIncludeHistory As System.Windows.Forms.CheckBox
    Friend WithEvents btnFormula As System.Windows.Forms.Button
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents spConds As System.Windows.Forms.StatusBarPanel

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
                dgConditions.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCondition))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.pnl1 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.chkLinkType = New System.Windows.Forms.CheckBox()
        Me.dgConditions = New System.Windows.Forms.DataGrid()
        Me.pnlVal = New System.Windows.Forms.Panel()
        Me.chkVal = New System.Windows.Forms.CheckBox()
        Me.tvbVal = New TreeViewBox()
        Me.txtVal1 = New myTextBox()
        Me.txtVal2 = New myTextBox()
        Me.cbVal = New myCombobox()
        Me.dtEnd = New myDateTimePicker()
        Me.dtStart = New myDateTimePicker()
        Me.pnlField = New System.Windows.Forms.Panel()
        Me.cbOperand = New myCombobox()
        Me.btnFormula = New System.Windows.Forms.Button()
        Me.txtField = New System.Windows.Forms.TextBox()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.pnlTree = New System.Windows.Forms.Panel()
        Me.tvStructItem = New dbTreeView_Level2()
        Me.ToolBar2 = New System.Windows.Forms.ToolBar()
        Me.tExtend = New System.Windows.Forms.ToolBarButton()
        Me.tType = New System.Windows.Forms.ToolBarButton()
        Me.mnuType = New System.Windows.Forms.ContextMenu()
        Me.mnuAllFields = New System.Windows.Forms.MenuItem()
        Me.mnuCurrView = New System.Windows.Forms.MenuItem()
        Me.mnuCurrTable = New System.Windows.Forms.MenuItem()
        Me.mnuString = New System.Windows.Forms.MenuItem()
        Me.mnuCode = New System.Windows.Forms.MenuItem()
        Me.mnuNumeric = New System.Windows.Forms.MenuItem()
        Me.mnuDate = New System.Windows.Forms.MenuItem()
        Me.Splitter4 = New System.Windows.Forms.Splitter()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.tOpen = New System.Windows.Forms.ToolBarButton()
        Me.tSave = New System.Windows.Forms.ToolBarButton()
        Me.tSaveAs = New System.Windows.Forms.ToolBarButton()
        Me.tOk = New System.Windows.Forms.ToolBarButton()
        Me.tMakeNull = New System.Windows.Forms.ToolBarButton()
        Me.tCancel = New System.Windows.Forms.ToolBarButton()
        Me.chkIncludeHistory = New System.Windows.Forms.CheckBox()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.spConds = New System.Windows.Forms.StatusBarPanel()
        Me.lblMessage = New System.Windows.Forms.StatusBarPanel()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.dgConditions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlVal.SuspendLayout()
        Me.pnlField.SuspendLayout()
        Me.pnlTree.SuspendLayout()
        CType(Me.spConds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(616, 365)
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
        Me.Panel2.Size = New System.Drawing.Size(616, 365)
        Me.Panel2.TabIndex = 5
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.pnl1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(227, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(389, 365)
        Me.Panel4.TabIndex = 6
        '
        'pnl1
        '
        Me.pnl1.BackColor = System.Drawing.SystemColors.Control
        Me.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl1.Controls.Add(Me.Panel5)
        Me.pnl1.Controls.Add(Me.pnlVal)
        Me.pnl1.Controls.Add(Me.pnlField)
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Location = New System.Drawing.Point(0, 0)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(389, 365)
        Me.pnl1.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.chkLinkType)
        Me.Panel5.Controls.Add(Me.dgConditions)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 80)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(387, 283)
        Me.Panel5.TabIndex = 3
        '
        'chkLinkType
        '
        Me.chkLinkType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLinkType.Location = New System.Drawing.Point(3, 4)
        Me.chkLinkType.Name = "chkLinkType"
        Me.chkLinkType.Size = New System.Drawing.Size(276, 19)
        Me.chkLinkType.TabIndex = 12
        Me.chkLinkType.Text = "自定义条件间的连接方式"
        '
        'dgConditions
        '
        Me.dgConditions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgConditions.CaptionVisible = False
        Me.dgConditions.DataMember = ""
        Me.dgConditions.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgConditions.Location = New System.Drawing.Point(3, 27)
        Me.dgConditions.Name = "dgConditions"
        Me.dgConditions.Size = New System.Drawing.Size(382, 254)
        Me.dgConditions.TabIndex = 2
        '
        'pnlVal
        '
        Me.pnlVal.Controls.Add(Me.chkVal)
        Me.pnlVal.Controls.Add(Me.tvbVal)
        Me.pnlVal.Controls.Add(Me.txtVal1)
        Me.pnlVal.Controls.Add(Me.txtVal2)
        Me.pnlVal.Controls.Add(Me.cbVal)
        Me.pnlVal.Controls.Add(Me.dtEnd)
        Me.pnlVal.Controls.Add(Me.dtStart)
        Me.pnlVal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlVal.Location = New System.Drawing.Point(0, 56)
        Me.pnlVal.Name = "pnlVal"
        Me.pnlVal.Size = New System.Drawing.Size(387, 24)
        Me.pnlVal.TabIndex = 1
        '
        'chkVal
        '
        Me.chkVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkVal.Location = New System.Drawing.Point(40, 56)
        Me.chkVal.Name = "chkVal"
        Me.chkVal.Size = New System.Drawing.Size(168, 16)
        Me.chkVal.TabIndex = 11
        Me.chkVal.Visible = False
        '
        'tvbVal
        '
        Me.tvbVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvbVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tvbVal.CollectID = 0
        Me.tvbVal.CPtrMember = Nothing
        Me.tvbVal.DataSource = Nothing
        Me.tvbVal.DispInTextBoxMember = ""
        Me.tvbVal.DisplayMember = ""
        Me.tvbVal.Location = New System.Drawing.Point(40, 72)
        Me.tvbVal.Name = "tvbVal"
        Me.tvbVal.OnlyRead = False
        Me.tvbVal.PidMember = Nothing
        Me.tvbVal.Size = New System.Drawing.Size(312, 20)
        Me.tvbVal.Sizeable = False
        Me.tvbVal.TabIndex = 10
        Me.tvbVal.TextboxReadonly = False
        Me.tvbVal.TVBoxStyle = hr_base.TreeViewBoxStyle.UnChecked
        Me.tvbVal.Value = Nothing
        Me.tvbVal.ValueMember = Nothing
        Me.tvbVal.Visible = False
        '
        'txtVal1
        '
        Me.txtVal1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVal1.DType = hr_base.EditType.None
        Me.txtVal1.Location = New System.Drawing.Point(80, 24)
        Me.txtVal1.Name = "txtVal1"
        Me.txtVal1.RegularExpression = Nothing
        Me.txtVal1.Size = New System.Drawing.Size(120, 21)
        Me.txtVal1.TabIndex = 8
        Me.txtVal1.Text = ""
        Me.txtVal1.Visible = False
        '
        'txtVal2
        '
        Me.txtVal2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVal2.DType = hr_base.EditType.None
        Me.txtVal2.Location = New System.Drawing.Point(248, 24)
        Me.txtVal2.Name = "txtVal2"
        Me.txtVal2.RegularExpression = Nothing
        Me.txtVal2.Size = New System.Drawing.Size(120, 21)
        Me.txtVal2.TabIndex = 7
        Me.txtVal2.Text = ""
        Me.txtVal2.Visible = False
        '
        'cbVal
        '
        Me.cbVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbVal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVal.Location = New System.Drawing.Point(3, 0)
        Me.cbVal.MaxDropDownItems = 15
        Me.cbVal.Name = "cbVal"
        Me.cbVal.Size = New System.Drawing.Size(381, 20)
        Me.cbVal.TabIndex = 9
        '
        'dtEnd
        '
        Me.dtEnd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtEnd.DefValue = hr_base.myDateTimePicker.DefaultValue.Empty
        Me.dtEnd.Location = New System.Drawing.Point(184, 40)
        Me.dtEnd.Name = "dtEnd"
        Me.dtEnd.Size = New System.Drawing.Size(152, 21)
        Me.dtEnd.TabIndex = 1
        Me.dtEnd.Visible = False
        '
        'dtStart
        '
        Me.dtStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtStart.DefValue = hr_base.myDateTimePicker.DefaultValue.Empty
        Me.dtStart.Location = New System.Drawing.Point(56, 32)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Size = New System.Drawing.Size(160, 21)
        Me.dtStart.TabIndex = 0
        Me.dtStart.Visible = False
        '
        'pnlField
        '
        Me.pnlField.Controls.Add(Me.cbOperand)
        Me.pnlField.Controls.Add(Me.btnFormula)
        Me.pnlField.Controls.Add(Me.txtField)
        Me.pnlField.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlField.Location = New System.Drawing.Point(0, 0)
        Me.pnlField.Name = "pnlField"
        Me.pnlField.Size = New System.Drawing.Size(387, 56)
        Me.pnlField.TabIndex = 0
        '
        'cbOperand
        '
        Me.cbOperand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbOperand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOperand.Location = New System.Drawing.Point(3, 31)
        Me.cbOperand.MaxDropDownItems = 15
        Me.cbOperand.Name = "cbOperand"
        Me.cbOperand.Size = New System.Drawing.Size(381, 20)
        Me.cbOperand.TabIndex = 5
        '
        'btnFormula
        '
        Me.btnFormula.Location = New System.Drawing.Point(3, 4)
        Me.btnFormula.Name = "btnFormula"
        Me.btnFormula.Size = New System.Drawing.Size(63, 22)
        Me.btnFormula.TabIndex = 3
        Me.btnFormula.Text = "使用公式"
        '
        'txtField
        '
        Me.txtField.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtField.Location = New System.Drawing.Point(65, 5)
        Me.txtField.Name = "txtField"
        Me.txtField.Size = New System.Drawing.Size(318, 21)
        Me.txtField.TabIndex = 2
        Me.txtField.Text = ""
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(224, 0)
        Me.Splitter2.MinExtra = 100
        Me.Splitter2.MinSize = 100
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 365)
        Me.Splitter2.TabIndex = 5
        Me.Splitter2.TabStop = False
        '
        'pnlTree
        '
        Me.pnlTree.Controls.Add(Me.tvStructItem)
        Me.pnlTree.Controls.Add(Me.ToolBar2)
        Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTree.Location = New System.Drawing.Point(0, 0)
        Me.pnlTree.Name = "pnlTree"
        Me.pnlTree.Size = New System.Drawing.Size(224, 365)
        Me.pnlTree.TabIndex = 4
        '
        'tvStructItem
        '
        Me.tvStructItem.AllowEdit = False
        Me.tvStructItem.CPtrMember = Nothing
        Me.tvStructItem.DisplayMember = ""
        Me.tvStructItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStructItem.HasChild = False
        Me.tvStructItem.HasImage = True
        Me.tvStructItem.HideSelection = False
        Me.tvStructItem.IsCondition = False
        Me.tvStructItem.Level = 3
        Me.tvStructItem.Location = New System.Drawing.Point(0, 27)
        Me.tvStructItem.Name = "tvStructItem"
        Me.tvStructItem.PidMember = Nothing
        Me.tvStructItem.PIDValue = -1
        Me.tvStructItem.rootText = Nothing
        Me.tvStructItem.Size = New System.Drawing.Size(224, 338)
        Me.tvStructItem.Sorted = True
        Me.tvStructItem.TabIndex = 2
        Me.tvStructItem.ValueMember = Nothing
        '
        'ToolBar2
        '
        Me.ToolBar2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tExtend, Me.tType})
        Me.ToolBar2.ButtonSize = New System.Drawing.Size(28, 16)
        Me.ToolBar2.Divider = False
        Me.ToolBar2.DropDownArrows = True
        Me.ToolBar2.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar2.Name = "ToolBar2"
        Me.ToolBar2.ShowToolTips = True
        Me.ToolBar2.Size = New System.Drawing.Size(224, 27)
        Me.ToolBar2.TabIndex = 3
        Me.ToolBar2.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tExtend
        '
        Me.tExtend.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tExtend.Text = "扩展代码字段"
        Me.tExtend.ToolTipText = "可扩展代码型字段，对代码的相关属性进行条件设置。"
        '
        'tType
        '
        Me.tType.DropDownMenu = Me.mnuType
        Me.tType.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tType.Text = "字段筛选"
        Me.tType.ToolTipText = "当字段太多时，可以进行过滤。选取需要的字段。"
        '
        'mnuType
        '
        Me.mnuType.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAllFields, Me.mnuCurrView, Me.mnuCurrTable, Me.mnuString, Me.mnuCode, Me.mnuNumeric, Me.mnuDate})
        '
        'mnuAllFields
        '
        Me.mnuAllFields.Index = 0
        Me.mnuAllFields.Text = "所有字段"
        '
        'mnuCurrView
        '
        Me.mnuCurrView.Index = 1
        Me.mnuCurrView.Text = "当前视图"
        '
        'mnuCurrTable
        '
        Me.mnuCurrTable.Index = 2
        Me.mnuCurrTable.Text = "当前表"
        '
        'mnuString
        '
        Me.mnuString.Index = 3
        Me.mnuString.Text = "字符型"
        '
        'mnuCode
        '
        Me.mnuCode.Index = 4
        Me.mnuCode.Text = "代码型"
        '
        'mnuNumeric
        '
        Me.mnuNumeric.Index = 5
        Me.mnuNumeric.Text = "数字型"
        '
        'mnuDate
        '
        Me.mnuDate.Index = 6
        Me.mnuDate.Text = "日期型"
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
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tOpen, Me.tSave, Me.tSaveAs, Me.tOk, Me.tMakeNull, Me.tCancel})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 18)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(616, 28)
        Me.ToolBar1.TabIndex = 15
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
        'chkIncludeHistory
        '
        Me.chkIncludeHistory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeHistory.Location = New System.Drawing.Point(441, 3)
        Me.chkIncludeHistory.Name = "chkIncludeHistory"
        Me.chkIncludeHistory.Size = New System.Drawing.Size(176, 24)
        Me.chkIncludeHistory.TabIndex = 16
        Me.chkIncludeHistory.Text = "对子集的历史记录进行查询"
        Me.chkIncludeHistory.Visible = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 393)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.spConds, Me.lblMessage})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(616, 20)
        Me.StatusBar1.TabIndex = 17
        '
        'spConds
        '
        Me.spConds.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.spConds.Width = 10
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.lblMessage.Width = 590
        '
        'frmCondition
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(616, 413)
        Me.Controls.Add(Me.chkIncludeHistory)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCondition"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "查询条件设置"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnl1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.dgConditions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlVal.ResumeLayout(False)
        Me.pnlField.ResumeLayout(False)
        Me.pnlTree.ResumeLayout(False)
        CType(Me.spConds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
