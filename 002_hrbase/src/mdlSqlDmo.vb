' Keeps the database's tables and stored procedures in line with the structure that the
' application describes in its own tables. UpdateAllTableByStructItem reads the "structitem" rows
' marked as tables and creates any table that is missing. It adds or updates each described column
' through the b_addcolumn procedure and drops undescribed columns through b_dropcolumn.
' GenerateProcedure hands script generation to GenerateScripts. FullDataType and Bracket build
' pieces of column definitions. The SQL-DMO routines connect with ServerName, UserName and
' decrypt(UserPsd), then open DatabaseName.
Imports System.Web.Services.Protocols
Imports Microsoft.ApplicationBlocks.Data
Imports SQLDMO
Imports System.ComponentModel.TypeConverter
Imports System.Reflection
Imports System.Windows.Forms.TreeView
Imports System.Windows.Forms.TreeNode

Imports Microsoft.Win32
Imports System.Data.SqlTypes
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports stdole

Module mdlSqlDmo
#Region "创建存储过程"
    Private Sub CreateScript(ByRef Procedure As IProcedures)

    End Sub
    ''' <summary>
    ''' Returns whatever GenerateScripts.Execute reports for the table. For "codeitem" it also
    ''' clears a flag column in pconfig, whose name is the table name followed by "structchanged",
    ''' giving "codeitemstructchanged".
    ''' </summary>
    Public Function GenerateProcedure(ByVal tblName As String) As Boolean
        Dim objGenerate As New GenerateScripts()
        GenerateProcedure = objGenerate.Execute(tblName)

        If tblName = "codeitem" Then
            SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, "update pconfig set " & tblName & "structchanged=0")
        End If
    End Function '创建一个存储过程，不管是更改还是新建

    ''' <summary>
    ''' Adds precision and scale, or length, only to the types that take them. For example, numeric
    ''' with precision 10 and scale 2 gives "numeric(10,2)", varchar of length 50 gives
    ''' "varchar(50)", and int stays "int".
    ''' </summary>
    Public Function FullDataType(ByVal Column As Column) As String
        Dim str As String
        With Column
            Select Case .PhysicalDatatype
                Case "numeric", "decimal"
                    str = .PhysicalDatatype & "(" & .NumericPrecision & "," & .NumericScale & ")"
                Case "binary", "char", "nchar", "nvarchar", "varchar", "varbinary"
                    str = .PhysicalDatatype & "(" & .Length & ")"
                Case Else
                    str = .PhysicalDatatype
            End Select
        End With
        Return str
    End Function '构建一个字段的定义串
    ''' <summary>
    ''' Wraps a name as a SQL Server identifier, so "my col" becomes "[my col]". A "]" inside the
    ''' value is not escaped.
    ''' </summary>
    Public Function Bracket(ByVal Value As String) As String
        Return "[" & Value & "]"
    End Function
#End Region
#Region "更新数据结构"
    '更新所有的表结构，根据structitem的描述，更新这个表结构
    Public Sub UpdateAllTableByStructItem()
        Dim svr As SQLServer
        Dim db As Database
        svr = New SQLServerClass()
        svr.Connect(ServerName, UserName, decrypt(UserPsd))
        db = svr.Databases.Item(DatabaseName)
        svr = Nothing

        ' A single open connection serves both prepared commands for every table. Only the
        ' parameter values change on each call.
        Dim cn As New SqlClient.SqlConnection(ConnectionString)
        Dim cm As New SqlClient.SqlCommand("b_addcolumn", cn)
        cm.CommandType = CommandType.StoredProcedure
        cm.Parameters.Add("@type", SqlDbType.NVarChar, 20)
        cm.Parameters.Add("@length", SqlDbType.Int)
        cm.Parameters.Add("@decimal", SqlDbType.Int)
        cm.Parameters.Add("@table", SqlDbType.NVarChar, 20)
        cm.Parameters.Add("@columnname", SqlDbType.NVarChar, 20)
        cm.Parameters.Add("@default", SqlDbType.NVarChar, 500)
        cm.Parameters.Add("@allownull", SqlDbType.Bit)

        Dim cm2 As New SqlClient.SqlCommand("b_dropcolumn", cn)
        cm2.CommandType = CommandType.StoredProcedure
        cm2.Parameters.Add("@table", SqlDbType.NVarChar, 20)
        cm2.Parameters.Add("@columnname", SqlDbType.NVarChar, 20)
        cn.Open()

        Dim tblName As String

        Dim dvTable As DataView = GetDataView("structitem", False)
        dvTable.RowFilter = "typestring='table'"
        Dim I As Integer
        Dim sqlstr As String, sql As String
        Dim dt As DataTable
        Dim bHasData As Boolean
        Dim id As Integer
        For I = 0 To dvTable.Count - 1
            tblName = CStr(dvTable(I).Item("fname"))
            ' An id of 0 is taken to mean the table does not exist yet, so it is created with just
            ' id, optional pid and status.
            id = CInt(ExecuteScalar("select id from sysobjects where name='" & tblName & "'", CommandType.Text))
            If (id = 0) Then
                '如果数据库中没有这个表，则创建之
                sql = "CREATE TABLE " & tblName & " ([id] [int] IDENTITY (1, 1) NOT NULL ,"
                ' Tables whose name ends in "01", such as "a01", get no pid column. Others, such
                ' as "a04", get a pid.
                sql &= IIf(VB.Right(tblName, 2) = "01", "", "[pid] [int] NOT NULL ,")
                sql &= "status int not null CONSTRAINT DF_" & tblName & "_status default 0,"
                sql &= "CONSTRAINT [pk_" & tblName & "] PRIMARY KEY  CLUSTERED ([id])  ON [PRIMARY] ) ON [PRIMARY]"
                ExecuteNonQuery(sql, CommandType.Text)
                bHasData = False
            Else
                bHasData = CInt(ExecuteScalar("select count(*) from " & tblName, CommandType.Text)) > 0
            End If
            ' The same view is refiltered to the table item's child rows, which describe its
            ' columns. This is why the filter must be restored before the outer loop moves to the
            ' next index.
            dvTable.RowFilter = "pid=" & CInt(dvTable(I).Item("id")).ToString()
            sqlstr = ""

            For I1 As Integer = 0 To dvTable.Count - 1
                cm.Parameters("@type").Value = dvTable(I1).Item("typestring")
                cm.Parameters("@length").Value = dvTable(I1).Item("flen")
                cm.Parameters("@decimal").Value = dvTable(I1).Item("fdec")
                cm.Parameters("@table").Value = tblName
                cm.Parameters("@columnname").Value = dvTable(I1).Item("fname")
                cm.Parameters("@default").Value = dvTable(I1).Item("defaultval")
                ' Every column is added as nullable, whatever structitem says.
                cm.Parameters("@allownull").Value = 1
                cm.ExecuteNonQuery()

                sqlstr &= "'" & dvTable(I1).Item("fname") & "',"
            Next
            ' The described column names plus the three fixed columns form the keep list. With
            ' items a0101 and a0102 it reads 'a0101','a0102','id','pid','status'. With no items,
            ' only the fixed columns remain, so every other column is dropped.
            sqlstr &= "'id','pid','status'"
            sql = "select name from syscolumns where id=object_id('" & tblName & "') and name not in (" & sqlstr & ")"

            dt = GetDataset(sql, CommandType.Text).Tables(0)
            For I1 As Integer = 0 To dt.Rows.Count - 1
                cm2.Parameters("@table").Value = tblName
                cm2.Parameters("@columnname").Value = dt.Rows(I1).Item("name")
                cm2.ExecuteNonQuery()
            Next

            dvTable.RowFilter = "typestring='table'"
        Next
        cn.Close()
    End Sub
    Public Sub EncryptStoreProc()
        Dim svr As SQLServer, db2 As Database2, st2 As StoredProcedure2
        svr = New SQLServerClass()
        svr.Connect(ServerName, UserName, decrypt(UserPsd))
        db2 = CType(svr.Databases.Item(DatabaseName), Database2)
        svr = Nothing
        ' Each stored procedure's text is assigned back to itself and the object is passed to
        ' StoredProcedures.Add.
        For Each st2 In db2.StoredProcedures
            st2.Text = st2.Text
            db2.StoredProcedures.Add(CType(st2, StoredProcedure))
        Next
    End Sub
#End Region
End Module
