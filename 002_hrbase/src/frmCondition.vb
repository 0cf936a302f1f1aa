Option Strict Off
Option Explicit On 
Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient

''' <summary>
''' A dialog that builds a list of query conditions. The user picks a field in the structure tree,
''' then an operator in cbOperand, then a value in one editor inside pnlVal. Each condition becomes
''' a row of the "condition" table in dsXml. A single "param" row beside it holds the unit type, the
''' table and the history flag, and the whole DataSet is handed back as XML.
''' </summary>
Public Class frmCondition   

    Private ShowAllFields As Boolean
    ''' <summary>
    ''' Holds the open/save dialog only while one toolbar action runs; it is set back to Nothing
    ''' afterwards.
    ''' </summary>
    Private frmCM As frmConditionM

    ''' <summary>
    ''' Replaced by a new DataSet on every FillDataSetFromXml call, so dvCondition, the grid binding
    ''' and the row event handlers are all re-attached there.
    ''' </summary>
    Private dsXml As DataSet    '条件集
    '通过dsXml把条件集转换为条件语句时，需要dvCondition和dvOpera。
    Dim dvCondition As DataView '条件视图
    ''' <summary>
    ''' Its RowFilter is rewritten each time a field node is selected, so the operator list only
    ''' offers operators valid for that field's edit type.
    ''' </summary>
    Private dvOpera As DataView '查询运算视图

    ''' <summary>
    ''' Becomes True only through the OK button; the Statement getter checks it.
    ''' </summary>
    Private mIsFinish As Boolean '条件设置完成
    Private mStatement As String '处理完成的条件语句
    ''' <summary>
    ''' Ctrl is the value editor for the chosen operator; Ctrl_ is set only for BETWEEN.
    ''' SaveChangesToXml clears both unless keepFocus is passed.
    ''' </summary>
    Private Ctrl As Control, Ctrl_ As Control   '当前的编辑控件
    ''' <summary>
    ''' Copied into the joinfield column of each condition row saved while it is set.
    ''' </summary>
    Private JoinField_ToCodeItem As String  '当选择的字段为子集表的外键，且需要关联到代码表时，填充它为joinfield列。
    ''' <summary>
    ''' Reset by every FillDataSetFromXml call, so after Clear the Save button asks for a name
    ''' again.
    ''' </summary>
    Private StoredConditionName As String   '当通过保存功能保存过后，设置此名称。需要再次保存时即可不再选择。
    Private mShowIncludeHistory As Boolean = True
    ''' <summary>
    ''' Shows a hint for the control under the mouse; any other control with this handler, including
    ''' ToolBar1, blanks the hint.
    ''' </summary>
    Private Sub control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cbOperand.MouseMove, dgConditions.MouseMove, tvStructItem.MouseMove, ToolBar1.MouseMove
        Dim strTag As String = CType(sender, Control).Name
        Select Case strTag
            Case "tvStructItem"
                lblMessage.Text = "选择查询字段。"
            Case "cbOperand"
                lblMessage.Text = "选择运算符。"
            Case "dgConditions"
                lblMessage.Text = "已定义的条件列表。"
            Case Else
                lblMessage.Text = ""    '在工具栏其他地方不显示内容。
        End Select
    End Sub
    ''' <summary>
    ''' Runs the other constructor first, so the tree is already loaded before it is pruned here.
    ''' With onlyshowviewflds the tree is reduced to the view's fields and ToolBar2 is hidden.
    ''' Otherwise the global CondFormOnlyShowViewFields decides between doing the same pruning
    ''' through mnuCurrView_Click and offering mnuAllFields. That click only acts if viewflds was
    ''' not Nothing, because ViewFields was just stored.
    ''' </summary>
    Public Sub New(ByVal viewflds As DataView, Optional ByVal strStatement As String = "", Optional ByVal unittypeid As Integer = Def_UnitTypeID, Optional ByVal tableid As Integer = Def_TableID, Optional ByVal highclass As Boolean = True, Optional ByVal onlyshowviewflds As Boolean = False)
        Me.New(strStatement, unittypeid, tableid, highclass)
        ViewFields = viewflds
        If onlyshowviewflds Then
            RemoveNodes(tvStructItem.Nodes, mViewFields.Table)
            ToolBar2.Visible = False    '隐藏工具栏。因为现在只能是当前视图的字段。
        Else
            If CondFormOnlyShowViewFields Then
                mnuCurrView_Click(Nothing, Nothing)
                mnuAllFields.Visible = False
            Else
                mnuAllFields.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order matters: controls exist only after InitializeComponent. The tree and the operator
    ''' list are bound before FillDataSetFromXml reads any saved param row. The grid style is added
    ''' last. When strStatement is given, the unit type and table come from its param row instead of
    ''' these arguments.
    ''' </summary>
    Public Sub New(Optional ByVal strStatement As String = "", Optional ByVal unittypeid As Integer = Def_UnitTypeID, Optional ByVal tableid As Integer = Def_TableID, Optional ByVal highclass As Boolean = True)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        '设置工具栏图象
        SetToolbarImage_frmCondition(ToolBar1, ToolBar2)

        Dim dv As DataView
        dv = GetDataView("structitem", False)
        tvStructItem.IsCondition = True '条件结构对话框
        tvStructItem.Init("fname;fcname", "id", dv, "", False, False)
        dvOpera = GetDataView("conditionopera", False)
        cbOperand.DisplayMember = "cname"
        cbOperand.ValueMember = "opera"
        cbOperand.DataSource = dvOpera

        FillDataSetFromXml(strStatement)    '初始化条件集XML
        BindDataGrid()  '绑定条件表格

        ' highclass picks the tree's root. UnitTypeID(True) reloads the tree and TableID(False)
        ' only stores the value, or the reverse. For example, highclass False stores unittypeid
        ' silently and roots the tree at tableid.
        If strStatement = "" Then
            Me.UnitTypeID(highclass) = unittypeid
            Me.TableID(Not highclass) = tableid
        End If

    End Sub
    Public Property IsFinish() As Boolean
        Get
            Return mIsFinish
        End Get
        Set(ByVal Value As Boolean)
            mIsFinish = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter leaves the property without a value while IsFinish is False, so callers get
    ''' Nothing until OK is pressed. The setter reloads the whole condition set. If that XML fails
    ''' to parse, Value is passed ByRef and emptied, so mStatement becomes "".
    ''' </summary>
    Public Property Statement() As String
        Get
            If IsFinish = False Then Exit Property
            Return mStatement
        End Get
        Set(ByVal Value As String)
            '有条件设置
            FillDataSetFromXml(Value)   '初始化条件集XML
            mStatement = Value
        End Set
    End Property
    ''' <summary>
    ''' Commits any pending edit first, so a value typed but not yet saved is included. It returns
    ''' "" when no condition remains. Otherwise it updates the single param row and serialises both
    ''' tables of dsXml with WriteXml.
    ''' </summary>
    Public Function GetConditionXml() As String
        If dsXml Is Nothing Then Return ""

        SaveChangesToXml()
        If dvCondition.Count = 0 Then
            Return ""
        End If

        Dim dr As DataRowView
        ' The param table is kept at one row: row 0 is reused, and a row is added only when the
        ' table is empty, as after loading the blank template.
        With dsXml.Tables("param").DefaultView
            If .Count = 0 Then
                dr = .AddNew
            Else
                dr = .Item(0)   '只有一行
            End If
            dr.BeginEdit()
            dr("unittype") = UnitTypeID(True)
            dr("tableid") = TableID
            ' Stored as 1 or 0; FillDataSetFromXml reads it back by comparing with 1.
            dr("includehistory") = IIf(chkIncludeHistory.Checked = True, 1, 0)
            dr.EndEdit()
            .Table.AcceptChanges()
        End With

        Dim sw As IO.StringWriter = New IO.StringWriter
        dsXml.WriteXml(sw)  '把dsXml转换成XML,保存到SW中
        sw.Close()  '关闭StringWriter
        ' ToString still returns the written text after Close, because StringWriter keeps its
        ' buffer.
        Return sw.ToString  'return the string
    End Function
    ''' <summary>
    ''' Does the same work as GetConditionXml but returns the form's own dsXml object, so the caller
    ''' and this form share one DataSet. Later edits here are seen through it.
    ''' </summary>
    Public Function GetConditionDataSet() As DataSet
        If dsXml Is Nothing Then Return Nothing
        SaveChangesToXml()
        If dvCondition.Count = 0 Then
            Return Nothing
        End If

        Dim dr As DataRowView
        With dsXml.Tables("param").DefaultView
            If .Count = 0 Then
                dr = .AddNew
            Else
                dr = .Item(0)   '只有一行
            End If
            dr.BeginEdit()
            dr("unittype") = UnitTypeID(True)
            dr("tableid") = TableID
            dr("includehistory") = IIf(chkIncludeHistory.Checked = True, 1, 0)
            dr.EndEdit()
            .Table.AcceptChanges()
        End With

        Return dsXml
    End Function
    ''' <summary>
    ''' An empty str loads ConditionTemplate only for its schema; Clear then leaves every table with
    ''' no rows. A non-empty str is parsed and its param row 0 sets the tree and the history
    ''' checkbox. Any error prints a message, empties str (ByRef, so the caller's variable too) and
    ''' jumps back to nextstep to load the blank template.
    ''' </summary>
    Private Sub FillDataSetFromXml(Optional ByRef str As String = "", Optional ByVal conditionname As String = "")
nextstep:
        dsXml = New DataSet
        Dim dt As DataTable
        Dim sr As IO.StringReader

        If str = "" Then
            sr = New IO.StringReader(ConditionTemplate) '空白模板
            dsXml.ReadXml(sr)
            dsXml.Clear()
        Else
            On Error GoTo err_
            sr = New IO.StringReader(str)  '读取字符串到StringReader中
            dsXml.ReadXml(sr)       '把XML的值传入dsXml中
            ' Fillit True reloads the tree at the saved unit type, while the plain TableID
            ' assignment below only stores the table.
            UnitTypeID(True) = dsXml.Tables("param").Rows(0)("unittype")
            TableID = dsXml.Tables("param").Rows(0)("tableid")
            chkIncludeHistory.Checked = IIf(dsXml.Tables("param").Rows(0)("includehistory") = 1, True, False)
        End If

        '添加条件变化监视事件
        dt = dsXml.Tables("condition")
        ' The handler is removed before it is added, so one table never gets two subscriptions to
        ' the same handler.
        RemoveHandler dt.RowChanged, AddressOf Row_Changed
        AddHandler dt.RowChanged, AddressOf Row_Changed
        RemoveHandler dt.RowDeleted, AddressOf Row_Deleted
        AddHandler dt.RowDeleted, AddressOf Row_Deleted
        dvCondition = dt.DefaultView  '条件视图
        ' The grid's table style is keyed by the mapping name "condition", so it applies again to
        ' the new view without being rebuilt.
        dgConditions.DataSource = dvCondition
        ' Recomputed for the loaded rows; the row events below only see changes made after this
        ' point.
        SetChkIncludeHistoryVisible()
        StoredConditionName = conditionname
        sr.Close()'关闭stringreader
        Exit Sub
err_:
        MsgBox("当前条件语句(XML)有错，程序重新加载条件空模板。")
        str = ""
        GoTo nextstep
    End Sub
    ''' <summary>
    ''' Setting this does not touch the checkbox by itself; it takes effect the next time
    ''' SetChkIncludeHistoryVisible runs.
    ''' </summary>
    Public Property ShowIncludeHistory() As Boolean
        Get
            Return mShowIncludeHistory
        End Get
        Set(ByVal Value As Boolean)
            mShowIncludeHistory = Value
        End Set
    End Property
    '条件集中是否有非基本信息的，如果有，显示包含历史记录。
    Private Sub SetChkIncludeHistoryVisible()
        Dim blnIsNonBaseInfo As Boolean = False
        Dim i As Integer
        For i = 0 To dvCondition.Count - 1
            If Mid(dvCondition(i).Item("fname").ToString, 2, 2) <> "01" Then
                blnIsNonBaseInfo = True
                Exit For
            End If
        Next
        chkIncludeHistory.Visible = IIf(blnIsNonBaseInfo = True And ShowIncludeHistory = True, True, False)
        If blnIsNonBaseInfo = False Or ShowIncludeHistory = False Then
            chkIncludeHistory.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Fires when EndEdit adds a new row, after fname has been set. It only ever shows the
    ''' checkbox, without consulting ShowIncludeHistory; hiding is left to
    ''' SetChkIncludeHistoryVisible.
    ''' </summary>
    Private Sub Row_Changed(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
        If e.Action = DataRowAction.Add Then
            If Mid(e.Row("fname").ToString, 2, 2) <> "01" Then   '非基本信息
                chkIncludeHistory.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs for each row removed, including the cleanup deletes in SaveChangesToXml, so the
    ''' checkbox follows the remaining rows.
    ''' </summary>
    Private Sub Row_Deleted(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
        If e.Action = DataRowAction.Delete Then
            SetChkIncludeHistoryVisible()
        End If
    End Sub
    ''' <summary>
    ''' Column 0 (fname) has width 0. It is still read by dgConditions_Click to locate the field.
    ''' The bracket and combine columns also start at width 0 until chkLinkType sets them to 40.
    ''' </summary>
    Private Sub BindDataGrid()
        Dim ts As DataGridTableStyle = New DataGridTableStyle
        ts.MappingName = "condition"
        '定义格式
        AddXGridTextBoxColumns("", "fname", ts, HorizontalAlignment.Left, "", True, 0)
        AddXGridValidTextColumns("左括号", "lbracket", ts, "(", HorizontalAlignment.Left, "", False, 0)
        AddXGridTextBoxColumns("已选条件", "depict", ts, HorizontalAlignment.Left, "", True, 300)
        AddXGridValidTextColumns("右括号", "rbracket", ts, ")", HorizontalAlignment.Left, "", False, 0)
        AddXGridComboBoxColumns("连接", "combine", "AND;OR", ts, HorizontalAlignment.Left, False, ";", 0)
        dgConditions.TableStyles.Add(ts)
    End Sub
    Private mUnitTypeID As Integer  '设为哪个单位类型
    ''' <summary>
    ''' Fillit defaults to True, so a plain assignment with a positive value roots the tree at that
    ''' unit type and reloads it. The getter ignores Fillit.
    ''' </summary>
    Public Property UnitTypeID(Optional ByVal Fillit As Boolean = True) As Integer
        Get
            Return mUnitTypeID
        End Get
        Set(ByVal Value As Integer)
            mUnitTypeID = Value
            If Fillit = True And Value > 0 Then
                tvStructItem.PIDValue = Value
                tvStructItem.UpdateTreeView()
            End If
        End Set
    End Property
    Private mTableID As Integer    '表ID
    ''' <summary>
    ''' Unlike UnitTypeID, Fillit defaults to False here, so only TableID(True) reloads the tree.
    ''' Both write PIDValue, so the last reload decides the tree's root.
    ''' </summary>
    Public Property TableID(Optional ByVal Fillit As Boolean = False) As Integer
        Get
            Return mTableID
        End Get
        Set(ByVal Value As Integer)
            mTableID = Value
            If Fillit = True And Value > 0 Then
                tvStructItem.PIDValue = Value
                tvStructItem.UpdateTreeView()
            End If
        End Set
    End Property
    Private mViewFields As DataView  '当前视图的所有字段
    ''' <summary>
    ''' Stores the view only; pruning the tree to it happens in the constructor and in
    ''' mnuCurrView_Click.
    ''' </summary>
    Public Property ViewFields() As DataView
        Get
            Return mViewFields
        End Get
        Set(ByVal Value As DataView)
            mViewFields = Value
        End Set
    End Property
    ''' <summary>
    ''' 选择结构项，触发该事件
    ''' </summary>
    Private Sub tvStructItem_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStructItem.AfterSelect
        Dim myTnode As myTreeNode
        Dim intPID As Integer
        SaveChangesToXml()  '自动保存条件
        ' Another field starts a new condition; the grid's click picks its row after this.
        currPosition = -1
        If Not tvStructItem.SelectedNode Is Nothing Then

            myTnode = CType(tvStructItem.SelectedNode, myTreeNode)
            If myTnode.PID > 0 Then    '结构子项是数据源
                intPID = CInt(myTnode.PID)
                ' Matches the edit type wrapped in commas. For example, PID 5 matches strtype
                ' ",1,5," but not ",15,", so strtype must carry a comma on both sides of each
                ' type.
                dvOpera.RowFilter = "strtype like '*," & intPID.ToString & ",*'"
                '取字段名,赋值控件
                txtField.Text = Split(myTnode.Text, " ")(1)   '取中文名
                txtField.Tag = myTnode.Tag  '列名.结构子项名称
                ' Both cbOperand_SelectedIndexChanged and SaveChangesToXml read this edit type to
                ' choose the editor and the format of val.
                pnlField.Tag = intPID   '记录右下区域初始类型
                '初始化JoinField_ToCodeItem值
                If Strings.Left(myTnode.Tag.ToString, 9) = "codeitem." Then
                    JoinField_ToCodeItem = myTnode.Parent.Tag.ToString     '取结构子项的父结点中的数据名称为父结点
                Else
                    JoinField_ToCodeItem = ""
                End If
                ' Under Mono the bound list loses its selection when its filter changes.
                If cbOperand.SelectedIndex < 0 AndAlso cbOperand.Items.Count > 0 Then cbOperand.SelectedIndex = 0
                ' Called directly so the value editor is rebuilt for the new field, even when the
                ' operator's index does not change.
                cbOperand_SelectedIndexChanged(Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Becomes True once an editor is laid out. Together with pnlVal.Tag = "changed", it lets
    ''' SaveChangesToXml write a row.
    ''' </summary>
    Dim IsEdit As Boolean
    ''' <summary>
    ''' An empty txtField.Tag means no field is chosen, as after each save. The operator together
    ''' with the field's edit type picks the editor, then lays out and shows only that editor.
    ''' </summary>
    Private Sub cbOperand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOperand.SelectedIndexChanged
        If txtField.Tag = "" Then
            Exit Sub
        End If
        Dim strTable As String, strField As String
        ' The tag has the form "table.field"; part 0 is the table and part 1 the field.
        strTable = Split(txtField.Tag, ".")(0)    '表名
        strField = Split(txtField.Tag, ".")(1)   '字段名（包括表名）

        '根据运算符和pnlField.tag值确定控件和具体内容
        Dim strName As String = cbOperand.SelectedValue.ToString.Trim
        ' Only BETWEEN takes a second value; another operator keeps none from before.
        Ctrl_ = Nothing
        Select Case strName
            Case "="
                '先判断值的类型，文本还是选择值
                Select Case CInt(pnlField.Tag)
                    Case EditType.CheckBox  '逻辑型
                        Ctrl = chkVal
                    ' This range covers every EditType value numerically between StringTextBox and
                    ' NumericTextBox, so it depends on the order of the enum's values.
                    Case EditType.StringTextBox To EditType.NumericTextBox
                        txtVal1.DType = CInt(pnlField.Tag)
                        Ctrl = txtVal1
                    Case EditType.myComboBox  '文本
                        If strTable = "codeitem" Then    '字段类型为代码型
                            ' Code values are listed for the code set held in the parent node's
                            ' Value, in lines separated by vbCrLf.
                            cbVal.AddListItem(GetCodeItemListData((CType(tvStructItem.SelectedNode.Parent, myTreeNode)).Value, strField), vbCrLf)
                        Else
                            cbVal.AddListItem(CStr(GetStructItemData(strField, "data")), vbCrLf)
                        End If
                        Ctrl = cbVal
                    Case EditType.myDTPicker
                        Ctrl = dtStart
                    Case EditType.TreeViewBox
                        ' The code tree is loaded from the collection id stored for this field.
                        InitTreeViewBox(tvbVal, CInt(GetStructItemData(strField, "collectid")), "code;name", "code;name")
                        Ctrl = tvbVal
                End Select
            Case ">", ">=", "<", "<="
                Select Case CInt(pnlField.Tag)
                    Case EditType.StringTextBox To EditType.NumericTextBox
                        txtVal1.DType = CInt(pnlField.Tag)
                        Ctrl = txtVal1
                    Case EditType.myComboBox '文本
                        If strTable = "codeitem" Then    '字段类型为代码型
                            cbVal.AddListItem(GetCodeItemListData((CType(tvStructItem.SelectedNode.Parent, myTreeNode)).Value, strField), vbCrLf)
                        Else
                            cbVal.AddListItem(CStr(GetStructItemData(strField, "data")), vbCrLf)
                        End If
                        Ctrl = cbVal
                    Case EditType.myDTPicker
                        Ctrl = dtStart
                    Case EditType.TreeViewBox
                        InitTreeViewBox(tvbVal, CInt(GetStructItemData(strField, "collectid")), "code;name", "code;name")
                        Ctrl = tvbVal
                End Select
            Case "LIKE"
                Select Case CInt(pnlField.Tag)
                    Case EditType.StringTextBox, EditType.MemoTextBox
                        txtVal1.DType = CInt(pnlField.Tag)
                        Ctrl = txtVal1
                    Case EditType.myComboBox '文本
                        If strTable = "codeitem" Then    '字段类型为代码型
                            cbVal.AddListItem(GetCodeItemListData((CType(tvStructItem.SelectedNode.Parent, myTreeNode)).Value, strField), vbCrLf)
                        Else
                            cbVal.AddListItem(CStr(GetStructItemData(strField, "data")), vbCrLf)
                        End If
                        Ctrl = cbVal
                End Select
            ' Here txtVal1 keeps whatever DType it was last given.
            Case "IN", "NOT IN"
                Select Case CInt(pnlField.Tag)
                    Case EditType.StringTextBox To EditType.NumericTextBox
                        Ctrl = txtVal1
                    Case EditType.TreeViewBox  '代码
                        InitTreeViewBox(tvbVal, CInt(GetStructItemData(strField, "collectid")), "code;name", "code;name")
                        Ctrl = tvbVal
                End Select
            Case "BETWEEN"
                Select Case CInt(pnlField.Tag)
                    Case EditType.StringTextBox To EditType.NumericTextBox
                        txtVal1.DType = CInt(pnlField.Tag)
                        txtVal2.DType = CInt(pnlField.Tag)
                        Ctrl = txtVal1
                        Ctrl_ = txtVal2
                    Case EditType.myDTPicker      '时间
                        Ctrl = dtStart
                        Ctrl_ = dtEnd
                End Select
        End Select

        ' A single editor takes the operator combo's full width. A pair splits it: with width 200
        ' each editor is 95 wide and the second starts at x = 106.
        If Ctrl_ Is Nothing Then
            Ctrl.SetBounds(cbOperand.Left, 0, cbOperand.Width, cbOperand.Height)
        Else
            Ctrl.SetBounds(cbOperand.Left, 0, (cbOperand.Width / 2) - 5, cbOperand.Height)
            Ctrl_.SetBounds((cbOperand.Width / 2) + 6, 0, (cbOperand.Width / 2) - 5, cbOperand.Height)
            Ctrl_.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        End If
        Dim tmpCtrl As Control
        ' Every other editor in pnlVal is hidden, so only the current one or two can be typed
        ' into.
        For Each tmpCtrl In pnlVal.Controls
            If tmpCtrl.Equals(Ctrl) Or tmpCtrl.Equals(Ctrl_) Then
                tmpCtrl.Visible = True
            Else
                tmpCtrl.Visible = False
            End If
        Next
        ' Set only after layout, so the editors' own change events during setup do not count as a
        ' user change.
        IsEdit = True
    End Sub
    '条件已新建，当选项发生变化时，触发该事件。
    Private Sub chkVal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvbVal.AfterCommit, chkVal.Click, cbVal.SelectedIndexChanged, dtStart.TextChanged, dtEnd.TextChanged, txtVal1.TextChanged, txtVal2.TextChanged
        If IsEdit = True Then pnlVal.Tag = "changed"  '标记发生变化
    End Sub
    '保存右下方已修改的内容到XML中
    Dim currPosition As Integer = -1
    ''' <summary>
    ''' Writes a row only when an editor was chosen and its value changed. currPosition picks
    ''' in-place editing over appending. The depict and val columns are built from the editor texts,
    ''' then the edit state and editors are reset. keepFocus True leaves the editors and their
    ''' values in place.
    ''' </summary>
    Private Sub SaveChangesToXml(Optional ByVal keepFocus As Boolean = False)
        If IsEdit = True AndAlso pnlVal.Tag = "changed" Then  '如果不是“保存语句”按钮，才处理。如果是保存，直接根据dv值填充XML值。
            Dim drv As DataRowView
            Dim dr As DataRow
            Dim intCodeItemID As Integer
            'Fname,operand,val
            With dvCondition
                '清除无用的行
                For Each dr In .Table.Select("depict is null")
                    dr.Delete()
                Next
                .Table.AcceptChanges()
                ' The picked row is edited in place; the position is reset so the next save
                ' appends a new row.
                If currPosition >= 0 Then
                    drv = .Item(currPosition)
                    currPosition = -1
                Else
                    drv = dvCondition.AddNew
                End If
                ' A condition picked in the grid keeps its brackets and its AND or OR.
                If drv.IsNew Then
                    drv.Item("lbracket") = ""
                    drv.Item("rbracket") = ""
                    drv.Item("combine") = "AND"
                End If
                drv.Item("fname") = txtField.Tag
                drv.Item("operand") = cbOperand.SelectedValue
                drv.Item("joinfield") = JoinField_ToCodeItem    '关联到代码字段
                ' The readable text is field, operator and value. BETWEEN adds ",second value" and
                ' "之间" after it.
                drv.Item("depict") = txtField.Text & AddSpace(cbOperand.Text) & Ctrl.Text
                If Not (Ctrl_ Is Nothing) Then drv.Item("depict") += "," & Ctrl_.Text & "之间"
                ' Numbers go into val raw. Text and dates are quoted with embedded quotes doubled,
                ' for example O'Neil gives 'O''Neil'. BETWEEN gives "10 and 20" or "'a' and 'b'".
                Select Case CInt(pnlField.Tag)
                    Case EditType.IntegerTextBox, EditType.NumericTextBox
                        drv.Item("val") = Ctrl.Text
                        If Not (Ctrl_ Is Nothing) Then drv.Item("val") += " and " & Ctrl_.Text
                    Case EditType.StringTextBox, EditType.MemoTextBox
                        drv.Item("val") = "'" & Replace(Ctrl.Text, "'", "''") & "'"
                        If Not (Ctrl_ Is Nothing) Then drv.Item("val") += " and '" & Replace(Ctrl_.Text, "'", "''") & "'"
                    Case EditType.myComboBox  '文本
                        drv.Item("val") = "'" & Replace(Ctrl.Text, "'", "''") & "'"
                    Case EditType.myDTPicker  '时间
                        drv.Item("val") = "'" & Replace(Ctrl.Text, "'", "''") & "'"
                        If Not (Ctrl_ Is Nothing) Then drv.Item("val") += " and '" & Replace(Ctrl_.Text, "'", "''") & "'"
                    ' With "=" only the chosen code id is stored. Other operators store a subquery
                    ' matching every code whose fullpath starts with the chosen code's path, so
                    ' its descendants are included.
                    Case EditType.TreeViewBox  '代码
                        intCodeItemID = CInt(CType(Ctrl, TreeViewBox).Value)
                        If drv.Item("operand").ToString.Trim = "=" Then
                            drv.Item("val") = intCodeItemID
                        Else
                            drv.Item("val") = "(select id from codeitem where fullpath like '" & GetFullPath(intCodeItemID) & "%')"
                        End If
                    Case EditType.CheckBox  '逻辑
                        drv.Item("val") = IIf(chkVal.Checked = True, 1, 0)
                End Select   '类型
                ' Runs after quoting, so the user's * wildcard becomes SQL's %, for example 'Zh*'
                ' gives 'Zh%'.
                If drv.Item("operand").ToString.Trim = "LIKE" Then '替换* 为 %
                    drv.Item("val") = Replace(drv.Item("val").ToString, "*", "%")
                End If
                drv.EndEdit()   '提交
                .Table.AcceptChanges()   '将row.rowstate从added改为unchanged[xml的row不存储rowstate]
            End With

            ' The field and state are cleared before the editors are emptied below, so an
            ' immediate operator change exits early and the clearing is not taken as a new edit.
            txtField.Text = ""
            txtField.Tag = ""
            pnlField.Tag = 0
            pnlVal.Tag = ""
            IsEdit = False
        End If
        ' Only chkLinkType passes True, so showing the bracket columns keeps the value being
        ' typed.
        If Not keepFocus Then
            If Not (Ctrl_ Is Nothing) Then      '隐藏时间控件
                Ctrl_.Text = ""
                Ctrl_ = Nothing
            End If
            If Not (Ctrl Is Nothing) Then
                ' The code editor also has to close its drop-down tree.
                If TypeOf Ctrl Is TreeViewBox Then
                    tvbVal.HideTreeview()
                End If
                Ctrl.Text = ""
                Ctrl = Nothing
            End If
        End If
        '状态栏
        spConds.Text = dvCondition.Count.ToString & "个条件:" & GetDepict()
    End Sub


    '选择指定的条件，定位结构树上指定的字段，并设置对应的运算符
    Private Sub dgConditions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgConditions.Click
        Dim strVar As String
        Dim myDataGrid As DataGrid = dgConditions
        If myDataGrid.CurrentRowIndex = -1 Then Exit Sub
        strVar = GetText(myDataGrid.Item(myDataGrid.CurrentRowIndex, 0))
        If strVar <> "" Then  '取0列的信息定位
            strVar = Split(strVar, ".")(1)
            tvStructItem.SelectedNode = FindNodeByText(strVar, tvStructItem.Nodes) '定位结构项
            If Not tvStructItem.SelectedNode Is Nothing Then '已定位，则选择运算符
                ' The CurrencyManager position is the row index within dvCondition.
                currPosition = CType(BindingContext(dvCondition), CurrencyManager).Position
                Dim drv As DataRowView = dvCondition(currPosition)
                ' Picking the stored operator rebuilds the editor for it; the row's old value is
                ' not put back into the editor.
                cbOperand.SelectedValue = drv("operand")
                tvStructItem.SelectedNode.EnsureVisible()   '确信显示结构项。
            End If
        End If
        myDataGrid = Nothing
    End Sub
    ''' <summary>
    ''' The pushed state of the IMG_EXTEND button decides whether extension nodes are added to the
    ''' tree or removed from it.
    ''' </summary>
    Private Sub ToolBar2_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick
        Select Case e.Button.ImageIndex
            Case IMG_EXTEND '扩展代码
                If e.Button.Pushed Then
                    AddExtendNodes(tvStructItem.Nodes)
                Else
                    RemoveExtendNodes(tvStructItem.Nodes)
                End If
        End Select
    End Sub
#Region "SubMenu Click"
    ''' <summary>
    ''' Commits with keepFocus so the editor stays open. It then widens the bracket and AND/OR
    ''' columns to 40, or hides them at 0.
    ''' </summary>
    Private Sub chkLinkType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLinkType.CheckedChanged
        SaveChangesToXml(True)
        Dim intW As Integer
        With dgConditions.TableStyles("condition").GridColumnStyles
            intW = IIf(chkLinkType.Checked = True, 40, 0)
            .Item("lbracket").Width = intW
            .Item("rbracket").Width = intW
            .Item("combine").Width = intW
        End With
    End Sub
    ''' <summary>
    ''' Needs a view and acts only when this menu is not already checked. If a type filter is active
    ''' (Tag not 0) or the tree is rooted elsewhere, the full unit-type tree is reloaded first, so
    ''' pruning starts from all fields.
    ''' </summary>
    Private Sub mnuCurrView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCurrView.Click
        If Not (mViewFields Is Nothing) And mnuCurrView.Checked = False Then
            If tvStructItem.Tag <> 0 Or tvStructItem.PIDValue <> mUnitTypeID Then UnitTypeID() = mUnitTypeID
            tvStructItem.Tag = 0
            RemoveNodes(tvStructItem.Nodes, mViewFields.Table)
            CheckMenu(mnuCurrView)
        End If
    End Sub
    ''' <summary>
    ''' Reloads the tree at the unit type and drops any type filter.
    ''' </summary>
    Private Sub mnuAllFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllFields.Click
        UnitTypeID() = mUnitTypeID
        tvStructItem.Tag = 0
        CheckMenu(mnuAllFields)
    End Sub
    ''' <summary>
    ''' Reloads the tree at the stored table and drops any type filter.
    ''' </summary>
    Private Sub mnuCurrTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCurrTable.Click
        TableID(True) = mTableID
        tvStructItem.Tag = 0
        CheckMenu(mnuCurrTable)
    End Sub
    Private Sub mnuCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCode.Click
        RemoveNodeWhenMenuClick(EditType.TreeViewBox, mnuCode)
    End Sub
    Private Sub mnuDate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDate.Click
        RemoveNodeWhenMenuClick(EditType.myDTPicker, mnuDate)
    End Sub
    Private Sub mnuNumeric_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNumeric.Click
        ' Several edit types are passed as one comma-separated string of their numeric values.
        RemoveNodeWhenMenuClick(CStr(EditType.IntegerTextBox) & "," & CStr(EditType.NumericTextBox), mnuNumeric)
    End Sub
    Private Sub mnuString_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuString.Click
        RemoveNodeWhenMenuClick(CStr(EditType.StringTextBox) & "," & CStr(EditType.MemoTextBox) & "," & CStr(EditType.myComboBox), mnuString)
    End Sub
    ''' <summary>
    ''' tvStructItem.Tag holds the active type filter, with 0 meaning none, and picking the same
    ''' filter again does nothing. Otherwise an active filter is undone by reloading from the same
    ''' root: the unit type if PIDValue equals it, else the table. This keeps filters from stacking
    ''' before the new one is applied.
    ''' </summary>
    Private Sub RemoveNodeWhenMenuClick(ByVal eType As Object, ByVal menu As MenuItem)
        If tvStructItem.Tag = eType Then Exit Sub
        If tvStructItem.Tag <> 0 Then
            If tvStructItem.PIDValue = mUnitTypeID Then
                UnitTypeID() = mUnitTypeID
            Else
                TableID(True) = mTableID
            End If
        End If
        tvStructItem.Tag = eType
        RemoveNodes(tvStructItem.Nodes, eType)  '过滤结构树上的结点
        CheckMenu(menu)
    End Sub
    ''' <summary>
    ''' Checks only the given item among mnuType's items and unchecks the others.
    ''' </summary>
    Private Sub CheckMenu(ByVal menu As MenuItem)
        Dim mu As MenuItem
        For Each mu In mnuType.MenuItems
            If mu.Equals(menu) Then
                mu.Checked = True
            Else
                mu.Checked = False
            End If
        Next
    End Sub
#End Region
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.ImageIndex
            Case IMG_CLEAR '清空用户自定义的条件
                ' Loading the blank template also forgets StoredConditionName.
                FillDataSetFromXml()    '初始化条件集XML
            Case IMG_OPEN  '打开
                ' Loads the XML returned by the dialog only when it also returns a non-empty
                ' ConditionName.
                frmCM = New frmConditionM(UnitTypeID(True))
                With frmCM
                    .Text = "打开条件"
                    .ShowDialog(Me)
                    If .ConditionName <> "" Then FillDataSetFromXml(.strXml, .ConditionName)
                End With
                frmCM = Nothing
            Case IMG_SAVE  '保存
                ' Saving needs at least one condition. A name remembered from an earlier Save,
                ' Save As or Open saves straight away; otherwise the dialog asks and its name is
                ' kept.
                If dvCondition.Count = 0 Then Exit Sub
                frmCM = New frmConditionM(UnitTypeID(True))
                With frmCM
                    .Text = "保存条件"
                    .strXml = GetConditionXml()
                    If StoredConditionName <> "" Then   '上次已保存过了。
                        .SaveSpecialCondition(StoredConditionName)   '无须弹出对话框保存
                    Else
                        .ShowDialog(Me) '弹出对话框，保存
                        StoredConditionName = .ConditionName
                        frmCM = Nothing
                    End If
                End With
            Case IMG_SAVEAS '另存为
                ' Always asks for a name, and the new name becomes the one used by later plain
                ' saves.
                If dvCondition.Count = 0 Then Exit Sub
                frmCM = New frmConditionM(UnitTypeID(True))
                With frmCM
                    .Text = "条件另存为"
                    .strXml = GetConditionXml()
                    .ShowDialog(Me)
                    StoredConditionName = .ConditionName
                    frmCM = Nothing
                End With
            Case IMG_OK '确定
                ' The XML is captured before closing so the Statement getter can return it; it is
                ' "" when no condition remains.
                mStatement = GetConditionXml()
                IsFinish = True
                Me.Close()
            Case IMG_CLOSE '取消
                ' With IsFinish False the Statement getter returns Nothing.
                IsFinish = False
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Returns the first condition's text, with "..." added when there are more, for example three
    ''' rows give "Age &gt; 30...". The return variable starts as Nothing, which = treats as equal
    ''' to "", so no rows gives "全部数据".
    ''' </summary>
    Public Function GetDepict() As String
        If dvCondition.Count > 0 Then
            GetDepict = dvCondition.Item(0).Item("depict")
            If dvCondition.Count > 1 Then GetDepict += "..."
        End If
        If GetDepict = "" Then GetDepict = "全部数据"
    End Function
End Class
