Namespace DD.Customer
    Partial Public Class Dbmaster
        Inherits DDbase

#Region "Properties"

#Region "Private fields"

#End Region

#Region "Public properties"

        ''' <summary>
        ''' Every property is Overridable and passes values straight to and from its field. It
        ''' applies no validation, trimming or conversion, so rules on range or format must be
        ''' enforced by callers. Overriding a property here does not affect _ToDictionary, which
        ''' reads the fields directly.
        ''' </summary>
        Public Overridable Property custno() As Integer
            Get
                Return _custno
            End Get
            Set(value As Integer)
                _custno = value
            End Set
        End Property

        ''' <summary>
        ''' aktief and is_suspended are independent flags. Nothing in this class keeps them
        ''' consistent with each other.
        ''' </summary>
        Public Overridable Property aktief() As Boolean
            Get
                Return _aktief
            End Get
            Set(value As Boolean)
                _aktief = value
            End Set
        End Property

        Public Overridable Property is_suspended() As Boolean
            Get
                Return _is_suspended
            End Get
            Set(value As Boolean)
                _is_suspended = value
            End Set
        End Property

        Public Overridable Property has_account() As Boolean
            Get
                Return _has_account
            End Get
            Set(value As Boolean)
                _has_account = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing to a Nullable property clears it, and the next save writes Nothing for
        ''' that column.
        ''' </summary>
        Public Overridable Property areano() As System.Nullable(Of Integer)
            Get
                Return _areano
            End Get
            Set(value As System.Nullable(Of Integer))
                _areano = value
            End Set
        End Property

        Public Overridable Property branchno() As System.Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(value As System.Nullable(Of Integer))
                _branchno = value
            End Set
        End Property

        Public Overridable Property budget() As Decimal
            Get
                Return _budget
            End Get
            Set(value As Decimal)
                _budget = value
            End Set
        End Property

        Public Overridable Property cashclient() As Boolean
            Get
                Return _cashclient
            End Get
            Set(value As Boolean)
                _cashclient = value
            End Set
        End Property

        Public Overridable Property clerkno_empno() As System.Nullable(Of Integer)
            Get
                Return _clerkno_empno
            End Get
            Set(value As System.Nullable(Of Integer))
                _clerkno_empno = value
            End Set
        End Property


        Public Overridable Property companyno() As String
            Get
                Return _companyno
            End Get
            Set(value As String)
                _companyno = value
            End Set
        End Property

        Public Overridable Property creditlimit() As Decimal
            Get
                Return _creditlimit
            End Get
            Set(value As Decimal)
                _creditlimit = value
            End Set
        End Property

        Public Overridable Property currencyno() As System.Nullable(Of Integer)
            Get
                Return _currencyno
            End Get
            Set(value As System.Nullable(Of Integer))
                _currencyno = value
            End Set
        End Property

        Public Overridable Property dateaccopen() As System.Nullable(Of Date)
            Get
                Return _dateaccopen
            End Get
            Set(value As System.Nullable(Of Date))
                _dateaccopen = value
            End Set
        End Property

        Public Overridable Property datelastbuy() As System.Nullable(Of Date)
            Get
                Return _datelastbuy
            End Get
            Set(value As System.Nullable(Of Date))
                _datelastbuy = value
            End Set
        End Property

        Public Overridable Property datelastpayment() As System.Nullable(Of Date)
            Get
                Return _datelastpayment
            End Get
            Set(value As System.Nullable(Of Date))
                _datelastpayment = value
            End Set
        End Property

        Public Overridable Property datelastvisit() As System.Nullable(Of Date)
            Get
                Return _datelastvisit
            End Get
            Set(value As System.Nullable(Of Date))
                _datelastvisit = value
            End Set
        End Property

        Public Overridable Property dbcode() As String
            Get
                Return _dbcode
            End Get
            Set(value As String)
                _dbcode = value
            End Set
        End Property

        ''' <summary>
        ''' The property and the saved value are both a plain Integer, so 0 is stored when no
        ''' discount number is assigned.
        ''' </summary>
        Public Overridable Property discountno() As Integer
            Get
                Return _discountno
            End Get
            Set(value As Integer)
                _discountno = value
            End Set
        End Property

        Public Overridable Property discountrate() As Decimal
            Get
                Return _discountrate
            End Get
            Set(value As Decimal)
                _discountrate = value
            End Set
        End Property

        Public Overridable Property fax() As String
            Get
                Return _fax
            End Get
            Set(value As String)
                _fax = value
            End Set
        End Property

        Public Overridable Property firstname() As String
            Get
                Return _firstname
            End Get
            Set(value As String)
                _firstname = value
            End Set
        End Property

        Public Overridable Property forecastno() As Integer
            Get
                Return _forecastno
            End Get
            Set(value As Integer)
                _forecastno = value
            End Set
        End Property

        Public Overridable Property freightmethodsno() As System.Nullable(Of Integer)
            Get
                Return _freightmethodsno
            End Get
            Set(value As System.Nullable(Of Integer))
                _freightmethodsno = value
            End Set
        End Property

        Public Overridable Property groupdifno() As System.Nullable(Of Integer)
            Get
                Return _groupdifno
            End Get
            Set(value As System.Nullable(Of Integer))
                _groupdifno = value
            End Set
        End Property

        Public Overridable Property groupno() As System.Nullable(Of Integer)
            Get
                Return _groupno
            End Get
            Set(value As System.Nullable(Of Integer))
                _groupno = value
            End Set
        End Property

        Public Overridable Property groupsizeno() As System.Nullable(Of Integer)
            Get
                Return _groupsizeno
            End Get
            Set(value As System.Nullable(Of Integer))
                _groupsizeno = value
            End Set
        End Property

        Public Overridable Property initial() As String
            Get
                Return _initial
            End Get
            Set(value As String)
                _initial = value
            End Set
        End Property

        Public Overridable Property interactionno() As System.Nullable(Of Integer)
            Get
                Return _interactionno
            End Get
            Set(value As System.Nullable(Of Integer))
                _interactionno = value
            End Set
        End Property

        Public Overridable Property interest() As Decimal
            Get
                Return _interest
            End Get
            Set(value As Decimal)
                _interest = value
            End Set
        End Property


        Public Overridable Property isautoreconcile() As Boolean
            Get
                Return _isautoreconcile
            End Get
            Set(value As Boolean)
                _isautoreconcile = value
            End Set
        End Property

        Public Overridable Property jobfunctionno() As System.Nullable(Of Integer)
            Get
                Return _jobfunctionno
            End Get
            Set(value As System.Nullable(Of Integer))
                _jobfunctionno = value
            End Set
        End Property

        Public Overridable Property leader() As Boolean
            Get
                Return _leader
            End Get
            Set(value As Boolean)
                _leader = value
            End Set
        End Property

        Public Overridable Property leadratingno() As System.Nullable(Of Integer)
            Get
                Return _leadratingno
            End Get
            Set(value As System.Nullable(Of Integer))
                _leadratingno = value
            End Set
        End Property

        Public Overridable Property leadsourceno() As System.Nullable(Of Integer)
            Get
                Return _leadsourceno
            End Get
            Set(value As System.Nullable(Of Integer))
                _leadsourceno = value
            End Set
        End Property

        Public Overridable Property leadstatusno() As System.Nullable(Of Integer)
            Get
                Return _leadstatusno
            End Get
            Set(value As System.Nullable(Of Integer))
                _leadstatusno = value
            End Set
        End Property

        Public Overridable Property memo() As String
            Get
                Return _memo
            End Get
            Set(value As String)
                _memo = value
            End Set
        End Property

        Public Overridable Property name() As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Overridable Property nameregistered() As String
            Get
                Return _nameregistered
            End Get
            Set(value As String)
                _nameregistered = value
            End Set
        End Property

        Public Overridable Property openitem() As Boolean
            Get
                Return _openitem
            End Get
            Set(value As Boolean)
                _openitem = value
            End Set
        End Property

        Public Overridable Property paidbyno() As System.Nullable(Of Integer)
            Get
                Return _paidbyno
            End Get
            Set(value As System.Nullable(Of Integer))
                _paidbyno = value
            End Set
        End Property

        Public Overridable Property password_() As String
            Get
                Return _password_
            End Get
            Set(value As String)
                _password_ = value
            End Set
        End Property

        Public Overridable Property passwordemailstatement() As String
            Get
                Return _passwordemailstatement
            End Get
            Set(value As String)
                _passwordemailstatement = value
            End Set
        End Property

        Public Overridable Property paymenttermsno() As System.Nullable(Of Integer)
            Get
                Return _paymenttermsno
            End Get
            Set(value As System.Nullable(Of Integer))
                _paymenttermsno = value
            End Set
        End Property

        Public Overridable Property pipelineno() As System.Nullable(Of Integer)
            Get
                Return _pipelineno
            End Get
            Set(value As System.Nullable(Of Integer))
                _pipelineno = value
            End Set
        End Property

        ''' <summary>
        ''' pricelevel is an Integer defaulting to 0. It is separate from brisavex_pricelevel, which
        ''' is saved under its own key.
        ''' </summary>
        Public Overridable Property pricelevel() As Integer
            Get
                Return _pricelevel
            End Get
            Set(value As Integer)
                _pricelevel = value
            End Set
        End Property

        Public Overridable Property rdcheque() As Boolean
            Get
                Return _rdcheque
            End Get
            Set(value As Boolean)
                _rdcheque = value
            End Set
        End Property

        Public Overridable Property rep_empno() As System.Nullable(Of Integer)
            Get
                Return _rep_empno
            End Get
            Set(value As System.Nullable(Of Integer))
                _rep_empno = value
            End Set
        End Property

        Public Overridable Property routno_id() As System.Nullable(Of Integer)
            Get
                Return _routno_id
            End Get
            Set(value As System.Nullable(Of Integer))
                _routno_id = value
            End Set
        End Property

        Public Overridable Property satisfactionno() As System.Nullable(Of Integer)
            Get
                Return _satisfactionno
            End Get
            Set(value As System.Nullable(Of Integer))
                _satisfactionno = value
            End Set
        End Property

        ''' <summary>
        ''' The scan flags default to False and save False until set. Each flag is independent of
        ''' the others.
        ''' </summary>
        Public Overridable Property scancreditapp() As Boolean
            Get
                Return _scancreditapp
            End Get
            Set(value As Boolean)
                _scancreditapp = value
            End Set
        End Property

        Public Overridable Property scanguarantee() As Boolean
            Get
                Return _scanguarantee
            End Get
            Set(value As Boolean)
                _scanguarantee = value
            End Set
        End Property

        Public Overridable Property scaniddocument() As Boolean
            Get
                Return _scaniddocument
            End Get
            Set(value As Boolean)
                _scaniddocument = value
            End Set
        End Property

        Public Overridable Property scanlease() As Boolean
            Get
                Return _scanlease
            End Get
            Set(value As Boolean)
                _scanlease = value
            End Set
        End Property

        Public Overridable Property scanproofaddres() As Boolean
            Get
                Return _scanproofaddres
            End Get
            Set(value As Boolean)
                _scanproofaddres = value
            End Set
        End Property

        Public Overridable Property scanrental() As Boolean
            Get
                Return _scanrental
            End Get
            Set(value As Boolean)
                _scanrental = value
            End Set
        End Property

        Public Overridable Property scansundries() As Boolean
            Get
                Return _scansundries
            End Get
            Set(value As Boolean)
                _scansundries = value
            End Set
        End Property

        Public Overridable Property scansurety() As Boolean
            Get
                Return _scansurety
            End Get
            Set(value As Boolean)
                _scansurety = value
            End Set
        End Property

        Public Overridable Property serverno() As Integer
            Get
                Return _serverno
            End Get
            Set(value As Integer)
                _serverno = value
            End Set
        End Property

        Public Overridable Property servicecontractno() As System.Nullable(Of Integer)
            Get
                Return _servicecontractno
            End Get
            Set(value As System.Nullable(Of Integer))
                _servicecontractno = value
            End Set
        End Property

        Public Overridable Property statusno1() As System.Nullable(Of Integer)
            Get
                Return _statusno1
            End Get
            Set(value As System.Nullable(Of Integer))
                _statusno1 = value
            End Set
        End Property

        Public Overridable Property statusno2() As System.Nullable(Of Integer)
            Get
                Return _statusno2
            End Get
            Set(value As System.Nullable(Of Integer))
                _statusno2 = value
            End Set
        End Property

        Public Overridable Property tel() As String
            Get
                Return _tel
            End Get
            Set(value As String)
                _tel = value
            End Set
        End Property

        Public Overridable Property tillnotice() As String
            Get
                Return _tillnotice
            End Get
            Set(value As String)
                _tillnotice = value
            End Set
        End Property


        Public Overridable Property username() As String
            Get
                Return _username
            End Get
            Set(value As String)
                _username = value
            End Set
        End Property

        Public Overridable Property vatregistration() As String
            Get
                Return _vatregistration
            End Get
            Set(value As String)
                _vatregistration = value
            End Set
        End Property

        Public Overridable Property workshopclient() As Boolean
            Get
                Return _workshopclient
            End Get
            Set(value As Boolean)
                _workshopclient = value
            End Set
        End Property

        Public Overridable Property has_dtorder() As Boolean
            Get
                Return _has_dtorder
            End Get
            Set(value As Boolean)
                _has_dtorder = value
            End Set
        End Property

        Public Overridable Property scandtorder() As Boolean
            Get
                Return _scandtorder
            End Get
            Set(value As Boolean)
                _scandtorder = value
            End Set
        End Property

        ''' <summary>
        ''' edit_date is not set automatically when other properties change. Whatever was last
        ''' assigned is saved.
        ''' </summary>
        Public Overridable Property edit_date() As System.Nullable(Of Date)
            Get
                Return _edit_date
            End Get
            Set(value As System.Nullable(Of Date))
                _edit_date = value
            End Set
        End Property

        Public Overridable Property identitynumber() As String
            Get
                Return _identitynumber
            End Get
            Set(value As String)
                _identitynumber = value
            End Set
        End Property


        Public Overridable Property custom_int_1() As Integer
            Get
                Return _custom_int_1
            End Get
            Set(value As Integer)
                _custom_int_1 = value
            End Set
        End Property

        Public Overridable Property custom_int_2() As Integer
            Get
                Return _custom_int_2
            End Get
            Set(value As Integer)
                _custom_int_2 = value
            End Set
        End Property

        Public Overridable Property custom_int_3() As Integer
            Get
                Return _custom_int_3
            End Get
            Set(value As Integer)
                _custom_int_3 = value
            End Set
        End Property

        Public Overridable Property custom_int_4() As Integer
            Get
                Return _custom_int_4
            End Get
            Set(value As Integer)
                _custom_int_4 = value
            End Set
        End Property

        Public Overridable Property custom_date_1() As System.Nullable(Of Date)
            Get
                Return _custom_date_1
            End Get
            Set(value As System.Nullable(Of Date))
                _custom_date_1 = value
            End Set
        End Property

        Public Overridable Property custom_date_2() As System.Nullable(Of Date)
            Get
                Return _custom_date_2
            End Get
            Set(value As System.Nullable(Of Date))
                _custom_date_2 = value
            End Set
        End Property

        Public Overridable Property custom_date_3() As System.Nullable(Of Date)
            Get
                Return _custom_date_3
            End Get
            Set(value As System.Nullable(Of Date))
                _custom_date_3 = value
            End Set
        End Property

        Public Overridable Property custom_date_4() As System.Nullable(Of Date)
            Get
                Return _custom_date_4
            End Get
            Set(value As System.Nullable(Of Date))
                _custom_date_4 = value
            End Set
        End Property

        Public Overridable Property loyaltycard_number() As String
            Get
                Return _loyaltycard_number
            End Get
            Set(value As String)
                _loyaltycard_number = value
            End Set
        End Property

        Public Overridable Property loyaltycard_typeno() As System.Nullable(Of Integer)
            Get
                Return _loyaltycard_typeno
            End Get
            Set(value As System.Nullable(Of Integer))
                _loyaltycard_typeno = value
            End Set
        End Property

        Public Overridable Property loyaltycard_points() As Decimal
            Get
                Return _loyaltycard_points
            End Get
            Set(value As Decimal)
                _loyaltycard_points = value
            End Set
        End Property

        ''' <summary>
        ''' The image flags only record whether an image is present. The images themselves are not
        ''' part of this record or its saved map.
        ''' </summary>
        Public Overridable Property has_image_loyaltycard_holder() As Boolean
            Get
                Return _has_image_loyaltycard_holder
            End Get
            Set(value As Boolean)
                _has_image_loyaltycard_holder = value
            End Set
        End Property

        Public Overridable Property has_image_loyaltycard_signiture() As Boolean
            Get
                Return _has_image_loyaltycard_signiture
            End Get
            Set(value As Boolean)
                _has_image_loyaltycard_signiture = value
            End Set
        End Property


        Public Overridable Property custom_str_1() As String
            Get
                Return _custom_str_1
            End Get
            Set(value As String)
                _custom_str_1 = value
            End Set
        End Property

        Public Overridable Property custom_str_2() As String
            Get
                Return _custom_str_2
            End Get
            Set(value As String)
                _custom_str_2 = value
            End Set
        End Property

        Public Overridable Property custom_str_3() As String
            Get
                Return _custom_str_3
            End Get
            Set(value As String)
                _custom_str_3 = value
            End Set
        End Property

        Public Overridable Property custom_str_4() As String
            Get
                Return _custom_str_4
            End Get
            Set(value As String)
                _custom_str_4 = value
            End Set
        End Property

        Public Overridable Property custom_bool_1() As Boolean
            Get
                Return _custom_bool_1
            End Get
            Set(value As Boolean)
                _custom_bool_1 = value
            End Set
        End Property

        Public Overridable Property custom_bool_2() As Boolean
            Get
                Return _custom_bool_2
            End Get
            Set(value As Boolean)
                _custom_bool_2 = value
            End Set
        End Property

        Public Overridable Property custom_bool_3() As Boolean
            Get
                Return _custom_bool_3
            End Get
            Set(value As Boolean)
                _custom_bool_3 = value
            End Set
        End Property

        Public Overridable Property custom_bool_4() As Boolean
            Get
                Return _custom_bool_4
            End Get
            Set(value As Boolean)
                _custom_bool_4 = value
            End Set
        End Property

        Public Overridable Property webaddress() As String
            Get
                Return _webaddress
            End Get
            Set(value As String)
                _webaddress = value
            End Set
        End Property

        Public Overridable Property loyaltycard_expiry() As System.Nullable(Of Date)
            Get
                Return _loyaltycard_expiry
            End Get
            Set(value As System.Nullable(Of Date))
                _loyaltycard_expiry = value
            End Set
        End Property

        Public Overridable Property statement_sent_date() As System.Nullable(Of Date)
            Get
                Return _statement_sent_date
            End Get
            Set(value As System.Nullable(Of Date))
                _statement_sent_date = value
            End Set
        End Property

        Public Overridable Property taxsystemno() As System.Nullable(Of Integer)
            Get
                Return _taxsystemno
            End Get
            Set(value As System.Nullable(Of Integer))
                _taxsystemno = value
            End Set
        End Property

        Public Overridable Property webshop_customer_id() As String
            Get
                Return _webshop_customer_id
            End Get
            Set(value As String)
                _webshop_customer_id = value
            End Set
        End Property

        ''' <summary>
        ''' webshop_updated is Nullable and saves Nothing until a date is assigned. It is stored
        ''' apart from webshop_customer_id.
        ''' </summary>
        Public Overridable Property webshop_updated() As System.Nullable(Of Date)
            Get
                Return _webshop_updated
            End Get
            Set(value As System.Nullable(Of Date))
                _webshop_updated = value
            End Set
        End Property

        Public Overridable Property automatic_line_discount() As Decimal
            Get
                Return _automatic_line_discount
            End Get
            Set(value As Decimal)
                _automatic_line_discount = value
            End Set
        End Property

        Public Overridable Property dealerno() As System.Nullable(Of Integer)
            Get
                Return _dealerno
            End Get
            Set(value As System.Nullable(Of Integer))
                _dealerno = value
            End Set
        End Property

        ''' <summary>
        ''' The welcome-sent flag and its date are separate fields. Setting one does not set the
        ''' other, so each must be assigned when a welcome is recorded.
        ''' </summary>
        Public Overridable Property loyaltycard_welcome_sent() As Boolean
            Get
                Return _loyaltycard_welcome_sent
            End Get
            Set(value As Boolean)
                _loyaltycard_welcome_sent = value
            End Set
        End Property

        Public Overridable Property loyaltycard_welcome_sent_date() As System.Nullable(Of Date)
            Get
                Return _loyaltycard_welcome_sent_date
            End Get
            Set(value As System.Nullable(Of Date))
                _loyaltycard_welcome_sent_date = value
            End Set
        End Property

        Public Overridable Property brisavex_enable() As Boolean
            Get
                Return _brisavex_enable
            End Get
            Set(value As Boolean)
                _brisavex_enable = value
            End Set
        End Property

        Public Overridable Property brisavex_apikey() As String
            Get
                Return _brisavex_apikey
            End Get
            Set(value As String)
                _brisavex_apikey = value
            End Set
        End Property

        ''' <summary>
        ''' brisavex_pricelist and brisavex_pricelevel are plain Integers and save 0 when unset, even
        ''' while brisavex_enable is False.
        ''' </summary>
        Public Overridable Property brisavex_pricelist() As Integer
            Get
                Return _brisavex_pricelist
            End Get
            Set(value As Integer)
                _brisavex_pricelist = value
            End Set
        End Property

        Public Overridable Property brisavex_pricelevel() As Integer
            Get
                Return _brisavex_pricelevel
            End Get
            Set(value As Integer)
                _brisavex_pricelevel = value
            End Set
        End Property

        Public Overridable Property defaultwarehouseno() As System.Nullable(Of Integer)
            Get
                Return _defaultwarehouseno
            End Get
            Set(value As System.Nullable(Of Integer))
                _defaultwarehouseno = value
            End Set
        End Property

        Public Overridable Property order_required() As Boolean
            Get
                Return _order_required
            End Get
            Set(value As Boolean)
                _order_required = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any Integer. A value outside 1 to 31 is stored and saved unchanged.
        ''' </summary>
        Public Overridable Property birthday_day() As Integer
            Get
                Return _birthday_day
            End Get
            Set(value As Integer)
                _birthday_day = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts any Integer. A value outside 1 to 12 is stored and saved unchanged.
        ''' </summary>
        Public Overridable Property birthday_month() As Integer
            Get
                Return _birthday_month
            End Get
            Set(value As Integer)
                _birthday_month = value
            End Set
        End Property

        Public Overridable Property email_invoice_automatically() As Boolean
            Get
                Return _email_invoice_automatically
            End Get
            Set(value As Boolean)
                _email_invoice_automatically = value
            End Set
        End Property

        Public Overridable Property email_receipt_automatically() As Boolean
            Get
                Return _email_receipt_automatically
            End Get
            Set(value As Boolean)
                _email_receipt_automatically = value
            End Set
        End Property

        Public Overridable Property allocation_type() As String
            Get
                Return _allocation_type
            End Get
            Set(value As String)
                _allocation_type = value
            End Set
        End Property

        Public Overridable Property pricing_type() As String
            Get
                Return _pricing_type
            End Get
            Set(value As String)
                _pricing_type = value
            End Set
        End Property

        ''' <summary>
        ''' pricing_markup is a Decimal saved as given, independent of pricing_type. No combination
        ''' of the two is checked here.
        ''' </summary>
        Public Overridable Property pricing_markup() As Decimal
            Get
                Return _pricing_markup
            End Get
            Set(value As Decimal)
                _pricing_markup = value
            End Set
        End Property

        Public Overridable Property pricecontractno() As System.Nullable(Of Integer)
            Get
                Return _pricecontractno
            End Get
            Set(value As System.Nullable(Of Integer))
                _pricecontractno = value
            End Set
        End Property

        Public Overridable Property verification_password() As String
            Get
                Return _verification_password
            End Get
            Set(value As String)
                _verification_password = value
            End Set
        End Property

        Public Overridable Property webgroupno() As System.Nullable(Of Integer)
            Get
                Return _webgroupno
            End Get
            Set(value As System.Nullable(Of Integer))
                _webgroupno = value
            End Set
        End Property

        Public Overridable Property note() As String
            Get
                Return _note
            End Get
            Set(value As String)
                _note = value
            End Set
        End Property

#End Region

#End Region

#Region "Functions"

#Region "Private"

        ''' <summary>
        ''' Builds the column-name-to-value map used when the record is saved. It reads the private
        ''' fields, not the Overridable properties, so a derived class that overrides a getter does
        ''' not change what is saved. Every key is written on every call, so the map always holds
        ''' all 123 columns, including values that were never set.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' The capacity of 123 matches the number of keys written below, one per line from
            ' "custno" to "note". Filling the map therefore never causes a resize. When a key is
            ' added, raise this number with it. A stale number only costs one resize and does not
            ' change the result.
            Dim _dic As New Dictionary(Of String, Object)(123)

            ' Indexer assignment adds the key or replaces its value. A key written twice would not
            ' throw; it would keep only the later value. Each key must appear once. custno is a
            ' plain Integer, so a record whose number was never assigned saves 0 here, not
            ' Nothing.
            _dic("custno") = _custno
            _dic("aktief") = _aktief
            _dic("is_suspended") = _is_suspended
            _dic("has_account") = _has_account
            ' Nullable fields are boxed to Object on assignment. A Nullable with no value boxes to
            ' Nothing, so an unset areano reaches the map as Nothing. A set one arrives as a plain
            ' boxed Integer, not as a Nullable. The same holds for every Nullable(Of Integer) and
            ' Nullable(Of Date) field below.
            _dic("areano") = _areano
            _dic("branchno") = _branchno
            _dic("budget") = _budget
            _dic("cashclient") = _cashclient
            _dic("clerkno_empno") = _clerkno_empno
            ' The key is "clientofcompany", while the field is _clientofcompanyno. Keys name the
            ' saved columns and need not match field names. Changing a key changes which column
            ' receives the value.
            _dic("clientofcompany") = _clientofcompanyno
            _dic("companyno") = _companyno
            _dic("creditlimit") = _creditlimit
            _dic("currencyno") = _currencyno
            _dic("dateaccopen") = _dateaccopen
            _dic("datelastbuy") = _datelastbuy
            _dic("datelastpayment") = _datelastpayment
            _dic("datelastvisit") = _datelastvisit
            _dic("dbcode") = _dbcode
            ' discountno, forecastno, pricelevel and serverno are plain Integers, unlike the
            ' Nullable number fields. When never set they save 0, so after saving an unset value
            ' cannot be told from a real 0.
            _dic("discountno") = _discountno
            ' Decimal fields such as discountrate, creditlimit, budget and interest start at 0 and
            ' are saved as given. No rounding or scaling happens here.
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
            ' Saved under "language", not "languageno". Keep the key in line with the column, not
            ' with the field name.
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
            ' The key keeps the trailing underscore of password_. Dropping it would write to a
            ' different column name.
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
            ' Saved under "title", while the field is _titleno. The key is the column name.
            _dic("title") = _titleno
            _dic("username") = _username
            _dic("vatregistration") = _vatregistration
            _dic("workshopclient") = _workshopclient
            _dic("has_dtorder") = _has_dtorder
            _dic("scandtorder") = _scandtorder
            ' Saved under "edit_user", while the field is _edit_userno. It is Nullable, so it is
            ' saved as Nothing when unset.
            _dic("edit_user") = _edit_userno
            _dic("edit_date") = _edit_date
            _dic("identitynumber") = _identitynumber
            ' The four custom Integer slots save 0 when unset. The custom date slots save Nothing,
            ' the custom string slots Nothing, and the custom Boolean slots False.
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
            ' loyaltycard_points is a Decimal, so fractional points are kept as given. It saves 0
            ' when unset.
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
            ' Saved under "salestaxoverride", while the field is _salestaxoverrideno. The key is
            ' the column name.
            _dic("salestaxoverride") = _salestaxoverrideno
            _dic("order_required") = _order_required
            ' Birthday is kept as separate day and month Integers with no year. Both save 0 when
            ' unset. Nothing here checks that the pair forms a real date; for example, day 31 with
            ' month 2 is saved as given.
            _dic("birthday_day") = _birthday_day
            _dic("birthday_month") = _birthday_month
            _dic("email_invoice_automatically") = _email_invoice_automatically
            _dic("email_receipt_automatically") = _email_receipt_automatically
            _dic("allocation_type") = _allocation_type
            _dic("pricing_type") = _pricing_type
            _dic("pricing_markup") = _pricing_markup
            _dic("pricecontractno") = _pricecontractno
            _dic("verification_password") = _verification_password
            _dic("webgroupno") = _webgroupno
            _dic("note") = _note
            Return _dic
        End Function

#End Region

#End Region

    End Class
End Namespace
