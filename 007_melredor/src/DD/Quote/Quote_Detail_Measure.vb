' Maps one row of the QUOTE_DETAIL_MEASURE table to an object whose key is the integer
' quotedetailmeasureno, with two optional links (to a quote detail and to a stock measure
' conversion), two decimal quantities and a text field. Property setters validate and clamp
' values, then call PropertyModify and PropertyHasChanged on the DDbase parent. Each link keeps a
' nullable key plus a lazily loaded object that the context _ddx fetches with load*, and the
' getter or the matching set* method keeps the two in step. _FromSQLReader and _FromDictionary
' fill the backing fields directly without going through the setters, and _ToDictionary writes
' those same column values back out.
Imports melredor.Quote
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json


Namespace DD.Quote

    ''' <summary>
    ''' Only members marked DataMember are serialized, so the two linked objects travel as their key
    ''' numbers alone; JsonIgnore also keeps them out of JSON.
    ''' </summary>
    <DataContract> _
       <Serializable()> _
    Public Class Quote_Detail_Measure
        Inherits melredor.DDbase


        ''' <summary>
        ''' The base class uses this table name and the two members below to build row access
        ''' generically.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "QUOTE_DETAIL_MEASURE"
            End Get
        End Property


        ''' <summary>
        ''' The Object setter assigns through the typed quotedetailmeasureno property, so a key set
        ''' here still passes through PropertyModify and raises the change notification.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return quotedetailmeasureno
            End Get
            Set(ByVal value As Object)
                quotedetailmeasureno = value
            End Set
        End Property


        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "quotedetailmeasureno"
            End Get
        End Property


        ''' <summary>
        ''' Formats the key as plain text; an unsaved row with the default key gives "0".
        ''' </summary>
        Public ReadOnly Property quotedetailmeasureno_NiceID As String
            Get
                Return quotedetailmeasureno.ToString
            End Get
        End Property

        Private _quotedetailmeasureno As Integer
        <DataMember()> _
        Public Overridable Property quotedetailmeasureno As Integer
            Get
                Return _quotedetailmeasureno
            End Get
            Set(ByVal value As Integer)
                ' Nothing happens after PropertyModify unless the value really differs, so setting
                ' the same key twice raises only one notification.
                Dim changed As Boolean = False
                value = PropertyModify("quotedetailmeasureno", value)
                If _quotedetailmeasureno <> value Then changed = True
                If changed Then
                    _quotedetailmeasureno = value
                    PropertyHasChanged("quotedetailmeasureno")
                End If
            End Set
        End Property

        Private _quotedetailno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property quotedetailno As Nullable(Of Integer)
            Get
                Return _quotedetailno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' A zero key is treated as no link, so the field holds either Nothing or a
                ' non-zero number. For example, setting 0 when the field is already empty counts
                ' as no change.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("quotedetailno", value)
                If Not value.HasValue Then
                    If _quotedetailno.HasValue Then changed = True
                Else
                    If Not value.Equals(_quotedetailno) Then changed = True
                End If
                ' The existence check runs before any state is written, so a
                ' DatabaseNotFoundException leaves both the old key and the cached object as they
                ' were.
                If changed Then
                    If Not _ddx Is Nothing Then
                        ' The database lookup is skipped when there is no context, while the
                        ' context is loading rows, or when __checkForeignExists is off, so bulk
                        ' loads do not query once per row.
                        If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
                            If Not _ddx.Exists(Of melredor.Quote.Quotedetail)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("QUOTEDETAIL #{0} Does Not Exist In Database [Quote_Detail_Measure]", value))
                            End If
                        End If
                    End If
                    ' Clearing the cached object makes the next read of Quotedetail load the row
                    ' for the new key instead of returning the row for the old one.
                    _Quotedetail = Nothing
                    _quotedetailno = value
                    PropertyHasChanged("quotedetailno")
                End If
            End Set
        End Property


        Private _Quotedetail As melredor.Quote.Quotedetail = Nothing
        <JsonIgnore()> _
        <IgnoreDataMember()> _
        <Browsable(True)> _
        Public Overridable ReadOnly Property Quotedetail() As melredor.Quote.Quotedetail
            Get
                ' With no key the link is empty and nothing is loaded. With a key but no cached
                ' object, the result depends on __AutoLoad: either a load is attempted or an
                ' exception is thrown.
                If Not _quotedetailno.HasValue Then Return Nothing
                If _Quotedetail Is Nothing Then
                    If __AutoLoad Then
                        ' If no context is attached, loadQuotedetail returns quietly under
                        ' __AutoLoad, so this getter can still return Nothing even though a key is
                        ' set.
                        loadQuotedetail()
                    Else
                        Throw New Exception("Attempted to access Quotedetail before calling loadQuotedetail [QUOTEDETAIL]")
                    End If
                End If
                Return _Quotedetail
            End Get
        End Property

        Public ReadOnly Property quotedetailno_NiceID As String
            Get
                ' Returns Nothing rather than an empty string when there is no link, so callers
                ' can tell the two cases apart.
                If Not quotedetailno.HasValue Then Return Nothing
                Return quotedetailno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Only shows whether an object is cached; it does not check that the object's key still
        ''' matches quotedetailno.
        ''' </summary>
        Public Function isloadedQuotedetail() As Boolean
            If _Quotedetail Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadQuotedetail()
            _Quotedetail = Nothing
        End Sub
        ''' <summary>
        ''' With reload False, a cached object whose key matches the current key is kept and no
        ''' query runs; a mismatched key or reload True loads the row again. With cached True the
        ''' row comes through the context's LoadCached path rather than Load.
        ''' </summary>
        Public Sub loadQuotedetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim l As MelreDorContext = _ddx
            If l Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadQuotedetail")
                End If
            End If
            ' Comes before the cache check so that clearing the key also drops any stale cached
            ' object.
            If Not _quotedetailno.HasValue Then
                _Quotedetail = Nothing
                Exit Sub
            End If
            If Not _Quotedetail Is Nothing Then
                If Not reload Then
                    If _Quotedetail Is Nothing OrElse _Quotedetail.__primarykey <> _quotedetailno Then
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Quotedetail = l.LoadCached(Of melredor.Quote.Quotedetail)(_quotedetailno)
            Else
                _Quotedetail = l.Load(Of melredor.Quote.Quotedetail)(_quotedetailno)
            End If
        End Sub
        ''' <summary>
        ''' Links to a given object and copies its key, skipping PropertyModify and the database
        ''' existence check that the quotedetailno setter performs. The change test near the top
        ''' matters only when ob is Nothing; for a real object, whether the key differs decides
        ''' alone.
        ''' </summary>
        Public Sub setQuotedetail(ob As melredor.Quote.Quotedetail)
            Dim changed As Boolean
            ' Reading Quotedetail here is safe from loading, because isloaded has just confirmed a
            ' cached object exists.
            If isloadedQuotedetail() Then
                If Not Quotedetail Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Quotedetail = ob
            ' Passing Nothing clears both the object and the key. If nothing was loaded
            ' beforehand, a notification is raised even when the key was already empty.
            If ob Is Nothing Then
                _quotedetailno = Nothing
            Else
                ' Compares by key, not by instance. For example, with quotedetailno 42 and ob
                ' holding key 42, the new object is cached but no change is reported.
                If _quotedetailno.HasValue AndAlso _quotedetailno = ob.__primarykey Then
                    changed = False
                Else
                    _quotedetailno = CInt(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("quotedetailno")
            End If
        End Sub

        Private _measureconversionno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property measureconversionno As Nullable(Of Integer)
            Get
                Return _measureconversionno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' The same zero-means-no-link rule as quotedetailno applies here to the measure
                ' conversion key.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("measureconversionno", value)
                If Not value.HasValue Then
                    If _measureconversionno.HasValue Then changed = True
                Else
                    If Not value.Equals(_measureconversionno) Then changed = True
                End If
                If changed Then
                    If Not _ddx Is Nothing Then
                        ' Checks against STOCK_MEASURE_CONVERSION under the same conditions as the
                        ' quote detail check: a context, not loading, and __checkForeignExists
                        ' set.
                        If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
                            If Not _ddx.Exists(Of melredor.Stock.Stock_Measure_Conversion)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("STOCK_MEASURE_CONVERSION #{0} Does Not Exist In Database [Quote_Detail_Measure]", value))
                            End If
                        End If
                    End If
                    ' Dropped so that Measureconversion reloads for the new key on next access.
                    _Measureconversion = Nothing
                    _measureconversionno = value
                    PropertyHasChanged("measureconversionno")
                End If
            End Set
        End Property


        Private _Measureconversion As melredor.Stock.Stock_Measure_Conversion = Nothing
        <IgnoreDataMember()> _
        <JsonIgnore()> _
        <Browsable(True)> _
        Public Overridable ReadOnly Property Measureconversion() As melredor.Stock.Stock_Measure_Conversion
            Get
                ' Follows the same rules as Quotedetail: no key gives Nothing, otherwise the
                ' object is auto-loaded or an exception is thrown.
                If Not _measureconversionno.HasValue Then Return Nothing
                If _Measureconversion Is Nothing Then
                    If __AutoLoad Then
                        loadMeasureconversion()
                    Else
                        Throw New Exception("Attempted to access Measureconversion before calling loadMeasureconversion [STOCK_MEASURE_CONVERSION]")
                    End If
                End If
                Return _Measureconversion
            End Get
        End Property

        Public ReadOnly Property measureconversionno_NiceID As String
            Get
                If Not measureconversionno.HasValue Then Return Nothing
                Return measureconversionno.ToString
            End Get
        End Property

        Public Function isloadedMeasureconversion() As Boolean
            If _Measureconversion Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadMeasureconversion()
            _Measureconversion = Nothing
        End Sub
        ''' <summary>
        ''' Works like loadQuotedetail. A matching cached object is kept unless reload is True, and
        ''' cached picks LoadCached over Load.
        ''' </summary>
        Public Sub loadMeasureconversion(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim l As MelreDorContext = _ddx
            If l Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadMeasureconversion")
                End If
            End If
            If Not _measureconversionno.HasValue Then
                _Measureconversion = Nothing
                Exit Sub
            End If
            If Not _Measureconversion Is Nothing Then
                If Not reload Then
                    If _Measureconversion Is Nothing OrElse _Measureconversion.__primarykey <> _measureconversionno Then
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Measureconversion = l.LoadCached(Of melredor.Stock.Stock_Measure_Conversion)(_measureconversionno)
            Else
                _Measureconversion = l.Load(Of melredor.Stock.Stock_Measure_Conversion)(_measureconversionno)
            End If
        End Sub
        ''' <summary>
        ''' Like setQuotedetail, this sets the key straight from ob.__primarykey without an
        ''' existence check, and reports a change only when the key actually differs.
        ''' </summary>
        Public Sub setMeasureconversion(ob As melredor.Stock.Stock_Measure_Conversion)
            Dim changed As Boolean
            If isloadedMeasureconversion() Then
                If Not Measureconversion Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Measureconversion = ob
            If ob Is Nothing Then
                _measureconversionno = Nothing
            Else
                If _measureconversionno.HasValue AndAlso _measureconversionno = ob.__primarykey Then
                    changed = False
                Else
                    _measureconversionno = CInt(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("measureconversionno")
            End If
        End Sub

        Private _raw_qty As Decimal
        <DataMember()> _
        Public Overridable Property raw_qty As Decimal
            Get
                Return _raw_qty
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Out-of-range values are clamped to the column's limits only when there is no
                ' context or the context is not loading. Values read during a load pass through
                ' unchanged.
                If value > Main.MaxValuePrecisionScale(18, 6) Then ' max for decimals
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(18, 6)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(18, 6) Then ' min for decimals
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(18, 6)
                    End If
                End If
                ' Clamping happens before PropertyModify, so PropertyModify sees a value already
                ' inside the column's range and may still alter it.
                value = PropertyModify("raw_qty", value)
                If _raw_qty <> value Then changed = True
                If changed Then
                    _raw_qty = value
                    PropertyHasChanged("raw_qty")
                End If
            End Set
        End Property

        Private _rounded_qty As Decimal
        <DataMember()> _
        Public Overridable Property rounded_qty As Decimal
            Get
                Return _rounded_qty
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Uses the same clamping as raw_qty, with the same exemption while the context is
                ' loading.
                If value > Main.MaxValuePrecisionScale(18, 6) Then ' max for decimals
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(18, 6)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(18, 6) Then ' min for decimals
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(18, 6)
                    End If
                End If
                value = PropertyModify("rounded_qty", value)
                If _rounded_qty <> value Then changed = True
                If changed Then
                    _rounded_qty = value
                    PropertyHasChanged("rounded_qty")
                End If
            End Set
        End Property

        Private _dimension_store As String
        <DataMember()> _
        Public Overridable Property dimension_store As String
            Get
                Return _dimension_store
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' Values over 1000 characters keep only their first 1000. Setting changed here
                ' means truncation always raises a notification, even when the shortened text
                ' equals the stored value.
                If Not value Is Nothing Then
                    If value.Length > 1000 Then
                        value = value.Substring(0, 1000)
                        changed = True
                    End If
                End If
                value = PropertyModify("dimension_store", value)
                ' Nothing and a non-empty string count as different, so moving between them raises
                ' a notification.
                If value Is Nothing Then
                    If Not _dimension_store Is Nothing Then changed = True
                Else
                    If Not value.Equals(_dimension_store) Then changed = True
                End If
                If changed Then
                    _dimension_store = value
                    PropertyHasChanged("dimension_store")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Lists each field name with its type for SanitizeDictionary. The navigation names
        ''' Quotedetail and Measureconversion are listed with the integer key type, not the object
        ''' type.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim line As New Dictionary(Of String, Type)(6)
            line.Add("quotedetailmeasureno", GetType(Integer))
            line.Add("quotedetailno", GetType(Nullable(Of Integer)))
            line.Add("Quotedetail", GetType(Nullable(Of Integer)))
            line.Add("measureconversionno", GetType(Nullable(Of Integer)))
            line.Add("Measureconversion", GetType(Nullable(Of Integer)))
            line.Add("raw_qty", GetType(Decimal))
            line.Add("rounded_qty", GetType(Decimal))
            line.Add("dimension_store", GetType(String))
            Return line
        End Function
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Writes backing fields directly, so there is no clamping, truncation, existence check or
        ''' change notification, and cached linked objects are not cleared. Keys missing from dict
        ''' leave their fields untouched.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim line As Object = Nothing
            If dict.TryGetValue("quotedetailmeasureno", line) Then
                ' DBNull becomes Nothing, which for the Integer and Decimal fields means 0, and
                ' for the nullable keys means no link.
                If line Is DBNull.Value Then
                    _quotedetailmeasureno = Nothing
                Else
                    ' The Object value is converted to the field type on assignment, so a value
                    ' that cannot be converted throws here.
                    _quotedetailmeasureno = line
                End If
            End If
            If dict.TryGetValue("quotedetailno", line) Then
                If line Is DBNull.Value Then
                    _quotedetailno = Nothing
                Else
                    _quotedetailno = line
                End If
            End If
            If dict.TryGetValue("measureconversionno", line) Then
                If line Is DBNull.Value Then
                    _measureconversionno = Nothing
                Else
                    _measureconversionno = line
                End If
            End If
            If dict.TryGetValue("raw_qty", line) Then
                If line Is DBNull.Value Then
                    _raw_qty = Nothing
                Else
                    _raw_qty = line
                End If
            End If
            If dict.TryGetValue("rounded_qty", line) Then
                If line Is DBNull.Value Then
                    _rounded_qty = Nothing
                Else
                    _rounded_qty = line
                End If
            End If
            If dict.TryGetValue("dimension_store", line) Then
                If line Is DBNull.Value Then
                    _dimension_store = Nothing
                Else
                    _dimension_store = line
                End If
            End If
        End Sub
        ''' <summary>
        ''' Writes the six column values only. The linked objects are left out, so the output has
        ''' the same shape _FromDictionary reads.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim line As New Dictionary(Of String, Object)(6)
            line.Add("quotedetailmeasureno", _quotedetailmeasureno)
            line.Add("quotedetailno", _quotedetailno)
            line.Add("measureconversionno", _measureconversionno)
            line.Add("raw_qty", _raw_qty)
            line.Add("rounded_qty", _rounded_qty)
            line.Add("dimension_store", _dimension_store)
            Return line
        End Function
        ''' <summary>
        ''' colidx maps column names to reader ordinals. A column missing from the result set leaves
        ''' its field unchanged, which allows partial selects.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim line As Integer = 0
            If colidx.TryGetValue("quotedetailmeasureno", line) Then
                If reader.IsDBNull(line) Then
                    _quotedetailmeasureno = Nothing
                Else
                    ' GetInt32 needs the column to be an integer type; other database types throw
                    ' instead of converting.
                    _quotedetailmeasureno = reader.GetInt32(line)
                End If
            End If
            If colidx.TryGetValue("quotedetailno", line) Then
                If reader.IsDBNull(line) Then
                    _quotedetailno = Nothing
                Else
                    _quotedetailno = reader.GetInt32(line)
                End If
            End If
            If colidx.TryGetValue("measureconversionno", line) Then
                If reader.IsDBNull(line) Then
                    _measureconversionno = Nothing
                Else
                    _measureconversionno = reader.GetInt32(line)
                End If
            End If
            If colidx.TryGetValue("raw_qty", line) Then
                If reader.IsDBNull(line) Then
                    _raw_qty = Nothing
                Else
                    ' Only the upper bound is applied on read. Values below
                    ' Main.MinValuePrecisionScale(18, 6) are stored as read, unlike in the raw_qty
                    ' setter.
                    _raw_qty = Math.Min(reader.GetDecimal(line), Main.MaxValuePrecisionScale(18, 6))
                End If
            End If
            If colidx.TryGetValue("rounded_qty", line) Then
                If reader.IsDBNull(line) Then
                    _rounded_qty = Nothing
                Else
                    ' Applies the same upper-only cap as raw_qty when reading from the database.
                    _rounded_qty = Math.Min(reader.GetDecimal(line), Main.MaxValuePrecisionScale(18, 6))
                End If
            End If
            If colidx.TryGetValue("dimension_store", line) Then
                If reader.IsDBNull(line) Then
                    _dimension_store = Nothing
                Else
                    ' Unlike the setter, text read from the database is not cut to 1000
                    ' characters.
                    _dimension_store = reader.GetString(line)
                End If
            End If
        End Sub

    End Class


End Namespace
