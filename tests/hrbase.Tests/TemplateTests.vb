Imports System.Reflection
Imports hr_base.csharpdll

Public Class TemplateTests
    <Fact>
    Public Sub DroppedFieldIsFramedMovedAndResizedByAHandle()
        LoginSa()
        Dim frm As New frmInputTemplate
        frm.Show()
        Try
            Dim node As myTreeNode = Nothing
            ' Only the children of each root node are searched, and the last node whose text
            ' starts with A0101 is the one used.
            For Each root As TreeNode In frm.tv.Nodes
                For Each n As TreeNode In root.Nodes
                    If n.Text.StartsWith("A0101") Then node = CType(n, myTreeNode)
                Next
            Next
            Dim data As New DataObject("hr_base.myTreeNode", node)
            ' A DragEventArgs carries screen coordinates, so the point 20,20 inside Panel2 is
            ' converted with PointToScreen.
            Dim at As Point = frm.Panel2.PointToScreen(New Point(20, 20))
            Invoke(frm, "pnl_DragDrop", frm.pnlParent, New DragEventArgs(data, 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.Move))

            ' The drop must leave a TrackCom named A0101 and a label named lblA0101 on pnlParent.
            Dim frame As TrackCom = CType(frm.pnlParent.Controls("A0101"), TrackCom)
            Assert.NotNull(frm.pnlParent.Controls("lblA0101"))
            Dim ctrl As Control = frame.GetBindCtrl
            ' The bound control is 12 pixels narrower than its frame.
            Assert.Equal(frame.Width - 12, ctrl.Width)

            ' move: press inside, drag by (15, 10)
            Dim left As Integer = frame.Left, top As Integer = frame.Top
            ' A move with no button pressed comes before the press, so the frame sees the pointer
            ' at 30,10 first. Moving to 45,20 then shifts it by 15 across and 10 down.
            Invoke(frame, "TrackCom_MouseMove", frame, New MouseEventArgs(MouseButtons.None, 0, 30, 10, 0))
            Invoke(frame, "TrackCom_MouseDown", frame, New MouseEventArgs(MouseButtons.Left, 1, 30, 10, 0))
            Invoke(frame, "TrackCom_MouseMove", frame, New MouseEventArgs(MouseButtons.Left, 0, 45, 20, 0))
            Invoke(frame, "TrackCom_MouseUp", frame, New MouseEventArgs(MouseButtons.Left, 1, 45, 20, 0))
            Assert.Equal(left + 15, frame.Left)
            Assert.Equal(top + 10, frame.Top)

            ' the right-hand handle widens the frame, and the control follows
            Dim width As Integer = frame.Width
            ' With a frame 30 pixels high, y = (30 - 6) \ 2 + 2 = 14. This puts the press half-way
            ' down, 3 pixels inside the right edge.
            Dim y As Integer = (frame.Height - 6) \ 2 + 2
            Invoke(frame, "TrackCom_MouseMove", frame, New MouseEventArgs(MouseButtons.None, 0, width - 3, y, 0))
            Invoke(frame, "TrackCom_MouseDown", frame, New MouseEventArgs(MouseButtons.Left, 1, width - 3, y, 0))
            ' The pointer moves from width - 3 to width + 37, which is 40 pixels, so the frame
            ' widens by 40.
            Invoke(frame, "TrackCom_MouseMove", frame, New MouseEventArgs(MouseButtons.Left, 0, width + 37, y, 0))
            Assert.Equal(width + 40, frame.Width)
            Assert.Equal(frame.Width - 12, ctrl.Width)
            ' it never gets down to the 12-pixel margin
            Invoke(frame, "TrackCom_MouseMove", frame, New MouseEventArgs(MouseButtons.Left, 0, -500, y, 0))
            Assert.Equal(width + 40, frame.Width)
            Invoke(frame, "TrackCom_MouseUp", frame, New MouseEventArgs(MouseButtons.Left, 1, 0, y, 0))
        Finally
            ' The form is closed in Finally, so a failed assertion doesn't leave it open.
            frm.Close()
        End Try
    End Sub
End Class
