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

		' A negative outstanding amount flips the sign of the payments.
		If amountOutstanding < 0 Then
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
			due = RoundDownToSetting(_ddx, amountOutstanding)
		Else
			If amount_cash > 0 Then
				due = RoundDownToSetting(_ddx, amountOutstanding)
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

	''' <summary>
	''' Runs the sales rules over the document. A rule applies when its branch (if any) and
	''' invoice type (if any) match, the total reaches its minimum, it is not excluded for web
	''' orders ("E") and its requirements are met by the document's own lines (every one with AND,
	''' any one with OR; a rule without requirements always applies). An applying rule's actions
	''' add their item for each trigger line (once with match_only_once), line_quantity times the
	''' trigger quantity (times 1 once only), with the action's line discount and description; a
	''' total discount prices the added discount item at that percentage of the document total. An
	''' action without an item puts its line discount on the trigger lines. Lines added earlier by a
	''' rule are brought to the wanted quantity, or removed when their trigger is gone. Quantity
	''' checks of an applying rule that fail add their feedback to RulesErrors.
	''' </summary>
	Public Sub CheckRules()
		RulesErrors.Clear()
		If _ddx Is Nothing OrElse Origin Is Nothing Then Return
		Dim key As Integer = Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Origin)
		SyncLock TLock
			' Lines added or changed below raise CheckRules again on the same document.
			If CheckRulesBusy.Contains(key) Then Return
			CheckRulesBusy.Add(key)
		End SyncLock
		Try
			_CheckRules()
		Finally
			SyncLock TLock
				CheckRulesBusy.Remove(key)
			End SyncLock
		End Try
	End Sub

	Private Sub _CheckRules()
		Dim ownlines = Details.Where(Function(l) l.Origin IsNot Nothing AndAlso l._temp_rule_actionno Is Nothing).ToList
		Dim rulelines = Details.Where(Function(l) l.Origin IsNot Nothing AndAlso l._temp_rule_actionno IsNot Nothing).ToList
		For Each l In ownlines
			l.line_rule_triggerno = Nothing
		Next

		' Wanted rule lines by action and trigger line index, with their action and quantity.
		Dim wanted As New Dictionary(Of String, Tuple(Of Inv_Rule_Action, Integer?, Decimal))
		Dim rules = New MelreDorQuery(Of Inv_Rule)(_ddx)
		rules.AddOrderBy("priority ASC, ruleno ASC")
		rules.Run()
		For Each rule In rules.List
			If rule.branchno.HasValue AndAlso rule.branchno <> branchno Then Continue For
			If Not String.IsNullOrEmpty(rule.invoicetype) AndAlso rule.invoicetype <> invoicetype Then Continue For
			If IsWebOrder AndAlso rule.weborder = Inv_Rule.WebOrderRestrictions.Exclude Then Continue For
			If totalinc < rule.minimum_total Then Continue For

			Dim triggers As New List(Of InvoiceServices_Detail)
			Dim metcount As Integer = 0
			For Each req In rule.Requirements
				Dim hits = ownlines.Where(Function(l) RuleLineMatches(l, req.stockno, req.groupno, req.is_subgroup)).ToList
				If hits.Count > 0 Then metcount += 1
				triggers.AddRange(hits.Except(triggers))
			Next
			Dim applies As Boolean
			If rule.Requirements.Count = 0 Then
				applies = True
			ElseIf rule.requirement_operator = Inv_Rule.RequirementOperators.OP_OR Then
				applies = metcount > 0
			Else
				applies = metcount = rule.Requirements.Count
			End If
			If Not applies Then Continue For

			For Each t In triggers
				t.line_rule_triggerno = rule.ruleno
			Next

			For Each chk In rule.Checks
				Dim qty = ownlines.Where(Function(l) RuleLineMatches(l, chk.stockno, chk.groupno, chk.is_subgroup)).Sum(Function(l) l.quantity)
				If Not chk.IsValidQty(qty) Then RulesErrors.Add(String.Format("{0}: {1}", rule.name, chk.InvalidQtyFeedback(qty)))
			Next

			For Each act In rule.Actions
				If act.add_stockno Is Nothing Then
					If act.line_discount_perc <> 0 Then
						For Each t In triggers
							t.line_discount_perc = act.line_discount_perc
						Next
					End If
					Continue For
				End If
				If rule.match_only_once OrElse triggers.Count = 0 Then
					Dim idx As Integer? = If(triggers.Count = 0, Nothing, CType(Details.IndexOf(triggers(0)), Integer?))
					wanted(act.ruleactionno & ":" & idx) = Tuple.Create(act, idx, act.line_quantity)
				Else
					For Each t In triggers
						Dim idx As Integer? = Details.IndexOf(t)
						If t.quantity <> 0 Then wanted(act.ruleactionno & ":" & idx) = Tuple.Create(act, idx, act.line_quantity * t.quantity)
					Next
				End If
			Next
		Next

		' Lines from earlier runs: kept at the wanted quantity, or removed.
		For Each l In rulelines
			Dim k = l._temp_rule_actionno & ":" & l._temp_rule_triggerline_idx
			If wanted.ContainsKey(k) Then
				If l.quantity <> wanted(k).Item3 Then l.LineQuantity = wanted(k).Item3
				wanted.Remove(k)
			Else
				removeLine(l)
				Details.Remove(l)
			End If
		Next

		Dim ownTotal As Decimal = ownlines.Sum(Function(l) l.linetotal_inc)
		For Each w In wanted.Values
			Dim act = w.Item1
			Dim nl = addLine(act.add_stockno.Value, Nothing, act, w.Item2)
			nl.LineQuantity = w.Item3
			If act.line_discount_perc <> 0 Then nl.line_discount_perc = act.line_discount_perc
			If Not String.IsNullOrEmpty(act.line_description) Then nl.Description = act.line_description
			If act.total_discount_perc > 0 Then nl.line_unit_price_incl = AppCore.Utils.SmartRound(ownTotal * act.total_discount_perc / 100, 2)
			Details.Add(nl)
		Next
	End Sub

	''' <summary>
	''' True when the line is the stock item, or when it is in the group (or, with subgroup, in a
	''' group below it). A requirement naming neither matches no line.
	''' </summary>
	Private Function RuleLineMatches(l As InvoiceServices_Detail, stockno As Integer?, groupno As Integer?, subgroup As Boolean) As Boolean
		If stockno.HasValue Then Return l.stockno = stockno
		If Not groupno.HasValue OrElse Not l.groupno.HasValue Then Return False
		If l.groupno = groupno Then Return True
		If Not subgroup Then Return False
		Dim g = _ddx.LoadCached(Of Stock.Stgroups)(l.groupno.Value)
		Dim depth = 0
		While g IsNot Nothing AndAlso g.parentno.HasValue AndAlso depth < 100
			If g.parentno = groupno Then Return True
			g = _ddx.LoadCached(Of Stock.Stgroups)(g.parentno.Value)
			depth += 1
		End While
		Return False
	End Function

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
			ret &= String.Format("<td align='left'>{0}</td>", System.Net.WebUtility.HtmlEncode(line.Lookupcode))
			ret &= String.Format("<td align='left'>{0}</td>", System.Net.WebUtility.HtmlEncode(line.Description))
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
