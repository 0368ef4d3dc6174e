Namespace Global.Fennoren.Web.Util4POPrint
    ''' <summary>
    ''' Reads the saved (Status False) or pending (Status True) copy of the order that the
    ''' parameters SCode, PODate, PONumber and POSeries name, as XML that DataSet.ReadXml reads
    ''' into one table. Amounts are rounded to precision decimals.
    ''' </summary>
    Public Class POPrintHelper
        ''' <summary>
        ''' Both queries share this filter, so the Hashtable that Read receives must hold exactly
        ''' the keys SCode, PODate, PONumber, POSeries and Status. Read names one parameter after
        ''' each key. The cast lets a text date compare as a calendar day. Status chooses between
        ''' the saved copy (false) and the pending copy (true).
        ''' </summary>
        Private Const OrderFilter As String = " WHERE storecode = @SCode AND podate = CAST(@PODate AS date) AND ponumber = @PONumber AND poseries = @POSeries AND ispending = @Status"

        ''' <summary>
        ''' The header query gives one row for the order. Coalesce turns a null remark, user,
        ''' approver or parent number into '' or 0, so those columns always appear in the XML, which
        ''' leaves out null values. The quoted aliases keep their mixed case, since PostgreSQL folds
        ''' unquoted names to lower case.
        ''' </summary>
        Public Shared Function GetPOCopyHeader4Print(ByVal connection As DbConnection, ByVal parameters As Hashtable, ByVal precision As String) As String
            Return Read(connection, "SELECT suppliercode AS ""SupplierCode"", transactionvalidity AS ""TransactionValidity"", coalesce(remarks, '') AS ""Remarks"", coalesce(parentponumber, 0) AS ""ParentPONumber"", totalqty AS ""TotalQty"", round(subtotal, @Precision) AS ""SubTotal"", round(totalvat, @Precision) AS ""TotalVat"", round(totalamount, @Precision) AS ""TotalAmount"", coalesce(username, '') AS ""UserName"", coalesce(approvedby, '') AS ""ApprovedBY"" FROM poheader" & OrderFilter, parameters, precision)
        End Function

        ''' <summary>
        ''' The detail query gives one row per order line, with ORDER BY sno, so the printed lines
        ''' follow the serial number.
        ''' </summary>
        Public Shared Function GetPOCopyDetail4Print(ByVal connection As DbConnection, ByVal parameters As Hashtable, ByVal precision As String) As String
            Return Read(connection, "SELECT sno AS ""SNo"", productname AS ""ProductName"", coalesce(purchaseunit, '') AS ""PurchaseUnit"", stockordered AS ""StockOrdered"", freeqty AS ""FreeQty"", discountper AS ""DiscountPer"", round(purchaseprice, @Precision) AS ""PurchasePrice"", coalesce(unitdescription, '') AS ""UnitDescription"", round(mrp, @Precision) AS ""MRP"", coalesce(taxdescription, '') AS ""TaxDescription"", round(netamount, @Precision) AS ""NetAmount"" FROM podetail" & OrderFilter & " ORDER BY sno", parameters, precision)
        End Function

        ''' <summary>
        ''' The connection must already be open. The command sets no transaction. The unnamed table
        ''' gets the default name Table1 inside a DataSet named NewDataSet, and that is the XML the
        ''' caller reads back.
        ''' </summary>
        Private Shared Function Read(ByVal connection As DbConnection, ByVal sql As String, ByVal parameters As Hashtable, ByVal precision As String) As String
            Dim Cmd As DbCommand = connection.CreateCommand()
            Cmd.CommandText = sql
            For Each Key As String In parameters.Keys
                Cmd.Parameters.Add(New NpgsqlParameter(Key, parameters(Key)))
            Next
            ' The precision must be the text of a whole number. For example, "2" becomes round(x,
            ' 2) for every amount column in both queries.
            Cmd.Parameters.Add(New NpgsqlParameter("Precision", CInt(precision)))
            Dim ds As New DataSet
            ds.Tables.Add().Load(Cmd.ExecuteReader())
            Return ds.GetXml()
        End Function
    End Class
End Namespace
