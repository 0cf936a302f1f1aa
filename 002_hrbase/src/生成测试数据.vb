''' <summary>
''' Fills existing table rows with random test data and adds sample child records. generaterandvalue
''' picks a value rule from the field's edit type, reads every row's id, and issues one UPDATE per
''' row. generate_a0101 rewrites the a0101 column of a01. AddNewSubRecord inserts one child row into
''' a table for each a01 row. Values come from Rnd(), which returns numbers from 0 up to but not
''' including 1.
''' </summary>
Module 生成测试数据
    ''' <summary>
    ''' {0} is the field and {1} is the table.
    ''' </summary>
    Private Const _idlistsql As String = "select id,{0} from {1}"
    ''' <summary>
    ''' fld must be "table.field". For example, "a01.a0107" splits into table a01 and field a0107.
    ''' Edit types not listed below change nothing.
    ''' </summary>
    Public Sub generaterandvalue(ByVal fld As String, ByVal t As EditType)
        Dim cnt As Integer
        Dim rndval As Integer
        Dim tbl As String = Split(fld, ".")(0)
        fld = Split(fld, ".")(1)

        '下拉框，从代码数据中随机选择一个
        If t = EditType.TreeViewBox Then
            ' The field's collectid in structitem names the code class whose items are the allowed
            ' values.
            Dim cid As Integer = GetStructItemData(fld, "collectid")
            Dim rows() As DataRow = GetCodeItemDataRows(cid)
            '总的项目数
            cnt = rows.Length
            ' A class without code items has nothing to pick.
            If cnt = 0 Then Exit Sub
            '获取目标表的id
            Dim dst As DataTable = GetDataset(String.Format(_idlistsql, fld, tbl), CommandType.Text).Tables(0)
            Dim rndvalid As Integer
            Dim dr As DataRow
            For Each dr In dst.Rows
                '产生随机数
                rndval = Int(Rnd() * cnt + 1)
                ' rndval runs from 1 to cnt, so rndval - 1 is a valid index. With cnt 5 and Rnd
                ' 0.99, Int(5.95) gives 5, which selects rows(4).
                rndvalid = rows(rndval - 1).Item("id")
                ExecuteNonQuery(String.Format("update {0} set {1}={2} where id=" + dr("id").ToString(), tbl, fld, rndvalid), CommandType.Text)
            Next
        ElseIf t = EditType.myComboBox Then
            Dim comboitemstr As String = CStr(GetStructItemData(fld, "data"))
            ' Items are separated by CRLF. An empty list still yields one empty item, and a
            ' trailing CRLF adds an empty item that can be picked.
            Dim arr() As String = Split(comboitemstr, vbCrLf)
            '总的项目数
            cnt = arr.Length

            '获取目标表的id
            Dim dst As DataTable = GetDataset(String.Format(_idlistsql, fld, tbl), CommandType.Text).Tables(0)
            Dim rndvalstr As String
            Dim dr As DataRow
            For Each dr In dst.Rows
                '产生随机数
                rndval = Int(Rnd() * cnt + 1)
                rndvalstr = arr(rndval - 1)
                ' Single quotes are doubled so the item stays inside the SQL string literal.
                ExecuteNonQuery(String.Format("update {0} set {1}='{2}' where id=" + dr("id").ToString(), tbl, fld, rndvalstr.Replace("'", "''")), CommandType.Text)
            Next
            '日期类型。从当前日期向前推若干天
        ElseIf t = EditType.myDTPicker Then
            cnt = 8000
            ' Adding 1 to 8000 days to this start gives dates from 7999 days ago up to today.
            Dim dtarr As DateTime = Now.AddDays(-cnt)
            '获取目标表的id
            Dim dst As DataTable = GetDataset(String.Format(_idlistsql, fld, tbl), CommandType.Text).Tables(0)
            Dim rnddate As String
            Dim dr As DataRow
            For Each dr In dst.Rows
                '产生随机数
                rndval = Int(Rnd() * cnt + 1)
                rnddate = Date2String(dtarr.AddDays(rndval))
                ExecuteNonQuery(String.Format("update {0} set {1}='{2}' where id=" + dr("id").ToString(), tbl, fld, rnddate), CommandType.Text)
            Next
            '可编辑的文本
        ElseIf t = EditType.StringTextBox OrElse t = EditType.MemoTextBox Then
            Dim dst As DataTable = GetDataset(String.Format(_idlistsql, fld, tbl), CommandType.Text).Tables(0)
            Dim v As String
            Dim dr As DataRow
            For Each dr In dst.Rows
                '生成两个随机字母

                v = Chr(CInt(Int(26 * Rnd())) + 65)
                ' Int(26 * Rnd()) gives 0 to 25, and adding 65 makes "A" to "Z".
                v &= Chr(CInt(Int(26 * Rnd())) + 65)
                ExecuteNonQuery(String.Format("update {0} set {1}='{2}' where id=" + dr("id").ToString(), tbl, fld, v), CommandType.Text)
            Next
        ElseIf t = EditType.IntegerTextBox OrElse t = EditType.NumericTextBox Then
            Dim dst As DataTable = GetDataset(String.Format(_idlistsql, fld, tbl), CommandType.Text).Tables(0)
            Dim v As Integer
            Dim dr As DataRow
            For Each dr In dst.Rows
                '产生随机数
                v = Integer.MaxValue * Rnd()
                ' The product lies between 0 and just under Integer.MaxValue and is rounded on
                ' assignment. Integer and numeric fields get the same kind of value.
                ExecuteNonQuery(String.Format("update {0} set {1}={2} where id=" + dr("id").ToString(), tbl, fld, v), CommandType.Text)
            Next


        End If
    End Sub
    '生成a0101字段的数据

    Public Sub generate_a0101()
        '获取目标表的id
        Dim dst As DataTable = GetDataset("select id,a0101 from a01", CommandType.Text).Tables(0)

        Dim dr As DataRow
        Dim v As String

        ' Keeps the first character of a0101 and replaces the rest with two letters. Int(25 *
        ' Rnd() + 1) gives 1 to 25, so the letters run from "B" to "Z" and a name starting "W"
        ' becomes, for example, "WKQ".
        For Each dr In dst.Rows
            '生成两个随机字母

            v = Chr(CInt(Int((25 * Rnd()) + 1)) + 65)
            v &= Chr(CInt(Int((25 * Rnd()) + 1)) + 65)
            ExecuteNonQuery(String.Format("update a01 set a0101=left(a0101,1)+'{0}' where id=" + dr("id").ToString(), v), CommandType.Text)
        Next
    End Sub
    ''' <summary>
    ''' A "table.field" argument such as "a04.a0405" is cut down to "a04". Each new row has pid set
    ''' to an a01 id and status 1, and its other columns take their defaults or null.
    ''' </summary>
    Public Sub AddNewSubRecord(ByVal tbl As String)
        If tbl.IndexOf(".") > -1 Then tbl = Split(tbl, ".")(0)
        '获取目标表的id
        Dim dst As DataTable = GetDataset("select id,a0101 from a01", CommandType.Text).Tables(0)

        Dim dr As DataRow

        For Each dr In dst.Rows
            ExecuteNonQuery(String.Format("insert {0} (pid,status) values ({1},1)", tbl, dr("id")), CommandType.Text)
        Next
    End Sub


End Module
