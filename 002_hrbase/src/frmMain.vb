' Builds the main MDI window of a database HR application. The constructor checks the license and
' records the result in mBase.IsRegister. Load then shows the login dialog and enables menu items
' from the permission list. Most menu handlers go through CreateForm, which keeps one child window
' per form type. Relogin repeats the login and menu refresh, and the help and web menus launch
' external programs.
Option Explicit On 

''' <summary>
''' LicenseManager.Validate in the constructor consults the provider class named by the
''' LicenseProvider attribute on this class.
''' </summary>
<System.Runtime.InteropServices.Guid("9E993BE1-EC49-44ba-B745-E724F77F0311"), System.ComponentModel.LicenseProvider(GetType(RegistryLicenseProvider))> _
Public Class frmMain

    <System.STAThread()> _
    Public Shared Sub Main()
        ' Application.Run shows this form and runs the message loop until it closes; the STAThread
        ' attribute gives Windows Forms the single-threaded apartment it requires.
        Application.Run(New frmMain)
    End Sub

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        Me.Text = New AssemblyInfo().Title

        ' With Resume Next, a failing Validate does not throw; it leaves a nonzero Err.Number,
        ' which the next line reads.
        On Error Resume Next
        _license = System.ComponentModel.LicenseManager.Validate(GetType(frmMain), Me)
        ' Registered only when validation raised no error and also returned a license object;
        ' either failure leaves the program unregistered.
        mBase.IsRegister = Err.Number = 0 And Not (_license Is Nothing)
        If mBase.IsRegister Then
            Me.spRegInfo.Text = "感谢你使用Quest-HR软件"
        Else
            ' The status bar tells unregistered users that editing is limited to 200 records.
            Me.spRegInfo.Text = "软件还未注册，软件功能没有限制，但是可编辑的最大记录条数只有200条！"
        End If
        ' Clears any validation error so it cannot be mistaken for a later one.
        Err.Clear()
    End Sub

#Region "窗体函数"
    ''' <summary>
    ''' Reuses an open MDI child whose Name equals the type name, so each menu opens at most one
    ''' window of its form type. This relies on each form's Name matching its class name.
    ''' </summary>
    Private Function CreateForm(ByVal t As System.Type) As System.Windows.Forms.Form
        Dim frm As System.Windows.Forms.Form
        For Each form As System.Windows.Forms.Form In Me.MdiChildren
            If form.Name = t.Name Then
                frm = form
                ' An existing child skips creation and is only brought to the front.
                GoTo Focus
            End If
        Next
        ' Activator needs a public parameterless constructor on the form type.
        frm = System.Activator.CreateInstance(t)
        ' Making the form an MDI child is what lets the loop above find it next time.
        frm.MdiParent = Me
        frm.Show()
Focus:          '设置焦点
        frm.Focus()
    End Function
#End Region

    Private Sub SetMenuEnableByMenuList()
        Dim itm1, itm2 As MenuItem
        ' Top-level menus whose text starts with 窗口, 帮助 or 操作 are never restricted. Only items
        ' ending in ")" are checked.
        For Each itm1 In Me.Menu.MenuItems
            If itm1.Text.EndsWith(")") AndAlso Not itm1.Text.StartsWith("窗口") AndAlso Not itm1.Text.StartsWith("帮助") AndAlso Not itm1.Text.StartsWith("操作") Then
                For Each itm2 In itm1.MenuItems
                    If itm2.Text.EndsWith(")") Then
                        ' Drops the last four characters, the shortcut suffix, before looking the
                        ' caption up. For example, "人员管理(&M)" has 8 characters, so the lookup uses
                        ' "人员管理". The item is enabled only if that caption is in the permission
                        ' list.
                        itm2.Enabled = cBase.Warrant_MenuList.IndexOf(Strings.Left(itm2.Text, Len(itm2.Text) - 4)) > -1
                    End If
                Next
            End If
        Next
        Me.mnuChangePassword.Enabled = Not mBase.IsWindowsUser '如果采用NT信任登录，则不允许改密码
        ' IIf picks the admin or non-admin prefix. The rest shows the user and server.database, so
        ' server "srv" and database "hr" give "…srv.hr".
        Me.spUserName.Text = IIf(mBase.UserIsAdmin, "管理员", "非管理员") + String.Format("用户{0} 已登录数据库:{1}.{2}", mBase.UserName, mBase.ServerName, mBase.DatabaseName)

    End Sub

    ''' <summary>
    ''' Holds the license returned by validation for as long as the form lives.
    ''' </summary>
    Private _license As System.ComponentModel.License = Nothing
    '----------------------------------------------------------------------------------------------
    Private Sub frmmain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '登录到数据库
        Dim frm As New frmLogin(False)
        ' The dialog is modal, so the menus are refreshed only after login has finished and set
        ' the mBase and cBase state they read.
        frm.ShowDialog(Me)

        SetMenuEnableByMenuList()
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnucodemanager_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCodeManager.Click
        CreateForm(GetType(frmCodeManager))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuCodeCollect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCodeCollect.Click
        CreateForm(GetType(frmCodeCollect))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuStructManager_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStructManager.Click
        CreateForm(GetType(frmStructManager))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOptions.Click
        CreateForm(GetType(frmOptions))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTest.Click
        CreateForm(GetType(frmTest))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMaster.Click
        CreateForm(GetType(frmMasterUI))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuReLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRelogin.Click
        '登录到数据库
        Dim frm As New frmLogin(True)
        ' Relogin passes True where the startup login passes False. It then re-applies menu
        ' permissions, which may differ for the new user.
        frm.ShowDialog(Me)

        SetMenuEnableByMenuList()
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuMember_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMember.Click
        CreateForm(GetType(frmMember))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frm As New frmAbout
        ' About and change-password are modal dialogs rather than MDI children, so CreateForm's
        ' reuse does not apply to them.
        frm.ShowDialog(Me)
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        ' The help file lies in the program folder, wherever the program was started from.
        Try
            ' The quotes keep a startup path containing spaces as a single argument to hh.exe. If
            ' the launch fails, the exception message is shown instead of crashing.
            Shell("hh.exe """ & IO.Path.Combine(Application.StartupPath, "hlp.chm") & """", AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuCalculation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCalcu.Click
        CreateForm(GetType(frmCalculation))
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub mnuStatistic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStat.Click
        CreateForm(GetType(frmStatistic))
    End Sub

    '------------------------------------------------------------------------------------------------------
    Private Sub mnuChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChangePassword.Click
        Dim frm As New frmChangePassWord
        frm.ShowDialog(Me)
    End Sub

    '------------------------------------------------------------------------------------------------------
    Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        End
    End Sub

    '------------------------------------------------------------------------------------------------------
    Private Sub mnuNet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNet.Click
        Dim cmdFile As String
        ' The browser path and the address are fixed in this command line, so it fails wherever
        ' the browser is installed elsewhere.
        cmdFile = "C:\Program Files\Internet Explorer\IEXPLORE.EXE www.product-home.example"
        Try
            ' A failed launch is reported in a message box.
            Shell(cmdFile, AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------
    Private Sub mnuInputTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInputTemplate.Click
        CreateForm(GetType(frmInputTemplate))
    End Sub

    '------------------------------------------------------------------------------------------------------
    Private Sub mnuWindowCascade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowCascade.Click
        ' The three window-menu handlers only rearrange the existing MDI children.
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub
    '------------------------------------------------------------------------------------------------------
    Private Sub mnuWindowTileHorizontal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowTileHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub
    '------------------------------------------------------------------------------------------------------
    Private Sub mnuWindowTileVertical_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWindowTileVertical.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub
End Class
