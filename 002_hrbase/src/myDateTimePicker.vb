' Overlays a borderless TextBox on a DateTimePicker's display area so the control can show an
' empty value, and exposes that box as Text. Setting Text with a valid in-range date also sets
' Value; anything else falls back to empty or today, per DefValue. The ValueChanged and CloseUp
' handlers write the picked date into the box through mBase.Date2String. The clickinBox flag set
' on MouseDown decides whether a drop-down close does so.
Option Strict On

Imports System.Windows.Forms

Public Class myDateTimePicker
    Inherits DateTimePicker

    Private txt As TextBox

    Enum DefaultValue As Integer
        Empty
        Today
    End Enum

    'default value
    Private mDefValue As DefaultValue = myDateTimePicker.DefaultValue.Empty
    Public Property DefValue() As DefaultValue
        Get
            Return mDefValue
        End Get
        Set(ByVal value As DefaultValue)
            mDefValue = value
        End Set
    End Property


    Public Sub New(ByVal defval As DefaultValue)
        MyBase.New()
        txt = New TextBox
        Me.Controls.Add(txt)
        txt.BorderStyle = BorderStyle.None
        txt.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        ' The box leaves 20 pixels on the right uncovered so the drop-down button stays reachable,
        ' and its anchors make it resize with the control.
        txt.Bounds = New Rectangle(0, 0, Me.Width - 20, Me.Height)
        txt.Show()
        DefValue = defval
        If defval = DefaultValue.Empty Then
            txt.Text = ""
        Else '.Today
            txt.Text = mBase.Date2String(Date.Today())
        End If

    End Sub
    Public Sub New()
        MyBase.New()
        txt = New TextBox
        Me.Controls.Add(txt)
        txt.BorderStyle = BorderStyle.None
        txt.AutoSize = False
        txt.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        txt.Bounds = New Rectangle(0, 0, Me.Width - 20, Me.Height)
        txt.Visible = True
        txt.BringToFront()

        txt.Text = ""

    End Sub

    Public Overrides Property [Text]() As String
        Get
            Return txt.Text
        End Get

        'convert the date
        Set(ByVal Value As String)
            ' The checks short-circuit, so CDate only sees strings IsDate accepts, and the range
            ' test keeps the Value assignment inside MinDate and MaxDate. Setting Value can raise
            ' ValueChanged, which formats the box; the next line then puts back the caller's own
            ' text.
            If Value <> "" AndAlso IsDate(Value) AndAlso CDate(Value) <= MaxDate AndAlso CDate(Value) >= MinDate Then
                Me.Value = CDate(Value)
                txt.Text = Value
            Else
                ' With Empty only the box is cleared; Value keeps its previous date.
                If DefValue = DefaultValue.Empty Then
                    txt.Text = ""
                ElseIf DefValue = DefaultValue.Today Then
                    Me.Value = Date.Today()
                    txt.Text = mBase.Date2String(Date.Today())
                End If
            End If
        End Set
    End Property

    Private clickinBox As Boolean = True

    'Sets the value of the txt
    Private Sub myDateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ValueChanged
        txt.Text = mBase.Date2String(Value)
    End Sub

    'checks if it is a date
    Private Sub myDateTimePicker_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If txt.Text <> "" Then
            If Not IsDate(txt.Text) Then
                ' Text that IsDate rejects goes through mBase.Date2String and back through the
                ' Text setter. If the result still is not a date, the box falls back per DefValue.
                Me.Text = mBase.Date2String(txt.Text)
            End If
        End If
    End Sub

    'Sets the update prop value in the txt
    Private Sub myDateTimePicker_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CloseUp
        ' A close updates the box only when no MouseDown on the control came since the last close.
        ' The flag starts True, so the first close does not update it.
        If Not clickinBox Then
            txt.Text = mBase.Date2String(Value)
        End If
        clickinBox = False
    End Sub

    'sets the click
    Private Sub myDateTimePicker_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        clickinBox = True
    End Sub


End Class
