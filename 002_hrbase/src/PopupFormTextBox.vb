' Pairs a text box with a button that opens a popup form whose type is given by name; the form is
' created once by reflection and then reused. The button, Space or PageDown toggles the popup,
' either as a modal dialog or as a borderless top-most window placed under the control that
' follows the parent form when it moves. The value is passed through the popup's "Statement" and
' "IsFinish" properties via the default indexer. It is written into Statement before each show and
' read back only when IsFinish is true. Leaving or hiding the control hides the popup.
Option Explicit On 

Public Class PopupFormTextBox

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()
    End Sub

    Private winStyle As Integer
    Private Const GWL_EXSTYLE As Integer = (-20)

    ''' <summary>
    ''' Base height: the button uses it (or one less without a border), and Resize keeps the control
    ''' at least one pixel taller.
    ''' </summary>
    Private mHeight = 16

    ''' <summary>
    ''' Single popup instance, Nothing until a non-empty class name is set; every method that uses
    ''' it returns early while it is Nothing.
    ''' </summary>
    Private frmPop As Form

    Private mPopupFormClassName As String                '弹出窗体的类型
    Public Property PopupFormClassName() As String
        Get
            Return mPopupFormClassName
        End Get
        Set(ByVal Value As String)
            mPopupFormClassName = value
            If value = "" Then Exit Property
            If frmPop Is Nothing Then                                            '如果窗体为空,则加载
                ' Only the first non-empty name creates the form; later names are stored but the
                ' existing form is kept. Type.GetType resolves a name that is not
                ' assembly-qualified only in the calling assembly or mscorlib, and returns Nothing
                ' otherwise.
                frmPop = CType(System.Activator.CreateInstance(System.type.GetType(PopupFormClassName)), Form)
                SetfrmPopStyle()
            End If
        End Set
    End Property
    Private mShowModelForm As Boolean = True
    Public Property ShowModelForm() As Boolean
        Get
            Return mShowModelForm
        End Get
        Set(ByVal Value As Boolean)
            mShowModelForm = value
            ' True gives a "..." dialog button; False uses the Marlett symbol font, where "6"
            ' draws a glyph rather than a digit.
            If value = True Then
                Me.btn.Font = New System.Drawing.Font("宋体", 4)
                Me.btn.Text = "..."
            Else
                Me.btn.Font = New System.Drawing.Font("Marlett", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
                Me.btn.Text = "6"
            End If
            ' Re-applied so that switching mode after the form exists restyles it.
            SetfrmPopStyle()
        End Set
    End Property
    ''' <summary>
    ''' Dialog mode gets a sizable caption with only a close box; drop-down mode gets a fixed
    ''' border, no caption controls and top-most. In both modes the form stays hidden and out of the
    ''' taskbar until shown.
    ''' </summary>
    Private Sub SetfrmPopStyle()
        If frmPop Is Nothing Then Exit Sub
        With frmPop
            If mShowModelForm Then
                .FormBorderStyle = FormBorderStyle.Sizable
                .MaximizeBox = False
                .MinimizeBox = False
                .ControlBox = True
            Else
                .FormBorderStyle = FormBorderStyle.FixedSingle
                .ControlBox = False
                .TopMost = True
                .Text = ""
                .Visible = False
                .ShowInTaskbar = False
            End If
            .Visible = False
            .ShowInTaskbar = False
        End With
    End Sub

    '弹出窗体的属性，如果不是布尔型，数字型，日期型，memo字符型需要注意先在可视化属性队列中注册，否则不能通过
    Default Public Property PopupFormProperty(ByVal propName) As Object
        Get
            ' The type is looked up again from the stored name on every access; GetProperty
            ' returns Nothing for an unknown name, so the next call throws.
            If frmPop Is Nothing = False Then
                Dim t As type = type.GetType(mPopupFormClassName)
                Return t.GetProperty(propName).GetValue(frmPop, Nothing)
            End If
        End Get
        Set(ByVal Value As Object)
            If frmPop Is Nothing = False Then
                Dim t As type = type.GetType(mPopupFormClassName)
                t.GetProperty(propName).SetValue(frmPop, Value, Nothing)
            End If
        End Set
    End Property

    '文本框的边框风格
    Public Property BorderStyle() As BorderStyle
        Get
            Return pnl.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            pnl.BorderStyle = Value
            ' Styles other than FixedSingle and None, such as Fixed3D, leave the button height
            ' unchanged.
            If Value = Windows.Forms.BorderStyle.FixedSingle Then                       '如果设置边框，把高度改回到原来高度
                Me.btn.Height = mHeight
            ElseIf Value = Windows.Forms.BorderStyle.None Then                 '如果边框不可见，高度减1
                Me.btn.Height = mHeight - 1
            End If
        End Set
    End Property

    'Parent窗体移动后移动弹出窗体
    Private Sub frmParent_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        If frmPop Is Nothing Then Exit Sub
        If frmPop Is Nothing = False AndAlso frmPop.Visible Then
            SetfrmPopLocation()
        End If
    End Sub

    '选定文本框中所有字符串
    Public Sub SelectAll()
        txt.SelectAll()
    End Sub

    Public Sub [Select](ByVal start As Integer, ByVal length As Integer)
        txt.Select(start, length)
    End Sub

    '隐藏弹出窗体
    Private Sub HideRefer()
        If frmPop Is Nothing Then Exit Sub
        If mShowModelForm Then
            ' Only a dialog that is showing is closed: Close on a hidden form disposes it, and it
            ' could not be shown again.
            If frmPop.Modal Then frmPop.Close()
        Else
            ' Focus goes back to the text box before hiding, so it is not left on a window that is
            ' about to disappear.
            If frmPop.Focused OrElse btn.Focused OrElse frmPop.Focused Then txt.Focus()
            frmPop.Visible = False
        End If
    End Sub

    '设置弹出窗体的位置
    Private Sub SetfrmPopLocation()
        Dim ft As Rectangle, parentft As Rectangle
        parentft = Screen.PrimaryScreen.Bounds
        ' Requires Me.Parent to be set; converts the control's bounds to screen coordinates so the
        ' popup can sit directly below it.
        ft = Me.Parent.RectangleToScreen(New Rectangle(Me.Location, Me.Size))
        frmPop.Left = ft.X
        frmPop.Top = ft.Y + ft.Height
        With frmPop
            If .Left < 0 Then .Left = IIf(ft.X > 0, ft.X, 0)
            ' Clamped to the primary screen only: a 300-wide popup at Left 1800 on a 1920-wide
            ' screen moves to 1620.
            If .Left + frmPop.Width > parentft.Width Then .Left = .Left - (.Left + frmPop.Width - parentft.Width)
            ' Flips above the control: Top becomes ft.Y + ft.Height - Height - ft.Height, that is
            ' ft.Y - Height.
            If .Top + frmPop.Height > parentft.Height - 30 Then .Top = .Top - .Height - ft.Height
        End With
    End Sub

    '显示弹出窗体
    Private Sub PopRefer(ByVal blnpop As Boolean)
        If frmPop Is Nothing Then
            Exit Sub
        End If
        ' Hiding commits the popup's Statement into oldText only when the popup set IsFinish, then
        ' clears the flag for the next use.
        If blnpop = False Then
            HideRefer()
            If Me("IsFinish") Then
                oldText = Me("Statement")
                Me("IsFinish") = False
            End If
        Else
            ' A form must be top-level to be shown as a dialog or as a separate window.
            frmPop.TopLevel = True
            If mShowModelForm Then
                Me("Statement") = oldText
                ' Blocks until the dialog closes, so the result is read back right after;
                ' drop-down mode reads it back on a later hide instead.
                frmPop.ShowDialog(Me.FindForm)
                If Me("IsFinish") Then
                    oldText = Me("Statement")
                    Me("IsFinish") = False
                End If
            Else
                SetfrmPopLocation()
                Me("Statement") = oldText
                frmPop.Visible = True
                frmPop.Focus()
            End If
        End If
    End Sub

    Private Sub PopupFormTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Setting Height raises Resize again, but 17 passes the test, so it does not loop.
        If Me.Height <= mHeight Then
            Me.Height = mHeight + 1
        End If
    End Sub

    '点击按钮显示弹出窗体
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn.Click
        If frmPop Is Nothing Then Exit Sub
        ' Raised before toggling, so handlers can set popup properties through the indexer before
        ' it appears.
        RaiseEvent Click(sender, e)                                     '把参数传递出去
        ' Toggles: a hidden popup is shown, a visible one is hidden.
        PopRefer(frmPop.Visible = False)
    End Sub

    Private Sub PopupFormTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = False Then
            HideRefer()
        End If
    End Sub

    Private Sub PopupFormTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        HideRefer()
    End Sub

    ''' <summary>
    ''' Value the control reports; the Text getter returns this, not what txt shows.
    ''' </summary>
    Private oldText As String
    '文本框的文本
    Public Shadows Property Text() As String
        Get
            Return oldText
        End Get
        Set(ByVal Value As String)
            ' The box shows ShowMemoText, while the assigned value is kept in oldText for Text and
            ' for seeding Statement.
            txt.Text = ShowMemoText
            oldText = Value
        End Set
    End Property

    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt.KeyDown
        Select Case e.KeyCode
            Case Keys.Space, Keys.PageDown
                btn_Click(sender, e)
        End Select
        RaiseEvent KeyDown(sender, e)
    End Sub

    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        ' Re-attached here because a new parent can put the control on a different form.
        AddParentMoveHandler()
    End Sub

    Public Sub AddParentMoveHandler()
        If Me.FindForm Is Nothing = False Then
            ' Remove before add, so repeated calls never leave more than one subscription on the
            ' same form.
            RemoveHandler Me.FindForm.Move, AddressOf frmParent_Move
            AddHandler Me.FindForm.Move, AddressOf frmParent_Move
        End If
    End Sub
End Class
