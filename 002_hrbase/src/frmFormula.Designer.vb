Partial Public Class frmFormula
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtFormula As System.Windows.Forms.TextBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tvFunction As hr_base.dbTreeView_FlatGroup
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents tvStructItem As hr_base.dbTreeView_Level2
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents linkCheck As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents linkOk As System.Windows.Forms.LinkLabel
    Friend WithEvents linkCancel As System.Windows.Forms.LinkLabel
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tvFunction = New hr_base.dbTreeView_FlatGroup()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.tvStructItem = New hr_base.dbTreeView_Level2()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.txtFormula = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.linkCheck = New System.Windows.Forms.LinkLabel()
        Me.linkOk = New System.Windows.Forms.LinkLabel()
        Me.linkCancel = New System.Windows.Forms.LinkLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.txtFormula)
        Me.Panel1.Location = New System.Drawing.Point(3, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(450, 325)
        Me.Panel1.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tvFunction)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Controls.Add(Me.tvStructItem)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 59)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(450, 266)
        Me.Panel2.TabIndex = 5
        '
        'tvFunction
        '
        Me.tvFunction.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvFunction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFunction.ImageIndex = -1
        Me.tvFunction.Location = New System.Drawing.Point(0, 0)
        Me.tvFunction.Name = "tvFunction"
        Me.tvFunction.SelectedImageIndex = -1
        Me.tvFunction.Size = New System.Drawing.Size(223, 266)
        Me.tvFunction.TabIndex = 0
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter2.Location = New System.Drawing.Point(223, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 266)
        Me.Splitter2.TabIndex = 3
        Me.Splitter2.TabStop = False
        '
        'tvStructItem
        '
        Me.tvStructItem.AllowEdit = False
        Me.tvStructItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvStructItem.CPtrMember = Nothing
        Me.tvStructItem.DisplayMember = ""
        Me.tvStructItem.Dock = System.Windows.Forms.DockStyle.Right
        Me.tvStructItem.HasChild = False
        Me.tvStructItem.HasImage = True
        Me.tvStructItem.IsCondition = True
        Me.tvStructItem.Level = 3
        Me.tvStructItem.Location = New System.Drawing.Point(226, 0)
        Me.tvStructItem.Name = "tvStructItem"
        Me.tvStructItem.PidMember = Nothing
        Me.tvStructItem.PIDValue = -1
        Me.tvStructItem.rootText = Nothing
        Me.tvStructItem.Size = New System.Drawing.Size(224, 266)
        Me.tvStructItem.TabIndex = 1
        Me.tvStructItem.ValueMember = Nothing
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 56)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(450, 3)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'txtFormula
        '
        Me.txtFormula.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFormula.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFormula.Location = New System.Drawing.Point(0, 0)
        Me.txtFormula.Multiline = True
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFormula.Size = New System.Drawing.Size(450, 56)
        Me.txtFormula.TabIndex = 2
        Me.txtFormula.Text = ""
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(8, 350)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(428, 12)
        Me.Label1.TabIndex = 5
        '
        'linkCheck
        '
        Me.linkCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkCheck.Location = New System.Drawing.Point(398, 3)
        Me.linkCheck.Name = "linkCheck"
        Me.linkCheck.Size = New System.Drawing.Size(56, 16)
        Me.linkCheck.TabIndex = 6
        Me.linkCheck.TabStop = True
        Me.linkCheck.Text = "检查公式"
        '
        'linkOk
        '
        Me.linkOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkOk.Location = New System.Drawing.Point(320, 3)
        Me.linkOk.Name = "linkOk"
        Me.linkOk.Size = New System.Drawing.Size(32, 16)
        Me.linkOk.TabIndex = 7
        Me.linkOk.TabStop = True
        Me.linkOk.Text = "确定"
        '
        'linkCancel
        '
        Me.linkCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.linkCancel.Location = New System.Drawing.Point(360, 3)
        Me.linkCancel.Name = "linkCancel"
        Me.linkCancel.Size = New System.Drawing.Size(32, 16)
        Me.linkCancel.TabIndex = 8
        Me.linkCancel.TabStop = True
        Me.linkCancel.Text = "取消"
        '
        'frmFormula
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(456, 365)
        Me.Controls.Add(Me.linkCancel)
        Me.Controls.Add(Me.linkOk)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.linkCheck)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFormula"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
