' Hosts a data-management window that loads a view definition given as XML, builds SQL data
' adapters and grid styles from it, and shows the rows in a master grid with sub-tables loaded on
' demand. Setting ViewString drives the whole load: it parses the definition, reuses or creates
' cached adapters, fills the master table, builds the other tables' schemas and relations, then
' binds the grid and the CurrencyManager. Filters from the left panel, the condition dialog and
' the menus all work by setting RowFilter on dvMaster. Navigation and the edit form's tabs switch
' the grid to a pid-filtered view of a sub-table. New master rows get negative temporary ids from
' the shared TempID counter, and SaveData writes each table through the adapter at the same index.
Imports System.Data.SqlClient
Imports System.IO
Imports System.ComponentModel

Public Class frmMasterUI

    ''' <summary>
    ''' Sets the toolbar images only after InitializeComponent has created ToolBar1.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        SetToolbarImage_frmMaster(ToolBar1)
    End Sub

    Private dsData As DataSet               '存储视图数据
    Private dsCondition As DataSet          '存储条件设置
    Private dsXml As DataSet                '存储视图定义XML
    Private dvFields, dvTables, dvSqls As DataView              '需要查看的数据列、数据表、SQL语句
    Private drParam As DataRow              '参数表的记录
    Private dvMaster As DataView            '主窗体的数据视图
    Private cm As CurrencyManager

    ''' <summary>
    ''' Holds one adapter per table, at the same index as the table in tblarray and in
    ''' dsData.Tables; SaveData and FillDataSet rely on that match.
    ''' </summary>
    Private da() As SqlClient.SqlDataAdapter    '数据适配器数组
    Private tblarray As New ArrayList    '数据集中表名称数组
    ''' <summary>
    ''' Holds one flag per entry of tblarray. Only index 0 is set on load; the others are set when
    ''' FillDataSet first fills that table.
    ''' </summary>
    Private datasetLoadFlag As BitArray         '数据集中表是否已加载的标记

    ''' <summary>
    ''' Shared by all instances of the form, so temporary ids keep going down (-1, -2, ...) across
    ''' every view loaded in the session and are not reused.
    ''' </summary>
    Public Shared TempID As Integer = -1        '动态(即时)生成ID的基数
    Private m_ViewString, ViewName As String    '视图XML字符串，视图名
    Private Editable As Boolean = False         '是否允许编辑
    ''' <summary>
    ''' Set by ShowCountPosition. It is below zero while the current master row is unsaved, which
    ''' blocks sub-table navigation and tab switching.
    ''' </summary>
    Private currMasterID As Integer             '当前主数据行的ID值

    ''' <summary>
    ''' Tree node value that tvFilter_AfterSelect treats as the all-data entry, which clears the
    ''' filter.
    ''' </summary>
    Private Const AllData_Value As Integer = -100   '所有数据的值
    Private Const AllData_Text As String = "(所有数据)"    '所有数据的显示文本
    Private Const Def_pnlLeft_Width As Integer = 200   '左部面板的默认宽度
    Private ConditionXml As String      '条件设置的XML内容
    ''' <summary>
    ''' Created lazily by ShowEditForm and reset to Nothing in InitDataSet, so a reloaded view gets
    ''' a new edit form bound to the new DataSet.
    ''' </summary>
    Private frmEdit As frmMasterEdit

    ''' <summary>
    ''' Attached to each table filled by InitDataSet or FillDataSet. The grid is asked to renumber
    ''' only while it shows a sub-table view rather than dvMaster.
    ''' </summary>
    Private Sub Row_Deleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        If e.Action = DataRowAction.Delete Then
            If Not dgMasterData.DataSource.Equals(dvMaster) Then
                '子集数据删除了一个后，要重新整理order的编号
                dgMasterData.ResetOrderWhenDeleteRow()
            End If
        End If
    End Sub

    ''' <summary>
    ''' On an added row, the grid's current source decides the action. In the master view the row
    ''' takes TempID as its id and the counter moves down, so the first two new rows get -1 and -2.
    ''' In a sub-table view, TempID is handed to the grid for renumbering.
    ''' </summary>
    Private Sub Row_Changed(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        If e.Action = DataRowAction.Add Then
            If dgMasterData.DataSource.Equals(dvMaster) Then
                e.Row("id") = frmMasterUI.TempID
                frmMasterUI.TempID -= 1
            Else
                dgMasterData.ResetOrderWhenAddRow(frmMasterUI.TempID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the next load fresh DataSets and empties tblarray so table indexes restart at 0; the
    ''' adapter array is resized later by ReDim in ViewString.
    ''' </summary>
    Private Sub ClearAll()
        '清除旧数据
        If Not dsXml Is Nothing Then dsXml = Nothing
        If Not dsData Is Nothing Then dsData = Nothing
        dsXml = New DataSet
        dsData = New DataSet
        '数据适配器数组的每个元素设为nothing，然后重新生成
        If Not (da Is Nothing) AndAlso da.Length > 0 Then
            System.Array.Clear(da, 0, da.Length - 1)
        End If
        tblarray.Clear()
    End Sub

    '添加过滤字段
    Private Sub AddFilterFields()
        cbFilterFields.Items.Clear()
        dvFields.RowFilter = "isfilter='1'"
        For i As Integer = 0 To dvFields.Count - 1
            cbFilterFields.Items.Add(dvFields(i)("name"))
        Next
        If cbFilterFields.Items.Count > 0 Then
            cbFilterFields.SelectedIndex = 0
            pnlLeft.Width = Def_pnlLeft_Width
        Else
            tvFilter.Nodes.Clear()
            lbFilter.Items.Clear()
            cbFilterFields.Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Setting a non-empty value reloads everything; setting an empty string only stores it and
    ''' keeps the data already shown.
    ''' </summary>
    Public Property ViewString() As String
        Get
            Return m_ViewString
        End Get
        Set(ByVal Value As String)
            m_ViewString = Value
            If Value = "" Then Exit Property
            ClearAll()

            ' The progress bar runs on its own thread while the load blocks this one, and it is
            ' aborted on both the success path and the error path.
            Dim pb As New clsProgressBar("正在组织数据,请稍候...", 500, 10)
            Dim ProgressBarThread As New System.Threading.Thread(AddressOf pb.TheLongRunningTask)
            ProgressBarThread.Start()
            Dim i As Integer
            Dim tbl As String
            Dim ts As DataGridTableStyle
            Try
                '先将视图xml读入临时dataset，取出其中的元素
                Dim sr As New StringReader(Value)
                dsXml.ReadXml(sr)
                dvFields = dsXml.Tables("fields").DefaultView
                dvSqls = dsXml.Tables("sqls").DefaultView
                dvTables = dsXml.Tables("tables").DefaultView
                AddFilterFields()

                ' Sorting by name fixes the table order used by da, tblarray, dsData.Tables and
                ' the relations, so the master table must be the one whose name sorts first.
                dvTables.Sort = "name"
                ' The first param row's issingleview picks the mode. With 0, each table gets its
                ' own adapter and grid style; any other value reads a single SQL result into a
                ' read-only table named table.
                drParam = dsXml.Tables("param").Rows(0)

                dgMasterData.TableStyles.Clear()
                If drParam("issingleview") = 0 Then
                    ReDim da(dvTables.Count - 1)
                    datasetLoadFlag = New BitArray(dvTables.Count)
                    datasetLoadFlag.SetAll(False)

                    '对多表搜索方式，设立多结点的tablestyle
                    For i = 0 To dvTables.Count - 1
                        '对每个表建设一个数据适配器
                        tbl = dvTables(i)("name")
                        ' Adapters are cached by view name and table name, so ViewName must be set
                        ' before this setter runs. On a cache miss, one is built from the view's
                        ' SQL and field rows.
                        da(i) = GetCachedDataAdapter(ViewName, tbl)
                        If da(i) Is Nothing Then
                            da(i) = GetDataAdapterByDataView(tbl, dvSqls, dvFields)
                            CacheDataAdapter(ViewName, tbl, da(i))
                        End If
                        '2007年12月27日发现的一个异常，当第一个数据库中的表名不是字典表，而是一个被复制到公有库，此处生成的字典表数据适配器将选择到公用库中的设置。

                        ts = GenerateTableStyle(tbl, dvFields)

                        dgMasterData.TableStyles.Add(ts)
                        tblarray.Add(tbl)
                    Next
                    Editable = True
                Else
                    'drParam("issingleview")= 1
                    ReDim da(0)
                    tbl = "table"
                    da(0) = GetCachedDataAdapter(ViewName, tbl)
                    If da(0) Is Nothing Then
                        ' Only the first SQL row of the definition is used in single-view mode.
                        da(0) = GetDataAdapterBySql(dvSqls(0)("sql"))
                        CacheDataAdapter(ViewName, tbl, da(0))
                    End If
                    ts = GenerateTableStyle(dvFields)
                    dgMasterData.TableStyles.Add(ts)
                    Editable = False
                End If
                '添加数据集目录结构
                InitDataSet()

                '将主数据集绑定到主窗体
                dvMaster = dsData.Tables(0).DefaultView
                dgMasterData.DataSource = dvMaster
                ' After binding, the position handler is also called once directly so that the
                ' status text and currMasterID match the first row.
                cm = BindingContext(dvMaster)
                AddHandler cm.PositionChanged, AddressOf ShowCountPosition
                ShowCountPosition(Nothing, Nothing)

                ' Without registration, a master view holding more than 200 rows is made
                ' read-only.
                If Not IsRegister AndAlso dvMaster.Count > Def_pnlLeft_Width Then Editable = False

                ProgressBarThread.Abort()

                ' The edit, save, back and second-search controls follow Editable, so single-view
                ' and read-only loads hide them.
                tEdit.Visible = Editable
                tSave.Visible = Editable
                tback.Visible = Editable
                mnuSearch2.Visible = Editable
            Catch ex As Exception
                ProgressBarThread.Abort()
                MsgBox("出现错误，请重新设置本视图，特别是，当在系统结构中删除了本视图使用的指标集或指标项，本视图将不能正确显示。")
            End Try
        End Set
    End Property

    '显示记录数和当前位置
    Public Sub ShowCountPosition(ByVal sender As Object, ByVal e As EventArgs)
        ' Returns early when there is no current row, as in an empty view, which leaves the old
        ' status text in place.
        If cm.Position = -1 Then Return
        record.Text = "当前记录" & (cm.Position + 1).ToString & ",共有" & cm.Count.ToString & "条记录"
        '变更当前主记录
        Dim drv As DataRowView = cm.Current
        ' A new row still being added at the end has no id yet, so -1 marks it. Rows holding a
        ' temporary negative id from Row_Changed also leave currMasterID below zero.
        If cm.Position = cm.Count - 1 AndAlso drv.IsNew Then
            currMasterID = -1
        Else
            currMasterID = CType(drv("id"), Integer)
        End If
        ' Shows the current row's second column as its caption.
        currDataMsg.Text = GetText(drv(1))
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Dispatches on the clicked button's image index rather than on the button object.
        Select Case e.Button.ImageIndex
            Case IMG_COLLECT    '选择视图
                Dim frm As New frmViewList
                frm.ShowDialog(Me)
                ' ViewName is assigned before ViewString because the setter uses it as the adapter
                ' cache key; picking the view already shown does nothing.
                If frm.ViewName <> "" AndAlso frm.ViewName <> ViewName Then
                    ViewName = frm.ViewName
                    ViewString = frm.strXml
                    Me.Text = "数据管理主窗口 - " & ViewName
                End If
            Case IMG_SAVE    '保存数据
                If Editable Then SaveData()
            Case IMG_BACK '显示总数据
                ' Returns the grid from a sub-table view to the master view and turns row moving
                ' off.
                If Not dgMasterData.DataSource.Equals(dvMaster) Then
                    dgMasterData.CanMoveRow = False
                    dgMasterData.DataSource = dvMaster
                End If
            Case IMG_CLOSE    '关闭
                Close()
            Case IMG_SEARCH_2
                ' Tag holds the number of the last search menu used, so this button repeats that
                ' search.
                Select Case tSearch.Tag
                    Case 1
                        mnuSearch1_Click(Nothing, Nothing)
                    Case 2
                        mnuSearch2_Click(Nothing, Nothing)
                    Case 3
                        mnuSearch3_Click(Nothing, Nothing)
                End Select
            Case IMG_EXPORT
                Dim SFD As New SaveFileDialog
                SFD.Filter = "Excel文件|*.xls"
                SFD.Title = "导出文件保存为"
                SFD.ShowDialog()
                ' An empty file name means the dialog was cancelled.
                If SFD.FileName <> "" Then
                    Dim ce As New clsExcel(dsData, dgMasterData, SFD.FileName)
                    ' clsExcel copies the grid's rows and captions here; its own thread reads only
                    ' that copy.
                    Dim ExcelThread As New System.Threading.Thread(AddressOf ce.Export2Excel)
                    ExcelThread.Start()
                    ce = Nothing
                End If
            Case IMG_EDITABLE    '打开编辑窗体
                ShowEditForm()
            Case IMG_SET    '设置列样式
                If ViewName <> "" Then
                    Dim frmColumnStyle As New frmColumnStyle
                    ' Column styles are set for whichever table the grid shows, master or
                    ' sub-table.
                    Dim tbl As String = CType(dgMasterData.DataSource, DataView).Table.TableName
                    frmColumnStyle.SetDataGrid(dgMasterData, tbl, False)
                    frmColumnStyle.ShowDialog(Me)
                    frmColumnStyle = Nothing
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Checks every table first and stops at the first error text. It then writes each changed
    ''' table through the adapter at the same index. AcceptChanges runs only after all updates
    ''' succeed, so a failure leaves the remaining changes pending.
    ''' </summary>
    Public Sub SaveData()
        If da.Length = 0 Then Return
        ' This local manager belongs to the grid's current source, so an edit in progress on a
        ' sub-table view is committed as well.
        Dim cm As CurrencyManager = BindingContext(dgMasterData.DataSource)
        cm.EndCurrentEdit()

        Dim dt As DataTable
        Dim i As Integer
        For i = 0 To da.Length - 1
            Dim strerr As String = CheckDataTableError(dsData.Tables(i), "id")
            If strerr <> "" Then MsgBox(strerr) : Exit Sub
        Next

        Try
            For i = 0 To da.Length - 1
                ' GetChanges only tests whether anything is pending; Update receives the full
                ' table and writes only its changed rows.
                dt = dsData.Tables(i).GetChanges()
                If Not dt Is Nothing Then da(i).Update(dsData.Tables(i))
            Next
            dsData.AcceptChanges()
            ' Reports the id of the last row of the first table.
            MsgBox("保存成功！last id is:" & GetText(dsData.Tables(0).Rows(dsData.Tables(0).Rows.Count - 1).Item("id")))
        Catch ex As Exception
            Dim errstr As String
            errstr = "因出现如下错误，数据不能被保存。" & vbNewLine & ex.Message
            MsgBox(errstr)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Links table 0's id column to every other table's pid column, naming each relation with
    ''' GetStructItemName. Adding a relation also adds key constraints by default, so sub-table pid
    ''' values must exist as master ids.
    ''' </summary>
    Private Sub AddRelations()
        '添加数据集中表间关系
        If drParam("issingleview") = 0 Then
            Dim i As Integer
            Dim relationID As DataColumn = dsData.Tables(0).Columns("id")
            Dim relationPID As DataColumn
            For i = 1 To tblarray.Count - 1
                relationPID = dsData.Tables(tblarray.Item(i)).Columns("pid")
                Dim dr As New DataRelation(GetStructItemName(tblarray(i)), relationID, relationPID)
                dsData.Relations.Add(dr)
            Next
        End If
    End Sub

    '添加数据集的内容
    Private Sub InitDataSet()
        ' Only the first table is filled now. The others get only their schema and are filled on
        ' demand by FillDataSet, which is why only flag 0 is set here. Relations are added once
        ' all schemas exist.
        If drParam("issingleview") = 0 Then
            '加填第一个表的数据，建立数据集所有表结构
            Dim strtbl As String = tblarray(0)
            da(0).Fill(dsData, strtbl)
            '第一个表的RowChanged事件处理函数
            AddHandler dsData.Tables(strtbl).RowChanged, AddressOf Row_Changed
            AddHandler dsData.Tables(strtbl).RowDeleted, AddressOf Row_Deleted
            '设置第一个表每个字段的属性
            mdlDataTable.SetColumnsProperty(dsData.Tables(strtbl))
            '将此表的已填入标记设为true
            datasetLoadFlag.Set(0, True)
            If tblarray.Count > 1 Then
                '建立其它表的结构
                Dim i As Integer
                For i = 1 To tblarray.Count - 1
                    strtbl = tblarray.Item(i)
                    da(i).FillSchema(dsData, SchemaType.Mapped, strtbl)
                    mdlDataTable.SetColumnsProperty(dsData.Tables(strtbl))
                Next
                '添加关联
                AddRelations()
            End If
        Else
            ' Single-view mode fills one table named table, so it is Tables(0) for binding and
            ' saving.
            da(0).Fill(dsData, "table")
        End If
        ' Drops the edit form built for the previous DataSet.
        frmEdit = Nothing
        '生成结构xml,用于弹出编辑窗体时对同级表的索引(不绑定任何回调函数，否则数据集在加载xml时，可能导致待加载的新数据进入数据集)
        Dim sw As New System.IO.StringWriter()
        dsData.WriteXmlSchema(sw)
        sw.Close()
    End Sub

    '填充dataset和第一个一对一从属表的适配器进行链接
    '在绑定表间的relation-link后才是有效的
    Private Sub FillDataSet(ByVal tblname As String, Optional ByVal forceload As Boolean = False)
        ' Looks the table up in tblarray to find its adapter and load flag; a table already loaded
        ' is filled again only when forceload is set. Single-view mode refills its one table on
        ' every call.
        If drParam("issingleview") = 0 Then
            Dim i As Integer = tblarray.IndexOf(tblname)
            If Not datasetLoadFlag(i) OrElse forceload Then
                Me.Cursor = Cursors.WaitCursor
                da(i).Fill(dsData, tblname)
                AddHandler dsData.Tables(tblname).RowChanged, AddressOf Row_Changed     '添加行变更事件处理
                AddHandler dsData.Tables(tblname).RowDeleted, AddressOf Row_Deleted
                datasetLoadFlag.Set(i, True)
                Me.Cursor = Cursors.Default
            End If
        Else
            da(0).Fill(dsData, "table")
        End If
    End Sub

#Region "过滤处理处理"
    '当选择一个字段，设置过滤器
    Private Sub cbFilterFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFilterFields.SelectedIndexChanged
        ' The text before the first space of the entry names the struct item. Its edit type
        ' chooses between a plain list filter and a code tree filter.
        If cbFilterFields.SelectedIndex > -1 Then
            '根据字段类型，设置过滤器
            Dim strTable As String = Split(cbFilterFields.Items(cbFilterFields.SelectedIndex).ToString, " ")(0)
            Select Case GetStructItemTypeID(strTable)
                Case EditType.myComboBox
                    lbFilter.Visible = True
                    tvFilter.Visible = False
                    chkIncludeSub.Visible = False
                    ' List items come from the item's data text split on CRLF, with the all-data
                    ' entry put first.
                    AddListItem(lbFilter, CType(GetStructItemData(strTable, "data"), String), vbCrLf)
                    lbFilter.Items.Insert(0, AllData_Text)
                Case Else
                    lbFilter.Visible = False
                    chkIncludeSub.Visible = True : chkIncludeSub.SendToBack()
                    tvFilter.Visible = True
                    ' Other types load a tree from the item's collectid, with an all-data node
                    ' carrying AllData_Value put at the top.
                    tvFilter.Init(CType(GetStructItemData(strTable, "collectid"), Integer), "code;name", True, True, False)
                    Dim tn As New myTreeNode
                    tn.Text = AllData_Text
                    tn.Value = AllData_Value
                    tvFilter.Nodes.Insert(0, tn)
            End Select
        End If
    End Sub

    '当选择一个树结点时: 如果为特殊值(所有数据)，则清除所有过滤器，显示所有数据；否则根据chkIncludeSub值决定是包括所有下层结点的数据还是仅为所选类型的数据 
    Private Sub tvFilter_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterSelect
        If Not dsData Is Nothing AndAlso Not dvMaster Is Nothing Then
            Dim strTable As String = Split(cbFilterFields.Items(cbFilterFields.SelectedIndex).ToString, " ")(0)
            ' A prefixed name such as a.b keeps only b as the filter column. For example, a node
            ' with value 5 and include-sub unchecked gives the filter b=5.
            If strTable.IndexOf("."c) > 0 Then strTable = Split(strTable, ".")(1)
            Dim vkey As Object = CType(tvFilter.SelectedNode, myTreeNode).Value
            If vkey = AllData_Value Then
                dvMaster.RowFilter = ""
            Else
                If chkIncludeSub.Checked Then
                    ' With sub-levels included, GetSubLevelIDList supplies the list that follows
                    ' "in".
                    dvMaster.RowFilter = strTable & " in " & GetSubLevelIDList(CType(vkey, Integer), True, True)
                Else
                    dvMaster.RowFilter = strTable & "=" & vkey.ToString
                End If
            End If
            ShowCountPosition(Nothing, Nothing)
        End If
    End Sub

    Private Sub lbFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFilter.SelectedIndexChanged
        If lbFilter.SelectedIndex > -1 AndAlso Not dsData Is Nothing Then
            Dim strTable As String = Split(cbFilterFields.Items(cbFilterFields.SelectedIndex).ToString, " ")(0)
            If strTable.IndexOf("."c) > 0 Then strTable = Split(strTable, ".")(1)
            Dim vKey As String = lbFilter.Items(lbFilter.SelectedIndex).ToString
            If vKey = AllData_Text Then
                dvMaster.RowFilter = ""
            Else
                ' List values are compared as quoted text, as in b='x'.
                dvMaster.RowFilter = strTable & "='" & vKey.ToString & "'"
            End If
            ShowCountPosition(Nothing, Nothing)
        End If
    End Sub
#End Region

#Region "全局、局部表格格式"
    Private Sub frmMasterUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Enum values 0 through xProfessional2 are added in order, so a selected index converts
        ' straight back to xGridFormat below.
        For i As Integer = 0 To xGridFormat.xProfessional2
            cbXGridFormat.Items.Add(CType(i, xGridFormat).ToString)
        Next
    End Sub

    Private Sub cbXGridFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbXGridFormat.SelectedIndexChanged
        ' Applies the chosen format to every table style, master and sub-tables alike.
        For i As Integer = 0 To dgMasterData.TableStyles.Count - 1
            SetDataGridTableStyleFormat(dgMasterData.TableStyles(i), CType(cbXGridFormat.SelectedIndex, xGridFormat))
        Next
    End Sub
#End Region

#Region "忽略searchcombox.VB的cmShow_DropDown,在改事件中判断currmasterID的值，-1不允许导航"
    Private Sub dgMasterData_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgMasterData.Navigate
        ' A master row without a saved id cannot own sub rows yet, so the navigation is undone.
        If currMasterID < 0 Then
            MsgBox("这是新增的数据，要先保存后才能对子集进行修改。")
            dgMasterData.NavigateBack()
        Else
            ' The first three characters of DataMember are taken as the table name, so navigation
            ' relies on table names three characters long.
            Dim tbl As String = Strings.Left(dgMasterData.DataMember, 3)
            FillDataSet(tbl)
            Dim dv As DataView = dsData.Tables(tbl).DefaultView
            ' Shows only the children of the current master row, gives rows added here that
            ' master's id as pid, and orders them by status.
            dv.RowFilter = "pid=" & currMasterID.ToString
            dv.Table.Columns("pid").DefaultValue = currMasterID
            dv.Sort = "status"
            dgMasterData.DataSource = dv
            dgMasterData.CanMoveRow = True
        End If
    End Sub
#End Region

#Region "条件设置"
    ''' <summary>
    ''' Opens the condition dialog seeded with strCondXml and keeps the accepted XML so mnuSearch3
    ''' can repeat it. When onlyshowviewflds is set, each condition row is turned into its field
    ''' name after the dot, operand, value, brackets and combine word, and the joined text becomes
    ''' dvMaster's RowFilter.
    ''' </summary>
    Private Sub PopConditionForm(ByVal highclass As Boolean, ByVal strCondXml As String, ByVal onlyshowviewflds As Boolean)
        If Me.ViewString = "" Then Exit Sub

        Dim unittype As Integer = CType(drParam("unittype"), Integer)

        ' The dialog receives the struct item id of the first sorted table.
        Dim freltbl As Integer = CType(GetStructItemData(dvTables(0)("name"), "id"), Integer)
        Dim frmCondition As New frmCondition(dvFields, strCondXml, unittype, freltbl, highclass, onlyshowviewflds)
        frmCondition.ShowDialog(Me)
        ' 取消 leaves the grid as it was.
        If Not frmCondition.IsFinish Then Exit Sub
        ConditionXml = frmCondition.GetConditionXml
        If onlyshowviewflds Then
            dsCondition = frmCondition.GetConditionDataSet
            If Not dsCondition Is Nothing Then
                Dim s As String = ""
                For Each dr As DataRow In dsCondition.Tables("condition").Rows
                    s += AddSpace(dr("lbracket")) + Split(CType(dr("fname"), String), ".")(1) + dr("operand") + dr("val") + dr("rbracket") + AddSpace(dr("combine"))
                Next
                ' Cuts the last four characters of the joined text, where the final row's combine
                ' part sits.
                s = Strings.Left(s, Len(s) - 4)
                dvMaster.RowFilter = s
                ShowCountPosition(Nothing, Nothing)
            End If
        Else
            dsCondition = Nothing
        End If
    End Sub

    Private Sub mnuSearch1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch1.Click
        If ViewName = "" Then Exit Sub
        ' Advanced mode is used here only for single-view definitions.
        PopConditionForm(drParam("issingleview") = 1, "", True)
        ' The Tag is set even when the dialog is cancelled, so the toolbar search button repeats
        ' this menu next.
        tSearch.Tag = 1
    End Sub

    Private Sub mnuSearch2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch2.Click
        PopConditionForm(True, "", True)
        tSearch.Tag = 2
    End Sub

    Private Sub mnuSearch3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSearch3.Click
        ' Reopens the dialog with the last accepted condition XML.
        PopConditionForm(True, ConditionXml, True)
        tSearch.Tag = 3
    End Sub
#End Region

#Region "弹出编辑窗体"
    '编辑窗体中的选择TAB改变后，相应切换显示的数据
    Private Sub TC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tabs do not switch the grid while the current master row is unsaved.
        If currMasterID < 0 Then Exit Sub
        Dim tc As System.Windows.Forms.TabControl = sender
        Dim dv As DataView
        If tc.SelectedIndex = 0 Then
            If Not dgMasterData.DataSource.Equals(dvMaster) Then
                dgMasterData.DataSource = dvMaster
                dgMasterData.CanMoveRow = False
            End If
        Else
            ' Tab n shows tblarray(n), so the edit form's tabs must follow the sorted table order,
            ' with tab 0 being the master. As in dgMasterData_Navigate, the sub-table is filled on
            ' first use and rows added take the current master id as pid.
            FillDataSet(tblarray(tc.SelectedIndex))
            dv = dsData.Tables(tblarray(tc.SelectedIndex)).DefaultView
            dv.RowFilter = "pid=" & currMasterID.ToString
            dv.Table.Columns("pid").DefaultValue = currMasterID
            dv.Sort = "status"
            dgMasterData.DataSource = dv
            dgMasterData.CanMoveRow = True
        End If
    End Sub

    ''' <summary>
    ''' Reuses one edit form per loaded DataSet. It passes the grid position in and copies back the
    ''' position the dialog ends on, so the master grid follows the record edited last.
    ''' </summary>
    Private Sub ShowEditForm()
        If Editable Then
            If frmEdit Is Nothing Then
                frmEdit = New frmMasterEdit(dvFields, dsData, dvMaster)
                AddHandler frmEdit.TabControl1.SelectedIndexChanged, AddressOf TC_SelectedIndexChanged
            End If
            frmEdit.Position = cm.Position
            '弹出模式的编辑窗体
            frmEdit.ShowDialog(Me)
            '同步主窗体的当前记录
            cm.Position = frmEdit.Position
            dgMasterData.Update()
        End If
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        ShowEditForm()
    End Sub
#End Region

#Region "数据菜单"
    Private Sub mnuDiscardAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDiscardAll.Click
        If ViewName = "" Then Exit Sub
        ' Reverts every table in the DataSet, including sub-tables and rows not yet saved.
        dsData.RejectChanges()
        ' Mono's grid repaints only the current row after the rejected changes.
        dgMasterData.Refresh()
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        ' Reassigning the same XML reruns the whole load, so unsaved changes are dropped and the
        ' data is read again.
        ViewString = m_ViewString
    End Sub

    Private Sub mnuAllData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllData.Click
        If ViewName = "" Then Exit Sub
        ' Clears any filter set from the tree, the list or the condition dialog.
        dvMaster.RowFilter = ""
    End Sub
#End Region

    Private Sub frmMasterUI_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Pending changes are reverted without a prompt when the form closes.
        If Not dsData Is Nothing Then dsData.RejectChanges()
    End Sub
End Class
