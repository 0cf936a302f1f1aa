Imports System.Reflection
Imports System.Data.SqlClient

Public Class ViewTests
    ''' <summary>A view of A01 and A02 with all their fields, made in the wizard's multi-table mode.</summary>
    Friend Shared Function MultiTableViewXml(Optional ByVal withFilters As Boolean = False) As String
        Dim w As New frmViewWizard
        w.Statement = ""
        w.Show()
        Try
            w.IsSingleView = False
            For Each n As TreeNode In w.tvStructItem.Nodes
                w.tvStructItem.SelectedNode = n
                For i As Integer = 0 To w.lbShowFields.Items.Count - 1
                    w.lbShowFields.SetItemChecked(i, True)
                Next
            Next
            Invoke(w, "linkNext_LinkClicked", Nothing, Nothing)
            If withFilters Then
                For i As Integer = 0 To w.lbFilterFields.Items.Count - 1
                    w.lbFilterFields.SetItemChecked(i, True)
                Next
            End If
            Invoke(w, "linkFinish_LinkClicked", Nothing, Nothing)
            Assert.True(w.IsFinish)
            Return w.Statement
        Finally
            w.Close()
        End Try
    End Function

    Private Shared Function Sqls(ByVal xml As String) As DataTable
        Dim ds As New DataSet
        ds.ReadXml(New IO.StringReader(xml))
        Return ds.Tables("sqls")
    End Function

    <Fact>
    Public Sub MultiTableViewIsSavedAndItsSqlRuns()
        LoginSa()
        Dim xml As String = MultiTableViewXml()
        Dim statements As DataTable = Sqls(xml)
        Assert.Equal(8, statements.Rows.Count)
        Dim selectall As String = CStr(statements.Select("name='zg_A01_selectall'")(0)("sql"))
        Assert.Contains("dbo.GETCODENAME(A01.A0104) as A0104_DISP", selectall)
        Assert.NotNull(cBase.GetDataset(selectall))
        Assert.Contains("insert into A02 (", CStr(statements.Select("name='zg_A02_insert'")(0)("sql")))

        ' saved through the views adapter, as 视图管理 saves it
        Dim da As SqlDataAdapter = mdlDataAdapter.GetDataAdpterByTableName("views")
        Dim dt As New DataTable
        da.Fill(dt)
        Dim r As DataRow = dt.NewRow
        r("name") = "multi" : r("collect") = "人员视图" : r("isstop") = False : r("body") = xml
        dt.Rows.Add(r)
        da.Update(dt)
        Assert.Equal(xml, CStr(Scalar("select body from views where name=@p0", "multi")))

        ' reopened in the wizard for editing, it keeps its mode and fields
        Dim w As New frmViewWizard
        Using mb As New MessageBoxWatcher
            w.Statement = xml
            Assert.Empty(mb.Texts)
        End Using
        Assert.False(w.IsSingleView)

        ' 视图's list holds it while it is live; stopped, it leaves the list; then it is deleted
        Dim listed = Function() New frmViewList().tvViews.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text).ToList()
        cBase.GetDataTable("views", True, False)
        Assert.Contains("multi", listed())
        r("isstop") = True
        da.Update(dt)
        cBase.GetDataTable("views", True, False)
        Assert.DoesNotContain("multi", listed())
        r.Delete()
        da.Update(dt)
        Assert.Equal(0, CInt(Scalar("select count(*) from views where name=@p0", "multi")))
    End Sub

    <Fact>
    Public Sub SingleViewJoinsItsTablesWithAFilter()
        LoginSa()
        Dim w As New frmViewWizard
        w.Statement = ""
        w.Show()
        Try
            ' in single-view mode a field is picked by a double click on it
            Dim a01 As TreeNode = w.tvStructItem.Nodes(0)
            a01.Expand()
            For Each f As TreeNode In a01.Nodes
                w.tvStructItem.SelectedNode = f
                Invoke(w, "tvStructItem_DoubleClick", Nothing, EventArgs.Empty)
            Next
            Dim a02 As TreeNode = w.tvStructItem.Nodes(1)
            a02.Expand()
            w.tvStructItem.SelectedNode = a02.Nodes(0)
            Invoke(w, "tvStructItem_DoubleClick", Nothing, EventArgs.Empty)
            Invoke(w, "linkNext_LinkClicked", Nothing, Nothing)
            Invoke(w, "linkFinish_LinkClicked", Nothing, Nothing)
            Dim sql As String = CStr(Sqls(w.Statement).Rows(0)("sql"))
            Assert.Contains("A02.A0201", sql)
            Assert.Contains("join A02", sql)
            Assert.NotNull(cBase.GetDataset(sql))
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ViewSavedAfterAnotherKeepsTheOthersBody()
        LoginSa()
        Dim bodyA As String = MultiTableViewXml()
        Dim bodyB As String = MultiTableViewXml(True)
        Dim opt As New frmOptions
        opt.Show()
        Try
            Dim dt As DataTable = CType(Field(opt, "dtViewManager"), DataTable)
            Dim a As DataRow = dt.NewRow
            a("name") = "ViewA" : a("collect") = "人员视图" : a("isstop") = False : a("body") = bodyA
            dt.Rows.Add(a)
            Invoke(opt, "SaveViews")
            Dim b As DataRow = dt.NewRow
            b("name") = "ViewB" : b("collect") = "人员视图" : b("isstop") = False : b("body") = bodyB
            dt.Rows.Add(b)
            ' the new view's body cell is edited, then 保存设置 clears and refills the grid
            Dim rowB As Integer = dt.Rows.IndexOf(b)
            Dim col As DataGridColumnStyle = opt.dgViewM.TableStyles(0).GridColumnStyles("body")
            opt.dgViewM.CurrentCell = New DataGridCell(rowB, opt.dgViewM.TableStyles(0).GridColumnStyles.IndexOf(col))
            opt.dgViewM.BeginEdit(col, rowB)
            Invoke(opt, "SaveViews")
            ' Mono's grid then commits the body cell of the first row
            Dim cm As CurrencyManager = CType(opt.BindingContext(dt), CurrencyManager)
            col.GetType().GetMethod("Commit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(col, New Object() {cm, 0})
            Using boxes As New MessageBoxWatcher
                Invoke(opt, "SaveViews")
            End Using
            Assert.Equal(bodyA, CStr(Scalar("select body from views where name=@p0", "ViewA")))
            Assert.Equal(bodyA, CStr(dt.Select("name='ViewA'")(0)("body")))
        Finally
            opt.Close()
        End Try
    End Sub
End Class
