' Represents one INV_RULE_CHECK row as a change-tracked entity built on DDbase. It is keyed by an
' integer and holds three optional integer references, to an invoice rule, a stock group and a
' stock item, plus a quantity, two text fields and a flag. Every column setter passes the incoming
' value through PropertyModify and raises PropertyHasChanged only when the stored value actually
' changes. Each reference keeps its id and a lazily loaded object side by side. Changing the id
' drops the loaded object, which is then fetched through the _ddx context on first access or by an
' explicit load call. Rows are filled from a data reader or a dictionary and written back to a
' dictionary without going through the setters.
Namespace DD.Invoice

<System.Serializable()> _
<System.Runtime.Serialization.DataContract()> Public Class Inv_Rule_Check
    Inherits DDbase

#Region "Standard"
    ''' <summary>
    ''' These overrides tell DDbase which table and key column this entity maps to and route the
    ''' generic primary key to rulecheckno. They are excluded from data-contract serialization, so
    ''' only the column properties are serialized.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_RULE_CHECK"
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return rulecheckno
        End Get
        Set(ByVal value As Object)
            ' The Object value is converted to Integer and assigned through the rulecheckno
            ' setter, so it still passes PropertyModify and change notification.
            rulecheckno = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "rulecheckno"
        End Get
    End Property
    ''' <summary>
    ''' Gives the key as text, for example 42 becomes "42". Unlike the NiceID properties of the
    ''' nullable ids, it never returns Nothing.
    ''' </summary>
    Public ReadOnly Property rulecheckno_NiceID() As String
        Get
            Return rulecheckno.ToString()
        End Get
    End Property
#End Region

#Region "Columns"
    Dim _rulecheckno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property rulecheckno() As Integer
        Get
            Return _rulecheckno
        End Get
        Set(ByVal Value As Integer)
            Dim dummy As Boolean = False
            ' PropertyModify may replace the incoming value, so the comparison and notification
            ' use what it returns, not what the caller passed.
            Value = PropertyModify("rulecheckno", Value)
            If _rulecheckno <> Value Then dummy = True
            If dummy Then
                _rulecheckno = Value
                PropertyHasChanged("rulecheckno")
            End If
        End Set
    End Property
#End Region

#Region "Foreign Key Objects"
    '_______________________________________________________________________________________
    '   __FKOB:  INV_RULE Triggers Invoice.Inv_Rule
    ' __FKOBPK: NO
    '_______________________________________________________________________________________
    '_______________________________________________________________________________________
    ' FKOBID
    Dim _ruleno As Nullable(Of Integer)
    ''' <summary>
    ''' Id of the linked Inv_Rule, where Nothing means no rule. The setter keeps the id and the
    ''' cached Rule object consistent by discarding the object whenever the id changes.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property ruleno() As Nullable(Of Integer)
        Get
            Return _ruleno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            Dim dummy As Boolean = False
            ' Zero is treated as no reference, so assigning 0 stores Nothing. If Value is already
            ' Nothing, the comparison yields Nothing, which the If treats as false, and the value
            ' stays Nothing.
            If Value = 0 Then Value = Nothing
            Value = PropertyModify("ruleno", Value)
            ' A change is flagged when a set id becomes Nothing, or when a non-null id differs
            ' from the stored one. Nothing over Nothing is not a change.
            If Value Is Nothing Then
                If Not _ruleno Is Nothing Then dummy = True
            ElseIf Not Value.Equals(_ruleno) Then
                dummy = True
            End If
            If dummy Then
                ' The existence check runs only when a context is attached, the new id is not
                ' Nothing, the context is not loading and __checkForeignExists is on. So values
                ' arriving during loading are not checked here, while an id set by code with no
                ' INV_RULE row throws before anything is stored.
                If Not _ddx Is Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Rule)(Value) Then
                    ' if the value is not null , and inst in the db , then throw a db error.
                    Throw New DatabaseNotFoundException(String.Format("INV_RULE #{0} Does Not Exist In Database [Inv_Rule_Check]", Value))
                End If
                ' Clearing the cached object makes the next Rule access load the row for the new
                ' id instead of returning the old one.
                _Rule = Nothing
                _ruleno = Value
                PropertyHasChanged("ruleno")
            End If
        End Set
    End Property
    Public ReadOnly Property ruleno_NiceID() As String
        Get
            If ruleno Is Nothing Then Return Nothing
            Return ruleno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Lazily loaded Inv_Rule for _ruleno. Nothing means either no id or not loaded yet, and
    ''' isloadedRule reports False in both cases.
    ''' </summary>
    Dim _Rule As Global.melredor.Invoice.Inv_Rule = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Rule() As Global.melredor.Invoice.Inv_Rule
        Get
            ' With no id there is nothing to load, so the getter returns Nothing without touching
            ' the context.
            If _ruleno Is Nothing Then Return Nothing
            If _Rule Is Nothing Then
                ' With __AutoLoad on, loadRule runs on demand, and if no context is attached it
                ' returns quietly, so the getter can still give Nothing for a set id. With
                ' __AutoLoad off, callers must call loadRule first or get an exception.
                If __AutoLoad Then
                    loadRule()
                Else
                    Throw New Exception("Attempted to access Rule before calling loadRule [INV_RULE]")
                End If
            End If
            Return _Rule
        End Get
    End Property
    Public Function isloadedRule() As Boolean
        If _Rule Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops only the cached object and keeps the id, so the next Rule access loads it again.
    ''' </summary>
    Public Sub unloadRule()
        _Rule = Nothing
    End Sub
    ''' <summary>
    ''' reload asks for a fresh fetch of an already loaded object, and cached makes the fetch use
    ''' LoadCached instead of Load.
    ''' </summary>
    Public Sub loadRule(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddcx As MelreDorContext = _ddx
        If _ddcx Is Nothing Then
            ' Without a context, auto-loading callers get a silent no-op, while other callers get
            ' an exception.
            If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadRule")
        End If
        If Me.ruleno Is Nothing Then
            _Rule = Nothing
            Exit Sub
        End If
        ' A loaded object is kept unless reload is True, and even then it is kept while its
        ' primary key still equals _ruleno. A fetch happens only when nothing is loaded or the
        ' loaded object carries another key.
        If Not _Rule Is Nothing Then
            If Not reload Then Exit Sub
            If Not _Rule Is Nothing AndAlso _Rule.__primarykey = _ruleno Then Exit Sub
        End If
        If cached Then
            _Rule = _ddcx.LoadCached(Of Global.melredor.Invoice.Inv_Rule)(_ruleno)
        Else
            _Rule = _ddcx.Load(Of Global.melredor.Invoice.Inv_Rule)(_ruleno)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Links a rule object directly, setting both _Rule and _ruleno from it without the
    ''' PropertyModify call or existence check of the ruleno setter. Passing Nothing clears both.
    ''' </summary>
    Public Sub setRule(ByVal ob As Global.melredor.Invoice.Inv_Rule)
        Dim dummy As Boolean = isloadedRule
        If isloadedRule Then
            If Not Rule Is ob Then
                dummy = True
            Else
                dummy = False
            End If
        Else
            dummy = True
        End If
        _Rule = ob
        If ob Is Nothing Then
            _ruleno = Nothing
        Else
            ' If the stored id already equals the object's key, the flag is cleared even when a
            ' different instance was passed. Otherwise the key is copied and the flag is set. For
            ' example, with _ruleno 5, a rule keyed 5 raises nothing, while one keyed 7 stores 7
            ' and notifies ruleno.
            If Not _ruleno Is Nothing AndAlso _ruleno = ob.__primarykey Then dummy = False Else _ruleno = ob.__primarykey : dummy = True
        End If
        If dummy Then PropertyHasChanged("ruleno")
    End Sub
    '_______________________________________________________________________________________
    '   __FKOB:  STGROUPS Triggers Stock.Stgroups
    ' __FKOBPK: NO
    '_______________________________________________________________________________________
    '_______________________________________________________________________________________
    ' FKOBID
    Dim _groupno As Nullable(Of Integer)
    ''' <summary>
    ''' Same rules as ruleno, applied to the stock group id. 0 becomes Nothing, an unknown Stgroups
    ''' id throws outside loading, and any change drops the cached Group.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property groupno() As Nullable(Of Integer)
        Get
            Return _groupno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            Dim dummy As Boolean = False
            If Value = 0 Then Value = Nothing
            Value = PropertyModify("groupno", Value)
            If Value Is Nothing Then
                If Not _groupno Is Nothing Then dummy = True
            ElseIf Not Value.Equals(_groupno) Then
                dummy = True
            End If
            If dummy Then
                If Not _ddx Is Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stgroups)(Value) Then
                    ' if the value is not null , and inst in the db , then throw a db error.
                    Throw New DatabaseNotFoundException(String.Format("STGROUPS #{0} Does Not Exist In Database [Inv_Rule_Check]", Value))
                End If
                _Group = Nothing
                _groupno = Value
                PropertyHasChanged("groupno")
            End If
        End Set
    End Property
    Public ReadOnly Property groupno_NiceID() As String
        Get
            If groupno Is Nothing Then Return Nothing
            Return groupno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Lazily loaded Stgroups for _groupno, hidden from serialization. The getter returns Nothing
    ''' for no id, auto-loads when __AutoLoad is on, and throws otherwise.
    ''' </summary>
    Dim _Group As Global.melredor.Stock.Stgroups = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Group() As Global.melredor.Stock.Stgroups
        Get
            If _groupno Is Nothing Then Return Nothing
            If _Group Is Nothing Then
                If __AutoLoad Then
                    loadGroup()
                Else
                    Throw New Exception("Attempted to access Group before calling loadGroup [STGROUPS]")
                End If
            End If
            Return _Group
        End Get
    End Property
    Public Function isloadedGroup() As Boolean
        If _Group Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadGroup()
        _Group = Nothing
    End Sub
    ''' <summary>
    ''' Loads Group on the same terms as loadRule: a silent exit without a context under __AutoLoad,
    ''' Nothing for no id, and a fetch only when nothing is loaded or the loaded key differs.
    ''' </summary>
    Public Sub loadGroup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddcx As MelreDorContext = _ddx
        If _ddcx Is Nothing Then
            If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadGroup")
        End If
        If Me.groupno Is Nothing Then
            _Group = Nothing
            Exit Sub
        End If
        If Not _Group Is Nothing Then
            If Not reload Then Exit Sub
            If Not _Group Is Nothing AndAlso _Group.__primarykey = _groupno Then Exit Sub
        End If
        If cached Then
            _Group = _ddcx.LoadCached(Of Global.melredor.Stock.Stgroups)(_groupno)
        Else
            _Group = _ddcx.Load(Of Global.melredor.Stock.Stgroups)(_groupno)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Like setRule, stores the object and its key together and bypasses the groupno setter's
    ''' checks. For a non-null object it notifies groupno only when the key differs from the stored
    ''' id.
    ''' </summary>
    Public Sub setGroup(ByVal ob As Global.melredor.Stock.Stgroups)
        Dim dummy As Boolean = isloadedGroup
        If isloadedGroup Then
            If Not Group Is ob Then
                dummy = True
            Else
                dummy = False
            End If
        Else
            dummy = True
        End If
        _Group = ob
        If ob Is Nothing Then
            _groupno = Nothing
        Else
            If Not _groupno Is Nothing AndAlso _groupno = ob.__primarykey Then dummy = False Else _groupno = ob.__primarykey : dummy = True
        End If
        If dummy Then PropertyHasChanged("groupno")
    End Sub
    '_______________________________________________________________________________________
    '   __FKOB:  STMASTER Triggers Stock.Stmaster
    ' __FKOBPK: NO
    '_______________________________________________________________________________________
    '_______________________________________________________________________________________
    ' FKOBID
    Dim _stockno As Nullable(Of Integer)
    ''' <summary>
    ''' Stock item id, handled like ruleno. 0 is stored as Nothing, an id with no STMASTER row
    ''' throws unless the context is loading or the check is off, and a change discards the cached
    ''' Stock object.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property stockno() As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            Dim dummy As Boolean = False
            If Value = 0 Then Value = Nothing
            Value = PropertyModify("stockno", Value)
            If Value Is Nothing Then
                If Not _stockno Is Nothing Then dummy = True
            ElseIf Not Value.Equals(_stockno) Then
                dummy = True
            End If
            If dummy Then
                If Not _ddx Is Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(Value) Then
                    ' if the value is not null , and inst in the db , then throw a db error.
                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Inv_Rule_Check]", Value))
                End If
                _Stock = Nothing
                _stockno = Value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Public ReadOnly Property stockno_NiceID() As String
        Get
            If stockno Is Nothing Then Return Nothing
            Return stockno.ToString()
        End Get
    End Property

    Dim _Stock As Global.melredor.Stock.Stmaster = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
        Get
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
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' Same loading rules as loadRule, fetching Stmaster for _stockno with Load, or with LoadCached
    ''' when cached is True.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddcx As MelreDorContext = _ddx
        If _ddcx Is Nothing Then
            If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadStock")
        End If
        If Me.stockno Is Nothing Then
            _Stock = Nothing
            Exit Sub
        End If
        If Not _Stock Is Nothing Then
            If Not reload Then Exit Sub
            If Not _Stock Is Nothing AndAlso _Stock.__primarykey = _stockno Then Exit Sub
        End If
        If cached Then
            _Stock = _ddcx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
        Else
            _Stock = _ddcx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Sets Stock and stockno together, and passing Nothing clears the id. With a non-null object,
    ''' stockno is notified only if its key differs from the stored id.
    ''' </summary>
    Public Sub setStock(ByVal ob As Global.melredor.Stock.Stmaster)
        Dim dummy As Boolean = isloadedStock
        If isloadedStock Then
            If Not Stock Is ob Then
                dummy = True
            Else
                dummy = False
            End If
        Else
            dummy = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            If Not _stockno Is Nothing AndAlso _stockno = ob.__primarykey Then dummy = False Else _stockno = ob.__primarykey : dummy = True
        End If
        If dummy Then PropertyHasChanged("stockno")
    End Sub
#End Region

#Region "Other Columns"
    ''' <summary>
    ''' Decimal quantity kept within the bounds that Main reports for precision 18 and scale 6 when
    ''' it is set from code.
    ''' </summary>
    Dim _quantity As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property quantity() As Decimal
        Get
            Return _quantity
        End Get
        Set(ByVal Value As Decimal)
            Dim dummy As Boolean = False
            ' Out-of-range values are clamped to the nearer bound, except while the context is
            ' loading, when they pass through unchanged. Clamping comes before PropertyModify,
            ' which therefore receives the clamped value.
            If Value > Main.MaxValuePrecisionScale(18, 6) Then If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MaxValuePrecisionScale(18, 6)
            If Value < Main.MinValuePrecisionScale(18, 6) Then If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MinValuePrecisionScale(18, 6)
            Value = PropertyModify("quantity", Value)
            If _quantity <> Value Then dummy = True
            If dummy Then
                _quantity = Value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    Dim _rule_type As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property rule_type() As String
        Get
            Return _rule_type
        End Get
        Set(ByVal Value As String)
            Dim dummy As Boolean = False
            ' Text longer than 100 characters keeps its first 100, so a 130-character value is cut
            ' to 100. The flag is also set, so a truncated value is stored and notified even if it
            ' matches the current one.
            If Not Value Is Nothing AndAlso Value.Length > 100 Then Value = Value.Substring(0, 100) : dummy = True
            Value = PropertyModify("rule_type", Value)
            If Value Is Nothing Then
                If Not _rule_type Is Nothing Then dummy = True
            ElseIf Not Value.Equals(_rule_type) Then
                dummy = True
            End If
            If dummy Then
                _rule_type = Value
                PropertyHasChanged("rule_type")
            End If
        End Set
    End Property
    Dim _rule_args As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property rule_args() As String
        Get
            Return _rule_args
        End Get
        Set(ByVal Value As String)
            Dim dummy As Boolean = False
            ' Same handling as rule_type, with a 1000-character limit.
            If Not Value Is Nothing AndAlso Value.Length > 1000 Then Value = Value.Substring(0, 1000) : dummy = True
            Value = PropertyModify("rule_args", Value)
            If Value Is Nothing Then
                If Not _rule_args Is Nothing Then dummy = True
            ElseIf Not Value.Equals(_rule_args) Then
                dummy = True
            End If
            If dummy Then
                _rule_args = Value
                PropertyHasChanged("rule_args")
            End If
        End Set
    End Property
    Dim _is_subgroup As Boolean
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property is_subgroup() As Boolean
        Get
            Return _is_subgroup
        End Get
        Set(ByVal Value As Boolean)
            Dim dummy As Boolean = False
            Value = PropertyModify("is_subgroup", Value)
            If _is_subgroup <> Value Then dummy = True
            If dummy Then
                _is_subgroup = Value
                PropertyHasChanged("is_subgroup")
            End If
        End Set
    End Property
#End Region

#Region "Serialization Stuff"
    ''' <summary>
    ''' Maps each accepted dictionary key to its expected type for SanitizeDictionary. The Rule,
    ''' Group and Stock keys carry the same nullable integer type as their id columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(8)
        dict("rulecheckno") = GetType(Integer)
        dict("ruleno") = GetType(Nullable(Of Integer))
        dict("Rule") = GetType(Nullable(Of Integer))
        dict("groupno") = GetType(Nullable(Of Integer))
        dict("Group") = GetType(Nullable(Of Integer))
        dict("stockno") = GetType(Nullable(Of Integer))
        dict("Stock") = GetType(Nullable(Of Integer))
        dict("quantity") = GetType(Decimal)
        dict("rule_type") = GetType(String)
        dict("rule_args") = GetType(String)
        dict("is_subgroup") = GetType(Boolean)
        Return dict
    End Function
    ''' <summary>
    ''' Runs an incoming dictionary through DDbase.SanitizeDictionary with this entity's field map.
    ''' _FromDictionary calls it when its sanitize argument is True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes straight into the backing fields and skips the setters, so no PropertyModify,
    ''' clamping, truncation, existence check or change notification happens here. An absent key
    ''' leaves its field as it was, and DBNull gives 0, Nothing or False depending on the column
    ''' type.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim v As Object = Nothing
        If dict.TryGetValue("rulecheckno", v) Then
            If v Is DBNull.Value Then _rulecheckno = 0 Else _rulecheckno = v
        End If
        If dict.TryGetValue("ruleno", v) Then
            If v Is DBNull.Value Then _ruleno = Nothing Else _ruleno = v
        End If
        If dict.TryGetValue("groupno", v) Then
            If v Is DBNull.Value Then _groupno = Nothing Else _groupno = v
        End If
        If dict.TryGetValue("stockno", v) Then
            If v Is DBNull.Value Then _stockno = Nothing Else _stockno = v
        End If
        If dict.TryGetValue("quantity", v) Then
            If v Is DBNull.Value Then _quantity = 0 Else _quantity = v
        End If
        If dict.TryGetValue("rule_type", v) Then
            If v Is DBNull.Value Then _rule_type = Nothing Else _rule_type = v
        End If
        If dict.TryGetValue("rule_args", v) Then
            If v Is DBNull.Value Then _rule_args = Nothing Else _rule_args = v
        End If
        If dict.TryGetValue("is_subgroup", v) Then
            ' Assigning Nothing to a Boolean gives False, so a DBNull flag reads as False.
            If v Is DBNull.Value Then _is_subgroup = Nothing Else _is_subgroup = v
        End If
    End Sub
    ''' <summary>
    ''' Returns only the column values, under the same keys _FromDictionary reads, and leaves out
    ''' the loaded related objects. Empty nullable ids come out as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(8)
        dict("rulecheckno") = _rulecheckno
        dict("ruleno") = _ruleno
        dict("groupno") = _groupno
        dict("stockno") = _stockno
        dict("quantity") = _quantity
        dict("rule_type") = _rule_type
        dict("rule_args") = _rule_args
        dict("is_subgroup") = _is_subgroup
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and a column absent from colidx leaves its
    ''' field untouched. As in _FromDictionary, the setters are bypassed.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("rulecheckno", idx) Then
            If reader.IsDBNull(idx) Then _rulecheckno = 0 Else _rulecheckno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("ruleno", idx) Then
            If reader.IsDBNull(idx) Then _ruleno = Nothing Else _ruleno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("groupno", idx) Then
            If reader.IsDBNull(idx) Then _groupno = Nothing Else _groupno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then _stockno = Nothing Else _stockno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("quantity", idx) Then
            ' Reader values above the maximum bound are capped, even though the setter skips
            ' clamping while loading. Values are not raised to the minimum here.
            If reader.IsDBNull(idx) Then _quantity = 0 Else _quantity = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(18, 6))
        End If
        If colidx.TryGetValue("rule_type", idx) Then
            If reader.IsDBNull(idx) Then _rule_type = Nothing Else _rule_type = reader.GetString(idx)
        End If
        If colidx.TryGetValue("rule_args", idx) Then
            If reader.IsDBNull(idx) Then _rule_args = Nothing Else _rule_args = reader.GetString(idx)
        End If
        If colidx.TryGetValue("is_subgroup", idx) Then
            ' A null flag column reads as False.
            If reader.IsDBNull(idx) Then _is_subgroup = Nothing Else _is_subgroup = reader.GetBoolean(idx)
        End If
    End Sub
#End Region

End Class
End Namespace
