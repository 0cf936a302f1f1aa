Public Class StatisticsTests
    ''' <summary>The figures of a simple statistic, as frmCalcuResult shows them, by item name.</summary>
    Private Shared Function Figures(ByVal calcutype As String, ByVal includesub As Boolean, ByVal where As String, ByVal ParamArray cases() As Object) As Dictionary(Of String, Double)
        Return Figures("A01.A0104", calcutype, includesub, where, cases, False)
    End Function

    Private Shared Function Figures(ByVal groupby As String, ByVal calcutype As String, ByVal includesub As Boolean, ByVal where As String, ByVal cases() As Object, ByVal history As Boolean) As Dictionary(Of String, Double)
        Dim ds As New DataSet
        ds.ReadXml(New IO.StringReader(mdlPublic.CalculationTemplate))
        ds.Tables("case").Clear()
        Dim p As DataRow = ds.Tables("param").Rows(0)
        p("unittype") = 904 : p("groupbyitem") = groupby : p("calcuitem") = "A02.A0204" : p("calcutype") = calcutype
        p("includesub") = includesub.ToString : p("includehistory") = history.ToString : p("where") = where
        For Each c As Object In cases
            ds.Tables("case").Rows.Add(c.ToString, "")
        Next
        Dim f As New frmCalcuResult(True, p, ds.Tables("case"))
        Dim res As New Dictionary(Of String, Double)
        For Each r As DataRow In CType(f.dg.DataSource, DataTable).Rows
            res(CStr(r("cname"))) = If(IsDBNull(r("calcudata")), 0, CDbl(r("calcudata")))
        Next
        Return res
    End Function

    Private Shared Sub Person(ByVal dept As Integer, ByVal ParamArray pay() As Double)
        Person(dept, "Acme", pay)
    End Sub

    Private Shared Sub Person(ByVal dept As Integer, ByVal firm As String, ByVal pay() As Double)
        cBase.ExecuteNonQuery("insert A01 (status, A0101, A0104) values (1, 'S', " & dept & ")")
        Dim id As Integer = CInt(Scalar("select max(id) from A01"))
        For i As Integer = 0 To pay.Length - 1
            ' the current record of a sub-table has status 1
            cBase.ExecuteNonQuery("insert A02 (pid, status, A0201, A0204) values (" & id & ", " & (i + 1) & ", '" & firm & "', " & pay(i) & ")")
        Next
    End Sub

    <Fact>
    Public Sub SimpleStatisticByDepartment()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Person(4, 100, 999)
        Person(4, 300)
        Person(5, "Bolt", New Double() {50})
        cBase.GetCodeItemDataRows(1155)

        Dim sum = Figures("sum", False, "", 4, 5)
        Assert.Equal(400, sum("0101 人事部"))
        Assert.Equal(50, sum("0102 财务部"))
        Assert.Equal(200, Figures("avg", False, "", 4)("0101 人事部"))
        Assert.Equal(300, Figures("max", False, "", 4)("0101 人事部"))
        Assert.Equal(100, Figures("min", False, "", 4)("0101 人事部"))
        Assert.Equal(2, Figures("count", False, "", 4)("0101 人事部"))
        ' 包含下级数据 rolls the departments up into the company
        Assert.Equal(450, Figures("sum", True, "", 3)("01 总公司"))
        ' 包含历史记录 counts the earlier records of a sub-table too
        Assert.Equal(1399, Figures("A01.A0104", "sum", False, "", New Object() {4}, True)("0101 人事部"))
        ' a filter on the table of a sub-table grouping joins that table once
        Dim cond As String = "<conditions><condition><lbracket /><fname>A02.A0204</fname><operand>&gt;</operand><val>60</val><rbracket /><combine>and</combine><joinfield /><depict /></condition></conditions>"
        Dim byFirm = Figures("A02.A0201", "count", False, cond, New Object() {"Acme", "Bolt"}, False)
        Assert.Equal(2, byFirm("Acme"))
        Assert.Equal(0, byFirm("Bolt"))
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

    <Fact>
    Public Sub ChartAndExportOfAResultTableGoToExcel()
        Dim dt As New DataTable
        dt.Columns.Add("cname") : dt.Columns.Add("calcudata", GetType(Double))
        dt.Rows.Add("0101 人事部", 400) : dt.Rows.Add("0102 财务部", 50)
        Dim before As New HashSet(Of String)(IO.Directory.GetFiles(IO.Path.GetTempPath(), "excel-*.txt"))
        Using w As New MessageBoxWatcher
            Dim ex As New clsExcel(dt)
            ex.DisplayChart()
            ex.Export2Excel_SingleTable()
            Assert.Empty(w.Texts)
        End Using
        Dim written = IO.Directory.GetFiles(IO.Path.GetTempPath(), "excel-*.txt").Where(Function(f) Not before.Contains(f)).ToList()
        Assert.Equal(2, written.Count)
        For Each f As String In written
            Assert.Equal(New String() {"cname" & vbTab & "calcudata", "0101 人事部" & vbTab & "400", "0102 财务部" & vbTab & "50"}, IO.File.ReadAllLines(f))
            IO.File.Delete(f)
        Next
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
