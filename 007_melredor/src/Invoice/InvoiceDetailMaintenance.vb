' Backfills invoice line columns with direct SQL updates, reporting progress as it goes. Each
' update only touches rows that are empty, null or zero, so running it again leaves already filled
' values alone.
Namespace Invoice
    Public Class InvoiceDetailMaintenance
        Inherits MaintenanceBase

        Public Overrides Sub Run(ddx As MelreDorContext)
            ReportProgress(0, "Setting empty invoice item descriptions to stock item description")
            ' Copies the stock item's description, cut to its first 50 characters.
            ddx.runSQL("update INV_INVOICE_DETAIL set description = substring((select description1 from stmaster where stmaster.STOCKNO = INV_INVOICE_DETAIL.stockno) from 1 for 50) " & "  where DESCRIPTION is null OR DESCRIPTION = '' ")
            ReportProgress(33, "Setting empty invoice item codes to stock item codes")
            ddx.runSQL("update INV_INVOICE_DETAIL set lookupcode = (select stcode from stmaster where stmaster.STOCKNO = INV_INVOICE_DETAIL.stockno) " & "  where lookupcode is null OR lookupcode = '' ")

            ReportProgress(66, "Calculating line_discount_amt")
            ' The discount amount is price times quantity times percent over 100. A price of 20,
            ' quantity 3 and 10 percent gives 6.
            ddx.runSQL("update INV_INVOICE_DETAIL set line_discount_amt = unitprice_exc * cast(quantity as money_d) * discount_perc / 100 WHERE discount_perc > 0 AND ( line_discount_amt = 0 OR line_discount_amt is null )")

            ReportProgress(66, "Calculating LINETOTAL_EXC_MIN_TOTALDISC for imported")
            ' Subtracts the total-level discount from the line total on rows that have a positive
            ' total but no stored net value yet.
            ddx.runSQL("update INV_INVOICE_DETAIL SET LINETOTAL_EXC_MIN_TOTALDISC = (LINETOTAL_EXC-discount_on_total) WHERE LINETOTAL_EXC_MIN_TOTALDISC = 0 AND LINETOTAL_EXC > 0")


            ddx.runSQL("update inv_invoice_detail set is_return = 0 where is_return is null")

            ReportProgress(100, "")
        End Sub

        Public Shared Sub Go(ddx As MelreDorContext)
            Dim m As New InvoiceDetailMaintenance
            m.Run(ddx)
        End Sub

    End Class
End Namespace
