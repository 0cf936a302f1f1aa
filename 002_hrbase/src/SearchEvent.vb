''' <summary>
''' Event argument types and delegate signatures for search and tree-view events. UnCheckedEventArgs
''' carries no data. QueryChildEventArgs carries the checkbox that raised the query and a DataTable
''' of IDs.
''' </summary>
Public Class UnCheckedEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' Both properties are plain holders with no checks, so either stays Nothing until a handler
''' assigns it.
''' </summary>
Public Class QueryChildEventArgs
    Inherits EventArgs
    Private m_QueryItem As System.Windows.forms.CheckBox
    Private m_IDTable As System.Data.DataTable

    Public Property IDTable() As System.Data.DataTable
        Get
            Return (m_IDTable)
        End Get
        Set(ByVal Value As System.Data.DataTable)
            m_IDTable = Value
        End Set
    End Property

    Public Property QueryItem() As System.Windows.forms.CheckBox
        Get
            Return (m_QueryItem)
        End Get
        Set(ByVal Value As System.Windows.forms.CheckBox)
            m_QueryItem = Value
        End Set
    End Property

End Class

Public Delegate Sub AffectOtherTvBoxEventHandler(ByVal sender As Object, ByVal e As AffectOtherTvBoxEventArgs)
Public Delegate Sub BoolValueChangingEventHandler(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
Public Delegate Sub ColumnBeforeEditEventHandler(ByVal sender As Object, ByVal e As ColumnBeforeEditArgs)
