' Developer utility form whose buttons call database helpers. They generate procedures, rebuild
' tables from structure items, build SQL through dialogs and run it, grant execute on stored
' procedures, and create random data and sub-records. On load it sets up the custom controls and
' binds the unit-type combo. Choosing a unit type reloads the structure-item tree, and the tree's
' selected node drives the random-value and sub-record buttons. Option Strict Off lets Object
' values such as a node's Tag and the combo's SelectedValue be assigned without explicit casts.
Option Strict Off
Public Class frmTest
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        GenerateProcedure(TextBox1.Text)
    End Sub

    Private Sub frmTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dv As DataView
        Me.PopupFormTextBox1.PopupFormClassName = "hr_base.frmFormula"
        Me.PopupFormTextBox1.ShowModelForm = False
        BlobFileBox1.SetBlobInfo(TableType.tt_Self, "a01", "e0343")
        cBase.InitTreeViewBox(TreeViewBox1, 1, "code;name", "code;name")
        ImageBox1.SetImageInfo(TableType.tt_Self, "a01", "e0342")
        dv = cBase.GetDataView("structitem", True)
        Me.tvStructItem.Init("fname;fcname", "id", dv, "", False, True)
        cbUnitType.DisplayMember = "fcname"
        cbUnitType.ValueMember = "id"
        ' DisplayMember and ValueMember are set before DataSource so the binding uses them from
        ' the start. Assigning DataSource can raise SelectedIndexChanged, so the tree has to be
        ' initialized above first.
        cbUnitType.DataSource = cBase.GetUnitTypeDataTable()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        UpdateAllTableByStructItem()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim frm As frmViewWizard
        frm = New frmViewWizard()
        frm.Statement = ""
        frm.ShowDialog(Me)
        ' Statement is read after the modal dialog closes but before Dispose, so the text the
        ' wizard built is still available.
        TextBox2.Text = frm.Statement
        frm.Dispose()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim frm As frmCondition
        frm = New frmCondition("", Def_UnitTypeID, Def_TableID, True)
        frm.ShowDialog(Me)
        TextBox2.Text = frm.Statement
        frm.Dispose()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim sTriggerText As String = TextBox2.Text
        ' The box's text runs as a raw SQL batch, such as a statement produced by the dialogs
        ' above.
        cBase.ExecuteNonQuery(sTriggerText, CommandType.Text)
    End Sub


    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim rd As DataRow
        Dim dt As DataTable
        ' Type 'P' selects stored procedures, further filtered by category=0.
        dt = cBase.GetDataset("select * from sysobjects where type='P' and category=0", CommandType.Text).Tables(0)
        For Each rd In dt.Rows
            Dim sSql As String
            ' Doubling ']' keeps a name valid inside the brackets, so a]b becomes [a]]b].
            sSql = String.Format("GRANT exec on [{0}] TO public", CStr(rd("name")).Replace("]", "]]"))
            cBase.ExecuteNonQuery(sSql, CommandType.Text)
        Next
    End Sub

    Private Sub cbUnitType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUnitType.SelectedIndexChanged
        tvStructItem.PIDValue = cbUnitType.SelectedValue
        ' The tree is rebuilt with the newly selected unit type's id as its parent value.
        tvStructItem.UpdateTreeView()
        ' A unit type without structure items gives an empty tree, with nothing to select.
        If tvStructItem.Nodes.Count > 0 Then tvStructItem.SelectedNode = tvStructItem.Nodes(0)
    End Sub

    Private Sub btnRandom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRandom.Click
        If tvStructItem.SelectedNode Is Nothing Then Exit Sub
        ' Only child nodes are used, because their Tag holds the field name and PID holds the edit
        ' type passed to the generator.
        If tvStructItem.SelectedNode.Parent Is Nothing Then Exit Sub
        Dim field As String
        Dim pid As mdlConst.EditType

        With CType(tvStructItem.SelectedNode, myTreeNode)
            field = .Tag
            pid = .PID
        End With
        生成测试数据.generaterandvalue(field, pid)
    End Sub

    Private Sub btnRandomName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRandomName.Click
        生成测试数据.generate_a0101()
    End Sub

    Private Sub btnNewSubRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSubRecord.Click
        Dim str As String()
        Dim tablename As String
        If tvStructItem.SelectedNode.Nodes.Count > 0 Then
            ' The table name is the first space-separated token of the node text, so "a01 xxx"
            ' gives "a01".
            str = Split(tvStructItem.SelectedNode.Text, " ")
            tablename = str(0)
            生成测试数据.AddNewSubRecord(tablename)
        End If
    End Sub

    Private Sub btnClearAllSubRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAllSubRecord.Click
        Dim tablename As String
        Dim str As String()
        If tvStructItem.SelectedNode.Nodes.Count > 0 Then
            str = Split(tvStructItem.SelectedNode.Text, " ")
            tablename = str(0)
            ' Every row of the selected node's table is deleted, and the name is bracket-quoted
            ' the same way as the GRANT statement.
            cBase.ExecuteNonQuery("delete from [" & tablename.Replace("]", "]]") & "]", CommandType.Text)
        End If
    End Sub
End Class
