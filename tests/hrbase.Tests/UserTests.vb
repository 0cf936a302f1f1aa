''' <summary>
''' These tests drive the user-management forms directly. Rights builds a frmMember, fills its tree
''' and takes its private frmWarrant. Nodes are ticked with Check, and the private btnOK_Click
''' handler is called, which leaves Tag as saved on success. The resulting rights are checked by
''' logging in through TestDb.Login as the new user, then reading menu states from a fresh frmMain.
''' Because every Login replaces the current user, the tests switch back with LoginSa before any
''' step that needs sa, so the order of the logins matters.
''' </summary>
Public Class UserTests
    ''' <summary>
    ''' Nodes at every depth are visited. A node is ticked when its text equals the given text or
    ''' ends with a space followed by it, so several nodes can be ticked.
    ''' </summary>
    Private Shared Sub Check(ByVal nodes As TreeNodeCollection, ByVal text As String)
        For Each n As TreeNode In nodes
            If n.Text = text OrElse n.Text.EndsWith(" " & text) Then n.Checked = True
            Check(n.Nodes, text)
        Next
    End Sub

    ' The rights dialog of 用户管理, with the groups of its tree.
    Private Shared Function Rights() As frmWarrant
        Dim fm As New frmMember
        fm.UpdateTreeView()
        ' The field is read only after UpdateTreeView has run.
        Return CType(Field(fm, "fw"), frmWarrant)
    End Function

    ''' <summary>A group with menu, view and department rights, saved as frmWarrant saves it.</summary>
    Private Shared Sub SaveGroup(ByVal name As String, ByVal menu As String)
        Dim fw As frmWarrant = Rights()
        ' Empty name and warrant start a new group.
        fw.InitGroup("", "")
        fw.txtUser.Text = name
        Check(fw.tvMenus.Nodes, menu)
        Check(fw.tvViews.Nodes, "uview")
        Check(fw.tvDepartMent.Nodes, "人事部")
        Invoke(fw, "btnOK_Click", Nothing, EventArgs.Empty)
        Assert.Equal("saved", CStr(fw.Tag))
    End Sub

    Private Shared Function MenuEnabled(ByVal caption As String) As Boolean
        ' A new frmMain is built on each call, so the menu state reflects whoever is logged in at
        ' that moment. Only second-level items are matched, by caption prefix. If no item matches,
        ' it throws rather than reporting the item as disabled.
        Dim frm As New frmMain
        Invoke(frm, "SetMenuEnableByMenuList")
        For Each top As MenuItem In frm.Menu.MenuItems
            For Each item As MenuItem In top.MenuItems
                If item.Text.StartsWith(caption) Then Return item.Enabled
            Next
        Next
        Throw New ArgumentException(caption)
    End Function

    <Fact>
    Public Sub GroupUserRightsAndDelete()
        LoginSa()
        ' Only uview is ticked for the group, so clerk1 later sees one view of the two.
        Exec("insert views (name, collect, isstop, body) values (@p0, @p2, 0, '<view/>'), (@p1, @p2, 0, '<view/>')", "uview", "other", "人员视图")
        cBase.GetDataTable("views", True, False)

        ' 新建组
        SaveGroup("Clerks", "代码管理")
        ' A group's row in members has pid -1.
        Dim warrant As String = CStr(Scalar("select warrant from members where name=@p0 and pid='-1'", "Clerks"))
        Assert.Contains("<menulist>代码管理;</menulist>", warrant)
        ' The view list stores view ids, each followed by a semicolon.
        Assert.Contains("<viewlist>" & Scalar("select id from views where name=@p0", "uview").ToString & ";</viewlist>", warrant)
        ' reopened, a menu is ticked by its whole caption: 统计 is not in 简单统计
        Dim reopened As frmWarrant = Rights()
        reopened.InitGroup("Stats", "<member><warrant><menulist>简单统计;</menulist><viewlist /><departlist /></warrant></member>")
        Dim stat As TreeNode = reopened.tvMenus.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "统计")
        Assert.False(stat.Checked)
        Assert.True(stat.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "简单统计").Checked)

        ' 新建用户 with a SQL login, in the group
        Dim fw As frmWarrant = Rights()
        fw.Show()
        fw.InitUser("", "", "")
        fw.txtUser.Text = "clerk1"
        ' choosing the group brings its rights
        fw.cbGroup.Text = "Clerks"
        fw.rbSqlUser.Checked = True
        fw.txtPwd1.Text = "pw1" : fw.txtPwd2.Text = "pw1"
        Invoke(fw, "btnOK_Click", Nothing, EventArgs.Empty)
        Assert.Equal("saved", CStr(fw.Tag))

        Assert.Equal("", Login("clerk1", "pw1"))
        Assert.False(mBase.UserIsAdmin)
        Assert.True(MenuEnabled("代码管理"))
        Assert.False(MenuEnabled("用户管理"))
        Assert.Equal(1, cBase.GetDataTable("views").Rows.Count)

        ' 权限设置 on the user, in force at the next login
        LoginSa()
        fw = Rights()
        ' InitUser with the stored warrant edits the existing user. The added 用户管理 right is seen
        ' only after clerk1 logs in again.
        fw.InitUser("clerk1", "Clerks", CStr(Scalar("select warrant from members where name=@p0", "clerk1")))
        Check(fw.tvMenus.Nodes, "用户管理")
        Invoke(fw, "btnOK_Click", Nothing, EventArgs.Empty)
        Assert.Equal("", Login("clerk1", "pw1"))
        Assert.True(MenuEnabled("用户管理"))

        ' 删除: a group with users is refused, the user goes with its login, then the empty group
        LoginSa()
        Dim fm As New frmMember
        fm.Show()
        Try
            Using w As New MessageBoxWatcher
                fm.tvMember.SelectedNode = fm.tvMember.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Clerks")
                ' Deleting a group that still has a user shows exactly one message box and keeps
                ' the group.
                Invoke(fm, "btnDelete_Click", Nothing, EventArgs.Empty)
                Assert.Equal(1, w.Texts.Count)
                Assert.Equal(1, CInt(Scalar("select count(*) from members where name=@p0", "Clerks")))
            End Using
            fm.tvMember.SelectedNode = fm.tvMember.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Clerks").Nodes(0)
            Invoke(fm, "btnDelete_Click", Nothing, EventArgs.Empty)
            Assert.Equal(0, CInt(Scalar("select count(*) from members where name=@p0", "clerk1")))
            ' With its login removed, clerk1 can no longer sign in, so Login returns a non-empty
            ' message.
            Assert.NotEqual("", Login("clerk1", "pw1"))
            LoginSa()
            fm.tvMember.SelectedNode = fm.tvMember.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Clerks")
            Invoke(fm, "btnDelete_Click", Nothing, EventArgs.Empty)
            Assert.Equal(0, CInt(Scalar("select count(*) from members where name=@p0", "Clerks")))
        Finally
            fm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AMemberOfTheAdministratorsGroupIsSysadmin()
        LoginSa()
        Exec("insert views (name, collect, isstop, body) values (@p0, @p1, 0, '<view/>')", "bview", "人员视图")
        cBase.GetDataTable("views", True, False)
        Dim fw As frmWarrant = Rights()
        fw.InitUser("", "", "")
        fw.txtUser.Text = "boss"
        ' Placing the user in the 管理员 group is expected to make the login a sysadmin, which
        ' UserIsAdmin reports after login.
        fw.cbGroup.Text = "管理员"
        Check(fw.tvViews.Nodes, "bview")
        Check(fw.tvDepartMent.Nodes, "总公司")
        fw.rbSqlUser.Checked = True
        fw.txtPwd1.Text = "b" : fw.txtPwd2.Text = "b"
        Invoke(fw, "btnOK_Click", Nothing, EventArgs.Empty)
        Assert.Equal("", Login("boss", "b"))
        Assert.True(mBase.UserIsAdmin)
    End Sub
End Class
