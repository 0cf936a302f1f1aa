' Shows one DataRow as an editable property sheet, one list item per field, with the field's label
' in the first column and its value in the second. LoadFldProp builds the items from a
' field-definition view and stores a FldProp in each item's Tag. Setting currDataRow or calling
' DataBind runs CheckInput and redraws the values, painting fields with column errors yellow.
' Clicks and navigation keys go through EditKeyCode, which saves the open editor with SaveText and
' then moves CurrRow and places a shared editor control over the value cell in SetCurrEditCtrl.
' mEditCtrl's Tag is "" while an edit is open and "Saved" once stored or discarded, and the events
' let the host validate, cancel saves and react to edits.
Option Explicit On 

Public Class DataListView
    Inherits System.Windows.Forms.ListView

    ''' <summary>
    ''' Raised by CheckInput after the row's errors are cleared, so column errors a handler sets on
    ''' the row survive and are highlighted by DataBind.
    ''' </summary>
    Public Event Validating(ByVal row As DataRow, ByRef haserror As Boolean)
    ''' <summary>
    ''' Raised by SaveText; setting blnCancel to True skips writing to the row, but the editor is
    ''' still hidden.
    ''' </summary>
    Public Event BeforeSave(ByRef blnCancel As Boolean)
    Public Event BeforeEdit(ByVal fldp As FldProp)
    ''' <summary>
    ''' Carries the value as read back from the row after it is stored; SetDefaultValWhenAddRow
    ''' raises it too, once for each default it applies.
    ''' </summary>
    Public Event AfterSave(ByVal fldp As FldProp, ByVal currVal As Object)
    ''' <summary>
    ''' Index of the item being edited; GetRow gives -1 for a click outside every item, and
    ''' SetCurrEditCtrl then does nothing.
    ''' </summary>
    Dim CurrRow As Integer
    Dim SubItemText As String
    Dim FieldName As ColumnHeader
    Dim FieldValue As ColumnHeader
    Dim MinWidth As Integer
    ''' <summary>
    ''' Negative codes lie outside the Keys values used here, so mouse-up and leave can share
    ''' EditKeyCode's Select Case with real keys.
    ''' </summary>
    Const MouseUp_KeyCode As Integer = -100
    Const Leave_KeyCode As Integer = -101
    Const EditableImageIndex As Integer = IMG_EDITABLE
    Const ReadOnlyImageIndex As Integer = IMG_READONLY

    Sub New()
        InitializeComponent()

        Me.View = View.Details
        FieldName = New System.Windows.Forms.ColumnHeader
        FieldValue = New System.Windows.Forms.ColumnHeader
        Columns.Add(FieldName)
        Columns.Add(FieldValue)
        ' Third column of zero width; FitColumns only sizes the first two.
        Columns.Add("ID", 0, HorizontalAlignment.Left)
        FieldName.Text = "字段名称"
        FieldName.Width = 120
        FieldValue.Text = "字段内容"
        FieldValue.Width = -2
        Me.FullRowSelect = False
        HideSelection = False
        MultiSelect = False
        MinWidth = 100
        SmallImageList = mdlImageData.mainImageList
    End Sub

    ''' <summary>
    ''' WithEvents, so the current editor's Leave reaches mEditCtrl_Leave; reassigning it detaches
    ''' the previous editor's handler.
    ''' </summary>
    Private WithEvents mEditCtrl As Control

    ''' <summary>
    ''' The view must offer name, cname, type, data, collectid, defaultval, nullable and funique
    ''' columns; each item's text is the field label and its Tag the FldProp that every other method
    ''' casts back.
    ''' </summary>
    Public Sub LoadFldProp(ByRef dv As DataView)
        Dim i As Integer
        Dim Fld As FldProp
        Dim item As ListViewItem
        Items.Clear()

        ' DataView is a reference type, so the caller's view stays sorted by colorder afterwards.
        dv.Sort = "colorder"
        For i = 0 To dv.Count - 1
            Fld = New FldProp(CStr(dv(i).Item("name")), CStr(dv(i).Item("cname")), CType(dv(i).Item("type"), mdlConst.EditType),
                              GetText(dv(i).Item("data")), GetInt((dv(i).Item("collectid"))), False)
            With Fld
                ' Kept as the raw object, DBNull included, for SetDefaultValWhenAddRow to test.
                .DefaultVal = dv(i)("defaultval")
                .Nullable = GetBit(dv(i).Item("nullable"))
                .FUnique = GetBit(dv(i).Item("funique"))
            End With
            item = Items.Add(Fld.FldCName)
            If Fld.OnlyRead Then
                item.ImageIndex = ReadOnlyImageIndex
            Else
                item.ImageIndex = EditableImageIndex
            End If
            item.Tag = Fld
        Next
    End Sub

    Public Property ColMinWidth() As Integer
        Get
            Return MinWidth
        End Get
        Set(ByVal Value As Integer)
            MinWidth = Value
        End Set
    End Property

    Private mCurrDataRow As System.Data.DataRow
    ''' <summary>
    ''' The setter redraws at once; with Nothing, DataBind returns early and the items keep their
    ''' old values.
    ''' </summary>
    Public Property currDataRow() As System.Data.DataRow
        Get
            Return mCurrDataRow
        End Get
        Set(ByVal Value As System.Data.DataRow)
            mCurrDataRow = Value
            Call DataBind()
        End Set
    End Property

    ''' <summary>
    ''' With update False the list is not redrawn until DataBind is called; currDataRow must not be
    ''' Nothing.
    ''' </summary>
    Public Sub SetValue(ByVal fldname As String, ByVal value As Object, Optional ByVal update As Boolean = True)
        currDataRow(fldname) = value
        If update Then DataBind()
    End Sub

    ''' <summary>
    ''' A field counts as listed when its name appears anywhere in fldlist; with fldlist "deptname"
    ''' a field named "name" also matches. When f is True unlisted fields get the opposite state,
    ''' when False they keep theirs; every item's icon is refreshed.
    ''' </summary>
    Public Sub SetFldOnlyRead(ByVal fldlist As String, Optional ByVal bOnlyRead As Boolean = True, Optional ByVal f As Boolean = True)
        Dim Fld As FldProp
        Dim i As Integer
        For i = 0 To Items.Count - 1
            Fld = CType(Items.Item(i).Tag, FldProp)
            If InStr(fldlist, Fld.FldName) > 0 Then
                Fld.OnlyRead = bOnlyRead
            ElseIf f Then
                Fld.OnlyRead = Not bOnlyRead
            End If

            If Fld.OnlyRead Then
                Items.Item(i).ImageIndex = ReadOnlyImageIndex
            Else
                Items.Item(i).ImageIndex = EditableImageIndex
            End If
        Next
    End Sub


    Dim mReadOnly As Boolean

    ''' <summary>
    ''' When True, EditKeyCode and the mouse-up handler return at once, so no editor opens on a
    ''' click.
    ''' </summary>
    Public Property OnlyRead() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal value As Boolean)
            mReadOnly = value
        End Set
    End Property


    ''' <summary>
    ''' Scans items top to bottom; both comparisons are strict, so a y exactly on an item's top or
    ''' bottom edge matches no item and gives -1.
    ''' </summary>
    Private Function GetRow(ByVal y As Integer) As Integer
        Dim r As Rectangle
        Dim i As Integer
        If Items.Count > 0 Then
            For i = 0 To Items.Count - 1
                r = Items.Item(i).GetBounds(ItemBoundsPortion.ItemOnly)
                If y < r.Bottom And y > r.Top Then
                    GetRow = i
                    Exit Function
                End If
            Next i
        End If
        GetRow = -1
    End Function

    ''' <summary>
    ''' True only when an editor exists and its edit has not been stored or discarded; with no
    ''' editor the function returns its default, False.
    ''' </summary>
    Private Function Valid() As Boolean
        If Not mEditCtrl Is Nothing Then
            If mEditCtrl.Tag = "Saved" Then
                Valid = False
            Else
                Valid = True
            End If
        End If
    End Function


    ''' <summary>
    ''' Errors are cleared before Validating so the handler's errors survive; then each non-nullable
    ''' field whose value reads as empty text gets "not allow null".
    ''' </summary>
    Private Sub CheckInput()
        Dim Fld As FldProp
        Dim i As Integer
        currDataRow.ClearErrors()
        Dim haserror As Boolean = False
        RaiseEvent Validating(currDataRow, haserror)
        For i = 0 To Items.Count - 1
            Fld = CType(Items.Item(i).Tag, FldProp)
            If Not Fld.Nullable Then
                If GetText(currDataRow(Fld.FldName)) = "" Then
                    currDataRow.SetColumnError(Fld.FldName, "not allow null")
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Because of On Error Resume Next, a failing step does not stop the later ones, so the editor
    ''' is still hidden after an error; only a value the field does not take keeps it open.
    ''' </summary>
    Private Function SaveText() As Boolean
        On Error Resume Next

        Dim Fld As FldProp
        Dim blnCancel As Boolean
        If mEditCtrl Is Nothing Then
            Exit Function
        End If
        ' Tag "Saved" is set below, so a second call for the same edit, such as a key followed by
        ' Leave, does not write twice.
        If mEditCtrl.Tag <> "Saved" Then
            RaiseEvent BeforeSave(blnCancel)
            If Not blnCancel Then   'can save
                With Me
                    Fld = CType(.Items.Item(CurrRow).Tag, FldProp)
                    If TypeOf mEditCtrl Is CheckBox Then
                        ' The cell shows "√" for checked and empty text otherwise, while the row
                        ' receives the Boolean.
                        .Items.Item(CurrRow).SubItems.Item(1).Text = CStr(IIf(mCheckBox.Checked, "√", ""))
                        mCurrDataRow(Fld.FldName) = mCheckBox.Checked
                    ElseIf TypeOf mEditCtrl Is TreeViewBox Then
                        .Items.Item(CurrRow).SubItems.Item(1).Text = mEditCtrl.Text
                        ' In the UnChecked style the tree box's Value is stored; other styles
                        ' store its display text.
                        If mTvBox.TVBoxStyle = TreeViewBoxStyle.UnChecked Then
                            mCurrDataRow(Fld.FldName) = mTvBox.Value
                        Else
                            mCurrDataRow(Fld.FldName) = mTvBox.Text
                        End If
                    Else
                        .Items.Item(CurrRow).SubItems.Item(1).Text = mEditCtrl.Text
                        mCurrDataRow(Fld.FldName) = mEditCtrl.Text
                        ' Text the column does not take is not saved: the list shows the stored
                        ' value again and the text stays in the editor to be corrected.
                        If Err.Number <> 0 Then Call DataBind(CurrRow) : Exit Function
                        ' Reached only when the row accepted the text.
                        mEditCtrl.Text = ""
                    End If

                    ' Only this row is redrawn after the event, so changes the handler makes to
                    ' other fields appear after a full DataBind.
                    RaiseEvent AfterSave(Fld, mCurrDataRow(Fld.FldName))
                    Call DataBind(CurrRow)
                    mEditCtrl.Tag = "Saved"
                End With
            End If
            ' Hidden also when BeforeSave cancelled, so a cancelled edit is dropped from view.
            mEditCtrl.Visible = False
        End If
    End Function

    ''' <summary>
    ''' Enter, Tab and Down save and move to the next row, wrapping from the last to the first; Up
    ''' moves back, wrapping from 0 to the last. With 5 items and CurrRow 4, Down gives 0. Left and
    ''' Right do nothing so the caret can move inside the editor. Mouse-up moves to the clicked row,
    ''' and Leave only saves.
    ''' </summary>
    Private Sub EditKeyCode(ByVal Edt As Control, ByVal KeyAscii As System.Windows.Forms.Keys, Optional ByVal mouserow As Integer = -1)
        If mReadOnly Then Return
        Select Case KeyAscii
            Case Windows.Forms.Keys.Escape
                ' Marking the edit saved stops a later Leave or save from writing the editor's
                ' text.
                Edt.Tag = "Saved"
                Edt.Visible = False
            Case Windows.Forms.Keys.Enter, Windows.Forms.Keys.Tab
                If Valid() Then
                    SaveText()
                Else
                    KeyAscii = Nothing
                End If
                If CurrRow < Me.Items.Count - 1 Then
                    CurrRow = CurrRow + 1
                ElseIf CurrRow = Me.Items.Count - 1 Then
                    CurrRow = 0
                End If
                Call SetCurrEditCtrl()
            Case Windows.Forms.Keys.Up
                If Valid() Then
                    SaveText()
                Else
                    KeyAscii = Nothing
                End If

                If CurrRow > 0 Then
                    CurrRow = CurrRow - 1
                ElseIf CurrRow = 0 Then
                    CurrRow = Me.Items.Count - 1
                End If
                Call SetCurrEditCtrl()
            Case Windows.Forms.Keys.Left, Windows.Forms.Keys.Right
            Case Windows.Forms.Keys.Down
                If Valid() Then
                    SaveText()
                Else
                    KeyAscii = Nothing
                End If
                If CurrRow < Me.Items.Count - 1 Then
                    CurrRow = CurrRow + 1
                ElseIf CurrRow = Me.Items.Count - 1 Then
                    CurrRow = 0
                End If
                Call SetCurrEditCtrl()
            Case MouseUp_KeyCode
                If Valid() Then
                    SaveText()
                Else
                    KeyAscii = Nothing
                End If
                ' mouserow may be -1 for a click outside the items; SetCurrEditCtrl then returns
                ' without opening an editor.
                CurrRow = mouserow
                Call SetCurrEditCtrl()
            Case Leave_KeyCode
                If Valid() Then
                    SaveText()
                Else
                    KeyAscii = Nothing
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Places the editor for CurrRow over its value cell and loads it with the current value; does
    ''' nothing without a row or a valid CurrRow.
    ''' </summary>
    Private Sub SetCurrEditCtrl()
        If CurrRow = -1 Or currDataRow Is Nothing Then
            Exit Sub
        End If
        ' Cleared first, so a read-only row leaves no editor and a later Valid returns False.
        mEditCtrl = Nothing
        Dim bounds As Rectangle
        Dim x As Control

        With CType(Me.Items.Item(CurrRow).Tag, FldProp)
            ' Raised for every row reached, read-only ones included, before the read-only check.
            RaiseEvent BeforeEdit(CType(Me.Items.Item(CurrRow).Tag, FldProp))
            ' Read-only rows are only selected and focused, without an editor.
            If .OnlyRead Then
                Me.Items.Item(CurrRow).EnsureVisible()
                Me.BeginUpdate()
                Me.Focus()
                Me.Items.Item(CurrRow).Selected = True
                Me.Items.Item(CurrRow).Focused = True
                Me.EndUpdate()
                Exit Sub
            End If
            Select Case .EditCtrlType
                Case mdlConst.EditType.CheckBox
                    mEditCtrl = mCheckBox
                ' The three text types share one text box; DType tells it which kind of input it
                ' is taking.
                Case mdlConst.EditType.StringTextBox, mdlConst.EditType.IntegerTextBox, mdlConst.EditType.NumericTextBox
                    mTextBox.DType = .EditCtrlType
                    mEditCtrl = mTextBox
                Case mdlConst.EditType.MemoTextBox
                    mEditCtrl = mMemoBox
                Case mdlConst.EditType.myComboBox
                    ' The list is filled only for CollectID FieldType_Flag or 0. For 0, the choices
                    ' are the CRLF-separated lines of the field's Data. Any other CollectID keeps
                    ' whatever list the combo box already holds.
                    If .CollectID = FieldType_Flag Then
                        Call mComboBox.AddListItem(FieldType_Flag)
                    ElseIf .CollectID = 0 Then
                        Call mComboBox.AddListItem(.Data, vbCrLf)
                    End If
                    mEditCtrl = mComboBox
                Case mdlConst.EditType.myDTPicker
                    mEditCtrl = mDtPicker
                Case mdlConst.EditType.TreeViewBox
                    cBase.InitTreeViewBox(mTvBox, .CollectID, "code;name", "code;name")
                    mEditCtrl = mTvBox
            End Select
            ' Editor sits over column 1: with item bounds left 0, top 40, height 18 and columns of
            ' 120 and 280, it goes to (120, 40), 278 wide and 18 high.
            Me.Items.Item(CurrRow).Focused = False
            Me.EnsureVisible(CurrRow)
            bounds = Me.Items.Item(CurrRow).GetBounds(ItemBoundsPortion.ItemOnly)
            x = mEditCtrl
            x.Left = bounds.Left + Me.Columns(0).Width
            x.Top = bounds.Top
            x.Width = Me.Columns(1).Width - 2
            x.Height = bounds.Height
            If TypeOf mEditCtrl Is CheckBox Then
                ' The check state comes from the cell's "√" text rather than from the row.
                mCheckBox.Checked = Me.Items.Item(CurrRow).SubItems.Item(1).Text = "√"
            ElseIf TypeOf mEditCtrl Is TreeViewBox Then

                ' The UnChecked style needs the raw row value plus the cell's display text; other
                ' styles are loaded with the row value as text.
                If mTvBox.TVBoxStyle = TreeViewBoxStyle.UnChecked Then
                    mTvBox.Value = (mCurrDataRow(.FldName))
                    mTvBox.Text = Me.Items.Item(CurrRow).SubItems.Item(1).Text
                Else
                    mTvBox.Text = GetText(mCurrDataRow(.FldName))
                End If
            Else
                x.Text = Me.Items.Item(CurrRow).SubItems.Item(1).Text
            End If
            Me.Items.Item(CurrRow).Selected = True
            x.Show()
            ' Mono draws the items in a child control of its own, above the list view's other
            ' children: the editor goes into that control to be seen.
            Dim items As Reflection.FieldInfo = GetType(ListView).GetField("item_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' GetField returns Nothing when the list view has no such field, and the editor then
            ' keeps its parent.
            If items IsNot Nothing Then x.Parent = CType(items.GetValue(Me), Control)
            x.Focus()
            ' An empty Tag marks the edit open, so Valid returns True and SaveText writes it.
            x.Tag = ""
        End With
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' Scroll messages hide the editor without saving it. The editor sits at fixed
        ' coordinates taken from the row bounds when editing began, so anything that moves the
        ' rows leaves it out of place.
        If (m.Msg = WM_VSCROLL) Or (m.Msg = WM_HSCROLL) Then
            HideEditCtrl()
        End If

        ' On WM_PAINT, column 0 is held at no less than MinWidth and column 1 takes the rest of
        ' the client width. For example, with a client width of 400, column 0 at 80 and MinWidth
        ' 100, column 0 becomes 100 and column 1 becomes 300. If the client is no wider than
        ' column 0, column 1 keeps its width.
        If m.Msg = WM_PAINT Then FitColumns()
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Called from both WM_PAINT and OnSizeChanged.
    ''' </summary>
    Private Sub FitColumns()
        If Me.Columns(0).Width < MinWidth Then
            Me.Columns(0).Width = MinWidth
        End If
        If Me.ClientSize.Width > Me.Columns(0).Width Then
            Me.Columns(1).Width = Me.ClientSize.Width - Me.Columns(0).Width
        End If
    End Sub

    ''' <summary>
    ''' Saves through the Leave path and then hides the editor and empties its text; when OnlyRead
    ''' is set nothing is saved but the editor is still hidden.
    ''' </summary>
    Private Sub mEditCtrl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mEditCtrl.Leave
        Call EditKeyCode(mEditCtrl, CType(Leave_KeyCode, System.Windows.Forms.Keys))
        Call HideEditCtrl()
    End Sub
    ''' <summary>
    ''' Hides without saving and leaves the Tag as it is.
    ''' </summary>
    Private Sub HideEditCtrl()
        If Not mEditCtrl Is Nothing Then
            mEditCtrl.Hide()
            mEditCtrl.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' After the editor is dropped, the next click opens a row directly in the mouse-up handler
    ''' instead of going through EditKeyCode.
    ''' </summary>
    Public Sub dataLv_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If (Not mEditCtrl Is Nothing) AndAlso mEditCtrl.Visible Then
            mEditCtrl_Leave(Nothing, Nothing)
            mEditCtrl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Redraws one item after CheckInput has checked all fields; currDataRow must not be Nothing
    ''' here. Check boxes show "√" when the value is set, tree-box fields show the code name from
    ''' cBase.GetCodeName except "dispmember", shown as plain text.
    ''' </summary>
    Public Sub DataBind(ByVal rowIndex As Integer)
        Dim Item As ListViewItem
        Dim Fld As FldProp
        Dim l As ListViewItem.ListViewSubItem
        CheckInput()
        Item = Items(rowIndex)
        Fld = CType(Item.Tag, FldProp)
        Item.SubItems.Clear()
        Item.Text = Fld.FldCName
        If Fld.EditCtrlType = mdlConst.EditType.CheckBox Then
            l = Item.SubItems.Add(IIf(GetBit(currDataRow(Fld.FldName)), "√", ""))
        ElseIf Fld.EditCtrlType = mdlConst.EditType.TreeViewBox Then
            If Fld.FldName = "dispmember" Then
                l = Item.SubItems.Add(GetText(currDataRow(Fld.FldName)))
            Else
                l = Item.SubItems.Add(cBase.GetCodeName(GetInt(currDataRow(Fld.FldName)), Fld.Data, Fld.CollectID))
            End If
        Else
            l = Item.SubItems.Add(GetText(currDataRow(Fld.FldName)))
        End If

        If currDataRow.GetColumnError(Fld.FldName) <> "" Then
            ' Sub-item colours only show when the item's own style is turned off for its
            ' sub-items.
            Item.UseItemStyleForSubItems = False
            l.BackColor = Color.Yellow
        Else
            Item.UseItemStyleForSubItems = True
        End If
    End Sub
    ''' <summary>
    ''' Same drawing as the single-row overload, applied to every item; returns when no row is set.
    ''' </summary>
    Public Sub DataBind()
        Dim Fld As FldProp
        Dim Item As ListViewItem
        Dim l As ListViewItem.ListViewSubItem
        If currDataRow Is Nothing Then Exit Sub
        CheckInput()
        For Each Item In Items
            Fld = CType(Item.Tag, FldProp)
            Item.SubItems.Clear()
            Item.Text = Fld.FldCName
            If Fld.EditCtrlType = mdlConst.EditType.CheckBox Then
                l = Item.SubItems.Add(IIf(GetBit(currDataRow(Fld.FldName)), "√", ""))
            ElseIf Fld.EditCtrlType = mdlConst.EditType.TreeViewBox Then
                If Fld.FldName = "dispmember" Then
                    l = Item.SubItems.Add(GetText(currDataRow(Fld.FldName)))
                Else
                    l = Item.SubItems.Add(cBase.GetCodeName(GetInt(currDataRow(Fld.FldName)), Fld.Data, Fld.CollectID))
                End If
            Else
                l = Item.SubItems.Add(GetText(currDataRow(Fld.FldName)))
            End If

            If currDataRow.GetColumnError(Fld.FldName) <> "" Then
                Item.UseItemStyleForSubItems = False
                l.BackColor = Color.Yellow
            Else
                Item.UseItemStyleForSubItems = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each editor's keys go to EditKeyCode, whose handling depends on which key was pressed.
    ''' </summary>
    Private Sub mCheckBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mCheckBox.KeyDown
        If Not mEditCtrl Is Nothing Then Call EditKeyCode(mEditCtrl, e.KeyCode)
    End Sub

    Private Sub mComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mComboBox.KeyDown
        If Not mEditCtrl Is Nothing Then Call EditKeyCode(mEditCtrl, e.KeyCode)
    End Sub

    Private Sub mDtPicker_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mDtPicker.KeyDown
        If Not mEditCtrl Is Nothing Then Call EditKeyCode(mEditCtrl, e.KeyCode)
    End Sub

    Private Sub mMemoBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mMemoBox.KeyDown
        If Not mEditCtrl Is Nothing Then Call EditKeyCode(mEditCtrl, e.KeyCode)
    End Sub

    Private Sub mTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mTextBox.KeyDown
        If Not mEditCtrl Is Nothing Then Call EditKeyCode(mEditCtrl, e.KeyCode)
    End Sub

    Private Sub mTvBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mTvBox.KeyDown
        If Not mEditCtrl Is Nothing Then Call EditKeyCode(mEditCtrl, e.KeyCode)
    End Sub

    ''' <summary>
    ''' An open editor routes the click through EditKeyCode so its edit is saved first; otherwise
    ''' the clicked row opens at once.
    ''' </summary>
    Private Sub DataListview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        '如果属性只能读 则不能捕获用户的点击
        If mReadOnly Then Return
        Dim i As Integer = -1
        If Not mEditCtrl Is Nothing Then
            i = Me.GetRow(e.Y)
            Call EditKeyCode(mEditCtrl, CType(MouseUp_KeyCode, System.Windows.Forms.Keys), i)
        Else
            CurrRow = Me.GetRow(e.Y)
            Call SetCurrEditCtrl()
        End If
    End Sub


    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' Mono sends the list view no WM_PAINT, so the columns are fitted here as well.
        FitColumns()
        HideEditCtrl()
    End Sub


    ''' <summary>
    ''' Keys on the list itself start from the focused item and move like EditKeyCode, without its
    ''' read-only check; Escape does nothing. Handled stops the list view's own arrow handling so
    ''' the selection does not move twice.
    ''' </summary>
    Private Sub DataListview_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If FocusedItem Is Nothing Then
            Exit Sub
        End If
        CurrRow = FocusedItem.Index

        Select Case e.KeyCode
            Case Keys.Escape

            Case Keys.Enter, Keys.Tab
                ' Saves only when an editor is still open with an unsaved edit.
                If Valid() Then
                    SaveText()
                End If

                If CurrRow < Me.Items.Count - 1 Then
                    CurrRow = CurrRow + 1
                ElseIf CurrRow = Me.Items.Count - 1 Then
                    CurrRow = 0
                End If
                e.Handled = True
                Call SetCurrEditCtrl()
            Case Keys.Up
                If Valid() Then
                    SaveText()
                End If
                If CurrRow > 0 Then
                    CurrRow = CurrRow - 1
                ElseIf CurrRow = 0 Then
                    CurrRow = Me.Items.Count - 1
                End If
                e.Handled = True
                Call SetCurrEditCtrl()
            Case Keys.Left, Keys.Right
            Case Keys.Down
                If Valid() Then
                    SaveText()
                End If

                If CurrRow < Me.Items.Count - 1 Then
                    CurrRow = CurrRow + 1
                ElseIf CurrRow = Me.Items.Count - 1 Then
                    CurrRow = 0
                End If
                e.Handled = True
                Call SetCurrEditCtrl()
        End Select
    End Sub

    ''' <summary>
    ''' For each field with a non-DBNull default, converts it by the column's type name: Boolean,
    ''' Int32, String or Decimal; a default of "10" on an Int32 column is stored as 10. Other column
    ''' types get no value, yet AfterSave and the redraw still run.
    ''' </summary>
    Public Sub SetDefaultValWhenAddRow()
        Dim fldp As FldProp
        For i As Integer = 0 To Items.Count - 1
            fldp = CType(Items.Item(i).Tag, FldProp)
            ' Read as (DefaultVal Is DBNull.Value) = False, so only fields with a default pass.
            If fldp.DefaultVal Is DBNull.Value = False Then
                Dim ft As String = LCase(currDataRow.Table.Columns(fldp.FldName).DataType.Name)
                If ft = "boolean" Then
                    currDataRow(fldp.FldName) = CBool(fldp.DefaultVal)
                ElseIf ft = "int32" Then
                    currDataRow(fldp.FldName) = CInt(fldp.DefaultVal)
                ElseIf ft = "string" Then
                    currDataRow(fldp.FldName) = CStr(fldp.DefaultVal)
                ElseIf ft = "decimal" Then
                    currDataRow(fldp.FldName) = CDec(fldp.DefaultVal)
                End If
                RaiseEvent AfterSave(fldp, mCurrDataRow(fldp.FldName))
                Me.DataBind(i)
            End If
        Next
    End Sub
End Class
