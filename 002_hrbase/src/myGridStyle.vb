' Shared helpers that build DataGrid column styles of several kinds and append each one to the
' given DataGridTableStyle. Each helper sets header text, mapping name, alignment, read-only state
' and width, plus null text or extra constructor data where the kind takes them. Columns appear in
' the order the calls are made, since each is added at the end of GridColumnStyles. Only the
' non-null boolean and plain text-box helpers return the created column for further adjustment. No
' state is kept between calls.
Option Strict On

Imports System.Windows
Imports System.Windows.Forms

Public Class myGridStyle

    ''' <summary>
    ''' trueValue and falseValue are the values stored for checked and unchecked; AllowNull is set
    ''' False with DBNull.Value as NullValue. The default width of 60 is narrower than the 80 most
    ''' other helpers use.
    ''' </summary>
    Public Shared Function AddXGridNotNullBoolColumns(ByVal caption As String, ByVal columnName As String, _
               ByVal tbl As Forms.DataGridTableStyle, ByVal trueValue As Object, ByVal falseValue As Object, _
               Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Center, Optional ByVal nullText As String = "", _
               Optional ByVal isReadOnly As Boolean = False, Optional ByVal width As Integer = 60) As DataGridNotNullBoolColumn

        ' The object initializer assigns these properties after the constructor runs, so they
        ' replace any values set there.
        Dim mColumn As New DataGridNotNullBoolColumn With _
      {.MappingName = columnName, .TrueValue = trueValue, .FalseValue = falseValue, .AllowNull = False, _
       .NullValue = DBNull.Value, _
      .HeaderText = caption, .Alignment = alignment, .ReadOnly = isReadOnly, .Width = width}

        With tbl
            .GridColumnStyles.Add(mColumn)
        End With
        Return mColumn
    End Function

    Public Shared Sub AddXGridComboBoxColumns(ByVal caption As String, ByVal columnName As String, ByVal strlist As String, _
            ByVal tbl As Forms.DataGridTableStyle, Optional ByVal Alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, _
                                    Optional ByVal isReadOnly As Boolean = False, Optional ByVal strSplit As String = ";", Optional ByVal width As Integer = 80)

        ' The column's list comes from strlist split on strSplit, a semicolon by default; NullText
        ' is empty so null cells show blank.
        Dim mColumn As New DataGridComboBoxColumn(strlist, strSplit) With
        {.MappingName = columnName, .HeaderText = caption, .ReadOnly = isReadOnly, .Alignment = Alignment, .NullText = "", .Width = width}
        tbl.GridColumnStyles.Add(mColumn)
    End Sub

    Public Shared Sub AddXGridPopFormBoxColumns(ByVal caption As String, ByVal columnName As String, _
          ByVal tbl As Forms.DataGridTableStyle, ByVal classname As String, _
          Optional ByVal Alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, Optional ByVal isReadOnly As Boolean = False, Optional ByVal width As Integer = 80)

        ' classname is passed to the DataGridPopFormBoxColumn constructor together with True;
        ' NullText is empty so null cells show blank.
        Dim mColumn As New DataGridPopFormBoxColumn(classname, True) With _
        {.MappingName = columnName, .HeaderText = caption, .ReadOnly = isReadOnly, .Alignment = Alignment, .NullText = "", .Width = width}
        tbl.GridColumnStyles.Add(mColumn)
    End Sub

    Public Shared Sub AddXGridTreeViewColumns(ByVal caption As String, ByVal Columnname As String, ByVal tbl As Forms.DataGridTableStyle, ByVal ValColumnname As String, _
    ByVal collectid As Integer, Optional ByVal dispmember As String = "code;name", Optional ByVal disptextmember As String = "code;name", Optional ByVal Alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, _
       Optional ByVal onlyread As Boolean = False, Optional ByVal width As Integer = 80)

        Dim mColumn As New DataGridTreeViewBoxColumn()

        With mColumn
            ' InitTvBox runs before the other properties, receiving collectid and the two
            ' "code;name" defaults. MappingName binds the column to Columnname, while ValueMember
            ' names a separate column, ValColumnname. Read-only state comes from onlyread.
            .InitTvBox(collectid, dispmember, disptextmember)
            .MappingName = Columnname
            .ValueMember = ValColumnname
            .HeaderText = caption
            .Alignment = Alignment
            .ReadOnly = onlyread
            .Width = width
        End With

        tbl.GridColumnStyles.Add(mColumn)

    End Sub

    Public Shared Sub AddXGridValidTextColumns(ByVal caption As String, ByVal columnName As String, ByVal tbl As Forms.DataGridTableStyle, _
    Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, Optional ByVal nullText As String = "", Optional ByVal DType As mdlConst.EditType = mdlConst.EditType.StringTextBox, _
       Optional ByVal isReadOnly As Boolean = False, Optional ByVal width As Integer = 80)


        ' The character set is chosen through DType; the default StringTextBox gives an empty set,
        ' so any key is accepted. A call with only caption, name and table binds to this overload,
        ' since the other one requires ValidateStr.
        Dim mColumn As New DataGridValidateTextColumn()
        With mColumn
            .HeaderText = caption
            .MappingName = columnName
            .Alignment = alignment
            .NullText = nullText
            .DType = DType
            .ReadOnly = isReadOnly
            .Width = width
        End With

        tbl.GridColumnStyles.Add(mColumn)

    End Sub
    Public Shared Sub AddXGridValidTextColumns(ByVal caption As String, ByVal columnName As String, ByVal tbl As Forms.DataGridTableStyle, _
      ByVal ValidateStr As String, Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, Optional ByVal nullText As String = "", _
      Optional ByVal isReadOnly As Boolean = False, Optional ByVal width As Integer = 80)


        Dim mColumn As New DataGridValidateTextColumn()
        With mColumn
            ' Assigning DType after this would replace the string, so this overload leaves DType
            ' at None. For example, ValidateStr "0123456789" allows digits and backspace only.
            .ValidateString = ValidateStr
            .HeaderText = caption
            .MappingName = columnName
            .Alignment = alignment
            .NullText = nullText
            .ReadOnly = isReadOnly
            .Width = width
        End With

        tbl.GridColumnStyles.Add(mColumn)

    End Sub
    Public Shared Sub AddXGridMemoBoxColumns(ByVal caption As String, ByVal columnName As String, ByVal tbl As Forms.DataGridTableStyle, _
             Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, Optional ByVal nullText As String = "", Optional ByVal isReadOnly As Boolean = False, _
             Optional ByVal width As Integer = 80)

        ' Configured like the plain text column but built as DataGridMemoBoxColumn. Defaults are
        ' left alignment, empty null text, editable and width 80.
        Dim mColumn As New DataGridMemoBoxColumn()

        With mColumn
            .HeaderText = caption
            .MappingName = columnName
            .Alignment = alignment
            .NullText = nullText
            .ReadOnly = isReadOnly
            .Width = width
        End With

        tbl.GridColumnStyles.Add(mColumn)

    End Sub

    Public Shared Function AddXGridTextBoxColumns(ByVal caption As String, ByVal columnName As String, ByVal tbl As Forms.DataGridTableStyle, _
             Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, Optional ByVal nullText As String = "", Optional ByVal isReadOnly As Boolean = False, _
             Optional ByVal width As Integer = 80) As Forms.DataGridTextBoxColumn

        ' The column is returned so the caller can change it or attach handlers after it is in the
        ' table style.
        Dim mColumn As New DataGridTextBoxColumn
        With mColumn
            .HeaderText = caption
            .MappingName = columnName
            .Alignment = alignment
            .NullText = nullText
            .ReadOnly = isReadOnly
            .Width = width
        End With

        tbl.GridColumnStyles.Add(mColumn)
        Return mColumn

    End Function
    '&&&&&&&Add Image
    Public Shared Sub AddXGridImageBoxColumns(ByVal caption As String, ByVal columnName As String, _
                                                        ByVal ValColumnname As String, ByVal tbl As Forms.DataGridTableStyle, _
                                                          Optional ByVal showmodel As Boolean = False, Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, _
                                                          Optional ByVal isReadOnly As Boolean = False, Optional ByVal width As Integer = 85)

        ' The image column takes ValColumnname and showmodel in its constructor and defaults to
        ' width 85; no null text is set here.
        Dim mColumn As New DataGridImageBoxColumn(ValColumnname, showmodel) With _
          {.HeaderText = caption, .MappingName = columnName, .Alignment = alignment, .ReadOnly = isReadOnly, .Width = width}
        tbl.GridColumnStyles.Add(mColumn)

    End Sub

    Public Shared Sub AddXGridBlobBoxColumns(ByVal caption As String, ByVal columnName As String, ByVal ValColumnname As String, _
                                                           ByVal tbl As Forms.DataGridTableStyle, _
                                                    Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, Optional ByVal isReadOnly As Boolean = False, _
                                                    Optional ByVal width As Integer = 100)

        ' The blob column takes ValColumnname in its constructor and defaults to width 100, the
        ' widest default in this class.
        Dim mColumn As New DataGridBlobFileBoxColumn(ValColumnname) With _
          {.HeaderText = caption, .MappingName = columnName, .Alignment = alignment, .ReadOnly = isReadOnly, .Width = width}
        tbl.GridColumnStyles.Add(mColumn)

    End Sub

    Public Shared Sub AddXGridDtPickerColumns(ByVal caption As String, ByVal columnName As String, _
                                                ByVal tbl As Forms.DataGridTableStyle, _
                                                Optional ByVal alignment As Forms.HorizontalAlignment = Forms.HorizontalAlignment.Left, _
                                                Optional ByVal nullText As String = "", Optional ByVal isReadOnly As Boolean = False, _
                                                Optional ByVal width As Integer = 85)
        ' The date picker column defaults to width 85, like the image column; nullText sets what
        ' null cells display.
        Dim mColumn As New DataGridDateTimePickerColumn()
        With mColumn
            .HeaderText = caption
            .MappingName = columnName
            .Alignment = alignment
            .NullText = nullText
            .ReadOnly = isReadOnly
            .Width = width
        End With
        tbl.GridColumnStyles.Add(mColumn)
    End Sub

End Class
