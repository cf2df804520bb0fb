' Holds one customer row of a Firebird lookup query and moves its values between a data reader
' row, a dictionary keyed by lower-case column name, and change-announcing properties.
' _FromSQLReader and _FromDictionary write the private fields directly, _ToDictionary reads them
' back under the same keys, and _Fields gives each key its .NET type. A property setter stores a
' value and calls the base class's PropertyHasChanged only when it differs from the one held.
' __SQL_Select_All builds the columns by joining DBMASTER to lookup tables, grouped sets and
' single-row subqueries, and __SQL_Count_All counts the rows of that same text.
Imports System.Runtime.Serialization

Namespace Queries

    ''' <summary>
    ''' One customer row of the lookup query below, with a backing field and a change-notifying
    ''' property per column. The same 96 names recur in the fields, the properties, _Fields,
    ''' _FromDictionary, _ToDictionary, _FromSQLReader and both SQL texts. A column left out of one
    ''' of these is skipped on load or missing from the dictionary, and nothing reports it.
    ''' </summary>
    Public Class customer_crm_lookup
        Inherits DDBaseGeneric(Of customer_crm_lookup)

        ''' <summary>
        ''' The three loaders write these fields directly, bypassing the setters. Integer? and Date?
        ''' fields hold a NULL column as Nothing. Boolean and Decimal fields cannot, so a NULL there
        ''' loads as False or 0 and looks the same as a stored False or 0.
        ''' </summary>
        Private _custno As Integer?
        ''' <summary>
        ''' Reference and Nullable fields start as Nothing, Boolean fields as False and Decimal
        ''' fields as 0. Neither loader clears the object before writing. On a new object, every
        ''' column a loader does not supply keeps that starting value. On a reused object it keeps
        ''' the value from the previous load. An object reused for a second customer with an
        ''' incomplete colidx can therefore still hold some of the first customer's values.
        ''' </summary>
        Private _dbcode As String
        Private _initial As String
        Private _name As String
        Private _firstname As String
        Private _nameregistered As String
        ''' <summary>
        ''' Filled from DBMASTER.REP_EMPNO itself, not from the EMPLOYEES join. When the stored
        ''' number matches no employee, this field still holds the number while _rep_empcode is
        ''' Nothing. A number held here therefore does not show that the employee row exists.
        ''' </summary>
        Private _rep_empno As Integer?
        ''' <summary>
        ''' The date fields hold whatever DateTime the reader or dictionary supplies, including the
        ''' time of day and the DateTimeKind. Nothing in this class strips the time or converts
        ''' between zones. Two values on the same calendar day with different times therefore count
        ''' as different in the setters and raise a change notice.
        ''' </summary>
        Private _dateaccopen As Date?
        Private _datelastvisit As Date?
        Private _datelastpayment As Date?
        Private _datelastbuy As Date?
        ''' <summary>
        ''' Holds Nothing rather than a huge count when the last buy date falls in year 1, because
        ''' the select turns that case into NULL. Only year 1 is caught; a date in year 2 still
        ''' produces a very large count. A NULL DATELASTBUY also ends as Nothing: the year test is
        ''' then NULL, so the iif takes its else branch, and TODAY minus NULL is NULL.
        ''' </summary>
        Private _dayssincebought As Integer?
        Private _language As Integer?
        ''' <summary>
        ''' The four flags from here to _cashclient are DBMASTER columns of the same names. They are
        ''' selected directly with no lookup join, so after a reader load they hold exactly the
        ''' stored flags.
        ''' </summary>
        Private _aktief As Boolean
        Private _is_suspended As Boolean
        Private _leader As Boolean
        Private _cashclient As Boolean
        Private _forecastno As Integer?
        ''' <summary>
        ''' The texts from here to _area are names taken from joined lookup tables by the numbers
        ''' DBMASTER stores. Those numbers are not selected. Apart from the route, whose ID is kept
        ''' in _dbroute_id, an object cannot tell which lookup row a name came from. Setting one of
        ''' these texts changes only the text in memory, and no number goes with it.
        ''' </summary>
        Private _groupdif As String
        Private _groupsize As String
        Private _groups As String
        Private _leadstatus As String
        Private _interactions As String
        Private _leadrating As String
        Private _leadsource As String
        Private _dbstatus1 As String
        Private _dbstatus2 As String
        Private _typediscount As String
        Private _route As String
        Private _pipeline As String
        Private _area As String
        ''' <summary>
        ''' Filled from the joined DBROUTE row rather than from DBMASTER.ROUTNO_ID. After a reader
        ''' load it can only hold an ID that existed in DBROUTE when the query ran. A ROUTNO_ID
        ''' pointing at no route shows up here as Nothing, not as that number.
        ''' </summary>
        Private _dbroute_id As Integer?
        ''' <summary>
        ''' A Decimal keeps the scale it was loaded with, so 10 and 10.00 stay distinct when
        ''' formatted even though the setter treats them as the same amount. The same holds for
        ''' every Decimal field below: _firstinvoice_due, _creditlimit, and the growth and
        ''' average-sales figures.
        ''' </summary>
        Private _loyaltycard_points As Decimal
        Private _cardname As String
        ''' <summary>
        ''' A raw number from DBMASTER.PRICELEVEL. The select joins no price list table for it, so
        ''' no name comes with it, and nothing here checks that the level exists anywhere.
        ''' </summary>
        Private _pricelevel As Integer?
        Private _loyaltycard_expiry As Date?
        ''' <summary>
        ''' Not a stored column. The select always returns 0 for it, so every row loaded by that
        ''' query starts unselected.
        ''' </summary>
        Private _selected As Boolean
        ''' <summary>
        ''' After a reader load, the fields from here to _zipcode never mix two addresses. add1 to
        ''' add3, zipcode, and the suburb, town and province lookups all hang off the single
        ''' DBMASTERADDRESS row the select picks. _countryname falls back only to the province of
        ''' that same row.
        ''' </summary>
        Private _add1 As String
        Private _add2 As String
        Private _add3 As String
        Private _suburb As String
        Private _town As String
        Private _province As String
        Private _countryname As String
        Private _zipcode As String
        ''' <summary>
        ''' _rep_empcode and _clerk_empcode come from two separate aliases of EMPLOYEES, matched on
        ''' different DBMASTER columns. When the rep and the clerk are the same employee, both
        ''' fields hold the same code. When only one number matches, only that field is filled.
        ''' </summary>
        Private _rep_empcode As String
        Private _clerk_empcode As String
        ''' <summary>
        ''' _firstinvoicedate and _firstinvoice_due are read from one INV_INVOICE row, the one whose
        ''' number finv picks, so after a reader load they describe the same invoice. A customer
        ''' with no invoices has no finv row at all. finv's WHERE needs an invoice date equal to the
        ''' customer's minimum, and a NULL from the outer join never equals anything. The later
        ''' outer joins then give NULL for both columns.
        ''' </summary>
        Private _firstinvoicedate As Date?
        Private _firstinvoice_due As Decimal
        ''' <summary>
        ''' Holds the maximum CONVERSATIONDATE. With conversations on two dates, the later date is
        ''' kept whichever was recorded last. Conversation rows whose CUSTNO is NULL form their own
        ''' group in that subquery, but that group never joins to a customer.
        ''' </summary>
        Private _lastconversationdate As Date?
        ''' <summary>
        ''' Text from CRMASTER, found by matching DBMASTER.DEALERNO to CRMASTER.creditorno. The
        ''' dealer is looked up among creditor rows, not customer rows, and the dealer number itself
        ''' is not among the selected columns.
        ''' </summary>
        Private _dealer_crcode As String
        ''' <summary>
        ''' Read straight from DBMASTER.CREDITLIMIT. No member here compares it with a balance or an
        ''' invoice amount, and the setter accepts any Decimal, negative values included.
        ''' </summary>
        Private _creditlimit As Decimal
        Private _brisavex_enable As Boolean
        ''' <summary>
        ''' _interval and _recurinvoicenos both come from INV_RECUR_INVOICE, but through two
        ''' different joins: a grouped set that takes maxima, and the rinv set that lists numbers.
        ''' Example: recurring invoice 12 with interval 30 and invoice 15 with interval 7 give an
        ''' interval of 30, which belongs to invoice 12. The list beside it holds both 12 and 15.
        ''' </summary>
        Private _interval As Integer?
        Private _vatregistration As String
        Private _companyno As String
        ''' <summary>
        ''' _has_email and _emailaddress come from two different subqueries over DBCONTACTDETAIL,
        ''' and no code ties them together. Example: contact 5 has no address, and contact 9 has an
        ''' address containing @ with ALLOWEMAIL 1. That gives has_email True, while emailaddress
        ''' comes from whichever single row the ROWS 1 subquery returns. If that row is contact 5,
        ''' emailaddress is Nothing.
        ''' </summary>
        Private _has_email As Boolean
        Private _branch_name As String
        Private _warehouse_name As String
        ''' <summary>
        ''' Stored separately and without a year. birthday_thisyear is the only member that combines
        ''' them, and it reads them through the properties on each call.
        ''' </summary>
        Private _birthday_day As Integer?
        Private _birthday_month As Integer?
        Private _order_required As Boolean
        ''' <summary>
        ''' Comes from DBMASTER.TEL, not from the contact detail row that supplies _emailaddress, so
        ''' the phone number and the address can belong to different records.
        ''' </summary>
        Private _tel As String
        Private _email_invoice_automatically As Boolean
        ''' <summary>
        ''' The only field read through the DBMASTER self-join; DBMASTER.PAIDBYNO itself is not
        ''' selected. A customer whose PAIDBYNO is its own CUSTNO gets its own DBCODE here, because
        ''' the join matches on CUSTNO alone.
        ''' </summary>
        Private _paidby_dbcode As String
        Private _allocation_type As String
        Private _emailaddress As String
        Private _tax_override_description As String
        Private _identitynumber As String
        ''' <summary>
        ''' Holds only the 0/1 flag the select derives. A VERIFICATION_PASSWORD of three spaces
        ''' trims to an empty string and counts as no PIN, giving False here. Nothing in this class
        ''' can return the value the flag was derived from.
        ''' </summary>
        Private _has_pin As Boolean
        Private _webgroupname As String
        ''' <summary>
        ''' The growth and average-sales fields are also a constant 0 from the select. They hold
        ''' other values only after assignment through a property or _FromDictionary.
        ''' </summary>
        Private _growth_12m As Decimal
        Private _growth_6m As Decimal
        Private _growth_3m As Decimal
        Private _avg_sales_12m As Decimal
        Private _avg_sales_6m As Decimal
        Private _avg_sales_3m As Decimal
        ''' <summary>
        ''' Text taken directly from DBMASTER. _tax_system_description and
        ''' _tax_override_description, by contrast, are descriptions read from C_TAX_SYSTEM and
        ''' C_VATTABLE through stored numbers.
        ''' </summary>
        Private _pricing_type As String
        Private _tax_system_description As String
        ''' <summary>
        ''' A single String, not a collection. A caller that needs the separate invoice numbers has
        ''' to split the text, and the order of the numbers inside it may differ between loads.
        ''' </summary>
        Private _recurinvoicenos As String
        ''' <summary>
        ''' The sixteen custom fields come in four groups of four, one group per type. Every list in
        ''' the class declares, maps and loads them in the same group order: flags, texts, numbers,
        ''' dates.
        ''' </summary>
        Private _custom_bool_1 As Boolean
        Private _custom_bool_2 As Boolean
        Private _custom_bool_3 As Boolean
        Private _custom_bool_4 As Boolean
        Private _custom_str_1 As String
        Private _custom_str_2 As String
        Private _custom_str_3 As String
        Private _custom_str_4 As String
        Private _custom_int_1 As Integer?
        Private _custom_int_2 As Integer?
        Private _custom_int_3 As Integer?
        Private _custom_int_4 As Integer?
        Private _custom_date_1 As Date?
        Private _custom_date_2 As Date?
        Private _custom_date_3 As Date?
        Private _custom_date_4 As Date?

        ''' <summary>
        ''' This year's birthday, built from birthday_day and birthday_month. It is Nothing when
        ''' either part is Nothing or 0. A day past the month's end is pulled back to the end. With
        ''' a month end of 30, a stored day of 31 becomes 30, and days at or below the end pass
        ''' through unchanged. The year is Date.Today.Year, so the result moves on at the turn of
        ''' the year without any field changing. It is computed on every read and is not in _Fields,
        ''' the dictionary or the query.
        ''' </summary>
        Public ReadOnly Property birthday_thisyear() As Date?
            Get
                ' Any exception from DateLastDayOfMonth or DateSerial is turned into Nothing, so
                ' reading this property never throws.
                Try
                    ' Both parts are tested for a value first. That way the <> comparisons below
                    ' never see Nothing, and the conversion to Integer cannot fail for a missing
                    ' value.
                    If birthday_day.HasValue And birthday_month.HasValue Then
                        ' A stored 0 in either part is treated like NULL and yields Nothing.
                        If birthday_day <> 0 And birthday_month <> 0 Then
                            ' day is a local copy, so the clamping below never writes back to
                            ' birthday_day. The stored day stays as it was even when the result
                            ' uses a smaller one.
                            Dim day As Integer = birthday_day
                            ' First day of the birthday month in the current year, passed to
                            ' DateLastDayOfMonth. Only the Day of the result is used, as the upper
                            ' limit for the day.
                            Dim lastdayofmonth As Date = AppCore.Utils.DateLastDayOfMonth(DateSerial(Date.Today.Year, birthday_month, 1))
                            ' Example: day 31 in a month whose end is day 30 becomes 30.
                            If day > lastdayofmonth.Day Then
                                ' Example: the Day of the month-end value is 28 and the stored day
                                ' is 30. day becomes 28, and the date built below falls on the
                                ' 28th of the birthday month. Next year the same fields may
                                ' produce a different day, because the month end is looked up
                                ' again in the new year.
                                day = lastdayofmonth.Day
                            End If
                            ' Uses the clamped day and the same year as the month-end lookup
                            ' above.
                            Return DateSerial(Date.Today.Year, birthday_month, day)
                        End If
                    End If
                Catch ex As Exception
                    ' A failure inside the Try returns the same Nothing as a missing birthday. A
                    ' caller cannot tell the two apart, and the exception is not passed on or
                    ' recorded here.
                    Return Nothing
                End Try
                ' Reached when a part is Nothing or 0.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A fixed literal, returned unchanged. IgnoreDataMember keeps it out of serialized data.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "96e9cbfa3a9e4f91a011003ee6e2509238261b4a"
            End Get
        End Property

        ''' <summary>
        ''' The rows come from the multi-table select in __SQL_Select_All, so no single table is
        ''' named.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                ' Nothing here, whereas __pkcolname returns an empty string. The two members
                ' signal the absence of a single table and key in different forms.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The getter always returns Nothing and the setter discards its value. A caller that sets
        ''' a key and reads it back gets Nothing.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        ''' <summary>
        ''' An empty column name, consistent with the primary key above.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Customer number from DBMASTER.CUSTNO. Every grouped set and ROWS 1 subquery in the
        ''' select is matched on it. Like all properties here it is Overridable, but the loaders
        ''' write the backing field, so an override does not run on load.
        ''' </summary>
        <DataMember>
        Public Overridable Property custno As Integer?
            Get
                ' Every getter in this class returns its backing field and loads nothing. A
                ' property reads Nothing, False or 0 until a loader or setter has put a value
                ' there.
                Return _custno
            End Get
            Set(ByVal value As Integer?)
                ' Setter pattern shared by every Integer? and Date? property. Assigning Nothing
                ' counts as a change only when a value was held. Otherwise Nullable Equals
                ' compares with the held value, and a held Nothing never equals a real value.
                ' Assigning the current value again raises nothing.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custno.HasValue Then changed = True
                ElseIf Not value.Equals(_custno) Then
                    changed = True
                End If
                If changed Then
                    ' The field is stored before PropertyHasChanged runs, so a handler that reads
                    ' the property back sees the new value.
                    _custno = value
                    ' The name passed is the property name, in the same lower case used for the
                    ' _Fields and dictionary keys. Each setter passes its own property's name.
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.DBCODE as stored. The paidby_dbcode property reads this same column from the
        ''' paying customer's row, so several customers paid by one account all show that account's
        ''' code there.
        ''' </summary>
        <DataMember>
        Public Overridable Property dbcode As String
            Get
                Return _dbcode
            End Get
            Set(ByVal value As String)
                ' Setter pattern shared by every String property. String.Equals is ordinal and
                ' case-sensitive, so changing only the letter case, for example abc to ABC, counts
                ' as a change and raises the notice.
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_dbcode) Then
                    changed = True
                End If
                If changed Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.INITIAL, held exactly as returned. Nothing here trims it, changes its case or
        ''' limits its length.
        ''' </summary>
        <DataMember>
        Public Overridable Property initial As String
            Get
                Return _initial
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _initial IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_initial) Then
                    changed = True
                End If
                If changed Then
                    _initial = value
                    PropertyHasChanged("initial")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.NAME. The select has no ORDER BY, so rows, and with them names, arrive in
        ''' whatever order the database returns them. Any sorting has to happen after loading.
        ''' </summary>
        <DataMember>
        Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _name IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_name) Then
                    changed = True
                End If
                If changed Then
                    _name = value
                    PropertyHasChanged("name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.FIRSTNAME, kept apart from name. No member here joins the two into one display
        ''' string.
        ''' </summary>
        <DataMember>
        Public Overridable Property firstname As String
            Get
                Return _firstname
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _firstname IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_firstname) Then
                    changed = True
                End If
                If changed Then
                    _firstname = value
                    PropertyHasChanged("firstname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.NAMEREGISTERED, passed through as text with no link to name or firstname.
        ''' Setting one of the three leaves the others alone.
        ''' </summary>
        <DataMember>
        Public Overridable Property nameregistered As String
            Get
                Return _nameregistered
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _nameregistered IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_nameregistered) Then
                    changed = True
                End If
                If changed Then
                    _nameregistered = value
                    PropertyHasChanged("nameregistered")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Employee number from DBMASTER. rep_empcode carries the EMPCODE of the same employee and
        ''' is Nothing when no EMPLOYEES row matches.
        ''' </summary>
        <DataMember>
        Public Overridable Property rep_empno As Integer?
            Get
                ' Set independently of rep_empcode. Assigning a new number here leaves the old
                ' employee's code in rep_empcode until the row is loaded again.
                Return _rep_empno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                ' Trace: the field holds 7 and 8 is assigned. value has a value, so the ElseIf
                ' runs; 8 does not equal 7, so changed is True, 8 is stored and the notice goes
                ' out. Assigning 8 again then finds them equal and does nothing.
                If Not value.HasValue Then
                    If _rep_empno.HasValue Then changed = True
                ElseIf Not value.Equals(_rep_empno) Then
                    changed = True
                End If
                If changed Then
                    _rep_empno = value
                    PropertyHasChanged("rep_empno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.DATEACCOPEN, read with GetDateTime by the reader loader and stored unchanged.
        ''' No member here checks it against the other dates.
        ''' </summary>
        <DataMember>
        Public Overridable Property dateaccopen As Date?
            Get
                Return _dateaccopen
            End Get
            Set(ByVal value As Date?)
                ' Date? equality compares ticks only and ignores DateTimeKind. Assigning the same
                ' instant with a different Kind therefore raises nothing and keeps the old Kind.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _dateaccopen.HasValue Then changed = True
                ElseIf Not value.Equals(_dateaccopen) Then
                    changed = True
                End If
                If changed Then
                    _dateaccopen = value
                    PropertyHasChanged("dateaccopen")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.DATELASTVISIT as stored. It is not derived from visit or conversation rows in
        ''' the select.
        ''' </summary>
        <DataMember>
        Public Overridable Property datelastvisit As Date?
            Get
                Return _datelastvisit
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _datelastvisit.HasValue Then changed = True
                ElseIf Not value.Equals(_datelastvisit) Then
                    changed = True
                End If
                If changed Then
                    _datelastvisit = value
                    PropertyHasChanged("datelastvisit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.DATELASTPAYMENT as stored. The select reads no payment table for it.
        ''' </summary>
        <DataMember>
        Public Overridable Property datelastpayment As Date?
            Get
                Return _datelastpayment
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _datelastpayment.HasValue Then changed = True
                ElseIf Not value.Equals(_datelastpayment) Then
                    changed = True
                End If
                If changed Then
                    _datelastpayment = value
                    PropertyHasChanged("datelastpayment")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.DATELASTBUY, which is also the input of the select's DaysSinceBought
        ''' expression. A date in year 1 still loads here as that date, while dayssincebought gets
        ''' Nothing for the same row.
        ''' </summary>
        <DataMember>
        Public Overridable Property datelastbuy As Date?
            Get
                Return _datelastbuy
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _datelastbuy.HasValue Then changed = True
                ElseIf Not value.Equals(_datelastbuy) Then
                    changed = True
                End If
                If changed Then
                    _datelastbuy = value
                    PropertyHasChanged("datelastbuy")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The select computes this as the server's date minus DATELASTBUY, so a last buy three
        ''' days earlier gives 3. A NULL DATELASTBUY, or one in year 1, gives NULL, which loads as
        ''' Nothing. The count is fixed at load time and does not follow later changes to
        ''' datelastbuy.
        ''' </summary>
        <DataMember>
        Public Overridable Property dayssincebought As Integer?
            Get
                Return _dayssincebought
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _dayssincebought.HasValue Then changed = True
                ElseIf Not value.Equals(_dayssincebought) Then
                    changed = True
                End If
                If changed Then
                    _dayssincebought = value
                    PropertyHasChanged("dayssincebought")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.LANGUAGE as a number. No language table is joined, so the number carries no
        ''' text in this class.
        ''' </summary>
        <DataMember>
        Public Overridable Property language As Integer?
            Get
                Return _language
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _language.HasValue Then changed = True
                ElseIf Not value.Equals(_language) Then
                    changed = True
                End If
                If changed Then
                    _language = value
                    PropertyHasChanged("language")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.AKTIEF. The reader loader reads it with GetBoolean, so the data provider
        ''' decides how the stored value maps to True or False.
        ''' </summary>
        <DataMember>
        Public Overridable Property aktief As Boolean
            Get
                Return _aktief
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' Setter pattern shared by every Boolean property: a plain inequality test, so
                ' assigning the current value raises nothing.
                If _aktief <> value Then changed = True
                If changed Then
                    _aktief = value
                    PropertyHasChanged("aktief")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.IS_SUSPENDED, kept apart from aktief. Nothing here makes either flag depend on
        ''' the other, so a row can be both active and suspended.
        ''' </summary>
        <DataMember>
        Public Overridable Property is_suspended As Boolean
            Get
                Return _is_suspended
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _is_suspended <> value Then changed = True
                If changed Then
                    _is_suspended = value
                    PropertyHasChanged("is_suspended")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.LEADER, passed through as a plain flag with no lookup and no effect on other
        ''' fields.
        ''' </summary>
        <DataMember>
        Public Overridable Property leader As Boolean
            Get
                Return _leader
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _leader <> value Then changed = True
                If changed Then
                    _leader = value
                    PropertyHasChanged("leader")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.CASHCLIENT. Setting it changes no other field; creditlimit, for example, keeps
        ''' its value.
        ''' </summary>
        <DataMember>
        Public Overridable Property cashclient As Boolean
            Get
                Return _cashclient
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _cashclient <> value Then changed = True
                If changed Then
                    _cashclient = value
                    PropertyHasChanged("cashclient")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.FORECASTNO as a raw number. No forecast table is joined, so no description goes
        ''' with it.
        ''' </summary>
        <DataMember>
        Public Overridable Property forecastno As Integer?
            Get
                Return _forecastno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _forecastno.HasValue Then changed = True
                ElseIf Not value.Equals(_forecastno) Then
                    changed = True
                End If
                If changed Then
                    _forecastno = value
                    PropertyHasChanged("forecastno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lookup name joined by number, like groupsize, leadstatus, interactions, leadrating,
        ''' leadsource, dbstatus1, dbstatus2 and area. The join is a LEFT join, so an unmatched
        ''' number leaves the name Nothing while the customer row still loads.
        ''' </summary>
        <DataMember>
        Public Overridable Property groupdif As String
            Get
                Return _groupdif
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _groupdif IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_groupdif) Then
                    changed = True
                End If
                If changed Then
                    _groupdif = value
                    PropertyHasChanged("groupdif")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBGROUPSIZE.DESCRIPTION, found through DBMASTER.GROUPSIZENO.
        ''' </summary>
        <DataMember>
        Public Overridable Property groupsize As String
            Get
                Return _groupsize
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _groupsize IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_groupsize) Then
                    changed = True
                End If
                If changed Then
                    _groupsize = value
                    PropertyHasChanged("groupsize")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Taken from DBGROUPS.display_text rather than a DESCRIPTION column. pipeline likewise
        ''' comes from DBSALESPIPELINE.display_text.
        ''' </summary>
        <DataMember>
        Public Overridable Property groups As String
            Get
                Return _groups
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _groups IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_groups) Then
                    changed = True
                End If
                If changed Then
                    _groups = value
                    PropertyHasChanged("groups")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBLEADSTATUS.DESCRIPTION, found through DBMASTER.LEADSTATUSNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property leadstatus As String
            Get
                Return _leadstatus
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _leadstatus IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_leadstatus) Then
                    changed = True
                End If
                If changed Then
                    _leadstatus = value
                    PropertyHasChanged("leadstatus")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBINTERACTIONS.DESCRIPTION, found through DBMASTER.INTERACTIONNO. It is a single
        ''' looked-up name, not a list or count of interactions.
        ''' </summary>
        <DataMember>
        Public Overridable Property interactions As String
            Get
                Return _interactions
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _interactions IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_interactions) Then
                    changed = True
                End If
                If changed Then
                    _interactions = value
                    PropertyHasChanged("interactions")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBLEADRATING.DESCRIPTION, found through DBMASTER.LEADRATINGNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property leadrating As String
            Get
                Return _leadrating
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _leadrating IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_leadrating) Then
                    changed = True
                End If
                If changed Then
                    _leadrating = value
                    PropertyHasChanged("leadrating")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBLEADSOURCE.DESCRIPTION, found through DBMASTER.LEADSOURCENO.
        ''' </summary>
        <DataMember>
        Public Overridable Property leadsource As String
            Get
                Return _leadsource
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _leadsource IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_leadsource) Then
                    changed = True
                End If
                If changed Then
                    _leadsource = value
                    PropertyHasChanged("leadsource")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBSTATUS1.DESCRIPTION, found through DBMASTER.STATUSNO1.
        ''' </summary>
        <DataMember>
        Public Overridable Property dbstatus1 As String
            Get
                Return _dbstatus1
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dbstatus1 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_dbstatus1) Then
                    changed = True
                End If
                If changed Then
                    _dbstatus1 = value
                    PropertyHasChanged("dbstatus1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBSTATUS2.DESCRIPTION, found through DBMASTER.STATUSNO2. It comes from a table separate
        ''' from the one behind dbstatus1, so equal numbers in the two columns can give different
        ''' texts.
        ''' </summary>
        <DataMember>
        Public Overridable Property dbstatus2 As String
            Get
                Return _dbstatus2
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dbstatus2 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_dbstatus2) Then
                    changed = True
                End If
                If changed Then
                    _dbstatus2 = value
                    PropertyHasChanged("dbstatus2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' TYPEDISCOUNT of the DBDISCOUNTTYPE row at DBMASTER.DISCOUNTNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property typediscount As String
            Get
                Return _typediscount
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _typediscount IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_typediscount) Then
                    changed = True
                End If
                If changed Then
                    _typediscount = value
                    PropertyHasChanged("typediscount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBROUTE.DESCRIPTION of the row matched on DBMASTER.ROUTNO_ID. Setting it does not touch
        ''' dbroute_id, so after an edit the two can name different routes.
        ''' </summary>
        <DataMember>
        Public Overridable Property route As String
            Get
                Return _route
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _route IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_route) Then
                    changed = True
                End If
                If changed Then
                    _route = value
                    PropertyHasChanged("route")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Found through DBMASTER.PIPELINENO. Setting it changes only this text, not any pipeline
        ''' number.
        ''' </summary>
        <DataMember>
        Public Overridable Property pipeline As String
            Get
                Return _pipeline
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _pipeline IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_pipeline) Then
                    changed = True
                End If
                If changed Then
                    _pipeline = value
                    PropertyHasChanged("pipeline")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBAREA.DESCRIPTION, found through DBMASTER.AREANO.
        ''' </summary>
        <DataMember>
        Public Overridable Property area As String
            Get
                Return _area
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _area IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_area) Then
                    changed = True
                End If
                If changed Then
                    _area = value
                    PropertyHasChanged("area")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBROUTE.ID from the same joined row as route's DESCRIPTION. Both are Nothing when
        ''' DBMASTER.ROUTNO_ID matches no route.
        ''' </summary>
        <DataMember>
        Public Overridable Property dbroute_id As Integer?
            Get
                Return _dbroute_id
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _dbroute_id.HasValue Then changed = True
                ElseIf Not value.Equals(_dbroute_id) Then
                    changed = True
                End If
                If changed Then
                    _dbroute_id = value
                    PropertyHasChanged("dbroute_id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A NULL point balance loads as 0, the same as a balance of 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property loyaltycard_points As Decimal
            Get
                Return _loyaltycard_points
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Setter pattern shared by every Decimal property. <> compares numeric value and
                ' ignores scale, so 1.0 and 1.00 are equal. Assigning 1.00 over 1.0 raises no
                ' notice and keeps the stored 1.0.
                If _loyaltycard_points <> value Then changed = True
                If changed Then
                    _loyaltycard_points = value
                    PropertyHasChanged("loyaltycard_points")
                End If
            End Set
        End Property

        ''' <summary>
        ''' CARDNAME of the loyalty card type at DBMASTER.LOYALTYCARD_TYPENO. The points and expiry
        ''' come from DBMASTER itself.
        ''' </summary>
        <DataMember>
        Public Overridable Property cardname As String
            Get
                Return _cardname
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _cardname IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_cardname) Then
                    changed = True
                End If
                If changed Then
                    _cardname = value
                    PropertyHasChanged("cardname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.PRICELEVEL, a plain number with no range check in the setter.
        ''' </summary>
        <DataMember>
        Public Overridable Property pricelevel As Integer?
            Get
                Return _pricelevel
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _pricelevel.HasValue Then changed = True
                ElseIf Not value.Equals(_pricelevel) Then
                    changed = True
                End If
                If changed Then
                    _pricelevel = value
                    PropertyHasChanged("pricelevel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.LOYALTYCARD_EXPIRY. It loads even when no loyalty card type matches and
        ''' cardname is Nothing, and no member compares it with today.
        ''' </summary>
        <DataMember>
        Public Overridable Property loyaltycard_expiry As Date?
            Get
                Return _loyaltycard_expiry
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _loyaltycard_expiry.HasValue Then changed = True
                ElseIf Not value.Equals(_loyaltycard_expiry) Then
                    changed = True
                End If
                If changed Then
                    _loyaltycard_expiry = value
                    PropertyHasChanged("loyaltycard_expiry")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The query always supplies 0, so this state lives only in the object and its dictionary.
        ''' </summary>
        <DataMember>
        Public Overridable Property selected As Boolean
            Get
                ' The selection lives only in memory. A reader load with the shown select writes
                ' the constant 0 back over it, so a selection made before a reload is lost.
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _selected <> value Then changed = True
                If changed Then
                    _selected = value
                    PropertyHasChanged("selected")
                End If
            End Set
        End Property

        ''' <summary>
        ''' add1 to add3 and zipcode come from one DBMASTERADDRESS row of the customer. Its address
        ''' type DESCRIPTION, trimmed and lower-cased, must be bill to or billing, so text such as "
        ''' Billing " also matches. With several such rows, ROWS 1 without ORDER BY leaves the
        ''' choice to the database. With none, every address field, suburb, town and province
        ''' included, is Nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property add1 As String
            Get
                Return _add1
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _add1 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_add1) Then
                    changed = True
                End If
                If changed Then
                    _add1 = value
                    PropertyHasChanged("add1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTERADDRESS.ADD2 of the chosen billing address, Nothing when the customer has none.
        ''' </summary>
        <DataMember>
        Public Overridable Property add2 As String
            Get
                Return _add2
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _add2 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_add2) Then
                    changed = True
                End If
                If changed Then
                    _add2 = value
                    PropertyHasChanged("add2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTERADDRESS.ADD3 of the chosen billing address, Nothing when the customer has none.
        ''' </summary>
        <DataMember>
        Public Overridable Property add3 As String
            Get
                Return _add3
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _add3 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_add3) Then
                    changed = True
                End If
                If changed Then
                    _add3 = value
                    PropertyHasChanged("add3")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Looked up in C_SUBURB through DBMASTERADDRESS.SUBBURB of the chosen billing address.
        ''' </summary>
        <DataMember>
        Public Overridable Property suburb As String
            Get
                Return _suburb
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _suburb IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_suburb) Then
                    changed = True
                End If
                If changed Then
                    _suburb = value
                    PropertyHasChanged("suburb")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Looked up in C_TOWN through DBMASTERADDRESS.CITY of the chosen billing address.
        ''' </summary>
        <DataMember>
        Public Overridable Property town As String
            Get
                Return _town
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _town IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_town) Then
                    changed = True
                End If
                If changed Then
                    _town = value
                    PropertyHasChanged("town")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Looked up in C_PROVINCE through the chosen address's PROVINCENO.
        ''' </summary>
        <DataMember>
        Public Overridable Property province As String
            Get
                Return _province
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _province IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_province) Then
                    changed = True
                End If
                If changed Then
                    _province = value
                    PropertyHasChanged("province")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the address's own countryno, falling back to the province's countryno when the
        ''' address has none. It is Nothing only when both are missing or unmatched.
        ''' </summary>
        <DataMember>
        Public Overridable Property countryname As String
            Get
                Return _countryname
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _countryname IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_countryname) Then
                    changed = True
                End If
                If changed Then
                    _countryname = value
                    PropertyHasChanged("countryname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTERADDRESS.ZIPCODE of the chosen billing address, held as text, so a code such as
        ''' 0123 keeps its leading zero.
        ''' </summary>
        <DataMember>
        Public Overridable Property zipcode As String
            Get
                Return _zipcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _zipcode IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_zipcode) Then
                    changed = True
                End If
                If changed Then
                    _zipcode = value
                    PropertyHasChanged("zipcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' EMPCODE of the EMPLOYEES row at DBMASTER.REP_EMPNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property rep_empcode As String
            Get
                Return _rep_empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _rep_empcode IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_rep_empcode) Then
                    changed = True
                End If
                If changed Then
                    _rep_empcode = value
                    PropertyHasChanged("rep_empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' EMPCODE of the EMPLOYEES row at DBMASTER.CLERKNO_EMPNO. There is no separate number
        ''' field for the clerk.
        ''' </summary>
        <DataMember>
        Public Overridable Property clerk_empcode As String
            Get
                Return _clerk_empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _clerk_empcode IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_clerk_empcode) Then
                    changed = True
                End If
                If changed Then
                    _clerk_empcode = value
                    PropertyHasChanged("clerk_empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Taken from finv: the customer's earliest invoice date and, among invoices on that date,
        ''' the lowest invoiceno. For example, invoices 40 and 37 both on the earliest date give
        ''' invoice 37. firstinvoice_due is the due column of that same invoice. A customer without
        ''' invoices gets Nothing here and 0 for the due amount.
        ''' </summary>
        <DataMember>
        Public Overridable Property firstinvoicedate As Date?
            Get
                Return _firstinvoicedate
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _firstinvoicedate.HasValue Then changed = True
                ElseIf Not value.Equals(_firstinvoicedate) Then
                    changed = True
                End If
                If changed Then
                    _firstinvoicedate = value
                    PropertyHasChanged("firstinvoicedate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A NULL due on the first invoice, or no first invoice at all, loads as 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property firstinvoice_due As Decimal
            Get
                Return _firstinvoice_due
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _firstinvoice_due <> value Then changed = True
                If changed Then
                    _firstinvoice_due = value
                    PropertyHasChanged("firstinvoice_due")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Latest CONVERSATIONDATE in DBCONVERSATIONS for the customer. Nothing when there are
        ''' none.
        ''' </summary>
        <DataMember>
        Public Overridable Property lastconversationdate As Date?
            Get
                Return _lastconversationdate
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _lastconversationdate.HasValue Then changed = True
                ElseIf Not value.Equals(_lastconversationdate) Then
                    changed = True
                End If
                If changed Then
                    _lastconversationdate = value
                    PropertyHasChanged("lastconversationdate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' CRCODE of the CRMASTER row whose creditorno equals DBMASTER.DEALERNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property dealer_crcode As String
            Get
                Return _dealer_crcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dealer_crcode IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_dealer_crcode) Then
                    changed = True
                End If
                If changed Then
                    _dealer_crcode = value
                    PropertyHasChanged("dealer_crcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A NULL CREDITLIMIT loads as 0, so a missing limit and a limit of 0 look the same.
        ''' </summary>
        <DataMember>
        Public Overridable Property creditlimit As Decimal
            Get
                Return _creditlimit
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _creditlimit <> value Then changed = True
                If changed Then
                    _creditlimit = value
                    PropertyHasChanged("creditlimit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.BRISAVEX_ENABLE, passed through as a flag. No other member of this class reads
        ''' it.
        ''' </summary>
        <DataMember>
        Public Overridable Property brisavex_enable As Boolean
            Get
                Return _brisavex_enable
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _brisavex_enable <> value Then changed = True
                If changed Then
                    _brisavex_enable = value
                    PropertyHasChanged("brisavex_enable")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Largest INTERVAL over all the customer's recurring invoices. It is computed apart from
        ''' the largest RECURINVOICENO, so the two need not describe the same recurring invoice.
        ''' Nothing when the customer has none.
        ''' </summary>
        <DataMember>
        Public Overridable Property interval As Integer?
            Get
                Return _interval
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _interval.HasValue Then changed = True
                ElseIf Not value.Equals(_interval) Then
                    changed = True
                End If
                If changed Then
                    _interval = value
                    PropertyHasChanged("interval")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.VATREGISTRATION as text. The setter does not check its format.
        ''' </summary>
        <DataMember>
        Public Overridable Property vatregistration As String
            Get
                Return _vatregistration
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _vatregistration IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_vatregistration) Then
                    changed = True
                End If
                If changed Then
                    _vatregistration = value
                    PropertyHasChanged("vatregistration")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.COMPANYNO, held as text. No table is joined on it.
        ''' </summary>
        <DataMember>
        Public Overridable Property companyno As String
            Get
                Return _companyno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _companyno IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_companyno) Then
                    changed = True
                End If
                If changed Then
                    _companyno = value
                    PropertyHasChanged("companyno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' 1 when at least one of the customer's DBCONTACTDETAIL rows has a non-null EMAILADDRESS
        ''' containing @ and ALLOWEMAIL = 1. It looks at every contact, unlike emailaddress, and a
        ''' NULL cannot occur because the select maps no match to 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property has_email As Boolean
            Get
                Return _has_email
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _has_email <> value Then changed = True
                If changed Then
                    _has_email = value
                    PropertyHasChanged("has_email")
                End If
            End Set
        End Property

        ''' <summary>
        ''' branch_name of the c_branches row at DBMASTER.BRANCHNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property branch_name As String
            Get
                Return _branch_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _branch_name IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_branch_name) Then
                    changed = True
                End If
                If changed Then
                    _branch_name = value
                    PropertyHasChanged("branch_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' NAME of the STOCK_WAREHOUSE row at DBMASTER.DEFAULTWAREHOUSENO.
        ''' </summary>
        <DataMember>
        Public Overridable Property warehouse_name As String
            Get
                Return _warehouse_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _warehouse_name IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_warehouse_name) Then
                    changed = True
                End If
                If changed Then
                    _warehouse_name = value
                    PropertyHasChanged("warehouse_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read together with birthday_month by birthday_thisyear. A 0 in either one means no
        ''' birthday there.
        ''' </summary>
        <DataMember>
        Public Overridable Property birthday_day As Integer?
            Get
                Return _birthday_day
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _birthday_day.HasValue Then changed = True
                ElseIf Not value.Equals(_birthday_day) Then
                    changed = True
                End If
                If changed Then
                    _birthday_day = value
                    PropertyHasChanged("birthday_day")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A value outside 1 to 12 is not rejected here. birthday_thisyear passes it straight to
        ''' DateSerial.
        ''' </summary>
        <DataMember>
        Public Overridable Property birthday_month As Integer?
            Get
                Return _birthday_month
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _birthday_month.HasValue Then changed = True
                ElseIf Not value.Equals(_birthday_month) Then
                    changed = True
                End If
                If changed Then
                    _birthday_month = value
                    PropertyHasChanged("birthday_month")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.ORDER_REQUIRED as a flag. A NULL column loads as False, the same as a stored
        ''' False.
        ''' </summary>
        <DataMember>
        Public Overridable Property order_required As Boolean
            Get
                Return _order_required
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _order_required <> value Then changed = True
                If changed Then
                    _order_required = value
                    PropertyHasChanged("order_required")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.TEL as text. It is not taken from the contact detail row that supplies
        ''' emailaddress.
        ''' </summary>
        <DataMember>
        Public Overridable Property tel As String
            Get
                Return _tel
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _tel IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_tel) Then
                    changed = True
                End If
                If changed Then
                    _tel = value
                    PropertyHasChanged("tel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A NULL flag loads as False, like every other Boolean column here.
        ''' </summary>
        <DataMember>
        Public Overridable Property email_invoice_automatically As Boolean
            Get
                Return _email_invoice_automatically
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _email_invoice_automatically <> value Then changed = True
                If changed Then
                    _email_invoice_automatically = value
                    PropertyHasChanged("email_invoice_automatically")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBCODE of the customer at DBMASTER.PAIDBYNO, found by a self-join on DBMASTER. Nothing
        ''' when PAIDBYNO is NULL or matches no customer.
        ''' </summary>
        <DataMember>
        Public Overridable Property paidby_dbcode As String
            Get
                Return _paidby_dbcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _paidby_dbcode IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_paidby_dbcode) Then
                    changed = True
                End If
                If changed Then
                    _paidby_dbcode = value
                    PropertyHasChanged("paidby_dbcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.ALLOCATION_TYPE, held as text. No lookup table is joined for it.
        ''' </summary>
        <DataMember>
        Public Overridable Property allocation_type As String
            Get
                Return _allocation_type
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _allocation_type IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_allocation_type) Then
                    changed = True
                End If
                If changed Then
                    _allocation_type = value
                    PropertyHasChanged("allocation_type")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read from a single DBCONTACTDETAIL row of the customer, picked with ROWS 1 and no ORDER
        ''' BY. Neither its content nor ALLOWEMAIL is checked. It can be Nothing while has_email is
        ''' True, and it can hold an address while has_email is False.
        ''' </summary>
        <DataMember>
        Public Overridable Property emailaddress As String
            Get
                Return _emailaddress
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _emailaddress IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_emailaddress) Then
                    changed = True
                End If
                If changed Then
                    _emailaddress = value
                    PropertyHasChanged("emailaddress")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DESCRIPTION of the C_VATTABLE row whose VATNO equals DBMASTER.SALESTAXOVERRIDE.
        ''' </summary>
        <DataMember>
        Public Overridable Property tax_override_description As String
            Get
                Return _tax_override_description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _tax_override_description IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_tax_override_description) Then
                    changed = True
                End If
                If changed Then
                    _tax_override_description = value
                    PropertyHasChanged("tax_override_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.IDENTITYNUMBER, held as text with no format or uniqueness check here.
        ''' </summary>
        <DataMember>
        Public Overridable Property identitynumber As String
            Get
                Return _identitynumber
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _identitynumber IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_identitynumber) Then
                    changed = True
                End If
                If changed Then
                    _identitynumber = value
                    PropertyHasChanged("identitynumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' True when DBMASTER.VERIFICATION_PASSWORD is neither NULL nor blank after trimming. The
        ''' select returns only this 0/1 flag, never the password itself.
        ''' </summary>
        <DataMember>
        Public Overridable Property has_pin As Boolean
            Get
                Return _has_pin
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _has_pin <> value Then changed = True
                If changed Then
                    _has_pin = value
                    PropertyHasChanged("has_pin")
                End If
            End Set
        End Property

        ''' <summary>
        ''' NAME of the db_webgroup row at DBMASTER.WEBGROUPNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property webgroupname As String
            Get
                Return _webgroupname
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _webgroupname IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_webgroupname) Then
                    changed = True
                End If
                If changed Then
                    _webgroupname = value
                    PropertyHasChanged("webgroupname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A constant 0 from the select, as are growth_6m, growth_3m and the three avg_sales
        ''' fields.
        ''' </summary>
        <DataMember>
        Public Overridable Property growth_12m As Decimal
            Get
                Return _growth_12m
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _growth_12m <> value Then changed = True
                If changed Then
                    _growth_12m = value
                    PropertyHasChanged("growth_12m")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set to 0 by every reader load, like growth_12m. Any other value arrives only through
        ''' this setter or _FromDictionary.
        ''' </summary>
        <DataMember>
        Public Overridable Property growth_6m As Decimal
            Get
                Return _growth_6m
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _growth_6m <> value Then changed = True
                If changed Then
                    _growth_6m = value
                    PropertyHasChanged("growth_6m")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the other growth figures, a reader load always leaves this at 0. Nothing in the
        ''' class derives it from sales data.
        ''' </summary>
        <DataMember>
        Public Overridable Property growth_3m As Decimal
            Get
                Return _growth_3m
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _growth_3m <> value Then changed = True
                If changed Then
                    _growth_3m = value
                    PropertyHasChanged("growth_3m")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The first of three average-sales figures. Like the growth figures, the select gives a
        ''' constant 0, and only assignment puts another value here.
        ''' </summary>
        <DataMember>
        Public Overridable Property avg_sales_12m As Decimal
            Get
                Return _avg_sales_12m
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _avg_sales_12m <> value Then changed = True
                If changed Then
                    _avg_sales_12m = value
                    PropertyHasChanged("avg_sales_12m")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The six-month average, again 0 after any reader load. It is not derived from
        ''' avg_sales_12m or any other field.
        ''' </summary>
        <DataMember>
        Public Overridable Property avg_sales_6m As Decimal
            Get
                Return _avg_sales_6m
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _avg_sales_6m <> value Then changed = True
                If changed Then
                    _avg_sales_6m = value
                    PropertyHasChanged("avg_sales_6m")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The three-month average. Like its neighbours, it is 0 until assigned.
        ''' </summary>
        <DataMember>
        Public Overridable Property avg_sales_3m As Decimal
            Get
                Return _avg_sales_3m
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _avg_sales_3m <> value Then changed = True
                If changed Then
                    _avg_sales_3m = value
                    PropertyHasChanged("avg_sales_3m")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.PRICING_TYPE, held as text. No lookup table is joined for it.
        ''' </summary>
        <DataMember>
        Public Overridable Property pricing_type As String
            Get
                Return _pricing_type
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _pricing_type IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_pricing_type) Then
                    changed = True
                End If
                If changed Then
                    _pricing_type = value
                    PropertyHasChanged("pricing_type")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DESCRIPTION of the C_TAX_SYSTEM row at DBMASTER.TAXSYSTEMNO.
        ''' </summary>
        <DataMember>
        Public Overridable Property tax_system_description As String
            Get
                Return _tax_system_description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _tax_system_description IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_tax_system_description) Then
                    changed = True
                End If
                If changed Then
                    _tax_system_description = value
                    PropertyHasChanged("tax_system_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' All the customer's RECURINVOICENO values joined by Firebird's LIST, which separates them
        ''' with commas by default, for example 12,15. The order within the list is not fixed.
        ''' Nothing when the customer has no recurring invoices.
        ''' </summary>
        <DataMember>
        Public Overridable Property recurinvoicenos As String
            Get
                Return _recurinvoicenos
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _recurinvoicenos IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_recurinvoicenos) Then
                    changed = True
                End If
                If changed Then
                    _recurinvoicenos = value
                    PropertyHasChanged("recurinvoicenos")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The custom_* fields pass DBMASTER.CUSTOM_* columns through unchanged. A NULL custom_bool
        ''' loads as False, and NULL custom_int, custom_str and custom_date values load as Nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property custom_bool_1 As Boolean
            Get
                Return _custom_bool_1
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _custom_bool_1 <> value Then changed = True
                If changed Then
                    _custom_bool_1 = value
                    PropertyHasChanged("custom_bool_1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.CUSTOM_BOOL_2. It is read and stored exactly like custom_bool_1.
        ''' </summary>
        <DataMember>
        Public Overridable Property custom_bool_2 As Boolean
            Get
                Return _custom_bool_2
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _custom_bool_2 <> value Then changed = True
                If changed Then
                    _custom_bool_2 = value
                    PropertyHasChanged("custom_bool_2")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_bool_3 As Boolean
            Get
                Return _custom_bool_3
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _custom_bool_3 <> value Then changed = True
                If changed Then
                    _custom_bool_3 = value
                    PropertyHasChanged("custom_bool_3")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_bool_4 As Boolean
            Get
                Return _custom_bool_4
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _custom_bool_4 <> value Then changed = True
                If changed Then
                    _custom_bool_4 = value
                    PropertyHasChanged("custom_bool_4")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.CUSTOM_STR_1. Like custom_str_2 to custom_str_4 below, it passes through as
        ''' text with no trimming.
        ''' </summary>
        <DataMember>
        Public Overridable Property custom_str_1 As String
            Get
                Return _custom_str_1
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _custom_str_1 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_custom_str_1) Then
                    changed = True
                End If
                If changed Then
                    _custom_str_1 = value
                    PropertyHasChanged("custom_str_1")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_str_2 As String
            Get
                Return _custom_str_2
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _custom_str_2 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_custom_str_2) Then
                    changed = True
                End If
                If changed Then
                    _custom_str_2 = value
                    PropertyHasChanged("custom_str_2")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_str_3 As String
            Get
                Return _custom_str_3
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _custom_str_3 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_custom_str_3) Then
                    changed = True
                End If
                If changed Then
                    _custom_str_3 = value
                    PropertyHasChanged("custom_str_3")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_str_4 As String
            Get
                Return _custom_str_4
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _custom_str_4 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_custom_str_4) Then
                    changed = True
                End If
                If changed Then
                    _custom_str_4 = value
                    PropertyHasChanged("custom_str_4")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.CUSTOM_INT_1. The custom numbers keep Nothing for a NULL, so unlike the custom
        ''' flags they keep an empty column apart from 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property custom_int_1 As Integer?
            Get
                Return _custom_int_1
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_int_1.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_int_1) Then
                    changed = True
                End If
                If changed Then
                    _custom_int_1 = value
                    PropertyHasChanged("custom_int_1")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_int_2 As Integer?
            Get
                Return _custom_int_2
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_int_2.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_int_2) Then
                    changed = True
                End If
                If changed Then
                    _custom_int_2 = value
                    PropertyHasChanged("custom_int_2")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_int_3 As Integer?
            Get
                Return _custom_int_3
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_int_3.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_int_3) Then
                    changed = True
                End If
                If changed Then
                    _custom_int_3 = value
                    PropertyHasChanged("custom_int_3")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_int_4 As Integer?
            Get
                Return _custom_int_4
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_int_4.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_int_4) Then
                    changed = True
                End If
                If changed Then
                    _custom_int_4 = value
                    PropertyHasChanged("custom_int_4")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.CUSTOM_DATE_1. The custom dates keep the full DateTime, time part included,
        ''' like the other Date? fields.
        ''' </summary>
        <DataMember>
        Public Overridable Property custom_date_1 As Date?
            Get
                Return _custom_date_1
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_date_1.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_date_1) Then
                    changed = True
                End If
                If changed Then
                    _custom_date_1 = value
                    PropertyHasChanged("custom_date_1")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_date_2 As Date?
            Get
                Return _custom_date_2
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_date_2.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_date_2) Then
                    changed = True
                End If
                If changed Then
                    _custom_date_2 = value
                    PropertyHasChanged("custom_date_2")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_date_3 As Date?
            Get
                Return _custom_date_3
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_date_3.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_date_3) Then
                    changed = True
                End If
                If changed Then
                    _custom_date_3 = value
                    PropertyHasChanged("custom_date_3")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custom_date_4 As Date?
            Get
                Return _custom_date_4
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custom_date_4.HasValue Then changed = True
                ElseIf Not value.Equals(_custom_date_4) Then
                    changed = True
                End If
                If changed Then
                    _custom_date_4 = value
                    PropertyHasChanged("custom_date_4")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map of the 96 loadable fields, sized to that count. Integer?, Date? and
        ''' String entries may hold Nothing. Boolean and Decimal entries cannot, and the loaders
        ''' turn NULL into False or 0 for them. The keys are the same lower-case names the loaders
        ''' and _ToDictionary use. A new column needs an entry here as well as in each loader, in
        ''' _ToDictionary and in both SQL texts.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The capacity of 96 matches the entries below.
            Dim fields As New Dictionary(Of String, Type)(96)
            ' Entries follow the order of the field declarations, the select list and the loaders.
            ' The dictionary does not depend on that order, but the shared order lets each list be
            ' checked against the others entry by entry.
            fields("custno") = GetType(Integer?)
            fields("dbcode") = GetType(String)
            fields("initial") = GetType(String)
            fields("name") = GetType(String)
            fields("firstname") = GetType(String)
            fields("nameregistered") = GetType(String)
            fields("rep_empno") = GetType(Integer?)
            ' Date? rather than Date, matching a field that can hold Nothing.
            fields("dateaccopen") = GetType(Date?)
            fields("datelastvisit") = GetType(Date?)
            fields("datelastpayment") = GetType(Date?)
            fields("datelastbuy") = GetType(Date?)
            ' Typed like a stored column, although the select computes it from DATELASTBUY and the
            ' server date.
            fields("dayssincebought") = GetType(Integer?)
            fields("language") = GetType(Integer?)
            ' Boolean, not Boolean?, matching the non-nullable field. The map gives no way to mark
            ' these columns as able to hold NULL.
            fields("aktief") = GetType(Boolean)
            fields("is_suspended") = GetType(Boolean)
            fields("leader") = GetType(Boolean)
            fields("cashclient") = GetType(Boolean)
            fields("forecastno") = GetType(Integer?)
            fields("groupdif") = GetType(String)
            fields("groupsize") = GetType(String)
            fields("groups") = GetType(String)
            fields("leadstatus") = GetType(String)
            fields("interactions") = GetType(String)
            fields("leadrating") = GetType(String)
            fields("leadsource") = GetType(String)
            fields("dbstatus1") = GetType(String)
            fields("dbstatus2") = GetType(String)
            fields("typediscount") = GetType(String)
            fields("route") = GetType(String)
            fields("pipeline") = GetType(String)
            fields("area") = GetType(String)
            fields("dbroute_id") = GetType(Integer?)
            ' Decimal, not Decimal?, matching the field that holds 0 for a NULL.
            fields("loyaltycard_points") = GetType(Decimal)
            fields("cardname") = GetType(String)
            fields("pricelevel") = GetType(Integer?)
            fields("loyaltycard_expiry") = GetType(Date?)
            ' Listed like a real column, so selected goes through the same load and dictionary
            ' paths as the stored columns.
            fields("selected") = GetType(Boolean)
            fields("add1") = GetType(String)
            fields("add2") = GetType(String)
            fields("add3") = GetType(String)
            fields("suburb") = GetType(String)
            fields("town") = GetType(String)
            fields("province") = GetType(String)
            fields("countryname") = GetType(String)
            fields("zipcode") = GetType(String)
            fields("rep_empcode") = GetType(String)
            fields("clerk_empcode") = GetType(String)
            ' The first invoice's date and due amount get different types, so a customer without
            ' invoices shows Nothing in one and 0 in the other.
            fields("firstinvoicedate") = GetType(Date?)
            fields("firstinvoice_due") = GetType(Decimal)
            fields("lastconversationdate") = GetType(Date?)
            fields("dealer_crcode") = GetType(String)
            fields("creditlimit") = GetType(Decimal)
            fields("brisavex_enable") = GetType(Boolean)
            ' Integer?, so a customer with no recurring invoices gives Nothing rather than 0.
            fields("interval") = GetType(Integer?)
            fields("vatregistration") = GetType(String)
            fields("companyno") = GetType(String)
            fields("has_email") = GetType(Boolean)
            fields("branch_name") = GetType(String)
            fields("warehouse_name") = GetType(String)
            ' Both birthday parts are Integer?, so a NULL part stays distinct from a stored 0,
            ' although birthday_thisyear treats both as no birthday.
            fields("birthday_day") = GetType(Integer?)
            fields("birthday_month") = GetType(Integer?)
            fields("order_required") = GetType(Boolean)
            fields("tel") = GetType(String)
            fields("email_invoice_automatically") = GetType(Boolean)
            fields("paidby_dbcode") = GetType(String)
            fields("allocation_type") = GetType(String)
            fields("emailaddress") = GetType(String)
            fields("tax_override_description") = GetType(String)
            fields("identitynumber") = GetType(String)
            fields("has_pin") = GetType(Boolean)
            fields("webgroupname") = GetType(String)
            ' The six figures from here are Decimal, although the select gives an integer literal
            ' 0 for each.
            fields("growth_12m") = GetType(Decimal)
            fields("growth_6m") = GetType(Decimal)
            fields("growth_3m") = GetType(Decimal)
            fields("avg_sales_12m") = GetType(Decimal)
            fields("avg_sales_6m") = GetType(Decimal)
            fields("avg_sales_3m") = GetType(Decimal)
            fields("pricing_type") = GetType(String)
            fields("tax_system_description") = GetType(String)
            ' String, matching the single text value the select's LIST aggregate returns per
            ' customer.
            fields("recurinvoicenos") = GetType(String)
            ' The custom entries close the map in the same group order as the fields: flags,
            ' texts, numbers, dates.
            fields("custom_bool_1") = GetType(Boolean)
            fields("custom_bool_2") = GetType(Boolean)
            fields("custom_bool_3") = GetType(Boolean)
            fields("custom_bool_4") = GetType(Boolean)
            fields("custom_str_1") = GetType(String)
            fields("custom_str_2") = GetType(String)
            fields("custom_str_3") = GetType(String)
            fields("custom_str_4") = GetType(String)
            fields("custom_int_1") = GetType(Integer?)
            fields("custom_int_2") = GetType(Integer?)
            fields("custom_int_3") = GetType(Integer?)
            fields("custom_int_4") = GetType(Integer?)
            fields("custom_date_1") = GetType(Date?)
            fields("custom_date_2") = GetType(Date?)
            fields("custom_date_3") = GetType(Date?)
            fields("custom_date_4") = GetType(Date?)
            ' Each call builds a new dictionary, so a caller may change the result without
            ' affecting later calls.
            Return fields
        End Function

        ''' <summary>
        ''' Partial load: only keys present in dict are applied, so fields whose keys are missing
        ''' keep their current values. Backing fields are written directly, so no change notice is
        ''' raised and overriding properties are bypassed. DBNull.Value maps to Nothing, or to False
        ''' and 0 for the Boolean and Decimal fields. Other values are converted implicitly on
        ''' assignment. A value that cannot be converted throws, and any fields assigned before it
        ''' keep their new values.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' obj is shared by every lookup. TryGetValue overwrites it each time, so no value
            ' carries over from one key to the next.
            Dim obj As Object = Nothing
            ' Keys are matched with whatever comparer the caller's dictionary was built with. With
            ' the default comparer, an entry keyed CUSTNO is not found and the field is left
            ' alone. dict must not be Nothing, or this first lookup throws a
            ' NullReferenceException.
            If dict.TryGetValue("custno", obj) Then
                ' DBNull.Value is a single shared instance, so a reference test is enough.
                If obj Is DBNull.Value Then
                    Me._custno = Nothing
                Else
                    ' A plain Nothing entry, as _ToDictionary writes for a null field, skips the
                    ' DBNull branch and still ends up Nothing here. For the Boolean and Decimal
                    ' fields it ends up False or 0.
                    Me._custno = obj
                End If
            End If
            If dict.TryGetValue("dbcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._dbcode = Nothing
                Else
                    ' When obj already holds a String, it is stored as is. An empty string stays
                    ' empty and does not become Nothing; only DBNull.Value and a plain Nothing end
                    ' as Nothing.
                    Me._dbcode = obj
                End If
            End If
            If dict.TryGetValue("initial", obj) Then
                If obj Is DBNull.Value Then
                    Me._initial = Nothing
                Else
                    Me._initial = obj
                End If
            End If
            If dict.TryGetValue("name", obj) Then
                If obj Is DBNull.Value Then
                    Me._name = Nothing
                Else
                    Me._name = obj
                End If
            End If
            If dict.TryGetValue("firstname", obj) Then
                If obj Is DBNull.Value Then
                    Me._firstname = Nothing
                Else
                    Me._firstname = obj
                End If
            End If
            If dict.TryGetValue("nameregistered", obj) Then
                If obj Is DBNull.Value Then
                    Me._nameregistered = Nothing
                Else
                    Me._nameregistered = obj
                End If
            End If
            If dict.TryGetValue("rep_empno", obj) Then
                If obj Is DBNull.Value Then
                    Me._rep_empno = Nothing
                Else
                    ' No range or existence check is made, so any number is stored. rep_empcode
                    ' keeps whatever it held before unless its own key is also present.
                    Me._rep_empno = obj
                End If
            End If
            If dict.TryGetValue("dateaccopen", obj) Then
                If obj Is DBNull.Value Then
                    Me._dateaccopen = Nothing
                Else
                    ' A boxed DateTime goes into the Date? field unchanged, including the time of
                    ' day and the Kind.
                    Me._dateaccopen = obj
                End If
            End If
            If dict.TryGetValue("datelastvisit", obj) Then
                If obj Is DBNull.Value Then
                    Me._datelastvisit = Nothing
                Else
                    Me._datelastvisit = obj
                End If
            End If
            If dict.TryGetValue("datelastpayment", obj) Then
                If obj Is DBNull.Value Then
                    Me._datelastpayment = Nothing
                Else
                    Me._datelastpayment = obj
                End If
            End If
            If dict.TryGetValue("datelastbuy", obj) Then
                If obj Is DBNull.Value Then
                    Me._datelastbuy = Nothing
                Else
                    Me._datelastbuy = obj
                End If
            End If
            If dict.TryGetValue("dayssincebought", obj) Then
                If obj Is DBNull.Value Then
                    Me._dayssincebought = Nothing
                Else
                    ' Taken as given and not recomputed from the datelastbuy entry. A dictionary
                    ' can therefore set a datelastbuy of yesterday together with a dayssincebought
                    ' of 10.
                    Me._dayssincebought = obj
                End If
            End If
            If dict.TryGetValue("language", obj) Then
                If obj Is DBNull.Value Then
                    Me._language = Nothing
                Else
                    Me._language = obj
                End If
            End If
            If dict.TryGetValue("aktief", obj) Then
                If obj Is DBNull.Value Then
                    Me._aktief = False
                Else
                    ' DBNull.Value becomes False here, the same result the reader loader gives for
                    ' a NULL flag, so both load paths agree on NULL flags.
                    Me._aktief = obj
                End If
            End If
            If dict.TryGetValue("is_suspended", obj) Then
                If obj Is DBNull.Value Then
                    Me._is_suspended = False
                Else
                    Me._is_suspended = obj
                End If
            End If
            If dict.TryGetValue("leader", obj) Then
                If obj Is DBNull.Value Then
                    Me._leader = False
                Else
                    Me._leader = obj
                End If
            End If
            If dict.TryGetValue("cashclient", obj) Then
                If obj Is DBNull.Value Then
                    Me._cashclient = False
                Else
                    Me._cashclient = obj
                End If
            End If
            If dict.TryGetValue("forecastno", obj) Then
                If obj Is DBNull.Value Then
                    Me._forecastno = Nothing
                Else
                    Me._forecastno = obj
                End If
            End If
            If dict.TryGetValue("groupdif", obj) Then
                If obj Is DBNull.Value Then
                    Me._groupdif = Nothing
                Else
                    ' Lookup names set from a dictionary are not checked against their tables. Any
                    ' text is accepted, including one that names no lookup row.
                    Me._groupdif = obj
                End If
            End If
            If dict.TryGetValue("groupsize", obj) Then
                If obj Is DBNull.Value Then
                    Me._groupsize = Nothing
                Else
                    Me._groupsize = obj
                End If
            End If
            If dict.TryGetValue("groups", obj) Then
                If obj Is DBNull.Value Then
                    Me._groups = Nothing
                Else
                    Me._groups = obj
                End If
            End If
            If dict.TryGetValue("leadstatus", obj) Then
                If obj Is DBNull.Value Then
                    Me._leadstatus = Nothing
                Else
                    Me._leadstatus = obj
                End If
            End If
            If dict.TryGetValue("interactions", obj) Then
                If obj Is DBNull.Value Then
                    Me._interactions = Nothing
                Else
                    Me._interactions = obj
                End If
            End If
            If dict.TryGetValue("leadrating", obj) Then
                If obj Is DBNull.Value Then
                    Me._leadrating = Nothing
                Else
                    Me._leadrating = obj
                End If
            End If
            If dict.TryGetValue("leadsource", obj) Then
                If obj Is DBNull.Value Then
                    Me._leadsource = Nothing
                Else
                    Me._leadsource = obj
                End If
            End If
            If dict.TryGetValue("dbstatus1", obj) Then
                If obj Is DBNull.Value Then
                    Me._dbstatus1 = Nothing
                Else
                    Me._dbstatus1 = obj
                End If
            End If
            If dict.TryGetValue("dbstatus2", obj) Then
                If obj Is DBNull.Value Then
                    Me._dbstatus2 = Nothing
                Else
                    Me._dbstatus2 = obj
                End If
            End If
            If dict.TryGetValue("typediscount", obj) Then
                If obj Is DBNull.Value Then
                    Me._typediscount = Nothing
                Else
                    Me._typediscount = obj
                End If
            End If
            If dict.TryGetValue("route", obj) Then
                If obj Is DBNull.Value Then
                    Me._route = Nothing
                Else
                    Me._route = obj
                End If
            End If
            If dict.TryGetValue("pipeline", obj) Then
                If obj Is DBNull.Value Then
                    Me._pipeline = Nothing
                Else
                    Me._pipeline = obj
                End If
            End If
            If dict.TryGetValue("area", obj) Then
                If obj Is DBNull.Value Then
                    Me._area = Nothing
                Else
                    Me._area = obj
                End If
            End If
            If dict.TryGetValue("dbroute_id", obj) Then
                If obj Is DBNull.Value Then
                    Me._dbroute_id = Nothing
                Else
                    ' dbroute_id and route are applied as separate keys, so a dictionary can set
                    ' them from two different routes.
                    Me._dbroute_id = obj
                End If
            End If
            If dict.TryGetValue("loyaltycard_points", obj) Then
                If obj Is DBNull.Value Then
                    ' 0 for DBNull.Value matches what the reader loader stores for a NULL points
                    ' column.
                    Me._loyaltycard_points = 0
                Else
                    Me._loyaltycard_points = obj
                End If
            End If
            If dict.TryGetValue("cardname", obj) Then
                If obj Is DBNull.Value Then
                    Me._cardname = Nothing
                Else
                    Me._cardname = obj
                End If
            End If
            If dict.TryGetValue("pricelevel", obj) Then
                If obj Is DBNull.Value Then
                    Me._pricelevel = Nothing
                Else
                    Me._pricelevel = obj
                End If
            End If
            If dict.TryGetValue("loyaltycard_expiry", obj) Then
                If obj Is DBNull.Value Then
                    Me._loyaltycard_expiry = Nothing
                Else
                    Me._loyaltycard_expiry = obj
                End If
            End If
            If dict.TryGetValue("selected", obj) Then
                If obj Is DBNull.Value Then
                    Me._selected = False
                Else
                    ' Passing back a dictionary from _ToDictionary restores a selection that a
                    ' reader load with the shown select would clear.
                    Me._selected = obj
                End If
            End If
            If dict.TryGetValue("add1", obj) Then
                If obj Is DBNull.Value Then
                    Me._add1 = Nothing
                Else
                    Me._add1 = obj
                End If
            End If
            If dict.TryGetValue("add2", obj) Then
                If obj Is DBNull.Value Then
                    Me._add2 = Nothing
                Else
                    Me._add2 = obj
                End If
            End If
            If dict.TryGetValue("add3", obj) Then
                If obj Is DBNull.Value Then
                    Me._add3 = Nothing
                Else
                    Me._add3 = obj
                End If
            End If
            If dict.TryGetValue("suburb", obj) Then
                If obj Is DBNull.Value Then
                    Me._suburb = Nothing
                Else
                    Me._suburb = obj
                End If
            End If
            If dict.TryGetValue("town", obj) Then
                If obj Is DBNull.Value Then
                    Me._town = Nothing
                Else
                    Me._town = obj
                End If
            End If
            If dict.TryGetValue("province", obj) Then
                If obj Is DBNull.Value Then
                    Me._province = Nothing
                Else
                    Me._province = obj
                End If
            End If
            If dict.TryGetValue("countryname", obj) Then
                If obj Is DBNull.Value Then
                    Me._countryname = Nothing
                Else
                    ' The country name is applied as plain text. Nothing recomputes it from
                    ' province or from any address number.
                    Me._countryname = obj
                End If
            End If
            If dict.TryGetValue("zipcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._zipcode = Nothing
                Else
                    Me._zipcode = obj
                End If
            End If
            If dict.TryGetValue("rep_empcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._rep_empcode = Nothing
                Else
                    Me._rep_empcode = obj
                End If
            End If
            If dict.TryGetValue("clerk_empcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._clerk_empcode = Nothing
                Else
                    Me._clerk_empcode = obj
                End If
            End If
            If dict.TryGetValue("firstinvoicedate", obj) Then
                If obj Is DBNull.Value Then
                    Me._firstinvoicedate = Nothing
                Else
                    ' firstinvoicedate and firstinvoice_due are separate keys. A dictionary that
                    ' supplies only one leaves the other holding whatever invoice was loaded
                    ' before.
                    Me._firstinvoicedate = obj
                End If
            End If
            If dict.TryGetValue("firstinvoice_due", obj) Then
                If obj Is DBNull.Value Then
                    Me._firstinvoice_due = 0
                Else
                    Me._firstinvoice_due = obj
                End If
            End If
            If dict.TryGetValue("lastconversationdate", obj) Then
                If obj Is DBNull.Value Then
                    Me._lastconversationdate = Nothing
                Else
                    Me._lastconversationdate = obj
                End If
            End If
            If dict.TryGetValue("dealer_crcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._dealer_crcode = Nothing
                Else
                    Me._dealer_crcode = obj
                End If
            End If
            If dict.TryGetValue("creditlimit", obj) Then
                If obj Is DBNull.Value Then
                    ' With DBNull.Value mapped to 0, a dictionary cannot leave the object holding
                    ' an unknown credit limit; the object reports 0.
                    Me._creditlimit = 0
                Else
                    Me._creditlimit = obj
                End If
            End If
            If dict.TryGetValue("brisavex_enable", obj) Then
                If obj Is DBNull.Value Then
                    Me._brisavex_enable = False
                Else
                    Me._brisavex_enable = obj
                End If
            End If
            If dict.TryGetValue("interval", obj) Then
                If obj Is DBNull.Value Then
                    Me._interval = Nothing
                Else
                    ' Applied on its own. The recurinvoicenos entry, if present, is handled
                    ' further down, and nothing checks that the two agree.
                    Me._interval = obj
                End If
            End If
            If dict.TryGetValue("vatregistration", obj) Then
                If obj Is DBNull.Value Then
                    Me._vatregistration = Nothing
                Else
                    Me._vatregistration = obj
                End If
            End If
            If dict.TryGetValue("companyno", obj) Then
                If obj Is DBNull.Value Then
                    Me._companyno = Nothing
                Else
                    Me._companyno = obj
                End If
            End If
            If dict.TryGetValue("has_email", obj) Then
                If obj Is DBNull.Value Then
                    Me._has_email = False
                Else
                    ' has_email is applied as given. It is not derived from the emailaddress
                    ' entry, so a dictionary can set True with no address at all.
                    Me._has_email = obj
                End If
            End If
            If dict.TryGetValue("branch_name", obj) Then
                If obj Is DBNull.Value Then
                    Me._branch_name = Nothing
                Else
                    Me._branch_name = obj
                End If
            End If
            If dict.TryGetValue("warehouse_name", obj) Then
                If obj Is DBNull.Value Then
                    Me._warehouse_name = Nothing
                Else
                    Me._warehouse_name = obj
                End If
            End If
            If dict.TryGetValue("birthday_day", obj) Then
                If obj Is DBNull.Value Then
                    Me._birthday_day = Nothing
                Else
                    ' birthday_day and birthday_month are applied one at a time, with no check
                    ' between them. A day of 31 with a month of 2 is stored as given; only
                    ' birthday_thisyear pulls the day back to the month's end, and only when it is
                    ' read.
                    Me._birthday_day = obj
                End If
            End If
            If dict.TryGetValue("birthday_month", obj) Then
                If obj Is DBNull.Value Then
                    Me._birthday_month = Nothing
                Else
                    Me._birthday_month = obj
                End If
            End If
            If dict.TryGetValue("order_required", obj) Then
                If obj Is DBNull.Value Then
                    Me._order_required = False
                Else
                    Me._order_required = obj
                End If
            End If
            If dict.TryGetValue("tel", obj) Then
                If obj Is DBNull.Value Then
                    Me._tel = Nothing
                Else
                    Me._tel = obj
                End If
            End If
            If dict.TryGetValue("email_invoice_automatically", obj) Then
                If obj Is DBNull.Value Then
                    Me._email_invoice_automatically = False
                Else
                    Me._email_invoice_automatically = obj
                End If
            End If
            If dict.TryGetValue("paidby_dbcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._paidby_dbcode = Nothing
                Else
                    ' Any text is accepted. Nothing checks that it is the DBCODE of an existing
                    ' customer.
                    Me._paidby_dbcode = obj
                End If
            End If
            If dict.TryGetValue("allocation_type", obj) Then
                If obj Is DBNull.Value Then
                    Me._allocation_type = Nothing
                Else
                    Me._allocation_type = obj
                End If
            End If
            If dict.TryGetValue("emailaddress", obj) Then
                If obj Is DBNull.Value Then
                    Me._emailaddress = Nothing
                Else
                    Me._emailaddress = obj
                End If
            End If
            If dict.TryGetValue("tax_override_description", obj) Then
                If obj Is DBNull.Value Then
                    Me._tax_override_description = Nothing
                Else
                    Me._tax_override_description = obj
                End If
            End If
            If dict.TryGetValue("identitynumber", obj) Then
                If obj Is DBNull.Value Then
                    Me._identitynumber = Nothing
                Else
                    Me._identitynumber = obj
                End If
            End If
            If dict.TryGetValue("has_pin", obj) Then
                If obj Is DBNull.Value Then
                    Me._has_pin = False
                Else
                    ' Any Boolean is accepted. The verification column the select derives this
                    ' flag from is not part of this class, so nothing can contradict the value.
                    Me._has_pin = obj
                End If
            End If
            If dict.TryGetValue("webgroupname", obj) Then
                If obj Is DBNull.Value Then
                    Me._webgroupname = Nothing
                Else
                    Me._webgroupname = obj
                End If
            End If
            If dict.TryGetValue("growth_12m", obj) Then
                If obj Is DBNull.Value Then
                    Me._growth_12m = 0
                Else
                    ' Dictionary input is how a non-zero growth or average-sales figure can enter
                    ' at load time, since the reader takes these columns from constant 0
                    ' expressions.
                    Me._growth_12m = obj
                End If
            End If
            If dict.TryGetValue("growth_6m", obj) Then
                If obj Is DBNull.Value Then
                    Me._growth_6m = 0
                Else
                    Me._growth_6m = obj
                End If
            End If
            If dict.TryGetValue("growth_3m", obj) Then
                If obj Is DBNull.Value Then
                    Me._growth_3m = 0
                Else
                    Me._growth_3m = obj
                End If
            End If
            If dict.TryGetValue("avg_sales_12m", obj) Then
                If obj Is DBNull.Value Then
                    Me._avg_sales_12m = 0
                Else
                    Me._avg_sales_12m = obj
                End If
            End If
            If dict.TryGetValue("avg_sales_6m", obj) Then
                If obj Is DBNull.Value Then
                    Me._avg_sales_6m = 0
                Else
                    Me._avg_sales_6m = obj
                End If
            End If
            If dict.TryGetValue("avg_sales_3m", obj) Then
                If obj Is DBNull.Value Then
                    Me._avg_sales_3m = 0
                Else
                    Me._avg_sales_3m = obj
                End If
            End If
            If dict.TryGetValue("pricing_type", obj) Then
                If obj Is DBNull.Value Then
                    Me._pricing_type = Nothing
                Else
                    Me._pricing_type = obj
                End If
            End If
            If dict.TryGetValue("tax_system_description", obj) Then
                If obj Is DBNull.Value Then
                    Me._tax_system_description = Nothing
                Else
                    Me._tax_system_description = obj
                End If
            End If
            If dict.TryGetValue("recurinvoicenos", obj) Then
                If obj Is DBNull.Value Then
                    Me._recurinvoicenos = Nothing
                Else
                    ' Stored as the given text. Nothing checks that it is a comma-separated list
                    ' of numbers.
                    Me._recurinvoicenos = obj
                End If
            End If
            If dict.TryGetValue("custom_bool_1", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_bool_1 = False
                Else
                    ' The custom entries are applied in the same group order as the fields, and
                    ' each group follows the DBNull rule of its type shown in the earlier entries.
                    Me._custom_bool_1 = obj
                End If
            End If
            If dict.TryGetValue("custom_bool_2", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_bool_2 = False
                Else
                    Me._custom_bool_2 = obj
                End If
            End If
            If dict.TryGetValue("custom_bool_3", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_bool_3 = False
                Else
                    Me._custom_bool_3 = obj
                End If
            End If
            If dict.TryGetValue("custom_bool_4", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_bool_4 = False
                Else
                    Me._custom_bool_4 = obj
                End If
            End If
            If dict.TryGetValue("custom_str_1", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_str_1 = Nothing
                Else
                    Me._custom_str_1 = obj
                End If
            End If
            If dict.TryGetValue("custom_str_2", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_str_2 = Nothing
                Else
                    Me._custom_str_2 = obj
                End If
            End If
            If dict.TryGetValue("custom_str_3", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_str_3 = Nothing
                Else
                    Me._custom_str_3 = obj
                End If
            End If
            If dict.TryGetValue("custom_str_4", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_str_4 = Nothing
                Else
                    Me._custom_str_4 = obj
                End If
            End If
            If dict.TryGetValue("custom_int_1", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_int_1 = Nothing
                Else
                    Me._custom_int_1 = obj
                End If
            End If
            If dict.TryGetValue("custom_int_2", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_int_2 = Nothing
                Else
                    Me._custom_int_2 = obj
                End If
            End If
            If dict.TryGetValue("custom_int_3", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_int_3 = Nothing
                Else
                    Me._custom_int_3 = obj
                End If
            End If
            If dict.TryGetValue("custom_int_4", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_int_4 = Nothing
                Else
                    Me._custom_int_4 = obj
                End If
            End If
            If dict.TryGetValue("custom_date_1", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_date_1 = Nothing
                Else
                    ' A custom date is stored with its time part, as for the other Date? fields.
                    Me._custom_date_1 = obj
                End If
            End If
            If dict.TryGetValue("custom_date_2", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_date_2 = Nothing
                Else
                    Me._custom_date_2 = obj
                End If
            End If
            If dict.TryGetValue("custom_date_3", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_date_3 = Nothing
                Else
                    Me._custom_date_3 = obj
                End If
            End If
            If dict.TryGetValue("custom_date_4", obj) Then
                If obj Is DBNull.Value Then
                    Me._custom_date_4 = Nothing
                Else
                    ' No step follows the last key. The batch ends without any change notice,
                    ' either per field or for the whole load.
                    Me._custom_date_4 = obj
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snapshot of all 96 fields under the same keys _FromDictionary reads, so feeding the
        ''' result back sets every field again. Null nullable fields are stored as Nothing, not
        ''' DBNull.Value. birthday_thisyear has no entry, since it is computed on each read.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            ' The capacity of 96 equals the number of entries added below, so the dictionary never
            ' has to grow while it fills.
            Dim dict As New Dictionary(Of String, Object)(96)
            ' An Integer? with no value boxes to a null reference, so the entry holds Nothing. One
            ' with a value boxes as a plain Integer, not as a Nullable.
            dict("custno") = Me._custno
            dict("dbcode") = Me._dbcode
            dict("initial") = Me._initial
            dict("name") = Me._name
            dict("firstname") = Me._firstname
            dict("nameregistered") = Me._nameregistered
            dict("rep_empno") = Me._rep_empno
            dict("dateaccopen") = Me._dateaccopen
            dict("datelastvisit") = Me._datelastvisit
            dict("datelastpayment") = Me._datelastpayment
            dict("datelastbuy") = Me._datelastbuy
            ' The stored day count is written out, not recomputed. A snapshot taken days after
            ' loading repeats the count from load time.
            dict("dayssincebought") = Me._dayssincebought
            dict("language") = Me._language
            ' Boolean and Decimal entries are never Nothing. A NULL column that loaded as False or
            ' 0 is written out as False or 0, so the snapshot cannot show that it was NULL.
            dict("aktief") = Me._aktief
            dict("is_suspended") = Me._is_suspended
            dict("leader") = Me._leader
            dict("cashclient") = Me._cashclient
            dict("forecastno") = Me._forecastno
            dict("groupdif") = Me._groupdif
            dict("groupsize") = Me._groupsize
            dict("groups") = Me._groups
            dict("leadstatus") = Me._leadstatus
            dict("interactions") = Me._interactions
            dict("leadrating") = Me._leadrating
            dict("leadsource") = Me._leadsource
            dict("dbstatus1") = Me._dbstatus1
            dict("dbstatus2") = Me._dbstatus2
            dict("typediscount") = Me._typediscount
            dict("route") = Me._route
            dict("pipeline") = Me._pipeline
            dict("area") = Me._area
            dict("dbroute_id") = Me._dbroute_id
            ' The boxed Decimal keeps its scale, so points loaded as 12.50 come back as 12.50.
            dict("loyaltycard_points") = Me._loyaltycard_points
            dict("cardname") = Me._cardname
            dict("pricelevel") = Me._pricelevel
            dict("loyaltycard_expiry") = Me._loyaltycard_expiry
            ' The in-memory selection is included, which lets a dictionary round trip keep it.
            dict("selected") = Me._selected
            dict("add1") = Me._add1
            dict("add2") = Me._add2
            dict("add3") = Me._add3
            dict("suburb") = Me._suburb
            dict("town") = Me._town
            dict("province") = Me._province
            dict("countryname") = Me._countryname
            dict("zipcode") = Me._zipcode
            dict("rep_empcode") = Me._rep_empcode
            dict("clerk_empcode") = Me._clerk_empcode
            dict("firstinvoicedate") = Me._firstinvoicedate
            dict("firstinvoice_due") = Me._firstinvoice_due
            dict("lastconversationdate") = Me._lastconversationdate
            dict("dealer_crcode") = Me._dealer_crcode
            dict("creditlimit") = Me._creditlimit
            dict("brisavex_enable") = Me._brisavex_enable
            dict("interval") = Me._interval
            dict("vatregistration") = Me._vatregistration
            dict("companyno") = Me._companyno
            dict("has_email") = Me._has_email
            dict("branch_name") = Me._branch_name
            dict("warehouse_name") = Me._warehouse_name
            ' The day and month go out as stored, including a 0 or an out-of-range day that
            ' birthday_thisyear would treat specially.
            dict("birthday_day") = Me._birthday_day
            dict("birthday_month") = Me._birthday_month
            dict("order_required") = Me._order_required
            dict("tel") = Me._tel
            dict("email_invoice_automatically") = Me._email_invoice_automatically
            dict("paidby_dbcode") = Me._paidby_dbcode
            dict("allocation_type") = Me._allocation_type
            dict("emailaddress") = Me._emailaddress
            dict("tax_override_description") = Me._tax_override_description
            dict("identitynumber") = Me._identitynumber
            dict("has_pin") = Me._has_pin
            dict("webgroupname") = Me._webgroupname
            ' The growth and average-sales entries carry whatever was last assigned, which after a
            ' plain reader load is 0.
            dict("growth_12m") = Me._growth_12m
            dict("growth_6m") = Me._growth_6m
            dict("growth_3m") = Me._growth_3m
            dict("avg_sales_12m") = Me._avg_sales_12m
            dict("avg_sales_6m") = Me._avg_sales_6m
            dict("avg_sales_3m") = Me._avg_sales_3m
            dict("pricing_type") = Me._pricing_type
            dict("tax_system_description") = Me._tax_system_description
            dict("recurinvoicenos") = Me._recurinvoicenos
            dict("custom_bool_1") = Me._custom_bool_1
            dict("custom_bool_2") = Me._custom_bool_2
            dict("custom_bool_3") = Me._custom_bool_3
            dict("custom_bool_4") = Me._custom_bool_4
            dict("custom_str_1") = Me._custom_str_1
            dict("custom_str_2") = Me._custom_str_2
            dict("custom_str_3") = Me._custom_str_3
            dict("custom_str_4") = Me._custom_str_4
            dict("custom_int_1") = Me._custom_int_1
            dict("custom_int_2") = Me._custom_int_2
            dict("custom_int_3") = Me._custom_int_3
            dict("custom_int_4") = Me._custom_int_4
            dict("custom_date_1") = Me._custom_date_1
            dict("custom_date_2") = Me._custom_date_2
            dict("custom_date_3") = Me._custom_date_3
            dict("custom_date_4") = Me._custom_date_4
            ' A new dictionary is built on each call, and its value-type entries are boxed copies,
            ' so replacing an entry leaves the object unchanged.
            Return dict

        End Function

        ''' <summary>
        ''' Loads one reader row. colidx maps column name to ordinal. Columns absent from it are
        ''' skipped, and their fields keep whatever they held before. Backing fields are written
        ''' directly, so no change notice is raised and no overriding property runs. IsDBNull is
        ''' tested before each typed getter because those getters do not return Nothing for a NULL.
        ''' Each getter expects its column to carry the matching type: Int32 for Integer?, DateTime
        ''' for Date?, and Decimal, Boolean or String for the others.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' idx is overwritten by each TryGetValue and is read only after a hit.
            Dim idx As Integer = 0
            ' The select's unquoted aliases come back from Firebird in upper case, so lower-case
            ' keys like this one only match if colidx ignores case or holds lower-cased names.
            If colidx.TryGetValue("custno", idx) Then
                ' The method never calls Read or moves the reader, so the caller must position it
                ' on a row first. colidx depends only on the columns, so one map can serve every
                ' row of a result. A colidx of Nothing throws at the first lookup.
                If reader.IsDBNull(idx) Then
                    Me._custno = Nothing
                Else
                    Me._custno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("dbcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbcode = Nothing
                Else
                    ' The text is stored as the reader returns it. No trimming or case change is
                    ' applied here.
                    Me._dbcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("initial", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._initial = Nothing
                Else
                    Me._initial = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("name", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._name = Nothing
                Else
                    Me._name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("firstname", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._firstname = Nothing
                Else
                    Me._firstname = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("nameregistered", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._nameregistered = Nothing
                Else
                    Me._nameregistered = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("rep_empno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._rep_empno = Nothing
                Else
                    ' Only the number is read here. The employee's code comes in its own
                    ' rep_empcode column and is loaded separately.
                    Me._rep_empno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("dateaccopen", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dateaccopen = Nothing
                Else
                    Me._dateaccopen = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("datelastvisit", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._datelastvisit = Nothing
                Else
                    Me._datelastvisit = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("datelastpayment", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._datelastpayment = Nothing
                Else
                    Me._datelastpayment = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("datelastbuy", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._datelastbuy = Nothing
                Else
                    ' A year-1 DATELASTBUY loads here unchanged, while the dayssincebought column
                    ' of the same row is NULL.
                    Me._datelastbuy = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("dayssincebought", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dayssincebought = Nothing
                Else
                    ' The value is the server's day count at query time. A row loaded late in the
                    ' day still shows that count after midnight, until it is loaded again.
                    Me._dayssincebought = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("language", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._language = Nothing
                Else
                    Me._language = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("aktief", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._aktief = False
                Else
                    ' GetBoolean leaves it to the provider how the stored flag value maps to True
                    ' or False.
                    Me._aktief = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("is_suspended", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._is_suspended = False
                Else
                    Me._is_suspended = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("leader", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._leader = False
                Else
                    Me._leader = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("cashclient", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._cashclient = False
                Else
                    Me._cashclient = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("forecastno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._forecastno = Nothing
                Else
                    Me._forecastno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("groupdif", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._groupdif = Nothing
                Else
                    ' The first of the lookup names. Each one is NULL from its outer join when
                    ' DBMASTER's number is NULL or matches no row, and then loads as Nothing.
                    Me._groupdif = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("groupsize", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._groupsize = Nothing
                Else
                    Me._groupsize = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("groups", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._groups = Nothing
                Else
                    Me._groups = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("leadstatus", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._leadstatus = Nothing
                Else
                    Me._leadstatus = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("interactions", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._interactions = Nothing
                Else
                    Me._interactions = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("leadrating", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._leadrating = Nothing
                Else
                    Me._leadrating = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("leadsource", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._leadsource = Nothing
                Else
                    Me._leadsource = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("dbstatus1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbstatus1 = Nothing
                Else
                    Me._dbstatus1 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("dbstatus2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbstatus2 = Nothing
                Else
                    Me._dbstatus2 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("typediscount", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._typediscount = Nothing
                Else
                    Me._typediscount = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("route", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._route = Nothing
                Else
                    ' Read from the same joined DBROUTE row as dbroute_id, so after a reader load
                    ' the two always describe the same route or are both Nothing.
                    Me._route = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("pipeline", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._pipeline = Nothing
                Else
                    Me._pipeline = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("area", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._area = Nothing
                Else
                    Me._area = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("dbroute_id", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbroute_id = Nothing
                Else
                    Me._dbroute_id = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_points", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._loyaltycard_points = 0
                Else
                    ' GetDecimal keeps the scale the provider returns for the column.
                    Me._loyaltycard_points = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("cardname", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._cardname = Nothing
                Else
                    Me._cardname = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("pricelevel", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._pricelevel = Nothing
                Else
                    Me._pricelevel = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_expiry", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._loyaltycard_expiry = Nothing
                Else
                    Me._loyaltycard_expiry = reader.GetDateTime(idx)
                End If
            End If
            ' The select supplies the literal 0 for this column and for the growth and avg_sales
            ' columns. has_email and has_pin arrive as 0/1 from iif expressions.
            If colidx.TryGetValue("selected", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._selected = False
                Else
                    Me._selected = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("add1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._add1 = Nothing
                Else
                    ' Each address column is read on its own. A colidx that lacks some of them
                    ' leaves older values next to newly loaded ones.
                    Me._add1 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("add2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._add2 = Nothing
                Else
                    Me._add2 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("add3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._add3 = Nothing
                Else
                    Me._add3 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("suburb", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._suburb = Nothing
                Else
                    Me._suburb = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("town", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._town = Nothing
                Else
                    ' The town name is looked up through the chosen address's CITY column, so a
                    ' customer with no billing address gets Nothing here even if another address
                    ' type names a town.
                    Me._town = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("province", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._province = Nothing
                Else
                    Me._province = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("countryname", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._countryname = Nothing
                Else
                    ' The country text comes from the coalesce-based join. Which of the two
                    ' country numbers was used is not read.
                    Me._countryname = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("zipcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._zipcode = Nothing
                Else
                    Me._zipcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("rep_empcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._rep_empcode = Nothing
                Else
                    ' EMPCODE from the rep alias of EMPLOYEES, loaded separately from the rep
                    ' number read earlier in this method.
                    Me._rep_empcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("clerk_empcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._clerk_empcode = Nothing
                Else
                    Me._clerk_empcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("firstinvoicedate", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._firstinvoicedate = Nothing
                Else
                    ' INVOICEDATE of the invoice finv picks, from the same joined row as
                    ' firstinvoice_due.
                    Me._firstinvoicedate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("firstinvoice_due", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._firstinvoice_due = 0
                Else
                    Me._firstinvoice_due = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("lastconversationdate", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._lastconversationdate = Nothing
                Else
                    Me._lastconversationdate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("dealer_crcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dealer_crcode = Nothing
                Else
                    ' The dealer's CRCODE from the creditor row matched on DEALERNO. It is NULL,
                    ' and loads as Nothing, when DEALERNO is NULL or matches no creditor.
                    Me._dealer_crcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("creditlimit", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._creditlimit = 0
                Else
                    Me._creditlimit = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("brisavex_enable", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._brisavex_enable = False
                Else
                    Me._brisavex_enable = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("interval", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._interval = Nothing
                Else
                    ' The maximum INTERVAL of the grouped recurring-invoice set, which the select
                    ' returns under the INTERVAL column name.
                    Me._interval = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("vatregistration", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._vatregistration = Nothing
                Else
                    Me._vatregistration = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("companyno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._companyno = Nothing
                Else
                    Me._companyno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("has_email", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._has_email = False
                Else
                    ' The select yields 0 or 1 here, never NULL, so with the shown query the
                    ' IsDBNull branch is not taken for this column.
                    Me._has_email = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("branch_name", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._branch_name = Nothing
                Else
                    Me._branch_name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("warehouse_name", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._warehouse_name = Nothing
                Else
                    Me._warehouse_name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("birthday_day", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._birthday_day = Nothing
                Else
                    ' Read with no range check, so a stored 0 or 31 lands as is, for
                    ' birthday_thisyear to handle when it is read.
                    Me._birthday_day = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("birthday_month", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._birthday_month = Nothing
                Else
                    Me._birthday_month = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("order_required", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._order_required = False
                Else
                    Me._order_required = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("tel", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._tel = Nothing
                Else
                    Me._tel = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("email_invoice_automatically", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._email_invoice_automatically = False
                Else
                    Me._email_invoice_automatically = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("paidby_dbcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._paidby_dbcode = Nothing
                Else
                    ' The paying customer's DBCODE from the self-join. For a customer paid by
                    ' itself, it equals the dbcode loaded earlier.
                    Me._paidby_dbcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("allocation_type", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._allocation_type = Nothing
                Else
                    Me._allocation_type = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("emailaddress", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._emailaddress = Nothing
                Else
                    ' Read independently of has_email, which comes from a separate grouped
                    ' subquery with its own filter.
                    Me._emailaddress = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("tax_override_description", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._tax_override_description = Nothing
                Else
                    Me._tax_override_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("identitynumber", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._identitynumber = Nothing
                Else
                    Me._identitynumber = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("has_pin", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._has_pin = False
                Else
                    ' Like has_email, an iif result of 0 or 1 that cannot be NULL with the shown
                    ' select.
                    Me._has_pin = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("webgroupname", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._webgroupname = Nothing
                Else
                    Me._webgroupname = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("growth_12m", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._growth_12m = 0
                Else
                    ' The growth and average-sales columns are constant expressions, so a reader
                    ' load sets all six to the same value on every row.
                    Me._growth_12m = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("growth_6m", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._growth_6m = 0
                Else
                    Me._growth_6m = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("growth_3m", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._growth_3m = 0
                Else
                    Me._growth_3m = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("avg_sales_12m", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._avg_sales_12m = 0
                Else
                    Me._avg_sales_12m = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("avg_sales_6m", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._avg_sales_6m = 0
                Else
                    Me._avg_sales_6m = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("avg_sales_3m", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._avg_sales_3m = 0
                Else
                    Me._avg_sales_3m = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pricing_type", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._pricing_type = Nothing
                Else
                    ' pricing_type is read as text straight from DBMASTER, with no lookup join
                    ' behind it.
                    Me._pricing_type = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("tax_system_description", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._tax_system_description = Nothing
                Else
                    Me._tax_system_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("recurinvoicenos", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._recurinvoicenos = Nothing
                Else
                    Me._recurinvoicenos = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("custom_bool_1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_bool_1 = False
                Else
                    ' The four custom flags are read with GetBoolean straight from
                    ' DBMASTER.CUSTOM_BOOL_1 to CUSTOM_BOOL_4.
                    Me._custom_bool_1 = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("custom_bool_2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_bool_2 = False
                Else
                    Me._custom_bool_2 = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("custom_bool_3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_bool_3 = False
                Else
                    Me._custom_bool_3 = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("custom_bool_4", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_bool_4 = False
                Else
                    Me._custom_bool_4 = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("custom_str_1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_1 = Nothing
                Else
                    ' The custom texts are stored exactly as returned, with no trimming.
                    Me._custom_str_1 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("custom_str_2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_2 = Nothing
                Else
                    Me._custom_str_2 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("custom_str_3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_3 = Nothing
                Else
                    Me._custom_str_3 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("custom_str_4", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_4 = Nothing
                Else
                    Me._custom_str_4 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("custom_int_1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_int_1 = Nothing
                Else
                    ' The custom numbers keep Nothing for a NULL, so an empty column stays
                    ' distinct from 0.
                    Me._custom_int_1 = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("custom_int_2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_int_2 = Nothing
                Else
                    Me._custom_int_2 = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("custom_int_3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_int_3 = Nothing
                Else
                    Me._custom_int_3 = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("custom_int_4", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_int_4 = Nothing
                Else
                    Me._custom_int_4 = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("custom_date_1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_date_1 = Nothing
                Else
                    ' A custom date keeps the full DateTime the reader returns.
                    Me._custom_date_1 = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("custom_date_2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_date_2 = Nothing
                Else
                    Me._custom_date_2 = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("custom_date_3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_date_3 = Nothing
                Else
                    Me._custom_date_3 = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("custom_date_4", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_date_4 = Nothing
                Else
                    ' After the last column the method returns. It keeps no count of how many
                    ' columns matched.
                    Me._custom_date_4 = reader.GetDateTime(idx)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Full lookup query: one row per DBMASTER customer. Each row carries lookup names, the
        ''' chosen billing address, the first invoice, recurring-invoice data and contact flags.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' Every table past DBMASTER is joined one of three ways: a lookup by number, a set
                ' grouped by custno, or a correlated ROWS 1 subquery. The grouped sets and ROWS 1
                ' subqueries can add at most one row per customer. The CDATA section keeps
                ' characters such as < and & literal in the SQL, and .Value returns the bare text.
                Return <sql><![CDATA[with finv as (
SELECT min(inv_invoice.invoiceno) as firstinvoiceno,dbmaster.CUSTNO 
FROM dbmaster
left join (select min(invoicedate) as mindate,custno FROM inv_invoice Y group by custno) MININVD on MININVD.custno = dbmaster.custno
left join INV_INVOICE on inv_invoice.custno = dbmaster.custno 
where INV_INVOICE.invoicedate =  MININVD.mindate
group by dbmaster.CUSTNO
),
rinv as (
select CUSTNO,list(RECURINVOICENO) as RECURINVOICENOS  
from INV_RECUR_INVOICE
WHERE custno is not null
group by custno
)

SELECT
  DBMASTER.CUSTNO,
  DBMASTER.DBCODE,
  DBMASTER.INITIAL,
  DBMASTER.NAME,  
  DBMASTER.FIRSTNAME,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.REP_EMPNO,
  DBMASTER.DATEACCOPEN,
  DBMASTER.DATELASTVISIT,
  DBMASTER.DATELASTPAYMENT,
  DBMASTER.DATELASTBUY,         
  iif(Extract(YEAR FROM DBMASTER.DATELASTBUY) = 1, NULL, (CAST('TODAY' AS DATE) - DBMASTER.DATELASTBUY)) AS DaysSinceBought,
  DBMASTER.LANGUAGE,
  DBMASTER.AKTIEF,               
  DBMASTER.IS_SUSPENDED,
  DBMASTER.LEADER,
  DBMASTER.CASHCLIENT,
  DBMASTER.FORECASTNO,
  DBGROUPDIFFERENTIATION.DESCRIPTION AS GroupDif,
  DBGROUPSIZE.DESCRIPTION AS GroupSize,
  DBGROUPS.display_text AS Groups,
  DBLEADSTATUS.DESCRIPTION AS LeadStatus,
  DBINTERACTIONS.DESCRIPTION AS Interactions,
  DBLEADRATING.DESCRIPTION AS LeadRating,
  DBLEADSOURCE.DESCRIPTION AS LeadSource,
  DBSTATUS1.DESCRIPTION AS DbStatus1,
  DBSTATUS2.DESCRIPTION AS DbStatus2,
  DBDISCOUNTTYPE.TYPEDISCOUNT,
  DBROUTE.DESCRIPTION AS Route,
  DBSALESPIPELINE.display_text AS Pipeline,
  DBAREA.DESCRIPTION AS Area,
  DBROUTE.ID as dbroute_id,
  DBMASTER.LOYALTYCARD_POINTS,
  DB_LOYALTYCARD_TYPE.CARDNAME,
  DBMASTER.PRICELEVEL,
  DBMASTER.LOYALTYCARD_EXPIRY,
  0 as selected,
  DBMASTERADDRESS.ADD1,
  DBMASTERADDRESS.ADD2,
  DBMASTERADDRESS.ADD3, 
  C_SUBURB.suburb,
  C_TOWN.TOWN,
  C_PROVINCE.PROVINCE,
  c_country.COUNTRYNAME,      
  DBMASTERADDRESS.ZIPCODE,
  emp_rep.EMPCODE AS rep_empcode,
  emp_clerk.EMPCODE AS clerk_empcode,
  firstinvoice.INVOICEDATE as firstinvoicedate, 
  firstinvoice.due as firstinvoice_due,
  lastconv.lastconversationdate,
  dealer_supplier.crcode as dealer_crcode,
  DBMASTER.CREDITLIMIT,
  DBMASTER.BRISAVEX_ENABLE,
  INV_RECUR_INVOICE.INTERVAL,
  DBMASTER.VATREGISTRATION,
  DBMASTER.COMPANYNO,
  iif(t_hasemail.contactno is null,0,1) as has_email,
  c_branches.branch_name as branch_name,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  DBMASTER.BIRTHDAY_DAY,
  DBMASTER.BIRTHDAY_MONTH,      
DBMASTER.ORDER_REQUIRED,
dbmaster.tel,
dbmaster.email_invoice_automatically,
dbmasterPaidBy.dbcode as paidby_dbcode,
DBMASTER.ALLOCATION_TYPE,
dbcontactdetail.emailaddress,
c_vattable_override.DESCRIPTION as tax_override_description,
DBMASTER.IDENTITYNUMBER,
iif(DBMASTER.VERIFICATION_PASSWORD is null or trim(DBMASTER.VERIFICATION_PASSWORD) = '',0,1) as HAS_PIN,
db_webgroup.name as webgroupname,
0 as growth_12m,
0 as growth_6m,
0 as growth_3m,
0 as avg_sales_12m,
0 as avg_sales_6m,
0 as avg_sales_3m,
dbmaster.pricing_type,
C_TAX_SYSTEM.DESCRIPTION as tax_system_description,
rinv.RECURINVOICENOS,
  DBMASTER.CUSTOM_BOOL_1,
  DBMASTER.CUSTOM_BOOL_2,
  DBMASTER.CUSTOM_BOOL_3,
  DBMASTER.CUSTOM_BOOL_4,
  DBMASTER.CUSTOM_STR_1,
  DBMASTER.CUSTOM_STR_2,
  DBMASTER.CUSTOM_STR_3,
  DBMASTER.CUSTOM_STR_4,
  DBMASTER.CUSTOM_INT_1,
  DBMASTER.CUSTOM_INT_2,
  DBMASTER.CUSTOM_INT_3,
  DBMASTER.CUSTOM_INT_4,
  DBMASTER.CUSTOM_DATE_1,
  DBMASTER.CUSTOM_DATE_2,
  DBMASTER.CUSTOM_DATE_3,
  DBMASTER.CUSTOM_DATE_4
  
FROM
  DBMASTER         
  left join STOCK_WAREHOUSE on STOCK_WAREHOUSE.WAREHOUSENO=DBMASTER.DEFAULTWAREHOUSENO
  LEFT OUTER JOIN DBLEADSOURCE ON DBLEADSOURCE.LEADSOURCENO = DBMASTER.LEADSOURCENO
  LEFT OUTER JOIN DBDISCOUNTTYPE ON DBDISCOUNTTYPE.DISCOUNTNO = DBMASTER.DISCOUNTNO
  LEFT OUTER JOIN DBROUTE ON DBMASTER.ROUTNO_ID = DBROUTE.ID
  LEFT OUTER JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
  LEFT OUTER JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
  LEFT OUTER JOIN DBLEADSTATUS ON DBMASTER.LEADSTATUSNO = DBLEADSTATUS.LEADSTATUSNO
  LEFT OUTER JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT OUTER JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT OUTER JOIN DBSALESPIPELINE ON DBMASTER.PIPELINENO = DBSALESPIPELINE.PIPELINENO
  LEFT OUTER JOIN DBINTERACTIONS ON DBMASTER.INTERACTIONNO = DBINTERACTIONS.INTERACTIONNO
  LEFT OUTER JOIN DBGROUPDIFFERENTIATION ON DBMASTER.GROUPDIFNO = DBGROUPDIFFERENTIATION.GROUPDIFNO
  LEFT OUTER JOIN DBGROUPS ON DBMASTER.GROUPNO = DBGROUPS.GROUPNO
  LEFT OUTER JOIN DBGROUPSIZE ON DBMASTER.GROUPSIZENO = DBGROUPSIZE.GROUPSIZENO 
  LEFT JOIN (select max(RECURINVOICENO) as RECURINVOICENO,max(INTERVAL) as INTERVAL ,custno from INV_RECUR_INVOICE group by custno) as INV_RECUR_INVOICE on DBMASTER.CUSTNO = INV_RECUR_INVOICE.CUSTNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (select addresstypeno from C_ADDRESSTYPE WHERE trim(lower(DESCRIPTION)) in ('bill to','billing')) rows 1)
  LEFT JOIN DB_LOYALTYCARD_TYPE ON DBMASTER.LOYALTYCARD_TYPENO = DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE ON C_PROVINCE.PROVINCENO = DBMASTERADDRESS.PROVINCENO
  LEFT JOIN c_country on c_country.countryno = coalesce(DBMASTERADDRESS.countryno,C_PROVINCE.countryno)
  LEFT JOIN EMPLOYEES emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
  LEFT JOIN EMPLOYEES emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO  
  --left join (SELECT min(inv_invoice.invoiceno) as firstinvoiceno,INV_INVOICE.CUSTNO FROM INV_INVOICE where invoicedate = (select min(invoicedate) FROM inv_invoice Y WHERE Y.custno = inv_invoice.custno)  GROUP BY INV_INVOICE.CUSTNO) finv ON dbmaster.custno = finv.custno
  left join finv on finv.custno = dbmaster.custno
  left join inv_invoice firstinvoice on firstinvoice.invoiceno = finv.firstinvoiceno
  left join (SELECT Max(DBCONVERSATIONS.CONVERSATIONDATE) as lastconversationdate,DBCONVERSATIONS.CUSTNO FROM DBCONVERSATIONS GROUP BY DBCONVERSATIONS.CUSTNO) lastconv on dbmaster.custno = lastconv.custno
  left join crmaster dealer_supplier ON dbmaster.dealerno = dealer_supplier.creditorno
  left join ( select custno,max(contactno) as contactno from DBCONTACTDETAIL where EMAILADDRESS is not null and EMAILADDRESS like '%@%' and ALLOWEMAIL=1 group by custno  ) as t_hasemail on t_hasemail.custno=dbmaster.custno  
  left join c_branches on c_branches.branchno = dbmaster.branchno    
  left join dbmaster dbmasterPaidBy on dbmasterpaidby.custno = dbmaster.paidbyno   
  LEFT JOIN dbcontactdetail ON dbcontactdetail.contactno = (select contactno from dbcontactdetail where dbcontactdetail.CUSTNO = DBMASTER.CUSTNO rows 1)
  left join C_VATTABLE as c_vattable_override on (dbmaster.SALESTAXOVERRIDE = c_vattable_override.VATNO)
  left join db_webgroup on db_webgroup.webgroupno = dbmaster.webgroupno                 
  left join C_TAX_SYSTEM on (dbmaster.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO)
  left join rinv on rinv.custno = dbmaster.custno]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Row count of the same query, kept in step with __SQL_Select_All.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' The count wraps the text of __SQL_Select_All as a derived table and counts its
                ' rows. The inner text repeats that query line for line. Any edit to one has to be
                ' made in the other, or the count and the loaded rows drift apart.
                Return <sql><![CDATA[SELECT count(*) FROM (with finv as (
SELECT min(inv_invoice.invoiceno) as firstinvoiceno,dbmaster.CUSTNO 
FROM dbmaster
left join (select min(invoicedate) as mindate,custno FROM inv_invoice Y group by custno) MININVD on MININVD.custno = dbmaster.custno
left join INV_INVOICE on inv_invoice.custno = dbmaster.custno 
where INV_INVOICE.invoicedate =  MININVD.mindate
group by dbmaster.CUSTNO
),
rinv as (
select CUSTNO,list(RECURINVOICENO) as RECURINVOICENOS  
from INV_RECUR_INVOICE
WHERE custno is not null
group by custno
)

SELECT
  DBMASTER.CUSTNO,
  DBMASTER.DBCODE,
  DBMASTER.INITIAL,
  DBMASTER.NAME,  
  DBMASTER.FIRSTNAME,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.REP_EMPNO,
  DBMASTER.DATEACCOPEN,
  DBMASTER.DATELASTVISIT,
  DBMASTER.DATELASTPAYMENT,
  DBMASTER.DATELASTBUY,         
  iif(Extract(YEAR FROM DBMASTER.DATELASTBUY) = 1, NULL, (CAST('TODAY' AS DATE) - DBMASTER.DATELASTBUY)) AS DaysSinceBought,
  DBMASTER.LANGUAGE,
  DBMASTER.AKTIEF,               
  DBMASTER.IS_SUSPENDED,
  DBMASTER.LEADER,
  DBMASTER.CASHCLIENT,
  DBMASTER.FORECASTNO,
  DBGROUPDIFFERENTIATION.DESCRIPTION AS GroupDif,
  DBGROUPSIZE.DESCRIPTION AS GroupSize,
  DBGROUPS.display_text AS Groups,
  DBLEADSTATUS.DESCRIPTION AS LeadStatus,
  DBINTERACTIONS.DESCRIPTION AS Interactions,
  DBLEADRATING.DESCRIPTION AS LeadRating,
  DBLEADSOURCE.DESCRIPTION AS LeadSource,
  DBSTATUS1.DESCRIPTION AS DbStatus1,
  DBSTATUS2.DESCRIPTION AS DbStatus2,
  DBDISCOUNTTYPE.TYPEDISCOUNT,
  DBROUTE.DESCRIPTION AS Route,
  DBSALESPIPELINE.display_text AS Pipeline,
  DBAREA.DESCRIPTION AS Area,
  DBROUTE.ID as dbroute_id,
  DBMASTER.LOYALTYCARD_POINTS,
  DB_LOYALTYCARD_TYPE.CARDNAME,
  DBMASTER.PRICELEVEL,
  DBMASTER.LOYALTYCARD_EXPIRY,
  0 as selected,
  DBMASTERADDRESS.ADD1,
  DBMASTERADDRESS.ADD2,
  DBMASTERADDRESS.ADD3, 
  C_SUBURB.suburb,
  C_TOWN.TOWN,
  C_PROVINCE.PROVINCE,
  c_country.COUNTRYNAME,      
  DBMASTERADDRESS.ZIPCODE,
  emp_rep.EMPCODE AS rep_empcode,
  emp_clerk.EMPCODE AS clerk_empcode,
  firstinvoice.INVOICEDATE as firstinvoicedate, 
  firstinvoice.due as firstinvoice_due,
  lastconv.lastconversationdate,
  dealer_supplier.crcode as dealer_crcode,
  DBMASTER.CREDITLIMIT,
  DBMASTER.BRISAVEX_ENABLE,
  INV_RECUR_INVOICE.INTERVAL,
  DBMASTER.VATREGISTRATION,
  DBMASTER.COMPANYNO,
  iif(t_hasemail.contactno is null,0,1) as has_email,
  c_branches.branch_name as branch_name,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  DBMASTER.BIRTHDAY_DAY,
  DBMASTER.BIRTHDAY_MONTH,      
DBMASTER.ORDER_REQUIRED,
dbmaster.tel,
dbmaster.email_invoice_automatically,
dbmasterPaidBy.dbcode as paidby_dbcode,
DBMASTER.ALLOCATION_TYPE,
dbcontactdetail.emailaddress,
c_vattable_override.DESCRIPTION as tax_override_description,
DBMASTER.IDENTITYNUMBER,
iif(DBMASTER.VERIFICATION_PASSWORD is null or trim(DBMASTER.VERIFICATION_PASSWORD) = '',0,1) as HAS_PIN,
db_webgroup.name as webgroupname,
0 as growth_12m,
0 as growth_6m,
0 as growth_3m,
0 as avg_sales_12m,
0 as avg_sales_6m,
0 as avg_sales_3m,
dbmaster.pricing_type,
C_TAX_SYSTEM.DESCRIPTION as tax_system_description,
rinv.RECURINVOICENOS,
  DBMASTER.CUSTOM_BOOL_1,
  DBMASTER.CUSTOM_BOOL_2,
  DBMASTER.CUSTOM_BOOL_3,
  DBMASTER.CUSTOM_BOOL_4,
  DBMASTER.CUSTOM_STR_1,
  DBMASTER.CUSTOM_STR_2,
  DBMASTER.CUSTOM_STR_3,
  DBMASTER.CUSTOM_STR_4,
  DBMASTER.CUSTOM_INT_1,
  DBMASTER.CUSTOM_INT_2,
  DBMASTER.CUSTOM_INT_3,
  DBMASTER.CUSTOM_INT_4,
  DBMASTER.CUSTOM_DATE_1,
  DBMASTER.CUSTOM_DATE_2,
  DBMASTER.CUSTOM_DATE_3,
  DBMASTER.CUSTOM_DATE_4
  
FROM
  DBMASTER         
  left join STOCK_WAREHOUSE on STOCK_WAREHOUSE.WAREHOUSENO=DBMASTER.DEFAULTWAREHOUSENO
  LEFT OUTER JOIN DBLEADSOURCE ON DBLEADSOURCE.LEADSOURCENO = DBMASTER.LEADSOURCENO
  LEFT OUTER JOIN DBDISCOUNTTYPE ON DBDISCOUNTTYPE.DISCOUNTNO = DBMASTER.DISCOUNTNO
  LEFT OUTER JOIN DBROUTE ON DBMASTER.ROUTNO_ID = DBROUTE.ID
  LEFT OUTER JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
  LEFT OUTER JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
  LEFT OUTER JOIN DBLEADSTATUS ON DBMASTER.LEADSTATUSNO = DBLEADSTATUS.LEADSTATUSNO
  LEFT OUTER JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT OUTER JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT OUTER JOIN DBSALESPIPELINE ON DBMASTER.PIPELINENO = DBSALESPIPELINE.PIPELINENO
  LEFT OUTER JOIN DBINTERACTIONS ON DBMASTER.INTERACTIONNO = DBINTERACTIONS.INTERACTIONNO
  LEFT OUTER JOIN DBGROUPDIFFERENTIATION ON DBMASTER.GROUPDIFNO = DBGROUPDIFFERENTIATION.GROUPDIFNO
  LEFT OUTER JOIN DBGROUPS ON DBMASTER.GROUPNO = DBGROUPS.GROUPNO
  LEFT OUTER JOIN DBGROUPSIZE ON DBMASTER.GROUPSIZENO = DBGROUPSIZE.GROUPSIZENO 
  LEFT JOIN (select max(RECURINVOICENO) as RECURINVOICENO,max(INTERVAL) as INTERVAL ,custno from INV_RECUR_INVOICE group by custno) as INV_RECUR_INVOICE on DBMASTER.CUSTNO = INV_RECUR_INVOICE.CUSTNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (select addresstypeno from C_ADDRESSTYPE WHERE trim(lower(DESCRIPTION)) in ('bill to','billing')) rows 1)
  LEFT JOIN DB_LOYALTYCARD_TYPE ON DBMASTER.LOYALTYCARD_TYPENO = DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE ON C_PROVINCE.PROVINCENO = DBMASTERADDRESS.PROVINCENO
  LEFT JOIN c_country on c_country.countryno = coalesce(DBMASTERADDRESS.countryno,C_PROVINCE.countryno)
  LEFT JOIN EMPLOYEES emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
  LEFT JOIN EMPLOYEES emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO  
  --left join (SELECT min(inv_invoice.invoiceno) as firstinvoiceno,INV_INVOICE.CUSTNO FROM INV_INVOICE where invoicedate = (select min(invoicedate) FROM inv_invoice Y WHERE Y.custno = inv_invoice.custno)  GROUP BY INV_INVOICE.CUSTNO) finv ON dbmaster.custno = finv.custno
  left join finv on finv.custno = dbmaster.custno
  left join inv_invoice firstinvoice on firstinvoice.invoiceno = finv.firstinvoiceno
  left join (SELECT Max(DBCONVERSATIONS.CONVERSATIONDATE) as lastconversationdate,DBCONVERSATIONS.CUSTNO FROM DBCONVERSATIONS GROUP BY DBCONVERSATIONS.CUSTNO) lastconv on dbmaster.custno = lastconv.custno
  left join crmaster dealer_supplier ON dbmaster.dealerno = dealer_supplier.creditorno
  left join ( select custno,max(contactno) as contactno from DBCONTACTDETAIL where EMAILADDRESS is not null and EMAILADDRESS like '%@%' and ALLOWEMAIL=1 group by custno  ) as t_hasemail on t_hasemail.custno=dbmaster.custno  
  left join c_branches on c_branches.branchno = dbmaster.branchno    
  left join dbmaster dbmasterPaidBy on dbmasterpaidby.custno = dbmaster.paidbyno   
  LEFT JOIN dbcontactdetail ON dbcontactdetail.contactno = (select contactno from dbcontactdetail where dbcontactdetail.CUSTNO = DBMASTER.CUSTNO rows 1)
  left join C_VATTABLE as c_vattable_override on (dbmaster.SALESTAXOVERRIDE = c_vattable_override.VATNO)
  left join db_webgroup on db_webgroup.webgroupno = dbmaster.webgroupno                 
  left join C_TAX_SYSTEM on (dbmaster.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO)
  left join rinv on rinv.custno = dbmaster.custno)]]></sql>.Value
            End Get
        End Property
    End Class

End Namespace
