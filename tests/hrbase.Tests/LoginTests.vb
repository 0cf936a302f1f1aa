Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

Public Class LoginTests
    <Fact>
    Public Sub SaLogsInAndTheSessionIsSet()
        LoginSa()
        Assert.Equal("sa", mBase.UserName)
        Assert.True(mBase.UserIsAdmin)
        Assert.Equal("sa", decrypt(mBase.UserPsd))
        Assert.Contains("代码管理", cBase.Warrant_MenuList)
        Assert.True(cBase.GetDataTable("structitem").Rows.Count > 0)
    End Sub

    <Fact>
    Public Sub WrongPasswordAndUnknownUserAreRefused()
        LoginSa()
        Dim cs As String = mBase.ConnectionString
        Assert.Contains("Login failed", Login("sa", "wrong"))
        Assert.Contains("Login failed", Login("nobody", "x"))
        ' the session that was there stays
        Assert.Equal(cs, mBase.ConnectionString)
    End Sub

    <Fact>
    Public Sub ChangedPasswordIsTheOnlyOneThatWorks()
        LoginSa()
        SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.Text, "EXEC sp_addlogin 'pwuser', 'old1'")
        SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.Text, "insert members (name, pid, warrant) values ('pwuser', N'管理员', N'<member><warrant><menulist>代码管理;</menulist><viewlist>1;</viewlist><departlist>3;</departlist></warrant></member>')")
        Assert.Equal("", Login("pwuser", "old1"))
        Assert.False(mBase.UserIsAdmin)

        Dim frm As New frmChangePassWord
        Assert.Equal("旧密码不正确。", frm.ChangePassword("bad", "new1", "new1"))
        Assert.Equal("两次输入的新密码不一致。", frm.ChangePassword("old1", "new1", "new2"))
        Assert.Equal("", frm.ChangePassword("old1", "new1", "new1"))
        ' the session goes on with the new password
        Assert.Equal("new1", decrypt(mBase.UserPsd))
        Assert.Equal(1, CInt(Scalar("select count(*) from members where name='pwuser'")))

        Assert.Contains("Login failed", Login("pwuser", "old1"))
        Assert.Equal("", Login("pwuser", "new1"))
    End Sub
End Class
