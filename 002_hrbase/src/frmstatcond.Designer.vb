Partial Class frmStatCond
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
    Friend WithEvents tNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tQuickDf As System.Windows.Forms.ToolBarButton
    Friend WithEvents tClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlAll As System.Windows.Forms.Panel
    Friend WithEvents lbConds As System.Windows.Forms.ListBox
    Friend WithEvents pnlStatType As System.Windows.Forms.Panel
    Friend WithEvents txtcname As System.Windows.Forms.TextBox
    Friend WithEvents lblcname As System.Windows.Forms.Label
    Friend WithEvents tvStatItem As dbTreeView_Level2
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCondition As System.Windows.Forms.Button
    Friend WithEvents txtCondition As System.Windows.Forms.TextBox
    Friend WithEvents cbStatType As System.Windows.Forms.ComboBox
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents tMakeNull As System.Windows.Forms.ToolBarButton
    Friend WithEvents tOk As System.Windows.Forms.ToolBarButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tNew = New System.Windows.Forms.ToolBarButton
        Me.tDelete = New System.Windows.Forms.ToolBarButton
        Me.tMakeNull = New System.Windows.Forms.ToolBarButton
        Me.tQuickDf = New System.Windows.Forms.ToolBarButton
        Me.tOk = New System.Windows.Forms.ToolBarButton
        Me.tClose = New System.Windows.Forms.ToolBarButton
        Me.pnlAll = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.txtCondition = New System.Windows.Forms.TextBox
        Me.btnCondition = New System.Windows.Forms.Button
        Me.txtcname = New System.Windows.Forms.TextBox
        Me.lblcname = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlStatType = New System.Windows.Forms.Panel
        Me.tvStatItem = New hr_base.dbTreeView_Level2
        Me.cbStatType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.lbConds = New System.Windows.Forms.ListBox
        Me.pnlAll.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlStatType.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tNew, Me.tDelete, Me.tMakeNull, Me.tQuickDf, Me.tOk, Me.tClose})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(3, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(556, 28)
        Me.ToolBar1.TabIndex = 20
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tNew
        '
        Me.tNew.Text = "新增"
        '
        'tDelete
        '
        Me.tDelete.Text = "删除"
        '
        'tMakeNull
        '
        Me.tMakeNull.Text = "清空"
        '
        'tQuickDf
        '
        Me.tQuickDf.Text = "向导"
        '
        'tOk
        '
        Me.tOk.Text = "确定"
        '
        'tClose
        '
        Me.tClose.Text = "关闭"
        '
        'pnlAll
        '
        Me.pnlAll.Controls.Add(Me.pnlRight)
        Me.pnlAll.Controls.Add(Me.Splitter1)
        Me.pnlAll.Controls.Add(Me.lbConds)
        Me.pnlAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAll.DockPadding.All = 1
        Me.pnlAll.Location = New System.Drawing.Point(3, 28)
        Me.pnlAll.Name = "pnlAll"
        Me.pnlAll.Size = New System.Drawing.Size(556, 352)
        Me.pnlAll.TabIndex = 21
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.txtCondition)
        Me.pnlRight.Controls.Add(Me.btnCondition)
        Me.pnlRight.Controls.Add(Me.txtcname)
        Me.pnlRight.Controls.Add(Me.lblcname)
        Me.pnlRight.Controls.Add(Me.Splitter2)
        Me.pnlRight.Controls.Add(Me.pnlStatType)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(220, 1)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(335, 350)
        Me.pnlRight.TabIndex = 3
        '
        'txtCondition
        '
        Me.txtCondition.BackColor = System.Drawing.SystemColors.Window
        Me.txtCondition.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCondition.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCondition.Location = New System.Drawing.Point(0, 229)
        Me.txtCondition.Multiline = True
        Me.txtCondition.Name = "txtCondition"
        Me.txtCondition.ReadOnly = True
        Me.txtCondition.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCondition.Size = New System.Drawing.Size(335, 121)
        Me.txtCondition.TabIndex = 9
        Me.txtCondition.Text = ""
        '
        'btnCondition
        '
        Me.btnCondition.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCondition.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCondition.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCondition.Font = New System.Drawing.Font("SimSun", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCondition.Location = New System.Drawing.Point(0, 206)
        Me.btnCondition.Name = "btnCondition"
        Me.btnCondition.Size = New System.Drawing.Size(335, 23)
        Me.btnCondition.TabIndex = 10
        Me.btnCondition.Text = "条件设置"
        Me.btnCondition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtcname
        '
        Me.txtcname.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtcname.Location = New System.Drawing.Point(0, 185)
        Me.txtcname.Name = "txtcname"
        Me.txtcname.Size = New System.Drawing.Size(335, 21)
        Me.txtcname.TabIndex = 1
        Me.txtcname.Text = ""
        '
        'lblcname
        '
        Me.lblcname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblcname.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblcname.Location = New System.Drawing.Point(0, 162)
        Me.lblcname.Name = "lblcname"
        Me.lblcname.Size = New System.Drawing.Size(335, 23)
        Me.lblcname.TabIndex = 0
        Me.lblcname.Text = "标题"
        Me.lblcname.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 160)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(335, 2)
        Me.Splitter2.TabIndex = 8
        Me.Splitter2.TabStop = False
        '
        'pnlStatType
        '
        Me.pnlStatType.Controls.Add(Me.tvStatItem)
        Me.pnlStatType.Controls.Add(Me.cbStatType)
        Me.pnlStatType.Controls.Add(Me.Label1)
        Me.pnlStatType.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStatType.Location = New System.Drawing.Point(0, 0)
        Me.pnlStatType.Name = "pnlStatType"
        Me.pnlStatType.Size = New System.Drawing.Size(335, 160)
        Me.pnlStatType.TabIndex = 7
        '
        'tvStatItem
        '
        Me.tvStatItem.AllowEdit = False
        Me.tvStatItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvStatItem.CPtrMember = Nothing
        Me.tvStatItem.DisplayMember = ""
        Me.tvStatItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStatItem.HasChild = False
        Me.tvStatItem.HasImage = False
        Me.tvStatItem.HideSelection = False
        Me.tvStatItem.ImageIndex = -1
        Me.tvStatItem.IsCondition = True
        Me.tvStatItem.Level = 3
        Me.tvStatItem.Location = New System.Drawing.Point(0, 42)
        Me.tvStatItem.Name = "tvStatItem"
        Me.tvStatItem.PidMember = Nothing
        Me.tvStatItem.PIDValue = -1
        Me.tvStatItem.rootText = Nothing
        Me.tvStatItem.SelectedImageIndex = -1
        Me.tvStatItem.Size = New System.Drawing.Size(335, 118)
        Me.tvStatItem.Sorted = True
        Me.tvStatItem.TabIndex = 14
        Me.tvStatItem.ValueMember = Nothing
        '
        'cbStatType
        '
        Me.cbStatType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbStatType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStatType.Items.AddRange(New Object() {"计数", "求合计值", "求平均值", "求最大值", "求最小值"})
        Me.cbStatType.Location = New System.Drawing.Point(0, 22)
        Me.cbStatType.Name = "cbStatType"
        Me.cbStatType.Size = New System.Drawing.Size(335, 20)
        Me.cbStatType.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(335, 22)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "统计方式"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(217, 1)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 350)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'lbConds
        '
        Me.lbConds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbConds.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbConds.ItemHeight = 12
        Me.lbConds.Location = New System.Drawing.Point(1, 1)
        Me.lbConds.Name = "lbConds"
        Me.lbConds.Size = New System.Drawing.Size(216, 350)
        Me.lbConds.TabIndex = 1
        '
        'frmStatCond
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(562, 383)
        Me.Controls.Add(Me.pnlAll)
        Me.Controls.Add(Me.ToolBar1)
        Me.DockPadding.Bottom = 3
        Me.DockPadding.Left = 3
        Me.DockPadding.Right = 3
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatCond"
        Me.ShowInTaskbar = False
        Me.Text = "frmStatCond"
        Me.pnlAll.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlStatType.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
