''' <summary>
''' Drives the two statistics forms against seeded people. Person inserts an A01 row and its A02 pay
''' records; Result sets up 简单统计 in frmCalculation and returns the table frmCalcuResult shows;
''' Figures maps that table's item names to numbers. Define and CrossTable fill and run 综合统计 in
''' frmStatistic. Dialogs gets the action that opens a modal form and handlers listed in the order
''' the forms are expected to appear. Department codes 4 and 5 come out as 0101 人事部 and 0102 财务部
''' under 01 总公司.
''' </summary>
Public Class StatisticsTests
    ''' <summary>A node of a tree by its text, at any level.</summary>
    Private Shared Function NodeByText(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        ' Depth first: a node is compared before its children, the first match wins, and Nothing
        ' comes back when no node has the text.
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
        Try
            ' CalcuTypeIndex turns "sum", "count" or "avg" into the combo's index.
            f.cbCalcuType.SelectedIndex = mdlPublic.CalcuTypeIndex(calcutype)
            ' A count needs no item to add up, so only the other types pick A0204.
            If calcutype <> "count" Then f.tvCalcuItem.SelectedNode = FindNode(f.tvCalcuItem.Nodes, "A0204")
            f.tvStructItem.SelectedNode = FindNode(f.tvStructItem.Nodes, "A0104")
            ' The last entry of the level list is chosen.
            f.cbKeepTreeLevel.SelectedIndex = f.cbKeepTreeLevel.Items.Count - 1
            f.chkincludesub.Checked = includesub
            For Each d As String In depts
                ' A department missing from the tree gives Nothing here and fails with
                ' NullReferenceException.
                NodeByText(f.tvGroupbyItem.Nodes, d).Checked = True
            Next
            ' An empty floor skips the condition; otherwise the condition is A0204 > floor.
            If floor <> "" Then
                Dialogs(Sub() Press(f, f.ToolBar1, 26), [On](Of frmCondition)(Sub(c)
                                                                                c.tvStructItem.SelectedNode = FindNode(c.tvStructItem.Nodes, "A0204")
                                                                                c.cbOperand.SelectedValue = ">"
                                                                                c.txtVal1.Text = floor
                                                                                Press(c, c.ToolBar1, 23)
                                                                            End Sub))
            End If
            Dim table As DataTable = Nothing
            Dialogs(Sub() Press(f, f.ToolBar1, 36), [On](Of frmCalcuResult)(Sub(r)
                                                                              ' The table is taken before the result form is
                                                                              ' closed.
                                                                              table = CType(r.dg.DataSource, DataTable)
                                                                              r.Close()
                                                                          End Sub))
            Return table
        Finally
            f.Close()
        End Try
    End Function

    ''' <summary>The figures of a result table by item name.</summary>
    Private Shared Function Figures(ByVal table As DataTable) As Dictionary(Of String, Double)
        ' A DBNull figure counts as 0, e.g. for a group with no matching pay.
        Return table.Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("cname")), Function(r) If(IsDBNull(r("calcudata")), 0, CDbl(r("calcudata"))))
    End Function

    ''' <summary>A person of a department (Nothing: none) whose current 工作经历 record has the pay.</summary>
    Private Shared Sub Person(ByVal dept As Object, ByVal ParamArray pay() As Double)
        ' dept Nothing leaves the person without a department.
        Exec("insert A01 (status, A0101, A0104) values (1, 'S', @p0)", dept)
        Dim id As Integer = CInt(Scalar("select max(id) from A01"))
        ' The first pay gets status 1 and later ones 2, 3 and on, so Person(4, 100, 999) has a
        ' current pay of 100 and 999 in an older record.
        For i As Integer = 0 To pay.Length - 1
            ' the current record of a sub-table has status 1
            Exec("insert A02 (pid, status, A0201, A0204) values (@p0, @p1, 'Acme', @p2)", id, i + 1, pay(i))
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

        ' 人事部 adds its current pays 100 + 300 = 400 (999 is not current); 财务部 has 50.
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
        ' Current pays 3000 and 4000 in 4, 5000 and 2500 in 5, 6000 in 3, 1000 with no department.
        Person(4, 3000) : Person(4, 4000)
        Person(5, 5000) : Person(5, 2500)
        Person(3, 6000)
        Person(Nothing, 1000)

        Dim table As DataTable = Result("avg", True, "", "总公司")
        ' 4100 = (3000 + 4000 + 5000 + 2500 + 6000) / 5, so the person without a department is
        ' left out.
        Assert.Equal(4100, Figures(table)("01 总公司"))
        ' Above 2600: (3000 + 4000 + 5000 + 6000) / 4 = 4500.
        Assert.Equal(4500, Figures(Result("avg", True, "2600", "总公司"))("01 总公司"))

        ' 图形: the chart's sheet holds the names, then the figures, under the grid's captions
        Dim before As New HashSet(Of String)(IO.Directory.GetFiles(IO.Path.GetTempPath(), "excel-*.txt"))
        Using w As New MessageBoxWatcher
            Dim ex As New clsExcel(table)
            ex.DisplayChart()
            Assert.Empty(w.Texts)
        End Using
        ' Single requires exactly one new excel-*.txt file.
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
        ' The first tree node is the folder the template is saved under.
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

    <Fact>
    Public Sub ATemplateDialogClosedWithoutOpeningOrSavingChangesNothing()
        LoginSa()
        Dim f As New frmCalculation
        f.Show()
        Try
            Dim setUp = Sub()
                            f.tvStructItem.SelectedNode = FindNode(f.tvStructItem.Nodes, "A0104")
                            f.cbKeepTreeLevel.SelectedIndex = f.cbKeepTreeLevel.Items.Count - 1
                            NodeByText(f.tvGroupbyItem.Nodes, "人事部").Checked = True
                        End Sub
            ' The handler closes the dialog without pressing any of its buttons.
            Dim closeBox = [On](Of frmCalculationM)(Sub(d) d.Close())
            setUp()
            ' 另存 under a name titles the form with it
            Dialogs(Sub() Press(f, f.ToolBar1, 22), [On](Of frmCalculationM)(Sub(d)
                                                                                d.tv.SelectedNode = d.tv.Nodes(0)
                                                                                d.txtName.Text = "kept"
                                                                                Invoke(d, "bSave_Click", Nothing, EventArgs.Empty)
                                                                                d.Close()
                                                                            End Sub))
            Assert.Equal("简单统计 - kept", f.Text)
            ' The saved body is kept to check that the later closed dialogs leave it unchanged.
            Dim body As String = CStr(Scalar("select body from calculations where name=@p0", "kept"))

            ' 打开 closed by its close box reloads nothing over a change
            f.chkincludesub.Checked = True
            Dialogs(Sub() Press(f, f.ToolBar1, 1), closeBox)
            Assert.True(f.chkincludesub.Checked)

            ' after 新建, 另存 and 保存 closed without saving leave the form without a template, so the
            ' next 保存 asks for a name again and "kept" stays as it was
            Press(f, f.ToolBar1, 39)
            setUp()
            Dialogs(Sub() Press(f, f.ToolBar1, 22), closeBox)
            Assert.Equal("简单统计", f.Text)
            Dialogs(Sub() Press(f, f.ToolBar1, 2), closeBox)
            Assert.Equal("简单统计", f.Text)
            Dialogs(Sub() Press(f, f.ToolBar1, 2), closeBox)
            ' The second 保存 also asked for a name, and closing it left the stored body as saved.
            Assert.Equal(body, CStr(Scalar("select body from calculations where name=@p0", "kept")))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Shows the dialog, picks the template and presses the button while it is shown.</summary>
    Private Shared Sub WhileShown(ByVal dlg As frmCalculationM, ByVal button As String)
        Dialogs(Sub() dlg.ShowDialog(), [On](Of frmCalculationM)(Sub(d)
                                                                    d.tv.SelectedNode = FindTemplate(d.tv.Nodes, "by department")
                                                                    Invoke(d, button, Nothing, EventArgs.Empty)
                                                                End Sub))
    End Sub

    Private Shared Function FindTemplate(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
        ' Only second-level nodes are searched, the templates under each top node; First throws if
        ' the name is missing.
        Return nodes.Cast(Of TreeNode).SelectMany(Function(c) c.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = name)
    End Function

    ''' <summary>
    ''' 行定义 (37) or 列定义 (38) of 综合统计, answered in frmStatCond: each item is 新增 with its
    ''' name and figure (0 count, 1 sum over 工资) and, given a department, the condition 部门 =
    ''' that department (its code) built in frmCondition; then 确定.
    ''' </summary>
    Private Shared Sub Define(ByVal stat As frmStatistic, ByVal button As Integer, ByVal ParamArray items As Object()())
        Dim steps As New List(Of Tuple(Of Type, Action(Of Form)))
        For Each item As Object() In items
            ' Each item is {name, figure type, department code}, the code empty for no condition.
            Dim name As String = CStr(item(0)), stattype As Integer = CInt(item(1)), dept As String = CStr(item(2))
            ' One frmStatCond handler per item, one frmCondition handler after it when the item
            ' has a department, and a last frmStatCond handler, in the order the forms are
            ' expected to appear.
            steps.Add([On](Of frmStatCond)(Sub(s)
                                               Press(s, s.ToolBar1, 0)
                                               s.txtcname.Text = name
                                               ' WriteValue pushes each value into the bound row at
                                               ' once.
                                               s.txtcname.DataBindings(0).WriteValue()
                                               s.cbStatType.SelectedIndex = stattype
                                               s.cbStatType.DataBindings(0).WriteValue()
                                               ' Type 0 counts people, so only a sum picks the pay
                                               ' field A0204.
                                               If stattype > 0 Then
                                                   s.tvStatItem.SelectedNode = FindNode(s.tvStatItem.Nodes, "A0204")
                                                   s.tvStatItem.DataBindings(0).WriteValue()
                                               End If
                                               If dept <> "" Then s.btnCondition.PerformClick()
                                           End Sub))
            If dept <> "" Then steps.Add([On](Of frmCondition)(Sub(c)
                                                                   c.tvStructItem.SelectedNode = FindNode(c.tvStructItem.Nodes, "A0104")
                                                                   c.cbOperand.SelectedValue = "="
                                                                   ' The tree is expanded before the department node is
                                                                   ' looked up and set.
                                                                   c.tvbVal.tv.ExpandAll()
                                                                   Invoke(c.tvbVal, "SetTextBoxValue", FindNode(c.tvbVal.tv.Nodes, dept))
                                                                   Press(c, c.ToolBar1, 23)
                                                               End Sub))
        Next
        steps.Add([On](Of frmStatCond)(Sub(s) Press(s, s.ToolBar1, 23)))
        Dialogs(Sub() Press(stat, stat.ToolBar1, button), steps.ToArray())
    End Sub

    ''' <summary>The table 统计 fills in frmStatistic.</summary>
    Private Shared Function CrossTable(ByVal stat As frmStatistic) As DataTable
        Press(stat, stat.ToolBar1, 36)
        Return CType(stat.dg.DataSource, DataTable)
    End Function

    <Fact>
    Public Sub CrossTableOfFiguresByDepartment()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Person(4, 100, 999)
        Person(4, 300)
        Person(5, 50)

        ' rows: the figures; columns: the departments
        Dim stat As New frmStatistic
        stat.Show()
        ' Figures go on rows and departments on columns.
        stat.rbStatTypeOnRow.Checked = True
        Define(stat, 37, New Object() {"人数", 0, ""}, New Object() {"工资合计", 1, ""})
        Define(stat, 38, New Object() {"人事部", 0, "0101"}, New Object() {"财务部", 0, "0102"})
        Dim table As DataTable = CrossTable(stat)
        stat.Close()
        Dim count As DataRow = table.Select("项目='人数'")(0)
        Dim pay As DataRow = table.Select("项目='工资合计'")(0)
        Assert.Equal(2, CInt(count("人事部")))
        Assert.Equal(1, CInt(count("财务部")))
        ' 人事部 counts 2 people with current pays 100 + 300 = 400; 财务部 counts 1 with 50.
        Assert.Equal(400, CDbl(pay("人事部")))
        Assert.Equal(50, CDbl(pay("财务部")))
    End Sub

    <Fact>
    Public Sub WizardRowsWithSubLevelsRollTheDepartmentsUp()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Person(4)
        Person(5)
        Dim stat As New frmStatistic
        stat.Show()
        stat.rbStatTypeOnCol.Checked = True
        ' 向导 of the row conditions: 部门 at its first level, 包含下级数据
        Dialogs(Sub() Press(stat, stat.ToolBar1, 37),
                [On](Of frmStatCond)(Sub(s) Press(s, s.ToolBar1, 40)),
                [On](Of frmCalculation)(Sub(w)
                                            w.tvStructItem.SelectedNode = FindNode(w.tvStructItem.Nodes, "A0104")
                                            w.chkincludesub.Checked = True
                                            w.tvGroupbyItem.Nodes(0).Checked = True
                                            Press(w, w.ToolBar2, 23)
                                            Press(w, w.ToolBar2, 35)
                                        End Sub),
                [On](Of frmStatCond)(Sub(s)
                                         ' The wizard's first level with sub-levels turns into
                                         ' this condition on 总公司.
                                         Assert.Equal("部门 等于(包含下级) 总公司", s.txtCondition.Text)
                                         Press(s, s.ToolBar1, 23)
                                     End Sub))
        Define(stat, 38, New Object() {"人数", 0, ""})
        Dim table As DataTable = CrossTable(stat)
        stat.Close()
        ' Both people, in departments 4 and 5, roll up into the single 总公司 row.
        Assert.Equal(2, CInt(table.Select("项目='总公司'")(0)("人数")))
    End Sub
End Class
