' Builds SqlDataAdapter objects whose select, insert, update and delete commands come either from
' SQL text stored in a DataView or from stored procedures named by the "zg_<table>_<type>" rule in
' GetProcedureName. It also keeps clones of adapters in a module-level Hashtable keyed by view and
' table name. Parameters are attached in one of two ways. The four-argument FillCommandParameter
' derives them from field metadata rows and their edit types. The one-argument overload asks the
' database for a stored procedure's parameter list through b_getprocedureparam. Each builder gives
' all its commands one new SqlConnection built from ConnectionString and maps the "id" column of
' the table named after tblname.
Imports System.Data.SqlClient
Imports System.Data.Common
Imports Microsoft.ApplicationBlocks.Data

Friend Module mdlDataAdapter
    ''' <summary>
    ''' Keyed by "viewName-tableName", for example view "v1" with table "t02" gives "v1-t02".
    ''' </summary>
    Dim daCache As New System.Collections.Hashtable

    Public Sub CacheDataAdapter(ByVal viewName As String, ByVal tableName As String, ByVal da As SqlDataAdapter)
        Dim s1 As String = viewName & "-" & tableName
        ' Hashtable.Add throws if the key is already present, so each view/table pair can be
        ' cached once. The stored value is a clone, not the caller's adapter.
        daCache.Add(s1, CType(da, System.ICloneable).Clone)
    End Sub

    Public Function GetCachedDataAdapter(ByVal viewName As String, ByVal tableName As String) As SqlDataAdapter
        '从Hashtable缓存中取出数据数据适配器，
        Dim s1 As String
        s1 = viewName & "-" & tableName
        ' A missing key returns Nothing. Every call for a key returns the same cached instance, so
        ' changes made through it are seen by later callers.
        GetCachedDataAdapter = daCache(s1)
    End Function


    Public Sub FillCommandParameter(ByRef cmd As SqlCommand, ByVal dvfields As DataView, ByVal t As String, ByVal tname As String)
        ' The delete path receives Nothing for dvfields, so the filter is skipped there. Otherwise
        ' the filter is left on the caller's view after return.
        If t <> "delete" Then
            dvfields.RowFilter = "tname='" & tname & "'"
        End If
        Dim myparam As SqlParameter
        Dim i As Integer
        Dim fname As String

        Select Case t
            Case "selectall"
            Case "delete"
                myparam = New SqlParameter
                myparam.ParameterName = "@id"
                myparam.DbType = DbType.Int32
                myparam.SourceColumn = "id"
                cmd.Parameters.Add(myparam)
            Case "insert", "update"
                For i = 0 To dvfields.Count - 1
                    myparam = New SqlParameter
                    ' Only the text before the first space of "name" is used, so a row "age int"
                    ' gives parameter "@age" bound to column "age".
                    fname = Split(dvfields(i)("name").ToString, " ")(0)
                    myparam.ParameterName = "@" & fname
                    myparam.SourceColumn = fname
                    ' Edit types not listed here, such as ImageBox or BlobFile, leave DbType
                    ' unset.
                    Select Case GetStructItemTypeID(fname)
                        Case EditType.CheckBox
                            myparam.DbType = DbType.Boolean
                        Case EditType.IntegerTextBox, EditType.TreeViewBox
                            myparam.DbType = DbType.Int32

                        Case EditType.NumericTextBox
                            myparam.DbType = DbType.Decimal
                        Case EditType.StringTextBox, EditType.MemoTextBox, EditType.myDTPicker, EditType.myComboBox
                            myparam.DbType = DbType.String
                    End Select
                    cmd.Parameters.Add(myparam)
                    myparam = Nothing
                Next
                myparam = New SqlParameter
                myparam.ParameterName = "@status"
                myparam.DbType = DbType.Int32
                myparam.SourceColumn = "status"
                cmd.Parameters.Add(myparam)

                ' For example, "t01" gets no @pid, while "t02" gets @pid bound to the "pid"
                ' column.
                If Right(tname, 2) <> "01" Then
                    myparam = New SqlParameter
                    myparam.ParameterName = "@pid"
                    myparam.DbType = DbType.Int32
                    myparam.SourceColumn = "pid"
                    cmd.Parameters.Add(myparam)
                End If

        End Select
        If t = "update" Then
            myparam = New SqlParameter
            myparam.ParameterName = "@id"
            myparam.DbType = DbType.Int32
            myparam.SourceColumn = "id"
            cmd.Parameters.Add(myparam)
        End If

        cmd.CommandType = CommandType.Text
    End Sub

    ''' <summary>
    ''' Only SelectCommand is set, so this adapter is for filling, not for saving changes.
    ''' </summary>
    Public Function GetDataAdapterBySql(ByVal sql As String) As SqlDataAdapter
        Dim da As New SqlDataAdapter
        Dim cn As New SqlConnection(ConnectionString)
        da.SelectCommand = New SqlCommand(sql, cn)
        da.SelectCommand.CommandType = CommandType.Text
        Return da
    End Function


    ''' <summary>
    ''' For tblname "t02", each command's SQL is taken from the dvSql row named "zg_t02_selectall",
    ''' "zg_t02_insert", and so on. UpdateRowSource.Both writes output parameters and the first
    ''' returned row back into the DataRow after insert and update.
    ''' </summary>
    Public Function GetDataAdapterByDataView(ByVal tblname As String, ByVal dvSql As DataView, ByVal dvFields As DataView) As SqlDataAdapter
        Dim da As New SqlDataAdapter
        Dim cn As New SqlConnection(ConnectionString)
        da.SelectCommand = New SqlCommand(GetSql(dvSql, GetProcedureName(tblname, "selectall")), cn)
        da.SelectCommand.CommandType = CommandType.Text
        da.InsertCommand = New SqlCommand(GetSql(dvSql, GetProcedureName(tblname, "insert")), cn)
        FillCommandParameter(da.InsertCommand, dvFields, "insert", tblname)
        da.InsertCommand.UpdatedRowSource = UpdateRowSource.Both
        da.UpdateCommand = New SqlCommand(GetSql(dvSql, GetProcedureName(tblname, "update")), cn)
        FillCommandParameter(da.UpdateCommand, dvFields, "update", tblname)
        da.UpdateCommand.UpdatedRowSource = UpdateRowSource.Both
        da.DeleteCommand = New SqlCommand(GetSql(dvSql, GetProcedureName(tblname, "delete")), cn)
        FillCommandParameter(da.DeleteCommand, Nothing, "delete", tblname)
        ' Only "id" is mapped explicitly. Other columns rely on the adapter's default name
        ' matching.
        da.TableMappings.Add(New DataTableMapping(tblname, tblname, New DataColumnMapping() {New DataColumnMapping("id", "id")}))

        Return da
    End Function
    Private Function GetSql(ByVal dv As DataView, ByVal procName As String) As String
        ' The filter stays on dv after return. If no row matches, dv(0) throws.
        dv.RowFilter = "name='" & procName & "'"
        Return CType(dv(0)("sql"), String)
    End Function
    Public Function GetDataAdapterByTableName(ByVal tblName As String) As SqlDataAdapter
        Dim procSel, procUpdate, procInsert, procDel As String
        procSel = GetProcedureName(tblName, "selectall")
        procUpdate = GetProcedureName(tblName, "update")
        procInsert = GetProcedureName(tblName, "insert")
        procDel = GetProcedureName(tblName, "delete")
        ' The names are passed in the order select, update, delete, insert to match the overload's
        ' parameters.
        Return GetDataAdapterByTableName(tblName, procSel, procUpdate, procDel, procInsert)
    End Function
    Public Function GetDataAdapterByTableName(ByVal tblName As String, ByVal procSelect As String, _
                            Optional ByVal procUpdate As String = "", _
                            Optional ByVal procDelete As String = "", _
                            Optional ByVal procInsert As String = "") As SqlDataAdapter
        Dim da As New SqlDataAdapter
        Dim cn As New SqlConnection(ConnectionString)
        ' An empty name falls back to the naming rule, so callers can override only some commands.
        If procSelect = "" Then procSelect = GetProcedureName(tblName, "selectall")
        If procUpdate = "" Then procUpdate = GetProcedureName(tblName, "update")
        If procInsert = "" Then procInsert = GetProcedureName(tblName, "insert")
        If procDelete = "" Then procDelete = GetProcedureName(tblName, "delete")
        da.SelectCommand = New SqlCommand(procSelect, cn)
        da.SelectCommand.CommandType = CommandType.StoredProcedure
        da.InsertCommand = New SqlCommand(procInsert, cn)
        ' This must follow the command's construction, because the overload looks up parameters by
        ' cmd.CommandText. That means one database round trip per command.
        FillCommandParameter(da.InsertCommand)
        da.UpdateCommand = New SqlCommand(procUpdate, cn)
        FillCommandParameter(da.UpdateCommand)
        da.DeleteCommand = New SqlCommand(procDelete, cn)
        FillCommandParameter(da.DeleteCommand)
        da.TableMappings.Add(New DataTableMapping(tblName, tblName, New DataColumnMapping() {New DataColumnMapping("id", "id")}))
        Return da
    End Function

    Public Sub FillCommandParameter(ByRef cmd As SqlCommand)
        Dim dt As DataTable
        ' Expects the returned rows to carry "name" and "type" columns.
        Dim ds As DataSet = SqlHelper.ExecuteDataset(ConnectionString, CommandType.StoredProcedure, "b_getprocedureparam", New SqlParameter("@proc_name", cmd.CommandText))
        dt = ds.Tables(0)
        Dim dr As DataRow
        Dim myparam As SqlParameter
        Dim ptype As String
        For Each dr In dt.Rows
            myparam = New SqlParameter()
            myparam.ParameterName = dr("name").ToString
            ptype = dr("type").ToString
            ' Types not matched here, such as datetime, leave DbType unset.
            If ptype = "numeric" Then
                myparam.DbType = DbType.Decimal
            ElseIf ptype = "int" Then
                myparam.DbType = DbType.Int32
            ElseIf ptype = "nvarchar" OrElse ptype = "varchar" OrElse ptype = "text" OrElse ptype = "ntext" Then
                myparam.DbType = DbType.String
            ElseIf ptype = "bit" Then
                myparam.DbType = DbType.Boolean
            End If
            ' The source column is the name without its first character, so "@salary" binds to
            ' column "salary".
            myparam.SourceColumn = Mid(dr("name"), 2)
            cmd.Parameters.Add(myparam)
            myparam = Nothing
        Next
        cmd.CommandType = CommandType.StoredProcedure
    End Sub

    ''' <summary>
    ''' For example, ("t02", "insert") gives "zg_t02_insert".
    ''' </summary>
    Public Function GetProcedureName(ByVal tbl As String, ByVal pt As String) As String
        '当有表的名称之后，加上proc类型，就可以确定一个过程的名称
        '现在采用的是前缀，统一名称的办法。
        Return "zg_" & tbl & "_" & pt
    End Function
End Module
