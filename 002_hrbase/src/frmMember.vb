' Shows permission groups and their users from the members table as a two-level tree, and lets
' admins create, edit and delete them. Each tree refresh also builds a fresh frmWarrant dialog
' from the current group names and warrants. The buttons load that shared dialog in group or user
' mode, show it modally, and rebuild the tree when its Tag comes back as "saved". Deleting a user
' first removes their SQL Server database access and login, then deletes their members row.
Option Strict Off
Option Explicit On
Imports hr_base.mBase
Imports hr_base.cBase
Public Class frmMember
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        tvMember.ImageList = mdlImageData.mainImageList
        ' Only the add and delete buttons depend on admin rights; btnWarrant stays enabled for
        ' everyone.
        btnDelete.Enabled = mBase.UserIsAdmin
        btnNewGroup.Enabled = mBase.UserIsAdmin
        btnNewMember.Enabled = mBase.UserIsAdmin
    End Sub

#End Region

    ''' <summary>
    ''' Shared dialog, replaced on every UpdateTreeView, so it is Nothing until the form's Load has
    ''' run.
    ''' </summary>
    Private fw As frmWarrant
    Public Sub UpdateTreeView()
        Dim dt As New DataTable
        dt.Columns.Add("groupname", GetType(String))
        dt.Columns.Add("warrant", GetType(String))
        Dim dn As TreeNode
        tvMember.Nodes.Clear()
        ' Top-level rows are groups, marked by pid '-1'; a user row's pid holds its group's name.
        Dim MTable As DataTable = GetDataset("select * from members", CommandType.Text).Tables(0)
        For Each dr As DataRow In MTable.Select("pid='-1'")
            dn = New TreeNode(dr("name"), IMG_GROUP, IMG_GROUP)
            dn.Tag = dr("warrant")
            tvMember.Nodes.Add(dn)
            Dim drNew As DataRow = dt.NewRow

            drNew("groupname") = dr("name")
            drNew("warrant") = dr("warrant")
            dt.Rows.Add(drNew)
        Next

        Dim ds As TreeNode
        For Each dn In tvMember.Nodes
            ' Children are matched by group name, with quotes doubled for the filter expression,
            ' so a group O'Neil filters on pid='O''Neil'.
            For Each dr As DataRow In MTable.Select("pid='" & Replace(dn.Text, "'", "''") & "'")
                ds = New TreeNode(dr("name"), IMG_USER, IMG_USER)
                ds.Tag = dr("warrant")
                dn.Nodes.Add(ds)
            Next
        Next

        ' The old dialog is disposed so it can be replaced by one built from the new group list.
        If fw IsNot Nothing Then fw.Dispose()
        fw = Nothing
        fw = New frmWarrant(dt)

        tvMember.ExpandAll()

    End Sub

    Private Sub frmMember_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UpdateTreeView()
    End Sub

    Private Sub tvMember_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMember.AfterSelect

    End Sub

    Private Sub btnNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewGroup.Click
        fw.InitGroup("", "")
        fw.ShowDialog(Me)
        If fw.Tag = "saved" Then
            UpdateTreeView()
        End If
    End Sub

    Private Sub btnNewMember_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewMember.Click
        fw.InitUser("", "", "")
        fw.ShowDialog(Me)
        If fw.Tag = "saved" Then
            UpdateTreeView()
        End If
    End Sub

    Private Sub tvMember_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvMember.DoubleClick
    End Sub

    Private Sub btnWarrant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWarrant.Click
        Dim dn As TreeNode = tvMember.SelectedNode
        If dn Is Nothing Then Exit Sub
        ' Root nodes are groups and child nodes are users; Tag holds the warrant string read from
        ' the row.
        If dn.Parent Is Nothing Then
            fw.InitGroup(dn.Text, dn.Tag.ToString)
        Else
            fw.InitUser(dn.Text, dn.Parent.Text, dn.Tag.ToString)
        End If
        fw.ShowDialog(Me)
        If fw.Tag = "saved" Then
            UpdateTreeView()
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If tvMember.SelectedNode Is Nothing Then Exit Sub

        ' A group still holding users is refused; user nodes never have children, so they pass
        ' this check.
        If tvMember.SelectedNode.Nodes.Count > 0 Then
            MsgBox("要删除的权限组下面还有用户，不能完成删除操作。")
            Exit Sub
        End If
        Dim mName As String = tvMember.SelectedNode.Text
        Cursor = Cursors.WaitCursor
        Try
            ' Only user nodes get their database principals removed; deleting a group only deletes
            ' its members row.
            If Not tvMember.SelectedNode.Parent Is Nothing Then
                Dim userName As String
                ' A name with a backslash after its first character is handled as a domain login,
                ' so "DOM\bob" drops database user "bob" and revokes login "DOM\bob". Other names
                ' are handled as SQL logins and dropped by the full name.
                If mName.IndexOf("\") > 0 Then
                    userName = Split(mName, "\")(1)
                    ExecuteNonQuery("use " & DatabaseName & " EXEC sp_droprolemember 'db_datareader', '" & Replace(userName, "'", "''") & "' ", CommandType.Text)
                    ExecuteNonQuery("use " & DatabaseName & " EXEC sp_droprolemember 'db_datawriter', '" & Replace(userName, "'", "''") & "' ", CommandType.Text)
                    ExecuteNonQuery("exec sp_revokedbaccess '" & Replace(userName, "'", "''") & "'", CommandType.Text)
                    ExecuteNonQuery("exec sp_revokelogin '" & Replace(mName, "'", "''") & "'", CommandType.Text)
                Else

                    ExecuteNonQuery("use " & DatabaseName & " EXEC sp_droprolemember 'db_datareader', '" & Replace(mName, "'", "''") & "' ", CommandType.Text)
                    ExecuteNonQuery("use " & DatabaseName & " EXEC sp_droprolemember 'db_datawriter', '" & Replace(mName, "'", "''") & "' ", CommandType.Text)
                    ExecuteNonQuery("use " & DatabaseName & " EXEC sp_dropuser '" & Replace(mName, "'", "''") & "'", CommandType.Text)
                    ExecuteNonQuery("EXEC sp_droplogin '" & Replace(mName, "'", "''") & "'", CommandType.Text)
                End If
            End If
            ExecuteNonQuery("delete from members where name='" & Replace(mName, "'", "''") & "'", CommandType.Text)
            UpdateTreeView()
            Cursor = Cursors.Default
        Catch ep As Exception
            Cursor = Cursors.Default
            MsgBox("操作失败，因为：" & ep.Message)
        End Try

    End Sub

End Class
