Partial Class MemoTextbox
    Inherits System.Windows.Forms.UserControl

    'MemoTextbox overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnl = New System.Windows.Forms.Panel
        Me.btn = New System.Windows.Forms.Button
        Me.txt = New System.Windows.Forms.TextBox
        Me.Memo = New System.Windows.Forms.TextBox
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
        Me.pnl.Size = New System.Drawing.Size(184, 20)
        Me.pnl.TabIndex = 0
        '
        'btn
        '
        Me.btn.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn.Font = New System.Drawing.Font("Marlett", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btn.Location = New System.Drawing.Point(163, 0)
        Me.btn.Name = "btn"
        Me.btn.Size = New System.Drawing.Size(17, 16)
        Me.btn.TabIndex = 1
        Me.btn.Text = "6"
        '
        'txt
        '
        Me.txt.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.txt.AutoSize = False
        Me.txt.BackColor = System.Drawing.SystemColors.Window
        Me.txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt.Location = New System.Drawing.Point(0, 0)
        Me.txt.Name = "txt"
        Me.txt.ReadOnly = True
        Me.txt.Size = New System.Drawing.Size(163, 18)
        Me.txt.TabIndex = 0
        Me.txt.Text = ""
        '
        'Memo
        '
        Me.Memo.AutoSize = False
        Me.Memo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Memo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Memo.Location = New System.Drawing.Point(0, 0)
        Me.Memo.Multiline = True
        Me.Memo.Name = "Memo"
        Me.Memo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Memo.Size = New System.Drawing.Size(408, 21)
        Me.Memo.TabIndex = 0
        Me.Memo.Text = ""
        '
        'MemoTextbox
        '
        Me.Controls.Add(Me.pnl)
        Me.Name = "MemoTextbox"
        Me.Size = New System.Drawing.Size(184, 20)
        Me.pnl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txt As System.Windows.Forms.TextBox
    Friend WithEvents btn As System.Windows.Forms.Button
    Friend WithEvents Memo As System.Windows.Forms.TextBox
    Friend WithEvents pnl As System.Windows.Forms.Panel

End Class
