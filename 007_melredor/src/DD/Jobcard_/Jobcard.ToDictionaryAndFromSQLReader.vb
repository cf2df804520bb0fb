' Moves a job card's private fields to and from two other shapes: a dictionary keyed by column
' name, and the current row of a data reader. _ToDictionary copies every field out under its
' column name. _FromSQLReader reads back only the columns the caller's name-to-ordinal map
' contains, turns database nulls into Nothing, and caps decimal amounts from above. Both methods
' override DDbase members and rely on the same column names. Two keys differ from their field
' names ("useredit" holds _usereditno and "comeback_of" holds _comeback_ofno), so a rename must be
' made in both methods to keep them symmetric.
Imports melredor.DD.SharedLogic
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports ServiceStack.Text

Namespace DD.Jobcard_
    Partial Public Class Jobcard
        Inherits DDbase

        ''' <summary>
        ''' Builds a fresh dictionary on each call, with one entry per field, keyed by the column
        ''' name that _FromSQLReader looks up. Each value is the field as it stands, so a field that
        ''' was never loaded appears with whatever value it currently holds.
        ''' </summary>
        Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' The capacity of 93 matches the 93 keys added below, so the dictionary is filled
            ' without resizing. Adding a key only makes it grow past that size; nothing fails. If
            ' the key count changes, update this number to keep the presizing exact.
            Dim dict = New Dictionary(Of String, Object)(93)
            ' Entries are written through the indexer rather than with Add. A key repeated by
            ' mistake therefore overwrites the earlier value silently instead of throwing, and
            ' only the last assignment for that key survives.
            dict("jobno") = _jobno
            dict("aktief") = _aktief
            dict("amount_cash") = _amount_cash
            dict("amountfixed") = _amountfixed
            dict("branchno") = _branchno
            dict("change") = _change
            dict("checkbyno") = _checkbyno
            dict("completed") = _completed
            dict("contact") = _contact
            dict("contact_telno") = _contact_telno
            dict("contact_email") = _contact_email
            dict("counterreading") = _counterreading
            dict("custno") = _custno
            dict("customer_address") = _customer_address
            dict("customer_vatno") = _customer_vatno
            dict("customer_name") = _customer_name
            dict("customerserviceitemno") = _customerserviceitemno
            dict("dateclientfetch") = _dateclientfetch
            dict("datecompleted") = _datecompleted
            dict("datein") = _datein
            dict("datestart") = _datestart
            dict("editdate") = _editdate
            dict("employeeno") = _employeeno
            dict("exported") = _exported
            dict("grvno") = _grvno
            dict("internaljob") = _internaljob
            dict("invoiceno") = _invoiceno
            dict("istemplate") = _istemplate
            dict("jobcardtype") = _jobcardtype
            dict("memo") = _memo
            dict("namefetch") = _namefetch
            dict("note1") = _note1
            dict("note2") = _note2
            dict("orderclient") = _orderclient
            dict("projectno") = _projectno
            dict("quoteno") = _quoteno
            dict("serverno") = _serverno
            dict("serviceenquiry") = _serviceenquiry
            dict("statusno") = _statusno
            dict("technicianno") = _technicianno
            dict("timepromised") = _timepromised
            dict("timetableno") = _timetableno
            dict("total_exc") = _total_exc
            dict("total_inc") = _total_inc
            dict("total_tax") = _total_tax
            dict("typeno") = _typeno
            ' The key is "useredit" while the field is _usereditno, matching the column name
            ' _FromSQLReader looks up. Keep both spellings aligned if either changes.
            dict("useredit") = _usereditno
            dict("amount_cheque") = _amount_cheque
            dict("amount_creditcard") = _amount_creditcard
            dict("amount_debitcard") = _amount_debitcard
            dict("amount_directbank") = _amount_directbank
            dict("amount_onaccount") = _amount_onaccount
            dict("amount_tendered") = _amount_tendered
            dict("amount_voucher") = _amount_voucher
            dict("amount_3rdparty_finance") = _amount_3rdparty_finance
            dict("amount_other") = _amount_other
            dict("voucher_no") = _voucher_no
            dict("chequeno") = _chequeno
            dict("discount_amount") = _discount_amount
            dict("discount_percent") = _discount_percent
            dict("due") = _due
            dict("rounding") = _rounding
            dict("cancelled") = _cancelled
            dict("binno") = _binno
            dict("is_ready_for_collection") = _is_ready_for_collection
            ' As with "useredit", the key is the column name "comeback_of" and not the field name
            ' _comeback_ofno. The reader method uses the same pairing.
            dict("comeback_of") = _comeback_ofno
            dict("directbank_bankglaccno") = _directbank_bankglaccno
            dict("estimated_hours_labour") = _estimated_hours_labour
            dict("taxsystemno") = _taxsystemno
            dict("use_freehand_detail") = _use_freehand_detail
            dict("freehand_detail_description") = _freehand_detail_description
            dict("sending_warehouseno") = _sending_warehouseno
            dict("custom_str_1") = _custom_str_1
            dict("custom_str_2") = _custom_str_2
            dict("custom_str_3") = _custom_str_3
            dict("custom_str_4") = _custom_str_4
            dict("custom_bool_1") = _custom_bool_1
            dict("custom_bool_2") = _custom_bool_2
            dict("auditno") = _auditno
            dict("internal_glaccno") = _internal_glaccno
            dict("customer_delivery_address") = _customer_delivery_address
            dict("is_deposit_paid") = _is_deposit_paid
            dict("inv_3rdparty_financeno") = _inv_3rdparty_financeno
            ' The image field goes into the dictionary as the object it holds, the same byte array
            ' _FromSQLReader read, with no encoding applied here. Any conversion to text is left
            ' to whoever consumes the dictionary.
            dict("signature_image") = _signature_image
            dict("signature_data") = _signature_data
            dict("can_be_fulfilled") = _can_be_fulfilled
            dict("paidbyno") = _paidbyno
            dict("due_date") = _due_date
            dict("allow_belowminstgroupmarkup") = _allow_belowminstgroupmarkup
            dict("customer_billing_addressno") = _customer_billing_addressno
            dict("customer_delivery_addressno") = _customer_delivery_addressno
            dict("rep2no") = _rep2no
            dict("deposit_amount_paid") = _deposit_amount_paid
            ' The caller receives the dictionary itself, and nothing else keeps a reference to it,
            ' so changing it does not touch the job card's fields.
            Return dict
        End Function

        ''' <summary>
        ''' Fills the fields from the reader's current row, so the reader must already be positioned
        ''' on a row. colidx maps column names to ordinals. A column missing from the map is skipped
        ''' and its field keeps its previous value, which lets a partial SELECT fill only some
        ''' fields. Each block follows the same pattern: look up the ordinal, test for DBNull, then
        ''' read with a typed getter.
        ''' </summary>
        Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            ' A single ordinal variable is shared by every lookup. TryGetValue overwrites it each
            ' time, and when a lookup fails the value it leaves behind is never used because that
            ' block is skipped.
            Dim idx As Integer = 0

            ' Name matching uses the comparer colidx was built with. With the default ordinal
            ' comparer, "JobNo" would not match "jobno" and the field would be silently left
            ' untouched.
            If colidx.TryGetValue("jobno", idx) Then
                ' The null test comes first because the typed getters throw on DBNull rather than
                ' returning a default. Every field follows this order.
                If reader.IsDBNull(idx) Then
                    _jobno = Nothing
                Else
                    ' GetInt32 does not convert between types. With SqlDataReader, a bigint,
                    ' smallint or decimal column at this ordinal throws InvalidCastException
                    ' instead of being widened or narrowed, so the column must be an int.
                    _jobno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("aktief", idx) Then
                If reader.IsDBNull(idx) Then
                    _aktief = Nothing
                Else
                    ' GetBoolean expects a bit column. With SqlDataReader, an int column holding 0
                    ' or 1 is not accepted and throws.
                    _aktief = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("amount_cash", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_cash = Nothing
                Else
                    ' Math.Min caps the value only from above: a stored amount larger than what
                    ' Main.MaxValuePrecisionScale(12, 2) returns is replaced by that result, and
                    ' any smaller value, including every negative one, passes through unchanged.
                    ' For example, if the returned limit were 100.00, a stored 150.00 would load
                    ' as 100.00 while -150.00 would stay -150.00.
                    _amount_cash = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amountfixed", idx) Then
                If reader.IsDBNull(idx) Then
                    _amountfixed = Nothing
                Else
                    ' The cap here is built from (11, 2), not the (12, 2) used for the other money
                    ' amounts, so this field's ceiling is computed from a different pair than the
                    ' rest.
                    _amountfixed = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If

            If colidx.TryGetValue("branchno", idx) Then
                If reader.IsDBNull(idx) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("change", idx) Then
                If reader.IsDBNull(idx) Then
                    _change = Nothing
                Else
                    _change = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("checkbyno", idx) Then
                If reader.IsDBNull(idx) Then
                    _checkbyno = Nothing
                Else
                    _checkbyno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("completed", idx) Then
                If reader.IsDBNull(idx) Then
                    _completed = Nothing
                Else
                    _completed = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("contact", idx) Then
                If reader.IsDBNull(idx) Then
                    _contact = Nothing
                Else
                    ' GetString requires a character column. A DBNull never reaches this call
                    ' because of the test above, so the field is Nothing for a database null and
                    ' never an empty string.
                    _contact = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("contact_telno", idx) Then
                If reader.IsDBNull(idx) Then
                    _contact_telno = Nothing
                Else
                    _contact_telno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("contact_email", idx) Then
                If reader.IsDBNull(idx) Then
                    _contact_email = Nothing
                Else
                    _contact_email = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("counterreading", idx) Then
                If reader.IsDBNull(idx) Then
                    _counterreading = Nothing
                Else
                    ' This reading is capped using (12, 4) rather than (12, 2), the only
                    ' four-place pair in this method, and GetDecimal keeps the value's full scale.
                    ' Reusing a two-place cap here would change the ceiling applied.
                    _counterreading = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 4))
                End If
            End If

            If colidx.TryGetValue("custno", idx) Then
                If reader.IsDBNull(idx) Then
                    _custno = Nothing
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

            If colidx.TryGetValue("customer_vatno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_vatno = Nothing
                Else
                    _customer_vatno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("customer_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_name = Nothing
                Else
                    _customer_name = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("customerserviceitemno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customerserviceitemno = Nothing
                Else
                    _customerserviceitemno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("dateclientfetch", idx) Then
                If reader.IsDBNull(idx) Then
                    _dateclientfetch = Nothing
                Else
                    ' GetDateTime returns the stored value with no time-zone conversion, so any
                    ' zone handling is left to the code that uses these fields. With
                    ' SqlDataReader, a datetimeoffset column is not accepted by this getter.
                    _dateclientfetch = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("datecompleted", idx) Then
                If reader.IsDBNull(idx) Then
                    _datecompleted = Nothing
                Else
                    _datecompleted = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("datein", idx) Then
                If reader.IsDBNull(idx) Then
                    _datein = Nothing
                Else
                    _datein = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("datestart", idx) Then
                If reader.IsDBNull(idx) Then
                    _datestart = Nothing
                Else
                    _datestart = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("editdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _editdate = Nothing
                Else
                    _editdate = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("employeeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _employeeno = Nothing
                Else
                    _employeeno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("exported", idx) Then
                If reader.IsDBNull(idx) Then
                    _exported = Nothing
                Else
                    ' Although the name reads like a flag, this column is read as a 32-bit
                    ' integer, unlike the boolean flags around it. A bit column at this ordinal
                    ' would therefore throw instead of loading as 0 or 1.
                    _exported = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("grvno", idx) Then
                If reader.IsDBNull(idx) Then
                    _grvno = Nothing
                Else
                    _grvno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("internaljob", idx) Then
                If reader.IsDBNull(idx) Then
                    _internaljob = Nothing
                Else
                    _internaljob = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("invoiceno", idx) Then
                If reader.IsDBNull(idx) Then
                    _invoiceno = Nothing
                Else
                    _invoiceno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("istemplate", idx) Then
                If reader.IsDBNull(idx) Then
                    _istemplate = Nothing
                Else
                    _istemplate = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("jobcardtype", idx) Then
                If reader.IsDBNull(idx) Then
                    _jobcardtype = Nothing
                Else
                    _jobcardtype = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("memo", idx) Then
                If reader.IsDBNull(idx) Then
                    _memo = Nothing
                Else
                    _memo = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("namefetch", idx) Then
                If reader.IsDBNull(idx) Then
                    _namefetch = Nothing
                Else
                    _namefetch = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("note1", idx) Then
                If reader.IsDBNull(idx) Then
                    _note1 = Nothing
                Else
                    _note1 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("note2", idx) Then
                If reader.IsDBNull(idx) Then
                    _note2 = Nothing
                Else
                    _note2 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("orderclient", idx) Then
                If reader.IsDBNull(idx) Then
                    _orderclient = Nothing
                Else
                    _orderclient = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("projectno", idx) Then
                If reader.IsDBNull(idx) Then
                    _projectno = Nothing
                Else
                    _projectno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("quoteno", idx) Then
                If reader.IsDBNull(idx) Then
                    _quoteno = Nothing
                Else
                    _quoteno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("serverno", idx) Then
                If reader.IsDBNull(idx) Then
                    _serverno = Nothing
                Else
                    _serverno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("serviceenquiry", idx) Then
                If reader.IsDBNull(idx) Then
                    _serviceenquiry = Nothing
                Else
                    _serviceenquiry = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("statusno", idx) Then
                If reader.IsDBNull(idx) Then
                    _statusno = Nothing
                Else
                    _statusno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("technicianno", idx) Then
                If reader.IsDBNull(idx) Then
                    _technicianno = Nothing
                Else
                    _technicianno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("timepromised", idx) Then
                If reader.IsDBNull(idx) Then
                    _timepromised = Nothing
                Else
                    _timepromised = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("timetableno", idx) Then
                If reader.IsDBNull(idx) Then
                    _timetableno = Nothing
                Else
                    _timetableno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("total_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_exc = Nothing
                Else
                    _total_exc = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("total_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_inc = Nothing
                Else
                    _total_inc = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("total_tax", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_tax = Nothing
                Else
                    _total_tax = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("typeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _typeno = Nothing
                Else
                    _typeno = reader.GetInt32(idx)
                End If
            End If

            ' The column is looked up as "useredit" but stored in _usereditno, the same pairing
            ' _ToDictionary uses for its key.
            If colidx.TryGetValue("useredit", idx) Then
                If reader.IsDBNull(idx) Then
                    _usereditno = Nothing
                Else
                    _usereditno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("amount_cheque", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_cheque = Nothing
                Else
                    _amount_cheque = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_creditcard", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_debitcard", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_directbank", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_onaccount", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_onaccount = Nothing
                Else
                    _amount_onaccount = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_tendered", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_tendered = Nothing
                Else
                    _amount_tendered = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_voucher", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_3rdparty_finance", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_3rdparty_finance = Nothing
                Else
                    _amount_3rdparty_finance = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("amount_other", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_other = Nothing
                Else
                    _amount_other = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("voucher_no", idx) Then
                If reader.IsDBNull(idx) Then
                    _voucher_no = Nothing
                Else
                    ' Voucher and cheque numbers are read as strings, so leading zeros and
                    ' non-digit characters in the stored value are kept exactly as stored.
                    _voucher_no = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("chequeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _chequeno = Nothing
                Else
                    _chequeno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("discount_amount", idx) Then
                If reader.IsDBNull(idx) Then
                    _discount_amount = Nothing
                Else
                    _discount_amount = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("discount_percent", idx) Then
                If reader.IsDBNull(idx) Then
                    _discount_percent = Nothing
                Else
                    ' The percentage goes through the same (12, 2) upper cap as the money amounts.
                    ' Only that ceiling is applied: no 0 to 100 range is enforced here, and
                    ' negative values pass unchanged.
                    _discount_percent = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("due", idx) Then
                If reader.IsDBNull(idx) Then
                    _due = Nothing
                Else
                    _due = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("rounding", idx) Then
                If reader.IsDBNull(idx) Then
                    _rounding = Nothing
                Else
                    ' The rounding adjustment is capped only from above like the other amounts, so
                    ' a negative adjustment is always stored exactly as read.
                    _rounding = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("cancelled", idx) Then
                If reader.IsDBNull(idx) Then
                    _cancelled = Nothing
                Else
                    _cancelled = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("binno", idx) Then
                If reader.IsDBNull(idx) Then
                    _binno = Nothing
                Else
                    _binno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("is_ready_for_collection", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_ready_for_collection = Nothing
                Else
                    _is_ready_for_collection = reader.GetBoolean(idx)
                End If
            End If

            ' The column name "comeback_of" fills _comeback_ofno. This mirrors the dictionary key,
            ' so a row loaded here and then turned into a dictionary keeps the same name.
            If colidx.TryGetValue("comeback_of", idx) Then
                If reader.IsDBNull(idx) Then
                    _comeback_ofno = Nothing
                Else
                    _comeback_ofno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("directbank_bankglaccno", idx) Then
                If reader.IsDBNull(idx) Then
                    _directbank_bankglaccno = Nothing
                Else
                    _directbank_bankglaccno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("estimated_hours_labour", idx) Then
                If reader.IsDBNull(idx) Then
                    _estimated_hours_labour = Nothing
                Else
                    ' Estimated hours are capped using the money pair (12, 2), with the same
                    ' upper-only behaviour as the amounts.
                    _estimated_hours_labour = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("taxsystemno", idx) Then
                If reader.IsDBNull(idx) Then
                    _taxsystemno = Nothing
                Else
                    _taxsystemno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("use_freehand_detail", idx) Then
                If reader.IsDBNull(idx) Then
                    _use_freehand_detail = Nothing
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
                    _sending_warehouseno = Nothing
                Else
                    _sending_warehouseno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_1", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str_1 = Nothing
                Else
                    _custom_str_1 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_2", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str_2 = Nothing
                Else
                    _custom_str_2 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_3", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str_3 = Nothing
                Else
                    _custom_str_3 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_4", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_str_4 = Nothing
                Else
                    _custom_str_4 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_bool_1", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_bool_1 = Nothing
                Else
                    _custom_bool_1 = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("custom_bool_2", idx) Then
                If reader.IsDBNull(idx) Then
                    _custom_bool_2 = Nothing
                Else
                    _custom_bool_2 = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("auditno", idx) Then
                If reader.IsDBNull(idx) Then
                    _auditno = Nothing
                Else
                    _auditno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("internal_glaccno", idx) Then
                If reader.IsDBNull(idx) Then
                    _internal_glaccno = Nothing
                Else
                    _internal_glaccno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("customer_delivery_address", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_delivery_address = Nothing
                Else
                    _customer_delivery_address = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("is_deposit_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_deposit_paid = Nothing
                Else
                    _is_deposit_paid = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("inv_3rdparty_financeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _inv_3rdparty_financeno = Nothing
                Else
                    _inv_3rdparty_financeno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("signature_image", idx) Then
                If reader.IsDBNull(idx) Then
                    _signature_image = Nothing
                Else
                    ' GetValue returns a boxed object, and CType to Byte() needs it to already be
                    ' a byte array, as a binary or varbinary column yields with SqlDataReader. Any
                    ' other column type throws InvalidCastException. The whole value is loaded
                    ' into memory at once.
                    _signature_image = CType(reader.GetValue(idx), Byte())
                End If
            End If

            If colidx.TryGetValue("signature_data", idx) Then
                If reader.IsDBNull(idx) Then
                    _signature_data = Nothing
                Else
                    ' The signature data is read as a whole string, separately from the image
                    ' bytes above. The two fields are filled independently, so either one can be
                    ' Nothing while the other holds a value.
                    _signature_data = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("can_be_fulfilled", idx) Then
                If reader.IsDBNull(idx) Then
                    _can_be_fulfilled = Nothing
                Else
                    _can_be_fulfilled = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("paidbyno", idx) Then
                If reader.IsDBNull(idx) Then
                    _paidbyno = Nothing
                Else
                    _paidbyno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("due_date", idx) Then
                If reader.IsDBNull(idx) Then
                    _due_date = Nothing
                Else
                    ' The due date is read with the same no-conversion GetDateTime as the other
                    ' dates, so it keeps whatever time part was stored.
                    _due_date = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("allow_belowminstgroupmarkup", idx) Then
                If reader.IsDBNull(idx) Then
                    _allow_belowminstgroupmarkup = Nothing
                Else
                    _allow_belowminstgroupmarkup = reader.GetBoolean(idx)
                End If
            End If

            ' The billing and delivery address numbers are read as integers, separately from the
            ' free-text address columns. Nothing in this method checks that a number and its text
            ' agree.
            If colidx.TryGetValue("customer_billing_addressno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_billing_addressno = Nothing
                Else
                    _customer_billing_addressno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("customer_delivery_addressno", idx) Then
                If reader.IsDBNull(idx) Then
                    _customer_delivery_addressno = Nothing
                Else
                    _customer_delivery_addressno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("rep2no", idx) Then
                If reader.IsDBNull(idx) Then
                    _rep2no = Nothing
                Else
                    _rep2no = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("deposit_amount_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    _deposit_amount_paid = Nothing
                Else
                    ' This is the last column handled. A new column must be added both here and in
                    ' _ToDictionary, and also to the dictionary capacity, for a job card to
                    ' convert the same way in both directions. Any column in the reader that has
                    ' no block here is ignored.
                    _deposit_amount_paid = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
        End Sub
    End Class
End Namespace
