' Holds program-wide settings and empty XML skeletons for views, conditions, warrants,
' calculations and statistics. It also provides small helpers that fill lists from delimited text
' and wrap text in spaces, quotes or brackets. None of the public fields is initialised here, so
' they start as Nothing, 0 or False until something assigns them. CalcuType and CalcuTypeIndex
' convert between a list position and the aggregate names count, sum, avg, max and min.
Option Strict Off
Option Explicit On

Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient

Friend Module mdlPublic
       Public FormulaTypeList As String
       Public ViewTypeList As String
       Public ConditionTypeList As String
       Public CalcuTypeList As String
       Public MaxImageSize As Long
       Public MaxFileSize As Long

	'使开发人员能在活动人员中找到模版人员
       Public IsShowModelForm As Boolean
       Public FldNameEditable As Boolean
       Public CondFormOnlyShowViewFields As Boolean
       ''' <summary>
       ''' Each template contains only empty elements, so it fixes the node layout and carries no
       ''' values.
       ''' </summary>
       Public Const ViewTemplate As String = "<view><fields><name /><tname /><show /><order /><sort /><isfilter /></fields><tables><name /><order /><includehistory /></tables><sqls><name /><sql /><type /></sqls><param><unittype /><issingleview /><leftjoin /><where /></param></view>"
       Public Const ConditionTemplate As String = "<conditions><condition><lbracket /><fname /><operand /><val /><rbracket /><combine /><joinfield /><depict /></condition><param><unittype /><tableid /><includehistory /></param></conditions>"
       Public Const WarrantTemplate As String = "<member><warrant><menulist /><viewlist /><departlist /></warrant></member>"
       Public Const CalculationTemplate As String = "<calculation><param><unittype /><groupbyitem /><includesub /><includehistory /><calcutype /><calcuitem /><where /><keeplevel /></param><case><val /><cname /></case></calculation>"
       Public Const StatisticTemplate As String = "<statistic><param><unittype /><stattypeonrow /><where /></param><cond><order /><condtype /><tbl /><cname /><depict /><condstring /><condxml /><stattype /><statitem /><statstr /></cond></statistic>"

       ''' <summary>
       ''' The list's current items are replaced by the pieces of listdata split on strSplit. For
       ''' example "a;b;" gives three items, and the last one is empty.
       ''' </summary>
       Public Sub AddListItem(ByVal lb As ListBox, ByVal listdata As String, Optional ByVal strSplit As String = ";")
           Dim itemlist() As String
           lb.Items.Clear()
           itemlist = Split(listdata, strSplit)
           lb.Items.AddRange(itemlist)
       End Sub

       ''' <summary>
       ''' Same behaviour as the ListBox overload, applied to a ComboBox.
       ''' </summary>
       Public Sub AddListItem(ByVal cb As ComboBox, ByVal listdata As String, Optional ByVal strSplit As String = ";")
           Dim itemlist() As String
           cb.Items.Clear()
           itemlist = Split(listdata, strSplit)
           cb.Items.AddRange(itemlist)
       End Sub

       Public Function AddSpace(ByVal s As String) As String
           ' "x" becomes " x ", AddInvertedComma gives "'x'" and AddBracket gives "(x)". They can
           ' be nested, so AddBracket(AddInvertedComma("x")) gives "('x')".
           AddSpace = Space(1) & s & Space(1)
       End Function

       Public Function AddInvertedComma(ByVal s As String) As String
           AddInvertedComma = "'" & s & "'"
       End Function

       Public Function AddBracket(ByVal s As String) As String
           AddBracket = "(" & s & ")"
       End Function

       Function CalcuType(ByVal index As Integer) As String
           ' Indexes 0 to 4 map to names in the order CalcuTypeIndex reverses. Any other index
           ' matches no case, so the function returns Nothing.
           Select Case index
               Case 0
                   CalcuType = "count"
               Case 1
                   CalcuType = "sum"
               Case 2
                   CalcuType = "avg"
               Case 3
                   CalcuType = "max"
               Case 4
                   CalcuType = "min"
           End Select
       End Function

       Function CalcuTypeIndex(ByVal tp As String) As Integer
           ' The comparison is case-sensitive under the default binary compare. An unmatched
           ' string returns 0, which is the same value returned for "count".
           Select Case tp
               Case "count"
                   Return 0
               Case "sum"
                   Return 1
               Case "avg"
                   Return 2
               Case "max"
                   Return 3
               Case "min"
                   Return 4
           End Select
       End Function
   End Module
