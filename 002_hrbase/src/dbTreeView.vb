' A TreeView bound to a DataView through a CurrencyManager. Each node is a myTreeNode whose Value
' matches a row's key and whose CPtr flag marks that it can hold child nodes. Rows and nodes are
' matched with DataView.Find on the view's sort key, which defaults to id. The Get helpers read
' the configured value, display, parent-id and CPtr columns from a row or a view position.
' Building the tree is left to overrides of UpdateTreeView and AddNode. With AllowEdit on, the
' node held in oldNode has its text refreshed from its row when the position changes, before
' selection moves and when focus leaves.
Imports System.Windows.Forms
Imports System.Data

Public Class dbTreeView
    Inherits System.Windows.Forms.TreeView
    Public Event AfterPositionChanged As EventHandler
    ''' <summary>
    ''' Position manager for mParentView, obtained from BindingContext in the DataSource setter. It
    ''' is Nothing until then, so members that use it fail before a data source is set.
    ''' </summary>
    Protected WithEvents cm As CurrencyManager
    ''' <summary>
    ''' UpdateOldNodeText rewrites this node's text from its row. While it is Nothing, no refresh
    ''' happens.
    ''' </summary>
    Protected oldNode As myTreeNode
    Private m_AllowEdit As Boolean
    Protected mChildView As DataView
    Private mValueMember As String
    ''' <summary>
    ''' Display column names, split from the semicolon-separated DisplayMember string.
    ''' </summary>
    Private mDisplayMember() As String
    Private mRootText As String
    Private mHasChild As Boolean
    Private mParentView As DataView '作为数据源的数据视图
    Private mPidMember As String
    ''' <summary>
    ''' GetCPtr reads this column as a Boolean. FindNodeByValue descends only into nodes whose CPtr
    ''' is True.
    ''' </summary>
    Private mCPtrMember As String

    Protected Function GetDataView() As DataView
        Return CType(cm.List, DataView)
    End Function

    Protected Function GetDataTable() As DataTable
        Return CType(cm.List, DataView).Table
    End Function

    Public Function GetValue(ByVal pos As Integer) As Object
        Return GetValue(CType(cm.List, DataView).Item(pos).Row)
    End Function

    Public Function GetValue(ByVal r As DataRow) As Object
        Return r.Item(mValueMember)
    End Function

    ''' <summary>
    ''' Joins the display columns with single spaces, e.g. DisplayMember "code;name" on a row
    ''' holding 01 and Sales yields "01 Sales".
    ''' </summary>
    Public Function GetDisplay(ByVal r As DataRow) As Object
        Dim t As String = ""
        For i As Integer = 0 To mDisplayMember.Length - 1
            t = t & IIf(i > 0, " ", "") & r.Item(mDisplayMember(i))
        Next
        Return t
    End Function

    Public Function GetDisplay(ByVal pos As Integer) As Object
        ' GetPosition returns -1 for a key not in the view, so an unmatched node yields Nothing
        ' instead of an index error.
        If pos = -1 Then
            Return Nothing
        Else
            Return GetDisplay(CType(cm.List, DataView).Item(pos).Row)
        End If
    End Function

    Public Function GetPid(ByVal pos As Integer) As Object
        Return GetPid(CType(cm.List, DataView).Item(pos).Row)
    End Function

    Public Function GetCPtr(ByVal pos As Integer) As Boolean
        Return GetCPtr(CType(cm.List, DataView).Item(pos).Row)
    End Function

    Public Function GetPid(ByVal r As DataRow) As Object
        Return r.Item(mPidMember)
    End Function

    Public Function GetCPtr(ByVal r As DataRow) As Boolean
        Return CBool(r.Item(mCPtrMember))
    End Function

    ''' <summary>
    ''' Find searches the view's sort key, so an unsorted view is first sorted on "id". If another
    ''' sort is already set, n.Value must match that key instead. Returns -1 when no row matches.
    ''' Setting Sort reorders the view, which moves the rows behind cm's positions.
    ''' </summary>
    Public Function GetPosition(ByVal n As myTreeNode) As Integer
        Dim dv As DataView = CType(cm.List, DataView)
        If dv.Sort = "" Then dv.Sort = "id"
        Return dv.Find(n.Value)
    End Function

    ''' <summary>
    ''' Same lookup, keyed by the row's ValueMember column, which therefore has to hold the sort
    ''' key's values.
    ''' </summary>
    Public Function GetPosition(ByVal r As DataRow) As Integer
        Dim dv As DataView = CType(cm.List, DataView)
        If dv.Sort = "" Then dv.Sort = "id"
        Return dv.Find(r.Item(ValueMember))
    End Function

    Private Sub SetImageList()
        ImageList = mainImageList
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reports whether an ImageList is attached. Setting True attaches mainImageList; setting False
    ''' detaches it.
    ''' </summary>
    Public Property HasImage() As Boolean
        Get
            Return (Not ImageList Is Nothing)
        End Get
        Set(ByVal Value As Boolean)
            If (Not Value) Then
                ImageList = Nothing
            Else
                SetImageList()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Moves the manager to the selected node's row, so other controls bound to the same view
    ''' follow along, then returns that row. Returns Nothing when no node is selected.
    ''' </summary>
    Public ReadOnly Property currDataRow() As DataRow
        Get
            If SelectedNode Is Nothing Then Return Nothing
            Dim n As myTreeNode = CType(SelectedNode, myTreeNode)
            If GetPosition(n) <> cm.Position Then cm.Position = GetPosition(n)
            Return CType(cm.Current, DataRowView).Row
        End Get
    End Property

    ''' <summary>
    ''' Commits any pending edit before adding, then returns the new row through Current. That row
    ''' stays in edit until the manager's current edit is ended.
    ''' </summary>
    Public Function AddNewRow() As DataRow
        cm.EndCurrentEdit()
        cm.AddNew()
        Return CType(cm.Current, DataRowView).Row
    End Function

    ''' <summary>
    ''' The position is shown one-based: position 0 of 12 rows reads "当前记录1,共有12条记录".
    ''' </summary>
    Public Function LocationInfo() As String
        Return "当前记录" & (cm.Position + 1).ToString & ",共有" & cm.Count.ToString & "条记录"
    End Function

    Public Property AllowEdit() As Boolean
        Get
            Return m_AllowEdit
        End Get
        Set(ByVal Value As Boolean)
            m_AllowEdit = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Data")> _
    Public Property PidMember() As String
        Get
            Return mPidMember
        End Get
        Set(ByVal Value As String)
            mPidMember = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Data")> _
    Public Property CPtrMember() As String
        Get
            Return mCPtrMember
        End Get
        Set(ByVal Value As String)
            mCPtrMember = Value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Data")> _
    Public Property ValueMember() As String
        Get
            Return mValueMember
        End Get
        Set(ByVal Value As String)
            Me.mValueMember = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored split on ";" and joined again on read, so "code;name" comes back unchanged. A value
    ''' with no semicolon gives one column.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Data")> _
    Public Property DisplayMember() As String
        Get
            Return Join(mDisplayMember, ";")
        End Get
        Set(ByVal Value As String)
            mDisplayMember = Split(Value, ";")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Data")> _
    Public Overloads Property DataSource(Optional ByVal FillNow As Boolean = True) As Object
        Get
            Return mParentView
        End Get
        Set(ByVal Value As Object)
            ' Nothing is ignored and the previous binding stays in place. Any other value that is
            ' not a DataView fails the cast below.
            If Value Is Nothing Then Exit Property
            ' The manager of an earlier view no longer moves this tree.
            If cm IsNot Nothing Then RemoveHandler cm.PositionChanged, AddressOf cm_PositionChanged
            mParentView = CType(Value, DataView)
            ' BindingContext hands out one manager per view, so controls on the same form bound to
            ' the same view share its position.
            cm = CType(BindingContext(mParentView), CurrencyManager)
            ' The tree is filled before the handler is attached, so position changes made while
            ' filling do not raise AfterPositionChanged.
            If FillNow Then     '在设置数据源时，就输出到控件上。
                UpdateTreeView()
            End If
            ' Removing before adding keeps a single subscription when the same view, and so the
            ' same manager, is assigned again.
            RemoveHandler cm.PositionChanged, AddressOf cm_PositionChanged
            AddHandler cm.PositionChanged, AddressOf cm_PositionChanged
        End Set
    End Property

    ''' <summary>
    ''' Scans NodesToSearch in order, comparing each node's Value. With CheckChild, a node whose
    ''' CPtr is True also has its direct children searched. The recursive call uses the default
    ''' False, so grandchildren are not reached.
    ''' </summary>
    Protected Overridable Function FindNodeByValue(ByVal value As Integer, ByVal NodesToSearch As System.Windows.Forms.TreeNodeCollection, Optional ByVal CheckChild As Boolean = False) As System.Windows.Forms.TreeNode
        Dim i As Integer = 0
        While i < NodesToSearch.Count
            Dim tmpNode As System.Windows.Forms.TreeNode = NodesToSearch.Item(i)
            i += 1
            Dim n As myTreeNode = CType(tmpNode, myTreeNode)
            If n.Value = value Then
                Return tmpNode
            ElseIf n.CPtr Then  '叶子节点之下不会有子节点
                If CheckChild Then  '在数据集中，同父的子节点总是排在一起的。为了提高效率，可设置
                    '只有在同一个父节点中搜索。
                    tmpNode = FindNodeByValue(value, tmpNode.Nodes)
                    If Not tmpNode Is Nothing Then
                        Return tmpNode
                    End If
                End If
            End If
        End While

        Return Nothing
    End Function

    Public Property rootText() As String
        Get
            Return mRootText
        End Get
        Set(ByVal Value As String)
            mRootText = Value
        End Set
    End Property

    Public Property HasChild() As Boolean
        Get
            Return mHasChild
        End Get
        Set(ByVal Value As Boolean)
            mHasChild = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty hook where derived trees build their nodes. The DataSource setter calls it when
    ''' filling, and F5 calls it too.
    ''' </summary>
    Public Overridable Sub UpdateTreeView()
    End Sub

    ''' <summary>
    ''' The columns and root settings are assigned before the data source, because filling may read
    ''' them.
    ''' </summary>
    Public Sub Init(ByVal dispmember As String, ByVal valuemember As String, ByVal datasource As DataView, Optional ByVal rootText As String = "", Optional ByVal hasChild As Boolean = False, Optional ByVal fillNow As Boolean = True)
        Me.ValueMember = valuemember
        Me.DisplayMember = dispmember
        Me.rootText = rootText
        Me.HasChild = hasChild
        Me.DataSource(fillNow) = datasource
    End Sub

    ''' <summary>
    ''' Attached by the DataSource setter. The event is raised with no arguments.
    ''' </summary>
    Public Sub cm_PositionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateOldNodeText()
        RaiseEvent AfterPositionChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Rewrites the tracked node's text from its row, so edits made through other bound controls
    ''' show in the tree.
    ''' </summary>
    Private Sub UpdateOldNodeText()
        If AllowEdit AndAlso Not oldNode Is Nothing Then
            oldNode.Text = CStr(GetDisplay(GetPosition(oldNode)))
        End If
    End Sub

    ''' <summary>
    ''' Empty hook for derived trees; here it returns Nothing.
    ''' </summary>
    Public Overridable Function AddNode(ByVal pnode As TreeNode, Optional ByVal selectit As Boolean = True) As TreeNode
    End Function

    ''' <summary>
    ''' F5 rebuilds the tree, but only while some node is selected.
    ''' </summary>
    Private Sub dbTreeView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If SelectedNode Is Nothing Then Exit Sub
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F5
                UpdateTreeView()
        End Select
    End Sub

    ''' <summary>
    ''' Works depth first: a child that has its own nodes is handled recursively before its row is
    ''' cleared, and p's row is cleared last. Every node needs a matching row, because a -1 position
    ''' makes dv.Item fail.
    ''' </summary>
    Private Sub ClearChildrenErrors(ByVal dv As DataView, ByVal p As myTreeNode)
        If Not p.IsExpanded Then p.Expand()
        Dim n As myTreeNode
        For Each n In p.Nodes
            If n.Nodes.Count > 0 Then
                ClearChildrenErrors(dv, n)
            End If
            dv.Item(GetPosition(n)).Row.ClearErrors() '删除叶子节点时。
        Next
        dv.Item(GetPosition(p)).Row.ClearErrors()
    End Sub

    ''' <summary>
    ''' Clears row errors across the whole subtree, then removes only p's row through the manager.
    ''' After that, p and its child nodes leave the tree. A top-level node has no Parent, so it is
    ''' removed from Nodes.
    ''' </summary>
    Public Sub DeleteNode(ByVal p As myTreeNode)
        Dim dv As DataView = CType(cm.List, DataView)
        ClearChildrenErrors(dv, p)
        cm.RemoveAt(GetPosition(p))
        If p.Parent Is Nothing Then
            Nodes.Remove(p)
        Else
            p.Parent.Nodes.Remove(p)
        End If
    End Sub

    ''' <summary>
    ''' Runs before the selection moves, so the node being left gets its text refreshed.
    ''' </summary>
    Private Sub dbTreeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles MyBase.BeforeSelect
        UpdateOldNodeText()
    End Sub

    Private Sub dbTreeView_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        UpdateOldNodeText()
    End Sub
End Class
