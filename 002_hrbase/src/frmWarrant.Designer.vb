Option Strict Off
Option Explicit On

Partial Class frmWarrant
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tvMenus As System.Windows.Forms.TreeView
    Friend WithEvents tvViews As dbTreeView_FlatGroup
    Friend WithEvents tvDepartMent As dbTreeView_CodeItem
    Friend WithEvents tMenus As System.Windows.Forms.TabPage
    Friend WithEvents tViews As System.Windows.Forms.TabPage
    Friend WithEvents tDepartment As System.Windows.Forms.TabPage
    Friend WithEvents tUserInfo As System.Windows.Forms.TabPage
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents rbWindowsUser As System.Windows.Forms.RadioButton
    Friend WithEvents rbSqlUser As System.Windows.Forms.RadioButton
    Friend WithEvents btnUserList As System.Windows.Forms.Button
    Friend WithEvents pnlsql As System.Windows.Forms.Panel
    Friend WithEvents pnlpwd As System.Windows.Forms.Panel
    Friend WithEvents txtPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents lblPwd2 As System.Windows.Forms.Label
    Friend WithEvents txtPwd1 As System.Windows.Forms.TextBox
    Friend WithEvents lblPwd1 As System.Windows.Forms.Label
    Friend WithEvents cbGroup As System.Windows.Forms.ListBox
    '注意:以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tUserInfo = New System.Windows.Forms.TabPage
        Me.cbGroup = New System.Windows.Forms.ListBox
        Me.btnUserList = New System.Windows.Forms.Button
        Me.pnlsql = New System.Windows.Forms.Panel
        Me.pnlpwd = New System.Windows.Forms.Panel
        Me.txtPwd2 = New System.Windows.Forms.TextBox
        Me.lblPwd2 = New System.Windows.Forms.Label
        Me.txtPwd1 = New System.Windows.Forms.TextBox
        Me.lblPwd1 = New System.Windows.Forms.Label
        Me.rbSqlUser = New System.Windows.Forms.RadioButton
        Me.rbWindowsUser = New System.Windows.Forms.RadioButton
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.lblGroup = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.tMenus = New System.Windows.Forms.TabPage
        Me.tvMenus = New System.Windows.Forms.TreeView
        Me.tViews = New System.Windows.Forms.TabPage
        Me.tvViews = New hr_base.dbTreeView_FlatGroup
        Me.tDepartment = New System.Windows.Forms.TabPage
        Me.tvDepartMent = New hr_base.dbTreeView_CodeItem
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tUserInfo.SuspendLayout()
        Me.pnlsql.SuspendLayout()
        Me.pnlpwd.SuspendLayout()
        Me.tMenus.SuspendLayout()
        Me.tViews.SuspendLayout()
        Me.tDepartment.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tUserInfo)
        Me.TabControl1.Controls.Add(Me.tMenus)
        Me.TabControl1.Controls.Add(Me.tViews)
        Me.TabControl1.Controls.Add(Me.tDepartment)
        Me.TabControl1.Location = New System.Drawing.Point(7, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(402, 328)
        Me.TabControl1.TabIndex = 0
        '
        'tUserInfo
        '
        Me.tUserInfo.Controls.Add(Me.cbGroup)
        Me.tUserInfo.Controls.Add(Me.btnUserList)
        Me.tUserInfo.Controls.Add(Me.pnlsql)
        Me.tUserInfo.Controls.Add(Me.txtUser)
        Me.tUserInfo.Controls.Add(Me.lblGroup)
        Me.tUserInfo.Controls.Add(Me.lblUser)
        Me.tUserInfo.Location = New System.Drawing.Point(4, 21)
        Me.tUserInfo.Name = "tUserInfo"
        Me.tUserInfo.Size = New System.Drawing.Size(394, 303)
        Me.tUserInfo.TabIndex = 3
        Me.tUserInfo.Text = "tUserInfo"
        '
        'cbGroup
        '
        Me.cbGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cbGroup.ItemHeight = 12
        Me.cbGroup.Location = New System.Drawing.Point(114, 76)
        Me.cbGroup.Name = "cbGroup"
        Me.cbGroup.Size = New System.Drawing.Size(220, 64)
        Me.cbGroup.TabIndex = 2
        '
        'btnUserList
        '
        Me.btnUserList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUserList.Font = New System.Drawing.Font("SimSun", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnUserList.Location = New System.Drawing.Point(310, 44)
        Me.btnUserList.Name = "btnUserList"
        Me.btnUserList.Size = New System.Drawing.Size(24, 22)
        Me.btnUserList.TabIndex = 1
        Me.btnUserList.Text = "..."
        '
        'pnlsql
        '
        Me.pnlsql.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlsql.Controls.Add(Me.pnlpwd)
        Me.pnlsql.Controls.Add(Me.rbSqlUser)
        Me.pnlsql.Controls.Add(Me.rbWindowsUser)
        Me.pnlsql.Location = New System.Drawing.Point(47, 142)
        Me.pnlsql.Name = "pnlsql"
        Me.pnlsql.Size = New System.Drawing.Size(312, 114)
        Me.pnlsql.TabIndex = 4
        '
        'pnlpwd
        '
        Me.pnlpwd.Controls.Add(Me.txtPwd2)
        Me.pnlpwd.Controls.Add(Me.lblPwd2)
        Me.pnlpwd.Controls.Add(Me.txtPwd1)
        Me.pnlpwd.Controls.Add(Me.lblPwd1)
        Me.pnlpwd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlpwd.Location = New System.Drawing.Point(0, 48)
        Me.pnlpwd.Name = "pnlpwd"
        Me.pnlpwd.Size = New System.Drawing.Size(312, 66)
        Me.pnlpwd.TabIndex = 14
        '
        'txtPwd2
        '
        Me.txtPwd2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPwd2.Location = New System.Drawing.Point(67, 36)
        Me.txtPwd2.MaxLength = 15
        Me.txtPwd2.Name = "txtPwd2"
        Me.txtPwd2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd2.Size = New System.Drawing.Size(220, 21)
        Me.txtPwd2.TabIndex = 1
        Me.txtPwd2.Text = ""
        '
        'lblPwd2
        '
        Me.lblPwd2.Location = New System.Drawing.Point(14, 37)
        Me.lblPwd2.Name = "lblPwd2"
        Me.lblPwd2.Size = New System.Drawing.Size(72, 20)
        Me.lblPwd2.TabIndex = 14
        Me.lblPwd2.Text = "密码确认"
        '
        'txtPwd1
        '
        Me.txtPwd1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPwd1.Location = New System.Drawing.Point(67, 7)
        Me.txtPwd1.MaxLength = 15
        Me.txtPwd1.Name = "txtPwd1"
        Me.txtPwd1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd1.Size = New System.Drawing.Size(220, 21)
        Me.txtPwd1.TabIndex = 0
        Me.txtPwd1.Text = ""
        '
        'lblPwd1
        '
        Me.lblPwd1.Location = New System.Drawing.Point(14, 8)
        Me.lblPwd1.Name = "lblPwd1"
        Me.lblPwd1.Size = New System.Drawing.Size(72, 23)
        Me.lblPwd1.TabIndex = 12
        Me.lblPwd1.Text = "密码"
        '
        'rbSqlUser
        '
        Me.rbSqlUser.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbSqlUser.Location = New System.Drawing.Point(0, 24)
        Me.rbSqlUser.Name = "rbSqlUser"
        Me.rbSqlUser.Size = New System.Drawing.Size(312, 24)
        Me.rbSqlUser.TabIndex = 1
        Me.rbSqlUser.Text = "SQL Server用户"
        '
        'rbWindowsUser
        '
        Me.rbWindowsUser.Checked = True
        Me.rbWindowsUser.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbWindowsUser.Location = New System.Drawing.Point(0, 0)
        Me.rbWindowsUser.Name = "rbWindowsUser"
        Me.rbWindowsUser.Size = New System.Drawing.Size(312, 24)
        Me.rbWindowsUser.TabIndex = 0
        Me.rbWindowsUser.TabStop = True
        Me.rbWindowsUser.Text = "Windows用户"
        '
        'txtUser
        '
        Me.txtUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUser.Location = New System.Drawing.Point(114, 45)
        Me.txtUser.MaxLength = 15
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(194, 21)
        Me.txtUser.TabIndex = 0
        Me.txtUser.Text = ""
        '
        'lblGroup
        '
        Me.lblGroup.Location = New System.Drawing.Point(47, 77)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(72, 23)
        Me.lblGroup.TabIndex = 1
        Me.lblGroup.Text = "所属组"
        '
        'lblUser
        '
        Me.lblUser.Location = New System.Drawing.Point(47, 47)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(72, 23)
        Me.lblUser.TabIndex = 0
        Me.lblUser.Text = "用户名"
        '
        'tMenus
        '
        Me.tMenus.Controls.Add(Me.tvMenus)
        Me.tMenus.Location = New System.Drawing.Point(4, 21)
        Me.tMenus.Name = "tMenus"
        Me.tMenus.Size = New System.Drawing.Size(394, 303)
        Me.tMenus.TabIndex = 0
        Me.tMenus.Text = "功能权限(菜单)"
        '
        'tvMenus
        '
        Me.tvMenus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvMenus.CheckBoxes = True
        Me.tvMenus.ImageIndex = -1
        Me.tvMenus.Location = New System.Drawing.Point(6, 7)
        Me.tvMenus.Name = "tvMenus"
        Me.tvMenus.SelectedImageIndex = -1
        Me.tvMenus.Size = New System.Drawing.Size(382, 290)
        Me.tvMenus.TabIndex = 0
        '
        'tViews
        '
        Me.tViews.Controls.Add(Me.tvViews)
        Me.tViews.Location = New System.Drawing.Point(4, 21)
        Me.tViews.Name = "tViews"
        Me.tViews.Size = New System.Drawing.Size(394, 303)
        Me.tViews.TabIndex = 1
        Me.tViews.Text = "数据权限(视图)"
        '
        'tvViews
        '
        Me.tvViews.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvViews.CheckBoxes = True
        Me.tvViews.ImageIndex = -1
        Me.tvViews.Location = New System.Drawing.Point(6, 7)
        Me.tvViews.Name = "tvViews"
        Me.tvViews.SelectedImageIndex = -1
        Me.tvViews.Size = New System.Drawing.Size(382, 290)
        Me.tvViews.TabIndex = 1
        '
        'tDepartment
        '
        Me.tDepartment.Controls.Add(Me.tvDepartMent)
        Me.tDepartment.Location = New System.Drawing.Point(4, 21)
        Me.tDepartment.Name = "tDepartment"
        Me.tDepartment.Size = New System.Drawing.Size(394, 303)
        Me.tDepartment.TabIndex = 2
        Me.tDepartment.Text = "机构权限"
        '
        'tvDepartMent
        '
        Me.tvDepartMent.AllowEdit = False
        Me.tvDepartMent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvDepartMent.CheckBoxes = True
        Me.tvDepartMent.CollectID = 0
        Me.tvDepartMent.CPtrMember = Nothing
        Me.tvDepartMent.DisplayMember = ""
        Me.tvDepartMent.HasChild = False
        Me.tvDepartMent.HasImage = False
        Me.tvDepartMent.ImageIndex = -1
        Me.tvDepartMent.Location = New System.Drawing.Point(6, 7)
        Me.tvDepartMent.Name = "tvDepartMent"
        Me.tvDepartMent.PidMember = Nothing
        Me.tvDepartMent.rootText = Nothing
        Me.tvDepartMent.SelectedImageIndex = -1
        Me.tvDepartMent.Size = New System.Drawing.Size(382, 290)
        Me.tvDepartMent.TabIndex = 2
        Me.tvDepartMent.ValueMember = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = "Cancel Login"
        Me.btnCancel.AccessibleName = "Cancel"
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(416, 59)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 25)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "取消"
        '
        'btnOK
        '
        Me.btnOK.AccessibleDescription = "Attempt Login"
        Me.btnOK.AccessibleName = "OK"
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.Location = New System.Drawing.Point(416, 27)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 25)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "确定"
        '
        'frmWarrant
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(496, 341)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWarrant"
        Me.ShowInTaskbar = False
        Me.Text = "frmWarrant"
        Me.TabControl1.ResumeLayout(False)
        Me.tUserInfo.ResumeLayout(False)
        Me.pnlsql.ResumeLayout(False)
        Me.pnlpwd.ResumeLayout(False)
        Me.tMenus.ResumeLayout(False)
        Me.tViews.ResumeLayout(False)
        Me.tDepartment.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
