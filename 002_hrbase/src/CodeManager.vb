' Loads two tables into one DataSet. "collect" holds the top-level collections (pid = -1) ordered
' by code, and "item" holds every code item. Only "item" is ever saved back, because the collect
' adapter has just a select command. GetMaxID gives out decreasing numbers: -1, then -2.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data

Public Class CodeManager


    Private ds As DataSet
    Private daCollect, daItem As SqlDataAdapter
    Private dataviewItem As DataView
    Private dvCollectStruct As DataView
    Private m_MaxID As Integer = 0
    Public ReadOnly Property GetMaxID() As Integer
        Get
            m_MaxID -= 1
            Return m_MaxID
        End Get
    End Property
    Private Function GetCodeCollectDataAdapter()
        Dim da As New SqlDataAdapter
        Dim sqlConn As New SqlConnection(ConnectionString)

        da.SelectCommand = New SqlCommand("select * from codecollect where pid=-1 ORDER BY code", sqlConn)

        Return da
    End Function

    Private Function GetCodeItemDataAdapter() As SqlDataAdapter
        Return GetDataAdapterByTableName("codeitem")
    End Function

    Public ReadOnly Property DataSet() As DataSet
        Get
            Return ds
        End Get
    End Property

    Public Sub New()
        ds = New DataSet
        daCollect = GetCodeCollectDataAdapter()
        daItem = GetCodeItemDataAdapter()

        ' Indexing TableMappings(0) assumes the adapter already has a table mapping. Without one
        ' this line throws.
        daItem.TableMappings(0).ColumnMappings.Add("pid", "pid")
        daItem.TableMappings(0).ColumnMappings.Add("cptr", "cptr")


        ' Filling with a table name creates that table in the DataSet on the first load.
        daCollect.Fill(ds, "collect")
        daItem.Fill(ds, "item")

        dataviewItem = ds.Tables("item").DefaultView


    End Sub

    Public Function Update() As Boolean

        Dim bResult As Boolean = False
        ' Update saves only the item table. Changes made to "collect" are never written.
        Dim dt As DataTable = ds.Tables("item")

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
            If daItem.Update(dt) = 0 Then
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
    Public Sub ReloadItem()
        ' Clearing before the refill stops rows from being duplicated, and unsaved item edits are
        ' discarded.
        ds.Tables("item").Clear()
        daItem.Fill(ds, "item")

    End Sub


End Class
