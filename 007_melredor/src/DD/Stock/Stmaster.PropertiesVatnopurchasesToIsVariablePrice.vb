' Defines change-tracked properties of the Stmaster entity. There are three nullable foreign-key
' ids (purchase VAT, sales VAT and volume discount), each with a lazily loaded related object,
' plus decimal, boolean, string and date fields for stock levels, pricing, labels and the web
' shop. Each setter passes the incoming value through PropertyModify and compares the result with
' the stored field. Only on a real difference does it write the field and call PropertyHasChanged
' with the column name. A foreign key keeps an id field and a cached object side by side: changing
' the id drops the object, and the object is fetched through the shared _ddx context by the
' matching load method, either called explicitly or on first access when __AutoLoad is set.
' Decimal setters clamp out-of-range input except while the context is loading, and two string
' setters cut input to 255 characters.
#Region "Imports"
Imports System
Imports System.Data.SqlClient
Imports FirebirdSql.Data.FirebirdClient
Imports System.Runtime.Serialization
Imports melredor.Extensions
Imports melredor.DD.Common

Imports Newtonsoft.Json
Imports melredor.Utils
#End Region

Namespace DD.Stock
    Partial Public Class Stmaster
        Inherits DDbase

#Region "Field Declarations"

        ''' <summary>
        ''' Purchase VAT table id. It carries DataMember while the Vatpurchases object is marked
        ''' IgnoreDataMember and JsonIgnore, so serialized copies hold only the id, and the object
        ''' must be loaded again afterwards.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property vatnopurchases() As Integer?
            Get
                Return Me._vatnopurchases
            End Get
            Set(ByVal value As Integer?)
                ' In VB, comparing Nothing with 0 yields Nothing, which If treats as False, so a
                ' null stays null. Only an explicit 0 is turned into Nothing, so zero is never
                ' stored as a key.
                If value = 0 Then value = Nothing
                Dim propertyChanged As Boolean = False

                ' PropertyModify may replace the value. Its result, not the caller's argument, is
                ' what gets compared and stored, and a Nothing result clears the key.
                Dim tmpvatnopurchases As Integer? = Me.PropertyModify("vatnopurchases", value)
                If tmpvatnopurchases Is Nothing Then
                    value = Nothing
                Else
                    value = tmpvatnopurchases
                End If
                ' Null over null is no change, and null over a stored id is a change. Otherwise
                ' Equals compares against the stored nullable, so setting 5 when 5 is stored does
                ' nothing.
                If value Is Nothing Then
                    If Not Me._vatnopurchases Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._vatnopurchases) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    ' The existence lookup runs only when a context is attached, the new value is
                    ' non-null, the context is not loading rows, and __checkForeignExists is on.
                    ' Clearing the key and reading rows from the database therefore skip the
                    ' lookup.
                    If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        ' The exception is thrown before either field is written, so a rejected id
                        ' leaves the previous id and cached object in place.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Stmaster]", value))
                    End If
                    ' The cached object is dropped together with the id change, so Vatpurchases
                    ' cannot hand back the row for the old id. The next access reloads it or
                    ' throws.
                    Me._Vatpurchases = Nothing
                    Me._vatnopurchases = value

                    ' Raised only after both fields reflect the new state, so listeners reading
                    ' the entity see a consistent id.
                    Me.PropertyHasChanged("vatnopurchases")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Navigation object for vatnopurchases. It is kept out of serialization and reached only
        ''' through this getter, loadVatpurchases or setVatpurchases.
        ''' </summary>
        <IgnoreDataMember>
        <System.ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Vatpurchases() As Global.melredor.Common.C_Vattable
            Get
                ' A null id returns Nothing at once, without touching the context or the auto-load
                ' switch.
                If Me._vatnopurchases Is Nothing Then Return Nothing
                If Me._Vatpurchases Is Nothing Then
                    ' With __AutoLoad the object is loaded on first access. If no context is
                    ' attached, loadVatpurchases exits quietly and this getter still returns
                    ' Nothing although an id is set. Without __AutoLoad, callers must call
                    ' loadVatpurchases before reading.
                    If Me.__AutoLoad Then
                        Call Me.loadVatpurchases()
                    Else
                        Throw New Exception("Attempted to access Vatpurchases before calling loadVatpurchases [C_VATTABLE]")
                    End If
                End If

                Return Me._Vatpurchases
            End Get
        End Property

        ''' <summary>
        ''' Display text of the id: Nothing when the id is null, otherwise its digits, for example
        ''' 12 gives "12".
        ''' </summary>
        Public ReadOnly Property vatnopurchases_NiceID As String
            Get
                If Not Me.vatnopurchases.HasValue Then Return Nothing
                Return Me.vatnopurchases.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether an object is cached. It does not check that the object's key still
        ''' matches the id; loadVatpurchases makes that comparison.
        ''' </summary>
        Public Function isloadedVatpurchases() As Boolean
            If Me._Vatpurchases Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Clears the cached object but keeps the id, so the next read of Vatpurchases auto-loads
        ''' it or throws.
        ''' </summary>
        Public Sub unloadVatpurchases()
            Me._Vatpurchases = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fetch even when an object is cached, and cached selects dd.LoadCached
        ''' instead of dd.Load. Both look up the row by _vatnopurchases.
        ''' </summary>
        Public Sub loadVatpurchases(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim dd As MelreDorContext = Me._ddx
            ' A missing context is tolerated silently only in auto-load mode, which matches the
            ' getter's fallback. An explicit load without a context throws.
            If dd Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadVatpurchases")
                End If
            End If
            If Not Me._vatnopurchases Is Nothing Then
                ' A fetch happens when nothing is cached, when reload is true, or when the cached
                ' object's __primarykey differs from the id. For example, a cached key of 3 with
                ' an id of 4 fetches row 4.
                If Me._Vatpurchases Is Nothing OrElse reload OrElse Me._Vatpurchases.__primarykey <> Me._vatnopurchases Then
                    If cached Then
                        Me._Vatpurchases = dd.LoadCached(Of Global.melredor.Common.C_Vattable)(Me._vatnopurchases)
                    Else
                        Me._Vatpurchases = dd.Load(Of Global.melredor.Common.C_Vattable)(Me._vatnopurchases)
                    End If
                End If
            Else
                ' A null id always empties the cache, so no stale object survives a cleared key.
                Me._Vatpurchases = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Assigns the related object directly and derives the id from its __primarykey. Unlike the
        ''' vatnopurchases setter, it bypasses PropertyModify, the zero-to-null rule and the
        ''' existence check.
        ''' </summary>
        Public Sub setVatpurchases(ByVal ob As Global.melredor.Common.C_Vattable)
            Dim hasChanged As Boolean
            ' Vatpurchases is read only when an object is cached, so the getter never auto-loads
            ' here. This first flag decides the outcome only when ob is Nothing: with nothing
            ' cached, passing Nothing reports a change even if the id was already null.
            If Me.isloadedVatpurchases Then
                If Not Me.Vatpurchases Is ob Then
                    hasChanged = True
                Else
                    hasChanged = False
                End If
            Else
                hasChanged = True
            End If
            Me._Vatpurchases = ob
            If ob Is Nothing Then
                Me._vatnopurchases = Nothing
            Else
                ' For a non-null ob, comparing keys overrides the earlier flag. An equal key means
                ' no notification, even if a different instance replaced the cached one. A new key
                ' is converted with Convert.ToInt32, stored and reported.
                If Not Me._vatnopurchases Is Nothing AndAlso Me._vatnopurchases = ob.__primarykey Then
                    hasChanged = False
                Else
                    Me._vatnopurchases = Convert.ToInt32(ob.__primarykey)
                    hasChanged = True
                End If
            End If
            ' The notification names the id property, so listeners watching vatnopurchases also
            ' hear object assignments made here.
            If hasChanged Then
                Me.PropertyHasChanged("vatnopurchases")
            End If
        End Sub

        ''' <summary>
        ''' Sales VAT table id. It follows the same rules as vatnopurchases: zero and a Nothing
        ''' returned by PropertyModify become null, and only a real difference goes on to validation
        ''' and storage.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property vatnosales() As Integer?
            Get
                Return Me._vatnosales
            End Get
            Set(ByVal value As Integer?)
                If value = 0 Then value = Nothing
                Dim propertyChanged As Boolean = False

                Dim tmpvatnosales As Integer? = Me.PropertyModify("vatnosales", value)
                If tmpvatnosales Is Nothing Then
                    value = Nothing
                Else
                    value = tmpvatnosales
                End If
                If value Is Nothing Then
                    If Not Me._vatnosales Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._vatnosales) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    ' The existence check against C_Vattable is skipped for null, while loading,
                    ' without a context, or when __checkForeignExists is off. A failure throws
                    ' before any field changes.
                    If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Stmaster]", value))
                    End If
                    ' Dropping the cached Vatsales object keeps it from pointing at the row of the
                    ' previous id.
                    Me._Vatsales = Nothing
                    Me._vatnosales = value

                    Me.PropertyHasChanged("vatnosales")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Sales VAT object, excluded from serialization like Vatpurchases and loaded lazily from
        ''' vatnosales.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Vatsales() As Global.melredor.Common.C_Vattable
            Get
                If Me._vatnosales Is Nothing Then Return Nothing
                If Me._Vatsales Is Nothing Then
                    ' Auto-load tries loadVatsales. If no context is attached, that call returns
                    ' without loading and this getter yields Nothing even with an id present.
                    If Me.__AutoLoad Then
                        Call Me.loadVatsales()
                    Else
                        Throw New Exception("Attempted to access Vatsales before calling loadVatsales [C_VATTABLE]")
                    End If
                End If

                Return Me._Vatsales
            End Get
        End Property

        ''' <summary>
        ''' Text form of vatnosales, or Nothing when it is null.
        ''' </summary>
        Public ReadOnly Property vatnosales_NiceID As String
            Get
                If Not Me.vatnosales.HasValue Then Return Nothing
                Return Me.vatnosales.ToString
            End Get
        End Property

        ''' <summary>
        ''' True whenever any object is cached, whether or not its key matches the current
        ''' vatnosales.
        ''' </summary>
        Public Function isloadedVatsales() As Boolean
            If Me._Vatsales Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Only the object is forgotten; vatnosales stays, so the object can be reloaded.
        ''' </summary>
        Public Sub unloadVatsales()
            Me._Vatsales = Nothing
        End Sub

        ''' <summary>
        ''' Same flow as loadVatpurchases: context required unless auto-loading, optional forced
        ''' reload, and optional use of LoadCached.
        ''' </summary>
        Public Sub loadVatsales(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim dd As MelreDorContext = Me._ddx
            If dd Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadVatsales")
                End If
            End If
            If Not Me._vatnosales Is Nothing Then
                ' A key mismatch between the cached object and vatnosales also triggers a fetch,
                ' which repairs a stale cache without reload being set.
                If Me._Vatsales Is Nothing OrElse reload OrElse Me._Vatsales.__primarykey <> Me._vatnosales Then
                    If cached Then
                        Me._Vatsales = dd.LoadCached(Of Global.melredor.Common.C_Vattable)(Me._vatnosales)
                    Else
                        Me._Vatsales = dd.Load(Of Global.melredor.Common.C_Vattable)(Me._vatnosales)
                    End If
                End If
            Else
                Me._Vatsales = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Sets the sales VAT object and its id together, without PropertyModify or the existence
        ''' check. Passing Nothing clears both.
        ''' </summary>
        Public Sub setVatsales(ByVal ob As Global.melredor.Common.C_Vattable)
            Dim hasChanged As Boolean
            If Me.isloadedVatsales Then
                If Not Me.Vatsales Is ob Then
                    hasChanged = True
                Else
                    hasChanged = False
                End If
            Else
                hasChanged = True
            End If
            Me._Vatsales = ob
            If ob Is Nothing Then
                Me._vatnosales = Nothing
            Else
                ' An unchanged key suppresses notification even if the instance differs. Otherwise
                ' the key becomes vatnosales via Convert.ToInt32 and vatnosales is reported.
                If Not Me._vatnosales Is Nothing AndAlso Me._vatnosales = ob.__primarykey Then
                    hasChanged = False
                Else
                    Me._vatnosales = Convert.ToInt32(ob.__primarykey)
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                Me.PropertyHasChanged("vatnosales")
            End If
        End Sub

        ''' <summary>
        ''' Volume discount id, validated against Stock_Volume_Discount instead of the VAT table.
        ''' Zero and Nothing are treated as no discount.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property voldiscountno() As Integer?
            Get
                Return Me._voldiscountno
            End Get
            Set(ByVal value As Integer?)
                If value = 0 Then value = Nothing
                Dim propertyChanged As Boolean = False

                Dim tmpvoldiscountno As Integer? = Me.PropertyModify("voldiscountno", value)
                If tmpvoldiscountno Is Nothing Then
                    value = Nothing
                Else
                    value = tmpvoldiscountno
                End If
                If value Is Nothing Then
                    If Not Me._voldiscountno Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._voldiscountno) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    ' The same four conditions as the VAT keys gate the lookup, so loading rows
                    ' never queries for existence.
                    If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Volume_Discount)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_VOLUME_DISCOUNT #{0} Does Not Exist In Database [Stmaster]", value))
                    End If
                    ' The stale Voldiscount object is discarded before the new id is stored.
                    Me._Voldiscount = Nothing
                    Me._voldiscountno = value

                    Me.PropertyHasChanged("voldiscountno")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Volume discount object, not serialized, and filled from voldiscountno on demand.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overridable ReadOnly Property Voldiscount() As Global.melredor.Stock.Stock_Volume_Discount
            Get
                ' With no discount id, Nothing is returned and no load is attempted.
                If Me._voldiscountno Is Nothing Then Return Nothing
                If Me._Voldiscount Is Nothing Then
                    ' Without __AutoLoad, reading before loadVoldiscount throws. With it, a
                    ' missing context still leads to a Nothing result.
                    If Me.__AutoLoad Then
                        Call Me.loadVoldiscount()
                    Else
                        Throw New Exception("Attempted to access Voldiscount before calling loadVoldiscount [STOCK_VOLUME_DISCOUNT]")
                    End If
                End If

                Return Me._Voldiscount
            End Get
        End Property

        ''' <summary>
        ''' Text of voldiscountno, or Nothing when no discount is set.
        ''' </summary>
        Public ReadOnly Property voldiscountno_NiceID As String
            Get
                If Not Me.voldiscountno.HasValue Then Return Nothing
                Return Me.voldiscountno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Tests only for a cached object, not whether it matches voldiscountno.
        ''' </summary>
        Public Function isloadedVoldiscount() As Boolean
            If Me._Voldiscount Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Forgets the cached discount while keeping voldiscountno.
        ''' </summary>
        Public Sub unloadVoldiscount()
            Me._Voldiscount = Nothing
        End Sub

        ''' <summary>
        ''' Loads the discount row for voldiscountno, through LoadCached when cached is true,
        ''' otherwise through Load.
        ''' </summary>
        Public Sub loadVoldiscount(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim dd As MelreDorContext = Me._ddx
            If dd Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadVoldiscount")
                End If
            End If
            If Not Me._voldiscountno Is Nothing Then
                ' Refetches when nothing is cached, when reload is requested, or when the cached
                ' key has drifted from voldiscountno.
                If Me._Voldiscount Is Nothing OrElse reload OrElse Me._Voldiscount.__primarykey <> Me._voldiscountno Then
                    If cached Then
                        Me._Voldiscount = dd.LoadCached(Of Global.melredor.Stock.Stock_Volume_Discount)(Me._voldiscountno)
                    Else
                        Me._Voldiscount = dd.Load(Of Global.melredor.Stock.Stock_Volume_Discount)(Me._voldiscountno)
                    End If
                End If
            Else
                Me._Voldiscount = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Direct object assignment. The id comes from the object's __primarykey, and the setter's
        ''' validation is bypassed.
        ''' </summary>
        Public Sub setVoldiscount(ByVal ob As Global.melredor.Stock.Stock_Volume_Discount)
            Dim hasChanged As Boolean
            If Me.isloadedVoldiscount Then
                If Not Me.Voldiscount Is ob Then
                    hasChanged = True
                Else
                    hasChanged = False
                End If
            Else
                hasChanged = True
            End If
            Me._Voldiscount = ob
            If ob Is Nothing Then
                Me._voldiscountno = Nothing
            Else
                ' A matching key means no notification. A different key is converted with
                ' Convert.ToInt32, stored and reported under voldiscountno.
                If Not Me._voldiscountno Is Nothing AndAlso Me._voldiscountno = ob.__primarykey Then
                    hasChanged = False
                Else
                    Me._voldiscountno = Convert.ToInt32(ob.__primarykey)
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                Me.PropertyHasChanged("voldiscountno")
            End If
        End Sub

        ''' <summary>
        ''' Decimal width with clamping. It is the only decimal here using precision 9 and scale 4;
        ''' the others use 12 and 2.
        ''' </summary>
        <DataMember()>
        Public Overridable Property width_() As Decimal
            Get
                Return Me._width_
            End Get
            Set(ByVal value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Values beyond the bounds MaxValuePrecisionScale and MinValuePrecisionScale give
                ' for 9 and 4 are replaced by the bound when no context exists or it is not
                ' loading. During loading, database values pass through unchanged. For example, an
                ' edit above the maximum is stored as exactly the maximum.
                If value > MaxValuePrecisionScale(9, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(9, 4)
                    End If
                End If
                If value < MinValuePrecisionScale(9, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(9, 4)
                    End If
                End If
                ' PropertyModify runs after clamping, and its result is not clamped again.
                value = Me.PropertyModify("width_", value)
                ' Decimal comparison is numeric, so setting 1.50 over a stored 1.5 is no change
                ' and raises nothing.
                If Me._width_ <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._width_ = value
                    Me.PropertyHasChanged("width_")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plain boolean flag: PropertyModify may replace the value, and only a flip is stored and
        ''' reported.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_scaleitem() As Boolean
            Get
                Return Me._is_scaleitem
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_scaleitem", value)
                If Me._is_scaleitem <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_scaleitem = value
                    Me.PropertyHasChanged("is_scaleitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Free text with no length limit, unlike brand_name. String.Equals is ordinal and
        ''' case-sensitive, so "Abc" over "abc" counts as a change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property memo() As String
            Get
                Return Me._memo
            End Get
            Set(ByVal value As String)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("memo", value)
                If value Is Nothing Then
                    If Not Me._memo Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._memo) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._memo = value
                    Me.PropertyHasChanged("memo")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property brand_name() As String
            Get
                Return Me._brand_name
            End Get
            Set(ByVal value As String)
                Dim propertyChanged As Boolean = False
                ' Truncation to 255 characters sets propertyChanged at once. A long input whose
                ' first 255 characters equal the stored value still raises a notification.
                ' Truncation happens before PropertyModify, whose result is not cut again.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    propertyChanged = True
                End If
                value = Me.PropertyModify("brand_name", value)
                If value Is Nothing Then
                    If Not Me._brand_name Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._brand_name) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._brand_name = value
                    Me.PropertyHasChanged("brand_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag stored and reported only when PropertyModify's result differs from the
        ''' current value.
        ''' </summary>
        <DataMember()>
        Public Overridable Property supplier_has_stock() As Boolean
            Get
                Return Me._supplier_has_stock
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("supplier_has_stock", value)
                If Me._supplier_has_stock <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._supplier_has_stock = value
                    Me.PropertyHasChanged("supplier_has_stock")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag with the same flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property supplier_stock_onhand() As Boolean
            Get
                Return Me._supplier_stock_onhand
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("supplier_stock_onhand", value)
                If Me._supplier_stock_onhand <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._supplier_stock_onhand = value
                    Me.PropertyHasChanged("supplier_stock_onhand")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reserved quantity, clamped to the precision 12, scale 2 bounds outside loading, like the
        ''' other quantity and cost fields below.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stock_reserved() As Decimal
            Get
                Return Me._stock_reserved
            End Get
            Set(ByVal value As Decimal)
                Dim propertyChanged As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = Me.PropertyModify("stock_reserved", value)
                If Me._stock_reserved <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._stock_reserved = value
                    Me.PropertyHasChanged("stock_reserved")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Available quantity. The 12/2 clamp is skipped while the context loads, so stored values
        ''' arrive as read.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stock_available() As Decimal
            Get
                Return Me._stock_available
            End Get
            Set(ByVal value As Decimal)
                Dim propertyChanged As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = Me.PropertyModify("stock_available", value)
                If Me._stock_available <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._stock_available = value
                    Me.PropertyHasChanged("stock_available")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag; unchanged values raise no notification.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_giftvoucher() As Boolean
            Get
                Return Me._is_giftvoucher
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_giftvoucher", value)
                If Me._is_giftvoucher <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_giftvoucher = value
                    Me.PropertyHasChanged("is_giftvoucher")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order quantity, clamped to the 12/2 bounds before PropertyModify sees it.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property order_qty() As Decimal
            Get
                Return Me._order_qty
            End Get
            Set(ByVal value As Decimal)
                Dim propertyChanged As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = Me.PropertyModify("order_qty", value)
                If Me._order_qty <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._order_qty = value
                    Me.PropertyHasChanged("order_qty")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Suggested quantity with the same 12/2 clamping and numeric change test.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property suggested_static_order_qty() As Decimal
            Get
                Return Me._suggested_static_order_qty
            End Get
            Set(ByVal value As Decimal)
                Dim propertyChanged As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = Me.PropertyModify("suggested_static_order_qty", value)
                If Me._suggested_static_order_qty <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._suggested_static_order_qty = value
                    Me.PropertyHasChanged("suggested_static_order_qty")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag using the flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_on_sale() As Boolean
            Get
                Return Me._is_on_sale
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_on_sale", value)
                If Me._is_on_sale <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_on_sale = value
                    Me.PropertyHasChanged("is_on_sale")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag using the flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_web_featured() As Boolean
            Get
                Return Me._is_web_featured
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_web_featured", value)
                If Me._is_web_featured <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_web_featured = value
                    Me.PropertyHasChanged("is_web_featured")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag using the flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property label_print_price() As Boolean
            Get
                Return Me._label_print_price
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("label_print_price", value)
                If Me._label_print_price <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._label_print_price = value
                    Me.PropertyHasChanged("label_print_price")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag using the flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_labour() As Boolean
            Get
                Return Me._is_labour
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_labour", value)
                If Me._is_labour <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_labour = value
                    Me.PropertyHasChanged("is_labour")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Last purchase cost, clamped to the 12/2 bounds when not loading. A value equal to the
        ''' stored one numerically raises nothing.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property last_purchase_cost() As Decimal
            Get
                Return Me._last_purchase_cost
            End Get
            Set(ByVal value As Decimal)
                Dim propertyChanged As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = Me.PropertyModify("last_purchase_cost", value)
                If Me._last_purchase_cost <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._last_purchase_cost = value
                    Me.PropertyHasChanged("last_purchase_cost")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean flag using the flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_scaleitem_weighted() As Boolean
            Get
                Return Me._is_scaleitem_weighted
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_scaleitem_weighted", value)
                If Me._is_scaleitem_weighted <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_scaleitem_weighted = value
                    Me.PropertyHasChanged("is_scaleitem_weighted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Web shop identifier limited to 255 characters. As with brand_name, an over-long input
        ''' always notifies, even when its truncated form equals the stored value.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property webshop_product_id() As String
            Get
                Return Me._webshop_product_id
            End Get
            Set(ByVal value As String)
                Dim propertyChanged As Boolean = False
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    propertyChanged = True
                End If
                value = Me.PropertyModify("webshop_product_id", value)
                If value Is Nothing Then
                    If Not Me._webshop_product_id Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._webshop_product_id) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._webshop_product_id = value
                    Me.PropertyHasChanged("webshop_product_id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nullable timestamp without the zero-to-null rule the ids have. Only a Nothing returned
        ''' by PropertyModify clears it. DateTime equality compares ticks, so values differing only
        ''' in Kind count as unchanged.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property webshop_updated() As DateTime?
            Get
                Return Me._webshop_updated
            End Get
            Set(ByVal value As DateTime?)
                Dim propertyChanged As Boolean = False
                Dim tmpwebshop_updated As DateTime? = Me.PropertyModify("webshop_updated", value)
                If tmpwebshop_updated Is Nothing Then
                    value = Nothing
                Else
                    value = tmpwebshop_updated
                End If
                If value Is Nothing Then
                    If Not Me._webshop_updated Is Nothing Then
                        propertyChanged = True
                    End If
                ElseIf Not value.Equals(Me._webshop_updated) Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._webshop_updated = value
                    Me.PropertyHasChanged("webshop_updated")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Boolean flag using the flip-only change rule.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_variable_price() As Boolean
            Get
                Return Me._is_variable_price
            End Get
            Set(ByVal value As Boolean)
                Dim propertyChanged As Boolean = False
                value = Me.PropertyModify("is_variable_price", value)
                If Me._is_variable_price <> value Then
                    propertyChanged = True
                End If
                If propertyChanged Then
                    Me._is_variable_price = value
                    Me.PropertyHasChanged("is_variable_price")
                End If
            End Set
        End Property

#End Region

    End Class

End Namespace
