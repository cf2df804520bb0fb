' Holds part of a job card's persisted state: plain column values plus nullable integer keys that
' point to a third-party finance record, a paying customer master record, billing and delivery
' addresses and a second employee. Each key has a matching object property that is filled lazily
' through a load method from the data context held in _ddx, and key and cached object are kept in
' step: assigning paidbyno, an address key or rep2no discards the cached object, while each set
' method rewrites the key from the object it is given. Column setters pass the value through
' PropertyModify before comparing it, and they report real changes through PropertyHasChanged.
' Only keys and column values are marked for serialization; the linked objects are excluded from
' data contract and JSON output.
Imports System.Runtime.Serialization
Imports melredor.DD.Customer
Imports melredor.DD.Employee
Imports melredor.DD.Invoice

Namespace DD.Jobcard_
    Partial Public Class Jobcard
        Inherits DDbase

        ''' <summary>
        ''' Lazy accessor for the finance record named by _inv_3rdparty_financeno. With no key it
        ''' returns Nothing without touching the context. When no object is cached, __AutoLoad
        ''' decides between loading it now (a direct database read, no forced reload) and throwing,
        ''' so code running without auto-load must call loadInv_3Rdparty_Finance first. Under
        ''' auto-load with no context set, the load returns quietly and this still yields Nothing.
        ''' </summary>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Inv_3Rdparty_Finance As melredor.Invoice.Inv_3Rdparty_Finance
            Get
                If Not _inv_3rdparty_financeno.HasValue Then
                    Return Nothing
                End If
                ' The getter does not compare a cached object's key with the current key; only
                ' loadInv_3Rdparty_Finance makes that check.
                If _Inv_3Rdparty_Finance Is Nothing Then
                    If __AutoLoad Then
                        loadInv_3Rdparty_Finance(False, False)
                    Else
                        Throw New Exception("Attempted to access Inv_3Rdparty_Finance before calling loadInv_3Rdparty_Finance [INV_3RDPARTY_FINANCE]")
                    End If
                End If
                Return _Inv_3Rdparty_Finance
            End Get
        End Property

        ''' <summary>
        ''' Display text of the key, read through the overridable property rather than the field:
        ''' Nothing when unset, otherwise the integer's ToString, so a key of 42 gives "42".
        ''' </summary>
        Public ReadOnly Property inv_3rdparty_financeno_NiceID As String
            Get
                If Not inv_3rdparty_financeno.HasValue Then
                    Return Nothing
                End If
                Return inv_3rdparty_financeno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether an object is cached, not whether it still matches the key.
        ''' </summary>
        Public Function isloadedInv_3Rdparty_Finance() As Boolean
            If _Inv_3Rdparty_Finance Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Drops the cached object but keeps the key, so the next access reloads it under auto-load
        ''' or throws without it.
        ''' </summary>
        Public Sub unloadInv_3Rdparty_Finance()
            _Inv_3Rdparty_Finance = Nothing
        End Sub

        ''' <summary>
        ''' Fills the cached finance object from the data context; reload forces a fresh read even
        ''' when an object is held, and cached selects the context's LoadCached call instead of
        ''' Load.
        ''' </summary>
        Public Sub loadInv_3Rdparty_Finance(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dc As MelreDorContext = _ddx
            ' Without a context, auto-load mode returns silently so the getter can yield Nothing,
            ' while an explicit load call fails with an exception.
            If dc Is Nothing Then
                If __AutoLoad Then
                    Return
                End If
                Throw New Exception("_ddx DataContext not set - loadInv_3Rdparty_Finance")
            End If
            ' A missing key clears the cache even if an object was held, so object and key never
            ' disagree after this call.
            If Not _inv_3rdparty_financeno.HasValue Then
                _Inv_3Rdparty_Finance = Nothing
            ElseIf _Inv_3Rdparty_Finance Is Nothing OrElse reload OrElse (_Inv_3Rdparty_Finance IsNot Nothing AndAlso DirectCast(_Inv_3Rdparty_Finance, melredor.DD.Invoice.Inv_3Rdparty_Finance).__primarykey <> _inv_3rdparty_financeno) Then
                If cached Then
                    _Inv_3Rdparty_Finance = dc.LoadCached(Of melredor.Invoice.Inv_3Rdparty_Finance)(_inv_3rdparty_financeno)
                Else
                    _Inv_3Rdparty_Finance = dc.Load(Of melredor.Invoice.Inv_3Rdparty_Finance)(_inv_3rdparty_financeno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links an object directly and derives the key from its __primarykey, bypassing the key
        ''' property's zero rule, PropertyModify and existence check. The change flag starts from
        ''' reference identity with the cached object, and anything counts as a change when nothing
        ''' is cached, but for a non-null object the key comparison below decides. Example: key 5
        ''' with nothing cached, linking the record with key 5 caches it with no notification;
        ''' linking key 7 sets the key to 7 and raises PropertyHasChanged.
        ''' </summary>
        Public Sub setInv_3Rdparty_Finance(ob As melredor.Invoice.Inv_3Rdparty_Finance)
            Dim changed As Boolean
            If isloadedInv_3Rdparty_Finance() Then
                If Inv_3Rdparty_Finance IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Inv_3Rdparty_Finance = ob
            ' Clearing keeps the flag from the reference check, so passing Nothing when nothing
            ' was cached still reports a change, even if the key was already empty.
            If ob Is Nothing Then
                _inv_3rdparty_financeno = Nothing
            ElseIf _inv_3rdparty_financeno.HasValue AndAlso _inv_3rdparty_financeno = DirectCast(ob, melredor.DD.Invoice.Inv_3Rdparty_Finance).__primarykey Then
                changed = False
            Else
                ' Convert.ToInt32 narrows __primarykey to fit the nullable integer key field.
                _inv_3rdparty_financeno = Convert.ToInt32(DirectCast(ob, melredor.DD.Invoice.Inv_3Rdparty_Finance).__primarykey)
                changed = True
            End If
            If changed Then
                ' The notification carries the key's name, not the object property's, so listeners
                ' see links as key changes.
                PropertyHasChanged("inv_3rdparty_financeno")
            End If
        End Sub

        ''' <summary>
        ''' Stores the signature as raw bytes. Unlike the other setters there is no comparison: each
        ''' assignment, even of the same array or of Nothing again, stores the value and raises
        ''' PropertyHasChanged.
        ''' </summary>
        <DataMember>
        Public Overridable Property signature_image As Byte()
            Get
                Return _signature_image
            End Get
            Set(value As Byte())
                Dim changed As Boolean = False
                value = PropertyModify("signature_image", value)
                changed = True
                If changed Then
                    _signature_image = value
                    PropertyHasChanged("signature_image")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing replacing Nothing is no change; otherwise String.Equals compares ordinally and
        ''' case-sensitively, so altering only letter case still counts as a change and is stored.
        ''' </summary>
        <DataMember>
        Public Overridable Property signature_data As String
            Get
                Return _signature_data
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                value = PropertyModify("signature_data", value)
                If value Is Nothing Then
                    If _signature_data IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_signature_data) Then
                    changed = True
                End If
                If changed Then
                    _signature_data = value
                    PropertyHasChanged("signature_data")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The comparison uses the value returned by PropertyModify, not the caller's value, so
        ''' notification depends on what PropertyModify hands back.
        ''' </summary>
        <DataMember>
        Public Overridable Property can_be_fulfilled As Boolean
            Get
                Return _can_be_fulfilled
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("can_be_fulfilled", value)
                If _can_be_fulfilled <> value Then
                    changed = True
                End If
                If changed Then
                    _can_be_fulfilled = value
                    PropertyHasChanged("can_be_fulfilled")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Key to the paying customer master record. Zero is treated as no link and becomes Nothing
        ''' before PropertyModify; an incoming Nothing stays Nothing because comparing Nothing with
        ''' 0 yields Nothing, which If treats as false.
        ''' </summary>
        <DataMember>
        Public Overridable Property paidbyno As System.Nullable(Of System.Int32)
            Get
                Return _paidbyno
            End Get
            Set(value As System.Nullable(Of System.Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim changed As Boolean = False
                value = PropertyModify("paidbyno", value)
                If Not value.HasValue Then
                    If _paidbyno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_paidbyno) Then
                    changed = True
                End If
                If changed Then
                    ' The existence check runs only with a context attached, a key being set, the
                    ' context not loading and __checkForeignExists on, so rows read from the
                    ' database are not re-verified. A missing record throws
                    ' DatabaseNotFoundException before any field changes.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Jobcard]", value))
                    End If
                    ' Dropping the cached customer keeps object and key from disagreeing; the next
                    ' Paidby access loads the record for the new key.
                    _Paidby = Nothing
                    _paidbyno = value
                    PropertyHasChanged("paidbyno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy customer accessor keyed by _paidbyno, following the finance accessor's rules:
        ''' Nothing without a key, then auto-load or throw when nothing is cached.
        ''' </summary>
        <IgnoreDataMember>
        <System.ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Paidby As melredor.Customer.Dbmaster
            Get
                If Not _paidbyno.HasValue Then
                    Return Nothing
                End If
                If _Paidby Is Nothing Then
                    If __AutoLoad Then
                        loadPaidby(False, False)
                    Else
                        Throw New Exception("Attempted to access Paidby before calling loadPaidby [DBMASTER]")
                    End If
                End If
                Return _Paidby
            End Get
        End Property

        ''' <summary>
        ''' Display text of paidbyno, Nothing when unset.
        ''' </summary>
        Public ReadOnly Property paidbyno_NiceID As String
            Get
                If Not paidbyno.HasValue Then
                    Return Nothing
                End If
                Return paidbyno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True once a customer object is held, whatever key it carries.
        ''' </summary>
        Public Function isloadedPaidby() As Boolean
            If _Paidby Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Forgets the customer object while keeping _paidbyno, forcing a reload on next access.
        ''' </summary>
        Public Sub unloadPaidby()
            _Paidby = Nothing
        End Sub

        ''' <summary>
        ''' Same reload rule as the finance record: read again when nothing is cached, reload is
        ''' set, or the cached customer's __primarykey differs from _paidbyno; with no key the cache
        ''' is cleared.
        ''' </summary>
        Public Sub loadPaidby(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dc As MelreDorContext = _ddx
            If dc Is Nothing Then
                If __AutoLoad Then
                    Return
                End If
                Throw New Exception("_ddx DataContext not set - loadPaidby")
            End If
            If Not _paidbyno.HasValue Then
                _Paidby = Nothing
            ElseIf _Paidby Is Nothing OrElse reload OrElse (_Paidby IsNot Nothing AndAlso DirectCast(_Paidby, melredor.DD.Customer.Dbmaster).__primarykey <> _paidbyno) Then
                If cached Then
                    _Paidby = dc.LoadCached(Of melredor.Customer.Dbmaster)(_paidbyno)
                Else
                    _Paidby = dc.Load(Of melredor.Customer.Dbmaster)(_paidbyno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links a customer and rewrites _paidbyno without the paidbyno setter, so neither the
        ''' existence check nor PropertyModify runs; change detection is identity first, then key
        ''' equality.
        ''' </summary>
        Public Sub setPaidby(ob As melredor.Customer.Dbmaster)
            Dim changed As Boolean
            If isloadedPaidby() Then
                If Paidby IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Paidby = ob
            If ob Is Nothing Then
                _paidbyno = Nothing
            ElseIf _paidbyno.HasValue AndAlso _paidbyno = DirectCast(ob, melredor.DD.Customer.Dbmaster).__primarykey Then
                changed = False
            Else
                _paidbyno = Convert.ToInt32(DirectCast(ob, melredor.DD.Customer.Dbmaster).__primarykey)
                changed = True
            End If
            If changed Then
                PropertyHasChanged("paidbyno")
            End If
        End Sub

        ''' <summary>
        ''' Nullable Equals compares presence and value, so assigning the same date and time again
        ''' is no change, while the same date with a different time of day is one.
        ''' </summary>
        <DataMember>
        Public Overridable Property due_date As System.Nullable(Of System.DateTime)
            Get
                Return _due_date
            End Get
            Set(value As System.Nullable(Of System.DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("due_date", value)
                If Not value.HasValue Then
                    If _due_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_due_date) Then
                    changed = True
                End If
                If changed Then
                    _due_date = value
                    PropertyHasChanged("due_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plain flag with the same compare-after-PropertyModify rule as can_be_fulfilled.
        ''' </summary>
        <DataMember>
        Public Overridable Property allow_belowminstgroupmarkup As Boolean
            Get
                Return _allow_belowminstgroupmarkup
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("allow_belowminstgroupmarkup", value)
                If _allow_belowminstgroupmarkup <> value Then
                    changed = True
                End If
                If changed Then
                    _allow_belowminstgroupmarkup = value
                    PropertyHasChanged("allow_belowminstgroupmarkup")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Billing address key following the paidbyno rules: zero means no address, the record is
        ''' checked against the address table outside loading, and a change discards the cached
        ''' billing address.
        ''' </summary>
        <DataMember>
        Public Overridable Property customer_billing_addressno As System.Nullable(Of System.Int32)
            Get
                Return _customer_billing_addressno
            End Get
            Set(value As System.Nullable(Of System.Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim changed As Boolean = False
                value = PropertyModify("customer_billing_addressno", value)
                If Not value.HasValue Then
                    If _customer_billing_addressno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customer_billing_addressno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmasteraddress)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Jobcard]", value))
                    End If
                    _Customer_Billing_Address = Nothing
                    _customer_billing_addressno = value
                    PropertyHasChanged("customer_billing_addressno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy billing address accessor: Nothing without a key, auto-load or throw when nothing is
        ''' cached.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Customer_Billing_Address As melredor.Customer.Dbmasteraddress
            Get
                If Not _customer_billing_addressno.HasValue Then
                    Return Nothing
                End If
                If _Customer_Billing_Address Is Nothing Then
                    If __AutoLoad Then
                        loadCustomer_Billing_Address(False, False)
                    Else
                        Throw New Exception("Attempted to access Customer_Billing_Address before calling loadCustomer_Billing_Address [DBMASTERADDRESS]")
                    End If
                End If
                Return _Customer_Billing_Address
            End Get
        End Property

        ''' <summary>
        ''' Display text of the billing address key, Nothing when unset.
        ''' </summary>
        Public ReadOnly Property customer_billing_addressno_NiceID As String
            Get
                If Not customer_billing_addressno.HasValue Then
                    Return Nothing
                End If
                Return customer_billing_addressno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True once a billing address object is held.
        ''' </summary>
        Public Function isloadedCustomer_Billing_Address() As Boolean
            If _Customer_Billing_Address Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Forgets the billing address object but keeps its key.
        ''' </summary>
        Public Sub unloadCustomer_Billing_Address()
            _Customer_Billing_Address = Nothing
        End Sub

        ''' <summary>
        ''' Loads the billing address when nothing is cached, reload is set, or the held address's
        ''' __primarykey no longer equals the key.
        ''' </summary>
        Public Sub loadCustomer_Billing_Address(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dc As MelreDorContext = _ddx
            If dc Is Nothing Then
                If __AutoLoad Then
                    Return
                End If
                Throw New Exception("_ddx DataContext not set - loadCustomer_Billing_Address")
            End If
            If Not _customer_billing_addressno.HasValue Then
                _Customer_Billing_Address = Nothing
            ElseIf _Customer_Billing_Address Is Nothing OrElse reload OrElse (_Customer_Billing_Address IsNot Nothing AndAlso DirectCast(_Customer_Billing_Address, melredor.DD.Customer.Dbmasteraddress).__primarykey <> _customer_billing_addressno) Then
                If cached Then
                    _Customer_Billing_Address = dc.LoadCached(Of melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
                Else
                    _Customer_Billing_Address = dc.Load(Of melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links a billing address and derives its key, skipping the key setter's checks; linking
        ''' an address whose key already matches raises no notification.
        ''' </summary>
        Public Sub setCustomer_Billing_Address(ob As melredor.Customer.Dbmasteraddress)
            Dim changed As Boolean
            If isloadedCustomer_Billing_Address() Then
                If Customer_Billing_Address IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Customer_Billing_Address = ob
            If ob Is Nothing Then
                _customer_billing_addressno = Nothing
            ElseIf _customer_billing_addressno.HasValue AndAlso _customer_billing_addressno = DirectCast(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey Then
                changed = False
            Else
                _customer_billing_addressno = Convert.ToInt32(DirectCast(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey)
                changed = True
            End If
            If changed Then
                PropertyHasChanged("customer_billing_addressno")
            End If
        End Sub

        ''' <summary>
        ''' Points into the same address table as the billing key, so both keys may name one record;
        ''' each has its own cache field, and loading one never fills the other.
        ''' </summary>
        <DataMember>
        Public Overridable Property customer_delivery_addressno As System.Nullable(Of System.Int32)
            Get
                Return _customer_delivery_addressno
            End Get
            Set(value As System.Nullable(Of System.Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim changed As Boolean = False
                value = PropertyModify("customer_delivery_addressno", value)
                If Not value.HasValue Then
                    If _customer_delivery_addressno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customer_delivery_addressno) Then
                    changed = True
                End If
                If changed Then
                    ' Same guard as the billing key: verification against the address table is
                    ' skipped while the context is loading or when __checkForeignExists is off.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmasteraddress)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Jobcard]", value))
                    End If
                    _Customer_Delivery_Address_Object = Nothing
                    _customer_delivery_addressno = value
                    PropertyHasChanged("customer_delivery_addressno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy delivery address accessor keyed by _customer_delivery_addressno, with the same
        ''' Nothing, auto-load and throw rules.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Customer_Delivery_Address_Object As melredor.Customer.Dbmasteraddress
            Get
                If Not _customer_delivery_addressno.HasValue Then
                    Return Nothing
                End If
                If _Customer_Delivery_Address_Object Is Nothing Then
                    If __AutoLoad Then
                        loadCustomer_Delivery_Address_Object(False, False)
                    Else
                        Throw New Exception("Attempted to access Customer_Delivery_Address_Object before calling loadCustomer_Delivery_Address_Object [DBMASTERADDRESS]")
                    End If
                End If
                Return _Customer_Delivery_Address_Object
            End Get
        End Property

        ''' <summary>
        ''' Display text of the delivery address key, Nothing when unset.
        ''' </summary>
        Public ReadOnly Property customer_delivery_addressno_NiceID As String
            Get
                If Not customer_delivery_addressno.HasValue Then
                    Return Nothing
                End If
                Return customer_delivery_addressno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True once a delivery address object is held.
        ''' </summary>
        Public Function isloadedCustomer_Delivery_Address_Object() As Boolean
            If _Customer_Delivery_Address_Object Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Forgets the delivery address object but keeps its key.
        ''' </summary>
        Public Sub unloadCustomer_Delivery_Address_Object()
            _Customer_Delivery_Address_Object = Nothing
        End Sub

        ''' <summary>
        ''' Loads the delivery address when nothing is cached, reload is set, or the held address's
        ''' __primarykey differs from the key; no key clears the cache.
        ''' </summary>
        Public Sub loadCustomer_Delivery_Address_Object(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dc As MelreDorContext = _ddx
            If dc Is Nothing Then
                If __AutoLoad Then
                    Return
                End If
                Throw New Exception("_ddx DataContext not set - loadCustomer_Delivery_Address_Object")
            End If
            If Not _customer_delivery_addressno.HasValue Then
                _Customer_Delivery_Address_Object = Nothing
            ElseIf _Customer_Delivery_Address_Object Is Nothing OrElse reload OrElse (_Customer_Delivery_Address_Object IsNot Nothing AndAlso DirectCast(_Customer_Delivery_Address_Object, melredor.DD.Customer.Dbmasteraddress).__primarykey <> _customer_delivery_addressno) Then
                If cached Then
                    _Customer_Delivery_Address_Object = dc.LoadCached(Of melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
                Else
                    _Customer_Delivery_Address_Object = dc.Load(Of melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links a delivery address and derives its key without PropertyModify or the existence
        ''' check; passing Nothing clears both object and key.
        ''' </summary>
        Public Sub setCustomer_Delivery_Address_Object(ob As melredor.Customer.Dbmasteraddress)
            Dim changed As Boolean
            If isloadedCustomer_Delivery_Address_Object() Then
                If Customer_Delivery_Address_Object IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Customer_Delivery_Address_Object = ob
            If ob Is Nothing Then
                _customer_delivery_addressno = Nothing
            ElseIf _customer_delivery_addressno.HasValue AndAlso _customer_delivery_addressno = DirectCast(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey Then
                changed = False
            Else
                _customer_delivery_addressno = Convert.ToInt32(DirectCast(ob, melredor.DD.Customer.Dbmasteraddress).__primarykey)
                changed = True
            End If
            If changed Then
                PropertyHasChanged("customer_delivery_addressno")
            End If
        End Sub

        ''' <summary>
        ''' Key to an employee record; zero becomes Nothing, and outside loading the employee must
        ''' exist or DatabaseNotFoundException is thrown before anything changes.
        ''' </summary>
        <DataMember>
        Public Overridable Property rep2no As System.Nullable(Of System.Int32)
            Get
                Return _rep2no
            End Get
            Set(value As System.Nullable(Of System.Int32))
                If value = 0 Then
                    value = Nothing
                End If
                Dim changed As Boolean = False
                value = PropertyModify("rep2no", value)
                If Not value.HasValue Then
                    If _rep2no.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_rep2no) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobcard]", value))
                    End If
                    _Rep2 = Nothing
                    _rep2no = value
                    PropertyHasChanged("rep2no")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy employee accessor for rep2no: Nothing without a key, auto-load or throw when
        ''' nothing is cached.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Rep2 As melredor.Employee.Employees
            Get
                If Not _rep2no.HasValue Then
                    Return Nothing
                End If
                If _Rep2 Is Nothing Then
                    If __AutoLoad Then
                        loadRep2(False, False)
                    Else
                        Throw New Exception("Attempted to access Rep2 before calling loadRep2 [EMPLOYEES]")
                    End If
                End If
                Return _Rep2
            End Get
        End Property

        ''' <summary>
        ''' Display text of rep2no, Nothing when unset.
        ''' </summary>
        Public ReadOnly Property rep2no_NiceID As String
            Get
                If Not rep2no.HasValue Then
                    Return Nothing
                End If
                Return rep2no.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True once an employee object is held for this link.
        ''' </summary>
        Public Function isloadedRep2() As Boolean
            If _Rep2 Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Forgets the employee object but keeps rep2no.
        ''' </summary>
        Public Sub unloadRep2()
            _Rep2 = Nothing
        End Sub

        ''' <summary>
        ''' Loads the employee when nothing is cached, reload is set, or the held employee's
        ''' __primarykey differs from _rep2no.
        ''' </summary>
        Public Sub loadRep2(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dc As MelreDorContext = _ddx
            If dc Is Nothing Then
                If __AutoLoad Then
                    Return
                End If
                Throw New Exception("_ddx DataContext not set - loadRep2")
            End If
            If Not _rep2no.HasValue Then
                _Rep2 = Nothing
            ElseIf _Rep2 Is Nothing OrElse reload OrElse (_Rep2 IsNot Nothing AndAlso DirectCast(_Rep2, melredor.DD.Employee.Employees).__primarykey <> _rep2no) Then
                If cached Then
                    _Rep2 = dc.LoadCached(Of melredor.Employee.Employees)(_rep2no)
                Else
                    _Rep2 = dc.Load(Of melredor.Employee.Employees)(_rep2no)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links an employee and derives rep2no from its __primarykey, bypassing the rep2no
        ''' setter's zero rule and existence check.
        ''' </summary>
        Public Sub setRep2(ob As melredor.Employee.Employees)
            Dim changed As Boolean
            If isloadedRep2() Then
                If Rep2 IsNot ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Rep2 = ob
            If ob Is Nothing Then
                _rep2no = Nothing
            ElseIf _rep2no.HasValue AndAlso _rep2no = DirectCast(ob, melredor.DD.Employee.Employees).__primarykey Then
                changed = False
            Else
                _rep2no = Convert.ToInt32(DirectCast(ob, melredor.DD.Employee.Employees).__primarykey)
                changed = True
            End If
            If changed Then
                PropertyHasChanged("rep2no")
            End If
        End Sub

        ''' <summary>
        ''' Money amount bounded by what a column of precision 12 and scale 2 can hold. Only the
        ''' range is checked here, not the number of decimals, and Decimal comparison decides
        ''' notification, so 10.5 replacing 10.50 counts as no change.
        ''' </summary>
        <DataMember>
        Public Overridable Property deposit_amount_paid As Decimal
            Get
                Return _deposit_amount_paid
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' Clamping applies with no context or outside loading; while the context is
                    ' loading, an out-of-range value passes through so a row is kept exactly as
                    ' read.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                ' The lower bound follows the same rule, applied after the upper one, before
                ' PropertyModify sees the value.
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("deposit_amount_paid", value)
                If _deposit_amount_paid <> value Then
                    changed = True
                End If
                If changed Then
                    _deposit_amount_paid = value
                    PropertyHasChanged("deposit_amount_paid")
                End If
            End Set
        End Property
    End Class
End Namespace
