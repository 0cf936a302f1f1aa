Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient
Imports System.IO

Module mdlCondition
    ''' <summary>
    ''' Builds FROM and WHERE text from condition XML, putting SQL_SPLITSTRING (CRLF) before each
    ''' clause so GetCombineSql can split them later. The XML must hold a "condition" table and a
    ''' "param" table whose first row has includehistory.
    ''' </summary>
    Public Function GetFromAndWhere(ByVal tblname As String, ByVal strwherexml As String) As String
        If strwherexml.Equals("") Then
            Return SQL_SPLITSTRING & FromString & tblname
        End If

        Dim sr As New StringReader(strwherexml)
        Dim ds As New DataSet
        ds.ReadXml(sr)
        sr.Close()

        Dim dt As DataTable = ds.Tables("condition")
        '包括历史记录
        Dim includehistory As Boolean = IIf(ds.Tables("param").Rows(0).Item("includehistory") = 1, True, False)

        Dim name As String = ""
        ' Each joined code table gets its own alias: codeitem0, codeitem1, ...
        Dim prefix As String = "codeitem"
        Dim join As String = ""
        Dim strcondition As String = ""
        Dim table01 As String, fromsql As String
        Dim pname As String
        Dim i As Integer
        ' i starts at 0 and counts only rows with a joinfield, so the aliases run codeitem0,
        ' codeitem1 and so on in row order.
        For Each dr As DataRow In dt.Rows
            If GetText(dr.Item("joinfield")) <> "" Then
                table01 = prefix & i.ToString
                ' The condition uses the part of fname after its dot, re-qualified with the alias;
                ' fname "a01.name" with alias codeitem0 becomes codeitem0.name.
                name = table01 & "." & Split(CType(dr.Item("fname"), String), ".")(1)
                pname = Split(CType(dr.Item("joinfield"), String), ".")(0)
                strcondition = strcondition & AddSpace(CType(dr.Item("lbracket") + name + dr.Item("operand") + dr.Item("val") + dr.Item("rbracket") + _
                AddSpace(CType(dr.Item("combine"), String)), String))
                ' The code field holds the code item's id.
                join = join & " inner join codeitem " & table01 & " on " & dr.Item("joinfield") & "=" & table01 & ".id"
                ' Without history, a table whose name does not end in MasterColl_SUFFIX ("01") is
                ' limited to status=1. For joined rows, this filter goes into the ON clause on the
                ' joinfield's table.
                If (Not includehistory) And (Right(pname, 2) <> MasterColl_SUFFIX) Then
                    join = join & " and " & pname & ".status=1"
                End If
                i += 1
            Else
                pname = Split(CType(dr.Item("fname"), String), ".")(0)
                ' Plain rows concatenate lbracket, fname, operand and val directly, so val must
                ' already carry any quotes the SQL needs.
                strcondition = strcondition + (AddSpace(CType(dr.Item("lbracket"), String)) + dr.Item("fname") + dr.Item("operand") + dr.Item("val"))
                If (Not includehistory) And (Right(pname, 2) <> MasterColl_SUFFIX) Then
                    ' The status filter goes before rbracket, so it stays inside the row's own
                    ' brackets and its combine operator.
                    strcondition = strcondition + " and " + pname + ".status=1"
                End If
                strcondition = strcondition + (dr.Item("rbracket") + AddSpace(CType(dr.Item("combine"), String)))
            End If

        Next
        fromsql = tblname & join
        ' Left(strcondition, Len - 4) cuts the trailing characters that the last row's combine
        ' text added. Each clause starts on its own CRLF-separated line.
        Return (SQL_SPLITSTRING & FromString + fromsql + SQL_SPLITSTRING + WhereString + Left(strcondition, Len(strcondition) - 4))
    End Function

    ''' <summary>
    ''' Returns strXml's condition rows followed by copies of origXml's rows; an empty origXml
    ''' leaves only the new rows.
    ''' </summary>
    Private Function GetCombineCondition(ByVal strXml As String, ByVal origXml As String) As DataTable
        Dim sr As New StringReader(strXml)
        Dim ds As New DataSet
        ds.ReadXml(sr)
        sr.Close()

        Dim dt As DataTable = ds.Tables("condition")
        If origXml <> "" Then
            Dim ds1 As New DataSet
            sr = New StringReader(origXml)
            ds1.ReadXml(sr)
            For Each dr1 As DataRow In ds1.Tables("condition").Rows
                dt.ImportRow(dr1)
            Next
        End If

        Return dt
    End Function

    Private Function GetCombineSql(ByVal origSql As String, ByVal newCondition As String) As String
        Dim ss As String()
        ' If a WHERE is already present the new condition is ANDed on; otherwise it opens a new
        ' WHERE.
        If origSql.IndexOf(WhereString) > 0 Then
            newCondition = " AND " & newCondition
        Else
            newCondition = WhereString & newCondition
        End If
        If origSql.IndexOf(OrderbyString) > 0 Then
            ' With ORDER BY present, the SQL is split on CRLF and the condition is appended to the
            ' third line. For SELECT / FROM / WHERE / ORDER BY lines, it lands at the end of the
            ' WHERE line, before ORDER BY.
            ss = Split(origSql, SQL_SPLITSTRING)
            ss(2) = ss(2) + newCondition
            Return Join(ss, SQL_SPLITSTRING)
        Else
            Return origSql & newCondition
        End If
    End Function

    Public Function GenerateConditionXml(ByVal unittype As Integer, ByVal fname As String, ByVal operand As String, ByVal val As String, ByVal depict As String) As String
        Dim ds As New DataSet
        ' ConditionTemplate must already contain one param row and one condition row, because only
        ' row 0 of each is filled.
        Dim sr As New StringReader(ConditionTemplate)
        ds.ReadXml(sr)
        sr.Close()

        With ds.Tables("param").Rows(0)
            .Item("unittype") = unittype
            .Item("tableid") = mdlStructItem.GetMasterCollID(unittype)
            ' includehistory 0 makes GetFromAndWhere add the status=1 filter, and the empty
            ' joinfield below sends the row down its plain, unjoined branch.
            .Item("includehistory") = 0
        End With

        With ds.Tables("condition").Rows(0)
            .Item("lbracket") = ""
            .Item("fname") = fname
            .Item("operand") = operand
            .Item("val") = val
            .Item("rbracket") = ""
            .Item("combine") = "AND"
            .Item("joinfield") = ""
            .Item("depict") = depict
        End With

        Dim sw As New StringWriter
        ds.WriteXml(sw)
        sw.Close()
        Return sw.ToString
    End Function

End Module
