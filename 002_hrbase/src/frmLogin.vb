Imports System.Data.SqlClient

''' <summary>
''' 登录窗体：它是唯一设置连接串、服务器、数据库、用户及其权限的地方。
''' </summary>
Partial Public Class frmLogin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True when the form is reopened from a running session. It decides where the form's defaults
    ''' come from and whether cancelling ends the program.
    ''' </summary>
    Private mRelogin As Boolean

    Public Sub New(ByVal relogin As Boolean)
        MyBase.New()
        InitializeComponent()
        mRelogin = relogin
        txtServer.Text = My.Settings.ServerName
        txtDatabase.Text = My.Settings.DatabaseName
        ' A relogin prefills the current session's server and database instead of the stored
        ' settings.
        If relogin Then
            txtServer.Text = mBase.ServerName
            txtDatabase.Text = mBase.DatabaseName
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the login succeeded and the session was set, else the message to show.
    ''' </summary>
    Friend Function TryLogin() As String
        Dim csb As New SqlConnectionStringBuilder
        csb.DataSource = txtServer.Text.Trim
        csb.InitialCatalog = txtDatabase.Text.Trim
        Dim user As String
        If chkWindows.Checked Then
            ' Windows authentication records the user as DOMAIN\name. The user and password boxes
            ' are not used in the connection string.
            csb.IntegratedSecurity = True
            user = Environment.UserDomainName & "\" & Environment.UserName
        Else
            csb.UserID = txtUser.Text.Trim
            csb.Password = txtPassword.Text
            user = txtUser.Text.Trim
        End If

        ' ValidateLogin receives the user name in lower case. A non-empty reply returns before any
        ' mBase value changes, so a failed relogin keeps the old session.
        Dim msg As String = cBase.ValidateLogin(csb.ConnectionString, user.ToLower)
        If msg <> "" Then Return msg

        ' The session values are set only after validation succeeds, and the connection string is
        ' set before IsSysAdmin runs.
        mBase.ConnectionString = csb.ConnectionString
        mBase.ServerName = csb.DataSource
        mBase.DatabaseName = csb.InitialCatalog
        mBase.UserName = user
        mBase.UserPsd = encrypt(txtPassword.Text)
        mBase.IsWindowsUser = chkWindows.Checked
        mBase.UserIsAdmin = cBase.IsSysAdmin()
        Return ""
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim msg As String = TryLogin()
        If msg <> "" Then
            MsgBox(msg, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' End stops the whole application at once. That happens only on a first login that closes
    ''' without OK.
    ''' </summary>
    Private Sub frmLogin_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        '第一次登录时取消则退出程序；重新登录时取消则保持原来的登录
        If Not mRelogin AndAlso Me.DialogResult <> DialogResult.OK Then End
    End Sub

    ''' <summary>
    ''' The name and password boxes stay disabled while Windows authentication is chosen, since
    ''' their text does not enter the connection.
    ''' </summary>
    Private Sub chkWindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWindows.CheckedChanged
        txtUser.Enabled = Not chkWindows.Checked
        txtPassword.Enabled = Not chkWindows.Checked
    End Sub
End Class
