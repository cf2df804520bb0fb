' Converts an invoice to and from a dictionary of values keyed by lower-case field names.
' _ToDictionary writes 81 fields under fixed keys, and _FromDictionary reads those same 81 keys
' back in the same order, one block per field. When a key is missing, _FromDictionary leaves that
' field as it was. The two methods share no state beyond the invoice's own fields, so a key
' renamed in one must be renamed in the other or that value stops crossing over. A database null
' arrives as DBNull.Value and becomes Nothing, 0 or False depending on the field, while
' _ToDictionary writes an empty field as whatever the field holds, not as DBNull.Value.
#Region " Imports "

Imports System


#End Region

Namespace DD.Invoice

    Partial Public Class Inv_Invoice
        Inherits DDbase

#Region " FromDictionary "

        ''' <summary>
        ''' Copies invoice fields from a keyed set of values, one key per field. If a key is absent,
        ''' its field keeps its current value, so a dictionary holding only a few keys updates just
        ''' those fields. Each block reads its own key and sets its own field, so the order of the
        ''' blocks does not matter. Keys are matched with the comparer of the dictionary passed in.
        ''' A default dictionary needs the exact lower-case spelling used below. A dictionary that
        ''' is Nothing throws on the first lookup.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            ' The sanitized result replaces only the local parameter. The caller's variable still
            ' refers to the dictionary it passed in.
            If sanitize = True Then
                ' Every lookup below runs against the dictionary returned here. A key that
                ' _SanitizeDictionary leaves out of its result counts as absent, so its field
                ' keeps its current value.
                dict = _SanitizeDictionary(dict)
            End If

            ' One holder is reused for every lookup. TryGetValue overwrites it on each call, so no
            ' value carries over from one key to the next.
            Dim dictval As Object = Nothing

            ' Only DBNull.Value counts as a database null. A key that holds Nothing skips that
            ' branch and goes through the conversion instead: CInt, CDec and CBool turn Nothing
            ' into 0, 0 and False, while CStr keeps it Nothing. A value that cannot be converted
            ' throws InvalidCastException. Fields are set one at a time, so every field read
            ' before the failing key keeps its new value.
            If dict.TryGetValue("invoiceno", dictval) = True Then
                ' Worked example: a boxed 17 or the string "17" sets 17, DBNull.Value sets 0, and
                ' a missing key leaves the current number in place. Because the null branch writes
                ' 0, a stored 0 and a database null look the same once loaded.
                If dictval Is System.DBNull.Value Then
                    ' invoiceno, serverno and copycount fall back to 0 on a database null rather
                    ' than Nothing.
                    _invoiceno = 0
                Else
                    ' CInt rounds a fractional value to the nearest even integer, so 2.5 becomes 2
                    ' and 3.5 becomes 4. A value outside the Integer range throws
                    ' OverflowException.
                    _invoiceno = CInt(dictval)
                End If
            End If

            ' The amount fields share one pattern: DBNull.Value empties the field and any other
            ' value goes through CDec. For example, a boxed 12.5D gives 12.5, and the string
            ' "12.50" gives 12.50 under a culture whose decimal separator is a dot. True gives -1,
            ' because Visual Basic converts True to -1.
            If dict.TryGetValue("amount_cash", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_cash = Nothing
                Else
                    ' CDec parses a string with the current culture, so the same text can give a
                    ' different amount where the decimal separator differs.
                    _amount_cash = CDec(dictval)
                End If
            End If

            ' A value of Nothing, which _ToDictionary can write for an empty amount, does not take
            ' the DBNull branch. CDec turns it into 0, so a round trip through both methods leaves
            ' this field at 0 rather than empty.
            If dict.TryGetValue("amount_cheque", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_cheque = Nothing
                Else
                    _amount_cheque = CDec(dictval)
                End If
            End If

            ' Each payment amount is set on its own, apart from the other amounts and from the
            ' totals read further down. No sum is checked here, so a dictionary holding only some
            ' amounts updates only those.
            If dict.TryGetValue("amount_creditcard", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("amount_debitcard", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("amount_directbank", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("amount_onaccount", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_onaccount = Nothing
                Else
                    _amount_onaccount = CDec(dictval)
                End If
            End If

            ' amount_tendered is read on its own. Nothing here computes change from it or from the
            ' other amounts, so both keys must be supplied if both fields are to be updated.
            If dict.TryGetValue("amount_tendered", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_tendered = Nothing
                Else
                    _amount_tendered = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("amount_voucher", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("amount_other", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_other = Nothing
                Else
                    _amount_other = CDec(dictval)
                End If
            End If

            ' amount_3rdparty_finance and inv_3rdparty_financeno, read near the end, come from
            ' separate keys. Setting one does not set the other.
            If dict.TryGetValue("amount_3rdparty_finance", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_3rdparty_finance = Nothing
                Else
                    _amount_3rdparty_finance = CDec(dictval)
                End If
            End If

            ' From here on, number fields read with CType to Integer? give Nothing on a database
            ' null. Only invoiceno, serverno and copycount use CInt and fall back to 0.
            If dict.TryGetValue("auditno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _auditno = Nothing
                Else
                    _auditno = CType(dictval, Integer?)
                End If
            End If

            ' Text fields use CStr, so a number stored under a text key is kept as its digits. For
            ' example, a boxed 123 becomes "123".
            If dict.TryGetValue("bankbranchno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _bankbranchno = Nothing
                Else
                    _bankbranchno = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("branchno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = CType(dictval, Integer?)
                End If
            End If

            ' change goes through CDec like the payment amounts. A boxed Double such as 0.5
            ' becomes the Decimal 0.5.
            If dict.TryGetValue("change", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _change = Nothing
                Else
                    _change = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("chequeno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _chequeno = Nothing
                Else
                    _chequeno = CStr(dictval)
                End If
            End If

            ' custno is only a number here. The customer text fields that follow are read from
            ' their own keys and are not looked up from custno.
            If dict.TryGetValue("custno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _custno = Nothing
                Else
                    _custno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("customer_address", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_address = Nothing
                Else
                    _customer_address = CStr(dictval)
                End If
            End If

            ' customer_name, customer_address, customer_vatno and customer_email each read their
            ' own key. A dictionary that changes custno without them leaves the old customer text
            ' in place.
            If dict.TryGetValue("customer_name", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("customer_vatno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_vatno = Nothing
                Else
                    _customer_vatno = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("customer_email", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_email = Nothing
                Else
                    _customer_email = CStr(dictval)
                End If
            End If

            ' discount_amount and discount_percent are separate keys. Neither is worked out from
            ' the other here, so a dictionary with only one of them changes only that field.
            If dict.TryGetValue("discount_amount", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _discount_amount = Nothing
                Else
                    _discount_amount = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("discount_percent", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _discount_percent = Nothing
                Else
                    _discount_percent = CDec(dictval)
                End If
            End If

            ' due and due_vat, read later, are independent keys. Loading one leaves the other
            ' unchanged.
            If dict.TryGetValue("due", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _due = Nothing
                Else
                    _due = CDec(dictval)
                End If
            End If

            ' Date fields are read with CType to Date?. The DBNull branch assigns Nothing, and any
            ' other value must convert to a date or the call throws.
            If dict.TryGetValue("editdate", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = CType(dictval, Date?)
                End If
            End If

            If dict.TryGetValue("invoiceamt", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _invoiceamt = Nothing
                Else
                    _invoiceamt = CDec(dictval)
                End If
            End If

            ' invoicedate, transactiondate and editdate are read independently. None is filled in
            ' from another when its key is missing.
            If dict.TryGetValue("invoicedate", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _invoicedate = Nothing
                Else
                    _invoicedate = CType(dictval, Date?)
                End If
            End If

            ' The type text is stored exactly as given. No check against known types is made here.
            If dict.TryGetValue("invoicetype", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _invoicetype = Nothing
                Else
                    _invoicetype = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("jobcardno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _jobcardno = Nothing
                Else
                    _jobcardno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("memo", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _memo = Nothing
                Else
                    _memo = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("note", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _note = Nothing
                Else
                    _note = CStr(dictval)
                End If
            End If

            ' orderno and reference are text, so leading zeros such as "007" survive. A numeric
            ' key would lose them.
            If dict.TryGetValue("orderno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _orderno = Nothing
                Else
                    _orderno = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("reference", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _reference = Nothing
                Else
                    _reference = CStr(dictval)
                End If
            End If

            ' repno and rep2no come from two separate keys. Nothing links them here, so either can
            ' be set alone.
            If dict.TryGetValue("repno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _repno = Nothing
                Else
                    _repno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("rep2no", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _rep2no = Nothing
                Else
                    _rep2no = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("rounding", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _rounding = Nothing
                Else
                    _rounding = CDec(dictval)
                End If
            End If

            ' serverno follows the same rules as invoiceno: 0 on a database null, CInt rounding,
            ' and OverflowException outside the Integer range.
            If dict.TryGetValue("serverno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _serverno = 0
                Else
                    _serverno = CInt(dictval)
                End If
            End If

            ' taxtotal is taken as given. It is not recomputed from totalex and totalinc.
            If dict.TryGetValue("taxtotal", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _taxtotal = Nothing
                Else
                    _taxtotal = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("tillno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _tillno = Nothing
                Else
                    _tillno = CType(dictval, Integer?)
                End If
            End If

            ' totalex and totalinc are read as supplied. Nothing here derives one from the other
            ' or from taxtotal, so a caller changing one must also pass the others if the three
            ' are to agree.
            If dict.TryGetValue("totalex", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _totalex = Nothing
                Else
                    _totalex = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("totalinc", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _totalinc = Nothing
                Else
                    _totalinc = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("transactiondate", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _transactiondate = Nothing
                Else
                    _transactiondate = CType(dictval, Date?)
                End If
            End If

            ' The key is "useredit" while the field is _usereditno. ToDictionary writes the same
            ' key, so both spellings must change together.
            If dict.TryGetValue("useredit", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _usereditno = Nothing
                Else
                    _usereditno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("voucher_no", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _voucher_no = Nothing
                Else
                    _voucher_no = CStr(dictval)
                End If
            End If

            ' deposit_paid and deposit_on_invoice are separate keys and separate fields. Each is
            ' read with CDec on its own.
            If dict.TryGetValue("deposit_paid", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _deposit_paid = Nothing
                Else
                    _deposit_paid = CDec(dictval)
                End If
            End If

            ' This key string must match the one in ToDictionary and in whatever fills the
            ' dictionary. Otherwise the lookup misses and the flag quietly keeps its old value.
            If dict.TryGetValue("is_amount_not_on_account_depost", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    ' Boolean flags fall back to False on a database null.
                    _is_amount_not_on_account_depost = False
                Else
                    ' CBool reads any nonzero number as True and zero as False, and it also
                    ' accepts the strings "True" and "False".
                    _is_amount_not_on_account_depost = CBool(dictval)
                End If
            End If

            ' deposit_on_invoice is set independently of the deposit flag read just above. A True
            ' flag does not supply an amount.
            If dict.TryGetValue("deposit_on_invoice", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _deposit_on_invoice = Nothing
                Else
                    _deposit_on_invoice = CDec(dictval)
                End If
            End If

            ' recurinvoiceno, quoteno and salesorderno are stored as plain numbers. No lookup here
            ' checks that they refer to anything.
            If dict.TryGetValue("recurinvoiceno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _recurinvoiceno = Nothing
                Else
                    _recurinvoiceno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("amount_loyalty_points", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_loyalty_points = Nothing
                Else
                    _amount_loyalty_points = CDec(dictval)
                End If
            End If

            ' amount_loyalty_points and amount_loyalty_currency are two CDec reads. Neither is
            ' converted from the other.
            If dict.TryGetValue("amount_loyalty_currency", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _amount_loyalty_currency = Nothing
                Else
                    _amount_loyalty_currency = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("quoteno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _quoteno = Nothing
                Else
                    _quoteno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("salesorderno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _salesorderno = Nothing
                Else
                    _salesorderno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("customer_delivery_address", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_delivery_address = Nothing
                Else
                    _customer_delivery_address = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("customer_code", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_code = Nothing
                Else
                    _customer_code = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("due_vat", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _due_vat = Nothing
                Else
                    _due_vat = CDec(dictval)
                End If
            End If

            ' The three total_discount fields are read one by one. None of them is recalculated
            ' from the line items or from the others.
            If dict.TryGetValue("total_discount_line", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _total_discount_line = Nothing
                Else
                    _total_discount_line = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("total_discount_amt", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _total_discount_amt = Nothing
                Else
                    _total_discount_amt = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("total_discount_perc", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _total_discount_perc = Nothing
                Else
                    _total_discount_perc = CDec(dictval)
                End If
            End If

            ' due_date and pay_date are read independently. Setting pay_date does not touch
            ' is_paid, which has its own key below.
            If dict.TryGetValue("due_date", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _due_date = Nothing
                Else
                    _due_date = CType(dictval, Date?)
                End If
            End If

            If dict.TryGetValue("pay_date", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _pay_date = Nothing
                Else
                    _pay_date = CType(dictval, Date?)
                End If
            End If

            ' Example: 1 or "True" sets True, 0 or "False" sets False, and DBNull.Value sets
            ' False. A database null therefore reads the same as an explicit False.
            If dict.TryGetValue("is_paid", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _is_paid = False
                Else
                    _is_paid = CBool(dictval)
                End If
            End If

            ' sent_email_date follows the usual date rule: Nothing on a database null, otherwise a
            ' conversion to Date?.
            If dict.TryGetValue("sent_email_date", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _sent_email_date = Nothing
                Else
                    _sent_email_date = CType(dictval, Date?)
                End If
            End If

            ' directbank_bankglaccno is read apart from amount_directbank. An amount without this
            ' number leaves the account number as it was.
            If dict.TryGetValue("directbank_bankglaccno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _directbank_bankglaccno = Nothing
                Else
                    _directbank_bankglaccno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("taxsystemno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _taxsystemno = Nothing
                Else
                    _taxsystemno = CType(dictval, Integer?)
                End If
            End If

            ' This flag and freehand_detail_description come from separate keys. Setting the flag
            ' neither fills nor clears the description.
            If dict.TryGetValue("use_freehand_detail", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _use_freehand_detail = False
                Else
                    _use_freehand_detail = CBool(dictval)
                End If
            End If

            If dict.TryGetValue("freehand_detail_description", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _freehand_detail_description = Nothing
                Else
                    _freehand_detail_description = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("sending_warehouseno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _sending_warehouseno = Nothing
                Else
                    _sending_warehouseno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("projectno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _projectno = Nothing
                Else
                    _projectno = CType(dictval, Integer?)
                End If
            End If

            ' copycount is the third field that treats a database null as 0. CInt here turns 1.5
            ' into 2 and 0.5 into 0.
            If dict.TryGetValue("copycount", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _copycount = 0
                Else
                    _copycount = CInt(dictval)
                End If
            End If

            ' A value that is not a Byte array, such as a string, throws InvalidCastException here
            ' rather than being converted.
            If dict.TryGetValue("signature_image", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _signature_image = Nothing
                Else
                    ' The cast keeps the same array object that the dictionary holds, so later
                    ' changes to those bytes through either reference show up in both.
                    _signature_image = CType(dictval, Byte())
                End If
            End If

            ' signature_data is text and signature_image is bytes. Each comes from its own key, so
            ' one can change while the other keeps its old value.
            If dict.TryGetValue("signature_data", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _signature_data = Nothing
                Else
                    _signature_data = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("currencyno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _currencyno = Nothing
                Else
                    _currencyno = CType(dictval, Integer?)
                End If
            End If

            ' currency_roe_default goes through CDec like the amounts. currencyno, just above, is
            ' read separately and does not affect it.
            If dict.TryGetValue("currency_roe_default", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _currency_roe_default = Nothing
                Else
                    _currency_roe_default = CDec(dictval)
                End If
            End If

            If dict.TryGetValue("inv_3rdparty_financeno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _inv_3rdparty_financeno = Nothing
                Else
                    _inv_3rdparty_financeno = CType(dictval, Integer?)
                End If
            End If

            ' As with is_paid, a database null here becomes False, so it cannot be told apart from
            ' a stored False.
            If dict.TryGetValue("is_stock_collected", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _is_stock_collected = False
                Else
                    _is_stock_collected = CBool(dictval)
                End If
            End If

            If dict.TryGetValue("paidbyno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _paidbyno = Nothing
                Else
                    _paidbyno = CType(dictval, Integer?)
                End If
            End If

            ' The tracking text is read from its own key. It does not depend on the delivery
            ' address fields.
            If dict.TryGetValue("customer_delivery_trackingno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_delivery_trackingno = Nothing
                Else
                    _customer_delivery_trackingno = CStr(dictval)
                End If
            End If

            ' unique_id is taken as text exactly as supplied. Nothing here checks its format or
            ' whether another invoice has the same value.
            If dict.TryGetValue("unique_id", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _unique_id = Nothing
                Else
                    _unique_id = CStr(dictval)
                End If
            End If

            If dict.TryGetValue("customer_number", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_number = Nothing
                Else
                    _customer_number = CStr(dictval)
                End If
            End If

            ' customer_billing_addressno and customer_delivery_addressno are read separately from
            ' the address text in customer_address and customer_delivery_address. Loading one does
            ' not update the other.
            If dict.TryGetValue("customer_billing_addressno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_billing_addressno = Nothing
                Else
                    _customer_billing_addressno = CType(dictval, Integer?)
                End If
            End If

            If dict.TryGetValue("customer_delivery_addressno", dictval) = True Then
                If dictval Is System.DBNull.Value Then
                    _customer_delivery_addressno = Nothing
                Else
                    _customer_delivery_addressno = CType(dictval, Integer?)
                End If
            End If

        End Sub

#End Region

#Region " ToDictionary "

        ''' <summary>
        ''' Writes every field, whether set or not, under the key that _FromDictionary reads for it.
        ''' A new field needs a matching entry in both methods.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            ' The capacity 81 equals the number of keys written below. Adding a field without
            ' raising it only makes the dictionary grow once it passes 81 entries.
            Dim dict As New Dictionary(Of String, Object)(81)

            ' A nullable field with no value boxes to Nothing here, not DBNull.Value.
            ' _FromDictionary treats only DBNull.Value as a database null.
            dict("invoiceno") = _invoiceno
            ' Each assignment uses the indexer, which adds the key or overwrites it, so a repeated
            ' key keeps only the last value instead of throwing as Add would.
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
            ' Dates are boxed as they are held. The reader gets back whatever _FromDictionary will
            ' later pass through CType to Date?.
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
            ' serverno is written as its current number. Reading it back through CInt gives the
            ' same value, since it is already whole.
            dict("serverno") = _serverno
            dict("taxtotal") = _taxtotal
            dict("tillno") = _tillno
            dict("totalex") = _totalex
            dict("totalinc") = _totalinc
            dict("transactiondate") = _transactiondate
            ' Stored under "useredit", which is the key _FromDictionary reads for _usereditno.
            dict("useredit") = _usereditno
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
            ' is_paid, use_freehand_detail and is_stock_collected are written as held.
            ' _FromDictionary reads them back through CBool.
            dict("is_paid") = _is_paid
            dict("sent_email_date") = _sent_email_date
            dict("directbank_bankglaccno") = _directbank_bankglaccno
            dict("taxsystemno") = _taxsystemno
            dict("use_freehand_detail") = _use_freehand_detail
            dict("freehand_detail_description") = _freehand_detail_description
            dict("sending_warehouseno") = _sending_warehouseno
            dict("projectno") = _projectno
            dict("copycount") = _copycount
            ' This is the same array instance as the field, so a caller that changes its bytes
            ' also changes the invoice's signature image.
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
            ' This last key matches the last block in _FromDictionary. Both methods list their
            ' keys in the same order, which lets the two lists be compared line by line.
            dict("customer_delivery_addressno") = _customer_delivery_addressno

            ' Each call returns a new dictionary. Changing its entries does not change the
            ' invoice, apart from the shared signature array noted above.
            Return dict

        End Function

#End Region

    End Class

End Namespace
