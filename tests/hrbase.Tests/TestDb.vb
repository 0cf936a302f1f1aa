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

    ''' <summary>The values as parameters @p0, @p1, …; a SqlParameter is passed as it is.</summary>
    Private Function Params(ByVal values() As Object) As SqlParameter()
        Return values.Select(Function(v, i) If(TypeOf v Is SqlParameter, CType(v, SqlParameter), New SqlParameter("@p" & i, If(v, DBNull.Value)))).ToArray()
    End Function

    Friend Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Return SqlHelper.ExecuteScalar(mBase.ConnectionString, CommandType.Text, sql, Params(values))
    End Function

    Friend Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.Text, sql, Params(values))
    End Sub

    ''' <summary>Presses the toolbar button that has the image, as the program dispatches on it.</summary>
    Friend Sub Press(ByVal form As Form, ByVal bar As ToolBar, ByVal image As Integer)
        Invoke(form, bar.Name & "_ButtonClick", bar, New ToolBarButtonClickEventArgs(bar.Buttons.Cast(Of ToolBarButton).First(Function(b) b.ImageIndex = image)))
    End Sub

    ''' <summary>A step of Dialogs: what to do once a form of the type is shown.</summary>
    Friend Function [On](Of T As Form)(ByVal act As Action(Of T)) As Tuple(Of Type, Action(Of Form))
        Return Tuple.Create(GetType(T), New Action(Of Form)(Sub(f) act(CType(f, T))))
    End Function

    ''' <summary>
    ''' Runs start, which shows modal forms, and answers them as a user does: each step, in order,
    ''' once a form of its type is shown. Every step must have run.
    ''' </summary>
    Friend Sub Dialogs(ByVal start As Action, ByVal ParamArray steps() As Tuple(Of Type, Action(Of Form)))
        Dim queue As New Queue(Of Tuple(Of Type, Action(Of Form)))(steps)
        ' a step that shows a dialog goes on after the dialog's step; its own form's next step waits for it
        Dim running As New HashSet(Of Type)
        Dim failure As Exception = Nothing
        Dim clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub()
                                     ' a dialog left open is disposed after a while, so the test fails instead of hanging
                                     If clock.Elapsed.TotalSeconds > 20 Then
                                         For Each m As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                             m.Dispose()
                                         Next
                                     End If
                                     If queue.Count = 0 OrElse running.Contains(queue.Peek().Item1) Then Return
                                     Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.GetType() Is queue.Peek().Item1)
                                     If f Is Nothing Then Return
                                     Dim s As Tuple(Of Type, Action(Of Form)) = queue.Dequeue()
                                     running.Add(s.Item1)
                                     ' run from the message loop, so this timer goes on while the step shows a dialog
                                     f.BeginInvoke(New Action(Sub()
                                                                  Try
                                                                      s.Item2.Invoke(f)
                                                                  Catch ex As Exception
                                                                      If failure Is Nothing Then failure = ex
                                                                  Finally
                                                                      running.Remove(s.Item1)
                                                                  End Try
                                                              End Sub))
                                 End Sub
            tmr.Start()
            start()
        End Using
        If failure IsNot Nothing Then Throw failure
        Assert.Empty(queue)
    End Sub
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
