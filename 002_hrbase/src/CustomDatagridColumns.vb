Imports System.ComponentModel

'Inherits can be Control,Userm Form, PictureBox, ListBox, Button, RadioButton..etc
'Inherits DataGridTextBoxColumn---> for extended DataGridTextBoxColumn And overrides the functions as u want like in the folowing herdar.
'DataGridTextBoxColumn, DataGridColumnStyle ("V.IDEA!")

Public Class DataGridTreeViewBoxColumn    ' rapper.........غلف رقاىق
    Inherits DataGridColumnStyle


#Region " Fields "
    Public Event BeforeEdit As ColumnBeforeEditEventHandler

    Public WithEvents TVBox As TreeViewBox


    Private xMargin As Integer = 1
    Private yMargin As Integer = 1



    ' hold the name of the member in the DataGrid's DataSource
    ' that this TextBoxColumn maps to
    Private _DisplayMember As String

    Private _ValueMember As String
    ' current edit value
    Private OldVal As Object
    Private OldText As String
    ' used to determine whether the form is in edit mode
    Private InEdit As Boolean = False

    Private mValidateMember As String


#End Region

    Public Property ValidateMember() As String
        Get
            Return mValidateMember
        End Get
        Set(ByVal Value As String)
            mValidateMember = Value
        End Set
    End Property

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        TVBox = New TreeViewBox()
        With TVBox
            .BorderStyle = BorderStyle.None
            .Visible = False
            .Sizeable = False
        End With
        ' BeforeSelect is what marks the column as edited. A value chosen without it firing is
        ' still written on Commit if Edit ran first.
        AddHandler TVBox.BeforeSelect, AddressOf Me.OnBeforeSelect
    End Sub

    Public Sub InitTvBox(ByVal CollectID As Integer, Optional ByVal dispmember As String = "code;name", Optional ByVal dispintext As String = "code;name")
        cBase.InitTreeViewBox(TVBox, CollectID, dispmember, dispintext)
    End Sub

#End Region


    Private Sub OnBeforeSelect(ByVal sender As Object, ByVal args As EventArgs)
        ' Selecting in the tree tells the grid the cell is being edited, so the grid will call
        ' Commit for it.
        ColumnStartedEditing(CType(sender, Control))
    End Sub
    Public Property ValueMember() As String
        Get
            Return _ValueMember
        End Get
        Set(ByVal Value As String)
            _ValueMember = Value
        End Set
    End Property

    Public Sub SetColumnValue2AtRow(ByVal cm As CurrencyManager, ByVal RowNum As Integer, ByVal Value As Object)
        ' With no ValueMember only the text is stored. GetColumnValue2AtRow then returns
        ' Nothing.
        If _ValueMember = "" Then Exit Sub
        Dim source As IList = cm.List
        If Not source Is Nothing Then
            If _ValueMember <> "" Then
                If RowNum >= 0 And 0 < source.Count Then
                    ' If ValueMember names no property of the list items, the lookup gives
                    ' Nothing and SetValue throws. Commit catches that, rolls back and returns
                    ' False.
                    Dim prop As PropertyDescriptor = cm.GetItemProperties()(_ValueMember)
                    prop.SetValue(source(RowNum), Value)
                End If
            End If
        End If
    End Sub
    Protected Function GetColumnValue2AtRow(ByVal cm As CurrencyManager, ByVal RowNum As Integer) As Object
        If _ValueMember <> "" Then
            Dim source As IList = cm.List
            If Not source Is Nothing Then
                If _ValueMember <> "" Then
                    If RowNum >= 0 And 0 < source.Count Then
                        Dim prop As PropertyDescriptor = cm.GetItemProperties()(_ValueMember)
                        Return prop.GetValue(source(RowNum))
                    End If
                End If
            End If
        End If
    End Function

#Region " Methods "

    ' the DataGrid calls this to abort edit
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        RollBack()
        HideTVBox()
        EndEdit()
    End Sub


    ' the DataGrid calls this to commit edit
    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        ' Hide the TextBox
        HideTVBox()
        ' Don't do anything if edit wasn't initiated by this column
        If Not InEdit Then
            ' True would also be OK.
            Return True
        End If
        Try

            Dim t As Object = TVBox.Text
            Dim v As Object = TVBox.Value

            ' Text equal to the column's NullText is stored as DBNull instead of the literal
            ' null text.
            If NullText.Equals(t) Then
                t = Convert.DBNull
            End If
            ' A value of Nothing, or one equal to NullText, is stored as DBNull so the row
            ' holds a database null rather than a placeholder.
            If v Is Nothing OrElse NullText.Equals(v) Then
                v = Convert.DBNull
            End If

            ' Store the control's text in the column
            SetColumnValueAtRow(DataSource, RowNum, t)
            ' The shown text goes to the column's own mapping name and the hidden value goes
            ' to ValueMember, in that order. RollBack restores only the picker's Text and
            ' Value, not a row member that was already written.
            SetColumnValue2AtRow(DataSource, RowNum, v)
        Catch ex As Exception
            RollBack()
            Return False
        End Try

        ' The picker is cleared after a successful commit, so the next Edit records "" and 0
        ' as its rollback state. Value is reset to 0, not Nothing.
        TVBox.Text = ""
        TVBox.Value = 0
        EndEdit()
        Return True
    End Function

    ' notifies the column that it has ollen focus
    Protected Overrides Sub ConcedeFocus()
        TVBox.Visible = False
    End Sub

    ' The DataGrid sets edit text and cell bounds
    Protected Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)

        ' A read-only column or grid never shows the picker and never sets InEdit, so a later
        ' Commit returns True without writing.
        If Me.ReadOnly OrElse [ReadOnly] Then
            Exit Sub
        End If
        ' Store the starting bounds for later comparison
        Dim beginBounds As Rectangle = Bounds
        ' Store the row's own text and value in case we rollback this edit later
        OldText = GetText(GetColumnValueAtRow(Source, Rownum))
        OldVal = GetColumnValue2AtRow(Source, Rownum)
        ' Determine the correct bounds and then show the control
        If CellIsVisible Then
            ' Example with margins of 1: a cell at (10, 20, 100, 18) gives the picker (11, 21,
            ' 98, 17). The height loses one margin only.
            Bounds.Offset(xMargin, yMargin)
            Bounds.Width -= xMargin * 2
            Bounds.Height -= yMargin
            TVBox.Bounds = Bounds

            TVBox.Visible = True
        Else
            TVBox.Bounds = beginBounds
            TVBox.Visible = False
        End If
        ' Allow the column base to set the text
        TVBox.Value = GetColumnValue2AtRow(Source, Rownum)

        If Not InstantText Is Nothing Then
            TVBox.Text = InstantText
        End If
        ' Set the RightToLeft member of the control based on the DataGrid
        TVBox.RightToLeft = DataGridTableStyle.DataGrid.RightToLeft
        ' give the TextBox the focus
        TVBox.Focus()
        If InstantText Is Nothing Then
            TVBox.SelectAll()
        Else
            ' Place the caret at the end of the text
            Dim len As Integer = TVBox.Text.Length
            TVBox.Select(len, 0)
        End If
        If TVBox.Visible = True Then
            ' The original cell area is invalidated so the text painted under the picker is
            ' redrawn around it.
            DataGridTableStyle.DataGrid.Invalidate(beginBounds)
        End If
        ' InEdit is set last. Commit writes to the row only when this flag is set, and EndEdit
        ' clears it after a commit or abort.
        InEdit = True
    End Sub

    ' gets the height that the column requires for editing
    Protected Overrides Function GetMinimumHeight() As Integer
        ' The cell must be at least as tall as the picker plus one margin, or the picker would
        ' be clipped while editing.
        Return TVBox.Height + yMargin
    End Function

    ' gets the height that the column requires for display
    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Integer
        ' compute the minimum needed to show the data
        ' the value passed in depends on the setting of the DataGrid.PreferredColumnWidth
        Dim h As Integer = -1
        Dim count As Integer = 0
        ' get the data in the format in which it will be displayed
        Dim s As String = GetText(Value)
        ' The loop counts lines by CrLf. For example, "a" gives 1 and "a" CrLf "b" CrLf "c"
        ' gives 3. With FontHeight 13 and yMargin 1, three lines need 40 pixels.
        While True
            h = s.IndexOf(ControlChars.CrLf, h + 1)
            count += 1
            If h = -1 Then Exit While
        End While
        Return (count * Me.FontHeight) + yMargin
    End Function

    ' gets the width and height of the specified value based on the specified style
    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size
        ' Example: text measuring 50.3 by 13.2 rounds up to 51 by 14. With solid grid lines
        ' the width becomes 51 + 2 + 1 = 54 and the height 15.
        Dim cellSize As Size = Size.Ceiling(g.MeasureString(GetText(Value), DataGridTableStyle.DataGrid.Font))
        cellSize.Width += (xMargin * 2 + DataGridTableGridLineWidth)
        cellSize.Height += yMargin
        Return cellSize
    End Function

    ' draws the specified value on the specified surface
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)
        Paint(g, Bounds, Source, RowNum, False)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)
        ' Get the text to be displayed in this column's cell
        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        ' Call the overload of Paint that will draw the text
        PaintText(g, Bounds, Text, AlignToRight)
    End Sub

    ' Draws the string inside the cell
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)
        ' Get the text to be displayed in this column's cell
        Dim Text As String = GetText(GetColumnValueAtRow(Source, RowNum))
        ' Call the overload of Paint that will draw the text
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    ' the DataGrid calls this when it wants to add a control to its
    ' Controls collection
    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        ' Let the base implementation do its thing
        MyBase.SetDataGridInColumn(Value)
        ' When the column moves to another grid, the picker is taken out of the old grid's
        ' Controls first. Otherwise it would stay parented there.
        If Not TVBox.Parent Is Value AndAlso Not TVBox.Parent Is Nothing Then
            TVBox.Parent.Controls.Remove(TVBox)
        End If
        If Not Value Is Nothing Then
            Value.Controls.Add(TVBox)
        End If
    End Sub

    ' update the TextBox with the appropriate text
    Protected Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)
        TVBox.Text = GetText(Me.GetColumnValueAtRow(Source, RowNum))
        ' InstantText, when given, replaces the text read from the row.
        If Not InstantText Is Nothing Then
            TVBox.Text = InstantText
        End If
    End Sub

#End Region

#Region " Properties "


    Private ReadOnly Property DataGridTableGridLineWidth() As Integer
        Get
            ' A solid grid line takes one pixel of the cell width; with any other line style
            ' nothing is added.
            Return If(DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid, 1, 0)
        End Get
    End Property

#End Region

#Region " Helper Functions "

    ' handles all of the work of ending and editing operation
    Private Sub EndEdit()
        InEdit = False
        Invalidate()
    End Sub

    ' hides the TextBoxBox and gives the focus to the DataGrid
    Private Sub HideTVBox()
        ' Focus goes back to the grid before the picker is hidden, so keyboard focus is not
        ' left on an invisible control.
        If TVBox.Focused Then
            DataGridTableStyle.DataGrid.Focus()
        End If
        TVBox.Visible = False
    End Sub

    ' rolls back to the remembered value.
    Private Sub RollBack()
        TVBox.Text = OldText
        TVBox.Value = OldVal
    End Sub


    ' intermediary method paints a text value into a specified Rectangle
    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)
        ' Create the brushes to draw with
        Dim BackBrush As Brush = New SolidBrush(DataGridTableStyle.BackColor)
        Dim ForeBrush As Brush = New SolidBrush(DataGridTableStyle.ForeColor)
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)
    End Sub

    ' actually does the painting
    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        ' we need a RectangleF, not a Rectangle
        Dim r As Rectangle = TextBounds
        Dim bounds As RectangleF = r

        Dim format As New StringFormat()

        ' set the format so that it aligns on the right for RTL apps
        If AlignToRight Then format.FormatFlags = StringFormatFlags.DirectionRightToLeft

        ' Align the string based on the column's alignment
        Select Case Alignment
            Case HorizontalAlignment.Left
                format.Alignment = StringAlignment.Near
                Exit Select
            Case HorizontalAlignment.Center
                format.Alignment = StringAlignment.Center
                Exit Select
            Case HorizontalAlignment.Right
                format.Alignment = StringAlignment.Far
                Exit Select
        End Select

        ' don't wrap the text
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap
        format.LineAlignment = StringAlignment.Center

        g.FillRectangle(BackBrush, r)
        ' Adjust the rectangle since the TC has lines all the way around
        r.Offset(0, yMargin)
        r.Height -= yMargin
        g.DrawString(Text, DataGridTableStyle.DataGrid.Font, ForeBrush, bounds, format)

        format.Dispose()

    End Sub
#End Region
End Class


Public Class DataGridPopFormBoxColumn    ' rapper.........غلف رقاىق
    Inherits DataGridColumnStyle


#Region "Fields"
    Private xMargin As Integer = 2
    Private yMargin As Integer = 1
    Private PopFormBox As PopupFormTextBox

    ' hold the name of the member in the DataGrid's DataSource
    ' that this TextBoxColumn maps to
    Private _DisplayMember As String

    Private _ValueMember As String
    ' current edit value
    Private OldVal As String = String.Empty
    ' used to determine whether the form is in edit mode
    Private InEdit As Boolean = False
    ' the row whose cell is being edited
    Private EditRowNum As Integer = -1

    Private Sub OnBeforeEdit(ByVal sender As Object, ByVal e As EventArgs)
        Me.ColumnStartedEditing(CType(sender, System.Windows.Forms.Control))
    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The class name is handed to the PopupFormTextBox unchanged. ShowModel defaults to True.
    ''' </summary>
    Public Sub New(ByVal PopFormClassName As String, Optional ByVal ShowModel As Boolean = True)
        MyBase.New()
        PopFormBox = New PopupFormTextBox()
        PopFormBox.PopupFormClassName = PopFormClassName
        PopFormBox.ShowModelForm = ShowModel
        PopFormBox.BorderStyle = BorderStyle.None
        PopFormBox.Visible = False
        ' A click on the box marks the cell as edited, so the grid calls Commit for it.
        AddHandler PopFormBox.Click, AddressOf Me.OnBeforeEdit
    End Sub


#End Region

#Region " Methods "

    ' the DataGrid calls this to abort edit
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        RollBack()
        HidePopFormBox()
        EndEdit()
    End Sub


    ' the DataGrid calls this to commit edit
    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        ' Hide the TextBox
        HidePopFormBox()
        ' Don't do anything if edit wasn't initiated by this column for this row
        If Not InEdit OrElse RowNum <> EditRowNum Then
            ' True would also be OK.
            Return True
        End If
        Try
            Dim t As Object = PopFormBox.Text
            ' Text equal to NullText is stored as DBNull.
            If NullText.Equals(t) Then
                t = Convert.DBNull
            End If
            ' Store the control's text in the column
            SetColumnValueAtRow(DataSource, RowNum, t)
        Catch ex As Exception
            RollBack()
            Return False
        End Try


        ' Unlike the tree column, the box text is not cleared after a commit. The next Edit
        ' clears it itself.
        EndEdit()
        Return True
    End Function

    ' notifies the column that it has ollen focus
    Protected Overrides Sub ConcedeFocus()
        PopFormBox.Visible = False
    End Sub

    ' The DataGrid sets edit text and cell bounds
    Protected Overrides Sub Edit(ByVal Source As CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)

        If Me.ReadOnly OrElse [ReadOnly] Then
            Exit Sub
        End If
        PopFormBox.Text = String.Empty
        ' Store the starting bounds for later comparison
        Dim beginBounds As Rectangle = Bounds
        ' Store the row's own text in case we rollback this edit later
        OldVal = GetText(GetColumnValueAtRow(Source, Rownum))
        ' Determine the correct bounds and then show the control
        If CellIsVisible Then
            ' Example with xMargin 2 and yMargin 1: a cell at (10, 20, 100, 18) gives the box
            ' (12, 21, 96, 16). Here both vertical margins are taken off.
            Bounds.Offset(xMargin, yMargin)
            Bounds.Width -= xMargin * 2
            Bounds.Height -= yMargin * 2
            PopFormBox.Bounds = Bounds

            PopFormBox.Visible = True
        Else
            PopFormBox.Bounds = beginBounds
            PopFormBox.Visible = False
        End If
        ' Allow the column base to set the text
        PopFormBox.Text = GetText(GetColumnValueAtRow(Source, Rownum))

        If Not InstantText Is Nothing Then
            PopFormBox.Text = InstantText
        End If
        ' Set the RightToLeft member of the control based on the DataGrid
        PopFormBox.RightToLeft = DataGridTableStyle.DataGrid.RightToLeft
        ' give the TextBox the focus
        PopFormBox.Focus()
        If InstantText Is Nothing Then
            PopFormBox.SelectAll()
        Else
            ' Place the caret at the end of the text
            Dim len As Integer = PopFormBox.Text.Length
            PopFormBox.Select(len, 0)
        End If
        If PopFormBox.Visible = True Then
            DataGridTableStyle.DataGrid.Invalidate(beginBounds)
        End If
        InEdit = True
        EditRowNum = Rownum
    End Sub

    ' gets the height that the column requires for editing
    Protected Overrides Function GetMinimumHeight() As Integer
        ' The minimum height is the box height plus 2, matching the two vertical margins
        ' removed in Edit.
        Return PopFormBox.Height + (yMargin * 2)
    End Function

    ' gets the height that the column requires for display
    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Integer
        ' compute the minimum needed to show the data
        ' the value passed in depends on the setting of the DataGrid.PreferredColumnWidth
        Dim h As Integer = -1
        Dim count As Integer = 0
        ' get the data in the format in which it will be displayed
        Dim s As String = GetText(Value)
        While True
            h = s.IndexOf(ControlChars.CrLf, h + 1)
            count += 1
            If h = -1 Then Exit While
        End While
        Return (count * Me.FontHeight) + yMargin
    End Function

    ' gets the width and height of the specified value based on the specified style
    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size
        Dim cellSize As Size = Size.Ceiling(g.MeasureString(GetText(Value), DataGridTableStyle.DataGrid.Font))
        cellSize.Width += (xMargin * 2 + DataGridTableGridLineWidth)
        cellSize.Height += yMargin
        Return cellSize
    End Function

    ' draws the specified value on the specified surface
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer)
        Paint(g, Bounds, Source, RowNum, False)
    End Sub

    ''' <summary>
    ''' Cells of this column always show "(...)" whatever the row holds. The stored text is
    ''' visible only in the box while editing.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)
        ' Get the text to be displayed in this column's cell
        Dim Text As String = ShowMemoText
        ' Call the overload of Paint that will draw the text
        PaintText(g, Bounds, Text, AlignToRight)
    End Sub

    ' Draws the string inside the cell
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)
        ' Get the text to be displayed in this column's cell
        Dim Text As String = ShowMemoText
        ' Call the overload of Paint that will draw the text
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)

    End Sub

    ' the DataGrid calls this when it wants to add a control to its
    ' Controls collection
    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        ' Let the base implementation do its thing
        MyBase.SetDataGridInColumn(Value)
        If Not PopFormBox.Parent Is Value AndAlso Not PopFormBox.Parent Is Nothing Then
            PopFormBox.Parent.Controls.Remove(PopFormBox)
        End If
        If Not Value Is Nothing Then
            Value.Controls.Add(PopFormBox)
        End If
    End Sub

    ' update the TextBox with the appropriate text
    Protected Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)
        PopFormBox.Text = GetText(GetColumnValueAtRow(Source, RowNum))
        ' InstantText, when given, replaces the text read from the row.
        If Not InstantText Is Nothing Then
            PopFormBox.Text = InstantText
        End If
    End Sub

#End Region

#Region " Properties "
    Private ReadOnly Property DataGridTableGridLineWidth() As Integer
        Get
            Return If(DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid, 1, 0)
        End Get
    End Property

#End Region

#Region " Helper Functions "

    Private Sub EndEdit()
        InEdit = False
        Invalidate()
    End Sub


    Private Sub HidePopFormBox()
        If PopFormBox.Focused Then
            DataGridTableStyle.DataGrid.Focus()
        End If
        PopFormBox.Visible = False
    End Sub


    Private Sub RollBack()
        PopFormBox.Text = OldVal
    End Sub


    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean)
        ' Create the brushes to draw with
        Dim BackBrush As Brush = New SolidBrush(DataGridTableStyle.BackColor)
        Dim ForeBrush As Brush = New SolidBrush(DataGridTableStyle.ForeColor)
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)
    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)

        ' we need a RectangleF, not a Rectangle
        Dim r As Rectangle = TextBounds
        Dim bounds As RectangleF = r
        Dim format As New StringFormat()

        ' set the format so that it aligns on the right for RTL apps
        If AlignToRight Then format.FormatFlags = StringFormatFlags.DirectionRightToLeft

        ' Align the string based on the column's alignment
        Select Case Alignment
            Case HorizontalAlignment.Left
                format.Alignment = StringAlignment.Near
                Exit Select
            Case HorizontalAlignment.Center
                format.Alignment = StringAlignment.Center
                Exit Select
            Case HorizontalAlignment.Right
                format.Alignment = StringAlignment.Far
                Exit Select
        End Select

        ' don't wrap the text
        format.FormatFlags = format.FormatFlags Or StringFormatFlags.NoWrap
        format.LineAlignment = StringAlignment.Center
        g.FillRectangle(BackBrush, r)

        ' Adjust the rectangle since the TC has lines all the way around
        r.Offset(0, yMargin)
        r.Height -= yMargin
        g.DrawString(Text, DataGridTableStyle.DataGrid.Font, ForeBrush, bounds, format)

        format.Dispose()
    End Sub
#End Region
End Class


Public Class DataGridNotNullBoolColumn    ' rapper.........غلف رقاىق
    Inherits DataGridBoolColumn
    Dim myCheckBoxCol As Integer = 9


    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)


        ' Painting writes FalseValue into any DBNull cell, so just showing a row changes the
        ' data source. After this the base class never draws the null state for this column.
        ' Mono's grid also paints row numbers past a filtered source's rows: those are left alone.
        If rowNum < source.Count AndAlso GetColumnValueAtRow(source, rowNum).Equals(DBNull.Value) Then SetColumnValueAtRow(source, rowNum, FalseValue)
        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)

    End Sub


    Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim grid As DataGrid = CType(sender, DataGrid)
        With grid.HitTest(e.X, e.Y)
            Try
                ' The hit must be a cell, and the column style at that index must be this very
                ' instance. The DirectCast to Object makes Equals compare instances, so other
                ' bool columns on the same grid are not toggled.
                If .Type = DataGrid.HitTestType.Cell AndAlso DirectCast(Me.DataGridTableStyle.GridColumnStyles(.Column), System.Object).Equals(Me) Then
                    ' Both the column and the cell test out as this column.
                    ' Safe to manipulate the data in the underlying data store.
                    grid(.Row, .Column) = Not CType(grid(.Row, .Column), Boolean)
                End If
            Catch ex As Exception
            End Try
        End With
    End Sub


    Protected Overrides Sub SetDataGridInColumn(ByVal value As System.Windows.Forms.DataGrid)
        MyBase.SetDataGridInColumn(value)
        If value Is Nothing Then Exit Sub
        ' Removing before adding keeps one handler per grid when the column is set into the
        ' same grid again. Without it each reassignment would add another handler, and one
        ' click would toggle the cell more than once.
        RemoveHandler value.MouseUp, AddressOf Me.Grid_MouseUp
        AddHandler value.MouseUp, AddressOf Me.Grid_MouseUp
    End Sub



End Class
