' Fills the domain combo box when the form loads by listing LDAP directories through a SQL Server
' connection made with the shared server name, user name and decrypted password.
Imports System.collections.specialized

Partial Public Class frmAdUsers
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private Function GetDomainList() As StringCollection
        ' Any failure while connecting or enumerating is caught and ignored, so the combo box may
        ' stay empty or partly filled.
        Try
            Dim dlist As StringCollection
            Dim sdomain As String
            Dim sqlServer As New SQLDMO.SQLServer
            sqlServer.Connect(ServerName, UserName, decrypt(UserPsd))
            dlist = sqlServer.EnumDirectories("ldap://")
            Dim sc As StringEnumerator = dlist.GetEnumerator()
            While sc.MoveNext()
                sdomain = sc.Current
                Me.cbDomain.Items.Add(sdomain.ToString)
            End While

        Catch eoor As Exception
            'Error in enumlagedDirectory, maybe we are working offline
        End Try
    End Function

    Private Sub frmAdUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetDomainList()
    End Sub
End Class
