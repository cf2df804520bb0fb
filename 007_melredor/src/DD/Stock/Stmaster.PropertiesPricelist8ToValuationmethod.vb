' Holds one block of the stock master record's column properties, each a DataMember whose setter
' passes the incoming value through PropertyModify, compares the result with its private backing
' field and, only on a real difference, stores it and calls PropertyHasChanged with the column
' name. Before PropertyModify runs, strings are cut to a maximum length and decimals are clamped
' to bounds from Main for a precision and scale, with the clamp suspended while the data context
' is loading. The supplierno and usereditno keys also check that the referenced row exists and
' drive lazily loaded Supplier and Useredit objects. The load, unload, set and isloaded members
' keep those objects in step with the keys.
Imports System.Runtime.Serialization
Imports melredor.DD.Supplier
Imports melredor.DD.Employee
Namespace DD.Stock
    Partial Public Class Stmaster
        Inherits DDbase

        ''' <summary>
        ''' Every Boolean and Integer property here follows the same setter shape. PropertyModify
        ''' receives the column name and the value and may return a replacement, and only a result
        ''' that differs from the backing field is stored and announced, so assigning the current
        ''' value again raises no PropertyHasChanged.
        ''' </summary>
        <DataMember>
        Public overridable Property pricelist8() As Boolean
            Get
                Return _pricelist8
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                ' Because value is reassigned here, what gets compared and stored is whatever
                ' PropertyModify returns, not necessarily what the caller passed.
                value = PropertyModify("pricelist8", value)
                If _pricelist8 <> value Then
                    _changed = True
                End If
                If _changed Then
                    _pricelist8 = value
                    ' PropertyHasChanged runs after the field is written, so anything it triggers
                    ' already reads the new value.
                    PropertyHasChanged("pricelist8")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property pricelist9() As Boolean
            Get
                Return _pricelist9
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("pricelist9", value)
                If _pricelist9 <> value Then
                    _changed = True
                End If
                If _changed Then
                    _pricelist9 = value
                    PropertyHasChanged("pricelist9")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property pricelist10() As Boolean
            Get
                Return _pricelist10
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("pricelist10", value)
                If _pricelist10 <> value Then
                    _changed = True
                End If
                If _changed Then
                    _pricelist10 = value
                    PropertyHasChanged("pricelist10")
                End If
            End Set
        End Property

        ''' <summary>
        ''' In the string setter shape, a value longer than 255 characters is cut to its first 255.
        ''' The cut alone marks the property changed, so a 300-character input whose first 255
        ''' characters match the stored text still calls PropertyHasChanged.
        ''' </summary>
        <DataMember>
        Public overridable Property pricing_method() As String
            Get
                Return _pricing_method
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                ' A Nothing value skips the length check and reaches PropertyModify unchanged.
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        _changed = True
                    End If
                End If
                value = PropertyModify("pricing_method", value)
                ' Nothing is handled apart from Equals because calling Equals on a Nothing value
                ' would throw. Nothing replacing a stored string counts as a change, but Nothing
                ' over Nothing does not.
                If value Is Nothing Then
                    If _pricing_method IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    ' String.Equals is ordinal and case-sensitive, so changing only letter case,
                    ' for example from "abc" to "ABC", counts as a change.
                    If Not value.Equals(_pricing_method) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    _pricing_method = value
                    PropertyHasChanged("pricing_method")
                End If
            End Set
        End Property

        ''' <summary>
        ''' In the decimal setter shape, a value outside the bounds that Main.MaxValuePrecisionScale
        ''' and Main.MinValuePrecisionScale give for precision 12 and scale 2 is pulled to the
        ''' nearer bound before PropertyModify runs.
        ''' </summary>
        <DataMember>
        Public overridable Property purchase_cost_latest() As Decimal
            Get
                Return _purchase_cost_latest
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    ' The clamp applies when there is no data context, or when there is one that
                    ' is not loading. While _ddx._loading is set the value passes through as
                    ' given, so a record read from the database keeps exactly what it held.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                ' The lower bound mirrors the upper one with the same loading exemption; for
                ' example, a large negative cost set outside loading becomes
                ' Main.MinValuePrecisionScale(12, 2).
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("purchase_cost_latest", value)
                ' The comparison uses the clamped and modified value, so setting an over-range
                ' value when the field already holds the upper bound raises no change.
                If _purchase_cost_latest <> value Then
                    _changed = True
                End If
                If _changed Then
                    _purchase_cost_latest = value
                    PropertyHasChanged("purchase_cost_latest")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property recipeitem() As Boolean
            Get
                Return _recipeitem
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("recipeitem", value)
                If _recipeitem <> value Then
                    _changed = True
                End If
                If _changed Then
                    _recipeitem = value
                    PropertyHasChanged("recipeitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Integer columns like this one get no range check and no zero-to-Nothing mapping, so 0 is
        ''' stored as an ordinary value.
        ''' </summary>
        <DataMember>
        Public overridable Property recipelinkno() As Integer
            Get
                Return _recipelinkno
            End Get
            Set(ByVal value As Integer)
                Dim _changed As Boolean = False
                value = PropertyModify("recipelinkno", value)
                If _recipelinkno <> value Then
                    _changed = True
                End If
                If _changed Then
                    _recipelinkno = value
                    PropertyHasChanged("recipelinkno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This column is capped at 50 characters, the same limit as stcode and supplierstno; a
        ''' 60-character reference, for example, keeps only its first 50.
        ''' </summary>
        <DataMember>
        Public overridable Property refno() As String
            Get
                Return _refno
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                ' Substring(0, 50) runs only after Length is known to exceed 50, so it cannot
                ' reach past the end of the string.
                If value IsNot Nothing Then
                    If value.Length > 50 Then
                        value = value.Substring(0, 50)
                        _changed = True
                    End If
                End If
                value = PropertyModify("refno", value)
                If value Is Nothing Then
                    If _refno IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    If Not value.Equals(_refno) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    _refno = value
                    PropertyHasChanged("refno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This property is typed Integer, unlike slope beside it, which is a Decimal clamped at
        ''' scale 6.
        ''' </summary>
        <DataMember>
        Public overridable Property regressioncoefficient() As Integer
            Get
                Return _regressioncoefficient
            End Get
            Set(ByVal value As Integer)
                Dim _changed As Boolean = False
                value = PropertyModify("regressioncoefficient", value)
                If _regressioncoefficient <> value Then
                    _changed = True
                End If
                If _changed Then
                    _regressioncoefficient = value
                    PropertyHasChanged("regressioncoefficient")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bounds here use precision 11 and scale 2, while reorderqtymanual and slope use the same
        ''' precision at scales 3 and 6, so each column is clamped to its own range.
        ''' </summary>
        <DataMember>
        Public overridable Property reorderlevel() As Decimal
            Get
                Return _reorderlevel
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If
                value = PropertyModify("reorderlevel", value)
                If _reorderlevel <> value Then
                    _changed = True
                End If
                If _changed Then
                    _reorderlevel = value
                    PropertyHasChanged("reorderlevel")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property reorderqtymanual() As Decimal
            Get
                Return _reorderqtymanual
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(11, 3) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(11, 3)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(11, 3) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(11, 3)
                    End If
                End If
                ' PropertyModify runs after the clamp, so a value it returns is not clamped again
                ' and is stored as given.
                value = PropertyModify("reorderqtymanual", value)
                If _reorderqtymanual <> value Then
                    _changed = True
                End If
                If _changed Then
                    _reorderqtymanual = value
                    PropertyHasChanged("reorderqtymanual")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like sameas and serverno, this plain Integer has no existence check, no zero mapping and
        ''' no navigation object, unlike the supplierno and usereditno keys.
        ''' </summary>
        <DataMember>
        Public overridable Property reportto() As Integer
            Get
                Return _reportto
            End Get
            Set(ByVal value As Integer)
                Dim _changed As Boolean = False
                value = PropertyModify("reportto", value)
                If _reportto <> value Then
                    _changed = True
                End If
                If _changed Then
                    _reportto = value
                    PropertyHasChanged("reportto")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property sameas() As Integer
            Get
                Return _sameas
            End Get
            Set(ByVal value As Integer)
                Dim _changed As Boolean = False
                value = PropertyModify("sameas", value)
                If _sameas <> value Then
                    _changed = True
                End If
                If _changed Then
                    _sameas = value
                    PropertyHasChanged("sameas")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property seasonalitem() As Boolean
            Get
                Return _seasonalitem
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("seasonalitem", value)
                If _seasonalitem <> value Then
                    _changed = True
                End If
                If _changed Then
                    _seasonalitem = value
                    PropertyHasChanged("seasonalitem")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property serialno() As Boolean
            Get
                Return _serialno
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("serialno", value)
                If _serialno <> value Then
                    _changed = True
                End If
                If _changed Then
                    _serialno = value
                    PropertyHasChanged("serialno")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property serverno() As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim _changed As Boolean = False
                value = PropertyModify("serverno", value)
                If _serverno <> value Then
                    _changed = True
                End If
                If _changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property serviceitem() As Boolean
            Get
                Return _serviceitem
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("serviceitem", value)
                If _serviceitem <> value Then
                    _changed = True
                End If
                If _changed Then
                    _serviceitem = value
                    PropertyHasChanged("serviceitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Scale 6 within precision 11 sets the range here; the upper and lower bounds both come
        ''' from Main for the pair (11, 6).
        ''' </summary>
        <DataMember>
        Public overridable Property slope() As Decimal
            Get
                Return _slope
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(11, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(11, 6)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(11, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(11, 6)
                    End If
                End If
                value = PropertyModify("slope", value)
                If _slope <> value Then
                    _changed = True
                End If
                If _changed Then
                    _slope = value
                    PropertyHasChanged("slope")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same 50-character cap and change rules as refno; because of the truncation flag, an
        ''' over-long code that truncates to the stored value still raises PropertyHasChanged.
        ''' </summary>
        <DataMember>
        Public overridable Property stcode() As String
            Get
                Return _stcode
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 50 Then
                        value = value.Substring(0, 50)
                        _changed = True
                    End If
                End If
                value = PropertyModify("stcode", value)
                If value Is Nothing Then
                    If _stcode IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    If Not value.Equals(_stcode) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    _stcode = value
                    PropertyHasChanged("stcode")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property stock_age_for_pricing() As Integer
            Get
                Return _stock_age_for_pricing
            End Get
            Set(ByVal value As Integer)
                Dim _changed As Boolean = False
                value = PropertyModify("stock_age_for_pricing", value)
                If _stock_age_for_pricing <> value Then
                    _changed = True
                End If
                If _changed Then
                    _stock_age_for_pricing = value
                    PropertyHasChanged("stock_age_for_pricing")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses precision 12 at scale 3, the same scale as reorderqtymanual but with one more digit
        ''' of precision.
        ''' </summary>
        <DataMember>
        Public overridable Property sugreorderqty() As Decimal
            Get
                Return _sugreorderqty
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 3) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 3)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 3) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 3)
                    End If
                End If
                value = PropertyModify("sugreorderqty", value)
                If _sugreorderqty <> value Then
                    _changed = True
                End If
                If _changed Then
                    _sugreorderqty = value
                    PropertyHasChanged("sugreorderqty")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses precision 10 and scale 4, so it keeps four decimal places.
        ''' </summary>
        <DataMember>
        Public overridable Property supplier_overhead_percent() As Decimal
            Get
                Return _supplier_overhead_percent
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(10, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(10, 4)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(10, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(10, 4)
                    End If
                End If
                value = PropertyModify("supplier_overhead_percent", value)
                If _supplier_overhead_percent <> value Then
                    _changed = True
                End If
                If _changed Then
                    _supplier_overhead_percent = value
                    PropertyHasChanged("supplier_overhead_percent")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is a nullable key to a Crmaster supplier row.
        ''' </summary>
        <DataMember>
        Public overridable Property supplierno() As System.Nullable(Of Integer)
            Get
                Return _supplierno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                ' Zero is treated as having no supplier and becomes Nothing. When value is already
                ' Nothing, value = 0 yields Nothing, which If treats as False, so Nothing passes
                ' through unchanged.
                If value = 0 Then
                    value = Nothing
                End If
                Dim _changed As Boolean = False
                value = PropertyModify("supplierno", value)
                If value Is Nothing Then
                    If _supplierno IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    ' Equals on a Nullable compares the held integers, so 7 replacing 7 is no
                    ' change, while 7 replacing Nothing is a change.
                    If Not value.Equals(_supplierno) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    ' The existence query runs only when there is a data context, a non-Nothing
                    ' key, no load in progress and __checkForeignExists set, so clearing the key
                    ' or loading rows never queries.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        If Not _ddx._loading And __checkForeignExists Then
                            If Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then
                                ' Nothing has been assigned yet when this throws, so _supplierno
                                ' and _Supplier keep their previous values.
                                Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Stmaster]", value))
                            End If
                        End If
                    End If
                    ' Dropping the held Crmaster makes the next Supplier access or loadSupplier
                    ' call fetch the row for the new key, instead of returning the one for the old
                    ' key.
                    _Supplier = Nothing
                    _supplierno = value
                    PropertyHasChanged("supplierno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This property is excluded from JSON and data-contract serialization, so only the
        ''' supplierno key is serialized and the object is rebuilt from it on demand.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        <System.ComponentModel.Browsable(True)>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public overridable ReadOnly Property Supplier() As Global.melredor.Supplier.Crmaster
            Get
                ' When there is no key, this returns Nothing without touching the data context or
                ' __AutoLoad.
                If Not _supplierno.HasValue Then Return Nothing
                If _Supplier Is Nothing Then
                    ' With __AutoLoad, the first access calls loadSupplier with default arguments,
                    ' which means Load rather than LoadCached. If that exits early because _ddx is
                    ' Nothing, Nothing is returned; without __AutoLoad the caller must load first.
                    If __AutoLoad Then
                        loadSupplier()
                    Else
                        Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                    End If
                End If
                Return _Supplier
            End Get
        End Property
        ''' <summary>
        ''' Returns the key as text, for example "42" for supplierno 42, or Nothing when no supplier
        ''' is set.
        ''' </summary>
        Public ReadOnly Property supplierno_NiceID() As String
            Get
                If Not supplierno.HasValue Then Return Nothing
                Dim v As System.Nullable(Of Integer) = supplierno
                supplierno_NiceID = v.ToString()
            End Get
        End Property
        ''' <summary>
        ''' This is True whenever an object is held. The supplierno setter clears the object, so
        ''' after a key change this stays False until the next load.
        ''' </summary>
        Public Function isloadedSupplier() As Boolean
            If _Supplier Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Only the held object is dropped and supplierno is kept, so a later Supplier access
        ''' reloads it or throws, depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadSupplier()
            _Supplier = Nothing
        End Sub
        ''' <summary>
        ''' reload forces a fresh fetch even when the held object already matches the key, and
        ''' cached routes the fetch through _ddx.LoadCached instead of _ddx.Load.
        ''' </summary>
        Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            ' This local copy has the same name as the field and shadows it for the rest of the
            ' method.
            Dim _ddx = Me._ddx
            If _ddx Is Nothing Then
                ' Under __AutoLoad a missing context is ignored silently and _Supplier stays as it
                ' was; otherwise a missing context raises an exception.
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadSupplier")
            End If
            ' A Nothing key clears any held object, so the object never outlives its key here.
            If Not _supplierno.HasValue Then
                _Supplier = Nothing
            Else
                ' Without reload, the fetch is skipped only when the held object's __primarykey
                ' equals _supplierno; a held object for a different key is replaced.
                If _Supplier IsNot Nothing Then
                    If Not reload Then
                        If _Supplier IsNot Nothing Then
                            If _Supplier.__primarykey = _supplierno Then Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If
                End If
                If cached Then
                    _Supplier = _ddx.LoadCached(Of Global.melredor.Supplier.Crmaster)(_supplierno)
                Else
                    _Supplier = _ddx.Load(Of Global.melredor.Supplier.Crmaster)(_supplierno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the object and the key together, bypassing PropertyModify, the zero mapping and the
        ''' existence check that the supplierno setter applies.
        ''' </summary>
        Public Sub setSupplier(ByVal ob As Global.melredor.Supplier.Crmaster)
            ' Me.Supplier is read only when isloadedSupplier is True, and AndAlso short-circuits,
            ' so this line cannot trigger a load or throw. _changed starts True unless ob is the
            ' very instance already held.
            Dim _changed = Not (Me.isloadedSupplier() AndAlso Me.Supplier Is ob)
            _Supplier = ob
            ' When ob is Nothing, _changed is always True, since a held object is never Nothing.
            ' PropertyHasChanged therefore fires even if the key was already empty.
            If ob Is Nothing Then
                _supplierno = Nothing
            Else
                ' A key equal to the object's __primarykey suppresses the change even for a
                ' different instance; for example, key 5 with a freshly loaded Crmaster of key 5
                ' raises nothing, yet _Supplier is still replaced.
                If _supplierno IsNot Nothing AndAlso _supplierno = CType(ob, Crmaster).__primarykey Then
                    _changed = False
                Else
                    _supplierno = Convert.ToInt32(CType(ob, Crmaster).__primarykey)
                    _changed = True
                End If
            End If
            If _changed Then
                ' Only supplierno is announced; no separate notice is raised for the Supplier
                ' object.
                PropertyHasChanged("supplierno")
            End If
        End Sub

        ''' <summary>
        ''' Uses the same 50-character cap and null-aware comparison as refno and stcode.
        ''' </summary>
        <DataMember>
        Public overridable Property supplierstno() As String
            Get
                Return _supplierstno
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 50 Then
                        value = value.Substring(0, 50)
                        _changed = True
                    End If
                End If
                value = PropertyModify("supplierstno", value)
                If value Is Nothing Then
                    If _supplierstno IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    If Not value.Equals(_supplierstno) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    _supplierstno = value
                    PropertyHasChanged("supplierstno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This nullable date has no zero mapping or clamp. Nothing and a date are told apart as
        ''' for the strings, and two equal dates are not a change.
        ''' </summary>
        <DataMember>
        Public overridable Property supplistdate() As System.Nullable(Of Date)
            Get
                Return _supplistdate
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim _changed As Boolean = False
                value = PropertyModify("supplistdate", value)
                If value Is Nothing Then
                    If _supplistdate IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    If Not value.Equals(_supplistdate) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    _supplistdate = value
                    PropertyHasChanged("supplistdate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is the widest decimal here, at precision 14 and scale 6, and it is clamped outside
        ''' loading like the other decimals.
        ''' </summary>
        <DataMember>
        Public overridable Property supplistprice() As Decimal
            Get
                Return _supplistprice
            End Get
            Set(ByVal value As Decimal)
                Dim _changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(14, 6)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(14, 6)
                    End If
                End If
                value = PropertyModify("supplistprice", value)
                If _supplistprice <> value Then
                    _changed = True
                End If
                If _changed Then
                    _supplistprice = value
                    PropertyHasChanged("supplistprice")
                End If
            End Set
        End Property

        <DataMember>
        Public overridable Property use_group_pricing() As Boolean
            Get
                Return _use_group_pricing
            End Get
            Set(ByVal value As Boolean)
                Dim _changed As Boolean = False
                value = PropertyModify("use_group_pricing", value)
                If _use_group_pricing <> value Then
                    _changed = True
                End If
                If _changed Then
                    _use_group_pricing = value
                    PropertyHasChanged("use_group_pricing")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This nullable key to an Employees row is handled like supplierno: 0 becomes Nothing, a
        ''' new non-Nothing key is checked with _ddx.Exists unless loading or __checkForeignExists
        ''' is off, and the held Useredit is dropped.
        ''' </summary>
        <DataMember>
        Public overridable Property usereditno() As System.Nullable(Of Integer)
            Get
                Return _usereditno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                If value = 0 Then
                    value = Nothing
                End If
                Dim _changed As Boolean = False
                value = PropertyModify("usereditno", value)
                If value Is Nothing Then
                    If _usereditno IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    If Not value.Equals(_usereditno) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing Then
                        If Not _ddx._loading And __checkForeignExists Then
                            If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                                ' The message names the table and the missing key; for example,
                                ' key 12 gives "EMPLOYEES #12 Does Not Exist In Database
                                ' [Stmaster]".
                                Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stmaster]", value))
                            End If
                        End If
                    End If
                    ' Clearing this forces the next Useredit access to load the Employees row for
                    ' the new key.
                    _Useredit = Nothing
                    _usereditno = value
                    PropertyHasChanged("usereditno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This is serialized only through usereditno; the Employees object is rebuilt lazily from
        ''' the key.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        <System.ComponentModel.Browsable(True)>
        Public overridable ReadOnly Property Useredit() As Global.melredor.Employee.Employees
            Get
                If Not _usereditno.HasValue Then Return Nothing
                If _Useredit Is Nothing Then
                    ' Loading here uses loadUseredit's defaults, a plain Load; without __AutoLoad
                    ' an unloaded Useredit cannot be read at all.
                    If __AutoLoad Then
                        loadUseredit()
                    Else
                        Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                    End If
                End If
                Return _Useredit
            End Get
        End Property
        ''' <summary>
        ''' Returns the key as text, for example "12", or Nothing when usereditno is empty.
        ''' </summary>
        Public ReadOnly Property usereditno_NiceID() As String
            Get
                If Not usereditno.HasValue Then Return Nothing
                Dim v As System.Nullable(Of Integer) = usereditno
                usereditno_NiceID = v.ToString()
            End Get
        End Property
        ''' <summary>
        ''' This is False right after a usereditno change, because the setter drops the held object.
        ''' </summary>
        Public Function isloadedUseredit() As Boolean
            If _Useredit Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' The key is kept, so the object can be loaded again later.
        ''' </summary>
        Public Sub unloadUseredit()
            _Useredit = Nothing
        End Sub
        ''' <summary>
        ''' Mirrors loadSupplier for the Employees row keyed by _usereditno, with the same reload
        ''' and cached options.
        ''' </summary>
        Public Sub loadUseredit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim _ddx = Me._ddx
            If _ddx Is Nothing Then
                ' With __AutoLoad and no context, the method returns silently and the Useredit
                ' getter then returns Nothing.
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadUseredit")
            End If
            If Not _usereditno.HasValue Then
                _Useredit = Nothing
            Else
                If _Useredit IsNot Nothing Then
                    If Not reload Then
                        If _Useredit IsNot Nothing Then
                            ' A held object whose __primarykey matches the key is reused unless
                            ' reload is True.
                            If _Useredit.__primarykey = _usereditno Then Exit Sub
                        Else
                            Exit Sub
                        End If
                    End If
                End If
                If cached Then
                    _Useredit = _ddx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
                Else
                    _Useredit = _ddx.Load(Of Global.melredor.Employee.Employees)(_usereditno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Behaves like setSupplier: clearing always raises PropertyHasChanged("usereditno"), a
        ''' matching key never does, and the Useredit object is replaced in every case.
        ''' </summary>
        Public Sub setUseredit(ByVal ob As Global.melredor.Employee.Employees)
            Dim _changed = Not (Me.isloadedUseredit() AndAlso Me.Useredit Is ob)
            _Useredit = ob
            If ob Is Nothing Then
                _usereditno = Nothing
            Else
                ' Comparing keys rather than instances lets an equal-key object swap in without
                ' announcing a change.
                If _usereditno IsNot Nothing AndAlso _usereditno = CType(ob, Employees).__primarykey Then
                    _changed = False
                Else
                    _usereditno = Convert.ToInt32(CType(ob, Employees).__primarykey)
                    _changed = True
                End If
            End If
            If _changed Then
                PropertyHasChanged("usereditno")
            End If
        End Sub

        ''' <summary>
        ''' Uses the same 255-character cap as pricing_method; text within the limit that equals the
        ''' stored value leaves the field and notifications untouched.
        ''' </summary>
        <DataMember>
        Public overridable Property valuationmethod() As String
            Get
                Return _valuationmethod
            End Get
            Set(ByVal value As String)
                Dim _changed As Boolean = False
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        _changed = True
                    End If
                End If
                ' PropertyModify sees the already truncated text, and whatever it returns is
                ' stored without a second length check.
                value = PropertyModify("valuationmethod", value)
                If value Is Nothing Then
                    If _valuationmethod IsNot Nothing Then
                        _changed = True
                    End If
                Else
                    If Not value.Equals(_valuationmethod) Then
                        _changed = True
                    End If
                End If
                If _changed Then
                    _valuationmethod = value
                    PropertyHasChanged("valuationmethod")
                End If
            End Set
        End Property

    End Class


End Namespace
