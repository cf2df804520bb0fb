' Fills a Dbmaster record from a dictionary of column values keyed by column name, writing
' straight into the private backing fields rather than through properties. The method can first
' replace the dictionary with the result of _SanitizeDictionary. It then walks a fixed list of
' column keys in order, reusing one local variable for every lookup. Each column follows the same
' pattern: DBNull.Value stores Nothing (custno excepted), and any other value is either passed
' through the VB conversion function that suits the field or assigned as it stands. Dictionary
' keys that are not in this list are ignored.
Namespace DD.Customer
Partial Public Class Dbmaster
    Inherits DDbase

    ''' <summary>
    ''' Copies column values, keyed by column name, into the backing fields of this record. Keys are
    ''' matched with the dictionary's own comparer, so whether a differently cased column name
    ''' matches depends on how the caller built the dictionary. A Nothing dictionary throws
    ''' NullReferenceException at the first lookup. A failed conversion throws partway through,
    ''' leaving the fields assigned before it already changed.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' Sanitizing must run before any lookup, because everything below reads the replaced
        ' dictionary. Only the local parameter is reassigned, so the caller's variable still
        ' refers to its own dictionary.
        If sanitize = True Then
            ' Whatever _SanitizeDictionary returns is the only dictionary read from here on. A key
            ' it drops behaves exactly like an absent column and leaves its field untouched, and a
            ' Nothing result makes the first TryGetValue throw NullReferenceException.
            dict = Me._SanitizeDictionary(dict)
        End If

        ' TryGetValue overwrites value on every call, setting it to Nothing when the key is
        ' absent, so no earlier column's value can leak into a later field.
        Dim value As Object = Nothing

        ' Only keys present in the dictionary are touched. A missing key leaves its field at
        ' whatever it held before, so calling this with a partial dictionary merges into the
        ' current state rather than resetting it. A key whose value is Nothing rather than
        ' DBNull.Value skips the null branch and goes through the conversion: CInt, CDec and CBool
        ' turn it into 0 or False, and CStr keeps Nothing.
        If dict.TryGetValue("custno", value) Then
            ' Unlike the other fields, a null custno is stored as an explicit 0. CInt rounds
            ' fractional input to the nearest even integer, so 2.5 becomes 2 and 3.5 becomes 4. A
            ' value outside the Int32 range throws OverflowException.
            If value Is DBNull.Value Then Me._custno = 0 Else Me._custno = CInt(value)
        End If

        ' CBool accepts Boolean, numeric and text input. Text is matched against True or False
        ' ignoring case, then tried as a number, so "1" gives True and "0" gives False, while text
        ' such as "yes" throws InvalidCastException.
        If dict.TryGetValue("aktief", value) Then
            ' Assigning Nothing gives a Boolean field False and a Nullable field no value, so
            ' whether a database null can be told apart from False depends on the field's declared
            ' type. CBool maps any nonzero number to True and zero to False.
            If value Is DBNull.Value Then Me._aktief = Nothing Else Me._aktief = CBool(value)
        End If

        ' A bit or tinyint value of 1 goes through CBool to True, and 0 to False. A value that
        ' cannot convert throws here and stops the copy, with aktief and custno already written.
        If dict.TryGetValue("is_suspended", value) Then
            If value Is DBNull.Value Then Me._is_suspended = Nothing Else Me._is_suspended = CBool(value)
        End If

        ' has_account is read on its own, so nothing in this method keeps it consistent with
        ' cashclient, the account-opening date or any other related column further down.
        If dict.TryGetValue("has_account", value) Then
            If value Is DBNull.Value Then Me._has_account = Nothing Else Me._has_account = CBool(value)
        End If

        If dict.TryGetValue("areano", value) Then
            ' No explicit conversion is made here. If the field is not declared as Object, the
            ' runtime converts the value into the field's type on assignment. A provider value of
            ' an incompatible type then fails on this line instead of at a conversion call. The
            ' same holds for every raw assignment of value below, including the date fields.
            If value Is DBNull.Value Then Me._areano = Nothing Else Me._areano = value
        End If

        ' Like areano, branchno is assigned as it stands. If the field is an Integer, a Long that
        ' fits is narrowed by the runtime conversion, while a Long beyond the Int32 range throws
        ' OverflowException on this line.
        If dict.TryGetValue("branchno", value) Then
            If value Is DBNull.Value Then Me._branchno = Nothing Else Me._branchno = value
        End If

        If dict.TryGetValue("budget", value) Then
            ' CDec converts a string using the current culture, so a text value such as "1,5"
            ' reads differently under a comma-decimal culture than under a dot-decimal one. A
            ' value beyond the Decimal range throws OverflowException.
            If value Is DBNull.Value Then Me._budget = Nothing Else Me._budget = CDec(value)
        End If

        ' Narrower integer types convert the same way as Int32 through CBool: any nonzero value,
        ' including -1 or 255, gives True.
        If dict.TryGetValue("cashclient", value) Then
            If value Is DBNull.Value Then Me._cashclient = Nothing Else Me._cashclient = CBool(value)
        End If

        ' With a raw assignment into a numeric field, a string such as "12" is parsed by the
        ' runtime conversion, and text that is not a number throws InvalidCastException here
        ' rather than in a CInt call.
        If dict.TryGetValue("clerkno_empno", value) Then
            If value Is DBNull.Value Then Me._clerkno_empno = Nothing Else Me._clerkno_empno = value
        End If

        If dict.TryGetValue("clientofcompany", value) Then
            ' The key is clientofcompany but the field is _clientofcompanyno. The same
            ' key-to-field renaming applies to language, title, edit_user and salestaxoverride, so
            ' renaming a column means changing the key string here, not the field.
            If value Is DBNull.Value Then Me._clientofcompanyno = Nothing Else Me._clientofcompanyno = value
        End If

        If dict.TryGetValue("companyno", value) Then
            ' CStr formats a non-string value, such as a number or date, with the current culture,
            ' so the stored text can differ between machines with different regional settings.
            If value Is DBNull.Value Then Me._companyno = Nothing Else Me._companyno = CStr(value)
        End If

        ' CDec also accepts a Double. A Double NaN or infinity has no Decimal equivalent and
        ' throws OverflowException, leaving every field above this one already changed.
        If dict.TryGetValue("creditlimit", value) Then
            If value Is DBNull.Value Then Me._creditlimit = Nothing Else Me._creditlimit = CDec(value)
        End If

        If dict.TryGetValue("currencyno", value) Then
            If value Is DBNull.Value Then Me._currencyno = Nothing Else Me._currencyno = value
        End If

        ' If _dateaccopen is a non-nullable Date, the Nothing stored for DBNull becomes
        ' Date.MinValue, so an unknown opening date cannot be told apart from that earliest date.
        ' A Nullable(Of Date) field instead ends up with no value.
        If dict.TryGetValue("dateaccopen", value) Then
            If value Is DBNull.Value Then Me._dateaccopen = Nothing Else Me._dateaccopen = value
        End If

        ' The date columns are assigned without CDate, so a DateTime from the provider is stored
        ' unchanged. A text date reaching a Date field is parsed with the current culture, so
        ' "03/04" names a different day under month-first and day-first settings.
        If dict.TryGetValue("datelastbuy", value) Then
            If value Is DBNull.Value Then Me._datelastbuy = Nothing Else Me._datelastbuy = value
        End If

        If dict.TryGetValue("datelastpayment", value) Then
            If value Is DBNull.Value Then Me._datelastpayment = Nothing Else Me._datelastpayment = value
        End If

        If dict.TryGetValue("datelastvisit", value) Then
            If value Is DBNull.Value Then Me._datelastvisit = Nothing Else Me._datelastvisit = value
        End If

        ' CStr returns a String unchanged, including leading or trailing spaces, so any padding a
        ' fixed-width character column carries is kept in the field.
        If dict.TryGetValue("dbcode", value) Then
            If value Is DBNull.Value Then Me._dbcode = Nothing Else Me._dbcode = CStr(value)
        End If

        ' A Decimal 7.5 from the provider goes through CInt to 8, and 6.5 to 6. A fractional
        ' discountno therefore never fails but may land on a neighbouring number.
        If dict.TryGetValue("discountno", value) Then
            If value Is DBNull.Value Then Me._discountno = Nothing Else Me._discountno = CInt(value)
        End If

        ' discountrate stays a Decimal, so a provider value of 0.15 is held exactly as 0.15
        ' without binary floating-point error.
        If dict.TryGetValue("discountrate", value) Then
            If value Is DBNull.Value Then Me._discountrate = Nothing Else Me._discountrate = CDec(value)
        End If

        If dict.TryGetValue("fax", value) Then
            If value Is DBNull.Value Then Me._fax = Nothing Else Me._fax = CStr(value)
        End If

        If dict.TryGetValue("firstname", value) Then
            If value Is DBNull.Value Then Me._firstname = Nothing Else Me._firstname = CStr(value)
        End If

        ' A 64-bit provider value above 2147483647 overflows CInt and throws. That aborts the copy
        ' after every field above this one has already been written.
        If dict.TryGetValue("forecastno", value) Then
            If value Is DBNull.Value Then Me._forecastno = Nothing Else Me._forecastno = CInt(value)
        End If

        If dict.TryGetValue("freightmethodsno", value) Then
            If value Is DBNull.Value Then Me._freightmethodsno = Nothing Else Me._freightmethodsno = value
        End If

        If dict.TryGetValue("groupdifno", value) Then
            If value Is DBNull.Value Then Me._groupdifno = Nothing Else Me._groupdifno = value
        End If

        If dict.TryGetValue("groupno", value) Then
            If value Is DBNull.Value Then Me._groupno = Nothing Else Me._groupno = value
        End If

        If dict.TryGetValue("groupsizeno", value) Then
            If value Is DBNull.Value Then Me._groupsizeno = Nothing Else Me._groupsizeno = value
        End If

        If dict.TryGetValue("initial", value) Then
            If value Is DBNull.Value Then Me._initial = Nothing Else Me._initial = CStr(value)
        End If

        If dict.TryGetValue("interactionno", value) Then
            If value Is DBNull.Value Then Me._interactionno = Nothing Else Me._interactionno = value
        End If

        If dict.TryGetValue("interest", value) Then
            If value Is DBNull.Value Then Me._interest = Nothing Else Me._interest = CDec(value)
        End If

        If dict.TryGetValue("isautoreconcile", value) Then
            If value Is DBNull.Value Then Me._isautoreconcile = Nothing Else Me._isautoreconcile = CBool(value)
        End If

        If dict.TryGetValue("jobfunctionno", value) Then
            If value Is DBNull.Value Then Me._jobfunctionno = Nothing Else Me._jobfunctionno = value
        End If

        If dict.TryGetValue("language", value) Then
            If value Is DBNull.Value Then Me._languageno = Nothing Else Me._languageno = value
        End If

        If dict.TryGetValue("leader", value) Then
            If value Is DBNull.Value Then Me._leader = Nothing Else Me._leader = CBool(value)
        End If

        If dict.TryGetValue("leadratingno", value) Then
            If value Is DBNull.Value Then Me._leadratingno = Nothing Else Me._leadratingno = value
        End If

        If dict.TryGetValue("leadsourceno", value) Then
            If value Is DBNull.Value Then Me._leadsourceno = Nothing Else Me._leadsourceno = value
        End If

        If dict.TryGetValue("leadstatusno", value) Then
            If value Is DBNull.Value Then Me._leadstatusno = Nothing Else Me._leadstatusno = value
        End If

        If dict.TryGetValue("memo", value) Then
            If value Is DBNull.Value Then Me._memo = Nothing Else Me._memo = CStr(value)
        End If

        ' name and nameregistered are copied independently. Neither falls back to the other when
        ' one of them is DBNull or absent.
        If dict.TryGetValue("name", value) Then
            If value Is DBNull.Value Then Me._name = Nothing Else Me._name = CStr(value)
        End If

        If dict.TryGetValue("nameregistered", value) Then
            If value Is DBNull.Value Then Me._nameregistered = Nothing Else Me._nameregistered = CStr(value)
        End If

        If dict.TryGetValue("openitem", value) Then
            If value Is DBNull.Value Then Me._openitem = Nothing Else Me._openitem = CBool(value)
        End If

        If dict.TryGetValue("paidbyno", value) Then
            If value Is DBNull.Value Then Me._paidbyno = Nothing Else Me._paidbyno = value
        End If

        If dict.TryGetValue("password_", value) Then
            If value Is DBNull.Value Then Me._password_ = Nothing Else Me._password_ = CStr(value)
        End If

        If dict.TryGetValue("passwordemailstatement", value) Then
            If value Is DBNull.Value Then Me._passwordemailstatement = Nothing Else Me._passwordemailstatement = CStr(value)
        End If

        If dict.TryGetValue("paymenttermsno", value) Then
            If value Is DBNull.Value Then Me._paymenttermsno = Nothing Else Me._paymenttermsno = value
        End If

        If dict.TryGetValue("pipelineno", value) Then
            If value Is DBNull.Value Then Me._pipelineno = Nothing Else Me._pipelineno = value
        End If

        ' CInt of a Boolean gives -1 for True and 0 for False. A flag delivered as Boolean would
        ' therefore store pricelevel -1, not 1.
        If dict.TryGetValue("pricelevel", value) Then
            If value Is DBNull.Value Then Me._pricelevel = Nothing Else Me._pricelevel = CInt(value)
        End If

        If dict.TryGetValue("rdcheque", value) Then
            If value Is DBNull.Value Then Me._rdcheque = Nothing Else Me._rdcheque = CBool(value)
        End If

        If dict.TryGetValue("rep_empno", value) Then
            If value Is DBNull.Value Then Me._rep_empno = Nothing Else Me._rep_empno = value
        End If

        If dict.TryGetValue("routno_id", value) Then
            If value Is DBNull.Value Then Me._routno_id = Nothing Else Me._routno_id = value
        End If

        If dict.TryGetValue("satisfactionno", value) Then
            If value Is DBNull.Value Then Me._satisfactionno = Nothing Else Me._satisfactionno = value
        End If

        ' Each scan column maps to its own flag, and a missing key leaves that flag alone. A
        ' dictionary holding only some of the scan columns updates just those.
        If dict.TryGetValue("scancreditapp", value) Then
            If value Is DBNull.Value Then Me._scancreditapp = Nothing Else Me._scancreditapp = CBool(value)
        End If

        If dict.TryGetValue("scanguarantee", value) Then
            If value Is DBNull.Value Then Me._scanguarantee = Nothing Else Me._scanguarantee = CBool(value)
        End If

        If dict.TryGetValue("scaniddocument", value) Then
            If value Is DBNull.Value Then Me._scaniddocument = Nothing Else Me._scaniddocument = CBool(value)
        End If

        If dict.TryGetValue("scanlease", value) Then
            If value Is DBNull.Value Then Me._scanlease = Nothing Else Me._scanlease = CBool(value)
        End If

        If dict.TryGetValue("scanproofaddres", value) Then
            If value Is DBNull.Value Then Me._scanproofaddres = Nothing Else Me._scanproofaddres = CBool(value)
        End If

        If dict.TryGetValue("scanrental", value) Then
            If value Is DBNull.Value Then Me._scanrental = Nothing Else Me._scanrental = CBool(value)
        End If

        If dict.TryGetValue("scansundries", value) Then
            If value Is DBNull.Value Then Me._scansundries = Nothing Else Me._scansundries = CBool(value)
        End If

        If dict.TryGetValue("scansurety", value) Then
            If value Is DBNull.Value Then Me._scansurety = Nothing Else Me._scansurety = CBool(value)
        End If

        If dict.TryGetValue("serverno", value) Then
            If value Is DBNull.Value Then Me._serverno = Nothing Else Me._serverno = CInt(value)
        End If

        If dict.TryGetValue("servicecontractno", value) Then
            If value Is DBNull.Value Then Me._servicecontractno = Nothing Else Me._servicecontractno = value
        End If

        ' statusno1 and statusno2 are assigned raw and separately. Nothing here checks that they
        ' differ or relates one to the other.
        If dict.TryGetValue("statusno1", value) Then
            If value Is DBNull.Value Then Me._statusno1 = Nothing Else Me._statusno1 = value
        End If

        If dict.TryGetValue("statusno2", value) Then
            If value Is DBNull.Value Then Me._statusno2 = Nothing Else Me._statusno2 = value
        End If

        If dict.TryGetValue("tel", value) Then
            If value Is DBNull.Value Then Me._tel = Nothing Else Me._tel = CStr(value)
        End If

        If dict.TryGetValue("tillnotice", value) Then
            If value Is DBNull.Value Then Me._tillnotice = Nothing Else Me._tillnotice = CStr(value)
        End If

        If dict.TryGetValue("title", value) Then
            If value Is DBNull.Value Then Me._titleno = Nothing Else Me._titleno = value
        End If

        If dict.TryGetValue("username", value) Then
            If value Is DBNull.Value Then Me._username = Nothing Else Me._username = CStr(value)
        End If

        If dict.TryGetValue("vatregistration", value) Then
            If value Is DBNull.Value Then Me._vatregistration = Nothing Else Me._vatregistration = CStr(value)
        End If

        If dict.TryGetValue("workshopclient", value) Then
            If value Is DBNull.Value Then Me._workshopclient = Nothing Else Me._workshopclient = CBool(value)
        End If

        ' has_dtorder and scandtorder come after workshopclient rather than beside the other scan
        ' flags. The order of these blocks matters only for which fields are already written when
        ' a later conversion throws.
        If dict.TryGetValue("has_dtorder", value) Then
            If value Is DBNull.Value Then Me._has_dtorder = Nothing Else Me._has_dtorder = CBool(value)
        End If

        If dict.TryGetValue("scandtorder", value) Then
            If value Is DBNull.Value Then Me._scandtorder = Nothing Else Me._scandtorder = CBool(value)
        End If

        If dict.TryGetValue("edit_user", value) Then
            If value Is DBNull.Value Then Me._edit_userno = Nothing Else Me._edit_userno = value
        End If

        ' edit_date is assigned raw and is not set to the current time by this method, so the
        ' record keeps whatever timestamp the dictionary supplied.
        If dict.TryGetValue("edit_date", value) Then
            If value Is DBNull.Value Then Me._edit_date = Nothing Else Me._edit_date = value
        End If

        If dict.TryGetValue("identitynumber", value) Then
            If value Is DBNull.Value Then Me._identitynumber = Nothing Else Me._identitynumber = CStr(value)
        End If

        ' The four custom_int columns go through CInt. Each one rejects non-numeric text with
        ' InvalidCastException and rounds fractional input, so 1.5 becomes 2 and 2.5 also becomes
        ' 2.
        If dict.TryGetValue("custom_int_1", value) Then
            If value Is DBNull.Value Then Me._custom_int_1 = Nothing Else Me._custom_int_1 = CInt(value)
        End If

        If dict.TryGetValue("custom_int_2", value) Then
            If value Is DBNull.Value Then Me._custom_int_2 = Nothing Else Me._custom_int_2 = CInt(value)
        End If

        If dict.TryGetValue("custom_int_3", value) Then
            If value Is DBNull.Value Then Me._custom_int_3 = Nothing Else Me._custom_int_3 = CInt(value)
        End If

        If dict.TryGetValue("custom_int_4", value) Then
            If value Is DBNull.Value Then Me._custom_int_4 = Nothing Else Me._custom_int_4 = CInt(value)
        End If

        If dict.TryGetValue("custom_date_1", value) Then
            If value Is DBNull.Value Then Me._custom_date_1 = Nothing Else Me._custom_date_1 = value
        End If

        If dict.TryGetValue("custom_date_2", value) Then
            If value Is DBNull.Value Then Me._custom_date_2 = Nothing Else Me._custom_date_2 = value
        End If

        If dict.TryGetValue("custom_date_3", value) Then
            If value Is DBNull.Value Then Me._custom_date_3 = Nothing Else Me._custom_date_3 = value
        End If

        If dict.TryGetValue("custom_date_4", value) Then
            If value Is DBNull.Value Then Me._custom_date_4 = Nothing Else Me._custom_date_4 = value
        End If

        If dict.TryGetValue("loyaltycard_number", value) Then
            If value Is DBNull.Value Then Me._loyaltycard_number = Nothing Else Me._loyaltycard_number = CStr(value)
        End If

        If dict.TryGetValue("loyaltycard_typeno", value) Then
            If value Is DBNull.Value Then Me._loyaltycard_typeno = Nothing Else Me._loyaltycard_typeno = value
        End If

        ' loyaltycard_points is read with CDec, so fractional points such as 12.5 are kept as
        ' given instead of being rounded the way CInt would round them.
        If dict.TryGetValue("loyaltycard_points", value) Then
            If value Is DBNull.Value Then Me._loyaltycard_points = Nothing Else Me._loyaltycard_points = CDec(value)
        End If

        If dict.TryGetValue("has_image_loyaltycard_holder", value) Then
            If value Is DBNull.Value Then Me._has_image_loyaltycard_holder = Nothing Else Me._has_image_loyaltycard_holder = CBool(value)
        End If

        If dict.TryGetValue("has_image_loyaltycard_signiture", value) Then
            If value Is DBNull.Value Then Me._has_image_loyaltycard_signiture = Nothing Else Me._has_image_loyaltycard_signiture = CBool(value)
        End If

        If dict.TryGetValue("custom_str_1", value) Then
            If value Is DBNull.Value Then Me._custom_str_1 = Nothing Else Me._custom_str_1 = CStr(value)
        End If

        If dict.TryGetValue("custom_str_2", value) Then
            If value Is DBNull.Value Then Me._custom_str_2 = Nothing Else Me._custom_str_2 = CStr(value)
        End If

        If dict.TryGetValue("custom_str_3", value) Then
            If value Is DBNull.Value Then Me._custom_str_3 = Nothing Else Me._custom_str_3 = CStr(value)
        End If

        If dict.TryGetValue("custom_str_4", value) Then
            If value Is DBNull.Value Then Me._custom_str_4 = Nothing Else Me._custom_str_4 = CStr(value)
        End If

        ' The custom_bool columns use CBool, so the text "TRUE" or "false" from a string-typed
        ' source converts whatever its case.
        If dict.TryGetValue("custom_bool_1", value) Then
            If value Is DBNull.Value Then Me._custom_bool_1 = Nothing Else Me._custom_bool_1 = CBool(value)
        End If

        If dict.TryGetValue("custom_bool_2", value) Then
            If value Is DBNull.Value Then Me._custom_bool_2 = Nothing Else Me._custom_bool_2 = CBool(value)
        End If

        If dict.TryGetValue("custom_bool_3", value) Then
            If value Is DBNull.Value Then Me._custom_bool_3 = Nothing Else Me._custom_bool_3 = CBool(value)
        End If

        If dict.TryGetValue("custom_bool_4", value) Then
            If value Is DBNull.Value Then Me._custom_bool_4 = Nothing Else Me._custom_bool_4 = CBool(value)
        End If

        If dict.TryGetValue("webaddress", value) Then
            If value Is DBNull.Value Then Me._webaddress = Nothing Else Me._webaddress = CStr(value)
        End If

        ' The expiry date is stored as given. No comparison with the current date happens here, so
        ' an already expired card loads the same way as a valid one.
        If dict.TryGetValue("loyaltycard_expiry", value) Then
            If value Is DBNull.Value Then Me._loyaltycard_expiry = Nothing Else Me._loyaltycard_expiry = value
        End If

        If dict.TryGetValue("statement_sent_date", value) Then
            If value Is DBNull.Value Then Me._statement_sent_date = Nothing Else Me._statement_sent_date = value
        End If

        If dict.TryGetValue("taxsystemno", value) Then
            If value Is DBNull.Value Then Me._taxsystemno = Nothing Else Me._taxsystemno = value
        End If

        If dict.TryGetValue("webshop_customer_id", value) Then
            If value Is DBNull.Value Then Me._webshop_customer_id = Nothing Else Me._webshop_customer_id = CStr(value)
        End If

        If dict.TryGetValue("webshop_updated", value) Then
            If value Is DBNull.Value Then Me._webshop_updated = Nothing Else Me._webshop_updated = value
        End If

        ' If the field is a plain Decimal, the Nothing stored for DBNull reads as 0, the same as
        ' an explicit zero discount.
        If dict.TryGetValue("automatic_line_discount", value) Then
            If value Is DBNull.Value Then Me._automatic_line_discount = Nothing Else Me._automatic_line_discount = CDec(value)
        End If

        If dict.TryGetValue("dealerno", value) Then
            If value Is DBNull.Value Then Me._dealerno = Nothing Else Me._dealerno = value
        End If

        If dict.TryGetValue("loyaltycard_welcome_sent", value) Then
            If value Is DBNull.Value Then Me._loyaltycard_welcome_sent = Nothing Else Me._loyaltycard_welcome_sent = CBool(value)
        End If

        ' The welcome-sent flag and its date are separate keys. A dictionary can set one without
        ' the other, and this method keeps whatever combination it receives.
        If dict.TryGetValue("loyaltycard_welcome_sent_date", value) Then
            If value Is DBNull.Value Then Me._loyaltycard_welcome_sent_date = Nothing Else Me._loyaltycard_welcome_sent_date = value
        End If

        If dict.TryGetValue("brisavex_enable", value) Then
            If value Is DBNull.Value Then Me._brisavex_enable = Nothing Else Me._brisavex_enable = CBool(value)
        End If

        If dict.TryGetValue("brisavex_apikey", value) Then
            If value Is DBNull.Value Then Me._brisavex_apikey = Nothing Else Me._brisavex_apikey = CStr(value)
        End If

        ' brisavex_pricelist and brisavex_pricelevel both go through CInt. Each keeps the same
        ' Int32 range and round-half-to-even behaviour as the other integer columns.
        If dict.TryGetValue("brisavex_pricelist", value) Then
            If value Is DBNull.Value Then Me._brisavex_pricelist = Nothing Else Me._brisavex_pricelist = CInt(value)
        End If

        If dict.TryGetValue("brisavex_pricelevel", value) Then
            If value Is DBNull.Value Then Me._brisavex_pricelevel = Nothing Else Me._brisavex_pricelevel = CInt(value)
        End If

        If dict.TryGetValue("defaultwarehouseno", value) Then
            If value Is DBNull.Value Then Me._defaultwarehouseno = Nothing Else Me._defaultwarehouseno = value
        End If

        If dict.TryGetValue("salestaxoverride", value) Then
            If value Is DBNull.Value Then Me._salestaxoverrideno = Nothing Else Me._salestaxoverrideno = value
        End If

        If dict.TryGetValue("order_required", value) Then
            If value Is DBNull.Value Then Me._order_required = Nothing Else Me._order_required = CBool(value)
        End If

        If dict.TryGetValue("birthday_day", value) Then
            ' Day and month are taken as separate integers with no range check here, so a
            ' combination such as day 31 with month 2 is accepted as it stands.
            If value Is DBNull.Value Then Me._birthday_day = Nothing Else Me._birthday_day = CInt(value)
        End If

        ' Month is converted separately from day. If birthday_day converted but this key fails,
        ' the record is left holding the new day with the old month.
        If dict.TryGetValue("birthday_month", value) Then
            If value Is DBNull.Value Then Me._birthday_month = Nothing Else Me._birthday_month = CInt(value)
        End If

        If dict.TryGetValue("email_invoice_automatically", value) Then
            If value Is DBNull.Value Then Me._email_invoice_automatically = Nothing Else Me._email_invoice_automatically = CBool(value)
        End If

        If dict.TryGetValue("email_receipt_automatically", value) Then
            If value Is DBNull.Value Then Me._email_receipt_automatically = Nothing Else Me._email_receipt_automatically = CBool(value)
        End If

        ' allocation_type and pricing_type are stored as free text. This method does not check
        ' them against any set of allowed values.
        If dict.TryGetValue("allocation_type", value) Then
            If value Is DBNull.Value Then Me._allocation_type = Nothing Else Me._allocation_type = CStr(value)
        End If

        If dict.TryGetValue("pricing_type", value) Then
            If value Is DBNull.Value Then Me._pricing_type = Nothing Else Me._pricing_type = CStr(value)
        End If

        ' pricing_markup is converted with CDec independently of pricing_type. A markup is stored
        ' whatever the type text says.
        If dict.TryGetValue("pricing_markup", value) Then
            If value Is DBNull.Value Then Me._pricing_markup = Nothing Else Me._pricing_markup = CDec(value)
        End If

        If dict.TryGetValue("pricecontractno", value) Then
            If value Is DBNull.Value Then Me._pricecontractno = Nothing Else Me._pricecontractno = value
        End If

        If dict.TryGetValue("verification_password", value) Then
            If value Is DBNull.Value Then Me._verification_password = Nothing Else Me._verification_password = CStr(value)
        End If

        If dict.TryGetValue("webgroupno", value) Then
            If value Is DBNull.Value Then Me._webgroupno = Nothing Else Me._webgroupno = value
        End If

        ' note is the last key read. When it is absent the method returns with every earlier field
        ' as the steps above left it. No step after the copy validates the fields or rolls them
        ' back.
        If dict.TryGetValue("note", value) Then
            If value Is DBNull.Value Then Me._note = Nothing Else Me._note = CStr(value)
        End If

    End Sub


End Class
End Namespace
