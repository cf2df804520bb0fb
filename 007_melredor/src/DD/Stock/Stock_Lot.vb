' Maps one STOCK_LOT row to an object with a backing field per column and a property setter that
' runs the value through PropertyModify, compares it with the field, and calls PropertyHasChanged
' only on a real change. The two link columns, stockno and supplierno, each pair with a lazily
' loaded related object, Stmaster and Crmaster, kept in a private field. Changing a key clears
' that object, and setStock or setSupplier assigns object and key together. _FromSQLReader and
' _FromDictionary write the fields directly, skipping setters, notifications and link checks,
' while _ToDictionary returns the same column fields.
Imports System.Runtime.Serialization


Namespace DD.Stock
''' <summary>
''' STOCK_LOT
''' </summary>
''' <remarks>Database: MELREDOR</remarks>
<Serializable, DataContractAttribute()> Public Class Stock_Lot
    Inherits DDbase


    ''' <summary>
    ''' Table name DDbase uses for this class; IgnoreDataMember keeps these plumbing members out of
    ''' data-contract output.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_LOT"
        End Get
    End Property
    ''' <summary>
    ''' Generic key access for the base class; the setter goes through the lotno property, so a
    ''' value that cannot become an Integer fails there and a real change raises
    ''' PropertyHasChanged("lotno").
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.lotno
        End Get
        Set(ByVal value As Object)
            Me.lotno = value
        End Set
    End Property
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "lotno"
        End Get
    End Property
    ''' <summary>
    ''' Text form of the key, for example lotno 42 gives "42".
    ''' </summary>
    Public ReadOnly Property lotno_NiceID() As String
        Get
            Return lotno.ToString
        End Get
    End Property
    ''' <summary> Sequence Number </summary>
    ''' <remarks>Size: 4, Type: int, NotNull: True, IsPrimary: True</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property lotno() As Integer
        Get
            Return _lotno
        End Get
        Set(ByVal value As Integer)
            ' PropertyModify may replace the incoming value, and the comparison uses the replaced
            ' value; an equal value leaves the field alone and raises no notification.
            Dim IsChanged As Boolean = False
            value = PropertyModify("lotno", value)
            If _lotno <> value Then
                IsChanged = True
            End If
            If IsChanged Then
                Me._lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property
    Private _lotno As Integer
    ''' <summary> Stock Link </summary>
    ''' <remarks>Size: 4, Type: int, NotNull: False, IsPrimary: False</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property stockno() As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim IsChanged As Boolean
            ' Zero means no link: 0 becomes Nothing before any other step, so this setter never
            ' stores 0.
            If value = 0 Then value = Nothing
            IsChanged = False
            value = PropertyModify("stockno", value)
            ' Nothing against Nothing is no change, Nothing against 5 is a change, and 5 against 5
            ' compares equal through Equals and is no change.
            If Not value.HasValue Then
                If _stockno.HasValue Then IsChanged = True
            Else
                If Not value.Equals(_stockno) Then IsChanged = True
            End If
            If IsChanged Then
                ' The existence query runs only with an attached context, a non-null value, the
                ' context not loading, and __checkForeignExists set; in every other case any id is
                ' accepted.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Lot]", value))
                End If
                ' Drops the held Stmaster so the next Stock access loads the row for the new key
                ' instead of returning the one for the old key.
                Me._Stock = Nothing
                Me._stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As Nullable(Of Integer)
    ''' <remarks>Does it's own loading on first call, and fills _Stock</remarks>
    <System.Runtime.Serialization.IgnoreDataMemberAttribute(), System.ComponentModel.BrowsableAttribute(True), Newtonsoft.Json.JsonIgnoreAttribute()> _
    Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
        Get
            ' No key means no related object, and the context is not touched.
            If Not _stockno.HasValue Then Return Nothing
            ' When nothing is held, __AutoLoad lets the getter call loadStock, which can still
            ' leave it Nothing if no context is attached; without __AutoLoad, loadStock must be
            ' called first or this throws.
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
    ''' <summary>
    ''' Nothing when there is no link, otherwise the key as text.
    ''' </summary>
    Public ReadOnly Property stockno_NiceID() As String
        Get
            If Not stockno.HasValue Then Return Nothing
            Return stockno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether a Stmaster object is held, not whether stockno has a value.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the Stmaster for _stockno through the attached MelreDorContext; reload forces a
    ''' fetch even when a matching object is held, and cached picks LoadCached instead of Load.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx As MelreDorContext = _ddx
        ' Without a context, the method returns quietly under __AutoLoad, so the Stock getter
        ' yields Nothing; otherwise it throws.
        If lddx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadStock")
            Exit Sub
        End If
        ' Clears any held object when there is no key, so a stale Stmaster cannot outlive the key.
        If Not _stockno.HasValue Then
            _Stock = Nothing
            Exit Sub
        End If
        ' Skips the fetch when the held object's key equals _stockno and reload is False; a held
        ' object with another key is replaced.
        If Not _Stock Is Nothing Then
            If Not reload Then
                If _Stock Is Nothing OrElse _Stock.__primarykey = _stockno Then Exit Sub
            End If
        End If
        If cached Then
            _Stock = lddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
        Else
            _Stock = lddx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
        End If
    End Sub
    ''' <remarks>object can be Nothing</remarks>
    Public Sub setStock(ob As Global.melredor.Stock.Stmaster)
        ' Sets object and key in one step without PropertyModify or the existence check; for
        ' example, stockno 5 with an object keyed 5 raises nothing, an object keyed 7 sets
        ' _stockno to 7 and notifies, and Nothing clears the key.
        Dim lPropChanged As Boolean
        If isloadedStock() Then
            ' Compares by reference, so a different instance for the same row first counts as a
            ' change.
            If Not (Me.Stock Is ob) Then lPropChanged = True Else lPropChanged = False
        Else
            lPropChanged = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            ' A matching key overrides the earlier decision, so passing another instance of the
            ' same row raises no notification.
            If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
                lPropChanged = False
            Else
                ' The object's key is converted with Convert.ToInt32 before storing.
                _stockno = Convert.ToInt32(ob.__primarykey)
                lPropChanged = True
            End If
        End If
        If lPropChanged Then PropertyHasChanged("stockno")
    End Sub
    Private _Stock As Global.melredor.Stock.Stmaster = Nothing
    ''' <summary> Supplier Link </summary>
    ''' <remarks>Size: 4, Type: int, NotNull: False, IsPrimary: False</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property supplierno() As Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim IsChanged As Boolean
            ' Same zero-as-no-link rule as stockno.
            If value = 0 Then value = Nothing
            IsChanged = False
            value = PropertyModify("supplierno", value)
            If Not value.HasValue Then
                If _supplierno.HasValue Then IsChanged = True
            Else
                If Not value.Equals(_supplierno) Then IsChanged = True
            End If
            If IsChanged Then
                ' Same guarded existence query as stockno, here against CRMASTER.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Stock_Lot]", value))
                End If
                ' Releases the held Crmaster so Supplier reloads for the new key.
                Me._Supplier = Nothing
                Me._supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property
    Private _supplierno As Nullable(Of Integer)
    ''' <remarks>Does it's own loading on first call, and fills _Supplier</remarks>
    <Newtonsoft.Json.JsonIgnoreAttribute(), System.Runtime.Serialization.IgnoreDataMemberAttribute(), System.ComponentModel.BrowsableAttribute(True)> _
    Public Overridable ReadOnly Property Supplier() As Global.melredor.Supplier.Crmaster
        Get
            If Not _supplierno.HasValue Then Return Nothing
            ' Same lazy-load rule as Stock: __AutoLoad decides between loading and throwing.
            If _Supplier Is Nothing Then
                If Me.__AutoLoad Then
                    loadSupplier()
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return _Supplier
        End Get
    End Property
    Public ReadOnly Property supplierno_NiceID() As String
        Get
            If Not supplierno.HasValue Then Return Nothing
            Return supplierno.ToString
        End Get
    End Property
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    ''' <summary>
    ''' Follows the same steps as loadStock, for Crmaster and _supplierno.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx As MelreDorContext = _ddx
        If lddx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadSupplier")
            Exit Sub
        End If
        If Not _supplierno.HasValue Then
            _Supplier = Nothing
            Exit Sub
        End If
        ' A held Crmaster whose key equals _supplierno is kept unless reload is True.
        If Not _Supplier Is Nothing Then
            If Not reload Then
                If _Supplier Is Nothing OrElse _Supplier.__primarykey = _supplierno Then Exit Sub
            End If
        End If
        If cached Then
            _Supplier = lddx.LoadCached(Of Global.melredor.Supplier.Crmaster)(_supplierno)
        Else
            _Supplier = lddx.Load(Of Global.melredor.Supplier.Crmaster)(_supplierno)
        End If
    End Sub
    ''' <remarks>object can be Nothing</remarks>
    Public Sub setSupplier(ob As Global.melredor.Supplier.Crmaster)
        ' Same rules as setStock: reference comparison first, then a key match suppresses the
        ' notification.
        Dim lPropChanged As Boolean
        If isloadedSupplier() Then
            If Not (Me.Supplier Is ob) Then lPropChanged = True Else lPropChanged = False
        Else
            lPropChanged = True
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        Else
            If _supplierno.HasValue AndAlso _supplierno = ob.__primarykey Then
                lPropChanged = False
            Else
                ' Converts the object's key to Integer before storing it as the link.
                _supplierno = Convert.ToInt32(ob.__primarykey)
                lPropChanged = True
            End If
        End If
        If lPropChanged Then PropertyHasChanged("supplierno")
    End Sub
    Private _Supplier As Global.melredor.Supplier.Crmaster = Nothing
    ''' <summary> Batch or Lot Number or Reference </summary>
    ''' <remarks>Size: 255, Type: varchar, NotNull: False, IsPrimary: False</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property lot_reference() As String
        Get
            Return _lot_reference
        End Get
        Set(ByVal value As String)
            Dim IsChanged As Boolean = False
            ' Text longer than the 255-character column is cut to 255, and the cut alone marks a
            ' change, so a 300-character value notifies even if its first 255 characters equal the
            ' stored text.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                IsChanged = True
            End If
            value = PropertyModify("lot_reference", value)
            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then IsChanged = True
            Else
                ' Comparison is case-sensitive through String.Equals, and an empty string against
                ' Nothing counts as a change.
                If Not value.Equals(_lot_reference) Then IsChanged = True
            End If
            If IsChanged Then
                Me._lot_reference = value
                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property
    Private _lot_reference As String
    ''' <summary> Expiry Date (optional) </summary>
    ''' <remarks>Size: 8, Type: datetime, NotNull: False, IsPrimary: False</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property expiry_date() As Nullable(Of DateTime)
        Get
            Return _expiry_date
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim IsChanged As Boolean = False
            ' The date is stored as given, with no conversion of any value to Nothing.
            value = PropertyModify("expiry_date", value)
            If Not value.HasValue Then
                If _expiry_date.HasValue Then IsChanged = True
            Else
                If Not value.Equals(_expiry_date) Then IsChanged = True
            End If
            If IsChanged Then
                Me._expiry_date = value
                PropertyHasChanged("expiry_date")
            End If
        End Set
    End Property
    Private _expiry_date As Nullable(Of DateTime)
    ''' <summary> Note </summary>
    ''' <remarks>Size: 255, Type: varchar, NotNull: False, IsPrimary: False</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim IsChanged As Boolean = False
            ' Same 255-character cut as lot_reference, and the cut likewise forces a notification.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                IsChanged = True
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then IsChanged = True
            Else
                If Not value.Equals(_nota) Then IsChanged = True
            End If
            If IsChanged Then
                Me._nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _nota As String
    ''' <remarks>Size: 4, Type: bit, NotNull: True, IsPrimary: False</remarks>
    <DataMemberAttribute()> _
    Public Overridable Property active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            Dim IsChanged As Boolean = False
            ' Plain value comparison, and only a real change notifies.
            value = PropertyModify("active", value)
            If _active <> value Then
                IsChanged = True
            End If
            If IsChanged Then
                Me._active = value
                PropertyHasChanged("active")
            End If
        End Set
    End Property
    Private _active As Boolean

    ''' <summary>
    ''' Name-to-type map used by SanitizeDictionary; it also lists the navigation names Stock and
    ''' Supplier besides the seven columns, and 7 is only the starting capacity.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim Dict As New Dictionary(Of String, Type)(7)
        Dict("lotno") = GetType(Integer)
        Dict("stockno") = GetType(Nullable(Of Integer))
        Dict("Stock") = GetType(Nullable(Of Integer))
        Dict("supplierno") = GetType(Nullable(Of Integer))
        Dict("Supplier") = GetType(Nullable(Of Integer))
        Dict("lot_reference") = GetType(String)
        Dict("expiry_date") = GetType(Nullable(Of DateTime))
        Dict("nota") = GetType(String)
        Dict("active") = GetType(Boolean)
        Return Dict
    End Function

    ''' <summary>
    ''' Builds a new field map on every call and hands it to the base SanitizeDictionary.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Keys missing from the dictionary leave their fields unchanged, and DBNull becomes 0, Nothing
    ''' or False by type; the held Stock and Supplier objects are left as they are.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim lob As Object = Nothing
        If dict.TryGetValue("lotno", lob) Then
            If lob Is DBNull.Value Then
                _lotno = 0
            Else
                ' The Object value is converted to Integer at run time, so a value that cannot
                ' convert throws here.
                _lotno = lob
            End If
        End If
        If dict.TryGetValue("stockno", lob) Then
            If lob Is DBNull.Value Then
                _stockno = Nothing
            Else
                ' A non-null value is converted to the nullable field; zero is stored as is,
                ' because the setter's zero rule is bypassed.
                _stockno = lob
            End If
        End If
        If dict.TryGetValue("supplierno", lob) Then
            If lob Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = lob
            End If
        End If
        If dict.TryGetValue("lot_reference", lob) Then
            If lob Is DBNull.Value Then
                _lot_reference = Nothing
            Else
                ' The string is stored without the 255-character cut that the setter applies.
                _lot_reference = lob
            End If
        End If
        If dict.TryGetValue("expiry_date", lob) Then
            If lob Is DBNull.Value Then
                _expiry_date = Nothing
            Else
                _expiry_date = lob
            End If
        End If
        If dict.TryGetValue("nota", lob) Then
            If lob Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = lob
            End If
        End If
        If dict.TryGetValue("active", lob) Then
            If lob Is DBNull.Value Then
                _active = False
            Else
                ' DBNull turns into False, matching the non-null bit column.
                _active = lob
            End If
        End If
    End Sub
    ''' <summary>
    ''' Holds only the seven column fields, with null links and text as Nothing instead of DBNull;
    ''' related objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(7)
        dict("lotno") = _lotno
        dict("stockno") = _stockno
        dict("supplierno") = _supplierno
        dict("lot_reference") = _lot_reference
        dict("expiry_date") = _expiry_date
        dict("nota") = _nota
        dict("active") = _active
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, so columns absent from the query are skipped
    ''' and their fields keep their current values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("lotno", i) Then
            If reader.IsDBNull(i) Then
                _lotno = 0
            Else
                ' CType converts the boxed column value, and a value that cannot convert throws an
                ' exception.
                _lotno = CType(reader.GetValue(i), Integer)
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                ' A zero in the column is kept as 0, unlike the setter, which would turn it into
                ' Nothing.
                _stockno = CType(reader.GetValue(i), Integer)
            End If
        End If
        If colidx.TryGetValue("supplierno", i) Then
            If reader.IsDBNull(i) Then
                _supplierno = Nothing
            Else
                _supplierno = CType(reader.GetValue(i), Integer)
            End If
        End If
        If colidx.TryGetValue("lot_reference", i) Then
            If reader.IsDBNull(i) Then
                _lot_reference = Nothing
            Else
                ' Text is stored without the setter's 255-character cut.
                _lot_reference = CType(reader.GetValue(i), String)
            End If
        End If
        If colidx.TryGetValue("expiry_date", i) Then
            If reader.IsDBNull(i) Then
                _expiry_date = Nothing
            Else
                _expiry_date = CType(reader.GetValue(i), DateTime)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = CType(reader.GetValue(i), String)
            End If
        End If
        If colidx.TryGetValue("active", i) Then
            If reader.IsDBNull(i) Then
                _active = False
            Else
                ' A null bit column gives False, and otherwise the value is converted to Boolean.
                _active = CType(reader.GetValue(i), Boolean)
            End If
        End If
    End Sub


End Class
End Namespace
