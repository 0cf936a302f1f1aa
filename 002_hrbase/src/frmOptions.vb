' Runs a three-tab options form. The tabs edit the views table, the formulas table and the XML
' system configuration stored in pconfig. Each tab loads its data on first selection and marks its
' page's Tag as "load" so it never loads again. The shared Save button picks SaveViews,
' SaveFormulas or SaveParams by the selected tab. The grid saves write only the changed rows, then
' clear and refill their table. The configuration tab binds controls to a DataSet read from XML,
' and saving writes the whole DataSet back as one string.
Imports System.data.sqlClient
Imports System.xml
Imports Microsoft.ApplicationBlocks.Data

Partial Public Class frmOptions

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        If UserIsAdmin Then
            ' Admins get the "write function" label and everyone else gets "view function"; both
            ' labels open the same WriteFunction on click.
            Me.tfunction.Text = "编写函数"
        Else
            Me.tfunction.Text = "查看函数"
        End If
        ' The first tab is selected from the start, so no change of tab loads it.
        TabControl1_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Set up on the first visit to tab 0; SaveViews uses it to write changes back and refill
    ''' dtViewManager.
    ''' </summary>
    Private daViewM As SqlDataAdapter
    Private dtViewManager As DataTable

    ''' <summary>
    ''' These two fields are never assigned in this class.
    ''' </summary>
    Private daTemplateM As SqlDataAdapter
    Private dtTemplateManager As DataTable

    '函数管理
    Private daFunction As SqlDataAdapter
    ''' <summary>
    ''' Bound to dgFunction; it is cleared and refilled after every save and after a user-defined
    ''' function is saved.
    ''' </summary>
    Private dtFunctionManager As DataTable

    ''' <summary>
    ''' Built from pconfig's configxml on the first visit to tab 2; the text boxes and check boxes
    ''' on that tab are bound to it.
    ''' </summary>
    Private dsConfigXml As DataSet '系统配置数据


#Region "方法"
    Private Sub SaveFormulas()
        Try
            ' GetChanges returns Nothing when no row was added, edited or deleted, so the user is
            ' told and nothing is sent.
            If dtFunctionManager.GetChanges Is Nothing Then MsgBox("数据未做更改") : Exit Sub
            daFunction.Update(dtFunctionManager.GetChanges)
            EndCellEdit(dgFunction)
            ' Clearing and refilling reloads the rows as the database now holds them, instead of
            ' keeping the local edited copies.
            dtFunctionManager.Clear()
            daFunction.Fill(dtFunctionManager)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the edit of the grid's current cell before its list is reset: Mono's grid does not end
    ''' it itself, and the cell's box would stay shown with the edit left over.
    ''' </summary>
    Private Sub EndCellEdit(ByVal dg As DataGrid)
        ' Uses the column style under the current cell, so the grid needs a table style with that
        ' column.
        dg.EndEdit(dg.TableStyles(0).GridColumnStyles(dg.CurrentCell.ColumnNumber), dg.CurrentCell.RowNumber, False)
    End Sub

    Public Sub UpdateUdFunction()
        SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.StoredProcedure, "UpdateUdFunction")
    End Sub


    Private Sub WriteFunction()
        ' Column 0 is the category column; only rows in the custom-function category open the
        ' editor, and other rows do nothing.
        If dgFunction.Item(dgFunction.CurrentRowIndex, 0).equals("自定义函数") Then
            Dim frm As New frmUdFunction
            ' If reading the name cell fails, the editor still opens, just without UdfName set.
            On Error Resume Next
            frm.UdfName = dgFunction.Item(dgFunction.CurrentCell.RowNumber, 1)
            On Error GoTo 0
            frm.ShowDialog(Me)
            ' The stored procedure runs and the grid refills only when the editor reports a save.
            If frm.saved Then
                UpdateUdFunction()
                dtFunctionManager.Clear()
                daFunction.Fill(dtFunctionManager)
            End If
        End If

    End Sub
    Private Sub SaveParams()
        ' Serialises every table in dsConfigXml, including edits pushed in through the bindings,
        ' into one XML string.
        Dim sw As New System.IO.StringWriter
        dsConfigXml.WriteXml(sw)
        Dim ss As String = sw.ToString
        sw.Close()
        ' The statement has no WHERE clause, so it sets configxml on every pconfig row; loading
        ' reads only Rows(0).
        SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, "update pconfig set configxml=@configxml", New SqlParameter("@configxml", ss))
        MsgBox("保存成功！")
        cBase.UpdateDataTable("pconfig")
        ' The raw-XML box is refreshed with the text just stored, so it matches the database.
        Me.TextBox1.Text = ss
    End Sub
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        With Me.TabControl1
            ' An unset Tag compares as an empty string here, so each page loads on its first
            ' selection only.
            If .TabPages(.SelectedIndex).Tag <> "load" Then
                Select Case .SelectedIndex
                    Case 0
                        daViewM = mdlDataAdapter.GetDataAdapterByTableName("views")
                        dtViewManager = New DataTable
                        daViewM.Fill(dtViewManager)
                        ' Duplicate view names raise a constraint error as soon as the edit is
                        ' committed to the table, before any save.
                        dtViewManager.Columns.Item("name").Unique = True
                        ' The TableName must equal the style's MappingName ("views"), or the grid
                        ' ignores the custom column styles.
                        dtViewManager.TableName = "views"
                        dgViewM.DataSource = dtViewManager
                        Dim gridStyleV As New DataGridTableStyle
                        gridStyleV.MappingName = "views"
                        myGridStyle.AddXGridComboBoxColumns("视图类别", "collect", ViewTypeList, gridStyleV, HorizontalAlignment.Left, False, vbCrLf, 80)
                        myGridStyle.AddXGridTextBoxColumns("视图名称", "name", gridStyleV, HorizontalAlignment.Left, "", False, 80)
                        myGridStyle.AddXGridNotNullBoolColumns("是否停用", "isstop", gridStyleV, True, False, HorizontalAlignment.Center, "", False, 60)
                        ' The body column opens the form named by the string
                        ' "hr_base.frmViewWizard" to edit its value.
                        myGridStyle.AddXGridPopFormBoxColumns("视图body", "body", gridStyleV, "hr_base.frmViewWizard", HorizontalAlignment.Left, False, 220)
                        dgViewM.TableStyles.Add(gridStyleV)

                    Case 1
                        ' The stored procedure runs before the first fill, as it does after each
                        ' save in WriteFunction, so the grid reads formulas afterwards.
                        UpdateUdFunction()
                        daFunction = mdlDataAdapter.GetDataAdapterByTableName("formulas")
                        dtFunctionManager = New DataTable
                        daFunction.Fill(dtFunctionManager)
                        dtFunctionManager.TableName = "formulas"
                        dgFunction.DataSource = dtFunctionManager
                        Dim gridStyleF As New DataGridTableStyle
                        gridStyleF.MappingName = "formulas"
                        ' For non-admins every column is created read-only, so the grid only shows
                        ' values.
                        myGridStyle.AddXGridComboBoxColumns("函数类别", "collect", FormulaTypeList, gridStyleF, HorizontalAlignment.Left, Not UserIsAdmin, vbCrLf, 80)
                        Dim t As DataGridTextBoxColumn = myGridStyle.AddXGridTextBoxColumns("函数名称", "fname", gridStyleF, HorizontalAlignment.Left, "", Not UserIsAdmin, 100)
                        ' The focus handler is attached only when the name column is editable,
                        ' meaning for admins.
                        If Not t.ReadOnly Then AddHandler t.TextBox.GotFocus, AddressOf FunctionName_GotFocus

                        myGridStyle.AddXGridMemoBoxColumns("函数说明", "fmemo", gridStyleF, HorizontalAlignment.Left, "", Not UserIsAdmin, 160)
                        ' This list is split on ";", while the category lists from the
                        ' configuration are split on CRLF.
                        myGridStyle.AddXGridComboBoxColumns("返回数据类型", "returntype", "字符;数字;日期;布尔;ID", gridStyleF, HorizontalAlignment.Left, Not UserIsAdmin, ";", 80)
                        myGridStyle.AddXGridMemoBoxColumns("函数体", "body", gridStyleF, HorizontalAlignment.Left, "", Not UserIsAdmin, 150)

                        dgFunction.TableStyles.Add(gridStyleF)

                    Case 2
                        dsConfigXml = New DataSet
                        ' pconfig must have at least one row, or Rows(0) throws. DTDs are rejected
                        ' and no external resources are resolved. The lists keep their CRLF line
                        ' breaks, which every reader splits on.
                        Dim sr As New System.IO.StringReader(cBase.GetDataTable("pconfig", False, True).Rows(0)("configxml").ToString)
                        Me.TextBox1.Text = cBase.GetDataTable("pconfig", False, True).Rows(0)("configxml")
                        dsConfigXml.ReadXml(New XmlTextReader(sr) With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing})
                        sr.Close()
                        ' "typelist.formulatypelist" binds to column formulatypelist of the
                        ' DataSet table typelist, taken from the <typelist> element of the XML, at
                        ' that table's current row.
                        txtFunctionType.DataBindings.Add(New Binding("text", dsConfigXml, "typelist.formulatypelist"))
                        txtViewType.DataBindings.Add(New Binding("text", dsConfigXml, "typelist.viewtypelist"))
                        txtConditionType.DataBindings.Add(New Binding("text", dsConfigXml, "typelist.conditiontypelist"))
                        txtCalcuType.DataBindings.Add(New Binding("text", dsConfigXml, "typelist.calcutypelist"))
                        For Each txt As TextBox In New TextBox() {txtFunctionType, txtViewType, txtConditionType, txtCalcuType}
                            ' Each list box gets the LfToCrLf handler on its binding's Parse
                            ' event, which runs when the box's text is written back into the
                            ' DataSet.
                            AddHandler txt.DataBindings(0).Parse, AddressOf LfToCrLf
                        Next
                        txtMaxImageSize.DataBindings.Add(New Binding("text", dsConfigXml, "param.maximagesize"))
                        txtMaxFileSize.DataBindings.Add(New Binding("text", dsConfigXml, "param.maxfilesize"))
                        chkFldnameEditable.DataBindings.Add(New Binding("checked", dsConfigXml, "param.fldnameeditable"))
                        chkShowModelForm.DataBindings.Add(New Binding("checked", dsConfigXml, "param.showmodelform"))
                        chkShowViewsFlds.DataBindings.Add(New Binding("checked", dsConfigXml, "param.condformonlyshowviewfields"))

                End Select
                ' The page is marked after loading, so a failed load leaves it unmarked and it is
                ' tried again on the next selection.
                .TabPages(.SelectedIndex).Tag = "load"
            End If

            ' The function button applies only to the formulas grid, so it is shown only on that
            ' tab.
            Me.tfunction.Visible = (.SelectedIndex = 1)
        End With
    End Sub

    Private Sub SaveViews()
        Try
            If dtViewManager.GetChanges Is Nothing Then MsgBox("数据未做更改") : Exit Sub
            daViewM.Update(dtViewManager.GetChanges)
            EndCellEdit(dgViewM)
            dtViewManager.Clear()
            daViewM.Fill(dtViewManager)
            ' Runs only after a successful save, since an error jumps to the handler first.
            cBase.UpdateDataTable("views")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub 直接保存参数()
        ' Stores the raw-XML box's text as-is, skipping dsConfigXml and its bindings, and
        ' refreshes nothing afterwards.
        SqlHelper.ExecuteNonQuery(ConnectionString, CommandType.Text, "update pconfig set configxml=@configxml", New SqlParameter("@configxml", Me.TextBox1.Text))
        MsgBox("success")
    End Sub

    Private Sub FunctionName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        ' The name box becomes read-only for custom-function rows, whose names are set through the
        ' WriteFunction editor instead.
        If dgFunction.Item(dgFunction.CurrentRowIndex, 0).equals("自定义函数") Then
            txt.ReadOnly = True
        Else
            txt.ReadOnly = False
        End If
    End Sub
#End Region


    Private Sub save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tSave.Click
        ' Indices 0, 1 and 2 match the three tabs loaded in TabControl1_SelectedIndexChanged; any
        ' other index saves nothing.
        If TabControl1.SelectedIndex = 0 Then
            SaveViews()
        ElseIf TabControl1.SelectedIndex = 1 Then
            SaveFormulas()
        ElseIf TabControl1.SelectedIndex = 2 Then
            SaveParams()
        End If
    End Sub


    Private Sub tfunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tfunction.Click
        WriteFunction()
    End Sub
End Class
