' Supplies a DataGrid column that edits cells through a shared drop-down built from a string list,
' and paints them as plain text otherwise. Edit records the cell's current text in OldVal, places
' the combo over the cell and sets InEdit. Commit then writes the combo text back, turning
' NullText into DBNull, while Abort or a failed write restores OldVal through RollBack. InEdit
' ties the calls together: Commit writes only after Edit has run, and EndEdit clears it so a
' repeated Commit writes nothing. Entering the combo tells the grid that editing has begun.
Imports System
Public Class DataGridComboBoxColumn
    Inherits DataGridColumnStyle
    Private xMargin As Integer = 2
    Private yMargin As Integer = 1

    ''' <summary>
    ''' One drop-down shared by every row, built from strList and splitch and kept hidden until
    ''' Edit.
    ''' </summary>
    Private Combo As myCombobox
    Private _DisplayMember As String
    Private _ValueMember As String
    ''' <summary>
    ''' Runs on the combo's Enter event; ColumnStartedEditing tells the grid that this cell is now
    ''' being edited.
    ''' </summary>
    Private Sub OnBeforeEdit(ByVal sender As Object, ByVal args As EventArgs)
        Me.ColumnStartedEditing(CType(sender, Control))
    End Sub

    Public Sub New(ByVal strList As String, Optional ByVal splitch As String = "")
        Me.Combo = New myCombobox(strList, splitch)
        Me.Combo.Visible = False
        AddHandler Me.Combo.Enter, AddressOf Me.OnBeforeEdit
    End Sub

    Protected Overloads Overrides Sub Abort(ByVal RowNum As Integer)

        ' The old text is restored before hiding, and EndEdit clears InEdit so a later Commit
        ' writes nothing.
        Me.RollBack()
        Me.HideComboBox()
        Me.EndEdit()
    End Sub
    Protected Overloads Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        Me.HideComboBox()
        ' When no Edit preceded this call, for example on a read-only cell, there is nothing to
        ' write, so the commit succeeds at once.
        If Not Me.InEdit Then
            Return True
        End If

        Try

            Dim newValue As Object = Combo.Text
            ' Text equal to the column's NullText is stored as DBNull rather than as that text.
            If NullText.Equals(newValue) Then
                newValue = Convert.DBNull
            End If

            ' Mono's grid commits a cell of the row being added before it adds that row to the source.
            If RowNum = DataSource.Count Then DataSource.AddNew()
            Me.SetColumnValueAtRow(DataSource, RowNum, newValue)
        Catch ex As Exception

            ' On any failure the combo shows the old text again and False reports the failed
            ' commit. InEdit stays set because EndEdit is skipped.
            Me.RollBack()
            Return False
        End Try


        ' Clears InEdit and repaints the column after a successful write.
        Me.EndEdit()
        Return True
    End Function 'Commit


    Protected Overloads Overrides Sub ConcedeFocus()
        ' Hides the combo without touching InEdit or the stored value.
        Me.Combo.Visible = False
    End Sub 'ConcedeFocus


    ''' <summary>
    ''' Cell text at the start of the last Edit; RollBack copies it back into the combo.
    ''' </summary>
    Dim OldVal As String = String.Empty
    ''' <summary>
    ''' True from the end of Edit until EndEdit; Commit writes only while it is set.
    ''' </summary>
    Dim InEdit As Boolean = False

    Protected Overloads Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)
        ' A read-only column or grid never shows the drop-down, so InEdit stays False and Commit
        ' writes nothing.
        If Me.ReadOnly OrElse [ReadOnly] Then Return


        ' RollBack restores the cell's stored value.
        Me.Combo.Text = String.Empty
        Dim OldBounds As Rectangle = Bounds

        ' Captured before the combo text is replaced, so RollBack can restore what the cell held.
        OldVal = mBase.GetText(GetColumnValueAtRow(Source, Rownum))

        If CellIsVisible Then
            Combo.Bounds = Bounds
            Combo.Visible = True
        Else
            Combo.Bounds = OldBounds
            Combo.Visible = False
        End If

        ' Loads the stored value, then lets the instant text that opened the editor override it.
        Combo.Text = mBase.GetText(GetColumnValueAtRow(Source, Rownum))
        If Not InstantText Is Nothing Then
            Combo.Text = InstantText
        End If

        Me.Combo.RightToLeft = Me.DataGridTableStyle.DataGrid.RightToLeft
        Me.Combo.Focus()

        ' When editing starts from typed text, the caret is placed after it so typing continues;
        ' otherwise the whole value is selected to be replaced. For example, instant text "a"
        ' gives Select(1, 0).
        If InstantText Is Nothing Then
            Me.Combo.SelectAll()
        Else
            Dim len As Integer = Me.Combo.Text.Length
            Me.Combo.Select(len, 0)

        End If
        If Me.Combo.Visible Then Me.DataGridTableStyle.DataGrid.Invalidate(OldBounds)

        ' Set last, so Commit writes only for edits that got this far.
        Me.InEdit = True

    End Sub 'Edit

    Protected Overloads Overrides Function GetMinimumHeight() As Integer
        ' Lets a row be two pixels shorter than the combo.
        Return Me.Combo.Height - 2

    End Function 'GetMinimumHeight

    Protected Overloads Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Integer
        Dim PrefHeight As Integer = -1
        Dim lineNum As Integer = 0
        Dim szData As String = mBase.GetText(Value)

        ' Counts one line more than there are CrLf breaks: "x"+CrLf+"y"+CrLf+"z" gives 3 lines, or
        ' 3*FontHeight+1, and an empty value gives 1 line.
        Do
            PrefHeight = szData.IndexOf(ControlChars.CrLf, PrefHeight + 1)

            lineNum += 1

        Loop While PrefHeight <> -1
        Return (lineNum * Me.FontHeight) + yMargin
    End Function 'GetPreferredHeight


    Protected Overloads Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size
        Dim PrefSize As Size = Size.Ceiling(g.MeasureString(mBase.GetText(Value), Me.DataGridTableStyle.DataGrid.Font))
        ' Adds side margins of 2 pixels each plus the grid-line width: a measured 40x13 string
        ' becomes 45x14 with solid lines and 44x14 otherwise.
        PrefSize.Width += xMargin * 2 + DataGridTableGridLineWidth
        PrefSize.Height += yMargin
        Return PrefSize


    End Function 'GetPreferredSize


    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)
        ' The short overload paints left-to-right.
        Me.Paint(g, Bounds, Source, RowNum, False)

    End Sub 'Paint

    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)
        Dim text As String = mBase.GetText(GetColumnValueAtRow(Source, RowNum))
        Me.PaintText(g, Bounds, text, AlignToRight)
    End Sub


    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)


        Dim text As String = mBase.GetText(GetColumnValueAtRow(Source, RowNum))
        Me.PaintText(g, Bounds, text, BackBrush, ForeBrush, AlignToRight)

    End Sub 'Paint

    Protected Overloads Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)

        ' Removes the combo from its old grid's controls before adding it to the new one, so
        ' moving the column does not leave it behind.
        If Not Me.Combo.Parent Is Value AndAlso Not Me.Combo.Parent Is Nothing Then
            Me.Combo.Parent.Controls.Remove(Me.Combo)
        End If

        If Not Value Is Nothing Then
            Value.Controls.Add(Me.Combo)
        End If

    End Sub 'SetDataGridInColumn

    Protected Overloads Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)


        ' Instant text, when given, replaces the stored value shown in the combo.
        Combo.Text = mBase.GetText(GetColumnValueAtRow(Source, RowNum))
        If Not InstantText Is Nothing Then
            Combo.Text = InstantText
        End If

    End Sub 'UpdateUI


    ''' <summary>
    ''' One pixel for solid grid lines and zero otherwise.
    ''' </summary>
    Private ReadOnly Property DataGridTableGridLineWidth() As Integer
        Get
            Dim lineStyle As DataGridLineStyle = Me.DataGridTableStyle.GridLineStyle

            If lineStyle = DataGridLineStyle.Solid Then
                Return 1
            Else
                Return 0
            End If

        End Get
    End Property 'DataGridTableGridLineWidth


    Private Sub EndEdit()
        ' With InEdit cleared, any later Commit returns True without writing until the next Edit.
        Me.InEdit = False
        Me.Invalidate()

    End Sub 'EndEdit


    Private Sub HideComboBox()
        ' Returns focus to the grid before hiding, so input does not go to an invisible combo.
        If Combo.Focused Then
            Me.DataGridTableStyle.DataGrid.Focus()
        End If

        Combo.Visible = False
    End Sub 'HideComboBox


    Private Sub RollBack()


        ' Restores only the combo's text; the data source is not written here.
        Me.Combo.Text = OldVal
    End Sub 'RollBack



    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)
        ' Uses the table style's colours when no brushes are passed in.
        Dim BackBrush As SolidBrush = New SolidBrush(Me.DataGridTableStyle.BackColor)
        Dim ForeBrush As SolidBrush = New SolidBrush(Me.DataGridTableStyle.ForeColor)
        Me.PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub 'PaintText
    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim rect As RectangleF = TextBounds


        Dim format As StringFormat = New StringFormat()

        ' Right-to-left sets only the text direction; horizontal alignment is chosen below from
        ' the column's Alignment.
        If AlignToRight Then
            format.FormatFlags = StringFormatFlags.DirectionRightToLeft
        End If


        Select Case Me.Alignment
            Case HorizontalAlignment.Left
                format.Alignment = StringAlignment.Near
                Exit Select

            Case HorizontalAlignment.Right
                format.Alignment = StringAlignment.Far
                Exit Select

            Case HorizontalAlignment.Center
                format.Alignment = StringAlignment.Center
                Exit Select
        End Select


        ' NoWrap is OR-ed so any right-to-left flag survives; text is kept on one line.
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap


        format.LineAlignment = StringAlignment.Center

        ' Clears the whole cell with the back brush before the text is drawn.
        g.FillRectangle(BackBrush, TextBounds)


        TextBounds.Offset(0, Me.yMargin)
        TextBounds.Height -= Me.yMargin

        g.DrawString(Text, Me.DataGridTableStyle.DataGrid.Font, ForeBrush, rect, format)


        format.Dispose()

    End Sub 'PaintText


End Class
