Public Class ConditionTests
    <Fact>
    Public Sub ConditionIsBuiltSavedByNameAndFilters()
        LoginSa()
        Exec("insert A01 (status, A0101, A0106) values (1, @p0, @p1), (1, @p2, @p3)", "Cond", 7, "Other", 2)
        Dim frm As frmMasterUI = DataTests.OpenView(ViewTests.MultiTableViewXml())
        Try
            ' 查询 › 简单查询: 工龄 > 5
            Dialogs(Sub() Invoke(frm, "mnuSearch1_Click", Nothing, EventArgs.Empty),
                    [On](Of frmCondition)(Sub(c)
                                              c.tvStructItem.SelectedNode = FindNode(c.tvStructItem.Nodes, "A0106")
                                              c.cbOperand.SelectedValue = ">"
                                              c.txtVal1.Text = "5"
                                              Press(c, c.ToolBar1, 23)
                                          End Sub))
            Dim names = CType(Field(frm, "dvMaster"), DataView).Cast(Of DataRowView).Select(Function(r) GetText(r("A0101"))).ToList()
            Assert.Contains("Cond", names)
            Assert.DoesNotContain("Other", names)
            Dim xml As String = CStr(Field(frm, "ConditionXml"))

            ' saved under a name: the name comes back, so 保存 again saves in place
            Dim cm As New frmConditionM(904)
            cm.Text = "保存条件"
            cm.strXml = xml
            cm.tv.SelectedNode = cm.tv.Nodes(0)
            cm.txtName.Text = "seniors"
            Invoke(cm, "bSave_Click", Nothing, EventArgs.Empty)
            Assert.Equal("seniors", cm.ConditionName)
            Assert.Equal(xml, CStr(Scalar("select body from conditions where name=@p0", "seniors")))

            ' reopened, it fills the form again
            Dim again As New frmCondition(xml, 904, 836, True)
            Assert.Equal("A01.A0106", CStr(again.GetConditionDataSet().Tables("condition").Rows(0)("fname")))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
