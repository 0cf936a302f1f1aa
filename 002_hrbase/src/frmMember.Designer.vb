<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMember
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnNewGroup As System.Windows.Forms.Button
    Friend WithEvents btnWarrant As System.Windows.Forms.Button
    Friend WithEvents btnNewMember As System.Windows.Forms.Button
    Friend WithEvents tvMember As System.Windows.Forms.TreeView
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要
    '使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tvMember = New System.Windows.Forms.TreeView
        Me.btnNewGroup = New System.Windows.Forms.Button
        Me.btnWarrant = New System.Windows.Forms.Button
        Me.btnNewMember = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tvMember
        '
        Me.tvMember.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvMember.HideSelection = False
        Me.tvMember.ImageIndex = -1
        Me.tvMember.Location = New System.Drawing.Point(8, 9)
        Me.tvMember.Name = "tvMember"
        Me.tvMember.SelectedImageIndex = -1
        Me.tvMember.Size = New System.Drawing.Size(240, 324)
        Me.tvMember.TabIndex = 0
        '
        'btnNewGroup
        '
        Me.btnNewGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewGroup.Location = New System.Drawing.Point(254, 10)
        Me.btnNewGroup.Name = "btnNewGroup"
        Me.btnNewGroup.Size = New System.Drawing.Size(66, 25)
        Me.btnNewGroup.TabIndex = 1
        Me.btnNewGroup.Text = "新建组"
        '
        'btnWarrant
        '
        Me.btnWarrant.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWarrant.Location = New System.Drawing.Point(254, 74)
        Me.btnWarrant.Name = "btnWarrant"
        Me.btnWarrant.Size = New System.Drawing.Size(66, 25)
        Me.btnWarrant.TabIndex = 2
        Me.btnWarrant.Text = "权限设置"
        '
        'btnNewMember
        '
        Me.btnNewMember.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewMember.Location = New System.Drawing.Point(254, 42)
        Me.btnNewMember.Name = "btnNewMember"
        Me.btnNewMember.Size = New System.Drawing.Size(66, 25)
        Me.btnNewMember.TabIndex = 3
        Me.btnNewMember.Text = "新建用户"
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(254, 106)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(66, 25)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "删除"
        '
        'frmMember
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(328, 341)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnNewMember)
        Me.Controls.Add(Me.btnWarrant)
        Me.Controls.Add(Me.btnNewGroup)
        Me.Controls.Add(Me.tvMember)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMember"
        Me.Text = "用户管理"
        Me.ResumeLayout(False)

    End Sub

End Class
