''' <summary>
''' 选择视图：按视图类别列出当前用户可用且未停用的视图。ViewName 为空表示取消。
''' </summary>
Partial Public Class frmViewList
    Inherits System.Windows.Forms.Form

    Public ViewName As String = ""
    Public strXml As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Views are grouped by ViewTypeList category. The filter drops views whose isstop is true
        ' and keeps those that are false or NULL.
        tvViews.Init(ViewTypeList, cBase.GetDataView("views"), "name", "collect", "body", vbCrLf, True, "(isstop=false or isstop is null)")
        tvViews.ExpandAll()
    End Sub

    Private Sub Choose()
        ' Only child nodes are views. With a category root selected, or nothing selected, the form
        ' stays open and ViewName stays empty.
        If tvViews.SelectedNode Is Nothing OrElse tvViews.SelectedNode.Parent Is Nothing Then Exit Sub
        ViewName = tvViews.SelectedNode.Text
        ' The node's Tag is handed on as the chosen view's XML.
        strXml = CStr(tvViews.SelectedNode.Tag)
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Choose()
    End Sub

    Private Sub tvViews_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvViews.DoubleClick
        Choose()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub
End Class
