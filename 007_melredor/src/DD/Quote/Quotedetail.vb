' Maps one QUOTEDETAIL row onto a change-tracked object. Values arrive through _FromSQLReader or
' _FromDictionary, are edited through the property setters, and leave through _ToDictionary. Where
' a column calls for it, a setter first normalizes its input: it clamps decimals, truncates
' length-limited strings and turns a 0 foreign key into Nothing. It then passes the value through
' PropertyModify and calls PropertyHasChanged only when the result differs from what is stored.
' Six foreign keys each pair a nullable key field with a cached related object; the getter and the
' load, set and unload members share that cache, and a key change clears it.
Imports System.ComponentModel
Imports melredor.Common
Imports melredor.Stock
Imports melredor.Invoice
Imports melredor.Quote


Namespace DD.Quote
''' <summary>
''' Serializable and DataContract let the object be serialized through its DataMember-tagged key and
''' value properties. The related-object properties carry IgnoreDataMember and JsonIgnore, so only
''' the foreign keys, not the related objects, appear in DataContract or Json.NET output.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Quotedetail
    Inherits DDbase
#Region "Database Schema"
    ''' <summary>
    ''' __table, __primarykey and __pkcolname are the overrides through which DDbase gets the table
    ''' name, the key value and the key column name. All three are kept out of DataContract output.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "QUOTEDETAIL"
        End Get
    End Property
    ''' <summary>
    ''' __primarykey is typed Object over the Integer key. A set goes through the quotedetailno
    ''' setter, so VB's implicit conversion, PropertyModify and the change notification all apply.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return quotedetailno
        End Get
        Set(value As Object)
            quotedetailno = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "quotedetailno"
        End Get
    End Property
    ''' <summary>
    ''' Text form of the primary key. Unlike the foreign-key NiceID properties it never returns
    ''' Nothing, so a key that was never assigned reads as "0".
    ''' </summary>
    Public ReadOnly Property quotedetailno_NiceID As String
        Get
            Return quotedetailno.ToString()
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Primary key backing field. It stays 0 until a loader or the setter assigns it, and both
    ''' loaders map a DBNull key to 0.
    ''' </summary>
    Private _quotedetailno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property quotedetailno() As Integer 'pk
        Get
            Return _quotedetailno
        End Get
        Set(Value As Integer)
            ' Integer setters have no range step. The only transformation is whatever
            ' PropertyModify returns, and that returned value is the one compared and stored.
            Dim hasChanged As Boolean = False
            Value = PropertyModify("quotedetailno", Value)
            If _quotedetailno <> Value Then
                hasChanged = True
            End If
            ' The notification fires only when the stored key really moves. For example, setting 7
            ' over an existing 7 stores nothing and raises nothing.
            If hasChanged = True Then
                _quotedetailno = Value
                Me.PropertyHasChanged("quotedetailno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cost price backing field. The setter keeps it within the bounds Main returns for (12, 2),
    ''' except while the data context is loading.
    ''' </summary>
    Private _costprice As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property costprice() As Decimal 'nullable: False
        Get
            Return _costprice
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' With no context, or a context that is not loading, a value above
            ' Main.MaxValuePrecisionScale(12, 2) is replaced by that bound before PropertyModify
            ' sees it.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                ' The empty Then branch is the loading case. While _ddx._loading is True an
                ' out-of-range value passes through untouched, so values applied mid-load are not
                ' altered by this setter.
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' The lower bound is checked after the upper one with the same loading exemption. A
            ' given value can trip at most one of the two.
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' PropertyModify runs after clamping, so it receives the bounded value. Whatever it
            ' returns is stored without being clamped again.
            Value = PropertyModify("costprice", Value)
            If _costprice <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _costprice = Value
                Me.PropertyHasChanged("costprice")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Description backing field. The setter limits it to 255 characters; neither loader applies
    ''' that limit.
    ''' </summary>
    Private _description As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description() As String
        'COLNAME: description
        'SIZE: 255
        Get
            Return _description
        End Get
        Set(Value As String)
            Dim hasChanged As Boolean = False
            ' Overlong input is cut to its first 255 characters; a 300-character string keeps
            ' characters 0 to 254. hasChanged is forced True, so a notification fires even if the
            ' cut text matches what is already stored.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                hasChanged = True
            End If
            Value = PropertyModify("description", Value)
            ' Nothing counts as a distinct value: assigning Nothing over a non-null description is
            ' a change. String.Equals is ordinal and case-sensitive, so "Box" over "box" also
            ' counts as a change.
            If Value Is Nothing Then
                If _description IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_description) Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                _description = Value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Discount percentage backing field, bounded by the same (12, 2) limits as the money columns.
    ''' </summary>
    Private _discount_perc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property discount_perc() As Decimal 'nullable: False
        Get
            Return _discount_perc
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' Clamping mirrors costprice: a value beyond either bound becomes that bound unless
            ' the context is loading.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("discount_perc", Value)
            If _discount_perc <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _discount_perc = Value
                Me.PropertyHasChanged("discount_perc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' linetotal_exc is stored as given. Nothing in this class derives it from quantity, unit price
    ''' or discount_perc, so any consistency between the line figures comes from the caller.
    ''' </summary>
    Private _linetotal_exc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property linetotal_exc() As Decimal 'nullable: False
        Get
            Return _linetotal_exc
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("linetotal_exc", Value)
            If _linetotal_exc <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _linetotal_exc = Value
                Me.PropertyHasChanged("linetotal_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' linetotal_inc follows the same clamp-then-PropertyModify sequence. It is independent of
    ''' linetotal_exc and vatamount within this class.
    ''' </summary>
    Private _linetotal_inc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property linetotal_inc() As Decimal 'nullable: False
        Get
            Return _linetotal_inc
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("linetotal_inc", Value)
            If _linetotal_inc <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _linetotal_inc = Value
                Me.PropertyHasChanged("linetotal_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' lookupcode backing field; the setter caps it at 50 characters.
    ''' </summary>
    Private _lookupcode As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property lookupcode() As String
        'COLNAME: lookupcode
        'SIZE: 50
        Get
            Return _lookupcode
        End Get
        Set(Value As String)
            Dim hasChanged As Boolean = False
            ' A 60-character code is stored as its first 50 characters and always raises a
            ' lookupcode notification, because truncation forces hasChanged.
            If Value IsNot Nothing AndAlso Value.Length > 50 Then
                Value = Value.Substring(0, 50)
                hasChanged = True
            End If
            Value = PropertyModify("lookupcode", Value)
            If Value Is Nothing Then
                If _lookupcode IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_lookupcode) Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                _lookupcode = Value
                Me.PropertyHasChanged("lookupcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' note backing field; the setter caps it at 60 characters.
    ''' </summary>
    Private _note As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property note() As String
        'COLNAME: note
        'SIZE: 60
        Get
            Return _note
        End Get
        Set(Value As String)
            Dim hasChanged As Boolean = False
            ' Truncation happens before PropertyModify, so along this path that hook never
            ' receives more than 60 characters.
            If Value IsNot Nothing AndAlso Value.Length > 60 Then
                Value = Value.Substring(0, 60)
                hasChanged = True
            End If
            Value = PropertyModify("note", Value)
            If Value Is Nothing Then
                If _note IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_note) Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                _note = Value
                Me.PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' orderer is a plain Integer with no bounds and no null state. A DBNull from either loader
    ''' becomes 0.
    ''' </summary>
    Private _orderer As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property orderer() As Integer 'nullable: False
        Get
            Return _orderer
        End Get
        Set(Value As Integer)
            Dim hasChanged As Boolean = False
            Value = PropertyModify("orderer", Value)
            If _orderer <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _orderer = Value
                Me.PropertyHasChanged("orderer")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity backing field. It is bounded by the limits Main returns for (18, 6) rather than the
    ''' (12, 2) used by the price and total columns.
    ''' </summary>
    Private _quantity As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property quantity() As Decimal 'nullable: False
        Get
            Return _quantity
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' Both bounds use (18, 6), and the _ddx._loading exemption applies here as well.
            If Value > Main.MaxValuePrecisionScale(18, 6) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(18, 6)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(18, 6) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(18, 6)
                End If
            End If
            Value = PropertyModify("quantity", Value)
            If _quantity <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _quantity = Value
                Me.PropertyHasChanged("quantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key of the owning quote. Nothing means no quote, and the setter never stores 0.
    ''' </summary>
    Private _quoteno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property quoteno() As Nullable(Of Integer)
        'FKNAME: quotedetail_quote_ibfk_1
        Get
            Return _quoteno
        End Get
        Set(Value As Nullable(Of Integer))
            ' A 0 is folded into Nothing, so clearing with 0 or with Nothing behaves the same. A
            ' Nothing input makes the comparison Nothing rather than True, so the If is skipped
            ' and Value stays Nothing.
            If Value = 0 Then
                Value = Nothing
            End If
            Dim hasChanged As Boolean = False
            Value = PropertyModify("quoteno", Value)
            ' A non-null value is a change if Equals fails against the old key; a null value is a
            ' change only if a key was held. With old 42 and new 0, the value becomes Nothing and
            ' counts as a change; with old Nothing and new 0, nothing changes.
            If Not Value Is Nothing Then
                If Not Value.Equals(_quoteno) Then
                    hasChanged = True
                End If
            Else
                If _quoteno.HasValue Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                ' The existence check runs only with a context, a non-null new key, no load in
                ' progress and __checkForeignExists set. A missing quote row throws before any
                ' field is touched, leaving the old key and cache intact.
                If Me._ddx IsNot Nothing AndAlso Value.HasValue AndAlso Me._ddx._loading = False And __checkForeignExists = True Then
                    If Not Me._ddx.Exists(Of melredor.Quote.Quote)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("QUOTE #{0} Does Not Exist In Database [Quotedetail]", Value))
                    End If
                End If
                ' The cached Quote is dropped before the new key is stored, so key and cache
                ' cannot disagree; the next Quote access loads again or throws.
                _Quote = Nothing
                _quoteno = Value
                Me.PropertyHasChanged("quoteno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazily resolved related quote, left out of DataContract and Json.NET output so that only
    ''' quoteno is serialized.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Quote As melredor.Quote.Quote
        Get
            ' A null key returns Nothing before any loading. Otherwise an empty cache is filled
            ' through loadQuote when __AutoLoad is set, or the access throws. With __AutoLoad set
            ' but no context, loadQuote returns quietly and Nothing comes back.
            If _quoteno Is Nothing Then Return Nothing
            If _Quote Is Nothing Then
                If Me.__AutoLoad Then
                    loadQuote()
                Else
                    Throw New Exception("Attempted to access Quote before calling loadQuote [QUOTE]")
                End If
            End If
            Return _Quote
        End Get
    End Property
    ''' <summary>
    ''' Key as text, or Nothing when no quote is linked.
    ''' </summary>
    Public ReadOnly Property quoteno_NiceID As String
        Get
            If quoteno Is Nothing Then Return Nothing
            Return quoteno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Cache for the related quote. The quoteno setter, setQuote, unloadQuote and loadQuote are its
    ''' only writers in this class.
    ''' </summary>
    Private _Quote As melredor.Quote.Quote = Nothing
    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches quoteno, and never triggers
    ''' loading.
    ''' </summary>
    Public Function isloadedQuote() As Boolean
        If Me._Quote Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops the cached quote but keeps quoteno, so a later Quote access reloads it or, with
    ''' __AutoLoad off, throws.
    ''' </summary>
    Public Sub unloadQuote()
        _Quote = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch, and cached chooses ddx.LoadCached over ddx.Load. Without
    ''' reload, a cached quote whose key still equals quoteno is kept as is.
    ''' </summary>
    Public Sub loadQuote(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        ' Without a context, the call returns silently and leaves the cache untouched when
        ' __AutoLoad is set; otherwise it throws.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
            Else
                Throw New Exception("_ddx DataContext not set - loadQuote")
            End If
            Return
        End If
        ' A null key clears the cache instead of fetching anything.
        If Me._quoteno Is Nothing Then
            Me._Quote = Nothing
        Else
            ' The inner If has an empty Then, so a cached object whose __primarykey differs from
            ' quoteno falls through and is refetched, while a matching one returns at once. If the
            ' cache holds quote 5 and quoteno is 9, quote 9 is fetched even with reload False.
            If Me._Quote IsNot Nothing AndAlso Not reload Then
                If Me._Quote IsNot Nothing AndAlso DirectCast(Me._Quote, Quote).__primarykey <> Me._quoteno Then
                Else
                    Return
                End If
            End If
            ' Whatever ddx.LoadCached or ddx.Load returns becomes the new cache.
            If cached Then
                Me._Quote = ddx.LoadCached(Of melredor.Quote.Quote)(Me._quoteno)
            Else
                Me._Quote = ddx.Load(Of melredor.Quote.Quote)(Me._quoteno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the related quote and its key together, bypassing the quoteno setter. There is no
    ''' PropertyModify and no existence check, and any notification is raised under "quoteno".
    ''' </summary>
    Public Sub setQuote(ByVal ob As melredor.Quote.Quote)
        Dim hasChanged As Boolean
        ' The first verdict comes from identity: with a loaded cache, a different instance is a
        ' change, and with nothing loaded any call is one. Me.Quote is reached only when the cache
        ' is loaded, so here it just returns that cache and never loads.
        If isloadedQuote() Then
            If Me.Quote IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        Me._Quote = ob
        ' Passing Nothing clears the key, and the identity verdict above decides the notification.
        ' Clearing while nothing is loaded therefore still notifies, even if quoteno was already
        ' Nothing.
        If ob Is Nothing Then
            Me._quoteno = Nothing
        Else
            ' For a non-null object the key comparison overrides the identity verdict. A different
            ' instance with the same key, such as both 42, replaces the cache without notifying; a
            ' new key is converted with Convert.ToInt32 and always notifies.
            If Me._quoteno IsNot Nothing AndAlso Me._quoteno = DirectCast(ob, Quote).__primarykey Then
                hasChanged = False
            Else
                Me._quoteno = System.Convert.ToInt32(DirectCast(ob, Quote).__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged = True Then
            Me.PropertyHasChanged("quoteno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable key into Stock_Unit_Price. In both dictionaries and in the reader this column goes
    ''' by "stock_unit", not by the property name.
    ''' </summary>
    Private _stock_unitno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property stock_unitno() As Nullable(Of Integer)
        'FKNAME: quotedetail_stock_unit_price_ibfk_1
        Get
            Return _stock_unitno
        End Get
        Set(Value As Nullable(Of Integer))
            ' Same normalization as quoteno: 0 and Nothing both leave the key empty.
            If Value = 0 Then
                Value = Nothing
            End If
            Dim hasChanged As Boolean = False
            Value = PropertyModify("stock_unitno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_stock_unitno) Then
                    hasChanged = True
                End If
            Else
                If _stock_unitno.HasValue Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                ' Existence is checked against Stock_Unit_Price under the same four conditions. A
                ' failure throws DatabaseNotFoundException and leaves the old key and cached unit
                ' in place.
                If Me._ddx IsNot Nothing AndAlso Value.HasValue AndAlso Me._ddx._loading = False And __checkForeignExists = True Then
                    If Not Me._ddx.Exists(Of Stock_Unit_Price)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Quotedetail]", Value))
                    End If
                End If
                ' Clearing _Stock_Unit before storing the new key keeps a unit price fetched for
                ' the old key from being returned for the new one.
                _Stock_Unit = Nothing
                _stock_unitno = Value
                Me.PropertyHasChanged("stock_unitno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Related unit price. It returns Nothing for a null key and otherwise loads on demand under
    ''' __AutoLoad or throws.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Stock_Unit As Stock_Unit_Price
        Get
            If _stock_unitno Is Nothing Then Return Nothing
            If _Stock_Unit Is Nothing Then
                If Me.__AutoLoad Then
                    loadStock_Unit()
                Else
                    Throw New Exception("Attempted to access Stock_Unit before calling loadStock_Unit [STOCK_UNIT_PRICE]")
                End If
            End If
            Return _Stock_Unit
        End Get
    End Property
    Public ReadOnly Property stock_unitno_NiceID As String
        Get
            If stock_unitno Is Nothing Then Return Nothing
            Return stock_unitno.ToString
        End Get
    End Property
    Private _Stock_Unit As Stock_Unit_Price = Nothing
    ''' <summary>
    ''' True only when a unit price object is cached; it does not compare that object with
    ''' stock_unitno.
    ''' </summary>
    Public Function isloadedStock_Unit() As Boolean
        If Me._Stock_Unit Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Forgets the cached unit price; stock_unitno is untouched.
    ''' </summary>
    Public Sub unloadStock_Unit()
        _Stock_Unit = Nothing
    End Sub
    ''' <summary>
    ''' Follows loadQuote. With no context it returns or throws depending on __AutoLoad, a null key
    ''' clears the cache, and a cached object with a matching key is kept unless reload is set.
    ''' </summary>
    Public Sub loadStock_Unit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
            Else
                Throw New Exception("_ddx DataContext not set - loadStock_Unit")
            End If
            Return
        End If
        If Me._stock_unitno Is Nothing Then
            Me._Stock_Unit = Nothing
        Else
            ' A cached unit whose __primarykey no longer equals stock_unitno falls through to a
            ' refetch even when reload is False.
            If Me._Stock_Unit IsNot Nothing AndAlso Not reload Then
                If Me._Stock_Unit IsNot Nothing AndAlso DirectCast(Me._Stock_Unit, DD.Stock.Stock_Unit_Price).__primarykey <> Me._stock_unitno Then
                Else
                    Return
                End If
            End If
            If cached Then
                Me._Stock_Unit = ddx.LoadCached(Of Stock_Unit_Price)(Me._stock_unitno)
            Else
                Me._Stock_Unit = ddx.Load(Of Stock_Unit_Price)(Me._stock_unitno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the unit price object and stock_unitno in one step, without the setter's PropertyModify
    ''' or existence check, and notifies under "stock_unitno".
    ''' </summary>
    Public Sub setStock_Unit(ByVal ob As Stock_Unit_Price)
        Dim hasChanged As Boolean
        If isloadedStock_Unit() Then
            If Me.Stock_Unit IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        Me._Stock_Unit = ob
        If ob Is Nothing Then
            Me._stock_unitno = Nothing
        Else
            ' Equal keys suppress the notification even though _Stock_Unit was already replaced by
            ' ob above.
            If Me._stock_unitno IsNot Nothing AndAlso Me._stock_unitno = DirectCast(ob, DD.Stock.Stock_Unit_Price).__primarykey Then
                hasChanged = False
            Else
                Me._stock_unitno = System.Convert.ToInt32(DirectCast(ob, DD.Stock.Stock_Unit_Price).__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged = True Then
            Me.PropertyHasChanged("stock_unitno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable key into Stmaster.
    ''' </summary>
    Private _stockno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property stockno() As Nullable(Of Integer)
        'FKNAME: quotedetail_ibfk_3
        Get
            Return _stockno
        End Get
        Set(Value As Nullable(Of Integer))
            ' A 0 clears the link exactly as Nothing does.
            If Value = 0 Then
                Value = Nothing
            End If
            Dim hasChanged As Boolean = False
            Value = PropertyModify("stockno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_stockno) Then
                    hasChanged = True
                End If
            Else
                If _stockno.HasValue Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                ' Checked against Stmaster. The check is skipped while loading, without a context,
                ' when clearing, or when __checkForeignExists is False.
                If Me._ddx IsNot Nothing AndAlso Value.HasValue AndAlso Me._ddx._loading = False And __checkForeignExists = True Then
                    If Not Me._ddx.Exists(Of Stmaster)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Quotedetail]", Value))
                    End If
                End If
                ' The cached Stmaster is discarded before the new key is stored, so the next Stock
                ' access resolves the new key.
                _Stock = Nothing
                _stockno = Value
                Me.PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Related Stmaster, serialized through stockno only. First access with an empty cache loads it
    ''' through loadStock when __AutoLoad is set; otherwise it throws.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Stock As Stmaster
        Get
            If _stockno Is Nothing Then Return Nothing
            If _Stock Is Nothing Then
                If Me.__AutoLoad Then
                    loadStock()
                Else
                    Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                End If
            End If
            Return _Stock
        End Get
    End Property
    Public ReadOnly Property stockno_NiceID As String
        Get
            If stockno Is Nothing Then Return Nothing
            Return stockno.ToString
        End Get
    End Property
    Private _Stock As Stmaster = Nothing
    ''' <summary>
    ''' Cache presence only; it never loads and does not check the key.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If Me._Stock Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' reload and cached work as in loadQuote; only the fetched type, Stmaster, differs.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
            Else
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
            Return
        End If
        If Me._stockno Is Nothing Then
            Me._Stock = Nothing
        Else
            ' An early return needs both a cached object and a matching key; a mismatch or reload
            ' leads to a refetch.
            If Me._Stock IsNot Nothing AndAlso Not reload Then
                If Me._Stock IsNot Nothing AndAlso DirectCast(Me._Stock, DD.Stock.Stmaster).__primarykey <> Me._stockno Then
                Else
                    Return
                End If
            End If
            If cached Then
                Me._Stock = ddx.LoadCached(Of Stmaster)(Me._stockno)
            Else
                Me._Stock = ddx.Load(Of Stmaster)(Me._stockno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links an Stmaster instance directly, setting stockno to Convert.ToInt32 of its __primarykey.
    ''' </summary>
    Public Sub setStock(ByVal ob As Stmaster)
        Dim hasChanged As Boolean
        If isloadedStock() Then
            If Me.Stock IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        Me._Stock = ob
        If ob Is Nothing Then
            Me._stockno = Nothing
        Else
            ' With stockno 15 and ob keyed 15, hasChanged ends False even if ob is a new instance.
            ' With ob keyed 16, stockno becomes 16 and a notification fires.
            If Me._stockno IsNot Nothing AndAlso Me._stockno = DirectCast(ob, DD.Stock.Stmaster).__primarykey Then
                hasChanged = False
            Else
                Me._stockno = System.Convert.ToInt32(DirectCast(ob, DD.Stock.Stmaster).__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged = True Then
            Me.PropertyHasChanged("stockno")
        End If
    End Sub

    ''' <summary>
    ''' Although the column comment says nullable, the value is held as a plain Decimal, so a DBNull
    ''' from either loader becomes 0.
    ''' </summary>
    Private _unitprice_exc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property unitprice_exc() As Decimal 'nullable: True
        Get
            Return _unitprice_exc
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' Clamped to the (12, 2) bounds unless the context is loading.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("unitprice_exc", Value)
            If _unitprice_exc <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _unitprice_exc = Value
                Me.PropertyHasChanged("unitprice_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' unitprice_inc uses the same plain-Decimal storage, so DBNull loads as 0.
    ''' </summary>
    Private _unitprice_inc As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property unitprice_inc() As Decimal 'nullable: True
        Get
            Return _unitprice_inc
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' Same upper-then-lower clamp as unitprice_exc; the two prices are not tied to each
            ' other here.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("unitprice_inc", Value)
            If _unitprice_inc <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _unitprice_inc = Value
                Me.PropertyHasChanged("unitprice_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' vatamount is stored as given; no setter in this class derives it from the VAT type or the
    ''' line totals.
    ''' </summary>
    Private _vatamount As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property vatamount() As Decimal 'nullable: True
        Get
            Return _vatamount
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' Same clamp as the other (12, 2) columns.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If Me._ddx IsNot Nothing AndAlso Me._ddx._loading = True Then
                Else
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("vatamount", Value)
            If _vatamount <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _vatamount = Value
                Me.PropertyHasChanged("vatamount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into C_Vattable. In both dictionaries and in the reader this column goes by
    ''' "vattype".
    ''' </summary>
    Private _vattypeno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property vattypeno() As Nullable(Of Integer)
        'FKNAME: quotedetail_ibfk_1
        Get
            Return _vattypeno
        End Get
        Set(Value As Nullable(Of Integer))
            ' A 0 means no VAT type and is stored as Nothing.
            If Value = 0 Then
                Value = Nothing
            End If
            Dim hasChanged As Boolean = False
            Value = PropertyModify("vattypeno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_vattypeno) Then
                    hasChanged = True
                End If
            Else
                If _vattypeno.HasValue Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                ' Checked against C_Vattable; the exception message names C_VATTABLE and this
                ' class.
                If Me._ddx IsNot Nothing AndAlso Value.HasValue AndAlso Me._ddx._loading = False And __checkForeignExists = True Then
                    If Not Me._ddx.Exists(Of C_Vattable)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Quotedetail]", Value))
                    End If
                End If
                ' The cached C_Vattable is dropped, so the new key is resolved on the next Vattype
                ' access.
                _Vattype = Nothing
                _vattypeno = Value
                Me.PropertyHasChanged("vattypeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Related VAT row, kept out of serialization. It is loaded lazily, or an exception is thrown
    ''' when __AutoLoad is off.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Vattype As C_Vattable
        Get
            If _vattypeno Is Nothing Then Return Nothing
            If _Vattype Is Nothing Then
                If Me.__AutoLoad Then
                    loadVattype()
                Else
                    Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
                End If
            End If
            Return _Vattype
        End Get
    End Property
    Public ReadOnly Property vattypeno_NiceID As String
        Get
            If vattypeno Is Nothing Then Return Nothing
            Return vattypeno.ToString
        End Get
    End Property
    Private _Vattype As C_Vattable = Nothing
    Public Function isloadedVattype() As Boolean
        If Me._Vattype Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadVattype()
        _Vattype = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadQuote, fetching a C_Vattable.
    ''' </summary>
    Public Sub loadVattype(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
            Else
                Throw New Exception("_ddx DataContext not set - loadVattype")
            End If
            Return
        End If
        If Me._vattypeno Is Nothing Then
            Me._Vattype = Nothing
        Else
            ' A cache whose key no longer matches vattypeno is refetched even without reload.
            If Me._Vattype IsNot Nothing AndAlso Not reload Then
                If Me._Vattype IsNot Nothing AndAlso DirectCast(Me._Vattype, DD.Common.C_Vattable).__primarykey <> Me._vattypeno Then
                Else
                    Return
                End If
            End If
            If cached Then
                Me._Vattype = ddx.LoadCached(Of C_Vattable)(Me._vattypeno)
            Else
                Me._Vattype = ddx.Load(Of C_Vattable)(Me._vattypeno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the C_Vattable and its key together. The notification under "vattypeno" follows the
    ''' same identity-then-key rules as setQuote.
    ''' </summary>
    Public Sub setVattype(ByVal ob As C_Vattable)
        Dim hasChanged As Boolean
        If isloadedVattype() Then
            If Me.Vattype IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        Me._Vattype = ob
        If ob Is Nothing Then
            Me._vattypeno = Nothing
        Else
            If Me._vattypeno IsNot Nothing AndAlso Me._vattypeno = DirectCast(ob, DD.Common.C_Vattable).__primarykey Then
                hasChanged = False
            Else
                Me._vattypeno = System.Convert.ToInt32(DirectCast(ob, DD.Common.C_Vattable).__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged = True Then
            Me.PropertyHasChanged("vattypeno")
        End If
    End Sub

    ''' <summary>
    ''' is_won flag; the stored value is whatever PropertyModify returns.
    ''' </summary>
    Private _is_won As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property is_won() As Boolean
       'COLNAME: is_won
        Get
            Return _is_won
        End Get
        Set(Value As Boolean)
            Dim hasChanged As Boolean = False
            Value = PropertyModify("is_won", Value)
            If _is_won <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _is_won = Value
                Me.PropertyHasChanged("is_won")
            End If
        End Set
    End Property

    ''' <summary>
    ''' is_grouper flag; nothing in this class ties it to group_heading.
    ''' </summary>
    Private _is_grouper As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property is_grouper() As Boolean
       'COLNAME: is_grouper
        Get
            Return _is_grouper
        End Get
        Set(Value As Boolean)
            Dim hasChanged As Boolean = False
            Value = PropertyModify("is_grouper", Value)
            If _is_grouper <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _is_grouper = Value
                Me.PropertyHasChanged("is_grouper")
            End If
        End Set
    End Property

    ''' <summary>
    ''' group_heading backing field, capped at 255 characters like description.
    ''' </summary>
    Private _group_heading As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property group_heading() As String
       'COLNAME: group_heading
       'SIZE: 255
        Get
            Return _group_heading
        End Get
        Set(Value As String)
            Dim hasChanged As Boolean = False
            ' A 256-character heading is stored as 255 characters, and the truncation forces a
            ' notification.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                hasChanged = True
            End If
            Value = PropertyModify("group_heading", Value)
            If Value Is Nothing Then
                If _group_heading IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_group_heading) Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                _group_heading = Value
                Me.PropertyHasChanged("group_heading")
            End If
        End Set
    End Property

    ''' <summary>
    ''' description_long has no length cap in the setter, so input of any length reaches
    ''' PropertyModify and is stored.
    ''' </summary>
    Private _description_long As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description_long() As String
       'COLNAME: description_long
        Get
            Return _description_long
        End Get
        Set(Value As String)
            Dim hasChanged As Boolean = False
            Value = PropertyModify("description_long", Value)
            If Value Is Nothing Then
                If _description_long IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_description_long) Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                _description_long = Value
                Me.PropertyHasChanged("description_long")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into Stock_Warehouse.
    ''' </summary>
    Private _sending_warehouseno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property sending_warehouseno() As Nullable(Of Integer)
        'FKNAME: FK_QUOTEDETAIL_STOCK_WAREHOUSE_SEND
        Get
            Return _sending_warehouseno
        End Get
        Set(Value As Nullable(Of Integer))
            ' A 0 is stored as Nothing.
            If Value = 0 Then
                Value = Nothing
            End If
            Dim hasChanged As Boolean = False
            Value = PropertyModify("sending_warehouseno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_sending_warehouseno) Then
                    hasChanged = True
                End If
            Else
                If _sending_warehouseno.HasValue Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                ' Checked against Stock_Warehouse under the same four conditions as the other
                ' keys.
                If Me._ddx IsNot Nothing AndAlso Value.HasValue AndAlso Me._ddx._loading = False And __checkForeignExists = True Then
                    If Not Me._ddx.Exists(Of Stock_Warehouse)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Quotedetail]", Value))
                    End If
                End If
                ' The cached warehouse is cleared first, so Sending_Warehouse resolves the new key
                ' on its next access.
                _Sending_Warehouse = Nothing
                _sending_warehouseno = Value
                Me.PropertyHasChanged("sending_warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Related Stock_Warehouse, excluded from serialization, and loaded on demand or thrown on when
    ''' __AutoLoad is off.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Sending_Warehouse As Stock_Warehouse
        Get
            If _sending_warehouseno Is Nothing Then Return Nothing
            If _Sending_Warehouse Is Nothing Then
                If Me.__AutoLoad Then
                    loadSending_Warehouse()
                Else
                    Throw New Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Sending_Warehouse
        End Get
    End Property
    Public ReadOnly Property sending_warehouseno_NiceID As String
        Get
            If sending_warehouseno Is Nothing Then Return Nothing
            Return sending_warehouseno.ToString
        End Get
    End Property
    Private _Sending_Warehouse As Stock_Warehouse = Nothing
    ''' <summary>
    ''' Cache presence only; it does not compare the cached warehouse with sending_warehouseno.
    ''' </summary>
    Public Function isloadedSending_Warehouse() As Boolean
        If Me._Sending_Warehouse Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSending_Warehouse()
        _Sending_Warehouse = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadQuote, fetching a Stock_Warehouse.
    ''' </summary>
    Public Sub loadSending_Warehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
            Else
                Throw New Exception("_ddx DataContext not set - loadSending_Warehouse")
            End If
            Return
        End If
        If Me._sending_warehouseno Is Nothing Then
            Me._Sending_Warehouse = Nothing
        Else
            ' A cached warehouse with a different key is refetched; a matching one is kept unless
            ' reload is set.
            If Me._Sending_Warehouse IsNot Nothing AndAlso Not reload Then
                If Me._Sending_Warehouse IsNot Nothing AndAlso DirectCast(Me._Sending_Warehouse, DD.Stock.Stock_Warehouse).__primarykey <> Me._sending_warehouseno Then
                Else
                    Return
                End If
            End If
            If cached Then
                Me._Sending_Warehouse = ddx.LoadCached(Of Stock_Warehouse)(Me._sending_warehouseno)
            Else
                Me._Sending_Warehouse = ddx.Load(Of Stock_Warehouse)(Me._sending_warehouseno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a Stock_Warehouse directly and notifies under "sending_warehouseno" when the key
    ''' changes, or, for Nothing, when the identity check says so.
    ''' </summary>
    Public Sub setSending_Warehouse(ByVal ob As Stock_Warehouse)
        Dim hasChanged As Boolean
        If isloadedSending_Warehouse() Then
            If Me.Sending_Warehouse IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        Me._Sending_Warehouse = ob
        If ob Is Nothing Then
            Me._sending_warehouseno = Nothing
        Else
            If Me._sending_warehouseno IsNot Nothing AndAlso Me._sending_warehouseno = DirectCast(ob, DD.Stock.Stock_Warehouse).__primarykey Then
                hasChanged = False
            Else
                Me._sending_warehouseno = System.Convert.ToInt32(DirectCast(ob, DD.Stock.Stock_Warehouse).__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged = True Then
            Me.PropertyHasChanged("sending_warehouseno")
        End If
    End Sub

    ''' <summary>
    ''' is_return flag; DBNull from either loader becomes False.
    ''' </summary>
    Private _is_return As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property is_return() As Boolean
       'COLNAME: is_return
        Get
            Return _is_return
        End Get
        Set(Value As Boolean)
            Dim hasChanged As Boolean = False
            Value = PropertyModify("is_return", Value)
            If _is_return <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _is_return = Value
                Me.PropertyHasChanged("is_return")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into Inv_Rule_Action.
    ''' </summary>
    Private _inv_rule_actionno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property inv_rule_actionno() As Nullable(Of Integer)
        'FKNAME: FK_QUOTEDETAIL_INV_RULE_ACTION
        Get
            Return _inv_rule_actionno
        End Get
        Set(Value As Nullable(Of Integer))
            ' A 0 is stored as Nothing.
            If Value = 0 Then
                Value = Nothing
            End If
            Dim hasChanged As Boolean = False
            Value = PropertyModify("inv_rule_actionno", Value)
            If Not Value Is Nothing Then
                If Not Value.Equals(_inv_rule_actionno) Then
                    hasChanged = True
                End If
            Else
                If _inv_rule_actionno.HasValue Then
                    hasChanged = True
                End If
            End If
            If hasChanged = True Then
                ' Checked against Inv_Rule_Action before any field changes; a failed check keeps
                ' the previous key and cache.
                If Me._ddx IsNot Nothing AndAlso Value.HasValue AndAlso Me._ddx._loading = False And __checkForeignExists = True Then
                    If Not Me._ddx.Exists(Of Inv_Rule_Action)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("INV_RULE_ACTION #{0} Does Not Exist In Database [Quotedetail]", Value))
                    End If
                End If
                ' The cached rule action is cleared so it cannot outlive its key.
                _Inv_Rule_Action = Nothing
                _inv_rule_actionno = Value
                Me.PropertyHasChanged("inv_rule_actionno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Related Inv_Rule_Action, serialized by key only, and loaded lazily under __AutoLoad or
    ''' thrown on otherwise.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Inv_Rule_Action As Inv_Rule_Action
        Get
            If _inv_rule_actionno Is Nothing Then Return Nothing
            If _Inv_Rule_Action Is Nothing Then
                If Me.__AutoLoad Then
                    loadInv_Rule_Action()
                Else
                    Throw New Exception("Attempted to access Inv_Rule_Action before calling loadInv_Rule_Action [INV_RULE_ACTION]")
                End If
            End If
            Return _Inv_Rule_Action
        End Get
    End Property
    Public ReadOnly Property inv_rule_actionno_NiceID As String
        Get
            If inv_rule_actionno Is Nothing Then Return Nothing
            Return inv_rule_actionno.ToString
        End Get
    End Property
    Private _Inv_Rule_Action As Inv_Rule_Action = Nothing
    Public Function isloadedInv_Rule_Action() As Boolean
        If Me._Inv_Rule_Action Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadInv_Rule_Action()
        _Inv_Rule_Action = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadQuote, fetching an Inv_Rule_Action.
    ''' </summary>
    Public Sub loadInv_Rule_Action(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
            Else
                Throw New Exception("_ddx DataContext not set - loadInv_Rule_Action")
            End If
            Return
        End If
        If Me._inv_rule_actionno Is Nothing Then
            Me._Inv_Rule_Action = Nothing
        Else
            ' A key mismatch with the cached object forces a fetch even when reload is False.
            If Me._Inv_Rule_Action IsNot Nothing AndAlso Not reload Then
                If Me._Inv_Rule_Action IsNot Nothing AndAlso DirectCast(Me._Inv_Rule_Action, DD.Invoice.Inv_Rule_Action).__primarykey <> Me._inv_rule_actionno Then
                Else
                    Return
                End If
            End If
            If cached Then
                Me._Inv_Rule_Action = ddx.LoadCached(Of Inv_Rule_Action)(Me._inv_rule_actionno)
            Else
                Me._Inv_Rule_Action = ddx.Load(Of Inv_Rule_Action)(Me._inv_rule_actionno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links an Inv_Rule_Action directly, bypassing the inv_rule_actionno setter's PropertyModify
    ''' and existence check.
    ''' </summary>
    Public Sub setInv_Rule_Action(ByVal ob As Inv_Rule_Action)
        Dim hasChanged As Boolean
        If isloadedInv_Rule_Action() Then
            If Me.Inv_Rule_Action IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        Me._Inv_Rule_Action = ob
        If ob Is Nothing Then
            Me._inv_rule_actionno = Nothing
        Else
            ' Same key kept means no notification; a new key is converted with Convert.ToInt32 and
            ' notified.
            If Me._inv_rule_actionno IsNot Nothing AndAlso Me._inv_rule_actionno = DirectCast(ob, DD.Invoice.Inv_Rule_Action).__primarykey Then
                hasChanged = False
            Else
                Me._inv_rule_actionno = System.Convert.ToInt32(DirectCast(ob, DD.Invoice.Inv_Rule_Action).__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged = True Then
            Me.PropertyHasChanged("inv_rule_actionno")
        End If
    End Sub

    ''' <summary>
    ''' is_tradein flag; DBNull from either loader becomes False.
    ''' </summary>
    Private _is_tradein As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property is_tradein() As Boolean
       'COLNAME: is_tradein
        Get
            Return _is_tradein
        End Get
        Set(Value As Boolean)
            Dim hasChanged As Boolean = False
            Value = PropertyModify("is_tradein", Value)
            If _is_tradein <> Value Then
                hasChanged = True
            End If
            If hasChanged = True Then
                _is_tradein = Value
                Me.PropertyHasChanged("is_tradein")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh name-to-type map on every call for use by SanitizeDictionary. The stock unit
    ''' and VAT type links appear under "stock_unit" and "vattype", the names the loaders read.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim p As New Dictionary(Of String, Type)(25)
        p("quotedetailno") = GetType(Integer)
        p("costprice") = GetType(Decimal)
        p("description") = GetType(String)
        p("discount_perc") = GetType(Decimal)
        p("linetotal_exc") = GetType(Decimal)
        p("linetotal_inc") = GetType(Decimal)
        p("lookupcode") = GetType(String)
        p("note") = GetType(String)
        p("orderer") = GetType(Integer)
        p("quantity") = GetType(Decimal)
        p("quoteno") = GetType(Nullable(Of Integer))
        ' Each foreign key is listed twice, once under its data key and once under the
        ' related-property name, both typed Nullable(Of Integer). The default comparer is
        ' case-sensitive, so "stock_unit" and "Stock_Unit" are separate entries.
        p("Quote") = GetType(Nullable(Of Integer))
        p("stock_unit") = GetType(Nullable(Of Integer))
        p("Stock_Unit") = GetType(Nullable(Of Integer))
        p("stockno") = GetType(Nullable(Of Integer))
        p("Stock") = GetType(Nullable(Of Integer))
        p("unitprice_exc") = GetType(Decimal)
        p("unitprice_inc") = GetType(Decimal)
        p("vatamount") = GetType(Decimal)
        p("vattype") = GetType(Nullable(Of Integer))
        p("Vattype") = GetType(Nullable(Of Integer))
        p("is_won") = GetType(Boolean)
        p("is_grouper") = GetType(Boolean)
        p("group_heading") = GetType(String)
        p("description_long") = GetType(String)
        p("sending_warehouseno") = GetType(Nullable(Of Integer))
        p("Sending_Warehouse") = GetType(Nullable(Of Integer))
        p("is_return") = GetType(Boolean)
        p("inv_rule_actionno") = GetType(Nullable(Of Integer))
        p("Inv_Rule_Action") = GetType(Nullable(Of Integer))
        p("is_tradein") = GetType(Boolean)
        Return p
    End Function
    ''' <summary>
    ''' Passes this class's field map and the caller's dict to DDbase.SanitizeDictionary and returns
    ''' its result.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes backing fields straight from dict, so there is no clamping, truncation,
    ''' zero-to-Nothing folding, existence check or PropertyHasChanged. Cached related objects are
    ''' left as they were. Keys absent from dict leave their fields unchanged, so a partial
    ''' dictionary updates only the fields it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize True, dict is replaced by the sanitized copy before any field is read.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        ' DBNull maps to 0 for numbers, Nothing for strings and keys, and False for flags. Any
        ' other value goes through CType, which throws if the value cannot be converted.
        If dict.TryGetValue("quotedetailno", val) Then
            If val Is System.DBNull.Value Then
                _quotedetailno = 0
            Else
                _quotedetailno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("costprice", val) Then
            If val Is System.DBNull.Value Then
                _costprice = 0
            Else
                _costprice = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("description", val) Then
            If val Is System.DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(val, String)
            End If
        End If
        If dict.TryGetValue("discount_perc", val) Then
            If val Is System.DBNull.Value Then
                _discount_perc = 0
            Else
                _discount_perc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("linetotal_exc", val) Then
            If val Is System.DBNull.Value Then
                _linetotal_exc = 0
            Else
                _linetotal_exc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("linetotal_inc", val) Then
            If val Is System.DBNull.Value Then
                _linetotal_inc = 0
            Else
                _linetotal_inc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("lookupcode", val) Then
            If val Is System.DBNull.Value Then
                _lookupcode = Nothing
            Else
                _lookupcode = CType(val, String)
            End If
        End If
        If dict.TryGetValue("note", val) Then
            If val Is System.DBNull.Value Then
                _note = Nothing
            Else
                _note = CType(val, String)
            End If
        End If
        If dict.TryGetValue("orderer", val) Then
            If val Is System.DBNull.Value Then
                _orderer = 0
            Else
                _orderer = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("quantity", val) Then
            If val Is System.DBNull.Value Then
                _quantity = 0
            Else
                _quantity = CType(val, Decimal)
            End If
        End If
        ' Foreign keys are assigned from the Object through VB's implicit conversion to
        ' Nullable(Of Integer). A 0 is stored as 0 here rather than folded into Nothing as the
        ' setter would.
        If dict.TryGetValue("quoteno", val) Then
            If val Is System.DBNull.Value Then
                _quoteno = Nothing
            Else
                Me._quoteno = val
            End If
        End If
        ' The stock unit key is read from "stock_unit", the same name _ToDictionary writes.
        If dict.TryGetValue("stock_unit", val) Then
            If val Is System.DBNull.Value Then
                _stock_unitno = Nothing
            Else
                Me._stock_unitno = val
            End If
        End If
        If dict.TryGetValue("stockno", val) Then
            If val Is System.DBNull.Value Then
                _stockno = Nothing
            Else
                Me._stockno = val
            End If
        End If
        If dict.TryGetValue("unitprice_exc", val) Then
            If val Is System.DBNull.Value Then
                _unitprice_exc = 0
            Else
                _unitprice_exc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("unitprice_inc", val) Then
            If val Is System.DBNull.Value Then
                _unitprice_inc = 0
            Else
                _unitprice_inc = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("vatamount", val) Then
            If val Is System.DBNull.Value Then
                _vatamount = 0
            Else
                _vatamount = CType(val, Decimal)
            End If
        End If
        ' The VAT type key is read from "vattype", matching _ToDictionary and _FromSQLReader.
        If dict.TryGetValue("vattype", val) Then
            If val Is System.DBNull.Value Then
                _vattypeno = Nothing
            Else
                Me._vattypeno = val
            End If
        End If
        ' Assigning 0 to a Boolean yields False, so a DBNull flag loads as False.
        If dict.TryGetValue("is_won", val) Then
            If val Is System.DBNull.Value Then
                _is_won = 0
            Else
                _is_won = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("is_grouper", val) Then
            If val Is System.DBNull.Value Then
                _is_grouper = 0
            Else
                _is_grouper = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("group_heading", val) Then
            If val Is System.DBNull.Value Then
                _group_heading = Nothing
            Else
                _group_heading = CType(val, String)
            End If
        End If
        If dict.TryGetValue("description_long", val) Then
            If val Is System.DBNull.Value Then
                _description_long = Nothing
            Else
                _description_long = CType(val, String)
            End If
        End If
        If dict.TryGetValue("sending_warehouseno", val) Then
            If val Is System.DBNull.Value Then
                _sending_warehouseno = Nothing
            Else
                Me._sending_warehouseno = val
            End If
        End If
        If dict.TryGetValue("is_return", val) Then
            If val Is System.DBNull.Value Then
                _is_return = 0
            Else
                _is_return = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("inv_rule_actionno", val) Then
            If val Is System.DBNull.Value Then
                _inv_rule_actionno = Nothing
            Else
                Me._inv_rule_actionno = val
            End If
        End If
        If dict.TryGetValue("is_tradein", val) Then
            If val Is System.DBNull.Value Then
                _is_tradein = 0
            Else
                _is_tradein = CType(val, Boolean)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies every backing field into a new dictionary under the keys _FromDictionary reads, so
    ''' the two round-trip. Null strings and empty keys come out as Nothing rather than DBNull, and
    ''' related objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim p As New Dictionary(Of String, Object)(25)
        p("quotedetailno") = _quotedetailno
        p("costprice") = _costprice
        p("description") = _description
        p("discount_perc") = _discount_perc
        p("linetotal_exc") = _linetotal_exc
        p("linetotal_inc") = _linetotal_inc
        p("lookupcode") = _lookupcode
        p("note") = _note
        p("orderer") = _orderer
        p("quantity") = _quantity
        ' An empty Nullable(Of Integer) boxes to Nothing and a filled one boxes to an Integer.
        p("quoteno") = _quoteno
        p("stock_unit") = _stock_unitno
        p("stockno") = _stockno
        p("unitprice_exc") = _unitprice_exc
        p("unitprice_inc") = _unitprice_inc
        p("vatamount") = _vatamount
        p("vattype") = _vattypeno
        p("is_won") = _is_won
        p("is_grouper") = _is_grouper
        p("group_heading") = _group_heading
        p("description_long") = _description_long
        p("sending_warehouseno") = _sending_warehouseno
        p("is_return") = _is_return
        p("inv_rule_actionno") = _inv_rule_actionno
        p("is_tradein") = _is_tradein
        Return p
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column missing from colidx leaves its field
    ''' unchanged, so a narrow query fills only the columns it selected. Fields are written
    ''' directly, bypassing setters, notifications and existence checks.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' Each column uses the typed getter that matches its field: GetInt32 for integers and
        ' keys, and GetDecimal, GetString or GetBoolean for the rest.
        If colidx.TryGetValue("quotedetailno", i) Then
            If reader.IsDBNull(i) Then
                _quotedetailno = 0
            Else
                _quotedetailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("costprice", i) Then
            If reader.IsDBNull(i) Then
                _costprice = 0
            Else
                ' Decimals are capped from above with Math.Min against the bound the setter uses,
                ' so a stored costprice above Main.MaxValuePrecisionScale(12, 2) reads back as
                ' that bound. There is no lower cap here.
                _costprice = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                ' Strings are taken as read, with no 255-character cut.
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("discount_perc", i) Then
            If reader.IsDBNull(i) Then
                _discount_perc = 0
            Else
                _discount_perc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("linetotal_exc", i) Then
            If reader.IsDBNull(i) Then
                _linetotal_exc = 0
            Else
                _linetotal_exc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("linetotal_inc", i) Then
            If reader.IsDBNull(i) Then
                _linetotal_inc = 0
            Else
                _linetotal_inc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("lookupcode", i) Then
            If reader.IsDBNull(i) Then
                _lookupcode = Nothing
            Else
                _lookupcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("note", i) Then
            If reader.IsDBNull(i) Then
                _note = Nothing
            Else
                _note = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("orderer", i) Then
            If reader.IsDBNull(i) Then
                _orderer = 0
            Else
                _orderer = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("quantity", i) Then
            If reader.IsDBNull(i) Then
                _quantity = 0
            Else
                ' quantity is capped against the (18, 6) upper bound rather than (12, 2).
                _quantity = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(18, 6))
            End If
        End If
        ' Foreign keys are read as Int32, with DBNull as Nothing. A stored 0 stays 0, because the
        ' setter's 0-to-Nothing rule is not applied on this path.
        If colidx.TryGetValue("quoteno", i) Then
            If reader.IsDBNull(i) Then
                _quoteno = Nothing
            Else
                _quoteno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("stock_unit", i) Then
            If reader.IsDBNull(i) Then
                _stock_unitno = Nothing
            Else
                _stock_unitno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("unitprice_exc", i) Then
            If reader.IsDBNull(i) Then
                _unitprice_exc = 0
            Else
                _unitprice_exc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("unitprice_inc", i) Then
            If reader.IsDBNull(i) Then
                _unitprice_inc = 0
            Else
                _unitprice_inc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("vatamount", i) Then
            If reader.IsDBNull(i) Then
                _vatamount = 0
            Else
                _vatamount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        ' The VAT type key is read from the "vattype" column, the same name both dictionary
        ' methods use.
        If colidx.TryGetValue("vattype", i) Then
            If reader.IsDBNull(i) Then
                _vattypeno = Nothing
            Else
                _vattypeno = reader.GetInt32(i)
            End If
        End If
        ' A DBNull flag becomes False through the assignment of 0.
        If colidx.TryGetValue("is_won", i) Then
            If reader.IsDBNull(i) Then
                _is_won = 0
            Else
                _is_won = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_grouper", i) Then
            If reader.IsDBNull(i) Then
                _is_grouper = 0
            Else
                _is_grouper = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("group_heading", i) Then
            If reader.IsDBNull(i) Then
                _group_heading = Nothing
            Else
                _group_heading = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("description_long", i) Then
            If reader.IsDBNull(i) Then
                _description_long = Nothing
            Else
                _description_long = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("sending_warehouseno", i) Then
            If reader.IsDBNull(i) Then
                _sending_warehouseno = Nothing
            Else
                _sending_warehouseno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_return", i) Then
            If reader.IsDBNull(i) Then
                _is_return = 0
            Else
                _is_return = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("inv_rule_actionno", i) Then
            If reader.IsDBNull(i) Then
                _inv_rule_actionno = Nothing
            Else
                _inv_rule_actionno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_tradein", i) Then
            If reader.IsDBNull(i) Then
                _is_tradein = 0
            Else
                _is_tradein = reader.GetBoolean(i)
            End If
        End If
    End Sub
End Class
End Namespace
