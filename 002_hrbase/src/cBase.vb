' Keeps a process-wide DataSet cache of lookup tables for the HR program, plus thin helpers over
' SqlHelper. FillDataSetCache, called from ValidateLogin, reads the user's warrant XML and
' rebuilds the cache. It stores each table's SELECT text in strSQL under the same key as the
' table, so UpdateDataTable can later refresh a table from its stored query. Code items are loaded
' lazily per collect id, and AlreadyLoadCollectID records which ids are present. Tree view boxes
' are bound to private copies of cached rows. All state is Shared, so FillDataSetCache must run
' before any member reads dsCache or strSQL.
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

''' <summary>
''' 加载结构、菜单、控制缓存
''' </summary>
''' <remarks></remarks>
Public Class cBase
    ''' <summary>
    ''' Tables are named by the same keys used in strSQL, for example "codeitem" or "pconfig".
    ''' </summary>
    Private Shared dsCache As DataSet
    ''' <summary>
    ''' Maps each cache key to its query text. The "codeitem" entry has no WHERE, so callers append
    ''' one per collect id.
    ''' </summary>
    Private Shared strSQL As Collection
    Public Shared Warrant_MenuList As String

    ''' <summary>
    ''' Collect ids whose code items are already in the codeitem table. FillDataSetCache empties it
    ''' whenever the cache is rebuilt.
    ''' </summary>
    Public Shared AlreadyLoadCollectID As New ArrayList

    Public Shared Sub UpdateDataTable(ByVal key As String)
        Dim da As New SqlDataAdapter
        Dim cnn As SqlConnection


        cnn = New SqlConnection(hr_base.ConnectionString)
        '设置cnn  set cnn 
        da.SelectCommand = New SqlCommand(CStr(strSQL(key)), cnn)
        da.SelectCommand.CommandType = CommandType.Text

        ' Fill appends rows, so the table is emptied first to avoid duplicates. For "codeitem" the
        ' stored text has no WHERE, so this reloads every code item.
        dsCache.Tables(key).Clear()
        da.Fill(dsCache, key)
        ' The configuration row may have changed, so the shared settings are parsed again from it.
        If key = "pconfig" Then
            SetPublicParam()
        End If

    End Sub

    Public Shared Function GetUnitTypeDataTable() As DataTable
        ' Lists the top-level struct items (pid = -1) with fname and fcname joined by a space as
        ' fcname.
        Return cBase.GetDataset("select id,fname +' '+ fcname as fcname from structitem where pid=-1", CommandType.Text).Tables(0)

    End Function

    Public Shared Function GetCodeItemDataRows(ByVal collectid As Integer, Optional ByVal reload As Boolean = False) As DataRow()
        If reload = True Then
            Dim rows() As DataRow
            ' On reload, this collect's cached rows are marked deleted. AcceptChanges then removes
            ' them from the table, so the refill below does not duplicate them.
            rows = dsCache.Tables("codeitem").Select("collectid=" & collectid.ToString)
            If rows.Length > 0 Then
                For i As Integer = rows.Length - 1 To 0 Step -1
                    rows(i).Delete()
                Next
            End If
            dsCache.Tables("codeitem").AcceptChanges()
        End If
        If reload = True OrElse AlreadyLoadCollectID.IndexOf(collectid) = -1 Then
            Dim da As SqlDataAdapter
            Dim cnn As SqlConnection

            ' For collect id 7 this gives "select * from codeitem  where collectid=7 order by
            ' code".
            Dim sqls As String = strSQL("codeitem") + String.Format(" where collectid={0} order by code", collectid.ToString)
            da = New SqlDataAdapter
            cnn = New SqlConnection(hr_base.ConnectionString)
            '设置cnn  set cnn 
            da.SelectCommand = New SqlCommand(sqls, cnn)
            da.SelectCommand.CommandType = CommandType.Text


            da.Fill(dsCache, "codeitem")
            ' The check keeps a reload from adding the same id twice.
            If AlreadyLoadCollectID.IndexOf(collectid) = -1 Then
                AlreadyLoadCollectID.Add(collectid)
            End If

        End If
        Return dsCache.Tables("codeitem").Select("collectid=" & collectid.ToString)

    End Function

    ''' <summary>
    ''' When updatecache is True, the table is refreshed from its stored query first. When returnval
    ''' is False, the function only refreshes and returns Nothing.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal key As String, Optional ByVal updatecache As Boolean = False, Optional ByVal returnval As Boolean = True) As DataTable
        If updatecache Then
            UpdateDataTable(key)
        End If
        If returnval Then
            Return dsCache.Tables(key)
        End If

    End Function

    Public Shared Function GetDataView(ByVal key As String, Optional ByVal updatecache As Boolean = False) As DataView
        Return GetDataTable(key, updatecache, True).DefaultView
    End Function

    Public Shared Function IsSysAdmin() As Boolean
        ' True only when the server-role check returns 1 for the current login.
        Return hr_base.GetInt(ExecuteScalar("select IS_SRVROLEMEMBER ('sysadmin')", CommandType.Text)) = 1
    End Function

    ''' <summary>
    ''' The username is compared with lower(name), so it must be passed in lowercase to match. An
    ''' empty connstring is replaced by the program's own before the members lookup below.
    ''' </summary>
    Public Shared Sub FillDataSetCache(ByVal connstring As String, ByVal username As String)
        Dim da As SqlDataAdapter
        Dim cnn As SqlConnection
        Dim str As String
        Dim menulist As String
        Dim viewlist As String
        Dim departlist As String

        If connstring = "" Then connstring = hr_base.ConnectionString
        ' The warrant column holds an XML document. A Nothing username is passed as an empty
        ' string.
        menulist = hr_base.GetText(SqlHelper.ExecuteScalar(connstring, CommandType.Text, "select warrant from members where lower(name)=@name", New SqlParameter("@name", If(username, ""))))
        ' An empty result means no member matched. The exception ends the load, and ValidateLogin
        ' returns its message.
        If menulist = "" Then
            Throw New Exception("没有这个用户。")
        End If
        Dim warrantdataset As New DataSet
        Dim sr As New IO.StringReader(menulist)
        warrantdataset.ReadXml(sr)
        sr.Close()

        Dim warrantrow As DataRow
        ' The first row of the warrant table carries viewlist, departlist and menulist.
        warrantrow = warrantdataset.Tables("warrant").Rows(0)

        ' viewlist and departlist end with one separator, which is cut off here. For example
        ' "3;5;" becomes "3,5" for the IN list below. An empty list means no view and no department.
        viewlist = Left(warrantrow("viewlist"), Math.Max(Len(warrantrow("viewlist")) - 1, 0))
        viewlist = viewlist.Replace(";", ",")
        ' "NULL" keeps the later IN clause valid: "id in (NULL)" matches no rows.
        If viewlist = "" Then viewlist = "NULL"
        departlist = Left(warrantrow("departlist"), Math.Max(Len(warrantrow("departlist")) - 1, 0))
        Warrant_MenuList = warrantrow("menulist")
        ' Collection.Add fails on a key that already exists, so a new collection is needed before
        ' the keys are added again on a repeat login.
        strSQL = New Collection
        '填充集合
        'set collection
        cnn = New SqlConnection(connstring)
        If dsCache IsNot Nothing Then dsCache.Clear() : dsCache = Nothing
        dsCache = New DataSet
        AlreadyLoadCollectID.Clear()
        ' One adapter and connection serve every fill below. Fill opens the closed connection
        ' itself and closes it again afterwards.
        da = New SqlDataAdapter

        '结构集
        'struct dataset

        str = "select id,code,name,pid from codecollect"
        da.SelectCommand = New SqlCommand(str, cnn)
        da.SelectCommand.CommandType = CommandType.Text

        da.Fill(dsCache, "codecollect")
        strSQL.Add(str, "codecollect")


        str = "select * from codeitem "
        ' Only rows with collectid 0 are loaded here, which creates the codeitem table with its
        ' columns for later Clone calls. Items of other collects are fetched by
        ' GetCodeItemDataRows. The stored text is saved without the WHERE.
        da.SelectCommand.CommandText = str + " where collectid=0"
        da.Fill(dsCache, "codeitem")
        strSQL.Add(str, "codeitem")

        str = "select * from b_fieldtype"
        da.SelectCommand.CommandText = str

        da.Fill(dsCache, "b_fieldtype")
        strSQL.Add(str, "b_fieldtype")


        '获取信息集的结构
        'get struct from collectlist

        str = "select t.id as type,c.code as name,c.name as cname,c.listitem as data,c.flag as collectid,pid,colorder,c.nullable,c.defaultval,0 as funique from codecollect c inner join b_fieldtype t on c.fieldtype=t.typecname where c.pid>0 ORDER BY c.colorder"

        da.SelectCommand.CommandText = str
        ' Holds the field definitions of each collect (rows with pid > 0) in colorder, joined to
        ' their field type, with funique fixed at 0.
        da.Fill(dsCache, "collectstruct")
        strSQL.Add(str, "collectstruct")



        '配置datable
        str = "select * from pconfig"
        da.SelectCommand.CommandText = str
        da.Fill(dsCache, "pconfig")
        strSQL.Add(str, "pconfig")
        '信息项集合

        str = "select s.id,s.fname,s.fcname,t.id as type,s.ftype as typestring,s.flen,s.fdec,s.collectid,s.dispmember,s.data,s.checkrule,s.formula,s.defaultval,s.nullable,s.funique,s.pid  from structitem s left join b_fieldtype t on s.ftype=t.typecname where s.isstop=0 or s.isstop is null"

        da.SelectCommand.CommandText = str
        da.Fill(dsCache, "structitem")
        strSQL.Add(str, "structitem")
        '条件运算符
        str = "select * from conditionopera ORDER BY corder"
        da.SelectCommand.CommandText = str
        da.Fill(dsCache, "conditionopera")
        strSQL.Add(str, "conditionopera")
        '用户视图 
        If username.ToLower = "sa" Then
            ' The sa login sees every view. Other users see only ids from their viewlist, so "3,5"
            ' gives "where id in (3,5)".
            str = "select * from views "
        Else
            str = String.Format("select * from views where id in ({0})", viewlist)
        End If
        da.SelectCommand.CommandText = str
        da.Fill(dsCache, "views")
        strSQL.Add(str, "views")
        'relate
        str = "select * from relate "

        da.SelectCommand.CommandText = str
        da.Fill(dsCache, "relate")
        strSQL.Add(str, "relate")

    End Sub

    Public Shared Function ValidateLogin( _
        ByVal connstring As String, _
        ByVal username As String) As String
        Try
            FillDataSetCache(connstring, username)


            ' Once the cache is filled, the embedded bitmap strip is split into 16-by-16 images,
            ' with silver treated as transparent.
            mainImageList.ColorDepth = ColorDepth.Depth16Bit
            mainImageList.ImageSize = New Size(16, 16)
            mainImageList.TransparentColor = Color.Silver
            mainImageList.Images.AddStrip( _
                Image.FromStream( _
                Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream( _
                "hr_base.main1.bmp") _
                ) _
            )
            SetPublicParam()
            ' An empty string means success. Any failure in the steps above returns the
            ' exception's message instead of throwing.
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try

    End Function


    ''' <summary>
    ''' Parses the configxml column of the first pconfig row. Its typelist table supplies the list
    ''' settings and its param table the limits and flags. Sizes are multiplied by 1024, so 500
    ''' becomes 512000. Each flag is True only when its text is exactly "True".
    ''' </summary>
    Private Shared Sub SetPublicParam()
        Dim dtconfig As DataSet
        dtconfig = New DataSet
        Dim sr As New IO.StringReader(dsCache.Tables("pconfig").Rows(0)("configxml").ToString)
        dtconfig.ReadXml(sr)
        sr.Close()

        FormulaTypeList = dtconfig.Tables("typelist").Rows(0)("formulatypelist").ToString
        ViewTypeList = dtconfig.Tables("typelist").Rows(0)("ViewTypeList").ToString
        ConditionTypeList = dtconfig.Tables("typelist").Rows(0)("ConditionTypeList").ToString
        CalcuTypeList = dtconfig.Tables("typelist").Rows(0)("CalcuTypeList").ToString
        MaxFileSize = CInt(dtconfig.Tables("param").Rows(0)("maxfilesize")) * 1024
        MaxImageSize = CInt(dtconfig.Tables("param").Rows(0)("maximagesize")) * 1024
        IsShowModelForm = dtconfig.Tables("param").Rows(0)("showmodelform") = "True"
        FldNameEditable = dtconfig.Tables("param").Rows(0)("fldnameeditable") = "True"
        CondFormOnlyShowViewFields = dtconfig.Tables("param").Rows(0)("condformonlyshowviewfields") = "True"
    End Sub

    ''' <summary>
    ''' A failing query returns DBNull instead of throwing.
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal strsql As String, Optional ByVal cmdtype As CommandType = CommandType.Text) As Object
        Try
            Return Microsoft.ApplicationBlocks.Data.SqlHelper.ExecuteScalar(hr_base.ConnectionString, cmdtype, strsql)
        Catch
            Return System.DBNull.Value
        End Try

    End Function

    ''' <summary>
    ''' Has no Return, so its result is always Nothing. Errors from SqlHelper propagate to the
    ''' caller.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal strsql As String, Optional ByVal cmdtype As CommandType = CommandType.Text)
        SqlHelper.ExecuteNonQuery(hr_base.ConnectionString, cmdtype, strsql)
    End Function

    ''' <summary>
    ''' Returns Nothing on any error, so callers must test the result before using Tables.
    ''' </summary>
    Public Shared Function GetDataset(ByVal strsql As String, Optional ByVal cmdtype As CommandType = CommandType.Text) As DataSet
        Dim ds As DataSet
        Try
            ds = SqlHelper.ExecuteDataset(hr_base.ConnectionString, cmdtype, strsql)
            Return ds
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function dv_FieldType(ByVal all As Boolean) As DataView
        Dim dv As DataView
        Dim rowf As String
        If all Then
            rowf = ""
        Else
            ' Keeps only field types with id below 9. An empty filter shows all of them.
            rowf = "id <9"
        End If

        ' This is the cached table's DefaultView, so the RowFilter set here also applies to every
        ' other user of that view.
        dv = GetDataView("b_fieldtype", False)
        dv.RowFilter = rowf
        Return dv

    End Function


    ''' <summary>
    ''' Returns "" for ids of zero or below. When CollectID is -1, the id is looked up in
    ''' codecollect; otherwise it is looked up in codeitem whatever the collect. The row must
    ''' already be cached, or indexing the empty Select result fails.
    ''' </summary>
    Public Shared Function GetCodeName(ByVal ID As Integer, Optional ByVal dispmember As String = "", Optional ByVal CollectID As Integer = 0) As String
        If ID <= 0 Then Return ""
        If dispmember = "" Then
            dispmember = "code;name"
        End If
        Dim row As DataRow
        If CollectID = -1 Then
            row = dsCache.Tables("codecollect").Select("id=" & ID.ToString)(0)

        Else
            row = dsCache.Tables("codeitem").Select("id=" & ID.ToString)(0)
        End If
        Return GetDisplay(row, dispmember)


    End Function

    ''' <summary>
    ''' Returns early when the box is already bound to this collect or the id is 0. Positive ids
    ''' show code items. -1 shows the top-level collects, unchecked. Other negative ids are shifted
    ''' by one and negated, so -5 becomes -4 and selects rows with pid = 4, shown multi-checked with
    ''' only the code in the text box.
    ''' </summary>
    Public Shared Sub InitTreeViewBox(ByRef tvbox As TreeViewBox, ByVal CollectID As Integer, Optional ByVal dispmember As String = "code;name", Optional ByVal dispintext As String = "code;name")
        If tvbox.CollectID = CollectID Then
            Return
        End If
        If CollectID = 0 Then
            Return
        End If
        If CollectID > 0 Then
            InitTreeViewBox_CodeItem(tvbox, CollectID, dispmember, dispintext)
        Else
            Dim dt As DataTable
            Dim rows() As DataRow
            '同样的代码，上面已经有，正确写法是调用上面的子过程。此处重写一份是为了减少因为代码表数据量大，有不必要的重复加载。此处只是显示codecollect表中的数据。因为不是明细，只有简单几个属性，因此数据量不大。
            Dim raw As DataTable

            raw = GetDataTable("codecollect", False, True)
            ' Clone copies only the schema, and ImportRow copies each chosen row. The box
            ' therefore binds to its own table and leaves the cache untouched.
            dt = raw.Clone
            If CollectID = -1 Then
                rows = raw.Select("pid=" & CollectID.ToString)
                tvbox.TVBoxStyle = TreeViewBoxStyle.UnChecked
            Else
                CollectID += 1
                rows = raw.Select("pid=" & (-CollectID).ToString)
                tvbox.TVBoxStyle = TreeViewBoxStyle.MultiCheck
                dispintext = "code"
            End If

            For i As Integer = 0 To rows.Length - 1
                dt.ImportRow(rows(i))
            Next
            With tvbox
                .Sizeable = False
                .DisplayMember = dispmember
                .DispInTextBoxMember = dispintext
                .ValueMember = "id"
                .DataSource = dt.DefaultView
                .tv.Sorted = True
            End With
        End If

    End Sub

    Private Shared Sub InitTreeViewBox_CodeItem(ByRef tvbox As TreeViewBox, ByVal CollectID As Integer, Optional ByVal dispmember As String = "code;name", Optional ByVal dispintext As String = "code;name")
        Dim rows() As DataRow
        Dim dt As DataTable
        Dim raw As DataTable = GetDataTable("codeitem", False, True)

        dt = raw.Clone
        ' Loads this collect's items from the database on first use.
        rows = GetCodeItemDataRows(CollectID)
        For i As Integer = 0 To rows.Length - 1
            dt.ImportRow(rows(i))
        Next


        With tvbox
            ' Recording the collect id lets InitTreeViewBox skip rebinding the same collect.
            .CollectID = CollectID
            .PidMember = "pid"
            .CPtrMember = "cptr"
            .TVBoxStyle = TreeViewBoxStyle.UnChecked
            .DisplayMember = dispmember
            .DispInTextBoxMember = dispintext
            .ValueMember = "id"
            .Sizeable = False
            .DataSource = dt.DefaultView
        End With
    End Sub


    Public Shared Function GetStructChanged(ByVal tblName As String) As Boolean
        ' The column name is formed from the table name, so "emp" reads the column
        ' empstructchanged.
        Return CBool(cBase.ExecuteScalar("select " + tblName + "structchanged from pconfig", CommandType.Text))
    End Function



End Class
