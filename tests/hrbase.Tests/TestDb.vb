Imports System.Data.SqlClient
Imports System.Reflection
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

    ''' <summary>Calls a private handler or routine of the program's form or class.</summary>
    Friend Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>A private field of a form; a WithEvents field is a property.</summary>
    Friend Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim f As FieldInfo = target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If f Is Nothing Then Return target.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target, Nothing)
        Return f.GetValue(target)
    End Function

    ''' <summary>The tree node of a structure item: its text starts with the item's name.</summary>
    Friend Function FindNode(ByVal nodes As TreeNodeCollection, ByVal prefix As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text.StartsWith(prefix & " ") Then Return n
            Dim found As TreeNode = FindNode(n.Nodes, prefix)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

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
