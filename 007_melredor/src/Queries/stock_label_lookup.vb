' Loads active stock items as read-only rows, each with its main-unit price and unit name,
' buying-unit name, supplier code, bin and group descriptions, label settings, the highest
' completed goods-receiving number and a flag for whether a special is running today.
' stock_label_lookup_qry.All builds a query over a MelreDorContext, runs it and hands back the
' resulting list of stock_label_lookup rows. Rows are filled from a data reader or a dictionary,
' and both paths write the backing fields directly. Only the public property setters compare old
' and new values and report a change. The SQL text for the full select and for its row count lives
' on the row class, and the two must describe the same result set.
Imports lib餃ooksrv.Data
Imports lib餃ooksrv.Data.DataControls

Namespace Queries
''' <summary>
''' Query type bound to stock_label_lookup rows. It adds only a constructor and a shared shortcut,
''' so filtering, running and listing come from MelreDorQuery.
''' </summary>
Public Class stock_label_lookup_qry
    Inherits MelreDorQuery(Of stock_label_lookup)

    ''' <summary>
    ''' The flag is set inside the constructor, so it is already in place before any caller can
    ''' reach Run. Every instance built here carries it.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        Me._readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Builds a fresh query on every call, so two calls give two independent lists, each read from
    ''' the database at the time of its call. Run must come before List is read, because List is
    ''' only read back after Run. No filter is added here, so the result is every row the row
    ''' class's select statement returns.
    ''' </summary>
    Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_label_lookup)
        Dim qry As New stock_label_lookup_qry(ddx)
        qry.Run()
        Return qry.List

    End Function

End Class

''' <summary>
''' One row of the stock lookup. Each public property pairs with a lower-case backing field and a
''' dictionary or column key of the same spelling. The serialisable data members are the 21 data
''' properties. The bookkeeping properties above them are marked IgnoreDataMember, so they stay out
''' of serialised output.
''' </summary>
Public Class stock_label_lookup
    Inherits DDBaseGeneric(Of stock_label_lookup)

    ''' <summary>
    ''' Returns the same fixed hex text on every read. Nothing in this class derives or checks it.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "56357b0095600d09d6afabac09641b9220e1fe33"
        End Get
    End Property

    ''' <summary>
    ''' Always Nothing: the row is built from a joined query and names no single table.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reading always gives Nothing, and the setter discards whatever it is given. Code that
    ''' assigns a key and reads it back will therefore never see its value stored.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Always returns the same empty text, matching the absent table and primary key above.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' VB identifiers are case-insensitive, so the _Group used in the accessors and mapping methods
    ''' is this same field.
    ''' </summary>
    Dim _group As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property group() As System.String
        Get
            Return _Group
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Group IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Group) Then : changed = True
                End If
            End If
            ' In a single-line If, every statement after the colon belongs to the Then part. The
            ' field is stored and PropertyHasChanged("group") is called only when changed is True.
            ' Splitting this line without keeping both statements inside the If would notify on
            ' every assignment.
            If changed Then _group = Value : PropertyHasChanged("group")
        End Set
    End Property
    Dim _stcode As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property stcode() As System.String
        Get
            Return _Stcode
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Stcode IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Stcode) Then : changed = True
                End If
            End If
            If changed Then _stcode = Value : PropertyHasChanged("stcode")
        End Set
    End Property
    Dim _instock As System.Decimal
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property instock() As System.Decimal
        Get
            Return _Instock
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _Instock <> Value Then : changed = True
            End If
            If changed Then _instock = Value : PropertyHasChanged("instock")
        End Set
    End Property
    Dim _stockno As System.Nullable(Of System.Int32)
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property stockno() As System.Nullable(Of System.Int32)
        Get
            Return _Stockno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Stockno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Stockno) Then : changed = True
                End If
            End If
            If changed Then _stockno = Value : PropertyHasChanged("stockno")
        End Set
    End Property
    Dim _description1 As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property description1() As System.String
        Get
            Return _Description1
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Description1 IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Description1) Then : changed = True
                End If
            End If
            If changed Then _description1 = Value : PropertyHasChanged("description1")
        End Set
    End Property
    Dim _bin As System.Nullable(Of System.Int32)
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property bin() As System.Nullable(Of System.Int32)
        Get
            Return _Bin
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Bin IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Bin) Then : changed = True
                End If
            End If
            If changed Then _bin = Value : PropertyHasChanged("bin")
        End Set
    End Property
    ''' <summary>
    ''' The accessors and mapping methods spell this field _BinDescr, which is the same field
    ''' because VB ignores case in names.
    ''' </summary>
    Dim _bindescr As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property bindescr() As System.String
        Get
            Return _BinDescr
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _BinDescr IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_BinDescr) Then : changed = True
                End If
            End If
            If changed Then _bindescr = Value : PropertyHasChanged("bindescr")
        End Set
    End Property
    Dim _crcode As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property crcode() As System.String
        Get
            Return _Crcode
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Crcode IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Crcode) Then : changed = True
                End If
            End If
            If changed Then _crcode = Value : PropertyHasChanged("crcode")
        End Set
    End Property
    ''' <summary>
    ''' The select wraps this column in coalesce(..., 0), so rows loaded by that query never hold a
    ''' database null here. The null branches in the mapping methods only matter for other sources.
    ''' </summary>
    Dim _labels_to_print As System.Int32
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property labels_to_print() As System.Int32
        Get
            Return _Labels_to_print
        End Get
        Set(ByVal Value As System.Int32)
            Dim changed As Boolean = False
            If _Labels_to_print <> Value Then : changed = True
            End If
            If changed Then _labels_to_print = Value : PropertyHasChanged("labels_to_print")
        End Set
    End Property
    Dim _pr10_inc As System.Decimal
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property pr10_inc() As System.Decimal
        Get
            Return _Pr10_inc
        End Get
        Set(ByVal Value As System.Decimal)
            Dim changed As Boolean = False
            If _Pr10_inc <> Value Then : changed = True
            End If
            If changed Then _pr10_inc = Value : PropertyHasChanged("pr10_inc")
        End Set
    End Property
    Dim _datebought As System.Nullable(Of System.DateTime)
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property datebought() As System.Nullable(Of System.DateTime)
        Get
            Return _Datebought
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Datebought IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Datebought) Then : changed = True
                End If
            End If
            If changed Then _datebought = Value : PropertyHasChanged("datebought")
        End Set
    End Property
    Dim _barcode As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property barcode() As System.String
        Get
            Return _Barcode
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Barcode IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Barcode) Then : changed = True
                End If
            End If
            If changed Then _barcode = Value : PropertyHasChanged("barcode")
        End Set
    End Property
    Dim _label_print_price As System.Boolean
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property label_print_price() As System.Boolean
        Get
            Return _Label_print_price
        End Get
        Set(ByVal Value As System.Boolean)
            Dim changed As Boolean = False
            If _Label_print_price <> Value Then : changed = True
            End If
            If changed Then _label_print_price = Value : PropertyHasChanged("label_print_price")
        End Set
    End Property
    Dim _mainunit_name As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property mainunit_name() As System.String
        Get
            Return _Mainunit_name
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Mainunit_name IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Mainunit_name) Then : changed = True
                End If
            End If
            If changed Then _mainunit_name = Value : PropertyHasChanged("mainunit_name")
        End Set
    End Property
    Dim _buyunit_name As System.String
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property buyunit_name() As System.String
        Get
            Return _Buyunit_name
        End Get
        Set(ByVal Value As System.String)
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Buyunit_name IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Buyunit_name) Then : changed = True
                End If
            End If
            If changed Then _buyunit_name = Value : PropertyHasChanged("buyunit_name")
        End Set
    End Property
    ''' <summary>
    ''' The select supplies a literal 0 for this column, so every loaded row starts unselected. The
    ''' value is then changed only through the setter or the dictionary mapping.
    ''' </summary>
    Dim _selected As System.Boolean
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property selected() As System.Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal Value As System.Boolean)
            Dim changed As Boolean = False
            If _Selected <> Value Then : changed = True
            End If
            If changed Then _selected = Value : PropertyHasChanged("selected")
        End Set
    End Property
    Dim _is_web As System.Boolean
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property is_web() As System.Boolean
        Get
            Return _Is_web
        End Get
        Set(ByVal Value As System.Boolean)
            Dim changed As Boolean = False
            If _Is_web <> Value Then : changed = True
            End If
            If changed Then _is_web = Value : PropertyHasChanged("is_web")
        End Set
    End Property
    ''' <summary>
    ''' Comes from a left join on the last_grv subquery. It stays Nothing for an item with no
    ''' completed goods-receiving record, and otherwise holds the largest grvno among that item's
    ''' completed receivings.
    ''' </summary>
    Dim _last_grvno As System.Nullable(Of System.Int32)
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property last_grvno() As System.Nullable(Of System.Int32)
        Get
            Return _Last_grvno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Last_grvno IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Last_grvno) Then : changed = True
                End If
            End If
            If changed Then _last_grvno = Value : PropertyHasChanged("last_grvno")
        End Set
    End Property
    ''' <summary>
    ''' Worked out by the database at query time against CURRENT_DATE. Setting special_begin or
    ''' special_end on a loaded row does not recompute it, and a row kept past midnight can be
    ''' stale.
    ''' </summary>
    Dim _special_active As System.Boolean
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property special_active() As System.Boolean
        Get
            Return _Special_active
        End Get
        Set(ByVal Value As System.Boolean)
            Dim changed As Boolean = False
            If _Special_active <> Value Then : changed = True
            End If
            If changed Then _special_active = Value : PropertyHasChanged("special_active")
        End Set
    End Property
    Dim _special_begin As System.Nullable(Of System.DateTime)
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property special_begin() As System.Nullable(Of System.DateTime)
        Get
            Return _Special_begin
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Special_begin IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Special_begin) Then : changed = True
                End If
            End If
            If changed Then _special_begin = Value : PropertyHasChanged("special_begin")
        End Set
    End Property
    Dim _special_end As System.Nullable(Of System.DateTime)
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property special_end() As System.Nullable(Of System.DateTime)
        Get
            Return _Special_end
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If Value Is Nothing Then
                If _Special_end IsNot Nothing Then changed = True
            Else
                If Not Value.Equals(_Special_end) Then : changed = True
                End If
            End If
            If changed Then _special_end = Value : PropertyHasChanged("special_end")
        End Set
    End Property

    ''' <summary>
    ''' Builds a new name-to-type map on each call, listing all 21 columns with the same keys used
    ''' by the dictionary and reader mappings. The initial capacity of 21 matches that count
    ''' exactly. Nullable types mark the columns that may hold no value.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim _f_l = New Dictionary(Of String, Type)(21)
        _f_l("group") = GetType(System.String)
        _f_l("stcode") = GetType(System.String)
        _f_l("instock") = GetType(System.Decimal)
        _f_l("stockno") = GetType(System.Nullable(Of System.Int32))
        _f_l("description1") = GetType(System.String)
        _f_l("bin") = GetType(System.Nullable(Of System.Int32))
        _f_l("bindescr") = GetType(System.String)
        _f_l("crcode") = GetType(System.String)
        _f_l("labels_to_print") = GetType(System.Int32)
        _f_l("pr10_inc") = GetType(System.Decimal)
        _f_l("datebought") = GetType(System.Nullable(Of System.DateTime))
        _f_l("barcode") = GetType(System.String)
        _f_l("label_print_price") = GetType(System.Boolean)
        _f_l("mainunit_name") = GetType(System.String)
        _f_l("buyunit_name") = GetType(System.String)
        _f_l("selected") = GetType(System.Boolean)
        _f_l("is_web") = GetType(System.Boolean)
        _f_l("last_grvno") = GetType(System.Nullable(Of System.Int32))
        _f_l("special_active") = GetType(System.Boolean)
        _f_l("special_begin") = GetType(System.Nullable(Of System.DateTime))
        _f_l("special_end") = GetType(System.Nullable(Of System.DateTime))
        Return _f_l
    End Function

    ''' <summary>
    ''' Copies values from a name-keyed dictionary into the backing fields. No setter runs, so
    ''' PropertyHasChanged is never called and no change is reported. A key missing from dict leaves
    ''' its field as it was, so a partial dictionary updates only the fields it names. DBNull maps
    ''' to Nothing. Other values go through VB CType conversion rules, so a boxed Integer 5 under
    ''' "stcode" becomes the string "5".
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' Despite its name, this holds each looked-up value, not a column position. It is reused
        ' for every key.
        Dim ordinal As Object = Nothing
        If dict.TryGetValue("group", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Group = Nothing
            Else
                _Group = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("stcode", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Stcode = Nothing
            Else
                _Stcode = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("instock", ordinal) Then
            If ordinal Is DBNull.Value Then
                ' For value-type fields, assigning Nothing stores the type's default. A DBNull
                ' under "instock" leaves 0D, and the same holds for the other decimal, Int32 and
                ' Boolean fields (0 and False), so a null cannot be told apart from a real zero
                ' afterwards.
                _Instock = Nothing
            Else
                _Instock = CType(ordinal, System.Decimal)
            End If
        End If
        If dict.TryGetValue("stockno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Stockno = Nothing
            Else
                ' CType to Nullable(Of Int32) keeps the field able to hold no value. Non-DBNull
                ' values are converted to an Int32 value here.
                _Stockno = CType(ordinal, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("description1", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Description1 = Nothing
            Else
                _Description1 = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("bin", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Bin = Nothing
            Else
                _Bin = CType(ordinal, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("bindescr", ordinal) Then
            If ordinal Is DBNull.Value Then
                _BinDescr = Nothing
            Else
                _BinDescr = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("crcode", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Crcode = Nothing
            Else
                _Crcode = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("labels_to_print", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Labels_to_print = Nothing
            Else
                _Labels_to_print = CType(ordinal, System.Int32)
            End If
        End If
        If dict.TryGetValue("pr10_inc", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Pr10_inc = Nothing
            Else
                _Pr10_inc = CType(ordinal, System.Decimal)
            End If
        End If
        If dict.TryGetValue("datebought", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Datebought = Nothing
            Else
                _Datebought = CType(ordinal, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("barcode", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Barcode = Nothing
            Else
                _Barcode = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("label_print_price", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Label_print_price = Nothing
            Else
                _Label_print_price = CType(ordinal, System.Boolean)
            End If
        End If
        If dict.TryGetValue("mainunit_name", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Mainunit_name = Nothing
            Else
                _Mainunit_name = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("buyunit_name", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Buyunit_name = Nothing
            Else
                _Buyunit_name = CType(ordinal, System.String)
            End If
        End If
        If dict.TryGetValue("selected", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Selected = Nothing
            Else
                _Selected = CType(ordinal, System.Boolean)
            End If
        End If
        If dict.TryGetValue("is_web", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Is_web = Nothing
            Else
                _Is_web = CType(ordinal, System.Boolean)
            End If
        End If
        If dict.TryGetValue("last_grvno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Last_grvno = Nothing
            Else
                _Last_grvno = CType(ordinal, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("special_active", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Special_active = Nothing
            Else
                _Special_active = CType(ordinal, System.Boolean)
            End If
        End If
        If dict.TryGetValue("special_begin", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Special_begin = Nothing
            Else
                _Special_begin = CType(ordinal, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("special_end", ordinal) Then
            If ordinal Is DBNull.Value Then
                _Special_end = Nothing
            Else
                _Special_end = CType(ordinal, System.Nullable(Of System.DateTime))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits all 21 fields under the same keys _FromDictionary reads, so a round trip restores
    ''' every field. An empty nullable is boxed as Nothing rather than DBNull. Reading it back
    ''' through _FromDictionary then hits the CType branch, which still yields Nothing. Values are
    ''' read from the fields, not the properties.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

        Dim dict As New Dictionary(Of String, Object)(21)

        dict("group") = _Group
        dict("stcode") = _Stcode
        dict("instock") = _Instock
        dict("stockno") = _Stockno
        dict("description1") = _Description1
        dict("bin") = _Bin
        dict("bindescr") = _BinDescr
        dict("crcode") = _Crcode
        dict("labels_to_print") = _Labels_to_print
        dict("pr10_inc") = _Pr10_inc
        dict("datebought") = _Datebought
        dict("barcode") = _Barcode
        dict("label_print_price") = _Label_print_price
        dict("mainunit_name") = _Mainunit_name
        dict("buyunit_name") = _Buyunit_name
        dict("selected") = _Selected
        dict("is_web") = _Is_web
        dict("last_grvno") = _Last_grvno
        dict("special_active") = _Special_active
        dict("special_begin") = _Special_begin
        dict("special_end") = _Special_end
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader, and any name not found is skipped with
    ''' its field left unchanged. Each present column is checked with IsDBNull before the typed
    ''' getter is called, because typed getters are not used on null columns. As with
    ''' _FromDictionary, fields are written directly and no change notification is raised.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ordinal As Integer = 0
        If colidx.TryGetValue("group", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Group = Nothing
            Else
                _Group = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("stcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Stcode = Nothing
            Else
                _Stcode = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("instock", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                ' A null instock becomes 0D here, and the other non-nullable decimal, Int32 and
                ' Boolean fields likewise become 0 or False on null.
                _Instock = Nothing
            Else
                _Instock = reader.GetDecimal(ordinal)
            End If
        End If
        If colidx.TryGetValue("stockno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Stockno = Nothing
            Else
                ' GetInt32 returns a plain Int32, which widens into the nullable field. Only the
                ' IsDBNull branch leaves it empty.
                _Stockno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("description1", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Description1 = Nothing
            Else
                _Description1 = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("bin", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Bin = Nothing
            Else
                _Bin = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("bindescr", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _BinDescr = Nothing
            Else
                _BinDescr = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("crcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Crcode = Nothing
            Else
                _Crcode = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("labels_to_print", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Labels_to_print = Nothing
            Else
                _Labels_to_print = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("pr10_inc", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Pr10_inc = Nothing
            Else
                _Pr10_inc = reader.GetDecimal(ordinal)
            End If
        End If
        If colidx.TryGetValue("datebought", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Datebought = Nothing
            Else
                _Datebought = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("barcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Barcode = Nothing
            Else
                _Barcode = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("label_print_price", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Label_print_price = Nothing
            Else
                _Label_print_price = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("mainunit_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Mainunit_name = Nothing
            Else
                _Mainunit_name = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("buyunit_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Buyunit_name = Nothing
            Else
                _Buyunit_name = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("selected", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Selected = Nothing
            Else
                _Selected = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("is_web", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Is_web = Nothing
            Else
                _Is_web = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("last_grvno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Last_grvno = Nothing
            Else
                _Last_grvno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("special_active", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Special_active = Nothing
            Else
                _Special_active = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("special_begin", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Special_begin = Nothing
            Else
                _Special_begin = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("special_end", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _Special_end = Nothing
            Else
                _Special_end = reader.GetDateTime(ordinal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The full result set for this row type. The CTE last_grv finds, per stockno, the highest
    ''' grvno among receivings marked COMPLETED = 1. The main query keeps only items with ISACTIVE =
    ''' 1. The inner join to STOCK_UNIT_PRICE on MAIN_UNITNO drops any item without a matching
    ''' main-unit price row. Supplier, bin, group, buying-unit and last_grv are left joins, so their
    ''' columns may come back null.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' SPECIAL_ACTIVE is 1 only when today falls within both bounds, inclusive at each end.
            ' With SPECIAL_begin on the 1st and SPECIAL_END on the 10th, it is 1 on the 10th and 0
            ' on the 11th. If either bound is null, the comparison is not true, so IIF takes the 0
            ' branch. The column aliases must stay in step with the keys used by the mapping
            ' methods.
            Dim _sql = <sql><![CDATA[with last_grv as (
select stockno,max(ST_GOODS_RECEIVING.grvno) as last_grvno from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
where ST_GOODS_RECEIVING.COMPLETED = 1
group by stockno
)

SELECT        STGROUPS.DESCRIPTION AS "Group", STMASTER.STCODE, STMASTER.INSTOCK, STMASTER.STOCKNO, STMASTER.DESCRIPTION1, STMASTER.BIN, 
                         STBINLOCATIONS.DESCRIPTION AS BinDescr, CRMASTER.CRCODE, coalesce(STMASTER.LABELS_TO_PRINT,0) as labels_to_print, STOCK_UNIT_PRICE.PR10_INC, STMASTER.DATEBOUGHT, 
                         STMASTER.BARCODE, STMASTER.LABEL_PRINT_PRICE,
STOCK_UNIT_PRICE.UNIT_NAME as mainunit_name,
buyunit.UNIT_NAME as buyunit_name,
0 as selected,
STMASTER.IS_WEB,
last_grv.last_grvno,
iif(CURRENT_DATE >= STOCK_UNIT_PRICE.SPECIAL_begin AND CURRENT_DATE <= STOCK_UNIT_PRICE.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
STOCK_UNIT_PRICE.SPECIAL_begin,
STOCK_UNIT_PRICE.SPECIAL_end

FROM            STMASTER INNER JOIN
                         STOCK_UNIT_PRICE ON STMASTER.MAIN_UNITNO = STOCK_UNIT_PRICE.PRICENO LEFT OUTER JOIN
                         CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO LEFT OUTER JOIN
                         STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO LEFT OUTER JOIN
                         STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
left join stock_unit_price as buyunit on STMASTER.BUYING_UNITNO =  buyunit.PRICENO
left join last_grv on last_grv.stockno = stmaster.stockno
WHERE        (STMASTER.ISACTIVE = 1)]]></sql>
            ' An XML literal with a CDATA section keeps the SQL text verbatim. Value returns that
            ' text without the enclosing sql element.
            Return _sql.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows the full select would return, by running count(*) over it as a subquery.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' The inner text repeats __SQL_Select_All word for word. Any change to the select, its
            ' joins or its WHERE clause must be made in both places, or counts and loaded rows
            ' will disagree.
            Dim _sql = <sql><![CDATA[SELECT count(*) FROM (with last_grv as (
select stockno,max(ST_GOODS_RECEIVING.grvno) as last_grvno from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
where ST_GOODS_RECEIVING.COMPLETED = 1
group by stockno
)

SELECT        STGROUPS.DESCRIPTION AS "Group", STMASTER.STCODE, STMASTER.INSTOCK, STMASTER.STOCKNO, STMASTER.DESCRIPTION1, STMASTER.BIN, 
                         STBINLOCATIONS.DESCRIPTION AS BinDescr, CRMASTER.CRCODE, coalesce(STMASTER.LABELS_TO_PRINT,0) as labels_to_print, STOCK_UNIT_PRICE.PR10_INC, STMASTER.DATEBOUGHT, 
                         STMASTER.BARCODE, STMASTER.LABEL_PRINT_PRICE,
STOCK_UNIT_PRICE.UNIT_NAME as mainunit_name,
buyunit.UNIT_NAME as buyunit_name,
0 as selected,
STMASTER.IS_WEB,
last_grv.last_grvno,
iif(CURRENT_DATE >= STOCK_UNIT_PRICE.SPECIAL_begin AND CURRENT_DATE <= STOCK_UNIT_PRICE.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
STOCK_UNIT_PRICE.SPECIAL_begin,
STOCK_UNIT_PRICE.SPECIAL_end

FROM            STMASTER INNER JOIN
                         STOCK_UNIT_PRICE ON STMASTER.MAIN_UNITNO = STOCK_UNIT_PRICE.PRICENO LEFT OUTER JOIN
                         CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO LEFT OUTER JOIN
                         STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO LEFT OUTER JOIN
                         STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
left join stock_unit_price as buyunit on STMASTER.BUYING_UNITNO =  buyunit.PRICENO
left join last_grv on last_grv.stockno = stmaster.stockno
WHERE        (STMASTER.ISACTIVE = 1))]]></sql>
            Return _sql.Value
        End Get
    End Property

End Class
End Namespace
