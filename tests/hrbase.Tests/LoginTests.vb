''' <summary>
''' Checks logging in and passwords through the program's session in mBase and cBase. Login returns
''' an empty string on success and the server's error text on failure. AddUser pairs a server login
''' with a members row whose warrant XML grants menus, views and departments.
''' </summary>
Public Class LoginTests
    <Fact>
    Public Sub SaLogsInAndTheSessionIsSet()
        LoginSa()
        Assert.Equal("sa", mBase.UserName)
        Assert.True(mBase.UserIsAdmin)
        ' The session keeps the password encrypted; decrypt gives back sa.
        Assert.Equal("sa", decrypt(mBase.UserPsd))
        Assert.Contains("代码管理", cBase.Warrant_MenuList)
        Assert.True(cBase.GetDataTable("structitem").Rows.Count > 0)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        LoginSa()
        Dim cs As String = mBase.ConnectionString
        Assert.Contains("Login failed", Login("sa", "wrong"))
        ' the session that was there stays
        Assert.Equal(cs, mBase.ConnectionString)
    End Sub

    Private Sub AddUser(ByVal name As String, ByVal password As String, ByVal warrant As String)
        ' sp_addlogin makes the server login; the members row holds the program's rights for that
        ' name.
        Exec("EXEC sp_addlogin @p0, @p1", name, password)
        Exec("insert members (name, pid, warrant) values (@p0, @p1, @p2)", name, "管理员", warrant)
    End Sub

    <Fact>
    Public Sub ChangedPasswordIsTheOnlyOneThatWorks()
        LoginSa()
        AddUser("pwuser", "old1", "<member><warrant><menulist>代码管理;</menulist><viewlist>1;</viewlist><departlist>3;</departlist></warrant></member>")
        Assert.Equal("", Login("pwuser", "old1"))
        Assert.False(mBase.UserIsAdmin)

        Dim frm As New frmChangePassWord
        Assert.Equal("旧密码不正确。", frm.ChangePassword("bad", "secret", "secret"))
        Assert.Equal("两次输入的新密码不一致。", frm.ChangePassword("old1", "secret", "s3"))
        Assert.Equal("", frm.ChangePassword("old1", "secret", "secret"))
        ' the session goes on with the new password, which a second change takes as the old one
        Assert.Equal("", frm.ChangePassword("secret", "s2", "s2"))

        Assert.Contains("Login failed", Login("pwuser", "secret"))
        Assert.Equal("", Login("pwuser", "s2"))
    End Sub

    <Fact>
    Public Sub UserWithNoViewLogsInAndSeesNoView()
        LoginSa()
        AddUser("noview", "nv", mdlPublic.WarrantTemplate)
        Assert.Equal("", Login("noview", "nv"))
        Assert.Equal(0, cBase.GetDataTable("views").Rows.Count)
    End Sub
End Class
