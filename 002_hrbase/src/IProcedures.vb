' Generates the text of SQL Server stored procedures for one SQLDMO table. An abstract base holds
' the table, and each subclass builds a procedure name, a parameter list and a statement body for
' an insert, an update or a select. A caller sets Table first, because every property reads tbl.
' Parameters and SQLStatement walk the table's Columns in their stored order and join the pieces
' with tabs and either commas or AND. They rely on FullDataType for type text and on Bracket for
' quoted table names.
Imports SQLDMO

Public MustInherit Class IProcedures
    ''' <summary>
    ''' Shared by all subclasses and Nothing until Table is assigned, so reading any property before
    ''' then fails on tbl.
    ''' </summary>
    Protected tbl As SQLDMO.Table

    ''' <summary>
    ''' True only when the table has a primary key object.
    ''' </summary>
    Public ReadOnly Property OkToScript() As Boolean
        Get
            If tbl.PrimaryKey Is Nothing Then Return False
            Return True
        End Get
    End Property

    Public WriteOnly Property Table() As SQLDMO.Table
        Set(ByVal Value As SQLDMO.Table)
            tbl = Value
        End Set
    End Property

    ''' <summary>
    ''' The base getters are empty, so these four properties return Nothing unless a subclass
    ''' overrides them.
    ''' </summary>
    Public Overridable ReadOnly Property ProcedureName() As String
        Get

        End Get
    End Property

    Public Overridable ReadOnly Property Parameters() As String
        Get

        End Get
    End Property

    Public Overridable ReadOnly Property SQLStatement() As String
        Get

        End Get
    End Property

    Public Overridable ReadOnly Property ProcedureType() As String
        Get

        End Get
    End Property

End Class


Public Class InsertProcedure
    Inherits IProcedures

    Public Overrides ReadOnly Property ProcedureType() As String
        Get
            Return "Insert"
        End Get
    End Property

    Public Overrides ReadOnly Property ProcedureName() As String
        Get
            ' For a table named Employee this gives "zg_Employee_insert".
            Return "zg_" & tbl.Name & "_insert"
        End Get
    End Property


    Public Overrides ReadOnly Property Parameters() As String
        Get
            Dim c As Column
            Dim ParamList As String
            With tbl
                For Each c In .Columns
                    With c
                        If Not (.Identity) Then
                            If ParamList <> vbNullString Then ParamList &= "," & vbCrLf
                            ParamList &= vbTab & "@" & .Name & vbTab & FullDataType(c)
                        End If
                    End With
                Next
            End With
            Return ParamList
        End Get
    End Property

    Public Overrides ReadOnly Property SQLStatement() As String
        Get
            Dim CheckStatement As String
            Dim c As Column
            Dim Statement, Temp1, Temp2, IDColName As String
            With tbl
                For Each c In .Columns
                    With c
                        ' Every non-nullable, non-identity column adds a test, for example "IF
                        ' @name Is Null or @age Is Null". With the return -1 added below, the
                        ' procedure exits before inserting when a required value is missing.
                        If Not (.AllowNulls Or .Identity) Then
                            CheckStatement = IIf(CheckStatement = "", "IF ", CheckStatement & " or ") & "@" & .Name & " Is Null"
                        End If
                        If .Identity Then
                            IDColName = .Name
                        Else
                            ' Temp1 holds the bracketed column list and Temp2 the matching
                            ' parameter list. Both are built in the same pass and order so that
                            ' each value lines up with its column.
                            If Temp1 <> vbNullString Then
                                Temp1 &= "," & vbCrLf
                                Temp2 &= "," & vbCrLf
                            End If
                            Temp1 &= vbTab & "[" & .Name & "]"
                            Temp2 &= vbTab & "@" & .Name
                        End If
                    End With
                Next
            End With

            If CheckStatement <> vbNullString Then CheckStatement = CheckStatement & vbCrLf & vbTab & "return -1" & vbCrLf
            ' The null guard, if any, comes before the INSERT, so it runs first inside the
            ' procedure.
            Statement = CheckStatement & "INSERT INTO " & Bracket(tbl.Name)
            Statement = Statement & " (" & vbCrLf
            Statement = Statement & Temp1
            Statement = Statement & ")"
            Statement = Statement & vbCrLf & "Values (" & vbCrLf
            Statement = Statement & Temp2
            Statement = Statement & ")"
            Statement = Statement & vbCrLf
            ' The new row is read back through @@IDENTITY by its identity column; a table without
            ' one has nothing to read back.
            If IDColName <> vbNullString Then Statement = Statement & "SELECT " & IDColName & "," & vbCrLf & Temp1 & " FROM " & Bracket(tbl.Name) & " WHERE " & IDColName & "=@@IDENTITY"
            Return Statement
        End Get
    End Property


End Class
Public Class UpdateProcedure
    Inherits IProcedures

    ''' <summary>
    ''' Every column becomes a parameter, including identity and key columns, because those values
    ''' are needed for the WHERE clause in SQLStatement.
    ''' </summary>
    Public Overrides ReadOnly Property Parameters() As String
        Get
            Dim c As Column
            Dim CheckStatement As String
            Dim ParamList As String
            With tbl
                For Each c In .Columns
                    With c
                        If ParamList <> vbNullString Then ParamList &= "," & vbCrLf
                        ParamList = ParamList & vbTab & "@" & .Name & vbTab & FullDataType(c)
                    End With
                Next
            End With
            Return ParamList & CheckStatement
        End Get
    End Property


    Public Overrides ReadOnly Property ProcedureName() As String
        Get
            Return "zg_" & tbl.Name & "_update"
        End Get
    End Property

    Public Overrides ReadOnly Property ProcedureType() As String
        Get
            Return "Update"
        End Get
    End Property


    Public Overrides ReadOnly Property SQLStatement() As String
        Get
            Dim CheckStatement As String
            Dim c As Column
            Dim Statement As String
            Dim Temp1, Temp2 As String
            With tbl
                For Each c In .Columns
                    With c
                        ' Unlike the insert, this guard also covers identity and key columns when
                        ' they are non-nullable.
                        If Not .AllowNulls Then
                            CheckStatement = IIf(CheckStatement = "", "IF ", CheckStatement & " or ") & "@" & .Name & " Is Null"
                        End If

                        ' Temp1 collects the SET assignments, one "[col] = @col" per column,
                        ' separated by commas.
                        If Not (.Identity Or .InPrimaryKey) Then
                            If Temp1 <> vbNullString Then Temp1 &= "," & vbCrLf
                            Temp1 = Temp1 & vbTab & "[" & .Name & "] = @" & .Name
                        Else
                            ' The row is matched on its identity and primary key columns, and all
                            ' other columns go into SET.
                            If Temp2 <> vbNullString Then Temp2 &= " AND" & vbCrLf
                            Temp2 = Temp2 & vbTab & "[" & .Name & "] = @" & .Name
                        End If
                    End With

                Next
            End With

            If CheckStatement <> vbNullString Then CheckStatement = CheckStatement & vbCrLf & vbTab & "return -1" & vbCrLf
            Statement = "UPDATE " & Bracket(tbl.Name) & " SET" & vbCrLf
            Statement = Statement & Temp1 & vbCrLf
            ' Temp2 begins with a tab, so the result reads "WHERE", tab, then "[id] = @id" for a
            ' key column id. Several key columns are joined with AND.
            Temp2 = "WHERE" & Temp2
            Return CheckStatement & Statement & Temp2
        End Get

    End Property
End Class

Public Class SelectProcedure
    Inherits IProcedures
    ''' <summary>
    ''' When True, Parameters returns no list and SQLStatement selects every column with no WHERE.
    ''' </summary>
    Private bNoKey As Boolean
    Private selectall As Boolean
    ''' <summary>
    ''' Selects the all-rows variant: no parameters, no WHERE and an "all" suffix on the name. It
    ''' must be set before the other properties are read.
    ''' </summary>
    Public WriteOnly Property blnSelectAll() As Boolean
        Set(ByVal Value As Boolean)
            selectall = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Parameters() As String
        Get
            If selectall Then Return ""
            Dim c As Column
            Dim CheckStatement As String
            Dim ParamList As String
            If bNoKey = True Then
                Return CheckStatement
            Else
                With tbl
                    For Each c In .Columns
                        With c
                            ' Only primary key columns become parameters, matching the WHERE
                            ' clause that SQLStatement builds.
                            If .InPrimaryKey Then
                                If ParamList <> vbNullString Then ParamList &= "," & vbCrLf
                                ParamList = ParamList & vbTab & "@" & .Name & vbTab & FullDataType(c)
                            End If
                        End With
                    Next
                    Return ParamList
                End With
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property ProcedureName() As String
        Get
            ' Gives "zg_Employee_selectall" when selectall is set, otherwise "zg_Employee_select".
            Return "zg_" & tbl.Name & "_select" & IIf(selectall, "all", "")
        End Get
    End Property

    Public Overrides ReadOnly Property ProcedureType() As String
        Get
            Return "Select"
        End Get
    End Property

    Public Overrides ReadOnly Property SQLStatement() As String
        Get

            Dim c As Column
            Dim Statement As String
            Dim Temp1, Temp2 As String

            If bNoKey = True Then
                With tbl
                    For Each c In .Columns
                        With c
                            If Temp1 <> vbNullString Then Temp1 &= "," & vbCrLf
                            Temp1 = Temp1 & vbTab & "[" & .Name & "]"
                        End With
                    Next
                End With
            Else
                With tbl
                    For Each c In .Columns
                        With c
                            If Temp1 <> vbNullString Then Temp1 &= "," & vbCrLf
                            Temp1 = Temp1 & vbTab & "[" & .Name & "]"
                            ' Every column goes into the select list, and primary key columns also
                            ' go into the WHERE clause unless all rows are wanted.
                            If Not selectall Then
                                If .InPrimaryKey Then
                                    If Temp2 <> vbNullString Then Temp2 &= " AND" & vbCrLf
                                    Temp2 = Temp2 & vbTab & "[" & .Name & "] = @" & .Name
                                End If
                            End If
                        End With
                    Next
                    If Not selectall Then Temp2 = "WHERE" & vbTab & Temp2
                End With
            End If

            Statement = "SELECT" & vbCrLf & Temp1 & vbCrLf & "FROM " & vbTab _
            & Bracket(tbl.Name) & vbCrLf

            ' Temp2 is Nothing in the no-key and select-all cases, so the statement ends after the
            ' FROM line.
            Return Statement & Temp2

        End Get
    End Property

End Class
