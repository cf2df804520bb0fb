' Maps one row of the INV_3RDPARTY_FINANCE table onto a serialisable object. It holds a name, two
' decimal percentages and three optional integer keys that point to a Dbmaster customer, a GL
' Glaccount and a C_Vattable row. Each key has a cached related object that is loaded lazily
' through the shared _ddx context, either automatically or by an explicit load call. Property
' setters check and normalise incoming values before storing them. The dictionary and data-reader
' loaders write the backing fields directly, so they skip every setter check.
Imports melredor.Customer
Imports melredor.GL
Imports melredor.Common


Namespace DD.Invoice
''' <summary>
''' The entity's storage name, key column and key value are exposed through the DDbase overrides
''' below. These three members are excluded from data-contract serialisation, so only the real
''' columns travel.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Inv_3Rdparty_Finance
    Inherits DDbase
    'TABLENAME: INV_3RDPARTY_FINANCE


    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "INV_3RDPARTY_FINANCE"
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes go through the id property, so a write here still passes through
    ''' PropertyModify and raises the id change notification.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return id
        End Get
        Set(ByVal value As Object)
            id = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "id"
        End Get
    End Property

    ''' <summary>
    ''' Text form of the key, with no formatting; an unset id gives "0".
    ''' </summary>
    Public ReadOnly Property id_NiceID As String
        Get
            Return id.ToString()
        End Get
    End Property


    Private _id As Integer
    ''' <summary>
    ''' Non-nullable key, so a row read as NULL ends up as 0 rather than empty.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False



            ' The value returned by PropertyModify replaces the incoming one, and that result is
            ' what is compared and stored.
            value = PropertyModify("id", value)


            If _id <> value Then changed = True
            If changed Then
                _id = value
                PropertyHasChanged("id")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Optional key to a Dbmaster row. Null means no finance customer.
    ''' </summary>
    Private _finance_customerno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> Public Overridable Property finance_customerno() As Nullable(Of Integer)
        Get
            Return _finance_customerno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero is treated as "no customer" and stored as null. A null input stays null,
            ' because comparing Nothing with 0 is not True in VB.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False


            value = PropertyModify("finance_customerno", value)



            ' Two nulls count as unchanged, and so do two equal numbers. Any other pairing marks a
            ' change.
            If Not value.HasValue Then
                If _finance_customerno.HasValue Then changed = True
            ElseIf Not value.Equals(_finance_customerno) Then
                changed = True
            End If
            If changed Then
                ' The existence lookup runs only when a context is attached, the new key is
                ' non-null, the context is not loading and __checkForeignExists is set. If the key
                ' is missing, the assignment is abandoned by throwing before any field is touched.
                If _ddx IsNot Nothing AndAlso value.HasValue Then
                    If Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_3Rdparty_Finance]", value))
                        End If
                    End If
                End If
                ' Drops the cached customer so the next read of Finance_Customer loads the row
                ' that matches the new key.
                _Finance_Customer = Nothing
                _finance_customerno = value
                PropertyHasChanged("finance_customerno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache of the related Dbmaster row for _finance_customerno. It is cleared whenever the key
    ''' changes through the property setter.
    ''' </summary>
    Private _Finance_Customer As melredor.Customer.Dbmaster = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Finance_Customer() As melredor.Customer.Dbmaster
        Get
            ' With no key the getter returns Nothing and never touches the context.
            If Not _finance_customerno.HasValue Then Return Nothing

            ' On a cache miss it either loads on demand (__AutoLoad) or throws. An auto-load with
            ' no context attached leaves the cache empty, so the getter can still return Nothing
            ' while a key is set.
            If _Finance_Customer Is Nothing Then
                If __AutoLoad Then
                    loadFinance_Customer()
                Else
                    Throw New Exception("Attempted to access Finance_Customer before calling loadFinance_Customer [DBMASTER]")
                End If
            End If
            Return _Finance_Customer
        End Get
    End Property
    ''' <summary>
    ''' Returns null rather than an empty string when there is no key.
    ''' </summary>
    Public ReadOnly Property finance_customerno_NiceID() As String
        Get
            If Not finance_customerno.HasValue Then Return Nothing
            Return finance_customerno.ToString()
        End Get
    End Property
    Public Function isloadedFinance_Customer() As Boolean
        If _Finance_Customer Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadFinance_Customer()
        _Finance_Customer = Nothing
    End Sub
    ''' <summary>
    ''' Fills the cache for the current key. Pass reload to force a fresh read, and cached to use
    ''' the context's LoadCached instead of Load.
    ''' </summary>
    Public Sub loadFinance_Customer(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx = _ddx

        ' Without a context this is a silent no-op in auto-load mode, which keeps the getter from
        ' failing. Otherwise it is a hard error.
        If lddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadFinance_Customer")
            End If
        End If


        If Not _finance_customerno.HasValue Then
            _Finance_Customer = Nothing
            Exit Sub
        End If
        ' The lookup is skipped only when an object is already cached, reload is false and the
        ' cached object's primary key equals the stored key. For example, cached customer 5 with
        ' key 5 is kept, but if the key is now 7 it is fetched again.
        If Not (_Finance_Customer IsNot Nothing AndAlso Not reload AndAlso _Finance_Customer IsNot Nothing AndAlso (_Finance_Customer.__primarykey = _finance_customerno)) Then
            If cached Then
                _Finance_Customer = lddx.LoadCached(Of melredor.Customer.Dbmaster)(_finance_customerno)
            Else
                _Finance_Customer = lddx.Load(Of melredor.Customer.Dbmaster)(_finance_customerno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the related object directly and derives the key from its primary key. This path
    ''' bypasses PropertyModify, the zero-to-null rule and the existence check in the
    ''' finance_customerno setter.
    ''' </summary>
    Public Sub setFinance_Customer(ByVal ob As melredor.Customer.Dbmaster)
        Dim changed As Boolean
        ' The getter call is safe here because the cache is already filled, so it cannot trigger a
        ' load.
        If isloadedFinance_Customer() Then
            If Finance_Customer IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Finance_Customer = ob
        ' Clearing the object always clears the key. The change flag set above stays as it was, so
        ' the notification still fires.
        If ob Is Nothing Then
            _finance_customerno = Nothing
        ElseIf _finance_customerno.HasValue AndAlso _finance_customerno = ob.__primarykey Then
            changed = False
        Else
            ' For example, key 5 and an object with primary key 7 stores 7 and raises a change for
            ' "finance_customerno", not for the object property.
            _finance_customerno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("finance_customerno")
    End Sub


    Private _deposit_perc As Decimal
    ''' <summary>
    ''' Decimal kept within the range given by MaxValuePrecisionScale(12, 2) and
    ''' MinValuePrecisionScale(12, 2).
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property deposit_perc() As Decimal
        Get
            Return _deposit_perc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False

            ' Out-of-range values are clamped to the nearest bound, except while the context is
            ' loading, when they pass through unchanged.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If

            ' Clamping runs before PropertyModify, so whatever PropertyModify returns is stored
            ' as-is.
            value = PropertyModify("deposit_perc", value)


            If _deposit_perc <> value Then changed = True
            If changed Then
                _deposit_perc = value
                PropertyHasChanged("deposit_perc")
            End If
        End Set
    End Property


    Private _fee_perc As Decimal
    ''' <summary>
    ''' Uses the same clamping, loading exemption and change detection as deposit_perc.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property fee_perc() As Decimal
        Get
            Return _fee_perc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False

            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If

            value = PropertyModify("fee_perc", value)


            If _fee_perc <> value Then changed = True
            If changed Then
                _fee_perc = value
                PropertyHasChanged("fee_perc")
            End If
        End Set
    End Property


    Private _name As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False

            ' Text longer than 255 characters is cut to its first 255 characters. For example, a
            ' 300-character input keeps characters 1 to 255.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True

            End If

            value = PropertyModify("name", value)



            ' The comparison is ordinal and case-sensitive via String.Equals, and a null matches
            ' only a null.
            If value Is Nothing Then
                If _name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_name) Then
                changed = True
            End If
            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property


    Private _fee_glaccno As Nullable(Of Integer)
    ''' <summary>
    ''' Optional key to a GL Glaccount row. It follows the same zero-to-null rule, change detection
    ''' and cache clearing as finance_customerno.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property fee_glaccno() As Nullable(Of Integer)
        Get
            Return _fee_glaccno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False


            value = PropertyModify("fee_glaccno", value)



            If Not value.HasValue Then
                If _fee_glaccno.HasValue Then changed = True
            ElseIf Not value.Equals(_fee_glaccno) Then
                changed = True
            End If
            If changed Then
                If _ddx IsNot Nothing AndAlso value.HasValue Then
                    If Not _ddx._loading And __checkForeignExists Then
                        ' The existence check targets Glaccount and runs under the same context,
                        ' loading and __checkForeignExists conditions as the customer key.
                        If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Inv_3Rdparty_Finance]", value))
                        End If
                    End If
                End If
                _Fee_Glacc = Nothing
                _fee_glaccno = value
                PropertyHasChanged("fee_glaccno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache of the Glaccount row for _fee_glaccno. It is cleared whenever the key changes through
    ''' the fee_glaccno setter.
    ''' </summary>
    Private _Fee_Glacc As melredor.GL.Glaccount = Nothing
    <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Fee_Glacc() As melredor.GL.Glaccount
        Get
            If Not _fee_glaccno.HasValue Then Return Nothing

            If _Fee_Glacc Is Nothing Then
                If __AutoLoad Then
                    loadFee_Glacc()
                Else
                    Throw New Exception("Attempted to access Fee_Glacc before calling loadFee_Glacc [GLACCOUNT]")
                End If
            End If
            Return _Fee_Glacc
        End Get
    End Property
    Public ReadOnly Property fee_glaccno_NiceID() As String
        Get
            If Not fee_glaccno.HasValue Then Return Nothing
            Return fee_glaccno.ToString()
        End Get
    End Property
    Public Function isloadedFee_Glacc() As Boolean
        If _Fee_Glacc Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadFee_Glacc()
        _Fee_Glacc = Nothing
    End Sub
    Public Sub loadFee_Glacc(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx = _ddx

        If lddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadFee_Glacc")
            End If
        End If


        If Not _fee_glaccno.HasValue Then
            _Fee_Glacc = Nothing
            Exit Sub
        End If
        ' The cached account is reused only if it is present, reload is false and its primary key
        ' still equals _fee_glaccno.
        If Not (_Fee_Glacc IsNot Nothing AndAlso Not reload AndAlso _Fee_Glacc IsNot Nothing AndAlso (_Fee_Glacc.__primarykey = _fee_glaccno)) Then
            If cached Then
                _Fee_Glacc = lddx.LoadCached(Of melredor.GL.Glaccount)(_fee_glaccno)
            Else
                _Fee_Glacc = lddx.Load(Of melredor.GL.Glaccount)(_fee_glaccno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the account object and key together, bypassing the fee_glaccno setter's checks. Only a
    ''' key that actually moves raises a notification, or clearing a previously loaded or unloaded
    ''' reference.
    ''' </summary>
    Public Sub setFee_Glacc(ByVal ob As melredor.GL.Glaccount)
        Dim changed As Boolean
        If isloadedFee_Glacc() Then
            If Fee_Glacc IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Fee_Glacc = ob
        If ob Is Nothing Then
            _fee_glaccno = Nothing
        ElseIf _fee_glaccno.HasValue AndAlso _fee_glaccno = ob.__primarykey Then
            changed = False
        Else
            _fee_glaccno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("fee_glaccno")
    End Sub


    Private _fee_taxno As Nullable(Of Integer)
    ''' <summary>
    ''' Optional key to a C_Vattable row, handled like the other two foreign keys.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property fee_taxno() As Nullable(Of Integer)
        Get
            Return _fee_taxno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False


            value = PropertyModify("fee_taxno", value)



            If Not value.HasValue Then
                If _fee_taxno.HasValue Then changed = True
            ElseIf Not value.Equals(_fee_taxno) Then
                changed = True
            End If
            If changed Then
                If _ddx IsNot Nothing AndAlso value.HasValue Then
                    If Not _ddx._loading And __checkForeignExists Then
                        ' An existence failure throws DatabaseNotFoundException naming C_VATTABLE
                        ' and the missing key, and leaves _fee_taxno unchanged.
                        If Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Inv_3Rdparty_Finance]", value))
                        End If
                    End If
                End If
                _Fee_Tax = Nothing
                _fee_taxno = value
                PropertyHasChanged("fee_taxno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache of the C_Vattable row for _fee_taxno. It is reset by the fee_taxno setter and replaced
    ''' by setFee_Tax.
    ''' </summary>
    Private _Fee_Tax As melredor.Common.C_Vattable = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Fee_Tax() As melredor.Common.C_Vattable
        Get
            If Not _fee_taxno.HasValue Then Return Nothing

            If _Fee_Tax Is Nothing Then
                If __AutoLoad Then
                    loadFee_Tax()
                Else
                    Throw New Exception("Attempted to access Fee_Tax before calling loadFee_Tax [C_VATTABLE]")
                End If
            End If
            Return _Fee_Tax
        End Get
    End Property
    Public ReadOnly Property fee_taxno_NiceID() As String
        Get
            If Not fee_taxno.HasValue Then Return Nothing
            Return fee_taxno.ToString()
        End Get
    End Property
    Public Function isloadedFee_Tax() As Boolean
        If _Fee_Tax Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadFee_Tax()
        _Fee_Tax = Nothing
    End Sub
    Public Sub loadFee_Tax(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx = _ddx

        If lddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadFee_Tax")
            End If
        End If


        If Not _fee_taxno.HasValue Then
            _Fee_Tax = Nothing
            Exit Sub
        End If
        ' Same reuse rule as the other loaders: an existing object whose key matches is kept
        ' unless reload is requested.
        If Not (_Fee_Tax IsNot Nothing AndAlso Not reload AndAlso _Fee_Tax IsNot Nothing AndAlso (_Fee_Tax.__primarykey = _fee_taxno)) Then
            If cached Then
                _Fee_Tax = lddx.LoadCached(Of melredor.Common.C_Vattable)(_fee_taxno)
            Else
                _Fee_Tax = lddx.Load(Of melredor.Common.C_Vattable)(_fee_taxno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Object-based setter for the tax row. A null argument clears both the key and the cache.
    ''' </summary>
    Public Sub setFee_Tax(ByVal ob As melredor.Common.C_Vattable)
        Dim changed As Boolean
        If isloadedFee_Tax() Then
            If Fee_Tax IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Fee_Tax = ob
        If ob Is Nothing Then
            _fee_taxno = Nothing
        ElseIf _fee_taxno.HasValue AndAlso _fee_taxno = ob.__primarykey Then
            changed = False
        Else
            _fee_taxno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("fee_taxno")
    End Sub


    ''' <summary>
    ''' Builds the name-to-type map used to sanitise incoming dictionaries. It is rebuilt on every
    ''' call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(7)

        fields.Add("id", GetType(Integer))
        fields.Add("finance_customerno", GetType(Nullable(Of Integer)))
        ' The navigation names are listed too, typed as their nullable key.
        fields.Add("Finance_Customer", GetType(Nullable(Of Integer)))
        fields.Add("deposit_perc", GetType(Decimal))
        fields.Add("fee_perc", GetType(Decimal))
        fields.Add("name", GetType(String))
        fields.Add("fee_glaccno", GetType(Nullable(Of Integer)))
        fields.Add("Fee_Glacc", GetType(Nullable(Of Integer)))
        fields.Add("fee_taxno", GetType(Nullable(Of Integer)))
        fields.Add("Fee_Tax", GetType(Nullable(Of Integer)))
        Return fields
    End Function
    ''' <summary>
    ''' Delegates to DDbase.SanitizeDictionary with this entity's field map and returns whatever
    ''' that produces.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Copies values from a dictionary straight into the backing fields. This skips clamping,
    ''' truncation, existence checks, change notifications and cache clearing, so previously loaded
    ''' related objects are not invalidated.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Sanitising happens only on request. Otherwise the raw dictionary values are converted
        ' implicitly on assignment.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim oTemp As Object = Nothing
        If dict.TryGetValue("id", oTemp) Then
            ' A key that is absent leaves its field untouched. A DBNull resets it: id and the
            ' decimals become 0, and the nullable keys and name become null.
            If oTemp Is DBNull.Value Then
                _id = Nothing
            Else
                _id = oTemp
            End If
        End If
        If dict.TryGetValue("finance_customerno", oTemp) Then
            If oTemp Is DBNull.Value Then
                _finance_customerno = Nothing
            Else
                _finance_customerno = oTemp
            End If
        End If
        If dict.TryGetValue("deposit_perc", oTemp) Then
            If oTemp Is DBNull.Value Then
                _deposit_perc = Nothing
            Else
                _deposit_perc = oTemp
            End If
        End If
        If dict.TryGetValue("fee_perc", oTemp) Then
            If oTemp Is DBNull.Value Then
                _fee_perc = Nothing
            Else
                _fee_perc = oTemp
            End If
        End If
        If dict.TryGetValue("name", oTemp) Then
            If oTemp Is DBNull.Value Then
                _name = Nothing
            Else
                _name = oTemp
            End If
        End If
        If dict.TryGetValue("fee_glaccno", oTemp) Then
            If oTemp Is DBNull.Value Then
                _fee_glaccno = Nothing
            Else
                _fee_glaccno = oTemp
            End If
        End If
        If dict.TryGetValue("fee_taxno", oTemp) Then
            If oTemp Is DBNull.Value Then
                _fee_taxno = Nothing
            Else
                _fee_taxno = oTemp
            End If
        End If
    End Sub
    ''' <summary>
    ''' Exports only the seven stored columns, never the cached related objects. Empty nullable keys
    ''' appear as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(7)
        dict.Add("id", _id)
        dict.Add("finance_customerno", _finance_customerno)
        dict.Add("deposit_perc", _deposit_perc)
        dict.Add("fee_perc", _fee_perc)
        dict.Add("name", _name)
        dict.Add("fee_glaccno", _fee_glaccno)
        dict.Add("fee_taxno", _fee_taxno)
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column missing from the map is skipped and
    ''' its field keeps its current value.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = 0
        If colidx.TryGetValue("id", ord) Then
            If reader.IsDBNull(ord) Then
                _id = Nothing
            Else
                _id = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("finance_customerno", ord) Then
            If reader.IsDBNull(ord) Then
                _finance_customerno = Nothing
            Else
                _finance_customerno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("deposit_perc", ord) Then
            If reader.IsDBNull(ord) Then
                _deposit_perc = Nothing
            Else
                ' Only the upper bound is applied on this path, via Math.Min against the same
                ' bound the setter uses.
                _deposit_perc = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("fee_perc", ord) Then
            If reader.IsDBNull(ord) Then
                _fee_perc = Nothing
            Else
                _fee_perc = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("name", ord) Then
            If reader.IsDBNull(ord) Then
                _name = Nothing
            Else
                _name = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("fee_glaccno", ord) Then
            If reader.IsDBNull(ord) Then
                _fee_glaccno = Nothing
            Else
                _fee_glaccno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("fee_taxno", ord) Then
            If reader.IsDBNull(ord) Then
                _fee_taxno = Nothing
            Else
                ' As with the dictionary loader, stored keys arrive without the zero-to-null rule
                ' and without clearing any cached related object.
                _fee_taxno = reader.GetInt32(ord)
            End If
        End If
    End Sub


End Class
End Namespace
