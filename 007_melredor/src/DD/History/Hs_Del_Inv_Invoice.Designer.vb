Imports System.Runtime.Serialization

Namespace DD.History
<Serializable()> _
<DataContract()> _
    Partial Public Class Hs_Del_Inv_Invoice
        Inherits DDbase

#Region " Methods "

        <DebuggerNonUserCode()> _
        Public Sub New()

        End Sub

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(82)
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
            fields("auditno") = GetType(Integer)
            fields("bankbranchno") = GetType(String)
            fields("branchno") = GetType(Integer)
            fields("change") = GetType(Decimal)
            fields("chequeno") = GetType(String)
            fields("custno") = GetType(Integer)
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
            fields("jobcardno") = GetType(Integer)
            fields("memo") = GetType(String)
            fields("note") = GetType(String)
            fields("orderno") = GetType(String)
            fields("reference") = GetType(String)
            fields("repno") = GetType(Integer)
            fields("rep2no") = GetType(Integer)
            fields("rounding") = GetType(Decimal)
            fields("serverno") = GetType(Integer)
            fields("taxtotal") = GetType(Decimal)
            fields("tillno") = GetType(Integer)
            fields("totalex") = GetType(Decimal)
            fields("totalinc") = GetType(Decimal)
            fields("transactiondate") = GetType(Nullable(Of DateTime))
            fields("useredit") = GetType(Integer)
            fields("voucher_no") = GetType(String)
            fields("deposit_paid") = GetType(Decimal)
            fields("is_amount_not_on_account_depost") = GetType(Boolean)
            fields("deposit_on_invoice") = GetType(Decimal)
            fields("recurinvoiceno") = GetType(Integer)
            fields("amount_loyalty_points") = GetType(Decimal)
            fields("amount_loyalty_currency") = GetType(Decimal)
            fields("quoteno") = GetType(Integer)
            fields("salesorderno") = GetType(Integer)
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
            fields("directbank_bankglaccno") = GetType(Integer)
            fields("taxsystemno") = GetType(Integer)
            fields("use_freehand_detail") = GetType(Boolean)
            fields("freehand_detail_description") = GetType(String)
            fields("sending_warehouseno") = GetType(Integer)
            fields("projectno") = GetType(Integer)
            fields("copycount") = GetType(Integer)
            fields("signature_image") = GetType(Byte())
            fields("signature_data") = GetType(String)
            fields("currencyno") = GetType(Integer)
            fields("currency_roe_default") = GetType(Decimal)
            fields("inv_3rdparty_financeno") = GetType(Integer)
            fields("is_stock_collected") = GetType(Boolean)
            fields("paidbyno") = GetType(Integer)
            fields("customer_delivery_trackingno") = GetType(String)
            fields("unique_id") = GetType(String)
            fields("customer_number") = GetType(String)
            fields("customer_billing_addressno") = GetType(Integer)
            fields("customer_delivery_addressno") = GetType(Integer)
            fields("c_modified") = GetType(Nullable(Of DateTime))
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing
            If dict.TryGetValue("invoiceno", val) Then
                If val Is DBNull.Value Then
                    _invoiceno = 0
                Else
                    _invoiceno = CInt(val)
                End If
            End If
            If dict.TryGetValue("amount_cash", val) Then
                If val Is DBNull.Value Then
                    _amount_cash = Nothing
                Else
                    _amount_cash = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_cheque", val) Then
                If val Is DBNull.Value Then
                    _amount_cheque = Nothing
                Else
                    _amount_cheque = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_creditcard", val) Then
                If val Is DBNull.Value Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_debitcard", val) Then
                If val Is DBNull.Value Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_directbank", val) Then
                If val Is DBNull.Value Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_onaccount", val) Then
                If val Is DBNull.Value Then
                    _amount_onaccount = Nothing
                Else
                    _amount_onaccount = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_tendered", val) Then
                If val Is DBNull.Value Then
                    _amount_tendered = Nothing
                Else
                    _amount_tendered = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_voucher", val) Then
                If val Is DBNull.Value Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_other", val) Then
                If val Is DBNull.Value Then
                    _amount_other = Nothing
                Else
                    _amount_other = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_3rdparty_finance", val) Then
                If val Is DBNull.Value Then
                    _amount_3rdparty_finance = Nothing
                Else
                    _amount_3rdparty_finance = CDec(val)
                End If
            End If
            If dict.TryGetValue("auditno", val) Then
                If val Is DBNull.Value Then
                    _auditno = 0
                Else
                    _auditno = CInt(val)
                End If
            End If
            If dict.TryGetValue("bankbranchno", val) Then
                If val Is DBNull.Value Then
                    _bankbranchno = Nothing
                Else
                    _bankbranchno = CStr(val)
                End If
            End If
            If dict.TryGetValue("branchno", val) Then
                If val Is DBNull.Value Then
                    _branchno = 0
                Else
                    _branchno = CInt(val)
                End If
            End If
            If dict.TryGetValue("change", val) Then
                If val Is DBNull.Value Then
                    _change = Nothing
                Else
                    _change = CDec(val)
                End If
            End If
            If dict.TryGetValue("chequeno", val) Then
                If val Is DBNull.Value Then
                    _chequeno = Nothing
                Else
                    _chequeno = CStr(val)
                End If
            End If
            If dict.TryGetValue("custno", val) Then
                If val Is DBNull.Value Then
                    _custno = 0
                Else
                    _custno = CInt(val)
                End If
            End If
            If dict.TryGetValue("customer_address", val) Then
                If val Is DBNull.Value Then
                    _customer_address = Nothing
                Else
                    _customer_address = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_name", val) Then
                If val Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_vatno", val) Then
                If val Is DBNull.Value Then
                    _customer_vatno = Nothing
                Else
                    _customer_vatno = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_email", val) Then
                If val Is DBNull.Value Then
                    _customer_email = Nothing
                Else
                    _customer_email = CStr(val)
                End If
            End If
            If dict.TryGetValue("discount_amount", val) Then
                If val Is DBNull.Value Then
                    _discount_amount = Nothing
                Else
                    _discount_amount = CDec(val)
                End If
            End If
            If dict.TryGetValue("discount_percent", val) Then
                If val Is DBNull.Value Then
                    _discount_percent = Nothing
                Else
                    _discount_percent = CDec(val)
                End If
            End If
            If dict.TryGetValue("due", val) Then
                If val Is DBNull.Value Then
                    _due = Nothing
                Else
                    _due = CDec(val)
                End If
            End If
            If dict.TryGetValue("editdate", val) Then
                If val Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    Me._editdate = CType(val, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("invoiceamt", val) Then
                If val Is DBNull.Value Then
                    _invoiceamt = Nothing
                Else
                    _invoiceamt = CDec(val)
                End If
            End If
            If dict.TryGetValue("invoicedate", val) Then
                If val Is DBNull.Value Then
                    _invoicedate = Nothing
                Else
                    Me._invoicedate = CType(val, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("invoicetype", val) Then
                If val Is DBNull.Value Then
                    _invoicetype = Nothing
                Else
                    _invoicetype = CStr(val)
                End If
            End If
            If dict.TryGetValue("jobcardno", val) Then
                If val Is DBNull.Value Then
                    _jobcardno = 0
                Else
                    _jobcardno = CInt(val)
                End If
            End If
            If dict.TryGetValue("memo", val) Then
                If val Is DBNull.Value Then
                    _memo = Nothing
                Else
                    _memo = CStr(val)
                End If
            End If
            If dict.TryGetValue("note", val) Then
                If val Is DBNull.Value Then
                    _note = Nothing
                Else
                    _note = CStr(val)
                End If
            End If
            If dict.TryGetValue("orderno", val) Then
                If val Is DBNull.Value Then
                    _orderno = Nothing
                Else
                    _orderno = CStr(val)
                End If
            End If
            If dict.TryGetValue("reference", val) Then
                If val Is DBNull.Value Then
                    _reference = Nothing
                Else
                    _reference = CStr(val)
                End If
            End If
            If dict.TryGetValue("repno", val) Then
                If val Is DBNull.Value Then
                    _repno = 0
                Else
                    _repno = CInt(val)
                End If
            End If
            If dict.TryGetValue("rep2no", val) Then
                If val Is DBNull.Value Then
                    _rep2no = 0
                Else
                    _rep2no = CInt(val)
                End If
            End If
            If dict.TryGetValue("rounding", val) Then
                If val Is DBNull.Value Then
                    _rounding = Nothing
                Else
                    _rounding = CDec(val)
                End If
            End If
            If dict.TryGetValue("serverno", val) Then
                If val Is DBNull.Value Then
                    _serverno = 0
                Else
                    _serverno = CInt(val)
                End If
            End If
            If dict.TryGetValue("taxtotal", val) Then
                If val Is DBNull.Value Then
                    _taxtotal = Nothing
                Else
                    _taxtotal = CDec(val)
                End If
            End If
            If dict.TryGetValue("tillno", val) Then
                If val Is DBNull.Value Then
                    _tillno = 0
                Else
                    _tillno = CInt(val)
                End If
            End If
            If dict.TryGetValue("totalex", val) Then
                If val Is DBNull.Value Then
                    _totalex = Nothing
                Else
                    _totalex = CDec(val)
                End If
            End If
            If dict.TryGetValue("totalinc", val) Then
                If val Is DBNull.Value Then
                    _totalinc = Nothing
                Else
                    _totalinc = CDec(val)
                End If
            End If
            If dict.TryGetValue("transactiondate", val) Then
                If val Is DBNull.Value Then
                    _transactiondate = Nothing
                Else
                    Me._transactiondate = CType(val, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("useredit", val) Then
                If val Is DBNull.Value Then
                    _useredit = 0
                Else
                    _useredit = CInt(val)
                End If
            End If
            If dict.TryGetValue("voucher_no", val) Then
                If val Is DBNull.Value Then
                    _voucher_no = Nothing
                Else
                    _voucher_no = CStr(val)
                End If
            End If
            If dict.TryGetValue("deposit_paid", val) Then
                If val Is DBNull.Value Then
                    _deposit_paid = Nothing
                Else
                    _deposit_paid = CDec(val)
                End If
            End If
            If dict.TryGetValue("is_amount_not_on_account_depost", val) Then
                If val Is DBNull.Value Then
                    _is_amount_not_on_account_depost = False
                Else
                    _is_amount_not_on_account_depost = CBool(val)
                End If
            End If
            If dict.TryGetValue("deposit_on_invoice", val) Then
                If val Is DBNull.Value Then
                    _deposit_on_invoice = Nothing
                Else
                    _deposit_on_invoice = CDec(val)
                End If
            End If
            If dict.TryGetValue("recurinvoiceno", val) Then
                If val Is DBNull.Value Then
                    _recurinvoiceno = 0
                Else
                    _recurinvoiceno = CInt(val)
                End If
            End If
            If dict.TryGetValue("amount_loyalty_points", val) Then
                If val Is DBNull.Value Then
                    _amount_loyalty_points = Nothing
                Else
                    _amount_loyalty_points = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_loyalty_currency", val) Then
                If val Is DBNull.Value Then
                    _amount_loyalty_currency = Nothing
                Else
                    _amount_loyalty_currency = CDec(val)
                End If
            End If
            If dict.TryGetValue("quoteno", val) Then
                If val Is DBNull.Value Then
                    _quoteno = 0
                Else
                    _quoteno = CInt(val)
                End If
            End If
            If dict.TryGetValue("salesorderno", val) Then
                If val Is DBNull.Value Then
                    _salesorderno = 0
                Else
                    _salesorderno = CInt(val)
                End If
            End If
            If dict.TryGetValue("customer_delivery_address", val) Then
                If val Is DBNull.Value Then
                    _customer_delivery_address = Nothing
                Else
                    _customer_delivery_address = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_code", val) Then
                If val Is DBNull.Value Then
                    _customer_code = Nothing
                Else
                    _customer_code = CStr(val)
                End If
            End If
            If dict.TryGetValue("due_vat", val) Then
                If val Is DBNull.Value Then
                    _due_vat = Nothing
                Else
                    _due_vat = CDec(val)
                End If
            End If
            If dict.TryGetValue("total_discount_line", val) Then
                If val Is DBNull.Value Then
                    _total_discount_line = Nothing
                Else
                    _total_discount_line = CDec(val)
                End If
            End If
            If dict.TryGetValue("total_discount_amt", val) Then
                If val Is DBNull.Value Then
                    _total_discount_amt = Nothing
                Else
                    _total_discount_amt = CDec(val)
                End If
            End If
            If dict.TryGetValue("total_discount_perc", val) Then
                If val Is DBNull.Value Then
                    _total_discount_perc = Nothing
                Else
                    _total_discount_perc = CDec(val)
                End If
            End If
            If dict.TryGetValue("due_date", val) Then
                If val Is DBNull.Value Then
                    _due_date = Nothing
                Else
                    Me._due_date = CType(val, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("pay_date", val) Then
                If val Is DBNull.Value Then
                    _pay_date = Nothing
                Else
                    Me._pay_date = CType(val, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("is_paid", val) Then
                If val Is DBNull.Value Then
                    _is_paid = False
                Else
                    _is_paid = CBool(val)
                End If
            End If
            If dict.TryGetValue("sent_email_date", val) Then
                If val Is DBNull.Value Then
                    _sent_email_date = Nothing
                Else
                    Me._sent_email_date = CType(val, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("directbank_bankglaccno", val) Then
                If val Is DBNull.Value Then
                    _directbank_bankglaccno = 0
                Else
                    _directbank_bankglaccno = CInt(val)
                End If
            End If
            If dict.TryGetValue("taxsystemno", val) Then
                If val Is DBNull.Value Then
                    _taxsystemno = 0
                Else
                    _taxsystemno = CInt(val)
                End If
            End If
            If dict.TryGetValue("use_freehand_detail", val) Then
                If val Is DBNull.Value Then
                    _use_freehand_detail = False
                Else
                    _use_freehand_detail = CBool(val)
                End If
            End If
            If dict.TryGetValue("freehand_detail_description", val) Then
                If val Is DBNull.Value Then
                    _freehand_detail_description = Nothing
                Else
                    _freehand_detail_description = CStr(val)
                End If
            End If
            If dict.TryGetValue("sending_warehouseno", val) Then
                If val Is DBNull.Value Then
                    _sending_warehouseno = 0
                Else
                    _sending_warehouseno = CInt(val)
                End If
            End If
            If dict.TryGetValue("projectno", val) Then
                If val Is DBNull.Value Then
                    _projectno = 0
                Else
                    _projectno = CInt(val)
                End If
            End If
            If dict.TryGetValue("copycount", val) Then
                If val Is DBNull.Value Then
                    _copycount = 0
                Else
                    _copycount = CInt(val)
                End If
            End If
            If dict.TryGetValue("signature_image", val) Then
                If val Is DBNull.Value Then
                    _signature_image = Nothing
                Else
                    _signature_image = DirectCast(val, Byte())
                End If
            End If
            If dict.TryGetValue("signature_data", val) Then
                If val Is DBNull.Value Then
                    _signature_data = Nothing
                Else
                    _signature_data = CStr(val)
                End If
            End If
            If dict.TryGetValue("currencyno", val) Then
                If val Is DBNull.Value Then
                    _currencyno = 0
                Else
                    _currencyno = CInt(val)
                End If
            End If
            If dict.TryGetValue("currency_roe_default", val) Then
                If val Is DBNull.Value Then
                    _currency_roe_default = Nothing
                Else
                    _currency_roe_default = CDec(val)
                End If
            End If
            If dict.TryGetValue("inv_3rdparty_financeno", val) Then
                If val Is DBNull.Value Then
                    _inv_3rdparty_financeno = 0
                Else
                    _inv_3rdparty_financeno = CInt(val)
                End If
            End If
            If dict.TryGetValue("is_stock_collected", val) Then
                If val Is DBNull.Value Then
                    _is_stock_collected = False
                Else
                    _is_stock_collected = CBool(val)
                End If
            End If
            If dict.TryGetValue("paidbyno", val) Then
                If val Is DBNull.Value Then
                    _paidbyno = 0
                Else
                    _paidbyno = CInt(val)
                End If
            End If
            If dict.TryGetValue("customer_delivery_trackingno", val) Then
                If val Is DBNull.Value Then
                    _customer_delivery_trackingno = Nothing
                Else
                    _customer_delivery_trackingno = CStr(val)
                End If
            End If
            If dict.TryGetValue("unique_id", val) Then
                If val Is DBNull.Value Then
                    _unique_id = Nothing
                Else
                    _unique_id = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_number", val) Then
                If val Is DBNull.Value Then
                    _customer_number = Nothing
                Else
                    _customer_number = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_billing_addressno", val) Then
                If val Is DBNull.Value Then
                    _customer_billing_addressno = 0
                Else
                    _customer_billing_addressno = CInt(val)
                End If
            End If
            If dict.TryGetValue("customer_delivery_addressno", val) Then
                If val Is DBNull.Value Then
                    _customer_delivery_addressno = 0
                Else
                    _customer_delivery_addressno = CInt(val)
                End If
            End If
            If dict.TryGetValue("c_modified", val) Then
                If val Is DBNull.Value Then
                    _c_modified = Nothing
                Else
                    Me._c_modified = CType(val, Nullable(Of DateTime))
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(82)
            dict("invoiceno") = _invoiceno
            dict("amount_cash") = _amount_cash
            dict("amount_cheque") = _amount_cheque
            dict("amount_creditcard") = _amount_creditcard
            dict("amount_debitcard") = _amount_debitcard
            dict("amount_directbank") = _amount_directbank
            dict("amount_onaccount") = _amount_onaccount
            dict("amount_tendered") = _amount_tendered
            dict("amount_voucher") = _amount_voucher
            dict("amount_other") = _amount_other
            dict("amount_3rdparty_finance") = _amount_3rdparty_finance
            dict("auditno") = _auditno
            dict("bankbranchno") = _bankbranchno
            dict("branchno") = _branchno
            dict("change") = _change
            dict("chequeno") = _chequeno
            dict("custno") = _custno
            dict("customer_address") = _customer_address
            dict("customer_name") = _customer_name
            dict("customer_vatno") = _customer_vatno
            dict("customer_email") = _customer_email
            dict("discount_amount") = _discount_amount
            dict("discount_percent") = _discount_percent
            dict("due") = _due
            dict("editdate") = _editdate
            dict("invoiceamt") = _invoiceamt
            dict("invoicedate") = _invoicedate
            dict("invoicetype") = _invoicetype
            dict("jobcardno") = _jobcardno
            dict("memo") = _memo
            dict("note") = _note
            dict("orderno") = _orderno
            dict("reference") = _reference
            dict("repno") = _repno
            dict("rep2no") = _rep2no
            dict("rounding") = _rounding
            dict("serverno") = _serverno
            dict("taxtotal") = _taxtotal
            dict("tillno") = _tillno
            dict("totalex") = _totalex
            dict("totalinc") = _totalinc
            dict("transactiondate") = _transactiondate
            dict("useredit") = _useredit
            dict("voucher_no") = _voucher_no
            dict("deposit_paid") = _deposit_paid
            dict("is_amount_not_on_account_depost") = _is_amount_not_on_account_depost
            dict("deposit_on_invoice") = _deposit_on_invoice
            dict("recurinvoiceno") = _recurinvoiceno
            dict("amount_loyalty_points") = _amount_loyalty_points
            dict("amount_loyalty_currency") = _amount_loyalty_currency
            dict("quoteno") = _quoteno
            dict("salesorderno") = _salesorderno
            dict("customer_delivery_address") = _customer_delivery_address
            dict("customer_code") = _customer_code
            dict("due_vat") = _due_vat
            dict("total_discount_line") = _total_discount_line
            dict("total_discount_amt") = _total_discount_amt
            dict("total_discount_perc") = _total_discount_perc
            dict("due_date") = _due_date
            dict("pay_date") = _pay_date
            dict("is_paid") = _is_paid
            dict("sent_email_date") = _sent_email_date
            dict("directbank_bankglaccno") = _directbank_bankglaccno
            dict("taxsystemno") = _taxsystemno
            dict("use_freehand_detail") = _use_freehand_detail
            dict("freehand_detail_description") = _freehand_detail_description
            dict("sending_warehouseno") = _sending_warehouseno
            dict("projectno") = _projectno
            dict("copycount") = _copycount
            dict("signature_image") = _signature_image
            dict("signature_data") = _signature_data
            dict("currencyno") = _currencyno
            dict("currency_roe_default") = _currency_roe_default
            dict("inv_3rdparty_financeno") = _inv_3rdparty_financeno
            dict("is_stock_collected") = _is_stock_collected
            dict("paidbyno") = _paidbyno
            dict("customer_delivery_trackingno") = _customer_delivery_trackingno
            dict("unique_id") = _unique_id
            dict("customer_number") = _customer_number
            dict("customer_billing_addressno") = _customer_billing_addressno
            dict("customer_delivery_addressno") = _customer_delivery_addressno
            dict("c_modified") = _c_modified
            Return dict
        End Function

        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("invoiceno", idx) Then
                If reader.IsDBNull(idx) Then
                    _invoiceno = 0
                Else
                    _invoiceno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("amount_cash", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_cash = Nothing
                Else
                    _amount_cash = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_cheque", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_cheque = Nothing
                Else
                    _amount_cheque = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_creditcard", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_debitcard", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_directbank", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_onaccount", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_onaccount = Nothing
                Else
                    _amount_onaccount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_tendered", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_tendered = Nothing
                Else
                    _amount_tendered = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_voucher", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_other", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_other = Nothing
                Else
                    _amount_other = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_3rdparty_finance", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_3rdparty_finance = Nothing
                Else
                    _amount_3rdparty_finance = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("auditno", idx) Then
                If reader.IsDBNull(idx) Then
                    _auditno = 0
                Else
                    _auditno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("bankbranchno", idx) Then
                If reader.IsDBNull(idx) Then
                    _bankbranchno = Nothing
                Else
                    _bankbranchno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("branchno", idx) Then
                If reader.IsDBNull(idx) Then
                    _branchno = 0
                Else
                    _branchno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("change", idx) Then
                If reader.IsDBNull(idx) Then
                    _change = Nothing
                Else
                    _change = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("chequeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _chequeno = Nothing
                Else
                    _chequeno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("custno", idx) Then
                If reader.IsDBNull(idx) Then
                    _custno = 0
                Else
                    _custno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("customer_address", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_address = Nothing
                Else
                    _customer_address = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("customer_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_name = Nothing
                Else
                    _customer_name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("customer_vatno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_vatno = Nothing
                Else
                    _customer_vatno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("customer_email", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_email = Nothing
                Else
                    _customer_email = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("discount_amount", idx) Then
                If reader.IsDBNull(idx) Then
                    _discount_amount = Nothing
                Else
                    _discount_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("discount_percent", idx) Then
                If reader.IsDBNull(idx) Then
                    _discount_percent = Nothing
                Else
                    _discount_percent = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("due", idx) Then
                If reader.IsDBNull(idx) Then
                    _due = Nothing
                Else
                    _due = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("editdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _editdate = Nothing
                Else
                    _editdate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("invoiceamt", idx) Then
                If reader.IsDBNull(idx) Then
                    _invoiceamt = Nothing
                Else
                    _invoiceamt = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("invoicedate", idx) Then
                If reader.IsDBNull(idx) Then
                    _invoicedate = Nothing
                Else
                    _invoicedate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("invoicetype", idx) Then
                If reader.IsDBNull(idx) Then
                    _invoicetype = Nothing
                Else
                    _invoicetype = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("jobcardno", idx) Then
                If reader.IsDBNull(idx) Then
                    _jobcardno = 0
                Else
                    _jobcardno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("memo", idx) Then
                If reader.IsDBNull(idx) Then
                    _memo = Nothing
                Else
                    _memo = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("note", idx) Then
                If reader.IsDBNull(idx) Then
                    _note = Nothing
                Else
                    _note = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("orderno", idx) Then
                If reader.IsDBNull(idx) Then
                    _orderno = Nothing
                Else
                    _orderno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("reference", idx) Then
                If reader.IsDBNull(idx) Then
                    _reference = Nothing
                Else
                    _reference = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("repno", idx) Then
                If reader.IsDBNull(idx) Then
                    _repno = 0
                Else
                    _repno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("rep2no", idx) Then
                If reader.IsDBNull(idx) Then
                    _rep2no = 0
                Else
                    _rep2no = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("rounding", idx) Then
                If reader.IsDBNull(idx) Then
                    _rounding = Nothing
                Else
                    _rounding = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("serverno", idx) Then
                If reader.IsDBNull(idx) Then
                    _serverno = 0
                Else
                    _serverno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("taxtotal", idx) Then
                If reader.IsDBNull(idx) Then
                    _taxtotal = Nothing
                Else
                    _taxtotal = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("tillno", idx) Then
                If reader.IsDBNull(idx) Then
                    _tillno = 0
                Else
                    _tillno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("totalex", idx) Then
                If reader.IsDBNull(idx) Then
                    _totalex = Nothing
                Else
                    _totalex = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("totalinc", idx) Then
                If reader.IsDBNull(idx) Then
                    _totalinc = Nothing
                Else
                    _totalinc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("transactiondate", idx) Then
                If reader.IsDBNull(idx) Then
                    _transactiondate = Nothing
                Else
                    _transactiondate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("useredit", idx) Then
                If reader.IsDBNull(idx) Then
                    _useredit = 0
                Else
                    _useredit = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("voucher_no", idx) Then
                If reader.IsDBNull(idx) Then
                    _voucher_no = Nothing
                Else
                    _voucher_no = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("deposit_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    _deposit_paid = Nothing
                Else
                    _deposit_paid = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("is_amount_not_on_account_depost", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_amount_not_on_account_depost = False
                Else
                    _is_amount_not_on_account_depost = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("deposit_on_invoice", idx) Then
                If reader.IsDBNull(idx) Then
                    _deposit_on_invoice = Nothing
                Else
                    _deposit_on_invoice = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("recurinvoiceno", idx) Then
                If reader.IsDBNull(idx) Then
                    _recurinvoiceno = 0
                Else
                    _recurinvoiceno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("amount_loyalty_points", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_loyalty_points = Nothing
                Else
                    _amount_loyalty_points = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_loyalty_currency", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_loyalty_currency = Nothing
                Else
                    _amount_loyalty_currency = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("quoteno", idx) Then
                If reader.IsDBNull(idx) Then
                    _quoteno = 0
                Else
                    _quoteno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("salesorderno", idx) Then
                If reader.IsDBNull(idx) Then
                    _salesorderno = 0
                Else
                    _salesorderno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("customer_delivery_address", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_delivery_address = Nothing
                Else
                    _customer_delivery_address = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("customer_code", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_code = Nothing
                Else
                    _customer_code = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("due_vat", idx) Then
                If reader.IsDBNull(idx) Then
                    _due_vat = Nothing
                Else
                    _due_vat = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("total_discount_line", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_discount_line = Nothing
                Else
                    _total_discount_line = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("total_discount_amt", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_discount_amt = Nothing
                Else
                    _total_discount_amt = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("total_discount_perc", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_discount_perc = Nothing
                Else
                    _total_discount_perc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("due_date", idx) Then
                If reader.IsDBNull(idx) Then
                    _due_date = Nothing
                Else
                    _due_date = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("pay_date", idx) Then
                If reader.IsDBNull(idx) Then
                    _pay_date = Nothing
                Else
                    _pay_date = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("is_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_paid = False
                Else
                    _is_paid = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("sent_email_date", idx) Then
                If reader.IsDBNull(idx) Then
                    _sent_email_date = Nothing
                Else
                    _sent_email_date = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("directbank_bankglaccno", idx) Then
                If reader.IsDBNull(idx) Then
                    _directbank_bankglaccno = 0
                Else
                    _directbank_bankglaccno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("taxsystemno", idx) Then
                If reader.IsDBNull(idx) Then
                    _taxsystemno = 0
                Else
                    _taxsystemno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("use_freehand_detail", idx) Then
                If reader.IsDBNull(idx) Then
                    _use_freehand_detail = False
                Else
                    _use_freehand_detail = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("freehand_detail_description", idx) Then
                If reader.IsDBNull(idx) Then
                    _freehand_detail_description = Nothing
                Else
                    _freehand_detail_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("sending_warehouseno", idx) Then
                If reader.IsDBNull(idx) Then
                    _sending_warehouseno = 0
                Else
                    _sending_warehouseno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("projectno", idx) Then
                If reader.IsDBNull(idx) Then
                    _projectno = 0
                Else
                    _projectno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("copycount", idx) Then
                If reader.IsDBNull(idx) Then
                    _copycount = 0
                Else
                    _copycount = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("signature_image", idx) Then
                If reader.IsDBNull(idx) Then
                    _signature_image = Nothing
                Else
                    _signature_image = DirectCast(reader.GetValue(idx), Byte())
                End If
            End If
            If colidx.TryGetValue("signature_data", idx) Then
                If reader.IsDBNull(idx) Then
                    _signature_data = Nothing
                Else
                    _signature_data = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("currencyno", idx) Then
                If reader.IsDBNull(idx) Then
                    _currencyno = 0
                Else
                    _currencyno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("currency_roe_default", idx) Then
                If reader.IsDBNull(idx) Then
                    _currency_roe_default = Nothing
                Else
                    _currency_roe_default = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("inv_3rdparty_financeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _inv_3rdparty_financeno = 0
                Else
                    _inv_3rdparty_financeno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("is_stock_collected", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_stock_collected = False
                Else
                    _is_stock_collected = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("paidbyno", idx) Then
                If reader.IsDBNull(idx) Then
                    _paidbyno = 0
                Else
                    _paidbyno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("customer_delivery_trackingno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_delivery_trackingno = Nothing
                Else
                    _customer_delivery_trackingno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("unique_id", idx) Then
                If reader.IsDBNull(idx) Then
                    _unique_id = Nothing
                Else
                    _unique_id = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("customer_number", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_number = Nothing
                Else
                    _customer_number = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("customer_billing_addressno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_billing_addressno = 0
                Else
                    _customer_billing_addressno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("customer_delivery_addressno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_delivery_addressno = 0
                Else
                    _customer_delivery_addressno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("c_modified", idx) Then
                If reader.IsDBNull(idx) Then
                    _c_modified = Nothing
                Else
                    _c_modified = reader.GetDateTime(idx)
                End If
            End If
        End Sub

#End Region

#Region " Properties "
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "HS_DEL_INV_INVOICE"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return Me.invoiceno
            End Get
            Set(ByVal value As Object)
                Me.invoiceno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "invoiceno"
            End Get
        End Property

        Public ReadOnly Property invoiceno_NiceID() As String
            Get
                Return invoiceno.ToString
            End Get
        End Property

        <DataMember()> _
        Public Overridable Property invoiceno() As Integer
            Get
                Return _invoiceno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("invoiceno", value)
                If _invoiceno <> value Then
                    changed = True
                End If
                If changed Then
                    _invoiceno = value
                    PropertyHasChanged("invoiceno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_cash() As Decimal
            Get
                Return _amount_cash
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_cash", value)
                If _amount_cash <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_cash = value
                    PropertyHasChanged("amount_cash")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_cheque() As Decimal
            Get
                Return _amount_cheque
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_cheque", value)
                If _amount_cheque <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_cheque = value
                    PropertyHasChanged("amount_cheque")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_creditcard() As Decimal
            Get
                Return _amount_creditcard
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_creditcard", value)
                If _amount_creditcard <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_creditcard = value
                    PropertyHasChanged("amount_creditcard")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_debitcard() As Decimal
            Get
                Return _amount_debitcard
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_debitcard", value)
                If _amount_debitcard <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_debitcard = value
                    PropertyHasChanged("amount_debitcard")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_directbank() As Decimal
            Get
                Return _amount_directbank
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_directbank", value)
                If _amount_directbank <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_directbank = value
                    PropertyHasChanged("amount_directbank")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_onaccount() As Decimal
            Get
                Return _amount_onaccount
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_onaccount", value)
                If _amount_onaccount <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_onaccount = value
                    PropertyHasChanged("amount_onaccount")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_tendered() As Decimal
            Get
                Return _amount_tendered
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_tendered", value)
                If _amount_tendered <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_tendered = value
                    PropertyHasChanged("amount_tendered")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_voucher() As Decimal
            Get
                Return _amount_voucher
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_voucher", value)
                If _amount_voucher <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_voucher = value
                    PropertyHasChanged("amount_voucher")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_other() As Decimal
            Get
                Return _amount_other
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_other", value)
                If _amount_other <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_other = value
                    PropertyHasChanged("amount_other")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_3rdparty_finance() As Decimal
            Get
                Return _amount_3rdparty_finance
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_3rdparty_finance", value)
                If _amount_3rdparty_finance <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_3rdparty_finance = value
                    PropertyHasChanged("amount_3rdparty_finance")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property auditno() As Integer
            Get
                Return _auditno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("auditno", value)
                If _auditno <> value Then
                    changed = True
                End If
                If changed Then
                    _auditno = value
                    PropertyHasChanged("auditno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property bankbranchno() As String
            Get
                Return _bankbranchno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("bankbranchno", value)
                If value Is Nothing Then
                    If _bankbranchno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_bankbranchno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _bankbranchno = value
                    PropertyHasChanged("bankbranchno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property branchno() As Integer
            Get
                Return _branchno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("branchno", value)
                If _branchno <> value Then
                    changed = True
                End If
                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property change() As Decimal
            Get
                Return _change
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("change", value)
                If _change <> value Then
                    changed = True
                End If
                If changed Then
                    _change = value
                    PropertyHasChanged("change")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property chequeno() As String
            Get
                Return _chequeno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("chequeno", value)
                If value Is Nothing Then
                    If _chequeno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_chequeno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _chequeno = value
                    PropertyHasChanged("chequeno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property custno() As Integer
            Get
                Return _custno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("custno", value)
                If _custno <> value Then
                    changed = True
                End If
                If changed Then
                    _custno = value
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_address() As String
            Get
                Return _customer_address
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_address", value)
                If value Is Nothing Then
                    If _customer_address IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_address) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_address = value
                    PropertyHasChanged("customer_address")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_name() As String
            Get
                Return _customer_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_name", value)
                If value Is Nothing Then
                    If _customer_name IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_name) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_name = value
                    PropertyHasChanged("customer_name")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_vatno() As String
            Get
                Return _customer_vatno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_vatno", value)
                If value Is Nothing Then
                    If _customer_vatno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_vatno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_vatno = value
                    PropertyHasChanged("customer_vatno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_email() As String
            Get
                Return _customer_email
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_email", value)
                If value Is Nothing Then
                    If _customer_email IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_email) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_email = value
                    PropertyHasChanged("customer_email")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property discount_amount() As Decimal
            Get
                Return _discount_amount
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("discount_amount", value)
                If _discount_amount <> value Then
                    changed = True
                End If
                If changed Then
                    _discount_amount = value
                    PropertyHasChanged("discount_amount")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property discount_percent() As Decimal
            Get
                Return _discount_percent
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("discount_percent", value)
                If _discount_percent <> value Then
                    changed = True
                End If
                If changed Then
                    _discount_percent = value
                    PropertyHasChanged("discount_percent")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property due() As Decimal
            Get
                Return _due
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("due", value)
                If _due <> value Then
                    changed = True
                End If
                If changed Then
                    _due = value
                    PropertyHasChanged("due")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property editdate() As Nullable(Of DateTime)
            Get
                Return _editdate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("editdate", value)
                If value Is Nothing Then
                    If _editdate IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_editdate) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property invoiceamt() As Decimal
            Get
                Return _invoiceamt
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("invoiceamt", value)
                If _invoiceamt <> value Then
                    changed = True
                End If
                If changed Then
                    _invoiceamt = value
                    PropertyHasChanged("invoiceamt")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property invoicedate() As Nullable(Of DateTime)
            Get
                Return _invoicedate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("invoicedate", value)
                If value Is Nothing Then
                    If _invoicedate IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_invoicedate) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _invoicedate = value
                    PropertyHasChanged("invoicedate")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property invoicetype() As String
            Get
                Return _invoicetype
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("invoicetype", value)
                If value Is Nothing Then
                    If _invoicetype IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_invoicetype) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _invoicetype = value
                    PropertyHasChanged("invoicetype")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property jobcardno() As Integer
            Get
                Return _jobcardno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("jobcardno", value)
                If _jobcardno <> value Then
                    changed = True
                End If
                If changed Then
                    _jobcardno = value
                    PropertyHasChanged("jobcardno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property memo() As String
            Get
                Return _memo
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                value = PropertyModify("memo", value)
                If value Is Nothing Then
                    If _memo IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_memo) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _memo = value
                    PropertyHasChanged("memo")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property note() As String
            Get
                Return _note
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("note", value)
                If value Is Nothing Then
                    If _note IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_note) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _note = value
                    PropertyHasChanged("note")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property orderno() As String
            Get
                Return _orderno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("orderno", value)
                If value Is Nothing Then
                    If _orderno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_orderno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _orderno = value
                    PropertyHasChanged("orderno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property reference() As String
            Get
                Return _reference
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("reference", value)
                If value Is Nothing Then
                    If _reference IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_reference) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _reference = value
                    PropertyHasChanged("reference")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property repno() As Integer
            Get
                Return _repno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("repno", value)
                If _repno <> value Then
                    changed = True
                End If
                If changed Then
                    _repno = value
                    PropertyHasChanged("repno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property rep2no() As Integer
            Get
                Return _rep2no
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("rep2no", value)
                If _rep2no <> value Then
                    changed = True
                End If
                If changed Then
                    _rep2no = value
                    PropertyHasChanged("rep2no")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property rounding() As Decimal
            Get
                Return _rounding
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("rounding", value)
                If _rounding <> value Then
                    changed = True
                End If
                If changed Then
                    _rounding = value
                    PropertyHasChanged("rounding")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property serverno() As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("serverno", value)
                If _serverno <> value Then
                    changed = True
                End If
                If changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property taxtotal() As Decimal
            Get
                Return _taxtotal
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("taxtotal", value)
                If _taxtotal <> value Then
                    changed = True
                End If
                If changed Then
                    _taxtotal = value
                    PropertyHasChanged("taxtotal")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property tillno() As Integer
            Get
                Return _tillno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("tillno", value)
                If _tillno <> value Then
                    changed = True
                End If
                If changed Then
                    _tillno = value
                    PropertyHasChanged("tillno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property totalex() As Decimal
            Get
                Return _totalex
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("totalex", value)
                If _totalex <> value Then
                    changed = True
                End If
                If changed Then
                    _totalex = value
                    PropertyHasChanged("totalex")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property totalinc() As Decimal
            Get
                Return _totalinc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("totalinc", value)
                If _totalinc <> value Then
                    changed = True
                End If
                If changed Then
                    _totalinc = value
                    PropertyHasChanged("totalinc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property transactiondate() As Nullable(Of DateTime)
            Get
                Return _transactiondate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("transactiondate", value)
                If value Is Nothing Then
                    If _transactiondate IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_transactiondate) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _transactiondate = value
                    PropertyHasChanged("transactiondate")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property useredit() As Integer
            Get
                Return _useredit
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("useredit", value)
                If _useredit <> value Then
                    changed = True
                End If
                If changed Then
                    _useredit = value
                    PropertyHasChanged("useredit")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property voucher_no() As String
            Get
                Return _voucher_no
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("voucher_no", value)
                If value Is Nothing Then
                    If _voucher_no IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_voucher_no) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _voucher_no = value
                    PropertyHasChanged("voucher_no")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property deposit_paid() As Decimal
            Get
                Return _deposit_paid
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("deposit_paid", value)
                If _deposit_paid <> value Then
                    changed = True
                End If
                If changed Then
                    _deposit_paid = value
                    PropertyHasChanged("deposit_paid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property is_amount_not_on_account_depost() As Boolean
            Get
                Return _is_amount_not_on_account_depost
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("is_amount_not_on_account_depost", value)
                If _is_amount_not_on_account_depost <> value Then
                    changed = True
                End If
                If changed Then
                    _is_amount_not_on_account_depost = value
                    PropertyHasChanged("is_amount_not_on_account_depost")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property deposit_on_invoice() As Decimal
            Get
                Return _deposit_on_invoice
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("deposit_on_invoice", value)
                If _deposit_on_invoice <> value Then
                    changed = True
                End If
                If changed Then
                    _deposit_on_invoice = value
                    PropertyHasChanged("deposit_on_invoice")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property recurinvoiceno() As Integer
            Get
                Return _recurinvoiceno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("recurinvoiceno", value)
                If _recurinvoiceno <> value Then
                    changed = True
                End If
                If changed Then
                    _recurinvoiceno = value
                    PropertyHasChanged("recurinvoiceno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_loyalty_points() As Decimal
            Get
                Return _amount_loyalty_points
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_loyalty_points", value)
                If _amount_loyalty_points <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_loyalty_points = value
                    PropertyHasChanged("amount_loyalty_points")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property amount_loyalty_currency() As Decimal
            Get
                Return _amount_loyalty_currency
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_loyalty_currency", value)
                If _amount_loyalty_currency <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_loyalty_currency = value
                    PropertyHasChanged("amount_loyalty_currency")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property quoteno() As Integer
            Get
                Return _quoteno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("quoteno", value)
                If _quoteno <> value Then
                    changed = True
                End If
                If changed Then
                    _quoteno = value
                    PropertyHasChanged("quoteno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property salesorderno() As Integer
            Get
                Return _salesorderno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("salesorderno", value)
                If _salesorderno <> value Then
                    changed = True
                End If
                If changed Then
                    _salesorderno = value
                    PropertyHasChanged("salesorderno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_delivery_address() As String
            Get
                Return _customer_delivery_address
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                value = PropertyModify("customer_delivery_address", value)
                If value Is Nothing Then
                    If _customer_delivery_address IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_delivery_address) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_delivery_address = value
                    PropertyHasChanged("customer_delivery_address")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_code() As String
            Get
                Return _customer_code
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_code", value)
                If value Is Nothing Then
                    If _customer_code IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_code) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_code = value
                    PropertyHasChanged("customer_code")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property due_vat() As Decimal
            Get
                Return _due_vat
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("due_vat", value)
                If _due_vat <> value Then
                    changed = True
                End If
                If changed Then
                    _due_vat = value
                    PropertyHasChanged("due_vat")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property total_discount_line() As Decimal
            Get
                Return _total_discount_line
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("total_discount_line", value)
                If _total_discount_line <> value Then
                    changed = True
                End If
                If changed Then
                    _total_discount_line = value
                    PropertyHasChanged("total_discount_line")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property total_discount_amt() As Decimal
            Get
                Return _total_discount_amt
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("total_discount_amt", value)
                If _total_discount_amt <> value Then
                    changed = True
                End If
                If changed Then
                    _total_discount_amt = value
                    PropertyHasChanged("total_discount_amt")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property total_discount_perc() As Decimal
            Get
                Return _total_discount_perc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("total_discount_perc", value)
                If _total_discount_perc <> value Then
                    changed = True
                End If
                If changed Then
                    _total_discount_perc = value
                    PropertyHasChanged("total_discount_perc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property due_date() As Nullable(Of DateTime)
            Get
                Return _due_date
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("due_date", value)
                If value Is Nothing Then
                    If _due_date IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_due_date) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _due_date = value
                    PropertyHasChanged("due_date")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pay_date() As Nullable(Of DateTime)
            Get
                Return _pay_date
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("pay_date", value)
                If value Is Nothing Then
                    If _pay_date IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_pay_date) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _pay_date = value
                    PropertyHasChanged("pay_date")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property is_paid() As Boolean
            Get
                Return _is_paid
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("is_paid", value)
                If _is_paid <> value Then
                    changed = True
                End If
                If changed Then
                    _is_paid = value
                    PropertyHasChanged("is_paid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property sent_email_date() As Nullable(Of DateTime)
            Get
                Return _sent_email_date
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("sent_email_date", value)
                If value Is Nothing Then
                    If _sent_email_date IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_sent_email_date) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _sent_email_date = value
                    PropertyHasChanged("sent_email_date")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property directbank_bankglaccno() As Integer
            Get
                Return _directbank_bankglaccno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("directbank_bankglaccno", value)
                If _directbank_bankglaccno <> value Then
                    changed = True
                End If
                If changed Then
                    _directbank_bankglaccno = value
                    PropertyHasChanged("directbank_bankglaccno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property taxsystemno() As Integer
            Get
                Return _taxsystemno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("taxsystemno", value)
                If _taxsystemno <> value Then
                    changed = True
                End If
                If changed Then
                    _taxsystemno = value
                    PropertyHasChanged("taxsystemno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property use_freehand_detail() As Boolean
            Get
                Return _use_freehand_detail
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("use_freehand_detail", value)
                If _use_freehand_detail <> value Then
                    changed = True
                End If
                If changed Then
                    _use_freehand_detail = value
                    PropertyHasChanged("use_freehand_detail")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property freehand_detail_description() As String
            Get
                Return _freehand_detail_description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                value = PropertyModify("freehand_detail_description", value)
                If value Is Nothing Then
                    If _freehand_detail_description IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_freehand_detail_description) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _freehand_detail_description = value
                    PropertyHasChanged("freehand_detail_description")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property sending_warehouseno() As Integer
            Get
                Return _sending_warehouseno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("sending_warehouseno", value)
                If _sending_warehouseno <> value Then
                    changed = True
                End If
                If changed Then
                    _sending_warehouseno = value
                    PropertyHasChanged("sending_warehouseno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property projectno() As Integer
            Get
                Return _projectno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("projectno", value)
                If _projectno <> value Then
                    changed = True
                End If
                If changed Then
                    _projectno = value
                    PropertyHasChanged("projectno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property copycount() As Integer
            Get
                Return _copycount
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("copycount", value)
                If _copycount <> value Then
                    changed = True
                End If
                If changed Then
                    _copycount = value
                    PropertyHasChanged("copycount")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property signature_image() As Byte()
            Get
                Return _signature_image
            End Get
            Set(ByVal value As Byte())
                Dim changed As Boolean = False
                value = PropertyModify("signature_image", value)
                'An array keeps the same reference even when its contents change,
                'so the value is always treated as changed
                changed = True

                If changed Then
                    _signature_image = value
                    PropertyHasChanged("signature_image")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property signature_data() As String
            Get
                Return _signature_data
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                value = PropertyModify("signature_data", value)
                If value Is Nothing Then
                    If _signature_data IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_signature_data) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _signature_data = value
                    PropertyHasChanged("signature_data")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property currencyno() As Integer
            Get
                Return _currencyno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("currencyno", value)
                If _currencyno <> value Then
                    changed = True
                End If
                If changed Then
                    _currencyno = value
                    PropertyHasChanged("currencyno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property currency_roe_default() As Decimal
            Get
                Return _currency_roe_default
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If Me._ddx IsNot Nothing AndAlso Me._ddx._loading Then
                    Else
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("currency_roe_default", value)
                If _currency_roe_default <> value Then
                    changed = True
                End If
                If changed Then
                    _currency_roe_default = value
                    PropertyHasChanged("currency_roe_default")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property inv_3rdparty_financeno() As Integer
            Get
                Return _inv_3rdparty_financeno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("inv_3rdparty_financeno", value)
                If _inv_3rdparty_financeno <> value Then
                    changed = True
                End If
                If changed Then
                    _inv_3rdparty_financeno = value
                    PropertyHasChanged("inv_3rdparty_financeno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property is_stock_collected() As Boolean
            Get
                Return _is_stock_collected
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("is_stock_collected", value)
                If _is_stock_collected <> value Then
                    changed = True
                End If
                If changed Then
                    _is_stock_collected = value
                    PropertyHasChanged("is_stock_collected")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property paidbyno() As Integer
            Get
                Return _paidbyno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("paidbyno", value)
                If _paidbyno <> value Then
                    changed = True
                End If
                If changed Then
                    _paidbyno = value
                    PropertyHasChanged("paidbyno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_delivery_trackingno() As String
            Get
                Return _customer_delivery_trackingno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_delivery_trackingno", value)
                If value Is Nothing Then
                    If _customer_delivery_trackingno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_delivery_trackingno) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_delivery_trackingno = value
                    PropertyHasChanged("customer_delivery_trackingno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property unique_id() As String
            Get
                Return _unique_id
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("unique_id", value)
                If value Is Nothing Then
                    If _unique_id IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_unique_id) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _unique_id = value
                    PropertyHasChanged("unique_id")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_number() As String
            Get
                Return _customer_number
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        changed = True
                    End If
                End If
                value = PropertyModify("customer_number", value)
                If value Is Nothing Then
                    If _customer_number IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_customer_number) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _customer_number = value
                    PropertyHasChanged("customer_number")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_billing_addressno() As Integer
            Get
                Return _customer_billing_addressno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("customer_billing_addressno", value)
                If _customer_billing_addressno <> value Then
                    changed = True
                End If
                If changed Then
                    _customer_billing_addressno = value
                    PropertyHasChanged("customer_billing_addressno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_delivery_addressno() As Integer
            Get
                Return _customer_delivery_addressno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("customer_delivery_addressno", value)
                If _customer_delivery_addressno <> value Then
                    changed = True
                End If
                If changed Then
                    _customer_delivery_addressno = value
                    PropertyHasChanged("customer_delivery_addressno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property c_modified() As Nullable(Of DateTime)
            Get
                Return _c_modified
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("c_modified", value)
                If value Is Nothing Then
                    If _c_modified IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_c_modified) Then
                        changed = True
                    End If
                End If
                If changed Then
                    _c_modified = value
                    PropertyHasChanged("c_modified")
                End If
            End Set
        End Property

        Private _invoiceno As Integer

        Private _amount_cash As Decimal

        Private _amount_cheque As Decimal

        Private _amount_creditcard As Decimal

        Private _amount_debitcard As Decimal

        Private _amount_directbank As Decimal

        Private _amount_onaccount As Decimal

        Private _amount_tendered As Decimal

        Private _amount_voucher As Decimal

        Private _amount_other As Decimal

        Private _amount_3rdparty_finance As Decimal

        Private _auditno As Integer

        Private _bankbranchno As String

        Private _branchno As Integer

        Private _change As Decimal

        Private _chequeno As String

        Private _custno As Integer

        Private _customer_address As String

        Private _customer_name As String

        Private _customer_vatno As String

        Private _customer_email As String

        Private _discount_amount As Decimal

        Private _discount_percent As Decimal

        Private _due As Decimal

        Private _editdate As Nullable(Of DateTime)

        Private _invoiceamt As Decimal

        Private _invoicedate As Nullable(Of DateTime)

        Private _invoicetype As String

        Private _jobcardno As Integer

        Private _memo As String

        Private _note As String

        Private _orderno As String

        Private _reference As String

        Private _repno As Integer

        Private _rep2no As Integer

        Private _rounding As Decimal

        Private _serverno As Integer

        Private _taxtotal As Decimal

        Private _tillno As Integer

        Private _totalex As Decimal

        Private _totalinc As Decimal

        Private _transactiondate As Nullable(Of DateTime)

        Private _useredit As Integer

        Private _voucher_no As String

        Private _deposit_paid As Decimal

        Private _is_amount_not_on_account_depost As Boolean

        Private _deposit_on_invoice As Decimal

        Private _recurinvoiceno As Integer

        Private _amount_loyalty_points As Decimal

        Private _amount_loyalty_currency As Decimal

        Private _quoteno As Integer

        Private _salesorderno As Integer

        Private _customer_delivery_address As String

        Private _customer_code As String

        Private _due_vat As Decimal

        Private _total_discount_line As Decimal

        Private _total_discount_amt As Decimal

        Private _total_discount_perc As Decimal

        Private _due_date As Nullable(Of DateTime)

        Private _pay_date As Nullable(Of DateTime)

        Private _is_paid As Boolean

        Private _sent_email_date As Nullable(Of DateTime)

        Private _directbank_bankglaccno As Integer

        Private _taxsystemno As Integer

        Private _use_freehand_detail As Boolean

        Private _freehand_detail_description As String

        Private _sending_warehouseno As Integer

        Private _projectno As Integer

        Private _copycount As Integer

        Private _signature_image As Byte()

        Private _signature_data As String

        Private _currencyno As Integer

        Private _currency_roe_default As Decimal

        Private _inv_3rdparty_financeno As Integer

        Private _is_stock_collected As Boolean

        Private _paidbyno As Integer

        Private _customer_delivery_trackingno As String

        Private _unique_id As String

        Private _customer_number As String

        Private _customer_billing_addressno As Integer

        Private _customer_delivery_addressno As Integer

        Private _c_modified As Nullable(Of DateTime)
#End Region


    End Class
End Namespace
