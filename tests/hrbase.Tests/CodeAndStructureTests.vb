Imports System.Reflection

''' <summary>
''' Every test here that touches the database first logs in through LoginSa.
''' </summary>
Public Class CodeAndStructureTests
    <Fact>
    Public Sub CodeClassFieldBecomesACodeItemColumnAndItsProcedures()
        LoginSa()
        Dim xCollect As New CodeCollect
        Dim dt As DataTable = xCollect.GetDv.Table
        Dim cls As DataRow = dt.NewRow
        ' Class rows sit at pid -1, and the query below looks the saved class up by its code and
        ' that pid.
        cls("id") = xCollect.GetMaxID : cls("pid") = -1 : cls("code") = "TC" : cls("name") = "Test class" : cls("istree") = True
        dt.Rows.Add(cls)
        Assert.True(xCollect.Update())
        Dim clsId As Integer = CInt(Scalar("select id from codecollect where code=@p0 and pid=-1", "TC"))

        Dim fld As DataRow = dt.NewRow
        ' A field row's pid is its class id. Saving it must add a column named tcol to codeitem,
        ' which the syscolumns count checks.
        fld("id") = xCollect.GetMaxID : fld("pid") = clsId : fld("code") = "tcol" : fld("name") = "T" : fld("fieldtype") = "整数"
        fld("colorder") = 1 : fld("nullable") = True
        dt.Rows.Add(fld)
        Assert.True(xCollect.Update())
        Assert.Equal(1, CInt(Scalar("select count(*) from syscolumns where id=object_id(@p0) and name=@p1", "codeitem", "tcol")))
        ' After the column is added, codeitem's structure counts as changed until
        ' GenerateProcedure runs. The insert procedure then takes @tcol.
        Assert.True(cBase.GetStructChanged("codeitem"))

        GenerateProcedure("codeitem")
        Assert.False(cBase.GetStructChanged("codeitem"))
        Assert.Contains("@tcol", CStr(Scalar("select text from syscomments where id=object_id(@p0)", "zg_codeitem_insert")))

        ' deleting the field drops its column
        dt.Select("code='tcol'")(0).Delete()
        ' Saving the deletion must drop the column. Regenerating afterwards rebuilds the
        ' procedures without it.
        Assert.True(xCollect.Update())
        Assert.Equal(0, CInt(Scalar("select count(*) from syscolumns where id=object_id(@p0) and name=@p1", "codeitem", "tcol")))
        GenerateProcedure("codeitem")
    End Sub

    <Fact>
    Public Sub ChoicesTypedOnLinesAreSavedOneALine()
        LoginSa()
        Dim frm As New frmCodeCollect
        frm.Show()
        Try
            ' The field is added under the existing class XB through the form's own private menu
            ' handler, called by name.
            frm.tv.SelectedNode = FindNode(frm.tv.Nodes, "XB")
            Invoke(frm, "mnuNewField_Click", Nothing, EventArgs.Empty)
            frm.cbCode.Text = "xbpost"
            frm.cName.Text = "Post"
            ' 选项 selects the choice type, whose lines are stored in listitem.
            frm.cbFieldType.SelectedIndex = frm.cbFieldType.FindStringExact("选项")
            ' Mono's multi-line box breaks the typed lines with vbLf
            frm.cListItem.Text = "mgr" & vbLf & "tech"
            ' WriteValue pushes each control's text into its bound row before the save, because no
            ' focus change happens in the test.
            For Each c As Control In New Control() {frm.cbCode, frm.cName, frm.cListItem}
                c.DataBindings(0).WriteValue()
            Next
            ' The button with image index 2 is the one pressed to save.
            Invoke(frm, "ToolBar1_ButtonClick", frm.ToolBar1, New ToolBarButtonClickEventArgs(frm.ToolBar1.Buttons.Cast(Of ToolBarButton).First(Function(b) b.ImageIndex = 2)))
            ' The stored text uses CRLF between the choices even though they were typed with LF.
            Assert.Equal("mgr" & vbCrLf & "tech", CStr(Scalar("select listitem from codecollect where code=@p0", "xbpost")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UnusedColumnsAndTheRefusedDeleteOfAClassInUse()
        LoginSa()
        Dim cb As New ComboBox
        Dim xCollect As New CodeCollect
        ' For class 1155 the unused-column list must offer flag, and must leave out code and
        ' fullpath.
        xCollect.AddUnusedColumn2Combo(cb, 1155)
        Assert.Contains("flag", cb.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        Assert.DoesNotContain("code", cb.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        Assert.DoesNotContain("fullpath", cb.Items.Cast(Of Object).Select(Function(o) CStr(o)))

        Dim frm As New frmCodeCollect
        ' CanDelete must refuse class 1155 and allow class 1.
        Assert.False(CBool(Invoke(frm, "CanDelete", 1155)))
        Assert.True(CBool(Invoke(frm, "CanDelete", 1)))
    End Sub

    <Fact>
    Public Sub CodeNumbering()
        ' Numbering examples: with no parent and no sibling the first code is 01. Under 01, 0109
        ' is followed by 0110, and after 0199 the two digits run out and XX is returned.
        Assert.Equal("01", mdlCodeItem.GetNewCode("", ""))
        Assert.Equal("0110", mdlCodeItem.GetNewCode("01", "0109"))
        Assert.Equal("01XX", mdlCodeItem.GetNewCode("01", "0199"))
    End Sub

    <Fact>
    Public Sub CodeItemsAtTwoLevelsGetTheirPathsAndTheCacheHoldsEachOnce()
        LoginSa()
        Dim frm As New frmCodeManager
        frm.Show()
        Try
            ' The form's private CodeManager is fetched so that rows can be added straight to its
            ' item table.
            Dim xc As CodeManager = CType(Field(frm, "xCManager"), CodeManager)
            Dim items As DataTable = xc.DataSet.Tables("item")
            Dim top As DataRow = items.NewRow
            ' With 01 as the last sibling, the top code comes out as 02. That is why the child's
            ' GetNewCode("02", "") must yield the 0201 checked below.
            top("id") = xc.GetMaxID : top("pid") = 0 : top("collectid") = 1155 : top("code") = mdlCodeItem.GetNewCode("", "01") : top("name") = "Branch" : top("cptr") = False
            items.Rows.Add(top)
            Assert.True(xc.Update())
            Dim topId As Integer = CInt(top("id"))
            Assert.True(topId > 0)

            Dim child As DataRow = items.NewRow
            child("id") = xc.GetMaxID : child("pid") = topId : child("collectid") = 1155 : child("code") = mdlCodeItem.GetNewCode("02", "") : child("name") = "Desk" : child("cptr") = False
            items.Rows.Add(child)
            ' the class is in the cache before the form saves
            cBase.GetCodeItemDataRows(1155)
            ' Button 0 saves through the form. That save must fill the child's fullpath and set
            ' cptr on its parent.
            Invoke(frm, "ToolBar1_ButtonClick", frm.ToolBar1, New ToolBarButtonClickEventArgs(frm.ToolBar1.Buttons(0)))

            Dim childId As Integer = CInt(Scalar("select id from codeitem where name=@p0", "Desk"))
            Assert.Equal("0201", CStr(Scalar("select code from codeitem where id=@p0", childId)))
            ' The fullpath is each id on the way down followed by a dash: for ids 12 and 13 it is
            ' "12-13-".
            Assert.Equal(topId & "-" & childId & "-", CStr(Scalar("select fullpath from codeitem where id=@p0", childId)))
            Assert.True(CBool(Scalar("select cptr from codeitem where id=@p0", topId)))
            ' The class was cached before the save, so this count shows the cache holds each row
            ' of the class exactly once.
            Assert.Equal(CInt(Scalar("select count(*) from codeitem where collectid=1155")), cBase.GetCodeItemDataRows(1155).Length)
            ' the items below a code, as 包含下级数据 reads them
            Assert.Equal(topId & "," & childId, mdlCodeItem.GetSubLevelIDList(topId))

            ' a code dragged onto its own sub-code stays where it was, with it
            frm.tv.ExpandAll()
            ' Node text is the code, a space, then the name, so a node is found by the name at its
            ' end. Bounds is empty for a node that is not shown, hence ExpandAll above.
            Dim named = Function(name As String) Nodes(frm.tv.Nodes).First(Function(n) n.Text.EndsWith(" " & name))
            Dim branch As TreeNode = named("Branch"), desk As TreeNode = named("Desk")
            ' The drop point is 2 pixels inside Desk and converted to screen coordinates, which is
            ' how DragEventArgs carries it.
            Dim p As Point = frm.tv.PointToScreen(desk.Bounds.Location + New Size(2, 2))
            ' Branch is dropped onto its own child Desk. Afterwards both must be the same node
            ' objects, in the same places.
            Invoke(frm, "tv_DragDrop", frm.tv, New DragEventArgs(New DataObject("hr_base.myTreeNode", branch), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
            Assert.Same(branch, named("Branch"))
            Assert.Same(branch, named("Desk").Parent)
            ' a path to a code no longer there selects nothing
            mdlTreeView.SelectNodeByFullpath(frm.tv, branch.FullPath & frm.tv.PathSeparator & "99 Gone", True)
            Assert.Null(frm.tv.SelectedNode)
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>The nodes of a tree at every level.</summary>
    Private Shared Function Nodes(ByVal level As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Each node comes before its own descendants, depth first, so a parent always precedes its
        ' children.
        Return level.Cast(Of TreeNode).SelectMany(Function(n) New TreeNode() {n}.Concat(Nodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub StructureRowsAreSavedAndANewUnitTypeGetsItsFirstTable()
        LoginSa()
        Dim frm As New frmStructManager
        ' The expected names show the pattern: the code before the node's space followed by two
        ' digits, "t" for a table and "f" for a field.
        Assert.Equal("C01", CStr(Invoke(frm, "GetMaxFName", New TreeNode("C Test"), "t"c)))
        Assert.Equal("C0101", CStr(Invoke(frm, "GetMaxFName", New TreeNode("C01 Test"), "f"c)))

        Dim xs As New StructManager
        Dim dt As DataTable = xs.GetDataView.Table
        Dim u As DataRow = dt.NewRow
        ' Rows nest by pid: the unit type at -1, the table under it, then the field under the
        ' table. Each id is taken from GetMaxID just before its row is added.
        u("id") = xs.GetMaxID : u("pid") = -1 : u("fname") = "C" : u("fcname") = "Test" : u("ftype") = "unittype"
        dt.Rows.Add(u)
        Assert.True(xs.Update())
        Dim t As DataRow = dt.NewRow
        t("id") = xs.GetMaxID : t("pid") = u("id") : t("fname") = "C01" : t("fcname") = "Main" : t("ftype") = "table"
        dt.Rows.Add(t)
        Assert.True(xs.Update())
        Dim f As DataRow = dt.NewRow
        f("id") = xs.GetMaxID : f("pid") = t("id") : f("fname") = "C0101" : f("fcname") = "Dept" : f("ftype") = "从代码中选择"
        ' A field chosen from codes records its code class 1155 and its display members
        ' "code;name".
        f("flen") = 4 : f("collectid") = 1155 : f("dispmember") = "code;name"
        dt.Rows.Add(f)
        Assert.True(xs.Update())
        Dim tableId As Integer = CInt(t("id"))
        ' ReloadItem rereads the rows, so the asserts see what was stored rather than the rows
        ' built here.
        xs.ReloadItem()
        Dim saved As DataRow = xs.GetDataView.Table.Select("fname='C0101'")(0)
        Assert.Equal(tableId, CInt(saved("pid")))
        Assert.Equal(1155, CInt(saved("collectid")))
    End Sub
End Class
