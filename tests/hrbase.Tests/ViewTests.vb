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
            ' The ticks are made while each node is selected, so they apply to the fields listed
            ' for that node; a node with no fields leaves the inner loop empty.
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
            ' IsFinish shows Finish got past its checks, so the Statement returned is the finished
            ' view.
            Assert.True(w.IsFinish)
            Return w.Statement
        Finally
            w.Close()
        End Try
    End Function

    ''' <summary>
    ''' Parses the wizard's XML with DataSet.ReadXml and returns its "sqls" table, one row per
    ''' generated statement with name and sql columns; Tables gives Nothing if no such element
    ''' exists.
    ''' </summary>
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
        ' With A01 and A02 picked the view holds 8 statements; rows are found by a name such as
        ' zg_A01_selectall, and Select(...)(0) throws if that name is absent.
        Assert.Equal(8, statements.Rows.Count)
        Dim selectall As String = CStr(statements.Select("name='zg_A01_selectall'")(0)("sql"))
        Assert.Contains("dbo.GETCODENAME(A01.A0104) as A0104_DISP", selectall)
        ' Running the select against the database shows the generated SQL, including the
        ' dbo.GETCODENAME display column, is valid.
        Assert.NotNull(cBase.GetDataset(selectall))
        Assert.Contains("insert into A02 (", CStr(statements.Select("name='zg_A02_insert'")(0)("sql")))

        ' saved through the views adapter, as 视图管理 saves it
        Dim da As SqlDataAdapter = mdlDataAdapter.GetDataAdapterByTableName("views")
        ' Filling first gives the table the adapter's schema, so NewRow has the name, collect,
        ' isstop and body columns; Update then inserts the one added row.
        Dim dt As New DataTable
        da.Fill(dt)
        Dim r As DataRow = dt.NewRow
        r("name") = "multi" : r("collect") = "人员视图" : r("isstop") = False : r("body") = xml
        dt.Rows.Add(r)
        da.Update(dt)
        ' The body read back must equal the XML exactly.
        Assert.Equal(xml, CStr(Scalar("select body from views where name=@p0", "multi")))

        ' reopened in the wizard for editing, it keeps its mode and fields
        Dim w As New frmViewWizard
        ' Loading the saved XML must raise no message box; MessageBoxWatcher collects the texts of
        ' any shown while it is in scope.
        Using mb As New MessageBoxWatcher
            w.Statement = xml
            Assert.Empty(mb.Texts)
        End Using
        Assert.False(w.IsSingleView)

        ' 视图's list holds it while it is live; stopped, it leaves the list; then it is deleted
        Dim listed = Function() New frmViewList().tvViews.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text).ToList()
        ' The views table is fetched again before each listing, so the list reflects the row just
        ' inserted or stopped.
        cBase.GetDataTable("views", True, False)
        Assert.Contains("multi", listed())
        ' The same DataRow is reused: changing isstop and calling Update updates it, and Delete
        ' then Update removes it, leaving a count of 0.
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
            ' a double click on a picked field takes it off; the field moving up under the pointer
            ' keeps its tick
            Dim lb As CheckedListBox = w.lbShowFields
            ' removed sits at index 1 and moved at index 2; once removed goes, moved shifts into
            ' index 1, the row under the pointer, so its tick is checked afterwards.
            Dim removed As Object = lb.Items(1), moved As Object = lb.Items(2)
            ' The point lies 30 pixels right of and 3 down from the top-left of row 1, inside that
            ' row; the second press carries a click count of 2, which makes the double click.
            Dim p As Point = lb.GetItemRectangle(1).Location + New Size(30, 3)
            For clicks As Integer = 1 To 2
                Invoke(lb, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0))
                Invoke(lb, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0))
            Next
            ' DoEvents lets messages posted by the mouse handling run before the list is checked.
            Application.DoEvents()
            Assert.DoesNotContain(removed, lb.Items.Cast(Of Object))
            Assert.True(lb.GetItemChecked(lb.Items.IndexOf(moved)))
            Invoke(w, "linkNext_LinkClicked", Nothing, Nothing)
            Invoke(w, "linkFinish_LinkClicked", Nothing, Nothing)
            ' The first sql row is taken as the single view's statement; it must name A02.A0201
            ' and join A02.
            Dim sql As String = CStr(Sqls(w.Statement).Rows(0)("sql"))
            Assert.Contains("A02.A0201", sql)
            Assert.Contains("join A02", sql)
            Assert.NotNull(cBase.GetDataset(sql))
        Finally
            w.Close()
        End Try
    End Sub

    <Fact>
    Public Sub BodyChangedRightAfterASaveIsSavedAndTheNextViewKeepsItsOwn()
        LoginSa()
        Dim body As String = MultiTableViewXml()
        ' The options form keeps views in dtViewManager, shown in dgViewM, and writes them with
        ' SaveViews.
        Dim opt As New frmOptions
        opt.Show()
        Try
            Dim dt As DataTable = CType(Field(opt, "dtViewManager"), DataTable)
            Dim cols As GridColumnStylesCollection = opt.dgViewM.TableStyles(0).GridColumnStyles
            ' cell points at the body column; its row number is set for each view before it is
            ' made current.
            Dim cell As New DataGridCell(0, cols.IndexOf(cols("body")))
            ' a new view saved by 保存设置 with its body cell in edit, as Mono's grid has it again once
            ' the button has the focus
            Dim saveNew = Sub(name As String)
                              Dim r As DataRow = dt.NewRow
                              r("name") = name : r("collect") = "人员视图" : r("isstop") = False : r("body") = body
                              dt.Rows.Add(r)
                              ' Making the new row's body cell current before SaveViews leaves
                              ' that cell in edit during the save.
                              cell.RowNumber = dt.Rows.IndexOf(r)
                              opt.dgViewM.CurrentCell = cell
                              Invoke(opt, "SaveViews")
                          End Sub
            saveNew("ViewA")
            ' at once the body cell is pressed: the press lands on its box while the box is shown
            Dim box As PopupFormTextBox = CType(Field(cols("body"), "PopFormBox"), PopupFormTextBox)
            cell.RowNumber = dt.Rows.IndexOf(dt.Select("name='ViewA'")(0))
            ' If the box is already shown the press goes straight to it; otherwise making the cell
            ' current is what brings it up.
            If Not box.Visible Then opt.dgViewM.CurrentCell = cell
            Dim made As String = Nothing
            ' The handler for the frmViewWizard ticks every filter field and finishes, so made
            ' differs from body, which was built without filters.
            Dialogs(Sub() Invoke(box, "btn_Click", box, EventArgs.Empty),
                    [On](Of frmViewWizard)(Sub(w)
                                               Invoke(w, "linkNext_LinkClicked", Nothing, Nothing)
                                               For i As Integer = 0 To w.lbFilterFields.Items.Count - 1
                                                   w.lbFilterFields.SetItemChecked(i, True)
                                               Next
                                               Invoke(w, "linkFinish_LinkClicked", Nothing, Nothing)
                                               made = w.Statement
                                           End Sub))
            ' 保存设置: the button takes the focus from the grid
            Using New MessageBoxWatcher
                ' OnLeave stands for the grid losing focus to the button, and the edited body must
                ' reach ViewA's row before SaveViews writes it.
                Invoke(opt.dgViewM, "OnLeave", EventArgs.Empty)
                Invoke(opt, "SaveViews")
            End Using
            Assert.NotEqual(body, made)
            Assert.Equal(made, CStr(Scalar("select body from views where name=@p0", "ViewA")))
            ' Saving ViewB moves the current cell to the new row; ViewA must still hold made both
            ' in the database and in dt, and ViewB its own body.
            saveNew("ViewB")
            Assert.Equal(made, CStr(Scalar("select body from views where name=@p0", "ViewA")))
            Assert.Equal(made, CStr(dt.Select("name='ViewA'")(0)("body")))
            Assert.Equal(body, CStr(Scalar("select body from views where name=@p0", "ViewB")))
        Finally
            opt.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AViewOfAnotherUnitTypeReopensAsSavedAndLeavesWithIt()
        LoginSa()
        ' unit type F: sets F01 and F02 with a field each, F03 without fields
        Exec("insert structitem (pid, fname, fcname, ftype, isstop) values (-1, 'F', 'F', 'unittype', 0)")
        Dim unit As Integer = CInt(Scalar("select id from structitem where fname='F'"))
        For Each s As String In New String() {"F01", "F02", "F03"}
            Exec("insert structitem (pid, fname, fcname, ftype, isstop) values (@p0, @p1, @p1, 'table', 0)", unit, s)
        Next
        For Each f As String In New String() {"F0101", "F0201"}
            Exec("insert structitem (pid, fname, fcname, ftype, flen, nullable, isstop) values (@p0, @p1, @p1, @p2, 50, 1, 0)",
                 Scalar("select id from structitem where fname=@p0", f.Substring(0, 3)), f, "单行文字")
        Next
        ' structitem is fetched again before the wizard is made, so the new unit type and sets are
        ' there to pick.
        cBase.GetDataTable("structitem", True, False)

        Dim w As New frmViewWizard
        w.Statement = ""
        w.Show()
        Dim xml As String
        Try
            ' The unit type is chosen by its id.
            w.cbUnitType.SelectedValue = unit
            ' a set without fields is no field to pick
            w.tvStructItem.SelectedNode = FindNode(w.tvStructItem.Nodes, "F03")
            ' F03 has no field nodes, so the double click adds nothing and lbShowFields stays
            ' empty.
            Invoke(w, "tvStructItem_DoubleClick", Nothing, EventArgs.Empty)
            Assert.Empty(w.lbShowFields.Items)
            w.IsSingleView = False
            w.tvStructItem.SelectedNode = FindNode(w.tvStructItem.Nodes, "F01")
            ' Only the first field listed for F01 is ticked.
            w.lbShowFields.SetItemChecked(0, True)
            Invoke(w, "linkNext_LinkClicked", Nothing, Nothing)
            Invoke(w, "linkFinish_LinkClicked", Nothing, Nothing)
            xml = w.Statement
        Finally
            w.Close()
        End Try

        ' reopened for editing, it keeps its unit type and fields
        w = New frmViewWizard
        Using mb As New MessageBoxWatcher
            w.Statement = xml
            Assert.Empty(mb.Texts)
        End Using
        w.Show()
        Try
            ' The reopened wizard restores the unit type, the multi-table mode and the ticked
            ' field, shown as "F0101 F0101" because fname and fcname are both F0101.
            Assert.Equal(unit, CInt(w.cbUnitType.SelectedValue))
            Assert.False(w.IsSingleView)
            Assert.Equal("F0101 F0101", CStr(w.lbShowFields.CheckedItems(0)))
            ' another unit type chosen while F02, which has none of them, is shown: F's fields go
            w.tvStructItem.SelectedNode = FindNode(w.tvStructItem.Nodes, "F02")
            w.cbUnitType.SelectedValue = 904
            w.tvStructItem.SelectedNode = FindNode(w.tvStructItem.Nodes, "A01")
            w.lbShowFields.SetItemChecked(0, True)
            Invoke(w, "linkNext_LinkClicked", Nothing, Nothing)
            Invoke(w, "linkFinish_LinkClicked", Nothing, Nothing)
            Assert.DoesNotContain("F0101", w.Statement)
            Assert.Contains("A0101", w.Statement)
        Finally
            w.Close()
        End Try
    End Sub
End Class
