' Holds part of Dbmaster's persisted fields: dates, flags, integers, capped strings, a clamped
' decimal, and four nullable foreign keys, each paired with a lazily loaded related record. Every
' setter passes the incoming value through PropertyModify and compares the result with the backing
' field. Only when they differ does it store the value and call PropertyHasChanged with the column
' name. Each foreign key has a number property, a read-only object property, and load, unload,
' isloaded and set members that share one cached object field. Changing the number clears that
' cache, so the next read loads the record for the new key. Reading an object property before it
' is loaded throws unless __AutoLoad is on, in which case the record is loaded through the _ddx
' context.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Xml.Serialization
Imports System.Web
Imports System.Web.Script.Serialization
Imports DecimalMath
Imports OFXSharp
Imports System.Net.Mail
Imports System.Runtime.Serialization.Formatters.Binary
Imports ServiceStack.Text
Imports directcloud = bbs.TradingName.ServiceClient.BackendServerService
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.ComponentModel

Imports melredor.DD.Common

Imports melredor.Supplier
Imports melredor.Stock

Namespace DD.Customer
Partial Public Class Dbmaster
    Inherits DDbase

    ''' <summary>
    ''' Nullable date column. Setting the same date twice raises PropertyHasChanged only the first
    ''' time, because assigning an unchanged value is detected and ignored.
    ''' </summary>
    <DataMember()> Public Overridable Property loyaltycard_expiry As DateTime?
        Set(value As DateTime?)
            Dim loc__x As Boolean = False
            ' PropertyModify runs before the comparison, so its returned value, not the caller's
            ' argument, is what gets compared and stored.
            value = PropertyModify("loyaltycard_expiry", value)
            ' Clearing a stored date counts as a change; clearing a field that is already empty
            ' does not.
            If Not value.HasValue Then
                If _loyaltycard_expiry.HasValue Then loc__x = True
            Else
                If Not value.Equals(_loyaltycard_expiry) Then loc__x = True
            End If
            ' The backing field is written only when a difference was found, so PropertyHasChanged
            ' listeners never see no-op assignments.
            If loc__x Then
                _loyaltycard_expiry = value
                PropertyHasChanged("loyaltycard_expiry")
            End If
        End Set
        Get
            Return _loyaltycard_expiry
        End Get
    End Property


    ''' <summary>
    ''' Nullable date with the same change detection as loyaltycard_expiry; no range check is made
    ''' on the date.
    ''' </summary>
    <DataMember()> Public Overridable Property statement_sent_date As DateTime?
        Set(value As DateTime?)
            Dim loc__x As Boolean = False
            value = PropertyModify("statement_sent_date", value)
            If Not value.HasValue Then
                If _statement_sent_date.HasValue Then loc__x = True
            Else
                If Not value.Equals(_statement_sent_date) Then loc__x = True
            End If
            If loc__x Then
                _statement_sent_date = value
                PropertyHasChanged("statement_sent_date")
            End If
        End Set
        Get
            Return _statement_sent_date
        End Get
    End Property


    ''' <summary>
    ''' Foreign key to C_Tax_System. Zero and Nothing both mean no tax system, and a non-empty key
    ''' may be checked against the database before it is accepted.
    ''' </summary>
    <DataMember()>
    Public Overridable Property taxsystemno As Integer?
        Get
            Return _taxsystemno
        End Get
        Set(value As Integer?)
            ' Zero is normalised to Nothing so both are stored alike. When value is already
            ' Nothing, the comparison yields Nothing, which If treats as false, so a null input
            ' passes through unchanged.
            If value = 0 Then value = Nothing
            Dim loc__x As Boolean = False
            value = PropertyModify("taxsystemno", value)
            If Not value.HasValue Then
                If _taxsystemno.HasValue Then loc__x = True
            Else
                If Not value.Equals(_taxsystemno) Then loc__x = True
            End If
            If loc__x Then
                ' The existence query runs only when a context is attached, the key is non-empty,
                ' the context is not in its _loading phase, and __checkForeignExists is set. Keys
                ' arriving during loading are accepted without a lookup.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    ' Throwing here happens before _taxsystemno or _Taxsystem is touched. For
                    ' example, setting 42 when no C_TAX_SYSTEM 42 exists raises
                    ' DatabaseNotFoundException and leaves the old key in place.
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Dbmaster]", value))
                    End If
                End If

                ' Dropping the cached object before changing the key stops Taxsystem from
                ' returning the record for the previous key; the next read loads again.
                _Taxsystem = Nothing
                _taxsystemno = value
                PropertyHasChanged("taxsystemno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Lazily resolved record for taxsystemno. It is excluded from JSON and data-contract
    ''' serialization, so only the key travels with the object.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Taxsystem() As Global.melredor.Common.C_Tax_System
        Get
            ' With no key there is no record, and the context is not consulted.
            If (Not _taxsystemno.HasValue) Then Return Nothing
            If (_Taxsystem Is Nothing) Then
                ' With __AutoLoad on, an empty cache triggers an uncached, non-forced load; if
                ' _ddx is not set, loadTaxsystem exits quietly and this getter returns Nothing.
                ' With __AutoLoad off, callers must call loadTaxsystem first.
                If (__AutoLoad) Then
                    loadTaxsystem(False)
                Else
                    Throw New Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
                End If
            End If
            Return _Taxsystem
        End Get
    End Property

    ''' <summary>
    ''' Key as text for display, or Nothing when no tax system is set.
    ''' </summary>
    Public ReadOnly Property taxsystemno_NiceID As String
        Get
            If Not taxsystemno.HasValue Then Return Nothing
            Return taxsystemno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the object's key still
    ''' matches taxsystemno.
    ''' </summary>
    Public Function isloadedTaxsystem() As Boolean
        If _Taxsystem Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Clears the cache but keeps the key, so the next Taxsystem read reloads or throws depending
    ''' on __AutoLoad.
    ''' </summary>
    Public Sub unloadTaxsystem()
        _Taxsystem = Nothing
    End Sub

    ''' <summary>
    ''' Fills _Taxsystem from the context. reload forces a fetch even when an object is cached;
    ''' cached chooses the context's LoadCached over Load.
    ''' </summary>
    Public Sub loadTaxsystem(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim x As MelreDorContext = _ddx
        If x Is Nothing Then
            ' Without a context, auto-load mode returns silently so property reads do not fail,
            ' while an explicit call outside that mode throws.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadTaxsystem")
        End If
        ' An empty key clears any stale object and skips the database.
        If _taxsystemno.HasValue = False Then
            _Taxsystem = Nothing
            Exit Sub
        End If

        ' When reload is False and an object is cached, keep it only while its __primarykey equals
        ' the key. For example, a cached record 5 with the key now 7 jumps to lll and loads 7.
        If Not _Taxsystem Is Nothing And reload = False Then
            If Not _Taxsystem Is Nothing Then
                If _Taxsystem.__primarykey <> _taxsystemno Then GoTo lll
            End If
            Exit Sub
        End If
lll:
        ' The choice between the context's cached and direct load depends only on the cached
        ' argument; the result replaces whatever was cached.
        If cached Then
            _Taxsystem = x.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
        Else
            _Taxsystem = x.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
        End If
    End Sub

    ''' <summary>
    ''' Assigns the related object directly and derives taxsystemno from its __primarykey. Unlike
    ''' the taxsystemno setter, it calls neither PropertyModify nor the existence check, and does
    ''' not map key 0 to Nothing.
    ''' </summary>
    Public Sub setTaxsystem(ob As Global.melredor.Common.C_Tax_System)
        Dim loc__x As Boolean
        ' The change flag starts from object identity: a different reference from the loaded one,
        ' or nothing loaded yet, counts as a change for now. Reading Taxsystem here cannot trigger
        ' a load because isloaded was true.
        If isloadedTaxsystem() Then
            If (Not Taxsystem Is ob) Then
                loc__x = True
            Else
                loc__x = False
            End If
        Else
            loc__x = True
        End If
        _Taxsystem = ob

        ' Passing Nothing clears the key, and the flag keeps its identity-based value from above.
        If ob Is Nothing Then
            _taxsystemno = Nothing
        Else
            ' A different instance carrying the same primary key is not reported, since only the
            ' key is persisted. For example, with key 3 loaded, a new instance with key 3 swaps
            ' the cache without notification.
            If _taxsystemno.HasValue AndAlso _taxsystemno = ob.__primarykey Then
                loc__x = False

            Else

                _taxsystemno = ob.__primarykey
                loc__x = True
            End If
        End If

        ' Notification names the key column, because that is the persisted field the object maps
        ' to.
        If loc__x Then PropertyHasChanged("taxsystemno")
    End Sub


    ''' <summary>
    ''' Text column capped at 255 characters.
    ''' </summary>
    <DataMember()> Public Overridable Property webshop_customer_id As String
        Set(value As String)
            Dim loc__x As Boolean = False
            If Not value Is Nothing Then
                ' Longer input is cut to its first 255 characters before PropertyModify sees it.
                ' The flag is forced here and later checks only ever set it, so a truncation
                ' always fires PropertyHasChanged. For example, a 300-character id keeps
                ' characters 1 to 255.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    loc__x = True
                End If
            End If
            value = PropertyModify("webshop_customer_id", value)
            If value Is Nothing Then
                If Not _webshop_customer_id Is Nothing Then loc__x = True
            Else
                ' String.Equals is ordinal and case-sensitive, so a change in letter case alone
                ' counts as a change.
                If Not value.Equals(_webshop_customer_id) Then loc__x = True
            End If
            If loc__x Then
                _webshop_customer_id = value
                PropertyHasChanged("webshop_customer_id")
            End If
        End Set
        Get
            Return _webshop_customer_id
        End Get
    End Property


    ''' <summary>
    ''' Nullable timestamp using the same change detection as the other date columns.
    ''' </summary>
    <DataMember()> Public Overridable Property webshop_updated As DateTime?
        Set(value As DateTime?)
            Dim loc__x As Boolean = False
            value = PropertyModify("webshop_updated", value)
            If Not value.HasValue Then
                If _webshop_updated.HasValue Then loc__x = True
            Else
                If Not value.Equals(_webshop_updated) Then loc__x = True
            End If
            If loc__x Then
                _webshop_updated = value
                PropertyHasChanged("webshop_updated")
            End If
        End Set
        Get
            Return _webshop_updated
        End Get
    End Property


    ''' <summary>
    ''' Decimal column clamped between the bounds Main.MaxValuePrecisionScale and
    ''' Main.MinValuePrecisionScale return for precision 12, scale 2.
    ''' </summary>
    <DataMember()> Public Overridable Property automatic_line_discount As Decimal
        Set(value As Decimal)
            Dim loc__x As Boolean = False
            ' Clamping is skipped only while an attached context is _loading, so values read in
            ' are kept exactly. With no context, or outside loading, an out-of-range input is
            ' replaced by the bound.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If (_ddx Is Nothing) OrElse (Not _ddx._loading) Then value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If (_ddx Is Nothing) OrElse (Not _ddx._loading) Then value = Main.MinValuePrecisionScale(12, 2)
            End If
            value = PropertyModify("automatic_line_discount", value)
            ' PropertyModify runs after clamping, so its result is stored without a second range
            ' check; Decimal cannot be null, so plain inequality is enough.
            If _automatic_line_discount <> value Then
                loc__x = True
            End If
            If loc__x Then
                _automatic_line_discount = value
                PropertyHasChanged("automatic_line_discount")
            End If
        End Set
        Get
            Return _automatic_line_discount
        End Get
    End Property


    ''' <summary>
    ''' Foreign key to Crmaster with the same zero-to-Nothing mapping, optional existence check and
    ''' cache reset as taxsystemno.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dealerno As Integer?
        Get
            Return _dealerno
        End Get
        Set(value As Integer?)
            If value = 0 Then value = Nothing
            Dim loc__x As Boolean = False
            value = PropertyModify("dealerno", value)
            If Not value.HasValue Then
                If _dealerno.HasValue Then loc__x = True
            Else
                If Not value.Equals(_dealerno) Then loc__x = True
            End If
            If loc__x Then
                ' Existence is checked against CRMASTER, and a failure throws before _dealerno or
                ' _Dealer changes.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Crmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Dbmaster]", value))
                    End If
                End If

                ' Clearing the cached dealer keeps Dealer consistent with the new key.
                _Dealer = Nothing
                _dealerno = value
                PropertyHasChanged("dealerno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Lazily loaded Crmaster for dealerno, hidden from JSON and data-contract serialization.
    ''' </summary>
    <Browsable(True)> <IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Dealer() As melredor.Supplier.Crmaster
        Get
            If (Not _dealerno.HasValue) Then Return Nothing
            If (_Dealer Is Nothing) Then
                ' Auto-load mode fetches on first read; otherwise loadDealer must be called first
                ' or this throws.
                If (__AutoLoad) Then
                    loadDealer(False)
                Else
                    Throw New Exception("Attempted to access Dealer before calling loadDealer [CRMASTER]")
                End If
            End If
            Return _Dealer
        End Get
    End Property

    ''' <summary>
    ''' Dealer key as text, or Nothing when no dealer is set.
    ''' </summary>
    Public ReadOnly Property dealerno_NiceID As String
        Get
            If Not dealerno.HasValue Then Return Nothing
            Return dealerno.ToString
        End Get
    End Property

    ''' <summary>
    ''' True whenever a dealer object is cached, even if its key differs from dealerno.
    ''' </summary>
    Public Function isloadedDealer() As Boolean
        If _Dealer Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Drops the cached dealer but keeps dealerno.
    ''' </summary>
    Public Sub unloadDealer()
        _Dealer = Nothing
    End Sub

    ''' <summary>
    ''' Follows loadTaxsystem's steps in order: missing context, empty key, cache whose key still
    ''' matches, then Load or LoadCached.
    ''' </summary>
    Public Sub loadDealer(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim x As MelreDorContext = _ddx
        If x Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadDealer")
        End If
        If _dealerno.HasValue = False Then
            _Dealer = Nothing
            Exit Sub
        End If

        If Not _Dealer Is Nothing And reload = False Then
            If Not _Dealer Is Nothing Then
                ' A cached dealer whose key no longer matches _dealerno is fetched again even when
                ' reload is False.
                If _Dealer.__primarykey <> _dealerno Then GoTo lll
            End If
            Exit Sub
        End If
lll:
        If cached Then
            _Dealer = x.LoadCached(Of Crmaster)(_dealerno)
        Else
            _Dealer = x.Load(Of Crmaster)(_dealerno)
        End If
    End Sub

    ''' <summary>
    ''' Sets Dealer and dealerno together, bypassing PropertyModify and the CRMASTER existence
    ''' check. A new instance with the same key raises no notification.
    ''' </summary>
    Public Sub setDealer(ob As melredor.Supplier.Crmaster)
        Dim loc__x As Boolean
        If isloadedDealer() Then
            If (Not Dealer Is ob) Then
                loc__x = True
            Else
                loc__x = False
            End If
        Else
            loc__x = True
        End If
        _Dealer = ob

        If ob Is Nothing Then
            _dealerno = Nothing
        Else
            If _dealerno.HasValue AndAlso _dealerno = ob.__primarykey Then
                loc__x = False

            Else

                _dealerno = ob.__primarykey
                loc__x = True
            End If
        End If

        ' The event names dealerno, the persisted key, not Dealer.
        If loc__x Then PropertyHasChanged("dealerno")
    End Sub


    ''' <summary>
    ''' Boolean flag; a change is detected by plain inequality after PropertyModify.
    ''' </summary>
    <DataMember()> Public Overridable Property loyaltycard_welcome_sent As Boolean
        Set(value As Boolean)
            Dim loc__x As Boolean = False
            value = PropertyModify("loyaltycard_welcome_sent", value)
            If _loyaltycard_welcome_sent <> value Then
                loc__x = True
            End If
            If loc__x Then
                _loyaltycard_welcome_sent = value
                PropertyHasChanged("loyaltycard_welcome_sent")
            End If
        End Set
        Get
            Return _loyaltycard_welcome_sent
        End Get
    End Property


    ''' <summary>
    ''' Nullable date with the shared null-aware change detection.
    ''' </summary>
    <DataMember()> Public Overridable Property loyaltycard_welcome_sent_date As DateTime?
        Set(value As DateTime?)
            Dim loc__x As Boolean = False
            value = PropertyModify("loyaltycard_welcome_sent_date", value)
            If Not value.HasValue Then
                If _loyaltycard_welcome_sent_date.HasValue Then loc__x = True
            Else
                If Not value.Equals(_loyaltycard_welcome_sent_date) Then loc__x = True
            End If
            If loc__x Then
                _loyaltycard_welcome_sent_date = value
                PropertyHasChanged("loyaltycard_welcome_sent_date")
            End If
        End Set
        Get
            Return _loyaltycard_welcome_sent_date
        End Get
    End Property


    ''' <summary>
    ''' Boolean flag with the same inequality-based change detection.
    ''' </summary>
    <DataMember()> Public Overridable Property brisavex_enable As Boolean
        Set(value As Boolean)
            Dim loc__x As Boolean = False
            value = PropertyModify("brisavex_enable", value)
            If _brisavex_enable <> value Then
                loc__x = True
            End If
            If loc__x Then
                _brisavex_enable = value
                PropertyHasChanged("brisavex_enable")
            End If
        End Set
        Get
            Return _brisavex_enable
        End Get
    End Property


    ''' <summary>
    ''' Text capped at 255 characters like webshop_customer_id. Over-long input is truncated and
    ''' always reported as changed.
    ''' </summary>
    <DataMember()> Public Overridable Property brisavex_apikey As String
        Set(value As String)
            Dim loc__x As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    loc__x = True
                End If
            End If
            value = PropertyModify("brisavex_apikey", value)
            If value Is Nothing Then
                If Not _brisavex_apikey Is Nothing Then loc__x = True
            Else
                If Not value.Equals(_brisavex_apikey) Then loc__x = True
            End If
            If loc__x Then
                _brisavex_apikey = value
                PropertyHasChanged("brisavex_apikey")
            End If
        End Set
        Get
            Return _brisavex_apikey
        End Get
    End Property


    ''' <summary>
    ''' Plain Integer, not a checked foreign key, so zero is stored as zero and no existence check
    ''' runs.
    ''' </summary>
    <DataMember()> Public Overridable Property brisavex_pricelist As Integer
        Set(value As Integer)
            Dim loc__x As Boolean = False
            value = PropertyModify("brisavex_pricelist", value)
            If _brisavex_pricelist <> value Then
                loc__x = True
            End If
            If loc__x Then
                _brisavex_pricelist = value
                PropertyHasChanged("brisavex_pricelist")
            End If
        End Set
        Get
            Return _brisavex_pricelist
        End Get
    End Property


    ''' <summary>
    ''' No range is enforced; any Integer, including a negative one, is stored.
    ''' </summary>
    <DataMember()> Public Overridable Property brisavex_pricelevel As Integer
        Set(value As Integer)
            Dim loc__x As Boolean = False
            value = PropertyModify("brisavex_pricelevel", value)
            If _brisavex_pricelevel <> value Then
                loc__x = True
            End If
            If loc__x Then
                _brisavex_pricelevel = value
                PropertyHasChanged("brisavex_pricelevel")
            End If
        End Set
        Get
            Return _brisavex_pricelevel
        End Get
    End Property


    ''' <summary>
    ''' Foreign key to Stock_Warehouse following the taxsystemno pattern: zero becomes Nothing,
    ''' optional existence check, and a cache reset on change.
    ''' </summary>
    <DataMember()>
    Public Overridable Property defaultwarehouseno As Integer?
        Get
            Return _defaultwarehouseno
        End Get
        Set(value As Integer?)
            If value = 0 Then value = Nothing
            Dim loc__x As Boolean = False
            value = PropertyModify("defaultwarehouseno", value)
            If Not value.HasValue Then
                If _defaultwarehouseno.HasValue Then loc__x = True
            Else
                If Not value.Equals(_defaultwarehouseno) Then loc__x = True
            End If
            If loc__x Then
                ' Existence is checked against STOCK_WAREHOUSE only outside loading and when
                ' __checkForeignExists is set.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Stock_Warehouse)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Dbmaster]", value))
                    End If
                End If

                ' Resetting the cache forces the next Defaultwarehouse read to load the new
                ' warehouse.
                _Defaultwarehouse = Nothing
                _defaultwarehouseno = value
                PropertyHasChanged("defaultwarehouseno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Lazily loaded warehouse for defaultwarehouseno, excluded from both serializers.
    ''' </summary>
    <IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> <Browsable(True)> Public Overridable ReadOnly Property Defaultwarehouse() As melredor.Stock.Stock_Warehouse
        Get
            If (Not _defaultwarehouseno.HasValue) Then Return Nothing
            If (_Defaultwarehouse Is Nothing) Then
                If (__AutoLoad) Then
                    ' Without a context, this load returns quietly and the property yields
                    ' Nothing.
                    loadDefaultwarehouse(False)
                Else
                    Throw New Exception("Attempted to access Defaultwarehouse before calling loadDefaultwarehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Defaultwarehouse
        End Get
    End Property

    ''' <summary>
    ''' Warehouse key as text, or Nothing when none is set.
    ''' </summary>
    Public ReadOnly Property defaultwarehouseno_NiceID As String
        Get
            If Not defaultwarehouseno.HasValue Then Return Nothing
            Return defaultwarehouseno.ToString
        End Get
    End Property

    Public Function isloadedDefaultwarehouse() As Boolean
        If _Defaultwarehouse Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadDefaultwarehouse()
        _Defaultwarehouse = Nothing
    End Sub

    ''' <summary>
    ''' Same load sequence as the other related records; reload and cached behave as in
    ''' loadTaxsystem.
    ''' </summary>
    Public Sub loadDefaultwarehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim x As MelreDorContext = _ddx
        If x Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadDefaultwarehouse")
        End If
        If _defaultwarehouseno.HasValue = False Then
            _Defaultwarehouse = Nothing
            Exit Sub
        End If

        If Not _Defaultwarehouse Is Nothing And reload = False Then
            If Not _Defaultwarehouse Is Nothing Then
                ' A stale cached warehouse whose key differs from _defaultwarehouseno is replaced
                ' by a fresh load.
                If _Defaultwarehouse.__primarykey <> _defaultwarehouseno Then GoTo lll
            End If
            Exit Sub
        End If
lll:
        If cached Then
            _Defaultwarehouse = x.LoadCached(Of Stock_Warehouse)(_defaultwarehouseno)
        Else
            _Defaultwarehouse = x.Load(Of Stock_Warehouse)(_defaultwarehouseno)
        End If
    End Sub

    ''' <summary>
    ''' Assigns the warehouse and copies its __primarykey into defaultwarehouseno without
    ''' PropertyModify or the existence check.
    ''' </summary>
    Public Sub setDefaultwarehouse(ob As melredor.Stock.Stock_Warehouse)
        Dim loc__x As Boolean
        If isloadedDefaultwarehouse() Then
            If (Not Defaultwarehouse Is ob) Then
                loc__x = True
            Else
                loc__x = False
            End If
        Else
            loc__x = True
        End If
        _Defaultwarehouse = ob

        If ob Is Nothing Then
            _defaultwarehouseno = Nothing
        Else
            ' An equal key suppresses notification even when the object reference changed.
            If _defaultwarehouseno.HasValue AndAlso _defaultwarehouseno = ob.__primarykey Then
                loc__x = False

            Else

                _defaultwarehouseno = ob.__primarykey
                loc__x = True
            End If
        End If

        If loc__x Then PropertyHasChanged("defaultwarehouseno")
    End Sub


    ''' <summary>
    ''' Foreign key to C_Vattable with the shared foreign-key setter flow.
    ''' </summary>
    <DataMember()>
    Public Overridable Property salestaxoverrideno As Integer?
        Get
            Return _salestaxoverrideno
        End Get
        Set(value As Integer?)
            ' Zero is stored as Nothing, so no C_Vattable row is referenced.
            If value = 0 Then value = Nothing
            Dim loc__x As Boolean = False
            value = PropertyModify("salestaxoverrideno", value)
            If Not value.HasValue Then
                If _salestaxoverrideno.HasValue Then loc__x = True
            Else
                If Not value.Equals(_salestaxoverrideno) Then loc__x = True
            End If
            If loc__x Then
                ' An unknown C_VATTABLE key throws before the field or cache is touched.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Dbmaster]", value))
                    End If
                End If

                ' The cached C_Vattable is dropped so Salestaxoverride matches the new key.
                _Salestaxoverride = Nothing
                _salestaxoverrideno = value
                PropertyHasChanged("salestaxoverrideno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Lazily loaded C_Vattable for salestaxoverrideno, excluded from both serializers.
    ''' </summary>
    <Browsable(True)> <IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Salestaxoverride() As Global.melredor.Common.C_Vattable
        Get
            If (Not _salestaxoverrideno.HasValue) Then Return Nothing
            If (_Salestaxoverride Is Nothing) Then
                ' Auto-load mode fetches on first read; otherwise access throws until
                ' loadSalestaxoverride runs.
                If (__AutoLoad) Then
                    loadSalestaxoverride(False)
                Else
                    Throw New Exception("Attempted to access Salestaxoverride before calling loadSalestaxoverride [C_VATTABLE]")
                End If
            End If
            Return _Salestaxoverride
        End Get
    End Property

    Public ReadOnly Property salestaxoverrideno_NiceID As String
        Get
            If Not salestaxoverrideno.HasValue Then Return Nothing
            Return salestaxoverrideno.ToString
        End Get
    End Property

    Public Function isloadedSalestaxoverride() As Boolean
        If _Salestaxoverride Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadSalestaxoverride()
        _Salestaxoverride = Nothing
    End Sub

    ''' <summary>
    ''' Loads the C_Vattable for salestaxoverrideno using the same reload, cached and key-match
    ''' rules as the other loaders.
    ''' </summary>
    Public Sub loadSalestaxoverride(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim x As MelreDorContext = _ddx
        If x Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadSalestaxoverride")
        End If
        If _salestaxoverrideno.HasValue = False Then
            _Salestaxoverride = Nothing
            Exit Sub
        End If

        If Not _Salestaxoverride Is Nothing And reload = False Then
            If Not _Salestaxoverride Is Nothing Then
                ' A key mismatch with the cached object forces a fetch despite reload being False.
                If _Salestaxoverride.__primarykey <> _salestaxoverrideno Then GoTo lll
            End If
            Exit Sub
        End If
lll:
        If cached Then
            _Salestaxoverride = x.LoadCached(Of Global.melredor.Common.C_Vattable)(_salestaxoverrideno)
        Else
            _Salestaxoverride = x.Load(Of Global.melredor.Common.C_Vattable)(_salestaxoverrideno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and key together; only a changed key, or a changed reference when clearing,
    ''' raises PropertyHasChanged.
    ''' </summary>
    Public Sub setSalestaxoverride(ob As Global.melredor.Common.C_Vattable)
        Dim loc__x As Boolean
        If isloadedSalestaxoverride() Then
            If (Not Salestaxoverride Is ob) Then
                loc__x = True
            Else
                loc__x = False
            End If
        Else
            loc__x = True
        End If
        _Salestaxoverride = ob

        If ob Is Nothing Then
            _salestaxoverrideno = Nothing
        Else
            ' Matching keys mean nothing persisted changed, so the flag is reset.
            If _salestaxoverrideno.HasValue AndAlso _salestaxoverrideno = ob.__primarykey Then
                loc__x = False

            Else

                _salestaxoverrideno = ob.__primarykey
                loc__x = True
            End If
        End If

        If loc__x Then PropertyHasChanged("salestaxoverrideno")
    End Sub


    ''' <summary>
    ''' Boolean flag with inequality-based change detection.
    ''' </summary>
    <DataMember()> Public Overridable Property order_required As Boolean
        Set(value As Boolean)
            Dim loc__x As Boolean = False
            value = PropertyModify("order_required", value)
            If _order_required <> value Then
                loc__x = True
            End If
            If loc__x Then
                _order_required = value
                PropertyHasChanged("order_required")
            End If
        End Set
        Get
            Return _order_required
        End Get
    End Property


    ''' <summary>
    ''' Stored as given, with no check that it is a valid day or fits birthday_month; 0, or 31 with
    ''' month 2, is accepted.
    ''' </summary>
    <DataMember()> Public Overridable Property birthday_day As Integer
        Set(value As Integer)
            Dim loc__x As Boolean = False
            value = PropertyModify("birthday_day", value)
            If _birthday_day <> value Then
                loc__x = True
            End If
            If loc__x Then
                _birthday_day = value
                PropertyHasChanged("birthday_day")
            End If
        End Set
        Get
            Return _birthday_day
        End Get
    End Property


    ''' <summary>
    ''' No 1-to-12 range check is made, and no date is built from this value and birthday_day here.
    ''' </summary>
    <DataMember()> Public Overridable Property birthday_month As Integer
        Set(value As Integer)
            Dim loc__x As Boolean = False
            value = PropertyModify("birthday_month", value)
            If _birthday_month <> value Then
                loc__x = True
            End If
            If loc__x Then
                _birthday_month = value
                PropertyHasChanged("birthday_month")
            End If
        End Set
        Get
            Return _birthday_month
        End Get
    End Property


End Class
End Namespace
