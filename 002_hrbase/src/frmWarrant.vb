' Edits the permission record of a database user or a permission group, held as XML whose
' "warrant" table row carries three semicolon-ended lists: checked menu captions, view values and
' department values. The constructor fills three check trees. InitUser or InitGroup must then run;
' both set WarrantString, which parses the XML into dsXml and ticks matching nodes. OK writes the
' ticks back into that row and serializes the dataset. For a new user it first creates the SQL
' Server login and database user, then inserts or updates the members row.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports Microsoft.ApplicationBlocks.Data

Public Class frmWarrant

    Public Sub New(ByVal dtgroup As DataTable)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        cbGroup.DisplayMember = "groupname"
        ' With warrant as ValueMember, SelectedValue is the chosen group's warrant XML, which
        ' cbGroup_SelectedIndexChanged loads into the trees.
        cbGroup.ValueMember = "warrant"
        cbGroup.DataSource = dtgroup

        Dim dv As System.Data.DataView
        Dim sfilter As String
        Dim mf As New frmMain
        Dim mmi, smi As MenuItem
        Dim mtn As TreeNode
        ' A temporary main form supplies the menu captions. Only captions ending in ")" count,
        ' minus the MDI window list and items starting with 帮助 or 操作, and the last four characters
        ' are cut, so "文件(&F)" (6 chars) becomes "文件". These trimmed texts are what menulist
        ' stores and matches.
        For Each mmi In mf.Menu.MenuItems
            If mmi.Text.EndsWith(")") AndAlso _
                Not mmi.MdiList AndAlso Not mmi.Text.StartsWith("帮助") AndAlso Not mmi.Text.StartsWith("操作") Then
                mtn = tvMenus.Nodes.Add(Microsoft.VisualBasic.Left(mmi.Text, Len(mmi.Text) - 4))
                For Each smi In mmi.MenuItems
                    If smi.Text.EndsWith(")") Then
                        mtn.Nodes.Add(Microsoft.VisualBasic.Left(smi.Text, Len(smi.Text) - 4))
                    End If
                Next
            End If
        Next
        tvMenus.ExpandAll()

        dv = cBase.GetDataView("views", False)
        tvViews.Init_myTreeNode(ViewTypeList, dv, "name", "collect", "id", "", _
            "body", vbCrLf, False, "")
        tvViews.ExpandAll()
        ' Only department items with flag=1 under the department collect are listed, and the
        ' department list saves their values.
        sfilter = "flag=1 and collectid=" & CodeCollectID_Department.ToString
        ' The department tree lists only flag=1 codes of the department collect, and its node
        ' values are what departlist stores.
        tvDepartMent.InitByRowFilter(CodeCollectID_Department, sfilter, "code;name", False, False, True)
        ' The main form was only read for its menus and is never shown.
        mf.Dispose()
    End Sub

    ''' <summary>
    ''' dsXml and r are set by WarrantString and written back by btnOK_Click, so a warrant must be
    ''' loaded before OK is pressed.
    ''' </summary>
    Private dsXml As DataSet
    Private r As DataRow
    Private origGroup As String
    Private IsNewUser As Boolean
    ''' <summary>
    ''' An empty user name means a new user: the name becomes editable and the login panel is shown.
    ''' WarrantString is set after cbGroup.Text so the user's own warrant overrides the group
    ''' warrant that a selection change may load.
    ''' </summary>
    Public Sub InitUser(ByVal user As String, ByVal groupname As String, ByVal warrant As String)
        txtUser.Enabled = (user = "")
        pnlsql.Visible = (user = "")
        IsNewUser = (user = "")
        btnUserList.Enabled = (user = "")
        lblGroup.Visible = True
        cbGroup.Visible = True
        cbGroup.Enabled = True
        btnUserList.Visible = True
        tUserInfo.Text = "用户信息"
        lblUser.Text = "用户名称"
        txtUser.Text = user
        cbGroup.Text = groupname
        Me.WarrantString = warrant
        Me.origGroup = groupname
        Me.TabControl1.SelectedIndex = 0
        Me.Tag = ""
        Me.Text = "用户权限设置"
    End Sub
    ''' <summary>
    ''' With the combo hidden, its selection handler exits early, and btnOK stores "-1" as the group
    ''' because the combo is disabled.
    ''' </summary>
    Public Sub InitGroup(ByVal groupname As String, ByVal warrant As String)
        txtUser.Enabled = (groupname = "")
        IsNewUser = False
        lblGroup.Visible = False
        cbGroup.Visible = False
        cbGroup.Enabled = False
        pnlsql.Visible = False
        btnUserList.Visible = False
        tUserInfo.Text = "权限组信息"
        lblUser.Text = "权限组名称"
        txtUser.Text = groupname
        Me.WarrantString = warrant
        Me.TabControl1.SelectedIndex = 0
        Me.Tag = ""
        Me.Text = "组权限设置"
    End Sub

    Public WriteOnly Property WarrantString() As String
        Set(ByVal Value As String)
            dsXml = New DataSet
            Dim source As TextReader
            ' An empty value loads WarrantTemplate but ticks nothing, so the trees keep whatever
            ' checks they already had.
            If Value.Equals("") Then
                source = New StringReader(WarrantTemplate)
            Else
                source = New StringReader(Value)
            End If
            Dim settings As New XmlReaderSettings
            settings.DtdProcessing = DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            Dim xr As XmlReader = XmlReader.Create(source, settings)
            dsXml.ReadXml(xr)
            xr.Close()
            source.Close()
            ' The XML must contain a "warrant" table with at least one row, or this line throws.
            r = dsXml.Tables("warrant").Rows(0)
            If Value <> "" Then
                Dim menu As String = r("menulist")
                ' Stored value lists end with ";" but do not start with one. The leading ";" lets
                ' the first item match too: "3;7;" becomes ";3;7;", where node value 3 finds
                ' ";3;".
                Dim view As String = ";" + r("viewlist")
                Dim depart As String = ";" + r("departlist")
                SetNodeChecked(menu, Me.tvMenus.Nodes)
                SetNodeCheckedByValue(view, Me.tvViews.Nodes)
                SetNodeCheckedByValue(depart, Me.tvDepartMent.Nodes)
            End If
        End Set
    End Property
    Private Sub SetNodeCheckedByValue(ByVal list As String, ByVal nodes As TreeNodeCollection)
        Dim n As myTreeNode
        For Each n In nodes
            ' Every node in these trees is cast to myTreeNode; its Value is matched as a whole
            ' ";value;" item.
            n.Checked = (list.IndexOf(";" & n.Value.ToString & ";") > -1)
            If n.Nodes.Count > 0 Then
                SetNodeCheckedByValue(list, n.Nodes)
            End If
        Next
    End Sub
    Private Sub SetNodeChecked(ByVal list As String, ByVal nodes As TreeNodeCollection)
        Dim n As TreeNode
        For Each n In nodes
            ' Matched as a whole item: "统计;" is not in "简单统计;".
            n.Checked = ((";" + list).IndexOf(";" + n.Text + ";") > -1)
            If n.Nodes.Count > 0 Then
                SetNodeChecked(list, n.Nodes)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Walks depth-first, parent before children, appending "text;" for each checked node. The
    ''' result always ends with ";" unless nothing is checked, when it is "".
    ''' </summary>
    Private Function GetCheckedNodeTextList(ByVal nodes As TreeNodeCollection) As String
        Dim n As TreeNode
        Dim rlt As String = ""
        For Each n In nodes
            If n.Checked Then
                rlt += n.Text + ";"
            End If
            If n.Nodes.Count > 0 Then
                rlt = rlt + GetCheckedNodeTextList(n.Nodes)
            End If
        Next
        Return rlt
    End Function
    Private Function GetCheckedNodeValueList(ByVal nodes As TreeNodeCollection) As String
        Dim n As myTreeNode
        Dim rlt As String = ""
        For Each n In nodes
            If n.Checked Then
                rlt += n.Value.ToString + ";"
            End If
            If n.Nodes.Count > 0 Then
                rlt = rlt + GetCheckedNodeValueList(n.Nodes)
            End If
        Next
        Return rlt
    End Function

    ''' <summary>
    ''' Setting Checked here raises AfterCheck with Action Unknown, which tv_AfterCheck ignores, so
    ''' the cascade does not recurse.
    ''' </summary>
    Private Sub SetChildrenChecked(ByVal pnode As TreeNode, ByVal checked As Boolean)
        Dim n As TreeNode
        For Each n In pnode.Nodes
            n.Checked = checked
            If n.Nodes.Count > 0 Then
                SetChildrenChecked(n, checked)
            End If
        Next
    End Sub

    Private Sub tv_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMenus.AfterCheck, tvViews.AfterCheck, tvDepartMent.AfterCheck
        ' Only user clicks cascade; changes made by code, including the loaders above, arrive as
        ' Unknown.
        If e.Action = TreeViewAction.Unknown Then Exit Sub
        ' Unchecking a node clears just its parent. That parent change comes from code, so it does
        ' not climb further.
        If Not e.Node.Checked AndAlso Not e.Node.Parent Is Nothing Then
            e.Node.Parent.Checked = False
        End If
        If e.Node.Nodes.Count > 0 Then
            SetChildrenChecked(e.Node, e.Node.Checked)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim uname As String = txtUser.Text.Trim
        Dim gname As String
        If uname = "" Then
            MsgBox("请输入用户（组）名称")
            Exit Sub
        End If
        ' The combo is disabled only in group mode, so groups are saved with "-1" as their group.
        If cbGroup.Enabled Then
            gname = cbGroup.Text
        Else
            gname = "-1"
        End If
        r("menulist") = GetCheckedNodeTextList(tvMenus.Nodes)
        r("viewlist") = GetCheckedNodeValueList(tvViews.Nodes)
        r("departlist") = GetCheckedNodeValueList(tvDepartMent.Nodes)
        r.EndEdit()
        ' The whole dataset is written back as XML, so any other tables or columns from the
        ' template or loaded warrant are kept.
        dsXml.AcceptChanges()
        Dim sw As New StringWriter
        dsXml.WriteXml(sw)
        Dim warrantstring As String = sw.ToString
        sw.Close()
        Me.Cursor = Cursors.WaitCursor
        Try
            If IsNewUser Then
                Dim quser As String = uname.Replace("'", "''")
                If rbWindowsUser.Checked Then '建立Windows用户
                    ' The name must contain "\" after at least one character. "DOMAIN\bob" gives
                    ' database user "bob", while "\bob" or "bob" is refused.
                    If uname.IndexOf("\") < 1 Then
                        Throw New Exception("错误的用户名，请使用全称：<domainname\username>")
                    End If
                    Dim dbuser As String = Split(quser, "\")(1)
                    ' The Windows login is granted, then given database access and the reader and
                    ' writer roles, in that order.
                    cBase.ExecuteNonQuery(String.Format("EXEC sp_grantlogin '{0}'", quser), CommandType.Text)
                    cBase.ExecuteNonQuery(String.Format("EXEC sp_grantdbaccess '{0}','{1}'", quser, dbuser), CommandType.Text)
                    cBase.ExecuteNonQuery(String.Format("use {0} EXEC sp_addrolemember 'db_datareader', '{1}'", DatabaseName, dbuser), CommandType.Text)
                    cBase.ExecuteNonQuery(String.Format("use {0} EXEC sp_addrolemember 'db_datawriter', '{1}'", DatabaseName, dbuser), CommandType.Text)
                Else
                    If txtPwd1.Text <> txtPwd2.Text Then
                        Throw New Exception("两次输入的密码不一致。")
                    End If
                    ' The SQL login is created with the given password and DatabaseName as default
                    ' database, then added as a database user with the same name.
                    cBase.ExecuteNonQuery(String.Format("EXEC sp_addlogin '{0}','{1}','{2}'", quser, txtPwd1.Text.Replace("'", "''"), DatabaseName), CommandType.Text)
                    cBase.ExecuteNonQuery(String.Format("use {0} EXEC sp_adduser '{1}','{2}','public'", DatabaseName, quser, quser), CommandType.Text)
                    cBase.ExecuteNonQuery(String.Format("use {0} EXEC sp_addrolemember 'db_datareader', '{1}'", DatabaseName, quser), CommandType.Text)
                    cBase.ExecuteNonQuery(String.Format("use {0} EXEC sp_addrolemember 'db_datawriter', '{1}'", DatabaseName, quser), CommandType.Text)
                End If
                ' A new user placed in the group named 管理员 also gets the sysadmin server role.
                If gname = "管理员" Then
                    '添加管理员身份
                    cBase.ExecuteNonQuery("EXEC sp_addsrvrolemember '" + quser + "', 'sysadmin'", CommandType.Text)
                End If
            End If
            Dim sql As String
            ' The name box is enabled only when an empty name was passed in, so new users and
            ' groups are inserted and existing ones updated by name.
            If txtUser.Enabled Then
                sql = "insert members (name,pid,warrant) values (@name,@groupname,@warrant)"
            Else
                sql = "update members set pid=@groupname,warrant=@warrant where name=@name"
            End If
            Dim params(2) As SqlParameter
            params(0) = New SqlParameter("@name", SqlDbType.NVarChar, 20)
            params(0).Value = uname
            params(1) = New SqlParameter("@groupname", SqlDbType.NVarChar, 20)
            params(1).Value = gname
            params(2) = New SqlParameter("@warrant", SqlDbType.NText)
            params(2).Value = warrantstring
            SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, sql, params)
            ' Tag becomes "saved" only after the members write succeeds; both Init methods reset
            ' it to "".
            Me.Tag = "saved"
            Me.Cursor = Cursors.Default
            Me.Close()
        Catch ex As Exception
            ' On failure the form stays open with its ticks intact, so the user can correct and
            ' retry.
            Me.Cursor = Cursors.Default
            MsgBox("保存失败，因为：" & ex.Message)
        End Try
    End Sub

    Private Sub cbGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroup.SelectedIndexChanged
        ' In group mode the combo is hidden, so selection changes must not replace the group's own
        ' warrant.
        If Not cbGroup.Visible Then Exit Sub
        If cbGroup.SelectedIndex > -1 Then
            Me.WarrantString = cbGroup.SelectedValue
        End If
    End Sub

    Private Sub rbWindowsUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbWindowsUser.CheckedChanged
        ' Wired only to rbWindowsUser, which changes whenever the choice switches. The password
        ' panel is enabled for SQL logins and the user list for Windows logins.
        pnlpwd.Enabled = rbSqlUser.Checked
        btnUserList.Enabled = Not pnlpwd.Enabled
    End Sub

    Private Sub btnUserList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserList.Click
        ' The list is shown modally for reference; nothing is read back from it here.
        Dim f As New frmAdUsers
        f.ShowDialog(Me)
    End Sub
End Class
