Imports melredor.DD.Common
Imports melredor.DD.ARAP
Imports melredor.DD.Employee
Imports melredor.DD.Customer
Imports melredor.DD.Stock
Imports melredor.DD.Jobcard_
Imports melredor.DD.Quote
Imports melredor.DD.Invoice


Namespace DD.Invoice

Partial Public Class Inv_Invoice
	Inherits DDbase

#Region "Generated InitializeNonDBFields - DO NOT EDIT"
	Public Sub loadCustomer_Delivery_Address_Object(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadCustomer_Delivery_Address_Object")
		Else
			If Not _customer_delivery_addressno.HasValue
				_Customer_Delivery_Address_Object = Nothing 
				Return
			End If
			If _Customer_Delivery_Address_Object IsNot Nothing Then
				If reload = True Then GoTo LoadIt
				If _Customer_Delivery_Address_Object Is Nothing OrElse _Customer_Delivery_Address_Object.__primarykey <> _customer_delivery_addressno Then 
					GoTo LoadIt
				End If
				Return
			End If
			LoadIt:
			If cached Then
				_Customer_Delivery_Address_Object = ddx.LoadCached(Of Global.melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
			Else
				_Customer_Delivery_Address_Object = ddx.Load(Of Global.melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
			End If
		End If
	End Sub

	Public Sub setCustomer_Delivery_Address_Object(ob As Global.melredor.Customer.Dbmasteraddress)
		Dim hasChanged As Boolean
		If isloadedCustomer_Delivery_Address_Object() Then
			If Me.Customer_Delivery_Address_Object IsNot ob Then
				hasChanged = True
			Else
				hasChanged = False
			End If
		Else
			hasChanged = True
		End If
		_Customer_Delivery_Address_Object = ob
		If ob Is Nothing
			_customer_delivery_addressno = Nothing
		Else
			If _customer_delivery_addressno.HasValue AndAlso _customer_delivery_addressno = ob.__primarykey Then 
				hasChanged = False
			Else
				_customer_delivery_addressno = Convert.ToInt32(ob.__primarykey)
				hasChanged = True
			End If
		End If
		If hasChanged Then PropertyHasChanged("customer_delivery_addressno")
	End Sub

#End Region
#Region "Generated Json Code - DO NOT EDIT"
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim fields As New Dictionary(Of String, Type)(81)
		fields("invoiceno") = GetType(Integer)
		fields("amount_cash") = GetType(Decimal)
		fields("amount_cheque") = GetType(Decimal)
		fields("amount_creditcard") = GetType(Decimal)
		fields("amount_debitcard") = GetType(Decimal)
		fields("amount_directbank") = GetType(Decimal)
		fields("amount_onaccount") = GetType(Decimal)
		fields("amount_tendered") = GetType(Decimal)
		fields("amount_voucher") = GetType(Decimal)
		fields("amount_other") = GetType(Decimal)
		fields("amount_3rdparty_finance") = GetType(Decimal)
		fields("auditno") = GetType(Nullable(Of Integer))
		fields("Audit") = GetType(Nullable(Of Integer))
		fields("bankbranchno") = GetType(String)
		fields("branchno") = GetType(Nullable(Of Integer))
		fields("Branch") = GetType(Nullable(Of Integer))
		fields("change") = GetType(Decimal)
		fields("chequeno") = GetType(String)
		fields("custno") = GetType(Nullable(Of Integer))
		fields("Cust") = GetType(Nullable(Of Integer))
		fields("customer_address") = GetType(String)
		fields("customer_name") = GetType(String)
		fields("customer_vatno") = GetType(String)
		fields("customer_email") = GetType(String)
		fields("discount_amount") = GetType(Decimal)
		fields("discount_percent") = GetType(Decimal)
		fields("due") = GetType(Decimal)
		fields("editdate") = GetType(Nullable(Of DateTime))
		fields("invoiceamt") = GetType(Decimal)
		fields("invoicedate") = GetType(Nullable(Of DateTime))
		fields("invoicetype") = GetType(String)
		fields("jobcardno") = GetType(Nullable(Of Integer))
		fields("Jobcard") = GetType(Nullable(Of Integer))
		fields("memo") = GetType(String)
		fields("note") = GetType(String)
		fields("orderno") = GetType(String)
		fields("reference") = GetType(String)
		fields("repno") = GetType(Nullable(Of Integer))
		fields("Rep") = GetType(Nullable(Of Integer))
		fields("rep2no") = GetType(Nullable(Of Integer))
		fields("Rep2") = GetType(Nullable(Of Integer))
		fields("rounding") = GetType(Decimal)
		fields("serverno") = GetType(Integer)
		fields("taxtotal") = GetType(Decimal)
		fields("tillno") = GetType(Nullable(Of Integer))
		fields("Till") = GetType(Nullable(Of Integer))
		fields("totalex") = GetType(Decimal)
		fields("totalinc") = GetType(Decimal)
		fields("transactiondate") = GetType(Nullable(Of DateTime))
		fields("useredit") = GetType(Nullable(Of Integer))
		fields("Useredit") = GetType(Nullable(Of Integer))
		fields("voucher_no") = GetType(String)
		fields("deposit_paid") = GetType(Decimal)
		fields("is_amount_not_on_account_depost") = GetType(Boolean)
		fields("deposit_on_invoice") = GetType(Decimal)
		fields("recurinvoiceno") = GetType(Nullable(Of Integer))
		fields("Recurinvoice") = GetType(Nullable(Of Integer))
		fields("amount_loyalty_points") = GetType(Decimal)
		fields("amount_loyalty_currency") = GetType(Decimal)
		fields("quoteno") = GetType(Nullable(Of Integer))
		fields("Quote") = GetType(Nullable(Of Integer))
		fields("salesorderno") = GetType(Nullable(Of Integer))
		fields("Salesorder") = GetType(Nullable(Of Integer))
		fields("customer_delivery_address") = GetType(String)
		fields("customer_code") = GetType(String)
		fields("due_vat") = GetType(Decimal)
		fields("total_discount_line") = GetType(Decimal)
		fields("total_discount_amt") = GetType(Decimal)
		fields("total_discount_perc") = GetType(Decimal)
		fields("due_date") = GetType(Nullable(Of DateTime))
		fields("pay_date") = GetType(Nullable(Of DateTime))
		fields("is_paid") = GetType(Boolean)
		fields("sent_email_date") = GetType(Nullable(Of DateTime))
		fields("directbank_bankglaccno") = GetType(Nullable(Of Integer))
		fields("Directbank_Bankglacc") = GetType(Nullable(Of Integer))
		fields("taxsystemno") = GetType(Nullable(Of Integer))
		fields("Taxsystem") = GetType(Nullable(Of Integer))
		fields("use_freehand_detail") = GetType(Boolean)
		fields("freehand_detail_description") = GetType(String)
		fields("sending_warehouseno") = GetType(Nullable(Of Integer))
		fields("Sending_Warehouse") = GetType(Nullable(Of Integer))
		fields("projectno") = GetType(Nullable(Of Integer))
		fields("Project") = GetType(Nullable(Of Integer))
		fields("copycount") = GetType(Integer)
		fields("signature_image") = GetType(Byte())
		fields("signature_data") = GetType(String)
		fields("currencyno") = GetType(Nullable(Of Integer))
		fields("Currency") = GetType(Nullable(Of Integer))
		fields("currency_roe_default") = GetType(Decimal)
		fields("inv_3rdparty_financeno") = GetType(Nullable(Of Integer))
		fields("Inv_3Rdparty_Finance") = GetType(Nullable(Of Integer))
		fields("is_stock_collected") = GetType(Boolean)
		fields("paidbyno") = GetType(Nullable(Of Integer))
		fields("Paidby") = GetType(Nullable(Of Integer))
		fields("customer_delivery_trackingno") = GetType(String)
		fields("unique_id") = GetType(String)
		fields("customer_number") = GetType(String)
		fields("customer_billing_addressno") = GetType(Nullable(Of Integer))
		fields("Customer_Billing_Address") = GetType(Nullable(Of Integer))
		fields("customer_delivery_addressno") = GetType(Nullable(Of Integer))
		fields("Customer_Delivery_Address_Object") = GetType(Nullable(Of Integer))
		Return fields
	End Function

	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

#End Region
End Class
End Namespace
