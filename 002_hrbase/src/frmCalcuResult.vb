Imports System.xml

''' <summary>
''' Form that runs one grouped statistics query, shows the result as a two-column grid (item name
''' and figure) and can open a chart of the same table from its toolbar.
''' </summary>
Public Class frmCalcuResult
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Only when simple is True is anything loaded: drparam describes the query, dtcase lists the
    ''' codes to report, and the result is one grid row per code, kept in dtReport for the chart
    ''' button.
    ''' </summary>
    Public Sub New(ByVal simple As Boolean, ByVal drparam As datarow, ByVal dtcase As datatable)
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

        Issimple = simple

        SetToolbarImage_frmStatisticResult(ToolBar1)

        If simple Then
            Dim drcalcu As DataRow
            Dim i As Integer
            Dim dr As DataRow

            ' GetSql_Simple must run before the roll-up below, because it also sets
            ' calculationType, which the Select Case reads.
            Dim dt As DataTable = cBase.GetDataset(GetSql_Simple(drparam), CommandType.Text).tables(0)
            ' The fullpath column stays empty unless the includesub branch fills it, so prefix
            ' matching is only possible there.
            dt.Columns.Add("fullpath", GetType(String))

            ' Clone copies the schema and table name but no rows, so dtnew starts empty with the
            ' same columns plus cname.
            Dim dtnew As DataTable = dt.Clone
            dtnew.Columns.Add("cname", GetType(String))

            ' An empty first code value means no grouping was asked for: the query then has no
            ' group by, returns a single aggregate row, and that row becomes the only "all data"
            ' line.
            If dtcase.Rows(0)("val") = "" Then
                drcalcu = dtnew.NewRow
                drcalcu("cname") = "所有的数据"
                drcalcu("calcudata") = dt.Rows(0)("calcudata")
                dtnew.Rows.Add(drcalcu)
            ElseIf drparam("includesub") = "True" Then
                Dim cvalue As Double
                ' A group without an id (an empty code field) gets no path and so no code's figures.
                For Each dr In dt.Rows
                    If Not IsDBNull(dr("id")) Then dr("fullpath") = GetFullPath(dr("id"))
                Next
                Dim drs() As DataRow
                For Each dr In dtcase.Rows
                    drcalcu = dtnew.NewRow
                    drcalcu("cname") = GetCodeName(dr("val"))
                    drcalcu("fullpath") = GetFullPath(dr("val"))
                    ' Matches every result row whose path begins with this code's path, so the
                    ' code itself and every id whose path extends it are rolled up together.
                    drs = dt.Select("fullpath like '" + drcalcu("fullpath") + "%'")
                    cvalue = 0
                    Select Case calculationType
                        ' Counts and sums of sub-levels combine by plain addition of each matched
                        ' row's figure; null figures are skipped.
                        Case "count", "sum"
                            For Each r As DataRow In drs
                                If Not r("calcudata") Is System.DBNull.Value Then
                                    cvalue += r("calcudata")
                                End If
                            Next

                        Case "avg"
                            ' The average over the items' values: their sums over their counts.
                            Dim divf As Integer = 0
                            For Each r As DataRow In drs
                                If Not r("calcudata") Is System.DBNull.Value Then
                                    cvalue += r("calcusum")
                                    divf += r("calcucount")
                                End If
                            Next
                            ' Example: two matched rows with sums 10 and 20 and counts 2 and 3
                            ' give 30 / 5 = 6.00; with no counted values the figure stays 0.
                            If divf > 0 Then
                                cvalue = CDbl(Format(cvalue / divf, "##0.00"))
                            End If
                        Case "max"
                            For Each r As DataRow In drs
                                If Not r("calcudata") Is System.DBNull.Value Then
                                    If cvalue < r("calcudata") Then
                                        cvalue = r("calcudata")
                                    End If
                                End If
                            Next
                        Case "min"
                            ' hasmin lets the first non-null value set the minimum, so the
                            ' starting 0 does not win; with no non-null values the figure is 0.
                            Dim hasmin As Boolean = False
                            For Each r As DataRow In drs
                                If Not r("calcudata") Is System.DBNull.Value Then
                                    If Not hasmin OrElse cvalue > r("calcudata") Then
                                        cvalue = r("calcudata")
                                        hasmin = True
                                    End If
                                End If
                            Next
                    End Select
                    ' A code with no matching rows still gets a row, with 0 as its figure.
                    drcalcu("calcudata") = cvalue
                    dtnew.Rows.Add(drcalcu)
                Next
            Else
                Dim drs() As DataRow
                For Each dr In dtcase.rows
                    drcalcu = dtnew.newrow
                    ' A text id column needs the value quoted in the filter and is shown as it is;
                    ' otherwise the filter uses the bare number and the display name is looked up.
                    If dt.Columns("id").DataType Is GetType(System.String) Then
                        drcalcu("cname") = dr("val")
                        drs = dt.Select("id =" & addinvertedcomma(dr("val")))
                    Else
                        drcalcu("cname") = getcodename(dr("val"))
                        drs = dt.Select("id =" & dr("val").tostring)
                    End If
                    ' Only a single exact match fills the figure; with none, or several, calcudata
                    ' stays null on the new row.
                    If drs.length = 1 Then
                        drcalcu("calcudata") = drs(0)("calcudata")
                    End If
                    dtnew.rows.add(drcalcu)
                Next
            End If
            ' Marks every added row as unchanged before the table is bound.
            dtnew.AcceptChanges()
            Dim gridStyle As DataGridTableStyle = New DataGridTableStyle
            myGridStyle.AddXGridTextBoxColumns("项目", "cname", gridStyle, HorizontalAlignment.Left, "", True, 80)
            myGridStyle.AddXGridTextBoxColumns("统计数据", "calcudata", gridStyle, HorizontalAlignment.Left, "", True, 80)
            ' The style applies only while the bound table's name is "Table"; dtnew carries the
            ' query result table's name through Clone.
            gridStyle.MappingName = "Table"
            dg.TableStyles.Clear()
            dg.TableStyles.Add(gridStyle)
            dg.DataSource = dtnew
            ' Kept for the chart button, which only works in simple mode.
            dtreport = dtnew
        End If

    End Sub

#End Region
    Dim Issimple As Boolean
    Dim CalcuXmlString As String
    Dim dtReport As DataTable

    ''' <summary>
    ''' The chart is drawn on a separate thread so the form stays responsive; clearing the local
    ''' variable does not stop it, since the thread start delegate still refers to the object.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Select Case e.Button.ImageIndex
            Case IMG_STATISTICAL
                If Issimple Then
                    'Issimple 代表指标统计中的人员状况统计
                    Dim excel As New clsExcel(dtReport)
                    Dim th As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf excel.DisplayChart))
                    th.Start()
                    excel = Nothing
                End If
            Case IMG_CLOSE
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Builds the SELECT text from drparam: an aggregate named calcudata, optionally grouped by a
    ''' field returned as id, with each other table joined to the master table on master.id =
    ''' table.pid, and a WHERE built from XML conditions.
    ''' </summary>
    Function GetSql_Simple(ByVal drparam As DataRow) As String
        Dim mastercoll, calcufield, groupfield As String
        Dim treefield As String
        Dim isnothistory As Boolean
        Dim myusingjoin As String = " inner join "
        Dim myjoinlist As New ArrayList
        Dim mastertable As String  '主表

        mastertable = GetMasterCollName(drparam("unittype"))

        groupfield = drparam("groupbyitem") '统计分组的字段名称
        calcufield = drparam("calcuitem")  '统计字段名称
        calculationType = drparam("calcutype") '统计方式：求和，平均... 
        ' When history is not included, every table joined below is limited to rows with status 1.
        isnothistory = drparam("includehistory") = "True"

        '获取统计字段
        Dim selectid As String
        Dim sql, sqlwhere, sqlgroup As String
        selectid = "select "  '统计分组的字段id
        sql = mastertable

        sqlgroup = ""

        If groupfield <> "" Then
            selectid &= groupfield & " as id,"
            sqlgroup = " group by " & groupfield
        End If
        myjoinlist.Add(mastertable)

        ' Counting distinct master ids keeps a joined table with several rows per master record
        ' from inflating the count.
        If calculationType = "count" Then
            selectid &= _
            String.Format("count(distinct {0}.id) as calcudata", mastertable)
        Else
            ' For the other types the calcutype text itself is written as the aggregate function
            ' in front of the field.
            selectid += drparam("calcutype") + AddBracket(calcufield) + " as calcudata"
            ' An average rolled up over sub-levels needs each item's sum and count.
            If calculationType = "avg" Then selectid &= ",sum" & AddBracket(calcufield) & " as calcusum,count" & AddBracket(calcufield) & " as calcucount"
            ' The part before the dot is the field's table; myjoinlist, which starts with the
            ' master table, ensures each table is joined only once.
            Dim s As String = Split(calcufield, ".")(0)
            If myjoinlist.IndexOf(s) = -1 Then
                sql &= myusingjoin & AddSpace(s) & String.Format("on {0}.id={1}.pid ", mastertable, s)
                If Not isnothistory Then
                    sql &= String.Format("and {0}.status={1}", s, 1)
                End If
                myjoinlist.Add(s)
            End If
        End If

        ' With no group field this is an empty string and no join is added.
        Dim tmpstr As String = Split(groupfield, ".")(0)
        If tmpstr <> "" AndAlso myjoinlist.IndexOf(tmpstr) = -1 Then
            sql &= myusingjoin & AddSpace(tmpstr) & String.Format("on {0}.id={1}.pid ", mastertable, tmpstr)
            If Not isnothistory Then
                sql &= String.Format("and {0}.status={1}", tmpstr, 1)
            End If
            myjoinlist.Add(tmpstr)
        End If
        '获取统计条件
        tmpstr = drparam("where")
        ' Without conditions the query ends here, with no WHERE clause.
        If tmpstr.Equals("") Then
            Return selectid & " FROM " & sql & sqlgroup
        End If

        ' The conditions are read as XML into a DataSet; each "condition" row holds brackets,
        ' field, operator, value and the word combining it with the next row.
        Dim sr As System.IO.StringReader = New System.io.StringReader(tmpstr)
        Dim ds As New DataSet
        ds.ReadXml(sr)
        sr.Close()
        Dim dtcondition As DataTable = ds.Tables("condition")
        Dim dr As DataRow
        Dim s1 As String
        Dim table As String
        For Each dr In dtcondition.Rows
            ' With a join field set, the condition is tested against codeitem in a subquery, and
            ' the join field must be one of the ids it returns.
            If mBase.GetText(dr("joinfield")) <> "" Then
                table = Split(dr("joinfield"), ".")(0)
                s1 += AddSpace( _
                dr("lbracket")) + mBase.GetText(dr("joinfield")) + " in " + _
                AddBracket("select id from codeitem where" + AddSpace(dr("fname")) + dr("operand") + dr("val")) + _
                dr("rbracket") + AddSpace(dr("combine"))
            Else
                table = Split(dr("fname"), ".")(0)
                s1 += AddSpace(dr("lbracket")) + dr("fname") + dr("operand") + dr("val")
                s1 += dr("rbracket") + AddSpace(dr("combine"))
            End If

            ' A condition on a table not yet joined adds its join here, with the same status
            ' filter as the others.
            If myjoinlist.indexof(table) = -1 Then
                sql &= myusingjoin & table & " on " & _
                mastertable & ".id=" & table & ".pid "
                If Not isnothistory Then
                    sql &= String.Format("and {0}.status={1}", table, 1)
                End If
                myjoinlist.Add(table)
            End If
        Next

        If s1 = "" Then
        Else
            ' The last four characters are cut so that the final condition's trailing combine text
            ' does not end the clause.
            s1 = vbCrLf & " WHERE " & Microsoft.VisualBasic.Left(s1, Len(s1) - 4)
        End If
        Return selectid & vbCrLf & " FROM " & sql & s1 & sqlgroup
    End Function

    ''' <summary>
    ''' Set by GetSql_Simple and read by the constructor's roll-up, so it holds the aggregate type
    ''' of the last query built.
    ''' </summary>
    Private calculationType As String
End Class
