Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

''' <summary>
''' 修改当前登录用户的密码，并使本次会话的密码和连接串随之改变。
''' </summary>
Partial Public Class frmChangePassWord
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns "" when the password was changed, else the message to show.
    ''' </summary>
    Friend Function ChangePassword(ByVal oldPsd As String, ByVal newPsd As String, ByVal confirmPsd As String) As String
        ' UserPsd holds the password encrypted at login, so it is decrypted before the comparison.
        ' Both checks fail before anything is sent to the server.
        If oldPsd <> decrypt(mBase.UserPsd) Then Return "旧密码不正确。"
        If newPsd <> confirmPsd Then Return "两次输入的新密码不一致。"
        Try
            ' sp_password changes the login's password on the server. Parameters keep the typed
            ' passwords out of the SQL text, and a failure returns its message with the session
            ' unchanged.
            SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.Text, "EXEC sp_password @old, @new", _
                New SqlParameter("@old", oldPsd), New SqlParameter("@new", newPsd))
        Catch ex As Exception
            Return ex.Message
        End Try
        '连接池中以旧密码打开的连接不再使用
        SqlConnection.ClearAllPools()
        ' The session's connection string is rebuilt with the new password so that later
        ' connections authenticate. UserPsd is updated to match, so a second change compares
        ' against the new password.
        Dim csb As New SqlConnectionStringBuilder(mBase.ConnectionString)
        csb.Password = newPsd
        mBase.ConnectionString = csb.ConnectionString
        mBase.UserPsd = encrypt(newPsd)
        Return ""
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim msg As String = ChangePassword(txtOld.Text, txtNew.Text, txtConfirm.Text)
        If msg <> "" Then
            MsgBox(msg, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        MsgBox("密码已修改。", MsgBoxStyle.Information)
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
