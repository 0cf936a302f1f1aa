' Connects to SQL Server through SQL-DMO and generates select, select-all, delete, update and
' insert stored procedures. It does this for one named table, or for every non-system table when
' given "_all". Execute stores the database and the current table in shared fields, and
' CreateScript passes tbl to each builder before reading its text, so tbl must be set first.
' SaveProcedure then alters a procedure that already exists or adds a new one.
Option Strict Off
Option Explicit On
Imports SQLDMO
Public Class GenerateScripts
	
	Private db As Database
	Private tbl As SQLDMO.Table
	
	Public Function Execute(Optional ByVal Table As String = "") As Boolean
		On Error GoTo ErrHandler
		Dim Procedure As IProcedures
		Dim SQL_Server As New SQLServer
		
		With SQL_Server
			
			' When IsWindowsUser is set, the method returns False before any connection is made;
			' otherwise it connects with UserName and the decrypted UserPsd.
			If IsWindowsUser Then
				MsgBox("当前用户无法登录。")
				Execute = False
				Exit Function
			End If
			.Connect(ServerName, UserName, decrypt(UserPsd))
			db = .Databases.Item(DatabaseName)
			If Table = "_all" Then
				Dim sTable As Object
				For	Each sTable In db.Tables
					tbl = sTable
					If Not tbl.SystemObject Then
						Procedure = New SelectProcedure
						CreateScript(Procedure)
						Procedure = New SelectProcedure
						' The second select builder differs from the first only by blnSelectAll,
						' so each table gets two select procedures.
						CType(Procedure, SelectProcedure).blnSelectAll = True
						CreateScript(Procedure)
						Procedure = New DeleteProcedure
						CreateScript(Procedure)
						Procedure = New UpdateProcedure
						CreateScript(Procedure)
						Procedure = New InsertProcedure
						CreateScript(Procedure)
					End If
				Next 
			Else
				tbl = db.Tables(Table)
				If Not tbl.SystemObject Then
					Procedure = New SelectProcedure
					CreateScript(Procedure)
					Procedure = New SelectProcedure
					CType(Procedure, SelectProcedure).blnSelectAll = True
					CreateScript(Procedure)
					Procedure = New DeleteProcedure
					CreateScript(Procedure)
					Procedure = New UpdateProcedure
					CreateScript(Procedure)
					Procedure = New InsertProcedure
					CreateScript(Procedure)
				End If
			End If
		End With
		Procedure = Nothing
		SQL_Server = Nothing
		db = Nothing
		tbl = Nothing
		Return True
' Any error in connecting, in finding the database or table, or in building scripts lands here.
' The method shows the number less vbObjectError and returns False.
ErrHandler: 
		MsgBox("Error # " & (Err.Number - CInt(vbObjectError)) & " - " & Err.Description, vbCritical)
		Return False
	End Function
	
	Private Sub CreateScript(ByRef Procedure As IProcedures)
		With Procedure
			.Table = tbl
			Dim strProcedureText As String
			' A builder whose OkToScript is False is skipped with a message naming the table, and
			' nothing is saved for it.
			If .OkToScript Then
				strProcedureText = "CREATE PROCEDURE " & Bracket(.ProcedureName) & vbCrLf
				strProcedureText = strProcedureText & .Parameters
				strProcedureText = strProcedureText & vbCrLf & "AS" & vbCrLf
				strProcedureText = strProcedureText & .SQLStatement
			Else
				MsgBox(tbl.Name & "表没有主键，无法为该表生成存储过程")
				Exit Sub
			End If
			
			SaveProcedure(.ProcedureName, strProcedureText)
		End With
	End Sub
	
	Private Function SaveProcedure(ByVal ProcedureName As String, ByVal ProcedureText As String) As String
		On Error GoTo ErrHandler
		Dim Procedure As StoredProcedure
		
		With db
			' Returns "Alter" when it replaced an existing procedure's text and "Create" when it
			' added a new procedure.
			If ProcedureExists(ProcedureName) Then
				
				
				Procedure = .StoredProcedures.Item(ProcedureName)
				Procedure.Alter(ProcedureText)
				
				SaveProcedure = "Alter"
			Else
				Procedure = New StoredProcedure
				Procedure.Name = ProcedureName
				Procedure.Text = ProcedureText
				.StoredProcedures.Add(Procedure)
				SaveProcedure = "Create"
			End If
		End With
		Exit Function
ErrHandler: 
		' Errors are reported here and not raised again, so Execute carries on with the next
		' builder.
		MsgBox("Failed" & Err.Number & Err.Description)
	End Function
	
	Private Function ProcedureExists(ByVal ProcedureName As String) As Boolean
		On Error GoTo NoProcedure
		
		' Item raises an error for an unknown name, and the handler turns that into False. The
		' lower-cased comparison makes the match case-insensitive.
		If db.StoredProcedures.Item(ProcedureName).Name.ToLower = ProcedureName.ToLower Then
			ProcedureExists = True
		End If
		
Exit_ProcedureExists: 
		Exit Function
NoProcedure: 
		ProcedureExists = False
	End Function
	
	Public Sub New()
		MyBase.New()
	End Sub

End Class
