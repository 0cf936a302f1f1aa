' Reads field metadata from the structitem table and prunes or extends tree views of those fields.
' Lookups call cBase.GetDataTable, apply a DataTable.Select filter built from the name or id, and
' take the first matching row. Most of them fall back to an empty string, 0, False or DBNull when
' no row matches. GetStructItemData is the common reader that the type and table-name functions
' build on. The RemoveNodes overloads prune a collection of myTreeNode items by their PID.
' AddExtendNodes and RemoveExtendNodes add and clear generated children under TreeViewBox nodes.
Imports System.Data.SqlClient
Friend Module mdlStructItem
    Public Function IsExist(ByVal fname As String) As Boolean
        Dim ds() As DataRow
        ' A qualified name such as "tbl.fld" is reduced to "fld", and only the second segment is
        ' kept. A name that starts with a dot is not split here, because IndexOf must be above 0.
        If fname.IndexOf(".") > 0 Then
            fname = Split(fname, ".")(1)
        End If
        ds = cBase.GetDataTable("structitem", False, True).Select("fname='" & fname & "'")
        Return ds.Length > 0
    End Function

    Public Function GetStructItemTableName(ByVal fname As String) As String
        Dim dr As DataRow, pid As Object
        ' The item's pid is read first and then used as the id of another structitem row, whose
        ' fname is returned. A missing parent row makes the (0) index throw, and the Catch turns
        ' that into an empty string.
        pid = GetStructItemData(fname, "pid")
        Try
            dr = cBase.GetDataTable("structitem", False, True).Select("id=" & pid.ToString)(0)
            Return dr("fname")
        Catch
            Return ""
        End Try
    End Function

    Public Function GetSubItemIDList(ByVal id As Integer, Optional ByVal includebracket As Boolean = True) As String
        Dim ds() As DataRow, i As Integer
        Dim idlist As String = ""
        ' Only direct children are collected. For children 4 and 7 the text is ",4,7" until Mid
        ' drops the leading comma, so the result is "(4,7)". With no children the result is "" or
        ' "()".
        ds = cBase.GetDataTable("structitem", False, True).Select("pid=" & id.ToString)
        For i = 0 To ds.Length - 1
            idlist = idlist & "," & ds(i)("id").ToString
        Next
        idlist = Mid(idlist, 2)
        If includebracket Then
            idlist = "(" & idlist & ")"
        End If
        Return idlist
    End Function

    Public Function GetStructItemTypeID(ByVal fname As String) As mdlConst.EditType
        Return mBase.GetInt(GetStructItemData(fname, "type"))
    End Function

    Public Function GetStructItemSmallType(ByVal fname As String) As String
        Dim objType As Integer, dr As DataRow
        ' The stored type number selects a b_fieldtype row, and that row's smalltype is returned.
        ' Any failure gives an empty string.
        objType = mBase.GetInt(GetStructItemData(fname, "type"))
        Try
            dr = cBase.GetDataTable("b_fieldtype", False, True).Select("id=" & objType.ToString)(0)
            Return dr("smalltype").ToString
        Catch
            Return ""
        End Try
    End Function

    Public Function GetStructItemName(ByVal ID As Integer, Optional ByVal dispmember As String = "fname;fcname") As String
        Dim dr As DataRow
        ' Ids of zero or below count as no item and return an empty string without a lookup.
        If ID <= 0 Then
            Return ""
        End If
        Try
            dr = cBase.GetDataTable("structitem", False, True).Select("id=" & ID.ToString)(0)
            Return mBase.GetDisplay(dr, dispmember)
        Catch
            Return ""
        End Try
    End Function

    Public Function GetStructItemName(ByVal fname As String, Optional ByVal dispmember As String = "fname;fcname") As String
        Dim dr As DataRow
        Try
            ' Unlike GetStructItemData, this overload does not strip a table prefix, so "tbl.fld"
            ' matches no row and returns an empty string.
            dr = cBase.GetDataTable("structitem", False, True).Select("fname='" & fname & "'")(0)
            Return mBase.GetDisplay(dr, dispmember)
        Catch
            Return ""
        End Try
    End Function

    Public Function GetStructItemData(ByVal fname As String, ByVal fldname As String) As Object
        Dim dr As DataRow
        ' Any dot, even a leading one, triggers the split, so callers may pass either a bare or a
        ' qualified field name.
        If fname.IndexOf("."c) > -1 Then
            fname = Split(fname, ".")(1)
        End If
        Try
            dr = cBase.GetDataTable("structitem", False, True).Select("fname='" & fname & "'")(0)
            Return dr(fldname)
        Catch
            ' DBNull is returned both when no row matches and when fldname is not a column of the
            ' row.
            Return System.DBNull.Value
        End Try
    End Function

    Function IsReadOnly(ByVal fname As String) As Boolean
        Dim ds() As DataRow
        Try
            ' A field counts as read-only when some relate row names it as destfld. The name is
            ' matched exactly as given, with no prefix stripping.
            ds = cBase.GetDataTable("relate", False, True).Select(String.Format("destfld='{0}'", fname))
            Return ds.Length > 0
        Catch
            Return False
        End Try
    End Function

    Public Function GetMasterCollID(ByVal unittype As Integer) As Integer
        Dim dr As DataRow
        Try
            ' This returns the first child of the unit type whose fname ends in "01", since '*01'
            ' matches any prefix. It returns 0 when no such child exists.
            dr = cBase.GetDataTable("structitem", False, True).Select("pid=" & unittype.ToString & " AND fname LIKE '*01'")(0)
            Return dr("id")
        Catch
            Return 0
        End Try
    End Function

    Public Function GetMasterCollName(ByVal unittype As Integer) As String
        Dim dr As DataRow
        Try
            ' Uses the same filter as GetMasterCollID but returns the fname, or an empty string
            ' when no child matches.
            dr = cBase.GetDataTable("structitem", False, True).Select("pid=" & unittype.ToString & " AND fname LIKE '*01'")(0)
            Return dr("fname")
        Catch
            Return ""
        End Try
    End Function

    '删除不在 keepType 中的所有节点
    Public Sub RemoveNodes(ByRef nodes As TreeNodeCollection, ByVal keepType As mdlConst.EditType)
        Dim n As myTreeNode, c As TreeNodeCollection
        ' Removing from the collection while For Each walks it would break the enumeration, so
        ' after a removal the routine restarts on the same collection and leaves the loop. Nodes
        ' whose PID equals keepType or 0 are kept. Only kept nodes have their children pruned.
        For Each n In nodes
            If Not n.PID = keepType And Not n.PID = 0 Then
                nodes.Remove(n)
                RemoveNodes(nodes, keepType)
                Exit For
            Else
                If n.Nodes.Count > 0 Then
                    c = n.Nodes
                    RemoveNodes(c, keepType)
                End If
            End If
        Next
    End Sub

    '删除不在 keepTypes 中的所有节点
    Public Sub RemoveNodes(ByRef nodes As TreeNodeCollection, ByVal keepTypes As String)
        Dim n As myTreeNode, c As TreeNodeCollection
        For Each n In nodes
            ' keepTypes is a comma-separated list compared as text. For example "3,5" keeps nodes
            ' with PID 3, 5 or 0.
            If Array.IndexOf(Split(keepTypes, ","), n.PID.ToString) = -1 And Not n.PID = 0 Then
                nodes.Remove(n)
                RemoveNodes(nodes, keepTypes)
                Exit For
            Else
                If n.Nodes.Count > 0 Then
                    c = n.Nodes
                    RemoveNodes(c, keepTypes)
                End If
            End If
        Next
    End Sub

    Public Sub RemoveNodes(ByRef nodes As TreeNodeCollection, ByVal dtFlds As DataTable)
        Dim n As myTreeNode, c As TreeNodeCollection
        Dim drs() As DataRow
        For Each n In nodes
            ' A node with PID above 0 is kept when some dtFlds name begins with the first word of
            ' its text, or with its Tag, followed by a space. The children of such nodes are not
            ' visited.
            If n.PID > 0 Then
                '删除 tag, pid都是字段的节点，name is not like nodes.name or like nodes.tag
                drs = dtFlds.Select("name like '" & Split(n.Text)(0) & " %'")
                If drs.Length = 0 Then
                    drs = dtFlds.Select("name like '" & n.Tag.ToString & " %'")
                    If drs.Length = 0 Then
                        nodes.Remove(n)
                        RemoveNodes(nodes, dtFlds)
                        Exit For
                    End If
                End If
            Else
                ' A node with PID 0 or below is kept when some tname begins with the first word of
                ' its text, and only then are its children pruned. Removal uses the same
                ' restart-and-exit pattern as above.
                If dtFlds.Select("tname like '" & Split(n.Text)(0) & "%'").Length = 0 Then
                    nodes.Remove(n)
                    RemoveNodes(nodes, dtFlds)
                    Exit For
                Else
                    If n.Nodes.Count > 0 Then
                        c = n.Nodes
                        RemoveNodes(c, dtFlds)
                    End If
                End If
            End If
        Next
    End Sub

    Public Sub AddExtendNodes(ByRef nodes As TreeNodeCollection)
        Dim dv As DataView = cBase.GetDataView("collectstruct", False)
        Dim i As Integer, n As myTreeNode, nc As myTreeNode
        Dim c As TreeNodeCollection

        For Each n In nodes
            ' dv is shared by the whole recursion, but its RowFilter is reset for each TreeViewBox
            ' node. The inner loop also finishes before any recursive call, so a nested call
            ' cannot disturb an active filter.
            If n.PID = mdlConst.EditType.TreeViewBox Then
                n.Value = GetStructItemData(Split(n.Text)(0), "collectid")
                dv.RowFilter = "pid=" & n.Value.ToString
                For i = 0 To dv.Count - 1
                    If dv(i)("name") <> "aliasname" Then
                        nc = New myTreeNode
                        ' A row named "x" with cname "y" under a parent titled "p q" gives the
                        ' child text "x q_y" and the Tag "codeitem.x". The parent text must
                        ' therefore have at least two space-separated words.
                        nc.Text = dv(i)("name") + " " + Split(n.Text)(1) + "_" + dv(i)("cname")
                        nc.Tag = "codeitem." + dv(i)("name")
                        nc.PID = dv(i)("type")
                        n.Nodes.Add(nc)
                    End If
                Next
            End If
            ' Children, including ones just added, are visited too, so a generated node whose PID
            ' is also TreeViewBox gets its own extension nodes.
            If n.Nodes.Count > 0 Then
                c = n.Nodes
                AddExtendNodes(c)
            End If
        Next
    End Sub

    Public Sub RemoveExtendNodes(ByRef nodes As TreeNodeCollection)
        Dim n As myTreeNode, c As TreeNodeCollection
        For Each n In nodes
            ' Every child of a TreeViewBox node is cleared, not only those AddExtendNodes created,
            ' and that subtree is not visited further.
            If n.PID = mdlConst.EditType.TreeViewBox Then
                If n.Nodes.Count > 0 Then
                    n.Nodes.Clear()
                End If
            Else
                If n.Nodes.Count > 0 Then
                    c = n.Nodes
                    RemoveExtendNodes(c)
                End If
            End If
        Next
    End Sub

    Public Function FullDataTypeByFname(ByVal fname As String) As String
        Dim dr As DataRow
        Dim dataType, fullType As String
        Dim objType As Integer
        objType = mBase.GetInt(GetStructItemData(fname, "type"))
        ' There is no Try here, so an unknown type id makes the (0) index throw to the caller.
        dr = cBase.GetDataTable("b_fieldtypes", False, True).Select("id=" & objType.ToString)(0)
        dataType = dr("type")
        ' For example, numeric with flen 10 and fdec 2 gives "numeric(10,2)", varchar with flen 50
        ' gives "varchar(50)", and any other type name is returned unchanged.
        Select Case dataType
            Case "numeric", "decimal"
                Return dataType & "(" & dr("flen") & "," & dr("fdec") & ")"
            Case "binary", "char", "nchar", "nvarchar", "varchar", "varbinary"
                Return dataType & "(" & dr("flen") & ")"
            Case Else
                Return dataType
        End Select
    End Function
End Module
