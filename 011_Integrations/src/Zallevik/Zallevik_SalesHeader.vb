' Writes the SH file of document totals, one fixed-width line per invoice and then one per credit
' note dated main.datum, and appends its path to the ZallevikDay files list. Both kinds share a
' 223-character layout: number, date, customer, totals and a type label, followed by fourteen
' 10-wide payment columns. Payment amounts pass through getExcTax or getExcTax_cn, which take the
' document's taxtotal off each tender. Credit-note values are negated first, so they come out at
' zero or below.
Imports System.IO
Imports melredor
Imports AppCore

Namespace Zallevik
Public Class Zallevik_SalesHeader
    Inherits MaintenanceBase


    Private main As ZallevikDay
    Public Sub New(m As ZallevikDay)
    	main=m
    End Sub
	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Sales Header"
		End Get
	End Property
    Public Overrides Sub Run(ddx as melredor.MelreDorContext)


        Dim ds As New MelreDorQuery(Of Invoice.Inv_Invoice)(ddx)
        ds.AddWhere("invoicedate", main.datum)
        ds.Run()

        Dim ds_cn = New MelreDorQuery(of Invoice.Inv_Creditnote)(ddx)
        ds_cn.addwhere("creditnotedate", main.datum)
        ds_cn.Run
        

        Dim filename as String = main.folder
        filename &= String.Format("\SH{0:00}{1:00}{2:00}.{3}",main.datum.Year - 2000,main.datum.Month,main.datum.Day,main.companycode)

        Using salesFile As StreamWriter = New StreamWriter(filename, False, System.Text.Encoding.ASCII)

        Dim counter as Integer = 0

        Dim max As Integer = ds.List.count + ds_cn.List.count

        ' Invoice amounts lose the whole taxtotal and are floored at zero: with taxtotal 15, cash
        ' of 100 gives 85 and cash of 10 gives 0. Each tender is reduced by the full tax on its
        ' own, so when two tenders are nonzero the tax is taken from both.
        Dim getExcTax as Func(Of Invoice.Inv_Invoice, Decimal, Decimal) = Function(row, amt) Math.Max(amt - row.taxtotal, 0)
        ' Credit-note amounts arrive negated, so the tax is taken off their size and the result
        ' is capped at zero from above. With taxtotal 15, cash of -100 gives -85 and -10 gives 0.
        Dim getExcTax_cn as Func(Of Invoice.Inv_Creditnote, Decimal, Decimal) = Function(row, amt) Math.Min(amt + row.taxtotal, 0)

        ddx.BeginSave()

        For Each row In ds.List

            counter += 1
            ReportTaskProgressNonPerc(max,counter)

            Dim line As String = ""
            line += Utils.FixedWidth(row.invoiceno, 10)
            Dim invoicedateStr = ""
            if row.invoicedate.HasValue then invoicedateStr = row.invoicedate.Value.ToString("yyyyMMdd")
            line += Utils.FixedWidth(invoicedateStr, 8)
            line += Utils.FixedWidth(Row.custno, 10)
            line += Utils.FixedWidth(row.totalex, 10)
            line += Utils.FixedWidth(row.total_discount_amt, 10)
            ' Rounding is written with its sign reversed for invoices but unchanged for credit
            ' notes, where totalex and the discount are negated instead.
            line +=	Utils.FixedWidth(row.rounding * -1, 10)
            line +=	Utils.FixedWidth("Invoice", 25)
            ' Cash is taken net of change before the tax comes off: 120 tendered with 20 change
            ' gives 100, then 85 at a taxtotal of 15.
            line +=	Utils.FixedWidth(getExcTax(row,row.amount_cash - row.change), 10)
            line +=	Utils.FixedWidth(getExcTax(row,row.amount_onaccount), 10)
            line +=	Utils.FixedWidth(getExcTax(row,row.amount_debitcard + row.amount_creditcard), 10)
            line +=	Utils.FixedWidth(getExcTax(row, row.amount_cheque), 10)
            ' Literal zeros hold the unused payment columns in place, so every line keeps the same
            ' positions.
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(getExcTax(row,row.amount_voucher), 10)	'	Voucher Received
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            ' Rev 21
            line +=	Utils.FixedWidth(0, 10)
            ' Rev 21
            line +=	Utils.FixedWidth(getExcTax(row,row.amount_directbank), 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            salesFile.WriteLine(line)
            ' Exit For ends only the invoice loop; credit notes are still written afterwards.
            If CancellationRequested Then Exit For

        Next

        For Each row In ds_cn.List

            counter += 1
            ReportTaskProgressNonPerc(max,counter)

            Dim line As String = ""
            line += Utils.FixedWidth(row.creditnoteno, 10)
            Dim creditnotedateStr = ""
            if row.creditnotedate.HasValue then creditnotedateStr = row.creditnotedate.Value.ToString("yyyyMMdd")
            line += Utils.FixedWidth(creditnotedateStr, 8)
            line +=	Utils.FixedWidth(row.custno, 10)
            line +=	Utils.FixedWidth(row.totalex * -1, 10)
            line +=	Utils.FixedWidth(row.total_discount_amt * -1, 10)
            line +=	Utils.FixedWidth(row.rounding, 10)
            line +=	Utils.FixedWidth("Credit Note", 25)
            ' Credit-note cash is negated without subtracting change, unlike the invoice side.
            line +=	Utils.FixedWidth(getExcTax_cn(row,row.amount_cash * -1), 10)
            line +=	Utils.FixedWidth(getExcTax_cn(row,row.amount_onaccount * -1), 10)
            line +=	Utils.FixedWidth(getExcTax_cn(row,(row.amount_debitcard + row.amount_creditcard) * -1), 10)
            line +=	Utils.FixedWidth(getExcTax_cn(row,row.amount_cheque * -1), 10)
            ' The sixth payment column, which carries the voucher amount on invoices, is always
            ' zero for credit notes.
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            ' Rev 21
            line +=	Utils.FixedWidth(0, 10)
            ' Rev 21
            line +=	Utils.FixedWidth(getExcTax_cn(row,row.amount_directbank * -1), 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            line +=	Utils.FixedWidth(0, 10)
            salesFile.WriteLine(line)
            If CancellationRequested Then Exit For

        Next

        ddx.EndSave()

        End Using

        ' The file is listed even when cancellation cut it short.
        main.files.Add(filename)

    End Sub

End Class

End Namespace
