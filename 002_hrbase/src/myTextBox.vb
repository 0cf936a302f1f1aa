' A TextBox that drops typed characters outside a set chosen by its edit type. Validation is
' cancelled when RegularExpression is set and does not match the whole text.
Option Explicit On 

''' <summary>
''' 说明：自定义文本框
''' </summary>
Public Class myTextBox
    Inherits System.Windows.Forms.TextBox

    Private mDType As mdlConst.EditType
    ''' <summary>
    ''' Allowed characters; empty means no key filtering.
    ''' </summary>
    Private mValidateString As String
    Private m_RegularExpression As String

    Public Property RegularExpression() As String
        Get
            Return m_RegularExpression
        End Get
        Set(ByVal Value As String)
            m_RegularExpression = Value
        End Set
    End Property
    Private Function IsValid(ByVal Contents As String) As Boolean
        Try
            Dim R As New System.Text.RegularExpressions.Regex(RegularExpression)
            Dim m As System.Text.RegularExpressions.Match = R.Match(Contents)
            ' The first match must cover the whole string: "\d+" on "12a" matches "12", whose
            ' length 2 is not 3, so it fails; an invalid pattern throws and also fails.
            If m.Success AndAlso m.Index = 0 AndAlso m.Length = Contents.Length Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If m_RegularExpression <> "" Then
            ' A cancelled Validating keeps focus in the box until the text matches.
            If IsValid(Me.Text) = False Then e.Cancel = True
        End If
        MyBase.OnValidating(e)
    End Sub
    Public Property DType() As mdlConst.EditType
        Get
            Return mDType
        End Get
        Set(ByVal Value As mdlConst.EditType)
            mDType = Value

            ' Edit types not listed here keep the previous character set.
            Select Case Value
                Case mdlConst.EditType.CheckBox
                    mValidateString = "01"
                Case mdlConst.EditType.IntegerTextBox
                    mValidateString = IntValidateString
                Case mdlConst.EditType.NumericTextBox
                    mValidateString = FloatValidateString
                Case mdlConst.EditType.StringTextBox, mdlConst.EditType.MemoTextBox
                    mValidateString = ""
            End Select
        End Set
    End Property

    Private Sub myTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If mValidateString = "" Then Exit Sub
        ' Both sides are upper-cased and backspace is appended so deleting stays allowed; for
        ' CheckBox, typing "2" is not found in "01", so the key is dropped.
        Dim validateString As String = UCase(mValidateString) + ChrW(Keys.Back)
        If InStr(1, validateString, UCase(e.KeyChar), CompareMethod.Text) < 1 Then
            e.Handled = True
        End If
    End Sub
End Class
