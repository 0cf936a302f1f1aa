Option Strict On
Public Module mdlConst
    ''' <summary>
    ''' Characters allowed in integer entry (digits and a minus sign) and in decimal entry (the same
    ''' plus a point).
    ''' </summary>
    Public Const IntValidateString As String = "-0123456789"
    Public Const FloatValidateString As String = "-0123456789."
    ''' <summary>
    ''' GetDisplay splits display-member lists on SPLITSTRING and joins the resulting values with
    ''' LINKSTRING.
    ''' </summary>
    Public Const SPLITSTRING As String = ";"
    Public Const LINKSTRING As String = " "

    ''' <summary>
    ''' Editor kinds by numeric value; 6 and 10 are left unassigned.
    ''' </summary>
    Public Enum EditType
        None = 0
        StringTextBox = 1
        MemoTextBox = 2
        IntegerTextBox = 3
        NumericTextBox = 4
        myDTPicker = 5
        CheckBox = 7
        myComboBox = 8
        TreeViewBox = 9
        ImageBox = 11
        BlobFile = 12
    End Enum

    '测试窗体的图片、文档框所显示的记录
    Public Enum TableType
        tt_Self = 1
    End Enum

    ''' <summary>
    ''' Members use negative values, keeping them apart from the positive constants below.
    ''' </summary>
    Public Enum SysDefineTable
        CodeCollectTable = -1
        CodeCollectField = -2
        CodeItem = -3
        StructCollect = -7
        StructItem = -8
    End Enum

    Public Const CodeCollect_PID As Integer = -1
    Public Const NoExpandNodeValue As Integer = -1
    Public Const CodeCollectID_ForSelectField As Integer = -10
    Public Const CodeCollectID_All As Integer = -20
    Public Const CodeCollectID_One As Integer = -21
    Public Const CodeCollectID_Department As Integer = 1155

    Public Const StructColl_PID As Integer = 1180
    Public Const StructItem_PID As Integer = 1187
    Public Const StructUnitType_PID As Integer = 1221

    Public Const Def_UnitTypeID As Integer = 904
    Public Const Def_TableID As Integer = 836

    Public Const FieldType_Flag As Integer = -1000
    Public Const AllCodeCollect_Flag As Integer = -1001

    Public Const CompanyName As String = "alvovo"
    Public Const ProcedurePrefix As String = "zg_"
    Public Const PSUFFIX_SELECTMULTITABLE As String = "selectmultitable"
    Public Const PSUFFIX_SELECT As String = "select"
    Public Const PSUFFIX_SELECTALL As String = "selectall"
    Public Const PSUFFIX_INSERT As String = "insert"
    Public Const PSUFFIX_DELETE As String = "delete"
    Public Const PSUFFIX_UPDATE As String = "update"

    Public Const ShowMemoText As String = "(...)"
    Public Const ImageText As String = "(...)"

    ''' <summary>
    ''' Separator between SQL clauses. GetFromAndWhere writes it and GetCombineSql splits on it, so
    ''' both depend on this value.
    ''' </summary>
    Public Const SQL_SPLITSTRING As String = vbCrLf
    Public Const DISPFIELD_SUFFIX As String = "_DISP"
    ''' <summary>
    ''' Tables whose names end in this suffix are exempt from the status=1 filter that
    ''' GetFromAndWhere adds.
    ''' </summary>
    Public Const MasterColl_SUFFIX As String = "01"

    ''' <summary>
    ''' Display-member lists in SPLITSTRING-separated form, as GetDisplay expects.
    ''' </summary>
    Public Const DefaultShowFields As String = "code;name"
    Public Const DefaultShowFieldsOnCondition As String = "name"

    '常用的sql语句中的关键字串
    Public Const SelectString As String = "SELECT "
    ''' <summary>
    ''' Each keyword carries its own spaces so it can be concatenated directly; GetCombineSql also
    ''' searches for WhereString and OrderbyString.
    ''' </summary>
    Public Const InsertString As String = "INSERT INTO "
    Public Const UpdateString As String = "UPDATE "
    Public Const DeleteFromString As String = "DELETE FROM "
    Public Const FromString As String = " FROM "
    Public Const WhereString As String = " WHERE "
    Public Const OrderbyString As String = " ORDER BY "

    Public Const ShortTableName As String = "AAA"

    '控件消息定义
    Public Const WM_HSCROLL As Integer = &H114
    ''' <summary>
    ''' Standard Win32 message numbers for horizontal scroll, vertical scroll and paint.
    ''' </summary>
    Public Const WM_VSCROLL As Integer = &H115
    Public Const WM_PAINT As Integer = &HF
End Module
