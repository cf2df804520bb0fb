' Moves customer documents and their ledger rows from one customer to another by running direct
' SQL updates through the context. AuditTrailChangeCustomerFromTo rewrites every row under one
' audit number, then, when that audit number has exactly one invoice with a customer, hands off to
' InvoiceChangeCustomer. That updates the invoice, linked job card, quote, sales order and detail
' rows, then calls CreditNoteChangeCustomer for each credit note that references the invoice.
Imports melredor.Fixes
Imports AppCore
Imports melredor.Journals
Imports melredor.Fixes.Suppliers

Namespace GL
Public Class Corrections

	''' <summary>Progress line for a correction run from the console.</summary>
	Private Shared Sub ConsoleVerbose(msg As String)
		Console.WriteLine(msg)
	End Sub

	''' <summary>
	''' The credit note is loaded only for its audit number; customer-detail, stock-detail and GL
	''' rows under that audit number are set to the new customer whatever customer they currently
	''' hold.
	''' </summary>
	Public Shared Sub CreditNoteChangeCustomer(ddx As MelreDorContext, creditnoteno As Integer, changetocustomerno As Integer)
		ConsoleVerbose("Change customer from invoice")

		Dim cn = ddx.Load(Of Invoice.Inv_Creditnote)(creditnoteno)

		Dim sql = "UPDATE Inv_creditnote SET Custno = @custno WHERE creditnoteno=@creditnoteno"
		Dim vars = New With {.creditnoteno = creditnoteno, .custno = changetocustomerno, .auditno = cn.auditno}
		ddx.runSQL(sql, vars)

		ddx.runSQL("UPDATE dbdetail SET Custno = @custno WHERE auditno=@auditno", vars)
		ddx.runSQL("UPDATE stdetail SET dbcrno = @custno WHERE auditno=@auditno", vars)
		ddx.runSQL("UPDATE gldetail SET dbcrno = @custno WHERE auditno=@auditno", vars)
	End Sub

	''' <summary>
	''' When the target customer has a paid-by customer, the invoice's own customer becomes the
	''' target while detail rows go to the payer. For example, changing to customer 50 whose
	''' paidbyno is 60 gives the invoice custno 50 and paidbyno 60, and moves the detail rows to 60.
	''' </summary>
	Public Shared Sub InvoiceChangeCustomer(ddx As MelreDorContext, invoiceno As Integer, changetocustomerno As Integer)
		ConsoleVerbose("Change customer from invoice")

		Dim invoicecustomerno = changetocustomerno
		Dim transactioncustomerno = changetocustomerno

		Dim cust = ddx.Load(Of melredor.Customer.Dbmaster)(changetocustomerno)
		If Not cust.paidbyno Is Nothing Then
			transactioncustomerno = cust.paidbyno.Value
		End If

		Dim inv = ddx.Load(Of Invoice.Inv_Invoice)(invoiceno)
		' Throwing here happens before any update runs, so a customerless invoice is left
		' completely unchanged.
		If inv.custno Is Nothing Then
			Throw New Exception("Invoice has no customer")
		End If

		' ogcustno and ogtransactioncustomerno are read before any update, so each statement below
		' only touches rows still under the invoice's original customer or, for customer detail
		' rows, the payer the invoice was posted to. A row already moved is left alone.
		Dim vars = New With {.invoiceno = invoiceno, .invoicecustomerno = invoicecustomerno, .transactioncustomerno = transactioncustomerno, .ogcustno = inv.custno, .ogtransactioncustomerno = If(inv.paidbyno, inv.custno)}
		' paidbyno is either set to the new payer or cleared, so an earlier payer is never kept
		' for a customer without one.
		If Not cust.paidbyno Is Nothing Then
			ddx.runSQL("UPDATE Inv_Invoice SET Custno = @invoicecustomerno,paidbyno = @transactioncustomerno WHERE invoiceno=@invoiceno AND custno = @ogcustno", vars)
		Else
			ddx.runSQL("UPDATE Inv_Invoice SET Custno = @invoicecustomerno,paidbyno = null WHERE invoiceno=@invoiceno AND custno = @ogcustno", vars)
		End If
		ddx.runSQL("UPDATE JOBCARD SET CUSTNO = @invoicecustomerno WHERE INVOICENO=@invoiceno AND custno = @ogcustno", vars)
		ddx.runSQL("UPDATE QUOTE SET CUSTNO = @invoicecustomerno WHERE INVOICENO=@invoiceno AND custno = @ogcustno", vars)
		ddx.runSQL("UPDATE QU_SALES_ORDER SET CUSTOMERNO = @invoicecustomerno WHERE SALESORDERNO in (select SALESORDERNO from inv_invoice where invoiceno = @invoiceno) AND CUSTOMERNO = @ogcustno", vars)
		' Only dbdetail is filtered on the original payer (paidbyno, or custno when there is
		' none). The stdetail and gldetail updates below filter on the original custno.
		ddx.runSQL("UPDATE dbdetail SET Custno = @transactioncustomerno WHERE docrefno=@invoiceno and (module = 'INV' or module = 'INVPAY') AND custno = @ogtransactioncustomerno", vars)	'<-- commissions tied to customer no
		ddx.runSQL("UPDATE stdetail SET dbcrno = @transactioncustomerno WHERE docrefno=@invoiceno and (module = 'INV' or module = 'INVPAY') AND dbcrno = @ogcustno", vars)	'<-- commissions tied to customer no
		ddx.runSQL("UPDATE gldetail SET dbcrno = @transactioncustomerno WHERE docrefno=@invoiceno and (module = 'INV' or module = 'INVPAY') AND dbcrno = @ogcustno", vars)

		' Credit notes are handled after the invoice, and each one is passed the target customer,
		' not the payer.
		Dim creditnotenos = ddx.getSQLScalarValuesInteger("select CREDITNOTENO from INV_CREDITNOTE WHERE INVOICENO = @invoiceno", New With {.invoiceno = invoiceno})
		For Each cn In creditnotenos
			CreditNoteChangeCustomer(ddx, cn, changetocustomerno)
		Next
	End Sub

	Public Shared Sub AuditTrailChangeCustomerFromTo(ddx As MelreDorContext, auditno As Integer, customerfrom_no As Integer, customerto_no As Integer)
		' Journal detail rows are matched through the audit number of the journal row that
		' CUSTJOURNALNO points to.
		ddx.runSQL(<sql>
update DB_JOURNAL_DETAIL as d 
set d.CUSTOMERNO = @to
where 
d.CUSTOMERNO = @from
AND
(select auditno from db_journal where db_journal.JOURNALNO = d.CUSTJOURNALNO ) = @auditno
                  </sql>.Value, New With {.auditno = auditno, .from = customerfrom_no, .to = customerto_no})

		ddx.runSQL("UPDATE DBPAYMENT SET custno = @to WHERE custno = @from AND auditno = @auditno", New With {.auditno = auditno, .from = customerfrom_no, .to = customerto_no})
		ddx.runSQL("UPDATE gldetail SET DBCRNO = @to WHERE DBCRNO = @from AND auditno = @auditno", New With {.auditno = auditno, .from = customerfrom_no, .to = customerto_no})
		ddx.runSQL("UPDATE stdetail SET DBCRNO = @to WHERE DBCRNO = @from AND auditno = @auditno", New With {.auditno = auditno, .from = customerfrom_no, .to = customerto_no})
		ddx.runSQL("update dbdetail SET CUSTNO = @to WHERE CUSTNO = @from AND auditno = @auditno", New With {.auditno = auditno, .from = customerfrom_no, .to = customerto_no})
		ddx.runSQL("update Inv_creditnote SET CUSTNO = @to WHERE CUSTNO = @from AND auditno = @auditno", New With {.auditno = auditno, .from = customerfrom_no, .to = customerto_no})

		Dim invlist = ddx.AllWhereProp(Of Invoice.Inv_Invoice)("auditno", auditno)
		' Zero or several invoices under this audit number skip the invoice step.
		' InvoiceChangeCustomer filters on the original customer, so rows already moved above are
		' left alone.
		If invlist.Count = 1 Then
			Dim inv = invlist(0)
			If Not inv.custno Is Nothing Then
				InvoiceChangeCustomer(ddx, inv.invoiceno, customerto_no)
			End If
		End If
	End Sub
End Class
End Namespace
