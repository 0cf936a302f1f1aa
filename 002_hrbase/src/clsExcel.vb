''' <summary>
''' 导出到 Excel，或在 Excel 中显示统计图形。每个方法都在工作线程中运行，所以构造函数
''' 先把要写的标题和数据复制下来，错误也由这里自己报告。
''' </summary>
Public Class clsExcel
    ''' <summary>
    ''' A private table of what to write. WriteSheet turns its column names into the header row, and
    ''' DisplayChart replaces it with a two-column projection.
    ''' </summary>
    Private mTable As DataTable
    ''' <summary>
    ''' This is the target path, used only by Export2Excel. The DataTable constructor leaves it
    ''' Nothing.
    ''' </summary>
    Private mFileName As String

    ''' <summary>
    ''' The grid's visible columns, under their captions, in the order shown; a code field's
    ''' column shows its _DISP companion, the code's name.
    ''' </summary>
    Public Sub New(ByVal ds As DataSet, ByVal grid As DataGrid, ByVal fileName As String)
        mFileName = fileName
        mTable = New DataTable
        Dim dv As DataView = CType(grid.DataSource, DataView)
        Dim ts As DataGridTableStyle = grid.TableStyles(dv.Table.TableName)
        Dim cols As New ArrayList
        For Each cs As DataGridColumnStyle In ts.GridColumnStyles
            ' Columns of width 0 are hidden in the grid and are left out. Captions must be
            ' distinct, because Columns.Add throws on a repeated column name.
            If cs.Width > 0 Then
                cols.Add(cs)
                mTable.Columns.Add(cs.HeaderText, GetType(Object))
            End If
        Next
        ' Enumerating the DataView follows its current sort and filter, so the sheet matches the
        ' rows as they are shown.
        For Each drv As DataRowView In dv
            Dim r As DataRow = mTable.NewRow
            For i As Integer = 0 To cols.Count - 1
                ' Column i of the new table pairs with cols(i), because both were added in the
                ' same loop. Each value is read from the row through the style's MappingName.
                r(i) = drv(CType(cols(i), DataGridColumnStyle).MappingName)
            Next
            mTable.Rows.Add(r)
        Next
    End Sub

    Public Sub New(ByVal dt As DataTable)
        ' Copy takes both schema and rows, so later changes to dt do not reach the sheet.
        mTable = dt.Copy
    End Sub

    Private Function WriteSheet() As Object
        ' Late-bound COM automation: Excel must be installed, and the member calls below are
        ' resolved at run time.
        Dim xl As Object = CreateObject("Excel.Application")
        ' Excel cells are 1-based and row 1 holds the column names. Table row 0, column 0
        ' therefore lands in cell (2, 1).
        Dim ws As Object = xl.Workbooks.Add().Worksheets(1)
        For c As Integer = 0 To mTable.Columns.Count - 1
            ws.Cells(1, c + 1).Value = mTable.Columns(c).ColumnName
        Next
        For r As Integer = 0 To mTable.Rows.Count - 1
            For c As Integer = 0 To mTable.Columns.Count - 1
                ws.Cells(r + 2, c + 1).Value = mTable.Rows(r)(c)
            Next
        Next
        ' The application is returned still open, so each caller decides whether to save and quit
        ' or to show it.
        Return xl
    End Function

    Public Sub Export2Excel()
        Try
            Dim xl As Object = WriteSheet()
            ' Any COM or file error from SaveAs is caught below and shown as a message box instead
            ' of being thrown.
            xl.ActiveWorkbook.SaveAs(mFileName)
            xl.Quit()
        Catch ex As Exception
            MsgBox("导出失败：" & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Sub Export2Excel_SingleTable()
        Try
            ' The workbook stays open and unsaved, visible for the user to work with.
            WriteSheet().Visible = True
        Catch ex As Exception
            MsgBox("导出失败：" & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' The chart of a simple statistic: its sheet holds what frmCalcuResult shows, the names, then
    ''' the figures, under the grid's captions.
    ''' </summary>
    Public Sub DisplayChart()
        Try
            ' ToTable(False, ...) keeps only these two columns in this order, names first, and
            ' keeps duplicate rows.
            mTable = mTable.DefaultView.ToTable(False, "cname", "calcudata")
            mTable.Columns("cname").ColumnName = "项目"
            mTable.Columns("calcudata").ColumnName = "统计数据"
            Dim xl As Object = WriteSheet()
            xl.ActiveWorkbook.Charts.Add()
            xl.Visible = True
        Catch ex As Exception
            MsgBox("显示图形失败：" & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
