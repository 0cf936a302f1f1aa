Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
                dgFunction.Dispose()
                dgViewM.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '必需的 Windows Form 设计器变量
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows Form 设计器所必需的
    '可以使用 Windows Form 设计器来修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents dgFunction As System.Windows.Forms.DataGrid
    Friend WithEvents tpFormula As System.Windows.Forms.TabPage
    Friend WithEvents tpParam As System.Windows.Forms.TabPage
    Friend WithEvents tpViewManager As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents dgViewM As System.Windows.Forms.DataGrid
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtConditionType As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFunctionType As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtViewType As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtMaxFileSize As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxImageSize As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents chkShowModelForm As System.Windows.Forms.CheckBox
    Friend WithEvents chkFldnameEditable As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowViewsFlds As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCalcuType As System.Windows.Forms.TextBox
    Friend WithEvents chkIncludeCode As System.Windows.Forms.CheckBox
    Friend WithEvents tSave As System.Windows.Forms.Button
    Friend WithEvents tfunction As System.Windows.Forms.Button

    ' 注意:  以下过程是 Windows Form 设计器所必需的
    ' 可以使用 Windows Form 设计器修改它。  
    ' 不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpViewManager = New System.Windows.Forms.TabPage()
        Me.dgViewM = New System.Windows.Forms.DataGrid()
        Me.tpFormula = New System.Windows.Forms.TabPage()
        Me.dgFunction = New System.Windows.Forms.DataGrid()
        Me.tpParam = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtMaxFileSize = New System.Windows.Forms.TextBox()
        Me.txtMaxImageSize = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkShowViewsFlds = New System.Windows.Forms.CheckBox()
        Me.chkFldnameEditable = New System.Windows.Forms.CheckBox()
        Me.chkShowModelForm = New System.Windows.Forms.CheckBox()
        Me.chkIncludeCode = New System.Windows.Forms.CheckBox()
        Me.txtCalcuType = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtConditionType = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtFunctionType = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtViewType = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tSave = New System.Windows.Forms.Button()
        Me.tfunction = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tpViewManager.SuspendLayout()
        CType(Me.dgViewM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpFormula.SuspendLayout()
        CType(Me.dgFunction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpParam.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.TabControl1.Controls.Add(Me.tpViewManager)
        Me.TabControl1.Controls.Add(Me.tpFormula)
        Me.TabControl1.Controls.Add(Me.tpParam)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(5, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(632, 433)
        Me.TabControl1.TabIndex = 1
        '
        'tpViewManager
        '
        Me.tpViewManager.Controls.Add(Me.dgViewM)
        Me.tpViewManager.Location = New System.Drawing.Point(4, 24)
        Me.tpViewManager.Name = "tpViewManager"
        Me.tpViewManager.Size = New System.Drawing.Size(624, 405)
        Me.tpViewManager.TabIndex = 2
        Me.tpViewManager.Text = "视图管理"
        '
        'dgViewM
        '
        Me.dgViewM.CaptionVisible = False
        Me.dgViewM.DataMember = ""
        Me.dgViewM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgViewM.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgViewM.Location = New System.Drawing.Point(0, 0)
        Me.dgViewM.Name = "dgViewM"
        Me.dgViewM.Size = New System.Drawing.Size(624, 405)
        Me.dgViewM.TabIndex = 1
        '
        'tpFormula
        '
        Me.tpFormula.Controls.Add(Me.dgFunction)
        Me.tpFormula.Location = New System.Drawing.Point(4, 24)
        Me.tpFormula.Name = "tpFormula"
        Me.tpFormula.Size = New System.Drawing.Size(624, 405)
        Me.tpFormula.TabIndex = 0
        Me.tpFormula.Text = "函数管理"
        '
        'dgFunction
        '
        Me.dgFunction.CaptionVisible = False
        Me.dgFunction.DataMember = ""
        Me.dgFunction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgFunction.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgFunction.Location = New System.Drawing.Point(0, 0)
        Me.dgFunction.Name = "dgFunction"
        Me.dgFunction.Size = New System.Drawing.Size(624, 405)
        Me.dgFunction.TabIndex = 0
        '
        'tpParam
        '
        Me.tpParam.Controls.Add(Me.GroupBox3)
        Me.tpParam.Controls.Add(Me.GroupBox2)
        Me.tpParam.Controls.Add(Me.GroupBox4)
        Me.tpParam.Location = New System.Drawing.Point(4, 24)
        Me.tpParam.Name = "tpParam"
        Me.tpParam.Size = New System.Drawing.Size(624, 405)
        Me.tpParam.TabIndex = 1
        Me.tpParam.Text = "参数设置"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.Panel2)
        Me.GroupBox3.Controls.Add(Me.txtCalcuType)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(296, 2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(328, 400)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TextBox1.Location = New System.Drawing.Point(3, 317)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(322, 80)
        Me.TextBox1.TabIndex = 20
        Me.TextBox1.Text = "TextBox1"
        Me.TextBox1.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtMaxFileSize)
        Me.Panel2.Controls.Add(Me.txtMaxImageSize)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.chkShowViewsFlds)
        Me.Panel2.Controls.Add(Me.chkFldnameEditable)
        Me.Panel2.Controls.Add(Me.chkShowModelForm)
        Me.Panel2.Controls.Add(Me.chkIncludeCode)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 192)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(322, 144)
        Me.Panel2.TabIndex = 19
        '
        'txtMaxFileSize
        '
        Me.txtMaxFileSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMaxFileSize.Location = New System.Drawing.Point(169, 115)
        Me.txtMaxFileSize.Name = "txtMaxFileSize"
        Me.txtMaxFileSize.Size = New System.Drawing.Size(114, 21)
        Me.txtMaxFileSize.TabIndex = 18
        Me.txtMaxFileSize.Text = ""
        '
        'txtMaxImageSize
        '
        Me.txtMaxImageSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMaxImageSize.Location = New System.Drawing.Point(169, 91)
        Me.txtMaxImageSize.Name = "txtMaxImageSize"
        Me.txtMaxImageSize.Size = New System.Drawing.Size(114, 21)
        Me.txtMaxImageSize.TabIndex = 17
        Me.txtMaxImageSize.Text = ""
        '
        'Label5
        '
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Location = New System.Drawing.Point(0, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(322, 24)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "上传的文件大小不能超过(KB)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(322, 24)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "上传的图片大小不能超过(KB)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkShowViewsFlds
        '
        Me.chkShowViewsFlds.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkShowViewsFlds.Location = New System.Drawing.Point(0, 66)
        Me.chkShowViewsFlds.Name = "chkShowViewsFlds"
        Me.chkShowViewsFlds.Size = New System.Drawing.Size(322, 22)
        Me.chkShowViewsFlds.TabIndex = 22
        Me.chkShowViewsFlds.Text = "查询窗口中只显示当前视图涉及的字段。"
        '
        'chkFldnameEditable
        '
        Me.chkFldnameEditable.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkFldnameEditable.Location = New System.Drawing.Point(0, 44)
        Me.chkFldnameEditable.Name = "chkFldnameEditable"
        Me.chkFldnameEditable.Size = New System.Drawing.Size(322, 22)
        Me.chkFldnameEditable.TabIndex = 10
        Me.chkFldnameEditable.Text = "设置系统结构时，可对新增字段的名称进行编辑。"
        '
        'chkShowModelForm
        '
        Me.chkShowModelForm.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkShowModelForm.Location = New System.Drawing.Point(0, 22)
        Me.chkShowModelForm.Name = "chkShowModelForm"
        Me.chkShowModelForm.Size = New System.Drawing.Size(322, 22)
        Me.chkShowModelForm.TabIndex = 11
        Me.chkShowModelForm.Text = "选择代码时，弹出窗体供选择(不选则是下拉框)。"
        '
        'chkIncludeCode
        '
        Me.chkIncludeCode.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkIncludeCode.Location = New System.Drawing.Point(0, 0)
        Me.chkIncludeCode.Name = "chkIncludeCode"
        Me.chkIncludeCode.Size = New System.Drawing.Size(322, 22)
        Me.chkIncludeCode.TabIndex = 23
        Me.chkIncludeCode.Text = "代码选择框中包括代码(如:10 北京)"
        '
        'txtCalcuType
        '
        Me.txtCalcuType.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtCalcuType.Location = New System.Drawing.Point(3, 32)
        Me.txtCalcuType.Multiline = True
        Me.txtCalcuType.Name = "txtCalcuType"
        Me.txtCalcuType.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCalcuType.Size = New System.Drawing.Size(322, 160)
        Me.txtCalcuType.TabIndex = 22
        Me.txtCalcuType.Text = ""
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Location = New System.Drawing.Point(3, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(322, 15)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "统计模板类型"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(296, 400)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "类型(每行一项)"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtConditionType)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtFunctionType)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtViewType)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 17)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(290, 380)
        Me.Panel1.TabIndex = 16
        '
        'txtConditionType
        '
        Me.txtConditionType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtConditionType.Location = New System.Drawing.Point(0, 316)
        Me.txtConditionType.Multiline = True
        Me.txtConditionType.Name = "txtConditionType"
        Me.txtConditionType.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtConditionType.Size = New System.Drawing.Size(290, 64)
        Me.txtConditionType.TabIndex = 18
        Me.txtConditionType.Text = ""
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(290, 20)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "条件类型"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFunctionType
        '
        Me.txtFunctionType.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFunctionType.Location = New System.Drawing.Point(0, 196)
        Me.txtFunctionType.Multiline = True
        Me.txtFunctionType.Name = "txtFunctionType"
        Me.txtFunctionType.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFunctionType.Size = New System.Drawing.Size(290, 100)
        Me.txtFunctionType.TabIndex = 16
        Me.txtFunctionType.Text = ""
        Me.txtFunctionType.Visible = False
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 176)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(290, 20)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "函数类型"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Visible = False
        '
        'txtViewType
        '
        Me.txtViewType.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtViewType.Location = New System.Drawing.Point(0, 15)
        Me.txtViewType.Multiline = True
        Me.txtViewType.Name = "txtViewType"
        Me.txtViewType.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtViewType.Size = New System.Drawing.Size(290, 161)
        Me.txtViewType.TabIndex = 14
        Me.txtViewType.Text = ""
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(290, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "视图类型"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 366)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(610, 3)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "GroupBox4"
        '
        'tSave
        '
        Me.tSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tSave.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.tSave.Location = New System.Drawing.Point(541, 3)
        Me.tSave.Name = "tSave"
        Me.tSave.Size = New System.Drawing.Size(90, 24)
        Me.tSave.TabIndex = 17
        Me.tSave.Text = "保存设置"
        '
        'tfunction
        '
        Me.tfunction.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tfunction.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.tfunction.Location = New System.Drawing.Point(444, 3)
        Me.tfunction.Name = "tfunction"
        Me.tfunction.Size = New System.Drawing.Size(90, 24)
        Me.tfunction.TabIndex = 18
        Me.tfunction.Text = "查看函数"
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(642, 443)
        Me.Controls.Add(Me.tfunction)
        Me.Controls.Add(Me.tSave)
        Me.Controls.Add(Me.TabControl1)
        Me.DockPadding.Bottom = 5
        Me.DockPadding.Left = 5
        Me.DockPadding.Right = 5
        Me.DockPadding.Top = 5
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.Text = "视图及参数设置"
        Me.TabControl1.ResumeLayout(False)
        Me.tpViewManager.ResumeLayout(False)
        CType(Me.dgViewM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpFormula.ResumeLayout(False)
        CType(Me.dgFunction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpParam.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
