Partial Class ImageBox
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' The popup form is not in the control's own tree.
            If frmPop IsNot Nothing Then frmPop.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btn As System.Windows.Forms.Button
    Friend WithEvents txt As System.Windows.Forms.TextBox
    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Private WithEvents linkOpen As System.Windows.Forms.LinkLabel
    Private WithEvents frmPop As System.Windows.Forms.Form
    Private WithEvents linkSave As System.Windows.Forms.LinkLabel
    Private WithEvents linkDelete As System.Windows.Forms.LinkLabel
    Private WithEvents pnlEdit As System.Windows.Forms.Panel
    Private WithEvents Picture1 As System.Windows.Forms.PictureBox

    Private WithEvents linkZoomIn As System.Windows.Forms.Label
    Private WithEvents linkZoomOut As System.Windows.Forms.Label

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnl = New System.Windows.Forms.Panel
        Me.btn = New System.Windows.Forms.Button
        Me.txt = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl
        '
        Me.pnl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl.Controls.Add(Me.btn)
        Me.pnl.Controls.Add(Me.txt)
        Me.pnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl.Location = New System.Drawing.Point(0, 0)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(152, 20)
        Me.pnl.TabIndex = 0
        '
        'btn
        '
        Me.btn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn.Font = New System.Drawing.Font("Marlett", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btn.Location = New System.Drawing.Point(131, 0)
        Me.btn.Name = "btn"
        Me.btn.Size = New System.Drawing.Size(17, 16)
        Me.btn.TabIndex = 1
        Me.btn.Text = "6"
        '
        'txt
        '
        Me.txt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt.AutoSize = False
        Me.txt.BackColor = System.Drawing.SystemColors.Window
        Me.txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt.Location = New System.Drawing.Point(0, 0)
        Me.txt.Name = "txt"
        Me.txt.ReadOnly = True
        Me.txt.Size = New System.Drawing.Size(131, 18)
        Me.txt.TabIndex = 0
        Me.txt.Text = ""
        '
        'ImageBox
        '
        Me.Controls.Add(Me.pnl)
        Me.Name = "ImageBox"
        Me.Size = New System.Drawing.Size(152, 20)
        Me.pnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
