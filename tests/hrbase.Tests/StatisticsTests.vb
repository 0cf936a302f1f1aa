Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

Public Class StatisticsTests
    ''' <summary>A node of a tree by its text, at any level.</summary>
    Private Shared Function NodeByText(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = text Then Return n
            Dim found As TreeNode = NodeByText(n.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 简单统计 by 部门 over 工作经历's 工资, set in frmCalculation: the departments ticked, 筛选
    ''' with 工资 above a floor when one is given; 统计 shows frmCalcuResult, whose table comes back.
    ''' </summary>
    Private Shared Function Result(ByVal calcutype As String, ByVal includesub As Boolean, ByVal floor As String, ByVal ParamArray depts() As String) As DataTable
        Dim f As New frmCalculation
        f.Show()
        Dim table As DataTable = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each c As frmCondition In Application.OpenForms.OfType(Of frmCondition)().ToList()
                                     c.tvStructItem.SelectedNode = FindNode(c.tvStructItem.Nodes, "A0204")
                                     c.cbOperand.SelectedValue = ">"
                                     c.txtVal1.Text = floor
                                     Invoke(c, "ToolBar1_ButtonClick", c.ToolBar1, New ToolBarButtonClickEventArgs(c.ToolBar1.Buttons.Cast(Of ToolBarButton).First(Function(b) b.ImageIndex = 23)))
                                 Next
                                 For Each r As frmCalcuResult In Application.OpenForms.OfType(Of frmCalcuResult)().ToList()
                                     table = CType(r.dg.DataSource, DataTable)
                                     r.Close()
                                 Next
                             End Sub
        tmr.Start()
        Try
            f.cbCalcuType.SelectedIndex = mdlPublic.CalcuTypeIndex(calcutype)
            If calcutype <> "count" Then f.tvCalcuItem.SelectedNode = FindNode(f.tvCalcuItem.Nodes, "A0204")
            f.tvStructItem.SelectedNode = FindNode(f.tvStructItem.Nodes, "A0104")
            f.cbKeepTreeLevel.SelectedIndex = f.cbKeepTreeLevel.Items.Count - 1
            f.chkincludesub.Checked = includesub
            For Each d As String In depts
                NodeByText(f.tvGroupbyItem.Nodes, d).Checked = True
            Next
            If floor <> "" Then Click(f, 26)
            Click(f, 36)
            Return table
        Finally
            tmr.Dispose()
            f.Close()
        End Try
    End Function

    Private Shared Sub Click(ByVal f As frmCalculation, ByVal image As Integer)
        Invoke(f, "ToolBar1_ButtonClick", f.ToolBar1, New ToolBarButtonClickEventArgs(f.ToolBar1.Buttons.Cast(Of ToolBarButton).First(Function(b) b.ImageIndex = image)))
    End Sub

    ''' <summary>The figures of a result table by item name.</summary>
    Private Shared Function Figures(ByVal table As DataTable) As Dictionary(Of String, Double)
        Return table.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("cname")), Function(r) If(IsDBNull(r("calcudata")), 0, CDbl(r("calcudata"))))
    End Function

    ''' <summary>A person of a department (Nothing: none) whose current 工作经历 record has the pay.</summary>
    Private Shared Sub Person(ByVal dept As Object, ByVal ParamArray pay() As Double)
        SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.Text, "insert A01 (status, A0101, A0104) values (1, 'S', @dept)", New SqlParameter("@dept", If(dept, DBNull.Value)))
        Dim id As Integer = CInt(Scalar("select max(id) from A01"))
        For i As Integer = 0 To pay.Length - 1
            ' the current record of a sub-table has status 1
            SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.Text, "insert A02 (pid, status, A0201, A0204) values (@pid, @status, 'Acme', @pay)",
                New SqlParameter("@pid", id), New SqlParameter("@status", i + 1), New SqlParameter("@pay", pay(i)))
        Next
    End Sub

    <Fact>
    Public Sub SimpleStatisticByDepartment()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Person(4, 100, 999)
        Person(4, 300)
        Person(5, 50)

        Dim sum = Figures(Result("sum", False, "", "人事部", "财务部"))
        Assert.Equal(400, sum("0101 人事部"))
        Assert.Equal(50, sum("0102 财务部"))
        Assert.Equal(2, Figures(Result("count", False, "", "人事部"))("0101 人事部"))
        ' 包含下级数据 rolls the departments up into the company
        Assert.Equal(450, Figures(Result("sum", True, "", "总公司"))("01 总公司"))
    End Sub

    <Fact>
    Public Sub AverageRolledUpOverPeopleWithAPersonWithoutDepartment()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Person(4, 3000) : Person(4, 4000)
        Person(5, 5000) : Person(5, 2500)
        Person(3, 6000)
        Person(Nothing, 1000)

        Dim table As DataTable = Result("avg", True, "", "总公司")
        Assert.Equal(4100, Figures(table)("01 总公司"))
        Assert.Equal(4500, Figures(Result("avg", True, "2600", "总公司"))("01 总公司"))

        ' 图形: the chart's sheet holds the names, then the figures, under the grid's captions
        Dim before As New HashSet(Of String)(IO.Directory.GetFiles(IO.Path.GetTempPath(), "excel-*.txt"))
        Using w As New MessageBoxWatcher
            Dim ex As New clsExcel(table)
            ex.DisplayChart()
            Assert.Empty(w.Texts)
        End Using
        Dim written As String = IO.Directory.GetFiles(IO.Path.GetTempPath(), "excel-*.txt").Single(Function(f) Not before.Contains(f))
        Assert.Equal(New String() {"项目" & vbTab & "统计数据", "01 总公司" & vbTab & "4100"}, IO.File.ReadAllLines(written))
        IO.File.Delete(written)
    End Sub

    <Fact>
    Public Sub TemplateIsSavedOpenedAndACancelledOpenOpensNothing()
        LoginSa()
        Dim body As String = mdlPublic.CalculationTemplate
        Dim save As New frmCalculationM(1)
        save.Text = "保存统计模板"
        save.strXml = body
        save.tv.SelectedNode = save.tv.Nodes(0)
        save.txtName.Text = "by department"
        Invoke(save, "bSave_Click", Nothing, EventArgs.Empty)
        Assert.Equal("by department", save.CalcuTemplateName)

        ' one dialog serves every open, as in 简单统计
        Dim open As New frmCalculationM(1)
        open.Text = "打开统计模板"
        WhileShown(open, "bOpen_Click")
        Assert.Equal("by department", open.CalcuTemplateName)
        Assert.Equal(body, open.strXml)

        ' opened again and cancelled, it gives nothing to open
        WhileShown(open, "bCancel_Click")
        Assert.Equal("", open.CalcuTemplateName)
        Assert.Equal("", open.strXml)
    End Sub

    ''' <summary>Shows the dialog, picks the template and presses the button while it is shown.</summary>
    Private Shared Sub WhileShown(ByVal dlg As frmCalculationM, ByVal button As String)
        Dim t As New Timer
        t.Interval = 100
        AddHandler t.Tick, Sub()
                               t.Stop()
                               dlg.tv.SelectedNode = FindTemplate(dlg.tv.Nodes, "by department")
                               Invoke(dlg, button, Nothing, EventArgs.Empty)
                           End Sub
        t.Start()
        dlg.ShowDialog()
    End Sub

    Private Shared Function FindTemplate(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
        Return nodes.Cast(Of TreeNode).SelectMany(Function(c) c.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = name)
    End Function

    Private Shared Function Dept(ByVal id As Integer) As String
        Return "<conditions><condition><lbracket /><fname>A01.A0104</fname><operand>=</operand><val>" & id & "</val><rbracket /><combine>AND</combine><joinfield /><depict /></condition></conditions>"
    End Function

    <Fact>
    Public Sub CrossTableOfFiguresByDepartment()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Person(4, 100, 999)
        Person(4, 300)
        Person(5, 50)

        Dim ds As DataSet = CrossTemplate(1)
        Dim conds As DataTable = ds.Tables("cond")
        ' rows: the figures; columns: the departments
        conds.Rows.Add("0", "1", "", "人数", "", "", "", "0", "", "")
        conds.Rows.Add("1", "1", "", "工资合计", "", "", "", "1", "A02.A0204", "")
        conds.Rows.Add("0", "2", "", "人事部", "", "", Dept(4), "0", "", "")
        conds.Rows.Add("1", "2", "", "财务部", "", "", Dept(5), "0", "", "")
        Dim table As DataTable = CrossTable(ds)
        Dim count As DataRow = table.Select("项目='人数'")(0)
        Dim pay As DataRow = table.Select("项目='工资合计'")(0)
        Assert.Equal(2, CInt(count("人事部")))
        Assert.Equal(1, CInt(count("财务部")))
        Assert.Equal(400, CDbl(pay("人事部")))
        Assert.Equal(50, CDbl(pay("财务部")))
    End Sub

    <Fact>
    Public Sub WizardRowsWithSubLevelsRollTheDepartmentsUp()
        LoginSa()
        cBase.ExecuteNonQuery("delete A01")
        Person(4)
        Person(5)
        Dim ds As DataSet = CrossTemplate(0)
        Dim conds As DataTable = ds.Tables("cond")
        conds.Rows.Add("0", "2", "", "人数", "", "", "", "0", "", "")

        ' 向导 of the row conditions: 部门 at its first level, 包含下级数据
        Dim wizard As New frmCalculation(904, False, conds, 1)
        wizard.Show()
        wizard.tvStructItem.SelectedNode = FindNode(wizard.tvStructItem.Nodes, "A0104")
        wizard.chkincludesub.Checked = True
        wizard.tvGroupbyItem.Nodes(0).Checked = True
        Invoke(wizard, "ToolBar2_ButtonClick", wizard.ToolBar2, New ToolBarButtonClickEventArgs(wizard.ToolBar2.Buttons(0)))
        wizard.Close()
        Dim row As DataRow = conds.Select("condtype=1")(0)
        Assert.Equal("部门 等于(包含下级) 总公司", CStr(row("depict")))
        row("order") = 0

        Assert.Equal(2, CInt(CrossTable(ds).Select("项目='总公司'")(0)("人数")))
    End Sub

    ''' <summary>An empty cross statistic of unit type A whose figures are defined on rows (1) or columns (0).</summary>
    Private Shared Function CrossTemplate(ByVal stattypeonrow As Integer) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(New IO.StringReader(mdlPublic.StatisticTemplate))
        ds.Tables("cond").Clear()
        ds.Tables("param").Rows(0)("unittype") = 904 : ds.Tables("param").Rows(0)("stattypeonrow") = stattypeonrow : ds.Tables("param").Rows(0)("where") = ""
        Return ds
    End Function

    ''' <summary>The table 综合统计 fills from a statistic's definition.</summary>
    Private Shared Function CrossTable(ByVal ds As DataSet) As DataTable
        Dim sw As New IO.StringWriter
        ds.WriteXml(sw)
        Dim frm As New frmStatistic
        frm.StatXmlString = sw.ToString
        Invoke(frm, "StatisticByConds")
        Return CType(frm.dg.DataSource, DataTable)
    End Function
End Class
