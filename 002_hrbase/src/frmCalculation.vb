' Lets the user pick a grouping item, the code values to group by, and a statistic with the item
' it is computed on, then turns that choice into either a saved statistics template or condition
' rows for a caller. In the standalone form, the CalcuXmlString getter copies the controls into
' the param row of a DataSet and the chosen values into its case table, then serialises the
' DataSet. The setter parses such XML back and restores the controls, and the open, save, save-as
' and statistics buttons all go through this property. The second constructor turns the form into
' a wizard whose OK button instead appends one row per checked value to a DataTable supplied by
' the caller. Load must run the setter first, because the getter and the filter button read
' drParam and dtCase without checking for Nothing.
Imports System.IO
Public Class frmCalculation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built anew by each CalcuXmlString assignment; dtCase and drParam point into it, so WriteXml
    ''' on it carries their edits.
    ''' </summary>
    Private dsXml As DataSet
    Private dtCase As DataTable
    Private drParam As DataRow

    ''' <summary>
    ''' When set, Save writes straight to this template without showing the dialog; New clears it,
    ''' and Open, Save-as or a first Save replaces it.
    ''' </summary>
    Private StoredCalcuTemplateName As String
    ''' <summary>
    ''' One instance serves open, save and save-as, so its strXml carries over between calls; its
    ''' CalcuTemplateName names only what the last showing opened or saved.
    ''' </summary>
    Private frmCM As New frmCalculationM(1) '用于保存和打开统计设置

    '最后返回的可用于进行报表统计的条件表
    Private dtConds As DataTable
    ''' <summary>
    ''' dtConds is the caller's table held by reference and receives the OK rows; condtype is
    ''' written unchanged into each row's condtype column.
    ''' </summary>
    Private condtype As Byte     '0 一般条件 ,1 常规条件，11 常规数据导入条件 ,15 增资记录向导条件,16 分类型统计结果数据
    ''' <summary>
    ''' Cleared only while the setter reselects the grouping item, so tvStructItem_AfterSelect does
    ''' not reset the level combo that the setter restores right after.
    ''' </summary>
    Private callforsetlevel As Boolean = True
#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Standalone constructor: dtConds and condtype stay unset here, as only the wizard OK button
    ''' uses them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        Dim dvStructItem As DataView = cBase.GetDataView("structitem")
        tvStructItem.Init("fname;fcname", "id", dvStructItem, "", False, True) '可选择”全部“ 节点
        tvCalcuItem.Init("fname;fcname", "id", dvStructItem) '不可选择”全部“ 节点

        cbUnitType.DisplayMember = "fcname"
        cbUnitType.ValueMember = "id"
        cbUnitType.DataSource = cBase.GetUnitTypeDataTable

        ' The change handler stores the statistic code in cbCalcuType.Tag, which the getter reads
        ' instead of the visible text.
        cbCalcuType.SelectedIndex = 0

        '设置工具栏图标   11.11
        SetToolbarImage_frmCalculation(ToolBar1)

    End Sub

    ''' <summary>
    ''' Wizard constructor: dt is kept by reference, so rows the OK button adds are visible to the
    ''' caller after the dialog closes; unittype preselects the information type, whose combo is
    ''' then hidden so the user cannot change it.
    ''' </summary>
    Public Sub New(ByVal unittype As Integer, ByVal showcalcutype As Boolean, ByVal dt As DataTable, ByVal conditiontype As Byte)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        Dim dvStructItem As DataView = cBase.GetDataView("structitem")
        tvStructItem.Init("fname;fcname", "id", dvStructItem, "", False, True) '可选择”全部“ 节点
        tvCalcuItem.Init("fname;fcname", "id", dvStructItem) '不可选择”全部“ 节点

        cbUnitType.DisplayMember = "fcname"
        cbUnitType.ValueMember = "id"
        cbUnitType.DataSource = cBase.GetUnitTypeDataTable
        ' Raises cbUnitType_SelectedIndexChanged, which loads the grouping tree for this type.
        cbUnitType.SelectedValue = unittype

        cbCalcuType.Visible = showcalcutype
        ' When hidden, no statistic is chosen here, so the OK rows get stattype 0 and an empty
        ' statitem.
        If showcalcutype Then cbCalcuType.SelectedIndex = 0

        dtConds = dt
        condtype = conditiontype

        '窗体在最大化状态下的大小
        Dim x As Integer = 80
        Me.Width = Me.Width - x
        Me.Height = Me.Height - x
        Me.Text = "快速设置向导"

        ToolBar1.Visible = False
        cbUnitType.Visible = False
        ' ToolBar2_ButtonClick also dispatches on ImageIndex, so these images must match its
        ' cases.
        With ToolBar2
            .ImageList = mainImageList
            .Buttons(0).ImageIndex = IMG_OK     '确定
            .Buttons(1).ImageIndex = IMG_CLOSE     '关闭
            .Visible = True
        End With

    End Sub

    ''' <summary>
    ''' Shows a status-bar hint for the control under the pointer, keyed on the control's Name;
    ''' names not listed, including the form's own, leave the last hint in place.
    ''' </summary>
    Private Sub control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
     MyBase.MouseMove, tvStructItem.MouseMove, tvGroupbyItem.MouseMove, cbUnitType.MouseMove, tvCalcuItem.MouseMove, _
     cbCalcuType.MouseMove, cbKeepTreeLevel.MouseMove, lbGroupbyItem.MouseMove, ToolBar1.MouseMove

        Dim ctl As String = CType(sender, Control).Name()

        Select Case ctl
            Case "tvStructItem" : spMessage.Text = "请选择用于数据分组的指标项"
            Case "tvGroupbyItem" : spMessage.Text = "用于数据分组的代码项"
            Case "cbUnitType" : spMessage.Text = "选择信息类别"
            Case "tvCalcuItem" : spMessage.Text = "进行统计的指标项"
            Case "cbCalcuType" : spMessage.Text = "统计方式"
            Case "cbKeepTreeLevel" : spMessage.Text = "要显示代码项的层次数"
            Case "lbGroupbyItem" : spMessage.Text = "用于数据分组的选择项"
            Case "ToolBar1" : spMessage.Text = "工具栏"
        End Select


    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Dispatches on the clicked button's ImageIndex rather than its position, so each case
        ' depends on the image constants assigned to the buttons.
        Select Case e.Button.ImageIndex
            Case IMG_CLEAR  '.Text = "新建"
                ' The setter with an empty string reloads the built-in template but skips
                ' restoring controls, so the lines below reset them by hand.
                CalcuXmlString = ""
                StoredCalcuTemplateName = ""
                cbCalcuType.SelectedIndex = 0
                cbUnitType.SelectedIndex = 0
                tvStructItem.SelectedNode = Nothing
                tvGroupbyItem.Nodes.Clear()
                lbGroupbyItem.Items.Clear()
                Me.Text = "简单统计"

            Case IMG_OPEN  '.Text = "打开"
                With frmCM
                    .Text = "打开统计模板"
                    .ShowDialog(Me)
                    ' An empty name after the dialog means nothing was opened; otherwise the
                    ' setter parses the XML and restores every control from it.
                    If .CalcuTemplateName <> "" Then
                        CalcuXmlString = .strXml
                        StoredCalcuTemplateName = .CalcuTemplateName
                        Me.Text = "简单统计 - " & .CalcuTemplateName
                    End If
                End With


            Case IMG_SAVE   '.Text = "保存" '赋了值才能进行保存,保存查询条件
                ' The getter rebuilds drParam and dtCase from the controls; when the input is
                ' incomplete it shows its own message and returns an empty string, and then
                ' nothing is saved.
                Dim strXml As String = CalcuXmlString
                If strXml <> "" Then

                    frmCM.Text = "保存统计模板"

                    frmCM.strXml = strXml

                    If StoredCalcuTemplateName <> "" Then
                        frmCM.SaveSpecialCalcuTemplate(StoredCalcuTemplateName)
                    Else

                        frmCM.ShowDialog(Me)
                        ' Stays empty if the dialog saved nothing, in which case the title below
                        ' is left unchanged.
                        StoredCalcuTemplateName = frmCM.CalcuTemplateName

                    End If
                    If StoredCalcuTemplateName <> "" Then Me.Text = "简单统计 - " & StoredCalcuTemplateName
                End If

            Case IMG_SAVEAS  '.Text = "另存"
                Dim strXml As String = CalcuXmlString
                If strXml <> "" Then
                    frmCM.Text = "统计模板另存为"
                    frmCM.strXml = strXml

                    frmCM.ShowDialog(Me)

                    ' A cancelled dialog keeps the template and title the form had.
                    If frmCM.CalcuTemplateName <> "" Then StoredCalcuTemplateName = frmCM.CalcuTemplateName : Me.Text = "简单统计 - " & frmCM.CalcuTemplateName
                End If


            Case IMG_STATISTICAL   '.Text = "统计"
                ' Only the getter's side effects matter here: it refreshes drParam and dtCase,
                ' which frmCalcuResult receives directly, and the string just tells whether
                ' validation passed.
                Dim strXml As String = CalcuXmlString
                If strXml <> "" Then
                    Dim f As New frmCalcuResult(True, drParam, dtCase)
                    f.ShowDialog()
                End If

            Case IMG_SEARCH_2  '.Text = "筛选"
                Dim frm As New frmCondition(GetText(drParam("where")), CType(cbUnitType.SelectedValue, Integer), GetMasterCollID(CInt(cbUnitType.SelectedValue)), True)
                frm.ShowDialog(Me)

                ' The dialog's condition XML replaces where and is kept by the getter, which only
                ' passes it through GetText.
                drParam("where") = frm.GetConditionXml()
                spConds.Text = "统计范围:" & frm.GetDepict()

            Case IMG_CLOSE  '.Text = "关闭"
                Me.Close()

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' 包含统计设置内容的XML代码
    ''' param,case
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CalcuXmlString() As String
        Get
            '参数
            drParam.BeginEdit()

            ' Each field copies one control's current state; calcutype and calcuitem come from
            ' Tags that the change and select handlers fill, not from visible text.
            drParam("unittype") = cbUnitType.SelectedValue '信息类别
            drParam("where") = GetText(drParam("where"))

            drParam("groupbyitem") = GetText(tvStructItem.Tag)
            drParam("includesub") = chkincludesub.Checked
            drParam("includehistory") = chkincludehistory.Checked
            drParam("keeplevel") = cbKeepTreeLevel.Text
            drParam("calcutype") = cbCalcuType.Tag
            drParam("calcuitem") = tvCalcuItem.Tag

            drParam.EndEdit()

            '对输入进行检查
            If drParam("calcutype") <> "count" AndAlso GetText(drParam("calcuitem")) = "" Then
                MsgBox("请选择好要进行统计的指标项。")
                Return ""
            End If


            '生成统计结果表的各列值
            '必须重新生成dtCase表中的数据
            dtCase.Clear()

            Dim drnew As DataRow
            ' The visible control follows tvStructItem_AfterSelect: the list for selection items,
            ' the tree for code items; list rows store the item text, tree rows the node's Value.
            If lbGroupbyItem.Visible Then
                '代码(选择)项
                For Each obj As Object In lbGroupbyItem.CheckedItems
                    drnew = dtCase.NewRow
                    drnew("val") = obj
                    dtCase.Rows.Add(drnew)
                Next
            Else
                '代码项
                Dim clctcheckednode As New Collection
                GetCheckedNodes(clctcheckednode, tvGroupbyItem.Nodes)
                Dim objnode As myTreeNode
                For Each objnode In clctcheckednode
                    drnew = dtCase.NewRow
                    drnew("val") = objnode.Value
                    dtCase.Rows.Add(drnew)
                Next
            End If


            ' No checked value: with no grouping item, one row with an empty val stands for the
            ' whole population; with a grouping item the input is rejected.
            If dtCase.Rows.Count = 0 Then
                If GetText(drParam("groupbyitem")) = "" Then
                    drnew = dtCase.NewRow
                    drnew("val") = ""
                    dtCase.Rows.Add(drnew)
                Else
                    '当treeview中没有任何子节点时，如ID（姓名）
                    MsgBox("你已经选择了" + drParam("groupbyitem") + "做为分组指标项，请至少选择一个代码(选择)项。")
                    Return ""
                End If
            End If

            dtCase.AcceptChanges()

            dsXml.AcceptChanges()


            ' The whole DataSet, param and case tables together, is serialised; this string is
            ' what frmCM stores and the setter reads back.
            Dim swr As New StringWriter
            dsXml.WriteXml(swr)
            swr.Close()

            Return swr.ToString()
        End Get

        Set(ByVal Value As String)
            '参数
            '解析xml：得到记录参数的数据表(ds:param)和记录结果的val，cname数据表(ds:case)

            dsXml = New DataSet
            Dim sr As StringReader
            ' An empty value loads CalculationTemplate, so the param and case tables exist either
            ' way and drParam is the first param row.
            If Value.Equals("") Then
                sr = New StringReader(CalculationTemplate)
            Else
                sr = New StringReader(Value)
            End If
            dsXml.ReadXml(sr)
            sr.Close()

            dtCase = dsXml.Tables("case")
            drParam = dsXml.Tables("param").Rows(0)

            '设置参数
            Dim dr As DataRow

            '提示缺省不包含下级数据选项 还是保留最后一次统计设置的值
            If Value <> "" Then

                ' The check boxes are restored before the grouping item is reselected, because
                ' tvStructItem_AfterSelect may clear them again: include-sub for selection items,
                ' and include-history when that box gets hidden.
                chkincludesub.Checked = GetText(drParam("includesub")) = "True"
                chkincludehistory.Checked = GetText(drParam("includehistory")) = "True"

                ' Raises cbUnitType_SelectedIndexChanged, which rebuilds tvStructItem for the
                ' stored type before its node is searched below.
                cbUnitType.SelectedValue = CInt(drParam("unittype"))

                '解析Xml字符串时将不用清理查询条件(tvCalcuItem.Tag)
                '当清理查询条件时，参数value="",而此时各参数可能都有旧的数据


                callforsetlevel = False
                ' With callforsetlevel False, AfterSelect loads the code tree but leaves the level
                ' combo alone, so the default first level does not overwrite the stored level set
                ' next.
                tvStructItem.SelectedNode = FindNodeByTag(drParam("groupbyitem"), tvStructItem.Nodes)
                callforsetlevel = True


                ' Clearing the index first makes assigning matching stored text a change from -1,
                ' so cbKeepTreeLevel_SelectedIndexChanged applies that level to the freshly loaded
                ' tree.
                cbKeepTreeLevel.SelectedIndex = -1
                cbKeepTreeLevel.Text = GetText(drParam("keeplevel"))

                ' Setting the index first lets cbCalcuType_SelectedIndexChanged fill tvCalcuItem
                ' for a non-count type, so the node search has a tree to look in; selecting the
                ' node then sets tvCalcuItem.Tag.
                cbCalcuType.SelectedIndex = CalcuTypeIndex(drParam("calcutype"))
                If cbCalcuType.SelectedIndex > 0 Then
                    tvCalcuItem.SelectedNode = FindNodeByTag(drParam("calcuitem"), tvCalcuItem.Nodes)
                End If

                '把统计结果表(case)的值赋到treeview或listbox中

                If Not dtCase Is Nothing Then
                    ' Uses the same visibility test as the getter, so values go back to the
                    ' control that produced them; tree rows match by integer node value, list rows
                    ' by ListBox.FindString, which takes the first item beginning with the stored
                    ' text.
                    If tvGroupbyItem.Visible Then
                        '代码项
                        For Each dr In dtCase.Rows
                            Dim tnode As myTreeNode = FindNodeByValue(GetInt(dr("val")), tvGroupbyItem.Nodes)
                            If Not tnode Is Nothing Then
                                tnode.Checked = True
                            End If

                        Next
                    Else
                        '代码(选择)项
                        For Each dr In dtCase.Rows
                            Dim iIndex As Integer = lbGroupbyItem.FindString(dr("val").ToString)
                            If iIndex > -1 Then
                                lbGroupbyItem.SetItemChecked(iIndex, True)
                            End If
                        Next
                    End If
                End If


            End If

        End Set

    End Property

    ''' <summary>
    ''' 选定信息类别和统计方式后，应重新显示树型结构代码项
    ''' 切换到其他信息类别时，应清空查询条件的xml节点数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbUnitType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbUnitType.SelectedIndexChanged
        ' The tree is rebuilt for the newly selected type before its nodes are filtered.
        tvStructItem.PIDValue = cbUnitType.SelectedValue '    方式二：当信息类别重新选择时，treeview还指向原有的类别
        tvStructItem.UpdateTreeView()
        '过滤掉标题节点
        RemoveNodes(tvStructItem.Nodes, CStr(EditType.TreeViewBox) & "," & CStr(EditType.myComboBox))
        ' An empty tree makes Nodes(0) throw; the exception is swallowed and nothing is selected.
        ' Otherwise, selecting the first node runs tvStructItem_AfterSelect, which sets up the
        ' value controls for it.
        Try
            tvStructItem.SelectedNode = tvStructItem.Nodes(0)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' 通过结构表的“编辑类型”字段决定显示哪种选择控件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tvStructItem_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvStructItem.AfterSelect
        '该节点的编辑方式决定相应区域是否可见
        If tvStructItem.SelectedNode Is Nothing Then Exit Sub

        Dim tnode As myTreeNode
        tnode = CType(tvStructItem.SelectedNode, myTreeNode)

        Dim Text As String
        ' Only the first space-separated word of the node text is used as the key for
        ' GetStructItemData and GetStructItemTableName.
        Text = (Split(tnode.Text, " "))(0)

        ' The node's PID carries its edit type; EditType.None returns before visibility or
        ' tvStructItem.Tag change, so the previously chosen grouping item stays in effect.
        Select Case CType(tnode.PID, mdlConst.EditType)
            Case EditType.None '如”任命编号“
                Exit Sub

            Case EditType.TreeViewBox
                '代码项
                '从结构表的b.fextra3查询得到具体的代码表的collectid
                tvGroupbyItem.Visible = True
                cbKeepTreeLevel.Visible = True
                lbGroupbyItem.Visible = False
                ' Loads the code table whose collection id the structure item holds.
                tvGroupbyItem.Init(GetStructItemData(Text, "collectid"), "name", True, False, False)

                ' The handler is called directly because setting an index that is already 0 raises
                ' no event, and the newly loaded tree still needs its level applied.
                If callforsetlevel Then
                    cbKeepTreeLevel.SelectedIndex = 0
                    cbKeepTreeLevel_SelectedIndexChanged(Nothing, Nothing)
                End If

            ' Selection items have no subordinates, so include-sub is turned off; the list is
            ' filled from the item's data text, one entry per CRLF-separated line.
            Case EditType.myComboBox
                '代码(选择)项
                chkincludesub.Checked = False

                tvGroupbyItem.Visible = False
                cbKeepTreeLevel.Visible = False
                lbGroupbyItem.Visible = True
                AddListItem(lbGroupbyItem, CStr(GetStructItemData(Text, "data")), vbCrLf)

        End Select

        chkincludesub.Visible = (CType(tnode.PID, mdlConst.EditType) = EditType.TreeViewBox)
        cbKeepTreeLevel.Visible = (CType(tnode.PID, mdlConst.EditType) = EditType.TreeViewBox)

        ' Include-history is offered only when the item's table name does not end in "01" and a
        ' statistic is being chosen; when hidden it is unchecked so it cannot reach drParam or the
        ' OK rows.
        chkincludehistory.Visible = Not GetStructItemTableName(Text).EndsWith("01") AndAlso cbCalcuType.Visible

        If Not chkincludehistory.Visible Then chkincludehistory.Checked = False

        '分组指标项
        spGroupByItem.Text = "分组指标项" & AddBracket(tnode.Text)
        ' The getter and the wizard OK button read the grouping item from this Tag.
        tvStructItem.Tag = tnode.Tag

        Me.cbUnitType.SendToBack()

    End Sub


    Private Sub cbKeepTreeLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbKeepTreeLevel.SelectedIndexChanged
        ' Nothing to relevel until a code tree has been loaded.
        If Me.tvGroupbyItem.DataSource(True) Is Nothing Then Exit Sub

        Dim selindex As Integer = cbKeepTreeLevel.SelectedIndex

        If selindex > -1 Then
            ' The last entry maps to 100 and any other index to index + 1; with four entries,
            ' index 2 keeps 3 levels and index 3 sets 100.
            If selindex = cbKeepTreeLevel.Items.Count - 1 Then
                '所有级
                Me.tvGroupbyItem.KeepLevel = 100
            Else
                Me.tvGroupbyItem.KeepLevel = selindex + 1
            End If

            tvGroupbyItem.UpdateTreeView()
        End If

    End Sub

    Private Sub cbCalcuType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCalcuType.SelectedIndexChanged
        Dim i As Integer = cbCalcuType.SelectedIndex
        If i > -1 Then
            '统计方式为计数时，指标项不可选
            If i > 0 Then
                ' The item tree is loaded only the first time it becomes visible, so switching
                ' between non-count types keeps its nodes and selection.
                If Not tvCalcuItem.Visible Then
                    tvCalcuItem.PIDValue = cbUnitType.SelectedValue
                    tvCalcuItem.UpdateTreeView()

                    '过滤掉日期和代码节点
                    RemoveNodes(tvCalcuItem.Nodes, CStr(EditType.NumericTextBox) & "," & CStr(EditType.IntegerTextBox))
                End If
            Else
                ' Count needs no item, so a stale one is cleared and the getter's check passes.
                tvCalcuItem.Tag = ""
            End If

            tvCalcuItem.Visible = i > 0

            spCalcuItem.Text = "统计方式:" & cbCalcuType.Text
            ' This code is what the getter stores as calcutype and compares with "count".
            cbCalcuType.Tag = mdlPublic.CalcuType(i)

        End If

    End Sub

    Private Sub tvCalcuItem_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvCalcuItem.AfterSelect
        Dim tnode As myTreeNode
        tnode = CType(tvCalcuItem.SelectedNode, myTreeNode)

        Dim EditT As mdlConst.EditType = CType(tnode.PID, mdlConst.EditType)

        ' Selecting a node of EditType.None changes nothing and keeps the earlier item in Tag.
        If EditT <> EditType.None Then
            spCalcuItem.Text = "对指标项:" & AddBracket(tnode.Text) & " " & cbCalcuType.Text
            tvCalcuItem.Tag = tnode.Tag
        End If

    End Sub

    Private Sub frmCalculation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Parses the built-in template so dsXml, dtCase and drParam exist before any toolbar
        ' button reads them.
        CalcuXmlString = ""
    End Sub


    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Dim bCheck As Boolean = chkSelectAll.Checked
        ' The tree branch passes the include-sub state on to SetNodesChecked; the list branch
        ' checks or unchecks every item.
        If tvGroupbyItem.Visible AndAlso tvStructItem.Nodes.Count > 0 Then
            'treeview全选
            SetNodesChecked(tvGroupbyItem.Nodes, bCheck, chkincludesub.Checked)
        ElseIf lbGroupbyItem.Visible AndAlso lbGroupbyItem.Items.Count > 0 Then
            'listbox全选
            For i As Integer = 0 To lbGroupbyItem.Items.Count - 1
                lbGroupbyItem.SetItemChecked(i, bCheck)
            Next
        End If

    End Sub

    Private Sub ToolBar2_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar2.ButtonClick
        Select Case e.Button.ImageIndex
            Case IMG_OK  '.Text = "确定" 
                '条件表达式，条件描述及前提条件的xml数据生成
                Dim statItem As String = "" '必须使用缺省值。否则若长度为0，ssql语句出错
                Dim idx As Integer
                ' With the statistic hidden, idx stays 0 and statItem empty, so the rows carry
                ' plain conditions.
                If cbCalcuType.Visible Then
                    idx = cbCalcuType.SelectedIndex
                    statItem = tvCalcuItem.Tag
                    If idx > 0 AndAlso statItem = "" Then
                        MsgBox("请选择好要进行统计的指标项。")
                        Exit Sub
                    End If
                End If

                Dim itemv As String = GetText(tvStructItem.Tag())
                ' Without a grouping item, nothing is added and no message is shown.
                If itemv = "" Then
                    Exit Sub
                End If

                Dim condfullname As String
                Try
                    Dim cname As String = CStr(GetStructItemData(itemv, "fcname"))
                    If lbGroupbyItem.Visible Then
                        '代码(选择)项
                        If lbGroupbyItem.CheckedItems.Count = 0 Then
                            MsgBox("请至少选择一个代码(选择)项。")
                            Exit Sub
                        End If

                        Dim objchecked As Object, itemv1 As String
                        ' One condition row per checked entry; two checked entries a and b under
                        ' grouping item X give two rows whose condstring is X= followed by each
                        ' value as returned by AddInvertedComma.
                        For Each objchecked In lbGroupbyItem.CheckedItems
                            itemv1 = AddInvertedComma(CStr(objchecked)) '20060505添加单引号

                            condfullname = cname + " 等于 " + objchecked '条件中文描述表达式

                            Dim drcond As DataRow = dtConds.NewRow '代码，选择项，增加“等于%@%”
                            drcond("condtype") = condtype
                            drcond("cname") = objchecked
                            drcond("depict") = condfullname
                            drcond("condstring") = itemv & "=" & itemv1
                            drcond("condxml") = GenerateConditionXml(CType(cbUnitType.SelectedValue, Integer), itemv, "=", itemv1, condfullname)   '20060329 条件表2006.3.17
                            drcond("stattype") = idx
                            drcond("statitem") = statItem
                            drcond("statstr") = ""
                            drcond("tbl") = ""
                            dtConds.Rows.Add(drcond)
                        Next

                    Else
                        '代码项
                        Dim clctcheckednode As New Collection
                        GetCheckedNodes(clctcheckednode, tvGroupbyItem.Nodes)
                        If clctcheckednode.Count = 0 Then
                            MsgBox("请至少选择一个代码项。")
                            Exit Sub
                        End If

                        Dim objnode As myTreeNode, itemv1 As String
                        For Each objnode In clctcheckednode

                            Dim drcond As DataRow = dtConds.NewRow '代码，选择项，增加“等于%@%”
                            drcond("condtype") = condtype
                            drcond("cname") = objnode.Text
                            ' With include-sub, the value becomes a subquery over codeitem
                            ' matching every code whose fullpath starts with this node's path;
                            ' single quotes in the path are doubled so the literal stays intact,
                            ' and the XML operator becomes IN.
                            If chkincludesub.Checked Then
                                '使用子查询，包含下级数据
                                itemv1 = "(select id from codeitem where fullpath like '" & Replace(GetFullPath(CInt(objnode.Value)), "'", "''") & "%')"

                                condfullname = cname & " 等于(包含下级) " & objnode.Text
                                drcond("depict") = condfullname
                                drcond("condstring") = itemv & " in " & itemv1
                                drcond("condxml") = GenerateConditionXml(CType(cbUnitType.SelectedValue, Integer), itemv, " IN ", itemv1, condfullname)      '20060329 条件表2006.3.17

                            Else
                                ' Without include-sub, the node's value is used unquoted with =.
                                itemv1 = objnode.Value.ToString
                                condfullname = cname & " 等于 " & objnode.Text
                                drcond("depict") = condfullname
                                drcond("condstring") = itemv & "=" & itemv1
                                drcond("condxml") = GenerateConditionXml(CType(cbUnitType.SelectedValue, Integer), itemv, "=", itemv1, condfullname)      '20060329 条件表2006.3.17
                            End If

                            drcond("stattype") = idx
                            drcond("statitem") = statItem
                            drcond("statstr") = ""
                            drcond("tbl") = ""
                            ' Rows go straight into the caller's table; the form stays open, so
                            ' each OK press appends another set.
                            dtConds.Rows.Add(drcond)

                        Next
                    End If
                Catch ex As Exception
                    ' An exception ends the loop with a message; rows added before it stay in
                    ' dtConds.
                    MsgBox(ex.Message)
                    Exit Sub
                End Try


            Case IMG_CLOSE  '.Text = "关闭"
                Me.Close()

            Case Else

        End Select
    End Sub

#End Region

End Class
