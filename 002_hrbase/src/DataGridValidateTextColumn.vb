' Restricts which characters can be typed into a DataGrid text column's edit box. DType picks a
' preset allowed-character set, or ValidateString can set one directly. The constructor hooks
' Column_KeyPress to the base TextBox, so every keystroke outside the set is swallowed; an empty
' set allows all input.
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel

<DesignerCategory("")> _
Public Class DataGridValidateTextColumn
    Inherits DataGridTextBoxColumn

#Region " Property "

    Private mDType As mdlConst.EditType = EditType.None
    Private mValidateString As String

    Public Property DType() As mdlConst.EditType
        Get
            Return mDType
        End Get
        Set(ByVal Value As mdlConst.EditType)
            mDType = Value
            ' Setting DType overwrites any ValidateString assigned earlier, so an explicit set
            ' must be assigned after it.
            Select Case Value
                Case EditType.CheckBox
                    mValidateString = "01"
                Case EditType.IntegerTextBox
                    mValidateString = IntValidateString
                Case EditType.NumericTextBox
                    mValidateString = FloatValidateString
                Case EditType.StringTextBox, EditType.MemoTextBox
                    mValidateString = ""
                Case Else
                    mValidateString = ""
            End Select
        End Set
    End Property

    Public Property ValidateString() As String
        Get
            Return mValidateString
        End Get
        Set(ByVal Value As String)
            mValidateString = Value
        End Set
    End Property
#End Region

    Public Sub Column_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If mValidateString = "" Then
            Exit Sub
        End If
        ' Backspace (Chr(8)) is appended so deletion always works. Both sides are upper-cased and
        ' compared as text, so "a" passes when the set holds "A"; InStr returns 0 when the key is
        ' not found.
        Dim tstr As String = UCase(mValidateString) & Chr(8)
        If InStr(1, tstr, UCase(e.KeyChar), CompareMethod.Text) < 1 Then
            e.Handled = True
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        AddHandler MyBase.TextBox.KeyPress, AddressOf Column_KeyPress
    End Sub

End Class
