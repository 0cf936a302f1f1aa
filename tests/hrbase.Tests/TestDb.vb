Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Logs in through frmLogin as the program does, against the stand-in that tests/run.sh started.
''' </summary>
Friend Module TestDb
    Friend ReadOnly Server As String = If(Environment.GetEnvironmentVariable("HRBASE_TEST_SERVER"), "127.0.0.1,14330")

    Friend Function Login(ByVal user As String, ByVal password As String) As String
        Dim frm As New frmLogin(False)
        frm.txtServer.Text = Server
        frm.txtDatabase.Text = "hrbase"
        frm.txtUser.Text = user
        frm.txtPassword.Text = password
        Return frm.TryLogin()
    End Function

    Friend Sub LoginSa()
        Assert.Equal("", Login("sa", "sa"))
    End Sub

    Friend Function Scalar(ByVal sql As String, ByVal ParamArray ps() As SqlParameter) As Object
        Return SqlHelper.ExecuteScalar(mBase.ConnectionString, CommandType.Text, sql, ps)
    End Function
End Module
