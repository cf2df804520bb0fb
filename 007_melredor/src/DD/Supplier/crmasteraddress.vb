' Represents one row of the CRMASTERADDRESS table as a change-tracked entity built on DDbase,
' keyed by the integer addressno. Each scalar column is a property whose setter truncates strings
' to a column width, passes the value through PropertyModify, and calls PropertyHasChanged only
' when the stored value differs. Each of the six foreign keys (address type, city, country,
' creditor, province, suburb) comes with a lazily loaded navigation object and load, unload,
' isloaded and set helpers, all sharing the _ddx context and the __AutoLoad flag. Rows enter
' through _FromSQLReader or _FromDictionary, which write the backing fields directly, and leave
' through _ToDictionary.
Namespace DD.Supplier

    ''' <summary>
    ''' The DataContract serializers carry only the scalar and key members marked DataMember. The
    ''' navigation objects are marked IgnoreDataMember and JsonIgnore, so after deserialization only
    ''' the ids arrive, and the related rows must be loaded again through a context.
    ''' </summary>
    <Serializable()>
    <Runtime.Serialization.DataContract()>
    Public Class Crmasteraddress
        Inherits DDbase

        ''' <summary>
        ''' Table name the base class uses for this entity; it matches the literal table name in the
        ''' existence-check error messages of the foreign key setters.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "CRMASTERADDRESS"
            End Get
        End Property


        ''' <summary>
        ''' Generic access to the key as Object. The setter goes through the addressno property
        ''' rather than the field, so PropertyModify and change notification apply. A value that VB
        ''' cannot convert implicitly to Integer throws at run time.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Overrides Property __primarykey As Object
            Get
                Return addressno
            End Get
            Set(ByVal Value As Object)
                addressno = Value
            End Set
        End Property


        ''' <summary>
        ''' Column name paired with __primarykey; it is the same "addressno" key that _ToDictionary,
        ''' _FromDictionary and _FromSQLReader use.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "addressno"
            End Get
        End Property


        ''' <summary>
        ''' Because addressno is a plain Integer, an unsaved or null-read row yields "0" here, never
        ''' Nothing, unlike the NiceID properties of the nullable keys.
        ''' </summary>
        Public ReadOnly Property addressno_NiceID As String
          Get
            Return addressno.ToString
          End Get
        End Property

        ''' <summary>
        ''' Integer setter pattern shared by branchno and serverno: no truncation and no
        ''' zero-to-null mapping, just PropertyModify followed by a value comparison.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property addressno As Integer
            Get
                Return _addressno
            End Get
            Set(ByVal value As Integer)
                Dim _chg As Boolean = False
                ' The comparison below uses whatever PropertyModify returns, so a value that
                ' PropertyModify maps back to the stored one raises no notification.
                value = PropertyModify("addressno", value)
                If Me._addressno <> value Then
                    _chg = True
                End If
                If _chg Then
                    Me._addressno = value
                    PropertyHasChanged("addressno")
                End If
            End Set
        End Property
        Private _addressno As Integer

        ''' <summary>
        ''' String setter pattern shared by every text column here; only the width differs (200 for
        ''' add1). The width check runs before PropertyModify, so a value PropertyModify lengthens
        ''' is stored untruncated.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property add1 As String
            Get
                Return _add1
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                ' A 205-character value keeps its first 200 characters. Truncation alone sets
                ' _chg, so PropertyHasChanged fires even when the cut value equals the one already
                ' stored.
                If value IsNot Nothing AndAlso value.Length > 200 Then value = value.Substring(0, 200) : _chg = True
                value = PropertyModify("add1", value)
                ' Null and non-null are handled apart so that Equals is never called on Nothing.
                ' Setting Nothing over a stored string counts as a change, and Nothing over
                ' Nothing does not.
                If value Is Nothing Then
                    If Me._add1 IsNot Nothing Then _chg = True
                Else
                    ' String.Equals compares ordinally, so "Main" replacing "main" is a change and
                    ' is stored and notified.
                    If Not value.Equals(Me._add1) Then _chg = True
                End If
                If _chg Then
                    Me._add1 = value
                    PropertyHasChanged("add1")
                End If
            End Set
        End Property
        Private _add1 As String

        ''' <summary>
        ''' Same truncate, modify and compare pattern as add1, with a 150-character width.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property add2 As String
            Get
                Return _add2
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 150 Then value = value.Substring(0, 150) : _chg = True
                value = PropertyModify("add2", value)
                If value Is Nothing Then
                    If Me._add2 IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._add2) Then _chg = True
                End If
                If _chg Then
                    Me._add2 = value
                    PropertyHasChanged("add2")
                End If
            End Set
        End Property
        Private _add2 As String

        ''' <summary>
        ''' Same pattern again, also cut to 150 characters.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property add3 As String
            Get
                Return _add3
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 150 Then value = value.Substring(0, 150) : _chg = True
                value = PropertyModify("add3", value)
                If value Is Nothing Then
                    If Me._add3 IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._add3) Then _chg = True
                End If
                If _chg Then
                    Me._add3 = value
                    PropertyHasChanged("add3")
                End If
            End Set
        End Property
        Private _add3 As String

        ''' <summary>
        ''' Nullable foreign key to C_Addresstype. The setter maps 0 to Nothing, may check that the
        ''' target row exists, drops any cached Addresstype object, then stores the key and
        ''' notifies. The Country, City, Creditor, Province and Subburb keys follow the same steps.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property addresstypeno As Nullable(Of Integer)
            Get
                Return _addresstypeno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' With a Nullable, value = 0 is Nothing when value is Nothing, so If treats it as
                ' False. Only an actual 0 becomes Nothing, which means 0 and Nothing both mean "no
                ' address type".
                If value = 0 Then value = Nothing
                Dim _chg As Boolean = False
                value = PropertyModify("addresstypeno", value)
                If value Is Nothing Then
                    If Me._addresstypeno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._addresstypeno) Then _chg = True
                End If
                If _chg Then
                    ' The existence check runs only when a context is attached, the new value is
                    ' non-null, the context is not in its _loading state, and __checkForeignExists
                    ' is set. Clearing the key to Nothing never queries the database.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        ' On a missing C_ADDRESSTYPE row this throws before any field is touched,
                        ' so the old key and the cached object stay as they were.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Addresstype)(value) Then Throw New DatabaseNotFoundException(String.Format("C_ADDRESSTYPE #{0} Does Not Exist In Database [Crmasteraddress]", value))
                    End If
                    ' The cached navigation object is dropped on every accepted key change, so the
                    ' next Addresstype read reloads it for the new key instead of returning the
                    ' previous row.
                    _Addresstype = Nothing
                    Me._addresstypeno = value
                    PropertyHasChanged("addresstypeno")
                End If
            End Set
        End Property
        Private _addresstypeno As Nullable(Of Integer)

        ''' <summary>
        ''' Lazy navigation to the C_Addresstype row named by _addresstypeno. With no key it returns
        ''' Nothing without any load. With a key but no cached object it calls loadAddresstype when
        ''' __AutoLoad is set, and otherwise throws to force an explicit load first.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <Runtime.Serialization.IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)>
        Overridable ReadOnly Property Addresstype As Global.melredor.Common.C_Addresstype
            Get
                If Not _addresstypeno.HasValue Then Return Nothing
                If _Addresstype Is Nothing Then
                    ' Under __AutoLoad with no context attached, loadAddresstype returns quietly,
                    ' so this getter then returns Nothing even though a key is set.
                    If __AutoLoad Then loadAddresstype(False) Else Throw New Exception("Attempted to access Addresstype before calling loadAddresstype [C_ADDRESSTYPE]")
                End If
                Return _Addresstype
            End Get
        End Property
        ''' <summary>
        ''' Cache for the related row. loadAddresstype and setAddresstype fill it; the key setter,
        ''' unloadAddresstype and loadAddresstype (when the key is empty) clear it.
        ''' </summary>
        Private _Addresstype As Global.melredor.Common.C_Addresstype = Nothing

        ''' <summary>
        ''' Returns Nothing, not an empty string, when the key is null; otherwise the decimal text
        ''' of the id, e.g. 7 gives "7".
        ''' </summary>
        Public ReadOnly Property addresstypeno_NiceID As String
            Get
                If Not addresstypeno.HasValue Then Return Nothing
                Return addresstypeno.ToString
            End Get
        End Property


        ''' <summary>
        ''' Reports only whether an object is cached, without checking that its key still matches
        ''' _addresstypeno.
        ''' </summary>
        Public Function isloadedAddresstype() As Boolean
            If _Addresstype Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Dropping the cache leaves the key alone, so the next Addresstype read reloads under
        ''' __AutoLoad or throws without it.
        ''' </summary>
        Sub unloadAddresstype()
            _Addresstype = Nothing
        End Sub


        ''' <summary>
        ''' Fills _Addresstype from the key using this entity's context. reload forces a fresh fetch
        ''' even when a matching object is cached, and cached selects the context's LoadCached path
        ''' over Load.
        ''' </summary>
        Overloads Sub loadAddresstype(Optional reload As Boolean = False, Optional cached As Boolean = False)

            ' The local copy of the context shadows the field for the rest of this method.
            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then
                ' With __AutoLoad the missing context is tolerated silently; without it the caller
                ' gets an exception naming this method.
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadAddresstype")
            End If
            If Not _addresstypeno.HasValue Then
                _Addresstype = Nothing
                Return
            End If
            ' Skips the fetch only when an object is already cached, reload is False, and the
            ' cached object's __primarykey equals the current key. A stale object for an older key
            ' is fetched again.
            If _Addresstype IsNot Nothing AndAlso Not reload AndAlso (_Addresstype Is Nothing OrElse _Addresstype.__primarykey = _addresstypeno) Then Return
            ' Whichever path runs, its result replaces the cache, so a lookup that returns Nothing
            ' leaves nothing loaded.
            If cached Then
                _Addresstype = _ddx.LoadCached(Of Global.melredor.Common.C_Addresstype)(_addresstypeno)
            Else
                _Addresstype = _ddx.Load(Of Global.melredor.Common.C_Addresstype)(_addresstypeno)
            End If
        End Sub

        ''' <summary>
        ''' Assigns the related object and its key together, writing the fields directly. That
        ''' bypasses the existence check, PropertyModify and the 0-to-Nothing mapping of the
        ''' addresstypeno setter. Notification happens only when the key ends up different or the
        ''' object is first set.
        ''' </summary>
        Public Sub setAddresstype(ob As Global.melredor.Common.C_Addresstype)
            Dim _chg As Boolean
            If isloadedAddresstype() Then
                ' When an object is already loaded, a change means a different instance by
                ' reference. When nothing is loaded, any call starts out as a change.
                _chg = Not Addresstype Is ob
            Else
                _chg = True
            End If
            _Addresstype = ob
            If ob Is Nothing Then
                _addresstypeno = Nothing
            ElseIf _addresstypeno.HasValue AndAlso _addresstypeno = ob.__primarykey Then
                _chg = False
            Else
                ' The object's key arrives as Object and is converted with Convert.ToInt32, so a
                ' key that cannot become an Int32 throws here, after _Addresstype has already been
                ' replaced.
                _addresstypeno = Convert.ToInt32(ob.__primarykey)
                _chg = True
            End If
            ' Passing Nothing keeps the earlier flag, so it notifies whenever nothing was loaded
            ' or a loaded object is being removed, even if the key was already empty.
            If _chg Then PropertyHasChanged("addresstypeno")
        End Sub


        ''' <summary>
        ''' Text pattern with a 20-character width.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property boxno As String
            Get
                Return _boxno
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 20 Then value = value.Substring(0, 20) : _chg = True
                value = PropertyModify("boxno", value)
                If value Is Nothing Then
                    If Me._boxno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._boxno) Then _chg = True
                End If
                If _chg Then
                    Me._boxno = value
                    PropertyHasChanged("boxno")
                End If
            End Set
        End Property
        Private _boxno As String

        ''' <summary>
        ''' Integer column with no link to another entity; it has no existence check, and 0 is
        ''' stored as 0 rather than mapped to Nothing.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property branchno As Integer
            Get
                Return _branchno
            End Get
            Set(ByVal value As Integer)
                Dim _chg As Boolean = False
                value = PropertyModify("branchno", value)
                If Me._branchno <> value Then
                    _chg = True
                End If
                If _chg Then
                    Me._branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        Private _branchno As Integer

        ''' <summary>
        ''' Text pattern with the widest width here, 255 characters.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property building As String
            Get
                Return _building
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : _chg = True
                value = PropertyModify("building", value)
                If value Is Nothing Then
                    If Me._building IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._building) Then _chg = True
                End If
                If _chg Then
                    Me._building = value
                    PropertyHasChanged("building")
                End If
            End Set
        End Property
        Private _building As String

        ''' <summary>
        ''' Text pattern cut to 15 characters; the value is kept as text, not parsed as a number.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property buildingnumber As String
            Get
                Return _buildingnumber
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 15 Then value = value.Substring(0, 15) : _chg = True
                value = PropertyModify("buildingnumber", value)
                If value Is Nothing Then
                    If Me._buildingnumber IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._buildingnumber) Then _chg = True
                End If
                If _chg Then
                    Me._buildingnumber = value
                    PropertyHasChanged("buildingnumber")
                End If
            End Set
        End Property
        Private _buildingnumber As String

        ''' <summary>
        ''' Foreign key to C_Town with the same steps as addresstypeno. Note that the dictionary and
        ''' the SQL column for this field are keyed "city", not "cityno".
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property cityno As Nullable(Of Integer)
            Get
                Return _cityno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _chg As Boolean = False
                value = PropertyModify("cityno", value)
                If value Is Nothing Then
                    If Me._cityno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._cityno) Then _chg = True
                End If
                If _chg Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Town)(value) Then Throw New DatabaseNotFoundException(String.Format("C_TOWN #{0} Does Not Exist In Database [Crmasteraddress]", value))
                    End If
                    _City = Nothing
                    Me._cityno = value
                    PropertyHasChanged("cityno")
                End If
            End Set
        End Property
        Private _cityno As Nullable(Of Integer)

        ''' <summary>
        ''' Lazy C_Town navigation, with the same no-key, auto-load and throw rules as Addresstype.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <System.ComponentModel.Browsable(True)>
        <Runtime.Serialization.IgnoreDataMember()> _
        Overridable ReadOnly Property City As Global.melredor.Common.C_Town
            Get
                If Not _cityno.HasValue Then Return Nothing
                If _City Is Nothing Then
                    If __AutoLoad Then loadCity(False) Else Throw New Exception("Attempted to access City before calling loadCity [C_TOWN]")
                End If
                Return _City
            End Get
        End Property
        Private _City As Global.melredor.Common.C_Town = Nothing

        Public ReadOnly Property cityno_NiceID As String
            Get
                If Not cityno.HasValue Then Return Nothing
                Return cityno.ToString
            End Get
        End Property


        Public Function isloadedCity() As Boolean
            If _City Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCity()
            _City = Nothing
        End Sub


        ''' <summary>
        ''' Same load logic as loadAddresstype, applied to _cityno and the C_Town type.
        ''' </summary>
        Overloads Sub loadCity(Optional reload As Boolean = False, Optional cached As Boolean = False)

            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCity")
            End If
            If Not _cityno.HasValue Then
                _City = Nothing
                Return
            End If
            If _City IsNot Nothing AndAlso Not reload AndAlso (_City Is Nothing OrElse _City.__primarykey = _cityno) Then Return
            If cached Then
                _City = _ddx.LoadCached(Of Global.melredor.Common.C_Town)(_cityno)
            Else
                _City = _ddx.Load(Of Global.melredor.Common.C_Town)(_cityno)
            End If
        End Sub

        ''' <summary>
        ''' Same pairing of object and key as setAddresstype; the notification names "cityno" even
        ''' though the dictionary key is "city".
        ''' </summary>
        Public Sub setCity(ob As Global.melredor.Common.C_Town)
            Dim _chg As Boolean
            If isloadedCity() Then
                _chg = Not City Is ob
            Else
                _chg = True
            End If
            _City = ob
            If ob Is Nothing Then
                _cityno = Nothing
            ElseIf _cityno.HasValue AndAlso _cityno = ob.__primarykey Then
                _chg = False
            Else
                _cityno = Convert.ToInt32(ob.__primarykey)
                _chg = True
            End If
            If _chg Then PropertyHasChanged("cityno")
        End Sub


        ''' <summary>
        ''' Foreign key to C_Country, with the 0-to-Nothing mapping, conditional existence check and
        ''' cache drop seen in addresstypeno.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property countryno As Nullable(Of Integer)
            Get
                Return _countryno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _chg As Boolean = False
                value = PropertyModify("countryno", value)
                If value Is Nothing Then
                    If Me._countryno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._countryno) Then _chg = True
                End If
                If _chg Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Country)(value) Then Throw New DatabaseNotFoundException(String.Format("C_COUNTRY #{0} Does Not Exist In Database [Crmasteraddress]", value))
                    End If
                    _Country = Nothing
                    Me._countryno = value
                    PropertyHasChanged("countryno")
                End If
            End Set
        End Property
        Private _countryno As Nullable(Of Integer)

        ''' <summary>
        ''' Lazy C_Country navigation with the same rules as the other navigation getters.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <Runtime.Serialization.IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)>
        Overridable ReadOnly Property Country As Global.melredor.Common.C_Country
            Get
                If Not _countryno.HasValue Then Return Nothing
                If _Country Is Nothing Then
                    If __AutoLoad Then loadCountry(False) Else Throw New Exception("Attempted to access Country before calling loadCountry [C_COUNTRY]")
                End If
                Return _Country
            End Get
        End Property
        Private _Country As Global.melredor.Common.C_Country = Nothing

        Public ReadOnly Property countryno_NiceID As String
            Get
                If Not countryno.HasValue Then Return Nothing
                Return countryno.ToString
            End Get
        End Property


        Public Function isloadedCountry() As Boolean
            If _Country Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCountry()
            _Country = Nothing
        End Sub


        ''' <summary>
        ''' Loads _Country from _countryno; the early-return and reload conditions match
        ''' loadAddresstype.
        ''' </summary>
        Overloads Sub loadCountry(Optional reload As Boolean = False, Optional cached As Boolean = False)

            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCountry")
            End If
            If Not _countryno.HasValue Then
                _Country = Nothing
                Return
            End If
            If _Country IsNot Nothing AndAlso Not reload AndAlso (_Country Is Nothing OrElse _Country.__primarykey = _countryno) Then Return
            If cached Then
                _Country = _ddx.LoadCached(Of Global.melredor.Common.C_Country)(_countryno)
            Else
                _Country = _ddx.Load(Of Global.melredor.Common.C_Country)(_countryno)
            End If
        End Sub

        ''' <summary>
        ''' Swaps _Country and _countryno together without the setter's checks, notifying
        ''' "countryno" on a real change.
        ''' </summary>
        Public Sub setCountry(ob As Global.melredor.Common.C_Country)
            Dim _chg As Boolean
            If isloadedCountry() Then
                _chg = Not Country Is ob
            Else
                _chg = True
            End If
            _Country = ob
            If ob Is Nothing Then
                _countryno = Nothing
            ElseIf _countryno.HasValue AndAlso _countryno = ob.__primarykey Then
                _chg = False
            Else
                _countryno = Convert.ToInt32(ob.__primarykey)
                _chg = True
            End If
            If _chg Then PropertyHasChanged("countryno")
        End Sub


        ''' <summary>
        ''' Foreign key to the Crmaster table. Its existence check looks up CRMASTER; otherwise it
        ''' follows the addresstypeno pattern.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property creditorno As Nullable(Of Integer)
            Get
                Return _creditorno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _chg As Boolean = False
                value = PropertyModify("creditorno", value)
                If value Is Nothing Then
                    If Me._creditorno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._creditorno) Then _chg = True
                End If
                If _chg Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Crmasteraddress]", value))
                    End If
                    _Creditor = Nothing
                    Me._creditorno = value
                    PropertyHasChanged("creditorno")
                End If
            End Set
        End Property
        Private _creditorno As Nullable(Of Integer)

        ''' <summary>
        ''' Lazy navigation to the Crmaster row; it throws when the object is not loaded and
        ''' __AutoLoad is off.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <Runtime.Serialization.IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnore()> _
        Overridable ReadOnly Property Creditor As Global.melredor.Supplier.Crmaster
            Get
                If Not _creditorno.HasValue Then Return Nothing
                If _Creditor Is Nothing Then
                    If __AutoLoad Then loadCreditor(False) Else Throw New Exception("Attempted to access Creditor before calling loadCreditor [CRMASTER]")
                End If
                Return _Creditor
            End Get
        End Property
        Private _Creditor As Global.melredor.Supplier.Crmaster = Nothing

        Public ReadOnly Property creditorno_NiceID As String
            Get
                If Not creditorno.HasValue Then Return Nothing
                Return creditorno.ToString
            End Get
        End Property


        Public Function isloadedCreditor() As Boolean
            If _Creditor Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCreditor()
            _Creditor = Nothing
        End Sub


        ''' <summary>
        ''' Loads the Crmaster row for _creditorno through Load or LoadCached, skipping the fetch
        ''' when a matching object is already cached.
        ''' </summary>
        Overloads Sub loadCreditor(Optional reload As Boolean = False, Optional cached As Boolean = False)

            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCreditor")
            End If
            If Not _creditorno.HasValue Then
                _Creditor = Nothing
                Return
            End If
            If _Creditor IsNot Nothing AndAlso Not reload AndAlso (_Creditor Is Nothing OrElse _Creditor.__primarykey = _creditorno) Then Return
            If cached Then
                _Creditor = _ddx.LoadCached(Of Global.melredor.Supplier.Crmaster)(_creditorno)
            Else
                _Creditor = _ddx.Load(Of Global.melredor.Supplier.Crmaster)(_creditorno)
            End If
        End Sub

        ''' <summary>
        ''' Sets the Crmaster object and its key together, converting the object's key with
        ''' Convert.ToInt32, and notifies "creditorno" on a change.
        ''' </summary>
        Public Sub setCreditor(ob As Global.melredor.Supplier.Crmaster)
            Dim _chg As Boolean
            If isloadedCreditor() Then
                _chg = Not Creditor Is ob
            Else
                _chg = True
            End If
            _Creditor = ob
            If ob Is Nothing Then
                _creditorno = Nothing
            ElseIf _creditorno.HasValue AndAlso _creditorno = ob.__primarykey Then
                _chg = False
            Else
                _creditorno = Convert.ToInt32(ob.__primarykey)
                _chg = True
            End If
            If _chg Then PropertyHasChanged("creditorno")
        End Sub


        ''' <summary>
        ''' Text pattern cut to 16 characters.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property erfno As String
            Get
                Return _erfno
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 16 Then value = value.Substring(0, 16) : _chg = True
                value = PropertyModify("erfno", value)
                If value Is Nothing Then
                    If Me._erfno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._erfno) Then _chg = True
                End If
                If _chg Then
                    Me._erfno = value
                    PropertyHasChanged("erfno")
                End If
            End Set
        End Property
        Private _erfno As String

        ''' <summary>
        ''' Latitude is kept as text of up to 16 characters; nothing here checks that it is numeric.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property gpslat As String
            Get
                Return _gpslat
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 16 Then value = value.Substring(0, 16) : _chg = True
                value = PropertyModify("gpslat", value)
                If value Is Nothing Then
                    If Me._gpslat IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._gpslat) Then _chg = True
                End If
                If _chg Then
                    Me._gpslat = value
                    PropertyHasChanged("gpslat")
                End If
            End Set
        End Property
        Private _gpslat As String

        ''' <summary>
        ''' Longitude uses the same 16-character text rule as gpslat.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property gpslong As String
            Get
                Return _gpslong
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 16 Then value = value.Substring(0, 16) : _chg = True
                value = PropertyModify("gpslong", value)
                If value Is Nothing Then
                    If Me._gpslong IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._gpslong) Then _chg = True
                End If
                If _chg Then
                    Me._gpslong = value
                    PropertyHasChanged("gpslong")
                End If
            End Set
        End Property
        Private _gpslong As String

        ''' <summary>
        ''' Foreign key to C_Province with the same zero mapping, conditional existence check and
        ''' cache drop as the other keys.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property provinceno As Nullable(Of Integer)
            Get
                Return _provinceno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _chg As Boolean = False
                value = PropertyModify("provinceno", value)
                If value Is Nothing Then
                    If Me._provinceno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._provinceno) Then _chg = True
                End If
                If _chg Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Province)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROVINCE #{0} Does Not Exist In Database [Crmasteraddress]", value))
                    End If
                    _Province = Nothing
                    Me._provinceno = value
                    PropertyHasChanged("provinceno")
                End If
            End Set
        End Property
        Private _provinceno As Nullable(Of Integer)

        ''' <summary>
        ''' Lazy C_Province navigation; a null key returns Nothing without touching the context.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <Newtonsoft.Json.JsonIgnore()> _
        <Runtime.Serialization.IgnoreDataMember()> _
        Overridable ReadOnly Property Province As Global.melredor.Common.C_Province
            Get
                If Not _provinceno.HasValue Then Return Nothing
                If _Province Is Nothing Then
                    If __AutoLoad Then loadProvince(False) Else Throw New Exception("Attempted to access Province before calling loadProvince [C_PROVINCE]")
                End If
                Return _Province
            End Get
        End Property
        Private _Province As Global.melredor.Common.C_Province = Nothing

        Public ReadOnly Property provinceno_NiceID As String
            Get
                If Not provinceno.HasValue Then Return Nothing
                Return provinceno.ToString
            End Get
        End Property


        Public Function isloadedProvince() As Boolean
            If _Province Is Nothing Then Return False
            Return True
        End Function
        Sub unloadProvince()
            _Province = Nothing
        End Sub


        ''' <summary>
        ''' Loads _Province from _provinceno; an empty key clears the cache and returns.
        ''' </summary>
        Overloads Sub loadProvince(Optional reload As Boolean = False, Optional cached As Boolean = False)

            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadProvince")
            End If
            If Not _provinceno.HasValue Then
                _Province = Nothing
                Return
            End If
            If _Province IsNot Nothing AndAlso Not reload AndAlso (_Province Is Nothing OrElse _Province.__primarykey = _provinceno) Then Return
            If cached Then
                _Province = _ddx.LoadCached(Of Global.melredor.Common.C_Province)(_provinceno)
            Else
                _Province = _ddx.Load(Of Global.melredor.Common.C_Province)(_provinceno)
            End If
        End Sub

        ''' <summary>
        ''' Pairs _Province and _provinceno directly and notifies "provinceno" only when the key or
        ''' the loaded instance changes.
        ''' </summary>
        Public Sub setProvince(ob As Global.melredor.Common.C_Province)
            Dim _chg As Boolean
            If isloadedProvince() Then
                _chg = Not Province Is ob
            Else
                _chg = True
            End If
            _Province = ob
            If ob Is Nothing Then
                _provinceno = Nothing
            ElseIf _provinceno.HasValue AndAlso _provinceno = ob.__primarykey Then
                _chg = False
            Else
                _provinceno = Convert.ToInt32(ob.__primarykey)
                _chg = True
            End If
            If _chg Then PropertyHasChanged("provinceno")
        End Sub


        ''' <summary>
        ''' Plain Integer column following the addressno setter pattern; 0 is kept as a real value.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property serverno As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim _chg As Boolean = False
                value = PropertyModify("serverno", value)
                If Me._serverno <> value Then
                    _chg = True
                End If
                If _chg Then
                    Me._serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property
        Private _serverno As Integer

        ''' <summary>
        ''' Foreign key to C_Suburb, spelled subburbno here. The dictionary and SQL column use
        ''' "subburb" for this field.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property subburbno As Nullable(Of Integer)
            Get
                Return _subburbno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                If value = 0 Then value = Nothing
                Dim _chg As Boolean = False
                value = PropertyModify("subburbno", value)
                If value Is Nothing Then
                    If Me._subburbno IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._subburbno) Then _chg = True
                End If
                If _chg Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Suburb)(value) Then Throw New DatabaseNotFoundException(String.Format("C_SUBURB #{0} Does Not Exist In Database [Crmasteraddress]", value))
                    End If
                    _Subburb = Nothing
                    Me._subburbno = value
                    PropertyHasChanged("subburbno")
                End If
            End Set
        End Property
        Private _subburbno As Nullable(Of Integer)

        ''' <summary>
        ''' Lazy C_Suburb navigation, with the same auto-load or throw behaviour as the other
        ''' navigation getters.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <Runtime.Serialization.IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)>
        Overridable ReadOnly Property Subburb As Global.melredor.Common.C_Suburb
            Get
                If Not _subburbno.HasValue Then Return Nothing
                If _Subburb Is Nothing Then
                    If __AutoLoad Then loadSubburb(False) Else Throw New Exception("Attempted to access Subburb before calling loadSubburb [C_SUBURB]")
                End If
                Return _Subburb
            End Get
        End Property
        Private _Subburb As Global.melredor.Common.C_Suburb = Nothing

        Public ReadOnly Property subburbno_NiceID As String
            Get
                If Not subburbno.HasValue Then Return Nothing
                Return subburbno.ToString
            End Get
        End Property


        Public Function isloadedSubburb() As Boolean
            If _Subburb Is Nothing Then Return False
            Return True
        End Function
        Sub unloadSubburb()
            _Subburb = Nothing
        End Sub


        ''' <summary>
        ''' Loads _Subburb from _subburbno; reload and cached act as in loadAddresstype.
        ''' </summary>
        Overloads Sub loadSubburb(Optional reload As Boolean = False, Optional cached As Boolean = False)

            Dim _ddx As MelreDorContext = Me._ddx
            If _ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadSubburb")
            End If
            If Not _subburbno.HasValue Then
                _Subburb = Nothing
                Return
            End If
            If _Subburb IsNot Nothing AndAlso Not reload AndAlso (_Subburb Is Nothing OrElse _Subburb.__primarykey = _subburbno) Then Return
            If cached Then
                _Subburb = _ddx.LoadCached(Of Global.melredor.Common.C_Suburb)(_subburbno)
            Else
                _Subburb = _ddx.Load(Of Global.melredor.Common.C_Suburb)(_subburbno)
            End If
        End Sub

        ''' <summary>
        ''' Pairs _Subburb and _subburbno and notifies "subburbno" on a real change.
        ''' </summary>
        Public Sub setSubburb(ob As Global.melredor.Common.C_Suburb)
            Dim _chg As Boolean
            If isloadedSubburb() Then
                _chg = Not Subburb Is ob
            Else
                _chg = True
            End If
            _Subburb = ob
            If ob Is Nothing Then
                _subburbno = Nothing
            ElseIf _subburbno.HasValue AndAlso _subburbno = ob.__primarykey Then
                _chg = False
            Else
                _subburbno = Convert.ToInt32(ob.__primarykey)
                _chg = True
            End If
            If _chg Then PropertyHasChanged("subburbno")
        End Sub


        ''' <summary>
        ''' Text pattern cut to 12 characters.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property zipcode As String
            Get
                Return _zipcode
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 12 Then value = value.Substring(0, 12) : _chg = True
                value = PropertyModify("zipcode", value)
                If value Is Nothing Then
                    If Me._zipcode IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._zipcode) Then _chg = True
                End If
                If _chg Then
                    Me._zipcode = value
                    PropertyHasChanged("zipcode")
                End If
            End Set
        End Property
        Private _zipcode As String

        ''' <summary>
        ''' Text pattern, also cut to 12 characters.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Overridable Property zipstreet As String
            Get
                Return _zipstreet
            End Get
            Set(ByVal value As String)
                Dim _chg As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 12 Then value = value.Substring(0, 12) : _chg = True
                value = PropertyModify("zipstreet", value)
                If value Is Nothing Then
                    If Me._zipstreet IsNot Nothing Then _chg = True
                Else
                    If Not value.Equals(Me._zipstreet) Then _chg = True
                End If
                If _chg Then
                    Me._zipstreet = value
                    PropertyHasChanged("zipstreet")
                End If
            End Set
        End Property
        Private _zipstreet As String

#Region "Dictionary Functions"

#Disable Warning
        ''' <summary>
        ''' Name-to-type map handed to SanitizeDictionary. It has 26 entries for the 20 stored
        ''' columns, because it also lists the six navigation names, each typed as Nullable(Of
        ''' Integer). The capacity of 20 is only an initial size.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(20)
            dict("addressno") = GetType(Integer)
            dict("add1") = GetType(String)
            dict("add2") = GetType(String)
            dict("add3") = GetType(String)
            dict("addresstypeno") = GetType(Nullable(Of Integer))
            ' Navigation names sit beside their key names; "Addresstype" is typed as the key type,
            ' not as C_Addresstype.
            dict("Addresstype") = GetType(Nullable(Of Integer))
            dict("boxno") = GetType(String)
            dict("branchno") = GetType(Integer)
            dict("building") = GetType(String)
            dict("buildingnumber") = GetType(String)
            ' The city key appears as "city" and "City", matching the "city" key that
            ' _ToDictionary writes, and there is no "cityno" entry.
            dict("city") = GetType(Nullable(Of Integer))
            dict("City") = GetType(Nullable(Of Integer))
            dict("countryno") = GetType(Nullable(Of Integer))
            dict("Country") = GetType(Nullable(Of Integer))
            dict("creditorno") = GetType(Nullable(Of Integer))
            dict("Creditor") = GetType(Nullable(Of Integer))
            dict("erfno") = GetType(String)
            dict("gpslat") = GetType(String)
            dict("gpslong") = GetType(String)
            dict("provinceno") = GetType(Nullable(Of Integer))
            dict("Province") = GetType(Nullable(Of Integer))
            dict("serverno") = GetType(Integer)
            ' The suburb key appears as "subburb" and "Subburb", matching the dictionary and
            ' column name "subburb".
            dict("subburb") = GetType(Nullable(Of Integer))
            dict("Subburb") = GetType(Nullable(Of Integer))
            dict("zipcode") = GetType(String)
            dict("zipstreet") = GetType(String)
            Return dict
        End Function
#Enable Warning

        ''' <summary>
        ''' Runs the incoming dictionary through the base SanitizeDictionary with this class's field
        ''' map, and returns its result for _FromDictionary to read.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Copies values straight into the backing fields. That skips truncation, PropertyModify,
        ''' existence checks and PropertyHasChanged, and leaves cached navigation objects in place.
        ''' A key absent from the dictionary leaves its field untouched, so a partial dictionary
        ''' updates only the fields it names.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' With sanitize set, the dictionary read below is the one SanitizeDictionary returns,
            ' not the caller's.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim _fieldvalue As Object = Nothing
            If dict.TryGetValue("addressno", _fieldvalue) Then
                ' DBNull becomes Nothing, which for this Integer field means 0. Any other value is
                ' converted implicitly from Object, so a value that can't be converted throws at
                ' that assignment.
                If TypeOf _fieldvalue Is DBNull Then
                    _addressno = Nothing
                Else
                    _addressno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("add1", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _add1 = Nothing
                Else
                    _add1 = _fieldvalue
                End If
            End If

            If dict.TryGetValue("add2", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _add2 = Nothing
                Else
                    _add2 = _fieldvalue
                End If
            End If

            If dict.TryGetValue("add3", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _add3 = Nothing
                Else
                    _add3 = _fieldvalue
                End If
            End If

            If dict.TryGetValue("addresstypeno", _fieldvalue) Then
                ' A DBNull key becomes a null Nullable, but a stored 0 is kept as 0 because the
                ' setter's zero mapping is not applied here.
                If TypeOf _fieldvalue Is DBNull Then
                    _addresstypeno = Nothing
                Else
                    _addresstypeno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("boxno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _boxno = Nothing
                Else
                    _boxno = _fieldvalue
                End If
            End If

            ' DBNull for a non-nullable Integer lands as 0, the same result _FromSQLReader gives
            ' for a NULL column.
            If dict.TryGetValue("branchno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _branchno = Nothing
                Else
                    _branchno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("building", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _building = Nothing
                Else
                    _building = _fieldvalue
                End If
            End If

            If dict.TryGetValue("buildingnumber", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _buildingnumber = Nothing
                Else
                    _buildingnumber = _fieldvalue
                End If
            End If

            ' The city key is read from "city" into _cityno, mirroring _ToDictionary, so a round
            ' trip keeps the value.
            If dict.TryGetValue("city", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _cityno = Nothing
                Else
                    _cityno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("countryno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _countryno = Nothing
                Else
                    _countryno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("creditorno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _creditorno = Nothing
                Else
                    _creditorno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("erfno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _erfno = Nothing
                Else
                    _erfno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("gpslat", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _gpslat = Nothing
                Else
                    _gpslat = _fieldvalue
                End If
            End If

            If dict.TryGetValue("gpslong", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _gpslong = Nothing
                Else
                    _gpslong = _fieldvalue
                End If
            End If

            If dict.TryGetValue("provinceno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _provinceno = Nothing
                Else
                    _provinceno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("serverno", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _serverno = Nothing
                Else
                    _serverno = _fieldvalue
                End If
            End If

            ' The suburb key is read from "subburb" into _subburbno.
            If dict.TryGetValue("subburb", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _subburbno = Nothing
                Else
                    _subburbno = _fieldvalue
                End If
            End If

            If dict.TryGetValue("zipcode", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _zipcode = Nothing
                Else
                    _zipcode = _fieldvalue
                End If
            End If

            If dict.TryGetValue("zipstreet", _fieldvalue) Then
                If TypeOf _fieldvalue Is DBNull Then
                    _zipstreet = Nothing
                Else
                    _zipstreet = _fieldvalue
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes every stored column under the same names _FromDictionary reads, giving 20 entries
        ''' and no navigation objects. Null values are stored as Nothing, not DBNull, and
        ''' _FromDictionary assigns Nothing straight back, so the round trip is lossless.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(20)
            dict("addressno") = _addressno
            dict("add1") = _add1
            dict("add2") = _add2
            dict("add3") = _add3
            dict("addresstypeno") = _addresstypeno
            dict("boxno") = _boxno
            dict("branchno") = _branchno
            dict("building") = _building
            dict("buildingnumber") = _buildingnumber
            ' The city id goes out under "city" rather than the property name cityno.
            dict("city") = _cityno
            dict("countryno") = _countryno
            dict("creditorno") = _creditorno
            dict("erfno") = _erfno
            dict("gpslat") = _gpslat
            dict("gpslong") = _gpslong
            dict("provinceno") = _provinceno
            dict("serverno") = _serverno
            ' The suburb id goes out under "subburb" rather than subburbno.
            dict("subburb") = _subburbno
            dict("zipcode") = _zipcode
            dict("zipstreet") = _zipstreet
            Return dict
        End Function

        ''' <summary>
        ''' Fills the fields from the current reader row, using colidx to map column names to
        ''' ordinals. Columns missing from colidx are skipped and keep their previous values. Like
        ''' _FromDictionary, it bypasses setters and notification.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            ' Reused as the out target of every TryGetValue below, so it always holds the ordinal
            ' of the column just found.
            Dim i As Integer = Nothing
            If colidx.TryGetValue("addressno", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL key column reads as 0 because the field is a plain Integer.
                    _addressno = 0        'NULL
                Else
                    ' GetInt32 requires the column to be typed as a 32-bit integer; the reader
                    ' throws on other types rather than converting.
                    _addressno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("add1", i) Then
                If reader.IsDBNull(i) Then
                    _add1 = Nothing        'NULL
                Else
                    ' GetString needs a string-typed column; NULL is checked first because
                    ' GetString throws on a NULL value.
                    _add1 = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("add2", i) Then
                If reader.IsDBNull(i) Then
                    _add2 = Nothing        'NULL
                Else
                    _add2 = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("add3", i) Then
                If reader.IsDBNull(i) Then
                    _add3 = Nothing        'NULL
                Else
                    _add3 = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("addresstypeno", i) Then
                If reader.IsDBNull(i) Then
                    _addresstypeno = Nothing        'NULL
                Else
                    ' A non-null value is stored as read, including 0; unlike the addresstypeno
                    ' setter, nothing here maps 0 to Nothing.
                    _addresstypeno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("boxno", i) Then
                If reader.IsDBNull(i) Then
                    _boxno = Nothing        'NULL
                Else
                    _boxno = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL branchno becomes 0, the same as addressno and serverno.
                    _branchno = 0        'NULL
                Else
                    _branchno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("building", i) Then
                If reader.IsDBNull(i) Then
                    _building = Nothing        'NULL
                Else
                    _building = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("buildingnumber", i) Then
                If reader.IsDBNull(i) Then
                    _buildingnumber = Nothing        'NULL
                Else
                    _buildingnumber = reader.GetString(i)
                End If
            End If

            ' The city id is read from the column named "city".
            If colidx.TryGetValue("city", i) Then
                If reader.IsDBNull(i) Then
                    _cityno = Nothing        'NULL
                Else
                    _cityno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("countryno", i) Then
                If reader.IsDBNull(i) Then
                    _countryno = Nothing        'NULL
                Else
                    _countryno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("creditorno", i) Then
                If reader.IsDBNull(i) Then
                    _creditorno = Nothing        'NULL
                Else
                    _creditorno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("erfno", i) Then
                If reader.IsDBNull(i) Then
                    _erfno = Nothing        'NULL
                Else
                    _erfno = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("gpslat", i) Then
                If reader.IsDBNull(i) Then
                    _gpslat = Nothing        'NULL
                Else
                    _gpslat = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("gpslong", i) Then
                If reader.IsDBNull(i) Then
                    _gpslong = Nothing        'NULL
                Else
                    _gpslong = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("provinceno", i) Then
                If reader.IsDBNull(i) Then
                    _provinceno = Nothing        'NULL
                Else
                    _provinceno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("serverno", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL serverno is stored as 0, so callers cannot tell a NULL from a real 0
                    ' after loading.
                    _serverno = 0        'NULL
                Else
                    _serverno = reader.GetInt32(i)
                End If
            End If

            ' The suburb id is read from the column named "subburb".
            If colidx.TryGetValue("subburb", i) Then
                If reader.IsDBNull(i) Then
                    _subburbno = Nothing        'NULL
                Else
                    _subburbno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("zipcode", i) Then
                If reader.IsDBNull(i) Then
                    _zipcode = Nothing        'NULL
                Else
                    _zipcode = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("zipstreet", i) Then
                If reader.IsDBNull(i) Then
                    _zipstreet = Nothing        'NULL
                Else
                    ' The last column read; no post-processing follows, so the fields hold exactly
                    ' what the reader returned.
                    _zipstreet = reader.GetString(i)
                End If
            End If

        End Sub

#End Region
    End Class

End Namespace
