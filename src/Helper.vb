Namespace Global.Fennoren.Web.Help
    Public Class Helper
        ''' <summary>
        ''' A new, closed connection on the connection string named Shopaid in the configuration.
        ''' </summary>
        Public Shared Function GetConnection() As DbConnection
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Shopaid").ConnectionString)
        End Function

        ''' <summary>
        ''' Runs the stored procedure with the one value, given as text, on a connection of its
        ''' own, and returns the text it gives back.
        ''' </summary>
        Public Shared Function GetResult4StoredProcedure(ByVal name As String, ByVal value As Object) As String
            Using Con As DbConnection = GetConnection()
                Con.Open()
                Dim Cmd As DbCommand = Con.CreateCommand()
                Cmd.CommandType = CommandType.StoredProcedure
                Cmd.CommandText = name
                Dim Param As DbParameter = Cmd.CreateParameter()
                Param.Value = CStr(value)
                Cmd.Parameters.Add(Param)
                Return Cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' The store's stored value for the option key, or Nothing when it has none.
        ''' </summary>
        Public Shared Function GetOptionValue4ParamKey(ByVal key As String, ByVal storeCode As Integer, ByVal connection As DbConnection, ByVal transaction As DbTransaction) As String
            Dim Cmd As DbCommand = connection.CreateCommand()
            Cmd.Transaction = transaction
            Cmd.CommandText = "SELECT value FROM options WHERE paramkey = @key AND storecode = @store"
            Cmd.Parameters.Add(New NpgsqlParameter("key", key))
            Cmd.Parameters.Add(New NpgsqlParameter("store", storeCode))
            Return Cmd.ExecuteScalar()
        End Function

        ''' <summary>
        ''' The client's folder under Shopaid/images/clientLogo/.
        ''' </summary>
        Public Shared Function GetParentFolderName() As String
            Return ConfigurationManager.AppSettings("ParentFolderName")
        End Function

        ''' <summary>
        ''' The amount in rupees and paise, in words with Indian grouping.
        ''' </summary>
        Public Shared Function AmountInWords(ByVal amount As String) As String
            Dim Total As Decimal = Math.Round(CDec(amount), 2)
            Dim Rupees As Long = Int(Total)
            Dim Paise As Long = (Total - Rupees) * 100
            Dim Words As String = If(Rupees = 0, "Zero", NumberInWords(Rupees)) & " Rupees"
            If Paise <> 0 Then Words &= " and " & NumberInWords(Paise) & " Paise"
            Return Words & " Only"
        End Function

        Private Shared Function NumberInWords(ByVal n As Long) As String
            Dim Ones() As String = Split(" One Two Three Four Five Six Seven Eight Nine Ten Eleven Twelve Thirteen Fourteen Fifteen Sixteen Seventeen Eighteen Nineteen")
            Dim Tens() As String = Split("  Twenty Thirty Forty Fifty Sixty Seventy Eighty Ninety")
            If n < 20 Then Return Ones(n)
            If n < 100 Then Return Trim(Tens(n \ 10) & " " & Ones(n Mod 10))
            If n < 1000 Then Return Trim(Ones(n \ 100) & " Hundred " & NumberInWords(n Mod 100))
            If n < 100000 Then Return Trim(NumberInWords(n \ 1000) & " Thousand " & NumberInWords(n Mod 1000))
            If n < 10000000 Then Return Trim(NumberInWords(n \ 100000) & " Lakh " & NumberInWords(n Mod 100000))
            Return Trim(NumberInWords(n \ 10000000) & " Crore " & NumberInWords(n Mod 10000000))
        End Function
    End Class
End Namespace
