' Represents one row of the STOCK_CATEGORY table as an entity that links an Stmaster stock record
' and an Stgroups group through nullable integer keys. Each property setter passes the incoming
' value through PropertyModify and calls PropertyHasChanged only when the stored value actually
' differs. The key setters can also check that the referenced row exists through the _ddx context,
' and they drop any cached related object. Stock and Group are fetched lazily by
' loadStock/loadGroup, while setStock/setGroup assign an object and sync its key. _FromSQLReader
' and _FromDictionary write the backing fields directly, with no PropertyModify or change
' notification, and _ToDictionary exports the same three key fields.
Imports System.ComponentModel
Imports melredor.DD.NetSQL

Namespace DD.Stock
<Serializable>
<System.Runtime.Serialization.DataContract()>
Public Class Stock_Category
    Inherits DDbase


    ''' <summary>
    ''' Primary key value; becomes 0 when the reader or dictionary supplies a null for this column.
    ''' </summary>
    Private _stock_category_no As Integer
    Private _stockno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached related record for _stockno; Nothing means not loaded yet or no key, which the Stock
    ''' getter tells apart by checking _stockno.
    ''' </summary>
    Private _Stock As melredor.Stock.Stmaster = Nothing
    Private _groupno As System.Nullable(Of Integer)
    Private _Group As melredor.Stock.Stgroups = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_CATEGORY"
        End Get
    End Property

    ''' <summary>
    ''' Property: primary key.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Set(ByVal value As Object)
            ' Routes through the stock_category_no setter, so an assignment here gets
            ' PropertyModify and change notification; the Object value is implicitly converted to
            ' Integer.
            stock_category_no = value
        End Set
        Get
            Return stock_category_no
        End Get
    End Property

    ''' <summary>
    ''' Property: (readonly) name of the primary key column.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "stock_category_no"
        End Get
    End Property

    Public ReadOnly Property stock_category_no_NiceID() As String
        Get
            Return stock_category_no.ToString()
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property stock_category_no() As Integer
        Get
            Return _stock_category_no
        End Get
        Set(ByVal value As Integer)
            Dim modelvalue As Boolean = False
            ' PropertyModify may replace the value, and the comparison and notification use the
            ' replaced value.
            value = PropertyModify("stock_category_no", value)
            If _stock_category_no <> value Then
                    modelvalue = True
            End If
            If modelvalue Then
                _stock_category_no = value
                PropertyHasChanged("stock_category_no")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property stockno() As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Zero is treated as no reference, so setting 0 or Nothing both clear the link; e.g.
            ' setting 0 while _stockno is 5 stores Nothing and raises "stockno".
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim modelvalue As Boolean = False
            value = PropertyModify("stockno", value)
            If value Is Nothing Then
                If _stockno IsNot Nothing Then
                        modelvalue = True
                End If
            ElseIf Not value.Equals(_stockno) Then
                    modelvalue = True
            End If
            If modelvalue Then
                ' The existence check runs only with a context, a non-null value, the context not
                ' loading and __checkForeignExists set; it throws before any field changes,
                ' leaving the old key and cached object intact.
                If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Category]", value))
                ' Drops the cached object so the next Stock access fetches the record for the new
                ' key instead of returning a stale one.
                _Stock = Nothing
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    <Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
        Get
            ' With no key this returns Nothing without touching the context.
            If Me._stockno Is Nothing Then
                Return Nothing
            ElseIf _Stock Is Nothing Then
                ' If the context is missing, loadStock returns silently under AutoLoad, so this
                ' getter can return Nothing even when _stockno is set.
                If Me.__AutoLoad Then
                    loadStock()
                Else
                    Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                End If
            End If

            Return _Stock
        End Get
    End Property


    Public ReadOnly Property stockno_NiceID() As String
        Get
            If stockno Is Nothing Then Return Nothing
            Return stockno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches the current _stockno.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then
            Return False
        End If

        Return True
    End Function

    Public Sub unloadStock()
        _Stock = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when the cached object matches; cached selects LoadCached instead
    ''' of Load.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        ' Under AutoLoad a missing context is not an error, and the cached object is left as it
        ' was.
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
        End If

        ' foreign can be nothing
        If Me._stockno Is Nothing Then
            ' clear it
            _Stock = Nothing
        Else
        ' load
            If _Stock Is Nothing OrElse reload OrElse CType(_Stock, Stmaster).__primarykey <> Me._stockno Then
                ' Reached when nothing is cached, reload was requested, or the cached object's key
                ' no longer equals _stockno.
                If cached Then
                    _Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(Me._stockno)
                Else
                    _Stock = ddx.Load(Of melredor.Stock.Stmaster)(Me._stockno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Property Setter for [STMASTER]
    ''' Sets the corresponding [STOCKNO] to match [STMASTER].__primarykey
    ''' </summary>
    Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
        Dim modelvalue As Boolean
        ' The Stock getter is read only when something is loaded, so this comparison never
        ' triggers an autoload or its exception.
        If Me.isloadedStock Then
            If CObj(Me.Stock) IsNot ob Then
                modelvalue = True
            Else
                modelvalue = False
            End If
        Else
            modelvalue = True
        End If

        ' The object is stored first, then the key comparison decides notification: with _stockno
        ' 7, an ob with key 7 gives no event even if it is a different instance; an ob with key 9
        ' sets _stockno to 9 and raises "stockno".
        _Stock = ob
        If ob Is Nothing Then
            ' Clearing with Nothing always ends with a notification, because either nothing was
            ' loaded or the loaded object differs from Nothing.
            _stockno = Nothing
        Else
            If Not _stockno Is Nothing AndAlso _stockno = CType(ob, Stmaster).__primarykey Then
                modelvalue = False
            Else
                ' Writes _stockno directly, skipping PropertyModify, zero-normalisation and the
                ' existence check done by the stockno setter.
                _stockno = Convert.ToInt32(CType(ob, Stmaster).__primarykey)
                modelvalue = True
            End If

        End If

        ' The event is raised under the key name "stockno", not "Stock".
        If modelvalue Then PropertyHasChanged("stockno")
    End Sub




    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property groupno() As System.Nullable(Of Integer)
        Get
            Return _groupno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Same zero-as-nothing rule as stockno: setting 0 clears the group link.
            If value Is Nothing OrElse value = 0 Then value = Nothing
            Dim modelvalue As Boolean = False
            value = PropertyModify("groupno", value)
            If value Is Nothing Then
                If _groupno IsNot Nothing Then
                        modelvalue = True
                End If
            ElseIf Not value.Equals(_groupno) Then
                    modelvalue = True
            End If
            If modelvalue Then
                ' Same guarded existence check as for stockno, against Stgroups; a failure throws
                ' before _groupno or _Group change.
                If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stgroups)(value) Then Throw New DatabaseNotFoundException(String.Format("STGROUPS #{0} Does Not Exist In Database [Stock_Category]", value))
                ' Clearing the cached group forces the next Group access to fetch the row for the
                ' new key.
                _Group = Nothing
                _groupno = value
                PropertyHasChanged("groupno")
            End If
        End Set
    End Property

    <Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Group() As melredor.Stock.Stgroups
        Get
            If Me._groupno Is Nothing Then
                Return Nothing
            ElseIf _Group Is Nothing Then
                ' As with Stock, a missing context under AutoLoad makes this return Nothing
                ' despite a set _groupno.
                If Me.__AutoLoad Then
                    loadGroup()
                Else
                    Throw New Exception("Attempted to access Group before calling loadGroup [STGROUPS]")
                End If
            End If

            Return _Group
        End Get
    End Property


    Public ReadOnly Property groupno_NiceID() As String
        Get
            If groupno Is Nothing Then Return Nothing
            Return groupno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' True only when an Stgroups object is cached; it may still belong to an older key if _groupno
    ''' was changed by direct field writes.
    ''' </summary>
    Public Function isloadedGroup() As Boolean
        If _Group Is Nothing Then
            Return False
        End If

        Return True
    End Function

    Public Sub unloadGroup()
        _Group = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same rules as loadStock: reload forces a fetch, cached uses LoadCached, and a
    ''' null key clears the cached group.
    ''' </summary>
    Public Sub loadGroup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadGroup")
            End If
        End If

        ' foreign can be nothing
        If Me._groupno Is Nothing Then
            ' clear it
            _Group = Nothing
        Else
        ' load
            If _Group Is Nothing OrElse reload OrElse CType(_Group, Stgroups).__primarykey <> Me._groupno Then
                ' Fetch happens when nothing is cached, reload is requested, or the cached group's
                ' key differs from _groupno.
                If cached Then
                    _Group = ddx.LoadCached(Of melredor.Stock.Stgroups)(Me._groupno)
                Else
                    _Group = ddx.Load(Of melredor.Stock.Stgroups)(Me._groupno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Property Setter for [STGROUPS]
    ''' Sets the corresponding [GROUPNO] to match [STGROUPS].__primarykey
    ''' </summary>
    Public Sub setGroup(ByVal ob As melredor.Stock.Stgroups)
        Dim modelvalue As Boolean
        If Me.isloadedGroup Then
            If CObj(Me.Group) IsNot ob Then
                modelvalue = True
            Else
                modelvalue = False
            End If
        Else
            modelvalue = True
        End If

        ' Key comparison overrides the instance comparison: a different object with the same key
        ' raises no "groupno" event.
        _Group = ob
        If ob Is Nothing Then
            _groupno = Nothing
        Else
            If Not _groupno Is Nothing AndAlso _groupno = CType(ob, Stgroups).__primarykey Then
                modelvalue = False
            Else
                ' Direct field write, so PropertyModify and the existence check of the groupno
                ' setter are not applied.
                _groupno = Convert.ToInt32(CType(ob, Stgroups).__primarykey)
                modelvalue = True
            End If

        End If

        If modelvalue Then PropertyHasChanged("groupno")
    End Sub



    ''' <summary>
    ''' Field-name-to-type map handed to SanitizeDictionary; the Stock and Group entries are typed
    ''' as nullable integers like their keys. The capacity of 3 is only an initial size, since five
    ''' entries are added.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(3)
        d("stock_category_no") = GetType(Integer)
        d("stockno") = GetType(System.Nullable(Of Integer))
        d("Stock") = GetType(System.Nullable(Of Integer))
        d("groupno") = GetType(System.Nullable(Of Integer))
        d("Group") = GetType(System.Nullable(Of Integer))
        Return d
    End Function

    ''' <summary>
    ''' Shadows the base member so sanitising uses this class's field map.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Without sanitize, each value must already be castable to the field's type or the CType
        ' calls below throw.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        ' A name missing from the dictionary leaves that field unchanged, so a partial dictionary
        ' updates only the fields it lists.
        If dict.TryGetValue("stock_category_no", val) Then
            If val Is DBNull.Value Then
                ' A DBNull primary key becomes 0, while the nullable keys below become Nothing.
                Me._stock_category_no = 0
            Else
                Me._stock_category_no = CType(val, Integer)
            End If
        End If

        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                Me._stockno = Nothing
            Else
                Me._stockno = CType(val, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("groupno", val) Then
            If val Is DBNull.Value Then
                Me._groupno = Nothing
            Else
                Me._groupno = CType(val, System.Nullable(Of Integer))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the three key columns are exported; loaded Stock and Group objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
        d("stock_category_no") = Me._stock_category_no
        d("stockno") = Me._stockno
        d("groupno") = Me._groupno
        Return d
    End Function


    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column absent from the map is skipped and its
    ''' field keeps its previous value.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("stock_category_no", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stock_category_no = 0
            Else
                ' GetInt32 requires the column to hold a 32-bit integer; other column types make
                ' the reader throw.
                Me._stock_category_no = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stockno = Nothing
            Else
                ' Unlike the stockno setter, a stored 0 is kept as 0 here, and the cached _Stock
                ' is not cleared.
                Me._stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("groupno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._groupno = Nothing
            Else
                Me._groupno = reader.GetInt32(idx)
            End If
        End If
    End Sub
End Class
End Namespace
