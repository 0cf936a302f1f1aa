' Lets the user save, open and delete named conditions kept in the "conditions" table, shown as a
' tree grouped by category and limited to one unit type. The form's caption picks the mode: "打开条件"
' shows Open, while "保存条件" or "条件另存为" shows Save. Before saving, the caller sets strXml; after an
' open, it reads strXml and ConditionName. Every lookup goes through the name-sorted view, and
' each change is written back through the same adapter.
Option Strict On
Imports System.Data.SqlClient
Partial Public Class frmConditionM

    Private da As SqlDataAdapter
    Private dt As DataTable
    Private dv As DataView
    Private dr As DataRowView
    Private UnitType As Integer

    Private mstrXml, mConditionName As String

    Public Sub New(ByVal unittype As Integer)
        MyBase.New()

        'Windows 窗体设计器需要该调用。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        da = mdlDataAdapter.GetDataAdapterByTableName("conditions")
        dt = New DataTable
        da.Fill(dt)
        dv = dt.DefaultView
        ' Find searches the sort key, so this sort is what lets the save, open, delete and
        ' SaveSpecialCondition lookups match by name.
        dv.Sort = "name"
        Me.UnitType = unittype
        Me.UpdateTreeView()
    End Sub

    Private Sub UpdateTreeView()
        ' The last argument is built from the unit type, so a unit type of 3 gives "unittype=3".
        tv.Init(mdlPublic.ConditionTypeList, dv, "name", "collect", "", vbCrLf, True, "unittype=" & UnitType.ToString)
    End Sub

    Private Sub control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim controlName As String = CType(sender, Control).Name

        Select Case controlName
            Case "lbNameList"
                lblMessage.Text = "点右键弹出菜单，可对指定条件进行删除。"
            Case Else
                lblMessage.Text = ""
        End Select
    End Sub

    Private Sub frmConditionM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        If Me.Text = "打开条件" Then
            Me.bOpen.Visible = True
            Me.bSave.Visible = False
            Me.bCancel.Text = "取消"

            ' A read-only TextBox normally greys its background, so the colour is saved and put
            ' back to keep the box looking unchanged.
            Dim bkcolor As Color = Me.txtName.BackColor
            Me.txtName.ReadOnly = True
            Me.txtName.BackColor = bkcolor
        ElseIf Me.Text = "保存条件" Or Me.Text = "条件另存为" Then
            Me.bOpen.Visible = False
            Me.bSave.Visible = True
            Me.bCancel.Text = "关闭"
            Me.txtName.ReadOnly = False
        End If
    End Sub

    Private Sub bSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSave.Click
        Dim txt As String = Me.txtName.Text.Trim
        ' A node with no parent is a category. Saving needs a category selected, and its text
        ' becomes the row's collect value.
        If Me.tv.SelectedNode Is Nothing OrElse Me.tv.SelectedNode.Parent IsNot Nothing Then
            MsgBox("请先在树中选择条件类别！")

        ElseIf txt = "" Then
            MsgBox("请输入条件名称。")
        ElseIf Me.dv.Find(txt) > -1 Then
            MsgBox("条件名称重复，请重新输入。")
        Else
            Dim collect As String = Me.tv.SelectedNode.Text
            ' The row is added through the view, so the sorted view used for the duplicate check
            ' sees it at once.
            Me.dr = dv.AddNew()
            Me.dr.BeginEdit()
            Me.dr("collect") = collect
            Me.dr("name") = txt
            Me.dr("body") = Me.mstrXml
            Me.dr("isstop") = False
            Me.dr("unittype") = Me.UnitType
            Me.dr.EndEdit()
            ' Update writes the new row to the database, and AcceptChanges then marks the table as
            ' matching it.
            da.Update(Me.dt)
            dt.AcceptChanges()
            ' This stores the saved name so the caller can read it from ConditionName.
            Me.mConditionName = txt
            Me.UpdateTreeView()
        End If
    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        If Me.bOpen.Visible = True Then
            Me.dr = Nothing
        End If
        Me.Close()
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        ' The condition under the right click, which the menu is shown for.
        Dim s As String = Me.tv.SelectedNode.Text
        If s <> "" Then
            If MsgBox("你确定删除条件" & s & "吗？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Dim i As Integer = Me.dv.Find(s)
                ' If the name isn't in the view, the confirmed delete does nothing.
                If i >= 0 Then
                    Me.dv.Item(i).Delete()
                    da.Update(Me.dt)
                    Me.UpdateTreeView()
                End If
            End If
        End If
    End Sub

    Private Sub bOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOpen.Click, tv.DoubleClick
        '双击时只选择一个条件
        If Me.tv.SelectedNode Is Nothing Then
        ElseIf Me.tv.SelectedNode.Parent Is Nothing Then
        Else
            ' The lookup uses the text box, which tv_AfterSelect fills in open mode. If no name
            ' matches, the form stays open.
            Dim i As Integer = Me.dv.Find(Me.txtName.Text)
            If i >= 0 Then
                Me.dr = Me.dv.Item(i)
                Me.mstrXml = CStr(dr("body"))
                Me.mConditionName = CStr(dr("name"))
                Me.Close()
            End If
        End If
    End Sub

    Private Sub tv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        If e.Button = MouseButtons.Right Then
            tv.SelectedNode = tv.GetNodeAt(New Point(e.X, e.Y))
            If Not tv.SelectedNode Is Nothing AndAlso Not tv.SelectedNode.Parent Is Nothing Then
                mnuPop.Show(tv, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        If bOpen.Visible Then
            ' Selecting a category clears the name, so Open can only match a condition node.
            txtName.Text = CStr(IIf(tv.SelectedNode.Parent Is Nothing, "", tv.SelectedNode.Text))
        End If
    End Sub

    Public Property strXml() As String
        Get
            Return mstrXml
        End Get
        Set(ByVal Value As String)
            mstrXml = Value
        End Set
    End Property

    Public ReadOnly Property ConditionName() As String
        Get
            Return mConditionName
        End Get
    End Property

    ''' <summary>
    ''' Overwrites only the body of an existing condition with the current strXml, so set strXml
    ''' first. Names that aren't found are ignored.
    ''' </summary>
    Public Sub SaveSpecialCondition(ByVal name As String)
        Dim i As Integer = Me.dv.Find(name)
        If i >= 0 Then
            Me.dr = Me.dv.Item(i)
            dr.BeginEdit()
            dr("body") = Me.mstrXml
            dr.EndEdit()
            da.Update(Me.dt)
            dt.AcceptChanges()
        End If
    End Sub

    Private Sub frmConditionM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
