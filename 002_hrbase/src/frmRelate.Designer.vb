Partial Class frmRelate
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

    'NOTE: 以下过程为 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tvRight = New hr_base.dbTreeView_Level2
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tvLeft = New hr_base.dbTreeView_Level2
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.lbRelateFlds = New System.Windows.Forms.ListBox
        Me.cbUnitType = New System.Windows.Forms.ComboBox
        Me.lblRelate = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button3 = New System.Windows.Forms.Button
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tinner = New System.Windows.Forms.ToolBarButton
        Me.touter = New System.Windows.Forms.ToolBarButton
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(4, 427)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(552, 52)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = ""
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(542, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 26)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "设置关联"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(542, 61)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 26)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "取消关联"
        Me.ToolTip1.SetToolTip(Me.Button2, "取消已定义的字段关联")
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.tvRight)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.tvLeft)
        Me.Panel1.Controls.Add(Me.Splitter2)
        Me.Panel1.Controls.Add(Me.lbRelateFlds)
        Me.Panel1.Controls.Add(Me.cbUnitType)
        Me.Panel1.Controls.Add(Me.lblRelate)
        Me.Panel1.Location = New System.Drawing.Point(7, 28)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(529, 396)
        Me.Panel1.TabIndex = 7
        '
        'tvRight
        '
        Me.tvRight.AllowEdit = False
        Me.tvRight.CPtrMember = Nothing
        Me.tvRight.DisplayMember = ""
        Me.tvRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvRight.HasChild = False
        Me.tvRight.HasImage = False
        Me.tvRight.HideSelection = False
        Me.tvRight.ImageIndex = -1
        Me.tvRight.IsCondition = True
        Me.tvRight.ItemHeight = 16
        Me.tvRight.Level = 3
        Me.tvRight.Location = New System.Drawing.Point(227, 75)
        Me.tvRight.Name = "tvRight"
        Me.tvRight.PidMember = Nothing
        Me.tvRight.PIDValue = -1
        Me.tvRight.rootText = Nothing
        Me.tvRight.SelectedImageIndex = -1
        Me.tvRight.Size = New System.Drawing.Size(302, 300)
        Me.tvRight.Sorted = True
        Me.tvRight.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.tvRight, "子集指标项")
        Me.tvRight.ValueMember = Nothing
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(224, 75)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 300)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'tvLeft
        '
        Me.tvLeft.AllowEdit = False
        Me.tvLeft.CPtrMember = Nothing
        Me.tvLeft.DisplayMember = ""
        Me.tvLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvLeft.HasChild = False
        Me.tvLeft.HasImage = False
        Me.tvLeft.HideSelection = False
        Me.tvLeft.ImageIndex = -1
        Me.tvLeft.IsCondition = True
        Me.tvLeft.ItemHeight = 16
        Me.tvLeft.Level = 3
        Me.tvLeft.Location = New System.Drawing.Point(0, 75)
        Me.tvLeft.Name = "tvLeft"
        Me.tvLeft.PidMember = Nothing
        Me.tvLeft.PIDValue = -1
        Me.tvLeft.rootText = Nothing
        Me.tvLeft.SelectedImageIndex = -1
        Me.tvLeft.ShowLines = False
        Me.tvLeft.ShowPlusMinus = False
        Me.tvLeft.ShowRootLines = False
        Me.tvLeft.Size = New System.Drawing.Size(224, 300)
        Me.tvLeft.Sorted = True
        Me.tvLeft.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.tvLeft, "主集指标项")
        Me.tvLeft.ValueMember = Nothing
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 72)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(529, 3)
        Me.Splitter2.TabIndex = 9
        Me.Splitter2.TabStop = False
        '
        'lbRelateFlds
        '
        Me.lbRelateFlds.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbRelateFlds.ItemHeight = 12
        Me.lbRelateFlds.Location = New System.Drawing.Point(0, 20)
        Me.lbRelateFlds.Name = "lbRelateFlds"
        Me.lbRelateFlds.Size = New System.Drawing.Size(529, 52)
        Me.lbRelateFlds.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.lbRelateFlds, "已关联的指标项")
        '
        'cbUnitType
        '
        Me.cbUnitType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbUnitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnitType.Location = New System.Drawing.Point(0, 0)
        Me.cbUnitType.Name = "cbUnitType"
        Me.cbUnitType.Size = New System.Drawing.Size(529, 20)
        Me.cbUnitType.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.cbUnitType, "信息类别")
        '
        'lblRelate
        '
        Me.lblRelate.BackColor = System.Drawing.SystemColors.Window
        Me.lblRelate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRelate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblRelate.Location = New System.Drawing.Point(0, 375)
        Me.lblRelate.Name = "lblRelate"
        Me.lblRelate.Size = New System.Drawing.Size(529, 21)
        Me.lblRelate.TabIndex = 11
        Me.lblRelate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(542, 94)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 26)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "关闭"
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tinner, Me.touter})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(28, 28)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(624, 28)
        Me.ToolBar1.TabIndex = 16
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tinner
        '
        Me.tinner.ImageIndex = 1
        Me.tinner.Text = "指标集内部进行关联"
        '
        'touter
        '
        Me.touter.ImageIndex = 0
        Me.touter.Pushed = True
        Me.touter.Text = "主集与子集进行关联"
        '
        'frmRelate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(624, 485)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRelate"
        Me.ShowInTaskbar = False
        Me.Text = "设置关联"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tvRight As hr_base.dbTreeView_Level2
    Friend WithEvents tvLeft As hr_base.dbTreeView_Level2
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents cbUnitType As System.Windows.Forms.ComboBox
    Friend WithEvents lbRelateFlds As System.Windows.Forms.ListBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblRelate As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents touter As System.Windows.Forms.ToolBarButton
    Friend WithEvents tinner As System.Windows.Forms.ToolBarButton

End Class
