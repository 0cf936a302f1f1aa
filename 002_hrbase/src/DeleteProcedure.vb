' Supplies the pieces of a delete stored procedure for one table: one parameter per primary-key
' column, and a DELETE whose WHERE clause matches every key column. GenerateScripts sets Table,
' checks OkToScript, then joins ProcedureName, Parameters and SQLStatement.
Imports SQLDMO
Public Class DeleteProcedure
    Inherits IProcedures

#Region "Declarations"


#End Region

#Region "Public Properties"

    Public Overloads Overrides ReadOnly Property Parameters() As String
        Get
            Dim item As SQLDMO.Column
            Dim col As SQLDMO.Column
            Dim Params As String

            For Each item In tbl.Columns
                col = item
                With col
                    If .InPrimaryKey Then
                        If Params <> vbNullString Then
                            Params = Params & "," & vbCrLf
                        End If
                        Params = Params & vbTab & "@" & .Name & vbTab & FullDataType(item)
                    End If
                End With
            Next

            Parameters = Params
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property ProcedureName() As String
        Get
            '<prefix> + <table name> + <operation>
            ProcedureName = "zg_" & tbl.Name & "_delete"
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property ProcedureType() As String
        Get
            ProcedureType = "Delete"
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property SQLStatement() As String
        Get

            Dim item As SQLDMO.Column
            Dim col As SQLDMO.Column
            Dim Params As String

            For Each item In tbl.Columns
                col = item
                With col
                    If .InPrimaryKey Then
                        If Params <> vbNullString Then
                            Params = Params & " AND" & vbCrLf
                        End If
                        Params = Params & vbTab & "[" & .Name & "] = @" & .Name
                    End If
                End With
            Next

            Params = "DELETE " & Bracket(tbl.Name) & vbCrLf & "WHERE" & Params

            SQLStatement = Params
        End Get
    End Property
#End Region

End Class
