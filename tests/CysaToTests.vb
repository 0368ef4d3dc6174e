''' <summary>
''' Prints the sample orders of db/sample.sql through CysaTo, as the web application does.
''' Tests that change the sample data put it back when they end.
''' </summary>
Public Class CysaToTests
    ''' <summary>
    ''' Precision is shared, so it is set before each print. The key (store 10, 1 Dec 2026, number
    ''' 42, series A) names the sample order. FilePath is left unset.
    ''' </summary>
    Private Shared Function Print(ByVal pending As Boolean) As RPO4CysaTo
        CysaTo.Precision = "2"
        Dim PO As New CysaTo With {.StoreCode = 10, .TransactionDate = #12/1/2026#, .TransactionNumber = 42, .TransactionSeries = "A", .IsPending = pending}
        Return PO.CreatePrint()
    End Function

    ''' <summary>
    ''' Each statement runs on its own connection without a transaction, so a change stays in the
    ''' database until the test puts it back.
    ''' </summary>
    Private Shared Sub Exec(ByVal sql As String)
        Using Con = Helper.GetConnection()
            Con.Open()
            Dim Cmd = Con.CreateCommand()
            Cmd.CommandText = sql
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The values, row by row, of the column that the cell is bound to.</summary>
    Private Shared Function Values(ByVal report As RPO4CysaTo, ByVal cell As XRTableCell) As String()
        ' Single throws unless the cell has exactly one binding. The member is split at the dot
        ' and the second part is the column name.
        Dim Column As String = cell.DataBindings.Single().DataMember.Split("."c)(1)
        Dim Table As DataTable = report.DetailReport.DataSource.Tables(report.DetailReport.DataMember)
        Return Table.Rows.Cast(Of DataRow).Select(Function(r) r(Column).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub SavedOrderPrints()
        Dim R = Print(False)
        Assert.Equal("Gardenix Fresh", R.CellStoreBrandName.Text)
        Assert.Equal("MG Road, Ernakulam", R.CellAddress2.Text)
        Assert.Equal("Kochi  682016", R.CellAddress3.Text)
        Assert.Equal(" Coastal Traders", R.cellSupName.Text)
        Assert.Equal("Chennai-600001", R.cellsupcode.Text)
        Assert.Equal(" Phone No   9840012345", R.CellPNo.Text)
        Assert.Equal("Purchase Order", R.CellTitle.Text)
        ' The order number comes first, then the date in dd-MM-yyyy form.
        Assert.Equal("42  / 01-12-2026", R.CellPONo.Text)
        Assert.Equal({"Basmati Rice 5kg", "Sunflower Oil 1L", "Tea Dust 250g"}, Values(R, R.cellPName))
        Assert.Equal({"0.5", "5", "3"}, Values(R, R.cellFree))
        Assert.Equal({"1100.00", "134.50", "1234.50"}, {R.CellsubTot.Text, R.CellTotVAt.Text, R.cellTotAmt.Text})
        Assert.Equal({"3", "30", "anu", "ravi"}, {R.lblTotItems.Text, R.lblQuantity.Text, R.lblPreparedBy.Text, R.lblCheckedBy.Text})
        ' For 1234.50, Rupees is 1234 and Paise is (1234.50 - 1234) * 100 = 50.
        Assert.Equal("Amount In Words: One Thousand Two Hundred Thirty Four Rupees and Fifty Paise Only", R.lblAmtInWords.Text)
        ' The reprint runs between the change and its undo. The Finally block restores the address
        ' even if the print throws, and the asserts run only after the restore.
        Exec("UPDATE stores SET address2 = NULL")
        Try
            R = Print(False)
        Finally
            Exec("UPDATE stores SET address2 = 'MG Road'")
        End Try
        ' A null address2 gives an empty CellAddress2, while CellAddress1 still shows its own
        ' value.
        Assert.Equal({"Door 12", ""}, {R.CellAddress1.Text, R.CellAddress2.Text})
    End Sub

    <Fact>
    Public Sub PendingCopyPrintsThePendingOrder()
        ' This print reads the ispending = true rows: one line of 4 units, with a total of 250.00.
        Dim R = Print(True)
        Assert.Equal("42-41  / 01-12-2026", R.CellPONo.Text)
        Assert.Equal({"1", "12", "250.00"}, {R.lblTotItems.Text, R.lblQuantity.Text, R.cellTotAmt.Text})
        Assert.Equal({"4"}, Values(R, R.cellQty))
    End Sub

    <Fact>
    Public Sub MRPColumnFollowsTheStoreOption()
        Dim R = Print(False)
        Assert.Equal({"72.50", "29.00", "48.00"}, Values(R, R.cellMRP))
        Assert.Contains(R.celllblMRP, R.XrTableRow1.Cells)
        ' With the store option set to False, the MRP cell loses its binding and leaves
        ' XrTableRow2, going from 10 cells to 9. Its caption leaves XrTableRow1, going from 6 to
        ' 5.
        Exec("UPDATE options SET value = 'False' WHERE paramkey = 'POShowMRPValue'")
        Try
            R = Print(False)
        Finally
            Exec("UPDATE options SET value = 'True' WHERE paramkey = 'POShowMRPValue'")
        End Try
        Assert.Empty(R.cellMRP.DataBindings)
        Assert.DoesNotContain(R.cellMRP, R.XrTableRow2.Cells)
        Assert.DoesNotContain(R.celllblMRP, R.XrTableRow1.Cells)
        Assert.Equal(9, R.XrTableRow2.Cells.Count)
        Assert.Equal(5, R.XrTableRow1.Cells.Count)
    End Sub

    <Fact>
    Public Sub CancelledOrderIsTitledAndNotedForAListedClient()
        ' Both updates run in one command. The cancelled title follows transactionvalidity = 1,
        ' and the remarks note follows the client name written into setup.
        Exec("UPDATE poheader SET transactionvalidity = 1 WHERE ispending = false; UPDATE setup SET information = 'SYLEZO WORLD'")
        Dim R As RPO4CysaTo
        Try
            R = Print(False)
        Finally
            Exec("UPDATE poheader SET transactionvalidity = 0 WHERE ispending = false; UPDATE setup SET information = 'Gardenix Retail'")
        End Try
        Assert.Equal("Purchase Order Cancelled", R.CellTitle.Text)
        Assert.Equal(" Remarks : Deliver before noon", R.CellNote.Text)
    End Sub

    <Fact>
    Public Sub UnknownSupplierEndsInApplicationException()
        ' Supplier 999 has no record, so the supplier procedure fails, and the message ends with
        ' that procedure's name.
        Exec("UPDATE poheader SET suppliercode = 999 WHERE ispending = false")
        Try
            Dim Ex = Assert.Throws(Of ApplicationException)(Function() Print(False))
            Assert.EndsWith("-ssp_GetSupplierDetails4PrintOut", Ex.Message)
        Finally
            Exec("UPDATE poheader SET suppliercode = 501 WHERE ispending = false")
        End Try
    End Sub

    ''' <summary>
    ''' For 250000, 250000 \ 100000 = 2 gives Two Lakh and the remainder 50000 gives Fifty Thousand.
    ''' For 312000019.07, the quotient 31 gives Thirty One Crore, the remainder 2000019 gives Twenty
    ''' Lakh Nineteen, and the 7 paise give Seven Paise.
    ''' </summary>
    <Theory>
    <InlineData("1234.5", "One Thousand Two Hundred Thirty Four Rupees and Fifty Paise Only")>
    <InlineData("250000", "Two Lakh Fifty Thousand Rupees Only")>
    <InlineData("312000019.07", "Thirty One Crore Twenty Lakh Nineteen Rupees and Seven Paise Only")>
    Public Sub AmountInWordsUsesIndianGrouping(ByVal amount As String, ByVal words As String)
        Assert.Equal(words, Helper.AmountInWords(amount))
    End Sub
End Class
