Partial Public Class frmrpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before any other setup touches the form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
    End Sub

End Class
