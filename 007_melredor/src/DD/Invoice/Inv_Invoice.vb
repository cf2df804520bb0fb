' Maps one row of the INV_INVOICE table onto a serializable object. Private fields hold the column
' values. Each column property passes writes through PropertyModify, compares the result with the
' stored value, and calls PropertyHasChanged only when the value really differs. Decimal amounts
' are clamped to the bounds for precision 12 and scale 2 unless the data context is loading, and
' strings are cut to their column length. Nullable integer keys treat zero as no reference and can
' be checked against the database before they are accepted. Each such key is paired with an object
' field that caches the referenced record, filled lazily through the _ddx context, dropped
' whenever the key changes, and settable together with its key.
Imports melredor.Utils
Imports melredor.Quote
Imports melredor.Common
Imports melredor.GL
Imports melredor.Stock
Imports melredor.Invoice
Imports melredor.Customer
Imports melredor.Jobcard_
Imports melredor.Employee

Namespace DD.Invoice

    ''' <summary>
    ''' DD.Invoice
    ''' </summary>
    <Serializable, System.Runtime.Serialization.DataContract()> _
    Partial Public Class Inv_Invoice
        Inherits DDbase

        'CORE COLUMNS
        '#####################################################################################################
        Dim _invoiceno As Integer
        ''' <summary>
        ''' Payment amounts by tender type. Each of these, from cash to third-party finance, has a
        ''' property below that clamps it to the precision 12, scale 2 bounds before storing it.
        ''' </summary>
        Dim _amount_cash As Decimal
        Dim _amount_cheque As Decimal
        Dim _amount_creditcard As Decimal
        Dim _amount_debitcard As Decimal
        Dim _amount_directbank As Decimal
        Dim _amount_onaccount As Decimal
        Dim _amount_tendered As Decimal
        Dim _amount_voucher As Decimal
        Dim _amount_other As Decimal
        Dim _amount_3rdparty_finance As Decimal
        ''' <summary>
        ''' Key fields are declared as Nullable(Of Integer) beside an object field of the referenced
        ''' type that starts as Nothing. For Audit, Branch and Cust, the properties below keep each
        ''' pair in step and clear the object whenever its key changes.
        ''' </summary>
        Dim _auditno As Nullable(Of Integer)
        Dim _Audit As C_Audit_Trail = Nothing
        ''' <summary>
        ''' Holds at most 15 characters, because the bankbranchno setter truncates longer input.
        ''' </summary>
        Dim _bankbranchno As String
        Dim _branchno As Nullable(Of Integer)
        Dim _Branch As C_Branches = Nothing
        ''' <summary>
        ''' Clamped by its property to the same precision 12, scale 2 bounds as the payment amounts.
        ''' </summary>
        Dim _change As Decimal
        ''' <summary>
        ''' Holds at most 20 characters, because the chequeno setter truncates longer input.
        ''' </summary>
        Dim _chequeno As String
        Dim _custno As Nullable(Of Integer)
        ''' <summary>
        ''' Cache for the customer record. The Cust getter fills it through loadCust when __AutoLoad
        ''' is on, and the custno setter empties it whenever the key changes.
        ''' </summary>
        Dim _Cust As Dbmaster = Nothing
        Dim _customer_address As String
        Dim _customer_name As String
        Dim _customer_vatno As String
        Dim _customer_email As String
        Dim _discount_amount As Decimal
        Dim _discount_percent As Decimal
        Dim _due As Decimal
        Dim _editdate As Nullable(Of Date)
        Dim _invoiceamt As Decimal
        Dim _invoicedate As Nullable(Of Date)
        Dim _invoicetype As String
        Dim _jobcardno As Nullable(Of Integer)
        Dim _Jobcard As Jobcard = Nothing
        Dim _memo As String
        Dim _note As String
        Dim _orderno As String
        Dim _reference As String
        Dim _repno As Nullable(Of Integer)
        Dim _Rep As melredor.Employee.Employees = Nothing
        Dim _rep2no As Nullable(Of Integer)
        Dim _Rep2 As melredor.Employee.Employees = Nothing
        Dim _rounding As Decimal
        Dim _serverno As Integer
        Dim _taxtotal As Decimal
        Dim _Till As melredor.Invoice.Inv_Tillno = Nothing
        Dim _totalex As Decimal
        Dim _totalinc As Decimal
        Dim _transactiondate As Nullable(Of Date)
        Dim _Useredit As Employees = Nothing
        Dim _voucher_no As String
        Dim _deposit_paid As Decimal
        Dim _is_amount_not_on_account_depost As Boolean
        Dim _deposit_on_invoice As Decimal
        Dim _Recurinvoice As melredor.Invoice.Inv_Recur_Invoice = Nothing
        Dim _amount_loyalty_points As Decimal
        Dim _amount_loyalty_currency As Decimal
        Dim _Quote As melredor.Quote.Quote = Nothing
        Dim _Salesorder As Qu_Sales_Order = Nothing
        Dim _customer_delivery_address As String
        Dim _customer_code As String
        Dim _due_vat As Decimal
        Dim _total_discount_line As Decimal
        Dim _total_discount_amt As Decimal
        Dim _total_discount_perc As Decimal
        Dim _due_date As Nullable(Of Date)
        Dim _pay_date As Nullable(Of Date)
        Dim _is_paid As Boolean
        Dim _sent_email_date As Nullable(Of Date)
        Dim _directbank_bankglaccno As Nullable(Of Integer)
        Dim _Directbank_Bankglacc As Glaccount = Nothing
        Dim _taxsystemno As Nullable(Of Integer)
        Dim _Taxsystem As C_Tax_System = Nothing
        Dim _use_freehand_detail As Boolean
        Dim _freehand_detail_description As String
        Dim _sending_warehouseno As Nullable(Of Integer)
        Dim _Sending_Warehouse As Stock_Warehouse = Nothing
        Dim _projectno As Nullable(Of Integer)
        Dim _Project As C_Projects = Nothing
        Dim _copycount As Integer
        Dim _signature_image As Byte()
        Dim _signature_data As String
        Dim _currencyno As Nullable(Of Integer)
        Dim _Currency As C_Currency = Nothing
        Dim _currency_roe_default As Decimal
        Dim _inv_3rdparty_financeno As Nullable(Of Integer)
        Dim _Inv_3Rdparty_Finance As melredor.Invoice.Inv_3Rdparty_Finance = Nothing
        Dim _is_stock_collected As Boolean
        Dim _paidbyno As Nullable(Of Integer)
        Dim _Paidby As Dbmaster = Nothing
        Dim _customer_delivery_trackingno As String
        Dim _unique_id As String
        Dim _customer_number As String
        Dim _customer_billing_addressno As Nullable(Of Integer)
        Dim _Customer_Billing_Address As Dbmasteraddress = Nothing
        Dim _customer_delivery_addressno As Nullable(Of Integer)
        Dim _Customer_Delivery_Address_Object As Dbmasteraddress = Nothing

        ''' <summary>
        ''' The metadata properties carry IgnoreDataMember, so the table name, generic key and key
        ''' column name are not serialized with the column data.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "INV_INVOICE"
            End Get
        End Property

        ''' <summary>
        ''' Exposes invoiceno as the generic primary key. The setter converts the Object to Integer
        ''' implicitly, so a value that cannot convert raises InvalidCastException. It goes through
        ''' the invoiceno setter, so PropertyModify and change tracking still apply.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return Me.invoiceno
            End Get
            Set(value As Object)
                Me.invoiceno = value
            End Set
        End Property

        ''' <summary>
        ''' Key column name, the same string the invoiceno setter passes to PropertyModify and
        ''' PropertyHasChanged.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "invoiceno"
            End Get
        End Property

        'NICE ID TO STRING
        '#####################################################################################################
        Public ReadOnly Property invoiceno_NiceID() As String
            Get
                ' invoiceno is a plain Integer and never null, so this always returns digits, for
                ' example "0" when no number has been assigned. The NiceID properties on nullable
                ' keys return Nothing instead.
                Return invoiceno.ToString
            End Get
        End Property

        'BACKING FIELDS invoiceno
        '#####################################################################################################

        ''' <summary>
        ''' Invoiceno (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property invoiceno() As Integer
            Get
                Return Me._invoiceno
            End Get
            Set(ByVal Value As Integer)
                Dim changed As Boolean = False
                ' PropertyModify runs before the comparison, so the value it returns is what gets
                ' compared and stored. No range clamp applies to the key.
                Value = Me.PropertyModify("invoiceno", Value)
                '----------------------------------
                If Me._invoiceno <> Value Then changed = True
                ' PropertyHasChanged fires only when the stored number actually differs, so
                ' assigning the same invoiceno again leaves change tracking untouched.
                If changed Then
                    Me._invoiceno = Value
                    Me.PropertyHasChanged("invoiceno")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_cash
        '#####################################################################################################

        ''' <summary>
        ''' Amount_cash (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_cash() As Decimal
            Get
                Return Me._amount_cash
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' Out-of-range input is stored as the nearest bound rather than rejected. The
                ' clamp is skipped while the context is loading, so values read in are kept as
                ' they are. Testing _ddx Is Nothing first means a detached object is always
                ' clamped and never touches a missing context.
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                ' The modification hook runs after clamping, so it sees the clamped value, and
                ' whatever it returns is not clamped again.
                Value = Me.PropertyModify("amount_cash", Value)
                '----------------------------------
                If Me._amount_cash <> Value Then changed = True
                ' Decimal equality ignores trailing zeros, so assigning 5.00 over a stored 5.0
                ' counts as no change and raises no notification.
                If changed Then
                    Me._amount_cash = Value
                    Me.PropertyHasChanged("amount_cash")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_cheque
        '#####################################################################################################

        ''' <summary>
        ''' Amount_cheque (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_cheque() As Decimal
            Get
                Return Me._amount_cheque
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' Same upper clamp as amount_cash. An oversized cheque amount assigned outside
                ' loading is stored as the maximum for precision 12, scale 2.
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    ' Negative amounts are allowed down to the minimum bound, so this column can
                    ' hold a refund-style negative value without error.
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_cheque", Value)
                '----------------------------------
                If Me._amount_cheque <> Value Then changed = True
                If changed Then
                    Me._amount_cheque = Value
                    Me.PropertyHasChanged("amount_cheque")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_creditcard
        '#####################################################################################################

        ''' <summary>
        ''' Amount_creditcard (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_creditcard() As Decimal
            Get
                Return Me._amount_creditcard
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' The upper and lower tests are independent, but a clamped value cannot trip both,
                ' so at most one replacement happens.
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                ' If PropertyModify returns the value already stored, the property counts as
                ' unchanged even when the caller passed something different.
                Value = Me.PropertyModify("amount_creditcard", Value)
                '----------------------------------
                If Me._amount_creditcard <> Value Then changed = True
                If changed Then
                    Me._amount_creditcard = Value
                    Me.PropertyHasChanged("amount_creditcard")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_debitcard
        '#####################################################################################################

        ''' <summary>
        ''' Amount_debitcard (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_debitcard() As Decimal
            Get
                Return Me._amount_debitcard
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' While loading, a value beyond the bounds passes through unclamped, and later
                ' writes of that same value outside loading are clamped.
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_debitcard", Value)
                '----------------------------------
                If Me._amount_debitcard <> Value Then changed = True
                ' The field is written only after the comparison, so PropertyHasChanged always
                ' sees the new value already in place.
                If changed Then
                    Me._amount_debitcard = Value
                    Me.PropertyHasChanged("amount_debitcard")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_directbank
        '#####################################################################################################

        ''' <summary>
        ''' Amount_directbank (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_directbank() As Decimal
            Get
                Return Me._amount_directbank
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' Clamped with the same bounds as the other tender amounts; no column-specific
                    ' limit applies here.
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_directbank", Value)
                '----------------------------------
                If Me._amount_directbank <> Value Then changed = True
                ' An unchanged value leaves the field and change tracking exactly as they were.
                If changed Then
                    Me._amount_directbank = Value
                    Me.PropertyHasChanged("amount_directbank")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_onaccount
        '#####################################################################################################

        ''' <summary>
        ''' Amount_onaccount (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_onaccount() As Decimal
            Get
                Return Me._amount_onaccount
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' The clamp depends only on the loading flag and the fixed bounds, not on any
                    ' other amount on the invoice.
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_onaccount", Value)
                '----------------------------------
                If Me._amount_onaccount <> Value Then changed = True
                If changed Then
                    Me._amount_onaccount = Value
                    Me.PropertyHasChanged("amount_onaccount")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_tendered
        '#####################################################################################################

        ''' <summary>
        ''' Amount_tendered (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_tendered() As Decimal
            Get
                Return Me._amount_tendered
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' The tendered amount is clamped like the individual payment amounts; no relation
                ' to their sum is enforced here.
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_tendered", Value)
                '----------------------------------
                If Me._amount_tendered <> Value Then changed = True
                If changed Then
                    Me._amount_tendered = Value
                    Me.PropertyHasChanged("amount_tendered")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_voucher
        '#####################################################################################################

        ''' <summary>
        ''' Amount_voucher (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_voucher() As Decimal
            Get
                Return Me._amount_voucher
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' Same clamp applies to voucher amounts, independent of voucher_no.
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_voucher", Value)
                '----------------------------------
                If Me._amount_voucher <> Value Then changed = True
                If changed Then
                    Me._amount_voucher = Value
                    Me.PropertyHasChanged("amount_voucher")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_other
        '#####################################################################################################

        ''' <summary>
        ''' Amount_other (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_other() As Decimal
            Get
                Return Me._amount_other
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' Same precision 12, scale 2 clamp as the named tender types.
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_other", Value)
                '----------------------------------
                If Me._amount_other <> Value Then changed = True
                If changed Then
                    Me._amount_other = Value
                    Me.PropertyHasChanged("amount_other")
                End If
            End Set
        End Property

        'BACKING FIELDS amount_3rdparty_finance
        '#####################################################################################################

        ''' <summary>
        ''' Amount_3rdparty_finance (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_3rdparty_finance() As Decimal
            Get
                Return Me._amount_3rdparty_finance
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' The third-party finance amount is clamped on its own. Nothing here ties it
                    ' to inv_3rdparty_financeno.
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("amount_3rdparty_finance", Value)
                '----------------------------------
                If Me._amount_3rdparty_finance <> Value Then changed = True
                If changed Then
                    Me._amount_3rdparty_finance = Value
                    Me.PropertyHasChanged("amount_3rdparty_finance")
                End If
            End Set
        End Property

        'BACKING FIELDS auditno
        '#####################################################################################################

        ''' <summary>
        ''' Auditno (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property auditno() As Nullable(Of Integer)
            Get
                Return Me._auditno
            End Get
            Set(ByVal Value As Nullable(Of Integer))
                ' Zero means no reference, so assigning 0 stores Nothing. A null input makes the
                ' comparison yield Nothing, which If treats as False, so null passes through
                ' unchanged.
                If Value = 0 Then Value = Nothing
                Dim changed As Boolean = False
                Value = Me.PropertyModify("auditno", Value)
                '----------------------------------
                If Value Is Nothing Then
                    If Me._auditno IsNot Nothing Then changed = True
                Else
                    ' Nullable Equals compares values, so assigning 7 over a stored 7 is no
                    ' change, while a non-null input over a stored null counts as a change.
                    If Not Value.Equals(Me._auditno) Then changed = True
                End If
                If changed Then
                    ' The existence check runs only with a context, a non-null key, the context
                    ' not loading and __checkForeignExists set. On failure
                    ' DatabaseNotFoundException is thrown before any field is written, so the old
                    ' key and cached Audit stay.
                    If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Audit_Trail)(Value) Then Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                    ' Drop the cached record so the Audit getter fetches the one for the new key
                    ' instead of returning a stale object.
                    Me._Audit = Nothing
                    Me._auditno = Value
                    Me.PropertyHasChanged("auditno")
                End If
            End Set
        End Property

        'OBJECT FIELD Audit
        '#####################################################################################################
        ''' <summary>
        ''' Audit (OBJECT)
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore(), System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Audit() As C_Audit_Trail
            Get
                ' With no key there is no record, and no load is attempted.
                If Not Me._auditno.HasValue Then Return Nothing
                If Me._Audit Is Nothing Then
                    ' With __AutoLoad on, loadAudit can still leave _Audit empty when no context
                    ' is set, so this getter may return Nothing even though auditno has a value.
                    ' With it off, callers must call loadAudit first.
                    If Me.__AutoLoad Then
                        Me.loadAudit(False, False)
                    Else
                        Throw New System.Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                    End If
                End If
                Return Me._Audit
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing, not an empty string, when there is no audit key.
        ''' </summary>
        Public ReadOnly Property auditno_NiceID() As String
            Get
                If Not auditno.HasValue Then Return Nothing
                Return auditno.ToString
            End Get
        End Property

        'OBJECT LOAD FUNCTIONS FOR Audit
        '#####################################################################################################
        Public Function isloadedAudit() As Boolean
            ' Reports only whether an object is cached, not whether it matches the current
            ' auditno.
            If Me._Audit Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Clears only the cached object and keeps auditno, so the next Audit access loads the
        ''' record again or throws if __AutoLoad is off.
        ''' </summary>
        Public Sub unloadAudit()
            Me._Audit = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fresh fetch even when the cached object matches. cached chooses the
        ''' context's LoadCached over Load.
        ''' </summary>
        Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim mContext = _ddx
            ' Without a context, autoload mode returns quietly so the getter yields Nothing.
            ' Explicit callers get an exception instead.
            If mContext Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadAudit")
                End If
            End If

            ' A null key also clears any cached object, so the object cannot outlive its key.
            If Not Me._auditno.HasValue Then
                Me._Audit = Nothing
                Exit Sub
            End If
            If Me._Audit IsNot Nothing Then
                ' The fetch is skipped only when reload is off and the cached record's primary key
                ' equals auditno. A mismatch, such as an object set for a different key, is
                ' fetched again.
                If reload = False AndAlso Me._Audit IsNot Nothing AndAlso ((DirectCast(Me._Audit, Global.melredor.Common.C_Audit_Trail)).__primarykey = Me._auditno) Then
                    Exit Sub
                End If
            End If
            If cached Then
                Me._Audit = mContext.LoadCached(Of C_Audit_Trail)(Me._auditno)
            Else
                Me._Audit = mContext.Load(Of C_Audit_Trail)(Me._auditno)
            End If
            Exit Sub
        End Sub

        ''' <summary>
        ''' Sets the object and key together, bypassing PropertyModify and the existence check. With
        ''' nothing cached and auditno null, a record with key 12 stores 12 and raises a change. A
        ''' different instance with the stored key swaps the object silently. Passing Nothing clears
        ''' the key and always raises a change, even if it was already null.
        ''' </summary>
        Public Sub setAudit(ByVal ob As C_Audit_Trail)
            Dim changed As Boolean
            ' Me.Audit is read only when already loaded, so this comparison never triggers a load.
            If Me.isloadedAudit Then
                If Not Me.Audit Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            Me._Audit = ob
            If ob Is Nothing Then
                Me._auditno = Nothing
            ElseIf Me._auditno Is Nothing Then
                ' The key comes from the object's __primarykey, converted with Convert.ToInt32.
                Me._auditno = Convert.ToInt32((DirectCast(ob, Global.melredor.Common.C_Audit_Trail)).__primarykey)
                changed = True
            ElseIf Me._auditno = (DirectCast(ob, Global.melredor.Common.C_Audit_Trail)).__primarykey Then
                changed = False
            Else
                Me._auditno = Convert.ToInt32((DirectCast(ob, Global.melredor.Common.C_Audit_Trail)).__primarykey)
                changed = True
            End If
            If changed Then
                Me.PropertyHasChanged("auditno")
            End If
        End Sub


        'BACKING FIELDS bankbranchno
        '#####################################################################################################

        ''' <summary>
        ''' Bankbranchno (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property bankbranchno() As String
            Get
                Return Me._bankbranchno
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                ' Truncation to 15 characters also marks the property as changed, so
                ' PropertyHasChanged fires even when the shortened value equals the stored one.
                If Value IsNot Nothing AndAlso Value.Length > 15 Then Value = Value.Substring(0, 15) : changed = True
                Value = Me.PropertyModify("bankbranchno", Value)
                '----------------------------------
                If Value Is Nothing Then
                    If Me._bankbranchno IsNot Nothing Then changed = True
                Else
                    ' String Equals is ordinal and case-sensitive, so replacing "ab" with "AB"
                    ' counts as a change.
                    If Not Value.Equals(Me._bankbranchno) Then changed = True
                End If
                If changed Then
                    Me._bankbranchno = Value
                    Me.PropertyHasChanged("bankbranchno")
                End If
            End Set
        End Property

        'BACKING FIELDS branchno
        '#####################################################################################################

        ''' <summary>
        ''' Branchno (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property branchno() As Nullable(Of Integer)
            Get
                Return Me._branchno
            End Get
            Set(ByVal Value As Nullable(Of Integer))
                ' For example, branchno = 0 stores Nothing, and the Branch getter then returns
                ' Nothing without any load.
                If Value = 0 Then Value = Nothing
                Dim changed As Boolean = False
                Value = Me.PropertyModify("branchno", Value)
                '----------------------------------
                If Value Is Nothing Then
                    If Me._branchno IsNot Nothing Then changed = True
                Else
                    If Not Value.Equals(Me._branchno) Then changed = True
                End If
                If changed Then
                    ' The message names the table and the rejected key, for example "C_BRANCHES #5
                    ' Does Not Exist In Database [Inv_Invoice]" for key 5.
                    If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Branches)(Value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                    ' Clearing here is what makes a later Branch access load the branch for the
                    ' new key.
                    Me._Branch = Nothing
                    Me._branchno = Value
                    Me.PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        'OBJECT FIELD Branch
        '#####################################################################################################
        ''' <summary>
        ''' Branch (OBJECT)
        ''' </summary>
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Branch() As C_Branches
            Get
                ' A null branchno short-circuits before the autoload check, so it never throws
                ' even with __AutoLoad off.
                If Not Me._branchno.HasValue Then Return Nothing
                If Me._Branch Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadBranch(False, False)
                    Else
                        Throw New System.Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return Me._Branch
            End Get
        End Property

        ''' <summary>
        ''' Reads through the branchno property, so it reflects whatever value PropertyModify let
        ''' through.
        ''' </summary>
        Public ReadOnly Property branchno_NiceID() As String
            Get
                If Not branchno.HasValue Then Return Nothing
                Return branchno.ToString
            End Get
        End Property

        'OBJECT LOAD FUNCTIONS FOR Branch
        '#####################################################################################################
        Public Function isloadedBranch() As Boolean
            If Me._Branch Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadBranch()
            Me._Branch = Nothing
        End Sub

        ''' <summary>
        ''' Same contract as loadAudit. Call it with cached True to use the context's LoadCached
        ''' path when branch data can be shared.
        ''' </summary>
        Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim mContext = _ddx
            If mContext Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadBranch")
                End If
            End If

            If Not Me._branchno.HasValue Then
                Me._Branch = Nothing
                Exit Sub
            End If
            If Me._Branch IsNot Nothing Then
                ' The cached branch is kept only if its own key still equals branchno, which
                ' guards against an object assigned through setBranch for another key.
                If reload = False AndAlso Me._Branch IsNot Nothing AndAlso ((DirectCast(Me._Branch, Global.melredor.Common.C_Branches)).__primarykey = Me._branchno) Then
                    Exit Sub
                End If
            End If
            If cached Then
                Me._Branch = mContext.LoadCached(Of C_Branches)(Me._branchno)
            Else
                Me._Branch = mContext.Load(Of C_Branches)(Me._branchno)
            End If
            Exit Sub
        End Sub

        ''' <summary>
        ''' Like setAudit, this writes _branchno directly, so a branch whose key is not in the
        ''' database is accepted without the DatabaseNotFoundException check.
        ''' </summary>
        Public Sub setBranch(ByVal ob As C_Branches)
            Dim changed As Boolean
            If Me.isloadedBranch Then
                If Not Me.Branch Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            ' The object is assigned before the keys are reconciled, so the new instance replaces
            ' the cached one even when no change is reported.
            Me._Branch = ob
            If ob Is Nothing Then
                Me._branchno = Nothing
            ElseIf Me._branchno Is Nothing Then
                Me._branchno = Convert.ToInt32((DirectCast(ob, Global.melredor.Common.C_Branches)).__primarykey)
                changed = True
            ElseIf Me._branchno = (DirectCast(ob, Global.melredor.Common.C_Branches)).__primarykey Then
                changed = False
            Else
                Me._branchno = Convert.ToInt32((DirectCast(ob, Global.melredor.Common.C_Branches)).__primarykey)
                changed = True
            End If
            If changed Then
                Me.PropertyHasChanged("branchno")
            End If
        End Sub


        'BACKING FIELDS change
        '#####################################################################################################

        ''' <summary>
        ''' Change (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property change() As Decimal
            Get
                Return Me._change
            End Get
            Set(ByVal Value As Decimal)
                Dim changed As Boolean = False
                ' Change returned to the customer is clamped with the same precision 12, scale 2
                ' bounds as the amounts. It is not computed from tendered and due here.
                If Value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MaxValuePrecisionScale(12, 2)
                End If
                If Value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not Me._ddx._loading Then Value = Main.MinValuePrecisionScale(12, 2)
                End If
                Value = Me.PropertyModify("change", Value)
                '----------------------------------
                If Me._change <> Value Then changed = True
                If changed Then
                    Me._change = Value
                    Me.PropertyHasChanged("change")
                End If
            End Set
        End Property

        'BACKING FIELDS chequeno
        '#####################################################################################################

        ''' <summary>
        ''' Chequeno (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property chequeno() As String
            Get
                Return Me._chequeno
            End Get
            Set(ByVal Value As String)
                Dim changed As Boolean = False
                ' Truncation to 20 characters marks the property as changed. For example, a
                ' 25-character number is stored as its first 20 characters and always raises a
                ' notification.
                If Value IsNot Nothing AndAlso Value.Length > 20 Then Value = Value.Substring(0, 20) : changed = True
                Value = Me.PropertyModify("chequeno", Value)
                '----------------------------------
                If Value Is Nothing Then
                    If Me._chequeno IsNot Nothing Then changed = True
                Else
                    ' The comparison uses the truncated and modified value, so the stored string
                    ' is never longer than 20 characters unless PropertyModify lengthens it.
                    If Not Value.Equals(Me._chequeno) Then changed = True
                End If
                If changed Then
                    Me._chequeno = Value
                    Me.PropertyHasChanged("chequeno")
                End If
            End Set
        End Property

        'BACKING FIELDS custno
        '#####################################################################################################

        ''' <summary>
        ''' Custno (COLUMN)
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property custno() As Nullable(Of Integer)
            Get
                Return Me._custno
            End Get
            Set(ByVal Value As Nullable(Of Integer))
                ' Zero becomes Nothing here as well, so custno 0 means the invoice has no customer
                ' reference.
                If Value = 0 Then Value = Nothing
                Dim changed As Boolean = False
                Value = Me.PropertyModify("custno", Value)
                '----------------------------------
                If Value Is Nothing Then
                    If Me._custno IsNot Nothing Then changed = True
                Else
                    If Not Value.Equals(Me._custno) Then changed = True
                End If
                If changed Then
                    ' Customer keys are checked against DBMASTER under the same conditions as the
                    ' other keys. A failed check leaves custno and any cached Cust untouched.
                    If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Dbmaster)(Value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                    ' The stale customer object is discarded so Cust reflects the new key on its
                    ' next access.
                    Me._Cust = Nothing
                    Me._custno = Value
                    Me.PropertyHasChanged("custno")
                End If
            End Set
        End Property

        'OBJECT FIELD Cust
        '#####################################################################################################
        ''' <summary>
        ''' Cust (OBJECT)
        ''' </summary>
        <System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Cust() As Dbmaster
            Get
                ' No customer key returns Nothing immediately, regardless of __AutoLoad.
                If Not Me._custno.HasValue Then Return Nothing
                If Me._Cust Is Nothing Then
                    ' Autoload fetches through loadCust with reload and cached both False. Without
                    ' __AutoLoad, loadCust must be called first or the access throws.
                    If Me.__AutoLoad Then
                        Me.loadCust(False, False)
                    Else
                        Throw New System.Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                    End If
                End If
                Return Me._Cust
            End Get
        End Property

        Public ReadOnly Property custno_NiceID() As String
            Get
                ' Returns Nothing rather than an empty string when there is no customer key.
                If Not custno.HasValue Then Return Nothing
                Return custno.ToString
            End Get
        End Property

    End Class

End Namespace
