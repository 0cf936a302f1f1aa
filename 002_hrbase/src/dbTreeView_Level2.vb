''' <summary>
''' Builds a fixed-depth tree from the bound table in one of two modes, chosen by IsCondition each
''' time UpdateTreeView runs. Top rows are those whose pid equals PIDValue, placed under an optional
''' text root. Unless Level is 1, each top node then gets the rows whose pid is its Value, and the
''' code-collect mode at Level 3 adds one more layer. Both fills clear and rebuild the whole tree
''' between BeginUpdate and EndUpdate. Selecting a node moves the currency manager to that node's
''' row, and AddNode appends a node for the row at the current position.
''' </summary>
Public Class dbTreeView_Level2
    Inherits dbTreeView

    ''' <summary>
    ''' Depth to build: 1 shows only the top rows and any other value adds their children. Only the
    ''' code-collect fill treats 3 as a request for grandchildren.
    ''' </summary>
    Private mlevel As Integer = 2
    Property Level() As Integer
        Get
            Return mlevel
        End Get
        Set(ByVal Value As Integer)
            mlevel = Value
        End Set
    End Property

    ''' <summary>
    ''' The pid value that selects the top rows; with the default -1 the filter becomes "pid=-1".
    ''' </summary>
    Private mPIDValue As Integer = -1
    Property PIDValue() As Integer
        Get
            Return mPIDValue
        End Get
        Set(ByVal Value As Integer)
            mPIDValue = Value
        End Set
    End Property

    Private Sub dbTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MyBase.AfterSelect
        ' Keeps the bound position on the row of the selected node, so anything bound to the same
        ' manager follows the tree.
        cm.Position = GetPosition(CType(e.Node, myTreeNode))
        If AllowEdit Then
            oldNode = CType(e.Node, myTreeNode)
        End If
    End Sub

    Private Sub FillTree_CodeCollect()
        Dim k As Integer
        Dim parentnode As TreeNodeCollection

        ' BeginUpdate and EndUpdate bracket the rebuild so the control repaints once instead of
        ' after every added node.
        BeginUpdate()
        CollapseAll()
        If Not SelectedNode Is Nothing Then
            SelectedNode = Nothing
        End If
        Nodes.Clear()

        'set rootNode
        Dim r As myTreeNode
        ' A blank or whitespace rootText puts the rows directly at the top level; otherwise they
        ' hang under one text root. parentnode points at whichever collection received them.
        If rootText.Trim <> String.Empty Then
            r = New myTreeNode
            r.Text = rootText
            r.ImageIndex = NodeImageIndex.Collect
            r.SelectedImageIndex = NodeImageIndex.Collect
            Nodes.Add(r)
            parentnode = r.Nodes
        Else
            parentnode = Nodes
        End If

        Dim drowfromall() As DataRow
        Dim drow As DataRow
        Dim id As Integer
        Dim drnode As myTreeNode
        Dim tmpnode As myTreeNode

        ' Example: with PIDValue 5 the filter is "pid=5", and every row with that pid becomes a
        ' top node in the order Select returns.
        drowfromall = GetDataTable().Select("pid=" & mPIDValue)
        For Each drow In drowfromall
            ' Top nodes get PID -1 and take CPtr from HasChild, not from the row.
            drnode = New myTreeNode(GetDisplay(drow), GetValue(drow), -1, HasChild, -1)
            ' Rows added and not yet saved get the new-node image, all others the collect image.
            If drow.RowState = DataRowState.Added Then
                drnode.ImageIndex = NodeImageIndex.NewNode
                drnode.SelectedImageIndex = NodeImageIndex.NewNode
            Else
                drnode.ImageIndex = NodeImageIndex.Collect
                drnode.SelectedImageIndex = NodeImageIndex.Collect
            End If
            parentnode.Add(drnode)
            drnode = Nothing
        Next

        If Level <> 1 Then
            'append child 
            For k = 0 To parentnode.Count - 1
                id = CType(parentnode(k), myTreeNode).Value
                drowfromall = GetDataTable().Select("pid=" & id)
                For Each drow In drowfromall
                    ' Second-level nodes record the parent id as PID and are marked as having no
                    ' children.
                    drnode = New myTreeNode(GetDisplay(drow), GetValue(drow), id, False, -1)
                    If drow.RowState = DataRowState.Added Then
                        drnode.ImageIndex = NodeImageIndex.NewNode
                        drnode.SelectedImageIndex = NodeImageIndex.NewNode
                    Else
                        drnode.ImageIndex = NodeImageIndex.EditNode 'class image
                        drnode.SelectedImageIndex = NodeImageIndex.EditNode
                    End If
                    parentnode(k).Nodes.Add(drnode)

                    If Level = 3 Then
                        ' The enclosing For Each already holds the second-level array, so reusing
                        ' drowfromall here does not change which rows that loop visits.
                        drowfromall = GetDataTable().Select("pid=" & drnode.Value) '3th level

                        For Each drow2 As DataRow In drowfromall
                            tmpnode = New myTreeNode(GetDisplay(drow2), GetValue(drow2), id, False, -1)
                            If drow.RowState = DataRowState.Added Then
                                tmpnode.ImageIndex = NodeImageIndex.NewNode
                                tmpnode.SelectedImageIndex = NodeImageIndex.NewNode
                            Else
                                tmpnode.ImageIndex = NodeImageIndex.EditNode
                                tmpnode.SelectedImageIndex = NodeImageIndex.EditNode
                            End If
                            drnode.Nodes.Add(tmpnode)
                            tmpnode = Nothing
                        Next
                    End If
                    drnode = Nothing
                Next
            Next
        End If

        EndUpdate()
    End Sub

    ''' <summary>
    ''' Condition fields: only rows with type below ImageBox are shown, and each node's PID holds
    ''' the row's type, not a parent id.
    ''' </summary>
    Private Sub FillTree_ConditionItem()
        Dim k As Integer
        Dim parentnode As TreeNodeCollection

        BeginUpdate()
        CollapseAll()
        If Not SelectedNode Is Nothing Then
            SelectedNode = Nothing
        End If
        Nodes.Clear()


        'set rootNode
        Dim r As myTreeNode
        If rootText.Trim <> String.Empty Then
            r = New myTreeNode
            r.Text = rootText
            r.ImageIndex = NodeImageIndex.Collect
            r.SelectedImageIndex = NodeImageIndex.Collect
            Nodes.Add(r)
            parentnode = r.Nodes
        Else
            parentnode = Nodes
        End If

        Dim drowfromall() As DataRow
        Dim drow As DataRow
        Dim id As Integer
        Dim drnode As myTreeNode

        drowfromall = GetDataTable().Select("pid=" & Me.mPIDValue.ToString)
        For Each drow In drowfromall
            ' Rows of type ImageBox or above are skipped at both levels, so a skipped top row also
            ' leaves its children out.
            If mBase.GetInt(drow("type")) < EditType.ImageBox Then
                drnode = New myTreeNode(GetDisplay(drow), GetValue(drow), mBase.GetInt(drow("type")), HasChild, -1)

                ' Only typed rows get a Tag, formed from the table name, a dot and the fname
                ' column.
                If drnode.PID > 0 Then drnode.Tag = mdlStructItem.GetStructItemTableName(CStr(drow("fname"))) & "." & drow("fname").ToString
                ' Type 0 rows get the collect image, all other types the class image.
                If mBase.GetInt(drow("type")) = EditType.None Then
                    drnode.ImageIndex = NodeImageIndex.Collect
                    drnode.SelectedImageIndex = NodeImageIndex.Collect
                Else
                    drnode.ImageIndex = NodeImageIndex.EditNode 'class image
                    drnode.SelectedImageIndex = NodeImageIndex.EditNode
                End If

                parentnode.Add(drnode)
                drnode = Nothing
            End If
        Next

        ' This uses the same test as the code-collect fill, but here Level 3 yields the same two
        ' layers as Level 2.
        If Level <> 1 Then
            'append child 

            For k = 0 To parentnode.Count - 1
                id = CType(parentnode(k), myTreeNode).Value
                drowfromall = GetDataTable().Select("pid=" & id.ToString)
                For Each drow In drowfromall
                    If mBase.GetInt(drow("type")) < EditType.ImageBox Then
                        drnode = New myTreeNode(GetDisplay(drow), GetValue(drow), mBase.GetInt(drow("type")), False, -1)

                        ' The table prefix is the parent's text up to the first space. A parent
                        ' shown as "T Title" with fname "F" gives the Tag "T.F".
                        If drnode.PID > 0 Then drnode.Tag = Split(parentnode(k).Text, " ")(0) & "." & drow("fname").ToString
                        drnode.ImageIndex = NodeImageIndex.EditNode 'class image
                        drnode.SelectedImageIndex = NodeImageIndex.EditNode
                        parentnode(k).Nodes.Add(drnode)

                        drnode = Nothing
                    End If
                Next
            Next
        End If

        EndUpdate()
    End Sub

    Private mIsCondition As Boolean
    Property IsCondition() As Boolean
        Get
            Return mIsCondition
        End Get
        Set(ByVal value As Boolean)
            mIsCondition = value
        End Set
    End Property

    ''' <summary>
    ''' Each call rebuilds the tree from scratch, so IsCondition must be set before refreshing.
    ''' </summary>
    Public Overrides Sub UpdateTreeView()
        If IsCondition Then
            FillTree_ConditionItem()
        Else
            FillTree_CodeCollect()
        End If
    End Sub

    Public Overrides Function AddNode(ByVal pnode As System.Windows.Forms.TreeNode, Optional ByVal selectit As Boolean = True) As System.Windows.Forms.TreeNode
        Dim newnode As myTreeNode
        Dim rowcurrent As Integer
        rowcurrent = cm.Position
        ' The node is built from the row at the current position, so the caller must move the
        ' position to the new row first; its PID comes from that row's pid column.
        newnode = New myTreeNode(GetDisplay(rowcurrent), GetValue(rowcurrent), GetDataView().Item(rowcurrent).Item("pid"), HasChild, -1)

        newnode.ImageIndex = NodeImageIndex.NewNode
        newnode.SelectedImageIndex = NodeImageIndex.NewNode

        ' With no parent the node goes to the top level, beside any text root rather than under
        ' it.
        If pnode Is Nothing Then
            Nodes.Add(newnode)
        Else
            If Not pnode.IsExpanded Then
                pnode.Expand()
            End If
            pnode.Nodes.Add(newnode)
        End If
        If selectit Then
            newnode.EnsureVisible()
            SelectedNode = newnode
            ' Invokes the position handler directly with Nothing for both sender and arguments, so
            ' that handler must accept them.
            cm_PositionChanged(Nothing, Nothing)
        End If
        Return newnode
    End Function

    Public Sub New()
        MyBase.New()
    End Sub
End Class
