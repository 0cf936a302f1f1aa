Imports System.Reflection

Public Class ConditionTests
    <Fact>
    Public Sub ConditionIsBuiltSavedByNameAndFilters()
        LoginSa()
        cBase.ExecuteNonQuery("insert A01 (status, A0101, A0106) values (1, 'Cond', 7)")
        cBase.ExecuteNonQuery("insert A01 (status, A0101, A0106) values (1, 'Other', 2)")
        Dim frm As New frmCondition("", 904, 836, True)
        frm.Show()
        Try
            ' 工龄 > 5
            frm.tvStructItem.SelectedNode = FindNode(frm.tvStructItem.Nodes, "A0106")
            frm.cbOperand.SelectedValue = ">"
            frm.txtVal1.Text = "5"
            Dim xml As String = frm.GetConditionXml()
            Dim cond As DataRow = frm.GetConditionDataSet().Tables("condition").Rows(0)
            Assert.Equal("A01.A0106", CStr(cond("fname")))
            Assert.Equal("5", CStr(cond("val")))
            ' the filter 数据管理 builds from it
            Dim filter As String = Split(CStr(cond("fname")), ".")(1) & cond("operand") & cond("val")
            Dim dt As DataTable = cBase.GetDataset("select * from A01 where A0101 in ('Cond','Other')").Tables(0)
            Assert.Equal("Cond", CStr(dt.Select(filter)(0)("A0101")))
            Assert.Single(dt.Select(filter))

            ' saved under a name: the name comes back, so 保存 again saves in place
            Dim cm As New frmConditionM(904)
            cm.Text = "保存条件"
            cm.strXml = xml
            cm.tv.SelectedNode = cm.tv.Nodes(0)
            cm.txtName.Text = "seniors"
            Invoke(cm, "bSave_Click", Nothing, EventArgs.Empty)
            Assert.Equal("seniors", cm.ConditionName)
            Assert.Equal(xml, CStr(Scalar("select body from conditions where name='seniors'")))

            ' reopened, it fills the form again
            Dim again As New frmCondition(xml, 904, 836, True)
            Assert.Equal("A01.A0106", CStr(again.GetConditionDataSet().Tables("condition").Rows(0)("fname")))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
