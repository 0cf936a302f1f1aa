' A user control that stores one document file in a single binary column of one database row, and
' lets the user import, open or clear it through three link labels. SetBlobInfo must be called
' first, because the table, column and row id it records are built into every SQL statement the
' links run. Import reads the chosen file and adds a one-byte type code and a trailing byte, then
' writes the bytes with a parameterized update. Display reads the bytes back and strips those two
' bytes. It then writes a temp file whose extension comes from the type code and opens it in
' Internet Explorer.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data
Public Class BlobFileBox
    Inherits System.Windows.Forms.UserControl
    Private Const GWL_EXSTYLE As Integer = (-20)
    Private mHeight As Integer = 16
    Private winStyle As Integer
    ''' <summary>
    ''' Any height of 16 or less, e.g. 10, becomes 17. Setting Height here raises Resize again, and
    ''' 17 then passes the check, so the handler does not loop.
    ''' </summary>
    Private Sub BlobFileBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If (Me.Height <= mHeight) Then
            Me.Height = mHeight + 1
        End If
    End Sub

    Public Property BorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return Me.pnl.BorderStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            Me.pnl.BorderStyle = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private ID As Integer
    Private FieldName As String
    Private TableName As String

    ''' <summary>
    ''' Call this before any link is clicked. The names are concatenated into SQL text as given, so
    ''' tablename and fieldname must be valid identifiers, and id selects the row through its id
    ''' column.
    ''' </summary>
    Public Sub SetBlobInfo(ByVal id As Integer, ByVal tablename As String, ByVal fieldname As String)
        Me.ID = id : Me.FieldName = fieldname : Me.TableName = tablename
    End Sub

    Private mReadOnly As Boolean = False
    Public Property OnlyRead() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mReadOnly = Value
            ' When read-only, the panel is shifted right so that only a strip as wide as
            ' linkDisplay stays inside the control's right edge. Otherwise the whole panel sits
            ' flush with that edge. The position uses the Width at the moment this is set.
            If Value Then
                Me.pnlEdit.Left = Me.Width - Me.linkDisplay.Width
            Else
                Me.pnlEdit.Left = Me.Width - Me.pnlEdit.Width
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the row exists and the column is not null, even if launching the viewer
    ''' then fails. Returns False when nothing is stored. The link handler ignores the result.
    ''' </summary>
    Private Function DisplayFile() As Boolean
        Dim sSql As String = "select " + FieldName + " from " + TableName + " where id=" + Me.ID.ToString
        Dim dtblFile As DataTable = hr_base.cBase.GetDataset(sSql, CommandType.Text).Tables(0)
        If dtblFile.Rows.Count > 0 AndAlso Not dtblFile.Rows(0).Item(FieldName).Equals(System.DBNull.Value) Then
            ' The layout comes from ImportFile: file bytes, then the type code, then one extra
            ' byte. E.g. a 1000-byte PDF is stored as 1002 bytes with code 3 at index 1000, so
            ' exactly the first 1000 bytes are written back out.
            Dim buffer() As Byte = CType(dtblFile.Rows(0).Item(FieldName), Byte())
            Dim completeCount As Int32 = buffer.Length '加上文件类型
            Dim filetype As Byte = buffer(completeCount - 2)
            'get the path of the current application
            Dim tempFilePath As String = IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "temp." & GetFileExtendName(filetype))
            Dim fs As FileStream = New FileStream(tempFilePath, FileMode.Create)
            'write to disk
            fs.Write(buffer, 0, completeCount - 2)
            'close file stream
            fs.Close()
            Dim cmd As String = "C:\Program Files\Internet Explorer\IEXPLORE.EXE "
            Try
                ' Double quotes keep a startup path with spaces as one argument. Shell returns
                ' without waiting for the browser.
                Shell(cmd & """" & tempFilePath & """", AppWinStyle.NormalFocus)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
            Return True
        End If
        Return False
    End Function

    Private Sub DeleteFile()
        ' Only the column is cleared; the row itself is kept.
        Dim sSql As String = "update " + TableName + " set " + FieldName + "=null where id=" + Me.ID.ToString
        hr_base.cBase.ExecuteNonQuery(sSql, CommandType.Text)
    End Sub

    Private Sub ImportFile()
        With Me.OpenFileDialog1
            .InitialDirectory = "C:\"
            .Filter = "所有支持的文件(*.doc,*.xls,*.pdf)|*.doc;*.xls;*.pdf"
        End With
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim fullpath As String = OpenFileDialog1.FileName
            'check the file
            Dim fs As FileStream
            Dim conn As SqlConnection
            Try
                fs = New FileStream(fullpath, FileMode.Open)
                Dim len As Int64 = fs.Length
                ' The length is checked before any bytes are read. The message shows both sizes in
                ' KB as length / 1024, rounded by CInt.
                If len > MaxFileSize Then
                    MsgBox("文件太大(" + CInt(len / 1024).ToString + "KB)，超过允许的范围(" + CInt(MaxFileSize / 1024).ToString + "KB)，请另选一个文件。")
                    fs.Close()
                    Exit Sub
                End If
                ' VB array bounds are inclusive, so this allocates len + 2 bytes: content at
                ' 0..len-1, the type code at len and a zero byte at len + 1. These are the two
                ' bytes DisplayFile drops.
                Dim buffer(CInt(len + 1)) As Byte
                fs.Read(buffer, 0, CInt(len))
                buffer(CInt(len)) = GetFileType(fullpath)
                'save to database
                Dim sql As String = "update " + TableName + " set " + FieldName + "=@arrFile where id=" + Me.ID.ToString
                conn = New SqlConnection(mBase.ConnectionString)
                Dim cmd As New SqlCommand(sql, conn)
                With cmd
                    ' The bytes are sent as a parameter typed Image, so binary content reaches the
                    ' server without being turned into text.
                    .Parameters.Add(New SqlParameter("@arrFile", SqlDbType.Image)).Value = buffer
                End With
                conn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox("出现" + ex.Message + "错误，不能完成导入操作。")
            End Try
            ' Cleanup runs after the Try whether or not an error was shown; the connection is
            ' closed before the file stream.
            If Not conn Is Nothing Then conn.Close()
            If Not fs Is Nothing Then fs.Close()
        End If
    End Sub

    ''' <summary>
    ''' These codes are stored in the last-but-one byte of each blob. Their names double as the temp
    ''' file extension, so renaming a member changes the extension used on display.
    ''' </summary>
    Private Enum filetype
        doc = 1
        xls = 2
        pdf = 3
    End Enum

    Private Function GetFileType(ByVal filename As String) As Byte
        ' Only the last three characters are compared, ignoring case, e.g. "Plan.XLS" gives 2. Any
        ' other ending, such as ".docx" (which reads as "ocx"), returns 0.
        Dim ext As String = Microsoft.VisualBasic.Right(filename, 3).ToLower
        Select Case ext
            Case "doc"
                Return filetype.doc
            Case "xls"
                Return filetype.xls
            Case "pdf"
                Return filetype.pdf
        End Select
        Return 0
    End Function

    Private Function GetFileExtendName(ByVal t As Byte) As String
        Return CType(t, filetype).ToString
    End Function

    Private Sub linkDelete_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkDelete.LinkClicked
        DeleteFile()
    End Sub

    ''' <summary>
    ''' Text reads and writes the label's caption, not the control's own text.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return Me.lbl.Text
        End Get
        Set(ByVal Value As String)
            Me.lbl.Text = Value
        End Set
    End Property

    Private Sub linkDisplay_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkDisplay.LinkClicked
        DisplayFile()
    End Sub

    Private Sub linkImport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkImport.LinkClicked
        ImportFile()
    End Sub
End Class
