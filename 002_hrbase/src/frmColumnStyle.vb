' Lets the user pick which DataGrid columns are visible, using a tree with one node per table
' style and child nodes for its columns. SetDataGrid must run first, since it builds the tree and
' keeps the grid's table styles for the OK handler. Columns are hidden by setting their width to
' 0.
Partial Public Class frmColumnStyle
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Set by SetDataGrid; btnOk_Click looks table and column styles up here by the mapping names
    ''' stored in node tags.
    ''' </summary>
    Dim tscollect As GridTableStylesCollection
    Public Sub SetDataGrid(ByVal dg As DataGrid, ByVal currtbl As String, Optional ByVal showall As Boolean = True)

        Dim colstyle As DataGridColumnStyle
        tv.Nodes.Clear()
        Dim tnode As TreeNode
        Dim colnode As TreeNode
        tscollect = dg.TableStyles
        Dim ts As DataGridTableStyle
        For Each ts In tscollect
            tnode = tv.Nodes.Add(GetStructItemName(ts.MappingName, "fcname"))
            tnode.Tag = ts.MappingName
            tnode.Checked = True

            For Each colstyle In ts.GridColumnStyles
                ' The id and status columns get no node, so the OK handler never changes their
                ' width.
                If colstyle.MappingName = "id" Or colstyle.MappingName = "status" Then Continue For
                colnode = tnode.Nodes.Add(colstyle.HeaderText)
                colnode.Tag = colstyle.MappingName
                colnode.Checked = colstyle.Width > 0
            Next

            ' Expands the table whose mapping name begins currtbl, e.g. currtbl "emp_2" expands
            ' table "emp".
            If currtbl.StartsWith(ts.MappingName) Then
                tnode.Expand()
            End If

        Next

    End Sub

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim tnode As TreeNode
        Dim tstyle As DataGridTableStyle
        Dim colnode As TreeNode
        Dim colstyle As DataGridColumnStyle
        For Each tnode In tv.Nodes
            tstyle = tscollect.Item(tnode.Tag.ToString)
            For Each colnode In tnode.Nodes
                colstyle = tstyle.GridColumnStyles.Item(colnode.Tag.ToString)
                If colnode.Checked Then
                    ' A column that is already visible keeps its width; a hidden one comes back at
                    ' 80.
                    If (colstyle.Width = 0) Then colstyle.Width = 80
                Else
                    colstyle.Width = 0
                End If
            Next
        Next
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
