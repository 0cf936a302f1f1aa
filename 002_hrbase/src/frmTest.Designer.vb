Partial Class frmTest
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As hr_base.myDateTimePicker
    Friend WithEvents ImageBox1 As hr_base.ImageBox
    Friend WithEvents BlobFileBox1 As hr_base.BlobFileBox
    Friend WithEvents PopupFormTextBox1 As hr_base.PopupFormTextBox
    Friend WithEvents btnClearAllSubRecord As System.Windows.Forms.Button
    Friend WithEvents TreeViewBox1 As hr_base.TreeViewBox
    Friend WithEvents MemoTextbox1 As hr_base.MemoTextbox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As hr_base.myTextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents tvStructItem As hr_base.dbTreeView_Level2
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents btnNewSubRecord As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents btnRandomName As System.Windows.Forms.Button
    Friend WithEvents btnRandom As System.Windows.Forms.Button
    Friend WithEvents cbUnitType As hr_base.myCombobox
    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '窗体重写 dispose 以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New hr_base.myDateTimePicker()
        Me.ImageBox1 = New hr_base.ImageBox()
        Me.BlobFileBox1 = New hr_base.BlobFileBox()
        Me.PopupFormTextBox1 = New hr_base.PopupFormTextBox()
        Me.TreeViewBox1 = New hr_base.TreeViewBox()
        Me.MemoTextbox1 = New hr_base.MemoTextbox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox3 = New hr_base.myTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.btnRandomName = New System.Windows.Forms.Button()
        Me.btnRandom = New System.Windows.Forms.Button()
        Me.tvStructItem = New hr_base.dbTreeView_Level2()
        Me.cbUnitType = New hr_base.myCombobox()
        Me.btnNewSubRecord = New System.Windows.Forms.Button()
        Me.btnClearAllSubRecord = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(88, 0)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(120, 21)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = ""
        '
        'Button1
        '
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(208, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "生成存储过程"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Button2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button2.Location = New System.Drawing.Point(541, 62)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(120, 32)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "根据系统结构生成所有表"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(541, 0)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 24)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "测试frmViewWizard"
        '
        'Button4
        '
        Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(541, 32)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(120, 24)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "测试frmCondition"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(296, 0)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(240, 160)
        Me.TextBox2.TabIndex = 6
        Me.TextBox2.Text = "TextBox2"
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(8, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 14)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "treeviewbox"
        '
        'Label2
        '
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(8, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 14)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "popformbox"
        '
        'Label3
        '
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(8, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 14)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "mydtpicker"
        '
        'Label4
        '
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(8, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 14)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "blobfilebox"
        '
        'Label5
        '
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(8, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 14)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "table name"
        '
        'Label6
        '
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(8, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 14)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "imagebox"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.DefValue = myDateTimePicker.DefaultValue.Empty
        Me.DateTimePicker1.Location = New System.Drawing.Point(88, 62)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(208, 21)
        Me.DateTimePicker1.TabIndex = 7
        Me.DateTimePicker1.Value = New Date(2003, 9, 26, 9, 46, 10, 510)
        '
        'ImageBox1
        '
        Me.ImageBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImageBox1.Location = New System.Drawing.Point(88, 104)
        Me.ImageBox1.Name = "ImageBox1"
        Me.ImageBox1.OnlyRead = False
        Me.ImageBox1.ShowModelForm = False
        Me.ImageBox1.Size = New System.Drawing.Size(208, 17)
        Me.ImageBox1.TabIndex = 20
        '
        'BlobFileBox1
        '
        Me.BlobFileBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BlobFileBox1.Location = New System.Drawing.Point(88, 85)
        Me.BlobFileBox1.Name = "BlobFileBox1"
        Me.BlobFileBox1.OnlyRead = False
        Me.BlobFileBox1.Size = New System.Drawing.Size(208, 17)
        Me.BlobFileBox1.TabIndex = 21
        '
        'PopupFormTextBox1
        '
        Me.PopupFormTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PopupFormTextBox1.Location = New System.Drawing.Point(88, 43)
        Me.PopupFormTextBox1.Name = "PopupFormTextBox1"
        Me.PopupFormTextBox1.PopupFormClassName = Nothing
        Me.PopupFormTextBox1.ShowModelForm = True
        Me.PopupFormTextBox1.Size = New System.Drawing.Size(208, 17)
        Me.PopupFormTextBox1.TabIndex = 22
        '
        'TreeViewBox1
        '
        Me.TreeViewBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TreeViewBox1.CollectID = 0
        Me.TreeViewBox1.CPtrMember = Nothing
        Me.TreeViewBox1.DataSource = Nothing
        Me.TreeViewBox1.DispInTextBoxMember = ""
        Me.TreeViewBox1.DisplayMember = ""
        Me.TreeViewBox1.Location = New System.Drawing.Point(88, 24)
        Me.TreeViewBox1.Name = "TreeViewBox1"
        Me.TreeViewBox1.OnlyRead = False
        Me.TreeViewBox1.PidMember = Nothing
        Me.TreeViewBox1.Size = New System.Drawing.Size(208, 17)
        Me.TreeViewBox1.Sizeable = False
        Me.TreeViewBox1.TabIndex = 23
        Me.TreeViewBox1.TextboxReadonly = False
        Me.TreeViewBox1.TVBoxStyle = TreeViewBoxStyle.UnChecked
        Me.TreeViewBox1.Value = Nothing
        Me.TreeViewBox1.ValueMember = Nothing
        '
        'MemoTextbox1
        '
        Me.MemoTextbox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MemoTextbox1.Line = 0
        Me.MemoTextbox1.Location = New System.Drawing.Point(88, 122)
        Me.MemoTextbox1.Name = "MemoTextbox1"
        Me.MemoTextbox1.OnlyRead = False
        Me.MemoTextbox1.Size = New System.Drawing.Size(208, 17)
        Me.MemoTextbox1.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(8, 122)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 14)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "memobox"
        '
        'TextBox3
        '
        Me.TextBox3.DType = mdlConst.EditType.None
        Me.TextBox3.Location = New System.Drawing.Point(88, 140)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.RegularExpression = "\d{18}|\d{17}X|\d{15}"
        Me.TextBox3.Size = New System.Drawing.Size(208, 21)
        Me.TextBox3.TabIndex = 26
        Me.TextBox3.Text = "123456789012345"
        '
        'Label8
        '
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(8, 138)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 32)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "mytextboxt身份证测试"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(541, 96)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(120, 24)
        Me.Button5.TabIndex = 28
        Me.Button5.Text = "得到汉字拼音"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(541, 128)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(120, 24)
        Me.Button6.TabIndex = 29
        Me.Button6.Text = "generateTrigger"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(541, 200)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(120, 24)
        Me.Button8.TabIndex = 31
        Me.Button8.Text = "测试chart"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(541, 160)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(120, 32)
        Me.Button9.TabIndex = 32
        Me.Button9.Text = "grant all procedure"
        '
        'btnRandomName
        '
        Me.btnRandomName.Location = New System.Drawing.Point(541, 232)
        Me.btnRandomName.Name = "btnRandomName"
        Me.btnRandomName.Size = New System.Drawing.Size(120, 24)
        Me.btnRandomName.TabIndex = 34
        Me.btnRandomName.Text = "生成随机姓名"
        '
        'btnRandom
        '
        Me.btnRandom.Location = New System.Drawing.Point(541, 264)
        Me.btnRandom.Name = "btnRandom"
        Me.btnRandom.Size = New System.Drawing.Size(120, 24)
        Me.btnRandom.TabIndex = 33
        Me.btnRandom.Text = "生成随机数"
        '
        'tvStructItem
        '
        Me.tvStructItem.AllowEdit = False
        Me.tvStructItem.CPtrMember = Nothing
        Me.tvStructItem.DisplayMember = ""
        Me.tvStructItem.HasChild = False
        Me.tvStructItem.HasImage = False
        Me.tvStructItem.HideSelection = False
        Me.tvStructItem.ImageIndex = -1
        Me.tvStructItem.IsCondition = True
        Me.tvStructItem.Level = 3
        Me.tvStructItem.Location = New System.Drawing.Point(296, 192)
        Me.tvStructItem.Name = "tvStructItem"
        Me.tvStructItem.PidMember = Nothing
        Me.tvStructItem.PIDValue = -1
        Me.tvStructItem.rootText = Nothing
        Me.tvStructItem.SelectedImageIndex = -1
        Me.tvStructItem.Size = New System.Drawing.Size(240, 200)
        Me.tvStructItem.Sorted = True
        Me.tvStructItem.TabIndex = 35
        Me.tvStructItem.ValueMember = Nothing
        '
        'cbUnitType
        '
        Me.cbUnitType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnitType.ItemHeight = 12
        Me.cbUnitType.Location = New System.Drawing.Point(296, 168)
        Me.cbUnitType.MaxDropDownItems = 15
        Me.cbUnitType.Name = "cbUnitType"
        Me.cbUnitType.Size = New System.Drawing.Size(240, 20)
        Me.cbUnitType.TabIndex = 36
        '
        'btnNewSubRecord
        '
        Me.btnNewSubRecord.Location = New System.Drawing.Point(541, 296)
        Me.btnNewSubRecord.Name = "btnNewSubRecord"
        Me.btnNewSubRecord.Size = New System.Drawing.Size(120, 24)
        Me.btnNewSubRecord.TabIndex = 37
        Me.btnNewSubRecord.Text = "生成子集新记录"
        '
        'btnClearAllSubRecord
        '
        Me.btnClearAllSubRecord.Location = New System.Drawing.Point(544, 328)
        Me.btnClearAllSubRecord.Name = "btnClearAllSubRecord"
        Me.btnClearAllSubRecord.Size = New System.Drawing.Size(120, 24)
        Me.btnClearAllSubRecord.TabIndex = 38
        Me.btnClearAllSubRecord.Text = "清空子集记录"
        '
        'frmTest
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(664, 397)
        Me.Controls.Add(Me.btnClearAllSubRecord)
        Me.Controls.Add(Me.btnNewSubRecord)
        Me.Controls.Add(Me.cbUnitType)
        Me.Controls.Add(Me.tvStructItem)
        Me.Controls.Add(Me.btnRandomName)
        Me.Controls.Add(Me.btnRandom)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.MemoTextbox1)
        Me.Controls.Add(Me.TreeViewBox1)
        Me.Controls.Add(Me.PopupFormTextBox1)
        Me.Controls.Add(Me.BlobFileBox1)
        Me.Controls.Add(Me.ImageBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DateTimePicker1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmTest"
        Me.ShowInTaskbar = False
        Me.Text = "测试期间使用的窗体"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
