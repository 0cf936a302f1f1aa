Imports System.ComponentModel
Imports System.Data.SqlClient
#Region " Memo Column "
''' <summary>
''' Column that edits long text in place with a MemoTextbox laid over the cell and draws the text on
''' one line.
''' </summary>
Public Class DataGridMemoBoxColumn
    Inherits DataGridColumnStyle

    ' Declare the columns components.
    Private xMargin As Int32 = 2
    Private yMargin As Int32 = 1

    Private MemoBox As MemoTextbox
    Private OldVal As String = String.Empty

    Private InEdit As Boolean = False

    Private Sub OnBeforeEdit(ByVal sender As Object, ByVal args As EventArgs)
        On Error Resume Next
        ' Tells the grid the cell is being edited; On Error Resume Next makes any error from this
        ' call ignored, so a click on the editor never throws.
        ColumnStartedEditing(CType(sender, Control))
    End Sub

    Public Sub New()
        MyBase.New()

        MemoBox = New MemoTextbox
        MemoBox.BorderStyle = BorderStyle.None
        MemoBox.Visible = False
        AddHandler MemoBox.Click, AddressOf OnBeforeEdit
    End Sub

    ' Used when the user hits Esc.
    Protected Overrides Sub Abort(ByVal RowNum As Integer)

        RollBack()

        '' Hide the ComboBox.
        HideMemoBox()

        ' Release the Combo box.
        EndEdit()

    End Sub

    ' Used when the user moves off the cell.
    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean

        '' Hide the ComboBox.
        HideMemoBox()

        ' Only update the model if the user changed the value.
        If Not InEdit Then
            ' No edit was started (for example, a read-only column returned early from Edit), so
            ' nothing is written and the commit counts as successful.
            Return True
        End If
        Try

            ' Set the selected value from the ComboBox.
            ' If the user selected null text, 
            ' use DBNull.Value instead.
            Dim NewValue As Object = MemoBox.Text
            ' Text equal to the column's NullText is stored as DBNull rather than as that literal
            ' string, so the cell reads back as null.
            If NullText.Equals(NewValue) Then
                ' Convert null text to DBNull.Value.
                NewValue = System.Convert.DBNull
            End If
            ' Commit the new value to the data source.
            SetColumnValueAtRow(DataSource, RowNum, NewValue)

        Catch ex As Exception

            ' Abandon the edit.
            RollBack()

            ' False tells the grid the value was not stored; EndEdit is skipped, so InEdit stays
            ' True and the next Commit tries again.
            Return False
        End Try

        ' Release the ComboBox.
        EndEdit()


        Return True
    End Function

    ' Hides the ComboBox.
    Protected Overrides Sub ConcedeFocus()
        MemoBox.Visible = False
    End Sub

    ' Prepares the cell for editing a value.
    Protected Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)
        ' The column's own ReadOnly or the grid's stops editing here; returning before InEdit is
        ' set means Commit later leaves the row unchanged.
        If Me.ReadOnly OrElse [ReadOnly] Then
            Return
        End If

        ' Start editing the value.
        MemoBox.Text = String.Empty

        ' Bounds is a structure passed ByVal, so this copy keeps the full cell rectangle after
        ' Bounds.Height is reduced; it is used for placement when hidden and for the repaint.
        Dim Bnd As Rectangle = Bounds
        ' The cell's own value, which a failed commit puts back.
        OldVal = GetText(GetColumnValueAtRow(Source, Rownum))

        If CellIsVisible Then
            ' Place the ComboBox in the area specified 
            ' by the Bounds parameter.

            Bounds.Height -= yMargin

            ' The editor is yMargin pixels shorter than the cell, e.g. a 20-pixel cell gets a
            ' 19-pixel editor.
            MemoBox.Bounds = Bounds

            ' Be ready to display the ComboBox.
            MemoBox.Visible = True

        Else

            MemoBox.Bounds = Bnd

            ' Don't display the ComboBox.
            MemoBox.Visible = False

        End If

        ' Pass the currently selected value to the
        ' ComboBox.Show it.

        MemoBox.Text = GetText(GetColumnValueAtRow(Source, Rownum))

        If Not InstantText Is Nothing Then
            ' A key typed to start the edit replaces the stored value instead of being added to
            ' it.
            MemoBox.Text = InstantText
        End If


        ' Check if we're right-to-left.
        MemoBox.RightToLeft = DataGridTableStyle.DataGrid.RightToLeft

        ' Put the focus on the ComboBox.
        ' So the user can start typing if they want.
        MemoBox.Focus()

        ' If the user didn't start editing by 
        ' typing a character, select all the text.

        If InstantText Is Nothing Then

            ' With no typed key, everything is selected so the first keystroke overwrites the old
            ' value.
            MemoBox.SelectAll()

        Else
            ' Move the cursor to the end of any 
            ' instant text.

            Dim Length As Integer = MemoBox.Text.Length
            ' After a typed key the caret goes after it, so further typing continues the text
            ' rather than replacing it.
            MemoBox.Select(Length, 0)
        End If

        ' Redraw the DataGrid.
        If MemoBox.Visible Then
            ' Repaints the whole cell area under the editor, using the unshrunk rectangle.
            DataGridTableStyle.DataGrid.Invalidate(Bnd)
        End If
        ' Set last, after the editor holds the cell value, because Commit writes the editor text
        ' back only while this flag is True.
        InEdit = True
    End Sub

    ' Returns the height of the cell.
    Protected Overrides Function GetMinimumHeight() As Int32
        ' The row may be two pixels shorter than the editor's own height.
        Return MemoBox.Height - 2
    End Function

    ' Returns the minimum height required for the specified value.
    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Int32  '
        Dim nCount As Integer = 0
        Dim nPos As Integer = -1
        Dim s As String = GetText(Value)
        Do
            nPos = s.IndexOf(ControlChars.CrLf, nPos + 1)
            nCount = nCount + 1
        Loop While nPos <> -1
        Return (nCount * Me.FontHeight) + yMargin
    End Function

    ' Returns the preferred size of the cell.
    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size   '
        ' Example: text measuring 57.3 x 13.2 rounds up to 58 x 14, then becomes 63 x 15 with
        ' solid grid lines (58 + 2*2 + 1, 14 + 1).
        Dim Size As Size = Size.Ceiling(g.MeasureString(GetText(Value), DataGridTableStyle.DataGrid.Font))

        Size.Width += (xMargin * 2) + DataGridTableGridLineWidth()
        Size.Height += yMargin
        Return Size
    End Function

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)

        ' Cells drawn without an explicit direction are drawn left to right.
        Me.Paint(g, Bounds, Source, RowNum, False)

    End Sub

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)  '

        ' Derived from Textbox.
        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, Text, AlignToRight)

    End Sub

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    ' Sets the DataGrid control.
    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)
        ' The editor is a child control of the grid so it can sit over a cell in grid coordinates;
        ' it is taken off a previous grid when the column moves to another one.
        If Not MemoBox.Parent Is Nothing AndAlso MemoBox.Parent IsNot Value Then
            MemoBox.Parent.Controls.Remove(MemoBox)
        End If

        ' Nothing means the column is being detached, so the editor is only removed.
        If Not Value Is Nothing Then
            Value.Controls.Add(MemoBox)
        End If
    End Sub

    ' Updates the ComboBox to show a particular value.
    Protected Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)  '

        ' Begin editing a particular cell.
        ' Select the text.
        MemoBox.Text = GetText(GetColumnValueAtRow(Source, RowNum))

        If Not InstantText Is Nothing Then
            MemoBox.Text = InstantText
        End If
    End Sub

    Private ReadOnly Property DataGridTableGridLineWidth() As Int32
        Get
            ' A solid grid line takes one pixel of the cell width; other line styles take none.
            If Me.DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property

    ' Finish editing a cell.
    Private Sub EndEdit()
        InEdit = False
        Invalidate()
    End Sub

    ' Hides the MemoBox.
    Private Sub HideMemoBox()
        ' Hide the combo box, and if it had the focus,
        ' return the focus to the DataGrid.
        If MemoBox.Focused Then
            ' Focus goes back to the grid before hiding, so keyboard focus does not stay on an
            ' invisible control.
            DataGridTableStyle.DataGrid.Focus()
        End If
        MemoBox.Visible = False

    End Sub

    Private Sub RollBack()
        MemoBox.Text = OldVal
    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)

        ' Uses the table style colors, so this overload never shows selection highlighting; the
        ' brush overload takes colors from the caller.
        Dim BackBrush As Brush = New SolidBrush(DataGridTableStyle.BackColor)
        Dim ForeBrush As Brush = New SolidBrush(DataGridTableStyle.ForeColor)

        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim rect As New RectangleF(TextBounds.X, TextBounds.Y, TextBounds.Width, TextBounds.Height)
        Dim sf As New StringFormat()

        If AlignToRight Then
            ' Assigned before the NoWrap flag is combined in, so both flags end up set.
            sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        End If

        ' Set the text alignment of the StringFormat.
        Select Case Alignment
            Case HorizontalAlignment.Left
                sf.Alignment = StringAlignment.Near
            Case HorizontalAlignment.Center
                sf.Alignment = StringAlignment.Center
            Case HorizontalAlignment.Right
                sf.Alignment = StringAlignment.Far
        End Select

        ' Set the vertical alignment center.
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
        ' With NoWrap, text is not wrapped to the cell width and is centered vertically in it.
        sf.LineAlignment = StringAlignment.Center

        ' Draw the text.
        ' We must blank out the background first.

        g.FillRectangle(BackBrush, TextBounds)

        ' Use smaller bounds to center the text.
        TextBounds.Offset(0, yMargin)
        TextBounds.Height -= yMargin

        g.DrawString(Text, DataGridTableStyle.DataGrid.Font, ForeBrush, rect, sf)

        ' Release format
        sf.Dispose()

    End Sub

End Class
#End Region 'Memo column
''' <summary>
''' Column whose editor is an ImageBox opened for the record's value-member key; the cell itself
''' only paints text.
''' </summary>
Public Class DataGridImageBoxColumn
    Inherits DataGridColumnStyle

    Private xMargin As Int32 = 2
    Private yMargin As Int32 = 1

    ' image List for each picture.
    Private ImgBox As ImageBox
    Private _ValueMember As String

    Public Sub New(ByVal valmember As String, ByVal showmodel As Boolean)
        ImgBox = New ImageBox(showmodel)
        ImgBox.Visible = False
        _ValueMember = valmember
        ImgBox.BorderStyle = BorderStyle.None
    End Sub

    ''' <summary>
    ''' Reads the property named by _ValueMember rather than the mapped column, so the image viewer
    ''' gets the record key instead of the displayed text.
    ''' </summary>
    Protected Function GetColumnValue2AtRow(ByVal cm As CurrencyManager, ByVal RowNum As Integer) As Object

        ' Get valuemember value from data source for specific row and column (property)

        If _ValueMember <> "" Then

            ' Get list associated with CurrencyManager.
            Dim list As IList = cm.List

            ' If the list is not available, do nothing.
            If list Is Nothing Then Return Nothing

            ' If value member is not defined, do nothing.
            If _ValueMember <> "" Then

                ' If rownum is out of range, do nothing.
                If RowNum >= 0 And RowNum < list.Count Then

                    ' Get Valuemember value from specific row and property.
                    Dim pd As PropertyDescriptor = (cm.GetItemProperties()(_ValueMember))
                    ' _ValueMember must name a property of the list items; otherwise the lookup
                    ' gives no descriptor.
                    Return pd.GetValue(list(RowNum))

                End If

            End If

        End If

    End Function
    ' Used when the user hits Esc.
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        ' Hide the ComboBox.
        HideImageBox()
    End Sub

    ' Used when the user moves off the cell.
    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        ' Hide the ComboBox.
        HideImageBox()

        ' This column never writes to the data source, so leaving the cell always succeeds.
        Return True
    End Function

    ' Hides the ComboBox.
    Protected Overrides Sub ConcedeFocus()
        ImgBox.Visible = False
    End Sub

    ' Prepares the cell for editing a value.
    Protected Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)
        ' The cell shows a button-style caption; the record is identified by the value-member key,
        ' the table name and the mapping name passed below.
        ImgBox.Text = ImageText
        Dim IDItem As Integer = GetInt(GetColumnValue2AtRow(Source, Rownum))
        Dim mapnam As String = Me.MappingName

        Dim tbname As String = GetStructItemTableName(mapnam)
        Me.ImgBox.SetImageInfo(IDItem, tbname, mapnam)

        Dim Bnd As Rectangle = Bounds
        If CellIsVisible Then
            ' Offset the rectangle to leave room for borders.
            Bounds.Offset(xMargin, yMargin)
            Bounds.Width -= xMargin * 2
            Bounds.Height -= yMargin

            ImgBox.Bounds = Bounds  'Me.IDButton

            ' Be ready to display the ComboBox.
            ImgBox.Visible = True
        Else

            ' Otherwise, keep the original bounds and hide it.
            ImgBox.Bounds = Bnd
            ImgBox.Visible = False
        End If

        ' select all text
        Me.ImgBox.RightToLeft = DataGridTableStyle.DataGrid.RightToLeft
        ' Unlike the other columns, Edit does not check ReadOnly; read-only is passed to the
        ' viewer through OnlyRead instead.
        Me.ImgBox.SelectAll()

        ' Put the focus on the ImgBox.
        ' So the user can start typing if they want.
        ImgBox.Focus()

        ' Redraw the DataGrid.
        If ImgBox.Visible Then
            DataGridTableStyle.DataGrid.Invalidate(Bnd)
        End If


    End Sub

    ' Returns the height of the cell.
    Protected Overrides Function GetMinimumHeight() As Int32
        Return ImgBox.Height - 2
    End Function

    ' Returns the minimum height required for the specified value.
    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Int32  '
        Dim nCount As Integer = 0
        Dim nPos As Integer = -1
        Dim s As String = GetText(Value)
        Do
            nPos = s.IndexOf(ControlChars.CrLf, nPos + 1)
            nCount = nCount + 1
        Loop While nPos <> -1
        Return (nCount * Me.FontHeight) + yMargin
    End Function

    ' Returns the preferred size of the cell.
    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size   '
        Dim Size As Size = Size.Ceiling(g.MeasureString(GetText(Value), DataGridTableStyle.DataGrid.Font))

        Size.Width += (xMargin * 2) + DataGridTableGridLineWidth()
        Size.Height += yMargin
        Return Size
    End Function

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)

        Me.Paint(g, Bounds, Source, RowNum, False)

    End Sub

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)  '

        ' Derived from Textbox.
        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, Text, AlignToRight)

    End Sub

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    ' Sets the DataGrid control.
    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)
        If Not ImgBox.Parent Is Nothing AndAlso ImgBox.Parent IsNot Value Then
            ImgBox.Parent.Controls.Remove(ImgBox)
        End If

        If Not Value Is Nothing Then
            Value.Controls.Add(ImgBox)
        End If
    End Sub

    ' Updates the ComboBox to show a particular value.
    Protected Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)  '

        ' Begin editing a particular cell.
        ' Select the text.
        ImgBox.Text = GetText(GetColumnValueAtRow(Source, RowNum))
        If Not InstantText Is Nothing Then
            ImgBox.Text = InstantText
        End If

    End Sub

    Private ReadOnly Property DataGridTableGridLineWidth() As Int32
        Get
            If Me.DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property

    ' Finish editing a cell.
    Private Sub EndEdit()
        Invalidate()
    End Sub

    ' Hides the ImgBox.
    Private Sub HideImageBox()
        ' Hide the combo box, and if it had the focus,
        ' return the focus to the DataGrid.
        If ImgBox.Focused Then
            DataGridTableStyle.DataGrid.Focus()
        End If
        ImgBox.Visible = False
    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)
        Dim BackBrush As Brush = New SolidBrush(DataGridTableStyle.BackColor)
        Dim ForeBrush As Brush = New SolidBrush(DataGridTableStyle.ForeColor)

        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim rect As New RectangleF(TextBounds.X, TextBounds.Y, TextBounds.Width, TextBounds.Height)
        Dim sf As New StringFormat()

        If AlignToRight Then
            sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        End If

        ' Set the text alignment of the StringFormat.
        Select Case Alignment
            Case HorizontalAlignment.Left
                sf.Alignment = StringAlignment.Near
            Case HorizontalAlignment.Center
                sf.Alignment = StringAlignment.Center
            Case HorizontalAlignment.Right
                sf.Alignment = StringAlignment.Far
        End Select

        ' Set the vertical alignment center.
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
        sf.LineAlignment = StringAlignment.Center

        ' Draw the text.
        ' We must blank out the background first.
        g.FillRectangle(BackBrush, TextBounds)

        ' Use smaller bounds to center the text.
        TextBounds.Offset(0, yMargin)
        TextBounds.Height -= yMargin
        g.DrawString(Text, DataGridTableStyle.DataGrid.Font, ForeBrush, rect, sf)

        ' Release format
        sf.Dispose()

    End Sub


    Private Sub DataGridImageBoxColumn_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReadOnlyChanged
        ' Keeps the viewer's OnlyRead in step whenever the column's ReadOnly changes, since Edit
        ' opens the viewer either way.
        ImgBox.OnlyRead = Me.ReadOnly
    End Sub
End Class

''' <summary>
''' Column that edits dates with a picker laid over the cell; the picker's text is what gets stored.
''' </summary>
Public Class DataGridDateTimePickerColumn
    Inherits DataGridColumnStyle

    ' Declare the columns components.
    Private xMargin As Int32 = 2
    Private yMargin As Int32 = 1
    Public DtPicker As myDateTimePicker
    Private _ValueMember As String
    Private OldVal As String = String.Empty

    Private InEdit As Boolean = False

    Public Sub New()
        MyBase.New()

        DtPicker = New myDateTimePicker
        With DtPicker
            .Visible = False
            .Enabled = True
        End With
        ' Hooked to Enter, so editing is reported as soon as the picker gets focus, not when its
        ' value changes.
        AddHandler DtPicker.Enter, AddressOf DtPicker_ValueChanged
    End Sub

    Private Sub DtPicker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        ColumnStartedEditing(CType(sender, Control))
    End Sub

    ' Used when the user hits Esc.
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        RollBack()
        ' Hide the DateTimePicker.
        HideDateTimePicker()

        ' Release the Combo box.
        EndEdit()

    End Sub

    ' Used when the user moves off the cell.
    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        ' Hide the DateTimePicker.
        HideDateTimePicker()

        ' Only update the model if the user changed the value.
        If Not InEdit Then
            Return True
        End If

        Try

            ' Set the selected value from the ComboBox.
            ' If the user selected null text, 
            ' use DBNull.Value instead.
            Dim NewValue As Object

            ' The picker's display text is stored, not a DateTime; if the data source rejects it,
            ' the Catch rolls back and the commit fails.
            NewValue = DtPicker.Text

            If NullText.Equals(NewValue) Then
                ' Convert null text to DBNull.Value.
                NewValue = System.Convert.DBNull
            End If
            ' Commit the new value to the data source.
            SetColumnValueAtRow(DataSource, RowNum, NewValue)

        Catch ex As Exception

            ' Abandon the edit.
            RollBack()

            Return False
        End Try

        ' Release the ComboBox.
        EndEdit()


        Return True

    End Function

    ' Hides the ComboBox.
    Protected Overrides Sub ConcedeFocus()
        DtPicker.Visible = False
    End Sub

    ' Prepares the cell for editing a value.
    Protected Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)
        If Me.ReadOnly OrElse [ReadOnly] Then
            Return
        End If

        ' Start editing the value.

        Dim Bnd As Rectangle = Bounds
        ' The cell's own value, which a failed commit puts back.
        OldVal = GetText(GetColumnValueAtRow(Source, Rownum))

        If CellIsVisible Then
            ' Place the ComboBox in the area specified 
            ' by the Bounds parameter.
            DtPicker.Bounds = Bounds
            ' Be ready to display the ComboBox.
            DtPicker.Visible = True

        Else

            DtPicker.Bounds = Bnd

            ' Don't display the ComboBox.
            DtPicker.Visible = False

        End If

        ' Pass the currently selected value to the
        ' ComboBox.Show it.

        DtPicker.Text = GetText(GetColumnValueAtRow(Source, Rownum))

        If Not InstantText Is Nothing Then
            DtPicker.Text = InstantText
        End If

        ' Put the focus on the ComboBox.
        ' So the user can start typing if they want.
        DtPicker.Enabled = True
        ' Forced visible and enabled regardless of CellIsVisible, because a hidden or disabled
        ' control cannot take focus.
        DtPicker.Visible = True
        DtPicker.Focus()

        ' Redraw the DataGrid.
        If DtPicker.Visible Then
            DataGridTableStyle.DataGrid.Invalidate(Bnd)
        End If
        ' Set only after the picker holds the cell value; Commit relies on it.
        InEdit = True
    End Sub

    ' Returns the height of the cell.
    Protected Overrides Function GetMinimumHeight() As Int32
        ' The row must fit the whole picker plus the margin, e.g. a 20-pixel picker needs 21.
        Return DtPicker.Height + yMargin
    End Function

    ' Returns the minimum height required for the specified value.
    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Int32  '
        Dim nCount As Integer = 0
        Dim nPos As Integer = -1
        Dim s As String = GetText(Value)
        Do
            nPos = s.IndexOf(ControlChars.CrLf, nPos + 1)
            nCount = nCount + 1
        Loop While nPos <> -1
        Return (nCount * Me.FontHeight) + yMargin
    End Function

    ' Returns the preferred size of the cell.
    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size   '
        Dim Size As Size = Size.Ceiling(g.MeasureString(GetText(Value), DataGridTableStyle.DataGrid.Font))

        Size.Width += (xMargin * 2) + DataGridTableGridLineWidth()
        Size.Height += yMargin
        Return Size
    End Function

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)

        Me.Paint(g, Bounds, Source, RowNum, False)

    End Sub

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)  '

        ' Derived from Textbox.
        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, Text, AlignToRight)

    End Sub

    ' Paint a Cell.
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    ' Sets the DataGrid control.
    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)
        If Not DtPicker.Parent Is Nothing AndAlso DtPicker.Parent IsNot Value Then
            DtPicker.Parent.Controls.Remove(DtPicker)
        End If

        If Not Value Is Nothing Then
            Value.Controls.Add(DtPicker)
        End If
    End Sub

    ' Updates the ComboBox to show a particular value.
    Protected Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)  '

        ' Begin editing a particular cell.
        ' Select the text.
        DtPicker.Text = GetText(GetColumnValueAtRow(Source, RowNum))

        If Not InstantText Is Nothing Then
            DtPicker.Text = InstantText
        End If
    End Sub

    Private ReadOnly Property DataGridTableGridLineWidth() As Int32
        Get
            If Me.DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property

    ' Finish editing a cell.
    Private Sub EndEdit()
        InEdit = False
        Invalidate()
    End Sub

    ' Hides the ComboBox.
    Private Sub HideDateTimePicker()
        ' Hide the combo box, and if it had the focus,
        ' return the focus to the DataGrid.
        If DtPicker.Focused Then
            DataGridTableStyle.DataGrid.Focus()
        End If
        DtPicker.Visible = False

    End Sub

    Private Sub RollBack()
        ' Restores the text captured when Edit began.
        DtPicker.Text = OldVal
    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)

        Dim BackBrush As Brush = New SolidBrush(DataGridTableStyle.BackColor)
        Dim ForeBrush As Brush = New SolidBrush(DataGridTableStyle.ForeColor)

        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim rect As New RectangleF(TextBounds.X, TextBounds.Y, TextBounds.Width, TextBounds.Height)
        Dim sf As New StringFormat()

        If AlignToRight Then
            sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        End If

        ' Set the text alignment of the StringFormat.
        Select Case Alignment
            Case HorizontalAlignment.Left
                sf.Alignment = StringAlignment.Near
            Case HorizontalAlignment.Center
                sf.Alignment = StringAlignment.Center
            Case HorizontalAlignment.Right
                sf.Alignment = StringAlignment.Far
        End Select

        ' Set the vertical alignment center.
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
        sf.LineAlignment = StringAlignment.Center

        ' Draw the text.
        ' We must blank out the background first.

        g.FillRectangle(BackBrush, TextBounds)

        ' Use smaller bounds to center the text.
        TextBounds.Offset(0, yMargin)
        TextBounds.Height -= yMargin

        g.DrawString(Text, DataGridTableStyle.DataGrid.Font, ForeBrush, rect, sf)

        ' Release format
        sf.Dispose()

    End Sub
End Class
