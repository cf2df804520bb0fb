' Maps one row of the STOCK_WAREHOUSE table onto a change-tracked entity built on DDBase, with two
' nullable foreign keys: one to a branch and one to another warehouse row that serves as its
' packing warehouse. Every public setter passes the value through PropertyModify, compares it with
' the backing field, and only on a real difference stores it and calls PropertyHasChanged. The
' foreign-key setters also turn 0 into Nothing, can check that the target exists through the
' attached context _ddx, and clear the lazily loaded related object that the load and set methods
' fill. The dictionary and data-reader methods write the backing fields directly, so they skip all
' of those checks and notifications. Reading Branch or Packing_Warehouse needs the matching load
' call first unless __AutoLoad is on.
Imports melredor.CSharpWorkarounds
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports melredor.DD.Common

Namespace DD.Stock

	''' <summary>
	''' Only members marked DataMember are part of the data contract; the table metadata and the
	''' related objects carry IgnoreDataMember and JsonIgnore, so they are left out of serialized
	''' output.
	''' </summary>
	<Serializable()>
    <DataContract()>
    Public Class Stock_Warehouse
        Inherits DDBase

        ''' <summary>
        ''' Table name reported to DDBase; it is excluded from serialization so it is not treated as
        ''' row data.
        ''' </summary>
        <IgnoreDataMember>
		Public Overrides ReadOnly Property __table As String
            Get
                Return "STOCK_WAREHOUSE"
            End Get
        End Property

        ''' <summary>
        ''' Untyped access to the key: reads and writes go through the warehouseno property, so a
        ''' value set here is converted to Integer at run time and goes through the same change
        ''' tracking.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Me.warehouseno
            End Get
            Set(value As Object)
                Me.warehouseno = value
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "warehouseno"
            End Get
        End Property


        ''' <summary>
        ''' Text form of the key, for example 42 gives "42"; an unset key gives "0".
        ''' </summary>
        Public ReadOnly Property warehouseno_NiceID As String
            Get
                Return Me.warehouseno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Backing field for the key; it holds 0 until it is set or loaded.
        ''' </summary>
        Dim _warehouseno As Integer
        <DataMember>
        Public Overridable Property warehouseno As Integer
            Get
                Return _warehouseno
            End Get
            Set(ByVal value As Integer)
                ' Shared setter pattern: whatever PropertyModify returns is compared with the
                ' stored value, and only a real difference writes the field and raises
                ' PropertyHasChanged, so assigning the same value twice notifies once.
                Dim _DidChange As Boolean = False
                value = Me.PropertyModify("warehouseno", value)
                If _warehouseno <> value Then
                    _DidChange = True
                End If
                If _DidChange = True Then
                    _warehouseno = value
                    Me.PropertyHasChanged("warehouseno")
                End If
            End Set
        End Property


        Dim _name As String
        <DataMember>
        Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                Dim _DidChange As Boolean = False
    ' Cuts the value to the 255-character column length, for example 300 characters become the
    ' first 255. It also marks a change even when the cut text equals the stored one, so assigning
    ' an over-long string always notifies.
    If value IsNot Nothing andalso value.length > 255 Then 
        value = value.substring(0,255)
        _DidChange = True
    End If
                ' PropertyModify runs after the cut, so its result is not cut again.
                value = Me.PropertyModify("name", value)
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        _DidChange = True
                    End If
                Else
                    ' String.Equals is an ordinal, case-sensitive comparison, so changing "Main"
                    ' to "main" counts as a change.
                    If Not value.Equals(_name) Then _DidChange = True
                End If
                If _DidChange = True Then
                    _name = value
                    Me.PropertyHasChanged("name")
                End If
            End Set
        End Property


        Dim _address As String
        <DataMember>
        Public Overridable Property address As String
            Get
                Return _address
            End Get
            Set(ByVal value As String)
                ' Unlike name and email, this setter applies no length limit before
                ' PropertyModify.
                Dim _DidChange As Boolean = False
                value = Me.PropertyModify("address", value)
                If value Is Nothing Then
                    If _address IsNot Nothing Then
                        _DidChange = True
                    End If
                Else
                    If Not value.Equals(_address) Then _DidChange = True
                End If
                If _DidChange = True Then
                    _address = value
                    Me.PropertyHasChanged("address")
                End If
            End Set
        End Property


        Dim _branchno As Nullable(Of Integer)
        <DataMember>
        Public Overridable Property branchno As Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Maps 0 to Nothing before PropertyModify runs, so 0 and Nothing both mean "no
                ' branch" and never reach the existence check.
                If value = 0 Then value = Nothing ' cannot use foreign key with value 0
                Dim _DidChange As Boolean = False
                value = Me.PropertyModify("branchno", value)
                If value Is Nothing Then
                    If _branchno Is Nothing Then
                        ' no change is both are "nothing"
                    Else
                        _DidChange = True
                    End If
                Else
                    If Not value.Equals(_branchno) Then _DidChange = True
                End If
                If _DidChange = True Then
                    ' The existence check runs only when a context is attached, the new value is
                    ' not Nothing, the context is not loading, and __checkForeignExists is set. A
                    ' missing branch throws DatabaseNotFoundException before any field is written,
                    ' so the old key and cached object stay as they were.
                    If _ddx IsNot Nothing AndAlso value Is Nothing = False AndAlso (_ddx._loading = False And __checkForeignExists = True) Then

                        If _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Stock_Warehouse]", value))
                        End If
                    End If
                    ' Drops the cached branch so the next read loads the object for the new key
                    ' instead of returning the one for the old key.
                    Me._Branch = Nothing 'reset on change
                    _branchno = value
                    Me.PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cache for the related branch, filled by loadBranch or setBranch; Nothing means it is not
        ''' loaded, or there is no key.
        ''' </summary>
        Dim _Branch As C_Branches = Nothing ' created on use
        <JsonIgnore>
        <IgnoreDataMember>
        <Browsable(True)> Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
            Get
                ' No key gives Nothing without a lookup. If nothing is cached, __AutoLoad triggers
                ' loadBranch, which can still leave the result Nothing when no context is
                ' attached; otherwise the getter throws, so callers must load first.
                If _branchno Is Nothing Then Return Nothing
                If _Branch Is Nothing Then
                    If Me.__AutoLoad = True Then
                        Me.loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return _Branch
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when there is no branch, otherwise the key as digits, for example 7
        ''' gives "7".
        ''' </summary>
        Public ReadOnly Property branchno_NiceID As String
            Get
                If branchno Is Nothing Then Return Nothing
                Dim i As Nullable(Of Integer) = branchno
                Return i.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True only while a branch object is cached; it says nothing about whether branchno is
        ''' set.
        ''' </summary>
        Public Function isloadedBranch() As Boolean
            If _Branch Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fresh fetch even when a matching object is cached. cached chooses the
        ''' context's LoadCached over Load. Without a context the method returns silently under
        ''' __AutoLoad and throws otherwise.
        ''' </summary>
        Public Sub loadBranch(Optional ByVal reload As Boolean = False,
                             Optional ByVal cached As Boolean = False)
            Dim _DD As MelreDorContext = Me._ddx
            If _DD Is Nothing Then
                If Me.__AutoLoad = True Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadBranch")
                End If
            End If
            ' With no key, any cached object is dropped and no lookup is made.
            If _branchno Is Nothing Then
                _Branch = Nothing
                Exit Sub
            End If
            ' If the cached object's key already equals _branchno and no reload was asked for, the
            ' cached object is kept and the lookup is skipped.
            If _Branch IsNot Nothing AndAlso reload = False Then
                If _Branch Is Nothing = False AndAlso _Branch.__primarykey = _branchno Then Exit Sub
            End If
            If cached = True Then
                _Branch = _DD.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
            Else
                _Branch = _DD.Load(Of Global.melredor.Common.C_Branches)(_branchno)
            End If
        End Sub

        ''' <summary>
        ''' Stores the object and copies its key straight into _branchno, bypassing the branchno
        ''' setter: no PropertyModify, no 0 mapping and no existence check. With _branchno 3, an
        ''' object with key 3 raises no notification even if it is a different instance; key 5 sets
        ''' _branchno to 5 and notifies. Passing Nothing clears the key and always notifies, even
        ''' when the key was already Nothing.
        ''' </summary>
        Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
            Dim _didchange As Boolean = False
            If isloadedBranch() = True Then
                ' This runs only when a branch is cached, so reading Branch here returns the cache
                ' and does not trigger a load.
                If Branch Is ob = False Then
                    _didchange = True
                End If
            Else
                _didchange = True
            End If
            _Branch = ob
            If ob Is Nothing Then
                _branchno = Nothing
            Else
                If _branchno Is Nothing = False AndAlso _branchno = ob.__primarykey Then
                    _didchange = False
                Else
                    ' Convert.ToInt32 accepts the key whatever boxed numeric or string type
                    ' __primarykey holds, and throws if it cannot convert.
                    _branchno = Convert.ToInt32(ob.__primarykey)
                    _didchange = True
                End If
            End If
            If _didchange = True Then
                Me.PropertyHasChanged("branchno")
            End If
        End Sub

        ''' <summary>
        ''' Stored in a smallint column according to the field map; the data reader fills it with
        ''' GetBoolean.
        ''' </summary>
        Dim _is_active As Boolean
        <DataMember>
        Public Overridable Property is_active As Boolean
            Get
                Return _is_active
            End Get
            Set(ByVal value As Boolean)
                Dim _DidChange As Boolean = False
                value = Me.PropertyModify("is_active", value)
                If _is_active <> value Then
                    _DidChange = True
                End If
                If _DidChange = True Then
                    _is_active = value
                    Me.PropertyHasChanged("is_active")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Foreign key into this same table. It follows the branchno rules: 0 becomes Nothing, and
        ''' an existence check runs against Stock_Warehouse rows.
        ''' </summary>
        Dim _packing_warehouseno As Nullable(Of Integer)
        <DataMember>
        Public Overridable Property packing_warehouseno As Nullable(Of Integer)
            Get
                Return _packing_warehouseno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing ' cannot use foreign key with value 0
                Dim _DidChange As Boolean = False
                value = Me.PropertyModify("packing_warehouseno", value)
                If value Is Nothing Then
                    If _packing_warehouseno Is Nothing Then
                        ' no change is both are "nothing"
                    Else
                        _DidChange = True
                    End If
                Else
                    If Not value.Equals(_packing_warehouseno) Then _DidChange = True
                End If
                If _DidChange = True Then
                    ' Same conditions as the branch check; a key with no matching warehouse row
                    ' throws and leaves the current value in place.
                    If _ddx IsNot Nothing AndAlso value Is Nothing = False AndAlso (_ddx._loading = False And __checkForeignExists = True) Then

                        If _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) = False Then
                            Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Warehouse]", value))
                        End If
                    End If
                    ' Clears the cached warehouse so the next read matches the new key.
                    Me._Packing_Warehouse = Nothing 'reset on change
                    _packing_warehouseno = value
                    Me.PropertyHasChanged("packing_warehouseno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cache for the related warehouse row, filled by loadPacking_Warehouse or
        ''' setPacking_Warehouse.
        ''' </summary>
        Dim _Packing_Warehouse As Stock_Warehouse = Nothing ' created on use
        <IgnoreDataMember>
        <JsonIgnore>
        <Browsable(True)> Public Overridable ReadOnly Property Packing_Warehouse As Global.melredor.Stock.Stock_Warehouse
            Get
                ' No key gives Nothing; an empty cache loads under __AutoLoad and throws
                ' otherwise.
                If _packing_warehouseno Is Nothing Then Return Nothing
                If _Packing_Warehouse Is Nothing Then
                    If Me.__AutoLoad = True Then
                        Me.loadPacking_Warehouse()
                    Else
                        Throw New Exception("Attempted to access Packing_Warehouse before calling loadPacking_Warehouse [STOCK_WAREHOUSE]")
                    End If
                End If
                Return _Packing_Warehouse
            End Get
        End Property

        Public ReadOnly Property packing_warehouseno_NiceID As String
            Get
                If packing_warehouseno Is Nothing Then Return Nothing
                Dim i As Nullable(Of Integer) = packing_warehouseno
                Return i.ToString()
            End Get
        End Property

        Public Function isloadedPacking_Warehouse() As Boolean
            If _Packing_Warehouse Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadPacking_Warehouse()
            _Packing_Warehouse = Nothing
        End Sub

        ''' <summary>
        ''' Same flow as loadBranch: reload forces a fetch, cached uses LoadCached, and a missing
        ''' context returns under __AutoLoad or throws.
        ''' </summary>
        Public Sub loadPacking_Warehouse(Optional ByVal reload As Boolean = False,
                             Optional ByVal cached As Boolean = False)
            Dim _DD As MelreDorContext = Me._ddx
            If _DD Is Nothing Then
                If Me.__AutoLoad = True Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadPacking_Warehouse")
                End If
            End If
            If _packing_warehouseno Is Nothing Then
                _Packing_Warehouse = Nothing
                Exit Sub
            End If
            ' Skips the lookup when the cached warehouse's key already equals the stored key and
            ' no reload was asked for.
            If _Packing_Warehouse IsNot Nothing AndAlso reload = False Then
                If _Packing_Warehouse Is Nothing = False AndAlso _Packing_Warehouse.__primarykey = _packing_warehouseno Then Exit Sub
            End If
            If cached = True Then
                _Packing_Warehouse = _DD.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_packing_warehouseno)
            Else
                _Packing_Warehouse = _DD.Load(Of Global.melredor.Stock.Stock_Warehouse)(_packing_warehouseno)
            End If
        End Sub

        ''' <summary>
        ''' Same rules as setBranch: the key is copied directly without the setter's checks, a
        ''' same-key object raises no notification, and Nothing always notifies.
        ''' </summary>
        Public Sub setPacking_Warehouse(ByVal ob As Global.melredor.Stock.Stock_Warehouse)
            Dim _didchange As Boolean = False
            If isloadedPacking_Warehouse() = True Then
                If Packing_Warehouse Is ob = False Then
                    _didchange = True
                End If
            Else
                _didchange = True
            End If
            _Packing_Warehouse = ob
            If ob Is Nothing Then
                _packing_warehouseno = Nothing
            Else
                If _packing_warehouseno Is Nothing = False AndAlso _packing_warehouseno = ob.__primarykey Then
                    _didchange = False
                Else
                    _packing_warehouseno = Convert.ToInt32(ob.__primarykey)
                    _didchange = True
                End If
            End If
            If _didchange = True Then
                Me.PropertyHasChanged("packing_warehouseno")
            End If
        End Sub

        Dim _email As String
        <DataMember>
        Public Overridable Property email As String
            Get
                Return _email
            End Get
            Set(ByVal value As String)
                Dim _DidChange As Boolean = False
    ' Cuts the value to the 200-character column length and, as with name, always marks a change
    ' when it cuts.
    If value IsNot Nothing andalso value.length > 200 Then 
        value = value.substring(0,200)
        _DidChange = True
    End If
                value = Me.PropertyModify("email", value)
                If value Is Nothing Then
                    If _email IsNot Nothing Then
                        _DidChange = True
                    End If
                Else
                    If Not value.Equals(_email) Then _DidChange = True
                End If
                If _DidChange = True Then
                    _email = value
                    Me.PropertyHasChanged("email")
                End If
            End Set
        End Property



		''' <summary>
		''' Passes the incoming dictionary and this class's name-to-type map to
		''' DDBase.SanitizeDictionary and returns its result.
		''' </summary>
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String,Object)) As Dictionary(Of String,Object)
			Return DDBase.SanitizeDictionary(_Fields(),dict)
        End Function
        ''' <summary>
        ''' Built fresh on each call. Besides the column names it also lists the relation names
        ''' Branch and Packing_Warehouse, each typed as the nullable key, so either name can appear
        ''' in an incoming dictionary. The seven-entry capacity is only a starting size; the nine
        ''' entries make it grow.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String,Type)

            Dim _map  As New Dictionary(Of String,Type)(7)

            _map("warehouseno") = GetType(Integer) 'warehouseno int 4  
            _map("name") = GetType(String) 'name varchar 255  
            _map("address") = GetType(String) 'address varchar 9000  
            _map("branchno") = GetType(Nullable(Of Integer)) 'branchno int 4  Ref key
            _map("Branch") = GetType(Nullable(Of Integer)) 'branchno int 4  Ref key
            _map("is_active") = GetType(Boolean) 'is_active smallint 2  
            _map("packing_warehouseno") = GetType(Nullable(Of Integer)) 'packing_warehouseno int 4  Ref key
            _map("Packing_Warehouse") = GetType(Nullable(Of Integer)) 'packing_warehouseno int 4  Ref key
            _map("email") = GetType(String) 'email varchar 200  

            Return _map
        End Function

		''' <summary>
		''' Writes the backing fields directly, with no PropertyModify, truncation, existence check
		''' or change notification, and cached related objects are not cleared. A missing key leaves
		''' its field untouched. DBNull resets the field to 0, Nothing or False. Only the column
		''' names are read here, not the relation-name entries.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String,Object), Optional sanitize As Boolean = FALSE)
			If sanitize
			dict = _SanitizeDictionary(dict)
			End If
			Dim _val As Object = Nothing
            ' CInt converts any convertible value, so for example a boxed Long 12 or the string
            ' "12" both give 12.
            If dict.TryGetValue("warehouseno",_val) Then 
                If _val Is DBNull.Value Then
                    _warehouseno = 0
                Else
                    _warehouseno = CInt(_val)
				End If
            End If

            If dict.TryGetValue("name",_val) Then
                If _val Is DBNull.Value Then
                    _name = Nothing
                Else
                    _name = CStr(_val)
				End If
            End If

            If dict.TryGetValue("address",_val) Then
                If _val Is DBNull.Value Then
                    _address = Nothing
                Else
                    _address = CStr(_val)
				End If
            End If

            If dict.TryGetValue("branchno",_val) Then
                If _val Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    ' DirectCast needs a boxed Integer (or a Nullable(Of Integer)); a boxed Long
                    ' or a string throws InvalidCastException here, unlike the CInt used for
                    ' warehouseno.
                    _branchno = DirectCast(_val,Nullable(Of Integer))
				End If
            End If

            If dict.TryGetValue("is_active",_val) Then
                If _val Is DBNull.Value Then
                    _is_active = false
                Else
                    _is_active = CBool(_val)
				End If
            End If

            If dict.TryGetValue("packing_warehouseno",_val) Then
                If _val Is DBNull.Value Then
                    _packing_warehouseno = Nothing
                Else
                    _packing_warehouseno = DirectCast(_val,Nullable(Of Integer))
				End If
            End If

            If dict.TryGetValue("email",_val) Then
                If _val Is DBNull.Value Then
                    _email = Nothing
                Else
                    _email = CStr(_val)
				End If
            End If

        End Sub

		''' <summary>
		''' Returns raw field values keyed by column name. Unset nullable keys come out as Nothing
		''' rather than DBNull, and the related objects are not included.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim _map  As New Dictionary(Of String,Object)(7)
            

            _map("warehouseno") = _warehouseno
            
            _map("name") = _name
            
            _map("address") = _address
            
            _map("branchno") = _branchno
            
            _map("is_active") = _is_active
            
            _map("packing_warehouseno") = _packing_warehouseno
            
            _map("email") = _email
            
			Return _map
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, so only the columns present in the query
        ''' are read and the other fields keep their values. Like _FromDictionary, this bypasses the
        ''' setters and raises no notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String,Integer)) 
            Dim _idx As Integer = 0
            If colidx.TryGetValue("warehouseno",_idx) Then
                If reader.IsDBNull(_idx) Then
                    _warehouseno = 0
                Else
                    ' The typed getters throw if the provider's column type does not fit, for
                    ' example GetInt32 on a non-integer column.
                    _warehouseno = reader.GetInt32(_idx)
                End If
            End If

            If colidx.TryGetValue("name",_idx) Then
                If reader.IsDBNull(_idx) Then
                    _name = Nothing
                Else
                    _name = reader.GetString(_idx)
                End If
            End If

            If colidx.TryGetValue("address",_idx) Then
                If reader.IsDBNull(_idx) Then
                    _address = Nothing
                Else
                    _address = reader.GetString(_idx)
                End If
            End If

            If colidx.TryGetValue("branchno",_idx) Then
                If reader.IsDBNull(_idx) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(_idx)
                End If
            End If

            If colidx.TryGetValue("is_active",_idx) Then
                If reader.IsDBNull(_idx) Then
                    ' A NULL in the database becomes False, so NULL and an explicit false cannot
                    ' be told apart afterwards.
                    _is_active = false
                Else
                    _is_active = reader.GetBoolean(_idx)
                End If
            End If

            If colidx.TryGetValue("packing_warehouseno",_idx) Then
                If reader.IsDBNull(_idx) Then
                    _packing_warehouseno = Nothing
                Else
                    ' Fills the key only; the cached packing warehouse is not cleared, so a
                    ' previously loaded object can stay until it is reloaded or unloaded.
                    _packing_warehouseno = reader.GetInt32(_idx)
                End If
            End If

            If colidx.TryGetValue("email",_idx) Then
                If reader.IsDBNull(_idx) Then
                    _email = Nothing
                Else
                    _email = reader.GetString(_idx)
                End If
            End If

        End Sub

	End Class
End Namespace
