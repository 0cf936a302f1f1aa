Imports System.Reflection

Public Class OptionsTests
    <Fact>
    Public Sub UserFunctionIsSavedAndListed()
        LoginSa()
        Dim frm As New frmUdFunction
        frm.UdfName = "TWICE"
        ' The CREATE text creates dbo.TWICE on the server, so 4 gives 8.
        frm.SaveFunction("CREATE FUNCTION dbo.TWICE (@x int) RETURNS int AS BEGIN RETURN (@x * 2) END")
        Assert.True(frm.saved)
        Assert.Equal(8, CInt(Scalar("select dbo.TWICE(4)")))
        ' saving the shown text again alters the function
        frm.SaveFunction("CREATE FUNCTION dbo.TWICE (@x int) RETURNS int AS BEGIN RETURN (@x * 3) END")
        Assert.Equal(12, CInt(Scalar("select dbo.TWICE(4)")))

        Dim opt As New frmOptions
        ' The user function must appear exactly once under 自定义函数 in formulas.
        opt.UpdateUdFunction()
        Assert.Equal(1, CInt(Scalar("select count(*) from formulas where collect=@p0 and fname=@p1", "自定义函数", "TWICE")))

        ' formula rows are edited and saved through their adapter, as 函数管理 saves them
        Dim da = mdlDataAdapter.GetDataAdapterByTableName("formulas")
        Dim dt As New DataTable
        ' Filled rows stay unchanged, so Update sends only the one row edited below;
        ' Select(...)(0) throws if no abs row exists.
        da.Fill(dt)
        dt.Select("fname='abs'")(0)("fmemo") = "absolute value"
        da.Update(dt)
        Assert.Equal("absolute value", CStr(Scalar("select fmemo from formulas where fname=@p0", "abs")))
    End Sub

    <Fact>
    Public Sub FunctionBodyChangedRightAfterASaveIsSaved()
        LoginSa()
        Dim opt As New frmOptions
        opt.Show()
        Try
            opt.TabControl1.SelectedIndex = 1
            Dim dt As DataTable = CType(Field(opt, "dtFunctionManager"), DataTable)
            Dim r As DataRow = dt.NewRow
            r("collect") = "数字函数" : r("fname") = "sign" : r("returntype") = "数字" : r("body") = "sign()"
            dt.Rows.Add(r)
            ' 保存设置 with the 函数体 cell in edit, as Mono's grid has it again once the button has the focus
            Dim cols As GridColumnStylesCollection = opt.dgFunction.TableStyles(0).GridColumnStyles
            ' DataGridCell takes the row's index in the table and the body column's index among
            ' the grid's column styles.
            Dim cell As New DataGridCell(dt.Rows.IndexOf(r), cols.IndexOf(cols("body")))
            opt.dgFunction.CurrentCell = cell
            ' The first save runs while the body cell is current.
            Invoke(opt, "SaveFormulas")
            ' at once the cell is pressed (on its box while the box is shown) and a new body written in its editor
            Dim box As MemoTextbox = CType(Field(cols("body"), "MemoBox"), MemoTextbox)
            ' The row is found again by its fname after the save.
            cell.RowNumber = dt.Rows.IndexOf(dt.Select("fname='sign'")(0))
            If Not box.Visible Then opt.dgFunction.CurrentCell = cell
            Invoke(box, "btn_Click", box, EventArgs.Empty)
            box.Memo.Text = "sign(x)"
            Invoke(box, "btn_Click", box, EventArgs.Empty)
            ' 保存设置: the button takes the focus from the grid
            Invoke(opt.dgFunction, "OnLeave", EventArgs.Empty)
            Invoke(opt, "SaveFormulas")
            ' The stored body must be the one typed after the first save.
            Assert.Equal("sign(x)", CStr(Scalar("select body from formulas where fname=@p0", "sign")))
        Finally
            opt.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ParametersAreSavedAndReadAtTheNextLogin()
        LoginSa()
        ' The stored configuration is kept so the end of the test can write it back.
        Dim saved As String = CStr(Scalar("select configxml from pconfig"))
        Dim opt As New frmOptions
        opt.Show()
        opt.TabControl1.SelectedIndex = 2
        Dim cfg As DataSet = CType(Field(opt, "dsConfigXml"), DataSet)
        ' the lists keep their line breaks through the form
        Assert.Contains(vbCrLf, CStr(cfg.Tables("typelist").Rows(0)("formulatypelist")))
        ' a line added in the box, which Mono breaks with vbLf
        opt.txtViewType.Text = "甲视图" & vbCrLf & "乙视图" & vbLf & "丙视图"
        ' WriteValue pushes the text into the bound table before SaveParams reads it.
        opt.txtViewType.DataBindings(0).WriteValue()
        cfg.Tables("param").Rows(0)("maxfilesize") = "64"
        Using w As New MessageBoxWatcher
            Invoke(opt, "SaveParams")
        End Using
        ' The second login reads the saved configuration back into mdlPublic.
        LoginSa()
        Assert.Equal("甲视图" & vbCrLf & "乙视图" & vbCrLf & "丙视图", mdlPublic.ViewTypeList)
        Assert.Equal(4, Split(mdlPublic.FormulaTypeList, vbCrLf).Length)
        ' maxfilesize stored as 64 is read back as 64 * 1024 = 65536.
        Assert.Equal(64 * 1024, mdlPublic.MaxFileSize)
        Exec("update pconfig set configxml=@p0", saved)
        opt.Close()
    End Sub

    ''' <summary>关联 shown with the master field and the sub-table field picked.</summary>
    Private Shared Function Relate(ByVal local As String, ByVal relative As String) As frmRelate
        Dim frm As New frmRelate
        frm.Show()
        frm.tvLeft.SelectedNode = FindNode(frm.tvLeft.Nodes, local)
        frm.tvRight.SelectedNode = FindNode(frm.tvRight.Nodes, relative)
        Return frm
    End Function

    <Fact>
    Public Sub RelationTriggerSetsTheMasterFieldFromTheCurrentSubRow()
        LoginSa()
        Dim frm As frmRelate = Relate("A0101", "A0203")
        Try
            ' create_relate makes a trigger named A02_, the sub field, _update_, the master field.
            Invoke(frm, "create_relate", Nothing, EventArgs.Empty)
            Assert.Equal(1, CInt(Scalar("select count(*) from sysobjects where type='TR' and name=@p0", "A02_A0203_update_A0101")))

            Exec("insert A01 (status, A0101) values (1, @p0)", "before")
            Dim id As Integer = CInt(Scalar("select max(id) from A01"))
            ' A sub-row with status 2 is not the current record, so the master name stays.
            Exec("insert A02 (pid, status, A0203) values (@p0, 2, @p1)", id, "old post")
            Assert.Equal("before", CStr(Scalar("select A0101 from A01 where id=@p0", id)))
            ' The row with status 1 is current, so the trigger copies its A0203 into A0101.
            Exec("insert A02 (pid, status, A0203) values (@p0, 1, @p1)", id, "manager")
            Assert.Equal("manager", CStr(Scalar("select A0101 from A01 where id=@p0", id)))

            ' 取消关联
            frm.lbRelateFlds.SelectedIndex = 0
            Invoke(frm, "delete_relate", Nothing, EventArgs.Empty)
            Assert.Equal(0, CInt(Scalar("select count(*) from sysobjects where type='TR' and name=@p0", "A02_A0203_update_A0101")))
            Assert.Equal(0, CInt(Scalar("select count(*) from relate")))
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RelationWhoseFormulaTheServerRefusesIsNotRecorded()
        LoginSa()
        Dim frm As frmRelate = Relate("A0105", "A0204")
        Try
            ' With tinner pushed, create_relate opens frmFormula for a formula, as the handler
            ' below expects.
            frm.tinner.Pushed = True
            ' the formula form, shown modal, gets a formula with a slip and its 确定
            Using boxes As New MessageBoxWatcher
                Dialogs(Sub() Invoke(frm, "create_relate", Nothing, EventArgs.Empty), [On](Of frmFormula)(Sub(f)
                                                                                                            ' No parentheses around the argument, so the server
                                                                                                            ' rejects the trigger body.
                                                                                                            f.Statement = "abs inserted.A0204"
                                                                                                            Invoke(f, "linkOk_LinkClicked", Nothing, Nothing)
                                                                                                        End Sub))
                Assert.Contains("建立关联字段失败！", boxes.Texts)
            End Using
            ' Neither a relate row nor a trigger may remain after the refusal.
            Assert.Equal(0, CInt(Scalar("select count(*) from relate")))
            Assert.Equal(0, CInt(Scalar("select count(*) from sysobjects where type='TR' and name=@p0", "A02_A0204_update_A0105")))
        Finally
            frm.Close()
        End Try
    End Sub
End Class
