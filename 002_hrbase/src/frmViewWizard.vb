' Runs a two-page wizard that edits a view definition held as XML. The user picks fields from the
' structure sets of one unit type, orders them and marks sorting, then picks filter fields,
' history sets and a condition; Finish writes these choices, plus generated SQL statements, back
' into the XML. The Statement setter loads a saved definition, or an empty template, into dsXml
' and fills the lists. On the first page the field choices live in the list boxes, and the
' WriteItemState methods copy them into the fields table of dsXml before the lists are replaced.
' In single-view mode the tree lists sets with their fields and one multi-table SELECT is built;
' in multi-view mode each set's fields are cached in its node Tag and select, insert, update and
' delete statements are built per set.
Imports System.IO

Partial Public Class frmViewWizard

    ''' <summary>
    ''' Structure item rows shared with the tree; AddFieldListToTvTag leaves its Sort and RowFilter
    ''' changed.
    ''' </summary>
    Private dvStruct As DataView
    ''' <summary>
    ''' The view definition being edited; its tables param, fields, tables and sqls are read and
    ''' rewritten throughout, and linkFinish serializes it.
    ''' </summary>
    Private dsXml As DataSet
    ''' <summary>
    ''' Default view of the fields table of dsXml; several methods change its RowFilter and Sort in
    ''' place, so its current order depends on the last caller.
    ''' </summary>
    Private dvFields As DataView
    ''' <summary>
    ''' Field codes marked as filters in the loaded view, each preceded by a comma, such as
    ''' ",A01.F1,A01.F2"; linkNext uses it to pre-tick lbFilterFields.
    ''' </summary>
    Private FilterFieldsList As String = ""
    ''' <summary>
    ''' True after ClearDsXml, False once a saved view has been loaded.
    ''' </summary>
    Private IsNew As Boolean

    ''' <summary>
    ''' Builds the tree from the structure rows and binds the unit type list; dsXml and dvFields
    ''' stay Nothing until Statement is set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Text = "视图设置向导"

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        SetToolbarImage_frmViewWizard(ToolBar1)

        dvStruct = cBase.GetDataView("structitem")

        tvStructItem.HasImage = False
        tvStructItem.Init("fname;fcname", "id", dvStruct)
        cbUnitType.DisplayMember = "fcname"
        cbUnitType.ValueMember = "id"
        ' DataSource is set after DisplayMember and ValueMember, so the binding uses them from the
        ' start.
        cbUnitType.DataSource = cBase.GetUnitTypeDataTable()
    End Sub

    Private mIsFinish As Boolean
    ''' <summary>
    ''' Set by WriteXmlToTextBox when serialization succeeds; the Statement getter returns the XML
    ''' only while this is True.
    ''' </summary>
    Public Property IsFinish() As Boolean
        Get
            Return mIsFinish
        End Get
        Set(ByVal value As Boolean)
            mIsFinish = value
        End Set
    End Property

    Private mStatement As String
    ''' <summary>
    ''' Getting returns the XML written by linkFinish, or Nothing until that has succeeded; setting
    ''' loads a definition into the form, and an empty string starts a new view from ViewTemplate.
    ''' </summary>
    Public Property Statement() As String
        Get
            If IsFinish = True Then
                Return mStatement
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)
' Target of the error handler: a definition that cannot be read is replaced by the empty template
' and the load starts over.
TryAgain:
            ' A fresh DataSet on each pass, so no rows from a previous or failed load remain.
            dsXml = New DataSet()
            mStatement = value
            Dim ioStr As StringReader
            If value.Equals("") Then '新增模式
                ioStr = New StringReader(ViewTemplate)
                dsXml.ReadXml(ioStr)
                ' The template supplies the table layout; its rows are cleared so a new view
                ' starts empty.
                ClearDsXml()
                chkLeftJoin.Checked = True
                ' dvFields is assigned before IsSingleView, whose setter reads it to fill the
                ' field list.
                dvFields = dsXml.Tables("fields").DefaultView
                IsSingleView = True
                FilterFieldsList = ""
            Else '修改模式
                ' From here any error, such as XML without a param row, jumps to ErrHandler.
                On Error GoTo ErrHandler '处理错误
                ioStr = New StringReader(value)
                dsXml.ReadXml(ioStr)
                chkLeftJoin.Checked = dsXml.Tables("param").Rows(0)("leftjoin")
                dvFields = dsXml.Tables("fields").DefaultView
                ' The XML holds text; the list's values are integers, and Mono matches them exactly.
                ' The view's own unit type is no change by the user: its handler would clear the
                ' view just read.
                RemoveHandler cbUnitType.SelectedIndexChanged, AddressOf cbUnitType_SelectedIndexChanged
                cbUnitType.SelectedValue = CInt(dsXml.Tables("param").Rows(0)("unittype"))
                AddHandler cbUnitType.SelectedIndexChanged, AddressOf cbUnitType_SelectedIndexChanged
                ' The tree is switched to the saved unit type before IsSingleView rebuilds it.
                tvStructItem.PIDValue = cbUnitType.SelectedValue
                IsSingleView = dsXml.Tables("param").Rows(0)("issingleview")
                IsNew = False
                '初始化过滤字段
                Dim idx As Integer
                ' Rebuilds the filter list from rows whose isfilter is 1, keeping the first word
                ' of each name: a row "A01.F1 Name" adds ",A01.F1".
                For idx = 0 To dvFields.Count - 1
                    If mBase.GetInt(dvFields(idx)("isfilter")) = 1 Then
                        FilterFieldsList = FilterFieldsList + "," + Split(dvFields(idx)("name"), " ")(0)
                    End If
                Next
            End If
            ' The reader is closed only on success; after an error, control returns to TryAgain
            ' and a new reader is made.
            ioStr.Close()
            Exit Property
' Reached from the edit branch; after the message, the retry with an empty value takes the
' new-view branch.
ErrHandler:
            value = "" '重新加载默认视图XML
            MsgBox("当前视图语句(XML)有误，程序将重新加载视图空模板。")
            GoTo TryAgain
        End Set
    End Property

    Private mIsSingleView As Boolean = False
    ''' <summary>
    ''' 获得或设置视图是单指标集还是多指标集，true表单指标集,false表多指标集
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsSingleView() As Boolean
        Get
            Return mIsSingleView
        End Get
        Set(ByVal value As Boolean)
            ' Switching modes always empties the field list. The single-view branch refills it
            ' from dvFields; the multi-view branch selects the first set, which refills it through
            ' AfterSelect.
            mIsSingleView = value
            lbShowFields.Items.Clear()
            With tvStructItem
                If mIsSingleView Then
                    ' The tree is drawn as a hierarchy here, so fields are leaves under their sets
                    ' and can be double-clicked; the multi-view branch hides lines and expanders.
                    .Level = 2
                    .ShowLines = True
                    .ShowPlusMinus = True
                    .ShowRootLines = True
                    .UpdateTreeView()
                    pnlSingle.Visible = True
                    pnlComplex.Visible = False
                    chkSelectMust.Visible = False
                    ToolBar1.Buttons(0).Pushed = True
                    ToolBar1.Buttons(1).Pushed = False
                    SetItemState_SingleView_True()
                Else
                    tvStructItem.Level = 1
                    .ShowLines = False
                    .ShowPlusMinus = False
                    .ShowRootLines = False
                    .UpdateTreeView()
                    pnlComplex.Visible = True
                    pnlSingle.Visible = False
                    chkSelectMust.Visible = True
                    ToolBar1.Buttons(1).Pushed = True
                    ToolBar1.Buttons(0).Pushed = False
                    ' Tags must exist before a node is selected, because AfterSelect reads the
                    ' selected node's Tag.
                    AddFieldListToTvTag()
                    ' Selecting a node raises AfterSelect, which loads that set's fields into
                    ' lbShowFields.
                    tvStructItem.SelectedNode = tvStructItem.Nodes(0)
                End If
            End With
        End Set
    End Property

    ''' <summary>
    ''' In multi-view mode, stores on each top-level set node a Tag of two parts joined by CrLf:
    ''' every field as "fname fcname" separated by semicolons, then the non-nullable fields the same
    ''' way. For a set with F1 (nullable) and F2 (required) the Tag is "F1 Name1;F2 Name2" &amp;
    ''' CrLf &amp; "F2 Name2". A set without required fields gets an empty second part.
    ''' </summary>
    Private Sub AddFieldListToTvTag()
        If Not mIsSingleView Then
            Dim node As myTreeNode
            ' Sorting by fname fixes the order in which a set's fields later appear in
            ' lbShowFields.
            dvStruct.Sort = "fname"
            Dim iMust As Integer
            Dim sMust As String
            For Each node In tvStructItem.Nodes
                ' Only structure rows whose pid equals the set node's value are its fields.
                dvStruct.RowFilter = "pid=" & node.Value.ToString
                node.Tag = ""
                sMust = ""
                For iMust = 0 To dvStruct.Count - 1
                    ' Every field goes into the first part, nullable or not; the Continue For
                    ' below only keeps nullable ones out of the required part.
                    node.Tag += IIf(iMust = 0, "", ";") + dvStruct.Item(iMust)("fname") + " " + dvStruct.Item(iMust)("fcname")
                    If mBase.GetBit(dvStruct.Item(iMust)("nullable")) = True Then
                        Continue For
                    End If
                    sMust += dvStruct.Item(iMust)("fname") + " " + dvStruct.Item(iMust)("fcname") + ";"
                Next
                ' The CrLf is added even without required fields, so splitting on CrLf always
                ' yields a second element for chkSelectMust and IsMissMustSelectFlds.
                If sMust = "" Then
                    node.Tag += vbCrLf
                Else
                    ' The trailing semicolon of the required list is dropped.
                    node.Tag += vbCrLf + Strings.Left(sMust, Len(sMust) - 1)
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Shows a hint for the control under the mouse, chosen by the sender's Name; the texts for the
    ''' tree and the field list differ between single- and multi-view mode.
    ''' </summary>
    Private Sub control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvStructItem.MouseMove, pnl1.MouseMove, cbUnitType.MouseMove, lbShowFields.MouseMove, pnl2.MouseMove, ToolBar1.MouseMove, btnCondition.MouseMove
        Dim sName As String = CType(sender, Control).Name
        Select Case sName
            Case "tvStructItem"
                If mIsSingleView Then
                    lblMessage.Text = "双击要显示的指标项到右边的列表框，可在指标集上单击右键进行整体选择。"
                Else
                    lblMessage.Text = "单击指标集，在右边的列表框中进行设置。"
                End If
            Case "lbShowFields"
                If mIsSingleView Then
                    lblMessage.Text = "选择框打勾表示显示该字段，用键盘上的↑↓键修改显示顺序，单击右键进行排序设置，双击移除已选项。"
                Else
                    lblMessage.Text = "选择框打勾表示显示该字段，用键盘上的↑↓键修改显示顺序，单击右键进行排序设置。"
                End If
            Case "cbUnitType"
                lblMessage.Text = "选择信息类别（注意：当改变类别后，之前所做的设置工作将丢失）。"
            Case "lbTables"
                lblMessage.Text = "该列表显示的是当前视图使用的指标集（表），用键盘上的↑↓键修改显示顺序。"
            Case "btnCondition"
                lblMessage.Text = "对当前视图要显示哪些数据进行横向过滤。"
            Case Else
                lblMessage.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' Starts on the first page, tree and field list, by running the Back handler with no
    ''' arguments.
    ''' </summary>
    Private Sub frmViewWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        linkPrev_LinkClicked(Nothing, Nothing)
        '绑定上下键移动列表项事件
        CanMoveItemListbox.BindKeyDownEvent(lbShowFields)
        CanMoveItemListbox.BindKeyDownEvent(lbTables)
    End Sub

    ''' <summary>
    ''' In single-view mode, double-clicking a field leaf appends it to lbShowFields, ticked, unless
    ''' it is already listed.
    ''' </summary>
    Private Sub tvStructItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvStructItem.DoubleClick
        If mIsSingleView = False Then Return
        With tvStructItem
            If .SelectedNode IsNot Nothing Then
                ' Only leaf nodes under a set are fields (a set without fields is a leaf too). The
                ' item is the first word of the parent's text, a dot, then the leaf text: parent
                ' "T01 Set" with leaf "F1 Name" gives "T01.F1 Name".
                If .SelectedNode.GetNodeCount(False) = 0 AndAlso .SelectedNode.Parent IsNot Nothing Then
                    Dim sName As String = Split(.SelectedNode.Parent.Text, " ")(0) + "." + .SelectedNode.Text
                    ' The duplicate check ignores sort marks, so "T01.F1 Name ↑" already counts as
                    ' "T01.F1 Name".
                    If FindStringWithCaret(lbShowFields, sName) = False Then
                        lbShowFields.Items.Add(sName)
                        lbShowFields.SetItemChecked(lbShowFields.Items.Count - 1, True)
                    End If
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Reports whether any item equals s once its ↑ and ↓ marks are removed and its ends trimmed;
    ''' with no match the function falls through and returns False, the Boolean default.
    ''' </summary>
    Private Function FindStringWithCaret(ByVal lb As ListBox, ByVal s As String) As Boolean
        If lb.Items.Count = 0 Then
            Return False
        End If
        Dim i As Integer
        Dim strItem As String
        Dim str As String
        For i = 0 To lb.Items.Count - 1
            str = lb.Items(i)
            strItem = Replace(str, "↑", "")
            strItem = Replace(strItem, "↓", "")
            strItem = strItem.Trim
            If strItem.Equals(s) Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' A right click opens the popup for the selected item; Asc and Desc are ticked from the item's
    ''' last character, and the whole-list and split entries appear only in single-view mode.
    ''' </summary>
    Private Sub lbShowFields_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbShowFields.MouseUp
        Dim lb As ListBox = CType(sender, ListBox)
        If lb.SelectedIndex = -1 Then Return

        ' The last character is the sort mark when there is one, since every method that adds a
        ' mark puts it at the end as " ↑" or " ↓".
        Dim strItem As String = Strings.Right(lb.Items(lb.SelectedIndex), 1)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuAsc.Checked = strItem.Equals("↑")
            mnuDesc.Checked = strItem.Equals("↓")
            mnuDeleteAll.Visible = mIsSingleView
            mnuSplit.Visible = mIsSingleView
            mnupop.Show(lb, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Marks the selected item ascending: a ↓ is swapped for ↑, otherwise " ↑" is appended; nothing
    ''' happens if the item is already ascending.
    ''' </summary>
    Private Sub mnuAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAsc.Click
        If mnuAsc.Checked = True Then Return
        Dim lb As ListBox = CType(mnupop.SourceControl, ListBox)
        Dim strItem As String = lb.Items(lb.SelectedIndex).ToString
        ' InStrRev returns the mark's position, 0 when absent, which the If treats as False.
        If InStrRev(strItem, "↓") Then
            lb.Items(lb.SelectedIndex) = Replace(strItem, "↓", "↑")
        Else
            lb.Items(lb.SelectedIndex) = strItem + " ↑"
        End If
    End Sub

    ''' <summary>
    ''' Mirror of mnuAsc_Click for descending order.
    ''' </summary>
    Private Sub mnuDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDesc.Click
        If mnuDesc.Checked = True Then Return
        Dim lb As ListBox = CType(mnupop.SourceControl, ListBox)
        Dim strItem As String = lb.Items(lb.SelectedIndex).ToString
        If InStrRev(strItem, "↑") Then
            lb.Items(lb.SelectedIndex) = Replace(strItem, "↑", "↓")
        Else
            lb.Items(lb.SelectedIndex) = strItem + " ↓"
        End If
    End Sub
    ''' <summary>
    ''' In multi-view mode, selecting a set first saves the previous set's list into dvFields, then
    ''' fills the list with all fields of the new set and restores their saved ticks, order and sort
    ''' marks.
    ''' </summary>
    Private Sub tvStructItem_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStructItem.AfterSelect
        If mIsSingleView Then
            Return
        End If
        If tvStructItem.SelectedNode Is Nothing Then Return
        '保存上一个选择项状态
        WriteItemStateToDataset_SingleView_False()
        '初始化集合项
        AddListItem(lbShowFields, Split(tvStructItem.SelectedNode.Tag, vbCrLf)(0), ";")
        ' When the first Tag part is empty, the list can end up with a single blank item; it is
        ' removed so the set shows no fields.
        If lbShowFields.Items.Count = 1 AndAlso lbShowFields.Items(0) = "" Then
            lbShowFields.Items.Clear()
        End If
        ' The Tag keeps the set code, the first three characters of the node text, so the next
        ' save and restore know which set the list holds; it changes only after the save above.
        lbShowFields.Tag = Strings.Left(tvStructItem.SelectedNode.Text, 3)
        SetItemState_SingleView_False()
    End Sub


    ''' <summary>
    ''' Single-view save: replaces every row of the fields table with the list as it stands, one row
    ''' per item in list order. The stored name is the full item text, sort mark included. The third
    ''' item "A02.F1 Name ↓" gives name "A02.F1 Name ↓", tname "A02", order "002" and sort "↓".
    ''' </summary>
    Private Sub WriteItemStateToDataset_SingleView_True()
        With lbShowFields
            Dim dr As DataRowView
            dvFields.Table.Clear()
            Dim i As Integer
            Dim strItem As String
            For i = 0 To .Items.Count - 1
                strItem = Strings.Right(.Items.Item(i).ToString, 1)
                dr = dvFields.AddNew
                dr("name") = .Items.Item(i).ToString
                dr("tname") = Strings.Left(.Items.Item(i).ToString, 3)
                dr("show") = IIf(.GetItemChecked(i), 1, 0)
                dr("sort") = IIf(strItem = "↑" Or strItem = "↓", strItem, "")
                ' Zero-padding makes the text column sort like numbers up to 999, so "010" comes
                ' after "009".
                dr("order") = i.ToString.PadLeft(3, "0")
                dr.EndEdit()
            Next
        End With
        ' Committing the rows makes later Select calls and view filters see them as current rows.
        dvFields.Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Multi-view save for the set in lbShowFields.Tag: deletes that set's rows, then adds a row
    ''' for each item that is ticked or has a sort mark, with the mark stripped from the name. Items
    ''' neither ticked nor sorted are not stored. Rows of other sets are untouched. Returns at once
    ''' when no set is recorded, as before the first selection or after closing.
    ''' </summary>
    Private Sub WriteItemStateToDataset_SingleView_False()
        If lbShowFields.Tag Is Nothing Then Return
        Dim sTableName As String = lbShowFields.Tag.ToString
        If sTableName.Equals("") Then Return
        Dim drs As DataRow() = dvFields.Table.Select("tname='" & sTableName & "'")
        Dim dr As DataRow
        For Each dr In drs
            dr.Delete()
        Next
        ' The deletes are committed so the old rows are gone before the new ones are added.
        dvFields.Table.AcceptChanges()
        ' Clears any set filter left by SetItemState_SingleView_False or GenerateSQL before rows
        ' are added.
        dvFields.RowFilter = ""
        With lbShowFields
            Dim i As Integer
            Dim d As DataRowView
            Dim strItem As String
            Dim strSign As String
            For i = 0 To .Items.Count - 1
                strItem = Replace(.Items(i).ToString, "↑", "")
                strItem = Replace(strItem, "↓", "")
                strItem = strItem.Trim
                strSign = Strings.Right(.Items(i).ToString, 1)
                If .GetItemChecked(i) = True Or strSign = "↑" Or strSign = "↓" Then
                    d = dvFields.AddNew()
                    d("name") = strItem
                    d("tname") = sTableName
                    d("show") = IIf(.GetItemChecked(i), 1, 0)
                    ' order keeps the item's index within the whole list, so the restore can put
                    ' it back at that place; the fifth item is stored as "004".
                    d("order") = i.ToString.PadLeft(3, "0")
                    d("sort") = IIf(strSign = "↑" Or strSign = "↓", strSign, "")
                    d.EndEdit()
                End If
            Next
        End With
        dvFields.Table.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Single-view restore: fills the list from dvFields in its current order, using the stored
    ''' names with their sort marks, and ticks the items whose show is 1.
    ''' </summary>
    Private Sub SetItemState_SingleView_True()
        lbShowFields.Items.Clear()
        With dvFields
            Dim i As Integer
            For i = 0 To .Count - 1
                lbShowFields.Items.Add(.Item(i)("name"))
                ' show is converted with CDbl before the compare, so the text "1" from loaded XML
                ' counts the same as the number 1.
                If CDbl(mBase.GetText(.Item(i)("show"))) = 1 Then
                    lbShowFields.SetItemChecked(i, True)
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Multi-view restore for the set in lbShowFields.Tag: each stored row found exactly in the
    ''' list is moved to its stored index, ticked if show is 1, and given its sort mark. With five
    ''' items, a row whose item sits at index 4 with order "002" is removed and reinserted at 2. An
    ''' order beyond the end of the list is clamped to the last index.
    ''' </summary>
    Private Sub SetItemState_SingleView_False()
        If lbShowFields.Tag.ToString.Equals("") Then Return
        dvFields.RowFilter = "tname='" & lbShowFields.Tag.ToString & "'"
        With dvFields
            Dim i As Integer
            Dim intIndex As Integer
            For i = 0 To .Count - 1
                ' The stored name has no sort mark and the freshly loaded items have none yet, so
                ' an exact match works.
                intIndex = lbShowFields.FindStringExact(.Item(i)("name"))
                If intIndex > -1 Then
                    ' The padded text, such as "002", converts implicitly to 2.
                    Dim lastIndex As Integer = .Item(i)("order")
                    If lastIndex > lbShowFields.Items.Count - 1 Then
                        lastIndex = lbShowFields.Items.Count - 1
                    End If
                    If intIndex <> lastIndex Then
                        lbShowFields.Items.RemoveAt(intIndex)
                        lbShowFields.Items.Insert(lastIndex, .Item(i)("name"))
                    End If
                    If CDbl(mBase.GetText(.Item(i)("show"))) = 1 Then
                        ' Ticking and marking use lastIndex because that is where the item now
                        ' sits.
                        lbShowFields.SetItemChecked(lastIndex, True)
                    End If
                    If mBase.GetText((.Item(i)("sort"))) <> "" Then
                        lbShowFields.Items(lastIndex) += " " + .Item(i)("sort")
                    End If
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' In single-view mode, double-clicking an item removes it from the list.
    ''' </summary>
    Private Sub lbShowFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbShowFields.DoubleClick
        If mIsSingleView = True AndAlso lbShowFields.SelectedIndex <> -1 Then
            With lbShowFields
                Dim strItem As String = .Items(.SelectedIndex)
                ' Removed once the click is handled: Mono's list then ticks or unticks the item under
                ' the pointer, which would be the next one if this one were gone already.
                Dim index As Integer = .SelectedIndex
                .BeginInvoke(New MethodInvoker(Sub() lbShowFields.Items.RemoveAt(index)))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Switches between single- and multi-view mode; clicking the button already pushed does
    ''' nothing. If fields are saved, the user must confirm. Then all of dsXml is cleared and the
    ''' IsSingleView setter rebuilds the tree and lists.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        If e.Button.Pushed Then Return
        ' Count follows the current RowFilter of dvFields, so only the rows it shows lead to the
        ' prompt.
        If dvFields.Count > 0 Then
            If MsgBox("你确定要切换吗，你所做的设置工作将丢失！", MsgBoxStyle.OKCancel) = MsgBoxResult.Cancel Then
                Return
            End If
        End If
        ClearDsXml()
        e.Button.Pushed = True
        ' The mode is chosen by the button's image index, not by its position.
        If e.Button.ImageIndex = IMG_SINGLEFORM Then
            ToolBar1.Buttons(1).Pushed = False
            IsSingleView = True
        ElseIf e.Button.ImageIndex = IMG_MULTIFORM Then
            ToolBar1.Buttons(0).Pushed = False
            IsSingleView = False
        End If
    End Sub

    ''' <summary>
    ''' Serializes dsXml into mStatement; IsFinish becomes True only when WriteXml succeeds, which
    ''' lets Statement return the new XML.
    ''' </summary>
    Private Sub WriteXmlToTextBox()
        Dim sw As New StringWriter()
        Try
            dsXml.WriteXml(sw)
            mStatement = sw.ToString
            mIsFinish = True
        Catch
            mIsFinish = False
        Finally
            sw.Close()
        End Try
    End Sub
    Private Sub frmViewWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' With the Tag cleared, WriteItemStateToDataset_SingleView_False returns before touching
        ' dvFields.
        lbShowFields.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Finish: in multi-view mode it checks for the master set. It then records filter flags and
    ''' the param row, rebuilds the tables and sqls tables from lbTables, serializes dsXml into
    ''' Statement and closes the form.
    ''' </summary>
    Private Sub linkFinish_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkFinish.LinkClicked
        '检查是否选择了必须的指标
        If IsSingleView = False Then
            Dim strMasterCollName As String = GetMasterCollName(cbUnitType.SelectedValue)
            ' FindString matches by prefix, so the master set code finds its entry in lbTables.
            If lbTables.FindString(strMasterCollName) = -1 Then
                MsgBox("多表视图必须包括主表，请至少选择主表" + strMasterCollName + "的一个字段。", MsgBoxStyle.Information)
                Return
            End If
        End If
        Dim i As Integer
        Dim joinidx As Integer, lbcollidx As Integer
        Dim drField As DataRowView
        For i = 0 To dvFields.Count - 1
            drField = dvFields(i)
            ' Prefix match on the full stored name; a field counts as a filter only if its entry
            ' is also ticked.
            joinidx = lbFilterFields.FindString(dvFields(i)("name"))
            If joinidx > -1 AndAlso lbFilterFields.GetItemChecked(joinidx) Then
                drField("isfilter") = 1
            Else
                drField("isfilter") = 0
            End If
        Next
        dvFields.Table.AcceptChanges()
        Dim dt As DataTable = dsXml.Tables("param")
        ' A new view may have no param row yet; AddNew creates it and EndEdit below commits it.
        If dt.Rows.Count = 0 Then
            drField = dt.DefaultView.AddNew
        Else
            drField = dt.DefaultView(0)
        End If
        dt = Nothing
        drField("issingleview") = IIf(IsSingleView, 1, 0)
        drField("leftjoin") = IIf(chkLeftJoin.Checked, 1, 0)
        drField("unittype") = cbUnitType.SelectedValue
        ' A DBNull where becomes an empty string, which the FROM and WHERE builders take as no
        ' condition.
        If drField("where").Equals(DBNull.Value) Then drField("where") = ""
        drField.EndEdit()
        Dim strwhere As String = drField("where")

        Dim dvSqls As DataView = dsXml.Tables("sqls").DefaultView
        ' sqls and tables are rebuilt from scratch on every Finish.
        dvSqls.Table.Clear()
        Dim dvTables As DataView = dsXml.Tables("tables").DefaultView
        dvTables.Table.Clear()
        For i = 0 To lbTables.Items.Count - 1
            drField = dvTables.AddNew
            ' The set code is the first three characters of the lbTables entry; order pads the
            ' list index to three digits.
            drField("name") = Strings.Left(lbTables.Items(i), 3)
            drField("order") = i.ToString.PadLeft(3, "0")
            If IsSingleView Then
                ' Exact match, since linkNext fills the history list with the same texts as
                ' lbTables, for non-master sets only.
                lbcollidx = lbIncludeHistoryTables.FindStringExact(lbTables.Items(i))
                If lbcollidx > -1 AndAlso lbIncludeHistoryTables.GetItemChecked(lbcollidx) = True Then
                    drField("includehistory") = 1
                Else
                    drField("includehistory") = 0
                End If
            Else
                drField("includehistory") = 0
            End If

            drField.EndEdit()

            ' Multi-view mode gets four statements per set, named by GetProcedureName from the set
            ' code and the statement type.
            If IsSingleView = False Then '创建复杂视图模式下的SQL语句集
                Dim dr As DataRowView = dvSqls.AddNew
                dr("name") = GetProcedureName(drField("name"), "selectall")
                dr("type") = "selectall"
                ' Only selectall receives the where condition.
                dr("sql") = GenerateSQL("selectall", drField("name"), strwhere)
                dr.EndEdit()

                dr = dvSqls.AddNew
                dr("name") = GetProcedureName(drField("name"), "delete")
                dr("type") = "delete"
                dr("sql") = GenerateSQL("delete", drField("name"))

                dr.EndEdit()

                dr = dvSqls.AddNew
                dr("name") = GetProcedureName(drField("name"), "insert")
                dr("type") = "insert"
                dr("sql") = GenerateSQL("insert", drField("name"))
                dr.EndEdit()

                dr = dvSqls.AddNew
                dr("name") = GetProcedureName(drField("name"), "update")
                dr("type") = "update"
                dr("sql") = GenerateSQL("update", drField("name"))
                dr.EndEdit()
            End If
        Next
        ' Single-view mode gets one selectmultitable statement rooted at the master set. It is
        ' built after the loop because GetFromAndWhereByXml_SingleView_True reads the tables rows
        ' just written.
        If IsSingleView Then '创建视图模式下的SQL语句集
            Dim mastercollname As String = GetMasterCollName(cbUnitType.SelectedValue)

            Dim dr As DataRowView = dvSqls.AddNew
            dr("name") = GetProcedureName(mastercollname, "selectmultitable")
            dr("type") = "selectmultitable"
            dr("sql") = GenerateSQL("selectmultitable", mastercollname, strwhere)
            dr.EndEdit()
        End If
        dsXml.AcceptChanges()

        WriteXmlToTextBox()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds one SQL statement of type t. selectmultitable covers the fields of every set, whose
    ''' names already carry the set prefix. The other types use only the rows of tblname, selected
    ''' through dvFields.RowFilter, which stays set afterwards. Fields are taken in stored order and
    ''' enter the column list only when show is 1 and IsExist accepts them.
    ''' </summary>
    Private Function GenerateSQL(ByVal t As String, ByVal tblname As String, Optional ByVal strwherexml As String = "") As String
        Dim sql As String = ""
        Dim i As Integer, joincolname As String, fieldsname As String '类似入mygetcodename(jobstd.job)
        Dim sortfield As String = "", strOrder As String, strValues As String = ""
        If t = "selectmultitable" Then
            dvFields.Sort = "order"
            For i = 0 To dvFields.Count - 1
                fieldsname = Split(dvFields(i)("name"))(0)
                If dvFields(i)("show") = 1 And IsExist(fieldsname) Then
                    Dim fieldtype As EditType = mdlStructItem.GetStructItemTypeID(fieldsname)
                    joincolname = Split(fieldsname, ".")(1)
                    ' A TreeViewBox field adds its code column plus display text from
                    ' dbo.GETCODENAME aliased with _DISP, as "A02.F3,dbo.GETCODENAME(A02.F3) as
                    ' F3_DISP,". Types from ImageBox upward get the quoted ImageText instead of
                    ' data, and other fields are selected as they are.
                    If fieldtype = EditType.TreeViewBox Then
                        sql += fieldsname + ",dbo.GETCODENAME(" + fieldsname + ") as " + joincolname + "_DISP" + ","
                    ElseIf fieldtype >= EditType.ImageBox Then
                        sql += AddInvertedComma(ImageText) + " as " + joincolname + ","
                    Else
                        sql += fieldsname + ","
                    End If

                End If
                ' Sort marks are honoured even for fields that are not shown.
                If dvFields(i)("sort") = "↑" Then '排序需要
                    sortfield += "," + fieldsname + " asc"
                ElseIf dvFields(i)("sort") = "↓" Then
                    sortfield += "," + fieldsname + " desc"
                End If
            Next
            ' The id column closes the list, so the trailing comma from the fields needs no
            ' removal.
            sql += tblname + ".id"
            ' Mid from position 2 drops the leading comma: ",A01.F1 asc,A02.F3 desc" becomes
            ' "A01.F1 asc,A02.F3 desc".
            sortfield = Mid(sortfield, 2)
            Return "SELECT " + sql + GetFromAndWhereByXml_SingleView_True(tblname, strwherexml) + IIf(sortfield = "", "", vbCrLf + " ORDER BY " + sortfield)
        Else
            dvFields.RowFilter = "tname='" & tblname & "'"
            dvFields.Sort = "order"
            Select Case t
                Case "selectall"
                    For i = 0 To dvFields.Count - 1
                        fieldsname = tblname + "." + Split(dvFields(i)("name"), " ")(0)
                        joincolname = Split(dvFields(i)("name"), " ")(0)
                        If dvFields(i)("show") = 1 AndAlso IsExist(fieldsname) Then
                            Dim fieldtype As EditType = mdlStructItem.GetStructItemTypeID(joincolname)
                            If fieldtype = EditType.TreeViewBox Then
                                sql += fieldsname + ",dbo.GETCODENAME(" + fieldsname + ") as " + joincolname + "_DISP" + ","
                            ElseIf fieldtype >= EditType.ImageBox Then
                                sql += AddInvertedComma(ImageText) + " as " + joincolname + ","

                            Else
                                sql += fieldsname + ","
                            End If

                        End If
                        If dvFields(i)("sort") = "↑" Then '排序需要
                            sortfield += "," + fieldsname + " asc"
                        ElseIf dvFields(i)("sort") = "↓" Then
                            sortfield += "," + fieldsname + " desc"
                        End If
                    Next
                    ' Every set's select adds id and status; sets whose code does not end in 01
                    ' also add pid. For A02 with F1 shown the list becomes
                    ' "A02.F1,A02.id,A02.status,A02.pid".
                    sql += tblname + ".id," + tblname + ".status"
                    If Strings.Right(tblname, 2) <> "01" Then
                        sql += "," + tblname + ".pid"
                    End If
                    sortfield = Mid(sortfield, 2)
                    Return "SELECT " + sql + GetFromAndWhereByXml_SingleView_False(tblname, strwherexml) + IIf(sortfield = "", "", vbCrLf + " ORDER BY " + sortfield)
                Case "insert"
                    For i = 0 To dvFields.Count - 1
                        fieldsname = Split(dvFields.Item(i)("name"), " ")(0)
                        If dvFields(i)("show") = 1 AndAlso IsExist(fieldsname) Then
                            Dim nType As EditType = mdlStructItem.GetStructItemTypeID(fieldsname)
                            ' Only types below ImageBox are written by insert and update.
                            If nType < EditType.ImageBox Then
                                sql += fieldsname + ","
                                strValues += "@" + fieldsname + ","
                            End If
                        End If
                    Next
                    ' status is always written, and pid for sets not ending in 01. For A02 with F1
                    ' this gives "insert into A02 (F1,status,pid) values (@F1,@status,@pid);
                    ' SELECT id,F1,status,pid FROM A02 WHERE id=@@IDENTITY", which reads back the
                    ' inserted row.
                    sql += "status"
                    strValues += "@status"
                    If Strings.Right(tblname, 2) <> "01" Then
                        sql += ",pid"
                        strValues += ",@pid"
                    End If
                    Return "insert into " & tblname & " (" + sql + ") values (" + strValues + "); SELECT id," + sql + " FROM " + tblname + " WHERE id=@@IDENTITY"
                Case "update"
                    For i = 0 To dvFields.Count - 1
                        fieldsname = Split(dvFields.Item(i)("name"), " ")(0)
                        If dvFields(i)("show") = 1 AndAlso IsExist(fieldsname) Then
                            Dim nType As EditType = mdlStructItem.GetStructItemTypeID(fieldsname)
                            If nType < EditType.ImageBox Then '当要更新一个数组时需要考虑
                                sql += fieldsname & "=" & "@" & fieldsname + ","
                                ' strOrder starts as Nothing, which concatenation reads as empty;
                                ' it collects the same columns for the read-back SELECT after the
                                ' update.
                                strOrder += fieldsname + ","
                            End If
                        End If
                    Next
                    sql += "status=@status"
                    strOrder += "status"
                    If Strings.Right(tblname, 2) <> "01" Then
                        sql += ",pid=@pid"
                        strOrder += ",pid"
                    End If
                    Return "UPDATE " & tblname & " set " + sql + " WHERE id=@id; SELECT id," + strOrder + " FROM " + tblname + " WHERE id=@id"
                Case "delete"
                    ' Delete needs only the row id.
                    Return "DELETE FROM " & tblname & " WHERE " + " id=@id"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Multi-view FROM and WHERE for one set; with no condition, the FROM clause is just that set.
    ''' Otherwise each condition row becomes text, with code-table conditions written as an IN over
    ''' codeitem. Each set not ending in 01 that a condition names is joined to the master set on
    ''' master.id = set.pid, left or inner as chkLeftJoin says. tblname is joined too if not already
    ''' present.
    ''' </summary>
    Private Function GetFromAndWhereByXml_SingleView_False(ByVal tblname As String, ByVal strwherexml As String) As String
        '下面直接在XML中拼SELECT语句

        Dim blnNoWhere As Boolean

        '2005-05-17 增加了查询条件 

        If strwherexml.Equals("") Then Return vbCrLf + " FROM " + tblname


        Dim strWhere As String = ""
        Dim fieldname As String, strFrom As String
        Dim tables As New ArrayList
        Dim leftjoin As String
        If chkLeftJoin.Checked = True Then
            leftjoin = " left join "
        Else
            leftjoin = " inner join "
        End If
        Dim ioStr As New StringReader(strwherexml)
        Dim ds As New DataSet()
        ds.ReadXml(ioStr)
        ioStr.Close()
        Dim dv As DataView = ds.Tables("condition").DefaultView
        ' When the condition XML sets includehistory, no status=1 test is added inside the
        ' conditions.
        blnNoWhere = IIf(ds.Tables("param").Rows(0)("includehistory") = 1, True, False)
        Dim i As Integer
        Dim dr As DataRowView
        For i = 0 To dv.Count - 1
            dr = dv(i)
            If mBase.GetText(dr("joinfield")) <> "" Then
                fieldname = Split(dr("joinfield"), ".")(0)
                strWhere += AddSpace(dr("lbracket")) + mBase.GetText(dr("joinfield")) + " in " + AddBracket("select id from codeitem where" + AddSpace(dr("fname")) + dr("operand") + dr("val")) + dr("rbracket") + AddSpace(dr("combine"))
            Else
                fieldname = Split(dr("fname"), ".")(0)
                strWhere += AddSpace(dr("lbracket")) + dr("fname") + dr("operand") + dr("val")
                ' Master sets, ending in 01, get no status test.
                If Not blnNoWhere And Not Strings.Right(fieldname, 2) = "01" Then
                    strWhere += " and " + fieldname + ".status=1"
                End If
                strWhere += dr("rbracket") + AddSpace(dr("combine"))
            End If

            If Strings.Right(fieldname, 2) <> "01" Then
                If tables.IndexOf(fieldname) = -1 Then
                    tables.Add(fieldname)   '如果数据表在离开主表所在项目则要加入表
                End If
            End If
        Next
        Dim mastertble As String = Strings.Left(tblname, 1) + "01"
        If tables IsNot Nothing Then
            For i = 0 To tables.Count - 1
                strFrom += leftjoin + tables.Item(i) + " on " + mastertble + ".id=" + tables.Item(i) + ".pid "
                Dim intindex As Integer = lbIncludeHistoryTables.FindString(tables.Item(i))
                ' Joined sets are limited to status=1 unless ticked in the history list;
                ' FindString matches the set code as a prefix.
                If intindex <= -1 OrElse Not lbIncludeHistoryTables.GetItemChecked(intindex) Then
                    strFrom += " and " + tables.Item(i) + ".status=1"
                End If
            Next
        End If
        ' Example: tblname A03 with one condition on A02.F1 gives FROM A01 left join A02 on
        ' A01.id=A02.pid and A02.status=1 left join A03 on A01.id=A03.pid.
        If mastertble <> tblname AndAlso tables.IndexOf(tblname) = -1 Then
            strFrom += leftjoin + tblname + " on " + mastertble + ".id=" + tblname + ".pid "
        End If
        strFrom = mastertble & strFrom
        Return vbCrLf + " FROM " & strFrom & vbCrLf & " WHERE " & Strings.Left(strWhere, Len(strWhere) - 4)
    End Function

    ''' <summary>
    ''' Single-view FROM and WHERE for the multi-table select. Every set in the tables table of
    ''' dsXml other than the master is joined to the master on master.id = set.pid, plus any further
    ''' sets named in conditions. With no condition and no other set the result is just FROM
    ''' tblname.
    ''' </summary>
    Private Function GetFromAndWhereByXml_SingleView_True(ByVal tblname As String, ByVal strwherexml As String) As String
        Dim strWhere As String = ""
        Dim tables As New ArrayList
        '下面变量不赋初值
        Dim strFrom As String

        ' The master code is the first letter of tblname plus 01: A01 for A01 or for A03.
        Dim mastertble As String = Strings.Left(tblname, 1) + "01"  '二级仅一级指标即一级指标集必须在where条件或多表视图查询时
        Dim leftjoin As String
        If chkLeftJoin.Checked = True Then
            leftjoin = " left join "
        Else
            leftjoin = " inner join "
        End If
        Dim fieldname As String
        With dsXml.Tables("tables").DefaultView
            Dim i As Integer
            For i = 0 To .Count - 1
                If .Item(i)("name").ToString <> mastertble Then
                    tables.Add(.Item(i)("name"))   '如果数据表在离开主表所在项目则要加入表
                End If
            Next
        End With
        Dim dr As DataRowView
        If strwherexml.Equals("") Then
            If tables.Count = 0 Then
                Return vbCrLf & " FROM " + tblname
            End If
        Else
            Dim ioStr As New StringReader(strwherexml)
            Dim ds As New DataSet()
            ds.ReadXml(ioStr)
            ioStr.Close()
            Dim dv As DataView = ds.Tables("condition").DefaultView
            '2005-05-17 增加了查询条件 
            Dim blnNoWhere As Boolean
            blnNoWhere = IIf(ds.Tables("param").Rows(0)("includehistory") = 1, True, False)
            Dim i As Integer
            For i = 0 To dv.Count - 1
                dr = dv(i)
                If mBase.GetText(dr("joinfield")) <> "" Then
                    fieldname = Split(dr("joinfield"), ".")(0)
                    strWhere += AddSpace(dr("lbracket")) + mBase.GetText(dr("joinfield")) + " in " + AddBracket("select id from codeitem where" + AddSpace(dr("fname")) + dr("operand") + dr("val")) + dr("rbracket") + AddSpace(dr("combine"))
                Else
                    fieldname = Split(dr("fname"), ".")(0)
                    strWhere += AddSpace(dr("lbracket")) + dr("fname") + dr("operand") + dr("val")
                    ' Here the status test is skipped by comparing with the master code, not by
                    ' the 01 suffix.
                    If Not blnNoWhere And Not fieldname = mastertble Then
                        strWhere += " and " + fieldname + ".status=1"
                    End If
                    strWhere += dr("rbracket") + AddSpace(dr("combine"))
                End If


                If fieldname <> mastertble Then
                    If tables.IndexOf(fieldname) = -1 Then
                        tables.Add(fieldname)   '如果数据表在离开主表所在项目则要加入表
                    End If
                End If
            Next
        End If
        If tables.Count > 0 Then
            Dim i As Integer
            For i = 0 To tables.Count - 1
                strFrom += leftjoin + tables.Item(i) + " on " + mastertble + ".id=" + tables.Item(i) + ".pid "
                Dim intindex As Integer = lbIncludeHistoryTables.FindString(tables.Item(i))
                If intindex <= -1 OrElse Not lbIncludeHistoryTables.GetItemChecked(intindex) Then
                    strFrom += " and " + tables.Item(i) + ".status=1"
                End If
            Next
        End If
        ' strFrom starts as Nothing, which string concatenation treats as empty, so with no joins
        ' the FROM clause is just the master set.
        strFrom = mastertble & strFrom
        ' WHERE is added only when some condition text was built; its last four characters are
        ' dropped first.
        If strWhere <> "" Then
            strWhere = vbCrLf & " WHERE " & Strings.Left(strWhere, Len(strWhere) - 4)
        End If

        Return vbCrLf & " FROM " & strFrom & strWhere
    End Function
    ''' <summary>
    ''' Next page: saves the current list into dvFields, then refills lbTables, lbFilterFields and
    ''' lbIncludeHistoryTables from the saved rows sorted by name, and shows the second panel. In
    ''' multi-view mode it stops at the first set that lacks a required field.
    ''' </summary>
    Private Sub linkNext_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkNext.LinkClicked
        If lbShowFields.Items.Count = 0 Then
            lblMessage.Text = "请至少选择一个指标项"
            Return
        End If
        If mIsSingleView Then
            WriteItemStateToDataset_SingleView_True()
        Else
            WriteItemStateToDataset_SingleView_False()
        End If
        '将所选指标集加入列表框.
        lbTables.Items.Clear()
        lbFilterFields.Items.Clear()
        lbIncludeHistoryTables.Items.Clear()
        dvFields.Sort = "name"
        Dim i As Integer
        Dim fieldname As String
        Dim tblname As String
        Dim fieldtype As EditType
        ' Each set enters lbTables once, at the first of its rows in name order.
        For i = 0 To dvFields.Count - 1
            fieldname = dvFields.Item(i)("name").ToString
            Dim field As String = Split(fieldname, " ")(0)
            If IsExist(field) Then
                tblname = dvFields.Item(i)("tname").ToString
                If lbTables.FindString(tblname) = -1 Then
                    If IsSingleView = False AndAlso IsMissMustSelectFlds(tblname) Then
                        MsgBox("所选的" + tblname + "指标集没有包括所有必选字段(不能为空)，请为该指标集选择必选项。")
                        Return
                    End If
                    lbTables.Items.Add(GetStructItemName(tblname, "fname;fcname"))
                    ' Only sets not ending in 01 can include history, and only in single-view
                    ' mode.
                    If IsSingleView AndAlso Strings.Right(tblname, 2) <> "01" Then
                        lbIncludeHistoryTables.Items.Add(GetStructItemName(tblname, "fname;fcname"))
                    End If
                End If
                fieldtype = mdlStructItem.GetStructItemTypeID(field)
                ' Only TreeViewBox and myComboBox fields can be filters; in multi-view mode, only
                ' those of master (01) sets.
                If fieldtype = EditType.TreeViewBox OrElse fieldtype = EditType.myComboBox Then '交验是主表多一个字段Or类型
                    If IsSingleView OrElse (Not IsSingleView AndAlso Strings.Right(tblname, 2) = "01") Then '主表
                        lbFilterFields.Items.Add(fieldname)
                        ' FilterFieldsList starts with a comma (",F1,F2"); a field is found as a
                        ' whole entry between commas, so F1 is not taken for F10.
                        lbFilterFields.SetItemChecked(lbFilterFields.Items.Count - 1, IIf((FilterFieldsList & ",").IndexOf("," & field & ",") > -1, True, False))
                    End If
                End If
            End If
        Next
        pnlTree.Visible = False
        linkPrev.Visible = True
        linkNext.Visible = False
        linkFinish.Visible = True

        pnl2.Visible = True
        pnl1.Visible = False
        On Error Resume Next ' 当Param表有修改时发生错误，之前在tables表中删除所选列，程序会在tables表中读取记录，记录之前已被删，所以发生错误。
        If dsXml.Tables("param").Rows.Count = 1 Then
            chkLeftJoin.Checked = IIf(dsXml.Tables("param").Rows(0)("leftjoin") = 1, True, False)
        End If
        ' The join choice is shown only when the master set is part of the view; otherwise it is
        ' cleared.
        chkLeftJoin.Visible = lbTables.FindString(GetMasterCollName(cbUnitType.SelectedValue)) > -1
        If chkLeftJoin.Visible = False Then
            chkLeftJoin.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' First page: shows the tree and the field list and hides Back and Finish.
    ''' </summary>
    Private Sub linkPrev_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkPrev.LinkClicked
        pnlTree.Visible = True
        linkPrev.Visible = False
        linkNext.Visible = True
        linkFinish.Visible = False
        pnl1.Visible = True
        pnl2.Visible = False

    End Sub

    Private Sub linkCancel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkCancel.LinkClicked
        Me.Close()
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Dim bln As Boolean = chkSelectAll.Checked
        Dim i As Integer
        For i = 0 To lbShowFields.Items.Count - 1
            lbShowFields.SetItemChecked(i, bln)
        Next
    End Sub

    Private Sub mnuDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteAll.Click
        lbShowFields.Items.Clear()
    End Sub

    ''' <summary>
    ''' Replaces the selected set's items with all its child fields, ticked and prefixed with the
    ''' first three characters of the set text and a dot, as "A02.F1 Name".
    ''' </summary>
    Private Sub mnuSelectColl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectColl.Click
        mnuDeleteColl_Click(Nothing, Nothing)

        Dim node As TreeNode
        Dim strTmp As String = Strings.Left(tvStructItem.SelectedNode.Text, 3) + "."
        With lbShowFields
            For Each node In tvStructItem.SelectedNode.Nodes
                .Items.Add(strTmp + node.Text)
                .SetItemChecked(.Items.Count - 1, True)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Removes every item whose first three characters equal those of the selected set's text.
    ''' </summary>
    Private Sub mnuDeleteColl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteColl.Click
        Dim item As Object
        Dim strTemp As String = Strings.Left(tvStructItem.SelectedNode.Text, 3)
TryAgain:
        For Each item In lbShowFields.Items
            If Strings.Left(item.ToString, 3) = strTemp Then
                lbShowFields.Items.Remove(item)
                GoTo TryAgain   '重新遍历集合，否则有可能出错
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties every table of dsXml but keeps its schema, so dvFields stays usable.
    ''' </summary>
    Private Sub ClearDsXml()
        dsXml.Clear()
        dsXml.AcceptChanges()
        IsNew = True
    End Sub
    ''' <summary>
    ''' Opens the condition dialog with the saved where XML, or an empty one for a new param row,
    ''' and stores the dialog's result in param.where after it closes.
    ''' </summary>
    Private Sub btnCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCondition.Click
        Dim dr As DataRowView
        Dim frm As frmCondition
        With dsXml.Tables("param")
            If .Rows.Count = 0 Then
                dr = .DefaultView.AddNew
                frm = New frmCondition("", tvStructItem.PIDValue, GetMasterCollID(tvStructItem.PIDValue), True)
            Else
                dr = .DefaultView(0)
                frm = New frmCondition(dr("where"), tvStructItem.PIDValue, GetMasterCollID(tvStructItem.PIDValue), True)
            End If
        End With

        frm.ShowDialog(Me)

        dr("where") = frm.GetConditionXml
        dr.EndEdit()
        dsXml.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Ticking one history set unticks all the others, so at most one stays ticked.
    ''' </summary>
    Private Sub lbIncludeHistoryTables_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbIncludeHistoryTables.ItemCheck
        If e.NewValue = CheckState.Checked Then
            Dim i As Integer
            For i = 0 To lbIncludeHistoryTables.Items.Count - 1
                If i <> e.Index Then
                    lbIncludeHistoryTables.SetItemChecked(i, False)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' When the box is checked, ticks exactly the selected set's required fields, taken from the
    ''' second Tag part; when it is cleared, every item is unticked. A sort mark and its space are
    ''' cut off first, and an item matches if its text occurs anywhere in the required list.
    ''' </summary>
    Private Sub chkSelectMust_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectMust.CheckedChanged
        Dim strMust As String = Split(tvStructItem.SelectedNode.Tag.ToString, vbCrLf)(1)
        With lbShowFields
            Dim i As Integer
            Dim strTemp As String
            For i = 0 To .Items.Count - 1
                .SetItemChecked(i, False)
                strTemp = .Items(i).ToString
                If Strings.Right(strTemp, 1) = "↑" OrElse Strings.Right(strTemp, 1) = "↓" Then
                    strTemp = Strings.Left(strTemp, Len(strTemp) - 2)
                End If
                If strMust.IndexOf(strTemp) > -1 Then
                    .SetItemChecked(i, chkSelectMust.Checked)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Returns True when some required field of set tname, taken from its tree node Tag, has no row
    ''' in the fields table whose name starts with it; otherwise it falls through to False. A set
    ''' without required fields gives Split one empty entry, and LIKE '%' then matches any row.
    ''' </summary>
    Private Function IsMissMustSelectFlds(ByVal tname As String) As Boolean
        Dim node As TreeNode = FindNodeByText(tname, tvStructItem.Nodes)
        Dim strFields() As String = Split(Split(node.Tag.ToString, vbCrLf)(1), ";")
        If strFields.Length > 0 Then
            Dim dt As DataTable = dvFields.Table
            Dim i As Integer
            For i = 0 To strFields.Length - 1
                Dim dr As DataRow() = dt.Select("name like '" + strFields(i) + "%'")
                If dr.Length = 0 Then
                    Return True
                End If
            Next
        End If
    End Function

    Private Sub cbUnitType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUnitType.SelectedIndexChanged
        ' Can run before dvFields is assigned, since the constructor binds the data source. Saved
        ' fields are discarded only when some exist, in any set: in multi mode the view shows one set.
        If dvFields IsNot Nothing AndAlso dvFields.Table.Rows.Count > 0 Then
            ClearDsXml()
        End If
        ' The tree then lists the sets of the chosen unit type; tags are rebuilt for the new nodes
        ' and the first set is selected.
        tvStructItem.PIDValue = cbUnitType.SelectedValue
        tvStructItem.UpdateTreeView()

        lbShowFields.Items.Clear()
        AddFieldListToTvTag()
        tvStructItem.SelectedNode = tvStructItem.Nodes(0)
    End Sub

    ''' <summary>
    ''' Removes either sort mark, with its leading space, from the selected item.
    ''' </summary>
    Private Sub mnuCancelOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancelOrder.Click
        mnuAsc.Checked = False
        mnuDesc.Checked = False
        Dim lb As ListBox = CType(mnupop.SourceControl, ListBox)
        Dim strItem As String = lb.Items(lb.SelectedIndex).ToString
        strItem = Replace(strItem, " ↓", "")
        lb.Items(lb.SelectedIndex) = Replace(strItem, " ↑", "")
    End Sub
End Class
