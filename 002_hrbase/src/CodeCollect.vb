' Loads the code-collection table through stored procedures set up in the constructor and keeps it
' in one DataTable for binding through GetDv. Update writes edits back only when the table has
' changes and CheckDataTableError reports nothing. ReloadCollect refills that same table. The
' combo helpers store their backing data in each combo's Tag, so a selected item index can be
' mapped back to its source row. GetMaxID gives out decreasing numbers that are unique within this
' instance.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

Public Class CodeCollect
    Private dt As DataTable
    Private da As SqlDataAdapter
    Private m_MaxID As Integer = 0
    Public Sub AddFieldType2Combo(ByRef cb As ComboBox)

        Dim dvFieldType As DataView = cBase.dv_FieldType(False)

        With cb
            .Items.Clear()
            Dim i As Integer
            For i = 0 To dvFieldType.Count - 1
                .Items.Add(dvFieldType(i)("typecname"))
            Next

        End With
        ' Items were added in view order, so combo index i matches row i of the DataView kept in
        ' Tag.
        cb.Tag = dvFieldType
    End Sub
    Public Sub AddUnusedColumn2Combo(ByRef cbcode As ComboBox, ByVal pid As Integer)
        Dim ds As DataSet = SqlHelper.ExecuteDataset(ConnectionString, CommandType.StoredProcedure, "b_unusedcolumns", New SqlParameter("@pid", pid))
        Dim dt As DataTable = ds.Tables(0)
        Dim dr As DataRow
        With cbcode
            .Items.Clear()
            For Each dr In dt.Rows
                .Items.Add(dr("code"))
            Next

        End With
        ' Tag keeps the result table, so combo index i matches row i of the stored procedure's
        ' result.
        cbcode.Tag = dt
    End Sub
    ''' <summary>
    ''' Each read decrements the counter: the first call returns -1 and the next -2, so reading the
    ''' property twice uses up two numbers.
    ''' </summary>
    Public ReadOnly Property GetMaxID() As Integer
        Get
            m_MaxID -= 1
            Return m_MaxID
        End Get
    End Property

    ''' <summary>
    ''' All four commands share one connection, which the adapter opens and closes around each Fill
    ''' or Update. Only the select takes no parameters.
    ''' </summary>
    Private Function GetCollect_TableDataAdapter()
        Dim da As New SqlDataAdapter

        Dim sqlConn As New SqlConnection(ConnectionString)

        da.SelectCommand = New SqlCommand("b_codecollect_selectall", sqlConn)
        da.SelectCommand.CommandType = CommandType.StoredProcedure

        da.InsertCommand = New SqlCommand("b_codecollect_insert", sqlConn)
        FillCommandParameter(da.InsertCommand)

        da.UpdateCommand = New SqlCommand("b_codecollect_update", sqlConn)
        FillCommandParameter(da.UpdateCommand)

        da.DeleteCommand = New SqlCommand("b_codecollect_delete", sqlConn)
        FillCommandParameter(da.DeleteCommand)

        Return da
    End Function

    Public Function Update() As Boolean

        Dim bResult As Boolean = False
        ' GetChanges returns Nothing when no row is added, modified or deleted.
        If dt.GetChanges Is Nothing Then
            MsgBox("数据未做任何改变！")
            Return bResult
        End If


        Dim strErrMsg As String = CheckDataTableError(dt, "id", "code", "name")
        If strErrMsg <> "" Then
            MsgBox(strErrMsg)
            Return bResult
        End If

        Try
            ' A zero row count counts as a failure. An exception is shown in a message box and the
            ' method returns False.
            If da.Update(dt) = 0 Then
                MsgBox("保存失败，请检查输入！", MsgBoxStyle.Critical)
                Return False
            Else
                dt.AcceptChanges()
                bResult = True

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
        Return bResult

    End Function
    ReadOnly Property GetDv() As DataView
        Get
            Return dt.DefaultView
        End Get
    End Property

    Public Sub New()
        dt = New DataTable
        da = GetCollect_TableDataAdapter()

        da.Fill(dt)

    End Sub

    Public Sub ReloadCollect()
        ' Clearing first keeps Fill from adding the fetched rows beside the old ones. Any unsaved
        ' edits are lost.
        dt.Clear()
        da.Fill(dt)
    End Sub
End Class
