' Maps three database tables to row objects that track changes to their own fields. Each class
' derives from DDbase and reports its table name and key column. Each column is a property whose
' setter runs the value through PropertyModify, compares it with the stored value and calls
' PropertyHasChanged only when it really differs. Rows are filled by _FromSQLReader or
' _FromDictionary, which write the backing fields directly, and _ToDictionary reads the same
' fields back out. Db_Srvce_Contract_Stockgroup also holds two foreign keys whose related objects
' load lazily through the _ddx context and whose setters can check that the target row exists.
Imports melredor.Utils
Imports melredor.Extensions
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.Customer

#Region "Database Structures"

    ' DB_SRVCE_CONTRACT_STOCKGROUP
    '*****************************************************************
    <Serializable>
    <DataContract>
    Public Class Db_Srvce_Contract_Stockgroup
        Inherits DDbase

        Public Sub New()
        End Sub

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "DB_SRVCE_CONTRACT_STOCKGROUP"
            End Get
        End Property


        ''' <summary>
        ''' The getter boxes the Int32 key as Object. The setter goes through the dbsrvcontractgrpno
        ''' property, so PropertyModify and change notification still apply, and a value that CType
        ''' cannot turn into Int32 throws.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey() As Object
            Get
                Return Me.dbsrvcontractgrpno
            End Get
            Set(ByVal value As Object)
                Me.dbsrvcontractgrpno = CType(value, Int32)
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "dbsrvcontractgrpno"
            End Get
        End Property


        ''' <summary>
        ''' Plain string form of the key, so a row whose key was never set gives "0".
        ''' </summary>
        Public ReadOnly Property dbsrvcontractgrpno_NiceID() As String
            Get
                Return dbsrvcontractgrpno.ToString
            End Get
        End Property


        Dim _dbsrvcontractgrpno As Int32
        <DataMember>
        Public Overridable Property dbsrvcontractgrpno() As Int32

            Get
                Return Me._dbsrvcontractgrpno
            End Get
            Set(ByVal value As Int32)
                Dim changed As Boolean = False

                ' PropertyModify may replace the incoming value, and the comparison below uses
                ' whatever it returns.
                value = CType(PropertyModify("dbsrvcontractgrpno", value), Int32)

                If Me._dbsrvcontractgrpno <> value Then
                    changed = True
                End If
                If changed Then
                    Me._dbsrvcontractgrpno = value
                    Me.PropertyHasChanged("dbsrvcontractgrpno")
                End If
            End Set
        End Property

        Dim _service_contractno As Int32?

        <DataMember>
        Public Overridable Property service_contractno() As Int32?

            Get
                Return Me._service_contractno
            End Get
            Set(ByVal value As Int32?)

                ' The inner If yields a Boolean? that is Nothing for a null value and True only
                ' for 0, and GetValueOrDefault turns the Nothing case into False. A caller passing
                ' 0 therefore ends up storing Nothing.
                If If(value Is Nothing, Nothing, value = 0).GetValueOrDefault Then
                    value = Nothing ' stop foreign references using 0 [service_contractno][DB_SRVCE_CONTRACT_STOCKGROUP]
                End If

                Dim changed As Boolean = False
                ' PropertyModify runs after the zero check, so it sees Nothing where the caller
                ' passed 0.
                value = CType(PropertyModify("service_contractno", value), Int32?)
                ' Both null cases are handled separately. A new value against a null field counts
                ' as a change because Equals with a null Nullable returns False, and a null value
                ' only counts when the field held something.
                If Not value Is Nothing Then
                    If Not value.Equals(Me._service_contractno) Then
                        changed = True
                    End If
                Else
                    If Not Me._service_contractno Is Nothing Then
                        changed = True
                    End If
                End If
                If changed Then

                    If Not _ddx Is Nothing Then
                        ' The existence check runs only for a non-null key, only while the context
                        ' is not loading and only when __checkForeignExists is set. Because And
                        ' does not short-circuit, both flags are read every time. On failure the
                        ' exception leaves the key and the cached object untouched.
                        If Not value Is Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                            If Not _ddx.Exists(Of Global.melredor.Customer.Db_Service_Contract)(value) Then
                                Throw New DatabaseNotFoundException("DB_SERVICE_CONTRACT #" & value.ToString & " Does Not Exist In Database [Db_Srvce_Contract_Stockgroup]")
                            End If
                        End If
                    End If

                    ' The cached contract is dropped before the key moves, so a later read loads
                    ' the row for the new key instead of returning the object for the old one.
                    Me._Service_Contract = Nothing ' unload FK table
                    Me._service_contractno = value
                    Me.PropertyHasChanged("service_contractno")
                End If
            End Set
        End Property

        Dim _Service_Contract As Global.melredor.Customer.Db_Service_Contract = Nothing


        ''' <summary>
        ''' With no key this returns Nothing without touching the context. Otherwise an unloaded
        ''' object is fetched through loadService_Contract when __AutoLoad is on, or an exception is
        ''' thrown. With __AutoLoad on but no context, loading returns quietly and this getter gives
        ''' Nothing even though a key is set.
        ''' </summary>
        <JsonIgnore, IgnoreDataMember, Browsable(True)>
        Public Overridable ReadOnly Property Service_Contract() As Global.melredor.Customer.Db_Service_Contract

            Get
                If Not Me._service_contractno.HasValue Then
                    Return Nothing
                End If

                If Me._Service_Contract Is Nothing Then

                    If Me.__AutoLoad Then
                        Me.loadService_Contract(False)
                    Else
                        Throw New Exception("Attempted to access Service_Contract before calling loadService_Contract [DB_SERVICE_CONTRACT]")
                    End If
                End If
                Return Me._Service_Contract
            End Get
        End Property

        Public ReadOnly Property service_contractno_NiceID() As String
            Get
                If Not Me.service_contractno.HasValue Then
                    Return Nothing
                End If
                Return service_contractno.ToString
            End Get
        End Property


        ''' <summary>
        ''' True only while an object is cached. A null key or a key changed through the setter
        ''' gives False until the next load.
        ''' </summary>
        Public Function isloadedService_Contract() As Boolean

            If Me._Service_Contract Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadService_Contract()
            ' unload Service_Contract
            Me._Service_Contract = Nothing
        End Sub

        ''' <summary>
        ''' Steps run in a fixed order. A missing context returns under __AutoLoad or throws
        ''' otherwise. A missing key clears the cache. A cached object is kept unless reload is
        ''' asked for or its key no longer matches the stored one. Only then is the row fetched.
        ''' </summary>
        Public Sub loadService_Contract(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

            ' The local copy shadows the field of the same name for the rest of the method.
            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then

                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadService_Contract")
                End If
            End If

            If Not Me._service_contractno.HasValue Then
                ' no foreign key value
                Me._Service_Contract = Nothing ' unload FK table
                Return
            End If

            If Not Me._Service_Contract Is Nothing Then
                ' The Then branch is empty on purpose: when the condition holds, control falls
                ' through to the fetch below, and only the Else branch returns early. For example,
                ' if key 7 is stored but the cached object has key 5, the fetch runs.
                If reload OrElse Me._Service_Contract Is Nothing OrElse Me._Service_Contract.__primarykey <> Me._service_contractno Then
                Else
                    Return
                End If
            End If

            ' cached picks LoadCached over Load; both are given the nullable key, which is known
            ' to have a value here.
            If cached Then
                Me._Service_Contract = _ddx.LoadCached(Of Global.melredor.Customer.Db_Service_Contract)(Me._service_contractno)
            Else
                Me._Service_Contract = _ddx.Load(Of Global.melredor.Customer.Db_Service_Contract)(Me._service_contractno)
            End If
        End Sub

        ''' <summary>
        ''' Stores the given object and syncs the key from it. Unlike the service_contractno setter,
        ''' it skips PropertyModify, the zero check and the existence check. Notification depends
        ''' mostly on the key. For example, with key 5 stored and a different object whose key is 5
        ''' passed in, changed is first True and then reset to False, so nothing is raised.
        ''' </summary>
        Public Sub setService_Contract(ByVal ob As Global.melredor.Customer.Db_Service_Contract)

            Dim changed As Boolean
            If Me.isloadedService_Contract Then
                ' The getter is reached only after isloadedService_Contract returned True, so it
                ' cannot start a load here.
                If Not Object.ReferenceEquals(Me.Service_Contract, ob) Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If

            Me._Service_Contract = ob

            If ob Is Nothing Then
                ' Passing Nothing clears the key and keeps the changed flag from the block above.
                ' If no object was loaded, this raises a notification even when the key was
                ' already Nothing.
                Me._service_contractno = Nothing
            ElseIf (Not Me._service_contractno Is Nothing) AndAlso Me._service_contractno = ob.__primarykey Then
                changed = False
            Else
                ' The key is copied from the object through Convert.ToInt32, so an object whose
                ' key is not numeric throws here after _Service_Contract has already been
                ' replaced.
                Me._service_contractno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If

            If changed Then
                Me.PropertyHasChanged("service_contractno")
            End If
        End Sub

        Dim _stockgroupno As Int32?

        <DataMember>
        Public Overridable Property stockgroupno() As Int32?

            Get
                Return Me._stockgroupno
            End Get
            Set(ByVal value As Int32?)

                ' Same zero-to-Nothing step as service_contractno, so a stock group key of 0 is
                ' never stored.
                If If(value Is Nothing, Nothing, value = 0).GetValueOrDefault Then
                    value = Nothing ' stop foreign references using 0 [stockgroupno][DB_SRVCE_CONTRACT_STOCKGROUP]
                End If

                Dim changed As Boolean = False
                value = CType(PropertyModify("stockgroupno", value), Int32?)
                If Not value Is Nothing Then
                    If Not value.Equals(Me._stockgroupno) Then
                        changed = True
                    End If
                Else
                    If Not Me._stockgroupno Is Nothing Then
                        changed = True
                    End If
                End If
                If changed Then

                    If Not _ddx Is Nothing Then
                        ' Same gating as the contract key, but the row is looked up among
                        ' Stgroups. A failed check throws before any field changes.
                        If Not value Is Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                            If Not _ddx.Exists(Of Global.melredor.Stock.Stgroups)(value) Then
                                Throw New DatabaseNotFoundException("STGROUPS #" & value.ToString & " Does Not Exist In Database [Db_Srvce_Contract_Stockgroup]")
                            End If
                        End If
                    End If

                    ' The cached stock group is cleared before the key is replaced, so the next
                    ' Stockgroup read fetches the matching row.
                    Me._Stockgroup = Nothing ' unload FK table
                    Me._stockgroupno = value
                    Me.PropertyHasChanged("stockgroupno")
                End If
            End Set
        End Property

        Dim _Stockgroup As Global.melredor.Stock.Stgroups = Nothing


        ''' <summary>
        ''' Same lazy-load rules as Service_Contract: Nothing when the key is null, a load under
        ''' __AutoLoad, and an exception otherwise.
        ''' </summary>
        <IgnoreDataMember, Browsable(True), JsonIgnore>
        Public Overridable ReadOnly Property Stockgroup() As Global.melredor.Stock.Stgroups

            Get
                If Not Me._stockgroupno.HasValue Then
                    Return Nothing
                End If

                If Me._Stockgroup Is Nothing Then

                    If Me.__AutoLoad Then
                        Me.loadStockgroup(False)
                    Else
                        Throw New Exception("Attempted to access Stockgroup before calling loadStockgroup [STGROUPS]")
                    End If
                End If
                Return Me._Stockgroup
            End Get
        End Property

        Public ReadOnly Property stockgroupno_NiceID() As String
            Get
                If Not Me.stockgroupno.HasValue Then
                    Return Nothing
                End If
                Return stockgroupno.ToString
            End Get
        End Property


        Public Function isloadedStockgroup() As Boolean

            If Me._Stockgroup Is Nothing Then
                Return False
            End If
            Return True
        End Function

        Public Sub unloadStockgroup()
            ' unload Stockgroup
            Me._Stockgroup = Nothing
        End Sub

        ''' <summary>
        ''' Follows the same order as loadService_Contract: check the context, check the key, keep a
        ''' cached object whose key matches unless reload is set, then fetch from Load or
        ''' LoadCached.
        ''' </summary>
        Public Sub loadStockgroup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then

                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadStockgroup")
                End If
            End If

            If Not Me._stockgroupno.HasValue Then
                ' no foreign key value
                Me._Stockgroup = Nothing ' unload FK table
                Return
            End If

            If Not Me._Stockgroup Is Nothing Then
                If reload OrElse Me._Stockgroup Is Nothing OrElse Me._Stockgroup.__primarykey <> Me._stockgroupno Then
                Else
                    Return
                End If
            End If

            If cached Then
                Me._Stockgroup = _ddx.LoadCached(Of Global.melredor.Stock.Stgroups)(Me._stockgroupno)
            Else
                Me._Stockgroup = _ddx.Load(Of Global.melredor.Stock.Stgroups)(Me._stockgroupno)
            End If
        End Sub

        ''' <summary>
        ''' Mirrors setService_Contract for the stock group. A different instance with the same key
        ''' raises no notification, and no existence check or PropertyModify call is made.
        ''' </summary>
        Public Sub setStockgroup(ByVal ob As Global.melredor.Stock.Stgroups)

            Dim changed As Boolean
            If Me.isloadedStockgroup Then
                If Not Object.ReferenceEquals(Me.Stockgroup, ob) Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If

            Me._Stockgroup = ob

            If ob Is Nothing Then
                Me._stockgroupno = Nothing
            ElseIf (Not Me._stockgroupno Is Nothing) AndAlso Me._stockgroupno = ob.__primarykey Then
                changed = False
            Else
                Me._stockgroupno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If

            If changed Then
                Me.PropertyHasChanged("stockgroupno")
            End If
        End Sub

        Dim _peritem_included_amount As Decimal
        <DataMember>
        Public Overridable Property peritem_included_amount() As Decimal

            Get
                Return Me._peritem_included_amount
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                ' Values are clamped to the limits Main gives for precision 12 and scale 2 unless
                ' the context is loading. While loading, out-of-range values pass through
                ' unchanged.
                If value > Main.MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If

                If value < Main.MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If

                ' PropertyModify runs after clamping, so whatever it returns is stored without a
                ' second range check.
                value = CType(PropertyModify("peritem_included_amount", value), Decimal)

                If Me._peritem_included_amount <> value Then
                    changed = True
                End If
                If changed Then
                    Me._peritem_included_amount = value
                    Me.PropertyHasChanged("peritem_included_amount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps each name to its expected type for SanitizeDictionary. Besides the four columns, it
        ''' also lists the two navigation names Service_Contract and Stockgroup, typed as Int32?.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim d As New Dictionary(Of String, Type)(4)
            d("dbsrvcontractgrpno") = GetType(Int32)
            d("service_contractno") = GetType(Int32?)
            d("Service_Contract") = GetType(Int32?)
            d("stockgroupno") = GetType(Int32?)
            d("Stockgroup") = GetType(Int32?)
            d("peritem_included_amount") = GetType(Decimal)
            Return d
        End Function

        ''' <summary>
        ''' Only passes this class's type map to the shared SanitizeDictionary from the base.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(Db_Srvce_Contract_Stockgroup._Fields(), dict)
        End Function


        ''' <summary>
        ''' Writes backing fields straight from the dictionary, so no PropertyModify, zero check,
        ''' clamping, existence check or PropertyHasChanged runs. Cached related objects are not
        ''' cleared either. Missing keys leave their fields as they were.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing

            If dict.TryGetValue("dbsrvcontractgrpno", val) Then
                If val Is DBNull.Value Then
                    ' DBNull becomes the type's default, so a null key column reads as 0 here.
                    Me._dbsrvcontractgrpno = CType(Nothing, Int32)
                Else
                    Me._dbsrvcontractgrpno = CType(val, Int32)
                End If
            End If
            If dict.TryGetValue("service_contractno", val) Then
                If val Is DBNull.Value Then
                    ' CType of Nothing to Int32? gives a null key. CType of a non-null value that
                    ' is not convertible to Int32 throws instead.
                    Me._service_contractno = CType(Nothing, Int32?)
                Else
                    Me._service_contractno = CType(val, Int32?)
                End If
            End If
            If dict.TryGetValue("stockgroupno", val) Then
                If val Is DBNull.Value Then
                    Me._stockgroupno = CType(Nothing, Int32?)
                Else
                    Me._stockgroupno = CType(val, Int32?)
                End If
            End If
            If dict.TryGetValue("peritem_included_amount", val) Then
                If val Is DBNull.Value Then
                    Me._peritem_included_amount = CType(Nothing, Decimal)
                Else
                    ' Unlike the property setter, this path does not clamp the amount.
                    Me._peritem_included_amount = CType(val, Decimal)
                End If
            End If
        End Sub

        ''' <summary>
        ''' A null Nullable field boxes to Nothing, not DBNull, in the returned dictionary.
        ''' _FromDictionary accepts either form.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)

            Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(4)

            dict("dbsrvcontractgrpno") = Me._dbsrvcontractgrpno
            dict("service_contractno") = Me._service_contractno
            dict("stockgroupno") = Me._stockgroupno
            dict("peritem_included_amount") = Me._peritem_included_amount

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals. A column missing from it leaves its field
        ''' untouched, and fields are set directly without notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))

            Dim ord As Int32 = 0

            If colidx.TryGetValue("dbsrvcontractgrpno", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._dbsrvcontractgrpno = CType(Nothing, Int32)
                Else
                    ' GetInt32 expects an integer column, so a column of another type throws
                    ' instead of converting.
                    Me._dbsrvcontractgrpno = reader.GetInt32(ord)
                End If
            End If

            If colidx.TryGetValue("service_contractno", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._service_contractno = CType(Nothing, Int32?)
                Else
                    Me._service_contractno = reader.GetInt32(ord)
                End If
            End If

            If colidx.TryGetValue("stockgroupno", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._stockgroupno = CType(Nothing, Int32?)
                Else
                    Me._stockgroupno = reader.GetInt32(ord)
                End If
            End If

            If colidx.TryGetValue("peritem_included_amount", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._peritem_included_amount = CType(Nothing, Decimal)
                Else
                    ' Only the upper limit is applied on read; for example, a stored value above
                    ' the Main maximum is cut down to it, while a value below the minimum is kept
                    ' as read.
                    Me._peritem_included_amount = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
        End Sub

    End Class


    ' DB_WEBGROUP
    '*****************************************************************
    <Serializable>
    <DataContract>
    Public Class Db_Webgroup
        Inherits DDbase

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
        End Sub

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "DB_WEBGROUP"
            End Get
        End Property


        <IgnoreDataMember>
        Public Overrides Property __primarykey() As Object
            Get
                ' Boxes the Int32 key. The setter below goes through webgroupno, so PropertyModify
                ' and notification still run.
                Return Me.webgroupno
            End Get
            Set(ByVal value As Object)
                Me.webgroupno = CType(value, Int32)
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "webgroupno"
            End Get
        End Property


        Public ReadOnly Property webgroupno_NiceID() As String
            Get
                Return webgroupno.ToString
            End Get
        End Property


        Dim _webgroupno As Int32
        <DataMember>
        Public Overridable Property webgroupno() As Int32

            Get
                Return Me._webgroupno
            End Get
            Set(ByVal value As Int32)
                Dim changed As Boolean = False

                ' PropertyModify can swap the value before it is compared with the stored key.
                value = CType(PropertyModify("webgroupno", value), Int32)

                If Me._webgroupno <> value Then
                    changed = True
                End If
                If changed Then
                    Me._webgroupno = value
                    Me.PropertyHasChanged("webgroupno")
                End If
            End Set
        End Property

        Dim _name As String
        <DataMember>
        Public Overridable Property name() As String

            Get
                Return Me._name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False

                ' Strings longer than 255 characters are cut to their first 255. Truncation also
                ' marks the value changed before any comparison, so the notification fires even
                ' when the cut text equals the stored name.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If

                ' PropertyModify sees the truncated text, and its result is not checked against
                ' the 255 limit again.
                value = CType(PropertyModify("name", value), String)

                If value Is Nothing Then
                    If Me._name IsNot Nothing Then
                        changed = True
                    End If
                Else
                    ' String.Equals is ordinal and case-sensitive, so "Abc" replacing "abc" counts
                    ' as a change.
                    If Not value.Equals(Me._name) Then
                        changed = True
                    End If
                End If
                If changed Then
                    Me._name = value
                    Me.PropertyHasChanged("name")
                End If
            End Set
        End Property

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim d As New Dictionary(Of String, Type)(2)
            d("webgroupno") = GetType(Int32)
            d("name") = GetType(String)
            Return d
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(Db_Webgroup._Fields(), dict)
        End Function


        ''' <summary>
        ''' Sets fields directly, skipping truncation and notification. DBNull yields a null name,
        ''' and absent keys leave fields unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing

            If dict.TryGetValue("webgroupno", val) Then
                If val Is DBNull.Value Then
                    Me._webgroupno = CType(Nothing, Int32)
                Else
                    Me._webgroupno = CType(val, Int32)
                End If
            End If
            If dict.TryGetValue("name", val) Then
                If val Is DBNull.Value Then
                    Me._name = CType(Nothing, String)
                Else
                    Me._name = CType(val, String)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)

            ' The null name is written as Nothing, not DBNull.
            Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(2)

            dict("webgroupno") = Me._webgroupno
            dict("name") = Me._name

            Return dict
        End Function

        ''' <summary>
        ''' Only columns present in colidx are read, and a null name column gives a Nothing name.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))

            Dim ord As Int32 = 0

            If colidx.TryGetValue("webgroupno", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._webgroupno = CType(Nothing, Int32)
                Else
                    Me._webgroupno = reader.GetInt32(ord)
                End If
            End If

            If colidx.TryGetValue("name", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._name = CType(Nothing, String)
                Else
                    Me._name = reader.GetString(ord)
                End If
            End If
        End Sub

    End Class


    ' DBAREA
    '*****************************************************************
    <Serializable>
    <DataContract>
    Public Class Dbarea
        Inherits DDbase

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
        End Sub

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "DBAREA"
            End Get
        End Property


        <IgnoreDataMember>
        Public Overrides Property __primarykey() As Object
            Get
                ' Boxes areano as the key. Setting it goes through the areano property with its
                ' PropertyModify call and change notification.
                Return Me.areano
            End Get
            Set(ByVal value As Object)
                Me.areano = CType(value, Int32)
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "areano"
            End Get
        End Property


        Public ReadOnly Property areano_NiceID() As String
            Get
                Return areano.ToString
            End Get
        End Property


        Dim _areano As Int32
        <DataMember>
        Public Overridable Property areano() As Int32

            Get
                Return Me._areano
            End Get
            Set(ByVal value As Int32)
                Dim changed As Boolean = False

                ' PropertyModify may replace the value before the comparison with the stored
                ' areano.
                value = CType(PropertyModify("areano", value), Int32)

                If Me._areano <> value Then
                    changed = True
                End If
                If changed Then
                    Me._areano = value
                    Me.PropertyHasChanged("areano")
                End If
            End Set
        End Property

        Dim _description As String
        <DataMember>
        Public Overridable Property description() As String

            Get
                Return Me._description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False

                ' Same 255-character cut as Db_Webgroup.name. A truncated value is always treated
                ' as changed, even when it matches what is stored.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If

                ' Runs after truncation, and the value it returns is not truncated again.
                value = CType(PropertyModify("description", value), String)

                If value Is Nothing Then
                    If Me._description IsNot Nothing Then
                        changed = True
                    End If
                Else
                    ' An ordinal, case-sensitive compare, so a difference in letter case alone
                    ' triggers PropertyHasChanged.
                    If Not value.Equals(Me._description) Then
                        changed = True
                    End If
                End If
                If changed Then
                    Me._description = value
                    Me.PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim d As New Dictionary(Of String, Type)(2)
            d("areano") = GetType(Int32)
            d("description") = GetType(String)
            Return d
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(Dbarea._Fields(), dict)
        End Function


        ''' <summary>
        ''' Fields are written directly with no truncation or notification. A DBNull description
        ''' becomes Nothing, and a DBNull areano becomes 0.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing

            If dict.TryGetValue("areano", val) Then
                If val Is DBNull.Value Then
                    Me._areano = CType(Nothing, Int32)
                Else
                    Me._areano = CType(val, Int32)
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    Me._description = CType(Nothing, String)
                Else
                    Me._description = CType(val, String)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)

            ' areano is always present in the result, while description is Nothing when unset.
            Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(2)

            dict("areano") = Me._areano
            dict("description") = Me._description

            Return dict
        End Function

        ''' <summary>
        ''' Reads only the columns listed in colidx. GetString requires a text column for
        ''' description.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))

            Dim ord As Int32 = 0

            If colidx.TryGetValue("areano", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._areano = CType(Nothing, Int32)
                Else
                    Me._areano = reader.GetInt32(ord)
                End If
            End If

            If colidx.TryGetValue("description", ord) Then
                If reader.IsDBNull(ord) Then
                    Me._description = CType(Nothing, String)
                Else
                    Me._description = reader.GetString(ord)
                End If
            End If
        End Sub

    End Class


#End Region
End Namespace
