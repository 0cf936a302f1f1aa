''' <summary>
''' Drives the HR master form end to end against the database. OpenView inserts a view row through
''' the views adapter and opens it from the view list dialog, and Edit runs a test's action inside
''' the modal edit form before closing it. Each test logs in as sa, seeds A01 and A02 rows with
''' Exec, works the forms, and reaches their members by name through Invoke and Field. It then
''' checks the stored rows with Scalar. Several tests empty A01 and A02 first, so the tests expect a
''' database they may wipe.
''' </summary>
Public Class DataTests
    ''' <summary>Saves the view as 视图管理 does and opens it through 视图's list.</summary>
    Friend Shared Function OpenView(ByVal xml As String) As frmMasterUI
        ' Eight hex digits of a dashless GUID after "data", e.g. "data3f9a1c07", give each run its
        ' own view name, which the list handler below finds by node text.
        Dim name As String = "data" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim da As SqlClient.SqlDataAdapter = mdlDataAdapter.GetDataAdapterByTableName("views")
        Dim dt As New DataTable
        ' The adapter is filled with every existing view first; those rows stay unchanged, so
        ' Update below sends only the one added row as an insert.
        da.Fill(dt)
        Dim r As DataRow = dt.NewRow
        r("name") = name : r("collect") = "人员视图" : r("isstop") = False : r("body") = xml
        dt.Rows.Add(r)
        da.Update(dt)
        cBase.GetDataTable("views", True, False)
        Dim frm As New frmMasterUI
        frm.Show()
        ' Dialogs runs the toolbar press that opens frmViewList and hands that dialog to the
        ' handler. The handler searches only second-level nodes, the views under each top node,
        ' and First throws if the new name is missing, so the test fails here.
        Dialogs(Sub() Press(frm, frm.ToolBar1, 17), [On](Of frmViewList)(Sub(list)
                                                                           list.tvViews.SelectedNode = list.tvViews.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = name)
                                                                           ' The OK handler is called by name, as the button's
                                                                           ' click would call it, with the node just selected.
                                                                           Invoke(list, "btnOK_Click", Nothing, EventArgs.Empty)
                                                                       End Sub))
        Return frm
    End Function

    ''' <summary>
    ''' Opens 编辑 as the program does; act runs in the modal form, which 关闭 then closes. False
    ''' when 关闭 left the form open (it is then disposed, so the test goes on).
    ''' </summary>
    Private Shared Function Edit(ByVal frm As frmMasterUI, ByVal act As Action(Of frmMasterEdit)) As Boolean
        ' Captured inside the handler so the modal form can still be looked at once Dialogs has
        ' returned.
        Dim form As frmMasterEdit = Nothing
        Dialogs(Sub() Invoke(frm, "mnuEdit_Click", Nothing, EventArgs.Empty), [On](Of frmMasterEdit)(Sub(f)
                                                                                                       form = f
                                                                                                       act(f)
                                                                                                       ' The close handler runs last, after act, so
                                                                                                       ' whatever act changed is what 关闭 has to deal with.
                                                                                                       Invoke(f, "btnClose_Click", Nothing, EventArgs.Empty)
                                                                                                   End Sub))
        Return Not form.IsDisposed
    End Function

    ''' <summary>The edit form's control bound to a field.</summary>
    Private Shared Function FieldBox(ByVal f As frmMasterEdit, ByVal name As String) As Control
        ' Only the first tab's direct child controls are searched, and only each control's first
        ' binding is compared; First throws when no control there is bound to the field.
        Return f.TabControl1.TabPages(0).Controls.Cast(Of Control).First(Function(c) c.DataBindings.Count > 0 AndAlso c.DataBindings(0).BindingMemberInfo.BindingField = name)
    End Function

    <Fact>
    Public Sub EmptyNumbersAndDateAreSavedAsNull()
        LoginSa()
        ' @p0 to @p3 take the trailing arguments in order, filling the date, decimal and integer
        ' columns so that clearing them below has values to turn into NULL.
        Exec("insert A01 (status, A0101, A0103, A0105, A0106) values (1, @p0, @p1, @p2, @p3)", "Blank", "2001-02-03", 10.5, 3)
        Dim frm As frmMasterUI = OpenView(ViewTests.MultiTableViewXml())
        Try
            Dim master As DataView = CType(Field(frm, "dvMaster"), DataView)
            ' FindIndex gives the row's place in the view's current order, the index
            ' CurrencyManager.Position expects; -1 would mean the seeded row is not in the view.
            Dim row As Integer = master.Cast(Of DataRowView).ToList().FindIndex(Function(r) GetText(r("A0101")) = "Blank")
            CType(frm.BindingContext(master), CurrencyManager).Position = row
            Assert.True(Edit(frm, Sub(f)
                                      For Each name As String In New String() {"A0103", "A0105", "A0106"}
                                          ' Blank text in the three bound boxes; the count below
                                          ' requires NULL in each column, not 0 or a default date.
                                          FieldBox(f, name).Text = ""
                                      Next
                                  End Sub))
            ' The watcher collects the text of the message boxes shown while it lives; Texts(0) is
            ' the first one, SaveData's report.
            Using w As New MessageBoxWatcher
                frm.SaveData()
                Assert.StartsWith("保存成功", w.Texts(0))
            End Using
            ' A count of exactly 1 needs the row still named Blank with all three columns NULL.
            Assert.Equal(1, CInt(Scalar("select count(*) from A01 where A0101=@p0 and A0103 is null and A0105 is null and A0106 is null", "Blank")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CodeAndMemoSetAfterNextAreSavedOnThatRecord()
        LoginSa()
        ' Two rows in departments 4 and 5; the edit form's next button must move from the first to
        ' the second, which the assert on 5 checks.
        Exec("insert A01 (status, A0101, A0104) values (1, @p0, 4), (1, @p1, 5)", "Next one", "Next two")
        Dim frm As frmMasterUI = OpenView(ViewTests.MultiTableViewXml())
        Try
            Dim master As DataView = CType(Field(frm, "dvMaster"), DataView)
            CType(frm.BindingContext(master), CurrencyManager).Position = master.Cast(Of DataRowView).ToList().FindIndex(Function(r) GetText(r("A0101")) = "Next one")
            Assert.True(Edit(frm, Sub(f)
                                      f.btnNext.PerformClick()
                                      Dim dept As TreeViewBox = CType(FieldBox(f, "A0104"), TreeViewBox)
                                      Assert.Equal(5, CInt(dept.Value))
                                      ' picked and typed as the user does, each box left for the next
                                      Dim memo As Control = FieldBox(f, "A0109")
                                      f.ActiveControl = dept
                                      dept.Value = 3
                                      f.ActiveControl = memo
                                      memo.Text = "Memo two"
                                      f.ActiveControl = f.btnPrev
                                      ' Back on the first record the department shows 4 again, so
                                      ' the 3 picked belongs to the second record only.
                                      f.btnPrev.PerformClick()
                                      Assert.Equal(4, CInt(dept.Value))
                                  End Sub))
            Using w As New MessageBoxWatcher
                frm.SaveData()
            End Using
            ' the first record keeps its own department and its empty remark
            Assert.Equal("4", GetText(Scalar("select A0104 from A01 where A0101=@p0", "Next one")))
            Assert.Equal("", GetText(Scalar("select A0109 from A01 where A0101=@p0", "Next one")))
            Assert.Equal(1, CInt(Scalar("select count(*) from A01 where A0101=@p0 and A0104=3 and A0109=@p1", "Next two", "Memo two")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MasterAndSubRowsAreSavedAndReloaded()
        LoginSa()
        Dim xml As String = ViewTests.MultiTableViewXml()
        Dim frm As frmMasterUI = OpenView(xml)
        Try
            Dim ds As DataSet = CType(Field(frm, "dsData"), DataSet)
            Dim master As DataRow = ds.Tables("A01").NewRow
            master("A0101") = "Wang" : master("A0105") = 1234.5 : master("status") = 1
            ds.Tables("A01").Rows.Add(master)
            ' a new row has a temporary id until it is saved
            Assert.True(CInt(master("id")) < 0)
            Using w As New MessageBoxWatcher
                frm.SaveData()
                Assert.StartsWith("保存成功", w.Texts(0))
            End Using
            ' After the save the same DataRow holds the id the database gave it, which the select
            ' below looks up.
            Dim id As Integer = CInt(master("id"))
            Assert.Equal("Wang", CStr(Scalar("select A0101 from A01 where id=@p0", id)))

            ' FillDataSet is called by name with A02 so the sub-table is loaded into dsData before
            ' a row is added to it.
            Invoke(frm, "FillDataSet", "A02", False)
            Dim subRow As DataRow = ds.Tables("A02").NewRow
            subRow("pid") = id : subRow("status") = 1 : subRow("A0201") = "Saved sub-row"
            ds.Tables("A02").Rows.Add(subRow)
            Using w As New MessageBoxWatcher
                frm.SaveData()
            End Using
            Assert.Equal(id, CInt(Scalar("select pid from A02 where A0201=@p0", "Saved sub-row")))

            ' 刷新: the rows come back as saved
            frm.ViewString = xml
            ds = CType(Field(frm, "dsData"), DataSet)
            Dim back As DataRow = ds.Tables("A01").Select("id=" & id)(0)
            Assert.Equal(1234.5D, CDec(back("A0105")))
            Assert.True(CBool(Field(frm, "Editable")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExportHoldsTheVisibleColumnsUnderTheirCaptionsAndCodeNames()
        LoginSa()
        Dim xml As String = ViewTests.MultiTableViewXml()
        Exec("insert A01 (status, A0101, A0104) values (1, @p0, @p1)", "Export", 4)
        Dim frm As frmMasterUI = OpenView(xml)
        ' GetTempFileName creates an empty file whose path Export2Excel is given; Finally deletes
        ' it.
        Dim file As String = IO.Path.GetTempFileName()
        Try
            Dim ex As New clsExcel(CType(Field(frm, "dsData"), DataSet), frm.dgMasterData, file)
            ex.Export2Excel()
            ' The file is read as tab-separated text: the first line holds the column captions,
            ' the rest one line per record.
            Dim lines() As String = IO.File.ReadAllLines(file)
            Dim header() As String = lines(0).Split(ControlChars.Tab)
            Assert.Contains("姓名", header)
            Assert.Contains("部门", header)
            ' The record line is found by its first field, the name Export.
            Dim row() As String = lines.First(Function(l) l.StartsWith("Export")).Split(ControlChars.Tab)
            ' The header's index finds the department column, where code 4 must appear as its name
            ' 人事部.
            Assert.Equal("人事部", row(Array.IndexOf(header, "部门")))
        Finally
            frm.Close()
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub LeftPanelFiltersByCodeWithItsSubLevelsAndByChoice()
        LoginSa()
        ' Both tables are emptied so the view holds only the three rows seeded below; A02 goes
        ' first, as its rows point at A01 rows through pid.
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        ' P1 is 男 in department 4, P2 女 in 5, P3 女 in 4; @p3 is used twice.
        Exec("insert A01 (status, A0101, A0102, A0104) values (1, @p0, @p1, 4), (1, @p2, @p3, 5), (1, @p4, @p3, 4)", "P1", "男", "P2", "女", "P3")
        Dim frm As frmMasterUI = OpenView(ViewTests.MultiTableViewXml(True))
        Try
            Dim master As DataView = CType(Field(frm, "dvMaster"), DataView)
            ' wide enough for the grid to show its check box column
            frm.Width = 1260
            frm.cbFilterFields.SelectedIndex = frm.cbFilterFields.FindString("A0104")
            ' Department 4 sits under node 0101 and 5 under 0102, both below 01.
            frm.tvFilter.SelectedNode = FindNode(frm.tvFilter.Nodes, "01")
            ' the company alone holds nobody; with its sub-levels it holds everyone
            Assert.Equal(0, master.Count)
            frm.chkIncludeSub.Checked = True
            ' Selecting Nothing and then 01 again makes the selection change anew with sub-levels
            ' on.
            frm.tvFilter.SelectedNode = Nothing
            frm.tvFilter.SelectedNode = FindNode(frm.tvFilter.Nodes, "01")
            Assert.Equal(3, master.Count)
            frm.chkIncludeSub.Checked = False
            frm.tvFilter.SelectedNode.Expand()
            ' 0101 without sub-levels: P1 and P3, both in department 4; 0102 below holds P2 alone.
            frm.tvFilter.SelectedNode = FindNode(frm.tvFilter.Nodes, "0101")
            Assert.Equal(2, master.Count)
            ' the grid paints its rows, the check box column too, also once a filter has fewer rows
            frm.dgMasterData.Refresh()
            frm.tvFilter.SelectedNode = FindNode(frm.tvFilter.Nodes, "0102")
            Assert.Equal(1, master.Count)
            frm.dgMasterData.Refresh()
            ' Mono hides a control whose painting fails
            Assert.True(frm.dgMasterData.Visible)

            frm.cbFilterFields.SelectedIndex = frm.cbFilterFields.FindString("A0102")
            frm.lbFilter.SelectedIndex = frm.lbFilter.FindStringExact("女")
            Assert.Equal(2, master.Count)
            ' Index 0 is the entry that drops the choice, so all three rows come back.
            frm.lbFilter.SelectedIndex = 0
            Assert.Equal(3, master.Count)
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ColumnSettingsHideAndShowColumns()
        LoginSa()
        Dim frm As frmMasterUI = OpenView(ViewTests.MultiTableViewXml())
        Try
            Dim style As DataGridColumnStyle = frm.dgMasterData.TableStyles("A01").GridColumnStyles("A0101")
            Dim cs As New frmColumnStyle
            cs.SetDataGrid(frm.dgMasterData, "A01", False)
            ' The node is reached by Tag, table A01 first and field A0101 below it; unchecking
            ' hides the column, seen as Width 0.
            Dim node As TreeNode = cs.tv.Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "A01").Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "A0101")
            node.Checked = False
            Invoke(cs, "btnOk_Click", Nothing, EventArgs.Empty)
            Assert.Equal(0, style.Width)
            cs = New frmColumnStyle
            cs.SetDataGrid(frm.dgMasterData, "A01", False)
            ' A new dialog built from the same grid; checking the node again brings back a width
            ' of 80.
            cs.tv.Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "A01").Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "A0101").Checked = True
            Invoke(cs, "btnOk_Click", Nothing, EventArgs.Empty)
            Assert.Equal(80, style.Width)
        Finally
            frm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The data grid's own columns: a row is as high as its lines; a commit the row refuses puts the
    ''' cell's own value back in the editor; a read-only grid edits nothing.
    ''' </summary>
    <Fact>
    Public Sub GridColumnsFitTheirLinesAndKeepTheCellsOwnValue()
        LoginSa()
        Dim memo As New DataGridMemoBoxColumn With {.MappingName = "memo"}
        Dim day As New DataGridDateTimePickerColumn With {.MappingName = "day"}
        Dim combo As New DataGridComboBoxColumn("first" & vbCrLf & "second") With {.MappingName = "combo"}
        Dim body As New DataGridPopFormBoxColumn("hr_base.frmViewWizard") With {.MappingName = "body"}
        Dim dt As New DataTable("t")
        For Each c As String In New String() {"memo", "combo", "body", "img", "blob", "tree"}
            dt.Columns.Add(c)
        Next
        dt.Columns.Add("day", GetType(Date))
        dt.Rows.Add("first", "first", "first", Nothing, Nothing, Nothing, #1/2/2020#)
        dt.Rows.Add("second", "second", "second", Nothing, Nothing, Nothing, #3/4/2021#)
        Dim ts As New DataGridTableStyle With {.MappingName = "t"}
        ts.GridColumnStyles.AddRange(New DataGridColumnStyle() {memo, combo, body, day, New DataGridImageBoxColumn("id", False) With {.MappingName = "img"},
                                                                New DataGridBlobFileBoxColumn("id") With {.MappingName = "blob"}, New DataGridTreeViewBoxColumn With {.MappingName = "tree"}})
        Dim grid As New DataGrid With {.Dock = DockStyle.Fill}
        grid.TableStyles.Add(ts)
        Dim form As New Form
        form.Controls.Add(grid)
        grid.DataSource = dt
        form.Show()
        Try
            Using g As Graphics = grid.CreateGraphics()
                For Each col As DataGridColumnStyle In ts.GridColumnStyles
                    ' GetPreferredHeight is called by name for an empty string and for three
                    ' CRLF-separated lines.
                    Dim one As Integer = CInt(Invoke(col, "GetPreferredHeight", g, ""))
                    Dim three As Integer = CInt(Invoke(col, "GetPreferredHeight", g, "a" & vbCrLf & "b" & vbCrLf & "c"))
                    ' a line's height, and the one-pixel margin once
                    Assert.Equal(3 * (one - 1), three - 1)
                Next
            End Using
            Dim cm As CurrencyManager = CType(grid.BindingContext(dt), CurrencyManager)
            ' Calls DataGridColumnStyle's non-public Edit overload, found by its six parameter
            ' types, with the row, fixed 100 by 20 bounds, the read-only flag, no display text and
            ' the cell visible.
            Dim edit = Sub(col As DataGridColumnStyle, row As Integer, [readOnly] As Boolean)
                           col.GetType().GetMethod("Edit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing,
                                                   New Type() {GetType(CurrencyManager), GetType(Integer), GetType(Rectangle), GetType(Boolean), GetType(String), GetType(Boolean)}, Nothing).
                               Invoke(col, New Object() {cm, row, New Rectangle(0, 0, 100, 20), [readOnly], Nothing, True})
                       End Sub
            ' Each column is paired with the editor control it shows, taken from the column's own
            ' fields.
            For Each pair As Tuple(Of DataGridColumnStyle, Object) In {Tuple.Create(CType(memo, DataGridColumnStyle), Field(memo, "MemoBox")), Tuple.Create(CType(day, DataGridColumnStyle), CObj(day.DtPicker)),
                                                                        Tuple.Create(CType(combo, DataGridColumnStyle), Field(combo, "Combo")), Tuple.Create(CType(body, DataGridColumnStyle), Field(body, "PopFormBox"))}
                Dim col As DataGridColumnStyle = pair.Item1
                Dim editor As Object = pair.Item2
                ' Editing row 0, aborting, then editing row 1 leaves row 1's value in the editor
                ' when loaded is read.
                edit(col, 0, False)
                Invoke(col, "Abort", 0)
                edit(col, 1, False)
                Dim loaded As String = editor.Text
                ' The day picker gets a parseable date, the other editors plain text.
                editor.Text = If(col Is day, "2022-05-06", "typed")
                ' A read-only column makes the row refuse the write, so Commit must return False
                ' and put loaded back in the editor.
                dt.Columns(col.MappingName).ReadOnly = True
                Assert.False(CBool(Invoke(col, "Commit", cm, 1)))
                Assert.Equal(loaded, editor.Text)
                Invoke(col, "Abort", 1)
                dt.Columns(col.MappingName).ReadOnly = False
                ' the grid read-only: nothing is written
                Dim before As Object = dt.Rows(1)(col.MappingName)
                edit(col, 1, True)
                editor.Text = If(col Is day, "2022-05-06", "typed")
                Invoke(col, "Commit", cm, 1)
                ' With the read-only flag given to Edit, Commit must leave the stored value as it
                ' was.
                Assert.Equal(before, dt.Rows(1)(col.MappingName))
            Next
        Finally
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PictureIsStoredAndReadBack()
        LoginSa()
        Exec("insert A01 (status, A0101) values (1, @p0)", "Photo")
        Dim id As Integer = CInt(Scalar("select max(id) from A01"))
        ' A 12 by 7 bitmap with one red pixel at (3, 4): the size and that pixel together show the
        ' image came back whole.
        Dim bmp As New Bitmap(12, 7)
        bmp.SetPixel(3, 4, Color.Red)
        Dim ms As New IO.MemoryStream
        bmp.Save(ms, Imaging.ImageFormat.Png)
        Dim box As New ImageBox
        box.SetImageInfo(id, "A01", "A0107")
        Dim pic As PictureBox = CType(Field(box, "Picture1"), PictureBox)
        pic.Image = Image.FromStream(New IO.MemoryStream(ms.ToArray()))
        Invoke(box, "SavePicture")
        Assert.False(IsDBNull(Scalar("select A0107 from A01 where id=@p0", id)))

        ' The picture is cleared so only DisplayPicture can bring the image back, from the
        ' database.
        pic.Image = Nothing
        Invoke(box, "DisplayPicture")
        Assert.Equal(New Size(12, 7), pic.Image.Size)
        Assert.Equal(Color.Red.ToArgb(), CType(pic.Image, Bitmap).GetPixel(3, 4).ToArgb())
    End Sub

    <Fact>
    Public Sub AnUnregisteredCopyEditsAtMost200Records()
        LoginSa()
        Dim xml As String = ViewTests.MultiTableViewXml()
        ' The loop runs from the current count up to 200 inclusive, e.g. 150 rows give 51 inserts
        ' and 201 in all; with more than 200 already it inserts none.
        For i As Integer = CInt(Scalar("select count(*) from A01")) To 200
            Exec("insert A01 (status, A0101) values (1, @p0)", "N" & i)
        Next
        Assert.False(mBase.IsRegister)
        Dim frm As frmMasterUI = OpenView(xml)
        Try
            Assert.False(CBool(Field(frm, "Editable")))
        Finally
            frm.Close()
            cBase.ExecuteNonQuery("delete A01 where A0101 like 'N%'")
        End Try
    End Sub

    ''' <summary>The sub-table rows the grid shows, in its order, as name:status, the status as it will be saved.</summary>
    Private Shared Function Order(ByVal dv As DataView) As String
        ' Status is read from the Current version, so renumbering shows before any save; e.g.
        ' "A:-1 B:0 C:1".
        Return String.Join(" ", dv.Cast(Of DataRowView).Select(Function(r) CStr(r("A0201")) & ":" & CStr(r.Row("status", DataRowVersion.Current))))
    End Function

    <Fact>
    Public Sub SubRowsAreRenumberedWhenAddedDraggedAndDeleted()
        LoginSa()
        cBase.ExecuteNonQuery("delete A02")
        cBase.ExecuteNonQuery("delete A01")
        Exec("insert A01 (status, A0101) values (1, @p0)", "Owner")
        Dim id As Integer = CInt(Scalar("select max(id) from A01"))
        ' Statuses -1, 0 and 1 in that order; the row with 1 is the current record.
        Exec("insert A02 (pid, status, A0201) values (@p0, -1, 'A'), (@p0, 0, 'B'), (@p0, 1, 'C')", id)
        Dim frm As frmMasterUI = OpenView(ViewTests.MultiTableViewXml())
        Try
            ' the edit form's second tab shows the sub-table in the grid
            Assert.True(Edit(frm, Sub(f) f.TabControl1.SelectedIndex = 1))
            ' With the second tab shown, the master grid's DataSource is a DataView over the A02
            ' rows.
            Dim dv As DataView = CType(frm.dgMasterData.DataSource, DataView)
            Assert.Equal("A:-1 B:0 C:1", Order(dv))

            ' a new row is the current one, last; the others move up one
            Dim r As DataRowView = dv.AddNew
            r("A0201") = "D"
            r.EndEdit()
            ' The new row carries the owner's id as pid without the test setting it.
            Assert.Equal(id, CInt(r("pid")))
            Assert.Equal("A:-2 B:-1 C:0 D:1", Order(dv))

            ' dragged from the last row to the first
            Invoke(frm.dgMasterData, "MoveRowFromTo", 3, 0)
            Assert.Equal("D:-2 A:-1 B:0 C:1", Order(dv))

            ' a deleted row leaves the others numbered up to 1
            dv(1).Delete()
            Assert.Equal("D:-1 B:0 C:1", Order(dv))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
