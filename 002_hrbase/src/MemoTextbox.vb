' Provides a single-line text box with a drop-down button that opens a larger memo editor in a
' borderless, topmost pop-up form placed just below the control. Opening the pop-up copies the
' short box's text into the memo. Closing it copies the memo back through CrLfLines. The button,
' Space or PageDown toggle the pop-up. Escape, leaving the control or hiding it closes the pop-up.
' A Move handler on the hosting form keeps an open pop-up aligned with the control.
Imports VB = Microsoft.VisualBasic

Public Class MemoTextbox

    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim winStyle As Integer
    Const GWL_EXSTYLE = (-20)
    Dim mHeight As Integer = 16
    Dim frmPop As Object

    ''' <summary>
    ''' Starting height of the pop-up form in pixels; the memo's own height is set separately
    ''' through Line.
    ''' </summary>
    Dim def_MemoBoxHeight As Int32 = 120

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        If frmPop Is Nothing Then
            ' Memo is moved into this form's Controls, so it is shown and hidden with the pop-up
            ' rather than inside the control.
            frmPop = New Form
            With frmPop
                .FormBorderStyle = FormBorderStyle.FixedSingle
                .ControlBox = False
                .TopMost = True
                .Text = ""
                .Visible = False
                .ShowInTaskbar = False
                .height = def_MemoBoxHeight
                .Controls.Add(Me.Memo)
            End With
        End If

    End Sub

    Public Property BorderStyle() As BorderStyle
        Set(ByVal Value As BorderStyle)
            pnl.BorderStyle = Value
            ' The button is one pixel shorter without a border: 16 with FixedSingle, 15 with None.
            ' Other styles leave the height unchanged.
            If Value = BorderStyle.FixedSingle Then
                btn.Height = mHeight
            ElseIf Value = BorderStyle.None Then
                btn.Height = mHeight - 1
            End If
        End Set
        Get
            BorderStyle = pnl.BorderStyle
        End Get
    End Property


    Public Sub SelectAll()
        txt.SelectAll()
    End Sub

    Public Sub [Select](ByVal start As Integer, ByVal length As Integer)
        txt.Select(start, length)
    End Sub

    Private Sub HideRefer()
        If frmPop Is Nothing Then Exit Sub
        Dim myFocus As Integer
        ' If focus is inside the pop-up or on the button, it is moved back to the text box before
        ' the pop-up is hidden.
        If (Me.Memo.Focused = False) And (Me.btn.Focused = False) Then
            myFocus = 0
        Else
            myFocus = 1
        End If
        If myFocus <> 0 OrElse frmPop.Focused Then txt.Focus()
        frmPop.Visible = False
    End Sub

    Private Sub SetfrmPopLocation()
        Dim screenSize As Rectangle
        screenSize = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        Dim rect As Rectangle
        ' The control's bounds are converted to screen coordinates because the pop-up is a
        ' top-level window.
        rect = Me.Parent.RectangleToScreen(New Rectangle(Me.Location, Me.Size))
        frmPop.TopLevel = True
        frmPop.StartPosition = FormStartPosition.Manual
        If TypeOf frmPop Is System.Windows.Forms.Panel Then
            winStyle = GetWindowLong(frmPop.Handle.ToInt32, GWL_EXSTYLE)
            winStyle = winStyle Or &H80 'WS_EX_TOOLWINDOW
            SetWindowLong(frmPop.Handle.ToInt32, GWL_EXSTYLE, winStyle)
        End If
        With frmPop
            .Left = rect.X
            .Top = rect.Y + rect.Height + 1
            .Width = Me.Width
        End With
        With frmPop
            ' Left only goes negative when rect.X is negative, so in practice this clamps it to 0.
            If .Left < 0 Then .Left = IIf(rect.X > 0, rect.X, 0)
            ' Shifts the pop-up left until its right edge meets the screen edge. For example, Left
            ' 900 and Width 200 on a 1024-wide screen gives 900 - 76 = 824.
            If (.Left + frmPop.Width) > screenSize.Width Then .Left = .Left - ((.Left + frmPop.Width) - screenSize.Width)
            ' Near the bottom of the screen, the pop-up flips above the control. For example,
            ' rect.Y 700, rect.Height 20 and Height 120 on a 768-high screen: Top 721 + 120 > 738,
            ' so Top becomes 581.
            If (.Top + frmPop.Height) > (screenSize.Height - 30) Then .Top = .Top - .Height - rect.Height
        End With
    End Sub

    Private Sub PopRefer(ByVal blnpop As Boolean)
        If blnpop = False Then
            HideRefer()
            txt.Text = CrLfLines(Memo.Text)
        Else
            SetfrmPopLocation()
            ' Text flows into the memo on opening and back into txt on closing, so edits in the
            ' memo reach Text only after the pop-up closes.
            Memo.Text = txt.Text
            frmPop.Visible = True
            Me.Memo.Visible = True
            Me.Memo.Focus()
        End If
    End Sub

    Private Sub MemoTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the control at least one pixel taller than the button, so its height never drops
        ' below 17.
        If Me.Height <= mHeight Then
            Me.Height = mHeight + 1
        End If
    End Sub

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.Click
        ' Read-only blocks opening and closing the pop-up. Click is raised before the toggle.
        If OnlyRead = True Then Exit Sub
        If frmPop Is Nothing Then Exit Sub
        RaiseEvent Click(sender, e)
        PopRefer(Not frmPop.Visible)
    End Sub

    Dim mReadOnly As Boolean
    Public Property OnlyRead() As Boolean
        Get
            Return mReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mReadOnly = Value
            Memo.ReadOnly = Value
        End Set
    End Property

    Dim mLine As Integer
    Public Property Line() As Integer
        Get
            Return mLine
        End Get
        Set(ByVal Value As Integer)
            mLine = Value
            ' Gives the memo 16 pixels per line, so Line = 5 makes it 80 high.
            Me.Memo.Height = 16 * Value
        End Set
    End Property

    Private Sub MemoTextBox_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = False Then HideRefer()
    End Sub

    Private Sub MemoTextbox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        HideRefer()
    End Sub

    Public Overrides Property Text() As String
        Get
            Return txt.Text
        End Get
        Set(ByVal Value As String)
            txt.Text = Value
            Memo.Text = Value
        End Set
    End Property

    Private Sub txt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt.KeyDown
        Select Case e.KeyCode
            Case Keys.Space, Keys.PageDown
                ' Space and PageDown toggle the pop-up as a button click with null arguments.
                ' KeyDown is still raised afterwards for every key.
                btn_Click(Nothing, Nothing)
        End Select
        RaiseEvent KeyDown(sender, e)
    End Sub

    Private Sub Memo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Memo.KeyDown
        If e.KeyCode = Keys.Escape Then HideRefer()
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
        AddParentMoveHandler()
    End Sub

    Public Sub AddParentMoveHandler()
        If Not Me.FindForm() Is Nothing Then
            ' Removing the handler before adding it stops repeated calls on the same form from
            ' attaching duplicate handlers.
            RemoveHandler Me.FindForm.Move, AddressOf frmParent_Move
            AddHandler Me.FindForm.Move, AddressOf frmParent_Move
        End If
    End Sub


    Private Sub frmParent_Move(ByVal sender As Object, _
                               ByVal e As System.EventArgs)
        If frmPop Is Nothing Then Exit Sub
        If frmPop.Visible Then SetfrmPopLocation()
    End Sub

End Class
