' Holds one goods-receiving record in memory and works against a data context reached through
' _ddx. Each public setter passes the value through PropertyModify, caps decimals or truncates
' text, then stores the result and raises PropertyHasChanged when it differs from the field or,
' for text, was truncated. The ten key setters also turn 0 into null, may ask the context whether
' the number exists, and empty the paired linked-object field; the getter refills it under
' __AutoLoad, loadX refills it on request, and setX assigns an object and its key in one step.
' _FromDictionary and _FromSQLReader write the backing fields directly without calling the
' setters, _ToDictionary copies them out under the same keys, and _Fields tells
' _SanitizeDictionary which type each key should carry.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
''' Record for one ST_GOODS_RECEIVING row, keyed by grvno. Each foreign key is held twice: as a
''' nullable number field and as a linked object that is loaded lazily. Setting a key through its
''' property clears the linked object, so the next access fetches the record for the new number.
''' </summary>
<Serializable()>
<DataContract()>
Public Class St_Goods_Receiving
    Inherits DDbase

    ''' <summary>
    ''' Backing fields. The setters enforce caps, truncation and key checks, but the dictionary and
    ''' reader loaders write these directly and bypass all of that.
    ''' </summary>
    Private _grvno As Integer
    ''' <summary>
    ''' Both date fields are nullable, so the loaders can keep a database null as Nothing instead of
    ''' a default date. The setters compare them with Nullable.Equals.
    ''' </summary>
    Private _arrived_date As Nullable(Of DateTime)
    ''' <summary>
    ''' Each of the ten nullable Integer fields from here on is a key followed by its linked-object
    ''' field. That object field holds either what the context returned from a load or whatever
    ''' object a setX call passed in.
    ''' </summary>
    Private _auditno As Nullable(Of Integer)
    ''' <summary>
    ''' A linked-object cache: Nothing means not loaded. It is cleared whenever auditno changes
    ''' through its setter.
    ''' </summary>
    Private _Audit As melredor.Common.C_Audit_Trail = Nothing
    ''' <summary>
    ''' Boolean and Decimal fields are not nullable. When either loader meets DBNull it assigns
    ''' Nothing, which stores False or 0.
    ''' </summary>
    Private _completed As Boolean
    ''' <summary>
    ''' Only the setters apply both bounds to amounts. _FromSQLReader applies just the upper bound
    ''' and _FromDictionary applies none, so a field can hold a value that a setter would have
    ''' moved.
    ''' </summary>
    Private _courier_amount_exc As Decimal
    Private _courier_amount_inc As Decimal
    Private _courier_amount_vat As Decimal
    ''' <summary>
    ''' Text limits exist only in the setters: 100 characters for the waybill and the supplier
    ''' document number, 200 for the note and 10 for the cost-distribution method. Both loaders
    ''' store whatever length arrives.
    ''' </summary>
    Private _courier_waybillno As String
    Private _courierno As Nullable(Of Integer)
    ''' <summary>
    ''' _Courier and _Supplier both hold Crmaster records, but each is filled by its own load
    ''' method, even when courierno and supplierno carry the same number.
    ''' </summary>
    Private _Courier As melredor.Supplier.Crmaster = Nothing
    Private _discount_amount As Decimal
    Private _discount_percent As Decimal
    Private _edit_userno As Nullable(Of Integer)
    ''' <summary>
    ''' _Edit_User and _Emp are likewise separate Employees caches, one per key, and emptying one
    ''' never touches the other.
    ''' </summary>
    Private _Edit_User As melredor.Employee.Employees = Nothing
    Private _empno As Nullable(Of Integer)
    Private _Emp As melredor.Employee.Employees = Nothing
    Private _note As String
    Private _orderno As Nullable(Of Integer)
    Private _Order As melredor.Stock.St_Order = Nothing
    Private _rounding As Decimal
    Private _supplier_docno As String
    Private _supplier_invoice_total_inc As Decimal
    Private _supplier_invtotalinc_beforedisc As Decimal
    Private _supplierno As Nullable(Of Integer)
    Private _Supplier As melredor.Supplier.Crmaster = Nothing
    Private _total_exc As Decimal
    Private _total_inc As Decimal
    Private _vat_amount As Decimal
    Private _branchno As Nullable(Of Integer)
    Private _Branch As melredor.Common.C_Branches = Nothing
    Private _supplier_invoice_date As Nullable(Of DateTime)
    Private _supplier_invoice_currencyno As Nullable(Of Integer)
    Private _Supplier_Invoice_Currency As melredor.Common.C_Currency = Nothing
    Private _supplier_invoice_currency_roe As Decimal
    Private _receiving_warehouseno As Nullable(Of Integer)
    Private _Receiving_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
    Private _total_costs_exc As Decimal
    Private _total_supplier_due As Decimal
    Private _projectno As Nullable(Of Integer)
    Private _Project As melredor.Common.C_Projects = Nothing
    Private _distribute_cost_method As String
    Private _is_labels_printed As Boolean

    ''' <summary>
    ''' Table name used for this record.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "ST_GOODS_RECEIVING"
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through grvno, so setting the key raises the grvno notice.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            ' Returns grvno boxed as an Integer, so callers get a number, never Nothing; it reads
            ' 0 until another key has been stored.
            Return grvno
        End Get
        Set(value As Object)
           ' CInt throws when value cannot convert to Integer, e.g. a non-numeric string or
           ' Nothing-free object of another type.
           grvno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Must match the "grvno" key used by the dictionary and reader methods.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "grvno"
        End Get
    End Property

    ''' <summary>
    ''' The key as plain digits, e.g. 1234 gives "1234".
    ''' </summary>
    Public ReadOnly Property grvno_NiceID As String
        Get
            ' A negative key keeps its sign, e.g. -5 gives "-5". No padding or digit grouping is
            ' added.
            Return (grvno.ToString)
        End Get
    End Property

    ''' <summary>
    ''' [Primary Key]
    ''' </summary>
    <DataMember()>
    Public Overridable Property grvno As Integer
        Get
            Return _grvno
        End Get
        Set(value As Integer)
          ' An unchanged value, after PropertyModify, raises no notice.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("grvno", value), Integer) : If _grvno <> value Then __isdirty = True
          ' The field changes before PropertyHasChanged runs, so anything the notice triggers
          ' already sees the new grvno through both the property and __primarykey.
          If __isdirty Then _grvno = value : PropertyHasChanged("grvno")
        End Set
    End Property

    ''' <summary>
    ''' Dates get no cap or truncation. Apart from whatever PropertyModify returns, the value is
    ''' stored as given.
    ''' </summary>
    <DataMember()>
    Public Overridable Property arrived_date As Nullable(Of DateTime)
        Get
            Return _arrived_date
        End Get
        Set(value As Nullable(Of DateTime))
          ' DateTime.Equals compares ticks only. A value differing only in Kind counts as
          ' unchanged and raises no notice. Null to null is also no change.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("arrived_date", value), Nullable(Of DateTime))
          If value.HasValue = False Then
              If _arrived_date.HasValue Then __isdirty = True
          ElseIf value.Equals(_arrived_date) = False Then
              __isdirty = True
          End If
          ' The field is written before the notice, so code run by PropertyHasChanged reads the
          ' new date, not the old one.
          If __isdirty Then _arrived_date = value : PropertyHasChanged("arrived_date")
        End Set
    End Property

    ''' <summary>
    ''' Worked trace: with 5 stored, assigning 5 raises nothing. Assigning 7 runs the C_Audit_Trail
    ''' existence check for 7, then empties _Audit, stores 7 and raises the notice. Assigning 0
    ''' turns into Nothing, skips the check, empties _Audit and clears the key.
    ''' </summary>
    <DataMember()>
    Public Overridable Property auditno As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As Nullable(Of Integer))
        ' A key of 0 means no link: assigning 0 stores Nothing. Assigning Nothing leaves the
        ' comparison as Nothing, so the If does not fire and the null passes through.
        If value = 0 Then value = Nothing
          ' PropertyModify runs before the dirty test. Its return value is what gets compared,
          ' checked and stored.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("auditno", value), Nullable(Of Integer))
          ' HasValue tests what PropertyModify returned. If that hook hands back 0, the
          ' zero-to-null rule has already run, so 0 is kept as a real key.
          If value.HasValue = False Then
              If _auditno.HasValue Then __isdirty = True
          ElseIf value.Equals(_auditno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              ' The existence check needs four things: an attached context, a non-null value, a
              ' context that is not loading, and __checkForeignExists enabled. The check throws
              ' before any field changes, so a rejected number leaves the old key and loaded
              ' object in place.
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              ' Clearing _Audit keeps the loaded object in step with the key. Without it, Audit
              ' would keep returning the record for the old number.
              _Audit = Nothing : _auditno = value : PropertyHasChanged("auditno")
          End If
        End Set
    End Property

    ''' <summary>
    ''' JsonIgnore and IgnoreDataMember keep the linked object out of JSON and data-contract output,
    ''' so only the auditno number is written. Browsable(True) keeps the object visible to property
    ''' grids.
    ''' </summary>
    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
    Get
        ' No key returns Nothing without touching the database.
        If (_auditno.HasValue = False) Then Return Nothing
            ' When not loaded, the getter loads under __AutoLoad and throws otherwise. Callers
            ' without auto-load must call loadAudit first. If loadAudit returns early because no
            ' context is attached, this returns Nothing although auditno is set.
            If (_Audit Is Nothing) Then
                ' The auto-load path calls loadAudit with its defaults, so it uses Load, never
                ' LoadCached, and never forces a reload. Call loadAudit directly to take the
                ' cached path.
                If (__AutoLoad) Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
        ' If the context handed back Nothing, _Audit stays empty, so under __AutoLoad every later
        ' read of Audit calls loadAudit again.
        Return _Audit
   End Get
    End Property

    Public ReadOnly Property auditno_NiceID As String
    Get
        ' Nothing when there is no link; otherwise the number as digits, e.g. 42 gives "42".
        If (auditno.HasValue = False) Then Return Nothing
        ' Reads through the Overridable auditno property rather than the field, so a subclass that
        ' overrides auditno also changes this text.
        Dim d as Nullable(Of Integer) = auditno
        Return d.ToString
    End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is held. It does not check that the object's key equals
    ''' auditno.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Drops the held object but keeps auditno. The next Audit access reloads it or throws,
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadAudit()
        ' Only the cache is emptied. No notice is raised and auditno keeps its number.
        _Audit = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when a matching object is held. cached picks LoadCached over
    ''' Load.
    ''' </summary>
    Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' The context is read into a local once, so the null test and the fetch below use the same
        ' reference.
        Dim ddx As MelreDorContext = Me._ddx
        ' With no context, this returns silently under __AutoLoad and throws otherwise.
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadAudit")
        ' A missing key also empties the cache. An object held from an earlier key therefore
        ' cannot outlive a load call made after auditno was cleared directly in a loader.
        If Not (_auditno.HasValue) Then _Audit = Nothing : Exit Sub

        ' The fetch is skipped only when an object is held, reload is False and the held object's
        ' key equals auditno. A held object for a different key is replaced.
        If _Audit IsNot Nothing Then If reload = False Then If _Audit Is Nothing = False AndAlso (CType(_Audit, MelreDor.DD.Common.C_Audit_Trail).__primarykey <> _auditno) = False Then Exit Sub
        ' The context's result is stored as it comes. If the record is missing and the context
        ' returns Nothing, isloadedAudit stays False afterwards.
        If cached Then _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno) Else _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)

    End Sub

    ''' <summary>
    ''' Sets the linked object and its key together. Unlike the auditno setter, this skips the
    ''' zero-to-null rule, the PropertyModify hook and the existence check. The key comes from
    ''' ob.__primarykey.
    ''' </summary>
    Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
        Dim changed As Boolean
         ' Worked trace: with auditno 5 and object A held, setAudit(A) finds the same instance
         ' here, then the key test confirms 5, so no notice is raised.
         If Me.isloadedAudit Then
            ' The object is already loaded, so reading Me.Audit here triggers no load. Identity,
            ' not equality, decides this first guess at changed.
            If Not (Me.Audit Is ob) Then changed = True Else changed = False
        Else
            ' Nothing is held, as on a fresh record or after unloadAudit, so the first guess is a
            ' change. The key test below may still reset it.
            changed = True
        End If
        ' The object is stored before the key is worked out. If the CType to Integer below throws,
        ' _Audit already holds ob while auditno keeps its old number.
        _Audit = ob
        ' Passing Nothing always ends with changed True. Either no object was held, or the held
        ' one is not Nothing, so clearing always raises the auditno notice.
        If (ob Is Nothing) Then
            ' Clearing the key as well leaves both fields empty together, so the Audit getter then
            ' returns Nothing without any fetch.
            _auditno = Nothing
        Else
            ' With a key already stored, the late-bound comparison below decides whether anything
            ' changed. With no key stored, any object counts as a change.
            If (_auditno.HasValue) Then
             ' A late-bound Object comparison. An equal key means no notice, even when ob is a
             ' different instance from the one held.
             If (CType(_auditno, Object) = CType(ob, MelreDor.DD.Common.C_Audit_Trail).__primarykey) Then
                changed = False
             Else
                ' The CType to Integer throws if the linked record's key cannot convert to
                ' Integer.
                _auditno = CType(CType(ob, MelreDor.DD.Common.C_Audit_Trail).__primarykey, Integer)
                changed = True
             End If
            Else
                ' Worked trace: with auditno null, an object whose key is 9 stores 9 and raises
                ' the auditno notice.
                _auditno = CType(CType(ob, MelreDor.DD.Common.C_Audit_Trail).__primarykey, Integer)
                changed = True
            End If
        End If
        ' Only the key has a notice. No notice is raised when only the object instance changes and
        ' the key stays the same.
        If (changed = True)  Then PropertyHasChanged("auditno")
    End Sub
    ''' <summary>
    ''' Boolean setters have no cap. After PropertyModify, the plain &lt;&gt; test decides whether
    ''' the notice fires.
    ''' </summary>
    <DataMember()>
    Public Overridable Property completed As Boolean
        Get
            Return _completed
        End Get
        Set(value As Boolean)
          ' PropertyModify returns Object, so CType brings the result back to Boolean. A result
          ' that cannot convert throws InvalidCastException before the field is touched.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("completed", value), Boolean) : If _completed <> value Then __isdirty = True
          If __isdirty Then _completed = value : PropertyHasChanged("completed")
        End Set
    End Property

    ''' <summary>
    ''' Worked trace: with no context attached, a value above MaxValuePrecisionScale(12, 2) is
    ''' stored as that maximum. Assigning the same oversized value again caps to the same number and
    ''' raises nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property courier_amount_exc As Decimal
        Get
            Return _courier_amount_exc
        End Get
        Set(value As Decimal)
          ' Amounts are capped to the bounds from MaxValuePrecisionScale and
          ' MinValuePrecisionScale for precision 12 and scale 2. The cap is skipped while the
          ' context is loading, so values from the store are kept as they are. With no context
          ' attached, the cap always applies.
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          ' Capping happens before PropertyModify, so whatever the hook returns is stored without
          ' a second cap.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("courier_amount_exc", value), Decimal) : If _courier_amount_exc <> value Then __isdirty = True
          ' Decimal <> compares numeric value, not scale. Assigning 1.50 over a stored 1.5 raises
          ' no notice, and the field keeps 1.5.
          If __isdirty Then _courier_amount_exc = value : PropertyHasChanged("courier_amount_exc")
        End Set
    End Property

    ''' <summary>
    ''' No setter here derives one courier amount from the others. The exc, inc and vat amounts are
    ''' each capped and stored as given.
    ''' </summary>
    <DataMember()>
    Public Overridable Property courier_amount_inc As Decimal
        Get
            Return _courier_amount_inc
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("courier_amount_inc", value), Decimal) : If _courier_amount_inc <> value Then __isdirty = True
          If __isdirty Then _courier_amount_inc = value : PropertyHasChanged("courier_amount_inc")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property courier_amount_vat As Decimal
        Get
            Return _courier_amount_vat
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("courier_amount_vat", value), Decimal) : If _courier_amount_vat <> value Then __isdirty = True
          If __isdirty Then _courier_amount_vat = value : PropertyHasChanged("courier_amount_vat")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property courier_waybillno As String
        Get
            Return _courier_waybillno
        End Get
        Set(value As String)
            Dim __isdirty As Boolean = False
            ' Text over 100 characters keeps its first 100; a 150-character waybill loses its last
            ' 50. A truncated value always counts as changed, even when the first 100 characters
            ' equal the stored text. Truncation runs before PropertyModify, so the hook's result
            ' is not truncated again.
            If value IsNot Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : __isdirty = True
            ' PropertyModify receives the already truncated text. CType to String lets it return
            ' Nothing, which then clears a stored waybill.
            value = CType(PropertyModify("courier_waybillno", value), String)
            ' String.Equals here is ordinal and case-sensitive, so replacing "ab12" with "AB12"
            ' marks the field dirty.
            If value Is Nothing Then
                If _courier_waybillno IsNot Nothing Then __isdirty = True
            ElseIf value.Equals(_courier_waybillno) = False Then
                __isdirty = True
            End If
            If __isdirty Then _courier_waybillno = value : PropertyHasChanged("courier_waybillno")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property courierno As Nullable(Of Integer)
        Get
            Return _courierno
        End Get
        Set(value As Nullable(Of Integer))
        ' Same rules as auditno: 0 becomes Nothing, and the number must exist as a Crmaster record
        ' unless loading or checks are off.
        If value = 0 Then value = Nothing
          ' The zero-to-null rule has already run, so assigning 0 to an unset courierno is null
          ' over null and raises nothing.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("courierno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _courierno.HasValue Then __isdirty = True
          ElseIf value.Equals(_courierno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              ' courierno and supplierno both point at Crmaster, so either can hold any Crmaster
              ' number.
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Supplier.Crmaster)(value) = False Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              ' Only _Courier is emptied. A loaded _Supplier is left alone even when both keys
              ' name the same Crmaster record.
              _Courier = Nothing : _courierno = value : PropertyHasChanged("courierno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Courier As melredor.Supplier.Crmaster
    Get
        ' Same lazy-load rules as Audit: Nothing without a key, a load under __AutoLoad, otherwise
        ' a throw.
        If (_courierno.HasValue = False) Then Return Nothing
            If (_Courier Is Nothing) Then
                If (__AutoLoad) Then
                    loadCourier()
                Else
                    Throw New Exception("Attempted to access Courier before calling loadCourier [CRMASTER]")
                End If
            End If
        Return _Courier
   End Get
    End Property

    Public ReadOnly Property courierno_NiceID As String
    Get
        If (courierno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = courierno
        Return d.ToString
    End Get
    End Property

    ''' <summary>
    ''' True after a successful loadCourier or a setCourier with an object. False after
    ''' unloadCourier, setCourier(Nothing), a change through the courierno setter, or a load whose
    ''' result was Nothing.
    ''' </summary>
    Public Function isloadedCourier() As Boolean
        If _Courier Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' After _FromDictionary or _FromSQLReader has written a new courierno, calling this makes the
    ''' next Courier read fetch the record for that number instead of returning the old one.
    ''' </summary>
    Public Sub unloadCourier()
        _Courier = Nothing
    End Sub

    ''' <summary>
    ''' The Courier getter calls this with no arguments, so only direct callers reach the reload and
    ''' cached paths.
    ''' </summary>
    Public Sub loadCourier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        ' A direct call without a context under __AutoLoad returns without touching _Courier. A
        ' held object stays held, and an empty one stays empty, so the getter then returns
        ' Nothing.
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadCourier")
        If Not (_courierno.HasValue) Then _Courier = Nothing : Exit Sub

        ' Skips the fetch only for a held Crmaster whose key still equals courierno and when
        ' reload is False.
        If _Courier IsNot Nothing Then If reload = False Then If _Courier Is Nothing = False AndAlso (CType(_Courier, MelreDor.DD.Supplier.Crmaster).__primarykey <> _courierno) = False Then Exit Sub
        ' HasValue is known True at this point, so Load and LoadCached always receive a real
        ' number here.
        If cached Then _Courier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_courierno) Else _Courier = ddx.Load(Of melredor.Supplier.Crmaster)(_courierno)

    End Sub

    ''' <summary>
    ''' Sets Courier and courierno together, bypassing the courierno setter's zero-to-null rule,
    ''' hook and existence check. Passing Nothing always raises the courierno notice.
    ''' </summary>
    Public Sub setCourier(ob As melredor.Supplier.Crmaster)
        Dim changed As Boolean
         ' isloadedCourier is tested first so that reading Me.Courier below can neither start a
         ' fetch nor throw when __AutoLoad is off.
         If Me.isloadedCourier Then
            If Not (Me.Courier Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Courier = ob
        ' setCourier(Nothing) empties both the object and the key, so Courier then returns Nothing
        ' without a fetch.
        If (ob Is Nothing) Then
            _courierno = Nothing
        Else
            If (_courierno.HasValue) Then
             ' Both sides are Objects, so = is resolved at run time and compares values. A stored
             ' 12 matches a boxed 12 from __primarykey even though the two are separate boxes.
             If (CType(_courierno, Object) = CType(ob, MelreDor.DD.Supplier.Crmaster).__primarykey) Then
                changed = False
             Else
                _courierno = CType(CType(ob, MelreDor.DD.Supplier.Crmaster).__primarykey, Integer)
                changed = True
             End If
            Else
                _courierno = CType(CType(ob, MelreDor.DD.Supplier.Crmaster).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("courierno")
    End Sub
    <DataMember()>
    Public Overridable Property discount_amount As Decimal
        Get
            Return _discount_amount
        End Get
        Set(value As Decimal)
          ' Same scale-2 cap as the courier amounts, skipped while the context is loading.
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          ' A negative discount_amount is kept down to MinValuePrecisionScale(12, 2). Nothing here
          ' ties it to discount_percent or to the totals.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("discount_amount", value), Decimal) : If _discount_amount <> value Then __isdirty = True
          If __isdirty Then _discount_amount = value : PropertyHasChanged("discount_amount")
        End Set
    End Property

    ''' <summary>
    ''' Only the bounds use scale 4. Apart from what PropertyModify returns, this setter does no
    ''' rounding, so 12.34567 within the bounds is stored with all five places.
    ''' </summary>
    <DataMember()>
    Public Overridable Property discount_percent As Decimal
        Get
            Return _discount_percent
        End Get
        Set(value As Decimal)
          ' Scale 4 here, unlike the scale-2 money amounts, so more decimal places survive.
          If value > Main.MaxValuePrecisionScale(12, 4) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 4)
          If value < Main.MinValuePrecisionScale(12, 4) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 4)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("discount_percent", value), Decimal) : If _discount_percent <> value Then __isdirty = True
          If __isdirty Then _discount_percent = value : PropertyHasChanged("discount_percent")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property edit_userno As Nullable(Of Integer)
        Get
            Return _edit_userno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against Employees.
        If value = 0 Then value = Nothing
          ' Assigning the number already stored leaves __isdirty False, so the Employees existence
          ' check below is skipped and no lookup happens.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("edit_userno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _edit_userno.HasValue Then __isdirty = True
          ElseIf value.Equals(_edit_userno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              ' edit_userno and empno both reference Employees records.
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              ' Emptying _Edit_User leaves _Emp alone, even when empno holds the same employee
              ' number.
              _Edit_User = Nothing : _edit_userno = value : PropertyHasChanged("edit_userno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Edit_User As melredor.Employee.Employees
    Get
        ' Lazy-load rules as for Audit.
        If (_edit_userno.HasValue = False) Then Return Nothing
            If (_Edit_User Is Nothing) Then
                If (__AutoLoad) Then
                    loadEdit_User()
                Else
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
        Return _Edit_User
   End Get
    End Property

    Public ReadOnly Property edit_userno_NiceID As String
    Get
        If (edit_userno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = edit_userno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub

    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        ' Only direct callers reach this throw. The Edit_User getter calls in only under
        ' __AutoLoad, and there a missing context returns quietly.
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadEdit_User")
        If Not (_edit_userno.HasValue) Then _Edit_User = Nothing : Exit Sub

        ' Skips the fetch only for a held Employees record whose key still equals edit_userno and
        ' when reload is False.
        If _Edit_User IsNot Nothing Then If reload = False Then If _Edit_User Is Nothing = False AndAlso (CType(_Edit_User, MelreDor.DD.Employee.Employees).__primarykey <> _edit_userno) = False Then Exit Sub
        If cached Then _Edit_User = ddx.LoadCached(Of melredor.Employee.Employees)(_edit_userno) Else _Edit_User = ddx.Load(Of melredor.Employee.Employees)(_edit_userno)

    End Sub

    ''' <summary>
    ''' Bypasses the edit_userno setter's checks. The notice raised is "edit_userno", though the
    ''' stored column is "edit_user".
    ''' </summary>
    Public Sub setEdit_User(ob As melredor.Employee.Employees)
        Dim changed As Boolean
         If Me.isloadedEdit_User Then
            If Not (Me.Edit_User Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Edit_User = ob
        If (ob Is Nothing) Then
            _edit_userno = Nothing
        Else
            If (_edit_userno.HasValue) Then
             If (CType(_edit_userno, Object) = CType(ob, MelreDor.DD.Employee.Employees).__primarykey) Then
                changed = False
             Else
                _edit_userno = CType(CType(ob, MelreDor.DD.Employee.Employees).__primarykey, Integer)
                changed = True
             End If
            Else
                _edit_userno = CType(CType(ob, MelreDor.DD.Employee.Employees).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("edit_userno")
    End Sub
    <DataMember()>
    Public Overridable Property empno As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against Employees.
        If value = 0 Then value = Nothing
          ' PropertyModify sees Nothing rather than 0 when 0 was assigned, because the
          ' zero-to-null line has already replaced it.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("empno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _empno.HasValue Then __isdirty = True
          ElseIf value.Equals(_empno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              ' The check is against Employees, the same table as edit_userno, so one employee
              ' number may sit in both keys.
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              _Emp = Nothing : _empno = value : PropertyHasChanged("empno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Emp As melredor.Employee.Employees
    Get
        ' Lazy-load rules as for Audit.
        If (_empno.HasValue = False) Then Return Nothing
            If (_Emp Is Nothing) Then
                If (__AutoLoad) Then
                    loadEmp()
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
        Return _Emp
   End Get
    End Property

    Public ReadOnly Property empno_NiceID As String
    Get
        If (empno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = empno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmp()
        _Emp = Nothing
    End Sub

    Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadEmp")
        If Not (_empno.HasValue) Then _Emp = Nothing : Exit Sub

        ' Worked trace: Emp for employee 4 is held, then _FromDictionary writes 6 into empno. A
        ' direct loadEmp() with reload False finds the keys differ and fetches employee 6 to
        ' replace the held object.
        If _Emp IsNot Nothing Then If reload = False Then If _Emp Is Nothing = False AndAlso (CType(_Emp, MelreDor.DD.Employee.Employees).__primarykey <> _empno) = False Then Exit Sub
        If cached Then _Emp = ddx.LoadCached(Of melredor.Employee.Employees)(_empno) Else _Emp = ddx.Load(Of melredor.Employee.Employees)(_empno)

    End Sub

    ''' <summary>
    ''' Sets Emp and empno together without the setter's zero-to-null rule, hook or existence check.
    ''' </summary>
    Public Sub setEmp(ob As melredor.Employee.Employees)
        Dim changed As Boolean
         If Me.isloadedEmp Then
            If Not (Me.Emp Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Emp = ob
        If (ob Is Nothing) Then
            _empno = Nothing
        Else
            If (_empno.HasValue) Then
             If (CType(_empno, Object) = CType(ob, MelreDor.DD.Employee.Employees).__primarykey) Then
                changed = False
             Else
                _empno = CType(CType(ob, MelreDor.DD.Employee.Employees).__primarykey, Integer)
                changed = True
             End If
            Else
                _empno = CType(CType(ob, MelreDor.DD.Employee.Employees).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("empno")
    End Sub
    ''' <summary>
    ''' Worked trace: a 250-character note keeps characters 1 to 200 and always raises the note
    ''' notice, even when those 200 equal the stored text.
    ''' </summary>
    <DataMember()>
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim __isdirty As Boolean = False
            ' note keeps at most 200 characters. A truncated value always counts as changed.
            If value IsNot Nothing AndAlso value.Length > 200 Then value = value.Substring(0, 200) : __isdirty = True
            value = CType(PropertyModify("note", value), String)
            If value Is Nothing Then
                If _note IsNot Nothing Then __isdirty = True
            ElseIf value.Equals(_note) = False Then
                __isdirty = True
            End If
            If __isdirty Then _note = value : PropertyHasChanged("note")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property orderno As Nullable(Of Integer)
        Get
            Return _orderno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against St_Order.
        If value = 0 Then value = Nothing
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("orderno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _orderno.HasValue Then __isdirty = True
          ElseIf value.Equals(_orderno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Stock.St_Order)(value) = False Then Throw New DatabaseNotFoundException(String.Format("ST_ORDER #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              _Order = Nothing : _orderno = value : PropertyHasChanged("orderno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Order As melredor.Stock.St_Order
    Get
        ' Lazy-load rules as for Audit.
        If (_orderno.HasValue = False) Then Return Nothing
            If (_Order Is Nothing) Then
                If (__AutoLoad) Then
                    ' Under __AutoLoad the first read fetches the order. Later reads return the
                    ' held object until orderno changes through its setter or unloadOrder runs.
                    loadOrder()
                Else
                    Throw New Exception("Attempted to access Order before calling loadOrder [ST_ORDER]")
                End If
            End If
        Return _Order
   End Get
    End Property

    Public ReadOnly Property orderno_NiceID As String
    Get
        If (orderno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = orderno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedOrder() As Boolean
        If _Order Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadOrder()
        _Order = Nothing
    End Sub

    Public Sub loadOrder(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadOrder")
        If Not (_orderno.HasValue) Then _Order = Nothing : Exit Sub

        ' Skips the fetch only for a held St_Order whose key still equals orderno and when reload
        ' is False.
        If _Order IsNot Nothing Then If reload = False Then If _Order Is Nothing = False AndAlso (CType(_Order, St_Order).__primarykey <> _orderno) = False Then Exit Sub
        If cached Then _Order = ddx.LoadCached(Of melredor.Stock.St_Order)(_orderno) Else _Order = ddx.Load(Of melredor.Stock.St_Order)(_orderno)

    End Sub

    ''' <summary>
    ''' Sets Order and orderno together without the setter's zero-to-null rule, hook or existence
    ''' check.
    ''' </summary>
    Public Sub setOrder(ob As melredor.Stock.St_Order)
        Dim changed As Boolean
         If Me.isloadedOrder Then
            If Not (Me.Order Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Order = ob
        If (ob Is Nothing) Then
            _orderno = Nothing
        Else
            If (_orderno.HasValue) Then
             If (CType(_orderno, Object) = CType(ob, St_Order).__primarykey) Then
                changed = False
             Else
                _orderno = CType(CType(ob, St_Order).__primarykey, Integer)
                changed = True
             End If
            Else
                _orderno = CType(CType(ob, St_Order).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("orderno")
    End Sub
    <DataMember()>
    Public Overridable Property rounding As Decimal
        Get
            Return _rounding
        End Get
        Set(value As Decimal)
          ' rounding uses the same scale-2 bounds and may be negative down to
          ' MinValuePrecisionScale(12, 2).
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          ' Worked trace: -0.03 lies within the bounds and is stored as given. Assigning 0.00 over
          ' a stored 0 raises nothing, since Decimal compares by value.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("rounding", value), Decimal) : If _rounding <> value Then __isdirty = True
          If __isdirty Then _rounding = value : PropertyHasChanged("rounding")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property supplier_docno As String
        Get
            Return _supplier_docno
        End Get
        Set(value As String)
            Dim __isdirty As Boolean = False
            ' supplier_docno keeps at most 100 characters. A truncated value always counts as
            ' changed.
            If value IsNot Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : __isdirty = True
            ' Truncation to 100 characters has already run, so the hook never sees more than 100
            ' characters of supplier_docno.
            value = CType(PropertyModify("supplier_docno", value), String)
            If value Is Nothing Then
                If _supplier_docno IsNot Nothing Then __isdirty = True
            ElseIf value.Equals(_supplier_docno) = False Then
                __isdirty = True
            End If
            If __isdirty Then _supplier_docno = value : PropertyHasChanged("supplier_docno")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property supplier_invoice_total_inc As Decimal
        Get
            Return _supplier_invoice_total_inc
        End Get
        Set(value As Decimal)
          ' Same scale-2 cap, skipped while loading.
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("supplier_invoice_total_inc", value), Decimal) : If _supplier_invoice_total_inc <> value Then __isdirty = True
          If __isdirty Then _supplier_invoice_total_inc = value : PropertyHasChanged("supplier_invoice_total_inc")
        End Set
    End Property

    ''' <summary>
    ''' Stored on its own. No setter here links the before-discount total to
    ''' supplier_invoice_total_inc or to the discount fields.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_invtotalinc_beforedisc As Decimal
        Get
            Return _supplier_invtotalinc_beforedisc
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("supplier_invtotalinc_beforedisc", value), Decimal) : If _supplier_invtotalinc_beforedisc <> value Then __isdirty = True
          If __isdirty Then _supplier_invtotalinc_beforedisc = value : PropertyHasChanged("supplier_invtotalinc_beforedisc")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property supplierno As Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against Crmaster, the same table as courierno.
        If value = 0 Then value = Nothing
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("supplierno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _supplierno.HasValue Then __isdirty = True
          ElseIf value.Equals(_supplierno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Supplier.Crmaster)(value) = False Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              _Supplier = Nothing : _supplierno = value : PropertyHasChanged("supplierno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Supplier As melredor.Supplier.Crmaster
    Get
        ' Lazy-load rules as for Audit.
        If (_supplierno.HasValue = False) Then Return Nothing
            If (_Supplier Is Nothing) Then
                If (__AutoLoad) Then
                    loadSupplier()
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
        Return _Supplier
   End Get
    End Property

    Public ReadOnly Property supplierno_NiceID As String
    Get
        If (supplierno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = supplierno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub

    Public Sub loadSupplier(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadSupplier")
        If Not (_supplierno.HasValue) Then _Supplier = Nothing : Exit Sub

        ' Skips the fetch only for a held Crmaster whose key still equals supplierno and when
        ' reload is False.
        If _Supplier IsNot Nothing Then If reload = False Then If _Supplier Is Nothing = False AndAlso (CType(_Supplier, MelreDor.DD.Supplier.Crmaster).__primarykey <> _supplierno) = False Then Exit Sub
        If cached Then _Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno) Else _Supplier = ddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)

    End Sub

    ''' <summary>
    ''' Sets Supplier and supplierno together without the setter's zero-to-null rule, hook or
    ''' existence check.
    ''' </summary>
    Public Sub setSupplier(ob As melredor.Supplier.Crmaster)
        Dim changed As Boolean
         If Me.isloadedSupplier Then
            If Not (Me.Supplier Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Supplier = ob
        If (ob Is Nothing) Then
            _supplierno = Nothing
        Else
            If (_supplierno.HasValue) Then
             If (CType(_supplierno, Object) = CType(ob, MelreDor.DD.Supplier.Crmaster).__primarykey) Then
                changed = False
             Else
                _supplierno = CType(CType(ob, MelreDor.DD.Supplier.Crmaster).__primarykey, Integer)
                changed = True
             End If
            Else
                _supplierno = CType(CType(ob, MelreDor.DD.Supplier.Crmaster).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("supplierno")
    End Sub
    ''' <summary>
    ''' total_exc, total_inc and vat_amount are set independently. No setter checks that total_inc
    ''' equals total_exc plus vat_amount.
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_exc As Decimal
        Get
            Return _total_exc
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("total_exc", value), Decimal) : If _total_exc <> value Then __isdirty = True
          If __isdirty Then _total_exc = value : PropertyHasChanged("total_exc")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property total_inc As Decimal
        Get
            Return _total_inc
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("total_inc", value), Decimal) : If _total_inc <> value Then __isdirty = True
          If __isdirty Then _total_inc = value : PropertyHasChanged("total_inc")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property vat_amount As Decimal
        Get
            Return _vat_amount
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("vat_amount", value), Decimal) : If _vat_amount <> value Then __isdirty = True
          If __isdirty Then _vat_amount = value : PropertyHasChanged("vat_amount")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property branchno As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against C_Branches.
        If value = 0 Then value = Nothing
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("branchno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _branchno.HasValue Then __isdirty = True
          ElseIf value.Equals(_branchno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Common.C_Branches)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              _Branch = Nothing : _branchno = value : PropertyHasChanged("branchno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
    Get
        ' Lazy-load rules as for Audit.
        If (_branchno.HasValue = False) Then Return Nothing
            If (_Branch Is Nothing) Then
                If (__AutoLoad) Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
        Return _Branch
   End Get
    End Property

    Public ReadOnly Property branchno_NiceID As String
    Get
        If (branchno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = branchno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadBranch")
        If Not (_branchno.HasValue) Then _Branch = Nothing : Exit Sub

        If _Branch IsNot Nothing Then If reload = False Then If _Branch Is Nothing = False AndAlso (CType(_Branch, MelreDor.DD.Common.C_Branches).__primarykey <> _branchno) = False Then Exit Sub
        If cached Then _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno) Else _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)

    End Sub

    ''' <summary>
    ''' Sets Branch and branchno together without the setter's zero-to-null rule, hook or existence
    ''' check.
    ''' </summary>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
        Dim changed As Boolean
         If Me.isloadedBranch Then
            If Not (Me.Branch Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Branch = ob
        If (ob Is Nothing) Then
            _branchno = Nothing
        Else
            If (_branchno.HasValue) Then
             If (CType(_branchno, Object) = CType(ob, MelreDor.DD.Common.C_Branches).__primarykey) Then
                changed = False
             Else
                _branchno = CType(CType(ob, MelreDor.DD.Common.C_Branches).__primarykey, Integer)
                changed = True
             End If
            Else
                _branchno = CType(CType(ob, MelreDor.DD.Common.C_Branches).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("branchno")
    End Sub
    <DataMember()>
    Public Overridable Property supplier_invoice_date As Nullable(Of DateTime)
        Get
            Return _supplier_invoice_date
        End Get
        Set(value As Nullable(Of DateTime))
          ' Same date rules as arrived_date: ticks are compared, and null to null is no change.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("supplier_invoice_date", value), Nullable(Of DateTime))
          If value.HasValue = False Then
              If _supplier_invoice_date.HasValue Then __isdirty = True
          ElseIf value.Equals(_supplier_invoice_date) = False Then
              __isdirty = True
          End If
          If __isdirty Then _supplier_invoice_date = value : PropertyHasChanged("supplier_invoice_date")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property supplier_invoice_currencyno As Nullable(Of Integer)
        Get
            Return _supplier_invoice_currencyno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against C_Currency.
        If value = 0 Then value = Nothing
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("supplier_invoice_currencyno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _supplier_invoice_currencyno.HasValue Then __isdirty = True
          ElseIf value.Equals(_supplier_invoice_currencyno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Common.C_Currency)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              ' Changing the currency number leaves supplier_invoice_currency_roe as last set;
              ' only the linked currency object is emptied.
              _Supplier_Invoice_Currency = Nothing : _supplier_invoice_currencyno = value : PropertyHasChanged("supplier_invoice_currencyno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Supplier_Invoice_Currency As melredor.Common.C_Currency
    Get
        ' Lazy-load rules as for Audit.
        If (_supplier_invoice_currencyno.HasValue = False) Then Return Nothing
            If (_Supplier_Invoice_Currency Is Nothing) Then
                If (__AutoLoad) Then
                    loadSupplier_Invoice_Currency()
                Else
                    Throw New Exception("Attempted to access Supplier_Invoice_Currency before calling loadSupplier_Invoice_Currency [C_CURRENCY]")
                End If
            End If
        Return _Supplier_Invoice_Currency
   End Get
    End Property

    Public ReadOnly Property supplier_invoice_currencyno_NiceID As String
    Get
        If (supplier_invoice_currencyno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = supplier_invoice_currencyno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedSupplier_Invoice_Currency() As Boolean
        If _Supplier_Invoice_Currency Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSupplier_Invoice_Currency()
        _Supplier_Invoice_Currency = Nothing
    End Sub

    Public Sub loadSupplier_Invoice_Currency(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadSupplier_Invoice_Currency")
        If Not (_supplier_invoice_currencyno.HasValue) Then _Supplier_Invoice_Currency = Nothing : Exit Sub

        If _Supplier_Invoice_Currency IsNot Nothing Then If reload = False Then If _Supplier_Invoice_Currency Is Nothing = False AndAlso (CType(_Supplier_Invoice_Currency, MelreDor.DD.Common.C_Currency).__primarykey <> _supplier_invoice_currencyno) = False Then Exit Sub
        If cached Then _Supplier_Invoice_Currency = ddx.LoadCached(Of melredor.Common.C_Currency)(_supplier_invoice_currencyno) Else _Supplier_Invoice_Currency = ddx.Load(Of melredor.Common.C_Currency)(_supplier_invoice_currencyno)

    End Sub

    ''' <summary>
    ''' Sets Supplier_Invoice_Currency and its key together without the setter's zero-to-null rule,
    ''' hook or existence check.
    ''' </summary>
    Public Sub setSupplier_Invoice_Currency(ob As melredor.Common.C_Currency)
        Dim changed As Boolean
         If Me.isloadedSupplier_Invoice_Currency Then
            If Not (Me.Supplier_Invoice_Currency Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Supplier_Invoice_Currency = ob
        If (ob Is Nothing) Then
            _supplier_invoice_currencyno = Nothing
        Else
            If (_supplier_invoice_currencyno.HasValue) Then
             If (CType(_supplier_invoice_currencyno, Object) = CType(ob, MelreDor.DD.Common.C_Currency).__primarykey) Then
                changed = False
             Else
                _supplier_invoice_currencyno = CType(CType(ob, MelreDor.DD.Common.C_Currency).__primarykey, Integer)
                changed = True
             End If
            Else
                _supplier_invoice_currencyno = CType(CType(ob, MelreDor.DD.Common.C_Currency).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("supplier_invoice_currencyno")
    End Sub
    <DataMember()>
    Public Overridable Property supplier_invoice_currency_roe As Decimal
        Get
            Return _supplier_invoice_currency_roe
        End Get
        Set(value As Decimal)
          ' supplier_invoice_currency_roe is capped with scale 2, like the amounts. Only
          ' discount_percent uses scale 4.
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          ' Worked trace: a rate of 14.756 lies within the bounds, so, apart from what
          ' PropertyModify returns, this setter stores all three places. The scale argument only
          ' feeds the bound lookup.
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("supplier_invoice_currency_roe", value), Decimal) : If _supplier_invoice_currency_roe <> value Then __isdirty = True
          If __isdirty Then _supplier_invoice_currency_roe = value : PropertyHasChanged("supplier_invoice_currency_roe")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property receiving_warehouseno As Nullable(Of Integer)
        Get
            Return _receiving_warehouseno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against Stock_Warehouse.
        If value = 0 Then value = Nothing
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("receiving_warehouseno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _receiving_warehouseno.HasValue Then __isdirty = True
          ElseIf value.Equals(_receiving_warehouseno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              _Receiving_Warehouse = Nothing : _receiving_warehouseno = value : PropertyHasChanged("receiving_warehouseno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Receiving_Warehouse As melredor.Stock.Stock_Warehouse
    Get
        ' Lazy-load rules as for Audit.
        If (_receiving_warehouseno.HasValue = False) Then Return Nothing
            If (_Receiving_Warehouse Is Nothing) Then
                If (__AutoLoad) Then
                    loadReceiving_Warehouse()
                Else
                    Throw New Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
                End If
            End If
        Return _Receiving_Warehouse
   End Get
    End Property

    Public ReadOnly Property receiving_warehouseno_NiceID As String
    Get
        If (receiving_warehouseno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = receiving_warehouseno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedReceiving_Warehouse() As Boolean
        If _Receiving_Warehouse Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadReceiving_Warehouse()
        _Receiving_Warehouse = Nothing
    End Sub

    Public Sub loadReceiving_Warehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadReceiving_Warehouse")
        If Not (_receiving_warehouseno.HasValue) Then _Receiving_Warehouse = Nothing : Exit Sub

        ' Skips the fetch only for a held Stock_Warehouse whose key still equals
        ' receiving_warehouseno and when reload is False.
        If _Receiving_Warehouse IsNot Nothing Then If reload = False Then If _Receiving_Warehouse Is Nothing = False AndAlso (CType(_Receiving_Warehouse, Stock_Warehouse).__primarykey <> _receiving_warehouseno) = False Then Exit Sub
        If cached Then _Receiving_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno) Else _Receiving_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)

    End Sub

    ''' <summary>
    ''' Sets Receiving_Warehouse and its key together without the setter's zero-to-null rule, hook
    ''' or existence check.
    ''' </summary>
    Public Sub setReceiving_Warehouse(ob As melredor.Stock.Stock_Warehouse)
        Dim changed As Boolean
         If Me.isloadedReceiving_Warehouse Then
            If Not (Me.Receiving_Warehouse Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        ' Worked trace: with warehouse 2 held, passing an object whose key is 5 stores 5 and
        ' raises the receiving_warehouseno notice. Passing that same object again finds it held
        ' under key 5 and raises nothing.
        _Receiving_Warehouse = ob
        If (ob Is Nothing) Then
            _receiving_warehouseno = Nothing
        Else
            If (_receiving_warehouseno.HasValue) Then
             If (CType(_receiving_warehouseno, Object) = CType(ob, Stock_Warehouse).__primarykey) Then
                changed = False
             Else
                _receiving_warehouseno = CType(CType(ob, Stock_Warehouse).__primarykey, Integer)
                changed = True
             End If
            Else
                _receiving_warehouseno = CType(CType(ob, Stock_Warehouse).__primarykey, Integer)
                changed = True
            End If
        End If
        If (changed = True)  Then PropertyHasChanged("receiving_warehouseno")
    End Sub
    <DataMember()>
    Public Overridable Property total_costs_exc As Decimal
        Get
            Return _total_costs_exc
        End Get
        Set(value As Decimal)
          ' Same scale-2 cap, skipped while loading.
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("total_costs_exc", value), Decimal) : If _total_costs_exc <> value Then __isdirty = True
          If __isdirty Then _total_costs_exc = value : PropertyHasChanged("total_costs_exc")
        End Set
    End Property

    ''' <summary>
    ''' Capped like the other amounts and stored as given. Nothing here works it out from the totals
    ''' or costs.
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_supplier_due As Decimal
        Get
            Return _total_supplier_due
        End Get
        Set(value As Decimal)
          If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
          If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("total_supplier_due", value), Decimal) : If _total_supplier_due <> value Then __isdirty = True
          If __isdirty Then _total_supplier_due = value : PropertyHasChanged("total_supplier_due")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property projectno As Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(value As Nullable(Of Integer))
        ' 0 becomes Nothing; the number is checked against C_Projects.
        If value = 0 Then value = Nothing
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("projectno", value), Nullable(Of Integer))
          If value.HasValue = False Then
              If _projectno.HasValue Then __isdirty = True
          ElseIf value.Equals(_projectno) = False Then
              __isdirty = True
          End If
          If __isdirty Then
              If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso _ddx.Exists(Of melredor.Common.C_Projects)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [St_Goods_Receiving]", value))
              _Project = Nothing : _projectno = value : PropertyHasChanged("projectno")
          End If
        End Set
    End Property

    <JsonIgnore(), IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
    Get
        ' Lazy-load rules as for Audit.
        If (_projectno.HasValue = False) Then Return Nothing
            If (_Project Is Nothing) Then
                If (__AutoLoad) Then
                    loadProject()
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
        Return _Project
   End Get
    End Property

    Public ReadOnly Property projectno_NiceID As String
    Get
        If (projectno.HasValue = False) Then Return Nothing
        Dim d as Nullable(Of Integer) = projectno
        Return d.ToString
    End Get
    End Property

    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadProject()
        _Project = Nothing
    End Sub

    Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadProject")
        If Not (_projectno.HasValue) Then _Project = Nothing : Exit Sub

        If _Project IsNot Nothing Then If reload = False Then If _Project Is Nothing = False AndAlso (CType(_Project, MelreDor.DD.Common.C_Projects).__primarykey <> _projectno) = False Then Exit Sub
        If cached Then _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno) Else _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)

    End Sub

    ''' <summary>
    ''' Sets Project and projectno together without the setter's zero-to-null rule, hook or
    ''' existence check.
    ''' </summary>
    Public Sub setProject(ob As melredor.Common.C_Projects)
        Dim changed As Boolean
         If Me.isloadedProject Then
            If Not (Me.Project Is ob) Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Project = ob
        If (ob Is Nothing) Then
            _projectno = Nothing
        Else
            If (_projectno.HasValue) Then
             If (CType(_projectno, Object) = CType(ob, MelreDor.DD.Common.C_Projects).__primarykey) Then
                changed = False
             Else
                _projectno = CType(CType(ob, MelreDor.DD.Common.C_Projects).__primarykey, Integer)
                changed = True
             End If
            Else
                _projectno = CType(CType(ob, MelreDor.DD.Common.C_Projects).__primarykey, Integer)
                changed = True
            End If
        End If
        ' The notice comes after both fields are set, so code run by it sees the new Project and
        ' projectno together.
        If (changed = True)  Then PropertyHasChanged("projectno")
    End Sub
    ''' <summary>
    ''' Worked trace: a 12-character method keeps its first 10 characters and always raises the
    ''' notice. A value of exactly 10 characters is kept whole and raises the notice only if it
    ''' differs.
    ''' </summary>
    <DataMember()>
    Public Overridable Property distribute_cost_method As String
        Get
            Return _distribute_cost_method
        End Get
        Set(value As String)
            Dim __isdirty As Boolean = False
            ' distribute_cost_method keeps at most 10 characters. A truncated value always counts
            ' as changed.
            If value IsNot Nothing AndAlso value.Length > 10 Then value = value.Substring(0, 10) : __isdirty = True
            ' The hook receives at most 10 characters. Its result is then compared ordinally and
            ' case-sensitively with the stored text.
            value = CType(PropertyModify("distribute_cost_method", value), String)
            If value Is Nothing Then
                If _distribute_cost_method IsNot Nothing Then __isdirty = True
            ElseIf value.Equals(_distribute_cost_method) = False Then
                __isdirty = True
            End If
            If __isdirty Then _distribute_cost_method = value : PropertyHasChanged("distribute_cost_method")
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_labels_printed As Boolean
        Get
            Return _is_labels_printed
        End Get
        Set(value As Boolean)
          Dim __isdirty As Boolean = False : value = CType(PropertyModify("is_labels_printed", value), Boolean) : If _is_labels_printed <> value Then __isdirty = True
          If __isdirty Then _is_labels_printed = value : PropertyHasChanged("is_labels_printed")
        End Set
    End Property

    ''' <summary>
    ''' Expected type per dictionary key, for SanitizeDictionary. It lists each key field and also
    ''' each linked-object name, such as Audit and Courier, typed as Nullable(Of Integer). The map
    ''' is rebuilt on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' 33 is only the starting size. The map ends with 43 entries: the 33 field keys plus ten
        ' linked-object names.
        Dim flds As New Dictionary(Of String, Type)(33)
        ' The 33 field keys match the keys _ToDictionary writes and _FromDictionary reads, with
        ' the types of the backing fields.
        flds("grvno") = GetType(Integer)
        flds("arrived_date") = GetType(Nullable(Of DateTime))
        flds("auditno") = GetType(Nullable(Of Integer))
        ' No loader reads a linked-object name such as "Audit", so values under these keys are
        ' typed here but never stored.
        flds("Audit") = GetType(Nullable(Of Integer))
        flds("completed") = GetType(Boolean)
        flds("courier_amount_exc") = GetType(Decimal)
        flds("courier_amount_inc") = GetType(Decimal)
        flds("courier_amount_vat") = GetType(Decimal)
        flds("courier_waybillno") = GetType(String)
        flds("courierno") = GetType(Nullable(Of Integer))
        flds("Courier") = GetType(Nullable(Of Integer))
        flds("discount_amount") = GetType(Decimal)
        flds("discount_percent") = GetType(Decimal)
        ' The editor key is "edit_user" here, matching the dictionary and reader methods. The
        ' property name edit_userno does not appear.
        flds("edit_user") = GetType(Nullable(Of Integer))
        ' "Edit_User" differs from "edit_user" only in case. This Dictionary uses the default
        ' case-sensitive string comparer, so both entries are kept.
        flds("Edit_User") = GetType(Nullable(Of Integer))
        flds("empno") = GetType(Nullable(Of Integer))
        flds("Emp") = GetType(Nullable(Of Integer))
        flds("note") = GetType(String)
        flds("orderno") = GetType(Nullable(Of Integer))
        flds("Order") = GetType(Nullable(Of Integer))
        flds("rounding") = GetType(Decimal)
        flds("supplier_docno") = GetType(String)
        flds("supplier_invoice_total_inc") = GetType(Decimal)
        flds("supplier_invtotalinc_beforedisc") = GetType(Decimal)
        flds("supplierno") = GetType(Nullable(Of Integer))
        flds("Supplier") = GetType(Nullable(Of Integer))
        flds("total_exc") = GetType(Decimal)
        flds("total_inc") = GetType(Decimal)
        flds("vat_amount") = GetType(Decimal)
        flds("branchno") = GetType(Nullable(Of Integer))
        flds("Branch") = GetType(Nullable(Of Integer))
        flds("supplier_invoice_date") = GetType(Nullable(Of DateTime))
        flds("supplier_invoice_currencyno") = GetType(Nullable(Of Integer))
        flds("Supplier_Invoice_Currency") = GetType(Nullable(Of Integer))
        flds("supplier_invoice_currency_roe") = GetType(Decimal)
        flds("receiving_warehouseno") = GetType(Nullable(Of Integer))
        flds("Receiving_Warehouse") = GetType(Nullable(Of Integer))
        flds("total_costs_exc") = GetType(Decimal)
        flds("total_supplier_due") = GetType(Decimal)
        flds("projectno") = GetType(Nullable(Of Integer))
        flds("Project") = GetType(Nullable(Of Integer))
        flds("distribute_cost_method") = GetType(String)
        flds("is_labels_printed") = GetType(Boolean)
        ' A new map is built and returned on each call, so a caller may change it without
        ' affecting later calls.
        Return flds
    End Function

    ''' <summary>
    ''' Builds a fresh _Fields map on every call and passes it with dict to
    ''' DDbase.SanitizeDictionary.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
      End Function

    ''' <summary>
    ''' Writes the backing fields directly. This skips the setters' capping, truncation,
    ''' zero-to-null rule, existence checks and change notices. A key absent from dict leaves its
    ''' field as it was. Linked objects loaded earlier are kept even when their key field is
    ''' overwritten, and the getters return a held object without comparing its key, so call the
    ''' unload methods if keys may change here.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' With sanitize set, dict is replaced by the result of DDbase.SanitizeDictionary, using
        ' the expected types from _Fields. Without it, every value must already convert with
        ' CType, or an InvalidCastException stops the load partway, e.g. a non-numeric string
        ' under "grvno".
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' o is reused for every key. Each assignment sits inside its own TryGetValue True branch,
        ' so a missing key cannot carry the previous value into a field.
        Dim o As Object = Nothing

        ' Lookups follow dict's own comparer. With the default comparer, a key spelled "GRVNO"
        ' would not match, and _grvno would keep its value.
        If dict.TryGetValue("grvno", o) = True Then
        ' DBNull on a non-nullable field stores the type default, so a null key becomes 0 and a
        ' null Boolean becomes False.
        If o Is DBNull.Value Then _grvno = 0 Else _grvno = CType(o, Integer)
        End If

        ' DBNull needs its own test first, since CType cannot convert DBNull.Value to a date and
        ' would throw.
        If dict.TryGetValue("arrived_date", o) = True Then
        If o Is DBNull.Value Then _arrived_date = Nothing Else _arrived_date = CType(o, Nullable(Of DateTime))
        End If

        ' No zero-to-null rule runs here, so 0 under "auditno" is stored as key 0, and the Audit
        ' getter treats it as a number to load.
        If dict.TryGetValue("auditno", o) = True Then
        If o Is DBNull.Value Then _auditno = Nothing Else _auditno = CType(o, Nullable(Of Integer))
        End If

        ' CType to Boolean accepts values such as the string "True" or the number 1, and both are
        ' stored as True.
        If dict.TryGetValue("completed", o) = True Then
        If o Is DBNull.Value Then _completed = Nothing Else _completed = CType(o, Boolean)
        End If

        ' DBNull amounts store 0. No cap applies, so an out-of-range amount from the dictionary
        ' stays until a setter rewrites it.
        If dict.TryGetValue("courier_amount_exc", o) = True Then
        If o Is DBNull.Value Then _courier_amount_exc = Nothing Else _courier_amount_exc = CType(o, Decimal)
        End If

        If dict.TryGetValue("courier_amount_inc", o) = True Then
        If o Is DBNull.Value Then _courier_amount_inc = Nothing Else _courier_amount_inc = CType(o, Decimal)
        End If

        If dict.TryGetValue("courier_amount_vat", o) = True Then
        If o Is DBNull.Value Then _courier_amount_vat = Nothing Else _courier_amount_vat = CType(o, Decimal)
        End If

        ' The waybill text is stored at any length; the 100-character limit exists only in its
        ' setter.
        If dict.TryGetValue("courier_waybillno", o) = True Then
        If o Is DBNull.Value Then _courier_waybillno = Nothing Else _courier_waybillno = CType(o, String)
        End If

        If dict.TryGetValue("courierno", o) = True Then
        If o Is DBNull.Value Then _courierno = Nothing Else _courierno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("discount_amount", o) = True Then
        If o Is DBNull.Value Then _discount_amount = Nothing Else _discount_amount = CType(o, Decimal)
        End If

        ' discount_percent gets no scale-4 upper bound here, unlike the Math.Min that
        ' _FromSQLReader applies.
        If dict.TryGetValue("discount_percent", o) = True Then
        If o Is DBNull.Value Then _discount_percent = Nothing Else _discount_percent = CType(o, Decimal)
        End If

        ' The dictionary key is "edit_user", not the property name edit_userno. _ToDictionary,
        ' _FromSQLReader and _Fields use the same spelling, so change all four together.
        If dict.TryGetValue("edit_user", o) = True Then
        If o Is DBNull.Value Then _edit_userno = Nothing Else _edit_userno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("empno", o) = True Then
        If o Is DBNull.Value Then _empno = Nothing Else _empno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("note", o) = True Then
        If o Is DBNull.Value Then _note = Nothing Else _note = CType(o, String)
        End If

        ' Overwriting _orderno leaves a held _Order in place. Order returns the old record until
        ' unloadOrder runs, or until a loadOrder call finds the keys differ and fetches again.
        If dict.TryGetValue("orderno", o) = True Then
        If o Is DBNull.Value Then _orderno = Nothing Else _orderno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("rounding", o) = True Then
        If o Is DBNull.Value Then _rounding = Nothing Else _rounding = CType(o, Decimal)
        End If

        If dict.TryGetValue("supplier_docno", o) = True Then
        If o Is DBNull.Value Then _supplier_docno = Nothing Else _supplier_docno = CType(o, String)
        End If

        If dict.TryGetValue("supplier_invoice_total_inc", o) = True Then
        If o Is DBNull.Value Then _supplier_invoice_total_inc = Nothing Else _supplier_invoice_total_inc = CType(o, Decimal)
        End If

        If dict.TryGetValue("supplier_invtotalinc_beforedisc", o) = True Then
        If o Is DBNull.Value Then _supplier_invtotalinc_beforedisc = Nothing Else _supplier_invtotalinc_beforedisc = CType(o, Decimal)
        End If

        If dict.TryGetValue("supplierno", o) = True Then
        If o Is DBNull.Value Then _supplierno = Nothing Else _supplierno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("total_exc", o) = True Then
        If o Is DBNull.Value Then _total_exc = Nothing Else _total_exc = CType(o, Decimal)
        End If

        If dict.TryGetValue("total_inc", o) = True Then
        If o Is DBNull.Value Then _total_inc = Nothing Else _total_inc = CType(o, Decimal)
        End If

        If dict.TryGetValue("vat_amount", o) = True Then
        If o Is DBNull.Value Then _vat_amount = Nothing Else _vat_amount = CType(o, Decimal)
        End If

        If dict.TryGetValue("branchno", o) = True Then
        If o Is DBNull.Value Then _branchno = Nothing Else _branchno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("supplier_invoice_date", o) = True Then
        If o Is DBNull.Value Then _supplier_invoice_date = Nothing Else _supplier_invoice_date = CType(o, Nullable(Of DateTime))
        End If

        If dict.TryGetValue("supplier_invoice_currencyno", o) = True Then
        If o Is DBNull.Value Then _supplier_invoice_currencyno = Nothing Else _supplier_invoice_currencyno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("supplier_invoice_currency_roe", o) = True Then
        If o Is DBNull.Value Then _supplier_invoice_currency_roe = Nothing Else _supplier_invoice_currency_roe = CType(o, Decimal)
        End If

        If dict.TryGetValue("receiving_warehouseno", o) = True Then
        If o Is DBNull.Value Then _receiving_warehouseno = Nothing Else _receiving_warehouseno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("total_costs_exc", o) = True Then
        If o Is DBNull.Value Then _total_costs_exc = Nothing Else _total_costs_exc = CType(o, Decimal)
        End If

        If dict.TryGetValue("total_supplier_due", o) = True Then
        If o Is DBNull.Value Then _total_supplier_due = Nothing Else _total_supplier_due = CType(o, Decimal)
        End If

        If dict.TryGetValue("projectno", o) = True Then
        If o Is DBNull.Value Then _projectno = Nothing Else _projectno = CType(o, Nullable(Of Integer))
        End If

        If dict.TryGetValue("distribute_cost_method", o) = True Then
        If o Is DBNull.Value Then _distribute_cost_method = Nothing Else _distribute_cost_method = CType(o, String)
        End If

        ' This is the last key read. Anything else in dict, including the linked-object names, is
        ' ignored.
        If dict.TryGetValue("is_labels_printed", o) = True Then
        If o Is DBNull.Value Then _is_labels_printed = Nothing Else _is_labels_printed = CType(o, Boolean)
        End If

    End Sub

    ''' <summary>
    ''' Copies the raw backing fields only; linked objects are not included. A Nullable with no
    ''' value boxes to Nothing, not DBNull. _FromDictionary reads Nothing back into a null nullable,
    ''' so the output round-trips through it with the same keys.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' 33 is only the starting capacity. The dictionary grows as entries are added.
        Dim dict As New Dictionary(Of String, Object)(33)

        ' grvno is a plain Integer, so the output always has a numeric key, 0 until another key is
        ' stored.
        dict("grvno") = _grvno

        ' Boxing a Nullable that has a value yields the DateTime itself, so its Kind goes out
        ' unchanged.
        dict("arrived_date") = _arrived_date

        dict("auditno") = _auditno

        dict("completed") = _completed

        dict("courier_amount_exc") = _courier_amount_exc

        dict("courier_amount_inc") = _courier_amount_inc

        dict("courier_amount_vat") = _courier_amount_vat

        ' Text goes out at whatever length the field holds, including text longer than the setter
        ' allows when a loader put it there.
        dict("courier_waybillno") = _courier_waybillno

        dict("courierno") = _courierno

        dict("discount_amount") = _discount_amount

        dict("discount_percent") = _discount_percent

        dict("edit_user") = _edit_userno

        dict("empno") = _empno

        dict("note") = _note

        dict("orderno") = _orderno

        dict("rounding") = _rounding

        dict("supplier_docno") = _supplier_docno

        dict("supplier_invoice_total_inc") = _supplier_invoice_total_inc

        dict("supplier_invtotalinc_beforedisc") = _supplier_invtotalinc_beforedisc

        dict("supplierno") = _supplierno

        dict("total_exc") = _total_exc

        dict("total_inc") = _total_inc

        dict("vat_amount") = _vat_amount

        dict("branchno") = _branchno

        dict("supplier_invoice_date") = _supplier_invoice_date

        dict("supplier_invoice_currencyno") = _supplier_invoice_currencyno

        dict("supplier_invoice_currency_roe") = _supplier_invoice_currency_roe

        dict("receiving_warehouseno") = _receiving_warehouseno

        dict("total_costs_exc") = _total_costs_exc

        dict("total_supplier_due") = _total_supplier_due

        dict("projectno") = _projectno

        dict("distribute_cost_method") = _distribute_cost_method

        dict("is_labels_printed") = _is_labels_printed


        ' The result holds exactly 33 entries, one per backing field, so it fills the starting
        ' capacity without growing.
        Return dict

    End Function

    ''' <summary>
    ''' Fills fields from the current reader row, using colidx to map column names to ordinals. A
    ''' column missing from colidx leaves its field unchanged. No setter logic runs, so there are no
    ''' notices, no existence checks and no string truncation. The typed getters expect the column's
    ''' type to match, e.g. GetInt32 on an int column. A mismatched provider type can throw
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' Nothing here calls reader.Read, so the caller must position the reader on a row before
        ' each call.
        Dim idx As Integer = 0

        ' IsDBNull is tested first because GetInt32 on a null column throws instead of returning
        ' 0.
        If colidx.TryGetValue("grvno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            ' Nothing assigned to an Integer field stores 0.
            _grvno = Nothing
            Else
            _grvno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("arrived_date", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _arrived_date = Nothing
            Else
            ' GetDateTime returns the provider's value as is; no Kind is assigned here.
            _arrived_date = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("auditno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _auditno = Nothing
            Else
            ' A stored 0 stays 0 here, whereas the auditno setter would turn it into Nothing.
            _auditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("completed", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _completed = Nothing
            Else
            _completed = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("courier_amount_exc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _courier_amount_exc = Nothing
            Else
            ' Only the upper bound is applied here, through Math.Min. A stored value below
            ' MinValuePrecisionScale(12, 2) is kept as read, while the property setter would raise
            ' it to the minimum.
            _courier_amount_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("courier_amount_inc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _courier_amount_inc = Nothing
            Else
            _courier_amount_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("courier_amount_vat", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _courier_amount_vat = Nothing
            Else
            _courier_amount_vat = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("courier_waybillno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _courier_waybillno = Nothing
            Else
            _courier_waybillno = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("courierno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _courierno = Nothing
            Else
            _courierno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("discount_amount", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _discount_amount = Nothing
            Else
            _discount_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("discount_percent", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _discount_percent = Nothing
            Else
            ' discount_percent is capped with scale 4, matching its setter. Every other decimal in
            ' this class uses scale 2.
            _discount_percent = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 4))
            End If
        End If

        ' The column is read as "edit_user" into _edit_userno.
        If colidx.TryGetValue("edit_user", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _edit_userno = Nothing
            Else
            _edit_userno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("empno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _empno = Nothing
            Else
            _empno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("note", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _note = Nothing
            Else
            _note = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("orderno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _orderno = Nothing
            Else
            _orderno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("rounding", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _rounding = Nothing
            Else
            _rounding = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("supplier_docno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplier_docno = Nothing
            Else
            _supplier_docno = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("supplier_invoice_total_inc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplier_invoice_total_inc = Nothing
            Else
            _supplier_invoice_total_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("supplier_invtotalinc_beforedisc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplier_invtotalinc_beforedisc = Nothing
            Else
            _supplier_invtotalinc_beforedisc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("supplierno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplierno = Nothing
            Else
            _supplierno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("total_exc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _total_exc = Nothing
            Else
            _total_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("total_inc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _total_inc = Nothing
            Else
            _total_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("vat_amount", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _vat_amount = Nothing
            Else
            _vat_amount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("branchno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _branchno = Nothing
            Else
            _branchno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("supplier_invoice_date", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplier_invoice_date = Nothing
            Else
            _supplier_invoice_date = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("supplier_invoice_currencyno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplier_invoice_currencyno = Nothing
            Else
            _supplier_invoice_currencyno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("supplier_invoice_currency_roe", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _supplier_invoice_currency_roe = Nothing
            Else
            _supplier_invoice_currency_roe = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("receiving_warehouseno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _receiving_warehouseno = Nothing
            Else
            _receiving_warehouseno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("total_costs_exc", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _total_costs_exc = Nothing
            Else
            _total_costs_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("total_supplier_due", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _total_supplier_due = Nothing
            Else
            _total_supplier_due = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("projectno", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _projectno = Nothing
            Else
            _projectno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("distribute_cost_method", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _distribute_cost_method = Nothing
            Else
            _distribute_cost_method = reader.GetString(idx)
            End If
        End If

        ' This is the last column looked up. Entries in colidx under any other name are never
        ' read.
        If colidx.TryGetValue("is_labels_printed", idx) = True Then
            If reader.IsDBNull(idx) = True Then
            _is_labels_printed = Nothing
            Else
            _is_labels_printed = reader.GetBoolean(idx)
            End If
        End If

    End Sub

End Class

End Namespace
