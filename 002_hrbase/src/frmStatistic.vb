Option Explicit On 

Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports Microsoft.ApplicationBlocks.Data
''' <summary>
''' Builds a cross-tab statistic over the unit records of the selected unit type. Row conditions
''' (condtype 1) and column conditions (condtype 2) are rows of dtConds inside dsXml, which is
''' loaded from and saved back to XML through StatXmlString; the toolbar opens and saves templates,
''' edits conditions and sets a search filter. On compute, PretreatmentdtConds turns each
''' condition's XML into a SQL where fragment, a statistic expression and a list of dependent
''' tables. StatisticByConds then queries one scalar per row/column pair, using
''' GetJoinStringByTblList and GetCalcuResult, and fills dtFrame, which is bound to the grid.
''' </summary>
Public Class frmStatistic

	Private dsXml As DataSet	'用以存储xml结构
	Private dtConds As DataTable '条件集
	Private drParam As DataRow '参数行
	Private StoredCalcuTemplateName As String '保存过的模板名(若为另存，则用另存的名字)
	Private frmCM As New frmCalculationM(0)  '实例化成既可show又可dialog调用的窗体类型
	Private frmRowColConds As frmStatCond '行列条件窗体
	Private dtFrame As New DataTable '最后的统计框
	Private SearchWhereString As String '筛选条件
	Private SearchDependTables As New ArrayList '筛选条件所依赖的集合

	''' <summary>
	''' Detects duplicate condition names by briefly enabling the Unique constraint, which throws if
	''' duplicates exist; returns "" when every name is distinct.
	''' </summary>
	Private Function CheckdtConds() As String
		Try
			dtConds.Columns("cname").Unique = True
			dtConds.Columns("cname").Unique = False
		Catch ex As Exception
			Return "列名重复"
		End Try
		Return ""
	End Function

	Public Sub New()
		MyBase.New()

		'该调用是 Windows 窗体设计器所必需的。
		InitializeComponent()


		'在 InitializeComponent() 调用之后添加任何初始化
		Me.cbUnitType.DisplayMember = "fcname"
		Me.cbUnitType.ValueMember = "id"
		Me.cbUnitType.DataSource = cBase.GetUnitTypeDataTable()
		' Assigning "" loads StatisticTemplate, which creates dsXml, drParam, dtConds and
		' frmRowColConds; every other member reads these, so this must run in the constructor.
		StatXmlString = ""
		' Mono's grid fails when it loses the focus without a list, so it shows the empty frame.
		dg.DataSource = dtFrame

		mdlImageData.SetToolbarImage_frmStatistic(Me.ToolBar1)
	End Sub

	Public Property StatXmlString() As String
		'最后计算得到的xml串
		Get
			'收集参数行信息
			drParam.BeginEdit()
			' The getter first copies the current unit type and the row/column choice into the
			' param row, so the XML and later preprocessing see the on-screen state.
			drParam("unittype") = Me.cbUnitType.SelectedValue
			drParam("stattypeonrow") = IIf(Me.rbStatTypeOnRow.Checked, 1, 0)
			drParam.EndEdit()

			'检查是否合法
			If dtConds.Select("condtype='1'").Length = 0 OrElse dtConds.Select("condtype='2'").Length = 0 Then Return ""

			dsXml.AcceptChanges()
			Dim sr As New StringWriter
			dsXml.WriteXml(sr)
			sr.Close()
			Return sr.ToString()
		End Get
		Set(ByVal Value As String)
			Dim sr As StringReader
			' A fresh DataSet is built on every set, so drParam, dtConds and frmRowColConds are
			' all replaced together.
			dsXml = New DataSet

			If Value.Equals("") Then
				sr = New StringReader(StatisticTemplate)
			Else
				sr = New StringReader(Value)
			End If

			dsXml.ReadXml(sr)
			sr.Close()

			drParam = dsXml.Tables("param").Rows(0)
			dtConds = dsXml.Tables("cond")
			' Names become column headers of dtFrame, so the Unique constraint makes adding a
			' condition with an existing name fail.
			dtConds.Columns("cname").Unique = True

			If Value <> "" Then
				' Only a loaded template restores the UI and frame; the blank template instead has
				' its sample conditions cleared.
				Me.cbUnitType.SelectedValue = CInt(drParam("unittype"))
				Me.rbStatTypeOnRow.Checked = (drParam("stattypeonrow") = 1)
				'打开后根据dtConds生成Frame
				ShowFrameBydtConds()
			Else
				dtConds.Clear()
				dtConds.AcceptChanges()
			End If
			'实例化行列条件窗体
			frmRowColConds = New frmStatCond(dtConds.DefaultView)
		End Set
	End Property

	''' <summary>
	''' Rebuilds the empty layout: the first column lists row-condition names in 'order' sequence,
	''' then one column per column condition; 2 rows and 3 columns show "2×3的表格".
	''' </summary>
	Private Sub ShowFrameBydtConds()
		'显示统计框

		dtFrame.Clear()
		dtFrame.Columns.Clear()
		dtFrame.Columns.Add("项目")

		'增加行（项目）
		Dim dvTmpForRows As New DataView(dtConds, "condtype='1'", "order", DataViewRowState.CurrentRows)
		Dim RowCount As Integer
		Dim i As Integer
		Dim drFrame As DataRow
		For i = 0 To dvTmpForRows.Count - 1
			drFrame = dtFrame.NewRow
			drFrame("项目") = dvTmpForRows(i)("cname")
			dtFrame.Rows.Add(drFrame)
		Next
		RowCount = dvTmpForRows.Count

		'增加栏目(选出所有统计项的栏目头cname)
		dvTmpForRows.RowFilter = "condtype='2'"
		For i = 0 To dvTmpForRows.Count - 1
			dtFrame.Columns.Add(dvTmpForRows(i)("cname"))
		Next
		Dim ColCount As Integer = dvTmpForRows.Count
		dtFrame.AcceptChanges()
		dg.DataSource = dtFrame

		Me.spGridInfo.Text = RowCount.ToString + "×" + ColCount.ToString + "的表格"
	End Sub

	Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
		' Buttons are told apart by ImageIndex, so the IMG_ constants must match the toolbar
		' images.
		Select Case e.Button.ImageIndex
			Case IMG_CLEAR
				'清空
				StatXmlString = ""
				StoredCalcuTemplateName = ""
				Me.cbUnitType.SelectedIndex = 0
				dg.DataSource = Nothing
				Me.Text = "综合统计"

				Exit Sub
			Case IMG_OPEN
				'打开
				'统计模块根据参数初始化表头设置Form
				With frmCM
					.Text = "打开统计模板"
					.ShowDialog(Me)
					' An empty template name after the dialog means it was cancelled, and the
					' current statistic is kept.
					If .CalcuTemplateName <> "" Then
						StatXmlString = .strXml
						StoredCalcuTemplateName = .CalcuTemplateName
						Me.Text = "综合统计 - " + .CalcuTemplateName
					End If
				End With

				' The condition form is created without being shown, only to describe the stored
				' search filter in the status bar.
				Dim frmS As New frmCondition(GetText(drParam("where")), CInt(cbUnitType.SelectedValue), _
				GetMasterCollID(CInt(cbUnitType.SelectedValue)), True)
				spConds.Text = "统计范围:" + frmS.GetDepict
				frmS.Dispose()
				frmS = Nothing
				Exit Sub
			Case IMG_SAVE
				'保存
				Dim strXml As String = StatXmlString
				If strXml = "" Then '只有有统计项时才能保存
					Exit Sub
				Else
					With frmCM
						.Text = "保存统计模板"
						.strXml = strXml
						' A template that already has a name is overwritten directly; only a new
						' one asks for a name.
						If StoredCalcuTemplateName <> "" Then
							.SaveSpecialCalcuTemplate(StoredCalcuTemplateName)
						Else
							.ShowDialog(Me)
							StoredCalcuTemplateName = .CalcuTemplateName
						End If
						Me.Text = "综合统计 - " + .CalcuTemplateName
					End With
				End If

				Exit Sub
			Case IMG_SAVEAS
				'另存
				Dim strXml As String = StatXmlString
				If strXml = "" Then '只有有统计项时才能保存
					Exit Sub
				Else
					With frmCM
						.Text = "统计模板另存为"
						.strXml = strXml
						.ShowDialog(Me)
						StoredCalcuTemplateName = .CalcuTemplateName
						Me.Text = "综合统计 - " + .CalcuTemplateName
					End With
				End If

				Exit Sub
			Case IMG_STATISTICAL
				'统计
				StatisticByConds()

				Exit Sub
			Case IMG_SEARCH_2 '筛选
				Dim frmS As New frmCondition(GetText(drParam("where")), CInt(cbUnitType.SelectedValue), _
				GetMasterCollID(CInt(cbUnitType.SelectedValue)), True)
				frmS.ShowDialog(Me)
				' The filter is kept as XML in the param row and is only turned into SQL during
				' preprocessing.
				drParam("where") = frmS.GetConditionXml
				spConds.Text = "统计范围:" + frmS.GetDepict
				frmS.Dispose()
				frmS = Nothing
			Case IMG_CLOSE '关闭
				Me.Close()
			Case IMG_ROWS '行定义
				With Me.frmRowColConds
					.ShowStatType = Me.rbStatTypeOnRow.Checked
					.UnitType = CInt(Me.cbUnitType.SelectedValue)
					.CondType = 1
					.ShowDialog(Me)
					' The condition form reports acceptance through Tag = "ok"; only then is the
					' frame rebuilt.
					If .Tag = "ok" Then
						ShowFrameBydtConds()
					End If
				End With
			Case IMG_COLS '列定义
				With Me.frmRowColConds
					.ShowStatType = Me.rbStatTypeOnCol.Checked
					.UnitType = CInt(Me.cbUnitType.SelectedValue)
					.CondType = 2
					.ShowDialog(Me)
					If .Tag = "ok" Then
						ShowFrameBydtConds()
					End If
				End With
			Case IMG_EXPORT '导出
				Dim ex As New clsExcel(dtFrame)
				' The export runs on its own thread, so the form stays responsive while dtFrame is
				' written out.
				Dim t As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf ex.Export2Excel_SingleTable))
				t.Start()
				ex = Nothing
		End Select

	End Sub

	''' <summary>
	''' Joins the row condition, column condition and search filter with "and", each passed through
	''' AddBracket, behind a single WHERE; with row "a=1", no column and search "b=2" the tail is "
	''' WHERE " + AddBracket("a=1") + " and " + AddBracket("b=2"). Returns the single scalar of the
	''' query.
	''' </summary>
	Private Function GetCalcuResult(ByVal statstr As String, ByVal rowcond As String, ByVal colcond As String, ByVal fromstr As String) _
	As Object
		'求算
		Dim sql As String
		Dim str As String = ""
		If rowcond <> "" Then
			str += " WHERE " + AddBracket(rowcond)
			If colcond <> "" Then
				str += " and " + AddBracket(colcond)
			End If
		ElseIf colcond <> "" Then
			str += " WHERE " + AddBracket(colcond)
		End If

		If SearchWhereString <> "" Then
			str += IIf(str = "", " WHERE ", " and ") + AddBracket(SearchWhereString)
		End If

		sql = "select " + statstr + " FROM " + fromstr + str
		Return cBase.ExecuteScalar(sql, CommandType.Text)
	End Function

	Private Sub PretreatmentdtConds()
		'对dtConds预处理
		'1生成自身条件字串,生成统计数字串
		'2生成相关的表集合

		'类型号
		Dim CondType As Integer = IIf(Me.rbStatTypeOnRow.Checked, 1, 2)

		'主集
		Dim mcname As String = GetMasterCollName(CInt(drParam("unittype")))

		'生成条件串、统计串、表集合
		Dim ds As New DataSet
		Dim sr As StringReader
		Dim tbl As New ArrayList '依赖表集合
		Dim constr, x As String
		Dim condxml As String
		Dim drC, dr As DataRow
		Dim dt As DataTable
		'********选更新、增加行*****
		For Each drC In dtConds.Rows
			tbl.Clear()
			' An empty condxml means the condition was removed, so its where fragment becomes
			' empty.
			If drC("condxml") <> "" Then
				'生成条件串、表集合
				constr = ""
				condxml = drC("condxml")
				sr = New StringReader(condxml)
				ds.Clear()
				ds.ReadXml(sr)
				sr.Close()
				dt = ds.Tables("condition")
				'生成表集合
				For Each dr In dt.Rows
					'字串
					If GetText(dr("joinfield")) <> "" Then
						' The table name is the field's text before the first dot; the master
						' table is never collected, because it is always the FROM base.
						x = Split(CStr(dr("joinfield")), ".")(0)
						' Coded fields are matched through codeitem: the join field must be among
						' the code ids whose field satisfies the operand and value.
						constr += AddSpace(CStr(dr("lbracket"))) + GetText(dr("joinfield")) + " in " + _
						AddBracket("select id from codeitem where" + AddSpace(CStr(dr("fname"))) + dr("operand") + dr("val")) _
						+ dr("rbracket") + AddSpace(CStr(dr("combine")))
					Else
						x = Split(CStr(dr("fname")), ".")(0)
						constr += AddSpace(CStr(dr("lbracket"))) + dr("fname") + dr("operand") + dr("val")
						constr += dr("rbracket") + AddSpace(CStr(dr("combine")))
					End If

					If tbl.IndexOf(x) = -1 AndAlso x <> mcname Then tbl.Add(x)
				Next

				' Cuts the last four characters to drop the combine text appended after the final
				' clause.
				drC("condstring") = Microsoft.VisualBasic.Left(constr, Len(constr) - 4)
			Else '取消条件
				drC("condstring") = ""
			End If

			'戳入统计串
			If CInt(drC("condtype")) = CondType Then
				'本行是表头
				If drC("stattype") = 0 Then
					'计数
					drC("statstr") = String.Format("count(distinct {0}.id) as data", mcname)
				Else
					drC("statstr") = CalcuType(drC("stattype")) + AddBracket(drC("statitem")) + " as data"
					x = Split(CStr(drC("statitem")), ".")(0)
					If tbl.IndexOf(x) = -1 AndAlso x <> mcname Then tbl.Add(x)
				End If
			Else
				'不是表头:抹掉统计串
				drC("statstr") = ""
			End If

			'跟新依赖表集合
			If tbl.Count > 0 Then
				' Stored ';'-separated for GetJoinStringByTblList.
				drC("tbl") = Join(tbl.ToArray, ";")
			Else
				drC("tbl") = ""
			End If
		Next

		ds = Nothing

		'*********对筛选条件做同等处理*********
		x = ""
		' The search filter is processed like a condition into SearchWhereString and
		' SearchDependTables, which GetCalcuResult and GetJoinStringByTblList read.
		SearchWhereString = ""
		SearchDependTables.Clear()
		Dim searchXml As String = CStr(drParam("where"))
		If Not searchXml.Equals("") Then
			sr = New StringReader(searchXml)
			ds = New DataSet
			ds.ReadXml(sr)
			sr.Close()
			dt = ds.Tables("condition")
			For Each dr In dt.Rows
				If GetText(dr("joinfield")) <> "" Then
					x = Split(CStr(dr("joinfield")), ".")(0)
					SearchWhereString += AddSpace(CStr(dr("lbracket"))) + GetText(dr("joinfield")) + " in " + _
					AddBracket("select id from codeitem where" + AddSpace(CStr(dr("fname"))) + dr("operand") + dr("val")) + _
					 dr("rbracket") + AddSpace(CStr(dr("combine")))
				Else
					x = Split(CStr(dr("fname")), ".")(0)
					SearchWhereString += AddSpace(CStr(dr("lbracket"))) + dr("fname") + dr("operand") + dr("val")
					SearchWhereString += dr("rbracket") + AddSpace(CStr(dr("combine")))
				End If

				If SearchDependTables.IndexOf(x) = -1 AndAlso x <> mcname Then SearchDependTables.Add(x)
			Next

			If SearchWhereString <> "" Then
				SearchWhereString = Microsoft.VisualBasic.Left(SearchWhereString, Len(SearchWhereString) - 4)
			End If
		End If
	End Sub

	''' <summary>
	''' Starts from the master table and inner-joins each dependent table on master.id = table.pid
	''' with status 1, skipping column and search tables already joined; rows "A;B" and columns
	''' "B;C" join A, B, C once each.
	''' </summary>
	Private Function GetJoinStringByTblList(ByVal rowtbl As String, ByVal coltbl As String) As String
		'根据自身对应的表集合计算join串
		Dim tblArrayr() As String = Split(rowtbl, ";")
		Dim tblArrayc() As String = Split(coltbl, ";")
		Dim i As Integer, tblstr As String, tbl As String

		'主集
		Dim mcname As String = GetMasterCollName(CInt(drParam("unittype")))

		tblstr = mcname
		' Split of an empty string gives one empty element, hence the test on element 0.
		If tblArrayr(0) <> "" Then
			For i = 0 To tblArrayr.Length - 1
				tblstr += String.Format(" inner join {0} on {1}.id={0}.pid and {0}.status=1 ", tblArrayr(i), mcname)
			Next
		End If

		If tblArrayc(0) <> "" Then
			For i = 0 To tblArrayc.Length - 1
				If tblArrayr(0) = "" OrElse Array.IndexOf(tblArrayr, tblArrayc(i)) = -1 Then
					tblstr += String.Format(" inner join {0} on {1}.id={0}.pid and {0}.status=1 ", tblArrayc(i), mcname)
				End If
			Next
		End If

		If SearchDependTables.Count > 0 Then
			For i = 0 To SearchDependTables.Count - 1
				tbl = CStr(SearchDependTables(i))
				If Array.IndexOf(tblArrayr, tbl) = -1 AndAlso Array.IndexOf(tblArrayc, tbl) = -1 Then
					tblstr += String.Format(" inner join {0} on {1}.id={0}.pid and {0}.status=1 ", tbl, mcname)
				End If

			Next
		End If

		Return tblstr
	End Function

	Private Sub StatisticByConds()

		'开始统计
		Dim xml As String = Me.StatXmlString 'save xml for change dt

		'预处理以生成条件串、统计串、表集合
		PretreatmentdtConds()

		'生成将要显示的frame
		dtFrame.Clear()
		dtFrame.Columns.Clear()
		dtFrame.Columns.Add("项目")

		Dim str As String
		Dim i, j As Integer
		Dim bRowType As Boolean = Me.rbStatTypeOnRow.Checked

		'循环
		Dim dvRows, dvCols As DataView

		'增加栏目
		dvCols = New DataView(dtConds, "condtype='2'", "order", DataViewRowState.CurrentRows)
		For i = 0 To dvCols.Count - 1
			dtFrame.Columns.Add(dvCols(i)("cname"))
		Next

		'加入结果
		Dim dr As DataRow
		dvRows = New DataView(dtConds, "condtype='1'", "order", DataViewRowState.CurrentRows)

		' Issues one query per cell, so cost grows with rows × columns.
		For j = 0 To dvRows.Count - 1
			dr = dtFrame.NewRow()
			dr("项目") = dvRows(j)("cname")
			For i = 0 To dvCols.Count - 1
				' Takes the expression from whichever side PretreatmentdtConds filled, matching
				' its CondType choice.
				If bRowType Then
					str = CStr(dvRows(j)("statstr"))
				Else
					str = CStr(dvCols(i)("statstr"))
				End If

				dr(dvCols(i)("cname")) = GetCalcuResult(str, CStr(dvRows(j)("condstring")), CStr(dvCols(i)("condstring")), _
				GetJoinStringByTblList(CStr(dvRows(j)("tbl")), CStr(dvCols(i)("tbl"))))
				' Progress counts finished cells; with 2 rows and 3 columns, j=0 and i=1 gives
				' 100*2/6, shown as 33%.
				Me.spMessage.Text = String.Format("已完成{0}%", CInt(100 * (j * dvCols.Count + i + 1) / (dvCols.Count * dvRows.Count)).ToString)
			Next
			dtFrame.Rows.Add(dr)
		Next

		dtFrame.AcceptChanges()
		dg.DataSource = dtFrame

		Me.spMessage.Text = ""
	End Sub
End Class
