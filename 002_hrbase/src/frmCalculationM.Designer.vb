Partial Class frmCalculationM
    Inherits System.Windows.Forms.Form

    'Windows 窗体正在释放时用户代码不能抑制
    '调用 Dispose 清除该组件列表。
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

    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents bSave As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents mnuPop As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents tv As hr_base.dbTreeView_FlatGroup
    Friend WithEvents bOpen As System.Windows.Forms.Button
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它
    '不要使用代码编辑器修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtName = New System.Windows.Forms.TextBox
        Me.bSave = New System.Windows.Forms.Button
        Me.bCancel = New System.Windows.Forms.Button
        Me.mnuPop = New System.Windows.Forms.ContextMenu
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.lblMessage = New System.Windows.Forms.Label
        Me.tv = New dbTreeView_FlatGroup
        Me.bOpen = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(5, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(231, 21)
        Me.txtName.TabIndex = 4
        Me.txtName.Text = ""
        '
        'bSave
        '
        Me.bSave.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.bSave.Location = New System.Drawing.Point(241, 6)
        Me.bSave.Name = "bSave"
        Me.bSave.Size = New System.Drawing.Size(65, 25)
        Me.bSave.TabIndex = 5
        Me.bSave.Text = "保存"
        '
        'bCancel
        '
        Me.bCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.bCancel.Location = New System.Drawing.Point(241, 36)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(65, 25)
        Me.bCancel.TabIndex = 6
        Me.bCancel.Text = "取消"
        '
        'mnuPop
        '
        Me.mnuPop.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDelete})
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 0
        Me.mnuDelete.Text = "删除统计模板"
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.Location = New System.Drawing.Point(265, 206)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(38, 95)
        Me.lblMessage.TabIndex = 9
        '
        'tv
        '
        Me.tv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tv.HideSelection = False
        Me.tv.ImageIndex = -1
        Me.tv.Location = New System.Drawing.Point(5, 33)
        Me.tv.Name = "tv"
        Me.tv.SelectedImageIndex = -1
        Me.tv.Size = New System.Drawing.Size(231, 301)
        Me.tv.TabIndex = 10
        '
        'bOpen
        '
        Me.bOpen.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.bOpen.Location = New System.Drawing.Point(241, 6)
        Me.bOpen.Name = "bOpen"
        Me.bOpen.Size = New System.Drawing.Size(65, 25)
        Me.bOpen.TabIndex = 11
        Me.bOpen.Text = "打开"
        '
        'frmCalculationM
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(310, 339)
        Me.Controls.Add(Me.bOpen)
        Me.Controls.Add(Me.tv)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bSave)
        Me.Controls.Add(Me.txtName)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalculationM"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub

End Class
