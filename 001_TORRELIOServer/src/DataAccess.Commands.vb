Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO

''' <summary>
''' The service side of the client's data commands (codes 500-615): one method per code, named as
''' the client's ServerDataAccess method, and the dispatch the listener calls.
''' </summary>
Partial Public Class DataAccess

    ''' <summary>
    ''' Answers one data command. fields(0) is the first field after the code; missing trailing fields read as "".
    ''' </summary>
    Public Function AnswerDataCommand(code As String, fields() As String) As String
        If fields Is Nothing Then fields = New String() {}
        Dim f = Function(i As Integer) If(i < fields.Length, fields(i), "")
        Select Case code
            Case Else
                Return ""
        End Select
    End Function

End Class
