' Holds one row of the DBFORECASTOPPORTUNITIES table as a change-tracked object keyed by
' forecastno. Each property setter first normalises its value (decimal bounds, string length, zero
' customer number), then lets PropertyModify adjust it, and only stores it and calls
' PropertyHasChanged when it really differs. The custno key is tied to a lazily loaded Dbmaster
' held in _Cust, which is filled through loadCust on the _ddx context. _FromDictionary,
' _ToDictionary and _FromSQLReader move data in and out by writing the private fields directly, so
' none of the setter rules or notifications run on those paths.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer

''' <summary>
''' Only members marked DataMember join the data contract; the double-underscore members and the
''' related Cust object carry IgnoreDataMember, so they stay out of serialized payloads.
''' </summary>
<Serializable(), DataContractAttribute()> _
Public Class Dbforecastopportunities
    Inherits DDbase


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBFORECASTOPPORTUNITIES"
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through forecastno, so setting the key this way also runs PropertyModify
    ''' and raises the change notification; the Object value is converted to Integer on assignment
    ''' and throws if it cannot be.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return forecastno
        End Get
        Set(ByVal value As Object)
            forecastno = value
        End Set
    End Property

    ''' <summary>
    ''' The returned name matches the "forecastno" key used in _ToDictionary, _FromDictionary and
    ''' _FromSQLReader.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "forecastno"
        End Get
    End Property

    ''' <summary>
    ''' A new or unset row gives "0", because the Integer field defaults to 0.
    ''' </summary>
    Public ReadOnly Property forecastno_NiceID() As String
        Get
            Return forecastno.ToString
        End Get
    End Property

    Private _forecastno As Integer
    ''' <summary>
    ''' Every setter in this class follows the same shape: PropertyModify may replace the value
    ''' first, and the field is stored and PropertyHasChanged raised only when the result differs
    ''' from the current field, so assigning the current value again is silent.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property forecastno() As Integer
        Get
            Return _forecastno
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("forecastno", value)
            If _forecastno <> value Then hc = True

            If hc Then
                _forecastno = value
                PropertyHasChanged("forecastno")
            End If
        End Set
    End Property

    Private _amount As Decimal
    <DataMember()> _
    Public Overridable Property amount() As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            Dim hc As Boolean = False

            ' Clamps to the bounds Main returns for precision 12, scale 2, but only when no
            ' context is attached or it is not loading; while _ddx._loading is True an
            ' out-of-range value passes through unchanged. The clamp runs before PropertyModify,
            ' so whatever PropertyModify returns is stored without another bound check.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
            End If

            value = PropertyModify("amount", value)
            If _amount <> value Then hc = True

            If hc Then
                _amount = value
                PropertyHasChanged("amount")
            End If
        End Set
    End Property

    Private _assigned As Integer
    <DataMember()> _
    Public Overridable Property assigned() As Integer
        Get
            Return _assigned
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("assigned", value)
            If _assigned <> value Then hc = True

            If hc Then
                _assigned = value
                PropertyHasChanged("assigned")
            End If
        End Set
    End Property

    Private _branchno As Integer
    <DataMember()> _
    Public Overridable Property branchno() As Integer
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("branchno", value)
            If _branchno <> value Then hc = True

            If hc Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    Private _commitamount As Decimal
    <DataMember()> _
    Public Overridable Property commitamount() As Decimal
        Get
            Return _commitamount
        End Get
        Set(ByVal value As Decimal)
            Dim hc As Boolean = False

            ' Same 12,2 bounds and loading exception as amount.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
            End If

            value = PropertyModify("commitamount", value)
            If _commitamount <> value Then hc = True

            If hc Then
                _commitamount = value
                PropertyHasChanged("commitamount")
            End If
        End Set
    End Property

    Private _custno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property custno() As Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim hc As Boolean = False

            ' A customer number of 0 is stored as no customer. When value is already Nothing, the
            ' comparison with 0 yields Nothing, which If treats as False, so Nothing passes
            ' through.
            If (value = 0) Then value = Nothing


            value = PropertyModify("custno", value)
            ' Nothing is compared separately because Equals is called on value; a Nothing on
            ' either side counts as a change only when the other side is not Nothing.
            If value Is Nothing Then
                If Not _custno Is Nothing Then hc = True
            Else
                If Not value.Equals(_custno) Then hc = True
            End If

            If hc Then
                ' The existence check in DBMASTER runs only when a context is attached, the new
                ' key is not Nothing, the context is not loading and __checkForeignExists is set.
                ' Because it runs before any assignment, a throw leaves both _custno and any
                ' cached Cust as they were.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbforecastopportunities]", value))
                End If

                ' Drops the cached customer so the next Cust read or loadCust fetches the row for
                ' the new key instead of returning the old one.
                _Cust = Nothing

                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the related Dbmaster row, filled by loadCust or setCust; JsonIgnore and
    ''' IgnoreDataMember keep it out of JSON and data-contract output.
    ''' </summary>
    Private _Cust As melredor.Customer.Dbmaster = Nothing
    <JsonIgnore(), IgnoreDataMember(), ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Cust() As melredor.Customer.Dbmaster
        Get
            ' With no key there is no customer, so Nothing comes back without touching the
            ' context.
            If _custno Is Nothing Then Return Nothing

            ' Loads only when nothing is cached; it does not compare the cached row's key with
            ' _custno the way loadCust does. With __AutoLoad off, callers must call loadCust first
            ' or this throws. With __AutoLoad on and no context, loadCust returns early and the
            ' getter yields Nothing.
            If _Cust Is Nothing Then
                If __AutoLoad Then
                    loadCust()
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If

            Return _Cust
        End Get
    End Property

    Public ReadOnly Property custno_NiceID() As String
        Get
            ' Returns Nothing rather than an empty string when there is no customer; otherwise the
            ' number as text, e.g. 42 gives "42".
            If Me.custno Is Nothing Then Return Nothing
            Dim val As Nullable(Of Integer) = Me.custno
            Return val.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches the current custno.
    ''' </summary>
    Public Function isloadedCust() As Boolean
        If _Cust Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Forgets the cached customer without changing custno, so the next access loads it again.
    ''' </summary>
    Public Sub unloadCust()
        _Cust = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh read even when an object is cached; cached routes the read through
    ''' LoadCached instead of Load on the same context.
    ''' </summary>
    Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddread As MelreDorContext = _ddx
        ' Without a context, auto-load mode quietly leaves the cache as it is, while explicit
        ' loading treats it as an error.
        If ddread Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCust")
        End If

        ' A missing key also clears any cached customer, keeping the cache consistent with
        ' _custno.
        If _custno Is Nothing Then
            _Cust = Nothing
            Exit Sub
        End If

        ' Reads when nothing is cached, when asked to, or when the cached row's key no longer
        ' equals _custno. That can happen after _FromDictionary or _FromSQLReader, which change
        ' _custno without clearing _Cust.
        If _Cust Is Nothing OrElse reload OrElse _Cust.__primarykey <> _custno Then
            If cached Then
                _Cust = ddread.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
            Else
                _Cust = ddread.Load(Of melredor.Customer.Dbmaster)(_custno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the related object and its key together without going through the custno setter, so
    ''' there is no PropertyModify call, no zero-to-Nothing mapping and no existence check. A
    ''' notification is raised only when the key changes or the object is cleared.
    ''' </summary>
    Public Sub setCust(ob As melredor.Customer.Dbmaster)
        Dim hc As Boolean

        ' This identity result decides only the Nothing case. For a non-Nothing ob it is replaced
        ' below by the key comparison. For example, with custno 5, a different Dbmaster instance
        ' with key 5 raises no notification.
        If isloadedCust() Then
            If Cust Is ob Then
                hc = False
            Else
                hc = True
            End If
        Else
            hc = True
        End If
        _Cust = ob

        ' Passing Nothing clears the key. The notification still follows when nothing was cached,
        ' even if custno was already Nothing.
        If ob Is Nothing Then
            _custno = Nothing
        Else
            If Not _custno Is Nothing AndAlso _custno = ob.__primarykey Then
                hc = False
            Else
                ' The Dbmaster key comes back as Object, so it is converted to Integer before
                ' being stored as the foreign key.
                _custno = Convert.ToInt32(ob.__primarykey)
                hc = True
            End If
        End If

        If hc Then
            PropertyHasChanged("custno")
        End If
    End Sub

    Private _datecommited As Nullable(Of Date)
    <DataMember()> _
    Public Overridable Property datecommited() As Nullable(Of Date)
        Get
            Return _datecommited
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim hc As Boolean = False

            ' Same Nothing-aware comparison as custno; Equals on the boxed Date compares the full
            ' date and time value.
            value = PropertyModify("datecommited", value)
            If value Is Nothing Then
                If Not _datecommited Is Nothing Then hc = True
            Else
                If Not value.Equals(_datecommited) Then hc = True
            End If

            If hc Then
                _datecommited = value
                PropertyHasChanged("datecommited")
            End If
        End Set
    End Property

    Private _datestarted As Nullable(Of Date)
    <DataMember()> _
    Public Overridable Property datestarted() As Nullable(Of Date)
        Get
            Return _datestarted
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim hc As Boolean = False

            value = PropertyModify("datestarted", value)
            If value Is Nothing Then
                If Not _datestarted Is Nothing Then hc = True
            Else
                If Not value.Equals(_datestarted) Then hc = True
            End If

            If hc Then
                _datestarted = value
                PropertyHasChanged("datestarted")
            End If
        End Set
    End Property

    Private _leadno As Integer
    <DataMember()> _
    Public Overridable Property leadno() As Integer
        Get
            Return _leadno
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("leadno", value)
            If _leadno <> value Then hc = True

            If hc Then
                _leadno = value
                PropertyHasChanged("leadno")
            End If
        End Set
    End Property

    Private _nextstep As String
    <DataMember()> _
    Public Overridable Property nextstep() As String
        Get
            Return _nextstep
        End Get
        Set(ByVal value As String)
            Dim hc As Boolean = False

            ' Text longer than 255 characters is cut to 255, and hc is forced to True. The later
            ' checks can only set hc, never clear it, so a truncated assignment always stores and
            ' notifies. For example, assigning a 300-character string whose first 255 characters
            ' equal the current value still raises PropertyHasChanged.
            If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : hc = True

            value = PropertyModify("nextstep", value)
            If value Is Nothing Then
                If Not _nextstep Is Nothing Then hc = True
            Else
                If Not value.Equals(_nextstep) Then hc = True
            End If

            If hc Then
                _nextstep = value
                PropertyHasChanged("nextstep")
            End If
        End Set
    End Property

    Private _nota As String
    <DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim hc As Boolean = False

            ' Unlike nextstep and opportunity, no length limit is applied before comparison.
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If Not _nota Is Nothing Then hc = True
            Else
                If Not value.Equals(_nota) Then hc = True
            End If

            If hc Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private _opportunity As String
    <DataMember()> _
    Public Overridable Property opportunity() As String
        Get
            Return _opportunity
        End Get
        Set(ByVal value As String)
            Dim hc As Boolean = False

            ' Same truncation rule as nextstep but at 150 characters, with the same forced
            ' notification after a cut.
            If Not value Is Nothing AndAlso value.Length > 150 Then value = value.Substring(0, 150) : hc = True

            value = PropertyModify("opportunity", value)
            If value Is Nothing Then
                If Not _opportunity Is Nothing Then hc = True
            Else
                If Not value.Equals(_opportunity) Then hc = True
            End If

            If hc Then
                _opportunity = value
                PropertyHasChanged("opportunity")
            End If
        End Set
    End Property

    Private _pipelineno As Integer
    <DataMember()> _
    Public Overridable Property pipelineno() As Integer
        Get
            Return _pipelineno
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("pipelineno", value)
            If _pipelineno <> value Then hc = True

            If hc Then
                _pipelineno = value
                PropertyHasChanged("pipelineno")
            End If
        End Set
    End Property

    Private _probability As Decimal
    <DataMember()> _
    Public Overridable Property probability() As Decimal
        Get
            Return _probability
        End Get
        Set(ByVal value As Decimal)
            Dim hc As Boolean = False

            ' Probability uses the narrower precision 5, scale 2 bounds, with the same loading
            ' exception as the amounts.
            If value > Main.MaxValuePrecisionScale(5, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(5, 2)
            End If
            If value < Main.MinValuePrecisionScale(5, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(5, 2)
            End If

            value = PropertyModify("probability", value)
            If _probability <> value Then hc = True

            If hc Then
                _probability = value
                PropertyHasChanged("probability")
            End If
        End Set
    End Property

    Private _serverno As Integer
    <DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("serverno", value)
            If _serverno <> value Then hc = True

            If hc Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    Private _useredit As Integer
    <DataMember()> _
    Public Overridable Property useredit() As Integer
        Get
            Return _useredit
        End Get
        Set(ByVal value As Integer)
            Dim hc As Boolean = False

            value = PropertyModify("useredit", value)
            If _useredit <> value Then hc = True

            If hc Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property

    Private _weightedamount As Decimal
    <DataMember()> _
    Public Overridable Property weightedamount() As Decimal
        Get
            Return _weightedamount
        End Get
        Set(ByVal value As Decimal)
            Dim hc As Boolean = False

            ' Same 12,2 clamp as amount. Nothing in this class derives this value from amount and
            ' probability; it is stored as given.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 2)
            End If

            value = PropertyModify("weightedamount", value)
            If _weightedamount <> value Then hc = True

            If hc Then
                _weightedamount = value
                PropertyHasChanged("weightedamount")
            End If
        End Set
    End Property


    '~~||FUNCTIONS||
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Maps each field name to its type for DDbase.SanitizeDictionary. It also carries a "Cust"
        ' entry typed as the key's Nullable(Of Integer), which makes 18 entries. The 17 passed in
        ' is only the starting capacity, and the dictionary grows as needed.
        Dim _thash As New Dictionary(Of String, Type)(17)

        _thash("forecastno") = GetType(Integer)
        _thash("amount") = GetType(Decimal)
        _thash("assigned") = GetType(Integer)
        _thash("branchno") = GetType(Integer)
        _thash("commitamount") = GetType(Decimal)
        _thash("custno") = GetType(Nullable(Of Integer))
        _thash("Cust") = GetType(Nullable(Of Integer))
        _thash("datecommited") = GetType(Nullable(Of Date))
        _thash("datestarted") = GetType(Nullable(Of Date))
        _thash("leadno") = GetType(Integer)
        _thash("nextstep") = GetType(String)
        _thash("nota") = GetType(String)
        _thash("opportunity") = GetType(String)
        _thash("pipelineno") = GetType(Integer)
        _thash("probability") = GetType(Decimal)
        _thash("serverno") = GetType(Integer)
        _thash("useredit") = GetType(Integer)
        _thash("weightedamount") = GetType(Decimal)

        Return _thash
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Passes this class's field map to the shared base routine, so _FromDictionary can be
        ' given a sanitized copy before fields are read.
        Return DDbase.SanitizeDictionary(Dbforecastopportunities._Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the private fields directly, so no clamping, truncation, PropertyModify, foreign-key
    ''' check or PropertyHasChanged happens, and a cached Cust is not cleared. Keys that are absent
    ''' leave their fields untouched, so a partial dictionary updates only the fields it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim obj As Object = Nothing

        If dict.TryGetValue("forecastno", obj) Then
            ' DBNull maps to Nothing, which for Integer and Decimal fields means 0 and for
            ' nullable and String fields means no value. CType then converts the boxed value and
            ' throws if it cannot.
            If obj Is DBNull.Value Then
                _forecastno = Nothing
            Else
                _forecastno = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("amount", obj) Then
            If obj Is DBNull.Value Then
                _amount = Nothing
            Else
                _amount = CType(obj, Decimal)
            End If
        End If

        If dict.TryGetValue("assigned", obj) Then
            If obj Is DBNull.Value Then
                _assigned = Nothing
            Else
                _assigned = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("branchno", obj) Then
            If obj Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("commitamount", obj) Then
            If obj Is DBNull.Value Then
                _commitamount = Nothing
            Else
                _commitamount = CType(obj, Decimal)
            End If
        End If

        If dict.TryGetValue("custno", obj) Then
            If obj Is DBNull.Value Then
                _custno = Nothing
            Else
                ' Unlike the setter, a 0 here stays 0 instead of becoming Nothing, and no
                ' existence check is made.
                _custno = CType(obj, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("datecommited", obj) Then
            If obj Is DBNull.Value Then
                _datecommited = Nothing
            Else
                _datecommited = CType(obj, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("datestarted", obj) Then
            If obj Is DBNull.Value Then
                _datestarted = Nothing
            Else
                _datestarted = CType(obj, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("leadno", obj) Then
            If obj Is DBNull.Value Then
                _leadno = Nothing
            Else
                _leadno = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("nextstep", obj) Then
            If obj Is DBNull.Value Then
                _nextstep = Nothing
            Else
                ' Strings from the dictionary are not truncated to the 255 and 150 limits the
                ' setters enforce.
                _nextstep = CType(obj, String)
            End If
        End If

        If dict.TryGetValue("nota", obj) Then
            If obj Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(obj, String)
            End If
        End If

        If dict.TryGetValue("opportunity", obj) Then
            If obj Is DBNull.Value Then
                _opportunity = Nothing
            Else
                _opportunity = CType(obj, String)
            End If
        End If

        If dict.TryGetValue("pipelineno", obj) Then
            If obj Is DBNull.Value Then
                _pipelineno = Nothing
            Else
                _pipelineno = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("probability", obj) Then
            If obj Is DBNull.Value Then
                _probability = Nothing
            Else
                ' No bound is applied on this path, so an out-of-range probability is stored
                ' exactly as given.
                _probability = CType(obj, Decimal)
            End If
        End If

        If dict.TryGetValue("serverno", obj) Then
            If obj Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("useredit", obj) Then
            If obj Is DBNull.Value Then
                _useredit = Nothing
            Else
                _useredit = CType(obj, Integer)
            End If
        End If

        If dict.TryGetValue("weightedamount", obj) Then
            If obj Is DBNull.Value Then
                _weightedamount = Nothing
            Else
                _weightedamount = CType(obj, Decimal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the 17 stored fields under the same keys _FromDictionary reads, so a round trip
    ''' restores them. Missing nullable and string values are stored as Nothing, not DBNull, and the
    ''' related Cust object is left out.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(17)

        dict("forecastno") = _forecastno
        dict("amount") = _amount
        dict("assigned") = _assigned
        dict("branchno") = _branchno
        dict("commitamount") = _commitamount
        dict("custno") = _custno
        dict("datecommited") = _datecommited
        dict("datestarted") = _datestarted
        dict("leadno") = _leadno
        dict("nextstep") = _nextstep
        dict("nota") = _nota
        dict("opportunity") = _opportunity
        dict("pipelineno") = _pipelineno
        dict("probability") = _probability
        dict("serverno") = _serverno
        dict("useredit") = _useredit
        dict("weightedamount") = _weightedamount

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; columns missing from the result set are skipped
    ''' and keep their current values. Like _FromDictionary, this fills fields directly without
    ''' setter logic or notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0

        If colidx.TryGetValue("forecastno", i) Then
            If reader.IsDBNull(i) Then
                _forecastno = Nothing
            Else
                _forecastno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("amount", i) Then
            If reader.IsDBNull(i) Then
                _amount = Nothing
            Else
                ' Only the upper bound is applied on read. A stored value above the 12,2 maximum
                ' comes back as that maximum, while a value below the minimum is kept as read.
                _amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("assigned", i) Then
            If reader.IsDBNull(i) Then
                _assigned = Nothing
            Else
                _assigned = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("commitamount", i) Then
            If reader.IsDBNull(i) Then
                _commitamount = Nothing
            Else
                _commitamount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i) Then
                _custno = Nothing
            Else
                ' A 0 in the column is kept as 0 here, unlike the setter, which turns 0 into
                ' Nothing.
                _custno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("datecommited", i) Then
            If reader.IsDBNull(i) Then
                _datecommited = Nothing
            Else
                ' Both date columns are read with GetDateTime and wrapped as Nullable(Of Date); a
                ' NULL column leaves the field as Nothing.
                _datecommited = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("datestarted", i) Then
            If reader.IsDBNull(i) Then
                _datestarted = Nothing
            Else
                _datestarted = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("leadno", i) Then
            If reader.IsDBNull(i) Then
                _leadno = Nothing
            Else
                _leadno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("nextstep", i) Then
            If reader.IsDBNull(i) Then
                _nextstep = Nothing
            Else
                _nextstep = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("opportunity", i) Then
            If reader.IsDBNull(i) Then
                _opportunity = Nothing
            Else
                _opportunity = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("pipelineno", i) Then
            If reader.IsDBNull(i) Then
                _pipelineno = Nothing
            Else
                _pipelineno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("probability", i) Then
            If reader.IsDBNull(i) Then
                _probability = Nothing
            Else
                ' Probability is capped only at the 5,2 maximum on read, the same way the amount
                ' columns are.
                _probability = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(5, 2))
            End If
        End If

        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                _useredit = Nothing
            Else
                _useredit = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("weightedamount", i) Then
            If reader.IsDBNull(i) Then
                _weightedamount = Nothing
            Else
                ' Same upper-only cap as amount and commitamount, so negative values below the
                ' minimum are read unchanged.
                _weightedamount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If

    End Sub

End Class

End Namespace
