''' <summary>
''' A user control that loads, shows, replaces, saves and clears an image stored in one column of
''' one database row, shown in a pop-up form below the control. SetImageInfo chooses the table,
''' column and row id. The button toggles the pop-up through PopRefer, which reads the column in
''' DisplayPicture, scales the picture in AdjustPictureSize and places the form in SetpnlPopLocation
''' before showing it as a modal dialog or a plain top-most window. The open, save and delete links
''' act on Picture1's image and that same row, and the two zoom labels rescale the picture and lay
''' the form out again. The pop-up hides when the control hides or is left, and follows the parent
''' form when that form moves.
''' </summary>
Public Class ImageBox
    Inherits System.Windows.Forms.UserControl

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' ShowModelForm is set after both InitializeComponent calls because its setter changes btn and
    ''' frmPop, which must already exist.
    ''' </summary>
    Public Sub New(ByVal ShowModel As Boolean)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        InitializeComponent1()

        '在 InitializeComponent() 调用之后添加任何初始化

        ShowModelForm = ShowModel

    End Sub

    ''' <summary>
    ''' Defaults to the non-modal pop-up; the field's initial True is overwritten here.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        InitializeComponent1()

        '在 InitializeComponent() 调用之后添加任何初始化
        ShowModelForm = False

    End Sub

#End Region

    Private Sub InitializeComponent1()
        Me.frmPop = New System.Windows.Forms.Form
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.linkDelete = New System.Windows.Forms.LinkLabel
        Me.linkSave = New System.Windows.Forms.LinkLabel
        Me.linkOpen = New System.Windows.Forms.LinkLabel
        Me.linkZoomIn = New System.Windows.Forms.Label
        Me.linkZoomOut = New System.Windows.Forms.Label
        Me.frmPop.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.frmPop.Controls.Add(Me.Picture1)
        Me.frmPop.Controls.Add(Me.pnlEdit)
        Me.frmPop.Controls.Add(Me.linkZoomIn)
        Me.frmPop.Controls.Add(Me.linkZoomOut)
        Me.frmPop.Location = New System.Drawing.Point(56, 88)
        Me.frmPop.Name = "frmPop"
        Me.frmPop.Size = New System.Drawing.Size(320, 160)
        Me.frmPop.TopMost = True
        Me.frmPop.TabIndex = 1
        Me.frmPop.Visible = False
        Me.frmPop.ShowInTaskbar = False
        '
        'Picture1
        '
        Me.Picture1.Location = New System.Drawing.Point(0, 0)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.Size = New System.Drawing.Size(264, 80)
        Me.Picture1.TabIndex = 0
        Me.Picture1.TabStop = False

        '
        'pnlEdit
        '
        Me.pnlEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEdit.Controls.Add(Me.linkDelete)
        Me.pnlEdit.Controls.Add(Me.linkSave)
        Me.pnlEdit.Controls.Add(Me.linkOpen)
        Me.pnlEdit.Location = New System.Drawing.Point(228, 145)
        Me.pnlEdit.Name = "pnlEdit"
        Me.pnlEdit.Size = New System.Drawing.Size(112, 16)
        Me.pnlEdit.TabIndex = 1
        '
        'linkDelete
        '
        Me.linkDelete.Location = New System.Drawing.Point(56, 2)
        Me.linkDelete.Name = "linkDelete"
        Me.linkDelete.Size = New System.Drawing.Size(32, 16)
        Me.linkDelete.TabIndex = 2
        Me.linkDelete.TabStop = True
        Me.linkDelete.Text = "删除"
        '
        'linkSave
        '
        Me.linkSave.Location = New System.Drawing.Point(28, 2)
        Me.linkSave.Name = "linkSave"
        Me.linkSave.Size = New System.Drawing.Size(32, 16)
        Me.linkSave.TabIndex = 1
        Me.linkSave.TabStop = True
        Me.linkSave.Text = "保存"
        '
        'linkOpen
        '
        Me.linkOpen.Location = New System.Drawing.Point(0, 2)
        Me.linkOpen.Name = "linkOpen"
        Me.linkOpen.Size = New System.Drawing.Size(32, 16)
        Me.linkOpen.TabIndex = 0
        Me.linkOpen.Text = "打开"
        '
        'linkZoomIn
        '
        Me.linkZoomIn.Location = New System.Drawing.Point(10, 147)
        Me.linkZoomIn.Name = "linkZoomIn"
        Me.linkZoomIn.Size = New System.Drawing.Size(16, 16)
        Me.linkZoomIn.ImageList = mdlImageData.mainImageList
        Me.linkZoomIn.ImageIndex = IMG_ZOOMIN
        Me.linkZoomIn.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'linkZoomOut
        '
        Me.linkZoomOut.Location = New System.Drawing.Point(1, 147)
        Me.linkZoomOut.Name = "linkZoomOut"
        Me.linkZoomOut.TabIndex = 0
        Me.linkZoomOut.Size = New System.Drawing.Size(16, 16)
        Me.linkZoomOut.ImageList = mdlImageData.mainImageList
        Me.linkZoomOut.ImageIndex = IMG_ZOOMOUT
        Me.linkZoomOut.Cursor = System.Windows.Forms.Cursors.Hand

    End Sub

#Region "ImageBox相关方法属性"

    ''' <summary>
    ''' Minimum height: the Resize handler keeps the control at least mHeight + 1, so a height of 10
    ''' becomes 17.
    ''' </summary>
    Dim mHeight As Integer = 16 '控件的高度
    Private winStyle As Integer '控件的样式
    Private Const GWL_EXSTYLE As Integer = (-20) '控件的样式
    Private mReadOnly As Boolean = False

    Private Sub ImageBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Height <= mHeight Then Me.Height = mHeight + 1
    End Sub

    ''' <summary>
    ''' Row id used in every query; 0 means no record, and PopRefer then does nothing.
    ''' </summary>
    Private mRecordID As Integer
    Private mFieldName As String
    Private mTableName As String

    Public Sub SetImageInfo(ByVal id As Integer, ByVal tablename As String, ByVal fieldname As String)
        mRecordID = id
        mFieldName = fieldname
        mTableName = tablename
        ' Clearing the image matters because DisplayPicture reports any image still present when
        ' the new row's column is null.
        Picture1.Image = Nothing
    End Sub

    ''' <summary>
    ''' Other border values, such as Fixed3D, change pnl but leave btn's height as it was.
    ''' </summary>
    Public Shadows Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return pnl.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            pnl.BorderStyle = Value
            If Value = System.Windows.Forms.BorderStyle.None Then
                btn.Height = mHeight - 1
            ElseIf Value = System.Windows.Forms.BorderStyle.FixedSingle Then
                btn.Height = mHeight
            End If
        End Set
    End Property

    Public Property OnlyRead() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mReadOnly = Value
            ' Read-only hides only the open/save/delete panel; the zoom labels stay usable.
            pnlEdit.Visible = Not Value
        End Set
    End Property

    ''' <summary>
    ''' The limit is half the primary screen. AutoSize is used only to read the image's natural
    ''' size. Each pass halves both sides and multiplies mtimes by 4, because the area shrinks to a
    ''' quarter. Example: on a 1920x1080 screen the limit is 960x540, and a 2000x1200 image goes to
    ''' 1000x600 and then to 500x300, so the tooltip reads 1/16.
    ''' </summary>
    Public Sub AdjustPictureSize()
        Dim size1 As Size = Screen.PrimaryScreen.Bounds.Size
        Dim mtimes As Integer
        size1.Height = size1.Height / 2
        size1.Width = size1.Width / 2
        Picture1.SizeMode = PictureBoxSizeMode.AutoSize
        Dim size2 As Size = Picture1.Size
        ' Mono draws a 24-bit image (bmp, jpg) in a box no larger than the image not at all, so
        ' the box is one pixel larger than the measured size.
        Picture1.SizeMode = PictureBoxSizeMode.Normal
        Picture1.Size = size2 + New Size(1, 1)
        mtimes = 1
        ' Stretching is switched on only when the image had to shrink; otherwise it stays Normal
        ' at its natural size plus one pixel.
        If size2.Height > size1.Height Or size2.Width > size1.Width Then
            Do While size2.Width > size1.Width Or size2.Height > size1.Height
                size2.Height = size2.Height / 2
                size2.Width = size2.Width / 2
                mtimes = mtimes * 4
            Loop
            Picture1.SizeMode = PictureBoxSizeMode.StretchImage
            Picture1.Size = size2
        End If
        If mtimes > 1 Then
            ToolTip1.SetToolTip(Picture1, "原图片的1/" & mtimes.ToString)
        Else
            ToolTip1.SetToolTip(Picture1, "原始大小")
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the row holds image bytes. Otherwise it returns whether Picture1 already
    ''' holds an image, such as one opened but not saved. PopRefer passes the result as hasData so
    ''' the pop-up widens to the picture.
    ''' </summary>
    Private Function DisplayPicture() As Boolean
        Dim sql As String
        Dim tb As DataTable
        Dim data() As Byte
        Dim memory As IO.MemoryStream
        sql = "select " & mFieldName & " from " & mTableName & " where id=" & mRecordID.ToString
        tb = cBase.GetDataset(sql, CommandType.Text).Tables(0)
        If tb.Rows.Count > 0 AndAlso Not tb.Rows(0)(mFieldName).Equals(DBNull.Value) Then
            data = CType(tb.Rows(0)(mFieldName), Byte())
            memory = New IO.MemoryStream(data)
            ' The stream stays open: the image reads from it for as long as it lives.
            Me.Picture1.Image = Image.FromStream(memory)
            AdjustPictureSize()
            Return True
        Else
            Return Not Picture1.Image Is Nothing
        End If
    End Function

    ''' <summary>
    ''' Encodes the current image in its own RawFormat and writes the bytes through a parameter.
    ''' Sizes are rounded to KB with CInt: 300000 bytes is shown as 293KB.
    ''' </summary>
    Private Sub SavePicture()
        Dim connsave As SqlClient.SqlConnection = Nothing
        Dim memory As IO.MemoryStream = Nothing
        Try
            memory = New IO.MemoryStream()
            Me.Picture1.Image.Save(memory, Me.Picture1.Image.RawFormat)
            Dim data As Byte() = memory.ToArray()
            Dim size As Integer = data.Length

            If size > MaxImageSize Then
                MsgBox("图片太大(" & CInt(size / 1024).ToString & "KB)，超过允许的范围(" & CInt(MaxImageSize / 1024).ToString & "KB)，请另选一张图片。")
            Else
                Dim sql As String = "update " & mTableName & " set " & mFieldName & "=@Picture where id=" & mRecordID.ToString
                connsave = New SqlClient.SqlConnection(ConnectionString)
                Dim commandSave As New SqlClient.SqlCommand(sql, connsave)
                With commandSave
                    .Parameters.Add(New SqlClient.SqlParameter("@Picture", SqlDbType.Image)).Value = data
                End With
                connsave.Open()
                commandSave.ExecuteNonQuery()
            End If
        Catch ex As Exception
            MsgBox("出现" & ex.Message & "错误，不能完成保存操作。")
        End Try
        ' Runs on the success, too-large and error paths alike, so the connection is closed in all
        ' three.
        If Not connsave Is Nothing Then connsave.Close()
        memory.Close()
    End Sub

    Private Sub DeletePicture()
        Dim sql As String
        ' The database column is cleared first, then the shown image; the pop-up keeps its current
        ' size.
        sql = "update " & mTableName & " set " & mFieldName & "=null where id=" & mRecordID.ToString
        cBase.ExecuteNonQuery(sql, CommandType.Text)
        Picture1.Image = Nothing
    End Sub

    ''' <summary>
    ''' Only loads the file into Picture1; nothing reaches the database until the save link is used.
    ''' </summary>
    Private Sub OpenPicture()
        With OpenFileDialog1
            .InitialDirectory = "C:\"
            .Filter = "所有图片文件(*.bmp,*.jpg,*.gif)|*.bmp;*.gif;*.jpg;*.ico"
            .FilterIndex = 1
        End With

        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Me.Picture1.Image = Image.FromFile(OpenFileDialog1.FileName)
            AdjustPictureSize()
        End If
    End Sub

    Dim mShowModelForm As Boolean = True
    Public Property ShowModelForm() As Boolean
        Get
            Return mShowModelForm
        End Get
        Set(ByVal Value As Boolean)
            mShowModelForm = Value
            With frmPop
                ' The backing field is already stored, so the choice still applies when frmPop is
                ' created later.
                If frmPop Is Nothing Then Exit Property
                If Value Then
                    btn.Font = New Font("宋体", 8.5)
                    btn.Text = "…"
                    .FormBorderStyle = FormBorderStyle.SizableToolWindow
                    .ControlBox = True
                Else
                    btn.Font = New Font("Marlett", 10.5, FontStyle.Bold, GraphicsUnit.Point, CType(2, Byte))
                    btn.Text = "6"
                    .FormBorderStyle = FormBorderStyle.FixedSingle
                    .ControlBox = False
                    .Text = ""
                End If
                .Visible = False
                .ShowInTaskbar = False
            End With

        End Set
    End Property

    ''' <summary>
    ''' Without keepsize the pop-up is at least as wide as the control and the edit panel plus 16.
    ''' Example: control 100 wide gives c = 128; with a picture 300x200 the form is 301x218, or
    ''' 309x240 in modal mode, which adds room for its border and caption.
    ''' </summary>
    Private Sub SetpnlPopLocation(Optional ByVal hasData As Boolean = False, Optional ByVal keepsize As Boolean = False)
        ' Converts the control's bounds to screen coordinates, so the control must already have a
        ' parent.
        Dim reOwner As Rectangle = Me.Parent.RectangleToScreen(New Rectangle(Me.Location, Me.Size))
        Dim RectScreen As Rectangle = Screen.PrimaryScreen.Bounds

        With frmPop
            .Visible = False
            .Left = reOwner.X
            .Top = reOwner.Y + reOwner.Height + 1
            If Not keepsize Then
                Dim c As Integer = Math.Max(reOwner.Width, pnlEdit.Width + 16)
                If hasData Then
                    .Width = Math.Max(Picture1.Width + 1, c)
                Else
                    .Width = c
                End If
                .Height = Picture1.Height + pnlEdit.Height + 2
                If ShowModelForm Then
                    .Width = .Width + 8
                    .Height = .Height + 22
                End If
            End If
            Picture1.Left = (.Width - Picture1.Width) / 2
            Picture1.Top = 0

            ' The edit panel sits along the bottom and is brought in front so the picture cannot
            ' cover it.
            pnlEdit.Top = .Height - pnlEdit.Height - 2
            pnlEdit.BringToFront()

            With frmPop
                ' Right-aligns the pop-up with the control, replacing the earlier Left. It is then
                ' kept on screen horizontally and, when it would end within 30 pixels of the
                ' bottom, moved above the control instead.
                .Left = reOwner.Left + reOwner.Width - .Width
                If .Left < 0 Then .Left = IIf(reOwner.X > 0, reOwner.X, 0)
                If .Left + frmPop.Width > RectScreen.Width Then .Left = .Left - (.Left + frmPop.Width - RectScreen.Width)
                If .Top + frmPop.Height > RectScreen.Height - 30 Then .Top = .Top - .Height - reOwner.Height
            End With

            ' The zoom labels sit just under the picture, 17 pixels apart.
            linkZoomOut.Location = New Point(1, Picture1.Height + 1)
            linkZoomIn.Location = New Point(18, Picture1.Height + 1)

            .Visible = True
        End With
    End Sub

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.Click
        PopRefer(Not frmPop.Visible)
    End Sub

    Public Sub HidePnlPop()
        frmPop.Visible = False
    End Sub

    ''' <summary>
    ''' Each opening rereads the column, so stored data replaces an unsaved image that was opened
    ''' earlier.
    ''' </summary>
    Private Sub PopRefer(ByVal blnpop As Boolean)
        If mRecordID = 0 Then Exit Sub
        If Not blnpop Then
            HidePnlPop()
        Else
            ' Manual start position keeps the Left and Top computed by SetpnlPopLocation when the
            ' form is shown.
            frmPop.TopLevel = True
            frmPop.StartPosition = FormStartPosition.Manual
            SetpnlPopLocation(DisplayPicture)
            If mShowModelForm Then
                ' ShowDialog blocks until the pop-up is closed. The layout step left it visible,
                ' and a visible form cannot be shown as a dialog.
                frmPop.Visible = False
                frmPop.ShowDialog(Me.FindForm)
            Else
                frmPop.Visible = True
                frmPop.Focus()
            End If
        End If

    End Sub

    Private Sub linkDelete_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkDelete.LinkClicked
        DeletePicture()
    End Sub

    Private Sub linkSave_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkSave.LinkClicked
        SavePicture()
    End Sub

    Private Sub linkOpen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkOpen.LinkClicked
        OpenPicture()
        ' The layout is redone even when the file dialog was cancelled, using whatever picture is
        ' current.
        SetpnlPopLocation(True)
    End Sub

    Public Overrides Property Text() As String
        Get
            Return txt.Text
        End Get
        Set(ByVal Value As String)
            txt.Text = Value
        End Set
    End Property

    Public Sub SelectAll()
        txt.SelectAll()
    End Sub


    Private Sub ImageBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then HidePnlPop()
    End Sub

    Private Sub ImageBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        HidePnlPop()
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        ' FindForm can still be Nothing here; then no Move handler is attached.
        AddParentMoveHandler()
    End Sub

    Public Sub AddParentMoveHandler()
        '如果控件不可见则会返回NuLL
        If Not Me.FindForm Is Nothing Then
            '为了不使事件重复触发，先清除，再添加
            RemoveHandler Me.FindForm.Move, AddressOf Me.frmParent_Move
            AddHandler Me.FindForm.Move, AddressOf Me.frmParent_Move
        End If
    End Sub

    Private Sub frmParent_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        If frmPop Is Nothing Then Exit Sub
        ' keepsize only repositions the open pop-up; its size and the picture scale stay
        ' unchanged.
        If frmPop.Visible Then SetpnlPopLocation(, True)
    End Sub

    Private Sub Picture1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        ' The pop-up's window handle is passed as an Int32.
        Drop_Win(frmPop.Handle.ToInt32)
    End Sub

    Private Sub frmPop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles frmPop.MouseDown
        Drop_Win(frmPop.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' Both labels share this handler. The label named linkZoomOut enlarges by 1.5 only while the
    ''' result fits the screen; linkZoomIn shrinks by 1.5 with no lower limit. Example: 400x300
    ''' becomes 600x450, and back again.
    ''' </summary>
    Private Sub linkZoomIn_LinkClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles linkZoomIn.Click, linkZoomOut.Click
        If Picture1.Image Is Nothing Then Exit Sub
        Dim temp As Label = CType(sender, Label)
        Dim rect As Rectangle
        If temp.Equals(linkZoomOut) Then
            rect = Screen.PrimaryScreen.Bounds
            If Picture1.Height * 1.5 <= rect.Height Then
                If Picture1.Width * 1.5 <= rect.Width Then
                    frmPop.Visible = False
                    Picture1.SizeMode = PictureBoxSizeMode.StretchImage
                    Picture1.Width *= 1.5
                    Picture1.Height *= 1.5
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Else
            frmPop.Visible = False
            Picture1.SizeMode = PictureBoxSizeMode.StretchImage
            Picture1.Width /= 1.5
            Picture1.Height /= 1.5
        End If
        ' The tooltip is cleared because the 1/n ratio set by AdjustPictureSize no longer holds
        ' after zooming.
        ToolTip1.SetToolTip(Picture1, "")
        SetpnlPopLocation(True)
    End Sub

#End Region

End Class
