Imports Microsoft.ApplicationBlocks.Data
Imports System.Data.SqlClient

Module mdlConvert
    ''' <summary>
    ''' Binding Format/Parse handlers that replace e.Value in place; a DBNull value is passed
    ''' through unchanged.
    ''' </summary>
    Public Sub Int2String(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If Not IsDBNull(e.Value) Then
            e.Value = CType(e.Value, Integer).ToString
        End If
    End Sub

    Public Sub String2Int(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If Not IsDBNull(e.Value) Then
            e.Value = CType(e.Value, Integer)
        End If
    End Sub

    Public Sub DateToString(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If Not IsDBNull(e.Value) Then
            ' ToShortDateString here, like ToString("c") below, follows the current culture.
            e.Value = CType(e.Value, Date).ToShortDateString
        End If
    End Sub

    Public Sub MoneyToString(ByVal sender As Object, ByVal e As ConvertEventArgs)
        If Not IsDBNull(e.Value) Then
            e.Value = CType(e.Value, Decimal).ToString("c")
        End If
    End Sub

    Public Sub Null2String(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' DBNull or whitespace-only text becomes an empty string.
        If IsDBNull(e.Value) Or e.Value.ToString.Trim.Length = 0 Then
            e.Value = ""
        End If
    End Sub

    Public Sub NullToBoolean(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' DBNull reads as False, so a check box bound to a nullable column gets a Boolean.
        If IsDBNull(e.Value) Then
            e.Value = False
        End If
    End Sub

    Public Sub StringToDate(ByVal sender As Object, ByVal e As ConvertEventArgs)
        Try
            ' When CDate rejects the text, the user sees a message and e.Value stays as typed.
            e.Value = CDate(e.Value)
        Catch ex As Exception
            MessageBox.Show("Data entry error: " & ex.Message)
        End Try
    End Sub

    Public Sub StringToMoney(ByVal sender As Object, ByVal e As ConvertEventArgs)
        Try
            ' Parsed with CDbl, so the value stored is a Double.
            e.Value = CDbl(e.Value)
        Catch ex As Exception
            MessageBox.Show("Data entry error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The text's lines ending in vbCrLf, as the readers split them: Mono's multi-line text box
    ''' breaks a typed line with vbLf alone.
    ''' </summary>
    Public Function CrLfLines(ByVal text As String) As String
        ' CRLF pairs are first collapsed to LF so they are not doubled: "a\r\nb\nc" becomes
        ' "a\nb\nc", then "a\r\nb\r\nc".
        Return text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
    End Function

    ''' <summary>Parse handler of a multi-line box whose lines are read split on vbCrLf.</summary>
    Public Sub LfToCrLf(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' Values that are not strings pass through untouched.
        If TypeOf e.Value Is String Then e.Value = CrLfLines(CStr(e.Value))
    End Sub

    Public Sub String2Null(ByVal sender As Object, ByVal e As ConvertEventArgs)
        ' Empty or whitespace-only text is stored as DBNull, and anything else as its string form.
        If e.Value.ToString = "" Or e.Value.ToString.Trim.Length = 0 Then
            Try
                e.Value = System.DBNull.Value
            Catch ex As Exception
                MessageBox.Show("Data entry error: " & ex.Message)
            End Try
        Else
            e.Value = e.Value.ToString
        End If
    End Sub
End Module
