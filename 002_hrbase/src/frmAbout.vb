''' <summary>
''' 关于：程序的名称、版本和注册状态。
''' </summary>
Partial Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Shows the assembly's title attribute, or leaves the label empty when the assembly has
        ' none.
        lblTitle.Text = New AssemblyInfo().Title
        lblVersion.Text = "版本 " & GetType(frmAbout).Assembly.GetName().Version.ToString
        ' The register flag picks one of two fixed Chinese status texts.
        lblRegister.Text = IIf(mBase.IsRegister, "软件已注册", "软件还未注册")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub
End Class
