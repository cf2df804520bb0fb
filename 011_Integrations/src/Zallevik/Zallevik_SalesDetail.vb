' Builds the day's SL file of sale lines for documents dated main.datum, writing every invoice
' line first and then every credit-note line in one fixed-width layout. Credit-note lines reuse
' the invoice columns with their quantity and amounts negated, so both kinds can be summed
' together. The finished file's path is appended to the ZallevikDay files list.
Imports System.IO
Imports melredor
Imports AppCore

Namespace Zallevik
Public Class Zallevik_SalesDetail
    Inherits MaintenanceBase


    Private main As ZallevikDay
    Public Sub New(m As ZallevikDay)
    	main=m
    End Sub
	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Sales Detail"
		End Get
	End Property
    Public Overrides Sub Run(ddx as melredor.MelreDorContext)

        ReportProgress(0, "Querying Invoices..")
        Dim ds = New MelreDorQuery(Of Invoice.Inv_Invoice_Detail)(ddx)
        ds._readonly_fast_mode = True
        ' The date goes into the SQL as text through date2dbdatestring, and detail rows are
        ' matched through their parent invoice's date, not through a column on the detail itself.
        ds.AddCustomWhere(string.Format("invoiceno in (select invoiceno from inv_invoice where invoicedate = {0})", Utils.date2dbdatestring(main.datum)))
        ' The detail query runs only when a count on inv_invoice finds at least one invoice for
        ' the date; with none, Run is not called and the list is used as it stands.
        If ddx.getSQLvalue("select count(*) from inv_invoice where invoicedate = @datum", New With {.datum = main.datum}) > 0 Then ds.Run()


        ReportProgress(0, "Querying Credit Notes..")
        dim ds_cn as New MelreDorQuery(Of Invoice.Inv_Creditnote_Detail)(ddx)
        ds_cn._readonly_fast_mode = True
        ds_cn.addcustomwhere(string.Format("creditnoteno in (select creditnoteno from Inv_Creditnote where creditnotedate = {0})", Utils.date2dbdatestring(main.datum)))
        If ddx.getSQLvalue("select count(*) from Inv_Creditnote where creditnotedate = @datum", New With {.datum = main.datum}) > 0 Then ds_cn.Run()

        Dim filename as String = main.folder
        filename &= String.Format("\SL{0:00}{1:00}{2:00}.{3}",main.datum.Year - 2000,main.datum.Month,main.datum.Day,main.companycode)
        Using salesFile As StreamWriter = New StreamWriter(filename, False, System.Text.Encoding.ASCII)


        Dim counter as Integer = 0
        ' Progress measures both loops against one total, so counter keeps rising from the invoice
        ' loop into the credit-note loop.
        Dim max As Integer = ds.list.count + ds_cn.list.count

        ddx.BeginSave()
        For Each detail In ds.list

            counter += 1
            ReportTaskProgressNonPerc(max,counter)

            ' Each detail loads its header, stock item and stock unit before its line is built,
            ' because the date, barcode, stock number and unit price are taken from those.
            detail.loadInvoice()
            detail.LoadStock()
            detail.LoadStock_Unit()

            Dim line As String = ""
            Dim invoicedate = ""
            line += Utils.FixedWidth(detail.invoiceno, 12)
            ' A missing invoice date leaves the 8-wide date column built from an empty string.
            If detail.Invoice.invoicedate.HasValue Then invoicedate = detail.Invoice.invoicedate.Value.ToString("yyyyMMdd")
            line += Utils.FixedWidth(invoicedate, 8)
            line +=	Utils.FixedWidth(detail.invoicedetailno, 10)
            line +=	Utils.FixedWidth(detail.Stock.barcode, 15)
            line +=	Utils.FixedWidth(detail.Stock.stockno, 15)
            line +=	Utils.FixedWidth(detail.quantity, 10)
            line +=	Utils.FixedWidth(detail.Stock_Unit.pr10_exc, 10)
            line +=	Utils.FixedWidth(detail.unitprice_exc, 10)
            line +=	Utils.FixedWidth(detail.costprice, 10)
            line +=	Utils.FixedWidth("N", 10)
            salesFile.WriteLine(line)
            ' Exit For leaves only this loop; the credit-note loop below still starts and checks
            ' for cancellation only after writing its first line.
            If CancellationRequested Then Exit For
        Next

        For Each detail In ds_cn.list

            counter += 1
            ReportTaskProgressNonPerc(max,counter)

            detail.loadCreditnote()
            detail.LoadStock()
            detail.LoadStock_Unit()

            Dim line As String = ""
            Dim creditnotedate = ""
            line += Utils.FixedWidth(detail.creditnoteno, 12)
            If detail.Creditnote.creditnotedate.HasValue Then creditnotedate = detail.Creditnote.creditnotedate.Value.ToString("yyyyMMdd")
            line += Utils.FixedWidth(creditnotedate, 8)
            line +=	Utils.FixedWidth(detail.creditnotedetailno, 10)
            line +=	Utils.FixedWidth(detail.Stock.barcode, 15)
            line +=	Utils.FixedWidth(detail.Stock.stockno, 15)
            ' Signs are flipped, so a credit line for 3 units at 20.00 is written as -3 and
            ' -20.00.
            line +=	Utils.FixedWidth(detail.quantity * -1, 10)
            line +=	Utils.FixedWidth(detail.Stock_Unit.pr10_exc * -1, 10)
            line +=	Utils.FixedWidth(detail.unitprice_exc * -1, 10)
            line +=	Utils.FixedWidth(detail.costprice * -1, 10)
            line +=	Utils.FixedWidth("N", 10)
            salesFile.WriteLine(line)
            If CancellationRequested Then Exit For
        Next

        ddx.EndSave()
        End Using

        main.files.Add(filename)

    End Sub
   
End Class
End Namespace
