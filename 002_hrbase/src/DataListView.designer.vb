Partial Class DataListView
    Inherits System.Windows.Forms.ListView

    '重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Private WithEvents mTextBox As myTextBox
    Private WithEvents mTvBox As TreeViewBox
    Private WithEvents mDtPicker As myDateTimePicker
    Private WithEvents mComboBox As myCombobox
    Private WithEvents mCheckBox As myCheckBox
    Private WithEvents mMemoBox As MemoTextbox
    Private WithEvents mPopFormBox As PopupFormTextBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DataListView))
        Me.mTextBox = New hr_base.myTextBox
        Me.mDtPicker = New hr_base.myDateTimePicker
        Me.mTvBox = New hr_base.TreeViewBox
        Me.mMemoBox = New hr_base.MemoTextbox
        Me.mCheckBox = New hr_base.myCheckBox
        Me.mComboBox = New hr_base.myCombobox
        Me.mPopFormBox = New hr_base.PopupFormTextBox
        Me.SuspendLayout()
        '
        'mTextBox
        '
        Me.mTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mTextBox.DType = hr_base.mdlConst.EditType.None
        Me.mTextBox.Location = New System.Drawing.Point(443, 17)
        Me.mTextBox.Name = "mTextBox"
        Me.mTextBox.TabIndex = 0
        Me.mTextBox.Text = ""
        Me.mTextBox.Visible = False
        '
        'mDtPicker
        '
        Me.mDtPicker.DefValue = hr_base.myDateTimePicker.DefaultValue.Today
        Me.mDtPicker.Location = New System.Drawing.Point(17, 17)
        Me.mDtPicker.Name = "mDtPicker"
        Me.mDtPicker.TabIndex = 1
        Me.mDtPicker.Visible = False
        '
        'mTvBox
        '
        Me.mTvBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mTvBox.CollectID = 0
        Me.mTvBox.CPtrMember = Nothing
        Me.mTvBox.DataSource = Nothing
        Me.mTvBox.DispInTextBoxMember = ""
        Me.mTvBox.DisplayMember = ""
        Me.mTvBox.Location = New System.Drawing.Point(658, 17)
        Me.mTvBox.Name = "mTvBox"
        Me.mTvBox.OnlyRead = False
        Me.mTvBox.PidMember = Nothing
        Me.mTvBox.Size = New System.Drawing.Size(408, 20)
        Me.mTvBox.Sizeable = False
        Me.mTvBox.TabIndex = 2
        Me.mTvBox.TextboxReadonly = False
        Me.mTvBox.TVBoxStyle = hr_base.TreeViewBoxStyle.UnChecked
        Me.mTvBox.Value = Nothing
        Me.mTvBox.ValueMember = Nothing
        Me.mTvBox.Visible = False
        '
        'mMemoBox
        '
        Me.mMemoBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mMemoBox.Line = 0
        Me.mMemoBox.Location = New System.Drawing.Point(228, 17)
        Me.mMemoBox.Name = "mMemoBox"
        Me.mMemoBox.OnlyRead = False
        Me.mMemoBox.Size = New System.Drawing.Size(408, 20)
        Me.mMemoBox.TabIndex = 3
        Me.mMemoBox.Visible = False
        '
        'mCheckBox
        '
        Me.mCheckBox.Location = New System.Drawing.Point(119, 17)
        Me.mCheckBox.Name = "mCheckBox"
        Me.mCheckBox.TabIndex = 4
        Me.mCheckBox.Visible = False
        '
        'mComboBox
        '
        Me.mComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mComboBox.Location = New System.Drawing.Point(544, 17)
        Me.mComboBox.Name = "mComboBox"
        Me.mComboBox.TabIndex = 5
        Me.mComboBox.Visible = False
        '
        'mPopFormBox
        '
        Me.mPopFormBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mPopFormBox.PopupFormClassName = Nothing
        Me.mPopFormBox.Location = New System.Drawing.Point(17, 54)
        Me.mPopFormBox.Name = "mPopFormBox"
        Me.mPopFormBox.Size = New System.Drawing.Size(408, 20)
        Me.mPopFormBox.TabIndex = 0
        Me.mPopFormBox.Visible = False
        '
        'DataListView
        '
        Me.Controls.Add(Me.mTextBox)
        Me.Controls.Add(Me.mDtPicker)
        Me.Controls.Add(Me.mTvBox)
        Me.Controls.Add(Me.mMemoBox)
        Me.Controls.Add(Me.mCheckBox)
        Me.Controls.Add(Me.mComboBox)
        Me.Controls.Add(Me.mPopFormBox)
        Me.ResumeLayout(False)

    End Sub

End Class
