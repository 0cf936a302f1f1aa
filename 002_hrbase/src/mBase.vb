Imports Microsoft.ApplicationBlocks.Data
Imports Microsoft.Win32
Imports System.Data.DataRowVersion
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Module mBase

    ''' <summary>
    ''' Module-level connection and login state, shared by every part of the program that reads
    ''' mBase rather than passed between calls.
    ''' </summary>
    Public ConnectionString As String
    Public ServerName As String
    Public DatabaseName As String
    Public UserName, UserPsd As String
    Public IsWindowsUser As Boolean
    Public UserIsAdmin, IsRegister As Boolean

    ''' <summary>
    ''' Win32 window functions declared with Integer handles, so window handles are passed as 32-bit
    ''' values.
    ''' </summary>
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    Public Declare Function ReleaseCapture Lib "user32" () As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Object) As Integer

    ''' <summary>
    ''' &amp;HA1 is the WM_NCLBUTTONDOWN message and 2 is the HTCAPTION hit-test code; sent through
    ''' SendMessage after ReleaseCapture, they make Windows drag a window as if by its title bar.
    ''' </summary>
    Const HTCAPTION As Integer = 2
    Const NCLBUTTONCLICK As Integer = &HA1

    ''' <summary>
    ''' Entry point: runs frmMain's message loop, so the process ends when that form closes.
    ''' </summary>
    Public Sub Main()
        '调入窗体
        Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' Moves the window with the mouse while the left button stays down, as a drag of its caption.
    ''' </summary>
    Public Function Drop_Win(ByVal hWnd As Integer)
        Dim frm As Control = Control.FromHandle(New IntPtr(hWnd))
        ' The mouse start point and the form's start location are captured once, and each pass
        ' moves the form by the mouse's total offset. For example, start (100,50), mouse now at
        ' (130,45) and form at (200,200) puts the form at (230,195).
        Dim start As Point = Control.MousePosition, org As Point = frm.Location
        Do While Control.MouseButtons = MouseButtons.Left
            frm.Location = New Point(org.X + Control.MousePosition.X - start.X, org.Y + Control.MousePosition.Y - start.Y)
            ' DoEvents lets the form repaint and the mouse-button state refresh, which is what
            ' ends the loop. Sleep keeps the loop to roughly a hundred passes a second.
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Loop
    End Function

    ''' <summary>
    ''' Splits dispmember on SPLITSTRING (";") and joins those columns' values with LINKSTRING (a
    ''' space); "code;name" on a row with code 0102 and name Sales gives "0102 Sales". res starts as
    ''' Nothing, which concatenates as empty, and a missing column throws.
    ''' </summary>
    Public Function GetDisplay(ByVal dr As DataRow, ByVal dispmember As String) As String
        Dim s As String(), res As String
        s = Split(dispmember, SPLITSTRING)

        For i As Integer = 0 To s.Length - 1
            res = CType(res & IIf(i > 0, LINKSTRING, "") & dr.Item(s(i)), String)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Same join for a DataRowView, so bound list items display the same way; with no declared
    ''' return type, the string comes back as Object.
    ''' </summary>
    Public Function GetDisplay(ByVal dr As DataRowView, ByVal dispmember As String)
        Dim s As String(), res As String
        s = Split(dispmember, SPLITSTRING)

        For i As Integer = 0 To s.Length - 1
            res = CType(res & IIf(i > 0, LINKSTRING, "") & dr.Item(s(i)), String)
        Next
        Return res
    End Function

    Public Function encrypt(ByVal data As String) As String
        Dim b As Byte(), bres As Byte(), Key As Byte(), Iv As Byte()
        Try
            ' Text is turned into UTF-16 bytes, so decrypt must decode with Encoding.Unicode as
            ' well.
            b = System.Text.Encoding.Unicode.GetBytes(data)

            Dim cryp As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim ict As System.Security.Cryptography.ICryptoTransform
            ' Placeholder values: set the deployment's key and IV
            Key = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
            Iv = New Byte() {8, 7, 6, 5, 4, 3, 2, 1}

            ' DES provider defaults (CBC mode, PKCS7 padding) pad to 8-byte blocks. A 3-character
            ' string gives 6 bytes, one padded block and 12 Base64 characters.
            ict = cryp.CreateEncryptor(Key, Iv)
            bres = ict.TransformFinalBlock(b, 0, b.Length)

            encrypt = Convert.ToBase64String(bres)
        Catch
            Return ""
        End Try
    End Function

    Public Function decrypt(ByVal data As String) As String
        Dim b As Byte(), bres As Byte(), Key As Byte(), Iv As Byte()
        Try
            ' Input must be Base64 produced by encrypt. Bad Base64, a different key or IV, or
            ' broken padding all throw and end in the Catch that returns "".
            b = Convert.FromBase64String(data)

            Dim cryp As New System.Security.Cryptography.DESCryptoServiceProvider()
            Dim ict As System.Security.Cryptography.ICryptoTransform
            ' Placeholder values: set the deployment's key and IV
            Key = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
            Iv = New Byte() {8, 7, 6, 5, 4, 3, 2, 1}

            ' Key and IV must match encrypt's byte for byte, or the padding check on the final
            ' block fails.
            ict = cryp.CreateDecryptor(Key, Iv)
            bres = ict.TransformFinalBlock(b, 0, b.Length)

            Return System.Text.Encoding.Unicode.GetString(bres)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Validating handler for a TextBox whose Tag holds a regular-expression pattern tested against
    ''' its text; a sender that is not a TextBox throws InvalidCastException.
    ''' </summary>
    Public Sub txt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim txt As TextBox
        txt = CType(sender, TextBox)
        If System.Text.RegularExpressions.Regex.IsMatch(txt.Text, txt.Tag) Then
        End If
    End Sub

    Public Sub OnRowDeleting(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        Dim dt As DataTable
        ' Choosing OK lets the delete proceed; only Cancel raises the exception below.
        If MsgBox("你确定删除吗？在你做了保存操作后，将不能被恢复！", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
            dt = CType(sender, DataTable)
            ' An exception from RowDeleting is what keeps the row from being deleted.
            Throw New DataException("删除已取消。")
        End If
    End Sub

    ''' <summary>
    ''' DBNull and Nothing both map to an empty string; any other value uses its ToString.
    ''' </summary>
    Public Function GetText(ByVal Value As Object) As String
        If Value Is System.DBNull.Value Then
            Return ""
        ElseIf Not Value Is Nothing Then
            Return Value.ToString
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Nothing returned from an Integer function is 0, so DBNull, Nothing and a stored 0 all come
    ''' back as 0. A value that CType cannot turn into an Integer throws.
    ''' </summary>
    Public Function GetInt(ByVal Value As Object) As Integer
        If Value Is System.DBNull.Value Then
            Return Nothing
        ElseIf Not Value Is Nothing Then
            Return CType(Value, Integer)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Nothing returned here is False, so DBNull and Nothing both read as unchecked.
    ''' </summary>
    Public Function GetBit(ByVal Value As Object) As Boolean
        If Value Is System.DBNull.Value Then
            Return Nothing
        ElseIf Not Value Is Nothing Then
            ' Late-bound comparisons where both sides of Or are evaluated; the result is True when
            ' the value equals True or 1.
            Return CType(Value = True Or Value = 1, Boolean)
        Else
            Return Nothing
        End If
    End Function

    Public Function Date2String(ByVal dt As DateTime) As String
        ' The "u" format begins with yyyy-MM-dd, so the first ten characters are the date in that
        ' form with the time dropped.
        Return Left(dt.ToString("u"), 10)
    End Function

    Public Function Date2String(ByVal dt As String) As String
        ' Text that IsDate rejects falls back to today's date instead of failing.
        If IsDate(dt) Then
            Return Left(CDate(dt).ToString("u"), 10)
        Else
            Return Left(Date.Today.ToString("u"), 10)
        End If
    End Function

End Module

''' <summary>
''' Event data carrying the TreeViewBox that an event affects, set once through the constructor.
''' </summary>
Public Class AffectOtherTvBoxEventArgs
    Inherits EventArgs
    Dim _tvbox As TreeViewBox
    Public Sub New(ByVal TvBox As TreeViewBox)
        AffectTvBox = TvBox
    End Sub
    Public Property AffectTvBox() As TreeViewBox
        Get
            Return _tvbox
        End Get
        Set(ByVal Value As TreeViewBox)
            _tvbox = Value
        End Set
    End Property
End Class

''' <summary>
''' Event data carrying a settable Cancel flag, which starts at the value given to the constructor.
''' </summary>
Public Class ColumnBeforeEditArgs
    Inherits System.EventArgs
    Private mCancel As Boolean

    Public Sub New(ByVal cancel As Boolean)
        Me.Cancel = cancel
    End Sub

    Public Property Cancel() As Boolean
        Get
            Return mCancel
        End Get
        Set(ByVal Value As Boolean)
            mCancel = Value
        End Set
    End Property
End Class

''' <summary>
''' License provider based on a registry value. WriteSoftReg stores an id, and GetLicense grants a
''' runtime license only when that id matches the requested type's GUID.
''' </summary>
Public Class RegistryLicenseProvider
    Inherits LicenseProvider

    Public Shared Sub WriteSoftReg(ByVal guid As String)
        Dim reg As RegistryKey
        Try
            ' Requires write access to HKLM\Software. Without it, opening or creating the key
            ' throws, and the user sees the failure message.
            reg = Registry.LocalMachine.OpenSubKey("Software", True)
            reg.CreateSubKey("Alvovo")
            ' The key returned by CreateSubKey is not kept, so the subkey is reopened with write
            ' access before the value is set.
            reg = reg.OpenSubKey("Alvovo", True)
            reg.SetValue("regid", guid)
        Catch ex As Exception
            MsgBox("因以下原因，注册失败。" & vbCrLf + ex.Message)
        Finally
            If Not reg Is Nothing Then reg.Close()
        End Try
    End Sub

    Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As System.Type, _
                                          ByVal instance As Object, ByVal allowExceptions As Boolean) As License
        Dim reg As RegistryKey, regid As String
        Try
            Try
                reg = Registry.LocalMachine.OpenSubKey("Software\\Alvovo")
                ' Only runtime use can be licensed. Design-time requests get Nothing, which
                ' LicenseManager treats as no license.
                If context.UsageMode = LicenseUsageMode.Runtime Then
                    If reg Is Nothing Then
                        Return Nothing  '不允许运行时使用
                    End If
                    regid = CType(reg.GetValue("regid"), String)
                    If Not regid Is Nothing Then
                        ' The comparison ignores case, so the stored id must be the type's GUID in
                        ' its dashed string form, in any case.
                        If String.Compare(type.GUID.ToString, regid, True) = 0 Then
                            Return New RuntimeRegistryLicense(type)
                        End If
                    End If
                    ' When the value is missing or does not match, allowExceptions decides between
                    ' raising LicenseException and returning Nothing.
                    If allowExceptions = True Then
                        Throw New LicenseException(type, instance, "注册号是错误的。")
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing  '不允许设计时使用
                End If
            Catch ex As Exception

            End Try

        Finally
            ' Runs on every path, including the early returns, so the key is closed whenever
            ' OpenSubKey returned one.
            If Not reg Is Nothing Then reg.Close()
        End Try
    End Function
End Class

''' <summary>
''' License object that GetLicense returns, reporting the licensed type's GUID string as its key.
''' </summary>
Public Class RuntimeRegistryLicense
    Inherits License
    Private type As Type

    Public Sub New(ByVal type As Type)
        Me.type = type
    End Sub

    Public Overrides ReadOnly Property LicenseKey() As String
        Get
            Return type.GUID.ToString
        End Get
    End Property

    ''' <summary>
    ''' Holds no resources, so Dispose has nothing to release.
    ''' </summary>
    Public Overrides Sub Dispose()

    End Sub
End Class

''' <summary>
''' Same shape as RuntimeRegistryLicense and keyed on the type's GUID in the same way.
''' </summary>
Public Class DesigntimeRegistryLicense
    Inherits License
    Private type As Type

    Public Sub New(ByVal type As Type)
        Me.type = type
    End Sub

    Public Overrides ReadOnly Property LicenseKey() As String
        Get
            Return type.GUID.ToString
        End Get
    End Property

    Public Overrides Sub Dispose()

    End Sub
End Class
