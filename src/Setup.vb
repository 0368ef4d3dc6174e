Namespace Global.Fennoren.Shopaid.Data4Sql
    ''' <summary>
    ''' A row of the setup table, selected by the caller's filter.
    ''' </summary>
    Public Class Setup
        Public Information As String

        ''' <summary>
        ''' The filter is appended as raw SQL, so the caller writes the whole condition. When no row
        ''' matches, Information is Nothing.
        ''' </summary>
        Public Sub New(ByVal filter As String, ByVal connection As DbConnection)
            Dim Cmd As DbCommand = connection.CreateCommand()
            Cmd.CommandText = "SELECT information FROM setup WHERE " & filter
            Information = Cmd.ExecuteScalar()
        End Sub

        ''' <summary>
        ''' This returns the client name from the row with the lowest setupid. The query uses
        ''' PostgreSQL's LIMIT syntax.
        ''' </summary>
        Public Shared Function GetClientName(ByVal connection As DbConnection) As String
            Dim Cmd As DbCommand = connection.CreateCommand()
            Cmd.CommandText = "SELECT clientname FROM setup ORDER BY setupid LIMIT 1"
            Return Cmd.ExecuteScalar()
        End Function
    End Class
End Namespace
