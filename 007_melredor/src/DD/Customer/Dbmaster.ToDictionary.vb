' Turns a customer record's private fields into a string-keyed dictionary, one entry per field.
' The keys are lowercase column-style names. It overrides _ToDictionary from DDbase, so code
' working through the base type gets this class's full field set. The dictionary is built fresh on
' each call and only reads the fields, so the object is not changed. A new field added to the
' class appears in the output only once a matching line is added here.
Namespace DD.Customer
    Partial Public Class Dbmaster
        Inherits DDbase

#Region "Properties"

#Region "Private fields"

#End Region

#Region "Public properties"
#End Region

#End Region

#Region "Functions"

#Region "Private"

        ''' <summary>
        ''' Returns a new dictionary holding the current value of every mapped field. Value-type
        ''' fields are boxed into Object at the time of the call, so later changes to those fields
        ''' do not alter a dictionary already returned. Each assignment uses the indexer rather than
        ''' Add, so a repeated key would silently overwrite the earlier value instead of throwing.
        ''' Every key in this method is distinct, so no overwrite happens now.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' The initial capacity of 123 equals the number of entries assigned below, which run
            ' from "custno" through "note". This lets the dictionary be filled without resizing.
            ' If you add or remove a mapping, keep this number in step, or the dictionary will
            ' simply resize, which costs a little but does not fail.
            Dim _dic As New Dictionary(Of String, Object)(123)

            ' Most keys are the field name without its leading underscore, for example _custno
            ' becomes "custno". The exceptions drop a trailing "no" from the field name, and each
            ' is marked where it occurs.
            _dic("custno") = _custno
            _dic("aktief") = _aktief
            _dic("is_suspended") = _is_suspended
            _dic("has_account") = _has_account
            _dic("areano") = _areano
            _dic("branchno") = _branchno
            _dic("budget") = _budget
            _dic("cashclient") = _cashclient
            _dic("clerkno_empno") = _clerkno_empno
            ' Exception to the naming rule: the key is "clientofcompany" although the field is
            ' _clientofcompanyno. Consumers looking up "clientofcompanyno" will not find it.
            _dic("clientofcompany") = _clientofcompanyno
            _dic("companyno") = _companyno
            _dic("creditlimit") = _creditlimit
            _dic("currencyno") = _currencyno
            _dic("dateaccopen") = _dateaccopen
            _dic("datelastbuy") = _datelastbuy
            _dic("datelastpayment") = _datelastpayment
            _dic("datelastvisit") = _datelastvisit
            _dic("dbcode") = _dbcode
            _dic("discountno") = _discountno
            _dic("discountrate") = _discountrate
            _dic("fax") = _fax
            _dic("firstname") = _firstname
            _dic("forecastno") = _forecastno
            _dic("freightmethodsno") = _freightmethodsno
            _dic("groupdifno") = _groupdifno
            _dic("groupno") = _groupno
            _dic("groupsizeno") = _groupsizeno
            _dic("initial") = _initial
            _dic("interactionno") = _interactionno
            _dic("interest") = _interest
            _dic("isautoreconcile") = _isautoreconcile
            _dic("jobfunctionno") = _jobfunctionno
            ' Exception to the naming rule: the key "language" is read from _languageno.
            _dic("language") = _languageno
            _dic("leader") = _leader
            _dic("leadratingno") = _leadratingno
            _dic("leadsourceno") = _leadsourceno
            _dic("leadstatusno") = _leadstatusno
            _dic("memo") = _memo
            _dic("name") = _name
            _dic("nameregistered") = _nameregistered
            _dic("openitem") = _openitem
            _dic("paidbyno") = _paidbyno
            _dic("password_") = _password_
            _dic("passwordemailstatement") = _passwordemailstatement
            _dic("paymenttermsno") = _paymenttermsno
            _dic("pipelineno") = _pipelineno
            _dic("pricelevel") = _pricelevel
            _dic("rdcheque") = _rdcheque
            _dic("rep_empno") = _rep_empno
            _dic("routno_id") = _routno_id
            _dic("satisfactionno") = _satisfactionno
            _dic("scancreditapp") = _scancreditapp
            _dic("scanguarantee") = _scanguarantee
            _dic("scaniddocument") = _scaniddocument
            _dic("scanlease") = _scanlease
            _dic("scanproofaddres") = _scanproofaddres
            _dic("scanrental") = _scanrental
            _dic("scansundries") = _scansundries
            _dic("scansurety") = _scansurety
            _dic("serverno") = _serverno
            _dic("servicecontractno") = _servicecontractno
            _dic("statusno1") = _statusno1
            _dic("statusno2") = _statusno2
            _dic("tel") = _tel
            _dic("tillnotice") = _tillnotice
            ' Exception to the naming rule: the key "title" is read from _titleno.
            _dic("title") = _titleno
            _dic("username") = _username
            _dic("vatregistration") = _vatregistration
            _dic("workshopclient") = _workshopclient
            _dic("has_dtorder") = _has_dtorder
            _dic("scandtorder") = _scandtorder
            ' Exception to the naming rule: the key "edit_user" is read from _edit_userno. The
            ' next key, "edit_date", follows the normal rule.
            _dic("edit_user") = _edit_userno
            _dic("edit_date") = _edit_date
            _dic("identitynumber") = _identitynumber
            _dic("custom_int_1") = _custom_int_1
            _dic("custom_int_2") = _custom_int_2
            _dic("custom_int_3") = _custom_int_3
            _dic("custom_int_4") = _custom_int_4
            _dic("custom_date_1") = _custom_date_1
            _dic("custom_date_2") = _custom_date_2
            _dic("custom_date_3") = _custom_date_3
            _dic("custom_date_4") = _custom_date_4
            _dic("loyaltycard_number") = _loyaltycard_number
            _dic("loyaltycard_typeno") = _loyaltycard_typeno
            _dic("loyaltycard_points") = _loyaltycard_points
            _dic("has_image_loyaltycard_holder") = _has_image_loyaltycard_holder
            _dic("has_image_loyaltycard_signiture") = _has_image_loyaltycard_signiture
            _dic("custom_str_1") = _custom_str_1
            _dic("custom_str_2") = _custom_str_2
            _dic("custom_str_3") = _custom_str_3
            _dic("custom_str_4") = _custom_str_4
            _dic("custom_bool_1") = _custom_bool_1
            _dic("custom_bool_2") = _custom_bool_2
            _dic("custom_bool_3") = _custom_bool_3
            _dic("custom_bool_4") = _custom_bool_4
            _dic("webaddress") = _webaddress
            _dic("loyaltycard_expiry") = _loyaltycard_expiry
            _dic("statement_sent_date") = _statement_sent_date
            _dic("taxsystemno") = _taxsystemno
            _dic("webshop_customer_id") = _webshop_customer_id
            _dic("webshop_updated") = _webshop_updated
            _dic("automatic_line_discount") = _automatic_line_discount
            _dic("dealerno") = _dealerno
            _dic("loyaltycard_welcome_sent") = _loyaltycard_welcome_sent
            _dic("loyaltycard_welcome_sent_date") = _loyaltycard_welcome_sent_date
            _dic("brisavex_enable") = _brisavex_enable
            _dic("brisavex_apikey") = _brisavex_apikey
            _dic("brisavex_pricelist") = _brisavex_pricelist
            _dic("brisavex_pricelevel") = _brisavex_pricelevel
            _dic("defaultwarehouseno") = _defaultwarehouseno
            ' Exception to the naming rule: the key "salestaxoverride" is read from
            ' _salestaxoverrideno.
            _dic("salestaxoverride") = _salestaxoverrideno
            _dic("order_required") = _order_required
            _dic("birthday_day") = _birthday_day
            _dic("birthday_month") = _birthday_month
            _dic("email_invoice_automatically") = _email_invoice_automatically
            _dic("email_receipt_automatically") = _email_receipt_automatically
            _dic("allocation_type") = _allocation_type
            _dic("pricing_type") = _pricing_type
            _dic("pricing_markup") = _pricing_markup
            _dic("pricecontractno") = _pricecontractno
            ' The credential-like fields are included unchanged, so every caller of this method
            ' receives them. These are "password_", "passwordemailstatement",
            ' "verification_password" and "brisavex_apikey".
            _dic("verification_password") = _verification_password
            _dic("webgroupno") = _webgroupno
            ' "note" is the 123rd and last entry, which matches the capacity given when the
            ' dictionary was created.
            _dic("note") = _note
            Return _dic
        End Function

#End Region

#End Region

    End Class
End Namespace
