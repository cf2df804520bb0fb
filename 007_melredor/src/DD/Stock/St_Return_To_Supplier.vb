' Maps one row of the ST_RETURN_TO_SUPPLIER table, keyed by rtsno, onto a serializable object. Its
' property setters normalize input, pass it through PropertyModify, and call PropertyHasChanged
' only when the stored value really differs. Eleven nullable integer foreign keys each pair with a
' cached related object. That object is fetched through the MelreDorContext held in _ddx, either
' lazily by the getter when __AutoLoad is on or by the matching load method, and the key setters
' and set methods keep key and cache in step. Rows enter through _FromSQLReader or
' _FromDictionary, which write backing fields directly, and leave through _ToDictionary; _Fields
' supplies the name-to-type map for sanitizing dictionaries.
Imports System.ComponentModel
Imports System.Runtime.Serialization


Namespace DD.Stock
''' <summary>
''' Marked for both binary and data-contract serialization. Data contracts are opt-in, so only
''' members tagged DataMember (the column properties) take part; the cached related objects and the
''' table metadata properties stay out of that contract.
''' </summary>
<Serializable, DataContract()> _
Public Class St_Return_To_Supplier
    Inherits DDbase

    ''' <summary>
    ''' Adds nothing to the base constructor, so every backing field starts at its type default:
    ''' nullable keys and dates empty, decimals 0, flags False, strings Nothing.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Table name the base class works with for this entity; IgnoreDataMember keeps this metadata
    ''' out of serialized output.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "ST_RETURN_TO_SUPPLIER"
        End Get
    End Property

    ''' <summary>
    ''' Untyped view of the key for generic base-class code. The setter assigns through the rtsno
    ''' property rather than the field, so an Object value is converted to Int32 and then goes
    ''' through PropertyModify and change notification like any direct assignment.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return rtsno
        End Get
        Set(ByVal value As Object)
            rtsno = value
        End Set
    End Property
    ''' <summary>
    ''' Column name that pairs with __primarykey; it is the same "rtsno" key used by the dictionary
    ''' and reader mappings at the end of the class, so the three must stay in agreement.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "rtsno"
        End Get
    End Property
    ''' <summary>
    ''' Text form of the key. Because rtsno is a non-nullable Int32, a row whose key was never set
    ''' shows "0" here rather than Nothing.
    ''' </summary>
    Public ReadOnly Property rtsno_NiceID() As String
        Get
            Return rtsno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Backing field of the primary key; _FromDictionary and _FromSQLReader write it directly and
    ''' skip the setter below.
    ''' </summary>
    Private _rtsno As System.Int32
    <DataMember()> _
    Public Overridable Property rtsno() As System.Int32
        Get
            Return Me._rtsno
        End Get
        Set(ByVal value As System.Int32)
            ' Shape shared by the non-nullable columns: PropertyModify receives the incoming value
            ' and its return replaces it, then the result is compared with what is stored. Only a
            ' real difference stores the value and calls PropertyHasChanged, so assigning the
            ' current key again is a silent no-op.
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("rtsno", value)
            value = _newvalue
            ' A plain inequality is enough because an Int32 cannot be empty.
            If (Me._rtsno <> value) Then _changed = True
            If _changed Then
                Me._rtsno = value


                PropertyHasChanged("rtsno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into the audit trail table; empty means no audit record is linked. The matching
    ''' cached object lives in _Audit and must be cleared whenever this key changes.
    ''' </summary>
    Private _auditno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property auditno() As System.Nullable(Of System.Int32)
        Get
            Return Me._auditno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' Zero counts as "no link": 0 is turned into Nothing before anything else, so setting
            ' auditno to 0 clears the reference and the existence check below never looks up
            ' record 0.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            ' PropertyModify sees the already normalized value. Its Object result is converted
            ' back to Nullable(Of Int32) on the next line, so a returned Nothing leaves the key
            ' empty.
            Dim _newvalue As Object = PropertyModify("auditno", value)
            value = _newvalue
            ' Empty and filled states are handled apart: empty to empty is no change, filled to
            ' empty is a change, and otherwise Nullable.Equals compares the numbers. So 7
            ' replacing 7 is ignored, while 7 replacing 8 or an empty key counts.
            If Not value.HasValue Then
                If Me._auditno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._auditno) Then
                _changed = True
            End If
            If _changed Then
                ' Foreign-key guard, reached only for a real change. It needs a context, a
                ' non-empty value, the context not in its _loading state and __checkForeignExists
                ' set. A missing record then throws DatabaseNotFoundException, e.g. "C_AUDIT_TRAIL
                ' #42 Does Not Exist In Database [St_Return_To_Supplier]". Since it throws before
                ' any assignment, the old key and cached object survive a failed set.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' The cached object belongs to the old key, so it is dropped here; the next Audit
                ' read or loadAudit call fetches the record for the new key.
                Me._Audit = Nothing

                Me._auditno = value


                ' Notification comes last, after both key and cache are updated, so handlers see a
                ' consistent new state.
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the related audit-trail record. It is filled by loadAudit or setAudit and cleared
    ''' by unloadAudit or any real change to auditno.
    ''' </summary>
    Private _Audit As melredor.Common.C_Audit_Trail = Nothing
    ''' <summary>
    ''' Browsable exposes the navigation property to designers, while JsonIgnore and
    ''' IgnoreDataMember keep the related object out of Json.NET and data-contract output, so only
    ''' the auditno key travels.
    ''' </summary>
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Audit() As melredor.Common.C_Audit_Trail
        Get
            ' An empty key returns Nothing at once, without touching the context and without
            ' throwing, even when __AutoLoad is off.
            If Me._auditno Is Nothing Then Return Nothing
            If Me._Audit Is Nothing Then
                ' With a key but nothing cached, __AutoLoad chooses between fetching now and
                ' failing. The lazy fetch asks for neither reload nor the cache. If _ddx is not
                ' set, loadAudit returns quietly in auto-load mode, and the getter then yields
                ' Nothing even though auditno holds a number.
                If Me.__AutoLoad Then
                    Call Me.loadAudit(False, False)
                Else
                    ' Without auto-loading, callers must call loadAudit before reading this
                    ' property; this exception is what they hit otherwise.
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return Me._Audit
        End Get
    End Property

    ''' <summary>
    ''' Key as text for display: Nothing for an empty key, "15" for auditno 15.
    ''' </summary>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Tests only whether an object is cached. It does not compare that object's key with auditno;
    ''' loadAudit does that comparison.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If Me._Audit Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached object but keeps auditno, so the next Audit read loads again, or throws
    ''' when __AutoLoad is off.
    ''' </summary>
    Public Sub unloadAudit()
        Me._Audit = Nothing
    End Sub

    ''' <summary>
    ''' Fills _Audit from the context for the current auditno. reload forces a fresh fetch even when
    ''' a matching object is cached, and cached switches from ddx.Load to ddx.LoadCached. The Audit
    ''' getter calls it with both flags False.
    ''' </summary>
    Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        ' A missing context is tolerated only in auto-load mode, so the lazy getter never throws
        ' for it; explicit callers without auto-load get an exception.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If
        End If
        ' No key means no related object. Any stale cache is cleared so that isloadedAudit and the
        ' getter agree with the empty key.
        If Me._auditno Is Nothing Then
            Me._Audit = Nothing
            Exit Sub
        End If
        ' The fetch is skipped only when an object is cached, reload is False and the cached
        ' object's __primarykey equals auditno. The empty first branch is the mismatch case and
        ' falls through to the fetch: a cached record 5 with auditno now 9 is refetched as record
        ' 9.
        If Not Me._Audit Is Nothing Then
            If Not reload Then
                If Not Me._Audit Is Nothing AndAlso DirectCast(Me._Audit, melredor.DD.Common.C_Audit_Trail).__primarykey <> Me._auditno Then
                ElseIf Not Me._Audit Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        ' The result of LoadCached or Load replaces the cache as returned.
        If cached Then
            Me._Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(Me._auditno)
        Else
            Me._Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(Me._auditno)
        End If

    End Sub

    ''' <summary>
    ''' Links an audit object directly, updating both the cache and auditno. Unlike the auditno
    ''' setter it does not call PropertyModify, does not turn 0 into Nothing and does not run the
    ''' existence check.
    ''' </summary>
    Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
        Dim _propertychanged As Boolean = False
        ' First guess at the change flag: True if nothing was cached, or if the cached object is a
        ' different instance from the argument. Reading Me.Audit here cannot trigger a load,
        ' because the cache is known to be filled.
        If Me.isloadedAudit Then
            If Not Me.Audit Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        ' The cache takes the argument before the key is reconciled, so Audit returns exactly this
        ' instance afterwards.
        Me._Audit = ob
        ' Passing Nothing unlinks: the key is cleared and the first guess decides the
        ' notification. On this path that guess is always True, because either nothing was cached
        ' or the cached object differs from Nothing.
        If ob Is Nothing Then
            Me._auditno = Nothing
        ElseIf Not Me._auditno Is Nothing AndAlso Me._auditno = DirectCast(ob, melredor.DD.Common.C_Audit_Trail).__primarykey Then
            _propertychanged = False
        Else
            ' A different key is copied in through Convert.ToInt32 and forces a notification:
            ' auditno empty or 12 with an object keyed 20 ends at 20.
            Me._auditno = Convert.ToInt32(DirectCast(ob, melredor.DD.Common.C_Audit_Trail).__primarykey)
            _propertychanged = True
        End If

        ' The notification names the key column "auditno", the same name the auditno setter
        ' reports, not the navigation property.
        If _propertychanged = True Then Me.PropertyHasChanged("auditno")
    End Sub

    ''' <summary>
    ''' Decimal amount whose setter clamps it into the range returned by Main.MaxValuePrecisionScale
    ''' and Main.MinValuePrecisionScale for arguments 12 and 2.
    ''' </summary>
    Private _courier_amount_exc As System.Decimal
    <DataMember()> _
    Public Overridable Property courier_amount_exc() As System.Decimal
        Get
            Return Me._courier_amount_exc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            ' Clamping applies when no context is attached or the context is not in its _loading
            ' state. A value above the upper bound becomes exactly that bound, and the lower bound
            ' works the same way, all before PropertyModify sees the value.
            If (value > Main.MaxValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If (value < Main.MinValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            Dim _newvalue As Object = PropertyModify("courier_amount_exc", value)
            value = _newvalue
            ' The comparison follows clamping and PropertyModify, so an oversized input that
            ' clamps to the value already stored raises no notification.
            If (Me._courier_amount_exc <> value) Then _changed = True
            If _changed Then
                Me._courier_amount_exc = value


                PropertyHasChanged("courier_amount_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same clamp-and-compare rules as courier_amount_exc. Nothing in this class derives the
    ''' inclusive, exclusive and VAT amounts from one another; each is stored as set.
    ''' </summary>
    Private _courier_amount_inc As System.Decimal
    <DataMember()> _
    Public Overridable Property courier_amount_inc() As System.Decimal
        Get
            Return Me._courier_amount_inc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            ' Bounds again come from Main with 12 and 2, and both checks are skipped while the
            ' context is loading.
            If (value > Main.MaxValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If (value < Main.MinValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            Dim _newvalue As Object = PropertyModify("courier_amount_inc", value)
            value = _newvalue
            If (Me._courier_amount_inc <> value) Then _changed = True
            If _changed Then
                Me._courier_amount_inc = value


                PropertyHasChanged("courier_amount_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third courier amount, with the same bounds and change rules as the other two.
    ''' </summary>
    Private _courier_amount_vat As System.Decimal
    <DataMember()> _
    Public Overridable Property courier_amount_vat() As System.Decimal
        Get
            Return Me._courier_amount_vat
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If (value > Main.MaxValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If (value < Main.MinValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            Dim _newvalue As Object = PropertyModify("courier_amount_vat", value)
            value = _newvalue
            If (Me._courier_amount_vat <> value) Then _changed = True
            If _changed Then
                Me._courier_amount_vat = value


                PropertyHasChanged("courier_amount_vat")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date with no normalization or range check before PropertyModify.
    ''' </summary>
    Private _courier_waybill_date As System.Nullable(Of System.DateTime)
    <DataMember()> _
    Public Overridable Property courier_waybill_date() As System.Nullable(Of System.DateTime)
        Get
            Return Me._courier_waybill_date
        End Get
        Set(ByVal value As System.Nullable(Of System.DateTime))

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("courier_waybill_date", value)
            value = _newvalue
            ' Empty and filled are told apart first, because an empty value has nothing to
            ' compare. Otherwise DateTime equality compares ticks only, so two values with equal
            ' ticks but different Kind count as unchanged.
            If Not value.HasValue Then
                If Me._courier_waybill_date.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._courier_waybill_date) Then
                _changed = True
            End If
            If _changed Then
                Me._courier_waybill_date = value


                PropertyHasChanged("courier_waybill_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column whose setter caps input at 100 characters.
    ''' </summary>
    Private _courier_waybillno As System.String
    <DataMember()> _
    Public Overridable Property courier_waybillno() As System.String
        Get
            Return Me._courier_waybillno
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            ' Over-long input is cut to its first 100 characters and counted as a change at once;
            ' a 130-character waybill number keeps characters 1 to 100. Because the cut alone sets
            ' _changed, a cut value equal to the stored text still calls PropertyHasChanged.
            If Not value Is Nothing AndAlso value.Length > 100 Then
                value = value.Substring(0, 100)
                _changed = True
            End If
            Dim _newvalue As Object = PropertyModify("courier_waybillno", value)
            value = _newvalue
            ' Nothing and non-Nothing are separated before String.Equals, which compares ordinally
            ' and case-sensitively, so "ab" replacing "AB" is a change. An empty string and
            ' Nothing also count as different.
            If (value Is Nothing) Then
                If (Me._courier_waybillno IsNot Nothing) Then _changed = True
            ElseIf Not value.Equals(Me._courier_waybillno) Then
                _changed = True
            End If
            If _changed Then
                Me._courier_waybillno = value


                PropertyHasChanged("courier_waybillno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key of the courier in CRMASTER, the same table that supplierno points to; its cache
    ''' is _Courier.
    ''' </summary>
    Private _courierno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property courierno() As System.Nullable(Of System.Int32)
        Get
            Return Me._courierno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' Assigning 0 unlinks the courier instead of looking up CRMASTER record 0.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("courierno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._courierno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._courierno) Then
                _changed = True
            End If
            If _changed Then
                ' Confirms the new courier exists in CRMASTER, but only outside loading and when
                ' __checkForeignExists is on. A missing number throws before anything changes,
                ' e.g. "CRMASTER #8 Does Not Exist In Database [St_Return_To_Supplier]".
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' Invalidates the cached courier so Courier cannot hand back the record of the
                ' previous key.
                Me._Courier = Nothing

                Me._courierno = value


                PropertyHasChanged("courierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached CRMASTER record for courierno, kept apart from _Supplier even when both keys hold the
    ''' same number, so each is fetched and cleared on its own.
    ''' </summary>
    Private _Courier As melredor.Supplier.Crmaster = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Courier() As melredor.Supplier.Crmaster
        Get
            ' Same lazy pattern as Audit: an empty key gives Nothing, and a missing cache is
            ' loaded through loadCourier when __AutoLoad is on or raises an exception otherwise.
            If Me._courierno Is Nothing Then Return Nothing
            If Me._Courier Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadCourier(False, False)
                Else
                    Throw New Exception("Attempted to access Courier before calling loadCourier [CRMASTER]")
                End If
            End If
            Return Me._Courier
        End Get
    End Property

    ''' <summary>
    ''' Nothing for an empty courier key, otherwise the number as text.
    ''' </summary>
    Public ReadOnly Property courierno_NiceID() As String
        Get
            If Not courierno.HasValue Then Return Nothing
            Return courierno.ToString
        End Get
    End Property

    ''' <summary>
    ''' True whenever any object is cached, whether or not its key still matches courierno.
    ''' </summary>
    Public Function isloadedCourier() As Boolean
        If Me._Courier Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Forgets the cached courier and leaves courierno unchanged.
    ''' </summary>
    Public Sub unloadCourier()
        Me._Courier = Nothing
    End Sub

    ''' <summary>
    ''' Same guards as loadAudit. A missing context is an error unless __AutoLoad is on, an empty
    ''' key clears the cache, and a cached courier is kept unless reload is set or its key differs
    ''' from courierno.
    ''' </summary>
    Public Sub loadCourier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCourier")
            End If
        End If
        If Me._courierno Is Nothing Then
            Me._Courier = Nothing
            Exit Sub
        End If
        If Not Me._Courier Is Nothing Then
            If Not reload Then
                ' The empty branch is the key-mismatch case. Leaving it without Exit Sub lets the
                ' code below refetch for the current courierno.
                If Not Me._Courier Is Nothing AndAlso DirectCast(Me._Courier, melredor.DD.Supplier.Crmaster).__primarykey <> Me._courierno Then
                ElseIf Not Me._Courier Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        ' cached selects ddx.LoadCached; otherwise ddx.Load is called with the same key.
        If cached Then
            Me._Courier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(Me._courierno)
        Else
            Me._Courier = ddx.Load(Of melredor.Supplier.Crmaster)(Me._courierno)
        End If

    End Sub

    ''' <summary>
    ''' Assigns the courier by object, with the key following the object's __primarykey. As with
    ''' setAudit, neither PropertyModify nor the existence check is involved.
    ''' </summary>
    Public Sub setCourier(ob As melredor.Supplier.Crmaster)
        Dim _propertychanged As Boolean = False
        If Me.isloadedCourier Then
            ' Only an instance already cached here can make this comparison False; an uncached
            ' courier always starts as a change.
            If Not Me.Courier Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Courier = ob
        If ob Is Nothing Then
            Me._courierno = Nothing
        ElseIf Not Me._courierno Is Nothing AndAlso Me._courierno = DirectCast(ob, melredor.DD.Supplier.Crmaster).__primarykey Then
            _propertychanged = False
        Else
            ' New number copied from the object's key: courierno 3 and an object keyed 11 leave
            ' courierno 11 and one "courierno" notification.
            Me._courierno = Convert.ToInt32(DirectCast(ob, melredor.DD.Supplier.Crmaster).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("courierno")
    End Sub

    ''' <summary>
    ''' Nullable key into DBMASTER for the customer on this return; its cache is _Cust.
    ''' </summary>
    Private _custno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property custno() As System.Nullable(Of System.Int32)
        Get
            Return Me._custno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' Same zero-to-empty rule as every other key in this class.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("custno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._custno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._custno) Then
                _changed = True
            End If
            If _changed Then
                ' Existence check against DBMASTER under the same conditions as the other keys;
                ' the context's _loading flag turns it off while rows are being filled.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' The stale customer object is discarded before the new key is stored.
                Me._Cust = Nothing

                Me._custno = value


                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached DBMASTER record. customer_name and customer_contact are separate stored columns, and
    ''' this class does not fill them from this object.
    ''' </summary>
    Private _Cust As melredor.Customer.Dbmaster = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Cust() As melredor.Customer.Dbmaster
        Get
            ' Nothing on an empty key; otherwise the cached customer, a lazy load, or an exception
            ' when auto-loading is off.
            If Me._custno Is Nothing Then Return Nothing
            If Me._Cust Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadCust(False, False)
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            Return Me._Cust
        End Get
    End Property

    Public ReadOnly Property custno_NiceID() As String
        Get
            If Not custno.HasValue Then Return Nothing
            Return custno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Lets callers test the cache without setting off the Cust getter's load or exception.
    ''' </summary>
    Public Function isloadedCust() As Boolean
        If Me._Cust Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCust()
        Me._Cust = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors loadAudit. With reload False and a cached customer whose key equals custno, it
    ''' returns after the context check without any fetch.
    ''' </summary>
    Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCust")
            End If
        End If
        If Me._custno Is Nothing Then
            Me._Cust = Nothing
            Exit Sub
        End If
        If Not Me._Cust Is Nothing Then
            If Not reload Then
                ' A key mismatch falls through to a refetch for the current custno.
                If Not Me._Cust Is Nothing AndAlso DirectCast(Me._Cust, melredor.DD.Customer.Dbmaster).__primarykey <> Me._custno Then
                ElseIf Not Me._Cust Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        ' cached chooses LoadCached over Load; the result replaces _Cust either way.
        If cached Then
            Me._Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(Me._custno)
        Else
            Me._Cust = ddx.Load(Of melredor.Customer.Dbmaster)(Me._custno)
        End If

    End Sub

    ''' <summary>
    ''' Sets _Cust and custno together; no existence check runs on this path.
    ''' </summary>
    Public Sub setCust(ob As melredor.Customer.Dbmaster)
        Dim _propertychanged As Boolean = False
        ' With nothing cached the flag starts True; it can still be cleared below if custno
        ' already equals the object's key.
        If Me.isloadedCust Then
            If Not Me.Cust Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Cust = ob
        If ob Is Nothing Then
            Me._custno = Nothing
        ElseIf Not Me._custno Is Nothing AndAlso Me._custno = DirectCast(ob, melredor.DD.Customer.Dbmaster).__primarykey Then
            _propertychanged = False
        Else
            ' custno empty and an object keyed 250 give custno 250 and a notification.
            Me._custno = Convert.ToInt32(DirectCast(ob, melredor.DD.Customer.Dbmaster).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("custno")
    End Sub

    ''' <summary>
    ''' Text column capped at 150 characters.
    ''' </summary>
    Private _customer_contact As System.String
    <DataMember()> _
    Public Overridable Property customer_contact() As System.String
        Get
            Return Me._customer_contact
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            ' A 160-character contact keeps its first 150 characters, and the cut alone counts as
            ' a change.
            If Not value Is Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                _changed = True
            End If
            Dim _newvalue As Object = PropertyModify("customer_contact", value)
            value = _newvalue
            ' Nothing to Nothing is no change; otherwise the comparison is ordinal and
            ' case-sensitive.
            If (value Is Nothing) Then
                If (Me._customer_contact IsNot Nothing) Then _changed = True
            ElseIf Not value.Equals(Me._customer_contact) Then
                _changed = True
            End If
            If _changed Then
                Me._customer_contact = value


                PropertyHasChanged("customer_contact")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text capped at 100 characters, with the same truncation and comparison rules as
    ''' courier_waybillno.
    ''' </summary>
    Private _customer_name As System.String
    <DataMember()> _
    Public Overridable Property customer_name() As System.String
        Get
            Return Me._customer_name
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            If Not value Is Nothing AndAlso value.Length > 100 Then
                value = value.Substring(0, 100)
                _changed = True
            End If
            Dim _newvalue As Object = PropertyModify("customer_name", value)
            value = _newvalue
            If (value Is Nothing) Then
                If (Me._customer_name IsNot Nothing) Then _changed = True
            ElseIf Not value.Equals(Me._customer_name) Then
                _changed = True
            End If
            If _changed Then
                Me._customer_name = value


                PropertyHasChanged("customer_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date; change detection matches courier_waybill_date, and nothing fills it by
    ''' default.
    ''' </summary>
    Private _datum As System.Nullable(Of System.DateTime)
    <DataMember()> _
    Public Overridable Property datum() As System.Nullable(Of System.DateTime)
        Get
            Return Me._datum
        End Get
        Set(ByVal value As System.Nullable(Of System.DateTime))

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("datum", value)
            value = _newvalue
            ' An empty date replacing a filled one is a change; an empty one replacing an empty
            ' one is not.
            If Not value.HasValue Then
                If Me._datum.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._datum) Then
                _changed = True
            End If
            If _changed Then
                Me._datum = value


                PropertyHasChanged("datum")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column capped at 200 characters.
    ''' </summary>
    Private _description As System.String
    <DataMember()> _
    Public Overridable Property description() As System.String
        Get
            Return Me._description
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            ' A 250-character description keeps its first 200 characters and always calls
            ' PropertyHasChanged, because truncation alone sets the flag.
            If Not value Is Nothing AndAlso value.Length > 200 Then
                value = value.Substring(0, 200)
                _changed = True
            End If
            Dim _newvalue As Object = PropertyModify("description", value)
            value = _newvalue
            If (value Is Nothing) Then
                If (Me._description IsNot Nothing) Then _changed = True
            ElseIf Not value.Equals(Me._description) Then
                _changed = True
            End If
            If _changed Then
                Me._description = value


                PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into EMPLOYEES. The property name ends in "no", but the dictionary and reader
    ''' mappings below use the key "edit_user" for it.
    ''' </summary>
    Private _edit_userno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property edit_userno() As System.Nullable(Of System.Int32)
        Get
            Return Me._edit_userno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' Zero becomes empty, as for every key.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("edit_userno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._edit_userno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._edit_userno) Then
                _changed = True
            End If
            If _changed Then
                ' Checked against EMPLOYEES, the same table empno refers to.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' Only the edit-user cache is cleared; _Emp stays even if both keys held the same
                ' number.
                Me._Edit_User = Nothing

                Me._edit_userno = value


                PropertyHasChanged("edit_userno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached EMPLOYEES record for edit_userno, separate from _Emp.
    ''' </summary>
    Private _Edit_User As melredor.Employee.Employees = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Edit_User() As melredor.Employee.Employees
        Get
            ' Nothing for an empty key, otherwise a lazy load through loadEdit_User or an
            ' exception when __AutoLoad is off.
            If Me._edit_userno Is Nothing Then Return Nothing
            If Me._Edit_User Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadEdit_User(False, False)
                Else
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
            Return Me._Edit_User
        End Get
    End Property

    Public ReadOnly Property edit_userno_NiceID() As String
        Get
            If Not edit_userno.HasValue Then Return Nothing
            Return edit_userno.ToString
        End Get
    End Property

    Public Function isloadedEdit_User() As Boolean
        If Me._Edit_User Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEdit_User()
        Me._Edit_User = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadAudit, applied to edit_userno and _Edit_User.
    ''' </summary>
    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
        End If
        If Me._edit_userno Is Nothing Then
            Me._Edit_User = Nothing
            Exit Sub
        End If
        If Not Me._Edit_User Is Nothing Then
            If Not reload Then
                ' Key mismatch between cache and edit_userno falls through to a refetch.
                If Not Me._Edit_User Is Nothing AndAlso DirectCast(Me._Edit_User, melredor.DD.Employee.Employees).__primarykey <> Me._edit_userno Then
                ElseIf Not Me._Edit_User Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        ' cached picks LoadCached, otherwise Load.
        If cached Then
            Me._Edit_User = ddx.LoadCached(Of melredor.Employee.Employees)(Me._edit_userno)
        Else
            Me._Edit_User = ddx.Load(Of melredor.Employee.Employees)(Me._edit_userno)
        End If

    End Sub

    ''' <summary>
    ''' Links an employee as editor, setting _Edit_User and edit_userno without PropertyModify or an
    ''' existence check.
    ''' </summary>
    Public Sub setEdit_User(ob As melredor.Employee.Employees)
        Dim _propertychanged As Boolean = False
        If Me.isloadedEdit_User Then
            If Not Me.Edit_User Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Edit_User = ob
        If ob Is Nothing Then
            Me._edit_userno = Nothing
        ElseIf Not Me._edit_userno Is Nothing AndAlso Me._edit_userno = DirectCast(ob, melredor.DD.Employee.Employees).__primarykey Then
            _propertychanged = False
        Else
            ' A new editor number is copied from the object's key and reported as "edit_userno".
            Me._edit_userno = Convert.ToInt32(DirectCast(ob, melredor.DD.Employee.Employees).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("edit_userno")
    End Sub

    ''' <summary>
    ''' Second EMPLOYEES key; changing it never touches edit_userno or _Edit_User.
    ''' </summary>
    Private _empno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property empno() As System.Nullable(Of System.Int32)
        Get
            Return Me._empno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 turns into an empty key.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("empno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._empno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._empno) Then
                _changed = True
            End If
            If _changed Then
                ' Same existence rules as edit_userno, also checked against EMPLOYEES.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' The old employee object no longer matches, so it is dropped.
                Me._Emp = Nothing

                Me._empno = value


                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached employee for empno.
    ''' </summary>
    Private _Emp As melredor.Employee.Employees = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Emp() As melredor.Employee.Employees
        Get
            ' Empty key returns Nothing; otherwise cached, lazily loaded, or an exception.
            If Me._empno Is Nothing Then Return Nothing
            If Me._Emp Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadEmp(False, False)
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return Me._Emp
        End Get
    End Property

    Public ReadOnly Property empno_NiceID() As String
        Get
            If Not empno.HasValue Then Return Nothing
            Return empno.ToString
        End Get
    End Property

    Public Function isloadedEmp() As Boolean
        If Me._Emp Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmp()
        Me._Emp = Nothing
    End Sub

    ''' <summary>
    ''' Same guards and reload logic as loadAudit for empno.
    ''' </summary>
    Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEmp")
            End If
        End If
        If Me._empno Is Nothing Then
            Me._Emp = Nothing
            Exit Sub
        End If
        If Not Me._Emp Is Nothing Then
            If Not reload Then
                ' The empty branch handles a cache whose key no longer equals empno and leads to a
                ' refetch.
                If Not Me._Emp Is Nothing AndAlso DirectCast(Me._Emp, melredor.DD.Employee.Employees).__primarykey <> Me._empno Then
                ElseIf Not Me._Emp Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Emp = ddx.LoadCached(Of melredor.Employee.Employees)(Me._empno)
        Else
            Me._Emp = ddx.Load(Of melredor.Employee.Employees)(Me._empno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the employee object and empno together.
    ''' </summary>
    Public Sub setEmp(ob As melredor.Employee.Employees)
        Dim _propertychanged As Boolean = False
        If Me.isloadedEmp Then
            If Not Me.Emp Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Emp = ob
        If ob Is Nothing Then
            Me._empno = Nothing
        ElseIf Not Me._empno Is Nothing AndAlso Me._empno = DirectCast(ob, melredor.DD.Employee.Employees).__primarykey Then
            _propertychanged = False
        Else
            ' empno 4 and an object keyed 9 give empno 9 and a notification.
            Me._empno = Convert.ToInt32(DirectCast(ob, melredor.DD.Employee.Employees).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("empno")
    End Sub

    ''' <summary>
    ''' Nullable key into ST_GOODS_RECEIVING; its cache is _Grv.
    ''' </summary>
    Private _grvno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property grvno() As System.Nullable(Of System.Int32)
        Get
            Return Me._grvno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 unlinks the goods-receiving record.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("grvno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._grvno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._grvno) Then
                _changed = True
            End If
            If _changed Then
                ' Checked against ST_GOODS_RECEIVING under the usual conditions before the key
                ' changes.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.St_Goods_Receiving)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' Old goods-receiving object discarded for the new key.
                Me._Grv = Nothing

                Me._grvno = value


                PropertyHasChanged("grvno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached ST_GOODS_RECEIVING record for grvno.
    ''' </summary>
    Private _Grv As melredor.Stock.St_Goods_Receiving = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Grv() As melredor.Stock.St_Goods_Receiving
        Get
            ' Empty grvno returns Nothing without consulting __AutoLoad.
            If Me._grvno Is Nothing Then Return Nothing
            If Me._Grv Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadGrv(False, False)
                Else
                    Throw New Exception("Attempted to access Grv before calling loadGrv [ST_GOODS_RECEIVING]")
                End If
            End If
            Return Me._Grv
        End Get
    End Property

    Public ReadOnly Property grvno_NiceID() As String
        Get
            If Not grvno.HasValue Then Return Nothing
            Return grvno.ToString
        End Get
    End Property

    Public Function isloadedGrv() As Boolean
        If Me._Grv Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadGrv()
        Me._Grv = Nothing
    End Sub

    ''' <summary>
    ''' Same logic as loadAudit for grvno and _Grv.
    ''' </summary>
    Public Sub loadGrv(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadGrv")
            End If
        End If
        If Me._grvno Is Nothing Then
            Me._Grv = Nothing
            Exit Sub
        End If
        If Not Me._Grv Is Nothing Then
            If Not reload Then
                ' A mismatch between cached key and grvno leads to a refetch.
                If Not Me._Grv Is Nothing AndAlso DirectCast(Me._Grv, melredor.DD.Stock.St_Goods_Receiving).__primarykey <> Me._grvno Then
                ElseIf Not Me._Grv Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Grv = ddx.LoadCached(Of melredor.Stock.St_Goods_Receiving)(Me._grvno)
        Else
            Me._Grv = ddx.Load(Of melredor.Stock.St_Goods_Receiving)(Me._grvno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the goods-receiving object and grvno together.
    ''' </summary>
    Public Sub setGrv(ob As melredor.Stock.St_Goods_Receiving)
        Dim _propertychanged As Boolean = False
        If Me.isloadedGrv Then
            If Not Me.Grv Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Grv = ob
        If ob Is Nothing Then
            Me._grvno = Nothing
        ElseIf Not Me._grvno Is Nothing AndAlso Me._grvno = DirectCast(ob, melredor.DD.Stock.St_Goods_Receiving).__primarykey Then
            _propertychanged = False
        Else
            ' A new number comes from the object's key through Convert.ToInt32 and is reported as
            ' "grvno".
            Me._grvno = Convert.ToInt32(DirectCast(ob, melredor.DD.Stock.St_Goods_Receiving).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("grvno")
    End Sub

    ''' <summary>
    ''' Flag column; the setter only consults PropertyModify and compares, with no normalization.
    ''' </summary>
    Private _is_letter_alone As System.Boolean
    <DataMember()> _
    Public Overridable Property is_letter_alone() As System.Boolean
        Get
            Return Me._is_letter_alone
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("is_letter_alone", value)
            value = _newvalue
            ' Booleans cannot be empty, so a plain inequality decides the change.
            If (Me._is_letter_alone <> value) Then _changed = True
            If _changed Then
                Me._is_letter_alone = value


                PropertyHasChanged("is_letter_alone")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into JOBCARD (melredor.Jobcard_.Jobcard); its cache is _Job.
    ''' </summary>
    Private _jobno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property jobno() As System.Nullable(Of System.Int32)
        Get
            Return Me._jobno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 becomes an empty job key.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("jobno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._jobno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._jobno) Then
                _changed = True
            End If
            If _changed Then
                ' The job must exist in JOBCARD when checking is active; otherwise the set throws
                ' and jobno keeps its old value.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobcard)(value) Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' Old job object dropped before the new key is stored.
                Me._Job = Nothing

                Me._jobno = value


                PropertyHasChanged("jobno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached JOBCARD record for jobno.
    ''' </summary>
    Private _Job As melredor.Jobcard_.Jobcard = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Job() As melredor.Jobcard_.Jobcard
        Get
            ' Empty jobno gives Nothing; a missing cache loads or throws depending on __AutoLoad.
            If Me._jobno Is Nothing Then Return Nothing
            If Me._Job Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadJob(False, False)
                Else
                    Throw New Exception("Attempted to access Job before calling loadJob [JOBCARD]")
                End If
            End If
            Return Me._Job
        End Get
    End Property

    Public ReadOnly Property jobno_NiceID() As String
        Get
            If Not jobno.HasValue Then Return Nothing
            Return jobno.ToString
        End Get
    End Property

    Public Function isloadedJob() As Boolean
        If Me._Job Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadJob()
        Me._Job = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadAudit for jobno and _Job.
    ''' </summary>
    Public Sub loadJob(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadJob")
            End If
        End If
        If Me._jobno Is Nothing Then
            Me._Job = Nothing
            Exit Sub
        End If
        If Not Me._Job Is Nothing Then
            If Not reload Then
                ' The empty branch covers a cached job with a different key and falls through to a
                ' refetch.
                If Not Me._Job Is Nothing AndAlso DirectCast(Me._Job, melredor.DD.Jobcard_.Jobcard).__primarykey <> Me._jobno Then
                ElseIf Not Me._Job Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Job = ddx.LoadCached(Of melredor.Jobcard_.Jobcard)(Me._jobno)
        Else
            Me._Job = ddx.Load(Of melredor.Jobcard_.Jobcard)(Me._jobno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the job object and jobno together, without PropertyModify.
    ''' </summary>
    Public Sub setJob(ob As melredor.Jobcard_.Jobcard)
        Dim _propertychanged As Boolean = False
        If Me.isloadedJob Then
            If Not Me.Job Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Job = ob
        If ob Is Nothing Then
            Me._jobno = Nothing
        ElseIf Not Me._jobno Is Nothing AndAlso Me._jobno = DirectCast(ob, melredor.DD.Jobcard_.Jobcard).__primarykey Then
            _propertychanged = False
        Else
            ' jobno empty and an object keyed 77 give jobno 77 and a "jobno" notification.
            Me._jobno = Convert.ToInt32(DirectCast(ob, melredor.DD.Jobcard_.Jobcard).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("jobno")
    End Sub

    ''' <summary>
    ''' Text capped at 200 characters, with the same rules as description.
    ''' </summary>
    Private _note As System.String
    <DataMember()> _
    Public Overridable Property note() As System.String
        Get
            Return Me._note
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            ' Input over 200 characters is cut and always reported as changed.
            If Not value Is Nothing AndAlso value.Length > 200 Then
                value = value.Substring(0, 200)
                _changed = True
            End If
            Dim _newvalue As Object = PropertyModify("note", value)
            value = _newvalue
            If (value Is Nothing) Then
                If (Me._note IsNot Nothing) Then _changed = True
            ElseIf Not value.Equals(Me._note) Then
                _changed = True
            End If
            If _changed Then
                Me._note = value


                PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag with the same plain setter as is_letter_alone.
    ''' </summary>
    Private _returned As System.Boolean
    <DataMember()> _
    Public Overridable Property returned() As System.Boolean
        Get
            Return Me._returned
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("returned", value)
            value = _newvalue
            If (Me._returned <> value) Then _changed = True
            If _changed Then
                Me._returned = value


                PropertyHasChanged("returned")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag with the same plain setter; it is independent of returned, and nothing here links the
    ''' two.
    ''' </summary>
    Private _sent As System.Boolean
    <DataMember()> _
    Public Overridable Property sent() As System.Boolean
        Get
            Return Me._sent
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("sent", value)
            value = _newvalue
            If (Me._sent <> value) Then _changed = True
            If _changed Then
                Me._sent = value


                PropertyHasChanged("sent")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date with the same change rules as datum.
    ''' </summary>
    Private _supplier_docdate As System.Nullable(Of System.DateTime)
    <DataMember()> _
    Public Overridable Property supplier_docdate() As System.Nullable(Of System.DateTime)
        Get
            Return Me._supplier_docdate
        End Get
        Set(ByVal value As System.Nullable(Of System.DateTime))

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("supplier_docdate", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._supplier_docdate.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._supplier_docdate) Then
                _changed = True
            End If
            If _changed Then
                Me._supplier_docdate = value


                PropertyHasChanged("supplier_docdate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text capped at 100 characters.
    ''' </summary>
    Private _supplier_docno As System.String
    <DataMember()> _
    Public Overridable Property supplier_docno() As System.String
        Get
            Return Me._supplier_docno
        End Get
        Set(ByVal value As System.String)
            Dim _changed As Boolean = False
            ' A 101-character number keeps its first 100 characters and is reported as changed.
            If Not value Is Nothing AndAlso value.Length > 100 Then
                value = value.Substring(0, 100)
                _changed = True
            End If
            Dim _newvalue As Object = PropertyModify("supplier_docno", value)
            value = _newvalue
            If (value Is Nothing) Then
                If (Me._supplier_docno IsNot Nothing) Then _changed = True
            ElseIf Not value.Equals(Me._supplier_docno) Then
                _changed = True
            End If
            If _changed Then
                Me._supplier_docno = value


                PropertyHasChanged("supplier_docno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key of the supplier in CRMASTER; its cache is _Supplier, independent of courierno
    ''' and _Courier.
    ''' </summary>
    Private _supplierno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property supplierno() As System.Nullable(Of System.Int32)
        Get
            Return Me._supplierno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 unlinks the supplier.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("supplierno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._supplierno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._supplierno) Then
                _changed = True
            End If
            If _changed Then
                ' Checked against CRMASTER like courierno; a missing number throws before the key
                ' changes.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' The old supplier object is dropped; _Courier is left alone.
                Me._Supplier = Nothing

                Me._supplierno = value


                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached CRMASTER record for supplierno.
    ''' </summary>
    Private _Supplier As melredor.Supplier.Crmaster = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get
            ' Nothing for an empty key; otherwise cached, lazily loaded, or an exception.
            If Me._supplierno Is Nothing Then Return Nothing
            If Me._Supplier Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadSupplier(False, False)
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return Me._Supplier
        End Get
    End Property

    Public ReadOnly Property supplierno_NiceID() As String
        Get
            If Not supplierno.HasValue Then Return Nothing
            Return supplierno.ToString
        End Get
    End Property

    Public Function isloadedSupplier() As Boolean
        If Me._Supplier Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSupplier()
        Me._Supplier = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadAudit for supplierno and _Supplier.
    ''' </summary>
    Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSupplier")
            End If
        End If
        If Me._supplierno Is Nothing Then
            Me._Supplier = Nothing
            Exit Sub
        End If
        If Not Me._Supplier Is Nothing Then
            If Not reload Then
                ' A cached supplier whose key differs from supplierno falls through to a refetch.
                If Not Me._Supplier Is Nothing AndAlso DirectCast(Me._Supplier, melredor.DD.Supplier.Crmaster).__primarykey <> Me._supplierno Then
                ElseIf Not Me._Supplier Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(Me._supplierno)
        Else
            Me._Supplier = ddx.Load(Of melredor.Supplier.Crmaster)(Me._supplierno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the supplier object and supplierno together, without PropertyModify or an existence
    ''' check.
    ''' </summary>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        Dim _propertychanged As Boolean = False
        If Me.isloadedSupplier Then
            If Not Me.Supplier Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Supplier = ob
        If ob Is Nothing Then
            Me._supplierno = Nothing
        ElseIf Not Me._supplierno Is Nothing AndAlso Me._supplierno = DirectCast(ob, melredor.DD.Supplier.Crmaster).__primarykey Then
            _propertychanged = False
        Else
            ' supplierno 2 and an object keyed 6 give supplierno 6 and a notification.
            Me._supplierno = Convert.ToInt32(DirectCast(ob, melredor.DD.Supplier.Crmaster).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("supplierno")
    End Sub

    ''' <summary>
    ''' Decimal total clamped into the Main.MaxValuePrecisionScale(12, 2) and
    ''' MinValuePrecisionScale(12, 2) range unless the context is loading.
    ''' </summary>
    Private _total_exc As System.Decimal
    <DataMember()> _
    Public Overridable Property total_exc() As System.Decimal
        Get
            Return Me._total_exc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            ' An input above the upper bound is replaced by that bound before PropertyModify; the
            ' lower-bound line works the same way.
            If (value > Main.MaxValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If (value < Main.MinValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            Dim _newvalue As Object = PropertyModify("total_exc", value)
            value = _newvalue
            If (Me._total_exc <> value) Then _changed = True
            If _changed Then
                Me._total_exc = value


                PropertyHasChanged("total_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same bounds and change rules as total_exc; total_inc is not derived from total_exc and
    ''' vat_amount here.
    ''' </summary>
    Private _total_inc As System.Decimal
    <DataMember()> _
    Public Overridable Property total_inc() As System.Decimal
        Get
            Return Me._total_inc
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If (value > Main.MaxValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If (value < Main.MinValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            Dim _newvalue As Object = PropertyModify("total_inc", value)
            value = _newvalue
            If (Me._total_inc <> value) Then _changed = True
            If _changed Then
                Me._total_inc = value


                PropertyHasChanged("total_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal amount with the same clamp and comparison as the totals.
    ''' </summary>
    Private _vat_amount As System.Decimal
    <DataMember()> _
    Public Overridable Property vat_amount() As System.Decimal
        Get
            Return Me._vat_amount
        End Get
        Set(ByVal value As System.Decimal)
            Dim _changed As Boolean = False
            If (value > Main.MaxValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            If (value < Main.MinValuePrecisionScale(12, 2)) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            Dim _newvalue As Object = PropertyModify("vat_amount", value)
            value = _newvalue
            If (Me._vat_amount <> value) Then _changed = True
            If _changed Then
                Me._vat_amount = value


                PropertyHasChanged("vat_amount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into C_BRANCHES; its cache is _Branch.
    ''' </summary>
    Private _branchno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property branchno() As System.Nullable(Of System.Int32)
        Get
            Return Me._branchno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 becomes an empty branch key.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("branchno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._branchno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._branchno) Then
                _changed = True
            End If
            If _changed Then
                ' Checked against C_BRANCHES under the usual conditions.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' Old branch object dropped for the new key.
                Me._Branch = Nothing

                Me._branchno = value


                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached C_BRANCHES record for branchno.
    ''' </summary>
    Private _Branch As melredor.Common.C_Branches = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get
            ' Empty branch key returns Nothing; otherwise cached, lazily loaded, or an exception.
            If Me._branchno Is Nothing Then Return Nothing
            If Me._Branch Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadBranch(False, False)
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return Me._Branch
        End Get
    End Property

    Public ReadOnly Property branchno_NiceID() As String
        Get
            If Not branchno.HasValue Then Return Nothing
            Return branchno.ToString
        End Get
    End Property

    Public Function isloadedBranch() As Boolean
        If Me._Branch Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBranch()
        Me._Branch = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadAudit for branchno and _Branch.
    ''' </summary>
    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If
        If Me._branchno Is Nothing Then
            Me._Branch = Nothing
            Exit Sub
        End If
        If Not Me._Branch Is Nothing Then
            If Not reload Then
                ' A cached branch with a different key falls through to a refetch.
                If Not Me._Branch Is Nothing AndAlso DirectCast(Me._Branch, melredor.DD.Common.C_Branches).__primarykey <> Me._branchno Then
                ElseIf Not Me._Branch Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(Me._branchno)
        Else
            Me._Branch = ddx.Load(Of melredor.Common.C_Branches)(Me._branchno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the branch object and branchno together.
    ''' </summary>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
        Dim _propertychanged As Boolean = False
        If Me.isloadedBranch Then
            If Not Me.Branch Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Branch = ob
        If ob Is Nothing Then
            Me._branchno = Nothing
        ElseIf Not Me._branchno Is Nothing AndAlso Me._branchno = DirectCast(ob, melredor.DD.Common.C_Branches).__primarykey Then
            _propertychanged = False
        Else
            ' A new branch number is taken from the object's key and reported as "branchno".
            Me._branchno = Convert.ToInt32(DirectCast(ob, melredor.DD.Common.C_Branches).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("branchno")
    End Sub

    ''' <summary>
    ''' Nullable key into STOCK_WAREHOUSE; its cache is _Sending_Warehouse.
    ''' </summary>
    Private _sending_warehouseno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property sending_warehouseno() As System.Nullable(Of System.Int32)
        Get
            Return Me._sending_warehouseno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 unlinks the warehouse.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("sending_warehouseno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._sending_warehouseno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._sending_warehouseno) Then
                _changed = True
            End If
            If _changed Then
                ' Checked against STOCK_WAREHOUSE before the key is stored.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' The cached warehouse is cleared so the getter cannot return the previous one.
                Me._Sending_Warehouse = Nothing

                Me._sending_warehouseno = value


                PropertyHasChanged("sending_warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached STOCK_WAREHOUSE record for sending_warehouseno.
    ''' </summary>
    Private _Sending_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Sending_Warehouse() As melredor.Stock.Stock_Warehouse
        Get
            ' Nothing for an empty key, otherwise cached, lazily loaded, or an exception.
            If Me._sending_warehouseno Is Nothing Then Return Nothing
            If Me._Sending_Warehouse Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadSending_Warehouse(False, False)
                Else
                    Throw New Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return Me._Sending_Warehouse
        End Get
    End Property

    Public ReadOnly Property sending_warehouseno_NiceID() As String
        Get
            If Not sending_warehouseno.HasValue Then Return Nothing
            Return sending_warehouseno.ToString
        End Get
    End Property

    Public Function isloadedSending_Warehouse() As Boolean
        If Me._Sending_Warehouse Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSending_Warehouse()
        Me._Sending_Warehouse = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadAudit for sending_warehouseno.
    ''' </summary>
    Public Sub loadSending_Warehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSending_Warehouse")
            End If
        End If
        If Me._sending_warehouseno Is Nothing Then
            Me._Sending_Warehouse = Nothing
            Exit Sub
        End If
        If Not Me._Sending_Warehouse Is Nothing Then
            If Not reload Then
                ' A key mismatch falls through to a refetch.
                If Not Me._Sending_Warehouse Is Nothing AndAlso DirectCast(Me._Sending_Warehouse, melredor.DD.Stock.Stock_Warehouse).__primarykey <> Me._sending_warehouseno Then
                ElseIf Not Me._Sending_Warehouse Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Sending_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(Me._sending_warehouseno)
        Else
            Me._Sending_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(Me._sending_warehouseno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the warehouse object and key together, without an existence check.
    ''' </summary>
    Public Sub setSending_Warehouse(ob As melredor.Stock.Stock_Warehouse)
        Dim _propertychanged As Boolean = False
        If Me.isloadedSending_Warehouse Then
            If Not Me.Sending_Warehouse Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Sending_Warehouse = ob
        If ob Is Nothing Then
            Me._sending_warehouseno = Nothing
        ElseIf Not Me._sending_warehouseno Is Nothing AndAlso Me._sending_warehouseno = DirectCast(ob, melredor.DD.Stock.Stock_Warehouse).__primarykey Then
            _propertychanged = False
        Else
            ' A new warehouse number comes from the object's key and is reported as
            ' "sending_warehouseno".
            Me._sending_warehouseno = Convert.ToInt32(DirectCast(ob, melredor.DD.Stock.Stock_Warehouse).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("sending_warehouseno")
    End Sub

    ''' <summary>
    ''' Nullable key into C_PROJECTS; its cache is _Project.
    ''' </summary>
    Private _projectno As System.Nullable(Of System.Int32)
    <DataMember()> _
    Public Overridable Property projectno() As System.Nullable(Of System.Int32)
        Get
            Return Me._projectno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' 0 becomes an empty project key.
            If (value.HasValue AndAlso value = 0) Then
                value = Nothing
            End If

            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("projectno", value)
            value = _newvalue
            If Not value.HasValue Then
                If Me._projectno.HasValue Then _changed = True
            ElseIf Not value.Equals(Me._projectno) Then
                _changed = True
            End If
            If _changed Then
                ' Checked against C_PROJECTS under the usual conditions.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [St_Return_To_Supplier]", value))
                ' Old project object dropped for the new key.
                Me._Project = Nothing

                Me._projectno = value


                PropertyHasChanged("projectno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached C_PROJECTS record for projectno.
    ''' </summary>
    Private _Project As melredor.Common.C_Projects = Nothing
    <Browsable(True)> _
    <Newtonsoft.Json.JsonIgnoreAttribute()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Project() As melredor.Common.C_Projects
        Get
            ' Empty project key gives Nothing; otherwise cached, lazily loaded, or an exception.
            If Me._projectno Is Nothing Then Return Nothing
            If Me._Project Is Nothing Then
                If Me.__AutoLoad Then
                    Call Me.loadProject(False, False)
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return Me._Project
        End Get
    End Property

    Public ReadOnly Property projectno_NiceID() As String
        Get
            If Not projectno.HasValue Then Return Nothing
            Return projectno.ToString
        End Get
    End Property

    Public Function isloadedProject() As Boolean
        If Me._Project Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadProject()
        Me._Project = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadAudit for projectno and _Project.
    ''' </summary>
    Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If
        End If
        If Me._projectno Is Nothing Then
            Me._Project = Nothing
            Exit Sub
        End If
        If Not Me._Project Is Nothing Then
            If Not reload Then
                ' A cached project with a different key falls through to a refetch.
                If Not Me._Project Is Nothing AndAlso DirectCast(Me._Project, melredor.DD.Common.C_Projects).__primarykey <> Me._projectno Then
                ElseIf Not Me._Project Is Nothing Then
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            Me._Project = ddx.LoadCached(Of melredor.Common.C_Projects)(Me._projectno)
        Else
            Me._Project = ddx.Load(Of melredor.Common.C_Projects)(Me._projectno)
        End If

    End Sub

    ''' <summary>
    ''' Sets the project object and projectno together.
    ''' </summary>
    Public Sub setProject(ob As melredor.Common.C_Projects)
        Dim _propertychanged As Boolean = False
        If Me.isloadedProject Then
            If Not Me.Project Is ob Then _propertychanged = True Else _propertychanged = False
        Else
            _propertychanged = True
        End If
        Me._Project = ob
        If ob Is Nothing Then
            Me._projectno = Nothing
        ElseIf Not Me._projectno Is Nothing AndAlso Me._projectno = DirectCast(ob, melredor.DD.Common.C_Projects).__primarykey Then
            _propertychanged = False
        Else
            ' projectno empty and an object keyed 31 give projectno 31 and a notification.
            Me._projectno = Convert.ToInt32(DirectCast(ob, melredor.DD.Common.C_Projects).__primarykey)
            _propertychanged = True
        End If

        If _propertychanged = True Then Me.PropertyHasChanged("projectno")
    End Sub

    ''' <summary>
    ''' Flag with the plain boolean setter.
    ''' </summary>
    Private _is_pending As System.Boolean
    <DataMember()> _
    Public Overridable Property is_pending() As System.Boolean
        Get
            Return Me._is_pending
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("is_pending", value)
            value = _newvalue
            If (Me._is_pending <> value) Then _changed = True
            If _changed Then
                Me._is_pending = value


                PropertyHasChanged("is_pending")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag with the plain boolean setter.
    ''' </summary>
    Private _custom_bool_1 As System.Boolean
    <DataMember()> _
    Public Overridable Property custom_bool_1() As System.Boolean
        Get
            Return Me._custom_bool_1
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("custom_bool_1", value)
            value = _newvalue
            If (Me._custom_bool_1 <> value) Then _changed = True
            If _changed Then
                Me._custom_bool_1 = value


                PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag with the plain boolean setter.
    ''' </summary>
    Private _custom_bool_2 As System.Boolean
    <DataMember()> _
    Public Overridable Property custom_bool_2() As System.Boolean
        Get
            Return Me._custom_bool_2
        End Get
        Set(ByVal value As System.Boolean)
            Dim _changed As Boolean = False
            Dim _newvalue As Object = PropertyModify("custom_bool_2", value)
            value = _newvalue
            If (Me._custom_bool_2 <> value) Then _changed = True
            If _changed Then
                Me._custom_bool_2 = value


                PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the name-to-type map passed to SanitizeDictionary, afresh on each call. It lists each
    ''' column and also each navigation property name, 44 entries in all. The 33 given to the
    ''' constructor is only an initial capacity, and the dictionary grows past it.
    ''' </summary>
    Private Shared Function _Fields() As Generic.Dictionary(Of String, System.Type)
        Dim ret As New Generic.Dictionary(Of String, System.Type)(33)
        ret.Add("rtsno", GetType(System.Int32))
        ret.Add("auditno", GetType(System.Nullable(Of System.Int32)))
        ' Navigation names such as Audit are typed as the key, Nullable(Of Int32), not as the
        ' related class.
        ret.Add("Audit", GetType(System.Nullable(Of System.Int32)))
        ret.Add("courier_amount_exc", GetType(System.Decimal))
        ret.Add("courier_amount_inc", GetType(System.Decimal))
        ret.Add("courier_amount_vat", GetType(System.Decimal))
        ret.Add("courier_waybill_date", GetType(System.Nullable(Of System.DateTime)))
        ret.Add("courier_waybillno", GetType(System.String))
        ret.Add("courierno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Courier", GetType(System.Nullable(Of System.Int32)))
        ret.Add("custno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Cust", GetType(System.Nullable(Of System.Int32)))
        ret.Add("customer_contact", GetType(System.String))
        ret.Add("customer_name", GetType(System.String))
        ret.Add("datum", GetType(System.Nullable(Of System.DateTime)))
        ret.Add("description", GetType(System.String))
        ' The column entry is "edit_user", matching _FromDictionary, _ToDictionary and
        ' _FromSQLReader rather than the edit_userno property name.
        ret.Add("edit_user", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Edit_User", GetType(System.Nullable(Of System.Int32)))
        ret.Add("empno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Emp", GetType(System.Nullable(Of System.Int32)))
        ret.Add("grvno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Grv", GetType(System.Nullable(Of System.Int32)))
        ret.Add("is_letter_alone", GetType(System.Boolean))
        ret.Add("jobno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Job", GetType(System.Nullable(Of System.Int32)))
        ret.Add("note", GetType(System.String))
        ret.Add("returned", GetType(System.Boolean))
        ret.Add("sent", GetType(System.Boolean))
        ret.Add("supplier_docdate", GetType(System.Nullable(Of System.DateTime)))
        ret.Add("supplier_docno", GetType(System.String))
        ret.Add("supplierno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Supplier", GetType(System.Nullable(Of System.Int32)))
        ret.Add("total_exc", GetType(System.Decimal))
        ret.Add("total_inc", GetType(System.Decimal))
        ret.Add("vat_amount", GetType(System.Decimal))
        ret.Add("branchno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Branch", GetType(System.Nullable(Of System.Int32)))
        ret.Add("sending_warehouseno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Sending_Warehouse", GetType(System.Nullable(Of System.Int32)))
        ret.Add("projectno", GetType(System.Nullable(Of System.Int32)))
        ret.Add("Project", GetType(System.Nullable(Of System.Int32)))
        ret.Add("is_pending", GetType(System.Boolean))
        ret.Add("custom_bool_1", GetType(System.Boolean))
        ret.Add("custom_bool_2", GetType(System.Boolean))
        Return ret
    End Function
    ''' <summary>
    ''' Passes a fresh _Fields map and the caller's dictionary to SanitizeDictionary and returns its
    ''' result unchanged.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Fills backing fields straight from a name-keyed dictionary, bypassing every setter: no
    ''' PropertyModify, clamping, truncation, zero-to-empty rule, existence check or
    ''' PropertyHasChanged. Cached related objects are left as they were. Absent keys leave their
    ''' field untouched, so a partial dictionary updates only the columns it lists.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' With sanitize set, the dictionary is replaced by the result of _SanitizeDictionary;
        ' otherwise each value must already convert to its field's type.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One variable receives every lookup in turn; each successful TryGetValue overwrites it,
        ' and a failed lookup skips its block.
        Dim ret As Object = Nothing
        If dict.TryGetValue("rtsno", ret) Then
            ' DBNull marks a database null. Assigning Nothing to the Int32 key stores 0, the VB
            ' default for Integer.
            If ret Is DBNull.Value Then
                Me._rtsno = Nothing
            Else
                ' The Object value is converted implicitly to the field's type; a value of an
                ' incompatible type throws at this point.
                Me._rtsno = ret
            End If
        End If
        If dict.TryGetValue("auditno", ret) Then
            If ret Is DBNull.Value Then
                ' For a nullable key DBNull becomes an empty key, the same state the setter
                ' produces from 0.
                Me._auditno = Nothing
            Else
                Me._auditno = ret
            End If
        End If
        If dict.TryGetValue("courier_amount_exc", ret) Then
            If ret Is DBNull.Value Then
                ' On a non-nullable Decimal, Nothing stores 0, so a null amount reads back as 0.
                Me._courier_amount_exc = Nothing
            Else
                ' The value is stored without the setter's clamp.
                Me._courier_amount_exc = ret
            End If
        End If
        If dict.TryGetValue("courier_amount_inc", ret) Then
            If ret Is DBNull.Value Then
                Me._courier_amount_inc = Nothing
            Else
                Me._courier_amount_inc = ret
            End If
        End If
        If dict.TryGetValue("courier_amount_vat", ret) Then
            If ret Is DBNull.Value Then
                Me._courier_amount_vat = Nothing
            Else
                Me._courier_amount_vat = ret
            End If
        End If
        If dict.TryGetValue("courier_waybill_date", ret) Then
            If ret Is DBNull.Value Then
                Me._courier_waybill_date = Nothing
            Else
                Me._courier_waybill_date = ret
            End If
        End If
        If dict.TryGetValue("courier_waybillno", ret) Then
            If ret Is DBNull.Value Then
                Me._courier_waybillno = Nothing
            Else
                ' Strings are stored as given, so this path does not apply the setter's
                ' 100-character cut.
                Me._courier_waybillno = ret
            End If
        End If
        If dict.TryGetValue("courierno", ret) Then
            If ret Is DBNull.Value Then
                Me._courierno = Nothing
            Else
                Me._courierno = ret
            End If
        End If
        If dict.TryGetValue("custno", ret) Then
            If ret Is DBNull.Value Then
                Me._custno = Nothing
            Else
                Me._custno = ret
            End If
        End If
        If dict.TryGetValue("customer_contact", ret) Then
            If ret Is DBNull.Value Then
                Me._customer_contact = Nothing
            Else
                Me._customer_contact = ret
            End If
        End If
        If dict.TryGetValue("customer_name", ret) Then
            If ret Is DBNull.Value Then
                Me._customer_name = Nothing
            Else
                Me._customer_name = ret
            End If
        End If
        If dict.TryGetValue("datum", ret) Then
            If ret Is DBNull.Value Then
                Me._datum = Nothing
            Else
                Me._datum = ret
            End If
        End If
        If dict.TryGetValue("description", ret) Then
            If ret Is DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description = ret
            End If
        End If
        ' Reads key "edit_user" into _edit_userno; an entry named "edit_userno" would not be
        ' picked up.
        If dict.TryGetValue("edit_user", ret) Then
            If ret Is DBNull.Value Then
                Me._edit_userno = Nothing
            Else
                Me._edit_userno = ret
            End If
        End If
        If dict.TryGetValue("empno", ret) Then
            If ret Is DBNull.Value Then
                Me._empno = Nothing
            Else
                Me._empno = ret
            End If
        End If
        If dict.TryGetValue("grvno", ret) Then
            If ret Is DBNull.Value Then
                Me._grvno = Nothing
            Else
                Me._grvno = ret
            End If
        End If
        If dict.TryGetValue("is_letter_alone", ret) Then
            If ret Is DBNull.Value Then
                ' A null flag becomes False.
                Me._is_letter_alone = Nothing
            Else
                Me._is_letter_alone = ret
            End If
        End If
        If dict.TryGetValue("jobno", ret) Then
            If ret Is DBNull.Value Then
                Me._jobno = Nothing
            Else
                Me._jobno = ret
            End If
        End If
        If dict.TryGetValue("note", ret) Then
            If ret Is DBNull.Value Then
                Me._note = Nothing
            Else
                Me._note = ret
            End If
        End If
        If dict.TryGetValue("returned", ret) Then
            If ret Is DBNull.Value Then
                Me._returned = Nothing
            Else
                Me._returned = ret
            End If
        End If
        If dict.TryGetValue("sent", ret) Then
            If ret Is DBNull.Value Then
                Me._sent = Nothing
            Else
                Me._sent = ret
            End If
        End If
        If dict.TryGetValue("supplier_docdate", ret) Then
            If ret Is DBNull.Value Then
                Me._supplier_docdate = Nothing
            Else
                Me._supplier_docdate = ret
            End If
        End If
        If dict.TryGetValue("supplier_docno", ret) Then
            If ret Is DBNull.Value Then
                Me._supplier_docno = Nothing
            Else
                Me._supplier_docno = ret
            End If
        End If
        If dict.TryGetValue("supplierno", ret) Then
            If ret Is DBNull.Value Then
                Me._supplierno = Nothing
            Else
                Me._supplierno = ret
            End If
        End If
        If dict.TryGetValue("total_exc", ret) Then
            If ret Is DBNull.Value Then
                ' A null total becomes 0.
                Me._total_exc = Nothing
            Else
                Me._total_exc = ret
            End If
        End If
        If dict.TryGetValue("total_inc", ret) Then
            If ret Is DBNull.Value Then
                Me._total_inc = Nothing
            Else
                Me._total_inc = ret
            End If
        End If
        If dict.TryGetValue("vat_amount", ret) Then
            If ret Is DBNull.Value Then
                Me._vat_amount = Nothing
            Else
                Me._vat_amount = ret
            End If
        End If
        If dict.TryGetValue("branchno", ret) Then
            If ret Is DBNull.Value Then
                Me._branchno = Nothing
            Else
                Me._branchno = ret
            End If
        End If
        If dict.TryGetValue("sending_warehouseno", ret) Then
            If ret Is DBNull.Value Then
                Me._sending_warehouseno = Nothing
            Else
                Me._sending_warehouseno = ret
            End If
        End If
        If dict.TryGetValue("projectno", ret) Then
            If ret Is DBNull.Value Then
                Me._projectno = Nothing
            Else
                Me._projectno = ret
            End If
        End If
        If dict.TryGetValue("is_pending", ret) Then
            If ret Is DBNull.Value Then
                Me._is_pending = Nothing
            Else
                Me._is_pending = ret
            End If
        End If
        If dict.TryGetValue("custom_bool_1", ret) Then
            If ret Is DBNull.Value Then
                Me._custom_bool_1 = Nothing
            Else
                Me._custom_bool_1 = ret
            End If
        End If
        If dict.TryGetValue("custom_bool_2", ret) Then
            If ret Is DBNull.Value Then
                Me._custom_bool_2 = Nothing
            Else
                Me._custom_bool_2 = ret
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports each column's backing field under its column name, with "edit_user" for edit_userno.
    ''' Cached related objects are not included, and empty nullable fields box to Nothing rather
    ''' than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
        ' The capacity of 33 equals the number of entries added below, one per column.
        Dim ret As New Generic.Dictionary(Of String, Object)(33)
        ret.Add("rtsno", Me._rtsno)
        ' An empty auditno boxes to Nothing; a filled one boxes to a plain Int32.
        ret.Add("auditno", Me._auditno)
        ret.Add("courier_amount_exc", Me._courier_amount_exc)
        ret.Add("courier_amount_inc", Me._courier_amount_inc)
        ret.Add("courier_amount_vat", Me._courier_amount_vat)
        ret.Add("courier_waybill_date", Me._courier_waybill_date)
        ret.Add("courier_waybillno", Me._courier_waybillno)
        ret.Add("courierno", Me._courierno)
        ret.Add("custno", Me._custno)
        ret.Add("customer_contact", Me._customer_contact)
        ret.Add("customer_name", Me._customer_name)
        ret.Add("datum", Me._datum)
        ret.Add("description", Me._description)
        ' Key "edit_user" here lets _FromDictionary read this dictionary back.
        ret.Add("edit_user", Me._edit_userno)
        ret.Add("empno", Me._empno)
        ret.Add("grvno", Me._grvno)
        ret.Add("is_letter_alone", Me._is_letter_alone)
        ret.Add("jobno", Me._jobno)
        ret.Add("note", Me._note)
        ret.Add("returned", Me._returned)
        ret.Add("sent", Me._sent)
        ret.Add("supplier_docdate", Me._supplier_docdate)
        ret.Add("supplier_docno", Me._supplier_docno)
        ret.Add("supplierno", Me._supplierno)
        ret.Add("total_exc", Me._total_exc)
        ret.Add("total_inc", Me._total_inc)
        ret.Add("vat_amount", Me._vat_amount)
        ret.Add("branchno", Me._branchno)
        ret.Add("sending_warehouseno", Me._sending_warehouseno)
        ret.Add("projectno", Me._projectno)
        ret.Add("is_pending", Me._is_pending)
        ret.Add("custom_bool_1", Me._custom_bool_1)
        ret.Add("custom_bool_2", Me._custom_bool_2)
        Return ret
    End Function

    ''' <summary>
    ''' Fills backing fields from the reader's current row. colidx maps column names to ordinals, so
    ''' columns absent from the query are skipped and keep their previous values. Like
    ''' _FromDictionary it bypasses the setters, so no notification, existence check or cache
    ''' invalidation happens.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
        ' Reused for every lookup; each TryGetValue overwrites it.
        Dim idx As Integer = 0
        If colidx.TryGetValue("rtsno", idx) Then
            ' IsDBNull is tested before each typed getter, because the typed getters cannot return
            ' a database null.
            If reader.IsDBNull(idx) Then
                Me._rtsno = Nothing
            Else
                ' The key is read with GetInt32 and stored without going through the rtsno setter.
                Me._rtsno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._auditno = Nothing
            Else
                ' A filled column gives a key with a value; even 0 is stored as is, since the
                ' zero-to-empty rule lives only in the setter.
                Me._auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("courier_amount_exc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._courier_amount_exc = Nothing
            Else
                ' Values above Main.MaxValuePrecisionScale(12, 2) are capped with Math.Min. Only
                ' the upper bound is applied on this path, and a null amount becomes 0.
                Me._courier_amount_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("courier_amount_inc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._courier_amount_inc = Nothing
            Else
                Me._courier_amount_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("courier_amount_vat", idx) Then
            If reader.IsDBNull(idx) Then
                Me._courier_amount_vat = Nothing
            Else
                Me._courier_amount_vat = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("courier_waybill_date", idx) Then
            If reader.IsDBNull(idx) Then
                Me._courier_waybill_date = Nothing
            Else
                ' Dates are stored as the reader returns them.
                Me._courier_waybill_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("courier_waybillno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._courier_waybillno = Nothing
            Else
                ' Text is stored as read, with no length cut.
                Me._courier_waybillno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("courierno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._courierno = Nothing
            Else
                Me._courierno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custno = Nothing
            Else
                Me._custno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("customer_contact", idx) Then
            If reader.IsDBNull(idx) Then
                Me._customer_contact = Nothing
            Else
                Me._customer_contact = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("customer_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._customer_name = Nothing
            Else
                Me._customer_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("datum", idx) Then
            If reader.IsDBNull(idx) Then
                Me._datum = Nothing
            Else
                Me._datum = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                Me._description = Nothing
            Else
                Me._description = reader.GetString(idx)
            End If
        End If
        ' Column "edit_user" feeds _edit_userno, as in the dictionary mappings.
        If colidx.TryGetValue("edit_user", idx) Then
            If reader.IsDBNull(idx) Then
                Me._edit_userno = Nothing
            Else
                Me._edit_userno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empno = Nothing
            Else
                Me._empno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("grvno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._grvno = Nothing
            Else
                Me._grvno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("is_letter_alone", idx) Then
            If reader.IsDBNull(idx) Then
                ' A null flag column reads as False.
                Me._is_letter_alone = Nothing
            Else
                Me._is_letter_alone = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("jobno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._jobno = Nothing
            Else
                Me._jobno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                Me._note = Nothing
            Else
                Me._note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("returned", idx) Then
            If reader.IsDBNull(idx) Then
                Me._returned = Nothing
            Else
                Me._returned = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("sent", idx) Then
            If reader.IsDBNull(idx) Then
                Me._sent = Nothing
            Else
                Me._sent = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_docdate", idx) Then
            If reader.IsDBNull(idx) Then
                Me._supplier_docdate = Nothing
            Else
                Me._supplier_docdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_docno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._supplier_docno = Nothing
            Else
                Me._supplier_docno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._supplierno = Nothing
            Else
                Me._supplierno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("total_exc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._total_exc = Nothing
            Else
                ' Same upper cap as the courier amounts; a null total becomes 0.
                Me._total_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("total_inc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._total_inc = Nothing
            Else
                Me._total_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("vat_amount", idx) Then
            If reader.IsDBNull(idx) Then
                Me._vat_amount = Nothing
            Else
                ' VAT amount capped the same way.
                Me._vat_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._branchno = Nothing
            Else
                Me._branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("sending_warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._sending_warehouseno = Nothing
            Else
                ' Warehouse key read as Int32; a null column leaves it empty.
                Me._sending_warehouseno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._projectno = Nothing
            Else
                Me._projectno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("is_pending", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_pending = Nothing
            Else
                Me._is_pending = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool_1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool_1 = Nothing
            Else
                Me._custom_bool_1 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool_2", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custom_bool_2 = Nothing
            Else
                ' Last column; after this every column named in colidx has been copied into its
                ' field.
                Me._custom_bool_2 = reader.GetBoolean(idx)
            End If
        End If
    End Sub
End Class
End Namespace
