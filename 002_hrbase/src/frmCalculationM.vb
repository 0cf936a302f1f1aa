''' <summary>
''' A dialog that lists the statistics templates stored in the "calculations" table and either opens
''' one or saves an XML body as a new one, with the caption choosing the mode. The constructor fills
''' dt through the adapter, sorts its view by name so every Find looks up a template by name, and
''' builds the tree. Top-level nodes are treated as categories (the "collect" value) and their
''' children as templates. Callers pass the body through strXml, read strXml and CalcuTemplateName
''' after the dialog closes, or call SaveSpecialCalcuTemplate to overwrite an existing body. Saves
''' and deletes write dt back through the same adapter and rebuild the tree.
''' </summary>
Public Class frmCalculationM

    Public Sub New(ByVal issimple As Byte)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        da = mdlDataAdapter.GetDataAdapterByTableName("calculations")
        dt = New DataTable
        da.Fill(dt)
        dv = dt.DefaultView
        ' DataView.Find searches the sort key, so this sort is what makes each Find below match on
        ' the name column.
        dv.Sort = "name"

        '在 InitializeComponent() 调用之后添加任何初始化。
        simple = issimple
        ' simple must be assigned first, because the tree's filter string is built from it.
        UpdateTreeView()
    End Sub

#Region "私有变量声明"
    Dim da As SqlClient.SqlDataAdapter
    Dim dt As DataTable
    Dim dv As DataView
    Dim dr As DataRowView
    ''' <summary>
    ''' Written into the simple column of new rows and used to filter the tree.
    ''' </summary>
    Dim simple As Byte
    Private mstrXml As String
    Private mCalcuTemplateName As String
#End Region
    '显示在messagebox中
    Private Sub control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim controlname As String = CType(sender, Control).Name
        Select Case controlname
            Case "lbNameList"
                lblMessage.Text = "点右键弹出菜单，可对指定统计模板进行删除。"
            Case Else
                lblMessage.Text = ""

        End Select

    End Sub
    Private Sub UpdateTreeView()
        ' The last argument is built from simple; for example, simple = 1 gives "simple=1". This
        ' is rerun after each save or delete so the nodes match dt.
        tv.Init(CalcuTypeList, dv, "name", "collect", "", vbCrLf, True, "simple=" & simple.ToString)
    End Sub

    Private Sub frmCalculationM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged

        ' Only these three captions switch modes. Any other caption leaves the buttons as they
        ' were.
        If Me.Text = "打开统计模板" Then
            bOpen.Visible = True
            bSave.Visible = False
            bCancel.Text = "取消"
            ' Setting ReadOnly on a TextBox changes its back colour, so the colour is saved first
            ' and restored afterwards.
            Dim col As Color = txtName.BackColor
            txtName.ReadOnly = True
            txtName.BackColor = col

        ElseIf Me.Text = "保存统计模板" Or Me.Text = "统计模板另存为" Then
            bOpen.Visible = False
            bSave.Visible = True
            bCancel.Text = "关闭"
            txtName.ReadOnly = False

        End If

    End Sub

    Private Sub bSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bSave.Click

        Dim name As String = txtName.Text.Trim
        Dim collect As String
        ' Saving needs a top-level node, because its text becomes the new row's collect value.
        If tv.SelectedNode Is Nothing OrElse Not tv.SelectedNode.Parent Is Nothing Then
            MsgBox("请先在树中选择统计模板类别！")
            Exit Sub
        End If
        If name = "" Then
            MsgBox("请输入统计模板名称。")
            Exit Sub
        End If
        ' An exact name already in the view rejects the save, so template names stay unique.
        Dim idx As Integer = dv.Find(name)
        If idx <> -1 Then
            MsgBox("统计模板名称重复，请重新输入。")
            Exit Sub
        End If
        collect = tv.SelectedNode.Text
        dr = dv.AddNew
        dr.BeginEdit()
        dr("collect") = collect
        dr("name") = name
        dr("body") = mstrXml
        dr("isstop") = False
        dr("simple") = simple
        ' Recorded so CalcuTemplateName reports the template just saved.
        mCalcuTemplateName = dr("name")
        dr.EndEdit()
        da.Update(dt)
        ' Runs after Update has written the row, so dt holds no pending changes for a later
        ' Update.
        dt.AcceptChanges()
        UpdateTreeView()

    End Sub

    Private Sub bCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bCancel.Click
        ' In open mode, cancelling clears the body, so the caller reads an empty strXml.
        If bOpen.Visible Then
            dr = Nothing
            mstrXml = ""
        End If
        Me.Close()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Dim item As String
        Dim pos As Integer

        ' Deletion acts on the template node under the right click, which the menu is shown for.
        item = tv.SelectedNode.Text
        If item = "" Then Exit Sub
        If MsgBox("你确定删除统计模板" & item & "吗？", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            Exit Sub
        End If
        ' The node text is the template name; pos is -1 when no row has it.
        pos = dv.Find(item)
        If pos < 0 Then Exit Sub
        dv.Item(pos).Delete()
        da.Update(dt)
        UpdateTreeView()

    End Sub

    Private Sub bOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOpen.Click, tv.DoubleClick
        ' Only child nodes are templates, so double-clicking a category does nothing.
        If tv.SelectedNode Is Nothing OrElse tv.SelectedNode.Parent Is Nothing Then
            Exit Sub
        End If
        ' In open mode, txtName was filled with the node's text by tv_AfterSelect.
        Dim i As Integer = dv.Find(txtName.Text)
        If i < 0 Then Exit Sub
        dr = dv.Item(i)
        mstrXml = dr("body")
        mCalcuTemplateName = dr("name")
        Me.Close()
    End Sub

    Private Sub tv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click does not move the selection by itself, so the node under the cursor is
            ' selected here for mnuDelete to read.
            tv.SelectedNode = tv.GetNodeAt(New Point(e.X, e.Y))
            If Not tv.SelectedNode Is Nothing AndAlso Not tv.SelectedNode.Parent Is Nothing Then
                mnuPop.Show(tv, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If bOpen.Visible Then
            ' Selecting a category clears the name, so bOpen finds no match.
            txtName.Text = IIf(tv.SelectedNode.Parent Is Nothing, _
                                 "", tv.SelectedNode.Text)
        End If
    End Sub
#Region "自定义属性"
    Public Property strXml() As String
        Get
            Return mstrXml
        End Get
        Set(ByVal Value As String)
            mstrXml = Value
        End Set
    End Property
    Public ReadOnly Property CalcuTemplateName() As String
        Get
            Return mCalcuTemplateName
        End Get
    End Property
#End Region
#Region "自定义方法"
    ''' <summary>
    ''' Replaces the body of the template named name with strXml, so strXml must be set first. An
    ''' unknown name leaves the table unchanged.
    ''' </summary>
    Public Sub SaveSpecialCalcuTemplate(ByVal name As String)
        Dim i As Integer = dv.Find(name)
        If i < 0 Then Exit Sub
        dr = dv.Item(i)
        dr.BeginEdit()
        dr("body") = mstrXml
        dr.EndEdit()
        da.Update(dt)
        dt.AcceptChanges()
    End Sub
#End Region

    Private Sub frmCalculationM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every showing starts without a name, so a dialog closed without opening or saving gives
        ' none, not the one an earlier showing gave.
        mCalcuTemplateName = ""
    End Sub
End Class
