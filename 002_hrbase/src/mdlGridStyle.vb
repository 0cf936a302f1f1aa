' Builds and colors DataGridTableStyle objects for a Windows Forms DataGrid. The
' GenerateTableStyle overloads walk field metadata rows sorted by "order" and pick an AddXGrid
' column helper for each field by its edit type. The table overload yields a style mapped to the
' table name that honors per-field read-only flags. The other yields a read-only style mapped to
' "table". Both add an id column first and finish by applying the xDefault palette through
' SetDataGridTableStyleFormat.
Imports System.Data.SqlClient

Friend Module mdlGridStyle
    Public Enum xGridFormat
        xDefault = 0
        x256Color1 = 1
        x256Color2 = 2
        xColorful1 = 3
        xColorful2 = 4
        xProfessional1 = 5
        xProfessional2 = 6
    End Enum

    ''' <summary>
    ''' Cases do not all set the same properties: only some set HeaderFont, and xDefault leaves
    ''' BackColor and ForeColor alone. Restyling therefore keeps values from an earlier call. For
    ''' example, xProfessional1 applied after xColorful1 keeps the bold Tahoma header font.
    ''' </summary>
    Public Sub SetDataGridTableStyleFormat(ByVal x As DataGridTableStyle, ByVal style As xGridFormat)
        With x
            Select Case style
                Case xGridFormat.xColorful2
                    .AlternatingBackColor = Color.White
                    .BackColor = Color.White
                    .ForeColor = Color.Black
                    .GridLineColor = Color.Wheat
                    .GridLineStyle = DataGridLineStyle.Solid
                    .HeaderBackColor = Color.CadetBlue
                    .HeaderFont = New Font("Tahoma", 8, FontStyle.Bold)
                    .HeaderForeColor = Color.Black
                    .LinkColor = Color.DarkSlateBlue
                    .SelectionBackColor = Color.Wheat
                    .SelectionForeColor = Color.DarkSlateBlue

                Case xGridFormat.xColorful1
                    .AlternatingBackColor = Color.GhostWhite
                    .BackColor = Color.GhostWhite
                    .ForeColor = Color.MidnightBlue
                    .GridLineColor = Color.RoyalBlue
                    .GridLineStyle = DataGridLineStyle.Solid
                    .HeaderBackColor = Color.MidnightBlue
                    .HeaderFont = New Font("Tahoma", 8, FontStyle.Bold)
                    .HeaderForeColor = Color.Lavender
                    .LinkColor = Color.Teal
                    .SelectionBackColor = Color.Teal
                    .SelectionForeColor = Color.PaleGreen

                Case xGridFormat.xProfessional2
                    .AlternatingBackColor = Color.Gainsboro
                    .BackColor = Color.Silver
                    .ForeColor = Color.Black
                    .GridLineColor = Color.White
                    .GridLineStyle = DataGridLineStyle.Solid
                    .HeaderBackColor = Color.DarkGray
                    .HeaderForeColor = Color.Black
                    .LinkColor = Color.DarkSlateBlue
                    .SelectionBackColor = Color.DarkSlateBlue
                    .SelectionForeColor = Color.White

                Case xGridFormat.xProfessional1
                    .AlternatingBackColor = Color.LightGray
                    .BackColor = Color.DarkGray
                    .ForeColor = Color.Black
                    .GridLineColor = Color.Black
                    ' With line style None, the GridLineColor set here is not drawn.
                    .GridLineStyle = DataGridLineStyle.None
                    .HeaderBackColor = Color.Silver
                    .HeaderForeColor = Color.Black
                    .LinkColor = Color.Navy
                    .SelectionBackColor = Color.Navy
                    .SelectionForeColor = Color.White
                ' Uses system colors, so this palette follows the current Windows color scheme.
                Case xGridFormat.xDefault
                    .AlternatingBackColor = System.Drawing.SystemColors.Window
                    .GridLineColor = SystemColors.Control
                    .GridLineStyle = DataGridLineStyle.Solid
                    .HeaderBackColor = SystemColors.Control
                    .HeaderForeColor = SystemColors.ControlText
                    .LinkColor = SystemColors.HotTrack
                    .SelectionBackColor = SystemColors.ActiveCaption
                    .SelectionForeColor = SystemColors.ActiveCaptionText

                Case xGridFormat.x256Color1
                    .AlternatingBackColor = Color.Silver
                    .BackColor = Color.White
                    .ForeColor = Color.Black
                    .GridLineColor = Color.Silver
                    .GridLineStyle = DataGridLineStyle.Solid
                    .HeaderBackColor = Color.Silver
                    .HeaderFont = New Font("Tahoma", 8)
                    .HeaderForeColor = Color.Black
                    .LinkColor = Color.Maroon
                    .SelectionBackColor = Color.Maroon
                    .SelectionForeColor = Color.White

                Case xGridFormat.x256Color2
                    .AlternatingBackColor = Color.White
                    .BackColor = Color.White
                    .ForeColor = Color.Black
                    .GridLineColor = Color.Silver
                    .GridLineStyle = DataGridLineStyle.Solid
                    .HeaderBackColor = Color.Black
                    .HeaderFont = New Font("Tahoma", 8)
                    .HeaderForeColor = Color.White
                    .LinkColor = Color.Purple
                    .SelectionBackColor = Color.Maroon
                    .SelectionForeColor = Color.White
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Column kinds follow each field's edit type, and each column's read-only flag comes from
    ''' IsReadOnly. Edit types not listed in the Select add no column.
    ''' </summary>
    Public Function GenerateTableStyle(ByVal tblname As String, ByVal dvfields As DataView) As DataGridTableStyle
        Dim gts1 As New DataGridTableStyle
        Dim i As Integer
        Dim fldname, displayName As String
        Dim fldtype As EditType
        Dim readonly1 As Boolean
        Dim myhead, sheadtext As String

        ' The filter and sort stay on the caller's view after return.
        dvfields.RowFilter = "tname='" & tblname & "'"
        dvfields.Sort = "order"

        '可以存放每列的相应属性
        AddXGridTextBoxColumns("id", "id", gts1, HorizontalAlignment.Left, "", True, 0)
        AddXGridTextBoxColumns("status", "status", gts1, HorizontalAlignment.Left, "", True, 0)
        For i = 0 To dvfields.Count - 1
            ' As in mdlDataAdapter, only the text before the first space of "name" is used.
            fldname = Split(dvfields(i)("name"), " ")(0)
            displayName = mdlStructItem.GetStructItemName(fldname, "fcname")
            fldtype = mdlStructItem.GetStructItemTypeID(fldname)
            readonly1 = mdlStructItem.IsReadOnly(fldname)
            myhead = displayName
            sheadtext = ""
            Select Case fldtype
                Case EditType.CheckBox
                    AddXGridNotNullBoolColumns(myhead, fldname, gts1, True, False, HorizontalAlignment.Center, sheadtext, readonly1, 60)
                Case EditType.IntegerTextBox
                    AddXGridValidTextColumns(myhead, fldname, gts1, HorizontalAlignment.Left, sheadtext, EditType.IntegerTextBox, readonly1, 80)
                Case EditType.MemoTextBox
                    AddXGridMemoBoxColumns(myhead, fldname, gts1, HorizontalAlignment.Left, sheadtext, readonly1, 80)
                Case EditType.myComboBox
                    ' The combo column's list source is the field's "data" metadata item.
                    AddXGridComboBoxColumns(myhead, fldname, GetStructItemData(fldname, "data"), gts1, HorizontalAlignment.Left, readonly1, vbCrLf, 80)
                Case EditType.myDTPicker
                    AddXGridDtPickerColumns(myhead, fldname, gts1, HorizontalAlignment.Left, sheadtext, readonly1, 85)
                Case EditType.NumericTextBox
                    AddXGridValidTextColumns(myhead, fldname, gts1, HorizontalAlignment.Left, sheadtext, EditType.NumericTextBox, readonly1, 80)
                Case EditType.StringTextBox
                    AddXGridTextBoxColumns(myhead, fldname, gts1, HorizontalAlignment.Left, sheadtext, readonly1, 80)
                Case EditType.TreeViewBox
                    ' The column binds to the display column fldname & "_DISP", for example
                    ' "dept_DISP" for field "dept", and passes fldname separately.
                    ' SetColumnsProperty keeps those _DISP columns writable.
                    AddXGridTreeViewColumns(myhead, fldname & "_DISP", gts1, fldname, GetStructItemData(fldname, "collectid"), "code;name", "code;name", HorizontalAlignment.Left, readonly1, 80)
                Case EditType.ImageBox
                    ' Image and blob columns pass fixed False flags rather than readonly1.
                    AddXGridImageBoxColumns(myhead, fldname, "id", gts1, False, HorizontalAlignment.Left, False, 85)
                Case EditType.BlobFile
                    AddXGridBlobBoxColumns(myhead, fldname, "id", gts1, HorizontalAlignment.Left, False, 100)
            End Select
        Next
        ' A DataGrid applies a table style only when MappingName equals the bound DataTable's
        ' name.
        gts1.MappingName = tblname
        gts1.AllowSorting = True
        SetDataGridTableStyleFormat(gts1, xGridFormat.xDefault)
        GenerateTableStyle = gts1
    End Function

    ''' <summary>
    ''' Fields here are named "alias.field", for example "t00.age x", which becomes "t00.age" and
    ''' then "age". A name without a dot makes index (1) throw.
    ''' </summary>
    Public Function GenerateTableStyle(ByVal dvfields As DataView) As DataGridTableStyle
        Dim gts1 As New DataGridTableStyle
        Dim i As Integer
        Dim fldname, displayName As String
        Dim fldtype As EditType
        Dim myhead, sheadtext As String

        ' Clears any filter left by earlier callers so every metadata row is used.
        dvfields.RowFilter = ""
        dvfields.Sort = "order"

        '可以存放每列的相应属性
        AddXGridTextBoxColumns("id", "id", gts1, HorizontalAlignment.Left, "", True, 0)
        For i = 0 To dvfields.Count - 1
            fldname = Split(Split(dvfields(i)("name"), " ")(0), ".")(1)  ''get field name without t00.
            displayName = mdlStructItem.GetStructItemData(fldname, "fcname")

            fldtype = mdlStructItem.GetStructItemTypeID(fldname)
            myhead = displayName
            sheadtext = ""
            Select Case fldtype
                Case EditType.CheckBox
                    AddXGridNotNullBoolColumns(myhead, fldname, gts1, True, False, HorizontalAlignment.Center, sheadtext, True, 60)
                ' All text-like edit types are shown as plain read-only text boxes, without
                ' validation, combo or picker editors.
                Case EditType.IntegerTextBox, EditType.MemoTextBox, EditType.NumericTextBox, EditType.StringTextBox, EditType.myComboBox, EditType.myDTPicker
                    AddXGridTextBoxColumns(myhead, fldname, gts1, HorizontalAlignment.Left, sheadtext, True, 80)
                Case EditType.TreeViewBox
                    ' Tree fields show only their _DISP text column.
                    AddXGridTextBoxColumns(myhead, fldname & "_DISP", gts1, HorizontalAlignment.Left, sheadtext, True, 80)
                Case EditType.ImageBox
                    AddXGridImageBoxColumns(myhead, fldname, "id", gts1, False, HorizontalAlignment.Left, True, 85)
                Case EditType.BlobFile
                    AddXGridBlobBoxColumns(myhead, fldname, "id", gts1, HorizontalAlignment.Left, True, 100)

            End Select
        Next
        ' The bound DataTable must be named "table" for this style to apply.
        gts1.MappingName = "table"
        gts1.ReadOnly = True
        SetDataGridTableStyleFormat(gts1, xGridFormat.xDefault)
        GenerateTableStyle = gts1
    End Function

    Public Function GetCloneDataGridStyle(ByVal origStyle As DataGridTableStyle) As DataGridTableStyle
        Dim gts1 As New DataGridTableStyle
        Exit Function
    End Function

End Module
