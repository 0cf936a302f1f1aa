Partial Class BlobFileBox
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnl As System.Windows.Forms.Panel

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents linkDelete As System.Windows.Forms.LinkLabel
    Friend WithEvents linkDisplay As System.Windows.Forms.LinkLabel
    Friend WithEvents linkImport As System.Windows.Forms.LinkLabel
    Friend WithEvents lbl As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnl = New System.Windows.Forms.Panel
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.linkDelete = New System.Windows.Forms.LinkLabel
        Me.linkImport = New System.Windows.Forms.LinkLabel
        Me.linkDisplay = New System.Windows.Forms.LinkLabel
        Me.lbl = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.pnl.SuspendLayout()
        Me.pnlEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl
        '
        Me.pnl.BackColor = System.Drawing.SystemColors.Window
        Me.pnl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl.Controls.Add(Me.pnlEdit)
        Me.pnl.Controls.Add(Me.lbl)
        Me.pnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl.Location = New System.Drawing.Point(0, 0)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(160, 20)
        Me.pnl.TabIndex = 0
        '
        'pnlEdit
        '
        Me.pnlEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEdit.Controls.Add(Me.linkDelete)
        Me.pnlEdit.Controls.Add(Me.linkImport)
        Me.pnlEdit.Controls.Add(Me.linkDisplay)
        Me.pnlEdit.Location = New System.Drawing.Point(71, 1)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(90, 16)
        Me.pnlEdit.TabIndex = 2
        '
        'linkDelete
        '
        Me.linkDelete.Location = New System.Drawing.Point(58, 0)
        Me.linkDelete.Name = "linkDelete"
        Me.linkDelete.Size = New System.Drawing.Size(32, 16)
        Me.linkDelete.TabIndex = 2
        Me.linkDelete.TabStop = True
        Me.linkDelete.Text = "删除"
        Me.linkDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'linkImport
        '
        Me.linkImport.Location = New System.Drawing.Point(31, 0)
        Me.linkImport.Name = "linkImport"
        Me.linkImport.Size = New System.Drawing.Size(32, 16)
        Me.linkImport.TabIndex = 1
        Me.linkImport.TabStop = True
        Me.linkImport.Text = "导入文件"
        Me.linkImport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'linkDisplay
        '
        Me.linkDisplay.Location = New System.Drawing.Point(4, 0)
        Me.linkDisplay.Name = "linkDisplay"
        Me.linkDisplay.Size = New System.Drawing.Size(32, 16)
        Me.linkDisplay.TabIndex = 0
        Me.linkDisplay.TabStop = True
        Me.linkDisplay.Text = "显示"
        Me.linkDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl
        '
        Me.lbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl.Location = New System.Drawing.Point(0, 0)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(40, 16)
        Me.lbl.TabIndex = 1
        '
        'BlobFileBox
        '
        Me.Controls.Add(Me.pnl)
        Me.Name = "BlobFileBox"
        Me.Size = New System.Drawing.Size(160, 20)
        Me.pnl.ResumeLayout(False)
        Me.pnlEdit.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
