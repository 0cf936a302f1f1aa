''' <summary>
''' A drop-down picker: a text entry and a button that open a popup tree built from a DataView, and
''' the chosen row's value is written to the text entry's Tag and its display columns to its Text.
''' Rows reach the tree through DataSource, which records whether the value column is numeric or
''' text and then calls Init; Init fills either a flat list or the root level, and deeper rows load
''' on first expand through placeholder children. Sizeable must be set before the popup can open,
''' because that setter creates the panel, which SetfrmPopLocation then places in a borderless
''' topmost form below the control. A mouse click, Enter or a checkbox change goes through
''' SetTextBoxValue, and SetTextNoKeyDown keeps type-to-search from reacting while code writes the
''' text.
''' </summary>
Public Class TreeViewBox
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Raised by SetTextBoxValue before the text or Value is changed from the tree; AfterCommit
    ''' follows once the new text or Value has been written.
    ''' </summary>
    Public Event BeforeSelect As EventHandler
    Public Event AfterCommit As EventHandler
    ''' <summary>
    ''' Re-raised by txt_KeyDown with the inner text entry as sender, so handlers receive the text
    ''' entry rather than this control.
    ''' </summary>
    Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public WithEvents tv As TreeView
    Private winStyle As Integer
    Private Const GWL_EXSTYLE As Integer = (-20)
    ''' <summary>
    ''' Set by the expand and collapse handlers so that the mouse release following a plus or minus
    ''' click is not taken as picking a node.
    ''' </summary>
    Private IsClickCaret As Boolean
    ''' <summary>
    ''' Minimum height: the Resize handler keeps the control at least one pixel taller, and
    ''' BorderStyle sizes the button from it.
    ''' </summary>
    Private mHeight As Integer = 16
    Dim frmPop As Panel
    Private mTVBoxStyle As TreeViewBoxStyle
    Private mIsTree As Boolean = False
    Private mSizeable As Boolean = False    '指否可以控制大小
    Private mReadOnly As Boolean = False    '指是否只讀
    ''' <summary>
    ''' Only the first size of the popup panel; later sizes come from SetPopSize or from dragging
    ''' the corner grip.
    ''' </summary>
    Private mfrmPopSize As New Size(200, 200)  '設置可調整大小的panel初始時的大小
    ''' <summary>
    ''' Holds "int" or "str" after DataSource is set; for any other column type it stays unset, and
    ''' GetRowFilter then quotes the value as text.
    ''' </summary>
    Private ValueType As String '數據源值的數據類型 int ,str
    Private mValueMember As String          '數據源編號
    Private mDisplayMember() As String      'Treeview節點和Treeview裡面文本框內的欄位
    Private mDispInTextBoxMember() As String '指需要顯示在TextBox內的欄位
    Private mPidMember As String            '數據源中parent編號
    Private mCPtrMember As String           '數據源中CPtr
    Private mDataView As DataView               '數據源datatable
    Private mCollectID As Integer   '收藏編號
    ''' <summary>
    ''' True while code writes the text, so txt_TextChanged neither opens the popup nor searches the
    ''' tree.
    ''' </summary>
    Private SetTextNoKeyDown As Boolean
    ''' <summary>
    ''' Width and height of the bottom-right grip area in the tree; tv_MouseMove also adds them back
    ''' while dragging so the grip stays under the pointer.
    ''' </summary>
    Private Const AngleWidth As Integer = 30
    Private Const AngleHeight As Integer = 30
    ''' <summary>
    ''' Space or PageDown toggles the popup through btn_Click, which still respects OnlyRead and a
    ''' popup that hasn't been created; the key is forwarded to KeyDown subscribers in every case.
    ''' </summary>
    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt.KeyDown
        Select Case e.KeyCode
            Case Keys.Space, Keys.PageDown : btn_Click(Nothing, Nothing)
        End Select
        RaiseEvent KeyDown(sender, e)
    End Sub
    ''' <summary>
    ''' The tree is created hidden and without a parent; the Sizeable setter is what places it in
    ''' the popup panel.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        '欄位初始化
        tv = New TreeView
        With tv
            .Dock = DockStyle.Fill
            .HideSelection = False
            .AllowDrop = True
            .Visible = False
        End With
    End Sub
    <System.ComponentModel.Category("Data")> _
    Public Property PidMember() As String
        Get
            Return mPidMember
        End Get
        Set(ByVal value As String)
            mPidMember = value
        End Set
    End Property
    <System.ComponentModel.Category("Data")> _
    Public Property ValueMember() As String
        Get
            Return mValueMember
        End Get
        Set(ByVal value As String)
            mValueMember = value
        End Set
    End Property
    <System.ComponentModel.Category("Data")> _
    Public Property CPtrMember() As String
        Get
            Return mCPtrMember
        End Get
        Set(ByVal value As String)
            mCPtrMember = value
        End Set
    End Property
    <System.ComponentModel.Category("Data")> _
    Public Property DisplayMember() As String
        Get
            Return Join(mDisplayMember, ";")
        End Get
        Set(ByVal value As String)
            ' Stored as an array split on ";", so "Code;Name" yields two columns that GetDisplay
            ' joins with a space.
            mDisplayMember = Split(value, ";")
        End Set
    End Property
    <System.ComponentModel.Category("Data")> _
    Public Property DispInTextBoxMember() As String
        Get
            Return Join(mDispInTextBoxMember, ";")
        End Get
        Set(ByVal value As String)
            mDispInTextBoxMember = Split(value, ";")
        End Set
    End Property
    <System.ComponentModel.Category("Data")> _
    Public Property DataSource() As DataView
        Get
            Return mDataView
        End Get
        Set(ByVal value As DataView)
            ' A Nothing value is ignored and the previous view stays; ValueMember must already be
            ' set, because its column is looked up by name here.
            If value IsNot Nothing Then
                mDataView = value
                ' Picks how GetRowFilter writes a value: an Int64 ID column gives ID=5, a String
                ' one gives ID='5'.
                Select Case mDataView.Table.Columns(mValueMember).DataType.Name
                    Case "Int32", "Integer", "Decimal", "Int16", "Int64"
                        ValueType = "int"
                    Case "String"
                        ValueType = "str"
                End Select
                Init()
            End If
        End Set
    End Property
    Public Property Sizeable() As Boolean
        Get
            Return mSizeable
        End Get
        Set(ByVal value As Boolean)
            mSizeable = value
            ' Setting this property is what creates the popup, once. Until then frmPop is Nothing,
            ' and the button, typing and HideTreeview do nothing.
            If frmPop Is Nothing Then
                frmPop = New Panel
                With frmPop
                    .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                    .Size = mfrmPopSize
                    .Text = ""
                    .Visible = False
                End With
                ' The tree loses its own border because the FixedSingle panel around it draws one.
                tv.BorderStyle = System.Windows.Forms.BorderStyle.None
            End If
            frmPop.Controls.Add(tv)
        End Set
    End Property
    Public Property TVBoxStyle() As TreeViewBoxStyle
        Get
            Return mTVBoxStyle
        End Get
        Set(ByVal value As TreeViewBoxStyle)
            mTVBoxStyle = value
        End Set
    End Property
    Public Property TextboxReadonly() As Boolean
        Get
            Return txt.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txt.ReadOnly = value
        End Set
    End Property
    Public Property OnlyRead() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' ReadOnly on a TextBox normally greys its background, so the colour is read first and
            ' put back; mReadOnly also stops the button and type-to-search.
            mReadOnly = value
            Dim c As Color = txt.BackColor
            txt.ReadOnly = value
            txt.BackColor = c
        End Set
    End Property
    Public Overrides Property Text() As String
        Get
            Return txt.Text
        End Get
        Set(ByVal value As String)
            ' The flag stops this text change from opening the popup or searching.
            SetTextNoKeyDown = True
            txt.Text = value
            SetTextNoKeyDown = False
        End Set
    End Property
    Public Property Value() As Object
        Get
            Return txt.Tag
        End Get
        Set(ByVal value As Object)
            ' Value lives in the text entry's Tag; the flag keeps the text update below from
            ' starting a search.
            SetTextNoKeyDown = True
            txt.Tag = value
            ' When mBase.GetInt gives 0 the text is cleared; otherwise only the single-select
            ' style looks up display text, because checkbox styles build theirs from the checked
            ' nodes.
            If mBase.GetInt(value) = 0 Then
                txt.Text = ""
            ElseIf TVBoxStyle = TreeViewBoxStyle.UnChecked Then
                txt.Text = GetDispInTextBox(value)
            End If
            SetTextNoKeyDown = False
        End Set
    End Property
    Public Shadows Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return pnl.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            pnl.BorderStyle = value
            ' Without a border the button is one pixel shorter; Fixed3D leaves its height
            ' unchanged.
            If value = System.Windows.Forms.BorderStyle.None Then
                btn.Height = mHeight - 1
            ElseIf value = System.Windows.Forms.BorderStyle.FixedSingle Then
                btn.Height = mHeight
            End If
        End Set
    End Property
    Public Property CollectID() As Integer
        Get
            Return mCollectID
        End Get
        Set(ByVal value As Integer)
            mCollectID = value
        End Set
    End Property
    '重寫構造函數，完善accesskey
    Public Sub New(ByRef DSource As DataView, ByVal DispM As String, ByVal ValM As String, ByVal PidM As String, ByVal CPtrM As String, Optional ByVal style As TreeViewBoxStyle = TreeViewBoxStyle.UnChecked)
        ' The order matters: every member name is set before DataSource, because that setter looks
        ' up the value column and calls Init, which reads the display, parent and CPtr members.
        Me.New()
        TVBoxStyle = style      '添加一個style參數
        DisplayMember = DispM   'Treeview節點和Treeview裡面文本框內的欄位
        DispInTextBoxMember = DispM 'Treeview節點和Treeview裡面文本框內的欄位
        ValueMember = ValM
        PidMember = PidM
        CPtrMember = CPtrM
        DataSource = DSource    ' Init()
    End Sub
    ''' <summary>
    ''' Hooked to the owning form's Move so the popup, which sits in its own top-level form, follows
    ''' the control when the form is dragged.
    ''' </summary>
    Private Sub frmParent_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        If frmPop Is Nothing Then Exit Sub
        If frmPop.Visible Then SetfrmPopLocation()
    End Sub
    ''' <summary>
    ''' Searches one level only: the roots when pnode is Nothing, otherwise pnode's children after
    ''' expanding it, which loads them through tv_BeforeExpand. Values of 0 or less return Nothing.
    ''' </summary>
    Private Function FindNodeByValue(ByVal val As Integer, ByVal pnode As myTreeNode) As myTreeNode
        If val > 0 Then
            Dim n As myTreeNode
            Dim nc As TreeNodeCollection
            If pnode Is Nothing Then
                nc = tv.Nodes
            Else
                If Not pnode.IsExpanded Then pnode.Expand()
                nc = pnode.Nodes
            End If
            For Each n In nc
                If n.Value = val Then Return n
            Next
        Else : Return Nothing
        End If
    End Function
    Public Sub Init()
        ' With no data source the control becomes read-only and no tree is built.
        If DataSource Is Nothing Then OnlyRead = True : TextboxReadonly = True : Exit Sub
        tv.Nodes.Clear()
        Select Case mTVBoxStyle
            Case TreeViewBoxStyle.UnChecked
                tv.CheckBoxes = False
            Case TreeViewBoxStyle.MultiCheck, TreeViewBoxStyle.MultiCheckWithChild
                tv.CheckBoxes = True
        End Select

        ' Without a parent column every row is a root; otherwise only rows whose parent column
        ' equals 0 become roots.
        If mPidMember = "" Then
            FillFlatTree()
        Else
            FillTree(, mPidMember & "=0")
        End If
        ' Any child, including a placeholder, makes the total count exceed the root count, e.g. 3
        ' roots with placeholders give 6 > 3, and only then are lines and plus/minus signs shown.
        mIsTree = tv.Nodes.Count < tv.GetNodeCount(True)
        tv.ShowLines = mIsTree
        tv.ShowPlusMinus = mIsTree
        tv.ShowRootLines = mIsTree
        ' Clears Value and the tree selection but leaves the displayed text as it was.
        txt.Tag = Nothing
        tv.SelectedNode = Nothing
    End Sub
    Public Sub SelectAll()
        txt.SelectAll()
    End Sub
    Public Overloads Sub [Select](ByVal start As Integer, ByVal length As Integer)
        txt.Select(start, length)
    End Sub
    Public Sub HideTreeview()
        If frmPop Is Nothing Then Exit Sub
        ' Focus inside the popup is moved to the text entry first so it is not left on a control
        ' that is about to be hidden.
        If tv.Focused OrElse btn.Focused OrElse frmPop.Focused Then txt.Focus()
        tv.Visible = False
        frmPop.Visible = False
    End Sub
    Private Sub SetSelectedNode()
        If mTVBoxStyle = TreeViewBoxStyle.UnChecked AndAlso mBase.GetInt(Value) > 0 Then
            Dim s As String = mdlCodeItem.GetFullPath(CInt(Value))
            Dim i As Integer
            ' Drops the last character of the path and splits the rest on "-": "1-4-9-" becomes
            ' ids 1, 4 and 9, each found among the children of the previous one. An id that isn't
            ' found leaves tn as Nothing, so no node ends up selected.
            s = Strings.Left(s, Len(s) - 1)
            Dim val() As String = Split(s, "-")
            Dim tn As myTreeNode
            While i < val.Length
                tn = FindNodeByValue(CInt(val(i)), tn)
                If tn Is Nothing Then Exit While
                i = i + 1
            End While
            tv.CollapseAll()
            tv.SelectedNode = tn
        End If
    End Sub
    Private Sub SetfrmPopLocation()
        ' Example on a 1024x768 primary screen: a control at screen (100,560) that is 150x20 puts
        ' a 200x200 popup at Top 581; 581+200 exceeds 738, so Top becomes 581-200-20=361 and the
        ' popup opens above the control.
        Dim fullscreen As Rectangle = Screen.PrimaryScreen.Bounds
        Dim mRec As Rectangle = Me.Parent.RectangleToScreen(New Rectangle(Me.Location, Me.Size))
        frmPop.Left = mRec.X
        frmPop.Top = mRec.Y + mRec.Height + 1
        ' A popup narrower than the control is widened to the control's width, which leaves its
        ' left edge on the control's left edge.
        If frmPop.Width < mRec.Width Then
            frmPop.Width = mRec.Width
            frmPop.Left = mRec.Left + mRec.Width - frmPop.Width
        End If
        With frmPop
            If .Left < 0 Then .Left = IIf(mRec.X > 0, mRec.X, 0)
            If .Left + frmPop.Width > fullscreen.Width Then
                .Left -= .Left + frmPop.Width - fullscreen.Width
            End If
            If .Top + frmPop.Height > fullscreen.Height - 30 Then
                .Top -= .Height + mRec.Height
            End If
        End With
        ' A borderless top-level form around the popup lets it reach outside the form. Left and Top
        ' above are therefore screen coordinates, which is why the control's rectangle goes
        ' through RectangleToScreen.
        Dim host As Form = TryCast(frmPop.Parent, Form)
        ' The host form is created once; on later calls the panel's parent already is that form
        ' and is reused.
        If host Is Nothing Then
            host = New Form
            host.FormBorderStyle = FormBorderStyle.None
            host.ShowInTaskbar = False
            host.StartPosition = FormStartPosition.Manual
            host.TopMost = True
            Dim pop As Panel = frmPop
            ' Hiding the panel hides its host, and resizing the panel, by SetPopSize or by
            ' dragging the grip, resizes the host to match.
            AddHandler pop.VisibleChanged, Sub() If Not pop.Visible Then host.Hide()
            AddHandler pop.Resize, Sub() host.ClientSize = pop.Size
        End If
        host.Bounds = frmPop.Bounds
        frmPop.Parent = host
        frmPop.Location = Point.Empty
        host.Show()
    End Sub
    Private Sub PopRefer(ByVal blnpop As Boolean)
        If blnpop = False Then
            HideTreeview()
        Else
            SetfrmPopLocation()
            frmPop.Visible = True
            tv.Visible = True
            ' Focus returns to the text entry so that typing keeps searching while the popup is
            ' open.
            txt.Focus()
        End If
    End Sub
    Private Function GetValue(ByVal index As Integer) As Object
        Return mDataView(index).Item(mValueMember)
    End Function
    ''' <summary>
    ''' Without a parent column every row reports parent 0; likewise GetCPtr reports False without a
    ''' CPtr column, so no placeholders are added.
    ''' </summary>
    Private Function GetPid(ByVal index As Integer) As Integer
        If mPidMember = "" Then Return 0
        Return mBase.GetInt(mDataView(index).Item(mPidMember))
    End Function
    Private Function GetCPtr(ByVal index As Integer) As Boolean
        If mCPtrMember = "" Then Return False
        Return mBase.GetBit(mDataView(index).Item(mCPtrMember))
    End Function
    ''' <summary>
    ''' Index refers to the view under its current RowFilter; the display columns are joined with
    ''' single spaces, e.g. "A01" and "Sales" give "A01 Sales".
    ''' </summary>
    Private Function GetDisplay(ByVal Index As Integer) As Object
        Dim ret As String = ""
        Dim i As Integer
        With mDataView(Index)
            For i = 0 To mDisplayMember.Length - 1
                ret = ret & IIf(i > 0, " ", "") & .Item(mDisplayMember(i))
            Next
        End With
        Return ret
    End Function
    ''' <summary>
    ''' Filters the view to the single row with this value, reads the text-box columns from the
    ''' first match and restores the previous filter; with no match it returns "".
    ''' </summary>
    Public Function GetDispInTextBox(ByVal value As Object) As Object
        Dim OldFilter As String = mDataView.RowFilter
        mDataView.RowFilter = GetRowFilter(value)
        Dim ret As String = ""
        Dim i As Integer
        If mDataView.Count > 0 Then
            With mDataView(0)
                For i = 0 To mDispInTextBoxMember.Length - 1
                    ret = ret & IIf(i > 0, " ", "") & .Item(mDispInTextBoxMember(i))
                Next
            End With
        End If
        mDataView.RowFilter = OldFilter
        Return ret
    End Function
    ''' <summary>
    ''' Works like GetDispInTextBox, but the caller supplies the filter expression and the display
    ''' columns are used.
    ''' </summary>
    Public Function GetDisplay(ByVal findstr As String) As Object
        Dim OldFilter As String = mDataView.RowFilter
        mDataView.RowFilter = findstr
        Dim ret As String = ""
        Dim i As Integer
        If mDataView.Count > 0 Then
            With mDataView(0)
                For i = 0 To mDisplayMember.Length - 1
                    ret = ret & IIf(i > 0, " ", "") & .Item(mDisplayMember(i))
                Next
            End With
        End If
        mDataView.RowFilter = OldFilter
        Return ret
    End Function
    ''' <summary>
    ''' Examples: ID=5 for numeric columns, Name='O''Brien' for text, where each quote is doubled to
    ''' escape it inside the filter expression.
    ''' </summary>
    Private Function GetRowFilter(ByVal value As Object) As String
        If ValueType = "int" Then
            Return mValueMember & "=" & CInt(value)
        Else
            Return mValueMember & "='" & Replace(CStr(value), "'", "''") & "'"
        End If
    End Function
    ''' <summary>
    ''' Each row visible under the view's current filter becomes a root node with no children.
    ''' </summary>
    Public Sub FillFlatTree()
        Dim i As Integer
        Dim tn As myTreeNode
        For i = 0 To mDataView.Count - 1
            tn = New myTreeNode
            tn.Text = GetDisplay(i)
            tn.Value = GetValue(i)
            tv.Nodes.Add(tn)
        Next
        mIsTree = False
    End Sub
    Private Sub FillTree(Optional ByRef pnode As myTreeNode = Nothing, Optional ByVal filter As String = "")
        Dim tn As myTreeNode
        Dim ctn As myTreeNode
        ' A filter such as ParentID=12 limits the loop to the children of node 12.
        mDataView.RowFilter = filter
        Dim i As Integer
        For i = 0 To mDataView.Count - 1
            tn = New myTreeNode(GetDisplay(i), GetValue(i), GetPid(i), GetCPtr(i), -1)
            ' The placeholder child makes the plus sign appear before any child rows are read.
            ' tv_BeforeExpand and GetCheckedNodeList both recognise it by Value NoExpandNodeValue.
            If tn.CPtr Then
                ctn = New myTreeNode
                ctn.Value = NoExpandNodeValue
                tn.Nodes.Add(ctn)
            End If
            If pnode Is Nothing Then
                tv.Nodes.Add(tn)
            Else
                pnode.Nodes.Add(tn)
            End If  'EndIf pnode is nothing
        Next
        ' The filter is reset to empty so later reads by index see every row.
        mDataView.RowFilter = ""
    End Sub
    Private Sub TreeViewBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The height can't fall to mHeight or below: asking for 10 gives 17.
        If Me.Height <= mHeight Then Me.Height = mHeight + 1
    End Sub
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.Click
        If mReadOnly Then Exit Sub
        If frmPop Is Nothing Then Exit Sub
        ' Toggles the popup; a read-only control or a popup that hasn't been created yet does
        ' nothing.
        PopRefer(Not frmPop.Visible)
    End Sub

    Public Sub SetPopSize(ByVal value As System.Drawing.Size)
        ' Has no effect until Sizeable has created the panel; the host form follows the new size
        ' through its Resize handler.
        If frmPop IsNot Nothing Then frmPop.Size = value
        Return
    End Sub
    ''' <summary>
    ''' Walks the nodes depth first, adding ";" plus the text-box display of each checked node, and
    ''' skips branches whose only child is the unloaded placeholder. Two checked roots A and C give
    ''' ";A;C", and Mid trims it to "A;C".
    ''' </summary>
    Private Function GetCheckedNodeList(ByVal p As TreeNodeCollection) As String
        Dim i As Integer
        Dim ret As String
        For i = 0 To p.Count - 1
            If p(i).Checked Then
                ret = ret & ";" & GetDispInTextBox(CType(p(i), myTreeNode).Value)
            End If
            If p(i).Nodes.Count > 0 AndAlso CType(p(i).FirstNode, myTreeNode).Value <> NoExpandNodeValue Then
                ret = ret & GetCheckedNodeList(p(i).Nodes)
            End If
        Next
        Return Mid(ret, 2)
    End Function
    Private Sub SetTextBoxValue(ByVal node As myTreeNode)
        RaiseEvent BeforeSelect(Me, New EventArgs)
        SetTextNoKeyDown = True
        ' In checkbox styles the whole text is rebuilt from every checked node and Value is left
        ' alone; in single-select style, assigning Value also fills the text.
        If mTVBoxStyle = TreeViewBoxStyle.MultiCheck Or mTVBoxStyle = TreeViewBoxStyle.MultiCheckWithChild Then
            txt.Text = GetCheckedNodeList(tv.Nodes)
        ElseIf mTVBoxStyle = TreeViewBoxStyle.UnChecked Then
            Value = node.Value
        End If
        RaiseEvent AfterCommit(Me, New EventArgs)
        ' The flag stays set until after AfterCommit, so text that handlers change there doesn't
        ' start a search either.
        SetTextNoKeyDown = False
    End Sub
    Private Sub tv_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeCollapse
        IsClickCaret = True
    End Sub
    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeExpand
        IsClickCaret = True
        Dim pn As myTreeNode = CType(e.Node, myTreeNode)
        With pn
            ' Lazy loading: a first child with Value NoExpandNodeValue is the placeholder FillTree
            ' adds. On first expand it is cleared and replaced by the rows whose parent column
            ' equals this node's Value. Later expands find real children and load nothing.
            If CType(.FirstNode, myTreeNode).Value = NoExpandNodeValue Then
                .Nodes.Clear()
                FillTree(pn, mPidMember & "=" & .Value)
            End If
        End With
    End Sub

    Private Sub tv_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck
        ' Each check or uncheck rebuilds the text; in single-select style the tree shows no
        ' checkboxes, so nothing is checked from the tree.
        SetTextBoxValue(e.Node)
    End Sub

    Private Sub tv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseUp
        ' A release while the resize cursor shows ends a drag of the grip, not a pick.
        If TypeOf frmPop Is Panel AndAlso tv.Cursor Is Cursors.PanSE Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso mTVBoxStyle = TreeViewBoxStyle.UnChecked Then
            ' Swallows the release that follows a plus or minus click and resets the flag, so the
            ' next click picks normally.
            If IsClickCaret Then
                IsClickCaret = False
                Exit Sub
            End If
            Dim tn As myTreeNode = tv.GetNodeAt(e.X, e.Y)
            ' A click on empty space below the nodes picks nothing.
            If tn Is Nothing Then Exit Sub
            SetTextBoxValue(tn)
            HideTreeview()
        End If
    End Sub
    Private Sub tv_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseMove
        If Not TypeOf frmPop Is Panel Then Exit Sub
        ' With the grip cursor showing, a left-button drag sets the panel size to the pointer plus
        ' 30 on each axis: a drag to (250,300) gives 280x330.
        If tv.Cursor Is Cursors.PanSE AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            frmPop.Size = New Size(e.X + AngleWidth, e.Y + AngleHeight)
        ElseIf e.X + AngleWidth >= tv.Width And e.Y + AngleHeight >= tv.Height Then
            tv.Cursor = Cursors.PanSE
        Else : tv.Cursor = Cursors.Default
        End If
    End Sub


    Private Sub TreeViewBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Leaving the control closes the popup.
        HideTreeview()
    End Sub
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        AddParentMoveHandler()
    End Sub
    Public Sub AddParentMoveHandler()
        Dim frm As Form = Me.FindForm
        If frm IsNot Nothing Then
            ' Removing before adding keeps the handler from being attached twice when the parent
            ' changes again.
            RemoveHandler frm.Move, AddressOf frmParent_Move
            AddHandler frm.Move, AddressOf frmParent_Move
        End If
    End Sub
    Protected Overrides Sub OnValidated(ByVal e As System.EventArgs)
        ' When mBase.GetText of the text returns empty, Value is set to DBNull before validation
        ' finishes.
        If mBase.GetText(Me.Text) = "" Then Me.Value = System.DBNull.Value   '當text為空白，該面板所代表欄位的值等於db null
        MyBase.OnValidated(e)
    End Sub
    ''' <summary>
    ''' Searches one level only and selects the first node whose text, or the part after its first
    ''' space, begins with s: "A01 Sales" matches both "A0" and "Sal". Nodes whose Value isn't
    ''' positive are skipped.
    ''' </summary>
    Public Function FindNodeByText(ByVal s As String, ByVal pnode As myTreeNode) As Object
        Dim n As myTreeNode
        Dim nc As TreeNodeCollection
        If pnode Is Nothing Then
            nc = tv.Nodes
        Else
            nc = pnode.Nodes
        End If
        For Each n In nc
            If n.Value > 0 Then
                If n.Text.StartsWith(s) Then tv.SelectedNode = n : Exit Function
                Dim t As String
                Dim i As Integer = InStr(n.Text, " ")
                If i > 0 Then
                    t = Mid(n.Text, i + 1)
                    If t.StartsWith(s) Then tv.SelectedNode = n : Exit Function
                End If
            End If
        Next
    End Function
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt.TextChanged
        If mReadOnly Then Exit Sub
        If frmPop Is Nothing Then Exit Sub
        If SetTextNoKeyDown Then Exit Sub
        ' Typing opens the popup and moves the tree selection to the first matching node.
        If Not frmPop.Visible Then PopRefer(True)
        FindNodeByText(txt.Text, Nothing)
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt.KeyPress
        If tv.SelectedNode Is Nothing Then Exit Sub
        ' Enter commits the selected node, closes the popup and selects the text so the next
        ' keystroke replaces it.
        If e.KeyChar = Chr(13) Then
            SetTextBoxValue(tv.SelectedNode)
            HideTreeview()
            txt.SelectAll()
        ElseIf e.KeyChar = Chr(32) Then
            If tv.SelectedNode.IsExpanded Then
                tv.SelectedNode.Collapse()
            ElseIf tv.SelectedNode.Nodes.Count > 0 Then
                tv.SelectedNode.Expand()
            End If
            ' The key is marked handled only when the node has children, so Space on a leaf is
            ' still typed into the text.
            If tv.SelectedNode.Nodes.Count > 0 Then
                e.Handled = True
                If frmPop IsNot Nothing AndAlso Not frmPop.Visible Then PopRefer(True)
            End If
        End If

    End Sub

    Private Sub txt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt.KeyUp
        Try
            If tv.SelectedNode Is Nothing Then
                ' With no selection, Up or Down selects the first root; on an empty tree Nodes(0)
                ' throws, and the Catch below discards it.
                If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then tv.SelectedNode = tv.Nodes(0) : txt.SelectAll()
                Exit Sub
            End If
            If e.KeyCode = Keys.Down Then
                ' Moves through the nodes on screen, stepping into expanded branches, and
                ' reselects the text each time.
                tv.SelectedNode = tv.SelectedNode.NextVisibleNode
                txt.SelectAll()
            ElseIf e.KeyCode = Keys.Up Then
                tv.SelectedNode = tv.SelectedNode.PrevVisibleNode
                txt.SelectAll()
            End If
        Catch
        End Try
    End Sub

    Private Sub TreeViewBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' The popup sits in its own form, so it is closed here when this control is hidden.
        If Not Visible Then HideTreeview()
    End Sub

End Class
