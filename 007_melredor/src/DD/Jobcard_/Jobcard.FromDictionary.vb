' Loads a Jobcard's private backing fields from a dictionary that maps column-name keys to values,
' as the Jobcard override of the base _FromDictionary routine. Each known key is looked up on its
' own. When a key is present, a DBNull.Value entry clears its field to Nothing. Any other value is
' stored, converted with CInt, CDec, CBool or CStr where the block asks for it and otherwise
' assigned as is. Absent keys leave their field untouched, so a partial dictionary updates only
' the fields it names, and the optional sanitize flag passes the dictionary through
' _SanitizeDictionary before any lookup.
Namespace DD.Jobcard_

Partial Public Class Jobcard
    Inherits DDbase

    ''' <summary>
    ''' The blocks run in a fixed order with no rollback. If a conversion throws partway, for
    ''' example CBool on the text "maybe" or CInt on a value beyond Int32 range, every field before
    ''' the failing key has already been overwritten and every later one keeps its old value. Keys
    ''' that match no block are ignored.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Sanitizing replaces only the local parameter, because dict is passed ByVal and the
        ' caller's reference is not reassigned. Every lookup below reads the returned dictionary,
        ' so that result must not be Nothing.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One scratch variable serves every lookup. TryGetValue overwrites it on each call and
        ' sets it to Nothing when the key is missing, so a value never carries over from one block
        ' into the next.
        Dim o As Object = Nothing
        ' Key matching uses whatever comparer the dictionary was built with. With the default
        ' comparer, a key spelled "JobNo" would not match, and the field would stay unchanged.
        If dict.TryGetValue("jobno", o) Then
            ' Only DBNull.Value counts as empty here. A plain Nothing stored under a key falls
            ' through to the conversion instead: CInt and CDec give 0, CBool gives False and CStr
            ' gives Nothing. So a Nothing entry sets numbers to zero rather than clearing them.
            If o Is DBNull.Value Then
                ' Assigning Nothing gives the field type's default value. For a Nullable field
                ' that means no value, and for a plain Integer it would mean 0.
                _jobno = Nothing
            Else
                ' CInt rounds fractional input with banker's rounding, so 7.5 becomes 8 while 6.5
                ' becomes 6. A numeric string such as "42" is parsed to 42.
                _jobno = CInt(o)
            End If
        End If
        ' Dict and O are the same parameter and local as dict and o above, because Visual Basic
        ' names are not case-sensitive. Every later block shares them.
        If Dict.TryGetValue("aktief", O) Then
            If O Is DBNull.Value Then
                _aktief = Nothing
            Else
                ' CBool maps any nonzero number to True and zero to False, so 1 and -1 both set
                ' the flag. Text that is neither a Boolean word nor a number throws
                ' InvalidCastException.
                _aktief = CBool(O)
            End If
        End If
        If Dict.TryGetValue("amount_cash", O) Then
            If O Is DBNull.Value Then
                _amount_cash = Nothing
            Else
                ' CDec keeps Decimal precision for numeric input and parses strings with the
                ' current culture. So "1,50" reads as 1.5 only where the comma is the decimal
                ' separator.
                _amount_cash = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amountfixed", O) Then
            If O Is DBNull.Value Then
                _amountfixed = Nothing
            Else
                _amountfixed = CDec(O)
            End If
        End If
        If Dict.TryGetValue("branchno", O) Then
            If O Is DBNull.Value Then
                _branchno = Nothing
            Else
                ' branchno is copied with no explicit conversion, like the other reference-number
                ' and date keys further down. Any conversion that happens depends on the field's
                ' declared type, not on this code.
                _branchno = O
            End If
        End If
        If Dict.TryGetValue("change", O) Then
            If O Is DBNull.Value Then
                _change = Nothing
            Else
                _change = CDec(O)
            End If
        End If
        If Dict.TryGetValue("checkbyno", O) Then
            If O Is DBNull.Value Then
                _checkbyno = Nothing
            Else
                _checkbyno = O
            End If
        End If
        ' completed, like every flag in this method, is set only when its key is present. A
        ' dictionary without it leaves an earlier True or False in place.
        If Dict.TryGetValue("completed", O) Then
            If O Is DBNull.Value Then
                _completed = Nothing
            Else
                _completed = CBool(O)
            End If
        End If
        If Dict.TryGetValue("contact", O) Then
            If O Is DBNull.Value Then
                _contact = Nothing
            Else
                ' CStr formats a non-string value as text, so the number 5 becomes "5". An empty
                ' string is kept as an empty string, which stays distinct from the Nothing that
                ' DBNull produces.
                _contact = CStr(O)
            End If
        End If
        If Dict.TryGetValue("contact_telno", O) Then
            If O Is DBNull.Value Then
                _contact_telno = Nothing
            Else
                _contact_telno = CStr(O)
            End If
        End If
        If Dict.TryGetValue("contact_email", O) Then
            If O Is DBNull.Value Then
                _contact_email = Nothing
            Else
                _contact_email = CStr(O)
            End If
        End If
        If Dict.TryGetValue("counterreading", O) Then
            If O Is DBNull.Value Then
                _counterreading = Nothing
            Else
                _counterreading = CDec(O)
            End If
        End If
        If Dict.TryGetValue("custno", O) Then
            If O Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = O
            End If
        End If
        If Dict.TryGetValue("customer_address", O) Then
            If O Is DBNull.Value Then
                _customer_address = Nothing
            Else
                _customer_address = CStr(O)
            End If
        End If
        If Dict.TryGetValue("customer_vatno", O) Then
            If O Is DBNull.Value Then
                _customer_vatno = Nothing
            Else
                _customer_vatno = CStr(O)
            End If
        End If
        If Dict.TryGetValue("customer_name", O) Then
            If O Is DBNull.Value Then
                _customer_name = Nothing
            Else
                _customer_name = CStr(O)
            End If
        End If
        If Dict.TryGetValue("customerserviceitemno", O) Then
            If O Is DBNull.Value Then
                _customerserviceitemno = Nothing
            Else
                _customerserviceitemno = O
            End If
        End If
        If Dict.TryGetValue("dateclientfetch", O) Then
            If O Is DBNull.Value Then
                _dateclientfetch = Nothing
            Else
                ' This key and datecompleted, datein, datestart and editdate are assigned as is.
                ' No parsing, culture handling or time-zone adjustment happens here.
                _dateclientfetch = O
            End If
        End If
        If Dict.TryGetValue("datecompleted", O) Then
            If O Is DBNull.Value Then
                _datecompleted = Nothing
            Else
                _datecompleted = O
            End If
        End If
        If Dict.TryGetValue("datein", O) Then
            If O Is DBNull.Value Then
                _datein = Nothing
            Else
                _datein = O
            End If
        End If
        If Dict.TryGetValue("datestart", O) Then
            If O Is DBNull.Value Then
                _datestart = Nothing
            Else
                _datestart = O
            End If
        End If
        If Dict.TryGetValue("editdate", O) Then
            If O Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = O
            End If
        End If
        ' Number keys such as employeeno pass through as the dictionary holds them. A value held
        ' as the string "17" reaches the field unchanged unless the field's type forces a
        ' conversion.
        If Dict.TryGetValue("employeeno", O) Then
            If O Is DBNull.Value Then
                _employeeno = Nothing
            Else
                _employeeno = O
            End If
        End If
        If Dict.TryGetValue("exported", O) Then
            If O Is DBNull.Value Then
                _exported = Nothing
            Else
                ' exported is converted with CInt rather than CBool, so a value such as 2 is kept
                ' as 2 instead of collapsing to True.
                _exported = CInt(O)
            End If
        End If
        If Dict.TryGetValue("grvno", O) Then
            If O Is DBNull.Value Then
                _grvno = Nothing
            Else
                _grvno = O
            End If
        End If
        If Dict.TryGetValue("internaljob", O) Then
            If O Is DBNull.Value Then
                _internaljob = Nothing
            Else
                _internaljob = CBool(O)
            End If
        End If
        If Dict.TryGetValue("invoiceno", O) Then
            If O Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = O
            End If
        End If
        If Dict.TryGetValue("istemplate", O) Then
            If O Is DBNull.Value Then
                _istemplate = Nothing
            Else
                _istemplate = CBool(O)
            End If
        End If
        If Dict.TryGetValue("jobcardtype", O) Then
            If O Is DBNull.Value Then
                _jobcardtype = Nothing
            Else
                _jobcardtype = CStr(O)
            End If
        End If
        If Dict.TryGetValue("memo", O) Then
            If O Is DBNull.Value Then
                _memo = Nothing
            Else
                _memo = CStr(O)
            End If
        End If
        If Dict.TryGetValue("namefetch", O) Then
            If O Is DBNull.Value Then
                _namefetch = Nothing
            Else
                _namefetch = CStr(O)
            End If
        End If
        If Dict.TryGetValue("note1", O) Then
            If O Is DBNull.Value Then
                _note1 = Nothing
            Else
                _note1 = CStr(O)
            End If
        End If
        If Dict.TryGetValue("note2", O) Then
            If O Is DBNull.Value Then
                _note2 = Nothing
            Else
                _note2 = CStr(O)
            End If
        End If
        If Dict.TryGetValue("orderclient", O) Then
            If O Is DBNull.Value Then
                _orderclient = Nothing
            Else
                _orderclient = CStr(O)
            End If
        End If
        If Dict.TryGetValue("projectno", O) Then
            If O Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = O
            End If
        End If
        If Dict.TryGetValue("quoteno", O) Then
            If O Is DBNull.Value Then
                _quoteno = Nothing
            Else
                _quoteno = O
            End If
        End If
        If Dict.TryGetValue("serverno", O) Then
            If O Is DBNull.Value Then
                _serverno = Nothing
            Else
                ' serverno and timetableno use CInt while most other number keys are assigned as
                ' is, so only these two are converted to Int32 right here.
                _serverno = CInt(O)
            End If
        End If
        If Dict.TryGetValue("serviceenquiry", O) Then
            If O Is DBNull.Value Then
                _serviceenquiry = Nothing
            Else
                _serviceenquiry = CBool(O)
            End If
        End If
        If Dict.TryGetValue("statusno", O) Then
            If O Is DBNull.Value Then
                _statusno = Nothing
            Else
                _statusno = O
            End If
        End If
        If Dict.TryGetValue("technicianno", O) Then
            If O Is DBNull.Value Then
                _technicianno = Nothing
            Else
                _technicianno = O
            End If
        End If
        If Dict.TryGetValue("timepromised", O) Then
            If O Is DBNull.Value Then
                _timepromised = Nothing
            Else
                _timepromised = O
            End If
        End If
        If Dict.TryGetValue("timetableno", O) Then
            If O Is DBNull.Value Then
                _timetableno = Nothing
            Else
                _timetableno = CInt(O)
            End If
        End If
        ' The three totals are copied as given. Nothing here checks that total_exc plus total_tax
        ' equals total_inc, so values that disagree are stored unchanged.
        If Dict.TryGetValue("total_exc", O) Then
            If O Is DBNull.Value Then
                _total_exc = Nothing
            Else
                _total_exc = CDec(O)
            End If
        End If
        If Dict.TryGetValue("total_inc", O) Then
            If O Is DBNull.Value Then
                _total_inc = Nothing
            Else
                _total_inc = CDec(O)
            End If
        End If
        If Dict.TryGetValue("total_tax", O) Then
            If O Is DBNull.Value Then
                _total_tax = Nothing
            Else
                _total_tax = CDec(O)
            End If
        End If
        If Dict.TryGetValue("typeno", O) Then
            If O Is DBNull.Value Then
                _typeno = Nothing
            Else
                _typeno = O
            End If
        End If
        ' The key useredit fills the field _usereditno. A dictionary that carries a key named
        ' usereditno instead leaves this field unchanged.
        If Dict.TryGetValue("useredit", O) Then
            If O Is DBNull.Value Then
                _usereditno = Nothing
            Else
                _usereditno = O
            End If
        End If
        ' Each payment-method amount is read separately, so a missing method keeps its previous
        ' value rather than being zeroed. A caller that wants a complete payment split must supply
        ' every amount key.
        If Dict.TryGetValue("amount_cheque", O) Then
            If O Is DBNull.Value Then
                _amount_cheque = Nothing
            Else
                _amount_cheque = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_creditcard", O) Then
            If O Is DBNull.Value Then
                _amount_creditcard = Nothing
            Else
                _amount_creditcard = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_debitcard", O) Then
            If O Is DBNull.Value Then
                _amount_debitcard = Nothing
            Else
                _amount_debitcard = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_directbank", O) Then
            If O Is DBNull.Value Then
                _amount_directbank = Nothing
            Else
                _amount_directbank = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_onaccount", O) Then
            If O Is DBNull.Value Then
                _amount_onaccount = Nothing
            Else
                _amount_onaccount = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_tendered", O) Then
            If O Is DBNull.Value Then
                _amount_tendered = Nothing
            Else
                _amount_tendered = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_voucher", O) Then
            If O Is DBNull.Value Then
                _amount_voucher = Nothing
            Else
                _amount_voucher = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_3rdparty_finance", O) Then
            If O Is DBNull.Value Then
                _amount_3rdparty_finance = Nothing
            Else
                _amount_3rdparty_finance = CDec(O)
            End If
        End If
        If Dict.TryGetValue("amount_other", O) Then
            If O Is DBNull.Value Then
                _amount_other = Nothing
            Else
                _amount_other = CDec(O)
            End If
        End If
        ' voucher_no and chequeno are kept as text, so a string such as "00123" keeps its leading
        ' zeros. A numeric 123 would become "123".
        If Dict.TryGetValue("voucher_no", O) Then
            If O Is DBNull.Value Then
                _voucher_no = Nothing
            Else
                _voucher_no = CStr(O)
            End If
        End If
        If Dict.TryGetValue("chequeno", O) Then
            If O Is DBNull.Value Then
                _chequeno = Nothing
            Else
                _chequeno = CStr(O)
            End If
        End If
        If Dict.TryGetValue("discount_amount", O) Then
            If O Is DBNull.Value Then
                _discount_amount = Nothing
            Else
                _discount_amount = CDec(O)
            End If
        End If
        ' The percentage is read as a plain Decimal with no scaling, so 10 stays 10, not 0.1.
        If Dict.TryGetValue("discount_percent", O) Then
            If O Is DBNull.Value Then
                _discount_percent = Nothing
            Else
                _discount_percent = CDec(O)
            End If
        End If
        If Dict.TryGetValue("due", O) Then
            If O Is DBNull.Value Then
                _due = Nothing
            Else
                _due = CDec(O)
            End If
        End If
        ' rounding, like due, goes through CDec. A Double such as 0.1 becomes the Decimal 0.1.
        If Dict.TryGetValue("rounding", O) Then
            If O Is DBNull.Value Then
                _rounding = Nothing
            Else
                _rounding = CDec(O)
            End If
        End If
        ' cancelled is read independently of completed. Both flags can be set True from the same
        ' dictionary, because no combination is rejected here.
        If Dict.TryGetValue("cancelled", O) Then
            If O Is DBNull.Value Then
                _cancelled = Nothing
            Else
                _cancelled = CBool(O)
            End If
        End If
        If Dict.TryGetValue("binno", O) Then
            If O Is DBNull.Value Then
                _binno = Nothing
            Else
                _binno = O
            End If
        End If
        If Dict.TryGetValue("is_ready_for_collection", O) Then
            If O Is DBNull.Value Then
                _is_ready_for_collection = Nothing
            Else
                _is_ready_for_collection = CBool(O)
            End If
        End If
        ' comeback_of is the key for the field _comeback_ofno, another place where the key and
        ' field names differ.
        If Dict.TryGetValue("comeback_of", O) Then
            If O Is DBNull.Value Then
                _comeback_ofno = Nothing
            Else
                _comeback_ofno = O
            End If
        End If
        If Dict.TryGetValue("directbank_bankglaccno", O) Then
            If O Is DBNull.Value Then
                _directbank_bankglaccno = Nothing
            Else
                _directbank_bankglaccno = O
            End If
        End If
        ' Estimated labour hours use CDec, so fractional hours such as 1.25 are kept without the
        ' rounding CInt would apply.
        If Dict.TryGetValue("estimated_hours_labour", O) Then
            If O Is DBNull.Value Then
                _estimated_hours_labour = Nothing
            Else
                _estimated_hours_labour = CDec(O)
            End If
        End If
        If Dict.TryGetValue("taxsystemno", O) Then
            If O Is DBNull.Value Then
                _taxsystemno = Nothing
            Else
                _taxsystemno = O
            End If
        End If
        If Dict.TryGetValue("use_freehand_detail", O) Then
            If O Is DBNull.Value Then
                _use_freehand_detail = Nothing
            Else
                _use_freehand_detail = CBool(O)
            End If
        End If
        If Dict.TryGetValue("freehand_detail_description", O) Then
            If O Is DBNull.Value Then
                _freehand_detail_description = Nothing
            Else
                _freehand_detail_description = CStr(O)
            End If
        End If
        If Dict.TryGetValue("sending_warehouseno", O) Then
            If O Is DBNull.Value Then
                _sending_warehouseno = Nothing
            Else
                _sending_warehouseno = O
            End If
        End If
        If Dict.TryGetValue("custom_str_1", O) Then
            If O Is DBNull.Value Then
                _custom_str_1 = Nothing
            Else
                _custom_str_1 = CStr(O)
            End If
        End If
        If Dict.TryGetValue("custom_str_2", O) Then
            If O Is DBNull.Value Then
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = CStr(O)
            End If
        End If
        If Dict.TryGetValue("custom_str_3", O) Then
            If O Is DBNull.Value Then
                _custom_str_3 = Nothing
            Else
                _custom_str_3 = CStr(O)
            End If
        End If
        If Dict.TryGetValue("custom_str_4", O) Then
            If O Is DBNull.Value Then
                _custom_str_4 = Nothing
            Else
                _custom_str_4 = CStr(O)
            End If
        End If
        ' The custom_bool flags follow the same CBool rule as the fixed flags, so a numeric 1
        ' becomes True.
        If Dict.TryGetValue("custom_bool_1", O) Then
            If O Is DBNull.Value Then
                _custom_bool_1 = Nothing
            Else
                _custom_bool_1 = CBool(O)
            End If
        End If
        If Dict.TryGetValue("custom_bool_2", O) Then
            If O Is DBNull.Value Then
                _custom_bool_2 = Nothing
            Else
                _custom_bool_2 = CBool(O)
            End If
        End If
        If Dict.TryGetValue("auditno", O) Then
            If O Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = O
            End If
        End If
        If Dict.TryGetValue("internal_glaccno", O) Then
            If O Is DBNull.Value Then
                _internal_glaccno = Nothing
            Else
                _internal_glaccno = O
            End If
        End If
        If Dict.TryGetValue("customer_delivery_address", O) Then
            If O Is DBNull.Value Then
                _customer_delivery_address = Nothing
            Else
                _customer_delivery_address = CStr(O)
            End If
        End If
        If Dict.TryGetValue("is_deposit_paid", O) Then
            If O Is DBNull.Value Then
                _is_deposit_paid = Nothing
            Else
                _is_deposit_paid = CBool(O)
            End If
        End If
        If Dict.TryGetValue("inv_3rdparty_financeno", O) Then
            If O Is DBNull.Value Then
                _inv_3rdparty_financeno = Nothing
            Else
                _inv_3rdparty_financeno = O
            End If
        End If
        ' signature_image is stored as the raw object with no conversion, while signature_data
        ' below goes through CStr.
        If Dict.TryGetValue("signature_image", O) Then
            If O Is DBNull.Value Then
                _signature_image = Nothing
            Else
                _signature_image = O
            End If
        End If
        If Dict.TryGetValue("signature_data", O) Then
            If O Is DBNull.Value Then
                _signature_data = Nothing
            Else
                _signature_data = CStr(O)
            End If
        End If
        If Dict.TryGetValue("can_be_fulfilled", O) Then
            If O Is DBNull.Value Then
                _can_be_fulfilled = Nothing
            Else
                _can_be_fulfilled = CBool(O)
            End If
        End If
        If Dict.TryGetValue("paidbyno", O) Then
            If O Is DBNull.Value Then
                _paidbyno = Nothing
            Else
                _paidbyno = O
            End If
        End If
        ' due_date is a separate key from due above. due is converted with CDec, while due_date is
        ' assigned as is.
        If Dict.TryGetValue("due_date", O) Then
            If O Is DBNull.Value Then
                _due_date = Nothing
            Else
                _due_date = O
            End If
        End If
        If Dict.TryGetValue("allow_belowminstgroupmarkup", O) Then
            If O Is DBNull.Value Then
                _allow_belowminstgroupmarkup = Nothing
            Else
                _allow_belowminstgroupmarkup = CBool(O)
            End If
        End If
        ' The billing and delivery address numbers are read independently of the customer_address
        ' and customer_delivery_address text fields. Updating one does not change the other.
        If Dict.TryGetValue("customer_billing_addressno", O) Then
            If O Is DBNull.Value Then
                _customer_billing_addressno = Nothing
            Else
                _customer_billing_addressno = O
            End If
        End If
        If Dict.TryGetValue("customer_delivery_addressno", O) Then
            If O Is DBNull.Value Then
                _customer_delivery_addressno = Nothing
            Else
                _customer_delivery_addressno = O
            End If
        End If
        If Dict.TryGetValue("rep2no", O) Then
            If O Is DBNull.Value Then
                _rep2no = Nothing
            Else
                _rep2no = O
            End If
        End If
        ' deposit_amount_paid is the last key read. If its conversion fails, every earlier field
        ' in this method has already been updated.
        If Dict.TryGetValue("deposit_amount_paid", O) Then
            If O Is DBNull.Value Then
                _deposit_amount_paid = Nothing
            Else
                _deposit_amount_paid = CDec(O)
            End If
        End If
    End Sub
End Class

End Namespace
