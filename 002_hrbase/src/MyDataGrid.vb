' Lets a DataGrid bound to a DataView reorder rows by dragging a row header while CanMoveRow is
' set. Grid column 0 is read as each row's id, and column 1 is written as the ordering value kept
' in "status". OnMouseDown records the start row, OnMouseMove tracks the row under the pointer and
' draws a red marker line, and OnMouseUp erases it and calls MoveRowFromTo to renumber and resort.
' ResetOrderWhenAddRow and ResetOrderWhenDeleteRow renumber after rows change. DataSource must be
' a DataView, or the casts fail.
Imports System.Drawing
Imports System.Windows


Public Class MyDataGrid
    Inherits DataGrid

    ''' <summary>
    ''' Drag state: mouseDownRow is where the drag began and currentMouseRow the row last under the
    ''' pointer. oldY is the marker's pixel height, Dragging is set by a left press on a row header,
    ''' and movingMouseDown is set once the pointer enters another row.
    ''' </summary>
    Private mouseDownRow As Integer
    Private currentMouseRow As Integer
    Private movingMouseDown As Boolean
    Private oldY As Integer
    Private Dragging As Boolean

    Dim mCanMoveRow As Boolean
    Dim mnuPop As ContextMenu
    Dim mnuCancelSort As MenuItem

    ''' <summary>
    ''' Raised from the base OnMouseUp, so it does not run when OnMouseUp completes a drag without
    ''' calling the base.
    ''' </summary>
    Private Sub MyDataGrid_MouseUp(ByVal sender As Object, ByVal e As Forms.MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right And CanMoveRow Then
            Dim myHitTestInfo As HitTestInfo = Me.HitTest(e.X, e.Y)
            If myHitTestInfo.Type = HitTestType.ColumnHeader Then
                mnuPop.Show(Me, New Point(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub Menu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim myTview As DataView = CType(Me.DataSource, DataView)
        myTview.Sort = "status"

    End Sub


    Public Sub New()
        MyBase.New()

        mnuCancelSort = New MenuItem
        With mnuCancelSort
            .Text = "取消排序"
        End With
        mnuPop = New ContextMenu
        mnuPop.MenuItems.Add(mnuCancelSort)

        AddHandler mnuCancelSort.Click, AddressOf Menu_Click
    End Sub
    Public Property CanMoveRow() As Boolean
        Get
            Return mCanMoveRow
        End Get
        Set(ByVal Value As Boolean)
            mCanMoveRow = Value
        End Set
    End Property

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A press and release on the same row header never sets movingMouseDown, so it falls
        ' through to normal base handling.
        If CanMoveRow AndAlso movingMouseDown AndAlso Dragging Then
            EraseLine(oldY)
            MoveRowFromTo(mouseDownRow, currentMouseRow)
        Else
            MyBase.OnMouseUp(e)
        End If
        Dragging = False
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If CanMoveRow AndAlso Dragging Then

            Dim myHitTestInfo As HitTestInfo = Me.HitTest(e.X, e.Y)
            ' The grid is redrawn only when the pointer crosses into another row. EraseLine
            ' repaints the whole grid, then a fresh line is drawn at the pointer's y.
            If myHitTestInfo.Row <> currentMouseRow Then
                If movingMouseDown Then
                    EraseLine(oldY)
                End If
                Console.WriteLine("MouseMove " & myHitTestInfo.Row.ToString)
                currentMouseRow = myHitTestInfo.Row
                DrawLine(e.Y)
                oldY = e.Y
                movingMouseDown = True
            End If
        Else
            MyBase.OnMouseMove(e)
        End If
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        If CanMoveRow AndAlso e.Button = Windows.Forms.MouseButtons.Left Then

            ' first test to see what is clicked on
            Dim myHitTestInfo As HitTestInfo = Me.HitTest(e.X, e.Y)
            If myHitTestInfo.Type = HitTestType.RowHeader Then
                Me.mouseDownRow = myHitTestInfo.Row
                Me.currentMouseRow = myHitTestInfo.Row
                movingMouseDown = False
                Dragging = True
            End If

        End If
        MyBase.OnMouseDown(e)
    End Sub
    Private Sub EraseLine(ByVal row As Integer)
        'row 暂不使用
        Me.Refresh()
    End Sub
    Private Sub DrawLine(ByVal row As Integer)
        ' The line is painted straight onto the window and is not kept, so the next repaint
        ' removes it; EraseLine relies on that.
        Dim g As Graphics = Graphics.FromHwnd(MyBase.Handle)
        Dim verticalPen As New Pen(Color.Red, 2.0F)

        g.DrawLine(verticalPen, 0, row, Me.Size.Width, row)
        verticalPen.Dispose()
        g.Dispose()
    End Sub
    Private Sub SetRow(ByVal fromRow As DataRow, _
        ByVal toRow As DataRow, ByVal numCols As Integer)
        Dim colCtr As Integer
        For colCtr = 0 To numCols - 1
            toRow(colCtr) = fromRow(colCtr)
        Next
    End Sub

    Public Sub ResetOrderWhenAddRow(ByVal currid As Integer)
        Dim i As Integer
        Dim myTview As DataView = CType(Me.DataSource, DataView)
        Dim alteredIndex As Integer = myTview.Count
        If alteredIndex > 1 Then

            For i = 0 To alteredIndex - 2
                If Me(i, 0) <> currid Then
                    Me(i, 1) = Me(i, 1) - 1
                    ' Under Mono the value stays a pending edit of the row until it is ended.
                    myTview(i).EndEdit()
                End If
            Next
            ' The For loop leaves i at Count - 1, so the last row becomes current.
            Me.CurrentRowIndex = i

        End If

    End Sub
    Public Sub ResetOrderWhenDeleteRow()
        Dim i As Integer
        Dim myTview As DataView = CType(Me.DataSource, DataView)
        ' Sorting on status first makes grid positions match stored order. Renumbering gives i + 2
        ' - Count, so with 4 rows the values are -2, -1, 0, 1, ending at 1 for the last row.
        If myTview.Sort <> "status" Then myTview.Sort = "status"
        Dim alteredIndex As Integer = myTview.Count

        For i = alteredIndex - 1 To 0 Step -1
            Me(i, 1) = i + 2 - alteredIndex
            myTview(i).EndEdit()
        Next
    End Sub
    Private Sub MoveRowFromTo(ByVal fromRow As Integer, _
            ByVal toRow As Integer)
        Dim currid As Integer
        Dim myTview As DataView = CType(Me.DataSource, DataView)
        Dim NumRows As Integer = myTview.Count
        Dim tmprowid(NumRows - 1) As Integer


        ' HitTest gives -1 off the rows, which is clamped to the first row; an index past the end
        ' is clamped to the last row.
        If toRow = -1 Then
            toRow = 0
        End If
        If toRow > NumRows - 1 Then
            toRow = NumRows - 1
        End If
        If fromRow = toRow Then Exit Sub
        ' tmprowid receives the ids in their new order. Moving up from 3 to 1 with ids a, b, c, d:
        ' d goes to slot 1 and b, c shift down, giving a, d, b, c. Moving down from 0 to 2 gives
        ' b, c, a, d.
        If fromRow > toRow Then
            For i As Integer = 0 To NumRows - 1
                If i = fromRow Then
                    tmprowid(toRow) = CInt(Me(i, 0))
                ElseIf i >= toRow And i < fromRow Then
                    tmprowid(i + 1) = CInt(Me(i, 0))
                Else
                    tmprowid(i) = CInt(Me(i, 0))
                End If
            Next
        Else
            For i As Integer = 0 To NumRows - 1
                If i = fromRow Then
                    tmprowid(toRow) = CInt(Me(i, 0))
                ElseIf i <= toRow And i > fromRow Then
                    tmprowid(i - 1) = CInt(Me(i, 0))
                Else
                    tmprowid(i) = CInt(Me(i, 0))
                End If
            Next
        End If


        ' Sorting on id lets Find locate each row. Slot i gets status i - NumRows + 2, the same
        ' numbering ResetOrderWhenDeleteRow uses, and resorting on status then shows the new
        ' order.
        myTview.Sort = "id"
        For i As Integer = 0 To tmprowid.Length - 1
            currid = myTview.Find(tmprowid(i))
            myTview(currid).Item("status") = i - NumRows + 2
            myTview(currid).EndEdit()
        Next

        myTview.Sort = "status"

        UnSelect(fromRow)
        Me.Select(toRow)
        ' Repaints every row: Mono's grid does not repaint rows on the view's new sort.
        MyBase.Refresh()
    End Sub


End Class
