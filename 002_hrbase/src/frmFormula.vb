' A formula-building dialog: the constructor loads function definitions from the formulas table
' into one tree and, optionally, field items into another, and double-clicking nodes splices their
' text into the formula box at the caret. Whether the field tree is visible decides the insert
' mode: when it is shown, function text goes in at the caret; when it is hidden, the current text
' is wrapped inside the chosen function and that function's return type is kept. Every edit clears
' IsFinish and the check or OK links set it, so callers read Statement, ReturnType and IsFinish
' after the form closes.
Imports System
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.ApplicationBlocks.Data


Partial Public Class frmFormula

    Public Sub New()
        ' Shows the field tree and passes 0, which becomes the String "0" for fldsmalltype.
        Me.New(True, 0)
    End Sub
    Public Sub New(ByVal showfields As Boolean, ByVal fldsmalltype As String)
        MyBase.New()

        Me.Text = "公式设置向导"
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        Dim dv As DataView = cBase.GetDataset("select * from formulas", CommandType.Text).Tables(0).DefaultView
        tvFunction.Init_myTreeNode(FormulaTypeList, dv, "fname;body", "collect", "returntype", "", "fmemo", vbCrLf, True)
        tvStructItem.Visible = showfields
        If showfields Then
            Dim dvf As DataView = cBase.GetDataView("structitem", False)
            tvStructItem.HasImage = False
            tvStructItem.Init("fname;fcname", "id", dvf)
        Else
            ToolTip1.SetToolTip(Me.txtFormula, "请注意函数的参数。")
        End If

        ' Sets the default return type; in wrap mode a function double-click later overwrites it.
        Me.ReturnType = fldsmalltype
    End Sub

    Private mIsFinish As Boolean
    Private mReturnType As String
    Public Property IsFinish() As Boolean
        Get
            Return mIsFinish
        End Get
        Set(ByVal Value As Boolean)
            mIsFinish = Value
        End Set
    End Property
    Public Property ReturnType() As String
        Get
            Return mReturnType
        End Get
        Set(ByVal Value As String)
            mReturnType = Value
        End Set
    End Property
    Private Sub tvFunction_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFunction.AfterSelect
        If e.Node.Tag IsNot Nothing Then
            Me.Label1.Text = e.Node.Tag.ToString
        End If
    End Sub

    Private mcurrTableID As Integer = -1
    Public Property currTableID() As Integer
        Get
            ' The value is held in the tree's PIDValue, and the setter rebuilds the tree after
            ' changing it.
            Return tvStructItem.PIDValue
        End Get
        Set(ByVal value As Integer)
            tvStructItem.PIDValue = value
            tvStructItem.UpdateTreeView()
        End Set
    End Property

    Private Sub frmFormula_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub tvFunction_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFunction.DoubleClick
        With tvFunction
            ' Only nodes with a parent insert text; top-level group nodes are ignored.
            If .SelectedNode IsNot Nothing AndAlso .SelectedNode.Parent IsNot Nothing Then
                Dim stmt As String = txtFormula.Text
                Dim lng As Int32 = txtFormula.SelectionStart
                ' Uses the second space-separated word of the node text; text without a space has
                ' no second word and the index throws.
                Dim s As String = Split(.SelectedNode.Text, " ")(1)
                If tvStructItem.Visible Then
                    txtFormula.Text = stmt.Insert(lng, s)
                    ' Puts the caret one character before the end of the insert, e.g. inserting
                    ' "sum()" at 3 gives 3+5-1=7, between the parentheses.
                    txtFormula.SelectionStart = lng + Len(s) - 1
                Else
                    ' Wraps the existing text before the last character of s, e.g. "abs()" around
                    ' "x" gives "abs(x)".
                    txtFormula.Text = s.Insert(Len(s) - 1, stmt)
                    mReturnType = CStr(CType(tvFunction.SelectedNode, myTreeNode).Value)
                End If
                txtFormula.Focus()
            End If
        End With
    End Sub

    Private Sub tvStructItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvStructItem.DoubleClick
        With tvStructItem
            ' Only leaf nodes insert a field reference.
            If .SelectedNode IsNot Nothing AndAlso .SelectedNode.GetNodeCount(False) = 0 Then
                Dim stmt As String = txtFormula.Text
                Dim lng As Int32 = txtFormula.SelectionStart
                Dim s As String = Split(.SelectedNode.Text, " ")(0) & " "
                If .SelectedNode.Parent IsNot Nothing Then
                    ' A child "age Age" under "emp Staff" inserts "emp.age " and leaves the caret
                    ' after the trailing space.
                    s = Split(.SelectedNode.Parent.Text, " ")(0) & "." & s
                End If
                txtFormula.Text = stmt.Insert(lng, s)
                txtFormula.SelectionStart = lng + Len(s)
                txtFormula.Focus()
            End If
        End With
    End Sub


    Private Sub frmFormula_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Pressing on the form background passes the window handle to Drop_Win, the same call
        ' Label1 makes.
        Drop_Win(Me.Handle.ToInt32())
    End Sub

    Private Sub Label1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown
        Drop_Win(Me.Handle.ToInt32())
    End Sub

    Public Property Statement() As String
        Get
            Return Me.txtFormula.Text
        End Get
        Set(ByVal value As String)
            Me.txtFormula.Text = value
        End Set
    End Property
    Private Sub txtFormula_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormula.TextChanged
        ' Any change, including a setter or tree insert, clears IsFinish, so a check must come
        ' after the last edit.
        mIsFinish = False
    End Sub

    Private Sub linkCheck_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkCheck.LinkClicked
        mIsFinish = True
    End Sub

    Private Sub linkOk_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkOk.LinkClicked
        ' The check handler ignores its arguments, so passing Nothing is enough to set IsFinish
        ' before closing.
        linkCheck_LinkClicked(Nothing, Nothing)
        Me.Close()
    End Sub

    Private Sub linkCancel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkCancel.LinkClicked
        ' Cancel closes with IsFinish false, even if a check was done earlier.
        Me.IsFinish = False
        Me.Close()
    End Sub
End Class
