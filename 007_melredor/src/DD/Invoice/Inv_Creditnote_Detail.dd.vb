' Holds one credit note detail row from table INV_CREDITNOTE_DETAIL, keyed by creditnotedetailno.
' Each column has a backing field and a property setter that clamps decimals, truncates strings,
' passes the value through PropertyModify and calls PropertyHasChanged only when the stored value
' really changes. Each nullable integer key column is paired with a related object that loads on
' demand; its load, unload, isloaded and set methods keep that cached object and the key in step
' through the _ddx context. Rows are filled by _FromSQLReader or _FromDictionary and written out
' by _ToDictionary, which bypass the setters and share one set of column names.
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Imports melredor.Common
Imports melredor.Stock

Namespace DD.Invoice
''' <summary>
''' Both Serializable and DataContract apply. With DataContract, only DataMember members are
''' serialized, so the column properties travel while the key metadata and related-object
''' properties, tagged IgnoreDataMember, do not.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Inv_Creditnote_Detail
    Inherits DDbase
    ''' <summary>
    ''' Fixed table name reported through the overridable __table. It is not serialized because it
    ''' never varies per row.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "INV_CREDITNOTE_DETAIL"
        End Get
    End Property
    ''' <summary>
    ''' Exposes the key as Object. The setter assigns through the creditnotedetailno property rather
    ''' than the field, so the value is converted to Integer and still goes through PropertyModify
    ''' and change notification.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return creditnotedetailno
        End Get
        Set(value As Object)
            creditnotedetailno = value
        End Set
    End Property

    ''' <summary>
    ''' Must stay equal to the "creditnotedetailno" key used by _FromDictionary, _ToDictionary and
    ''' _FromSQLReader, because all of them address the key column by this name.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "creditnotedetailno"
        End Get
    End Property

    ''' <summary>
    ''' Text form of the key. A new row with key 0 yields "0", not Nothing, unlike the NiceID
    ''' properties of the nullable key columns below.
    ''' </summary>
    Public ReadOnly Property creditnotedetailno_NiceID As String
        Get
            Return creditnotedetailno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Key column, serialized through DataMember. No bounds or zero check applies here, unlike the
    ''' nullable key setters.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property creditnotedetailno As Integer
        Get
            Return _creditnotedetailno
        End Get
        Set(value As Integer)
            Dim datachange As Boolean = False
            
            ' The result of PropertyModify, not the raw argument, is what gets compared and
            ' stored. Assigning 5 twice therefore raises at most one notification.
            value = PropertyModify("creditnotedetailno", value)
            If _creditnotedetailno <> value Then
                datachange = True
            End If
            If datachange Then
                _creditnotedetailno = value
                PropertyHasChanged("creditnotedetailno")
            End If
        End Set
    End Property
    Private _creditnotedetailno As Integer
    
    ''' <summary>
    ''' Cost price held to the bounds from Main.MaxValuePrecisionScale(12, 2) and
    ''' Main.MinValuePrecisionScale(12, 2). These bounds apply whenever no context is attached or
    ''' the attached context is not loading.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property costprice As Decimal
        Get
            Return _costprice
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            ' Upper clamp. With _ddx attached and _ddx._loading True, an oversize value is kept as
            ' given; otherwise it is replaced by the bound before anything else sees it.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' The lower clamp follows the same loading rule as the upper one, so the whole range
            ' check is skipped together while the context loads.
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' The clamps run before PropertyModify, so whatever PropertyModify returns is stored
            ' without another range check.
            value = PropertyModify("costprice", value)
            If _costprice <> value Then
                datachange = True
            End If
            If datachange Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If
        End Set
    End Property
    Private _costprice As Decimal
    
    ''' <summary>
    ''' Nullable link to an Inv_Creditnote row. The value 0 is treated as "no credit note".
    ''' </summary>
    <DataMember()> _
    Public Overridable Property creditnoteno As Nullable(Of Integer)
        Get
            Return _creditnoteno
        End Get
        Set(value As Nullable(Of Integer))
            ' If value is Nothing, value = 0 yields Nothing, which If treats as False. So only a
            ' real 0 is turned into Nothing; setting 0 when Nothing is stored gives no change and
            ' no notification.
            If value = 0 Then
                value = Nothing
            End If
            Dim datachange As Boolean = False
            value = PropertyModify("creditnoteno", value)
            If value Is Nothing Then
                If _creditnoteno IsNot Nothing Then
                    datachange = True
                End If
            Else
                ' Nullable Equals compares contents. Setting 7 over a stored 7 is no change, while
                ' setting 7 over Nothing is one.
                If Not value.Equals(_creditnoteno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                ' The existence check needs an attached context, a non-Nothing value, a context
                ' that is not loading, and __checkForeignExists True. The exception is thrown
                ' before any field is touched, so a rejected value leaves the key and the cached
                ' object unchanged.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Creditnote)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE #{0} Does Not Exist In Database [Inv_Creditnote_Detail]", value))
                ' Drops the cached related row so that the next Creditnote access fetches the row
                ' for the new key instead of returning the old one.
                _Creditnote = Nothing
                _creditnoteno = value
                PropertyHasChanged("creditnoteno")
            End If
        End Set
    End Property
    Private _creditnoteno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached related credit note. It is filled by loadCreditnote or setCreditnote and cleared
    ''' whenever the key changes through the property.
    ''' </summary>
    Private _Creditnote As melredor.Invoice.Inv_Creditnote = Nothing
    ''' <summary>
    ''' Related credit note, excluded from both data-contract and JSON serialization. It returns
    ''' Nothing when no key is set. Otherwise it loads on first access when __AutoLoad is on, and
    ''' throws until the cache has been filled when it is off.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Creditnote As melredor.Invoice.Inv_Creditnote
        Get
            If _creditnoteno Is Nothing Then Return Nothing
            If _Creditnote Is Nothing Then 
            ' With __AutoLoad on but no _ddx, loadCreditnote returns without loading anything.
            ' This getter then returns Nothing even though creditnoteno holds a value.
            If __AutoLoad Then
                loadCreditnote()
            Else
                Throw New Exception("Attempted to access Creditnote before calling loadCreditnote [INV_CREDITNOTE]")
            End If
            End If
            Return _Creditnote
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty string, when no credit note is linked; otherwise it returns
    ''' the key as text.
    ''' </summary>
    Public ReadOnly Property creditnoteno_NiceID As String
        Get
            If creditnoteno Is Nothing Then Return Nothing
            Return creditnoteno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Only tells whether an object is cached. It does not check that the cached object matches the
    ''' current creditnoteno.
    ''' </summary>
    Public Function isloadedCreditnote() As Boolean
        If _Creditnote Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Clears only the cache and keeps creditnoteno. The next Creditnote access reloads the row or
    ''' throws, depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadCreditnote()
        _Creditnote = Nothing
    End Sub
    ''' <summary>
    ''' Fetches through _ddx when nothing is cached, when reload is True, or when the cached row's
    ''' key differs from _creditnoteno. The cached argument picks ctx.LoadCached over ctx.Load. A
    ''' missing context is an error unless __AutoLoad is on, in which case the call does nothing.
    ''' </summary>
    Public Sub loadCreditnote(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadCreditnote")
        End If
        ' A missing key also clears any cached object, so the cache never refers to a row the key
        ' no longer names.
        If _creditnoteno Is Nothing Then
            _Creditnote = Nothing
            Exit Sub
        End If
        ' For example, with _creditnoteno 12 and a cached row whose key is 9, the row is fetched
        ' again even though reload is False.
        If _Creditnote Is Nothing OrElse reload OrElse _Creditnote.__primarykey <> _creditnoteno Then
            If cached Then
                _Creditnote = ctx.LoadCached(Of melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            Else
                _Creditnote = ctx.Load(Of melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the cached object and the key together and writes _creditnoteno directly. The zero
    ''' check, PropertyModify and the existence check of the creditnoteno setter are therefore
    ''' skipped. A "creditnoteno" change is raised only when the outcome below says so.
    ''' </summary>
    Public Sub setCreditnote(ob As melredor.Invoice.Inv_Creditnote)
        Dim datachange As Boolean
        ' First estimate: when an object is already cached, a change means a different instance;
        ' when nothing is cached, a change is assumed.
        If isloadedCreditnote() Then
            If Creditnote IsNot ob Then
                datachange = True
            Else
                datachange = False
            End If
        Else
            datachange = True
        End If
        _Creditnote = ob
        ' Passing Nothing clears the key. Whether this is announced then rests only on the
        ' reference check above.
        If ob Is Nothing Then
            _creditnoteno = Nothing
        Else
            ' When an object is given, the key decides instead: another instance with the same key
            ' 12 raises nothing, while an object with key 15 always raises a change.
            If _creditnoteno IsNot Nothing AndAlso _creditnoteno = ob.__primarykey Then
                datachange = False
            Else
                ' Convert.ToInt32 turns the Object key of the related row into the Integer stored
                ' here.
                _creditnoteno = Convert.ToInt32(ob.__primarykey)
                datachange = True
            End If
        End If
        If datachange Then
            PropertyHasChanged("creditnoteno")
        End If
    End Sub
    ''' <summary>
    ''' Free text limited to 255 characters. Nothing becomes a valid stored value, distinct from an
    ''' empty string.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim datachange As Boolean = False
            ' A 300-character string keeps its first 255 characters and is flagged as a change at
            ' once. PropertyHasChanged therefore fires even when the cut text equals what was
            ' stored.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value =  value.Substring(0, 255)
                datachange = True
            End If
            ' Truncation happens before PropertyModify, so a longer string returned by
            ' PropertyModify is stored without being cut.
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    datachange = True
                End If
            Else
                ' String.Equals compares ordinally and is case-sensitive, so changing "Abc" to
                ' "abc" counts as a change.
                If Not value.Equals(_description) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String
    
    ''' <summary>
    ''' Line total stored with the same (12, 2) bounds as costprice, skipped while the context
    ''' loads.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property linetotal_exc As Decimal
        Get
            Return _linetotal_exc
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("linetotal_exc", value)
            ' Decimal comparison is numeric, so assigning 1.00 over a stored 1.0 does not raise a
            ' notification.
            If _linetotal_exc <> value Then
                datachange = True
            End If
            If datachange Then
                _linetotal_exc = value
                PropertyHasChanged("linetotal_exc")
            End If
        End Set
    End Property
    Private _linetotal_exc As Decimal
    
    ''' <summary>
    ''' Line total held to the (12, 2) bounds, under the same loading rule as the other amounts.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property linetotal_inc As Decimal
        Get
            Return _linetotal_inc
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            ' For example, with _ddx._loading True an oversize value is stored unchanged. After
            ' loading ends, the same assignment stores the bound instead.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("linetotal_inc", value)
            If _linetotal_inc <> value Then
                datachange = True
            End If
            If datachange Then
                _linetotal_inc = value
                PropertyHasChanged("linetotal_inc")
            End If
        End Set
    End Property
    Private _linetotal_inc As Decimal
    
    ''' <summary>
    ''' Code text limited to 50 characters, compared case-sensitively.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property lookupcode As String
        Get
            Return _lookupcode
        End Get
        Set(value As String)
            Dim datachange As Boolean = False
            ' A 60-character code keeps its first 50 characters and always raises a change
            ' notification.
            If value IsNot Nothing AndAlso value.Length > 50 Then
                value =  value.Substring(0, 50)
                datachange = True
            End If
            value = PropertyModify("lookupcode", value)
            If value Is Nothing Then
                If _lookupcode IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_lookupcode) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                _lookupcode = value
                PropertyHasChanged("lookupcode")
            End If
        End Set
    End Property
    Private _lookupcode As String
    
    ''' <summary>
    ''' Short text limited to 60 characters.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim datachange As Boolean = False
            ' Cut to 60 characters before PropertyModify runs; the cut alone marks the value as
            ' changed.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value =  value.Substring(0, 60)
                datachange = True
            End If
            value = PropertyModify("note", value)
            If value Is Nothing Then
                If _note IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_note) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property
    Private _note As String
    
    ''' <summary>
    ''' Plain Integer with no bounds. Here 0 is an ordinary stored value, unlike the nullable key
    ''' columns, where 0 means no link.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property orderer As Integer
        Get
            Return _orderer
        End Get
        Set(value As Integer)
            Dim datachange As Boolean = False
            
            value = PropertyModify("orderer", value)
            If _orderer <> value Then
                datachange = True
            End If
            If datachange Then
                _orderer = value
                PropertyHasChanged("orderer")
            End If
        End Set
    End Property
    Private _orderer As Integer
    
    ''' <summary>
    ''' Quantity uses the wider (18, 6) bounds rather than (12, 2), and _FromSQLReader caps it with
    ''' the same (18, 6) limit.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(18, 6)
                End If
            End If
            If value < Main.MinValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(18, 6)
                End If
            End If
            value = PropertyModify("quantity", value)
            If _quantity <> value Then
                datachange = True
            End If
            If datachange Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    Private _quantity As Decimal
    
    ''' <summary>
    ''' Nullable link whose existence is checked against Stock_Unit_Price. Its column key in the
    ''' dictionaries and in the reader is "stock_unit", not "stock_unitno".
    ''' </summary>
    <DataMember()> _
    Public Overridable Property stock_unitno As Nullable(Of Integer)
        Get
            Return _stock_unitno
        End Get
        Set(value As Nullable(Of Integer))
            ' As with creditnoteno, a 0 is stored as Nothing, while Nothing passes through
            ' untouched.
            If value = 0 Then
                value = Nothing
            End If
            Dim datachange As Boolean = False
            value = PropertyModify("stock_unitno", value)
            If value Is Nothing Then
                If _stock_unitno IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_stock_unitno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                ' Checks existence in Stock_Unit_Price. A failure throws before _Stock_Unit or
                ' _stock_unitno change.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Stock_Unit_Price)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Inv_Creditnote_Detail]", value))
                ' Clears the cached price row so the Stock_Unit getter fetches the row for the new
                ' key.
                _Stock_Unit = Nothing
                _stock_unitno = value
                PropertyHasChanged("stock_unitno")
            End If
        End Set
    End Property
    Private _stock_unitno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached Stock_Unit_Price row. It stays Nothing until loadStock_Unit or setStock_Unit fills
    ''' it.
    ''' </summary>
    Private _Stock_Unit As Stock_Unit_Price = Nothing
    ''' <summary>
    ''' Lazy related row, hidden from both serializers. It follows the same __AutoLoad rule as
    ''' Creditnote: load on demand when on, throw when off and not yet loaded.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Stock_Unit As Stock_Unit_Price
        Get
            If _stock_unitno Is Nothing Then Return Nothing
            If _Stock_Unit Is Nothing Then 
            If __AutoLoad Then
                loadStock_Unit()
            Else
                Throw New Exception("Attempted to access Stock_Unit before calling loadStock_Unit [STOCK_UNIT_PRICE]")
            End If
            End If
            Return _Stock_Unit
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing when no stock unit is linked.
    ''' </summary>
    Public ReadOnly Property stock_unitno_NiceID As String
        Get
            If stock_unitno Is Nothing Then Return Nothing
            Return stock_unitno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Presence test for the cache only; a stale object whose key differs from stock_unitno still
    ''' counts as loaded.
    ''' </summary>
    Public Function isloadedStock_Unit() As Boolean
        If _Stock_Unit Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Forgets the cached row but keeps the key, so a later access can fetch it again.
    ''' </summary>
    Public Sub unloadStock_Unit()
        _Stock_Unit = Nothing
    End Sub
    ''' <summary>
    ''' Same rules as loadCreditnote: fetch when not cached, when forced, or when the cached key
    ''' differs from _stock_unitno. LoadCached is used only when cached is True.
    ''' </summary>
    Public Sub loadStock_Unit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStock_Unit")
        End If
        ' No key means no related row, so any leftover cache is dropped.
        If _stock_unitno Is Nothing Then
            _Stock_Unit = Nothing
            Exit Sub
        End If
        If _Stock_Unit Is Nothing OrElse reload OrElse _Stock_Unit.__primarykey <> _stock_unitno Then
            If cached Then
                _Stock_Unit = ctx.LoadCached(Of Stock_Unit_Price)(_stock_unitno)
            Else
                _Stock_Unit = ctx.Load(Of Stock_Unit_Price)(_stock_unitno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a price row directly and writes _stock_unitno without the existence check or
    ''' PropertyModify. A "stock_unitno" change fires only when the key actually moves, or when
    ''' clearing after a different or missing cached object.
    ''' </summary>
    Public Sub setStock_Unit(ob As Stock_Unit_Price)
        Dim datachange As Boolean
        If isloadedStock_Unit() Then
            If Stock_Unit IsNot ob Then
                datachange = True
            Else
                datachange = False
            End If
        Else
            datachange = True
        End If
        _Stock_Unit = ob
        If ob Is Nothing Then
            _stock_unitno = Nothing
        Else
            ' An instance carrying the current key counts as no change, whatever the reference
            ' comparison said.
            If _stock_unitno IsNot Nothing AndAlso _stock_unitno = ob.__primarykey Then
                datachange = False
            Else
                _stock_unitno = Convert.ToInt32(ob.__primarykey)
                datachange = True
            End If
        End If
        If datachange Then
            PropertyHasChanged("stock_unitno")
        End If
    End Sub
    ''' <summary>
    ''' Nullable link checked against Stmaster. 0 becomes Nothing, and any change drops the cached
    ''' Stock.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property stockno As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim datachange As Boolean = False
            value = PropertyModify("stockno", value)
            If value Is Nothing Then
                If _stockno IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_stockno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                ' Existence check against Stmaster, made only outside loading and only when
                ' __checkForeignExists is on.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Inv_Creditnote_Detail]", value))
                ' Invalidates the cached stock row so it cannot outlive the key it was loaded for.
                _Stock = Nothing
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As Nullable(Of Integer)
    Private _Stock As Stmaster = Nothing
    ''' <summary>
    ''' Related Stmaster row, excluded from serialization. It loads on first access when __AutoLoad
    ''' is on and throws otherwise until it has been loaded or set.
    ''' </summary>
    <JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Stock As Stmaster
        Get
            ' Without a key there is nothing to load, so the getter returns Nothing even when
            ' __AutoLoad is off.
            If _stockno Is Nothing Then Return Nothing
            If _Stock Is Nothing Then 
            If __AutoLoad Then
                loadStock()
            Else
                Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
            End If
            End If
            Return _Stock
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing when the line has no stock item.
    ''' </summary>
    Public ReadOnly Property stockno_NiceID As String
        Get
            If stockno Is Nothing Then Return Nothing
            Return stockno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Reports whether _Stock is filled, regardless of whether it matches stockno.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the Stmaster row for _stockno when the cache is empty, stale or reload is True. The
    ''' cached flag chooses ctx.LoadCached over ctx.Load.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStock")
        End If
        If _stockno Is Nothing Then
            _Stock = Nothing
            Exit Sub
        End If
        If _Stock Is Nothing OrElse reload OrElse _Stock.__primarykey <> _stockno Then
            If cached Then
                _Stock = ctx.LoadCached(Of Stmaster)(_stockno)
            Else
                _Stock = ctx.Load(Of Stmaster)(_stockno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the stock row and its key in one step, bypassing the stockno setter checks. It
    ''' notifies "stockno" when the key changes.
    ''' </summary>
    Public Sub setStock(ob As Stmaster)
        Dim datachange As Boolean
        If isloadedStock() Then
            If Stock IsNot ob Then
                datachange = True
            Else
                datachange = False
            End If
        Else
            datachange = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
                datachange = False
            Else
                ' Takes the key from the row's __primarykey and converts it to Integer.
                _stockno = Convert.ToInt32(ob.__primarykey)
                datachange = True
            End If
        End If
        If datachange Then
            PropertyHasChanged("stockno")
        End If
    End Sub
    ''' <summary>
    ''' Unit price held to the (12, 2) bounds outside loading.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property unitprice_exc As Decimal
        Get
            Return _unitprice_exc
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' The comparison uses the value after both clamping and PropertyModify, so an
            ' out-of-range value that clamps to the stored bound raises nothing.
            value = PropertyModify("unitprice_exc", value)
            If _unitprice_exc <> value Then
                datachange = True
            End If
            If datachange Then
                _unitprice_exc = value
                PropertyHasChanged("unitprice_exc")
            End If
        End Set
    End Property
    Private _unitprice_exc As Decimal
    
    ''' <summary>
    ''' Unit price held to the same (12, 2) bounds and loading rule.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property unitprice_inc As Decimal
        Get
            Return _unitprice_inc
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' Only a numeric difference from the stored value triggers PropertyHasChanged.
            value = PropertyModify("unitprice_inc", value)
            If _unitprice_inc <> value Then
                datachange = True
            End If
            If datachange Then
                _unitprice_inc = value
                PropertyHasChanged("unitprice_inc")
            End If
        End Set
    End Property
    Private _unitprice_inc As Decimal
    
    ''' <summary>
    ''' Uses the narrower (11, 2) bounds, unlike the other amounts; _FromSQLReader caps it with (11,
    ''' 2) as well.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property vatamount As Decimal
        Get
            Return _vatamount
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            ' While the context is loading, an amount beyond the (11, 2) bound is kept as read.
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
            value = PropertyModify("vatamount", value)
            If _vatamount <> value Then
                datachange = True
            End If
            If datachange Then
                _vatamount = value
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property
    Private _vatamount As Decimal
    
    ''' <summary>
    ''' Nullable link checked against C_Vattable. Its dictionary and reader key is "vattype", not
    ''' "vattypeno".
    ''' </summary>
    <DataMember()> _
    Public Overridable Property vattypeno As Nullable(Of Integer)
        Get
            Return _vattypeno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim datachange As Boolean = False
            value = PropertyModify("vattypeno", value)
            If value Is Nothing Then
                If _vattypeno IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_vattypeno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                ' Throws DatabaseNotFoundException before any state changes if the C_Vattable row
                ' is missing and checking is enabled.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Vattable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Inv_Creditnote_Detail]", value))
                ' Clears the cached Vattype so that it reloads for the new key.
                _Vattype = Nothing
                _vattypeno = value
                PropertyHasChanged("vattypeno")
            End If
        End Set
    End Property
    Private _vattypeno As Nullable(Of Integer)
    Private _Vattype As C_Vattable = Nothing
    ''' <summary>
    ''' Related C_Vattable row, excluded from serialization. It returns Nothing without a key and
    ''' loads on demand only when __AutoLoad is on.
    ''' </summary>
    <JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Vattype As C_Vattable
        Get
            If _vattypeno Is Nothing Then Return Nothing
            If _Vattype Is Nothing Then 
            If __AutoLoad Then
                loadVattype()
            Else
                Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
            End If
            End If
            Return _Vattype
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing when no row is linked.
    ''' </summary>
    Public ReadOnly Property vattypeno_NiceID As String
        Get
            If vattypeno Is Nothing Then Return Nothing
            Return vattypeno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' True whenever a cached row exists, even if vattypeno has since been changed through
    ''' setVattype or the fields.
    ''' </summary>
    Public Function isloadedVattype() As Boolean
        If _Vattype Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadVattype()
        _Vattype = Nothing
    End Sub
    ''' <summary>
    ''' Loads the C_Vattable row for _vattypeno when the cache is empty, reload is set, or the
    ''' cached key is stale. A missing context is tolerated only with __AutoLoad.
    ''' </summary>
    Public Sub loadVattype(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadVattype")
        End If
        If _vattypeno Is Nothing Then
            _Vattype = Nothing
            Exit Sub
        End If
        If _Vattype Is Nothing OrElse reload OrElse _Vattype.__primarykey <> _vattypeno Then
            If cached Then
                _Vattype = ctx.LoadCached(Of C_Vattable)(_vattypeno)
            Else
                _Vattype = ctx.Load(Of C_Vattable)(_vattypeno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the VAT row and its key directly. It raises a "vattypeno" change when the key differs,
    ''' or when clearing after a different or missing cached object.
    ''' </summary>
    Public Sub setVattype(ob As C_Vattable)
        Dim datachange As Boolean
        If isloadedVattype() Then
            If Vattype IsNot ob Then
                datachange = True
            Else
                datachange = False
            End If
        Else
            datachange = True
        End If
        _Vattype = ob
        If ob Is Nothing Then
            _vattypeno = Nothing
        Else
            ' The same key on a different instance is not treated as a change.
            If _vattypeno IsNot Nothing AndAlso _vattypeno = ob.__primarykey Then
                datachange = False
            Else
                _vattypeno = Convert.ToInt32(ob.__primarykey)
                datachange = True
            End If
        End If
        If datachange Then
            PropertyHasChanged("vattypeno")
        End If
    End Sub
    ''' <summary>
    ''' Quantity with (12, 2) bounds, narrower than the (18, 6) used by quantity.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property invoice_qty As Decimal
        Get
            Return _invoice_qty
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("invoice_qty", value)
            If _invoice_qty <> value Then
                datachange = True
            End If
            If datachange Then
                _invoice_qty = value
                PropertyHasChanged("invoice_qty")
            End If
        End Set
    End Property
    Private _invoice_qty As Decimal
    
    ''' <summary>
    ''' Held to the (12, 2) bounds only. No narrower range is enforced here.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property discount_perc As Decimal
        Get
            Return _discount_perc
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            ' Above the bound, and outside loading, the value becomes the bound.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("discount_perc", value)
            If _discount_perc <> value Then
                datachange = True
            End If
            If datachange Then
                _discount_perc = value
                PropertyHasChanged("discount_perc")
            End If
        End Set
    End Property
    Private _discount_perc As Decimal
    
    ''' <summary>
    ''' Amount clamped to (12, 2) outside loading, then filtered through PropertyModify.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property line_discount_amt As Decimal
        Get
            Return _line_discount_amt
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("line_discount_amt", value)
            If _line_discount_amt <> value Then
                datachange = True
            End If
            If datachange Then
                _line_discount_amt = value
                PropertyHasChanged("line_discount_amt")
            End If
        End Set
    End Property
    Private _line_discount_amt As Decimal
    
    ''' <summary>
    ''' Amount with the same (12, 2) clamp; the change test is numeric.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property discount_on_total As Decimal
        Get
            Return _discount_on_total
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("discount_on_total", value)
            If _discount_on_total <> value Then
                datachange = True
            End If
            If datachange Then
                _discount_on_total = value
                PropertyHasChanged("discount_on_total")
            End If
        End Set
    End Property
    Private _discount_on_total As Decimal
    
    ''' <summary>
    ''' Stored with the (12, 2) clamp. The setter does not derive the value from the other totals.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property linetotal_exc_min_totaldisc As Decimal
        Get
            Return _linetotal_exc_min_totaldisc
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("linetotal_exc_min_totaldisc", value)
            If _linetotal_exc_min_totaldisc <> value Then
                datachange = True
            End If
            If datachange Then
                _linetotal_exc_min_totaldisc = value
                PropertyHasChanged("linetotal_exc_min_totaldisc")
            End If
        End Set
    End Property
    Private _linetotal_exc_min_totaldisc As Decimal
    
    ''' <summary>
    ''' Stored with the same (12, 2) clamp. This setter performs no rounding of its own.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property linetotal_exc_notrounded As Decimal
        Get
            Return _linetotal_exc_notrounded
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("linetotal_exc_notrounded", value)
            If _linetotal_exc_notrounded <> value Then
                datachange = True
            End If
            If datachange Then
                _linetotal_exc_notrounded = value
                PropertyHasChanged("linetotal_exc_notrounded")
            End If
        End Set
    End Property
    Private _linetotal_exc_notrounded As Decimal
    
    ''' <summary>
    ''' Nullable link checked against Stock_Warehouse. Unlike stock_unitno and vattypeno, its column
    ''' key matches the property name.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property receiving_warehouseno As Nullable(Of Integer)
        Get
            Return _receiving_warehouseno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim datachange As Boolean = False
            value = PropertyModify("receiving_warehouseno", value)
            If value Is Nothing Then
                If _receiving_warehouseno IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_receiving_warehouseno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                ' Missing warehouse rows are rejected here only when the context is attached, not
                ' loading and __checkForeignExists is on.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Stock_Warehouse)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Inv_Creditnote_Detail]", value))
                ' Drops the cached warehouse so the next access reflects the new key.
                _Receiving_Warehouse = Nothing
                _receiving_warehouseno = value
                PropertyHasChanged("receiving_warehouseno")
            End If
        End Set
    End Property
    Private _receiving_warehouseno As Nullable(Of Integer)
    Private _Receiving_Warehouse As Stock_Warehouse = Nothing
    ''' <summary>
    ''' Related Stock_Warehouse row, not serialized. It follows the same load-on-demand or throw
    ''' rule as the other related rows.
    ''' </summary>
    <IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Receiving_Warehouse As Stock_Warehouse
        Get
            If _receiving_warehouseno Is Nothing Then Return Nothing
            If _Receiving_Warehouse Is Nothing Then 
            If __AutoLoad Then
                loadReceiving_Warehouse()
            Else
                Throw New Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
            End If
            End If
            Return _Receiving_Warehouse
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing when no warehouse is linked.
    ''' </summary>
    Public ReadOnly Property receiving_warehouseno_NiceID As String
        Get
            If receiving_warehouseno Is Nothing Then Return Nothing
            Return receiving_warehouseno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Checks only that a warehouse object is cached.
    ''' </summary>
    Public Function isloadedReceiving_Warehouse() As Boolean
        If _Receiving_Warehouse Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadReceiving_Warehouse()
        _Receiving_Warehouse = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the warehouse for _receiving_warehouseno if the cache is empty, stale or reload is
    ''' requested. With cached True it goes through ctx.LoadCached.
    ''' </summary>
    Public Sub loadReceiving_Warehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadReceiving_Warehouse")
        End If
        If _receiving_warehouseno Is Nothing Then
            _Receiving_Warehouse = Nothing
            Exit Sub
        End If
        If _Receiving_Warehouse Is Nothing OrElse reload OrElse _Receiving_Warehouse.__primarykey <> _receiving_warehouseno Then
            If cached Then
                _Receiving_Warehouse = ctx.LoadCached(Of Stock_Warehouse)(_receiving_warehouseno)
            Else
                _Receiving_Warehouse = ctx.Load(Of Stock_Warehouse)(_receiving_warehouseno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a warehouse object and copies its key, without the existence check. It notifies
    ''' "receiving_warehouseno" when the key changes.
    ''' </summary>
    Public Sub setReceiving_Warehouse(ob As Stock_Warehouse)
        Dim datachange As Boolean
        If isloadedReceiving_Warehouse() Then
            If Receiving_Warehouse IsNot ob Then
                datachange = True
            Else
                datachange = False
            End If
        Else
            datachange = True
        End If
        _Receiving_Warehouse = ob
        If ob Is Nothing Then
            _receiving_warehouseno = Nothing
        Else
            If _receiving_warehouseno IsNot Nothing AndAlso _receiving_warehouseno = ob.__primarykey Then
                datachange = False
            Else
                _receiving_warehouseno = Convert.ToInt32(ob.__primarykey)
                datachange = True
            End If
        End If
        If datachange Then
            PropertyHasChanged("receiving_warehouseno")
        End If
    End Sub
    ''' <summary>
    ''' Text limited to 255 characters, truncated before PropertyModify.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property lot_reference As String
        Get
            Return _lot_reference
        End Get
        Set(value As String)
            Dim datachange As Boolean = False
            ' Over-long text is cut and always counts as changed.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value =  value.Substring(0, 255)
                datachange = True
            End If
            value = PropertyModify("lot_reference", value)
            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_lot_reference) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                _lot_reference = value
                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property
    Private _lot_reference As String
    
    ''' <summary>
    ''' Nullable link checked against Stock_Lot, with 0 stored as Nothing.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property lotno As Nullable(Of Integer)
        Get
            Return _lotno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then
                value = Nothing
            End If
            Dim datachange As Boolean = False
            value = PropertyModify("lotno", value)
            If value Is Nothing Then
                If _lotno IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_lotno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                ' Lot existence is verified before the key or cache is touched.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Stock_Lot)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Inv_Creditnote_Detail]", value))
                _Lot = Nothing
                _lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property
    Private _lotno As Nullable(Of Integer)
    Private _Lot As Stock_Lot = Nothing
    ''' <summary>
    ''' Related Stock_Lot row, not serialized. It loads on demand under __AutoLoad and otherwise
    ''' throws until loaded or set.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Lot As Stock_Lot
        Get
            If _lotno Is Nothing Then Return Nothing
            If _Lot Is Nothing Then 
            If __AutoLoad Then
                loadLot()
            Else
                Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
            End If
            End If
            Return _Lot
        End Get
    End Property

    ''' <summary>
    ''' Key as text, or Nothing without a lot.
    ''' </summary>
    Public ReadOnly Property lotno_NiceID As String
        Get
            If lotno Is Nothing Then Return Nothing
            Return lotno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Tests the cache only, not whether it agrees with lotno.
    ''' </summary>
    Public Function isloadedLot() As Boolean
        If _Lot Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadLot()
        _Lot = Nothing
    End Sub
    ''' <summary>
    ''' Loads the Stock_Lot row for _lotno when needed. Without a key it clears the cache and
    ''' returns.
    ''' </summary>
    Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadLot")
        End If
        If _lotno Is Nothing Then
            _Lot = Nothing
            Exit Sub
        End If
        If _Lot Is Nothing OrElse reload OrElse _Lot.__primarykey <> _lotno Then
            If cached Then
                _Lot = ctx.LoadCached(Of Stock_Lot)(_lotno)
            Else
                _Lot = ctx.Load(Of Stock_Lot)(_lotno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the lot object and key directly. It notifies "lotno" when the key changes or a lot is
    ''' cleared.
    ''' </summary>
    Public Sub setLot(ob As Stock_Lot)
        Dim datachange As Boolean
        If isloadedLot() Then
            If Lot IsNot ob Then
                datachange = True
            Else
                datachange = False
            End If
        Else
            datachange = True
        End If
        _Lot = ob
        If ob Is Nothing Then
            _lotno = Nothing
        Else
            If _lotno IsNot Nothing AndAlso _lotno = ob.__primarykey Then
                datachange = False
            Else
                _lotno = Convert.ToInt32(ob.__primarykey)
                datachange = True
            End If
        End If
        If datachange Then
            PropertyHasChanged("lotno")
        End If
    End Sub
    ''' <summary>
    ''' Text with no length limit, unlike the other string columns; only the change test and
    ''' PropertyModify apply.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property description_long As String
        Get
            Return _description_long
        End Get
        Set(value As String)
            Dim datachange As Boolean = False
            
            value = PropertyModify("description_long", value)
            If value Is Nothing Then
                If _description_long IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_description_long) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                _description_long = value
                PropertyHasChanged("description_long")
            End If
        End Set
    End Property
    Private _description_long As String
    
    ''' <summary>
    ''' Boolean flag with no range check. Notification fires on a flip only.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_return As Boolean
        Get
            Return _is_return
        End Get
        Set(value As Boolean)
            Dim datachange As Boolean = False
            
            value = PropertyModify("is_return", value)
            If _is_return <> value Then
                datachange = True
            End If
            If datachange Then
                _is_return = value
                PropertyHasChanged("is_return")
            End If
        End Set
    End Property
    Private _is_return As Boolean
    
    ''' <summary>
    ''' Held as text, limited to 255 characters, and compared case-sensitively.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property giftvoucherno As String
        Get
            Return _giftvoucherno
        End Get
        Set(value As String)
            Dim datachange As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value =  value.Substring(0, 255)
                datachange = True
            End If
            value = PropertyModify("giftvoucherno", value)
            If value Is Nothing Then
                If _giftvoucherno IsNot Nothing Then
                    datachange = True
                End If
            Else
                If Not value.Equals(_giftvoucherno) Then
                    datachange = True
                End If
            End If
            
            If datachange Then
                _giftvoucherno = value
                PropertyHasChanged("giftvoucherno")
            End If
        End Set
    End Property
    Private _giftvoucherno As String
    
    ''' <summary>
    ''' Cost held to the (12, 2) bounds outside loading; _FromSQLReader caps it with the same upper
    ''' bound.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property last_purchase_cost As Decimal
        Get
            Return _last_purchase_cost
        End Get
        Set(value As Decimal)
            Dim datachange As Boolean = False
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("last_purchase_cost", value)
            If _last_purchase_cost <> value Then
                datachange = True
            End If
            If datachange Then
                _last_purchase_cost = value
                PropertyHasChanged("last_purchase_cost")
            End If
        End Set
    End Property
    Private _last_purchase_cost As Decimal
    
    ''' <summary>
    ''' Type map handed to SanitizeDictionary. Every related-object name is listed beside its key
    ''' column, and each is typed Nullable(Of Integer). "stock_unit" and "Stock_Unit" differ only in
    ''' case and remain separate entries, since the default Dictionary comparer is case-sensitive.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' 29 is only the starting capacity; the Dictionary grows as further entries are added.
        Dim d As New Dictionary(Of String, Type)(29)
        d("creditnotedetailno") = GetType(Integer)
        d("costprice") = GetType(Decimal)
        d("creditnoteno") = GetType(Nullable(Of Integer))
        d("Creditnote") = GetType(Nullable(Of Integer))
        d("description") = GetType(String)
        d("linetotal_exc") = GetType(Decimal)
        d("linetotal_inc") = GetType(Decimal)
        d("lookupcode") = GetType(String)
        d("note") = GetType(String)
        d("orderer") = GetType(Integer)
        d("quantity") = GetType(Decimal)
        d("stock_unit") = GetType(Nullable(Of Integer))
        d("Stock_Unit") = GetType(Nullable(Of Integer))
        d("stockno") = GetType(Nullable(Of Integer))
        d("Stock") = GetType(Nullable(Of Integer))
        d("unitprice_exc") = GetType(Decimal)
        d("unitprice_inc") = GetType(Decimal)
        d("vatamount") = GetType(Decimal)
        d("vattype") = GetType(Nullable(Of Integer))
        d("Vattype") = GetType(Nullable(Of Integer))
        d("invoice_qty") = GetType(Decimal)
        d("discount_perc") = GetType(Decimal)
        d("line_discount_amt") = GetType(Decimal)
        d("discount_on_total") = GetType(Decimal)
        d("linetotal_exc_min_totaldisc") = GetType(Decimal)
        d("linetotal_exc_notrounded") = GetType(Decimal)
        d("receiving_warehouseno") = GetType(Nullable(Of Integer))
        d("Receiving_Warehouse") = GetType(Nullable(Of Integer))
        d("lot_reference") = GetType(String)
        d("lotno") = GetType(Nullable(Of Integer))
        d("Lot") = GetType(Nullable(Of Integer))
        d("description_long") = GetType(String)
        d("is_return") = GetType(Boolean)
        d("giftvoucherno") = GetType(String)
        d("last_purchase_cost") = GetType(Decimal)
        Return d
    End Function
    ''' <summary>
    ''' Rebuilds the type map on every call and passes it with dict to SanitizeDictionary.
    ''' _FromDictionary uses the result when sanitize is True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes the backing fields directly, so no setter rule applies: no clamps, truncation,
    ''' 0-to-Nothing, existence checks, PropertyModify or notifications, and cached related objects
    ''' are not cleared. A missing key leaves its field as it was, and DBNull resets it to 0, False
    ''' or Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim tempobj as Object = Nothing
        ' tempobj is reused for every key, but each block reads it only after its own lookup
        ' succeeds.
        If dict.TryGetValue("creditnotedetailno", tempobj) Then
            If tempobj Is DBNull.Value Then
                ' DBNull on a non-nullable column resets the field to 0, not to the previous
                ' value.
                _creditnotedetailno = 0
            Else
                _creditnotedetailno = CInt(tempobj)
            End If
        End If
        If dict.TryGetValue("costprice", tempobj) Then
            If tempobj Is DBNull.Value Then
                _costprice = 0
            Else
                _costprice = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("creditnoteno", tempobj) Then
            If tempobj Is DBNull.Value Then
                _creditnoteno = Nothing
            Else
                ' CType keeps a stored 0 as 0. The property setter would have turned it into
                ' Nothing.
                _creditnoteno = CType(tempobj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", tempobj) Then
            If tempobj Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(tempobj)
            End If
        End If
        If dict.TryGetValue("linetotal_exc", tempobj) Then
            If tempobj Is DBNull.Value Then
                _linetotal_exc = 0
            Else
                _linetotal_exc = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("linetotal_inc", tempobj) Then
            If tempobj Is DBNull.Value Then
                _linetotal_inc = 0
            Else
                _linetotal_inc = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("lookupcode", tempobj) Then
            If tempobj Is DBNull.Value Then
                _lookupcode = Nothing
            Else
                _lookupcode = CStr(tempobj)
            End If
        End If
        If dict.TryGetValue("note", tempobj) Then
            If tempobj Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CStr(tempobj)
            End If
        End If
        If dict.TryGetValue("orderer", tempobj) Then
            If tempobj Is DBNull.Value Then
                _orderer = 0
            Else
                _orderer = CInt(tempobj)
            End If
        End If
        If dict.TryGetValue("quantity", tempobj) Then
            If tempobj Is DBNull.Value Then
                _quantity = 0
            Else
                _quantity = CDec(tempobj)
            End If
        End If
        ' The "stock_unit" key feeds _stock_unitno, matching _ToDictionary and _FromSQLReader.
        If dict.TryGetValue("stock_unit", tempobj) Then
            If tempobj Is DBNull.Value Then
                _stock_unitno = Nothing
            Else
                _stock_unitno = CType(tempobj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("stockno", tempobj) Then
            If tempobj Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(tempobj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("unitprice_exc", tempobj) Then
            If tempobj Is DBNull.Value Then
                _unitprice_exc = 0
            Else
                _unitprice_exc = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("unitprice_inc", tempobj) Then
            If tempobj Is DBNull.Value Then
                _unitprice_inc = 0
            Else
                _unitprice_inc = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("vatamount", tempobj) Then
            If tempobj Is DBNull.Value Then
                _vatamount = 0
            Else
                _vatamount = CDec(tempobj)
            End If
        End If
        ' The "vattype" key feeds _vattypeno.
        If dict.TryGetValue("vattype", tempobj) Then
            If tempobj Is DBNull.Value Then
                _vattypeno = Nothing
            Else
                _vattypeno = CType(tempobj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("invoice_qty", tempobj) Then
            If tempobj Is DBNull.Value Then
                _invoice_qty = 0
            Else
                _invoice_qty = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("discount_perc", tempobj) Then
            If tempobj Is DBNull.Value Then
                _discount_perc = 0
            Else
                _discount_perc = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("line_discount_amt", tempobj) Then
            If tempobj Is DBNull.Value Then
                _line_discount_amt = 0
            Else
                _line_discount_amt = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("discount_on_total", tempobj) Then
            If tempobj Is DBNull.Value Then
                _discount_on_total = 0
            Else
                _discount_on_total = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("linetotal_exc_min_totaldisc", tempobj) Then
            If tempobj Is DBNull.Value Then
                _linetotal_exc_min_totaldisc = 0
            Else
                _linetotal_exc_min_totaldisc = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("linetotal_exc_notrounded", tempobj) Then
            If tempobj Is DBNull.Value Then
                _linetotal_exc_notrounded = 0
            Else
                _linetotal_exc_notrounded = CDec(tempobj)
            End If
        End If
        If dict.TryGetValue("receiving_warehouseno", tempobj) Then
            If tempobj Is DBNull.Value Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = CType(tempobj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("lot_reference", tempobj) Then
            If tempobj Is DBNull.Value Then
                _lot_reference = Nothing
            Else
                _lot_reference = CStr(tempobj)
            End If
        End If
        If dict.TryGetValue("lotno", tempobj) Then
            If tempobj Is DBNull.Value Then
                _lotno = Nothing
            Else
                _lotno = CType(tempobj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description_long", tempobj) Then
            If tempobj Is DBNull.Value Then
                _description_long = Nothing
            Else
                _description_long = CStr(tempobj)
            End If
        End If
        If dict.TryGetValue("is_return", tempobj) Then
            If tempobj Is DBNull.Value Then
                ' Assigning Nothing to a Boolean gives False, so DBNull loads as not a return.
                _is_return = Nothing
            Else
                _is_return = CBool(tempobj)
            End If
        End If
        If dict.TryGetValue("giftvoucherno", tempobj) Then
            If tempobj Is DBNull.Value Then
                _giftvoucherno = Nothing
            Else
                _giftvoucherno = CStr(tempobj)
            End If
        End If
        If dict.TryGetValue("last_purchase_cost", tempobj) Then
            If tempobj Is DBNull.Value Then
                _last_purchase_cost = 0
            Else
                _last_purchase_cost = CDec(tempobj)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Emits every column field under the keys _FromDictionary reads, so the output can be fed back
    ''' in. Related objects are left out. An unset nullable key is boxed as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(29)
        dict("creditnotedetailno") = _creditnotedetailno
        dict("costprice") = _costprice
        dict("creditnoteno") = _creditnoteno
        dict("description") = _description
        dict("linetotal_exc") = _linetotal_exc
        dict("linetotal_inc") = _linetotal_inc
        dict("lookupcode") = _lookupcode
        dict("note") = _note
        dict("orderer") = _orderer
        dict("quantity") = _quantity
        ' Key names here must match _FromDictionary and _Fields: "stock_unit" and "vattype" rather
        ' than the property names.
        dict("stock_unit") = _stock_unitno
        dict("stockno") = _stockno
        dict("unitprice_exc") = _unitprice_exc
        dict("unitprice_inc") = _unitprice_inc
        dict("vatamount") = _vatamount
        dict("vattype") = _vattypeno
        dict("invoice_qty") = _invoice_qty
        dict("discount_perc") = _discount_perc
        dict("line_discount_amt") = _line_discount_amt
        dict("discount_on_total") = _discount_on_total
        dict("linetotal_exc_min_totaldisc") = _linetotal_exc_min_totaldisc
        dict("linetotal_exc_notrounded") = _linetotal_exc_notrounded
        dict("receiving_warehouseno") = _receiving_warehouseno
        dict("lot_reference") = _lot_reference
        dict("lotno") = _lotno
        dict("description_long") = _description_long
        dict("is_return") = _is_return
        dict("giftvoucherno") = _giftvoucherno
        dict("last_purchase_cost") = _last_purchase_cost
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns missing from it are skipped and their
    ''' fields left as they were. Like _FromDictionary, this sets fields directly with no
    ''' notifications and no cache reset.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("creditnotedetailno", idx) Then
            If reader.IsDBNull(idx) Then
                _creditnotedetailno = 0
            Else
                _creditnotedetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("costprice", idx) Then
            If reader.IsDBNull(idx) Then
                _costprice = 0
            Else
                ' Math.Min caps only from above: a value over Main.MaxValuePrecisionScale(12, 2)
                ' is replaced by it, while a value below the minimum is kept, unlike the setter's
                ' two-sided clamp.
                _costprice = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("creditnoteno", idx) Then
            If reader.IsDBNull(idx) Then
                _creditnoteno = Nothing
            Else
                _creditnoteno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("linetotal_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _linetotal_exc = 0
            Else
                _linetotal_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("linetotal_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _linetotal_inc = 0
            Else
                _linetotal_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("lookupcode", idx) Then
            If reader.IsDBNull(idx) Then
                _lookupcode = Nothing
            Else
                _lookupcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("orderer", idx) Then
            If reader.IsDBNull(idx) Then
                _orderer = 0
            Else
                _orderer = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("quantity", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity = 0
            Else
                ' Quantity is capped with the (18, 6) bound, matching its setter.
                _quantity = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(18, 6))
            End If
        End If
        If colidx.TryGetValue("stock_unit", idx) Then
            If reader.IsDBNull(idx) Then
                _stock_unitno = Nothing
            Else
                ' Read from the "stock_unit" column into the stock unit key.
                _stock_unitno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("unitprice_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _unitprice_exc = 0
            Else
                _unitprice_exc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("unitprice_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _unitprice_inc = 0
            Else
                _unitprice_inc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("vatamount", idx) Then
            If reader.IsDBNull(idx) Then
                _vatamount = 0
            Else
                ' Capped with (11, 2), the same narrower bound as the vatamount setter.
                _vatamount = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("vattype", idx) Then
            If reader.IsDBNull(idx) Then
                _vattypeno = Nothing
            Else
                ' Read from the "vattype" column into the VAT key.
                _vattypeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("invoice_qty", idx) Then
            If reader.IsDBNull(idx) Then
                _invoice_qty = 0
            Else
                _invoice_qty = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("discount_perc", idx) Then
            If reader.IsDBNull(idx) Then
                _discount_perc = 0
            Else
                _discount_perc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("line_discount_amt", idx) Then
            If reader.IsDBNull(idx) Then
                _line_discount_amt = 0
            Else
                _line_discount_amt = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("discount_on_total", idx) Then
            If reader.IsDBNull(idx) Then
                _discount_on_total = 0
            Else
                _discount_on_total = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("linetotal_exc_min_totaldisc", idx) Then
            If reader.IsDBNull(idx) Then
                _linetotal_exc_min_totaldisc = 0
            Else
                _linetotal_exc_min_totaldisc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("linetotal_exc_notrounded", idx) Then
            If reader.IsDBNull(idx) Then
                _linetotal_exc_notrounded = 0
            Else
                _linetotal_exc_notrounded = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("receiving_warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("lot_reference", idx) Then
            If reader.IsDBNull(idx) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("lotno", idx) Then
            If reader.IsDBNull(idx) Then
                _lotno = Nothing
            Else
                _lotno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("description_long", idx) Then
            If reader.IsDBNull(idx) Then
                _description_long = Nothing
            Else
                _description_long = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_return", idx) Then
            If reader.IsDBNull(idx) Then
                ' DBNull here stores False.
                _is_return = Nothing
            Else
                _is_return = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("giftvoucherno", idx) Then
            If reader.IsDBNull(idx) Then
                _giftvoucherno = Nothing
            Else
                _giftvoucherno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("last_purchase_cost", idx) Then
            If reader.IsDBNull(idx) Then
                _last_purchase_cost = 0
            Else
                ' Upper cap only; the lower bound is not applied on read.
                _last_purchase_cost = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
    End Sub
End Class
End Namespace
