' Maps one CR_RECON_DETAIL row to an object with an integer primary key and three nullable integer
' foreign keys, each paired with a lazily loaded related object. Foreign-key setters turn zero
' into Nothing and pass the value through PropertyModify. They can also check through the _ddx
' context that the referenced row exists, and they then drop the cached related object and raise
' PropertyHasChanged. Related objects are fetched by the loadX methods, either explicitly or on
' first property access when __AutoLoad is on, and setX assigns an object and copies its key.
' _FromDictionary and _FromSQLReader write the backing fields directly, so they skip
' PropertyModify, the existence checks, change notifications and cache clearing.
Imports BackendServiceClient
Imports Newtonsoft.Json

Namespace DD.Supplier
    <System.Serializable(), System.Runtime.Serialization.DataContract()>
    Public Class Cr_Recon_Detail
        Inherits DDbase

        ''' <summary>
        ''' Excluded from serialization; gives the table name for this class.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Overrides ReadOnly Property __table As String
            Get
                Return "CR_RECON_DETAIL"
            End Get
        End Property
        ''' <summary>
        ''' Exposes cr_recon_detailno as Object; the setter converts with CInt, so a non-numeric
        ''' value throws, and it goes through the property setter, which raises PropertyHasChanged
        ''' only on a real change.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Overrides Property __primarykey As Object
            Get
                Return cr_recon_detailno
            End Get
            Set(ByVal value As Object)
                cr_recon_detailno = CInt(value)
            End Set
        End Property
        ''' <summary>
        ''' Column name of the primary key, matching the key used in _ToDictionary and
        ''' _FromSQLReader.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Overrides ReadOnly Property __pkcolname As String
            Get
                Return "cr_recon_detailno"
            End Get
        End Property

#Region "PROPERTIES"

        ''' <summary>
        ''' Just the key as text, for example 42 gives "42"; an unset key gives "0".
        ''' </summary>
        ReadOnly Property cr_recon_detailno_NiceID() As String ' User friendly ID
            Get
                Return cr_recon_detailno.ToString()
            End Get
        End Property
        Private _cr_recon_detailno As Integer                  '---PRIMARY KEY---
        <System.Runtime.Serialization.DataMember()>
        Overridable Property cr_recon_detailno() As Integer
            Get
                Return _cr_recon_detailno
            End Get
            Set(ByVal value As Integer)
                ' Unlike the foreign keys, zero is not turned into Nothing here, and no existence
                ' check is made; PropertyModify may still replace the incoming value before
                ' comparison.
                Dim changed As Boolean = False
                value = Me.PropertyModify("cr_recon_detailno", value)
                If _cr_recon_detailno <> value Then changed = True
                If changed Then
                    _cr_recon_detailno = value
                    PropertyHasChanged("cr_recon_detailno")
                End If
            End Set
        End Property
        Private _crdetailno As Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()>
        Overridable Property crdetailno() As Nullable(Of Integer)
            Get
                Return _crdetailno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Zero counts as "no reference", so assigning 0 stores Nothing; assigning Nothing
                ' leaves the comparison unknown, so the If does not fire.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = DirectCast(Me.PropertyModify("crdetailno", value), Nullable(Of Integer))
                ' Null-aware change test: Nothing to 5 and 5 to Nothing are changes, 5 to 5 is
                ' not, so no notification is raised for a repeated value.
                If _crdetailno Is Nothing Then
                    If value IsNot Nothing Then changed = True
                Else
                    If value Is Nothing OrElse _crdetailno <> value Then changed = True
                End If
                If changed Then
                    ' The existence check runs only with a context, a non-null value, no load in
                    ' progress and __checkForeignExists set; values arriving during _ddx._loading
                    ' are accepted unchecked.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading) And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Supplier.Crdetail)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CRDETAIL #{0} Does Not Exist In Database [Cr_Recon_Detail]", value))
                        End If
                    End If
                    ' Clearing the cached object makes the next Crdetail access load the row for
                    ' the new key instead of returning the one for the old key.
                    _Crdetail = Nothing
                    _crdetailno = value
                    PropertyHasChanged("crdetailno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cache for the related row; Nothing means either no key or not loaded yet.
        ''' </summary>
        Private _Crdetail As melredor.Supplier.Crdetail = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()>
        <JsonIgnore()>
        <System.ComponentModel.BrowsableAttribute(True)>
        Overridable ReadOnly Property Crdetail() As melredor.Supplier.Crdetail
            Get
                ' With no key the getter returns Nothing without loading. With a key but no cache
                ' it loads when __AutoLoad is on, otherwise it throws. With __AutoLoad on and no
                ' context, loadCrdetail returns quietly and this still returns Nothing.
                If _crdetailno Is Nothing Then
                    Return Nothing
                End If
                If _Crdetail Is Nothing Then
                    If __AutoLoad Then loadCrdetail() Else Throw New Exception("Attempted to access Crdetail before calling loadCrdetail [CRDETAIL]")
                End If
                Return _Crdetail
            End Get
        End Property
        ReadOnly Property crdetailno_NiceID() As String ' User friendly ID
            Get
                ' Nothing when there is no reference, otherwise the key as text.
                If crdetailno Is Nothing Then Return Nothing
                Dim res = crdetailno
                Return res.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reports only whether an object is cached; a set key with nothing loaded gives False.
        ''' </summary>
        Function isloadedCrdetail() As Boolean
            If _Crdetail Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCrdetail()
            _Crdetail = Nothing
        End Sub
        Sub loadCrdetail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            ' Reads the context once, so the null test and the load below use the same instance
            ' even if _ddx is replaced meanwhile.
            Dim ddx = _ddx ' need local ref to avoid race-conditions
            ' Without a context, auto-load mode gives up silently; explicit callers get an
            ' exception.
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCrdetail")
            End If
            ' No key means no related row, so any stale cached object is dropped.
            If _crdetailno Is Nothing Then
                _Crdetail = Nothing
                Exit Sub
            End If
            ' Loads when nothing is cached, when reload is requested, or when the cached object's
            ' key no longer matches. The key test catches cases where _FromDictionary or
            ' _FromSQLReader changed the key without clearing the cache.
            If _Crdetail Is Nothing OrElse reload = True OrElse (_Crdetail IsNot Nothing AndAlso DirectCast(_Crdetail, Crdetail).__primarykey <> _crdetailno) Then
                ' cached selects LoadCached instead of Load; both receive the current key.
                If cached Then
                    _Crdetail = ddx.LoadCached(Of melredor.Supplier.Crdetail)(_crdetailno)
                Else
                    _Crdetail = ddx.Load(Of melredor.Supplier.Crdetail)(_crdetailno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Assigns a related object directly and keeps the key in step with it. This bypasses
        ''' PropertyModify and the existence check. Example: nothing loaded, key 7, ob with key 7
        ''' gives no notification; ob with key 9 stores 9 and notifies.
        ''' </summary>
        Sub setCrdetail(ByVal ob As melredor.Supplier.Crdetail)
            Dim changed As Boolean
            If isloadedCrdetail() Then
                ' Me.Crdetail is read only when already loaded, so this comparison never triggers
                ' a load.
                If Not Me.Crdetail Is ob Then changed = True Else changed = False
            Else
                ' Not loaded means the previous object is unknown, so a change is assumed; passing
                ' Nothing then notifies even if the key was already Nothing.
                changed = True
            End If
            _Crdetail = ob
            If ob Is Nothing Then
                _crdetailno = Nothing
            ElseIf (_crdetailno IsNot Nothing AndAlso _crdetailno = DirectCast(ob, Crdetail).__primarykey) Then
                changed = False
            Else
                ' Convert.ToInt32 accepts any numeric primary-key representation the related class
                ' returns.
                _crdetailno = Convert.ToInt32(DirectCast(ob, Crdetail).__primarykey)
                changed = True
            End If
            If changed Then PropertyHasChanged("crdetailno")
        End Sub

        ''' <summary>
        ''' Key into CRRECONDESCRIPTIONS; the related object is exposed as Crrekon, not under the
        ''' key's name.
        ''' </summary>
        Private _crrekonno As Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()>
        Overridable Property crrekonno() As Nullable(Of Integer)
            Get
                Return _crrekonno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Same rules as crdetailno: zero becomes Nothing, and the change test treats
                ' Nothing on either side as a change.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = DirectCast(Me.PropertyModify("crrekonno", value), Nullable(Of Integer))
                If _crrekonno Is Nothing Then
                    If value IsNot Nothing Then changed = True
                Else
                    If value Is Nothing OrElse _crrekonno <> value Then changed = True
                End If
                If changed Then
                    ' The existence check targets Crrecondescriptions and is skipped during
                    ' loading or when __checkForeignExists is off.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading) And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Supplier.Crrecondescriptions)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CRRECONDESCRIPTIONS #{0} Does Not Exist In Database [Cr_Recon_Detail]", value))
                        End If
                    End If
                    ' Dropping the cache forces Crrekon to fetch the description row for the new
                    ' key.
                    _Crrekon = Nothing
                    _crrekonno = value
                    PropertyHasChanged("crrekonno")
                End If
            End Set
        End Property
        Private _Crrekon As melredor.Supplier.Crrecondescriptions = Nothing
        <JsonIgnore()>
        <System.ComponentModel.BrowsableAttribute(True)>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Overridable ReadOnly Property Crrekon() As melredor.Supplier.Crrecondescriptions
            Get
                ' Returns Nothing for no key; otherwise auto-loads or throws, as Crdetail does.
                If _crrekonno Is Nothing Then
                    Return Nothing
                End If
                If _Crrekon Is Nothing Then
                    If __AutoLoad Then loadCrrekon() Else Throw New Exception("Attempted to access Crrekon before calling loadCrrekon [CRRECONDESCRIPTIONS]")
                End If
                Return _Crrekon
            End Get
        End Property
        ReadOnly Property crrekonno_NiceID() As String ' User friendly ID
            Get
                If crrekonno Is Nothing Then Return Nothing
                Dim res = crrekonno
                Return res.ToString()
            End Get
        End Property
        Function isloadedCrrekon() As Boolean
            If _Crrekon Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCrrekon()
            _Crrekon = Nothing
        End Sub
        ''' <summary>
        ''' Same flow as loadCrdetail: capture the context, clear on no key, and reload only when
        ''' empty, forced or mismatched.
        ''' </summary>
        Sub loadCrrekon(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = _ddx ' need local ref to avoid race-conditions
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCrrekon")
            End If
            If _crrekonno Is Nothing Then
                _Crrekon = Nothing
                Exit Sub
            End If
            ' The key comparison also refreshes a stale cache left by the bulk loaders, which set
            ' _crrekonno without clearing _Crrekon.
            If _Crrekon Is Nothing OrElse reload = True OrElse (_Crrekon IsNot Nothing AndAlso DirectCast(_Crrekon, Crrecondescriptions).__primarykey <> _crrekonno) Then
                If cached Then
                    _Crrekon = ddx.LoadCached(Of melredor.Supplier.Crrecondescriptions)(_crrekonno)
                Else
                    _Crrekon = ddx.Load(Of melredor.Supplier.Crrecondescriptions)(_crrekonno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the description object and its key together; a different instance with the same key
        ''' counts as unchanged.
        ''' </summary>
        Sub setCrrekon(ByVal ob As melredor.Supplier.Crrecondescriptions)
            Dim changed As Boolean
            If isloadedCrrekon() Then
                If Not Crrekon Is ob Then changed = True Else changed = False 'If its already set, compare references
            Else
                changed = True 'Assume it has changed, if it was not loaded
            End If
            _Crrekon = ob
            If ob Is Nothing Then
                _crrekonno = Nothing
            ElseIf (_crrekonno IsNot Nothing AndAlso _crrekonno = DirectCast(ob, Crrecondescriptions).__primarykey) Then
                changed = False 'This is actually the same object
            Else
                _crrekonno = Convert.ToInt32(DirectCast(ob, Crrecondescriptions).__primarykey)
                changed = True
            End If
            If changed Then PropertyHasChanged("crrekonno")
        End Sub

        ''' <summary>
        ''' Key into CR_RECON, the header row this detail belongs to.
        ''' </summary>
        Private _cr_reconno As Nullable(Of Integer)
        <System.Runtime.Serialization.DataMember()>
        Overridable Property cr_reconno() As Nullable(Of Integer)
            Get
                Return _cr_reconno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' Zero becomes Nothing, so a detail with cr_reconno 0 has no parent reference.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = DirectCast(Me.PropertyModify("cr_reconno", value), Nullable(Of Integer))
                If _cr_reconno Is Nothing Then
                    If value IsNot Nothing Then changed = True
                Else
                    If value Is Nothing OrElse _cr_reconno <> value Then changed = True
                End If
                If changed Then
                    ' Checks that the CR_RECON row exists before accepting the key, under the same
                    ' conditions as the other keys.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading) And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Supplier.Cr_Recon)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CR_RECON #{0} Does Not Exist In Database [Cr_Recon_Detail]", value))
                        End If
                    End If
                    ' Clearing the cache keeps Cr_Recon from returning the header of the previous
                    ' key.
                    _Cr_Recon = Nothing
                    _cr_reconno = value
                    PropertyHasChanged("cr_reconno")
                End If
            End Set
        End Property
        Private _Cr_Recon As melredor.Supplier.Cr_Recon = Nothing
        <System.ComponentModel.BrowsableAttribute(True)>
        <JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Overridable ReadOnly Property Cr_Recon() As melredor.Supplier.Cr_Recon
            Get
                ' No key returns Nothing; otherwise auto-load or throw.
                If _cr_reconno Is Nothing Then
                    Return Nothing
                End If
                If _Cr_Recon Is Nothing Then
                    If __AutoLoad Then loadCr_Recon() Else Throw New Exception("Attempted to access Cr_Recon before calling loadCr_Recon [CR_RECON]")
                End If
                Return _Cr_Recon
            End Get
        End Property
        ReadOnly Property cr_reconno_NiceID() As String ' User friendly ID
            Get
                If cr_reconno Is Nothing Then Return Nothing
                Dim res = cr_reconno
                Return res.ToString()
            End Get
        End Property
        Function isloadedCr_Recon() As Boolean
            If _Cr_Recon Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCr_Recon()
            _Cr_Recon = Nothing
        End Sub
        ''' <summary>
        ''' Same load rules as the other relations, keyed on _cr_reconno.
        ''' </summary>
        Sub loadCr_Recon(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = _ddx ' need local ref to avoid race-conditions
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCr_Recon")
            End If
            If _cr_reconno Is Nothing Then
                _Cr_Recon = Nothing
                Exit Sub
            End If
            If _Cr_Recon Is Nothing OrElse reload = True OrElse (_Cr_Recon IsNot Nothing AndAlso DirectCast(_Cr_Recon, Cr_Recon).__primarykey <> _cr_reconno) Then
                If cached Then
                    _Cr_Recon = ddx.LoadCached(Of melredor.Supplier.Cr_Recon)(_cr_reconno)
                Else
                    _Cr_Recon = ddx.Load(Of melredor.Supplier.Cr_Recon)(_cr_reconno)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Assigns the parent object; passing Nothing clears the key, and the notification is
        ''' raised for cr_reconno.
        ''' </summary>
        Sub setCr_Recon(ByVal ob As melredor.Supplier.Cr_Recon)
            Dim changed As Boolean
            If isloadedCr_Recon() Then
                If Not Me.Cr_Recon Is ob Then changed = True Else changed = False 'If its already set, compare references
            Else
                changed = True 'Assume it has changed, if it was not loaded
            End If
            _Cr_Recon = ob
            If ob Is Nothing Then
                _cr_reconno = Nothing
            ElseIf (_cr_reconno IsNot Nothing AndAlso _cr_reconno = DirectCast(ob, Cr_Recon).__primarykey) Then
                changed = False 'This is actually the same object
            Else
                _cr_reconno = Convert.ToInt32(DirectCast(ob, Cr_Recon).__primarykey)
                changed = True
            End If
            If changed Then PropertyHasChanged("cr_reconno")
        End Sub

#End Region ' PROPERTIES

#Region "INTERNAL"

        ''' <summary>
        ''' Maps each field name to its type for SanitizeDictionary. The relation names are listed
        ''' with Nullable(Of Integer), the same as their keys. The capacity of 4 is only an initial
        ''' size; the dictionary grows to seven entries.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim ht = New Dictionary(Of String, Type)(4)
            ht("cr_recon_detailno") = GetType(Integer)
            ht("crdetailno") = GetType(Nullable(Of Integer))
            ht("Crdetail") = GetType(Nullable(Of Integer))
            ht("crrekonno") = GetType(Nullable(Of Integer))
            ht("Crrekon") = GetType(Nullable(Of Integer))
            ht("cr_reconno") = GetType(Nullable(Of Integer))
            ht("Cr_Recon") = GetType(Nullable(Of Integer))
            Return ht
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Only keys present in dict are applied, and absent keys leave fields unchanged. Values go
        ''' straight into backing fields, so no change events or checks run and cached related
        ''' objects stay until a load notices the key mismatch.
        ''' </summary>
        Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("cr_recon_detailno", val) Then
                If val Is DBNull.Value Then
                    ' Assigning Nothing to an Integer stores 0, so a DBNull primary key reads back
                    ' as 0.
                    _cr_recon_detailno = Nothing
                Else
                    _cr_recon_detailno = CInt(val)
                End If
            End If
            If dict.TryGetValue("crdetailno", val) Then
                If val Is DBNull.Value Then
                    _crdetailno = Nothing
                Else
                    ' DirectCast needs a boxed Integer (or Nothing); a boxed Long or string throws
                    ' InvalidCastException, which sanitize may avoid by preparing the values
                    ' first.
                    _crdetailno = DirectCast(val, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("crrekonno", val) Then
                If val Is DBNull.Value Then
                    _crrekonno = Nothing
                Else
                    _crrekonno = DirectCast(val, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("cr_reconno", val) Then
                If val Is DBNull.Value Then
                    _cr_reconno = Nothing
                Else
                    _cr_reconno = DirectCast(val, Nullable(Of Integer))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Emits only the four key columns, never the related objects. Null keys stay Nothing
        ''' rather than DBNull, and the capacity of 4 matches the entry count.
        ''' </summary>
        Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim ht = New Dictionary(Of String, Object)(4)
            ht("cr_recon_detailno") = _cr_recon_detailno
            ht("crdetailno") = _crdetailno
            ht("crrekonno") = _crrekonno
            ht("cr_reconno") = _cr_reconno
            Return ht
        End Function
        ''' <summary>
        ''' colidx maps column names to reader ordinals, so columns missing from the query leave
        ''' fields untouched. GetInt32 expects an integer-typed column, and DBNull becomes Nothing,
        ''' or 0 for the primary key.
        ''' </summary>
        Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim index As Integer = 0
            If colidx.TryGetValue("cr_recon_detailno", index) Then
                If reader.IsDBNull(index) Then
                    _cr_recon_detailno = Nothing
                Else
                    _cr_recon_detailno = reader.GetInt32(index)
                End If
            End If
            ' Like _FromDictionary, this writes fields directly, without clearing cached related
            ' objects or raising notifications.
            If colidx.TryGetValue("crdetailno", index) Then
                If reader.IsDBNull(index) Then
                    _crdetailno = Nothing
                Else
                    _crdetailno = reader.GetInt32(index)
                End If
            End If
            If colidx.TryGetValue("crrekonno", index) Then
                If reader.IsDBNull(index) Then
                    _crrekonno = Nothing
                Else
                    _crrekonno = reader.GetInt32(index)
                End If
            End If
            If colidx.TryGetValue("cr_reconno", index) Then
                If reader.IsDBNull(index) Then
                    _cr_reconno = Nothing
                Else
                    _cr_reconno = reader.GetInt32(index)
                End If
            End If
        End Sub

#End Region ' INTERNAL

    End Class
End Namespace
