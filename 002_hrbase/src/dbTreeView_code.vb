''' <summary>
''' Shows the code items of one collect as a tree. Init or InitByRowFilter copies the matching rows
''' of the shared codeitem table into a private table and binds its default view, and UpdateTreeView
''' then starts from the pid=0 rows. With KeepLevel at -1 the tree loads lazily: each parent gets a
''' placeholder that BeforeExpand swaps for its rows once. Any other KeepLevel fills the tree
''' eagerly down to that depth. mIsTree, gathered while filling, decides whether lines and expand
''' signs are shown.
''' </summary>
Public Class dbTreeView_CodeItem
    Inherits dbTreeView

    ''' <summary>
    ''' -1 means no depth limit.
    ''' </summary>
    Private Const AllLevel As Integer = -1
    ''' <summary>
    ''' KeepLevel counts displayed levels: 1 shows only the top items, 2 adds their children, and so
    ''' on.
    ''' </summary>
    Private mKeepLevel As Integer = AllLevel
    Private mIsTree As Boolean

    Property KeepLevel() As Integer
        Get
            Return mKeepLevel
        End Get
        Set(ByVal Value As Integer)
            mKeepLevel = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        AllowEdit = False
    End Sub

    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles MyBase.BeforeExpand
        Dim cnode As myTreeNode = CType(e.Node, myTreeNode)
        With cnode
            ' A first child with Value NoExpandNodeValue is the placeholder added by FillTree. It
            ' is swapped for the real rows only once, so re-expanding does not reload.
            If CType(.FirstNode, myTreeNode).Value = NoExpandNodeValue Then
                .Nodes.Clear()
                ' Example: a node with Value 12 loads the rows matching PidMember & "=12", and
                ' FillTree then clears CPtr if none come back.
                FillTree(cnode, PidMember & "=" & .Value)
            End If
        End With
    End Sub

    Private Sub FillAllTreeNode(ByRef pnode As myTreeNode, ByVal filter As String)
        If pnode Is Nothing Then
            ' A Nothing parent means a fresh top-level fill.
            Nodes.Clear()
        End If

        Dim rows() As DataRow = Me.GetDataTable().Select(filter)
        Dim rowcurrent As DataRow
        Dim newnode As myTreeNode
        For Each rowcurrent In rows
            newnode = New myTreeNode(GetDisplay(rowcurrent), GetValue(rowcurrent), GetPid(rowcurrent), GetCPtr(rowcurrent), -1)
            If pnode Is Nothing Then
                Nodes.Add(newnode)
            Else
                pnode.Nodes.Add(newnode)
            End If
            If newnode.CPtr Then
                If KeepLevel = AllLevel Then
                    FillAllTreeNode(newnode, "pid=" & newnode.Value.ToString)
                Else
                    ' Depth comes from the path: a top node "A" gives 1 and its child "A\B" gives
                    ' 2, so KeepLevel 2 recurses from the top nodes only.
                    Dim plvl As Integer = UBound(Split(newnode.FullPath, PathSeparator)) + 1
                    If plvl < KeepLevel Then
                        FillAllTreeNode(newnode, "pid=" & newnode.Value.ToString)
                    End If
                End If
            End If
        Next
        ' Only KeepLevel 1 produces a flat list; any deeper setting shows tree lines even if no
        ' row has children.
        mIsTree = KeepLevel <> 1
    End Sub

    Private Sub FillTree(ByRef pnode As myTreeNode, ByVal filter As String)
        Dim rows() As DataRow = Me.GetDataTable().Select(filter)
        Dim rowcurrent As DataRow
        Dim newnode As myTreeNode
        Dim tmpnode As myTreeNode
        For Each rowcurrent In rows
            newnode = New myTreeNode(GetDisplay(rowcurrent), GetValue(rowcurrent), GetPid(rowcurrent), GetCPtr(rowcurrent), -1)
            If newnode.CPtr Then
                tmpnode = New myTreeNode
                tmpnode.Value = NoExpandNodeValue
                newnode.Nodes.Add(tmpnode)
                ' Only top-level parents switch lines on; lazy loads further down do not touch
                ' mIsTree.
                If pnode Is Nothing AndAlso mIsTree = False Then
                    mIsTree = True
                End If
            End If
            If pnode Is Nothing Then
                Nodes.Add(newnode)
            Else
                pnode.Nodes.Add(newnode)
            End If
        Next

        If Not pnode Is Nothing AndAlso pnode.Nodes.Count = 0 Then
            pnode.CPtr = False
        End If
    End Sub

    Public Overrides Sub UpdateTreeView()
        ' Reset first so the fill decides afresh whether lines are needed.
        mIsTree = False

        CollapseAll()
        Nodes.Clear()
        If KeepLevel = AllLevel Then
            ' AllLevel takes the lazy path rather than a full recursive fill.
            FillTree(Nothing, "pid=0")
        Else
            FillAllTreeNode(Nothing, "pid=0")
        End If
        ShowLines = mIsTree
        ShowPlusMinus = mIsTree
        ShowRootLines = mIsTree
    End Sub

    Private mCollectID As Integer
    Property CollectID() As Integer
        Get
            Return mCollectID
        End Get
        Set(ByVal Value As Integer)
            mCollectID = Value
        End Set
    End Property

    Public Sub Init(ByVal collid As Integer, Optional ByVal dispmember As String = "code;name", Optional ByVal forcebind As Boolean = False, Optional ByVal fillnow As Boolean = True, Optional ByVal fillall As Boolean = False)
        ' A repeat call for the collect already loaded is skipped unless forcebind is set; for
        ' example, Init(5) twice returns early the second time. A collid of 0 is ignored, and
        ' CollectID is updated only after a load.
        If CollectID > 0 AndAlso CollectID = collid Then
            If forcebind = False Then
                Exit Sub
            End If
        End If
        If collid = 0 Then Exit Sub

        Dim strFilter As String = "collectid=" & collid.ToString()
        InitByRowFilter(collid, strFilter, dispmember, forcebind, fillnow, fillall)

        CollectID = collid
    End Sub

    Public Sub InitByRowFilter(ByVal collectid As Integer, ByVal filter As String, _
                                    Optional ByVal dispmember As String = "code;name", _
                                    Optional ByVal forcebind As Boolean = False, _
                                    Optional ByVal fillnow As Boolean = True, _
                                    Optional ByVal fillall As Boolean = False)
        cBase.GetCodeItemDataRows(collectid, False)
        Dim dtCode As DataTable = cBase.GetDataTable("codeitem", False, True)
        ' Clone copies only the schema. Importing the filtered rows gives the tree its own table,
        ' so the shared codeitem table is not edited through it.
        Dim dtnew As DataTable = dtCode.Clone
        Dim rows() As DataRow
        rows = dtCode.Select(filter)
        Dim i As Integer

        For i = 0 To rows.Length - 1
            dtnew.ImportRow(rows(i))
        Next

        With Me
            .PidMember = "pid"
            .CPtrMember = "cptr"
            .DisplayMember = dispmember
            .ValueMember = "id"

            .DataSource = dtnew.DefaultView
        End With

        ' With fillall set, the tree is filled eagerly right away, down to the depth KeepLevel
        ' allows.
        If fillall Then
            FillAllTreeNode(Nothing, "pid=0")
        End If
    End Sub
End Class

''' <summary>
''' TreeNode that carries the row id in Value, the parent id or a per-mode value in PID, and in CPtr
''' whether the row has children to load.
''' </summary>
Public Class myTreeNode
    Inherits TreeNode

    Private mValue, mParentID As Object
    Private mHasChild As Boolean

    Public Property Value() As Object
        Get
            Return mValue
        End Get
        Set(ByVal Value As Object)
            mValue = Value
        End Set
    End Property
    Public Property PID() As Object
        Get
            Return mParentID
        End Get
        Set(ByVal Value As Object)
            mParentID = Value
        End Set
    End Property
    Public Property CPtr() As Boolean
        Get
            Return mHasChild
        End Get
        Set(ByVal Value As Boolean)
            mHasChild = Value
        End Set
    End Property

    Public Sub New(ByVal mtext As String, ByVal mValue As Object, ByVal mpid As Object, ByVal mcptr As Boolean, Optional ByVal pos As Integer = -1)
        Me.Value = mValue
        Me.Text = mtext
        Me.PID = mpid
        Me.CPtr = mcptr
    End Sub

    Public Sub New()
    End Sub

    Public Overrides Function Clone() As Object
        Dim newnode As myTreeNode
        ' Value, PID and CPtr are not part of the base TreeNode, so they are copied here after the
        ' base Clone.
        newnode = CType(MyBase.Clone, myTreeNode)
        With newnode
            .Value = Me.Value
            .PID = Me.PID
            .CPtr = Me.CPtr
            .SelectedImageIndex = Me.SelectedImageIndex
        End With
        Return newnode
    End Function
End Class
