''' <summary>
''' The purchase order layout that CysaTo.CreatePrint fills: the store and supplier blocks,
''' the title and totals, the logo, and the detail band with its caption and line rows.
''' </summary>
Public Class RPO4CysaTo
    Inherits XtraReport

    ''' <summary>
    ''' These fields are public so the print code can set them and the example handler can list them
    ''' by reflection. Each name in a list gets its own New instance.
    ''' </summary>
    Public CellStoreBrandName, CellAddress1, CellAddress2, CellAddress3, cellSupName, cellSupAddress1, cellAddress, cellSupAddress3, cellsupcode, Cellsup, cellCSTNumber, cellTINNumber, cellDLNumber, CellPNo, CellTitle, cellPORemarks, CellPONo, CellsubTot, CellTotVAt, cellTotAmt, CellNote As New XRTableCell
    Public lblsName, lblPhoneNo, lblTinNumber, lblCstNo, lblDLNUmber, lblTotItems, lblQuantity, lblQtyCaption, lblItems, lblPreparedBy, lblCheckedBy, lblAmtInWords As New XRLabel
    Public XrPictureBox1 As New XRPictureBox
    Public DetailReport As New DetailReportBand

    Public cellPNameCaption, cellUnitCaption, CellUDesc, cellQtyCaption, cellFreeCaption, celllblMRP As New XRTableCell
    Public cellSNo, cellPName, cellUnit, celldesc, cellQty, cellFree, cellMRP, cellRate, cellTax, cellAmt As New XRTableCell
    Public XrTableRow1, XrTableRow2 As New XRTableRow

    ''' <summary>
    ''' The constructor sets only the fixed captions and leaves all other text to CreatePrint.
    ''' XrTableRow1 holds the captions and XrTableRow2 holds the line cells. The tests count the
    ''' members of both rows, so adding a cell to either row changes those counts.
    ''' </summary>
    Public Sub New()
        lblQtyCaption.Text = "Total Quantity"
        lblItems.Text = "Total Items"
        cellPNameCaption.Text = "Product Name"
        cellUnitCaption.Text = "Unit"
        CellUDesc.Text = "Desc"
        cellQtyCaption.Text = "Qty"
        cellFreeCaption.Text = "Free/Dis"
        celllblMRP.Text = "MRP"
        XrTableRow1.Cells.AddRange({cellPNameCaption, cellUnitCaption, CellUDesc, cellQtyCaption, cellFreeCaption, celllblMRP})
        XrTableRow2.Cells.AddRange({cellSNo, cellPName, cellUnit, celldesc, cellQty, cellFree, cellMRP, cellRate, cellTax, cellAmt})
    End Sub
End Class
