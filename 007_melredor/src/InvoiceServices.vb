Imports AppCore
Imports System.ComponentModel
Imports melredor.Invoice
Imports melredor.Quote
Imports melredor.Item
Imports System.Dynamic
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Jobcard_
Imports Newtonsoft.Json
Imports BackendServiceClient

''' <summary>
''' Wraps a job card, invoice, quote or sales order and works out its totals. Origin keeps the
''' source document so lines can be added or removed on it.
''' </summary>
Public Class InvoiceServices

	Public Property Customer As Customer.Dbmaster = Nothing


	Private Shared TLock As New Object()

	Private Shared CheckRulesBusy As New HashSet(Of Integer)

	Private _ddx As MelreDorContext

	Public Details As New List(Of InvoiceServices_Detail)

	Public RulesErrors As New List(Of String)

	Property branchno As Integer? 'for stock account control
	Public Origin 'incase the call back is needed
	Property totalinc As Decimal 'line amounts total
	Property discount_amount As Decimal 'discount value (calculated)
	Property invoicetype As String 'account /cash / Cheque etc
	Property deposit_paid As Decimal  'Deposit (from Reservation)


	'payment fields
	Property amount_cash As Decimal
	Property amount_cheque As Decimal
	Property amount_creditcard As Decimal
	Property amount_debitcard As Decimal
	Property amount_directbank As Decimal
	Property amount_voucher As Decimal
	Property amount_loyalty_currency As Decimal
	Property amount_other As Decimal
	Property amount_tendered As Decimal  'Amount Tendered
	Public Property amount_3rdparty_finance As Decimal

	'calculated payment related fields
	Property due As Decimal  'Please be aware a minus value is possible if the user pays more than what is required.
	Property rounding As Decimal '(cash need to be rounded)
	Property due_vat As Decimal 'part or whole invoice that will be treated as vat
	Property amount_onaccount As Decimal
	Property taxtotal As Decimal 'total vat
	Property totalex As Decimal

	Property discount_percent As Decimal 'percentage discount

	Property total_discount_line As Decimal 'discount given on individual lines. This includes the deposit applied.
	Property total_discount_amt As Decimal 'total line discount plus invoice discount.
	'You cannot use the following fields to calculate the other. This is because of the vat calculation variance.
	Property total_discount_perc As Decimal 'total line discount plus invoice discount percentages added
	Property change As Decimal 'amount_tendered - due - deposit_on_invoice
	Property is_amount_not_on_account_depost As Boolean 'Will be set if the amount paid should not increase the Depost amount on the customer account 
	Property is_paid As Boolean
	Property deposit_on_invoice As Decimal
	Property taxsystem As Common.C_Tax_System

	Property inv_3rdparty_financeno As Integer?

	Property IsWebOrder As Boolean = False

	Public Sub New()
	End Sub

	Public Sub New(ByVal j As Quote.Qu_Sales_Order)
		_ddx = j._ddx

		Origin = j
		' Without a tax system on the document, the current one is used.
		If Not j.taxsystemno.HasValue Then
			taxsystem = Common.C_Tax_System.Current(_ddx)
		Else
			j.loadTaxsystem()
			taxsystem = j.Taxsystem
		End If

		invoicetype = j.paytype
		branchno = j.branchno
		If j.customerno.HasValue Then
			j.loadCustomer()
			Customer = j.Customer
		End If

		' Sales orders carry no payment fields, so the payment amounts stay 0 before Calc.
		IsWebOrder = Not String.IsNullOrEmpty(j.webshop_order_id)
		For Each JobcardDetail As Qu_Sales_Order_Detail In j.Details
			' Grouper lines are never totalled.
			If Not JobcardDetail.is_grouper Then
				JobcardDetail.loadStock()
				Dim id = InvoiceServices_Detail.ForLine(JobcardDetail)
				Details.Add(id)
			End If
		Next

		Calc()
	End Sub

	Public Sub New(ByVal j As Quote.Quote)
		_ddx = j._ddx

		Origin = j

		If Not j.taxsystemno.HasValue Then
			taxsystem = Common.C_Tax_System.Current(_ddx)
		Else
			j.loadTaxsystem()
			taxsystem = j.Taxsystem
		End If

		invoicetype = j.quotepaytype
		branchno = j.branchno
		' Quotes carry no payment fields, so only the customer and lines feed Calc.
		j.loadCust()
		Customer = j.Cust

		For Each JobcardDetail As Quotedetail In j.Details
			If Not JobcardDetail.is_grouper Then
				JobcardDetail.loadStock()
				Dim id = InvoiceServices_Detail.ForLine(JobcardDetail)
				Details.Add(id)
			End If
		Next

		Calc()
	End Sub


	Public Sub New(ByVal j As Jobcard)
		_ddx = j._ddx

		Origin = j

		If Not j.taxsystemno.HasValue Then
			taxsystem = Common.C_Tax_System.Current(_ddx)
		Else
			j.loadTaxsystem()
			taxsystem = j.Taxsystem
		End If

		inv_3rdparty_financeno = j.inv_3rdparty_financeno
		invoicetype = j.jobcardtype
		branchno = j.branchno
		'jc is the only table that has the payment fields.
		'Also at jobcard level you cannot change the payment stuff in sage at detail level.
		amount_cash = j.amount_cash
		amount_cheque = j.amount_cheque
		amount_debitcard = j.amount_debitcard
		amount_creditcard = j.amount_creditcard
		amount_directbank = j.amount_directbank
		amount_voucher = j.amount_voucher
		amount_other = j.amount_other
		amount_3rdparty_finance = j.amount_3rdparty_finance
		discount_percent = j.discount_percent

		j.loadCust()
		Customer = j.Cust

		Details.Clear()

		For Each JobcardDetail As Jobdetails In j.Details
			If Not JobcardDetail.is_grouper Then
				JobcardDetail.loadStock()

				Dim id = InvoiceServices_Detail.ForLine(JobcardDetail)
				Details.Add(id)
			End If
		Next

		Calc()
	End Sub

	Public Sub New(ByVal j As Invoice.Inv_Invoice)
		_ddx = j._ddx

		Origin = j

		If Not j.taxsystemno.HasValue Then
			taxsystem = Common.C_Tax_System.Current(_ddx)
		Else
			j.loadTaxsystem()
			taxsystem = j.Taxsystem
		End If

		inv_3rdparty_financeno = j.inv_3rdparty_financeno
		invoicetype = j.invoicetype
		branchno = j.branchno
		'jc is the only table that has the payment fields.
		'Also at jobcard level you cannot change the payment stuff in sage at detail level.
		amount_cash = j.amount_cash
		amount_cheque = j.amount_cheque
		amount_debitcard = j.amount_debitcard
		amount_creditcard = j.amount_creditcard
		amount_directbank = j.amount_directbank
		amount_voucher = j.amount_voucher
		amount_other = j.amount_other
		amount_3rdparty_finance = j.amount_3rdparty_finance
		discount_percent = j.discount_percent

		j.loadCust()
		Customer = j.Cust

		Details.Clear()

		For Each JobcardDetail As Inv_Invoice_Detail In j.Details
			If Not JobcardDetail.is_grouper Then
				JobcardDetail.loadStock()

				Dim id = InvoiceServices_Detail.ForLine(JobcardDetail)
				Details.Add(id)
			End If
		Next

		Calc()
	End Sub

	Public Sub Calc()

		Dim vat_total As Decimal = 0
		Dim totalinctax As Decimal = 0
		Dim vatOnTotal As Decimal = 0

		Dim totalvatex As Decimal = 0

		Dim totaldiscline As Decimal = 0
		Dim totaldiscamt As Decimal = 0

		For Each Invlinedetl As InvoiceServices_Detail In Details

			' Lines with a zero or negative unrounded total subtract their VatAmount, so credit
			' lines reduce the VAT total.
			If Invlinedetl.linetotal_exc_notrounded > 0 Then
				vat_total += Invlinedetl.VatAmount
			Else
				vat_total -= Invlinedetl.VatAmount
			End If
			totaldiscamt += Invlinedetl.linetotal_exc_notrounded

			totaldiscline += Invlinedetl.line_discount_amt
		Next


		Dim originalRate As Decimal = 0
		Dim originalTS = taxsystem.NormalOutput
		If originalTS IsNot Nothing Then
			originalRate = originalTS.rate
		End If

		totalinctax = AppCore.Utils.SmartRoundPreferRoundNumber((totaldiscamt + vat_total), 2)
		totalinc = totalinctax

		totalex = AppCore.Utils.SmartRound((totaldiscamt), 2)
		discount_amount = AppCore.Utils.SmartRound(totalex * discount_percent / 100, 2)

		vatOnTotal = 0
		If vat_total > 0 Then
			' The rate is multiplied in directly, not divided by 100 as discount_percent is. For
			' example, a discount of 20.00 with a rate of 0.15 gives 3.00. If vat_total is not
			' positive, this stays 0 and totalvatex stays 0.
			vatOnTotal = (discount_amount) * originalRate
			vatOnTotal = AppCore.Utils.SmartRound(vatOnTotal, 2)

			totalvatex = vat_total - vatOnTotal

		End If

		' Cash invoices never take a reservation deposit, and the property itself is cleared, not
		' just this calculation.
		If invoicetype = "C" And deposit_paid <> 0 Then
			deposit_paid = 0
		End If

		' For example, 230.00 incl. less a 20.00 discount, a 50.00 deposit and 3.00 of discount
		' VAT leaves 157.00.
		Dim amountOutstanding As Decimal = (totalinctax - discount_amount - deposit_paid - vatOnTotal)

		Dim amountPaid As Decimal = amount_cash + amount_cheque + amount_creditcard + amount_debitcard + amount_directbank + amount_voucher + amount_loyalty_currency + amount_other

		' due still holds the result of the previous Calc here, because it is only reassigned
		' further down. A negative due from the last run flips the sign of the payments.
		If due < 0 Then
			amountPaid *= -1
		End If

		If invoicetype <> "A" Then
			is_amount_not_on_account_depost = False
		End If


		If is_amount_not_on_account_depost Then
			deposit_on_invoice = amountPaid
			amountOutstanding = amountOutstanding - deposit_on_invoice
		End If

		' Cash invoices are always rounded by the setting. Other types are rounded only when part
		' of the payment is cash.
		If invoicetype = "C" Then
			due = Utils.RoundDownToSetting(_ddx, amountOutstanding)
		Else
			If amount_cash > 0 Then
				due = Utils.RoundDownToSetting(_ddx, amountOutstanding)
			Else
				due = amountOutstanding
			End If
		End If


		' This is the gap between the rounded due and the exact outstanding amount. Its VAT share
		' is taken off due_vat below.
		rounding = due - amountOutstanding

		If vat_total > 0 Then 'We do not want any negative numbers
			totalvatex -= Math.Abs((rounding * originalRate))
			'Due vat is negative if the total account is negative
			totalvatex = AppCore.Utils.SmartRound(totalvatex, 2)
		End If

		due_vat = totalvatex

		If inv_3rdparty_financeno IsNot Nothing Then
			' Finance covers whatever the other payments leave of due, plus any amount held as a
			' deposit. Adding it to amountPaid makes the on-account remainder 0.
			amount_3rdparty_finance = (due - amountPaid) + deposit_on_invoice
			amountPaid += amount_3rdparty_finance
		Else
			amount_3rdparty_finance = 0
		End If

		If invoicetype = "A" Then
			Dim amt As Decimal = (due - amountPaid) + deposit_on_invoice
			' With a direct bank amount, a negative remainder is kept as a negative on-account
			' amount. Otherwise it is clamped to 0.
			If amount_directbank <> 0 Then
			ElseIf amt < 0 Then
				amt = 0
			End If

			amount_onaccount = amt

			' is_paid is only set for account invoices. Other types keep whatever value it already
			' had.
			If amount_onaccount = 0 Then
				is_paid = True
			Else
				is_paid = False
			End If

			amountPaid += amount_onaccount
		End If

		' Any amount_tendered set before Calc is overwritten with the computed payments.
		amount_tendered = amountPaid


		vat_total = AppCore.Utils.SmartRound(vat_total, 2)

		taxtotal = vat_total
		total_discount_line = AppCore.Utils.SmartRound(totaldiscline, 2)
		total_discount_amt = discount_amount + total_discount_line

		Dim totaincline As Decimal = totalex + total_discount_line
		' With no line totals, total_discount_perc keeps its previous value instead of dividing by
		' zero. For example, 30.00 of discount on a 300.00 base gives 10%.
		If totaincline = 0 Then

		Else
			total_discount_perc = Math.Round(total_discount_amt / totaincline * 100, 2)
		End If

		' For example, 200.00 paid against 157.00 due with no deposit gives 43.00 change.
		change = amount_tendered - due - deposit_on_invoice
	End Sub

	Public Property __RuleDebug As Boolean = False
	Private Sub RuleDebugPrint(ByVal m As String)
	End Sub

	Public Function addLine(stockno As Integer, unitno As Integer?, Optional rule_action As Inv_Rule_Action = Nothing, Optional triggerline_idx As Integer? = Nothing) As InvoiceServices_Detail
		' Origin must be set by one of the typed constructors. The type match is exact, so a
		' subclass falls through to the exception.
		Dim tp = Origin.GetType

		Select Case tp
			Case GetType(Jobcard)
				Dim jc = DirectCast(Origin, Jobcard)
				Dim det = jc.addLine(stockno, unitno, rule_action)
				det._temp_rule_triggerline_idx = triggerline_idx
				' The new line is added to the document only. It is not added to Details, and
				' totals are not recalculated.
				Return InvoiceServices_Detail.ForLine(det)
			Case GetType(Inv_Invoice)
				Dim jc = DirectCast(Origin, Inv_Invoice)
				Dim det = jc.addLine(stockno, unitno, rule_action)
				det._temp_rule_triggerline_idx = triggerline_idx
				Return InvoiceServices_Detail.ForLine(det)
			Case GetType(Qu_Sales_Order)
				Dim jc = DirectCast(Origin, Qu_Sales_Order)
				Dim det = jc.addLine(stockno, unitno, rule_action)
				det._temp_rule_triggerline_idx = triggerline_idx
				Return InvoiceServices_Detail.ForLine(det)
			Case GetType(Quote.Quote)
				Dim jc = DirectCast(Origin, Quote.Quote)
				Dim det = jc.addLine(stockno, unitno, rule_action)
				det._temp_rule_triggerline_idx = triggerline_idx
				Return InvoiceServices_Detail.ForLine(det)
			Case Else
				Throw New NotImplementedException(tp.ToString)
		End Select
	End Function

	Public Sub removeLine(line As InvoiceServices_Detail)
		Dim tp = Origin.GetType

		Select Case tp
			Case GetType(Jobcard)
				Dim jc = DirectCast(Origin, Jobcard)
				' line.Origin must be the detail type of this document. Details and the totals are
				' left unchanged.
				Dim det = DirectCast(line.Origin, Jobdetails)
				jc.Details.DeleteItem(jc._ddx, det)
			Case GetType(Inv_Invoice)
				Dim jc = DirectCast(Origin, Inv_Invoice)
				Dim det = DirectCast(line.Origin, Inv_Invoice_Detail)
				jc.Details.DeleteItem(jc._ddx, det)
			Case GetType(Qu_Sales_Order)
				Dim jc = DirectCast(Origin, Qu_Sales_Order)
				Dim det = DirectCast(line.Origin, Qu_Sales_Order_Detail)
				jc.Details.DeleteItem(jc._ddx, det)
			Case GetType(Quote.Quote)
				Dim jc = DirectCast(Origin, Quote.Quote)
				Dim det = DirectCast(line.Origin, Quotedetail)
				jc.Details.DeleteItem(jc._ddx, det)
			Case Else
				Throw New NotImplementedException(tp.ToString)
		End Select
	End Sub


	Public Function ItemsAsHTMLTable() As String
		' The discount column is shown only when some line has a non-zero discount.
		Dim ishask = False

		For Each line In Me.Details
			If line.discount_perc <> 0 Then
				ishask = True
			End If
		Next
		Dim ret As String = "<table cellpadding='2' border='0'>"

		ret &= "<tr>"
		ret &= "<td align='left'><b>Code</b></th>"
		ret &= "<td align='left'><b>Description</b></th>"
		ret &= "<td align='right'><b>Price Excl.</b></th>"
		ret &= "<td align='right'><b>Qty</b></th>"
		If ishask Then
			ret &= "<td align='right'><b>Discount %</b></td>"
		End If

		ret &= "<td align='right'><b>Line Total Excl.</b></th>"
		ret &= "</tr>"

		For Each line In Me.Details
			ret &= "<tr>"
			ret &= String.Format("<td align='left'>{0}</td>", line.Lookupcode)
			ret &= String.Format("<td align='left'>{0}</td>", line.Description)
			ret &= String.Format("<td align='right'>{0:n2}</td>", line.unitprice_exc)
			ret &= String.Format("<td align='right'>{0}</td>", line.quantity)
			If ishask Then
				ret &= String.Format("<td align='right'>{0}</td>", line.discount_perc)
			End If

			ret &= String.Format("<td align='right'>{0:n2}</td>", line.linetotal_exc)

			ret &= "</tr>"
		Next
		ret &= "</table>"

		Return ret
	End Function
End Class
