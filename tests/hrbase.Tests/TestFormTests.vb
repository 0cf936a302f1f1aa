Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

Public Class TestFormTests
    ''' <summary>
    ''' This reads a procedure's source from syscomments. Scalar returns the first column of the
    ''' first row only.
    ''' </summary>
    Private Function ProcText(ByVal name As String) As String
        Return CStr(Scalar("select text from syscomments where id=object_id(@p0)", name))
    End Function

    <Fact>
    Public Sub GeneratedProceduresMatchTheSchemaAndStillWork()
        LoginSa()
        ' Generating for one table and then for _all must leave zg_calculations_insert unchanged.
        ' While _all runs, no message box may appear.
        Dim before As String = ProcText("zg_calculations_insert")
        GenerateProcedure("calculations")
        Assert.Equal(before, ProcText("zg_calculations_insert"))
        Using boxes As New MessageBoxWatcher
            GenerateProcedure("_all")
            Assert.Empty(boxes.Texts)
        End Using
        Assert.Equal(before, ProcText("zg_calculations_insert"))
        ' b_fieldtype's key is no identity column: its update matches the key, its insert reads nothing back
        Assert.DoesNotContain("@@IDENTITY", ProcText("zg_b_fieldtype_insert"))
        ' This calls the generated zg_b_fieldtype_update with every column. It writes length 60,
        ' checks the row with id 1, then sets it back to 50.
        Dim update = Sub(length As Integer) SqlHelper.ExecuteNonQuery(mBase.ConnectionString, CommandType.StoredProcedure, "zg_b_fieldtype_update",
            New SqlParameter("@id", 1), New SqlParameter("@typecname", "单行文字"), New SqlParameter("@type", "varchar"),
            New SqlParameter("@length", length), New SqlParameter("@decimal", 0), New SqlParameter("@smalltype", "字符"))
        update(60)
        Assert.Equal(1, CInt(Scalar("select count(*) from b_fieldtype where length=60 and id=1")))
        update(50)
        ' a data table gets its procedures too
        Assert.Contains("@A0105" & vbTab & "numeric(18,2)", ProcText("zg_A01_insert"))

        ' This inserts a row through the adapter. An id above 0 in the row afterwards shows the
        ' generated key was read back into the DataRow.
        Dim da As SqlDataAdapter = mdlDataAdapter.GetDataAdapterByTableName("calculations")
        Dim dt As New DataTable("calculations")
        da.Fill(dt)
        Dim r As DataRow = dt.NewRow
        r("name") = "gen-test" : r("simple") = 1 : r("isstop") = False
        dt.Rows.Add(r)
        da.Update(dt)
        Assert.True(CInt(r("id")) > 0)
        Assert.Equal("gen-test", CStr(Scalar("select name from calculations where id=@p0", r("id"))))
    End Sub

    <Fact>
    Public Sub TablesAndColumnsFollowTheStructure()
        LoginSa()
        Dim xs As New StructManager
        Dim dt As DataTable = xs.GetDataView.Table
        Dim u As DataRow = dt.NewRow
        ' The structure is built one level at a time, with Update after each: a unit type E under
        ' pid -1, then tables E01 and E02, then three fields of E01.
        u("id") = xs.GetMaxID : u("pid") = -1 : u("fname") = "E" : u("fcname") = "Gen" : u("ftype") = "unittype"
        dt.Rows.Add(u)
        xs.Update()
        For Each t As String In New String() {"E01", "E02"}
            Dim r As DataRow = dt.NewRow
            r("id") = xs.GetMaxID : r("pid") = u("id") : r("fname") = t : r("fcname") = t : r("ftype") = "table"
            dt.Rows.Add(r)
        Next
        xs.Update()
        ' The fields' parent id is read back from structitem after saving, not taken from the
        ' DataRow.
        Dim e01 As Integer = CInt(Scalar("select id from structitem where fname=@p0", "E01"))
        For Each f As String() In New String()() {New String() {"E0101", "单行文字"}, New String() {"E0102", "小数"}, New String() {"E0103", "日期"}}
            Dim r As DataRow = dt.NewRow
            r("id") = xs.GetMaxID : r("pid") = e01 : r("fname") = f(0) : r("fcname") = f(0) : r("ftype") = f(1) : r("flen") = 50 : r("fdec") = 2
            dt.Rows.Add(r)
        Next
        xs.Update()
        cBase.GetDataTable("structitem", True, False)

        UpdateAllTableByStructItem()
        ' Expected results: E01, which holds the fields, has no pid column, while E02 has one.
        ' Each field becomes a column after id and status.
        Assert.Equal("id,status,E0101,E0102,E0103", ColumnList("E01"))
        Assert.Equal("id,pid,status", ColumnList("E02"))
        ' The 小数 field is expected to become a numeric column. The query finds the column's type
        ' by joining syscolumns to systypes on xtype.
        Assert.Equal("numeric", CStr(Scalar("select t.name from syscolumns c inner join systypes t on c.xtype=t.xtype where c.id=object_id(@p0) and c.name=@p1", "E01", "E0102")))

        ' a field taken out of the structure loses its column
        Exec("delete structitem where fname=@p0", "E0102")
        cBase.GetDataTable("structitem", True, False)
        UpdateAllTableByStructItem()
        Assert.Equal("id,status,E0101,E0103", ColumnList("E01"))
    End Sub

    Private Function ColumnList(ByVal table As String) As String
        Dim names As New List(Of String)
        ' The table name is put into the SQL text directly. The names come back in colid order,
        ' which is the table's column order.
        For Each r As DataRow In cBase.GetDataset("select name from syscolumns where id=object_id('" & table & "') order by colid").Tables(0).Rows
            names.Add(CStr(r(0)))
        Next
        Return String.Join(",", names)
    End Function

    <Fact>
    Public Sub AUnitTypeWithoutStructureShowsAnEmptyTree()
        LoginSa()
        ' The unit type is added with no items under it, so selecting it must give a tree with no
        ' nodes.
        Exec("insert structitem (pid, fname, fcname, ftype, isstop) values (-1, 'G', 'G', 'unittype', 0)")
        cBase.GetDataTable("structitem", True, False)
        Dim f As New frmTest
        f.Show()
        Try
            f.cbUnitType.SelectedValue = CInt(Scalar("select id from structitem where fname='G'"))
            Assert.Empty(f.tvStructItem.Nodes)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RandomValuesAreWrittenInTheKindOfTheField()
        LoginSa()
        ' The highest existing id, or 0 when A01 is empty, marks where the three rows added below
        ' begin.
        Dim before As Integer = CInt(Scalar("select isnull(max(id), 0) from A01"))
        For i As Integer = 1 To 3
            Exec("insert A01 (status, A0101) values (1, @p0)", "Z" & i)
        Next
        generaterandvalue("A01.A0104", EditType.TreeViewBox)
        generaterandvalue("A01.A0102", EditType.myComboBox)
        generaterandvalue("A01.A0103", EditType.myDTPicker)
        generaterandvalue("A01.A0106", EditType.IntegerTextBox)
        generaterandvalue("A01.A0109", EditType.MemoTextBox)
        generate_a0101()
        For Each r As DataRow In cBase.GetDataset("select * from A01 where id > " & before).Tables(0).Rows
            ' Each field is checked against its edit type. A0104 must point to a code item of
            ' collection 1155, A0103 must fall within the last 8001 days, and A0101 is rewritten
            ' to Z followed by two capital letters.
            Assert.Equal(1155, CInt(Scalar("select collectid from codeitem where id=@p0", r("A0104"))))
            Assert.Contains(CStr(r("A0102")), New String() {"男", "女"})
            Assert.InRange(CDate(r("A0103")), Now.AddDays(-8001), Now)
            Assert.True(CInt(r("A0106")) >= 0)
            Assert.Matches("^[A-Z]{2}$", CStr(r("A0109")))
            Assert.Matches("^Z[A-Z]{2}$", CStr(r("A0101")))
        Next

        AddNewSubRecord("A02")
        ' one current sub-record for each person
        Assert.Equal(3, CInt(Scalar("select count(*) from A02 where status=1 and pid > @p0", before)))
    End Sub
End Class
