' Holds part of the Inv_Invoice entity's property code: plain columns with change tracking, and
' foreign-key columns paired with related objects that load on demand. Each property setter passes
' the incoming value through PropertyModify and compares the result with the stored field. Only
' when they differ does it store the value and call PropertyHasChanged with the column name. Each
' reference (project, currency, third-party finance, paid-by, billing and delivery address) has a
' nullable integer key and an object field: setting the key clears the object, the load methods
' fill the object from the _ddx context by that key, and the set methods write both at once. The
' object getters return Nothing for a null key; otherwise they auto-load when __AutoLoad is on, or
' throw if the object was never loaded.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Imports melredor.DD.Customer
Imports melredor.DD.Common
Imports melredor.DD.Invoice

Imports Newtonsoft.Json

Namespace DD.Invoice
    Partial Public Class Inv_Invoice
        Inherits DDbase

        ''' <summary>
        ''' Fills _Project from the _ddx context using _projectno. If there is no context, it
        ''' returns silently when __AutoLoad is set, so an auto-loading caller sees Nothing;
        ''' otherwise it throws. A null key clears any loaded project. The cached flag selects
        ''' LoadCached on the context instead of Load.
        ''' </summary>
        Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim _tmpctx As MelreDorContext = _ddx
            If _tmpctx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadProject")
            Else
                If Not _projectno.HasValue Then
                    _Project = Nothing
                Else
                    ' Loads only when nothing is loaded, a reload is forced, or the loaded
                    ' object's __primarykey no longer matches the key. For example, _projectno 7
                    ' with a loaded project keyed 5 triggers a fresh load, while a loaded project
                    ' keyed 7 is kept.
                    If _Project Is Nothing OrElse reload OrElse Not (CType(_Project, Global.melredor.Common.C_Projects).__primarykey = _projectno) Then
                        If cached Then
                            _Project = CType(_tmpctx.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno), C_Projects)
                        Else
                            _Project = CType(_tmpctx.Load(Of Global.melredor.Common.C_Projects)(_projectno), C_Projects)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the related project object and its key together, without PropertyModify or any
        ''' database existence check. The final change flag comes from two tests. If ob is not
        ''' Nothing, only the comparison of its key with _projectno counts, so a different instance
        ''' with the same key raises no notification. If ob is Nothing, the identity test decides,
        ''' so clearing a reference that was never loaded always notifies, even if the key was
        ''' already null.
        ''' </summary>
        Public Sub setProject(ByVal ob As Global.melredor.Common.C_Projects)
            Dim _ischanged As Boolean
            If isloadedProject() Then
                ' isloadedProject is true here, so the Project getter just returns the held field
                ' and triggers no load.
                If Not (Me.Project Is ob) Then
                    _ischanged = True
                Else
                    _ischanged = False
                End If
            Else
                _ischanged = True
            End If

            _Project = ob

            If ob Is Nothing Then
                _projectno = Nothing
            Else
                ' The key is boxed to Object so it can be compared with __primarykey at runtime. A
                ' match overrides the identity test above.
                If _projectno IsNot Nothing AndAlso CType(_projectno, Object) = ob.__primarykey Then
                    _ischanged = False
                Else
                    ' Stores the primary key as the integer key. For example, a __primarykey of 12
                    ' in any numeric type becomes 12.
                    _projectno = Convert.ToInt32(ob.__primarykey)
                    _ischanged = True
                End If
            End If
            If _ischanged Then
                ' Both key and object changes are reported under the key column name "projectno".
                Call PropertyHasChanged("projectno")
            End If
        End Sub
        ''' <summary>
        ''' A plain integer column. PropertyModify may replace the value before the comparison, and
        ''' a notification fires only when the final value differs from _copycount.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property copycount() As Integer
            Get
                Return _copycount
            End Get
            Set(ByVal value As Integer)
                Dim _ischanged As Boolean = False
                value = PropertyModify("copycount", value)
                If _copycount <> value Then _ischanged = True
                If _ischanged Then
                    _copycount = value
                    Call PropertyHasChanged("copycount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Byte arrays are not compared here.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property signature_image() As Byte()
            Get
                Return _signature_image
            End Get
            Set(ByVal value As Byte())
                Dim _ischanged As Boolean = False
                value = PropertyModify("signature_image", value)
                ' The flag is set unconditionally. Every assignment, including the same array
                ' again, is stored and raises PropertyHasChanged.
                _ischanged = True
                If _ischanged Then
                    _signature_image = value
                    Call PropertyHasChanged("signature_image")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property signature_data() As String
            Get
                Return _signature_data
            End Get
            Set(ByVal value As String)
                Dim _ischanged As Boolean = False
                value = PropertyModify("signature_data", value)
                ' Null-aware comparison. Nothing replacing Nothing is no change. Nothing replacing
                ' a string, or a string replacing Nothing, is a change. Two strings are compared
                ' with String.Equals, which is ordinal and case-sensitive, so "ab" replacing "AB"
                ' counts as a change.
                If value Is Nothing Then
                    If _signature_data IsNot Nothing Then _ischanged = True
                Else
                    If Not value.Equals(_signature_data) Then _ischanged = True
                End If
                If _ischanged Then
                    _signature_data = value
                    Call PropertyHasChanged("signature_data")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property currencyno() As Nullable(Of Integer)
            Get
                Return _currencyno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' A key of 0 is treated as "no reference" and becomes Nothing. Comparing a null
                ' Nullable with 0 yields Nothing, which If treats as False, so a null input passes
                ' through unchanged.
                If value = 0 Then value = Nothing
                Dim _ischanged As Boolean = False
                value = PropertyModify("currencyno", value)
                If Not value.HasValue Then
                    If _currencyno.HasValue Then _ischanged = True
                Else
                    ' Nullable.Equals compares the underlying values, so setting 5 over a stored 5
                    ' is no change and triggers no database check.
                    If Not value.Equals(_currencyno) Then _ischanged = True
                End If
                If _ischanged Then
                    ' The existence check runs only when all of these hold: a context is attached,
                    ' the key is not null, the context is not _loading, and __checkForeignExists
                    ' is on. For example, setting 42 during a normal edit asks the context whether
                    ' C_Currency 42 exists. If it does not, DatabaseNotFoundException is thrown
                    ' before anything is stored, so the old key and object stay as they were.
                    If _ddx IsNot Nothing Then
                        If value.HasValue Then
                            If Not _ddx._loading And __checkForeignExists Then
                                If Not _ddx.Exists(Of Global.melredor.Common.C_Currency)(value) Then Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Inv_Invoice]", value))
                            End If
                        End If
                    End If
                    ' Dropping the loaded Currency before the key changes stops the getter from
                    ' returning the object for the old key. The next access loads the object for
                    ' the new key.
                    _Currency = Nothing
                    _currencyno = value
                    Call PropertyHasChanged("currencyno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept out of DataContract and JSON serialization, so only currencyno is serialized.
        ''' Browsable keeps the property visible in property grids.
        ''' </summary>
        <IgnoreDataMember()> _
        <JsonIgnore()> _
        <Browsable(True)> _
        Public Overridable ReadOnly Property Currency() As Global.melredor.Common.C_Currency
            Get
                ' A null key short-circuits to Nothing without touching the context.
                If _currencyno Is Nothing Then Return Nothing
                If _Currency Is Nothing Then
                    ' If the context is missing, loadCurrency returns without loading when
                    ' __AutoLoad is on, so this getter can still return Nothing for a non-null
                    ' key.
                    If Me.__AutoLoad Then
                        Call loadCurrency()
                    Else
                        Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                    End If
                End If
                Return _Currency
            End Get
        End Property
        ''' <summary>
        ''' Returns the key as text, for example 3 gives "3", and Nothing when there is no key.
        ''' </summary>
        Public ReadOnly Property currencyno_NiceID() As String
            Get
                If currencyno Is Nothing Then Return Nothing
                Return currencyno.ToString
            End Get
        End Property
        ' check if Currency is loaded
        Public Function isloadedCurrency() As Boolean
            If _Currency Is Nothing Then Return False
            Return True
        End Function

        'will discard the loaded Currency. call loadCurrency to load the object again from the database later
        Public Sub unloadCurrency()
            _Currency = Nothing
        End Sub

        'load or reload the object from the database. If cached, then the object will be pulled from the MelreDorContext cache if exists.
        Public Sub loadCurrency(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            ' A missing context throws unless __AutoLoad is on. A null key clears any loaded
            ' Currency.
            Dim _tmpctx As MelreDorContext = _ddx
            If _tmpctx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadCurrency")
            Else
                If Not _currencyno.HasValue Then
                    _Currency = Nothing
                Else
                    ' Skips the database when the loaded object's key already matches. For
                    ' example, a loaded currency 2 with _currencyno 2 and reload False does
                    ' nothing, while _currencyno 4 forces a load.
                    If _Currency Is Nothing OrElse reload OrElse Not (CType(_Currency, Global.melredor.Common.C_Currency).__primarykey = _currencyno) Then
                        If cached Then
                            _Currency = CType(_tmpctx.LoadCached(Of Global.melredor.Common.C_Currency)(_currencyno), C_Currency)
                        Else
                            _Currency = CType(_tmpctx.Load(Of Global.melredor.Common.C_Currency)(_currencyno), C_Currency)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Follows the same rules as setProject. Unlike the currencyno setter, it does not turn 0
        ''' into Nothing, does not call PropertyModify and does not check that the record exists; it
        ''' trusts the object passed in.
        ''' </summary>
        Public Sub setCurrency(ByVal ob As Global.melredor.Common.C_Currency)
            Dim _ischanged As Boolean
            If isloadedCurrency() Then
                If Not (Me.Currency Is ob) Then
                    _ischanged = True
                Else
                    _ischanged = False
                End If
            Else
                _ischanged = True
            End If

            _Currency = ob

            If ob Is Nothing Then
                _currencyno = Nothing
            Else
                ' The same key with a different instance counts as unchanged, so no notification
                ' fires, although _Currency still takes the new instance.
                If _currencyno IsNot Nothing AndAlso CType(_currencyno, Object) = ob.__primarykey Then
                    _ischanged = False
                Else
                    _currencyno = Convert.ToInt32(ob.__primarykey)
                    _ischanged = True
                End If
            End If
            If _ischanged Then
                Call PropertyHasChanged("currencyno")
            End If
        End Sub

        <DataMember()> _
        Public Overridable Property currency_roe_default() As Decimal
            Get
                Return _currency_roe_default
            End Get
            Set(value As Decimal)
                Dim _ischanged As Boolean = False
                ' Out-of-range values are clamped to the bounds that MaxValuePrecisionScale and
                ' MinValuePrecisionScale give for precision 12 and scale 2. Clamping is skipped
                ' while the context is _loading, so values read from storage keep their original
                ' figure. With no context, clamping always applies.
                If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                value = PropertyModify("currency_roe_default", value)
                ' Decimal comparison ignores trailing zeros. Setting 1.50 over a stored 1.5 is
                ' therefore no change, and the field keeps its earlier representation.
                If _currency_roe_default <> value Then _ischanged = True
                If _ischanged Then
                    _currency_roe_default = value
                    Call PropertyHasChanged("currency_roe_default")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same key pattern as currencyno. Here the key is validated against Inv_3Rdparty_Finance
        ''' records.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property inv_3rdparty_financeno() As Nullable(Of Integer)
            Get
                Return _inv_3rdparty_financeno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' 0 means no finance reference and is stored as Nothing. This lets a cleared
                ' numeric input remove the link.
                If value = 0 Then value = Nothing
                Dim _ischanged As Boolean = False
                value = PropertyModify("inv_3rdparty_financeno", value)
                If Not value.HasValue Then
                    If _inv_3rdparty_financeno.HasValue Then _ischanged = True
                Else
                    If Not value.Equals(_inv_3rdparty_financeno) Then _ischanged = True
                End If
                If _ischanged Then
                    If _ddx IsNot Nothing Then
                        If value.HasValue Then
                            ' And, not AndAlso, is used, but both operands are plain Booleans, so
                            ' the result is the same. The lookup is skipped while _loading so that
                            ' loading existing rows does not query each key.
                            If Not _ddx._loading And __checkForeignExists Then
                                If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_3Rdparty_Finance)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_3RDPARTY_FINANCE #{0} Does Not Exist In Database [Inv_Invoice]", value))
                            End If
                        End If
                    End If
                    ' Clears the cached finance object so the next read of Inv_3Rdparty_Finance
                    ' loads the record for the new key.
                    _Inv_3Rdparty_Finance = Nothing
                    _inv_3rdparty_financeno = value
                    Call PropertyHasChanged("inv_3rdparty_financeno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Throws when __AutoLoad is off and the object was never loaded. Callers in that mode must
        ''' call loadInv_3Rdparty_Finance first.
        ''' </summary>
        <IgnoreDataMember()> _
        <Browsable(True)> _
        <JsonIgnore()> _
        Public Overridable ReadOnly Property Inv_3Rdparty_Finance() As Global.melredor.Invoice.Inv_3Rdparty_Finance
            Get
                If _inv_3rdparty_financeno Is Nothing Then Return Nothing
                If _Inv_3Rdparty_Finance Is Nothing Then
                    If Me.__AutoLoad Then
                        Call loadInv_3Rdparty_Finance()
                    Else
                        Throw New Exception("Attempted to access Inv_3Rdparty_Finance before calling loadInv_3Rdparty_Finance [INV_3RDPARTY_FINANCE]")
                    End If
                End If
                Return _Inv_3Rdparty_Finance
            End Get
        End Property
        Public ReadOnly Property inv_3rdparty_financeno_NiceID() As String
            Get
                If inv_3rdparty_financeno Is Nothing Then Return Nothing
                Return inv_3rdparty_financeno.ToString
            End Get
        End Property
        ' check if Inv_3Rdparty_Finance is loaded
        Public Function isloadedInv_3Rdparty_Finance() As Boolean
            If _Inv_3Rdparty_Finance Is Nothing Then Return False
            Return True
        End Function

        'will discard the loaded Inv_3Rdparty_Finance. call loadInv_3Rdparty_Finance to load the object again from the database later
        Public Sub unloadInv_3Rdparty_Finance()
            _Inv_3Rdparty_Finance = Nothing
        End Sub

        'load or reload the object from the database. If cached, then the object will be pulled from the MelreDorContext cache if exists.
        Public Sub loadInv_3Rdparty_Finance(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            ' The load logic matches loadCurrency and depends only on _inv_3rdparty_financeno and
            ' _Inv_3Rdparty_Finance.
            Dim _tmpctx As MelreDorContext = _ddx
            If _tmpctx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadInv_3Rdparty_Finance")
            Else
                If Not _inv_3rdparty_financeno.HasValue Then
                    _Inv_3Rdparty_Finance = Nothing
                Else
                    ' The key check catches an object left over after the key field was changed
                    ' elsewhere. A mismatch forces a load even when reload is False.
                    If _Inv_3Rdparty_Finance Is Nothing OrElse reload OrElse Not (CType(_Inv_3Rdparty_Finance, Global.melredor.Invoice.Inv_3Rdparty_Finance).__primarykey = _inv_3rdparty_financeno) Then
                        If cached Then
                            _Inv_3Rdparty_Finance = CType(_tmpctx.LoadCached(Of Global.melredor.Invoice.Inv_3Rdparty_Finance)(_inv_3rdparty_financeno), Inv_3Rdparty_Finance)
                        Else
                            _Inv_3Rdparty_Finance = CType(_tmpctx.Load(Of Global.melredor.Invoice.Inv_3Rdparty_Finance)(_inv_3rdparty_financeno), Inv_3Rdparty_Finance)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Passing the instance that is already loaded, with a matching key, stores nothing new and
        ''' raises no notification. Passing Nothing clears both fields.
        ''' </summary>
        Public Sub setInv_3Rdparty_Finance(ByVal ob As Global.melredor.Invoice.Inv_3Rdparty_Finance)
            Dim _ischanged As Boolean
            If isloadedInv_3Rdparty_Finance() Then
                If Not (Me.Inv_3Rdparty_Finance Is ob) Then
                    _ischanged = True
                Else
                    _ischanged = False
                End If
            Else
                _ischanged = True
            End If

            _Inv_3Rdparty_Finance = ob

            If ob Is Nothing Then
                _inv_3rdparty_financeno = Nothing
            Else
                ' When the keys match, the flag is forced to False even if a different instance
                ' was passed.
                If _inv_3rdparty_financeno IsNot Nothing AndAlso CType(_inv_3rdparty_financeno, Object) = ob.__primarykey Then
                    _ischanged = False
                Else
                    _inv_3rdparty_financeno = Convert.ToInt32(ob.__primarykey)
                    _ischanged = True
                End If
            End If
            If _ischanged Then
                Call PropertyHasChanged("inv_3rdparty_financeno")
            End If
        End Sub
        ''' <summary>
        ''' A Boolean column. A notification fires only when the value after PropertyModify differs
        ''' from the stored one.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_stock_collected() As Boolean
            Get
                Return _is_stock_collected
            End Get
            Set(ByVal value As Boolean)
                Dim _ischanged As Boolean = False
                value = PropertyModify("is_stock_collected", value)
                If _is_stock_collected <> value Then _ischanged = True
                If _ischanged Then
                    _is_stock_collected = value
                    Call PropertyHasChanged("is_stock_collected")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The paid-by key refers to a Dbmaster record. It is validated on change and normalised
        ''' from 0 to Nothing, like the other keys.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property paidbyno() As Nullable(Of Integer)
            Get
                Return _paidbyno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _ischanged As Boolean = False
                value = PropertyModify("paidbyno", value)
                If Not value.HasValue Then
                    If _paidbyno.HasValue Then _ischanged = True
                Else
                    If Not value.Equals(_paidbyno) Then _ischanged = True
                End If
                If _ischanged Then
                    If _ddx IsNot Nothing Then
                        If value.HasValue Then
                            If Not _ddx._loading And __checkForeignExists Then
                                ' The error message includes the missing key value, for example
                                ' "DBMASTER #17 Does Not Exist In Database [Inv_Invoice]".
                                If Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Invoice]", value))
                            End If
                        End If
                    End If
                    ' The loaded Paidby object is discarded only when the key actually changes. An
                    ' unchanged key keeps it.
                    _Paidby = Nothing
                    _paidbyno = value
                    Call PropertyHasChanged("paidbyno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Excluded from serialization, so JSON and DataContract output carry only paidbyno.
        ''' </summary>
        <IgnoreDataMember()> _
        <JsonIgnore()> _
        <Browsable(True)> _
        Public Overridable ReadOnly Property Paidby() As Global.melredor.Customer.Dbmaster
            Get
                If _paidbyno Is Nothing Then Return Nothing
                If _Paidby Is Nothing Then
                    If Me.__AutoLoad Then
                        Call loadPaidby()
                    Else
                        Throw New Exception("Attempted to access Paidby before calling loadPaidby [DBMASTER]")
                    End If
                End If
                Return _Paidby
            End Get
        End Property
        Public ReadOnly Property paidbyno_NiceID() As String
            Get
                If paidbyno Is Nothing Then Return Nothing
                Return paidbyno.ToString
            End Get
        End Property
        ' check if Paidby is loaded
        Public Function isloadedPaidby() As Boolean
            If _Paidby Is Nothing Then Return False
            Return True
        End Function

        'will discard the loaded Paidby. call loadPaidby to load the object again from the database later
        Public Sub unloadPaidby()
            _Paidby = Nothing
        End Sub

        'load or reload the object from the database. If cached, then the object will be pulled from the MelreDorContext cache if exists.
        Public Sub loadPaidby(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            ' With no context and __AutoLoad on, this returns without touching _Paidby. A
            ' previously loaded object therefore stays in place.
            Dim _tmpctx As MelreDorContext = _ddx
            If _tmpctx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadPaidby")
            Else
                If Not _paidbyno.HasValue Then
                    _Paidby = Nothing
                Else
                    ' cached routes through LoadCached, so repeated invoices for the same payer
                    ' can share one loaded Dbmaster.
                    If _Paidby Is Nothing OrElse reload OrElse Not (CType(_Paidby, Global.melredor.Customer.Dbmaster).__primarykey = _paidbyno) Then
                        If cached Then
                            _Paidby = CType(_tmpctx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_paidbyno), Dbmaster)
                        Else
                            _Paidby = CType(_tmpctx.Load(Of Global.melredor.Customer.Dbmaster)(_paidbyno), Dbmaster)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the payer object and paidbyno together. Changing the key here raises a notification
        ''' under "paidbyno", the same name the paidbyno setter uses.
        ''' </summary>
        Public Sub setPaidby(ByVal ob As Global.melredor.Customer.Dbmaster)
            Dim _ischanged As Boolean
            If isloadedPaidby() Then
                If Not (Me.Paidby Is ob) Then
                    _ischanged = True
                Else
                    _ischanged = False
                End If
            Else
                _ischanged = True
            End If

            _Paidby = ob

            If ob Is Nothing Then
                _paidbyno = Nothing
            Else
                If _paidbyno IsNot Nothing AndAlso CType(_paidbyno, Object) = ob.__primarykey Then
                    _ischanged = False
                Else
                    _paidbyno = Convert.ToInt32(ob.__primarykey)
                    _ischanged = True
                End If
            End If
            If _ischanged Then
                Call PropertyHasChanged("paidbyno")
            End If
        End Sub
        <DataMember()> _
        Public Overridable Property customer_delivery_trackingno() As String
            Get
                Return _customer_delivery_trackingno
            End Get
            Set(ByVal value As String)
                Dim _ischanged As Boolean = False
                ' Values longer than 255 characters are cut to the first 255, and the cut alone
                ' marks the property changed. For example, a 300-character value is trimmed,
                ' passed to PropertyModify, then stored and notified even if it equals the current
                ' field.
                If Not value Is Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        _ischanged = True
                    End If
                End If
                value = PropertyModify("customer_delivery_trackingno", value)
                ' Without truncation, the null-aware ordinal comparison alone decides whether the
                ' value counts as changed.
                If value Is Nothing Then
                    If _customer_delivery_trackingno IsNot Nothing Then _ischanged = True
                Else
                    If Not value.Equals(_customer_delivery_trackingno) Then _ischanged = True
                End If
                If _ischanged Then
                    _customer_delivery_trackingno = value
                    Call PropertyHasChanged("customer_delivery_trackingno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property unique_id() As String
            Get
                Return _unique_id
            End Get
            Set(ByVal value As String)
                ' Limited to 64 characters. A longer value keeps only its first 64 characters, and
                ' the truncation sets the change flag before PropertyModify runs.
                Dim _ischanged As Boolean = False
                If Not value Is Nothing Then
                    If value.Length > 64 Then
                        value = value.Substring(0, 64)
                        _ischanged = True
                    End If
                End If
                value = PropertyModify("unique_id", value)
                If value Is Nothing Then
                    If _unique_id IsNot Nothing Then _ischanged = True
                Else
                    If Not value.Equals(_unique_id) Then _ischanged = True
                End If
                If _ischanged Then
                    _unique_id = value
                    Call PropertyHasChanged("unique_id")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customer_number() As String
            Get
                Return _customer_number
            End Get
            Set(ByVal value As String)
                ' Limited to 200 characters, with the same truncate-then-compare order as the
                ' other text columns.
                Dim _ischanged As Boolean = False
                If Not value Is Nothing Then
                    If value.Length > 200 Then
                        value = value.Substring(0, 200)
                        _ischanged = True
                    End If
                End If
                value = PropertyModify("customer_number", value)
                If value Is Nothing Then
                    If _customer_number IsNot Nothing Then _ischanged = True
                Else
                    If Not value.Equals(_customer_number) Then _ischanged = True
                End If
                If _ischanged Then
                    _customer_number = value
                    Call PropertyHasChanged("customer_number")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The billing address key refers to a Dbmasteraddress record.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customer_billing_addressno() As Nullable(Of Integer)
            Get
                Return _customer_billing_addressno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' 0 becomes Nothing before PropertyModify, so PropertyModify never receives a zero
                ' key.
                If value = 0 Then value = Nothing
                Dim _ischanged As Boolean = False
                value = PropertyModify("customer_billing_addressno", value)
                If Not value.HasValue Then
                    If _customer_billing_addressno.HasValue Then _ischanged = True
                Else
                    If Not value.Equals(_customer_billing_addressno) Then _ischanged = True
                End If
                If _ischanged Then
                    If _ddx IsNot Nothing Then
                        If value.HasValue Then
                            If Not _ddx._loading And __checkForeignExists Then
                                ' The billing and delivery keys both point at Dbmasteraddress, so
                                ' one address record may serve as both.
                                If Not _ddx.Exists(Of Global.melredor.Customer.Dbmasteraddress)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Inv_Invoice]", value))
                            End If
                        End If
                    End If
                    ' Only the billing object is cleared. A delivery address object loaded for the
                    ' same record is left untouched.
                    _Customer_Billing_Address = Nothing
                    _customer_billing_addressno = value
                    Call PropertyHasChanged("customer_billing_addressno")
                End If
            End Set
        End Property

        <IgnoreDataMember()> _
        <JsonIgnore()> _
        <Browsable(True)> _
        Public Overridable ReadOnly Property Customer_Billing_Address() As Global.melredor.Customer.Dbmasteraddress
            Get
                If _customer_billing_addressno Is Nothing Then Return Nothing
                ' Auto-loads on first access when __AutoLoad is on. Otherwise access before
                ' loadCustomer_Billing_Address throws.
                If _Customer_Billing_Address Is Nothing Then
                    If Me.__AutoLoad Then
                        Call loadCustomer_Billing_Address()
                    Else
                        Throw New Exception("Attempted to access Customer_Billing_Address before calling loadCustomer_Billing_Address [DBMASTERADDRESS]")
                    End If
                End If
                Return _Customer_Billing_Address
            End Get
        End Property
        Public ReadOnly Property customer_billing_addressno_NiceID() As String
            Get
                If customer_billing_addressno Is Nothing Then Return Nothing
                Return customer_billing_addressno.ToString
            End Get
        End Property
        ' check if Customer_Billing_Address is loaded
        Public Function isloadedCustomer_Billing_Address() As Boolean
            If _Customer_Billing_Address Is Nothing Then Return False
            Return True
        End Function

        'will discard the loaded Customer_Billing_Address. call loadCustomer_Billing_Address to load the object again from the database later
        Public Sub unloadCustomer_Billing_Address()
            _Customer_Billing_Address = Nothing
        End Sub

        'load or reload the object from the database. If cached, then the object will be pulled from the MelreDorContext cache if exists.
        Public Sub loadCustomer_Billing_Address(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim _tmpctx As MelreDorContext = _ddx
            If _tmpctx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadCustomer_Billing_Address")
            Else
                If Not _customer_billing_addressno.HasValue Then
                    _Customer_Billing_Address = Nothing
                Else
                    ' A loaded address whose key no longer matches is replaced, so an out-of-date
                    ' object is never kept after the key field moves.
                    If _Customer_Billing_Address Is Nothing OrElse reload OrElse Not (CType(_Customer_Billing_Address, Global.melredor.Customer.Dbmasteraddress).__primarykey = _customer_billing_addressno) Then
                        If cached Then
                            _Customer_Billing_Address = CType(_tmpctx.LoadCached(Of Global.melredor.Customer.Dbmasteraddress)(_customer_billing_addressno), Dbmasteraddress)
                        Else
                            _Customer_Billing_Address = CType(_tmpctx.Load(Of Global.melredor.Customer.Dbmasteraddress)(_customer_billing_addressno), Dbmasteraddress)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the billing object and key together. Passing an address with the same key as the
        ''' stored one gives no notification.
        ''' </summary>
        Public Sub setCustomer_Billing_Address(ByVal ob As Global.melredor.Customer.Dbmasteraddress)
            Dim _ischanged As Boolean
            If isloadedCustomer_Billing_Address() Then
                If Not (Me.Customer_Billing_Address Is ob) Then
                    _ischanged = True
                Else
                    _ischanged = False
                End If
            Else
                _ischanged = True
            End If

            _Customer_Billing_Address = ob

            If ob Is Nothing Then
                _customer_billing_addressno = Nothing
            Else
                ' Key equality wins over instance identity, so a different object with an equal
                ' key is taken silently.
                If _customer_billing_addressno IsNot Nothing AndAlso CType(_customer_billing_addressno, Object) = ob.__primarykey Then
                    _ischanged = False
                Else
                    _customer_billing_addressno = Convert.ToInt32(ob.__primarykey)
                    _ischanged = True
                End If
            End If
            If _ischanged Then
                Call PropertyHasChanged("customer_billing_addressno")
            End If
        End Sub

        ''' <summary>
        ''' The delivery address key follows the same rules as the billing key: 0 becomes Nothing,
        ''' existence is checked outside _loading, and a change clears the loaded object.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customer_delivery_addressno() As Nullable(Of Integer)
            Get
                Return _customer_delivery_addressno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _ischanged As Boolean = False
                value = PropertyModify("customer_delivery_addressno", value)
                If Not value.HasValue Then
                    If _customer_delivery_addressno.HasValue Then _ischanged = True
                Else
                    If Not value.Equals(_customer_delivery_addressno) Then _ischanged = True
                End If
                If _ischanged Then
                    If _ddx IsNot Nothing Then
                        If value.HasValue Then
                            If Not _ddx._loading And __checkForeignExists Then
                                ' The existence check uses the same Dbmasteraddress lookup as the
                                ' billing key, so any valid address number is accepted.
                                If Not _ddx.Exists(Of Global.melredor.Customer.Dbmasteraddress)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Inv_Invoice]", value))
                            End If
                        End If
                    End If
                    ' Clears the loaded delivery address object so the getter reloads it for the
                    ' new key.
                    _Customer_Delivery_Address_Object = Nothing
                    _customer_delivery_addressno = value
                    Call PropertyHasChanged("customer_delivery_addressno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Excluded from JSON and DataContract output, so serialized invoices carry only
        ''' customer_delivery_addressno.
        ''' </summary>
        <JsonIgnore()> _
        <Browsable(True)> _
        <IgnoreDataMember()> _
        Public Overridable ReadOnly Property Customer_Delivery_Address_Object() As Global.melredor.Customer.Dbmasteraddress
            Get
                ' A null delivery key returns Nothing immediately, even when __AutoLoad is on and
                ' no context is set.
                If _customer_delivery_addressno Is Nothing Then Return Nothing
                If _Customer_Delivery_Address_Object Is Nothing Then
                    If Me.__AutoLoad Then
                        Call loadCustomer_Delivery_Address_Object()
                    Else
                        Throw New Exception("Attempted to access Customer_Delivery_Address_Object before calling loadCustomer_Delivery_Address_Object [DBMASTERADDRESS]")
                    End If
                End If
                Return _Customer_Delivery_Address_Object
            End Get
        End Property
        ''' <summary>
        ''' Mirrors the other NiceID properties: the key as text, or Nothing when unset.
        ''' </summary>
        Public ReadOnly Property customer_delivery_addressno_NiceID() As String
            Get
                If customer_delivery_addressno Is Nothing Then Return Nothing
                Return customer_delivery_addressno.ToString
            End Get
        End Property
        ' check if Customer_Delivery_Address_Object is loaded
        Public Function isloadedCustomer_Delivery_Address_Object() As Boolean
            ' Reports only whether an object is held, not whether it matches the current key.
            ' After the key setter runs, this returns False until the next load.
            If _Customer_Delivery_Address_Object Is Nothing Then Return False
            Return True
        End Function

        'will discard the loaded Customer_Delivery_Address_Object. call loadCustomer_Delivery_Address_Object to load the object again from the database later
        Public Sub unloadCustomer_Delivery_Address_Object()
            ' Clears only the object. customer_delivery_addressno stays, so the next access with
            ' __AutoLoad on loads the same record again.
            _Customer_Delivery_Address_Object = Nothing
        End Sub

    End Class
End Namespace
