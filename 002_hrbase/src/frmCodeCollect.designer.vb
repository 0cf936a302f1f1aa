Partial Class frmCodeCollect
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

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tv As hr_base.dbTreeView_Level2
    Friend WithEvents cbCode As System.Windows.Forms.ComboBox
    Friend WithEvents mnuP As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuNewCollect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNewField As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents cAllowNull As System.Windows.Forms.CheckBox
    Friend WithEvents cDefault As System.Windows.Forms.TextBox
    Friend WithEvents cDecimal As System.Windows.Forms.TextBox
    Friend WithEvents cLength As System.Windows.Forms.TextBox
    Friend WithEvents cIsTree As System.Windows.Forms.CheckBox
    Friend WithEvents cbFieldType As myCombobox
    Friend WithEvents cName As System.Windows.Forms.TextBox
    Friend WithEvents ErrP As System.Windows.Forms.ErrorProvider
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlEditForm As System.Windows.Forms.Panel
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents record As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuDiscard As System.Windows.Forms.MenuItem
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents lblcode As System.Windows.Forms.Label
    Friend WithEvents lblistree As System.Windows.Forms.Label
    Friend WithEvents lblListItem As System.Windows.Forms.Label
    Friend WithEvents cListItem As System.Windows.Forms.TextBox
    Friend WithEvents colorder As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mnuDiscardAll As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cNullable As System.Windows.Forms.CheckBox
    Friend WithEvents mnuAdvance As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tv = New hr_base.dbTreeView_Level2
        Me.mnuP = New System.Windows.Forms.ContextMenu
        Me.mnuNewField = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuDiscard = New System.Windows.Forms.MenuItem
        Me.mnuDiscardAll = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.mnuAdvance = New System.Windows.Forms.MenuItem
        Me.mnuNewCollect = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tSave = New System.Windows.Forms.ToolBarButton
        Me.tExit = New System.Windows.Forms.ToolBarButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlEditForm = New System.Windows.Forms.Panel
        Me.colorder = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cListItem = New System.Windows.Forms.TextBox
        Me.lblListItem = New System.Windows.Forms.Label
        Me.cDefault = New System.Windows.Forms.TextBox
        Me.cAllowNull = New System.Windows.Forms.CheckBox
        Me.cDecimal = New System.Windows.Forms.TextBox
        Me.cLength = New System.Windows.Forms.TextBox
        Me.cIsTree = New System.Windows.Forms.CheckBox
        Me.cbFieldType = New hr_base.myCombobox
        Me.lblname = New System.Windows.Forms.Label
        Me.cName = New System.Windows.Forms.TextBox
        Me.cbCode = New System.Windows.Forms.ComboBox
        Me.lblcode = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cNullable = New System.Windows.Forms.CheckBox
        Me.lblistree = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ErrP = New System.Windows.Forms.ErrorProvider
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.record = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.Panel1.SuspendLayout()
        Me.pnlEditForm.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.record, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.tv.Level = 2
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.PidMember = Nothing
        Me.tv.PIDValue = -1
        Me.tv.rootText = Nothing
        Me.tv.Size = New System.Drawing.Size(238, 399)
        Me.tv.Sorted = True
        Me.tv.TabIndex = 6
        Me.tv.ValueMember = Nothing
        '
        'mnuP
        '
        Me.mnuP.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewField, Me.mnuDelete, Me.mnuDiscard, Me.mnuDiscardAll, Me.mnuRefresh, Me.mnuAdvance})
        '
        'mnuNewField
        '
        Me.mnuNewField.Index = 0
        Me.mnuNewField.Text = "新增字段"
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
        'mnuAdvance
        '
        Me.mnuAdvance.Index = 5
        Me.mnuAdvance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewCollect})
        Me.mnuAdvance.Text = "高级"
        '
        'mnuNewCollect
        '
        Me.mnuNewCollect.Index = 0
        Me.mnuNewCollect.Text = "新增代码类"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tSave, Me.tExit})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(16, 16)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(2, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(692, 28)
        Me.ToolBar1.TabIndex = 10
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
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlEditForm)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.tv)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(2, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(692, 399)
        Me.Panel1.TabIndex = 11
        '
        'pnlEditForm
        '
        Me.pnlEditForm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlEditForm.Controls.Add(Me.colorder)
        Me.pnlEditForm.Controls.Add(Me.Panel2)
        Me.pnlEditForm.Controls.Add(Me.cDefault)
        Me.pnlEditForm.Controls.Add(Me.cAllowNull)
        Me.pnlEditForm.Controls.Add(Me.cDecimal)
        Me.pnlEditForm.Controls.Add(Me.cLength)
        Me.pnlEditForm.Controls.Add(Me.cIsTree)
        Me.pnlEditForm.Controls.Add(Me.cbFieldType)
        Me.pnlEditForm.Controls.Add(Me.lblname)
        Me.pnlEditForm.Controls.Add(Me.cName)
        Me.pnlEditForm.Controls.Add(Me.cbCode)
        Me.pnlEditForm.Controls.Add(Me.lblcode)
        Me.pnlEditForm.Controls.Add(Me.Panel4)
        Me.pnlEditForm.Controls.Add(Me.lblistree)
        Me.pnlEditForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEditForm.Location = New System.Drawing.Point(241, 0)
        Me.pnlEditForm.Name = "pnlEditForm"
        Me.pnlEditForm.Size = New System.Drawing.Size(451, 399)
        Me.pnlEditForm.TabIndex = 5
        '
        'colorder
        '
        Me.colorder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.colorder.Location = New System.Drawing.Point(81, 189)
        Me.colorder.Name = "colorder"
        Me.colorder.Size = New System.Drawing.Size(353, 21)
        Me.colorder.TabIndex = 13
        Me.colorder.Text = ""
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.cListItem)
        Me.Panel2.Controls.Add(Me.lblListItem)
        Me.Panel2.Location = New System.Drawing.Point(-1, 243)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(455, 180)
        Me.Panel2.TabIndex = 14
        Me.Panel2.Visible = False
        '
        'cListItem
        '
        Me.cListItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cListItem.Location = New System.Drawing.Point(81, 18)
        Me.cListItem.Multiline = True
        Me.cListItem.Name = "cListItem"
        Me.cListItem.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.cListItem.Size = New System.Drawing.Size(354, 63)
        Me.cListItem.TabIndex = 16
        Me.cListItem.Text = ""
        '
        'lblListItem
        '
        Me.lblListItem.Location = New System.Drawing.Point(9, 0)
        Me.lblListItem.Name = "lblListItem"
        Me.lblListItem.Size = New System.Drawing.Size(396, 18)
        Me.lblListItem.TabIndex = 17
        '
        'cDefault
        '
        Me.cDefault.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDefault.Location = New System.Drawing.Point(81, 144)
        Me.cDefault.Name = "cDefault"
        Me.cDefault.Size = New System.Drawing.Size(353, 21)
        Me.cDefault.TabIndex = 11
        Me.cDefault.Text = ""
        '
        'cAllowNull
        '
        Me.cAllowNull.Location = New System.Drawing.Point(81, 144)
        Me.cAllowNull.Name = "cAllowNull"
        Me.cAllowNull.Size = New System.Drawing.Size(16, 18)
        Me.cAllowNull.TabIndex = 12
        '
        'cDecimal
        '
        Me.cDecimal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDecimal.Location = New System.Drawing.Point(81, 117)
        Me.cDecimal.Name = "cDecimal"
        Me.cDecimal.Size = New System.Drawing.Size(353, 21)
        Me.cDecimal.TabIndex = 10
        Me.cDecimal.Text = ""
        '
        'cLength
        '
        Me.cLength.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cLength.Location = New System.Drawing.Point(81, 90)
        Me.cLength.Name = "cLength"
        Me.cLength.Size = New System.Drawing.Size(353, 21)
        Me.cLength.TabIndex = 9
        Me.cLength.Text = ""
        '
        'cIsTree
        '
        Me.cIsTree.Location = New System.Drawing.Point(81, 63)
        Me.cIsTree.Name = "cIsTree"
        Me.cIsTree.Size = New System.Drawing.Size(16, 18)
        Me.cIsTree.TabIndex = 6
        '
        'cbFieldType
        '
        Me.cbFieldType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFieldType.Location = New System.Drawing.Point(81, 63)
        Me.cbFieldType.MaxDropDownItems = 9
        Me.cbFieldType.Name = "cbFieldType"
        Me.cbFieldType.Size = New System.Drawing.Size(353, 20)
        Me.cbFieldType.TabIndex = 5
        '
        'lblname
        '
        Me.lblname.Location = New System.Drawing.Point(8, 38)
        Me.lblname.Name = "lblname"
        Me.lblname.Size = New System.Drawing.Size(72, 18)
        Me.lblname.TabIndex = 3
        Me.lblname.Text = "Name"
        '
        'cName
        '
        Me.cName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cName.Location = New System.Drawing.Point(81, 36)
        Me.cName.MaxLength = 50
        Me.cName.Name = "cName"
        Me.cName.Size = New System.Drawing.Size(353, 21)
        Me.cName.TabIndex = 2
        Me.cName.Text = ""
        '
        'cbCode
        '
        Me.cbCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbCode.Location = New System.Drawing.Point(81, 9)
        Me.cbCode.MaxDropDownItems = 9
        Me.cbCode.MaxLength = 10
        Me.cbCode.Name = "cbCode"
        Me.cbCode.Size = New System.Drawing.Size(355, 20)
        Me.cbCode.TabIndex = 1
        '
        'lblcode
        '
        Me.lblcode.Location = New System.Drawing.Point(8, 11)
        Me.lblcode.Name = "lblcode"
        Me.lblcode.Size = New System.Drawing.Size(72, 18)
        Me.lblcode.TabIndex = 0
        Me.lblcode.Text = "Code"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Controls.Add(Me.cNullable)
        Me.Panel4.Location = New System.Drawing.Point(0, 64)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(261, 180)
        Me.Panel4.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(9, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 18)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "允许空值"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(234, 18)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "显示顺序（设置为零表示不显示）"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(9, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 18)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "默认值"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 81)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 18)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Allow Null"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 18)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "小数位数"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(9, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 18)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "字段长度"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(9, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 18)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "字段类型"
        '
        'cNullable
        '
        Me.cNullable.Location = New System.Drawing.Point(81, 152)
        Me.cNullable.Name = "cNullable"
        Me.cNullable.Size = New System.Drawing.Size(16, 18)
        Me.cNullable.TabIndex = 15
        '
        'lblistree
        '
        Me.lblistree.Location = New System.Drawing.Point(8, 65)
        Me.lblistree.Name = "lblistree"
        Me.lblistree.Size = New System.Drawing.Size(72, 18)
        Me.lblistree.TabIndex = 7
        Me.lblistree.Text = "是否树结构"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(238, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 399)
        Me.Splitter1.TabIndex = 14
        Me.Splitter1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Location = New System.Drawing.Point(243, 216)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(455, 207)
        Me.Panel3.TabIndex = 14
        Me.Panel3.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(396, 18)
        Me.Label1.TabIndex = 17
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(81, 18)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(354, 63)
        Me.TextBox1.TabIndex = 16
        Me.TextBox1.Text = ""
        '
        'ErrP
        '
        Me.ErrP.ContainerControl = Me
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(2, 427)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.record, Me.StatusBarPanel1})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(692, 22)
        Me.StatusBar1.TabIndex = 12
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
        'frmCodeCollect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(696, 450)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.DockPadding.Bottom = 1
        Me.DockPadding.Left = 2
        Me.DockPadding.Right = 2
        Me.Name = "frmCodeCollect"
        Me.Text = "代码类定义"
        Me.Panel1.ResumeLayout(False)
        Me.pnlEditForm.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.record, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
