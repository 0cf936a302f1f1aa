''' <summary>
''' 在自己的线程中显示一个带提示和滚动进度条的小窗口，直到调用者中止该线程。
''' </summary>
Public Class clsProgressBar
    Private mMessage As String
    Private mMaximum As Integer
    Private mStep As Integer

    Public Sub New(ByVal message As String, ByVal maximum As Integer, ByVal stepValue As Integer)
        mMessage = message
        mMaximum = maximum
        mStep = stepValue
    End Sub

    ''' <summary>
    ''' The loop has no exit, so the method runs until its thread is aborted. The Finally block
    ''' closes the window while the abort unwinds it.
    ''' </summary>
    Public Sub TheLongRunningTask()
        Dim frm As New Form
        Dim lbl As New Label
        Dim pb As New ProgressBar
        frm.FormBorderStyle = FormBorderStyle.FixedToolWindow
        frm.StartPosition = FormStartPosition.CenterScreen
        frm.ClientSize = New Size(300, 60)
        frm.ControlBox = False
        frm.TopMost = True
        lbl.SetBounds(8, 8, 284, 18)
        lbl.Text = mMessage
        pb.SetBounds(8, 30, 284, 20)
        pb.Maximum = mMaximum
        frm.Controls.Add(lbl)
        frm.Controls.Add(pb)
        Try
            frm.Show()
            Do
                ' Mod (mMaximum + 1) keeps the value within 0..Maximum. With Maximum 100 and step
                ' 10 the value goes 90, 100, then 110 Mod 101 = 9.
                pb.Value = (pb.Value + mStep) Mod (mMaximum + 1)
                ' DoEvents lets this thread's window paint and respond, because the thread runs no
                ' message loop of its own.
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            Loop
        Finally
            frm.Close()
        End Try
    End Sub
End Class
