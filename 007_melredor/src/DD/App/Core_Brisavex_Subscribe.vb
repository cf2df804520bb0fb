' Maps one row of CORE_BRISAVEX_SUBSCRIBE onto a change-tracked object. Each setter passes its
' value through PropertyModify and calls PropertyHasChanged only when the stored value actually
' differs. For each of entityno, supplierno and invoiceno, setting the key drops the cached
' object, loadX fills it from the _ddx context, and the Entity, Supplier and Invoice getters load
' it on demand when __AutoLoad is on. Rows come in through _FromSQLReader or _FromDictionary,
' which write the backing fields directly without notifications or existence checks, and go out
' through _ToDictionary. _Fields and _SanitizeDictionary give the column-to-type map used when a
' dictionary is sanitized before loading.
Imports Newtonsoft.Json
Imports melredor.App
Imports melredor.Supplier
Imports melredor.Invoice

Namespace DD.App
''' <summary>
''' One row of CORE_BRISAVEX_SUBSCRIBE keyed by subno. It has three optional links (entity type,
''' supplier, invoice), each kept as a nullable key plus a lazily loaded object.
''' </summary>
<Serializable(),System.Runtime.Serialization.DataContract()> _
Public Class Core_Brisavex_Subscribe
    Inherits DDbase
    #Region "Standard"
    ''' <summary>
    ''' These overrides give the base type the table name, the key value and the key column name;
    ''' they are excluded from data-contract output because subno is already a data member.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "CORE_BRISAVEX_SUBSCRIBE"
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return subno
        End Get
        Set(ByVal v As Object)
            ' Goes through the subno setter, so a key set here also passes through PropertyModify
            ' and is reported as a change; v is converted to Integer at this point, so a value
            ' that can't be converted throws here.
            subno = v
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "subno"
        End Get
    End Property
    Public ReadOnly Property subno_NiceID() As String
        Get
            ' Never Nothing, because subno is a plain Integer, so an unset key shows as "0".
            Return subno.ToString()
        End Get
    End Property
    #End Region
    ''' <summary>
    ''' Backing field for the primary key; the dictionary and reader loaders write it directly,
    ''' bypassing the setter.
    ''' </summary>
    Private _subno As Integer
    'INTEGER|4|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property subno() As Integer
        Get
            Return _subno
        End Get
        Set(ByVal value As Integer)
            Dim hasChanged As Boolean = False
            ' PropertyModify may replace the incoming value, and its returned value is the one
            ' compared with the current field and stored.
            value = PropertyModify("subno", value)

            ' Only a real difference is stored and announced, so assigning the same number again
            ' raises no PropertyHasChanged.
            If _subno <> value Then
                hasChanged = True
            End If

            If (hasChanged) Then
                _subno = value
                ' The field is updated before PropertyHasChanged is called, so anything it
                ' triggers sees the new subno.
                Me.PropertyHasChanged("subno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable key of the linked CORE_BRISAVEX_ENTITYTYPE row; Nothing means no link, and the
    ''' setter never keeps 0.
    ''' </summary>
    Private _entityno As Integer?
    'INTEGER|4|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property entityno() As Integer?
        Get
            Return _entityno
        End Get
        Set(ByVal value As Integer?)
            ' 0 is treated as no link and stored as Nothing; when value is already Nothing the
            ' comparison yields Nothing, which If treats as False, so it stays Nothing.
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("entityno", value)
            ' Nothing replacing Nothing is no change, and any other pair is compared with Equals;
            ' for example, 4 replacing 4 is no change, while 4 replacing Nothing is.
            If value Is Nothing Then
                If _entityno IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_entityno) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                ' The lookup runs only when a context is attached, the new value is not Nothing,
                ' the context is not loading, and __checkForeignExists is on. A missing row throws
                ' DatabaseNotFoundException before anything is assigned, so the old key and cached
                ' object stay as they were.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And Me.__checkForeignExists Then
                    If Not _ddx.Exists(Of Core_Brisavex_Entitytype)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("CORE_BRISAVEX_ENTITYTYPE #{0} Does Not Exist In Database [Core_Brisavex_Subscribe]", value))
                    End If
                End If
                ' Dropping the cached object before storing the new key stops Entity from
                ' returning the row of the previous key; the next read loads the new one.
                _Entity = Nothing
                _entityno = value
                Me.PropertyHasChanged("entityno")
            End If
        End Set
    End Property

    <JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Entity() As Core_Brisavex_Entitytype
        Get
            ' With no key there is no linked object, and no load is attempted.
            If _entityno Is Nothing Then Return Nothing
            If _Entity Is Nothing Then
                ' With __AutoLoad on, loadEntity fills _Entity, but if no _ddx context is attached
                ' it returns quietly and this getter gives Nothing even though a key is set. With
                ' __AutoLoad off, the caller must call loadEntity first or get an exception.
                If __AutoLoad Then
                    loadEntity()
                Else
                    Throw New Exception("Attempted to access Entity before calling loadEntity [CORE_BRISAVEX_ENTITYTYPE]")
                End If
            End If
            Return _Entity
        End Get
    End Property
    Public ReadOnly Property entityno_NiceID() As String
        Get
            ' Returns Nothing rather than an empty string when there is no link.
            If entityno Is Nothing Then Return Nothing
            Return entityno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Cached linked object; the entityno setter clears it, but _FromDictionary and _FromSQLReader
    ''' leave it in place when they change the key.
    ''' </summary>
    Private _Entity As Core_Brisavex_Entitytype = Nothing
    ''' <summary>
    ''' Reports only whether an object is held; it does not check that the object's key matches
    ''' entityno.
    ''' </summary>
    Public Function isloadedEntity() As Boolean
        If _Entity Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadEntity()
        _Entity = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch, and cached picks dd.LoadCached over dd.Load. Without a context,
    ''' the call returns silently in AutoLoad mode and throws otherwise.
    ''' </summary>
    Public Sub loadEntity(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dd = _ddx
        If dd Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadEntity")
        End If

        If _entityno Is Nothing Then
            _Entity = Nothing
        Else
            ' A fetch happens when nothing is held, when reload is set, or when the held object's
            ' key differs from _entityno. For example, holding type 5 while _entityno is 7, as
            ' after _FromDictionary, fetches type 7; holding 7 with reload False keeps the object.
            If _Entity Is Nothing OrElse reload OrElse _Entity.__primarykey <> _entityno Then
                If cached Then
                    _Entity = dd.LoadCached(Of Core_Brisavex_Entitytype)(_entityno)
                Else
                    _Entity = dd.Load(Of Core_Brisavex_Entitytype)(_entityno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links an object the caller already has, setting both the cached object and the key without
    ''' calling PropertyModify or checking the database.
    ''' </summary>
    Public Sub setEntity(ob As Core_Brisavex_Entitytype)
        Dim haschanged As Boolean
        ' The first change flag comes from object identity; it decides the outcome only when ob is
        ' Nothing, since a non-null ob is judged by key below.
        If isloadedEntity() Then
            If Not Entity Is ob Then haschanged = True Else haschanged = False
        Else
            haschanged = True
        End If
        _Entity = ob

        ' Clearing sets the key to Nothing and keeps the identity-based flag from above.
        If ob Is Nothing Then
            _entityno = Nothing
        Else
            ' If the current key equals the object's primary key, no notification is raised even
            ' for a different instance (key 12 and an object with key 12). Otherwise the key is
            ' converted with Convert.ToInt32 and entityno is reported changed.
            If Not _entityno Is Nothing AndAlso _entityno = ob.__primarykey Then
                haschanged = False
            Else
                _entityno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If

        End If
        ' The notification names the key property entityno, not Entity.
        If haschanged Then Me.PropertyHasChanged("entityno")
    End Sub
    ''' <summary>
    ''' Plain integer column; like subno it cannot be Nothing, so a DBNull from a loader becomes 0.
    ''' </summary>
    Private _local_id As Integer
    'INTEGER|4|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property local_id() As Integer
        Get
            Return _local_id
        End Get
        Set(ByVal value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("local_id", value)

            If _local_id <> value Then
                hasChanged = True
            End If

            If (hasChanged) Then
                _local_id = value
                Me.PropertyHasChanged("local_id")
            End If
        End Set
    End Property
    Private _remote_id As String
    'varchar|256|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property remote_id() As String
        Get
            Return _remote_id
        End Get
        Set(ByVal value As String)

            Dim hasChanged As Boolean = False
            ' Values longer than 255 characters are cut to their first 255; for example, a
            ' 300-character id keeps characters 1 to 255. A cut always counts as a change, so
            ' PropertyHasChanged fires even if the shortened text equals the stored one.
            If value IsNot Nothing AndAlso value.Length() > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If

            ' PropertyModify receives the truncated text, not the original.
            value = PropertyModify("remote_id", value)

            If value Is Nothing Then
                If _remote_id IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_remote_id) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                _remote_id = value
                Me.PropertyHasChanged("remote_id")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable timestamp; this class applies no range check or time-zone conversion.
    ''' </summary>
    Private _received_datetime As DateTime?
    'DATETIME|8|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property received_datetime() As DateTime?
        Get
            Return _received_datetime
        End Get
        Set(ByVal value As DateTime?)
            Dim hasChanged As Boolean = False
            ' DateTime equality compares ticks only, so the same ticks with a different
            ' DateTimeKind count as unchanged and are not stored.
            value = PropertyModify("received_datetime", value)
            If value Is Nothing Then
                If _received_datetime IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_received_datetime) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                _received_datetime = value
                Me.PropertyHasChanged("received_datetime")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Large text column with no length cap in the setter, unlike remote_id and invoice_unique_id.
    ''' </summary>
    Private _payload As String
    'varchar|104857600|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property payload() As String
        Get
            Return _payload
        End Get
        Set(ByVal value As String)

            Dim hasChanged As Boolean = False

            ' String.Equals is ordinal here, so a change in letter case alone is stored and
            ' reported.
            value = PropertyModify("payload", value)

            If value Is Nothing Then
                If _payload IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_payload) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                _payload = value
                Me.PropertyHasChanged("payload")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable key of the linked CRMASTER row, exposed as Supplier; 0 and Nothing both mean no
    ''' supplier.
    ''' </summary>
    Private _supplierno As Integer?
    'INTEGER|4|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property supplierno() As Integer?
        Get
            Return _supplierno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("supplierno", value)
            If value Is Nothing Then
                If _supplierno IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_supplierno) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                ' Same guarded existence check as entityno but against Crmaster; for example,
                ' setting 300 while __checkForeignExists is on and CRMASTER has no row 300 throws
                ' before anything is stored.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And Me.__checkForeignExists Then
                    If Not _ddx.Exists(Of Crmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Core_Brisavex_Subscribe]", value))
                    End If
                End If
                ' Clears the cached supplier so the Supplier getter fetches the row for the new
                ' key.
                _Supplier = Nothing
                _supplierno = value
                Me.PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    <JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Supplier() As Crmaster
        Get
            ' Follows the Entity pattern: no key gives Nothing, and a missing object is loaded
            ' under __AutoLoad or else the getter throws.
            If _supplierno Is Nothing Then Return Nothing
            If _Supplier Is Nothing Then
                If __AutoLoad Then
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
            If supplierno Is Nothing Then Return Nothing
            Return supplierno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Cached supplier object, valid only while its key matches _supplierno; loadSupplier checks
    ''' that match.
    ''' </summary>
    Private _Supplier As Crmaster = Nothing
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    ''' <summary>
    ''' cached = True goes through dd.LoadCached, otherwise dd.Load; whatever that call returns is
    ''' stored as _Supplier.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dd = _ddx
        If dd Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadSupplier")
        End If

        If _supplierno Is Nothing Then
            _Supplier = Nothing
        Else
            ' No fetch happens when the held supplier's key already equals _supplierno and reload
            ' is False.
            If _Supplier Is Nothing OrElse reload OrElse _Supplier.__primarykey <> _supplierno Then
                If cached Then
                    _Supplier = dd.LoadCached(Of Crmaster)(_supplierno)
                Else
                    _Supplier = dd.Load(Of Crmaster)(_supplierno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the supplier and its key together, bypassing PropertyModify and the CRMASTER existence
    ''' check that the supplierno setter performs.
    ''' </summary>
    Public Sub setSupplier(ob As Crmaster)
        Dim haschanged As Boolean
        If isloadedSupplier() Then
            If Not Supplier Is ob Then haschanged = True Else haschanged = False
        Else
            haschanged = True
        End If
        _Supplier = ob

        If ob Is Nothing Then
            _supplierno = Nothing
        Else
            ' A different instance with the same key keeps the key and raises no notification,
            ' though the new instance replaces the cached one.
            If Not _supplierno Is Nothing AndAlso _supplierno = ob.__primarykey Then
                haschanged = False
            Else
                _supplierno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If

        End If
        If haschanged Then Me.PropertyHasChanged("supplierno")
    End Sub
    ''' <summary>
    ''' Nullable key of the linked INV_INVOICE row, exposed as Invoice; the setter turns 0 into
    ''' Nothing.
    ''' </summary>
    Private _invoiceno As Integer?
    'INTEGER|4|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(ByVal value As Integer?)
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("invoiceno", value)
            If value Is Nothing Then
                If _invoiceno IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_invoiceno) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                ' Existence is checked against Inv_Invoice under the same four conditions as the
                ' other links; while _ddx._loading is set, the key is accepted unchecked.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And Me.__checkForeignExists Then
                    If Not _ddx.Exists(Of Inv_Invoice)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Core_Brisavex_Subscribe]", value))
                    End If
                End If
                ' The cached invoice is cleared only after the existence check passes, so a
                ' rejected key leaves the previous link intact.
                _Invoice = Nothing
                _invoiceno = value
                Me.PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property

    <JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Invoice() As Inv_Invoice
        Get
            ' With an invoice key set, no context and AutoLoad on, this gives Nothing, since
            ' loadInvoice returns early.
            If _invoiceno Is Nothing Then Return Nothing
            If _Invoice Is Nothing Then
                If __AutoLoad Then
                    loadInvoice()
                Else
                    Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                End If
            End If
            Return _Invoice
        End Get
    End Property
    Public ReadOnly Property invoiceno_NiceID() As String
        Get
            If invoiceno Is Nothing Then Return Nothing
            Return invoiceno.ToString()
        End Get
    End Property
    Private _Invoice As Inv_Invoice = Nothing
    Public Function isloadedInvoice() As Boolean
        If _Invoice Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadInvoice()
        _Invoice = Nothing
    End Sub
    ''' <summary>
    ''' Same rules as loadEntity: fetch when nothing is held, on reload, or when the held invoice's
    ''' key differs.
    ''' </summary>
    Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dd = _ddx
        If dd Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadInvoice")
        End If

        If _invoiceno Is Nothing Then
            _Invoice = Nothing
        Else
            ' For example, holding invoice 40 with _invoiceno 40 and reload False does nothing,
            ' while reload True fetches 40 again even though the key is unchanged.
            If _Invoice Is Nothing OrElse reload OrElse _Invoice.__primarykey <> _invoiceno Then
                If cached Then
                    _Invoice = dd.LoadCached(Of Inv_Invoice)(_invoiceno)
                Else
                    _Invoice = dd.Load(Of Inv_Invoice)(_invoiceno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links an Inv_Invoice object directly; passing Nothing clears both the key and the cached
    ''' invoice.
    ''' </summary>
    Public Sub setInvoice(ob As Inv_Invoice)
        Dim haschanged As Boolean
        If isloadedInvoice() Then
            If Not Invoice Is ob Then haschanged = True Else haschanged = False
        Else
            haschanged = True
        End If
        _Invoice = ob

        If ob Is Nothing Then
            _invoiceno = Nothing
        Else
            If Not _invoiceno Is Nothing AndAlso _invoiceno = ob.__primarykey Then
                haschanged = False
            Else
                _invoiceno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If

        End If
        If haschanged Then Me.PropertyHasChanged("invoiceno")
    End Sub
    ''' <summary>
    ''' Text id capped at 64 characters by the setter.
    ''' </summary>
    Private _invoice_unique_id As String
    'varchar|64|0
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property invoice_unique_id() As String
        Get
            Return _invoice_unique_id
        End Get
        Set(ByVal value As String)

            Dim hasChanged As Boolean = False
            ' Longer input keeps its first 64 characters and is always reported as changed; for
            ' example, a 70-character id stores characters 1 to 64.
            If value IsNot Nothing AndAlso value.Length() > 64 Then
                value = value.Substring(0, 64)
                hasChanged = True
            End If

            value = PropertyModify("invoice_unique_id", value)

            If value Is Nothing Then
                If _invoice_unique_id IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_invoice_unique_id) Then
                hasChanged = True
            End If

            If (hasChanged) Then
                _invoice_unique_id = value
                Me.PropertyHasChanged("invoice_unique_id")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Name-to-type map of the fields, including the navigation names Entity, Supplier and Invoice,
    ''' each given the type of its key. fieldCount only sets the dictionary's starting capacity,
    ''' which grows as the twelve entries are added.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Const fieldCount As Integer = 9
        Dim f As New Dictionary(Of String, Type)(fieldCount)
        f.Add("subno", GetType(Integer))
        f.Add("entityno", GetType(Nullable(Of Integer)))
        f.Add("Entity", GetType(Nullable(Of Integer)))
        f.Add("local_id", GetType(Integer))
        f.Add("remote_id", GetType(String))
        f.Add("received_datetime", GetType(Nullable(Of DateTime)))
        f.Add("payload", GetType(String))
        f.Add("supplierno", GetType(Nullable(Of Integer)))
        f.Add("Supplier", GetType(Nullable(Of Integer)))
        f.Add("invoiceno", GetType(Nullable(Of Integer)))
        f.Add("Invoice", GetType(Nullable(Of Integer)))
        f.Add("invoice_unique_id", GetType(String))
        Return f
    End Function
    ''' <summary>
    ''' Hands the input to the inherited SanitizeDictionary together with this type's field map and
    ''' returns its result.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes values straight into the backing fields. Keys missing from dict leave their field as
    ''' it was, and DBNull clears it. No setter logic runs, so there is no PropertyModify,
    ''' truncation, zero-to-Nothing step, existence check or notification, and cached linked objects
    ''' are kept.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' With sanitize on, dict is replaced by the result of _SanitizeDictionary before any field
        ' is read.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("subno", o) Then
            If o Is DBNull.Value Then
                ' Assigning Nothing to an Integer field stores 0, so a null subno loads as 0.
                _subno = Nothing
            Else
                _subno = CInt(o)
            End If
        End If
        If dict.TryGetValue("entityno", o) Then
            If o Is DBNull.Value Then
                _entityno = Nothing
            Else
                ' DirectCast to Integer? unboxes only a boxed Integer, so a boxed Long or other
                ' numeric type throws InvalidCastException; subno and local_id use CInt, which
                ' converts instead.
                _entityno = DirectCast(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("local_id", o) Then
            If o Is DBNull.Value Then
                _local_id = Nothing
            Else
                _local_id = CInt(o)
            End If
        End If
        If dict.TryGetValue("remote_id", o) Then
            If o Is DBNull.Value Then
                _remote_id = Nothing
            Else
                _remote_id = CStr(o)
            End If
        End If
        If dict.TryGetValue("received_datetime", o) Then
            If o Is DBNull.Value Then
                _received_datetime = Nothing
            Else
                ' Also a DirectCast, so the value must already be a boxed DateTime; a date held as
                ' text throws rather than being parsed.
                _received_datetime = DirectCast(o, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("payload", o) Then
            If o Is DBNull.Value Then
                _payload = Nothing
            Else
                _payload = CStr(o)
            End If
        End If
        If dict.TryGetValue("supplierno", o) Then
            If o Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = DirectCast(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("invoiceno", o) Then
            If o Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = DirectCast(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("invoice_unique_id", o) Then
            If o Is DBNull.Value Then
                _invoice_unique_id = Nothing
            Else
                _invoice_unique_id = CStr(o)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the nine stored columns under their column names; linked objects are not included. An
    ''' unset nullable boxes to Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Const fieldCount As Integer = 9
        Dim dict As New Dictionary(Of String, Object)(fieldCount)
        dict("subno") = _subno
        dict("entityno") = _entityno
        dict("local_id") = _local_id
        dict("remote_id") = _remote_id
        dict("received_datetime") = _received_datetime
        dict("payload") = _payload
        dict("supplierno") = _supplierno
        dict("invoiceno") = _invoiceno
        dict("invoice_unique_id") = _invoice_unique_id
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader, so the query's column order doesn't
    ''' matter, and columns it lacks leave their fields unchanged. The typed getters need the
    ''' provider to return Int32, String and DateTime for these columns, and like _FromDictionary
    ''' this bypasses the setters and notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("subno", i) Then
            If reader.IsDBNull(i) Then
                ' A null key reads as 0 because _subno is a plain Integer.
                _subno = Nothing
            Else
                _subno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("entityno", i) Then
            If reader.IsDBNull(i) Then
                _entityno = Nothing
            Else
                ' A stored 0 stays 0 here rather than becoming Nothing as it would through the
                ' setter.
                _entityno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("local_id", i) Then
            If reader.IsDBNull(i) Then
                _local_id = Nothing
            Else
                _local_id = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("remote_id", i) Then
            If reader.IsDBNull(i) Then
                _remote_id = Nothing
            Else
                _remote_id = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("received_datetime", i) Then
            If reader.IsDBNull(i) Then
                _received_datetime = Nothing
            Else
                _received_datetime = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("payload", i) Then
            If reader.IsDBNull(i) Then
                _payload = Nothing
            Else
                _payload = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("supplierno", i) Then
            If reader.IsDBNull(i) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("invoiceno", i) Then
            If reader.IsDBNull(i) Then
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("invoice_unique_id", i) Then
            If reader.IsDBNull(i) Then
                _invoice_unique_id = Nothing
            Else
                _invoice_unique_id = reader.GetString(i)
            End If
        End If
    End Sub
End Class
End Namespace
