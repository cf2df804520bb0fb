' Maps one row of the INV_RULE_ACTION table to an object whose properties hold its columns.
' ruleactionno is the key, and two nullable keys, ruleno and add_stockno, can each be resolved to
' a linked Inv_Rule or Stmaster object. Setters normalise values (zero keys become Nothing,
' decimals are clamped, text is cut to 255 characters), pass them through PropertyModify, and call
' PropertyHasChanged only when the stored value differs. Linked objects are cached in private
' fields, fetched by the load methods through the context held in _ddx, and dropped when the
' matching key changes through its setter. Rows arrive through _FromSQLReader or _FromDictionary
' and leave through _ToDictionary; these write the backing fields directly, so none of the setter
' rules or notifications apply to them.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports melredor.Stock

Namespace DD.Invoice
    ''' <summary>
    ''' Only members tagged DataMember are carried by data contract serialization, so a serialized
    ''' copy holds the column values and not the linked Rule and Add_Stock objects.
    ''' </summary>
    <Serializable(), DataContract()> _
    Public Class Inv_Rule_Action : Inherits DDbase
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "INV_RULE_ACTION"
            End Get
        End Property
        ''' <summary>
        ''' accesses ruleactionno
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                ' The key is exposed as Object; setting it goes through the ruleactionno setter,
                ' so PropertyModify and the change notification still run, and a value that cannot
                ' convert to Integer throws.
                Return Me.ruleactionno
            End Get
            Set(value As Object)
                Me.ruleactionno = CType(value, Integer)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' Column name of the key, the same name used by the dictionary and reader methods
                ' below.
                Return "ruleactionno"
            End Get
        End Property

        ''' <summary>
        ''' Plain string form of the key, e.g. 42 gives "42"; it is never Nothing because the key is
        ''' not nullable.
        ''' </summary>
        Public ReadOnly Property ruleactionno_NiceID() As String
            Get
                Return ruleactionno.ToString
            End Get
        End Property

        Private _ruleactionno As Integer
        ''' <summary>
        ''' This item is the PRIMARY KEY for the database table
        ''' </summary>
        <DataMember()> _
        Public Overridable Property ruleactionno() As Integer
            Get
                Return _ruleactionno
            End Get
            Set(ByVal value As Integer)
                Dim bChanged As Boolean = False
                ' PropertyModify's result replaces the input, so the comparison and the stored
                ' value use whatever it returns. Unlike the foreign keys, zero is kept as zero and
                ' no existence check runs.
                value = CType(PropertyModify("ruleactionno", value), Integer)
                If _ruleactionno <> value Then
                    bChanged = True
                End If
                If bChanged = True Then
                    _ruleactionno = value
                    PropertyHasChanged("ruleactionno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing field for the optional link to an Inv_Rule; Nothing means no rule is linked.
        ''' </summary>
        Private _ruleno As System.Nullable(Of Integer)
        ''' <summary>
        ''' accesses ruleno
        ''' </summary>
        <DataMember()> _
        Public Overridable Property ruleno() As System.Nullable(Of Integer)
            Get
                Return Me._ruleno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                ' Zero is treated as no rule: 0 becomes Nothing, while Nothing stays Nothing
                ' because comparing an empty Nullable to 0 yields Nothing, which If treats as
                ' False.
                If value = 0 Then value = Nothing
                Dim bChanged As Boolean = False
                value = CType(PropertyModify("ruleno", value), System.Nullable(Of Integer))
                ' Change detection that covers empty values: 5 to Nothing is a change, Nothing to
                ' Nothing is not, 5 to 5 is not, 5 to 7 is.
                If Not value.HasValue Then
                    If Me._ruleno.HasValue Then
                        bChanged = True
                    End If
                ElseIf Not value.Equals(Me._ruleno) Then
                    bChanged = True
                End If
                If bChanged = True Then
                    ' The existence check runs only when a context is attached, the new key has a
                    ' value, the context is not loading and __checkForeignExists is set. It throws
                    ' before any field is touched, so a failed assignment keeps the old key and
                    ' cached rule.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Rule)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("INV_RULE #{0} Does Not Exist In Database [Inv_Rule_Action]", value))
                    End If
                    ' Dropping the cache makes the next Rule access load the object for the new
                    ' key instead of returning the one for the old key.
                    Me._Rule = Nothing
                    Me._ruleno = value
                    PropertyHasChanged("ruleno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cache of the linked rule object; it is excluded from data contract and Json
        ''' serialization, so only ruleno travels.
        ''' </summary>
        Private _Rule As melredor.Invoice.Inv_Rule = Nothing
        <IgnoreDataMember(), _
        Newtonsoft.Json.JsonIgnore(), _
        System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Rule As melredor.Invoice.Inv_Rule
            Get
                ' With no key there is nothing to load, so Nothing is returned without touching
                ' the cache or the context.
                If Not Me._ruleno.HasValue Then
                    Return Nothing
                End If
                ' An empty cache is filled on demand only when __AutoLoad is set; otherwise
                ' callers must call loadRule first. With __AutoLoad set but no context attached,
                ' loadRule returns without loading and this getter returns Nothing.
                If Me._Rule Is Nothing Then
                    If __AutoLoad Then
                        Call Me.loadRule()
                    Else
                        Throw New Exception("Attempted to access Rule before calling loadRule [INV_RULE]")
                    End If
                End If
                Return Me._Rule
            End Get
        End Property
        
        ''' <summary>
        ''' Returns Nothing rather than an empty string when no rule is linked; ruleno 12 gives
        ''' "12".
        ''' </summary>
        Public ReadOnly Property ruleno_NiceID() As String
            Get
                If Not ruleno.HasValue Then
                    Return Nothing
                End If
                Return ruleno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether a rule object is cached, not whether its key matches ruleno.
        ''' </summary>
        Public Function isloadedRule() As Boolean
            If Me._Rule Is Nothing Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Clears the cache without touching ruleno, so the next Rule access loads again or throws
        ''' depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadRule()
            Me._Rule = Nothing
        End Sub

        ''' <summary>
        ''' Fills the rule cache from the context in _ddx. reload forces a new fetch even when the
        ''' cached object already has the current key; cached selects LoadCached over Load. A
        ''' missing context is ignored when __AutoLoad is set, so the Rule getter can call this
        ''' safely without one, and throws otherwise.
        ''' </summary>
        Public Sub loadRule(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = Me._ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadRule")
                End If
            End If
            If Not Me._ruleno.HasValue Then
                Me._Rule = Nothing
                Return
            End If
            ' Without reload, a cached object whose key equals ruleno is kept; a cached object for
            ' another key is replaced.
            If (Not Me._Rule Is Nothing) Then
                If Not reload Then
                    If Not Me._Rule Is Nothing AndAlso Me._Rule.__primarykey = Me._ruleno Then
                        Return
                    End If
                End If
            End If
            If cached Then
                Me._Rule = ddx.LoadCached(Of melredor.Invoice.Inv_Rule)(Me._ruleno)
            Else
                Me._Rule = ddx.Load(Of melredor.Invoice.Inv_Rule)(Me._ruleno)
            End If
        End Sub

        ''' <summary>
        ''' Links a rule object directly, setting both the cache and ruleno without the ruleno
        ''' setter, so PropertyModify, the zero rule and the existence check are skipped. The ruleno
        ''' notification is raised unless ob's key equals the current ruleno: with ruleno 5, a
        ''' different object with key 5 raises nothing. Passing Nothing clears ruleno and always
        ''' raises it.
        ''' </summary>
        Public Sub setRule(ob As melredor.Invoice.Inv_Rule)
            Dim changed As Boolean = False
            If isloadedRule() Then
                If Not Rule Is ob Then
                    changed = True
                End If
            Else
                changed = True
            End If
            Me._Rule = ob
            If ob Is Nothing Then
                Me._ruleno = Nothing
            Else
                If Me._ruleno.HasValue AndAlso (Me._ruleno = ob.__primarykey) Then
                    changed = False
                Else
                    ' The object's key is converted to Integer and becomes the new ruleno.
                    Me._ruleno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("ruleno")
            End If
        End Sub
        ''' <summary>
        ''' Backing field for the optional link to a Stmaster record; it follows the same rules as
        ''' ruleno: zero becomes Nothing, an existence check runs against Stmaster under the same
        ''' conditions, and the cached Add_Stock object is dropped on change.
        ''' </summary>
        Private _add_stockno As System.Nullable(Of Integer)
        ''' <summary>
        ''' accesses add_stockno
        ''' </summary>
        <DataMember()> _
        Public Overridable Property add_stockno() As System.Nullable(Of Integer)
            Get
                Return Me._add_stockno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim bChanged As Boolean = False
                value = CType(PropertyModify("add_stockno", value), System.Nullable(Of Integer))
                If Not value.HasValue Then
                    If Me._add_stockno.HasValue Then
                        bChanged = True
                    End If
                ElseIf Not value.Equals(Me._add_stockno) Then
                    bChanged = True
                End If
                If bChanged = True Then
                    ' A failed check throws DatabaseNotFoundException naming the missing STMASTER
                    ' key before any field changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Stmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Inv_Rule_Action]", value))
                    End If
                    Me._Add_Stock = Nothing
                    Me._add_stockno = value
                    PropertyHasChanged("add_stockno")
                End If
            End Set
        End Property
        Private _Add_Stock As Stmaster = Nothing
        <Newtonsoft.Json.JsonIgnore(), _
        System.ComponentModel.Browsable(True), _
        IgnoreDataMember()> _
        Public Overridable ReadOnly Property Add_Stock As Stmaster
            Get
                ' Same lazy loading as Rule: Nothing without a key, a load on demand only with
                ' __AutoLoad, otherwise an exception naming loadAdd_Stock.
                If Not Me._add_stockno.HasValue Then
                    Return Nothing
                End If
                If Me._Add_Stock Is Nothing Then
                    If __AutoLoad Then
                        Call Me.loadAdd_Stock()
                    Else
                        Throw New Exception("Attempted to access Add_Stock before calling loadAdd_Stock [STMASTER]")
                    End If
                End If
                Return Me._Add_Stock
            End Get
        End Property
        Public ReadOnly Property add_stockno_NiceID() As String
            Get
                If Not add_stockno.HasValue Then
                    Return Nothing
                End If
                Return add_stockno.ToString
            End Get
        End Property

        Public Function isloadedAdd_Stock() As Boolean
            If Me._Add_Stock Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadAdd_Stock()
            Me._Add_Stock = Nothing
        End Sub

        ''' <summary>
        ''' Same order of checks as loadRule: missing context, missing key, then a still valid
        ''' cache, before Load or LoadCached fetches the Stmaster for add_stockno.
        ''' </summary>
        Public Sub loadAdd_Stock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = Me._ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadAdd_Stock")
                End If
            End If
            If Not Me._add_stockno.HasValue Then
                Me._Add_Stock = Nothing
                Return
            End If
            If (Not Me._Add_Stock Is Nothing) Then
                If Not reload Then
                    If Not Me._Add_Stock Is Nothing AndAlso CType(Me._Add_Stock, Global.melredor.Stock.Stmaster).__primarykey = Me._add_stockno Then
                        Return
                    End If
                End If
            End If
            If cached Then
                Me._Add_Stock = ddx.LoadCached(Of Stmaster)(Me._add_stockno)
            Else
                Me._Add_Stock = ddx.Load(Of Stmaster)(Me._add_stockno)
            End If
        End Sub

        ''' <summary>
        ''' Same rules as setRule applied to add_stockno: the setter is bypassed, the notification
        ''' is skipped only when ob's key equals the current add_stockno, and Nothing always clears
        ''' the key and notifies.
        ''' </summary>
        Public Sub setAdd_Stock(ob As Stmaster)
            Dim changed As Boolean = False
            If isloadedAdd_Stock() Then
                If Not Add_Stock Is ob Then
                    changed = True
                End If
            Else
                changed = True
            End If
            Me._Add_Stock = ob
            If ob Is Nothing Then
                Me._add_stockno = Nothing
            Else
                If Me._add_stockno.HasValue AndAlso (Me._add_stockno = CType(ob, Global.melredor.Stock.Stmaster).__primarykey) Then
                    changed = False
                Else
                    Me._add_stockno = Convert.ToInt32(CType(ob, Global.melredor.Stock.Stmaster).__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                PropertyHasChanged("add_stockno")
            End If
        End Sub
        Private _line_discount_perc As Decimal
        ''' <summary>
        ''' accesses line_discount_perc
        ''' </summary>
        <DataMember()> _
        Public Overridable Property line_discount_perc() As Decimal
            Get
                Return _line_discount_perc
            End Get
            Set(ByVal value As Decimal)
                Dim bChanged As Boolean = False
                ' Out-of-range values are clamped to the bounds MaxValuePrecisionScale and
                ' MinValuePrecisionScale give for precision 12, scale 2. This happens only when no
                ' context is attached or it is not loading; during loading the value passes
                ' unchanged. Clamping comes before PropertyModify, so its result is not clamped
                ' again.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = CType(PropertyModify("line_discount_perc", value), Decimal)
                ' The notification fires only when the value after clamping and PropertyModify
                ' differs from the stored one, so setting the same too-large value twice notifies
                ' once.
                If _line_discount_perc <> value Then
                    bChanged = True
                End If
                If bChanged = True Then
                    _line_discount_perc = value
                    PropertyHasChanged("line_discount_perc")
                End If
            End Set
        End Property
        Private _line_description As String
        ''' <summary>
        ''' accesses line_description
        ''' </summary>
        <DataMember()> _
        Public Overridable Property line_description() As String
            Get
                Return _line_description
            End Get
            Set(ByVal value As String)
                Dim bChanged As Boolean = False
                ' Text longer than 255 characters is cut to its first 255, and the cut itself
                ' marks a change. A 300-character string whose first 255 characters equal the
                ' stored text still raises the notification.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    bChanged = True
                End If
                value = CType(PropertyModify("line_description", value), String)
                ' Nothing and a string count as different in either direction. Otherwise
                ' String.Equals compares case-sensitively, so "Abc" replacing "abc" is a change.
                If value Is Nothing Then
                    If Not _line_description Is Nothing Then
                        bChanged = True
                    End If
                Else
                    If Not value.Equals(_line_description) Then
                        bChanged = True
                    End If
                End If
                If bChanged = True Then
                    _line_description = value
                    PropertyHasChanged("line_description")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Same clamping and change rules as line_discount_perc, with the same precision 12, scale
        ''' 2 bounds.
        ''' </summary>
        Private _total_discount_perc As Decimal
        ''' <summary>
        ''' accesses total_discount_perc
        ''' </summary>
        <DataMember()> _
        Public Overridable Property total_discount_perc() As Decimal
            Get
                Return _total_discount_perc
            End Get
            Set(ByVal value As Decimal)
                Dim bChanged As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = CType(PropertyModify("total_discount_perc", value), Decimal)
                If _total_discount_perc <> value Then
                    bChanged = True
                End If
                If bChanged = True Then
                    _total_discount_perc = value
                    PropertyHasChanged("total_discount_perc")
                End If
            End Set
        End Property
        Private _line_quantity As Decimal
        ''' <summary>
        ''' accesses line_quantity
        ''' </summary>
        <DataMember()> _
        Public Overridable Property line_quantity() As Decimal
            Get
                Return _line_quantity
            End Get
            Set(ByVal value As Decimal)
                Dim bChanged As Boolean = False
                ' Bounds here are those for precision 18, scale 6, not the 12, 2 used by the
                ' discount fields.
                If value > MaxValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = MaxValuePrecisionScale(18, 6)
                    End If
                End If
                If value < MinValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse _ddx._loading = False Then
                        value = MinValuePrecisionScale(18, 6)
                    End If
                End If
                value = CType(PropertyModify("line_quantity", value), Decimal)
                If _line_quantity <> value Then
                    bChanged = True
                End If
                If bChanged = True Then
                    _line_quantity = value
                    PropertyHasChanged("line_quantity")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map handed to SanitizeDictionary. It lists the seven column names plus Rule
        ''' and Add_Stock, which are typed as the nullable Integer of their keys. The capacity
        ''' argument is only an initial size; the dictionary holds all nine entries.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dTypes As New Dictionary(Of String, Type)(7)
            dTypes.Add("ruleactionno", GetType(Integer))
            dTypes.Add("ruleno", GetType(System.Nullable(Of Integer)))
            dTypes.Add("Rule", GetType(System.Nullable(Of Integer)))
            dTypes.Add("add_stockno", GetType(System.Nullable(Of Integer)))
            dTypes.Add("Add_Stock", GetType(System.Nullable(Of Integer)))
            dTypes.Add("line_discount_perc", GetType(Decimal))
            dTypes.Add("line_description", GetType(String))
            dTypes.Add("total_discount_perc", GetType(Decimal))
            dTypes.Add("line_quantity", GetType(Decimal))
            Return dTypes
        End Function

        ''' <summary>
        ''' Shared, so a dictionary can be prepared before any instance exists; it passes the field
        ''' map and dict to DDbase.SanitizeDictionary and returns its result.
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Copies values into backing fields without the property setters, so no clamping,
        ''' truncation, zero-to-Nothing rule, existence check, PropertyModify or notification
        ''' applies. A cached Rule or Add_Stock is kept even if its key changes. Absent keys leave
        ''' the field unchanged; DBNull.Value sets Nothing, which for ruleactionno and the decimals
        ''' means 0.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("ruleactionno", o) Then
                If o Is DBNull.Value Then
                    Me._ruleactionno = Nothing
                Else
                    Me._ruleactionno = CType(o, Integer)
                End If
            End If
            If dict.TryGetValue("ruleno", o) Then
                If o Is DBNull.Value Then
                    Me._ruleno = Nothing
                Else
                    ' Nothing, as _ToDictionary writes for an empty key, converts to an empty
                    ' Nullable here.
                    Me._ruleno = CType(o, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("add_stockno", o) Then
                If o Is DBNull.Value Then
                    Me._add_stockno = Nothing
                Else
                    Me._add_stockno = CType(o, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("line_discount_perc", o) Then
                If o Is DBNull.Value Then
                    Me._line_discount_perc = Nothing
                Else
                    Me._line_discount_perc = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("line_description", o) Then
                If o Is DBNull.Value Then
                    Me._line_description = Nothing
                Else
                    Me._line_description = CType(o, String)
                End If
            End If
            If dict.TryGetValue("total_discount_perc", o) Then
                If o Is DBNull.Value Then
                    Me._total_discount_perc = Nothing
                Else
                    Me._total_discount_perc = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("line_quantity", o) Then
                If o Is DBNull.Value Then
                    Me._line_quantity = Nothing
                Else
                    Me._line_quantity = CType(o, Decimal)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the seven column values under the same names _FromDictionary reads, so the result
        ''' can rebuild the fields. An empty nullable key is stored as Nothing, not DBNull.Value,
        ''' and linked objects are not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(7)
            dict.Add("ruleactionno", Me._ruleactionno)
            dict.Add("ruleno", Me._ruleno)
            dict.Add("add_stockno", Me._add_stockno)
            dict.Add("line_discount_perc", Me._line_discount_perc)
            dict.Add("line_description", Me._line_description)
            dict.Add("total_discount_perc", Me._total_discount_perc)
            dict.Add("line_quantity", Me._line_quantity)
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals; a column absent from it is skipped and its
        ''' field keeps its value. Fields are set directly, so no setter rules or notifications
        ''' apply.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("ruleactionno", idx) Then
                ' DBNull becomes Nothing, which is 0 for the Integer key; GetInt32 expects the
                ' column to hold a 32-bit integer.
                If reader.IsDBNull(idx) Then
                    Me._ruleactionno = Nothing
                Else
                    Me._ruleactionno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("ruleno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._ruleno = Nothing
                Else
                    Me._ruleno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("add_stockno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._add_stockno = Nothing
                Else
                    Me._add_stockno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("line_discount_perc", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._line_discount_perc = Nothing
                Else
                    ' Only the upper bound is applied to decimals read here. A value above the
                    ' precision 12, scale 2 maximum is cut down to it, while a value below the
                    ' minimum is stored as read.
                    Me._line_discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("line_description", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._line_description = Nothing
                Else
                    ' Text from the reader is stored in full, without the 255-character cut the
                    ' setter applies.
                    Me._line_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("total_discount_perc", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._total_discount_perc = Nothing
                Else
                    Me._total_discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("line_quantity", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._line_quantity = Nothing
                Else
                    Me._line_quantity = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
                End If
            End If
        End Sub
    End Class
End Namespace
