<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeViewBox
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The popup and the borderless form that shows it are not in the control's own tree.
        If disposing AndAlso frmPop IsNot Nothing Then
            If TypeOf frmPop.Parent Is Form Then frmPop.Parent.Dispose()
            frmPop.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btn As System.Windows.Forms.Button
    Friend WithEvents txt As System.Windows.Forms.TextBox
    Friend WithEvents pnl As System.Windows.Forms.Panel

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnl = New System.Windows.Forms.Panel
        Me.btn = New System.Windows.Forms.Button
        Me.txt = New System.Windows.Forms.TextBox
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
        Me.pnl.Size = New System.Drawing.Size(200, 20)
        Me.pnl.TabIndex = 0
        '
        'btn
        '
        Me.btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn.Font = New System.Drawing.Font("Marlett", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btn.Location = New System.Drawing.Point(179, 0)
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
        Me.txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt.Location = New System.Drawing.Point(0, 0)
        Me.txt.Name = "txt"
        Me.txt.Size = New System.Drawing.Size(179, 18)
        Me.txt.TabIndex = 0
        Me.txt.Text = ""
        '
        'TreeViewBox
        '
        Me.Controls.Add(Me.pnl)
        Me.Name = "TreeViewBox"
        Me.Size = New System.Drawing.Size(200, 20)
        Me.pnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
