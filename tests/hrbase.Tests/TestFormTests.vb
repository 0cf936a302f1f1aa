Imports System.Data.SqlClient

Public Class TestFormTests
    Private Function ProcText(ByVal name As String) As String
        Return CStr(Scalar("select text from syscomments where id=object_id(@n)", New SqlParameter("@n", name)))
    End Function

    <Fact>
    Public Sub GeneratedProceduresMatchTheSchemaAndStillWork()
        LoginSa()
        Dim before As String = ProcText("zg_calculations_insert")
        GenerateProcedure("calculations")
        Assert.Equal(before, ProcText("zg_calculations_insert"))
        GenerateProcedure("_all")
        Assert.Equal(before, ProcText("zg_calculations_insert"))
        ' a data table gets its procedures too
        Assert.Contains("@A0105" & vbTab & "numeric(18,2)", ProcText("zg_A01_insert"))

        Dim da As SqlDataAdapter = mdlDataAdapter.GetDataAdpterByTableName("calculations")
        Dim dt As New DataTable("calculations")
        da.Fill(dt)
        Dim r As DataRow = dt.NewRow
        r("name") = "gen-test" : r("simple") = 1 : r("isstop") = False
        dt.Rows.Add(r)
        da.Update(dt)
        Assert.True(CInt(r("id")) > 0)
        Assert.Equal("gen-test", CStr(Scalar("select name from calculations where id=" & r("id"))))
    End Sub
End Class
