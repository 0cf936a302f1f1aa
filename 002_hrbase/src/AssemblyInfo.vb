''' <summary>
''' Reads the program's assembly attributes; Title is the window title of frmMain and frmAbout.
''' </summary>
Public Class AssemblyInfo
    Public ReadOnly Property Title() As String
        Get
            Dim attrs() As Object = GetType(AssemblyInfo).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False)
            If attrs.Length = 0 Then Return ""
            Return CType(attrs(0), Reflection.AssemblyTitleAttribute).Title
        End Get
    End Property
End Class
