''' <summary>
''' Helpers for DataTables. The CheckDataTableError overloads gather the rows reported by GetErrors
''' and build a message listing one, two or three chosen field values per row. An empty result means
''' no readable row carried an error. SetColumnsProperty configures each column's default,
''' nullability and uniqueness from metadata looked up by column name, with fixed handling for a few
''' special column names.
''' </summary>
Friend Module mdlDataTable
    Public Function CheckDataTableError(ByVal dt As DataTable, ByVal fld1 As String) As String
        Dim dr() As DataRow = dt.GetErrors  '有没有错误
        Dim dr1 As DataRow
        Dim serr As String

        If dr.Length > 0 Then
            For Each dr1 In dr
                ' Deleted and detached rows are skipped, since reading a deleted row's current
                ' values throws. If only such rows have errors, the result is "".
                If (dr1.RowState <> DataRowState.Deleted) AndAlso (dr1.RowState <> DataRowState.Detached) Then
                    ''有错误，那么取得数据，返回错误信息
                    serr = serr & dr1(fld1).ToString & vbCrLf
                End If
            Next
            ' serr starts as Nothing, and in VB Nothing <> "" is False, so no message is built
            ' when nothing was appended.
            If serr <> "" Then
                Return "以下数据有录入错误，请检查！" & vbCrLf & serr
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Values are tab-separated, so each line looks like "A01&lt;tab&gt;x".
    ''' </summary>
    Public Function CheckDataTableError(ByVal dt As DataTable, ByVal fld1 As String, ByVal fld2 As String) As String
        Dim dr() As DataRow = dt.GetErrors  '有没有错误
        Dim dr1 As DataRow
        Dim serr As String

        If dr.Length > 0 Then
            For Each dr1 In dr
                If (dr1.RowState <> DataRowState.Deleted) AndAlso (dr1.RowState <> DataRowState.Detached) Then
                    ''有错误，那么取得数据，返回错误信息
                    serr = serr & dr1(fld1).ToString & vbTab & dr1(fld2).ToString & vbCrLf
                End If
            Next
            If serr <> "" Then
                Return "以下数据有录入错误，请检查！" & vbCrLf & serr
            End If
        End If
        Return ""
    End Function


    ''' <summary>
    ''' Same as the two-field version, with a third tab-separated value per line.
    ''' </summary>
    Public Function CheckDataTableError(ByVal dt As DataTable, ByVal fld1 As String, ByVal fld2 As String, ByVal fld3 As String) As String
        Dim dr() As DataRow = dt.GetErrors  '有没有错误
        Dim dr1 As DataRow
        Dim serr As String

        If dr.Length > 0 Then
            For Each dr1 In dr
                If (dr1.RowState <> DataRowState.Deleted) AndAlso (dr1.RowState <> DataRowState.Detached) Then
                    ''有错误，那么取得数据，返回错误信息
                    serr = serr & dr1(fld1).ToString & vbTab & dr1(fld2).ToString & vbTab & dr1(fld3).ToString & vbCrLf
                End If
            Next
            If serr <> "" Then
                Return "以下数据有录入错误，请检查！" & vbCrLf & serr
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Sets defaults, nullability and uniqueness for each column from field metadata. id and pid
    ''' get nothing.
    ''' </summary>
    Public Sub SetColumnsProperty(ByRef dt As DataTable)
        ' Any failing lookup or property set, such as setting Unique on a column that already
        ' holds duplicates, is skipped and the loop moves on. A column can therefore end up only
        ' partly configured.
        On Error Resume Next
        Dim di As DataColumn
        Dim dname, defaultvalue As String
        Dim funique As Boolean

        For Each di In dt.Columns
            dname = di.ColumnName
            If dname.EndsWith("_DISP") Then
                di.ReadOnly = False  '必须是可写的，才能是它的值不保存进入数据库
                di.AllowDBNull = True
            ElseIf dname = "id" Then
            ElseIf dname = "pid" Then
                '由于当表加载的时候，要用到父表进行装载，因此需要取消readonly

            ElseIf dname = "status" Then
                ' New rows get status 1 unless the caller sets another value.
                di.DefaultValue = 1
            Else
                ' Lets the UI process messages between metadata lookups. Other event handlers may
                ' therefore run while the loop is in progress.
                Application.DoEvents()
                defaultvalue = GetText(GetStructItemData(dname, "defaultval"))
                ' An empty metadata default leaves any existing DefaultValue unchanged.
                If defaultvalue <> "" Then
                    di.DefaultValue = defaultvalue
                End If
                di.AllowDBNull = GetBit(GetStructItemData(dname, "nullable"))
                funique = GetBit(GetStructItemData(dname, "funique"))
                ' Uniqueness is only ever switched on here, never off.
                If funique Then
                    di.Unique = True
                End If
            End If
        Next
    End Sub

End Module
