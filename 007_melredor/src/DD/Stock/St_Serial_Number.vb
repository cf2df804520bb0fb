' Maps one serial-number row onto an object and keeps each optional link as a key with a lazily
' fetched companion object. Edits through a key setter run zero folding, then PropertyModify, then
' an existence lookup when the attached MelreDorContext allows it. Only after that do they store
' the key, drop the stale object and raise PropertyHasChanged. The set methods work the other way
' round: they store a ready object and copy its primary key. Linked objects come from the load
' methods or, with __AutoLoad on, from the first getter access, while _FromDictionary,
' _ToDictionary and _FromSQLReader move raw column values and leave the cached objects alone.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Utility
Imports melredor.DD.Utils
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
''' One row of ST_SERIAL_NUMBER keyed by serialnumno, with thirteen optional links, each held as a
''' nullable key plus a cached object. Because of DataContract, data-contract and Newtonsoft.Json
''' output carry only DataMember properties, so links travel as keys. Serializable makes binary
''' serialization copy every field, including any cached linked objects.
''' </summary>
<Serializable, DataContract()> _
Public Class St_Serial_Number
    Inherits DDbase
    ''' <summary>
    ''' Each nullable link key is paired with a cached object. The key setters clear that object
    ''' whenever the key changes, and the set methods write key and object together.
    ''' </summary>
    Private _serialnumno As Integer
    ''' <summary>
    ''' An empty key means no credit note is linked. The Creditnote getter and creditnoteno_NiceID
    ''' test HasValue before anything else, so an empty key wins over any cached object.
    ''' </summary>
    Private _creditnoteno As Integer?
    ''' <summary>
    ''' Holds the fetched credit note. Nothing here only means that nothing is cached; whether a
    ''' link exists is read from _creditnoteno, which is why isloadedCreditnote and the Creditnote
    ''' getter look at different fields.
    ''' </summary>
    Private _Creditnote As Global.melredor.Invoice.Inv_Creditnote = Nothing
    Private _grvno As Integer?
    Private _Grv As Global.melredor.Stock.St_Goods_Receiving = Nothing
    Private _invoiceno As Integer?
    Private _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing
    Private _jobcardno As Integer?
    Private _Jobcard As Global.melredor.Jobcard_.Jobcard = Nothing
    Private _rtsno As Integer?
    Private _Rts As Global.melredor.Stock.St_Return_To_Supplier = Nothing
    ''' <summary>
    ''' Cut to 50 characters only inside the serialno setter; _FromDictionary and _FromSQLReader
    ''' store whatever length the source gives.
    ''' </summary>
    Private _serialno As String
    Private _stockno As Integer?
    Private _Stock As Global.melredor.Stock.Stmaster = Nothing
    Private _memo As String
    Private _bom_prod_runno As Integer?
    Private _Bom_Prod_Run As Global.melredor.Stock.St_Bom_Production_Run = Nothing
    Private _bomno As Integer?
    Private _Bom As Global.melredor.Stock.St_Bill_Of_Material = Nothing
    Private _stadjno As Integer?
    Private _Stadj As Global.melredor.Stock.St_Adjustment = Nothing
    Private _salesorderno As Integer?
    Private _Salesorder As Global.melredor.Quote.Qu_Sales_Order = Nothing
    ''' <summary>
    ''' Plain nullable value with no companion object and no existence check; both loaders store an
    ''' empty value for a NULL column.
    ''' </summary>
    Private _expiry_date As Date?
    Private _wh_transfer_orderno As Integer?
    Private _Wh_Transfer_Order As Global.melredor.Stock.Stock_Wh_Transfer_Order = Nothing
    Private _warehouseno As Integer?
    Private _Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing
    Private _takeno As Integer?
    Private _Take As Global.melredor.Stock.Stock_Take = Nothing
    ''' <summary>
    ''' Both loaders turn a NULL column into False, so after a load a False here cannot be told
    ''' apart from a stored false.
    ''' </summary>
    Private _is_lost As Boolean
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
    Get
        ' The column names written by _ToDictionary and read by _FromDictionary and _FromSQLReader
        ' belong to this table, so renaming a column means changing all three together with the
        ' matching property.
        Return "ST_SERIAL_NUMBER"
    End Get
    End Property
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
    Get
        ' A new record with no number assigned reports 0 here.
        Return serialnumno
    End Get
    Set(value As Object)
        ' CInt turns "17" into 17 and rounds 2.5 to 2. A non-numeric value throws, and Nothing
        ' gives 0.
        serialnumno = CInt(value)
    End Set
    End Property
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
    Get
        ' Must match the name used in _FromDictionary, _ToDictionary and the reader column
        ' lookups.
        Return "serialnumno"
    End Get
    End Property
    ''' <summary>
    ''' Always returns text, "0" for a record with no number. The link NiceID properties return
    ''' Nothing when empty.
    ''' </summary>
    Public ReadOnly Property serialnumno_NiceID As String
    Get
        Return serialnumno.ToString
    End Get
    End Property
    <DataMember> _
    Public Overridable Property serialnumno As Integer
    Get
        Return _serialnumno
    End Get
    Set(value As Integer)
        Dim modified As Boolean = False

        ' serialnumno has no zero folding, so 0 is stored as given.
        value = CInt(PropertyModify("serialnumno",value))
        
        ' Plain integer comparison: setting 17 while 17 is stored leaves the field alone and
        ' raises no event.
        If _serialnumno <> value Then modified = True
        If modified Then
            _serialnumno = value
            ' The field is written before the event, so anything PropertyHasChanged reads back
            ' from serialnumno already sees the new number.
            PropertyHasChanged("serialnumno")
        End If
    End Set
    End Property
    <DataMember> _
    Public Overridable Property creditnoteno As Integer?
    Get
        Return _creditnoteno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' Zero means no credit note. It is folded to Nothing before PropertyModify sees the value,
        ' so 0 clears an existing link and never reaches the existence check. When value is
        ' already Nothing, the comparison yields Nothing, which If treats as False.
        If value = 0 Then value = Nothing
        ' The value PropertyModify returns is what gets compared and stored; no second zero check
        ' follows it.
        value = CType(PropertyModify("creditnoteno",value),Integer?)
        ' With an empty result, a change is recorded only when a key was stored before, so
        ' clearing an already empty link raises nothing.
        If Not value.HasValue Then
            If _creditnoteno.HasValue Then modified = True
        ElseIf Not value.Equals(_creditnoteno) Then
            ' Nullable Equals compares values and treats an empty stored key as unequal to any
            ' present one: 5 against empty is a change, 5 against 5 is not.
            modified = True
        End If
        If modified Then
            ' The lookup runs only when all of these hold: a context is attached, the key is not
            ' empty, the context is not loading, and __checkForeignExists is set. It throws before
            ' any field changes, so a missing record leaves the old key, the cached object and
            ' change tracking untouched.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Creditnote)(value) Then
                ' The message carries the rejected key, so a missing credit note 42 reads
                ' "INV_CREDITNOTE #42 Does Not Exist In Database [St_Serial_Number]". Catching
                ' DatabaseNotFoundException tells this case apart from the plain Exception the
                ' getter throws.
                Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' The cached object belongs to the old key. Dropping it makes the next Creditnote
            ' access or loadCreditnote fetch the record for the new key.
            _Creditnote = Nothing
            _creditnoteno = value
            ' The event names the key property only; no separate event is raised for Creditnote,
            ' even though that getter now yields a different object.
            PropertyHasChanged("creditnoteno")
        End If
    End Set
    End Property
    ''' <summary>
    ''' Kept out of JSON and data-contract output, so only creditnoteno travels. With __AutoLoad on,
    ''' the object is fetched on first access; without it, access throws unless loadCreditnote ran
    ''' first.
    ''' </summary>
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Creditnote As Global.melredor.Invoice.Inv_Creditnote
    Get
        ' A bulk load that empties creditnoteno leaves _Creditnote in place, yet this test makes
        ' the getter return Nothing for it.
        If Not _creditnoteno.HasValue Then Return Nothing
        If _Creditnote Is Nothing Then
            ' With __AutoLoad on but no context attached, loadCreditnote returns quietly. This
            ' getter then returns Nothing even though creditnoteno has a value.
            If __AutoLoad Then 
                ' The call uses the default flags, so the record comes from ddx.Load, and the
                ' getter returns whatever that stored without checking it again.
                loadCreditnote()
            Else
                ' In strict mode the caller must attach a context and call loadCreditnote before
                ' reading this property, or the read throws even though the key is set.
                Throw New Exception("Attempted to access Creditnote before calling loadCreditnote [INV_CREDITNOTE]")
            End If
        End If
        Return _Creditnote
    End Get
    End Property
    ''' <summary>
    ''' Nothing when no credit note is linked, otherwise the key as text; 42 gives "42".
    ''' </summary>
    Public ReadOnly Property creditnoteno_NiceID As String
    Get
        If Not creditnoteno.HasValue Then Return Nothing
        ' With a value, ToString gives the plain number. The HasValue test above matters because
        ' an empty Nullable's ToString gives an empty string, not Nothing.
        Return creditnoteno.ToString
    End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached, not whether its key still matches creditnoteno.
    ''' </summary>
    Public Function isloadedCreditnote() As Boolean
        If _Creditnote Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Only the cached object is dropped and creditnoteno stays, so the next Creditnote access
    ''' reloads or throws.
    ''' </summary>
    Public Sub unloadCreditnote()
        _Creditnote = Nothing
    End Sub
    ''' <summary>
    ''' Fills the cache from the attached context. reload forces a fetch even when the cached object
    ''' already matches the key, and cached picks LoadCached over Load. The Creditnote getter calls
    ''' this with both flags False.
    ''' </summary>
    Public Sub loadCreditnote(Optional reload As Boolean = False, Optional cached As Boolean = False)
        ' Read into a local once, so the null test and the later Load call work on the same
        ' context.
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Without a context, auto-load mode gives up silently and leaves any cached object as
            ' it is; otherwise the call throws.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCreditnote")
        End If
        ' An empty key always drops the cached object, even when reload is False.
        If Not _creditnoteno.HasValue Then 
            _Creditnote = Nothing
        Else
            ' A loaded object is kept only when reload is False and its primary key still equals
            ' creditnoteno. A mismatch, for example after _FromDictionary changed the number,
            ' triggers a fresh load.
            If Not (_Creditnote Is Nothing) AndAlso Not reload AndAlso Not (CType(_Creditnote,DD.Invoice.Inv_Creditnote).__primarykey <> _creditnoteno) Then Exit Sub
            ' Both branches pass the same key; the cached flag alone decides which context method
            ' fills _Creditnote, and its result replaces the old object.
            If cached Then
                _Creditnote = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            Else
                _Creditnote = ddx.Load(Of Global.melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links the object and copies its primary key into creditnoteno. This path skips
    ''' PropertyModify, zero folding and the database existence check that the creditnoteno setter
    ''' applies.
    ''' </summary>
    Public Sub setCreditnote(ob As Global.melredor.Invoice.Inv_Creditnote)
        ' A Boolean starts as False; each branch below assigns it before it is read.
        Dim modified As Boolean
        ' This identity check settles the outcome only when ob is Nothing. For any other ob, the
        ' key comparison below overrides it.
        If isloadedCreditnote() Then
            ' This goes through the Creditnote getter, which returns Nothing when creditnoteno is
            ' empty even if an object is cached, so in that case ob is compared with Nothing.
            If Me.Creditnote IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        ' The cache takes ob before its key is worked out; if Convert.ToInt32 below throws, ob
        ' stays cached beside the old key.
        _Creditnote = ob
        ' Passing Nothing clears the key and always raises the change event. A loaded object is
        ' never Nothing, and an unloaded one already counts as modified.
        If ob Is Nothing Then
            _creditnoteno = Nothing
        Else
            ' A different instance with the same key replaces the cached object but raises no
            ' change event. A different key always raises one. The comparison is late-bound
            ' because __primarykey is an Object.
            If _creditnoteno.HasValue AndAlso _creditnoteno = CType(ob,Invoice.Inv_Creditnote).__primarykey Then
                modified = False
            Else
                ' Convert.ToInt32 accepts any numeric key or numeric text, so a primary key held
                ' as 17L or as "17" is stored as 17.
                _creditnoteno = Convert.ToInt32(CType(ob,Invoice.Inv_Creditnote).__primarykey)
                modified = True
            End If
        End If
        ' Only the key property's name is raised, matching the creditnoteno setter, so listeners
        ' watch a single name for both routes.
        If modified Then PropertyHasChanged("creditnoteno")
    End Sub
    <DataMember> _
    Public Overridable Property grvno As Integer?
    Get
        Return _grvno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Example: assigning 0 while 12 is stored folds the value to Nothing, PropertyModify sees
        ' Nothing, and the link to 12 is cleared with one grvno event.
        value = CType(PropertyModify("grvno",value),Integer?)
        If Not value.HasValue Then
            If _grvno.HasValue Then modified = True
        ElseIf Not value.Equals(_grvno) Then
            modified = True
        End If
        If modified Then
            ' Checked against St_Goods_Receiving under the same conditions as creditnoteno; a
            ' failure leaves the old key in place.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Goods_Receiving)(value) Then
                Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' Dropped even when the new key is empty; Grv then returns Nothing from its HasValue
            ' test before it looks at the cache.
            _Grv = Nothing
            _grvno = value
            PropertyHasChanged("grvno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Grv As Global.melredor.Stock.St_Goods_Receiving
    Get
        If Not _grvno.HasValue Then Return Nothing
        If _Grv Is Nothing Then
            If __AutoLoad Then 
                loadGrv()
            Else
                ' Throws a plain Exception, unlike the DatabaseNotFoundException from the setter.
                ' Once loadGrv has filled the cache, Grv returns without touching the context.
                Throw New Exception("Attempted to access Grv before calling loadGrv [ST_GOODS_RECEIVING]")
            End If
        End If
        Return _Grv
    End Get
    End Property
    Public ReadOnly Property grvno_NiceID As String
    Get
        If Not grvno.HasValue Then Return Nothing
        ' A key of 7 gives "7"; an empty key gives Nothing rather than the empty string that
        ' Nullable ToString would produce.
        Return grvno.ToString
    End Get
    End Property
    Public Function isloadedGrv() As Boolean
        ' True whenever a goods receiving object is cached, even right after _FromDictionary
        ' changed grvno to another number.
        If _Grv Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadGrv()
        _Grv = Nothing
    End Sub
    ''' <summary>
    ''' In strict mode the order is to attach the context, call loadGrv, then read Grv. Passing
    ''' reload True refetches even an up-to-date object.
    ''' </summary>
    Public Sub loadGrv(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadGrv")
        End If
        If Not _grvno.HasValue Then 
            _Grv = Nothing
        Else
            ' Example: the cached object has key 5 and grvno is now 8. The key test fails, so the
            ' record for 8 is fetched although reload is False.
            If Not (_Grv Is Nothing) AndAlso Not reload AndAlso Not (CType(_Grv,DD.Stock.St_Goods_Receiving).__primarykey <> _grvno) Then Exit Sub
            If cached Then
                _Grv = ddx.LoadCached(Of Global.melredor.Stock.St_Goods_Receiving)(_grvno)
            Else
                _Grv = ddx.Load(Of Global.melredor.Stock.St_Goods_Receiving)(_grvno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setGrv(ob As Global.melredor.Stock.St_Goods_Receiving)
        Dim modified As Boolean
        If isloadedGrv() Then
            ' For setGrv(Nothing) with grvno set and an object cached, the getter returns that
            ' object, IsNot Nothing is True, and the Nothing branch below keeps the change.
            If Me.Grv IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Grv = ob
        If ob Is Nothing Then
            _grvno = Nothing
        Else
            ' The equality is late-bound, so an Object primary key holding 8 matches a grvno of 8,
            ' and only the cache is swapped.
            If _grvno.HasValue AndAlso _grvno = CType(ob,St_Goods_Receiving).__primarykey Then
                modified = False
            Else
                _grvno = Convert.ToInt32(CType(ob,St_Goods_Receiving).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("grvno")
    End Sub
    <DataMember> _
    Public Overridable Property invoiceno As Integer?
    Get
        Return _invoiceno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the invoice link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' The value is folded before this call, so PropertyModify never receives 0 for invoiceno.
        value = CType(PropertyModify("invoiceno",value),Integer?)
        If Not value.HasValue Then
            If _invoiceno.HasValue Then modified = True
        ElseIf Not value.Equals(_invoiceno) Then
            modified = True
        End If
        If modified Then
            ' Not applies to _loading alone, so the middle condition is (not loading) And
            ' __checkForeignExists. This And evaluates both sides, unlike the AndAlso links around
            ' it.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(value) Then
                Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' The old invoice object is released only after the lookup has passed, so a rejected
            ' key leaves any cached invoice in place.
            _Invoice = Nothing
            _invoiceno = value
            PropertyHasChanged("invoiceno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Invoice As Global.melredor.Invoice.Inv_Invoice
    Get
        If Not _invoiceno.HasValue Then Return Nothing
        If _Invoice Is Nothing Then
            If __AutoLoad Then 
                ' Each read while the cache is still empty calls loadInvoice again, so a fetch
                ' that stores Nothing is retried on every access.
                loadInvoice()
            Else
                Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
            End If
        End If
        Return _Invoice
    End Get
    End Property
    Public ReadOnly Property invoiceno_NiceID As String
    Get
        If Not invoiceno.HasValue Then Return Nothing
        Return invoiceno.ToString
    End Get
    End Property
    Public Function isloadedInvoice() As Boolean
        ' Looks only at the cache field; it does not consult invoiceno or the context.
        If _Invoice Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadInvoice()
        _Invoice = Nothing
    End Sub
    ''' <summary>
    ''' Unlike the getter, this method also runs with an empty key and then clears the cache.
    ''' </summary>
    Public Sub loadInvoice(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadInvoice")
        End If
        If Not _invoiceno.HasValue Then 
            _Invoice = Nothing
        Else
            ' reload True skips this early exit, so loadInvoice(True) fetches every time invoiceno
            ' is set and a context is attached.
            If Not (_Invoice Is Nothing) AndAlso Not reload AndAlso Not (CType(_Invoice,DD.Invoice.Inv_Invoice).__primarykey <> _invoiceno) Then Exit Sub
            If cached Then
                _Invoice = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            Else
                _Invoice = ddx.Load(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. A different instance with the
    ''' same invoice key raises no event.
    ''' </summary>
    Public Sub setInvoice(ob As Global.melredor.Invoice.Inv_Invoice)
        Dim modified As Boolean
        ' When no invoice is cached, modified starts True; the key test below can still turn it
        ' off when ob's key equals invoiceno.
        If isloadedInvoice() Then
            If Me.Invoice IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Invoice = ob
        If ob Is Nothing Then
            _invoiceno = Nothing
        Else
            ' Example: invoiceno is empty and ob is keyed 30. HasValue fails, so invoiceno becomes
            ' 30 and the event fires.
            If _invoiceno.HasValue AndAlso _invoiceno = CType(ob,Invoice.Inv_Invoice).__primarykey Then
                modified = False
            Else
                _invoiceno = Convert.ToInt32(CType(ob,Invoice.Inv_Invoice).__primarykey)
                modified = True
            End If
        End If
        ' Raised under the key's name, so a handler watching invoiceno sees changes from both this
        ' method and the setter.
        If modified Then PropertyHasChanged("invoiceno")
    End Sub
    <DataMember> _
    Public Overridable Property jobcardno As Integer?
    Get
        Return _jobcardno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the job card link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Only 0 is folded; a negative key such as -3 passes on to PropertyModify and then to the
        ' existence check.
        value = CType(PropertyModify("jobcardno",value),Integer?)
        If Not value.HasValue Then
            If _jobcardno.HasValue Then modified = True
        ElseIf Not value.Equals(_jobcardno) Then
            modified = True
        End If
        If modified Then
            ' Not _ddx Is Nothing reads as Not (_ddx Is Nothing), because Is binds tighter than
            ' Not.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(value) Then
                Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' Dropping the object here makes the next Jobcard read load the job card for the new
            ' number, or throw in strict mode.
            _Jobcard = Nothing
            _jobcardno = value
            PropertyHasChanged("jobcardno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Jobcard As Global.melredor.Jobcard_.Jobcard
    Get
        ' An empty key returns Nothing without any context call, in both auto-load and strict
        ' mode.
        If Not _jobcardno.HasValue Then Return Nothing
        If _Jobcard Is Nothing Then
            If __AutoLoad Then 
                loadJobcard()
            Else
                ' The message names both the property and the method to call first, so the fix for
                ' this exception is a prior loadJobcard.
                Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
            End If
        End If
        Return _Jobcard
    End Get
    End Property
    Public ReadOnly Property jobcardno_NiceID As String
    Get
        If Not jobcardno.HasValue Then Return Nothing
        Return jobcardno.ToString
    End Get
    End Property
    Public Function isloadedJobcard() As Boolean
        ' A cached object counts even when its key no longer matches jobcardno after a bulk load.
        If _Jobcard Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadJobcard()
        _Jobcard = Nothing
    End Sub
    ''' <summary>
    ''' Returns nothing; callers read Jobcard or isloadedJobcard afterwards to see the outcome.
    ''' </summary>
    Public Sub loadJobcard(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadJobcard")
        End If
        If Not _jobcardno.HasValue Then 
            _Jobcard = Nothing
        Else
            ' The primary key is an Object, so this <> is evaluated late-bound against the
            ' Integer? key.
            If Not (_Jobcard Is Nothing) AndAlso Not reload AndAlso Not (CType(_Jobcard,DD.Jobcard_.Jobcard).__primarykey <> _jobcardno) Then Exit Sub
            If cached Then
                _Jobcard = ddx.LoadCached(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
            Else
                _Jobcard = ddx.Load(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setJobcard(ob As Global.melredor.Jobcard_.Jobcard)
        Dim modified As Boolean
        If isloadedJobcard() Then
            ' When jobcardno is set and ob is the very instance already cached, modified starts
            ' False; the key test below then confirms it, because the keys match.
            If Me.Jobcard IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Jobcard = ob
        If ob Is Nothing Then
            _jobcardno = Nothing
        Else
            If _jobcardno.HasValue AndAlso _jobcardno = CType(ob,Jobcard_.Jobcard).__primarykey Then
                modified = False
            Else
                ' The key is taken from ob and not from any setter, so PropertyModify never sees
                ' it.
                _jobcardno = Convert.ToInt32(CType(ob,Jobcard_.Jobcard).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("jobcardno")
    End Sub
    <DataMember> _
    Public Overridable Property rtsno As Integer?
    Get
        Return _rtsno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the return link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Example: rtsno 0 with nothing stored folds to Nothing, finds no stored key, and leaves
        ' the row unchanged with no event.
        value = CType(PropertyModify("rtsno",value),Integer?)
        If Not value.HasValue Then
            If _rtsno.HasValue Then modified = True
        ElseIf Not value.Equals(_rtsno) Then
            modified = True
        End If
        If modified Then
            ' A DatabaseNotFoundException from here leaves rtsno, Rts and change tracking as they
            ' were.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Return_To_Supplier)(value) Then
                Throw New DatabaseNotFoundException(String.Format("ST_RETURN_TO_SUPPLIER #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' The cache is cleared in the same step that stores the key, so Rts never returns an
            ' object for the previous return number.
            _Rts = Nothing
            _rtsno = value
            PropertyHasChanged("rtsno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Rts As Global.melredor.Stock.St_Return_To_Supplier
    Get
        If Not _rtsno.HasValue Then Return Nothing
        If _Rts Is Nothing Then
            If __AutoLoad Then 
                loadRts()
            Else
                ' Strict mode needs loadRts first; nothing here fetches on its own.
                Throw New Exception("Attempted to access Rts before calling loadRts [ST_RETURN_TO_SUPPLIER]")
            End If
        End If
        Return _Rts
    End Get
    End Property
    Public ReadOnly Property rtsno_NiceID As String
    Get
        If Not rtsno.HasValue Then Return Nothing
        Return rtsno.ToString
    End Get
    End Property
    Public Function isloadedRts() As Boolean
        ' False right after unloadRts and after any key change through the rtsno setter, since
        ' both clear the cache.
        If _Rts Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadRts()
        _Rts = Nothing
    End Sub
    ''' <summary>
    ''' With no context and auto-load off this throws, while with auto-load on it returns with the
    ''' cache untouched.
    ''' </summary>
    Public Sub loadRts(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadRts")
        End If
        If Not _rtsno.HasValue Then 
            _Rts = Nothing
        Else
            ' The cached object is reused only when it exists, reload is False and its key still
            ' equals rtsno; failing any one of the three triggers a fetch.
            If Not (_Rts Is Nothing) AndAlso Not reload AndAlso Not (CType(_Rts,DD.Stock.St_Return_To_Supplier).__primarykey <> _rtsno) Then Exit Sub
            If cached Then
                _Rts = ddx.LoadCached(Of Global.melredor.Stock.St_Return_To_Supplier)(_rtsno)
            Else
                _Rts = ddx.Load(Of Global.melredor.Stock.St_Return_To_Supplier)(_rtsno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setRts(ob As Global.melredor.Stock.St_Return_To_Supplier)
        Dim modified As Boolean
        If isloadedRts() Then
            ' Identity test, not key test: a new instance of the same record counts as different
            ' here until the key check below settles it.
            If Me.Rts IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Rts = ob
        If ob Is Nothing Then
            _rtsno = Nothing
        Else
            If _rtsno.HasValue AndAlso _rtsno = CType(ob,St_Return_To_Supplier).__primarykey Then
                modified = False
            Else
                ' A new return object with another key replaces both cache and rtsno in one call
                ' and raises a single event.
                _rtsno = Convert.ToInt32(CType(ob,St_Return_To_Supplier).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("rtsno")
    End Sub
    <DataMember> _
    Public Overridable Property serialno As String
    Get
        Return _serialno
    End Get
    Set(value As String)
        Dim modified As Boolean = False
        ' An over-long serial number is cut to its first 50 characters and always counts as a
        ' change. The event fires even when the cut value equals the stored one. Both statements
        ' after Then belong to the single-line If, and PropertyModify receives the value already
        ' cut.
        If value IsNot Nothing AndAlso value.Length > 50 Then value = value.Substring(0,50) : modified = True
        ' The returned text goes into the comparison below unchanged; a result longer than 50
        ' characters is not cut again.
        value = CType(PropertyModify("serialno",value),String)
        If value Is Nothing Then
            If _serialno IsNot Nothing Then modified = True
        ElseIf Not value.Equals(_serialno) Then 
            ' String Equals is ordinal and case-sensitive, so changing "abc" to "ABC" counts as a
            ' change and raises the event.
            modified = True
        End If
        If modified Then
            _serialno = value
            PropertyHasChanged("serialno")
        End If
    End Set
    End Property
    <DataMember> _
    Public Overridable Property stockno As Integer?
    Get
        Return _stockno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the stock link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Example: stockno 9 with 9 already stored passes PropertyModify, compares equal and
        ' raises no event, and the cached Stock object is kept.
        value = CType(PropertyModify("stockno",value),Integer?)
        If Not value.HasValue Then
            If _stockno.HasValue Then modified = True
        ElseIf Not value.Equals(_stockno) Then
            modified = True
        End If
        If modified Then
            ' Checked against Stmaster under the same conditions as creditnoteno; a failed lookup
            ' throws before the key or cache changes.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
                Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' Stock will fetch again on its next read, since a key change here always empties the
            ' cache.
            _Stock = Nothing
            _stockno = value
            PropertyHasChanged("stockno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Stock As Global.melredor.Stock.Stmaster
    Get
        If Not _stockno.HasValue Then Return Nothing
        If _Stock Is Nothing Then
            If __AutoLoad Then 
                loadStock()
            Else
                ' Without auto-load, code that reads Stock right after changing stockno must call
                ' loadStock first, because the setter emptied the cache.
                Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
            End If
        End If
        Return _Stock
    End Get
    End Property
    Public ReadOnly Property stockno_NiceID As String
    Get
        If Not stockno.HasValue Then Return Nothing
        Return stockno.ToString
    End Get
    End Property
    ''' <summary>
    ''' Reports a cached Stmaster regardless of whether it still belongs to stockno.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' loadStock(reload:=True) is the way to refresh a cached Stmaster that may have changed in the
    ''' database, since the default call keeps a matching object.
    ''' </summary>
    Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadStock")
        End If
        If Not _stockno.HasValue Then 
            _Stock = Nothing
        Else
            ' The cast to Stmaster is needed to reach __primarykey on the cached object before the
            ' late-bound comparison.
            If Not (_Stock Is Nothing) AndAlso Not reload AndAlso Not (CType(_Stock,Stmaster).__primarykey <> _stockno) Then Exit Sub
            If cached Then
                _Stock = ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
            Else
                _Stock = ddx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check against Stmaster.
    ''' </summary>
    Public Sub setStock(ob As Global.melredor.Stock.Stmaster)
        Dim modified As Boolean
        If isloadedStock() Then
            ' Goes through the Stock getter, which in auto-load mode can return the cached object
            ' without a context call, because the cache is known to be filled here.
            If Me.Stock IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            ' Example: stockno 4 and ob keyed 4 leave stockno as it is and raise nothing; ob keyed
            ' 6 stores 6 and raises stockno.
            If _stockno.HasValue AndAlso _stockno = CType(ob,Stmaster).__primarykey Then
                modified = False
            Else
                _stockno = Convert.ToInt32(CType(ob,Stmaster).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("stockno")
    End Sub
    <DataMember> _
    Public Overridable Property memo As String
    Get
        Return _memo
    End Get
    Set(value As String)
        Dim modified As Boolean = False
        
        ' memo has no length cap, unlike serialno.
        value = CType(PropertyModify("memo",value),String)
        
        ' An empty string and Nothing are different values here: replacing Nothing with "" is a
        ' change, and so is the reverse.
        If value Is Nothing Then
            If _memo IsNot Nothing Then modified = True
        ElseIf Not value.Equals(_memo) Then 
            modified = True
        End If
        If modified Then
            _memo = value
            PropertyHasChanged("memo")
        End If
    End Set
    End Property
    <DataMember> _
    Public Overridable Property bom_prod_runno As Integer?
    Get
        Return _bom_prod_runno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the production run link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Zero never reaches PropertyModify from this setter; it sees either Nothing or a non-zero
        ' key.
        value = CType(PropertyModify("bom_prod_runno",value),Integer?)
        If Not value.HasValue Then
            If _bom_prod_runno.HasValue Then modified = True
        ElseIf Not value.Equals(_bom_prod_runno) Then
            modified = True
        End If
        If modified Then
            ' The lookup uses St_Bom_Production_Run and runs only when a context is attached, the
            ' key is set, the context is not loading and __checkForeignExists holds.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Bom_Production_Run)(value) Then
                Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' Cleared before the key changes so no object from the old production run survives
            ' under the new number.
            _Bom_Prod_Run = Nothing
            _bom_prod_runno = value
            PropertyHasChanged("bom_prod_runno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Bom_Prod_Run As Global.melredor.Stock.St_Bom_Production_Run
    Get
        If Not _bom_prod_runno.HasValue Then Return Nothing
        If _Bom_Prod_Run Is Nothing Then
            If __AutoLoad Then 
                loadBom_Prod_Run()
            Else
                ' Thrown only when the key is set, nothing is cached and auto-load is off; an
                ' empty key never reaches this line.
                Throw New Exception("Attempted to access Bom_Prod_Run before calling loadBom_Prod_Run [ST_BOM_PRODUCTION_RUN]")
            End If
        End If
        Return _Bom_Prod_Run
    End Get
    End Property
    Public ReadOnly Property bom_prod_runno_NiceID As String
    Get
        If Not bom_prod_runno.HasValue Then Return Nothing
        Return bom_prod_runno.ToString
    End Get
    End Property
    Public Function isloadedBom_Prod_Run() As Boolean
        ' Cache test only; a True here does not mean the production run matches bom_prod_runno.
        If _Bom_Prod_Run Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBom_Prod_Run()
        _Bom_Prod_Run = Nothing
    End Sub
    ''' <summary>
    ''' Fills _Bom_Prod_Run from the context using bom_prod_runno, with reload and cached working as
    ''' in loadCreditnote.
    ''' </summary>
    Public Sub loadBom_Prod_Run(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadBom_Prod_Run")
        End If
        If Not _bom_prod_runno.HasValue Then 
            _Bom_Prod_Run = Nothing
        Else
            ' Example: cached run keyed 3, bom_prod_runno 3 and reload False: the method exits
            ' without a database call.
            If Not (_Bom_Prod_Run Is Nothing) AndAlso Not reload AndAlso Not (CType(_Bom_Prod_Run,DD.Stock.St_Bom_Production_Run).__primarykey <> _bom_prod_runno) Then Exit Sub
            If cached Then
                _Bom_Prod_Run = ddx.LoadCached(Of Global.melredor.Stock.St_Bom_Production_Run)(_bom_prod_runno)
            Else
                _Bom_Prod_Run = ddx.Load(Of Global.melredor.Stock.St_Bom_Production_Run)(_bom_prod_runno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setBom_Prod_Run(ob As Global.melredor.Stock.St_Bom_Production_Run)
        Dim modified As Boolean
        If isloadedBom_Prod_Run() Then
            ' For a call with the same cached instance and a matching key, no field changes and no
            ' event fires.
            If Me.Bom_Prod_Run IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Bom_Prod_Run = ob
        If ob Is Nothing Then
            _bom_prod_runno = Nothing
        Else
            ' An empty bom_prod_runno never matches, so linking any object to an empty link always
            ' stores its key and raises the event.
            If _bom_prod_runno.HasValue AndAlso _bom_prod_runno = CType(ob,Stock.St_Bom_Production_Run).__primarykey Then
                modified = False
            Else
                _bom_prod_runno = Convert.ToInt32(CType(ob,Stock.St_Bom_Production_Run).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("bom_prod_runno")
    End Sub
    <DataMember> _
    Public Overridable Property bomno As Integer?
    Get
        Return _bomno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the bill of materials link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Whatever PropertyModify returns is what is compared with the stored bomno, so a value it
        ' changes is judged against the old key.
        value = CType(PropertyModify("bomno",value),Integer?)
        If Not value.HasValue Then
            If _bomno.HasValue Then modified = True
        ElseIf Not value.Equals(_bomno) Then
            modified = True
        End If
        If modified Then
            ' Checked against St_Bill_Of_Material; with __checkForeignExists off the key is
            ' accepted without a lookup.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Bill_Of_Material)(value) Then
                Throw New DatabaseNotFoundException(String.Format("ST_BILL_OF_MATERIAL #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' The old bill of materials is released here, so isloadedBom is False until the next
            ' load.
            _Bom = Nothing
            _bomno = value
            PropertyHasChanged("bomno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Bom As Global.melredor.Stock.St_Bill_Of_Material
    Get
        If Not _bomno.HasValue Then Return Nothing
        If _Bom Is Nothing Then
            If __AutoLoad Then 
                loadBom()
            Else
                ' Strict mode needs loadBom before this read, even when bomno was set through
                ' _FromDictionary or _FromSQLReader.
                Throw New Exception("Attempted to access Bom before calling loadBom [ST_BILL_OF_MATERIAL]")
            End If
        End If
        Return _Bom
    End Get
    End Property
    Public ReadOnly Property bomno_NiceID As String
    Get
        If Not bomno.HasValue Then Return Nothing
        ' Example: bomno 250 gives "250"; an empty bomno gives Nothing.
        Return bomno.ToString
    End Get
    End Property
    Public Function isloadedBom() As Boolean
        If _Bom Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBom()
        _Bom = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadCreditnote: a missing context exits or throws, an empty key clears the
    ''' cache, and a matching cached object is kept unless reload is True.
    ''' </summary>
    Public Sub loadBom(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadBom")
        End If
        If Not _bomno.HasValue Then 
            _Bom = Nothing
        Else
            If Not (_Bom Is Nothing) AndAlso Not reload AndAlso Not (CType(_Bom,DD.Stock.St_Bill_Of_Material).__primarykey <> _bomno) Then Exit Sub
            If cached Then
                _Bom = ddx.LoadCached(Of Global.melredor.Stock.St_Bill_Of_Material)(_bomno)
            Else
                _Bom = ddx.Load(Of Global.melredor.Stock.St_Bill_Of_Material)(_bomno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setBom(ob As Global.melredor.Stock.St_Bill_Of_Material)
        Dim modified As Boolean
        If isloadedBom() Then
            ' Compares by reference through the Bom getter, so two separately loaded copies of one
            ' record count as different at this step.
            If Me.Bom IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Bom = ob
        If ob Is Nothing Then
            _bomno = Nothing
        Else
            If _bomno.HasValue AndAlso _bomno = CType(ob,St_Bill_Of_Material).__primarykey Then
                modified = False
            Else
                ' The key stored is whatever ob reports as its primary key after Convert.ToInt32,
                ' with no lookup in the database.
                _bomno = Convert.ToInt32(CType(ob,St_Bill_Of_Material).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("bomno")
    End Sub
    <DataMember> _
    Public Overridable Property stadjno As Integer?
    Get
        Return _stadjno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the adjustment link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Example: stadjno Nothing while 15 is stored clears the link; the same assignment with
        ' nothing stored changes nothing.
        value = CType(PropertyModify("stadjno",value),Integer?)
        If Not value.HasValue Then
            If _stadjno.HasValue Then modified = True
        ElseIf Not value.Equals(_stadjno) Then
            modified = True
        End If
        If modified Then
            ' The lookup is skipped for an empty key, so clearing an adjustment link never queries
            ' the database.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Adjustment)(value) Then
                Throw New DatabaseNotFoundException(String.Format("ST_ADJUSTMENT #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' The cache follows the key: a key change through this setter always leaves nothing
            ' cached.
            _Stadj = Nothing
            _stadjno = value
            PropertyHasChanged("stadjno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Stadj As Global.melredor.Stock.St_Adjustment
    Get
        If Not _stadjno.HasValue Then Return Nothing
        If _Stadj Is Nothing Then
            If __AutoLoad Then 
                loadStadj()
            Else
                ' In strict mode this is thrown on every read until loadStadj has filled the
                ' cache.
                Throw New Exception("Attempted to access Stadj before calling loadStadj [ST_ADJUSTMENT]")
            End If
        End If
        Return _Stadj
    End Get
    End Property
    Public ReadOnly Property stadjno_NiceID As String
    Get
        If Not stadjno.HasValue Then Return Nothing
        Return stadjno.ToString
    End Get
    End Property
    Public Function isloadedStadj() As Boolean
        ' After unloadStadj this is False, while stadjno keeps its value.
        If _Stadj Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStadj()
        _Stadj = Nothing
    End Sub
    Public Sub loadStadj(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadStadj")
        End If
        If Not _stadjno.HasValue Then 
            _Stadj = Nothing
        Else
            ' A cached adjustment whose key differs from stadjno, as after a bulk load, is
            ' replaced even with reload False.
            If Not (_Stadj Is Nothing) AndAlso Not reload AndAlso Not (CType(_Stadj,DD.Stock.St_Adjustment).__primarykey <> _stadjno) Then Exit Sub
            If cached Then
                _Stadj = ddx.LoadCached(Of Global.melredor.Stock.St_Adjustment)(_stadjno)
            Else
                _Stadj = ddx.Load(Of Global.melredor.Stock.St_Adjustment)(_stadjno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setStadj(ob As Global.melredor.Stock.St_Adjustment)
        Dim modified As Boolean
        If isloadedStadj() Then
            ' When no adjustment is cached this branch is skipped and modified starts True.
            If Me.Stadj IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Stadj = ob
        If ob Is Nothing Then
            _stadjno = Nothing
        Else
            If _stadjno.HasValue AndAlso _stadjno = CType(ob,St_Adjustment).__primarykey Then
                modified = False
            Else
                ' Example: ob keyed 15 while stadjno is 12 stores 15 and raises stadjno.
                _stadjno = Convert.ToInt32(CType(ob,St_Adjustment).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("stadjno")
    End Sub
    <DataMember> _
    Public Overridable Property salesorderno As Integer?
    Get
        Return _salesorderno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the sales order link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' The value reaching PropertyModify is either Nothing or a non-zero sales order number.
        value = CType(PropertyModify("salesorderno",value),Integer?)
        If Not value.HasValue Then
            If _salesorderno.HasValue Then modified = True
        ElseIf Not value.Equals(_salesorderno) Then
            modified = True
        End If
        If modified Then
            ' Checked against Qu_Sales_Order; a missing order throws and leaves salesorderno as it
            ' was.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Quote.Qu_Sales_Order)(value) Then
                Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' Cleared so Salesorder does not hand out the order for the previous number.
            _Salesorder = Nothing
            _salesorderno = value
            PropertyHasChanged("salesorderno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Salesorder As Global.melredor.Quote.Qu_Sales_Order
    Get
        If Not _salesorderno.HasValue Then Return Nothing
        If _Salesorder Is Nothing Then
            If __AutoLoad Then 
                loadSalesorder()
            Else
                ' Plain Exception, so callers catching DatabaseNotFoundException do not catch this
                ' one.
                Throw New Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
            End If
        End If
        Return _Salesorder
    End Get
    End Property
    Public ReadOnly Property salesorderno_NiceID As String
    Get
        If Not salesorderno.HasValue Then Return Nothing
        Return salesorderno.ToString
    End Get
    End Property
    Public Function isloadedSalesorder() As Boolean
        ' True only while an order object is held; unloadSalesorder and any key change through the
        ' setter make it False.
        If _Salesorder Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSalesorder()
        _Salesorder = Nothing
    End Sub
    ''' <summary>
    ''' Call with cached True to fill the link through LoadCached instead of Load; the other rules
    ''' match loadCreditnote.
    ''' </summary>
    Public Sub loadSalesorder(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadSalesorder")
        End If
        If Not _salesorderno.HasValue Then 
            _Salesorder = Nothing
        Else
            ' The early exit needs all three: an object held, reload False and an equal key.
            If Not (_Salesorder Is Nothing) AndAlso Not reload AndAlso Not (CType(_Salesorder,DD.Quote.Qu_Sales_Order).__primarykey <> _salesorderno) Then Exit Sub
            If cached Then
                _Salesorder = ddx.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order)(_salesorderno)
            Else
                _Salesorder = ddx.Load(Of Global.melredor.Quote.Qu_Sales_Order)(_salesorderno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setSalesorder(ob As Global.melredor.Quote.Qu_Sales_Order)
        Dim modified As Boolean
        If isloadedSalesorder() Then
            ' For the same cached instance with salesorderno set, modified starts False and the
            ' key test below keeps it False.
            If Me.Salesorder IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Salesorder = ob
        If ob Is Nothing Then
            _salesorderno = Nothing
        Else
            If _salesorderno.HasValue AndAlso _salesorderno = CType(ob,Quote.Qu_Sales_Order).__primarykey Then
                modified = False
            Else
                ' Replacing an order with one keyed differently always stores the new key and
                ' raises one event.
                _salesorderno = Convert.ToInt32(CType(ob,Quote.Qu_Sales_Order).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("salesorderno")
    End Sub
    <DataMember> _
    Public Overridable Property expiry_date As Date?
    Get
        Return _expiry_date
    End Get
    Set(value As Date?)
        Dim modified As Boolean = False
        
        ' expiry_date has no zero folding and no existence check; PropertyModify's result is taken
        ' as is.
        value = CType(PropertyModify("expiry_date",value),Date?)
        
        If Not value.HasValue Then
            If _expiry_date.HasValue Then modified = True
        ElseIf Not value.Equals(_expiry_date) Then
            ' Date equality compares ticks only, so the same instant with a different Kind counts
            ' as unchanged, while any difference in the time of day counts as a change.
            modified = True
        End If
        If modified Then
            _expiry_date = value
            PropertyHasChanged("expiry_date")
        End If
    End Set
    End Property
    <DataMember> _
    Public Overridable Property wh_transfer_orderno As Integer?
    Get
        Return _wh_transfer_orderno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the transfer order link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Example: wh_transfer_orderno 0 folds to Nothing; if a transfer order was linked, the
        ' link is cleared and one event is raised.
        value = CType(PropertyModify("wh_transfer_orderno",value),Integer?)
        If Not value.HasValue Then
            If _wh_transfer_orderno.HasValue Then modified = True
        ElseIf Not value.Equals(_wh_transfer_orderno) Then
            modified = True
        End If
        If modified Then
            ' Checked against Stock_Wh_Transfer_Order when a context is attached, it is not
            ' loading and __checkForeignExists is set.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Wh_Transfer_Order)(value) Then
                Throw New DatabaseNotFoundException(String.Format("STOCK_WH_TRANSFER_ORDER #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' The old transfer order object is dropped in the same step as the key change.
            _Wh_Transfer_Order = Nothing
            _wh_transfer_orderno = value
            PropertyHasChanged("wh_transfer_orderno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Wh_Transfer_Order As Global.melredor.Stock.Stock_Wh_Transfer_Order
    Get
        If Not _wh_transfer_orderno.HasValue Then Return Nothing
        If _Wh_Transfer_Order Is Nothing Then
            If __AutoLoad Then 
                loadWh_Transfer_Order()
            Else
                ' Strict mode needs loadWh_Transfer_Order before this read.
                Throw New Exception("Attempted to access Wh_Transfer_Order before calling loadWh_Transfer_Order [STOCK_WH_TRANSFER_ORDER]")
            End If
        End If
        Return _Wh_Transfer_Order
    End Get
    End Property
    Public ReadOnly Property wh_transfer_orderno_NiceID As String
    Get
        If Not wh_transfer_orderno.HasValue Then Return Nothing
        Return wh_transfer_orderno.ToString
    End Get
    End Property
    Public Function isloadedWh_Transfer_Order() As Boolean
        ' Cache test only; the key is not compared.
        If _Wh_Transfer_Order Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadWh_Transfer_Order()
        _Wh_Transfer_Order = Nothing
    End Sub
    Public Sub loadWh_Transfer_Order(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadWh_Transfer_Order")
        End If
        If Not _wh_transfer_orderno.HasValue Then 
            _Wh_Transfer_Order = Nothing
        Else
            ' A cached transfer order keyed differently from wh_transfer_orderno is replaced even
            ' without reload.
            If Not (_Wh_Transfer_Order Is Nothing) AndAlso Not reload AndAlso Not (CType(_Wh_Transfer_Order,DD.Stock.Stock_Wh_Transfer_Order).__primarykey <> _wh_transfer_orderno) Then Exit Sub
            If cached Then
                _Wh_Transfer_Order = ddx.LoadCached(Of Global.melredor.Stock.Stock_Wh_Transfer_Order)(_wh_transfer_orderno)
            Else
                _Wh_Transfer_Order = ddx.Load(Of Global.melredor.Stock.Stock_Wh_Transfer_Order)(_wh_transfer_orderno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setWh_Transfer_Order(ob As Global.melredor.Stock.Stock_Wh_Transfer_Order)
        Dim modified As Boolean
        If isloadedWh_Transfer_Order() Then
            ' When wh_transfer_orderno is set and an object is cached, this goes through the
            ' getter, which returns that object without a context call.
            If Me.Wh_Transfer_Order IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Wh_Transfer_Order = ob
        If ob Is Nothing Then
            _wh_transfer_orderno = Nothing
        Else
            If _wh_transfer_orderno.HasValue AndAlso _wh_transfer_orderno = CType(ob,Stock_Wh_Transfer_Order).__primarykey Then
                modified = False
            Else
                ' Stores ob's key after Convert.ToInt32 and raises the key's event below.
                _wh_transfer_orderno = Convert.ToInt32(CType(ob,Stock_Wh_Transfer_Order).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("wh_transfer_orderno")
    End Sub
    <DataMember> _
    Public Overridable Property warehouseno As Integer?
    Get
        Return _warehouseno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the warehouse link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Whatever PropertyModify returns replaces the folded value before the comparison with the
        ' stored warehouse number.
        value = CType(PropertyModify("warehouseno",value),Integer?)
        If Not value.HasValue Then
            If _warehouseno.HasValue Then modified = True
        ElseIf Not value.Equals(_warehouseno) Then
            modified = True
        End If
        If modified Then
            ' Checked against Stock_Warehouse; a missing warehouse throws before any field
            ' changes.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
                Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' After this, reading Warehouse either fetches the new warehouse in auto-load mode or
            ' throws in strict mode.
            _Warehouse = Nothing
            _warehouseno = value
            PropertyHasChanged("warehouseno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Warehouse As Global.melredor.Stock.Stock_Warehouse
    Get
        If Not _warehouseno.HasValue Then Return Nothing
        If _Warehouse Is Nothing Then
            If __AutoLoad Then 
                loadWarehouse()
            Else
                ' Reached only with warehouseno set, nothing cached and auto-load off.
                Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
            End If
        End If
        Return _Warehouse
    End Get
    End Property
    Public ReadOnly Property warehouseno_NiceID As String
    Get
        If Not warehouseno.HasValue Then Return Nothing
        Return warehouseno.ToString
    End Get
    End Property
    Public Function isloadedWarehouse() As Boolean
        ' True while a warehouse object is held, even one belonging to an earlier key.
        If _Warehouse Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadWarehouse()
        _Warehouse = Nothing
    End Sub
    Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadWarehouse")
        End If
        If Not _warehouseno.HasValue Then 
            _Warehouse = Nothing
        Else
            ' Example: cached warehouse keyed 2 and warehouseno 2 with reload False: the method
            ' returns without a database call.
            If Not (_Warehouse Is Nothing) AndAlso Not reload AndAlso Not (CType(_Warehouse,DD.Stock.Stock_Warehouse).__primarykey <> _warehouseno) Then Exit Sub
            If cached Then
                _Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
            Else
                _Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setWarehouse(ob As Global.melredor.Stock.Stock_Warehouse)
        Dim modified As Boolean
        If isloadedWarehouse() Then
            ' Identity test through the getter; a fresh copy of the same warehouse counts as
            ' different here until the key check settles it.
            If Me.Warehouse IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Warehouse = ob
        If ob Is Nothing Then
            _warehouseno = Nothing
        Else
            If _warehouseno.HasValue AndAlso _warehouseno = CType(ob,Stock_Warehouse).__primarykey Then
                modified = False
            Else
                ' Convert.ToInt32 of the primary key; a key that cannot convert throws after the
                ' cache already holds ob.
                _warehouseno = Convert.ToInt32(CType(ob,Stock_Warehouse).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("warehouseno")
    End Sub
    <DataMember> _
    Public Overridable Property takeno As Integer?
    Get
        Return _takeno
    End Get
    Set(value As Integer?)
        Dim modified As Boolean = False
        ' As with creditnoteno, 0 clears the stock count link before PropertyModify runs.
        If value = 0 Then value = Nothing
        ' Example: takeno 0 folds to Nothing, PropertyModify sees Nothing, and a stored stock
        ' count link is cleared.
        value = CType(PropertyModify("takeno",value),Integer?)
        If Not value.HasValue Then
            If _takeno.HasValue Then modified = True
        ElseIf Not value.Equals(_takeno) Then
            modified = True
        End If
        If modified Then
            ' Checked against Stock_Take under the same conditions as the other links.
            If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Take)(value) Then
                Throw New DatabaseNotFoundException(String.Format("STOCK_TAKE #{0} Does Not Exist In Database [St_Serial_Number]",value))
            End If
            ' Cleared so Take fetches the stock count for the new key on its next read.
            _Take = Nothing
            _takeno = value
            PropertyHasChanged("takeno")
        End If
    End Set
    End Property
    <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Take As Global.melredor.Stock.Stock_Take
    Get
        If Not _takeno.HasValue Then Return Nothing
        If _Take Is Nothing Then
            If __AutoLoad Then 
                loadTake()
            Else
                ' Strict mode needs loadTake first; the setter and both loaders leave the cache as
                ' it needs to be for that call.
                Throw New Exception("Attempted to access Take before calling loadTake [STOCK_TAKE]")
            End If
        End If
        Return _Take
    End Get
    End Property
    Public ReadOnly Property takeno_NiceID As String
    Get
        If Not takeno.HasValue Then Return Nothing
        Return takeno.ToString
    End Get
    End Property
    Public Function isloadedTake() As Boolean
        ' Cache test only; takeno is not read.
        If _Take Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadTake()
        _Take = Nothing
    End Sub
    Public Sub loadTake(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As melredor.MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadTake")
        End If
        If Not _takeno.HasValue Then 
            _Take = Nothing
        Else
            ' A cached stock count whose key differs from takeno is fetched again even with reload
            ' False.
            If Not (_Take Is Nothing) AndAlso Not reload AndAlso Not (CType(_Take,DD.Stock.Stock_Take).__primarykey <> _takeno) Then Exit Sub
            If cached Then
                _Take = ddx.LoadCached(Of Global.melredor.Stock.Stock_Take)(_takeno)
            Else
                _Take = ddx.Load(Of Global.melredor.Stock.Stock_Take)(_takeno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips PropertyModify, zero folding and the existence check. Passing Nothing always raises
    ''' the change event.
    ''' </summary>
    Public Sub setTake(ob As Global.melredor.Stock.Stock_Take)
        Dim modified As Boolean
        If isloadedTake() Then
            ' When no stock count is cached this branch is skipped and modified starts True.
            If Me.Take IsNot ob Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Take = ob
        If ob Is Nothing Then
            _takeno = Nothing
        Else
            If _takeno.HasValue AndAlso _takeno = CType(ob,Stock_Take).__primarykey Then
                modified = False
            Else
                ' Example: takeno empty and ob keyed 11 stores 11 and raises takeno.
                _takeno = Convert.ToInt32(CType(ob,Stock_Take).__primarykey)
                modified = True
            End If
        End If
        If modified Then PropertyHasChanged("takeno")
    End Sub
    <DataMember> _
    Public Overridable Property is_lost As Boolean
    Get
        Return _is_lost
    End Get
    Set(value As Boolean)
        Dim modified As Boolean = False
        
        ' If PropertyModify returns Nothing, CType turns it into False.
        value = CType(PropertyModify("is_lost",value),Boolean)
        
        ' is_lost has no empty state; False is both the default and the value stored for NULL.
        If _is_lost <> value Then modified = True
        If modified Then
            _is_lost = value
            PropertyHasChanged("is_lost")
        End If
    End Set
    End Property
    ''' <summary>
    ''' Type map passed to SanitizeDictionary. Each link property name is listed as Integer?, the
    ''' same as its key column. The capacity of 18 matches the column count, and the dictionary
    ''' grows to hold all 31 entries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(18)
        ' serialnumno is the only entry typed as a non-nullable Integer, matching its field.
        d("serialnumno") = GetType(Integer)
        d("creditnoteno") = GetType(Integer?)
        ' Link names carry the key's type, so a dictionary keyed by Creditnote instead of
        ' creditnoteno is typed the same way. _FromDictionary itself reads only the key names.
        d("Creditnote") = GetType(Integer?)
        d("grvno") = GetType(Integer?)
        d("Grv") = GetType(Integer?)
        d("invoiceno") = GetType(Integer?)
        d("Invoice") = GetType(Integer?)
        d("jobcardno") = GetType(Integer?)
        d("Jobcard") = GetType(Integer?)
        d("rtsno") = GetType(Integer?)
        d("Rts") = GetType(Integer?)
        ' String entries carry no length; the 50-character cap lives only in the serialno setter.
        d("serialno") = GetType(String)
        d("stockno") = GetType(Integer?)
        d("Stock") = GetType(Integer?)
        d("memo") = GetType(String)
        d("bom_prod_runno") = GetType(Integer?)
        d("Bom_Prod_Run") = GetType(Integer?)
        d("bomno") = GetType(Integer?)
        d("Bom") = GetType(Integer?)
        d("stadjno") = GetType(Integer?)
        d("Stadj") = GetType(Integer?)
        d("salesorderno") = GetType(Integer?)
        d("Salesorder") = GetType(Integer?)
        ' Date? matches the field, which both loaders leave empty for NULL.
        d("expiry_date") = GetType(Date?)
        d("wh_transfer_orderno") = GetType(Integer?)
        d("Wh_Transfer_Order") = GetType(Integer?)
        d("warehouseno") = GetType(Integer?)
        d("Warehouse") = GetType(Integer?)
        d("takeno") = GetType(Integer?)
        d("Take") = GetType(Integer?)
        ' Boolean matches is_lost, which has no empty state.
        d("is_lost") = GetType(Boolean)
        Return d
    End Function
    ''' <summary>
    ''' Shadows hides rather than overrides, so a call through a DDbase reference does not reach
    ''' this version. This version always checks against this class's field map.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' _Fields builds a fresh dictionary on each call, so the map passed here is never shared
        ' between calls.
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Fields are written directly, bypassing PropertyModify, zero folding, the 50-character cut on
    ''' serialno, the existence checks and change events. A key absent from the dictionary leaves
    ''' its field untouched, so a partial dictionary updates only the columns it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
        ' With sanitize False, each value goes straight into CInt, CType or CStr. One that cannot
        ' convert throws partway through, after the earlier fields have already been written.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One variable serves every lookup; each TryGetValue overwrites it, and the If around it
        ' keeps a missing key from writing anything.
        Dim value As Object = Nothing
        If dict.TryGetValue("serialnumno", value) Then
            ' DBNull stores 0 in this non-nullable Integer. CInt rounds a fraction to even, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            If value Is DBNull.Value Then _serialnumno = Nothing Else _serialnumno = CInt(value)
        End If
        ' Cached linked objects stay in place when a key changes here. The link getters return a
        ' cached object without checking its key, while the load methods reload when the key
        ' differs.
        If dict.TryGetValue("creditnoteno", value) Then
            ' Unlike the setter, 0 is stored as 0 here and not folded to an empty key.
            If value Is DBNull.Value Then _creditnoteno = Nothing Else _creditnoteno = CType(value,Integer?)
        End If
        If dict.TryGetValue("grvno", value) Then
            If value Is DBNull.Value Then _grvno = Nothing Else _grvno = CType(value,Integer?)
        End If
        If dict.TryGetValue("invoiceno", value) Then
            ' The invoice cache is left as is; a later loadInvoice compares keys and refetches
            ' when they differ.
            If value Is DBNull.Value Then _invoiceno = Nothing Else _invoiceno = CType(value,Integer?)
        End If
        If dict.TryGetValue("jobcardno", value) Then
            If value Is DBNull.Value Then _jobcardno = Nothing Else _jobcardno = CType(value,Integer?)
        End If
        If dict.TryGetValue("rtsno", value) Then
            If value Is DBNull.Value Then _rtsno = Nothing Else _rtsno = CType(value,Integer?)
        End If
        If dict.TryGetValue("serialno", value) Then
            ' CStr converts a non-string value, so a boxed 123 becomes "123".
            If value Is DBNull.Value Then _serialno = Nothing Else _serialno = CStr(value)
        End If
        If dict.TryGetValue("stockno", value) Then
            ' Bypasses the Stmaster existence check; a key for a missing record is stored as
            ' given.
            If value Is DBNull.Value Then _stockno = Nothing Else _stockno = CType(value,Integer?)
        End If
        If dict.TryGetValue("memo", value) Then
            If value Is DBNull.Value Then _memo = Nothing Else _memo = CStr(value)
        End If
        If dict.TryGetValue("bom_prod_runno", value) Then
            If value Is DBNull.Value Then _bom_prod_runno = Nothing Else _bom_prod_runno = CType(value,Integer?)
        End If
        If dict.TryGetValue("bomno", value) Then
            If value Is DBNull.Value Then _bomno = Nothing Else _bomno = CType(value,Integer?)
        End If
        If dict.TryGetValue("stadjno", value) Then
            If value Is DBNull.Value Then _stadjno = Nothing Else _stadjno = CType(value,Integer?)
        End If
        If dict.TryGetValue("salesorderno", value) Then
            If value Is DBNull.Value Then _salesorderno = Nothing Else _salesorderno = CType(value,Integer?)
        End If
        If dict.TryGetValue("expiry_date", value) Then
            ' CType to Date? needs a value VB can convert to a date; otherwise it throws at this
            ' point.
            If value Is DBNull.Value Then _expiry_date = Nothing Else _expiry_date = CType(value,Date?)
        End If
        If dict.TryGetValue("wh_transfer_orderno", value) Then
            If value Is DBNull.Value Then _wh_transfer_orderno = Nothing Else _wh_transfer_orderno = CType(value,Integer?)
        End If
        If dict.TryGetValue("warehouseno", value) Then
            If value Is DBNull.Value Then _warehouseno = Nothing Else _warehouseno = CType(value,Integer?)
        End If
        If dict.TryGetValue("takeno", value) Then
            ' Written after the other keys, so by the time a failure here throws, every earlier
            ' field is already written.
            If value Is DBNull.Value Then _takeno = Nothing Else _takeno = CType(value,Integer?)
        End If
        If dict.TryGetValue("is_lost", value) Then
            ' DBNull sets is_lost to False, the Boolean default.
            If value Is DBNull.Value Then _is_lost = Nothing Else _is_lost = CType(value,Boolean)
        End If
    End Sub
    ''' <summary>
    ''' All 18 columns are always written, links as keys only. An empty nullable is boxed as
    ''' Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The keys match the names _FromDictionary reads, so feeding this output back restores
        ' every column field; cached linked objects are not part of the output.
        Dim d As New Dictionary(Of String, Object)(18)
        ' The guard is a constant True, so the entry is always written.
        If ( True ) Then d("serialnumno") = _serialnumno
        If ( True ) Then d("creditnoteno") = _creditnoteno
        If ( True ) Then d("grvno") = _grvno
        If ( True ) Then d("invoiceno") = _invoiceno
        If ( True ) Then d("jobcardno") = _jobcardno
        If ( True ) Then d("rtsno") = _rtsno
        ' Written as stored, so text longer than 50 characters taken in by a loader goes out
        ' unchanged.
        If ( True ) Then d("serialno") = _serialno
        If ( True ) Then d("stockno") = _stockno
        If ( True ) Then d("memo") = _memo
        If ( True ) Then d("bom_prod_runno") = _bom_prod_runno
        If ( True ) Then d("bomno") = _bomno
        If ( True ) Then d("stadjno") = _stadjno
        If ( True ) Then d("salesorderno") = _salesorderno
        ' A set date goes out boxed as a Date and an empty one as Nothing.
        If ( True ) Then d("expiry_date") = _expiry_date
        If ( True ) Then d("wh_transfer_orderno") = _wh_transfer_orderno
        If ( True ) Then d("warehouseno") = _warehouseno
        If ( True ) Then d("takeno") = _takeno
        ' Boxed Boolean; False stands for both false and a NULL read earlier.
        If ( True ) Then d("is_lost") = _is_lost
        Return d
    End Function
    ''' <summary>
    ''' Only columns named in colidx are read; the others keep their current values. No
    ''' PropertyModify, existence check or change event runs.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' i is overwritten by each TryGetValue and read only when the column is present. Only keys
        ' are read here, so callers needing linked objects must run the load methods afterwards.
        Dim i As Integer = 0
        If colidx.TryGetValue("serialnumno",i) Then
            ' serialnumno is not nullable, so a NULL column stores 0 here. The is_lost column
            ' below likewise stores False for NULL.
            _serialnumno = If(reader.IsDBNull(i), Nothing, reader.GetInt32(i))
        End If
        If colidx.TryGetValue("creditnoteno",i) Then
            ' The cast of Nothing to Integer? is needed. Without it the If operator types its
            ' result as Integer, and a NULL column would arrive as 0 instead of an empty key.
            _creditnoteno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("grvno",i) Then
            ' Reads through GetInt32 with no conversion step, so the reader must supply this
            ' column as a 32-bit integer.
            _grvno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("invoiceno",i) Then
            _invoiceno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("jobcardno",i) Then
            _jobcardno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("rtsno",i) Then
            _rtsno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("serialno",i) Then
            ' Text is stored as read, with no 50-character cut.
            _serialno = If(reader.IsDBNull(i), Nothing, reader.GetString(i))
        End If
        If colidx.TryGetValue("stockno",i) Then
            _stockno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("memo",i) Then
            ' memo is stored as read; neither setter nor loader caps its length.
            _memo = If(reader.IsDBNull(i), Nothing, reader.GetString(i))
        End If
        If colidx.TryGetValue("bom_prod_runno",i) Then
            _bom_prod_runno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("bomno",i) Then
            _bomno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("stadjno",i) Then
            _stadjno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("salesorderno",i) Then
            _salesorderno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("expiry_date",i) Then
            ' GetDateTime is used with no conversion, so the column has to come back from the
            ' reader as a date value.
            _expiry_date = If(reader.IsDBNull(i), CType(Nothing, Date?), reader.GetDateTime(i))
        End If
        If colidx.TryGetValue("wh_transfer_orderno",i) Then
            _wh_transfer_orderno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("warehouseno",i) Then
            _warehouseno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("takeno",i) Then
            _takeno = If(reader.IsDBNull(i), CType(Nothing, Integer?), reader.GetInt32(i))
        End If
        If colidx.TryGetValue("is_lost",i) Then
            ' GetBoolean is read directly; a NULL takes the False path described for serialnumno
            ' above.
            _is_lost = If(reader.IsDBNull(i), Nothing, reader.GetBoolean(i))
        End If
    End Sub
End Class
End Namespace
