' Builds a printable purchase order report from one stored order. The caller sets the IPOPrint
' properties (store, date, number, series, pending flag, file path) and the shared Precision, then
' calls CreatePrint. CreatePrint opens the shared connection, reads the order header and lines as
' XML into two DataSets, and fetches store and supplier details from stored procedures. It fills
' and binds the RPO4CysaTo report from that data and returns it, closing the connection on every
' exit path.
Imports Fennoren.Shopaid.Interfaces
Imports Fennoren.Web.Help
Imports Fennoren.Shopaid.Data4Sql
Imports Fennoren.Web.Util4POPrint
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO
Imports System.Drawing
Public Class CysaTo
    Implements IPOPrint
    ''' <summary>
    ''' Backing fields for the IPOPrint properties; CreatePrint reads store code, transaction date,
    ''' number and series, the pending flag and the file path.
    ''' </summary>
    Private Print_StoreCode As Integer
    Private Print_TerminalNumber As Integer
    Private Print_TransactionDate As Date
    Private Print_TransactionNumber As Integer
    Private Print_TransactionSeries As String
    Private Print_Type As String
    Private Print_FilePath As String
    Private Print_Mode As String
    Private Print_ImagePath As String
    Private Print_IsPending As Boolean

    ''' <summary>
    ''' Kept as a field so the Finally block in CreatePrint can close it; it is reassigned on every
    ''' CreatePrint call.
    ''' </summary>
    Private Con As DbConnection

    ''' <summary>
    ''' Returns a filled RPO4CysaTo report. The connection opened here is closed in Finally,
    ''' whether the report is returned or an exception is rethrown.
    ''' </summary>
    Public Function CreatePrint() As Object Implements IPOPrint.CreatePrint
        Dim LogoClientName As String = ""
        Dim sPOCopyDetail As String
        Dim sPOCopyHeader As String
        Dim newcol As DataColumn
        Dim imgPath As String
        Dim expr As String
        Dim ds2Print As DataSet
        Dim ds As DataSet
        Dim PODatePrint As RPO4CysaTo
        Dim parts() As String
        Dim detailsSR As StringReader
        Dim xmlDocSU As XmlDocument
        Dim sSupplierDetails As String
        Dim xmlDoc As XmlDocument
        Dim sStoreDetailsPrintOut As String
        Dim xmlNode As XmlNode
        Dim xmlNodeSU As XmlNode
        Dim paramPOHList As Hashtable
        Dim PODate As String
        Dim dateprint As String
        Try
            Con = Helper.GetConnection
            If Con.State <> ConnectionState.Open Then Con.Open()
            PODatePrint = New RPO4CysaTo
            paramPOHList = New Hashtable
            ' Kept as text so it can be split and reordered for the printed order number line
            ' further down.
            PODate = Format(Print_TransactionDate, "yyyy-MM-dd")
            paramPOHList.Add("PODate", Print_TransactionDate)
            paramPOHList.Add("PONumber", Print_TransactionNumber)
            paramPOHList.Add("SCode", Print_StoreCode)
            ' The pending flag is sent to the helpers under the key "Status".
            paramPOHList.Add("Status", Me.IsPending)
            paramPOHList.Add("POSeries", Print_TransactionSeries)

            ' Both helpers receive the same parameter table and the shared Precision, so Precision
            ' must be set before this call.
            sPOCopyHeader = POPrintHelper.GetPOCopyHeader4Print(Con, paramPOHList, Precision)
            sPOCopyDetail = POPrintHelper.GetPOCopyDetail4Print(Con, paramPOHList, Precision)

            detailsSR = New StringReader(sPOCopyHeader)
            ds = New DataSet
            ' ReadXml infers the schema from the header XML; later code reads only
            ' Tables(0).Rows(0), so the header must yield at least one row.
            ds.ReadXml(detailsSR)

            detailsSR = New StringReader(sPOCopyDetail)
            ds2Print = New DataSet
            ds2Print.ReadXml(detailsSR)
            ' The detail table is renamed so that DataMember "Products" and the "Products.X"
            ' binding paths below resolve against it.
            ds2Print.Tables(0).TableName = "Products"

            LogoClientName = Setup.GetClientName(Con)

            ' Only one specific client name keeps the logo picture box visible; this visibility
            ' setting is independent of whether an image is loaded below.
            If LogoClientName <> "Gardenix" Then
                PODatePrint.XrPictureBox1.Visible = False
            End If
            ' FilePath is only checked for Nothing here; the logo path itself comes from the web
            ' server's mapped clientLogo folder plus the parent folder name.
            If Print_FilePath IsNot Nothing Then
                imgPath = System.Web.HttpContext.Current.Server.MapPath("Shopaid/images/clientLogo/") & Helper.GetParentFolderName()
                If System.IO.File.Exists(imgPath & "/PurchaseOrderLogo.jpg") Then
                    PODatePrint.XrPictureBox1.Image = System.Drawing.Image.FromFile(imgPath & "/PurchaseOrderLogo.jpg")
                End If

            End If

            ' The procedure's result is XML text on success; any other text is treated as an error
            ' message and thrown with the procedure name appended.
            sStoreDetailsPrintOut = Helper.GetResult4StoredProcedure("ssp_GetStoreDetails4PrintOut", StoreCode)

            If sStoreDetailsPrintOut.Contains("<StoreDetails>") Then
                xmlDoc = New XmlDocument()
                xmlDoc.LoadXml(sStoreDetailsPrintOut)
            Else
                Throw New ApplicationException(sStoreDetailsPrintOut + "-ssp_GetStoreDetails4PrintOut")
            End If

            ' All store fields below are read as attributes of the single Store element.
            xmlNode = xmlDoc.SelectSingleNode("//StoreDetails/Store")

            PODatePrint.CellStoreBrandName.Text = xmlNode.Attributes("StoreBrandName").Value
            PODatePrint.lblsName.Text = xmlNode.Attributes("StoreBrandName").Value
            If xmlNode.Attributes("Address1").Value <> "" Then
                PODatePrint.CellAddress1.Text = xmlNode.Attributes("Address1").Value
            Else
                PODatePrint.CellAddress1.Text = ""
            End If
            If xmlNode.Attributes("Address2").Value <> "" Then
                ' Address2 and Address3 share one cell, joined by a comma, and only when Address2
                ' is non-empty.
                PODatePrint.CellAddress2.Text = xmlNode.Attributes("Address2").Value & ", " & xmlNode.Attributes("Address3").Value
            Else
                PODatePrint.CellAddress2.Text = ""
            End If
            ' A non-zero city code prints the city name, followed by two spaces and the pincode
            ' when one is present.
            If xmlNode.Attributes("City").Value <> 0 Then
                PODatePrint.CellAddress3.Text = xmlNode.Attributes("CityName").Value
                If xmlNode.Attributes("Pincode").Value <> "" Then
                    PODatePrint.CellAddress3.Text = PODatePrint.CellAddress3.Text + "  " + xmlNode.Attributes("Pincode").Value
                End If
            End If
            If xmlNode.Attributes("LandLine").Value <> "" Then
                PODatePrint.lblPhoneNo.Text = "Phone No  " + xmlNode.Attributes("LandLine").Value
            End If
            If xmlNode.Attributes("TINNumber").Value <> "" Then
                PODatePrint.lblTinNumber.Text = "TIN NO     " + xmlNode.Attributes("TINNumber").Value
            Else
                PODatePrint.lblTinNumber.Text = ""
            End If
            If xmlNode.Attributes("CSTNumber").Value <> "" Then
                PODatePrint.lblCstNo.Text = "CST NO  " + xmlNode.Attributes("CSTNumber").Value
            Else
                PODatePrint.lblCstNo.Text = ""
            End If
            If xmlNode.Attributes("DLNumber").Value <> "" Then
                PODatePrint.lblDLNUmber.Text = "DL No     " + xmlNode.Attributes("DLNumber").Value
            Else
                PODatePrint.lblDLNUmber.Text = ""
            End If

            ' The supplier is looked up by the SupplierCode in the first header row, with the same
            ' success check as the store lookup.
            sSupplierDetails = Helper.GetResult4StoredProcedure("ssp_GetSupplierDetails4PrintOut", ds.Tables(0).Rows(0)("SupplierCode"))

            If sSupplierDetails.Contains("<SupplierDetails>") Then
                xmlDocSU = New XmlDocument()
                xmlDocSU.LoadXml(sSupplierDetails)
            Else
                Throw New ApplicationException(sSupplierDetails + "-ssp_GetSupplierDetails4PrintOut")
            End If

            xmlNodeSU = xmlDocSU.SelectSingleNode("//SupplierDetails/Supplier")
            PODatePrint.cellSupName.Text = " " & xmlNodeSU.Attributes("SupplierName").Value

            If xmlNodeSU.Attributes("SPAddress1").Value <> String.Empty Then
                PODatePrint.cellSupAddress1.Text = " " & xmlNodeSU.Attributes("SPAddress1").Value()
            End If
            If xmlNodeSU.Attributes("SPAddress2").Value <> String.Empty Then
                PODatePrint.cellAddress.Text = " " & xmlNodeSU.Attributes("SPAddress2").Value
            End If
            If xmlNodeSU.Attributes("SPAddress3").Value <> String.Empty Then
                PODatePrint.cellSupAddress3.Text = " " & xmlNodeSU.Attributes("SPAddress3").Value
            End If
            ' Val turns a missing or non-numeric city code into 0, which skips the city line;
            ' otherwise it prints as CityName-PinCode.
            If Val(xmlNodeSU.Attributes("SPCity").Value) <> 0 Then
                PODatePrint.cellsupcode.Text = xmlNodeSU.Attributes("SPCityName").Value & "-" & xmlNodeSU.Attributes("SPPinCode").Value
            End If

            PODatePrint.Cellsup.Text = "  Supplier Code  " & xmlNodeSU.Attributes("SupplierCode").Value
            If xmlNodeSU.Attributes("TDCSTNumber").Value <> "" Then
                PODatePrint.cellCSTNumber.Text = " CST No    " & xmlNodeSU.Attributes("TDCSTNumber").Value
            Else
                PODatePrint.cellCSTNumber.Text = ""
            End If
            If xmlNodeSU.Attributes("TDTINNumber").Value <> "" Then
                PODatePrint.cellTINNumber.Text = " TIN No       " & xmlNodeSU.Attributes("TDTINNumber").Value
            Else
                PODatePrint.cellTINNumber.Text = ""
            End If
            If xmlNodeSU.Attributes("TDDLNumber").Value <> "" Then
                PODatePrint.cellDLNumber.Text = " DL.No      " & xmlNodeSU.Attributes("TDDLNumber").Value
            Else
                PODatePrint.cellDLNumber.Text = ""
            End If
            ' The landline is preferred; the mobile number is used only when the landline is
            ' empty.
            If xmlNodeSU.Attributes("SPLandLine").Value <> "" Then
                PODatePrint.CellPNo.Text = " Phone No   " & xmlNodeSU.Attributes("SPLandLine").Value
            ElseIf xmlNodeSU.Attributes("SPMobile").Value <> "" Then
                PODatePrint.CellPNo.Text = " Phone No   " & xmlNodeSU.Attributes("SPMobile").Value
            Else
                PODatePrint.CellPNo.Text = ""
            End If

            ' A TransactionValidity of 1 marks the order as cancelled in the title.
            If ds.Tables(0).Rows(0)("TransactionValidity") = 1 Then
                PODatePrint.CellTitle.Text = "Purchase Order Cancelled"
            Else
                PODatePrint.CellTitle.Text = "Purchase Order"
            End If
            If ds.Tables(0).Rows(0)("Remarks") IsNot Nothing Then
                PODatePrint.cellPORemarks.Text = ds.Tables(0).Rows(0)("Remarks")
            End If
            ' The yyyy-MM-dd text is split on dashes and reassembled as dd-MM-yyyy for printing.
            parts = PODate.Split("-")
            dateprint = parts(2) & "-" & parts(1) & "-" & parts(0)
            ' When a parent PO number is present, non-empty and non-zero it is appended, so order
            ' 57 with parent 12 prints as "57-12  / dd-MM-yyyy"; otherwise only "57  /
            ' dd-MM-yyyy".
            If ds.Tables(0).Rows(0)("ParentPONumber") IsNot Nothing AndAlso ds.Tables(0).Rows(0)("ParentPONumber") <> "" AndAlso ds.Tables(0).Rows(0)("ParentPONumber") <> 0 Then
                PODatePrint.CellPONo.Text = Print_TransactionNumber & "-" & ds.Tables(0).Rows(0)("ParentPONumber").ToString + "  / " & dateprint
            Else
                PODatePrint.CellPONo.Text = Print_TransactionNumber & "  / " & dateprint
            End If

            ' FreeQty and DiscountPer are copied into Double expression columns so the numeric
            ' comparisons in the FreeDis expression work on numbers.
            newcol = New DataColumn("FreeQty1", System.Type.GetType("System.Double"), "FreeQty")
            ds2Print.Tables(0).Columns.Add(newcol)
            newcol = New DataColumn("DiscountPer1", System.Type.GetType("System.Double"), "DiscountPer")
            ds2Print.Tables(0).Columns.Add(newcol)
            ' FreeDis picks one printable value per line: free 2 with discount 4 gives 0.5, free 3
            ' with discount 0 gives 3, free 0 with discount 5 gives 5, and both zero gives 0.
            expr = "IIF(FreeQty1 > 0 AND DiscountPer1 > 0, FreeQty1/DiscountPer1, IIF(FreeQty1 > 0, FreeQty1, IIF(DiscountPer1 > 0, DiscountPer1, 0)))"
            newcol = New DataColumn("FreeDis", System.Type.GetType("System.Double"), expr)
            ds2Print.Tables(0).Columns.Add(newcol)

            ' The detail band iterates the Products rows, and each cell binding below reads one
            ' column of the current row.
            PODatePrint.DetailReport.DataSource = ds2Print
            PODatePrint.DetailReport.DataMember = "Products"

            PODatePrint.cellSNo.DataBindings.Add("Text", ds2Print, "Products.SNo")
            PODatePrint.cellPName.DataBindings.Add("Text", ds2Print, "Products.ProductName")
            PODatePrint.cellUnit.DataBindings.Add("Text", ds2Print, "Products.PurchaseUnit")
            PODatePrint.cellQty.DataBindings.Add("Text", ds2Print, "Products.StockOrdered")
            PODatePrint.cellFree.DataBindings.Add("Text", ds2Print, "Products.FreeDis")
            PODatePrint.cellRate.DataBindings.Add("Text", ds2Print, "Products.PurchasePrice")
            PODatePrint.celldesc.DataBindings.Add("Text", ds2Print, "products.UnitDescription")

            ' The item count is the number of detail rows, while the total quantity comes from the
            ' header's TotalQty.
            PODatePrint.lblTotItems.Text = ds2Print.Tables(0).Rows.Count
            PODatePrint.lblQuantity.Text = ds.Tables(0).Rows(0)("TotalQty")

            ' The store option is read through the still-open connection and converted with CBool.
            Dim IsPOShowMRPValue As Boolean = CBool(Helper.GetOptionValue4ParamKey("POShowMRPValue", StoreCode, Con, Nothing))

            ' With MRP shown, the MRP cell is bound and the totals are left-aligned.
            If IsPOShowMRPValue Then
                PODatePrint.cellMRP.DataBindings.Add("Text", ds2Print, "Products.MRP")
                PODatePrint.lblTotItems.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
                PODatePrint.lblQuantity.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleLeft
            Else
                PODatePrint.lblTotItems.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                PODatePrint.lblQuantity.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                PODatePrint.lblQtyCaption.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight
                PODatePrint.lblItems.TextAlignment = DevExpress.XtraPrinting.TextAlignment.MiddleRight

                ' Without MRP, the MRP cell and its caption are removed from both table rows, and
                ' the remaining caption and data cells are resized in matching pairs so the
                ' columns stay aligned.
                PODatePrint.XrTableRow2.Cells.Remove(PODatePrint.cellMRP)
                PODatePrint.XrTableRow1.Cells.Remove(PODatePrint.celllblMRP)

                PODatePrint.cellPNameCaption.Size = New Size(238, 20)
                PODatePrint.cellPName.Size = New Size(238, 20)
                PODatePrint.cellUnitCaption.Size = New Size(40, 20)
                PODatePrint.cellUnit.Size = New Size(40, 20)
                PODatePrint.CellUDesc.Size = New Size(40, 20)
                PODatePrint.celldesc.Size = New Size(40, 20)
                PODatePrint.cellQtyCaption.Size = New Size(62, 20)
                PODatePrint.cellQty.Size = New Size(62, 20)
                PODatePrint.cellFreeCaption.Size = New Size(62, 20)
                PODatePrint.cellFree.Size = New Size(62, 20)

            End If
            PODatePrint.cellTax.DataBindings.Add("Text", ds2Print, "Products.TaxDescription")
            PODatePrint.cellAmt.DataBindings.Add("Text", ds2Print, "Products.NetAmount")

            ' The VB "Fixed" named format prints two decimals, so a subtotal of 1234.5 prints as
            ' 1234.50.
            PODatePrint.CellsubTot.Text = Format(ds.Tables(0).Rows(0)("SubTotal"), "FIXED")
            PODatePrint.CellTotVAt.Text = Format(ds.Tables(0).Rows(0)("TotalVat"), "FIXED")
            PODatePrint.cellTotAmt.Text = Format(ds.Tables(0).Rows(0)("TotalAmount"), "FIXED")

            PODatePrint.lblPreparedBy.Text = ds.Tables(0).Rows(0)("UserName")
            PODatePrint.lblCheckedBy.Text = ds.Tables(0).Rows(0)("ApprovedBY")
            ' This client name is read from setup record 1 through the open connection, separately
            ' from the name used for the logo.
            Dim ClientName As String = New Setup("Setupid=1", Con).Information
            ' Only the three listed client names get the remarks note line; for them an empty
            ' Remarks clears the note.
            If ClientName = "SYLEZO WORLD" Or ClientName = "SYLEZO WORLD RETAIL" Or ClientName = "DALLEVIK HEALTHCARE PVT LTD" Then
                If ds.Tables(0).Rows(0)("Remarks") <> "" Then
                    PODatePrint.CellNote.Text = " Remarks : " & ds.Tables(0).Rows(0)("Remarks")
                Else
                    PODatePrint.CellNote.Text = ""
                End If
            End If


            ' The total is passed as text to the amount-in-words helper.
            PODatePrint.lblAmtInWords.Text = "Amount In Words: " & Helper.AmountInWords(ds.Tables(0).Rows(0)("TotalAmount").ToString)

            ' The returned report keeps its data bindings to ds2Print, and the caller renders or
            ' exports it.
            Return PODatePrint

        Catch ex As Exception
            ' Any failure from the lookups, XML parsing or report setup reaches the caller after
            ' the connection is closed in Finally.
            Throw ex
        Finally
            If Con.State <> ConnectionState.Closed Then Con.Close()
        End Try
    End Function

    ''' <summary>
    ''' CreatePrint checks this only for Nothing, as the condition for loading the logo image.
    ''' </summary>
    Public Property FilePath() As String Implements IPOPrint.FilePath
        Get
            Return Print_FilePath
        End Get
        Set(ByVal value As String)
            Print_FilePath = value
        End Set
    End Property

    Public Property Mode() As String Implements IPOPrint.Mode
        Get
            Return Print_Mode
        End Get
        Set(ByVal value As String)
            Print_Mode = value
        End Set
    End Property

    ''' <summary>
    ''' Used both in the order parameter table and for the store details and MRP option lookups.
    ''' </summary>
    Public Property StoreCode() As Integer Implements IPOPrint.StoreCode
        Get
            Return Print_StoreCode
        End Get
        Set(ByVal value As Integer)
            Print_StoreCode = value
        End Set
    End Property

    Public Property TerminalNumber() As Integer Implements IPOPrint.TerminalNumber
        Get
            Return Print_TerminalNumber
        End Get
        Set(ByVal value As Integer)
            Print_TerminalNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Sent to the helpers as the date value, and also formatted into the printed order number
    ''' line.
    ''' </summary>
    Public Property TransactionDate() As Date Implements IPOPrint.TransactionDate
        Get
            Return Print_TransactionDate
        End Get
        Set(ByVal value As Date)
            Print_TransactionDate = value
        End Set
    End Property

    ''' <summary>
    ''' Sent as PONumber and printed at the start of the order number line.
    ''' </summary>
    Public Property TransactionNumber() As Integer Implements IPOPrint.TransactionNumber
        Get
            Return Print_TransactionNumber
        End Get
        Set(ByVal value As Integer)
            Print_TransactionNumber = value
        End Set
    End Property

    Public Property TransactionSeries() As String Implements IPOPrint.TransactionSeries
        Get
            Return Print_TransactionSeries
        End Get
        Set(ByVal value As String)
            Print_TransactionSeries = value
        End Set
    End Property

    Public Property Type() As String Implements IPOPrint.Type
        Get
            Return Print_Type
        End Get
        Set(ByVal value As String)
            Print_Type = value
        End Set
    End Property

    ''' <summary>
    ''' Sent to the order helpers as the "Status" parameter.
    ''' </summary>
    Public Property IsPending() As Boolean Implements IPOPrint.IsPending
        Get
            Return Print_IsPending
        End Get
        Set(ByVal value As Boolean)
            Print_IsPending = value
        End Set
    End Property
    Public Property ImagePath() As String Implements IPOPrint.ImagePath
        Get
            Return Print_ImagePath
        End Get
        Set(ByVal value As String)
            Print_ImagePath = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by every instance, so setting it for one print affects all later CreatePrint calls
    ''' until it is changed.
    ''' </summary>
    Public Shared Precision As String

End Class
