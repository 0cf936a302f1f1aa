''' <summary>
''' Extends the flat list with on-demand loading. A top node with PID -1 stands for a collect:
''' expanding it loads the rows whose pid is 0 and whose collectid equals its Value, while expanding
''' any deeper node loads the rows whose pid equals its Value. Each loaded node keeps its collectid
''' in Tag, so selection can report CollectID for top and nested nodes alike. ChildView binds the
''' currency manager to the child rows, so selection and AddNode work against that view's positions.
''' The file also holds a grouping tree filled directly from a delimited list of group names.
''' </summary>
Public Class dbTreeView_V2
    Inherits dbTreeView_V1


    ''' <summary>
    ''' Collect of the last selected node; it stays -1 until something is selected.
    ''' </summary>
    Private currCollectID As Integer = -1

    Public Sub New()
        MyBase.New()
    End Sub

    <System.ComponentModel.Category("Data")> _
    Property ChildView() As DataView
        Get
            Return mChildView
        End Get
        Set(ByVal Value As DataView)
            If Not Value Is Nothing Then
                mChildView = Value
                ' The manager is replaced by the one the BindingContext holds for the new view.
                ' Removing the handler before adding it keeps a repeated assignment of the same
                ' view from subscribing twice.
                cm = Nothing
                cm = Me.BindingContext.Item(mChildView)
                RemoveHandler CType(cm, CurrencyManager).PositionChanged, AddressOf cm_PositionChanged
                AddHandler CType(cm, CurrencyManager).PositionChanged, AddressOf cm_PositionChanged
            End If
        End Set

    End Property

    Private Sub FillTree(ByRef pnode As myTreeNode, Optional ByVal filter As String = "")
        Dim rows() As DataRow = Me.GetDataTable().Select(filter)

        Dim rowcurrent As DataRow
        Dim newnode, tmpnode As myTreeNode
        For Each rowcurrent In rows
            newnode = New myTreeNode(GetDisplay(rowcurrent), GetValue(rowcurrent), GetPid(rowcurrent), GetCPtr(rowcurrent), -1)
            newnode.Tag = rowcurrent("collectid") 'record CollectID
            If rowcurrent.RowState = DataRowState.Added Then
                newnode.ImageIndex = NodeImageIndex.NewNode
                newnode.SelectedImageIndex = NodeImageIndex.NewNode
            Else
                newnode.ImageIndex = NodeImageIndex.EditNode
                newnode.SelectedImageIndex = NodeImageIndex.EditNode
            End If
            ' Nodes flagged as parents get the placeholder so they can be expanded; ExpandNode
            ' replaces it later.
            If newnode.CPtr Then
                tmpnode = New myTreeNode
                tmpnode.Value = NoExpandNodeValue
                newnode.Nodes.Add(tmpnode)
            End If
            pnode.Nodes.Add(newnode)
        Next
    End Sub

    Private Sub dbTreeView_V2_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles MyBase.BeforeExpand
        ' Children load only for expand actions.
        If e.Action = TreeViewAction.Expand Then
            ExpandNode(e.Node)
        End If
    End Sub

    Public Sub ExpandNode(ByVal node As TreeNode)
        Dim pnode As myTreeNode = CType(node, myTreeNode)
        With pnode
            If .CPtr Then
                ' Clearing drops the placeholder and any earlier children, so each expansion
                ' reloads from the table.
                .Nodes.Clear()
                If .PID = -1 Then
                    ' Example: a collect node with Value 7 yields PidMember & "=0 and collectid=
                    ' 7", which picks that collect's top items.
                    FillTree(pnode, PidMember & "=0 and collectid= " & CType(.Value, Integer).ToString)
                Else
                    FillTree(pnode, PidMember & "= " & CType(.Value, Integer).ToString)
                End If
                ' An empty result clears CPtr, so the node is not queried again.
                If .Nodes.Count = 0 Then
                    .CPtr = False
                End If
            End If
        End With
    End Sub

    Public ReadOnly Property CollectID() As Integer
        Get
            Return currCollectID
        End Get
    End Property

    Private Sub dbTreeView_V2_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MyBase.AfterSelect

        If e.Node Is Nothing Then Exit Sub

        ' Parentless nodes leave the bound position unchanged.
        If Not e.Node.Parent Is Nothing Then
            cm.Position = GetPosition(CType(e.Node, myTreeNode))
            If AllowEdit Then
                oldNode = CType(e.Node, myTreeNode)
            End If
        End If

        With CType(e.Node, myTreeNode)
            ' A collect node reports its own Value; any other node reports the collectid stored in
            ' its Tag.
            currCollectID = IIf(.PID = -1, .Value, .Tag)
        End With
    End Sub

    ''' <summary>
    ''' Changes the parent in data only. The row whose ValueMember equals the node's Value gets the
    ''' new pid, and if no row matches, drow(0) throws. The node itself is not moved in the tree.
    ''' </summary>
    Public Sub ChangePID(ByVal node As myTreeNode, ByVal pid As Integer)
        Dim drow() As DataRow = Me.GetDataTable.Select(Me.ValueMember & "=" & node.Value.ToString)
        drow(0)(Me.PidMember) = pid
        node.PID = pid
    End Sub

    Public Overrides Function AddNode(ByVal pnode As System.Windows.Forms.TreeNode, Optional ByVal selectit As Boolean = True) As System.Windows.Forms.TreeNode
        Dim newnode As myTreeNode
        Dim rowcurrent As Integer
        rowcurrent = cm.Position
        newnode = New myTreeNode(GetDisplay(rowcurrent), GetValue(rowcurrent), GetPid(rowcurrent), GetCPtr(rowcurrent), -1)
        ' Reads collectid from ChildView at the same position; the positions match because the
        ' manager is bound to that view.
        newnode.Tag = mChildView.Item(rowcurrent).Item("collectid") 'record CollectID
        newnode.ImageIndex = NodeImageIndex.NewNode
        newnode.SelectedImageIndex = NodeImageIndex.NewNode
        ' pnode must not be Nothing here, unlike in the Level2 version.
        pnode.Nodes.Add(newnode)

        If selectit Then
            newnode.EnsureVisible()
            SelectedNode = newnode
            cm_PositionChanged(Nothing, Nothing)
        End If

        ' Flags the parent so a later ExpandNode reloads its children, including the new row once
        ' it is in the table.
        CType(pnode, myTreeNode).CPtr = True
        Return newnode
    End Function
End Class

''' <summary>
''' A two-level tree without data binding: each name in a delimited list becomes a group node, and
''' the rows matching that name become its children.
''' </summary>
Public Class dbTreeView_FlatGroup
    Inherits TreeView

    Public Sub Init(ByVal ParentNodeList As String, ByVal dv As DataView, ByVal dispmember As String, ByVal pptrmember As String, Optional ByVal tagMember As String = "", Optional ByVal strSplit As String = ";", Optional ByVal hasimage As Boolean = True, Optional ByVal filter As String = "")
        Dim parentnodes() As String = Split(ParentNodeList, strSplit)
        Dim i As Integer
        Dim newnode As TreeNode
        Dim tmpnode As TreeNode
        Dim dr As DataRow
        Dim tmpfilter As String

        Nodes.Clear()

        For i = 0 To parentnodes.Length - 1
            tmpnode = New TreeNode(parentnodes(i))
            tmpnode.ImageIndex = NodeImageIndex.Collect
            tmpnode.SelectedImageIndex = NodeImageIndex.Collect
            Nodes.Add(tmpnode)

            'contruct filter
            tmpfilter = pptrmember & "='" & Replace(parentnodes(i), "'", "''") & "'"
            If filter <> "" Then tmpfilter &= " and " & filter

            For Each dr In dv.Table.Select(tmpfilter)
                newnode = New TreeNode(mBase.GetDisplay(dr, dispmember))
                newnode.ImageIndex = NodeImageIndex.NewNode
                newnode.SelectedImageIndex = NodeImageIndex.NewNode
                If tagMember <> "" Then newnode.Tag = dr(tagMember)
                tmpnode.Nodes.Add(newnode)
            Next
        Next
        If hasimage Then
            SetImageList()
        End If
    End Sub

    Public Sub Init_myTreeNode(ByVal ParentNodeList As String, ByVal dv As DataView, ByVal dispmember As String, ByVal ptrmember As String, ByVal valueMember As String, ByVal pidmember As String, ByVal tagmember As String, Optional ByVal strSplit As String = ";", Optional ByVal hasimage As Boolean = True, Optional ByVal filter As String = "")
        Dim parentnodes() As String = Split(ParentNodeList, strSplit)
        Dim i As Integer
        Dim newnode As myTreeNode
        Dim tmpnode As myTreeNode
        Dim dr As DataRow
        Dim tmpfilter As String

        Nodes.Clear()

        For i = 0 To parentnodes.Length - 1
            tmpnode = New myTreeNode
            tmpnode.Text = parentnodes(i)
            ' Group nodes carry Value 0. Child Value, PID and Tag are filled only for the column
            ' names that are given.
            tmpnode.Value = 0
            tmpnode.ImageIndex = NodeImageIndex.Collect
            tmpnode.SelectedImageIndex = NodeImageIndex.Collect
            Nodes.Add(tmpnode)

            'contruct filter
            tmpfilter = ptrmember & "='" & Replace(parentnodes(i), "'", "''") & "'"
            If filter <> "" Then tmpfilter &= " and " & filter

            For Each dr In dv.Table.Select(tmpfilter)
                newnode = New myTreeNode
                newnode.Text = mBase.GetDisplay(dr, dispmember)
                If valueMember <> "" Then newnode.Value = dr(valueMember)
                If pidmember <> "" Then newnode.PID = dr(pidmember)
                If tagmember <> "" Then newnode.Tag = dr(tagmember)
                newnode.ImageIndex = NodeImageIndex.NewNode
                newnode.SelectedImageIndex = NodeImageIndex.NewNode
                tmpnode.Nodes.Add(newnode)
            Next
        Next
        If hasimage Then
            SetImageList()
        End If
    End Sub

    Private Sub SetImageList()
        Me.ImageList = mdlImageData.mainImageList
        Me.SelectedImageIndex = IMG_WRITE
    End Sub
End Class
