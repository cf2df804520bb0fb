' Maps one row of the INV_GIFT_VOUCHER_TRANSACTION table to an object that records an amount
' against an optional invoice, credit note and gift voucher, along with four replication columns.
' Each column setter passes the incoming value through PropertyModify and compares the result with
' its backing field; only on a real change does it write the field and call PropertyHasChanged.
' The three link setters also turn 0 into Nothing, can verify that the target row exists, and drop
' the cached linked object. Linked objects sit in private fields and are filled by the load
' methods through the _ddx context, either on demand from the read-only object properties when
' __AutoLoad is set or by an explicit load call first. _FromSQLReader and _FromDictionary write
' the backing fields directly, skipping setters, notifications and checks, while _ToDictionary
' emits the nine column values.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Invoice

Namespace DD.Invoice
    ''' <summary>
    ''' Only members marked DataMember take part in data-contract serialization, so the linked
    ''' objects, marked IgnoreDataMember and JsonIgnore, travel only as their key numbers.
    ''' </summary>
    <DataContract()> _
    <Serializable()> _
    Public Class Inv_Gift_Voucher_Transaction
        Inherits DDbase

#Region " Properties "
        ''' <summary>
        ''' The replication columns get change detection in their setters but no range or existence
        ''' checks, and nothing else in the class reads them.
        ''' </summary>
        Private _replication_autopk As Long?
        Private _replication_create_serverno As Short?
        Private _replication_modify_serverno As Short?
        Private _replication_modified As Date?
        ''' <summary>
        ''' Primary key column; it is not nullable, so a DBNull key coming from a reader or
        ''' dictionary is stored as 0.
        ''' </summary>
        Private _giftvouchertransno As Long
        Private _invoiceno As Integer?
        ''' <summary>
        ''' Cache of the linked invoice; Nothing means either no key or not yet loaded. The
        ''' invoiceno setter clears it on a key change, and loadInvoice reloads it when its key no
        ''' longer matches _invoiceno.
        ''' </summary>
        Private _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing
        ''' <summary>
        ''' Same pairing of key and cached object as _invoiceno and _Invoice, for the credit note.
        ''' </summary>
        Private _creditnoteno As Integer?
        Private _Creditnote As Global.melredor.Invoice.Inv_Creditnote = Nothing
        ''' <summary>
        ''' Kept within the bounds of a precision 12, scale 2 column by the amount setter, except
        ''' while the context is loading.
        ''' </summary>
        Private _amount As Decimal
        ''' <summary>
        ''' Long key, unlike the Integer invoice and credit note keys, so setGiftvoucher converts
        ''' with ToInt64.
        ''' </summary>
        Private _giftvoucherno As Long?
        Private _Giftvoucher As Global.melredor.Invoice.Inv_Gift_Voucher = Nothing

#Region " Constants "

#End Region

#End Region

        ''' <summary>
        ''' Table name that the base class pairs with __pkcolname and __primarykey to address this
        ''' row.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "INV_GIFT_VOUCHER_TRANSACTION"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return giftvouchertransno
            End Get
            Set(ByVal value As Object)
                ' Assigns through the giftvouchertransno setter, so the Object value is converted
                ' to Long there, and a different key goes through PropertyModify and raises
                ' PropertyHasChanged.
                giftvouchertransno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "giftvouchertransno"
            End Get
        End Property

#Region " Refresh "

        ''' <summary>
        ''' The key is never Nothing, so this always yields a string; an unsaved row with key 0
        ''' gives "0".
        ''' </summary>
        Public ReadOnly Property giftvouchertransno_NiceID() As String
            Get
                Return giftvouchertransno.ToString()
            End Get
        End Property
#End Region

#Region " Fields Property "
        '#DataMember
        <DataMember()> _
        Public Overridable Property replication_autopk() As Long?
            Get
                Return _replication_autopk
            End Get
            Set(ByVal value As Long?)
                ' Every nullable column setter follows this pattern: take the value PropertyModify
                ' returns, compare it with the field, and write and notify only if it differs, so
                ' assigning the current value raises no notification.
                Dim changed As Boolean = False
                value = PropertyModify("replication_autopk", value)
                ' Worked cases: Nothing over Nothing is no change; Nothing over 5 is a change; 5
                ' over Nothing fails Equals and is a change; 5 over 5 is no change.
                If Not value.HasValue Then
                    If _replication_autopk.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_replication_autopk) Then
                    changed = True
                End If

                If changed Then
                    _replication_autopk = value
                    PropertyHasChanged("replication_autopk")
                End If

            End Set
        End Property

        '#DataMember
        <DataMember()> _
        Public Overridable Property replication_create_serverno() As Short?
            Get
                Return _replication_create_serverno
            End Get
            Set(ByVal value As Short?)
                Dim changed As Boolean = False
                value = PropertyModify("replication_create_serverno", value)
                If Not value.HasValue Then
                    If _replication_create_serverno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_replication_create_serverno) Then
                    changed = True
                End If

                If changed Then
                    _replication_create_serverno = value
                    PropertyHasChanged("replication_create_serverno")
                End If

            End Set
        End Property

        '#DataMember
        <DataMember()> _
        Public Overridable Property replication_modify_serverno() As Short?
            Get
                Return _replication_modify_serverno
            End Get
            Set(ByVal value As Short?)
                Dim changed As Boolean = False
                value = PropertyModify("replication_modify_serverno", value)
                If Not value.HasValue Then
                    If _replication_modify_serverno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_replication_modify_serverno) Then
                    changed = True
                End If

                If changed Then
                    _replication_modify_serverno = value
                    PropertyHasChanged("replication_modify_serverno")
                End If

            End Set
        End Property

        '#DataMember
        <DataMember()> _
        Public Overridable Property replication_modified() As Date?
            Get
                Return _replication_modified
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                value = PropertyModify("replication_modified", value)
                If Not value.HasValue Then
                    If _replication_modified.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_replication_modified) Then
                    changed = True
                End If

                If changed Then
                    _replication_modified = value
                    PropertyHasChanged("replication_modified")
                End If

            End Set
        End Property

        '#DataMember
        <DataMember()> _
        Public Overridable Property giftvouchertransno() As Long
            Get
                Return _giftvouchertransno
            End Get
            Set(ByVal value As Long)
                Dim changed As Boolean = False
                ' Non-nullable key, so a plain equality test is enough; setting 7 over 7 does
                ' nothing, while 7 over 0 writes and notifies.
                value = PropertyModify("giftvouchertransno", value)

                If _giftvouchertransno = value Then
                    'no change
                Else
                    changed = True
                End If

                If changed Then
                    _giftvouchertransno = value
                    PropertyHasChanged("giftvouchertransno")
                End If

            End Set
        End Property

        '#DataMember
        <DataMember()> _
        Public Overridable Property invoiceno() As Integer?
            Get
                Return _invoiceno
            End Get
            Set(ByVal value As Integer?)
                ' With a nullable value, Nothing = 0 is Nothing and the If is not taken, so only a
                ' real 0 is turned into Nothing; assigning 0 therefore unlinks the invoice.
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False
                value = PropertyModify("invoiceno", value)
                If Not value.HasValue Then
                    If _invoiceno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_invoiceno) Then
                    changed = True
                End If

                If changed Then
                    ' The existence check runs only when a context is attached, the new key is not
                    ' Nothing, the context is not loading and __checkForeignExists is True; a
                    ' missing row throws before any field is touched, leaving the old key and
                    ' cached object in place.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Gift_Voucher_Transaction]", value))
                        End If
                    End If
                    ' Drops the cached invoice so the next Invoice access or loadInvoice call
                    ' fetches the row for the new key rather than returning the old one.
                    _Invoice = Nothing
                    _invoiceno = value
                    PropertyHasChanged("invoiceno")
                End If

            End Set
        End Property

#End Region


#Region " Properties Foreign Objects "
        ''' <summary>
        ''' Read-only view of the linked invoice; to link an object, use setInvoice or set
        ''' invoiceno.
        ''' </summary>
        <JsonIgnore(), Browsable(True)> _
        <IgnoreDataMember()> _
        Public Overridable ReadOnly Property Invoice() As Global.melredor.Invoice.Inv_Invoice
            Get
                ' With no key there is nothing to load, so Nothing is returned even when
                ' __AutoLoad is off.
                If Not _invoiceno.HasValue Then
                    Return Nothing
                End If
                If _Invoice Is Nothing Then
                    ' If __AutoLoad is on but no context is attached, loadInvoice returns quietly
                    ' and this getter returns Nothing instead of throwing.
                    If __AutoLoad Then
                        loadInvoice(False)
                    Else
                        Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                    End If
                End If
                Return _Invoice
            End Get
        End Property

        Public ReadOnly Property invoiceno_NiceID() As String
            Get
                If Not invoiceno.HasValue Then Return Nothing
                Return invoiceno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether an object is cached; it does not check that the object's key still
        ''' equals _invoiceno.
        ''' </summary>
        Public Function isloadedInvoice() As Boolean
            If _Invoice Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadInvoice()
            _Invoice = Nothing
        End Sub

        ''' <summary>
        ''' Use reload to force a fresh fetch even when an object is cached, and cached to fetch
        ''' through LoadCached instead of Load; whatever the call returns replaces _Invoice.
        ''' </summary>
        Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = Me._ddx
            ' A missing context is tolerated silently only under __AutoLoad, which lets the
            ' Invoice getter return Nothing instead of failing.
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadInvoice")
            End If
            ' Clears any stale cached invoice left by a key that is now Nothing.
            If Not _invoiceno.HasValue Then
                _Invoice = Nothing
                Exit Sub
            End If
            ' Exits only when an object is cached, reload is False and the cached object's key
            ' equals _invoiceno. A key mismatch can happen because _FromDictionary and
            ' _FromSQLReader change _invoiceno without clearing _Invoice; with cached key 5 and
            ' _invoiceno 7, the row is fetched again.
            If _Invoice IsNot Nothing AndAlso ((Not reload) AndAlso Not (_Invoice IsNot Nothing AndAlso _Invoice.__primarykey <> _invoiceno)) Then
                Exit Sub
            End If
            If cached Then
                _Invoice = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            Else
                _Invoice = ddx.Load(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
            End If
        End Sub

        ''' <summary>
        ''' Links an already loaded invoice object and derives the key from it, skipping
        ''' PropertyModify and the existence check that the invoiceno setter applies.
        ''' </summary>
        Public Sub setInvoice(ByVal ob As Global.melredor.Invoice.Inv_Invoice)
            'no need to try and load because in unloaded the _invoiceno will be set or nothing
            Dim changed As Boolean
            If isloadedInvoice() Then
                ' Only reached when an object is cached, so the getter returns it without
                ' triggering a load.
                If Not Me.Invoice Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Invoice = ob
            ' Passing Nothing always leaves changed True, because an object was cached or the
            ' not-loaded branch was taken, so PropertyHasChanged fires even when _invoiceno was
            ' already Nothing.
            If ob Is Nothing Then
                _invoiceno = Nothing
            Else
                ' For a non-Nothing object, the key comparison overrides the earlier result. A
                ' different instance with the same key 5 raises no notification, while key 5 over
                ' key 3 or over Nothing does.
                If _invoiceno.HasValue AndAlso (_invoiceno = ob.__primarykey) Then
                    changed = False
                Else
                    ' The base key is an Object, so it is converted to the Integer type of this
                    ' column; a key that is not convertible throws here, after _Invoice has
                    ' already been replaced.
                    _invoiceno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If

            End If
            If changed Then PropertyHasChanged("invoiceno")
        End Sub

        '#DataMember
        <DataMember()> _
        Public Overridable Property creditnoteno() As Integer?
            Get
                Return _creditnoteno
            End Get
            Set(ByVal value As Integer?)
                ' Same zero-to-Nothing rule, existence check and cache clearing as the invoiceno
                ' setter, against INV_CREDITNOTE.
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False
                value = PropertyModify("creditnoteno", value)
                If Not value.HasValue Then
                    If _creditnoteno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_creditnoteno) Then
                    changed = True
                End If

                If changed Then
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Creditnote)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE #{0} Does Not Exist In Database [Inv_Gift_Voucher_Transaction]", value))
                        End If
                    End If
                    _Creditnote = Nothing
                    _creditnoteno = value
                    PropertyHasChanged("creditnoteno")
                End If

            End Set
        End Property

#End Region


#Region " Properties Foreign Objects "
        <IgnoreDataMember()> _
        <Browsable(True)> _
        <JsonIgnore()> _
        Public Overridable ReadOnly Property Creditnote() As Global.melredor.Invoice.Inv_Creditnote
            Get
                ' Same access rules as Invoice: Nothing without a key, auto-load when allowed,
                ' otherwise an exception that names the required loadCreditnote call.
                If Not _creditnoteno.HasValue Then
                    Return Nothing
                End If
                If _Creditnote Is Nothing Then
                    If __AutoLoad Then
                        loadCreditnote(False)
                    Else
                        Throw New Exception("Attempted to access Creditnote before calling loadCreditnote [INV_CREDITNOTE]")
                    End If
                End If
                Return _Creditnote
            End Get
        End Property

        Public ReadOnly Property creditnoteno_NiceID() As String
            Get
                If Not creditnoteno.HasValue Then Return Nothing
                Return creditnoteno.ToString()
            End Get
        End Property

        Public Function isloadedCreditnote() As Boolean
            If _Creditnote Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadCreditnote()
            _Creditnote = Nothing
        End Sub

        Public Sub loadCreditnote(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = Me._ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadCreditnote")
            End If
            If Not _creditnoteno.HasValue Then
                _Creditnote = Nothing
                Exit Sub
            End If
            ' Same reuse test as loadInvoice: a cached credit note is kept only if reload is False
            ' and its key still matches _creditnoteno.
            If _Creditnote IsNot Nothing AndAlso ((Not reload) AndAlso Not (_Creditnote IsNot Nothing AndAlso _Creditnote.__primarykey <> _creditnoteno)) Then
                Exit Sub
            End If
            If cached Then
                _Creditnote = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            Else
                _Creditnote = ddx.Load(Of Global.melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            End If
        End Sub

        ''' <summary>
        ''' Same key-driven change rule as setInvoice: passing Nothing always notifies, and an
        ''' object whose key equals the current _creditnoteno does not.
        ''' </summary>
        Public Sub setCreditnote(ByVal ob As Global.melredor.Invoice.Inv_Creditnote)
            'no need to try and load because in unloaded the _creditnoteno will be set or nothing
            Dim changed As Boolean
            If isloadedCreditnote() Then
                If Not Creditnote Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Creditnote = ob
            If ob Is Nothing Then
                _creditnoteno = Nothing
            Else
                If _creditnoteno.HasValue AndAlso (_creditnoteno = ob.__primarykey) Then
                    changed = False
                Else
                    _creditnoteno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If

            End If
            If changed Then PropertyHasChanged("creditnoteno")
        End Sub

        '#DataMember
        <DataMember()> _
        Public Overridable Property amount() As Decimal
            Get
                Return _amount
            End Get
            Set(ByVal value As Decimal)
                ' Values above the column bound are clamped rather than rejected, but only outside
                ' loading, so data read while the context loads is stored as given.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If

                ' Lower bound handled the same way; with both checks in place, a value assigned
                ' outside loading ends up within the MinValuePrecisionScale to
                ' MaxValuePrecisionScale range before PropertyModify sees it.
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If

                Dim changed As Boolean = False
                ' PropertyModify runs after clamping, so its return value is compared as is and is
                ' not clamped again.
                value = PropertyModify("amount", value)

                If _amount <> value Then
                    changed = True
                Else
                    'no change
                End If

                If changed Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If

            End Set
        End Property

        '#DataMember
        <DataMember()> _
        Public Overridable Property giftvoucherno() As Long?
            Get
                Return _giftvoucherno
            End Get
            Set(ByVal value As Long?)
                ' Same zero-to-Nothing rule as the other links; here the key is a Long, so 0L is
                ' unlinked.
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False
                value = PropertyModify("giftvoucherno", value)
                If Not value.HasValue Then
                    If _giftvoucherno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_giftvoucherno) Then
                    changed = True
                End If

                If changed Then
                    ' Existence is checked against INV_GIFT_VOUCHER under the same four conditions
                    ' as the other link setters, throwing DatabaseNotFoundException before the key
                    ' changes.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Gift_Voucher)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_GIFT_VOUCHER #{0} Does Not Exist In Database [Inv_Gift_Voucher_Transaction]", value))
                        End If
                    End If
                    _Giftvoucher = Nothing
                    _giftvoucherno = value
                    PropertyHasChanged("giftvoucherno")
                End If

            End Set
        End Property

#End Region


#Region " Properties Foreign Objects "
        <JsonIgnore(), Browsable(True)> _
        <IgnoreDataMember()> _
        Public Overridable ReadOnly Property Giftvoucher() As Global.melredor.Invoice.Inv_Gift_Voucher
            Get
                ' Returns Nothing without a key; otherwise it auto-loads when allowed and throws
                ' when no voucher is cached and __AutoLoad is off.
                If Not _giftvoucherno.HasValue Then
                    Return Nothing
                End If
                If _Giftvoucher Is Nothing Then
                    If __AutoLoad Then
                        loadGiftvoucher(False)
                    Else
                        Throw New Exception("Attempted to access Giftvoucher before calling loadGiftvoucher [INV_GIFT_VOUCHER]")
                    End If
                End If
                Return _Giftvoucher
            End Get
        End Property

        Public ReadOnly Property giftvoucherno_NiceID() As String
            Get
                If Not giftvoucherno.HasValue Then Return Nothing
                Return giftvoucherno.ToString()
            End Get
        End Property

        Public Function isloadedGiftvoucher() As Boolean
            If _Giftvoucher Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadGiftvoucher()
            _Giftvoucher = Nothing
        End Sub

        Public Sub loadGiftvoucher(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = Me._ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadGiftvoucher")
            End If
            If Not _giftvoucherno.HasValue Then
                _Giftvoucher = Nothing
                Exit Sub
            End If
            ' Keeps the cached voucher only when reload is False and its key equals
            ' _giftvoucherno; otherwise it fetches again.
            If _Giftvoucher IsNot Nothing AndAlso ((Not reload) AndAlso Not (_Giftvoucher IsNot Nothing AndAlso _Giftvoucher.__primarykey <> _giftvoucherno)) Then
                Exit Sub
            End If
            If cached Then
                _Giftvoucher = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Gift_Voucher)(_giftvoucherno)
            Else
                _Giftvoucher = ddx.Load(Of Global.melredor.Invoice.Inv_Gift_Voucher)(_giftvoucherno)
            End If
        End Sub

        Public Sub setGiftvoucher(ByVal ob As Global.melredor.Invoice.Inv_Gift_Voucher)
            'no need to try and load because in unloaded the _giftvoucherno will be set or nothing
            Dim changed As Boolean
            If isloadedGiftvoucher() Then
                If Not Giftvoucher Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Giftvoucher = ob
            If ob Is Nothing Then
                _giftvoucherno = Nothing
            Else
                ' Comparing the nullable key with the Object key is late-bound; an equal key
                ' clears changed so no notification fires for re-linking the same voucher.
                If _giftvoucherno.HasValue AndAlso (_giftvoucherno = ob.__primarykey) Then
                    changed = False
                Else
                    ' Converted to Int64 to match the Long column, unlike the Int32 conversion
                    ' used for invoices and credit notes.
                    _giftvoucherno = Convert.ToInt64(ob.__primarykey)
                    changed = True
                End If

            End If
            If changed Then PropertyHasChanged("giftvoucherno")
        End Sub

#End Region

#Region " Property Management"


        ''' <summary>
        ''' Maps each accepted field name to its type for SanitizeDictionary; the object property
        ''' names are listed with the type of their key column. The dictionary is built again on
        ''' every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim f As New Dictionary(Of String, Type)(9)
            f("replication_autopk") = GetType(System.Nullable(Of Long))
            f("replication_create_serverno") = GetType(System.Nullable(Of Short))
            f("replication_modify_serverno") = GetType(System.Nullable(Of Short))
            f("replication_modified") = GetType(System.Nullable(Of Date))
            f("giftvouchertransno") = GetType(Long)
            f("invoiceno") = GetType(System.Nullable(Of Integer))
            f("Invoice") = GetType(System.Nullable(Of Integer))
            f("creditnoteno") = GetType(System.Nullable(Of Integer))
            f("Creditnote") = GetType(System.Nullable(Of Integer))
            f("amount") = GetType(Decimal)
            f("giftvoucherno") = GetType(System.Nullable(Of Long))
            f("Giftvoucher") = GetType(System.Nullable(Of Long))
            Return f
        End Function

        ''' <summary>
        ''' Shared, so a raw dictionary can be sanitized before any instance exists; _FromDictionary
        ''' calls it when sanitize is True.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Fills the backing fields straight from a name-to-value map. Keys that are absent leave
        ''' their fields unchanged, and no setter logic runs, so there is no notification, clamping
        ''' or existence check, and no cached object is cleared.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            ' Without sanitize, values are used exactly as given, so their runtime types must
            ' convert to the field types.
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim val As Object = Nothing
            'replication_autopk
            If dict.TryGetValue("replication_autopk", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _replication_autopk = Nothing
                Else
                    ' The assignment converts the Object value to Long? implicitly; a value that
                    ' cannot be converted throws partway through, leaving earlier fields already
                    ' written.
                    _replication_autopk = val
                End If
            End If
            'replication_create_serverno
            If dict.TryGetValue("replication_create_serverno", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _replication_create_serverno = Nothing
                Else
                    _replication_create_serverno = val
                End If
            End If
            'replication_modify_serverno
            If dict.TryGetValue("replication_modify_serverno", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _replication_modify_serverno = Nothing
                Else
                    _replication_modify_serverno = val
                End If
            End If
            'replication_modified
            If dict.TryGetValue("replication_modified", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _replication_modified = Nothing
                Else
                    _replication_modified = val
                End If
            End If
            'giftvouchertransno
            If dict.TryGetValue("giftvouchertransno", val) Then
                If val Is DBNull.Value Then
                    ' The key field is not nullable, so DBNull becomes 0 rather than Nothing.
                    _giftvouchertransno = 0
                Else
                    _giftvouchertransno = val
                End If
            End If
            'invoiceno
            If dict.TryGetValue("invoiceno", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _invoiceno = Nothing
                Else
                    _invoiceno = val
                End If
            End If
            'creditnoteno
            If dict.TryGetValue("creditnoteno", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _creditnoteno = Nothing
                Else
                    _creditnoteno = val
                End If
            End If
            'amount
            If dict.TryGetValue("amount", val) Then
                ' Assigning Nothing to a Decimal stores 0, so a DBNull amount reads back as 0.
                If val Is DBNull.Value Then
                    'no default - not nullable!
                    _amount = Nothing
                Else
                    _amount = val
                End If
            End If
            'giftvoucherno
            If dict.TryGetValue("giftvoucherno", val) Then
                If val Is DBNull.Value Then
                    'leave NULL
                    _giftvoucherno = Nothing
                Else
                    _giftvoucherno = val
                End If
            End If

        End Sub

        ''' <summary>
        ''' Emits only the nine column values and never the linked objects; empty nullable fields
        ''' are boxed as Nothing, not DBNull.Value.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(9)
            d("replication_autopk") = Me._replication_autopk
            d("replication_create_serverno") = Me._replication_create_serverno
            d("replication_modify_serverno") = Me._replication_modify_serverno
            d("replication_modified") = Me._replication_modified
            d("giftvouchertransno") = Me._giftvouchertransno
            d("invoiceno") = Me._invoiceno
            d("creditnoteno") = Me._creditnoteno
            d("amount") = Me._amount
            d("giftvoucherno") = Me._giftvoucherno
            Return d
        End Function

        'overrides base
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))

            ' colidx maps column names to reader ordinals, so only the columns present in the
            ' query are read and the others keep their current values; like _FromDictionary, this
            ' writes fields directly and clears no cached objects.
            Dim idx As Integer = 0
            'replication_autopk
            If colidx.TryGetValue("replication_autopk", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _replication_autopk = Nothing
                Else
                    _replication_autopk = reader.GetInt64(idx)
                End If
            End If
            'replication_create_serverno
            If colidx.TryGetValue("replication_create_serverno", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _replication_create_serverno = Nothing
                Else
                    ' The server number columns are read with GetValue and converted to Short on
                    ' assignment rather than with a typed getter.
                    _replication_create_serverno = reader.GetValue(idx)
                End If
            End If
            'replication_modify_serverno
            If colidx.TryGetValue("replication_modify_serverno", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _replication_modify_serverno = Nothing
                Else
                    _replication_modify_serverno = reader.GetValue(idx)
                End If
            End If
            'replication_modified
            If colidx.TryGetValue("replication_modified", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _replication_modified = Nothing
                Else
                    _replication_modified = reader.GetDateTime(idx)
                End If
            End If
            'giftvouchertransno
            If colidx.TryGetValue("giftvouchertransno", idx) Then
                If reader.IsDBNull(idx) Then
                    _giftvouchertransno = 0
                Else
                    ' Read with GetInt64 to match the Long key field.
                    _giftvouchertransno = reader.GetInt64(idx)
                End If
            End If
            'invoiceno
            If colidx.TryGetValue("invoiceno", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _invoiceno = Nothing
                Else
                    _invoiceno = reader.GetInt32(idx)
                End If
            End If
            'creditnoteno
            If colidx.TryGetValue("creditnoteno", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _creditnoteno = Nothing
                Else
                    _creditnoteno = reader.GetInt32(idx)
                End If
            End If
            'amount
            If colidx.TryGetValue("amount", idx) Then
                If reader.IsDBNull(idx) Then
                    'no default - not nullable!
                    _amount = Nothing
                Else
                    ' Only the upper bound is applied here, so a value above
                    ' MaxValuePrecisionScale(12, 2) is capped, while a value below the minimum is
                    ' stored as read.
                    _amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
                End If
            End If
            'giftvoucherno
            If colidx.TryGetValue("giftvoucherno", idx) Then
                If reader.IsDBNull(idx) Then
                    'leave NULL
                    _giftvoucherno = Nothing
                Else
                    _giftvoucherno = reader.GetInt64(idx)
                End If
            End If

        End Sub



#End Region

    End Class
End Namespace
