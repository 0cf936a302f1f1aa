''' <summary>
''' Drives the condition forms against the database after logging in. The first test inserts two A01
''' rows and builds a simple query through the main view's menu. It checks that the query filters,
''' then saves the condition under a name, reopens it from its XML and deletes one of two saved
''' conditions from the tree. The second test edits conditions inside frmCondition and checks which
''' row each change lands in, and which values, brackets and combine words survive. Dialogs is given
''' an action together with a handler per expected form type, and Invoke and Field reach private
''' members by name.
''' </summary>
Public Class ConditionTests
    <Fact>
    Public Sub ConditionIsBuiltSavedByNameAndFilters()
        LoginSa()
        ' Cond has A0106 = 7 and Other has A0106 = 2, so the filter A0106 > 5 must keep Cond and
        ' drop Other.
        Exec("insert A01 (status, A0101, A0106) values (1, @p0, @p1), (1, @p2, @p3)", "Cond", 7, "Other", 2)
        Dim frm As frmMasterUI = DataTests.OpenView(ViewTests.MultiTableViewXml())
        Try
            ' 查询 › 简单查询: 工龄 > 5
            Dialogs(Sub() Invoke(frm, "mnuSearch1_Click", Nothing, EventArgs.Empty),
                    [On](Of frmCondition)(Sub(c)
                                              c.tvStructItem.SelectedNode = FindNode(c.tvStructItem.Nodes, "A0106")
                                              c.cbOperand.SelectedValue = ">"
                                              c.txtVal1.Text = "5"
                                              ' Press clicks toolbar button 23 on the filled
                                              ' condition form to apply it.
                                              Press(c, c.ToolBar1, 23)
                                          End Sub))
            Dim names = CType(Field(frm, "dvMaster"), DataView).Cast(Of DataRowView).Select(Function(r) GetText(r("A0101"))).ToList()
            Assert.Contains("Cond", names)
            Assert.DoesNotContain("Other", names)
            ' The applied condition's XML is kept to save, compare and reopen below.
            Dim xml As String = CStr(Field(frm, "ConditionXml"))

            ' saved under a name: the name comes back, so 保存 again saves in place
            Dim cm As New frmConditionM(904)
            cm.Text = "保存条件"
            cm.strXml = xml
            cm.tv.SelectedNode = cm.tv.Nodes(0)
            cm.txtName.Text = "seniors"
            Invoke(cm, "bSave_Click", Nothing, EventArgs.Empty)
            ' After the save, ConditionName holds the name and the stored body equals the applied
            ' XML.
            Assert.Equal("seniors", cm.ConditionName)
            Assert.Equal(xml, CStr(Scalar("select body from conditions where name=@p0", "seniors")))

            ' reopened, it fills the form again
            Dim again As New frmCondition(xml, 904, 836, True)
            ' Reopened from the XML, the first condition row names its field with its table, as
            ' A01.A0106.
            Assert.Equal("A01.A0106", CStr(again.GetConditionDataSet().Tables("condition").Rows(0)("fname")))

            ' 删除 from the right-click menu takes the condition clicked, not the name typed
            cm.tv.SelectedNode = cm.tv.Nodes(0)
            cm.txtName.Text = "juniors"
            Invoke(cm, "bSave_Click", Nothing, EventArgs.Empty)
            ' The seniors node is selected while txtName still says juniors, so the delete must
            ' take the node that was clicked.
            cm.tv.SelectedNode = cm.tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "seniors")
            ' The confirmation box is matched by its internal form type and answered by clicking
            ' its accept button.
            Dim ok = Tuple.Create(GetType(MessageBox).GetNestedType("MessageBoxForm", Reflection.BindingFlags.NonPublic),
                                  New Action(Of Form)(Sub(box) CType(box.AcceptButton, Button).PerformClick()))
            Dialogs(Sub() Invoke(cm, "mnuDelete_Click", Nothing, EventArgs.Empty), ok)
            Assert.Equal(0, CInt(Scalar("select count(*) from conditions where name=@p0", "seniors")))
            Assert.Equal(1, CInt(Scalar("select count(*) from conditions where name=@p0", "juniors")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EditedConditionsKeepTheirOwnValuesBracketsAndRows()
        LoginSa()
        Dim c As New frmCondition("", 904, 836, True)
        c.Show()
        Try
            ' The condition rows live in the table behind the private dvCondition view.
            Dim rows As DataTable = CType(Field(c, "dvCondition"), DataView).Table
            ' 工龄 介于 1 and 3, then 大于 5 before it is kept: one value. Another field keeps it.
            Dim pickField = Sub(name As String) c.tvStructItem.SelectedNode = FindNode(c.tvStructItem.Nodes, name)
            pickField("A0106")
            c.cbOperand.SelectedValue = " BETWEEN "
            c.txtVal1.Text = "1"
            c.txtVal2.Text = "3"
            ' Switching to > before the condition is kept turns it into a one-value condition, so
            ' the second value 3 is no longer used.
            c.cbOperand.SelectedValue = ">"
            c.txtVal1.Text = "5"
            pickField("A0105")
            ' Picking another field commits the pending condition as row 0 with val 5.
            Assert.Equal("5", CStr(rows.Rows(0)("val")))

            ' brackets and OR set in the grid stay when the condition's value is changed
            rows.Rows(0)("lbracket") = "(" : rows.Rows(0)("rbracket") = ")" : rows.Rows(0)("combine") = "OR"
            Dim pickRow = Sub()
                              ' Setting the grid's row and raising its click loads that condition
                              ' back into the editors.
                              c.dgConditions.CurrentRowIndex = 0
                              Invoke(c, "dgConditions_Click", Nothing, EventArgs.Empty)
                          End Sub
            pickRow()
            c.txtVal1.Text = "6"
            pickField("A0105")
            ' Editing the loaded condition updates row 0 in place instead of adding a row.
            Assert.Equal(1, rows.Rows.Count)
            Assert.Equal("6", CStr(rows.Rows(0)("val")))
            Assert.Equal("(|)|OR", String.Join("|", rows.Rows(0)("lbracket"), rows.Rows(0)("rbracket"), rows.Rows(0)("combine")))

            ' a condition picked in the grid, then another field with its value: a new condition
            pickRow()
            pickField("A0105")
            c.cbOperand.SelectedValue = "="
            c.txtVal1.Text = "100"
            ' SaveChangesToXml(False) commits the pending A0105 = 100 as a second row, and row 0
            ' still holds A01.A0106.
            Invoke(c, "SaveChangesToXml", False)
            Assert.Equal("A01.A0106|A01.A0105", String.Join("|", rows.Rows.Cast(Of DataRow).Select(Function(r) r("fname"))))
        Finally
            c.Close()
        End Try
    End Sub
End Class
