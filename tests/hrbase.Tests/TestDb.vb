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

''' <summary>
''' Closes the message boxes the program shows while it lives, keeping their texts: a modal box
''' runs the form timer's messages, so it is closed from there.
''' </summary>
Friend Class MessageBoxWatcher
    Implements IDisposable
    Public ReadOnly Texts As New List(Of String)
    Private WithEvents tmr As New Timer

    Public Sub New()
        tmr.Interval = 100
        tmr.Start()
    End Sub

    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmr.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Texts.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub
End Class
