Partial Class frmMain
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

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuCodeCollect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCodeManager As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStructManager As System.Windows.Forms.MenuItem
    Friend WithEvents menuBase As System.Windows.Forms.MenuItem
    Friend WithEvents menu1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMaster As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMember As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents spUserName As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTest As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCalcu As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStat As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRelogin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChangePassword As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNet As System.Windows.Forms.MenuItem
    Friend WithEvents spRegInfo As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuWindow As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSetAlarm As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInputTemplate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowCascade As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowTileHorizontal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowTileVertical As System.Windows.Forms.MenuItem

    'Windows 窗体设计器需要该过程。
    'Windows 窗体设计器可以用来修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuChangePassword = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.mnuRelogin = New System.Windows.Forms.MenuItem
        Me.mnuTest = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.menuBase = New System.Windows.Forms.MenuItem
        Me.mnuCodeCollect = New System.Windows.Forms.MenuItem
        Me.mnuCodeManager = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuStructManager = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuMember = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.mnuSetAlarm = New System.Windows.Forms.MenuItem
        Me.mnuInputTemplate = New System.Windows.Forms.MenuItem
        Me.menu1 = New System.Windows.Forms.MenuItem
        Me.mnuMaster = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuCalcu = New System.Windows.Forms.MenuItem
        Me.mnuStat = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuWindow = New System.Windows.Forms.MenuItem
        Me.mnuWindowTileHorizontal = New System.Windows.Forms.MenuItem
        Me.mnuWindowTileVertical = New System.Windows.Forms.MenuItem
        Me.mnuWindowCascade = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.mnuNet = New System.Windows.Forms.MenuItem
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.spUserName = New System.Windows.Forms.StatusBarPanel
        Me.spRegInfo = New System.Windows.Forms.StatusBarPanel
        CType(Me.spUserName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spRegInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.menuBase, Me.menu1, Me.MenuItem8, Me.MenuItem4, Me.mnuWindow, Me.MenuItem1})
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuChangePassword, Me.MenuItem12, Me.mnuRelogin, Me.mnuTest, Me.mnuExit})
        Me.MenuItem3.Text = "操作(&F)"
        '
        'mnuChangePassword
        '
        Me.mnuChangePassword.Index = 0
        Me.mnuChangePassword.Text = "修改密码(&P)"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 1
        Me.MenuItem12.Text = "-"
        '
        'mnuRelogin
        '
        Me.mnuRelogin.Index = 2
        Me.mnuRelogin.Text = "重新登录(&L)"
        '
        'mnuTest
        '
        Me.mnuTest.Index = 3
        Me.mnuTest.Text = "测试窗体"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 4
        Me.mnuExit.Text = "退出(&X)"
        '
        'menuBase
        '
        Me.menuBase.Index = 1
        Me.menuBase.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCodeCollect, Me.mnuCodeManager, Me.MenuItem5, Me.mnuStructManager, Me.MenuItem2, Me.mnuOptions, Me.mnuMember, Me.MenuItem14, Me.mnuSetAlarm, Me.mnuInputTemplate})
        Me.menuBase.Text = "基础设置(&B)"
        '
        'mnuCodeCollect
        '
        Me.mnuCodeCollect.Index = 0
        Me.mnuCodeCollect.Text = "代码类定义(&D)"
        '
        'mnuCodeManager
        '
        Me.mnuCodeManager.Index = 1
        Me.mnuCodeManager.Text = "代码管理(&C)"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'mnuStructManager
        '
        Me.mnuStructManager.Index = 3
        Me.mnuStructManager.Text = "系统结构(&S)"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'mnuOptions
        '
        Me.mnuOptions.Index = 5
        Me.mnuOptions.Text = "视图及参数设置(&V)"
        '
        'mnuMember
        '
        Me.mnuMember.Index = 6
        Me.mnuMember.Text = "用户管理(&U)"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 7
        Me.MenuItem14.Text = "-"
        '
        'mnuSetAlarm
        '
        Me.mnuSetAlarm.Index = 8
        Me.mnuSetAlarm.Text = "预警设置(&Y)"
        '
        'mnuInputTemplate
        '
        Me.mnuInputTemplate.Index = 9
        Me.mnuInputTemplate.Text = "录入模板设置"
        '
        'menu1
        '
        Me.menu1.Index = 2
        Me.menu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMaster})
        Me.menu1.Text = "数据(&D)"
        '
        'mnuMaster
        '
        Me.mnuMaster.Index = 0
        Me.mnuMaster.Text = "数据管理(&M)"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCalcu, Me.mnuStat})
        Me.MenuItem8.Text = "统计(&S)"
        '
        'mnuCalcu
        '
        Me.mnuCalcu.Index = 0
        Me.mnuCalcu.Text = "简单统计(&C)"
        '
        'mnuStat
        '
        Me.mnuStat.Index = 1
        Me.mnuStat.Text = "综合统计(&S)"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem6, Me.MenuItem9, Me.MenuItem13})
        Me.MenuItem4.Text = "工具(&T)"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 0
        Me.MenuItem6.Text = "导出数据(&E)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 1
        Me.MenuItem9.Text = "-"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 2
        Me.MenuItem13.Text = "预警信息(&A)"
        '
        'mnuWindow
        '
        Me.mnuWindow.Index = 5
        Me.mnuWindow.MdiList = True
        Me.mnuWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuWindowTileHorizontal, Me.mnuWindowTileVertical, Me.mnuWindowCascade})
        Me.mnuWindow.Text = "窗口(&W)"
        '
        'mnuWindowTileHorizontal
        '
        Me.mnuWindowTileHorizontal.Index = 0
        Me.mnuWindowTileHorizontal.Text = "水平平铺(&H)"
        '
        'mnuWindowTileVertical
        '
        Me.mnuWindowTileVertical.Index = 1
        Me.mnuWindowTileVertical.Text = "垂直平铺(&V)"
        '
        'mnuWindowCascade
        '
        Me.mnuWindowCascade.Index = 2
        Me.mnuWindowCascade.Text = "重叠(&C)"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelp, Me.MenuItem11, Me.mnuAbout, Me.mnuNet})
        Me.MenuItem1.Text = "帮助(&H)"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 0
        Me.mnuHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuHelp.Text = "帮助主题"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 1
        Me.MenuItem11.Text = "-"
        '
        'mnuAbout
        '
        Me.mnuAbout.Index = 2
        Me.mnuAbout.Text = "关于Quest-HR(&A)..."
        '
        'mnuNet
        '
        Me.mnuNet.Index = 3
        Me.mnuNet.Text = "Quest-HR主页"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 363)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.spUserName, Me.spRegInfo})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(616, 20)
        Me.StatusBar1.TabIndex = 1
        Me.StatusBar1.Text = "StatusBar1"
        '
        'spUserName
        '
        Me.spUserName.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.spUserName.Width = 10
        '
        'spRegInfo
        '
        Me.spRegInfo.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.spRegInfo.Width = 590
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(616, 383)
        Me.Controls.Add(Me.StatusBar1)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.spUserName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spRegInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
