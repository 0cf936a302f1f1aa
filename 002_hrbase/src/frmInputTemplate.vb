' Lets the user lay out an input template by dragging items from a tree of structure items onto a
' panel. The tree is filtered by the unit type picked in cbUnitType. A dropped top-level node
' becomes a list view, and a dropped child node becomes an editor chosen by its edit type; each
' gets a caption label. Each placed control and its label are wrapped in TrackCom, named from the
' node text, and given ctrlpopMenu, whose delete item removes the pair by that naming rule.
' Changing the unit type reloads the tree and empties the panel.
Imports hr_base.csharpdll

Partial Public Class frmInputTemplate

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        mdlImageData.SetToolbarImage_frmStructManager(Me.ToolBar1)

        ' Tree nodes show fname and fcname and are keyed by id; the combo's values are ids that
        ' cbUnitType_SelectedIndexChanged passes to tv.PIDValue.
        Dim dv As DataView = cBase.GetDataView("structitem")
        tv.Init("fname;fcname", "id", dv)
        cbUnitType.DisplayMember = "fcname"
        cbUnitType.ValueMember = "id"
        cbUnitType.DataSource = cBase.GetUnitTypeDataTable
        Dim tpnl As New csharpdll.TrackCom(pnlParent)
    End Sub

    ''' <summary>
    ''' Bit 8 of DragEventArgs.KeyState is set while Ctrl is held.
    ''' </summary>
    Private Const CtrlMask As Byte = 8

    Private Sub pnl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlParent.DragDrop
        If e.Effect = DragDropEffects.None Then Exit Sub
        Dim nd As myTreeNode = CType(e.Data.GetData("hr_base.myTreeNode"), myTreeNode)
        ' Node text is read as "name caption": the first token names the control and the second is
        ' the label text, so text without a space makes Split(...)(1) throw.
        If e.Data.GetDataPresent("hr_base.myTreeNode", False) Then
            If nd.Parent Is Nothing Then
                ' Top-level nodes become list views, but the first top-level node is refused with
                ' a message.
                If nd.Index = 0 Then
                    MsgBox("不能对主集进行列表录入")
                    Exit Sub
                End If
                Dim lst As New ListView
                If e.Effect = DragDropEffects.Copy Then 'ctrl
                End If

                With lst.Columns
                    .Add("Name", 100, HorizontalAlignment.Left)
                    .Add("Size", 100, HorizontalAlignment.Right)
                    .Add("Modified", 100, HorizontalAlignment.Left)
                    .Add("Attribute", 100, HorizontalAlignment.Left)
                End With
                ' The list sits 23 pixels below the drop point so that the caption label placed at
                ' the drop point appears above it.
                lst.Location = Panel2.PointToClient(New Point(e.X, e.Y + 23))

                lst.Size = New Size(400, 150)
                lst.View = View.Details
                lst.GridLines = True

                lst.Visible = True
                Dim lbl As New Label
                lbl.Text = Split(nd.Text, " ")(1)
                lbl.Location = Panel2.PointToClient(New Point(e.X, e.Y))
                lbl.AutoSize = True

                pnlParent.Controls.Add(lst)
                pnlParent.Controls.Add(lbl)
                Dim tlst As New csharpdll.TrackCom(lst)
                Dim tlbl As New csharpdll.TrackCom(lbl)
                tlst.Name = Split(nd.Text, " ")(0)
                ' The "lbl" prefix ties the label to its control, and mnuDeleteCtrl_Click depends
                ' on it to find the pair.
                tlbl.Name = "lbl" & tlst.Name
                tlst.ContextMenu = ctrlpopMenu
                tlbl.ContextMenu = ctrlpopMenu
            Else
                Dim ctrl As Control
                ' A child node's PID holds its EditType, and None places nothing.
                Select Case CType(nd.PID, EditType)
                    Case EditType.None
                        Exit Sub
                    Case EditType.StringTextBox, EditType.IntegerTextBox, EditType.NumericTextBox
                        ctrl = New TextBox
                    Case EditType.BlobFile
                        ctrl = New BlobFileBox
                    Case EditType.CheckBox
                        ctrl = New myCheckBox
                    Case EditType.ImageBox
                        ctrl = New ImageBox
                    Case EditType.MemoTextBox
                        ctrl = New TextBox
                        CType(ctrl, TextBox).Multiline = True
                        ctrl.Height = 100
                    Case EditType.myComboBox
                        ctrl = New myCombobox
                    Case EditType.myDTPicker
                        ctrl = New DateTimePicker
                    Case EditType.TreeViewBox
                        ctrl = New TreeViewBox
                        CType(ctrl, TreeViewBox).OnlyRead = True
                End Select
                ' For example, a drop at screen (500, 300) puts the label at the client point for
                ' (500, 300) and the editor at (570, 300), which leaves 70 pixels for the caption.
                ctrl.Location = Panel2.PointToClient(New Point(e.X + 70, e.Y))
                ctrl.Width = 200
                ctrl.Visible = True
                Dim lbl As New Label
                lbl.Text = Split(nd.Text, " ")(1)
                lbl.Location = Panel2.PointToClient(New Point(e.X, e.Y))
                lbl.AutoSize = True

                pnlParent.Controls.Add(lbl)
                pnlParent.Controls.Add(ctrl)
                Dim tctrl As New csharpdll.TrackCom(ctrl)
                Dim tlbl As New csharpdll.TrackCom(lbl)
                tctrl.Name = Split(nd.Text, " ")(0)
                tlbl.Name = "lbl" & tctrl.Name
                tctrl.ContextMenu = ctrlpopMenu
                tlbl.ContextMenu = ctrlpopMenu
            End If
        End If
    End Sub

    Private Sub tv_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tv.ItemDrag
        If e.Button = MouseButtons.Left Then
            ' Both effects are offered here, and pnl_DragEnter chooses between them from the Ctrl
            ' key.
            DoDragDrop(e.Item, DragDropEffects.Move Or DragDropEffects.Copy)
        End If
    End Sub

    Private Sub pnl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlParent.DragEnter
        If e.Data.GetDataPresent("hr_base.myTreeNode", False) Then
            ' For example, KeyState 9 (left button 1 plus Ctrl 8) gives 9 And 8 = 8, so the effect
            ' is Copy.
            If (e.KeyState And CtrlMask) = CtrlMask Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub mnuDeleteCtrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteCtrl.Click
        Dim x, ctrl As Control
        x = ctrlpopMenu.SourceControl
        Dim tc As csharpdll.TrackCom = x
        Dim tname As String = ""
        ' The partner's name is worked out from the clicked wrapper's name: "lblAge" on a label
        ' gives Mid from the 4th character, "Age", and "Age" on another control gives "lblAge".
        If TypeOf tc.GetBindCtrl Is Label Then
            tname = Mid(tc.Name, 4)
        Else : tname = "lbl" & tc.Name
        End If

        ' The loop runs backward so that removing a control does not shift the indices of controls
        ' not yet visited.
        For i As Integer = pnlParent.Controls.Count - 1 To 0 Step -1
            ctrl = pnlParent.Controls(i)
            If ctrl.Equals(tc) Or ctrl.Name = tname Then
                pnlParent.Controls.Remove(ctrl)
                ctrl.Dispose()
            End If
        Next
    End Sub

    Private Sub cbUnitType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbUnitType.SelectedIndexChanged
        tv.PIDValue = cbUnitType.SelectedValue
        tv.UpdateTreeView()
        ' Nodes(0) throws when the new unit type has no nodes; the exception is swallowed so that
        ' the panel is still cleared.
        Try
            tv.SelectedNode = tv.Nodes(0)
        Catch ex As Exception
        End Try
        ' Controls placed for the previous unit type are discarded.
        pnlParent.Controls.Clear()
    End Sub
End Class
