' Hosts a hidden BlobFileBox as the editing control of a DataGrid column, and paints the cell as
' plain text when it is not being edited. SetDataGridInColumn adds the box to the grid's controls.
' Edit places the box over the cell and hands it a blob ID, table and field, and Abort, Commit or
' ConcedeFocus hide it again. The blob ID comes from the separate value-member property of the
' row, while the table name is derived from the column's MappingName. Commit writes nothing back
' to the data source; it only hides the box and reports success.
Imports System
Imports System.ComponentModel
Public Class DataGridBlobFileBoxColumn
    Inherits DataGridColumnStyle

    ''' <summary>
    ''' Padding in pixels, used both to inset the editing box inside the cell and to pad the
    ''' preferred sizes.
    ''' </summary>
    Private xMargin As Integer = 2
    Private yMargin As Integer = 1

    ''' <summary>
    ''' A single editing control shared by every row of this column, so only one cell can show it at
    ''' a time.
    ''' </summary>
    Private BlobBox As BlobFileBox
    ''' <summary>
    ''' Name of the row property that holds the blob ID; it can differ from MappingName, which names
    ''' the field.
    ''' </summary>
    Private _ValueMember As String
    Public Sub New(ByVal valmember As String)

        Me.BlobBox = New BlobFileBox
        Me.BlobBox.Visible = False
        Me._ValueMember = valmember
        Me.BlobBox.BorderStyle = BorderStyle.None
    End Sub
    ''' <summary>
    ''' Reads the value-member property of the row through the currency manager's property
    ''' descriptors. Returns Nothing when no value member is set, the list is missing or empty, or
    ''' RowNum is negative.
    ''' </summary>
    Protected Function GetColumnValue2AtRow(ByVal cm As CurrencyManager, ByVal RowNum As Integer) As Object
        If Me._ValueMember = "" Then Exit Function
        Dim MyList As IList = cm.List
        If Not MyList Is Nothing AndAlso Not Me._ValueMember = "" AndAlso (RowNum >= 0 And 0 < MyList.Count) Then
            Dim prop As PropertyDescriptor = cm.GetItemProperties()(Me._ValueMember)

            Return prop.GetValue(MyList(RowNum))
        Else
            Return Nothing
        End If
    End Function

    Protected Overloads Overrides Sub Abort(ByVal RowNum As Integer)
        Me.HideBlobBox()
    End Sub
    Protected Overloads Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        Me.HideBlobBox()
        Return True
    End Function 'Commit

    Protected Overloads Overrides Sub ConcedeFocus()
        Me.BlobBox.Visible = False
    End Sub 'ConcedeFocus

    Protected Overloads Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)

        ' Neither a read-only column nor a read-only cell opens the box.
        If Me.ReadOnly OrElse [ReadOnly] Then Return

        Me.BlobBox.Text = ImageText
        ' The ID comes from valmember, but the table name is looked up from MappingName.
        ' SetBlobInfo receives the ID, table and field together.
        Dim BlobID As Integer = mBase.GetInt(GetColumnValue2AtRow(Source, Rownum))
        Dim fldname As String = Me.MappingName
        Dim tblName As String = mdlStructItem.GetStructItemTableName(fldname)
        Me.BlobBox.SetBlobInfo(BlobID, tblName, fldname)
        ' Keeps the full cell rectangle, because Bounds is shrunk below and the repaint must cover
        ' the whole cell.
        Dim OldBounds As Rectangle = Bounds


        If CellIsVisible Then
            ' Insets the box by the margins: for a 100x20 cell at (10,40), the box lands at
            ' (12,41) with a size of 96x19.
            Bounds.Offset(xMargin, yMargin)
            Bounds.Width -= xMargin * 2
            Bounds.Height -= yMargin
            Me.BlobBox.Bounds = Bounds
            Me.BlobBox.Visible = True
        Else
            Me.BlobBox.Bounds = OldBounds
            Me.BlobBox.Visible = False
        End If

        Me.BlobBox.RightToLeft = Me.DataGridTableStyle.DataGrid.RightToLeft
        Me.BlobBox.Focus()

        ' The cell under the box is repainted only when the box is shown.
        If Me.BlobBox.Visible Then Me.DataGridTableStyle.DataGrid.Invalidate(OldBounds)
    End Sub 'Edit

    Protected Overloads Overrides Function GetMinimumHeight() As Integer
        ' Lets a row be two pixels shorter than the edit box.
        Return Me.BlobBox.Height - 2

    End Function 'GetMinimumHeight

    Protected Overloads Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Integer
        Dim PrefHeight As Integer = -1
        Dim lineNum As Integer = 0
        Dim szData As String = mBase.GetText(Value)

        ' Counts lines by CrLf breaks. For "a"+CrLf+"b", a break is found at index 1 and none from
        ' index 2, giving 2 lines and a height of 2*FontHeight+1. An empty string still counts as
        ' 1 line.
        Do
            PrefHeight = szData.IndexOf(ControlChars.CrLf, PrefHeight + 1)

            lineNum += 1

        Loop While PrefHeight <> -1
        Return (lineNum * Me.FontHeight) + yMargin
    End Function 'GetPreferredHeight

    Protected Overloads Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size

        Dim PrefSize As Size = Size.Ceiling(g.MeasureString(mBase.GetText(Value), Me.DataGridTableStyle.DataGrid.Font))
        ' Adds both side margins plus one pixel for solid grid lines: a measured 50x13 string
        ' becomes 55x14.
        PrefSize.Width += xMargin * 2 + DataGridTableGridLineWidth
        PrefSize.Height += yMargin
        Return PrefSize
    End Function 'GetPreferredSize

    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)
        ' The short overload paints left-to-right.
        Me.Paint(g, Bounds, Source, RowNum, False)
    End Sub 'Paint

    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)
        ' Paints the MappingName value as text, not the blob ID used in Edit.
        Dim text As String = mBase.GetText(GetColumnValueAtRow(Source, RowNum))
        Me.PaintText(g, Bounds, text, AlignToRight)
    End Sub

    Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        Dim text As String = mBase.GetText(GetColumnValueAtRow(Source, RowNum))
        Me.PaintText(g, Bounds, text, BackBrush, ForeBrush, AlignToRight)
    End Sub 'Paint

    Protected Overloads Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)

        ' Detaches the box from a previous grid before adding it to the new one, so it is not left
        ' among the old grid's controls.
        If Not Me.BlobBox.Parent Is Value AndAlso Not Me.BlobBox.Parent Is Nothing Then
            Me.BlobBox.Parent.Controls.Remove(Me.BlobBox)
        End If

        If Not Value Is Nothing Then
            Value.Controls.Add(Me.BlobBox)
        End If

    End Sub 'SetDataGridInColumn
    Protected Overloads Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)
        ' Typed instant text replaces the stored value shown in the box.
        Me.BlobBox.Text = mBase.GetText(GetColumnValueAtRow(Source, RowNum))
        If Not InstantText Is Nothing Then
            Me.BlobBox.Text = InstantText
        End If
    End Sub
    ''' <summary>
    ''' One pixel for solid grid lines and zero otherwise, added to the preferred width.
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
        Me.Invalidate()
    End Sub 'EndEdit
    Private Sub HideBlobBox()
        ' Hands focus back to the grid before hiding, so keyboard input is not left on an
        ' invisible control.
        If Me.BlobBox.Focused Then
            Me.DataGridTableStyle.DataGrid.Focus()
        End If
        Me.BlobBox.Visible = False


    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)

        ' Uses the table style's colours when the caller supplies no brushes.
        Dim BackBrush As SolidBrush = New SolidBrush(Me.DataGridTableStyle.BackColor)
        Dim ForeBrush As SolidBrush = New SolidBrush(Me.DataGridTableStyle.ForeColor)
        Me.PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub 'PaintText
    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, _
                            ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)


        Dim rect As RectangleF = TextBounds


        Dim format As StringFormat = New StringFormat()


        ' Right-to-left only flips the text direction; Alignment below still picks near, far or
        ' center.
        If AlignToRight Then format.FormatFlags = StringFormatFlags.DirectionRightToLeft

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

        ' NoWrap is OR-ed in so any right-to-left flag is kept; text stays on one line and is
        ' centered vertically.
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap
        format.LineAlignment = StringAlignment.Center

        ' Clears the whole cell with the back brush before the text is drawn.
        g.FillRectangle(BackBrush, TextBounds)

        TextBounds.Offset(0, Me.yMargin)
        TextBounds.Height -= Me.yMargin

        g.DrawString(Text, Me.DataGridTableStyle.DataGrid.Font, ForeBrush, rect, format)
        format.Dispose()

    End Sub 'PaintText


    Private Sub DataGridBlobFileBoxColumn_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ReadOnlyChanged
        ' Keeps the box's own read-only flag in step with the column whenever the column's
        ' ReadOnly changes.
        Me.BlobBox.OnlyRead = Me.ReadOnly
    End Sub
End Class
