' Copies one row of a query result into the invoice's backing fields, overriding DDbase's
' _FromSQLReader. The caller passes a reader already on a row and a map from lowercase column name
' to ordinal, so the same method serves any query that selects a subset of invoice columns. A
' field is set only when its column name is a key in that map, and fields whose columns are absent
' keep whatever they held before. A database NULL becomes zero for amounts and a few numbers,
' False for flags, and Nothing for everything else. Every decimal read is capped from above by
' melredor.Main.MaxValuePrecisionScale(12, 2).
Imports System
Imports System.Data
Imports System.Data.Common
Imports FirebirdSql.Data.FirebirdClient


Namespace DD.Invoice
 Partial Public Class Inv_Invoice
     Inherits DDbase


     ''' <summary>
     ''' Columns are read by ordinal looked up in colidx, not by name on the reader. Each key must
     ''' match the selected column name as the dictionary's own comparer judges it, and an ordinal
     ''' outside the reader's column range fails on the getter call. The reader must already be
     ''' positioned on a record, because IDataReader getters read the current row.
     ''' </summary>
     Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
         ' One variable serves every lookup. It is only read after TryGetValue returns True, so
         ' the value a missed lookup leaves in it is never used.
         Dim fieldIndex As Int32
         ' A NULL invoice number becomes 0 rather than Nothing, so a row with a NULL invoiceno
         ' reads the same as one stored as 0.
         If (colidx.TryGetValue("invoiceno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._invoiceno = 0
             Else
                 Me._invoiceno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The amount_ columns from cash through 3rd-party finance all follow one pattern: NULL
         ' becomes 0, otherwise the decimal goes through Math.Min with the (12, 2) bound.
         If (colidx.TryGetValue("amount_cash", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_cash = 0
             Else
                 ' Math.Min only caps from above and returns one of its inputs unchanged, so
                 ' nothing is rounded. For example, 12.50 comes back as 12.50 whenever the bound
                 ' is at least 12.50, and only a value larger than the bound is replaced by it.
                 ' The bound is recomputed for each decimal column of each row.
                 Me._amount_cash = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_cheque", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_cheque = 0
             Else
                 Me._amount_cheque = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_creditcard", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_creditcard = 0
             Else
                 Me._amount_creditcard = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_debitcard", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_debitcard = 0
             Else
                 Me._amount_debitcard = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_directbank", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_directbank = 0
             Else
                 Me._amount_directbank = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_onaccount", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_onaccount = 0
             Else
                 Me._amount_onaccount = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The tendered amount is stored as read. No relation to the other payment amounts or to
         ' change is checked or derived here.
         If (colidx.TryGetValue("amount_tendered", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_tendered = 0
             Else
                 Me._amount_tendered = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_voucher", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_voucher = 0
             Else
                 Me._amount_voucher = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_other", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_other = 0
             Else
                 Me._amount_other = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("amount_3rdparty_finance", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_3rdparty_finance = 0
             Else
                 Me._amount_3rdparty_finance = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' Assigning Nothing gives the field its type's default value. That is 0 for a plain
         ' Integer and no value for a Nullable(Of Integer), so a NULL auditno only stays
         ' distinguishable from 0 if the field is nullable.
         If (colidx.TryGetValue("auditno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._auditno = Nothing
             Else
                 Me._auditno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The bank branch number is read with GetString, so it stays text with its characters
         ' kept as stored rather than being parsed as a number.
         If (colidx.TryGetValue("bankbranchno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._bankbranchno = Nothing
             Else
                 Me._bankbranchno = reader.GetString(fieldIndex)
             End If
         End If
         ' The branch number, unlike bankbranchno above, is read as Int32.
         If (colidx.TryGetValue("branchno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._branchno = Nothing
             Else
                 Me._branchno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' Change is a decimal amount and gets the same NULL-to-zero rule and upper cap as the
         ' payment amounts.
         If (colidx.TryGetValue("change", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._change = 0
             Else
                 Me._change = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The cheque number is text, and NULL leaves it as Nothing rather than an empty string.
         If (colidx.TryGetValue("chequeno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._chequeno = Nothing
             Else
                 Me._chequeno = reader.GetString(fieldIndex)
             End If
         End If
         ' custno is the integer customer key. The customer_ text columns that follow hold the
         ' details stored on the invoice row itself.
         If (colidx.TryGetValue("custno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._custno = Nothing
             Else
                 Me._custno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The customer text fields become Nothing on NULL, not an empty string, so code that uses
         ' them must check for Nothing before calling string members.
         If (colidx.TryGetValue("customer_address", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_address = Nothing
             Else
                 Me._customer_address = reader.GetString(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("customer_name", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_name = Nothing
             Else
                 Me._customer_name = reader.GetString(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("customer_vatno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_vatno = Nothing
             Else
                 Me._customer_vatno = reader.GetString(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("customer_email", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_email = Nothing
             Else
                 Me._customer_email = reader.GetString(fieldIndex)
             End If
         End If
         ' discount_amount and discount_percent share the money cap. A percentage is therefore
         ' limited only by the (12, 2) bound here, not by any 100 limit.
         If (colidx.TryGetValue("discount_amount", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._discount_amount = 0
             Else
                 Me._discount_amount = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("discount_percent", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._discount_percent = 0
             Else
                 Me._discount_percent = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' A NULL amount due becomes 0, so an invoice with no recorded due amount reads as fully
         ' settled to code that tests due for zero.
         If (colidx.TryGetValue("due", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._due = 0
             Else
                 Me._due = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' For a Date field, Nothing is Date.MinValue unless the field is nullable, so callers
         ' testing for a missing edit date must compare with that default.
         If (colidx.TryGetValue("editdate", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._editdate = Nothing
             Else
                 Me._editdate = reader.GetDateTime(fieldIndex)
             End If
         End If
         ' The invoice amount is capped independently of the totals read further down.
         If (colidx.TryGetValue("invoiceamt", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._invoiceamt = 0
             Else
                 Me._invoiceamt = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' invoicedate, editdate and transactiondate are three separate columns. None is filled
         ' from another when NULL.
         If (colidx.TryGetValue("invoicedate", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._invoicedate = Nothing
             Else
                 Me._invoicedate = reader.GetDateTime(fieldIndex)
             End If
         End If
         ' The invoice type is copied as raw text with no validation against a set of codes.
         If (colidx.TryGetValue("invoicetype", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._invoicetype = Nothing
             Else
                 Me._invoicetype = reader.GetString(fieldIndex)
             End If
         End If
         ' The job card number is an optional integer link, and NULL gives the field's default.
         If (colidx.TryGetValue("jobcardno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._jobcardno = Nothing
             Else
                 Me._jobcardno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' memo and note are separate text columns, each read only when selected.
         If (colidx.TryGetValue("memo", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._memo = Nothing
             Else
                 Me._memo = reader.GetString(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("note", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._note = Nothing
             Else
                 Me._note = reader.GetString(fieldIndex)
             End If
         End If
         ' orderno is read as text, while salesorderno further down is read as Int32. The two are
         ' different columns with different types.
         If (colidx.TryGetValue("orderno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._orderno = Nothing
             Else
                 Me._orderno = reader.GetString(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("reference", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._reference = Nothing
             Else
                 Me._reference = reader.GetString(fieldIndex)
             End If
         End If
         ' repno and rep2no are read independently, so a row may have either, both or neither.
         If (colidx.TryGetValue("repno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._repno = Nothing
             Else
                 Me._repno = reader.GetInt32(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("rep2no", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._rep2no = Nothing
             Else
                 Me._rep2no = reader.GetInt32(fieldIndex)
             End If
         End If
         ' Rounding is capped like the other amounts. Any value at or below the bound, including a
         ' negative one when the bound exceeds it, keeps its sign.
         If (colidx.TryGetValue("rounding", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._rounding = 0
             Else
                 Me._rounding = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' serverno, like invoiceno and copycount, turns NULL into 0 rather than Nothing.
         If (colidx.TryGetValue("serverno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._serverno = 0
             Else
                 Me._serverno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' taxtotal, totalex and totalinc are each capped on their own, so this method keeps no
         ' sum relation between them.
         If (colidx.TryGetValue("taxtotal", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._taxtotal = 0
             Else
                 Me._taxtotal = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The till number is an optional integer, and NULL gives the field's default.
         If (colidx.TryGetValue("tillno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._tillno = Nothing
             Else
                 Me._tillno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' Excluding and including totals are separate stored columns. Neither is computed from
         ' the other here.
         If (colidx.TryGetValue("totalex", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._totalex = 0
             Else
                 Me._totalex = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("totalinc", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._totalinc = 0
             Else
                 Me._totalinc = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The transaction date follows the same NULL rule as the other dates and gets
         ' Date.MinValue for a non-nullable field.
         If (colidx.TryGetValue("transactiondate", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._transactiondate = Nothing
             Else
                 Me._transactiondate = reader.GetDateTime(fieldIndex)
             End If
         End If
         ' The key "useredit" fills _usereditno, so the column name and field name differ. A query
         ' must select the column as useredit for this field to be set.
         If (colidx.TryGetValue("useredit", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._usereditno = Nothing
             Else
                 Me._usereditno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The voucher number is text, separate from the amount_voucher decimal read earlier.
         If (colidx.TryGetValue("voucher_no", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._voucher_no = Nothing
             Else
                 Me._voucher_no = reader.GetString(fieldIndex)
             End If
         End If
         ' The deposit already paid is a capped amount, and NULL becomes 0.
         If (colidx.TryGetValue("deposit_paid", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._deposit_paid = 0
             Else
                 Me._deposit_paid = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The key and field share the spelling "depost". The selected column name must match it
         ' exactly, or this flag keeps its previous value.
         If (colidx.TryGetValue("is_amount_not_on_account_depost", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._is_amount_not_on_account_depost = False
             Else
                 Me._is_amount_not_on_account_depost = reader.GetBoolean(fieldIndex)
             End If
         End If
         ' The deposit on the invoice is capped and defaults to 0 independently of deposit_paid.
         If (colidx.TryGetValue("deposit_on_invoice", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._deposit_on_invoice = 0
             Else
                 Me._deposit_on_invoice = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The recurring invoice number is an optional integer link, and NULL gives the field's
         ' default.
         If (colidx.TryGetValue("recurinvoiceno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._recurinvoiceno = Nothing
             Else
                 Me._recurinvoiceno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' Loyalty points are read as a decimal with the money cap, so fractional points survive.
         ' A NULL gives 0 points.
         If (colidx.TryGetValue("amount_loyalty_points", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_loyalty_points = 0
             Else
                 Me._amount_loyalty_points = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The loyalty currency amount is capped separately from the points. No conversion between
         ' the two happens here.
         If (colidx.TryGetValue("amount_loyalty_currency", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._amount_loyalty_currency = 0
             Else
                 Me._amount_loyalty_currency = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' quoteno and salesorderno are optional integer links, and each becomes its default on
         ' NULL.
         If (colidx.TryGetValue("quoteno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._quoteno = Nothing
             Else
                 Me._quoteno = reader.GetInt32(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("salesorderno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._salesorderno = Nothing
             Else
                 Me._salesorderno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The delivery address text is read separately from customer_delivery_addressno at the
         ' end. Either may be set without the other.
         If (colidx.TryGetValue("customer_delivery_address", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_delivery_address = Nothing
             Else
                 Me._customer_delivery_address = reader.GetString(fieldIndex)
             End If
         End If
         ' customer_code is text, distinct from both the integer custno and the text
         ' customer_number read later.
         If (colidx.TryGetValue("customer_code", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_code = Nothing
             Else
                 Me._customer_code = reader.GetString(fieldIndex)
             End If
         End If
         ' The VAT portion of the amount due is capped and defaults to 0 on its own.
         If (colidx.TryGetValue("due_vat", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._due_vat = 0
             Else
                 Me._due_vat = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The three total_discount columns are read independently, and the percentage again
         ' shares the money cap.
         If (colidx.TryGetValue("total_discount_line", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._total_discount_line = 0
             Else
                 Me._total_discount_line = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("total_discount_amt", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._total_discount_amt = 0
             Else
                 Me._total_discount_amt = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         If (colidx.TryGetValue("total_discount_perc", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._total_discount_perc = 0
             Else
                 Me._total_discount_perc = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' due_date and pay_date are independent. A paid date is not required for is_paid to be
         ' True, and the reverse is also true.
         If (colidx.TryGetValue("due_date", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._due_date = Nothing
             Else
                 Me._due_date = reader.GetDateTime(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("pay_date", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._pay_date = Nothing
             Else
                 Me._pay_date = reader.GetDateTime(fieldIndex)
             End If
         End If
         ' A NULL flag reads the same as an explicit False, so an unknown paid state cannot be
         ' told apart from unpaid.
         If (colidx.TryGetValue("is_paid", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._is_paid = False
             Else
                 Me._is_paid = reader.GetBoolean(fieldIndex)
             End If
         End If
         ' The sent-email date follows the usual date NULL rule.
         If (colidx.TryGetValue("sent_email_date", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._sent_email_date = Nothing
             Else
                 Me._sent_email_date = reader.GetDateTime(fieldIndex)
             End If
         End If
         ' The bank GL account for direct bank payments is an optional integer, and NULL gives the
         ' field's default.
         If (colidx.TryGetValue("directbank_bankglaccno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._directbank_bankglaccno = Nothing
             Else
                 Me._directbank_bankglaccno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The tax system number is optional, and NULL gives the field's default.
         If (colidx.TryGetValue("taxsystemno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._taxsystemno = Nothing
             Else
                 Me._taxsystemno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The freehand flag and its description text are read independently, so a description may
         ' be present while the flag is False.
         If (colidx.TryGetValue("use_freehand_detail", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._use_freehand_detail = False
             Else
                 Me._use_freehand_detail = reader.GetBoolean(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("freehand_detail_description", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._freehand_detail_description = Nothing
             Else
                 Me._freehand_detail_description = reader.GetString(fieldIndex)
             End If
         End If
         ' The sending warehouse number is an optional integer, and NULL gives the field's
         ' default.
         If (colidx.TryGetValue("sending_warehouseno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._sending_warehouseno = Nothing
             Else
                 Me._sending_warehouseno = reader.GetInt32(fieldIndex)
             End If
         End If
         If (colidx.TryGetValue("projectno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._projectno = Nothing
             Else
                 Me._projectno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' A NULL copy count becomes 0, the same as a stored zero.
         If (colidx.TryGetValue("copycount", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._copycount = 0
             Else
                 Me._copycount = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The whole image value is fetched with GetValue and cast to Byte(), so the full blob is
         ' in memory at once. CType throws InvalidCastException if the provider returns anything
         ' other than a byte array.
         If (colidx.TryGetValue("signature_image", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._signature_image = Nothing
             Else
                 Me._signature_image = CType(reader.GetValue(fieldIndex), Byte())
             End If
         End If
         ' Signature data is read as text, separate from the binary image above.
         If (colidx.TryGetValue("signature_data", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._signature_data = Nothing
             Else
                 Me._signature_data = reader.GetString(fieldIndex)
             End If
         End If
         ' The currency number is an optional integer, and NULL gives the field's default.
         If (colidx.TryGetValue("currencyno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._currencyno = Nothing
             Else
                 Me._currencyno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' currency_roe_default shares the (12, 2) cap. Math.Min does not round, so the value
         ' keeps whatever scale the reader returns.
         If (colidx.TryGetValue("currency_roe_default", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._currency_roe_default = 0
             Else
                 Me._currency_roe_default = Math.Min(reader.GetDecimal(fieldIndex), melredor.Main.MaxValuePrecisionScale(12, 2))
             End If
         End If
         ' The third-party finance record number is an optional integer link, separate from the
         ' amount_3rdparty_finance amount.
         If (colidx.TryGetValue("inv_3rdparty_financeno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._inv_3rdparty_financeno = Nothing
             Else
                 Me._inv_3rdparty_financeno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' A NULL stock-collected flag reads as False.
         If (colidx.TryGetValue("is_stock_collected", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._is_stock_collected = False
             Else
                 Me._is_stock_collected = reader.GetBoolean(fieldIndex)
             End If
         End If
         ' paidbyno is an optional integer, and NULL gives the field's default.
         If (colidx.TryGetValue("paidbyno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._paidbyno = Nothing
             Else
                 Me._paidbyno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' The delivery tracking number is text, kept exactly as stored.
         If (colidx.TryGetValue("customer_delivery_trackingno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_delivery_trackingno = Nothing
             Else
                 Me._customer_delivery_trackingno = reader.GetString(fieldIndex)
             End If
         End If
         ' unique_id is read as text, so whatever format the column holds passes through unparsed.
         If (colidx.TryGetValue("unique_id", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._unique_id = Nothing
             Else
                 Me._unique_id = reader.GetString(fieldIndex)
             End If
         End If
         ' customer_number is text and unrelated to custno as far as this method goes.
         If (colidx.TryGetValue("customer_number", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_number = Nothing
             Else
                 Me._customer_number = reader.GetString(fieldIndex)
             End If
         End If
         ' The billing and delivery address numbers are optional integers, read independently of
         ' the address text columns.
         If (colidx.TryGetValue("customer_billing_addressno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_billing_addressno = Nothing
             Else
                 Me._customer_billing_addressno = reader.GetInt32(fieldIndex)
             End If
         End If
         ' This is the last column handled. Any field of the class not named above is left
         ' untouched by this method.
         If (colidx.TryGetValue("customer_delivery_addressno", fieldIndex)) Then
             If reader.IsDBNull(fieldIndex) Then
                 Me._customer_delivery_addressno = Nothing
             Else
                 Me._customer_delivery_addressno = reader.GetInt32(fieldIndex)
             End If
         End If
     End Sub

 End Class
End Namespace
