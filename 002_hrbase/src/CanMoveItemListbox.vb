' Lets the user reorder the items of a ListBox or CheckedListBox with the Up and Down arrow keys.
' BindKeyDownEvent attaches the matching shared KeyDown handler. That handler removes the selected
' item, reinserts it one slot higher or lower, then reselects it so repeated presses keep moving
' the same item. The CheckedListBox handler also carries the item's check state across the move.
Option Strict On

Imports System.Windows.Forms
Public Class CanMoveItemListbox

    Public Shared Sub lb_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim lb As ListBox = CType(sender, ListBox)
        With lb
            ' With no selection or only one item there is nothing to swap, so the key is left to
            ' the list's default handling.
            If .SelectedIndex = -1 Then
                Exit Sub
            End If

            If .Items.Count <= 1 Then
                Exit Sub
            End If

            ' The item and its index are captured first because RemoveAt changes SelectedIndex.
            ' Example: with items A, B, C and C selected, t is 2; Up removes C and inserts it at
            ' 1, giving A, C, B with index 1 selected.
            Dim A As Object = .Items(.SelectedIndex)
            Dim t As Integer = .SelectedIndex()

            .BeginUpdate()
            Select e.KeyCode
                Case Keys.Up
                    If .SelectedIndex > 0 Then
                        .Items.RemoveAt(.SelectedIndex)
                        .Items.Insert(t - 1, A)
                        .SelectedIndex = t - 1
                        ' Marking the key handled stops the list's own arrow navigation from
                        ' moving the selection a second time.
                        e.Handled = True
                    End If
                Case Keys.Down
                    If .SelectedIndex < .Items.Count - 1 Then
                        .Items.RemoveAt(.SelectedIndex)
                        .Items.Insert(t + 1, A)
                        .SelectedIndex = t + 1
                        e.Handled = True
                    End If
            End Select
            .EndUpdate()
        End With
    End Sub

    Public Shared Sub clb_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim lb As CheckedListBox = CType(sender, CheckedListBox)
        With lb
            If .SelectedIndex = -1 Then
                Exit Sub
            End If

            If .Items.Count <= 1 Then
                Exit Sub
            End If

            Dim A As Object = .Items(.SelectedIndex)
            Dim t As Integer = .SelectedIndex()
            ' Read before removal, since the reinserted item does not keep its checked state on
            ' its own.
            Dim chk As Boolean = .GetItemChecked(t)

            .BeginUpdate()
            Select e.KeyCode
                Case Keys.Up
                    If .SelectedIndex > 0 Then
                        .Items.RemoveAt(.SelectedIndex)
                        .Items.Insert(t - 1, A)
                        .SelectedIndex = t - 1
                        .SetItemChecked(.SelectedIndex, chk)
                        e.Handled = True
                    End If
                Case Keys.Down
                    If .SelectedIndex < .Items.Count - 1 Then
                        .Items.RemoveAt(.SelectedIndex)
                        .Items.Insert(t + 1, A)
                        .SelectedIndex = t + 1
                        .SetItemChecked(.SelectedIndex, chk)
                        e.Handled = True
                    End If
            End Select
            .EndUpdate()
        End With
    End Sub

    Public Shared Sub BindKeyDownEvent(ByVal lb As CheckedListBox)
        ' Removing first means the handler is attached only once, however often this is called for
        ' the same list.
        RemoveHandler lb.KeyDown, AddressOf clb_KeyDown
        AddHandler lb.KeyDown, AddressOf clb_KeyDown
    End Sub

    Public Shared Sub BindKeyDownEvent(ByVal lb As ListBox)
        RemoveHandler lb.KeyDown, AddressOf lb_KeyDown
        AddHandler lb.KeyDown, AddressOf lb_KeyDown
    End Sub

    Public Sub New()

    End Sub

End Class
