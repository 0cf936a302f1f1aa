Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient
Imports System.xml

Module mdlCodeItem
    Public Function GetFullPath(ByVal id As Integer) As String
        ' Indexing the Select result with (0) throws IndexOutOfRangeException when no codeitem row
        ' has this id.
        Dim dr As DataRow = cBase.GetDataTable("codeitem", False, True).Select("id=" & id.ToString)(0)
        Return GetText(dr("fullpath"))
    End Function

    Public Function GetCodeItemListData(ByVal collectid As Integer, ByVal fname As String) As String
        ' A missing row throws on (0), and a DBNull data value fails the String cast.
        Dim dr As DataRow = cBase.GetDataTable("collectstruct", False, True).Select("pid=" & collectid.ToString & " and name='" & fname & "'")(0)
        Return CType(dr("data"), String)
    End Function

    ''' <summary>
    ''' Returns the ids of rows whose fullpath begins with the given item's path, which means the
    ''' item and every row beneath it, as a comma-separated list.
    ''' </summary>
    Public Function GetSubLevelIDList(ByVal id As Integer, Optional ByVal includebracket As Boolean = False, Optional ByVal includeSelf As Boolean = True) As String
        Dim fullpath As String = GetFullPath(id), res As String = ""
        If fullpath <> "" Then
            ' Appending "_" after the path means the item's own path no longer matches, so only
            ' longer paths remain.
            If Not includeSelf Then fullpath = fullpath & "_"
            Dim drs As DataRow() = cBase.GetDataTable("codeitem", False, True).Select("fullpath like '" & fullpath & "%'")
            For i As Integer = 0 To drs.Length - 1
                res = res & "," & drs(i)("id").ToString
            Next

            ' Drops the leading comma: ids 5 and 7 build ",5,7", which becomes "5,7", or "(5,7)"
            ' with includebracket. No matches give "" or "()".
            res = Mid(res, 2)
            If includebracket Then res = "(" & res & ")"
        End If
        Return res
    End Function

    Public Function GetCodeName(ByVal id As Integer) As String
        Dim drs As DataRow() = cBase.GetDataTable("codeitem", False, True).Select("id=" & id.ToString)
        ' Exactly one matching row is required; zero or several matches give "".
        If drs.Length = 1 Then
            Return GetDisplay(drs(0), "code;name")
        Else
            Return ""
        End If
    End Function

    Public Function GetCodeItemName(ByVal id As Integer) As String
        Dim drs As DataRow() = cBase.GetDataTable("codeitem", False, True).Select("id=" & id.ToString)
        If drs.Length = 1 Then
            Return GetDisplay(drs(0), "name")
        Else
            Return ""
        End If
    End Function

    Public Function GetNewCode(ByVal pcode As String, Optional ByVal maxcode As String = "") As String
        ' Builds the next two-digit child code under pcode. With no maxcode the result is pcode &
        ' "01"; pcode "01" with maxcode "0107" takes the suffix "07", adds 1 and returns "0108".
        If maxcode = "" Then Return pcode & "01"
        '取最后yy
        maxcode = Mid(maxcode, Len(pcode) + 1)
        '求下一个
        Try
            maxcode = CStr(CType(maxcode, Integer) + 1)
        Catch ex As Exception
            ' A non-numeric suffix gives pcode & "XX", and so does passing 99 below: "0199"
            ' becomes "100", which is too long.
            Return pcode & "XX"
        End Try
        If maxcode.Length > 2 Then Return pcode & "XX"
        Return pcode & maxcode.PadLeft(2, "0")
    End Function

End Module
