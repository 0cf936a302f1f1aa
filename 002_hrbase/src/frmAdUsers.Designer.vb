Partial Public Class frmAdUsers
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

    'Windows Form 设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbDomain As System.Windows.Forms.ComboBox
    '注意: 以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows Form 设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cbDomain = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cbDomain
        '
        Me.cbDomain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDomain.Location = New System.Drawing.Point(8, 8)
        Me.cbDomain.Name = "cbDomain"
        Me.cbDomain.Size = New System.Drawing.Size(376, 20)
        Me.cbDomain.TabIndex = 0
        '
        'frmAdUsers
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(392, 277)
        Me.Controls.Add(Me.cbDomain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdUsers"
        Me.Text = "frmAdUsers"
        Me.ResumeLayout(False)

    End Sub

End Class
