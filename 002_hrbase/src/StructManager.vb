' Loads the structitem table into a DataTable and exposes its default view for binding. Update
' writes edits back only after a change check and validation of id, fname and fcname. ReloadItem
' refills the same table. GetMaxID gives out decreasing numbers starting at -1.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data


Public Class StructManager
    Dim da As SqlDataAdapter
    Dim dt As DataTable
    Private m_MaxID As Integer = 0
    Public ReadOnly Property GetMaxID() As Integer
        Get
            m_MaxID -= 1
            Return m_MaxID
        End Get
    End Property

    Private Function GetStructItemDataAdapter() As SqlDataAdapter
        Return GetDataAdapterByTableName("structitem")
    End Function

    Public ReadOnly Property GetDataView() As DataView
        Get
            Return dt.DefaultView
        End Get
    End Property

    Public Function Update() As Boolean
        Dim bResult As Boolean = False
        If dt.GetChanges Is Nothing Then
            MsgBox("数据未做任何改变！")
            Return bResult
        End If
        Dim strErrMsg As String = CheckDataTableError(dt, "id", "fname", "fcname")
        If strErrMsg <> "" Then
            MsgBox(strErrMsg)
            Return bResult
        End If
        ' There is no Try here, so a database exception reaches the caller instead of appearing in
        ' a message box.
        If da.Update(dt) = 0 Then
            MsgBox("保存失败，请检查输入！", MsgBoxStyle.Critical)
            Return False
        Else

            dt.AcceptChanges()
            bResult = True
        End If
        Return bResult

    End Function

    Public Sub ReloadItem()
        dt.Clear()
        da.Fill(dt)

    End Sub

    Public Sub New()

        da = GetStructItemDataAdapter()
        dt = New DataTable
        da.Fill(dt)
        ' The constraint is set after the first Fill, so duplicate fname values already in the
        ' data make it throw. Later added or edited rows with a repeated fname raise a
        ' ConstraintException.
        dt.Columns("fname").Unique = True
    End Sub
End Class
