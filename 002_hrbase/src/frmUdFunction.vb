Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

''' <summary>
''' 自定义函数：显示 UdfName 所指函数的 T-SQL 文本，管理员可以修改并保存到数据库。
''' </summary>
Partial Public Class frmUdFunction
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The opener sets this before the form loads. Load reads it for the title and for the text
    ''' lookup.
    ''' </summary>
    Public UdfName As String = ""
    ''' <summary>
    ''' This becomes True only after SaveFunction has run the SQL without error, so the opener can
    ''' read it once the form is closed.
    ''' </summary>
    Public saved As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmUdFunction_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "自定义函数 - " & UdfName
        ' ExecuteScalar returns the first column of the first row from syscomments. An unknown
        ' name gives object_id NULL, so no row matches.
        txtBody.Text = GetText(SqlHelper.ExecuteScalar(ConnectionString, CommandType.Text, "select text from syscomments where id=object_id(@name)", New SqlParameter("@name", UdfName)))
        ' Non-administrators can read the text but cannot edit or save it.
        txtBody.ReadOnly = Not UserIsAdmin
        btnSave.Enabled = UserIsAdmin
    End Sub

    ''' <summary>
    ''' An existing function is altered, a new one created: the leading CREATE or ALTER is chosen
    ''' by whether the function is already in the database.
    ''' </summary>
    Friend Sub SaveFunction(ByVal body As String)
        ' Only scalar functions, type FN, count as existing here.
        Dim exists As Boolean = GetInt(SqlHelper.ExecuteScalar(ConnectionString, CommandType.Text, "select count(*) from sysobjects where type='FN' and name=@name", New SqlParameter("@name", UdfName))) > 0
        ' Only CREATE or ALTER FUNCTION at the very start, after optional whitespace, is replaced,
        ' in any case. For example, '  create function f' becomes 'ALTER FUNCTION f' when f
        ' exists.
        body = System.Text.RegularExpressions.Regex.Replace(body, "^\s*(CREATE|ALTER)\s+FUNCTION", IIf(exists, "ALTER", "CREATE") & " FUNCTION", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, body)
        saved = True
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            SaveFunction(txtBody.Text)
            Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
