Namespace Global.Fennoren.Shopaid.Interfaces
    ''' <summary>
    ''' A purchase order print that the web application loads, sets and calls.
    ''' </summary>
    Public Interface IPOPrint
        Function CreatePrint() As Object
        Property FilePath() As String
        Property Mode() As String
        Property Type() As String
        Property TransactionSeries() As String
        Property ImagePath() As String
        Property StoreCode() As Integer
        Property TerminalNumber() As Integer
        Property TransactionNumber() As Integer
        Property TransactionDate() As Date
        Property IsPending() As Boolean
    End Interface
End Namespace
