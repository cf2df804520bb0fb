' Maps one row of the DBMASTERADDRESS table onto a DDBase-derived object that tracks changes and
' loads its related rows on demand. Each column setter passes the incoming value through
' PropertyModify, compares the result with the stored field, and calls PropertyHasChanged only
' when the value really differs; string setters first cut the text to its column width. Each of
' the five nullable integer keys is paired with a cached related object. A load method fills that
' object through the MelreDorContext held in _ddx, a getter loads it on first read when __AutoLoad
' is set, and a set method replaces the object and its key together. Rows arrive through
' _FromDictionary or _FromSQLReader, which write the backing fields directly and skip all setter
' logic, and leave through _ToDictionary.
Imports melredor.DD
Imports melredor.DD.Common

Namespace DD.Customer

''' <summary>
''' Serializable and DataContract let the object be serialized; only members marked DataMember (the
''' column properties) are written, while the table metadata and the navigation objects carry
''' IgnoreDataMember and are left out.
''' </summary>
<Serializable(),System.Runtime.Serialization.DataContract()>
Public Class Dbmasteraddress
Inherits DDBase

#Region " Public Overrides ReadOnly Property __table() As String "

'Overrides DDBase.__table
<Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __table() As String
    Get
        ' Supplies the table name that the base class asks for through this override; it names the
        ' same table the column properties below are mapped from.
        Return "DBMASTERADDRESS"
    End Get
End Property

'Overrides DDBase.__primarykey
<Runtime.Serialization.IgnoreDataMember()> _
Public Overrides Property __primarykey() As Object
    Get
        ' The generic primary key is addressno boxed as Object, so code that works with any DDBase
        ' sees this row's Integer key.
        Return addressno
    End Get
    Set(value As Object)
        ' Goes through the addressno setter rather than the field, so the Object is implicitly
        ' converted to Integer and PropertyModify and change notification still run; a value that
        ' cannot convert to Integer raises InvalidCastException.
        addressno = value
    End Set
End Property

'Overrides DDBase.__pkcolname
<Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname() As String
    Get
        ' Column name of the key; it matches the "addressno" key that the dictionary and reader
        ' imports look up.
        Return "addressno"
    End Get
End Property

Public ReadOnly Property addressno_NiceID() As String
    Get
        ' Never returns Nothing, because addressno is a non-nullable Integer: a row whose key was
        ' never set gives "0".
        Return addressno.ToString()
    End Get
End Property


''' <summary>
''' Backing field for the primary key; it stays 0 until assigned or imported.
''' </summary>
Private _addressno As Integer
'DBMASTERADDRESS.addressno ( integer ) 
''' <summary>
''' Unique link to DBMaster
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.addressno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property addressno As Integer
    Get
        Return _addressno
    End Get
    Set(value As Integer)
        Dim changed As Boolean = False

        ' PropertyModify may replace the caller's value, so both the comparison and the stored
        ' field use its result rather than the original argument.
        value = PropertyModify("addressno", value)
        If Not _addressno = value Then
            changed = True
        End If
        ' Only a real change stores the value and raises PropertyHasChanged, so assigning 12 over
        ' an existing 12 leaves the object and its listeners untouched.
        If changed Then
            _addressno = value
            PropertyHasChanged("addressno")
        End If
    End Set
End Property

''' <summary>
''' Nullable backing field for the customer key; Nothing means this address has no linked DBMASTER
''' row.
''' </summary>
Private _custno As Integer?
'DBMASTERADDRESS.custno ( integer ) 
''' <summary>
''' FK to DBMaster.custno
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.custno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property custno As Integer?
    Get
        Return _custno
    End Get
    Set(value As Integer?)
        Dim changed As Boolean = False

        'IF the Integer is Null or 0 set to Nothing
        If Not value Is Nothing AndAlso value = 0 Then value = Nothing

        'If the property being set is a ForeignKey, ensure the referenced object exists in database
        value = PropertyModify("custno", value)
        ' Nothing is handled on either side: clearing an empty key is no change, and clearing a
        ' set key is a change. Because 0 has already become Nothing, assigning 0 clears the link
        ' rather than storing 0. Otherwise Equals compares the new value with the stored one, so 7
        ' over Nothing counts as a change.
        If value Is Nothing Then
            If Not _custno Is Nothing Then changed = True
        ElseIf Not value.Equals(_custno) Then
            changed = True
        End If
        If changed Then
            ' The existence check runs only when a context is attached, the new key is not
            ' Nothing, the context is not in its loading state, and __checkForeignExists is on. If
            ' the DBMASTER row is missing, DatabaseNotFoundException is thrown before anything is
            ' stored, so _custno and _Cust keep their old values.
            If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Customer.Dbmaster)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbmasteraddress]", value))
            End If
            'Unload currently loaded objects
            _Cust = Nothing
            ' The cached customer is dropped before the new key is stored, so the Cust getter
            ' cannot return an object that belongs to the previous key.
            _custno = value
            PropertyHasChanged("custno")
        End If
    End Set
End Property

'DBMASTERADDRESS.custno ( integer )
Private _Cust As melredor.Customer.Dbmaster = Nothing
''' <summary>
''' Excluded from both DataContract and Json.NET output, so serialized data carries only the custno
''' key and never the loaded customer.
''' </summary>
<System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
    Get
        ' A null key returns Nothing at once, without touching the context or checking __AutoLoad.
        If _custno Is Nothing Then
            Return Nothing
        End If
        If _Cust Is Nothing Then
            ' With __AutoLoad on, the first read loads the customer. If no context is attached,
            ' loadCust returns quietly and this getter still yields Nothing even though custno is
            ' set.
            If __AutoLoad = True Then
                loadCust()
            Else
                ' Without __AutoLoad, callers must call loadCust or setCust first; reading Cust
                ' when the key is set and nothing is cached throws.
                Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
            End If
        End If
        Return _Cust
    End Get
End Property
''' <summary>
''' Reads through the custno property, so it returns Nothing when there is no link and the key as
''' text otherwise, for example "42".
''' </summary>
Public ReadOnly Property custno_NiceID() As String
    Get
        If custno Is Nothing Then Return Nothing
        Return custno.ToString()
    End Get
End Property

''' <summary>
''' Reports only whether an object is cached, not whether its key still equals custno; the custno
''' setter and setCust keep the two aligned.
''' </summary>
Public Function isloadedCust() As Boolean
    If _Cust Is Nothing Then
        Return False
    End If
    Return True
End Function

''' <summary>
''' Drops the cached customer but keeps custno, so the next Cust read loads again under __AutoLoad
''' or throws otherwise.
''' </summary>
Public Sub unloadCust()
    _Cust = Nothing
End Sub

''' <summary>
''' Fills _Cust from the attached context, using LoadCached when cached is True and Load otherwise.
''' Passing reload as True fetches again even when a matching object is already held.
''' </summary>
Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        ' Under __AutoLoad a missing context is tolerated silently, so the Cust getter falls
        ' through to Nothing; called explicitly without __AutoLoad, a missing context is an error.
        If __AutoLoad Then Exit Sub
        Throw New System.Exception("_ddx DataContext not set - loadCust")
    End If
    'If the fkey value is null and the data object is not set, exit the sub
    If _custno Is Nothing Then
        ' Clears any held object so that Cust and the key agree there is no link.
        _Cust = Nothing
        Exit Sub
    End If
    'Only reload data if the foreign key value has been changed
    If _Cust IsNot Nothing Then
        If reload = False Then
            ' A held object is kept when reload is False and its primary key equals _custno. For
            ' example, a held customer with key 42 and _custno 42 exits here, while _custno 43
            ' falls through and fetches row 43.
            If _Cust Is Nothing OrElse Not (_Cust.__primarykey <> _custno) Then
                Exit Sub
            End If
        End If
    End If
    If cached Then
        ' Whatever the context returns for the key is stored as the cached customer; what happens
        ' for a key with no row is decided by the context.
        _Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
    Else
        _Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
    End If
End Sub

''' <summary>
''' Links a customer object directly: it caches the object and copies the object's primary key into
''' _custno. Unlike the custno setter, this path does not call PropertyModify, apply the
''' 0-to-Nothing rule or run the database existence check.
''' </summary>
Public Sub setCust(ob As melredor.Customer.Dbmaster)
    Dim changed As Boolean = False
    'New value
    If isloadedCust = True Then
        ' Uses an identity test with Is, so a different instance with the same key first counts as
        ' a change; the key comparison below can reset that.
        If Not Cust Is ob Then
            changed = True
        End If
    Else
        ' With nothing cached, any assignment, including Nothing, starts out counted as a change.
        changed = True
    End If
    _Cust = ob
    If ob Is Nothing Then
        ' Passing Nothing unlinks the row. The flag set above then decides whether custno is
        ' reported, so unlinking when nothing was cached still notifies even if the key was
        ' already empty.
        _custno = Nothing
    Else
        'if the assigned object already matches the established fkey, nothing has changed
        If Not _custno Is Nothing AndAlso _custno = ob.__primarykey Then
            ' A matching key overrides the earlier flag: with _custno 42 and an object whose key
            ' is 42, the cached instance is swapped without raising PropertyHasChanged.
            changed = False
        Else
            ' Convert.ToInt32 turns the object's boxed key into the Integer stored in the key
            ' field.
            _custno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed = True Then
        ' The notification names the key column custno, not Cust, so listeners see a key change
        ' whichever way the link was set.
        PropertyHasChanged("custno")
    End If
End Sub
''' <summary>
''' Backing field for the first address line; Nothing means the column is null.
''' </summary>
Private _add1 As String
'DBMASTERADDRESS.add1 ( varchar(200) ) 
''' <remarks>mapped from DBMASTERADDRESS.add1</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property add1 As String
    Get
        Return _add1
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Text longer than the 200-character column keeps only its first 200 characters; a
        ' 230-character line loses its last 30. The notice goes only to the debug output.
        If Not value Is Nothing AndAlso value.Length > 200 Then
            System.Diagnostics.Debug.WriteLine("The length of 'add1' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 200)
            ' Truncation sets the change flag on its own, so PropertyHasChanged fires even if the
            ' shortened text equals the stored value.
            changed = True
        End If
        ' PropertyModify receives the text after it has been cut to the column width.
        value = PropertyModify("add1", value)
        ' Nothing over a stored value is a change. String Equals is an ordinal, case-sensitive
        ' comparison, so "Main St" over "main st" is a change, and so is an empty string over
        ' Nothing.
        If value Is Nothing Then
            If Not _add1 Is Nothing Then changed = True
        ElseIf Not value.Equals(_add1) Then
            changed = True
        End If
        If changed Then
            _add1 = value
            PropertyHasChanged("add1")
        End If
    End Set
End Property

''' <summary>
''' Backing field for the second address line.
''' </summary>
Private _add2 As String
'DBMASTERADDRESS.add2 ( varchar(150) ) 
''' <remarks>mapped from DBMASTERADDRESS.add2</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property add2 As String
    Get
        Return _add2
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' The same truncation rule as add1, with the width of the 150-character add2 column.
        If Not value Is Nothing AndAlso value.Length > 150 Then
            System.Diagnostics.Debug.WriteLine("The length of 'add2' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 150)
            changed = True
        End If
        ' As in add1, the value is cut before PropertyModify runs and compared after it.
        value = PropertyModify("add2", value)
        If value Is Nothing Then
            If Not _add2 Is Nothing Then changed = True
        ElseIf Not value.Equals(_add2) Then
            changed = True
        End If
        If changed Then
            _add2 = value
            PropertyHasChanged("add2")
        End If
    End Set
End Property

''' <summary>
''' Backing field for the third address line.
''' </summary>
Private _add3 As String
'DBMASTERADDRESS.add3 ( varchar(150) ) 
''' <remarks>mapped from DBMASTERADDRESS.add3</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property add3 As String
    Get
        Return _add3
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to the 150-character add3 column; a 160-character value keeps its first 150.
        If Not value Is Nothing AndAlso value.Length > 150 Then
            System.Diagnostics.Debug.WriteLine("The length of 'add3' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 150)
            changed = True
        End If
        ' The comparison below treats Nothing and the empty string as different values.
        value = PropertyModify("add3", value)
        If value Is Nothing Then
            If Not _add3 Is Nothing Then changed = True
        ElseIf Not value.Equals(_add3) Then
            changed = True
        End If
        If changed Then
            _add3 = value
            PropertyHasChanged("add3")
        End If
    End Set
End Property

''' <summary>
''' Nullable key to the address type; Nothing means no type is linked.
''' </summary>
Private _addresstypeno As Integer?
'DBMASTERADDRESS.addresstypeno ( integer ) 
''' <summary>
''' FK to C_Addresstypes.addresstypeno
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.addresstypeno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property addresstypeno As Integer?
    Get
        Return _addresstypeno
    End Get
    Set(value As Integer?)
        Dim changed As Boolean = False

        'IF the Integer is Null or 0 set to Nothing
        If Not value Is Nothing AndAlso value = 0 Then value = Nothing

        'If the property being set is a ForeignKey, ensure the referenced object exists in database
        value = PropertyModify("addresstypeno", value)
        ' The same change test as custno: after 0 has become Nothing, Nothing over Nothing is no
        ' change and any other difference is.
        If value Is Nothing Then
            If Not _addresstypeno Is Nothing Then changed = True
        ElseIf Not value.Equals(_addresstypeno) Then
            changed = True
        End If
        If changed Then
            ' Checks the C_Addresstype row under the same four conditions as custno and throws
            ' before storing anything if the row is missing.
            If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Addresstype)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("C_ADDRESSTYPE #{0} Does Not Exist In Database [Dbmasteraddress]", value))
            End If
            'Unload currently loaded objects
            _Addresstype = Nothing
            ' The cached address type was cleared just above, so the next Addresstype read reloads
            ' for the new key.
            _addresstypeno = value
            PropertyHasChanged("addresstypeno")
        End If
    End Set
End Property

'DBMASTERADDRESS.addresstypeno ( integer )
Private _Addresstype As melredor.Common.C_Addresstype = Nothing
''' <summary>
''' Kept out of serialized output; only addresstypeno travels.
''' </summary>
<Newtonsoft.Json.JsonIgnore(), System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Addresstype As melredor.Common.C_Addresstype
    Get
        ' No key means no address type, and nothing is loaded.
        If _addresstypeno Is Nothing Then
            Return Nothing
        End If
        If _Addresstype Is Nothing Then
            If __AutoLoad = True Then
                loadAddresstype()
            Else
                ' Without __AutoLoad, loadAddresstype or setAddresstype must run before this
                ' getter is read on a set key.
                Throw New Exception("Attempted to access Addresstype before calling loadAddresstype [C_ADDRESSTYPE]")
            End If
        End If
        Return _Addresstype
    End Get
End Property
''' <summary>
''' Returns Nothing for a missing link and the key as text otherwise.
''' </summary>
Public ReadOnly Property addresstypeno_NiceID() As String
    Get
        If addresstypeno Is Nothing Then Return Nothing
        Return addresstypeno.ToString()
    End Get
End Property

''' <summary>Source Column: DBMASTERADDRESS.addresstypeno ( integer )</summary>
Public Function isloadedAddresstype() As Boolean
    ' True whenever an object is held, whether or not it was loaded for the current key.
    If _Addresstype Is Nothing Then
        Return False
    End If
    Return True
End Function

''' <summary>
''' Keeps addresstypeno; only the cached object is forgotten.
''' </summary>
Public Sub unloadAddresstype()
    _Addresstype = Nothing
End Sub

''' <summary>
''' The same load sequence as loadCust: a context check, a null-key exit, an early exit for a
''' matching held object, then a cached or direct fetch.
''' </summary>
Public Sub loadAddresstype(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        If __AutoLoad Then Exit Sub
        Throw New System.Exception("_ddx DataContext not set - loadAddresstype")
    End If
    'If the fkey value is null and the data object is not set, exit the sub
    If _addresstypeno Is Nothing Then
        _Addresstype = Nothing
        Exit Sub
    End If
    'Only reload data if the foreign key value has been changed
    If _Addresstype IsNot Nothing Then
        If reload = False Then
            ' Exits when the held address type's key equals _addresstypeno and reload is False, so
            ' a repeated call costs no database access.
            If _Addresstype Is Nothing OrElse Not (_Addresstype.__primarykey <> _addresstypeno) Then
                Exit Sub
            End If
        End If
    End If
    If cached Then
        ' The cached fetch goes through the context's LoadCached, and the direct one through Load.
        _Addresstype = ddx.LoadCached(Of melredor.Common.C_Addresstype)(_addresstypeno)
    Else
        _Addresstype = ddx.Load(Of melredor.Common.C_Addresstype)(_addresstypeno)
    End If
End Sub

''' <summary>
''' Sets the address type by object; the key is taken from the object, and PropertyModify and the
''' existence check are not applied.
''' </summary>
Public Sub setAddresstype(ob As melredor.Common.C_Addresstype)
    Dim changed As Boolean = False
    'New value
    If isloadedAddresstype = True Then
        ' Identity test only; the key comparison below decides the final flag.
        If Not Addresstype Is ob Then
            changed = True
        End If
    Else
        changed = True
    End If
    _Addresstype = ob
    If ob Is Nothing Then
        ' Nothing clears both the cached object and the key.
        _addresstypeno = Nothing
    Else
        'if the assigned object already matches the established fkey, nothing has changed
        If Not _addresstypeno Is Nothing AndAlso _addresstypeno = ob.__primarykey Then
            ' The same key means no notification even though the cached instance was replaced.
            changed = False
        Else
            ' The object's boxed primary key is converted to Integer before it is stored.
            _addresstypeno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed = True Then
        ' Reports the key column addresstypeno.
        PropertyHasChanged("addresstypeno")
    End If
End Sub
''' <summary>
''' Backing field for the post office box number.
''' </summary>
Private _boxno As String
'DBMASTERADDRESS.boxno ( varchar(20) ) 
''' <summary>
''' Post Office Box Number
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.boxno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property boxno As String
    Get
        Return _boxno
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to 20 characters; "PO Box 1234567890123456" (23 characters) keeps its first 20.
        If Not value Is Nothing AndAlso value.Length > 20 Then
            System.Diagnostics.Debug.WriteLine("The length of 'boxno' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 20)
            changed = True
        End If
        ' The shortened text is what PropertyModify sees and what is compared with the stored
        ' value.
        value = PropertyModify("boxno", value)
        If value Is Nothing Then
            If Not _boxno Is Nothing Then changed = True
        ElseIf Not value.Equals(_boxno) Then
            changed = True
        End If
        If changed Then
            _boxno = value
            PropertyHasChanged("boxno")
        End If
    End Set
End Property

''' <summary>
''' A plain non-nullable integer: it has no related object, no 0-to-Nothing rule and no existence
''' check, so 0 is stored as an ordinary value.
''' </summary>
Private _branchno As Integer
'DBMASTERADDRESS.branchno ( integer ) 
''' <summary>
''' FK to DBMasterBranch.branchno
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.branchno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property branchno As Integer
    Get
        Return _branchno
    End Get
    Set(value As Integer)
        Dim changed As Boolean = False

        value = PropertyModify("branchno", value)
        ' Integer comparison; assigning the stored value again raises no notification.
        If Not _branchno = value Then
            changed = True
        End If
        If changed Then
            _branchno = value
            PropertyHasChanged("branchno")
        End If
    End Set
End Property

''' <summary>
''' Backing field for the building name.
''' </summary>
Private _building As String
'DBMASTERADDRESS.building ( varchar(255) ) 
''' <summary>
''' Building name
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.building</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property building As String
    Get
        Return _building
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to the 255-character building column.
        If Not value Is Nothing AndAlso value.Length > 255 Then
            System.Diagnostics.Debug.WriteLine("The length of 'building' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 255)
            changed = True
        End If
        ' The stored value and the notification both follow PropertyModify's result.
        value = PropertyModify("building", value)
        If value Is Nothing Then
            If Not _building Is Nothing Then changed = True
        ElseIf Not value.Equals(_building) Then
            changed = True
        End If
        If changed Then
            _building = value
            PropertyHasChanged("building")
        End If
    End Set
End Property

''' <summary>
''' Backing field for the building number, kept as text.
''' </summary>
Private _buildingnumber As String
'DBMASTERADDRESS.buildingnumber ( varchar(15) ) 
''' <summary>
''' Buildling number
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.buildingnumber</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property buildingnumber As String
    Get
        Return _buildingnumber
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to the 15-character column; a 20-character value keeps its first 15.
        If Not value Is Nothing AndAlso value.Length > 15 Then
            System.Diagnostics.Debug.WriteLine("The length of 'buildingnumber' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 15)
            changed = True
        End If
        value = PropertyModify("buildingnumber", value)
        If value Is Nothing Then
            If Not _buildingnumber Is Nothing Then changed = True
        ElseIf Not value.Equals(_buildingnumber) Then
            changed = True
        End If
        If changed Then
            _buildingnumber = value
            PropertyHasChanged("buildingnumber")
        End If
    End Set
End Property

''' <summary>
''' The property is named cityno, but the dictionary and reader imports and the export use the
''' column key "city".
''' </summary>
Private _cityno As Integer?
'DBMASTERADDRESS.city ( integer ) 
''' <remarks>mapped from DBMASTERADDRESS.city</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property cityno As Integer?
    Get
        Return _cityno
    End Get
    Set(value As Integer?)
        Dim changed As Boolean = False

        'IF the Integer is Null or 0 set to Nothing
        If Not value Is Nothing AndAlso value = 0 Then value = Nothing

        'If the property being set is a ForeignKey, ensure the referenced object exists in database
        value = PropertyModify("cityno", value)
        ' The change test follows the other nullable keys, with 0 already turned into Nothing.
        If value Is Nothing Then
            If Not _cityno Is Nothing Then changed = True
        ElseIf Not value.Equals(_cityno) Then
            changed = True
        End If
        If changed Then
            ' Checks the C_Town row under the same conditions as custno and throws before storing
            ' anything if the row is missing.
            If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Town)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("C_TOWN #{0} Does Not Exist In Database [Dbmasteraddress]", value))
            End If
            'Unload currently loaded objects
            _City = Nothing
            ' The cached town was cleared just above, so City reloads for the new key.
            _cityno = value
            PropertyHasChanged("cityno")
        End If
    End Set
End Property

'DBMASTERADDRESS.cityno ( integer )
Private _City As melredor.Common.C_Town = Nothing
''' <summary>
''' Not serialized; only cityno travels.
''' </summary>
<System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property City As melredor.Common.C_Town
    Get
        ' No key means no town, and no load is attempted.
        If _cityno Is Nothing Then
            Return Nothing
        End If
        If _City Is Nothing Then
            If __AutoLoad = True Then
                loadCity()
            Else
                ' Without __AutoLoad, loadCity or setCity must run first.
                Throw New Exception("Attempted to access City before calling loadCity [C_TOWN]")
            End If
        End If
        Return _City
    End Get
End Property
''' <summary>
''' Returns Nothing or the town key as text.
''' </summary>
Public ReadOnly Property cityno_NiceID() As String
    Get
        If cityno Is Nothing Then Return Nothing
        Return cityno.ToString()
    End Get
End Property

''' <summary>Source Column: DBMASTERADDRESS.cityno ( integer )</summary>
Public Function isloadedCity() As Boolean
    ' Reports only whether a town object is held.
    If _City Is Nothing Then
        Return False
    End If
    Return True
End Function

''' <summary>
''' Keeps cityno; only the cached object is forgotten.
''' </summary>
Public Sub unloadCity()
    _City = Nothing
End Sub

''' <summary>
''' The same load sequence as the other related objects, against C_Town.
''' </summary>
Public Sub loadCity(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        If __AutoLoad Then Exit Sub
        Throw New System.Exception("_ddx DataContext not set - loadCity")
    End If
    'If the fkey value is null and the data object is not set, exit the sub
    If _cityno Is Nothing Then
        _City = Nothing
        Exit Sub
    End If
    'Only reload data if the foreign key value has been changed
    If _City IsNot Nothing Then
        If reload = False Then
            ' Exits early when the held town already has the key _cityno.
            If _City Is Nothing OrElse Not (_City.__primarykey <> _cityno) Then
                Exit Sub
            End If
        End If
    End If
    If cached Then
        ' The fetched town is stored even if it differs from the previously held instance.
        _City = ddx.LoadCached(Of melredor.Common.C_Town)(_cityno)
    Else
        _City = ddx.Load(Of melredor.Common.C_Town)(_cityno)
    End If
End Sub

''' <summary>
''' Sets the town by object, taking the key from it without PropertyModify or the existence check.
''' </summary>
Public Sub setCity(ob As melredor.Common.C_Town)
    Dim changed As Boolean = False
    'New value
    If isloadedCity = True Then
        If Not City Is ob Then
            changed = True
        End If
    Else
        changed = True
    End If
    _City = ob
    If ob Is Nothing Then
        _cityno = Nothing
    Else
        'if the assigned object already matches the established fkey, nothing has changed
        If Not _cityno Is Nothing AndAlso _cityno = ob.__primarykey Then
            ' The same key means no notification.
            changed = False
        Else
            ' Converts the town's boxed primary key to Integer before storing it.
            _cityno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed = True Then
        ' Reports the property name cityno, not the column key city.
        PropertyHasChanged("cityno")
    End If
End Sub
''' <summary>
''' Nullable key to the country.
''' </summary>
Private _countryno As Integer?
'DBMASTERADDRESS.countryno ( integer ) 
''' <summary>
''' FK to Country:  countryno
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.countryno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property countryno As Integer?
    Get
        Return _countryno
    End Get
    Set(value As Integer?)
        Dim changed As Boolean = False

        'IF the Integer is Null or 0 set to Nothing
        If Not value Is Nothing AndAlso value = 0 Then value = Nothing

        'If the property being set is a ForeignKey, ensure the referenced object exists in database
        value = PropertyModify("countryno", value)
        ' Nothing is handled on both sides before Equals compares the values.
        If value Is Nothing Then
            If Not _countryno Is Nothing Then changed = True
        ElseIf Not value.Equals(_countryno) Then
            changed = True
        End If
        If changed Then
            ' Checks the C_Country row under the same conditions as custno and throws before
            ' storing anything if the row is missing.
            If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Country)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("C_COUNTRY #{0} Does Not Exist In Database [Dbmasteraddress]", value))
            End If
            'Unload currently loaded objects
            _Country = Nothing
            ' The cached country was cleared just above the key update.
            _countryno = value
            PropertyHasChanged("countryno")
        End If
    End Set
End Property

'DBMASTERADDRESS.countryno ( integer )
Private _Country As melredor.Common.C_Country = Nothing
''' <summary>
''' Kept out of DataContract and Json.NET output.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember(), System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore()> _
Public Overridable ReadOnly Property Country As melredor.Common.C_Country
    Get
        ' No key means no country.
        If _countryno Is Nothing Then
            Return Nothing
        End If
        If _Country Is Nothing Then
            If __AutoLoad = True Then
                loadCountry()
            Else
                ' Without __AutoLoad, loadCountry or setCountry must run first.
                Throw New Exception("Attempted to access Country before calling loadCountry [C_COUNTRY]")
            End If
        End If
        Return _Country
    End Get
End Property
''' <summary>
''' Returns Nothing or the country key as text.
''' </summary>
Public ReadOnly Property countryno_NiceID() As String
    Get
        If countryno Is Nothing Then Return Nothing
        Return countryno.ToString()
    End Get
End Property

''' <summary>Source Column: DBMASTERADDRESS.countryno ( integer )</summary>
Public Function isloadedCountry() As Boolean
    ' Reports only whether a country object is held.
    If _Country Is Nothing Then
        Return False
    End If
    Return True
End Function

''' <summary>
''' Keeps countryno; the next read reloads or throws.
''' </summary>
Public Sub unloadCountry()
    _Country = Nothing
End Sub

''' <summary>
''' Loads the country by _countryno through the context, following the same steps as loadCust.
''' </summary>
Public Sub loadCountry(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        If __AutoLoad Then Exit Sub
        Throw New System.Exception("_ddx DataContext not set - loadCountry")
    End If
    'If the fkey value is null and the data object is not set, exit the sub
    If _countryno Is Nothing Then
        _Country = Nothing
        Exit Sub
    End If
    'Only reload data if the foreign key value has been changed
    If _Country IsNot Nothing Then
        If reload = False Then
            ' Exits early when the held country's key equals _countryno.
            If _Country Is Nothing OrElse Not (_Country.__primarykey <> _countryno) Then
                Exit Sub
            End If
        End If
    End If
    If cached Then
        ' The cached fetch goes through LoadCached, and the direct one through Load.
        _Country = ddx.LoadCached(Of melredor.Common.C_Country)(_countryno)
    Else
        _Country = ddx.Load(Of melredor.Common.C_Country)(_countryno)
    End If
End Sub

''' <summary>
''' Sets the country by object and copies its key.
''' </summary>
Public Sub setCountry(ob As melredor.Common.C_Country)
    Dim changed As Boolean = False
    'New value
    If isloadedCountry = True Then
        If Not Country Is ob Then
            changed = True
        End If
    Else
        changed = True
    End If
    _Country = ob
    If ob Is Nothing Then
        _countryno = Nothing
    Else
        'if the assigned object already matches the established fkey, nothing has changed
        If Not _countryno Is Nothing AndAlso _countryno = ob.__primarykey Then
            ' The same key means no notification.
            changed = False
        Else
            ' Converts the object's key to Integer.
            _countryno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed = True Then
        ' Reports countryno.
        PropertyHasChanged("countryno")
    End If
End Sub
''' <summary>
''' Backing field for the PO box flag; it defaults to False.
''' </summary>
Private _is_pobox As Boolean
'DBMASTERADDRESS.is_pobox ( boolean ) 
''' <remarks>mapped from DBMASTERADDRESS.is_pobox</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property is_pobox As Boolean
    Get
        Return _is_pobox
    End Get
    Set(value As Boolean)
        Dim changed As Boolean = False

        value = PropertyModify("is_pobox", value)
        ' Boolean comparison; setting the same flag again is ignored.
        If Not _is_pobox = value Then
            changed = True
        End If
        If changed Then
            _is_pobox = value
            PropertyHasChanged("is_pobox")
        End If
    End Set
End Property

''' <summary>
''' Backing field for the erf number, kept as text.
''' </summary>
Private _erfno As String
'DBMASTERADDRESS.erfno ( varchar(16) ) 
''' <summary>
''' Usually erf number
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.erfno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property erfno As String
    Get
        Return _erfno
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to the 16-character erfno column.
        If Not value Is Nothing AndAlso value.Length > 16 Then
            System.Diagnostics.Debug.WriteLine("The length of 'erfno' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 16)
            changed = True
        End If
        ' PropertyModify receives the shortened text.
        value = PropertyModify("erfno", value)
        If value Is Nothing Then
            If Not _erfno Is Nothing Then changed = True
        ElseIf Not value.Equals(_erfno) Then
            changed = True
        End If
        If changed Then
            _erfno = value
            PropertyHasChanged("erfno")
        End If
    End Set
End Property

''' <summary>
''' The latitude is kept as text, and the setter only limits its length.
''' </summary>
Private _gpslat As String
'DBMASTERADDRESS.gpslat ( varchar(16) ) 
''' <summary>
''' GPS Latitude
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.gpslat</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property gpslat As String
    Get
        Return _gpslat
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to 16 characters: "-33.9248685000001" has 17 characters and loses its final 1.
        If Not value Is Nothing AndAlso value.Length > 16 Then
            System.Diagnostics.Debug.WriteLine("The length of 'gpslat' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 16)
            changed = True
        End If
        ' PropertyModify sees the shortened coordinate.
        value = PropertyModify("gpslat", value)
        If value Is Nothing Then
            If Not _gpslat Is Nothing Then changed = True
        ElseIf Not value.Equals(_gpslat) Then
            changed = True
        End If
        If changed Then
            _gpslat = value
            PropertyHasChanged("gpslat")
        End If
    End Set
End Property

''' <summary>
''' The longitude is kept as text, with the same 16-character limit as the latitude.
''' </summary>
Private _gpslong As String
'DBMASTERADDRESS.gpslong ( varchar(16) ) 
''' <summary>
''' GPS Longitude
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.gpslong</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property gpslong As String
    Get
        Return _gpslong
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Extra precision beyond 16 characters is dropped from the end of the text.
        If Not value Is Nothing AndAlso value.Length > 16 Then
            System.Diagnostics.Debug.WriteLine("The length of 'gpslong' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 16)
            changed = True
        End If
        ' The comparison below uses the shortened text.
        value = PropertyModify("gpslong", value)
        If value Is Nothing Then
            If Not _gpslong Is Nothing Then changed = True
        ElseIf Not value.Equals(_gpslong) Then
            changed = True
        End If
        If changed Then
            _gpslong = value
            PropertyHasChanged("gpslong")
        End If
    End Set
End Property

''' <summary>
''' Nullable key to the province.
''' </summary>
Private _provinceno As Integer?
'DBMASTERADDRESS.provinceno ( integer ) 
''' <summary>
''' FK to C_Province.provinceno
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.provinceno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property provinceno As Integer?
    Get
        Return _provinceno
    End Get
    Set(value As Integer?)
        Dim changed As Boolean = False

        'IF the Integer is Null or 0 set to Nothing
        If Not value Is Nothing AndAlso value = 0 Then value = Nothing

        'If the property being set is a ForeignKey, ensure the referenced object exists in database
        value = PropertyModify("provinceno", value)
        ' The same null-aware change test as the other keys.
        If value Is Nothing Then
            If Not _provinceno Is Nothing Then changed = True
        ElseIf Not value.Equals(_provinceno) Then
            changed = True
        End If
        If changed Then
            ' Checks the C_Province row under the same conditions as custno and throws before
            ' storing anything if the row is missing.
            If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Province)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("C_PROVINCE #{0} Does Not Exist In Database [Dbmasteraddress]", value))
            End If
            'Unload currently loaded objects
            _Province = Nothing
            ' The cached province was cleared just above.
            _provinceno = value
            PropertyHasChanged("provinceno")
        End If
    End Set
End Property

'DBMASTERADDRESS.provinceno ( integer )
Private _Province As melredor.Common.C_Province = Nothing
''' <summary>
''' Not serialized; only provinceno travels.
''' </summary>
<Newtonsoft.Json.JsonIgnore(), System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Province As melredor.Common.C_Province
    Get
        ' No key means no province.
        If _provinceno Is Nothing Then
            Return Nothing
        End If
        If _Province Is Nothing Then
            If __AutoLoad = True Then
                loadProvince()
            Else
                ' Without __AutoLoad, loadProvince or setProvince must run first.
                Throw New Exception("Attempted to access Province before calling loadProvince [C_PROVINCE]")
            End If
        End If
        Return _Province
    End Get
End Property
''' <summary>
''' Returns Nothing or the province key as text.
''' </summary>
Public ReadOnly Property provinceno_NiceID() As String
    Get
        If provinceno Is Nothing Then Return Nothing
        Return provinceno.ToString()
    End Get
End Property

''' <summary>Source Column: DBMASTERADDRESS.provinceno ( integer )</summary>
Public Function isloadedProvince() As Boolean
    ' Reports only whether a province object is held.
    If _Province Is Nothing Then
        Return False
    End If
    Return True
End Function

''' <summary>
''' Keeps provinceno and clears only the cached object.
''' </summary>
Public Sub unloadProvince()
    _Province = Nothing
End Sub

''' <summary>
''' Loads the province by _provinceno, following the same steps as loadCust.
''' </summary>
Public Sub loadProvince(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        If __AutoLoad Then Exit Sub
        Throw New System.Exception("_ddx DataContext not set - loadProvince")
    End If
    'If the fkey value is null and the data object is not set, exit the sub
    If _provinceno Is Nothing Then
        _Province = Nothing
        Exit Sub
    End If
    'Only reload data if the foreign key value has been changed
    If _Province IsNot Nothing Then
        If reload = False Then
            ' Exits early when the held province's key equals _provinceno.
            If _Province Is Nothing OrElse Not (_Province.__primarykey <> _provinceno) Then
                Exit Sub
            End If
        End If
    End If
    If cached Then
        ' The fetched province replaces any held instance.
        _Province = ddx.LoadCached(Of melredor.Common.C_Province)(_provinceno)
    Else
        _Province = ddx.Load(Of melredor.Common.C_Province)(_provinceno)
    End If
End Sub

''' <summary>
''' Sets the province by object and copies its key.
''' </summary>
Public Sub setProvince(ob As melredor.Common.C_Province)
    Dim changed As Boolean = False
    'New value
    If isloadedProvince = True Then
        If Not Province Is ob Then
            changed = True
        End If
    Else
        changed = True
    End If
    _Province = ob
    If ob Is Nothing Then
        _provinceno = Nothing
    Else
        'if the assigned object already matches the established fkey, nothing has changed
        If Not _provinceno Is Nothing AndAlso _provinceno = ob.__primarykey Then
            ' The same key means no notification.
            changed = False
        Else
            ' Converts the object's key to Integer.
            _provinceno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed = True Then
        ' Reports provinceno.
        PropertyHasChanged("provinceno")
    End If
End Sub
''' <summary>
''' A plain non-nullable integer, like branchno, with no related object.
''' </summary>
Private _serverno As Integer
'DBMASTERADDRESS.serverno ( integer ) 
''' <remarks>mapped from DBMASTERADDRESS.serverno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property serverno As Integer
    Get
        Return _serverno
    End Get
    Set(value As Integer)
        Dim changed As Boolean = False

        value = PropertyModify("serverno", value)
        ' Integer comparison; an unchanged value raises nothing.
        If Not _serverno = value Then
            changed = True
        End If
        If changed Then
            _serverno = value
            PropertyHasChanged("serverno")
        End If
    End Set
End Property

''' <summary>
''' The property is named subburbno, but the dictionary and reader imports and the export use the
''' column key "subburb".
''' </summary>
Private _subburbno As Integer?
'DBMASTERADDRESS.subburbno ( integer ) 
''' <summary>
''' FK to C_Suburb.subburbno
''' </summary>
''' <remarks>mapped from DBMASTERADDRESS.subburbno</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property subburbno As Integer?
    Get
        Return _subburbno
    End Get
    Set(value As Integer?)
        Dim changed As Boolean = False

        'IF the Integer is Null or 0 set to Nothing
        If Not value Is Nothing AndAlso value = 0 Then value = Nothing

        'If the property being set is a ForeignKey, ensure the referenced object exists in database
        value = PropertyModify("subburbno", value)
        ' The same null-aware change test, with 0 already turned into Nothing.
        If value Is Nothing Then
            If Not _subburbno Is Nothing Then changed = True
        ElseIf Not value.Equals(_subburbno) Then
            changed = True
        End If
        If changed Then
            ' Checks the C_Suburb row under the same conditions as custno and throws before
            ' storing anything if the row is missing.
            If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Suburb)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("C_SUBURB #{0} Does Not Exist In Database [Dbmasteraddress]", value))
            End If
            'Unload currently loaded objects
            _Subburb = Nothing
            ' The cached suburb was cleared just above.
            _subburbno = value
            PropertyHasChanged("subburbno")
        End If
    End Set
End Property

'DBMASTERADDRESS.subburb ( integer )
Private _Subburb As melredor.Common.C_Suburb = Nothing
''' <summary>
''' Kept out of serialized output.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember(), System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore()> _
Public Overridable ReadOnly Property Subburb As melredor.Common.C_Suburb
    Get
        ' No key means no suburb.
        If _subburbno Is Nothing Then
            Return Nothing
        End If
        If _Subburb Is Nothing Then
            If __AutoLoad = True Then
                loadSubburb()
            Else
                ' Without __AutoLoad, loadSubburb or setSubburb must run first.
                Throw New Exception("Attempted to access Subburb before calling loadSubburb [C_SUBURB]")
            End If
        End If
        Return _Subburb
    End Get
End Property
''' <summary>
''' Returns Nothing or the suburb key as text.
''' </summary>
Public ReadOnly Property subburbno_NiceID() As String
    Get
        If subburbno Is Nothing Then Return Nothing
        Return subburbno.ToString()
    End Get
End Property

''' <summary>Source Column: DBMASTERADDRESS.subburbno ( integer )</summary>
Public Function isloadedSubburb() As Boolean
    ' Reports only whether a suburb object is held.
    If _Subburb Is Nothing Then
        Return False
    End If
    Return True
End Function

''' <summary>
''' Keeps subburbno; only the cached object is forgotten.
''' </summary>
Public Sub unloadSubburb()
    _Subburb = Nothing
End Sub

''' <summary>
''' Loads the suburb by _subburbno, following the same steps as loadCust.
''' </summary>
Public Sub loadSubburb(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        If __AutoLoad Then Exit Sub
        Throw New System.Exception("_ddx DataContext not set - loadSubburb")
    End If
    'If the fkey value is null and the data object is not set, exit the sub
    If _subburbno Is Nothing Then
        _Subburb = Nothing
        Exit Sub
    End If
    'Only reload data if the foreign key value has been changed
    If _Subburb IsNot Nothing Then
        If reload = False Then
            ' Exits early when the held suburb's key equals _subburbno.
            If _Subburb Is Nothing OrElse Not (_Subburb.__primarykey <> _subburbno) Then
                Exit Sub
            End If
        End If
    End If
    If cached Then
        ' The fetched suburb replaces any held instance.
        _Subburb = ddx.LoadCached(Of melredor.Common.C_Suburb)(_subburbno)
    Else
        _Subburb = ddx.Load(Of melredor.Common.C_Suburb)(_subburbno)
    End If
End Sub

''' <summary>
''' Sets the suburb by object and copies its key.
''' </summary>
Public Sub setSubburb(ob As melredor.Common.C_Suburb)
    Dim changed As Boolean = False
    'New value
    If isloadedSubburb = True Then
        If Not Subburb Is ob Then
            changed = True
        End If
    Else
        changed = True
    End If
    _Subburb = ob
    If ob Is Nothing Then
        _subburbno = Nothing
    Else
        'if the assigned object already matches the established fkey, nothing has changed
        If Not _subburbno Is Nothing AndAlso _subburbno = ob.__primarykey Then
            ' The same key means no notification.
            changed = False
        Else
            ' Converts the object's key to Integer.
            _subburbno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed = True Then
        ' Reports subburbno.
        PropertyHasChanged("subburbno")
    End If
End Sub
''' <summary>
''' Backing field for the postal code, kept as text.
''' </summary>
Private _zipcode As String
'DBMASTERADDRESS.zipcode ( varchar(12) ) 
''' <remarks>mapped from DBMASTERADDRESS.zipcode</remarks>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property zipcode As String
    Get
        Return _zipcode
    End Get
    Set(value As String)
        Dim changed As Boolean = False

        ' Cut to the 12-character zipcode column; a 15-character code keeps its first 12.
        If Not value Is Nothing AndAlso value.Length > 12 Then
            System.Diagnostics.Debug.WriteLine("The length of 'zipcode' exceeds the limit set by the database. Truncating to fit")
            value = value.Substring(0, 12)
            changed = True
        End If
        ' PropertyModify receives the shortened code.
        value = PropertyModify("zipcode", value)
        If value Is Nothing Then
            If Not _zipcode Is Nothing Then changed = True
        ElseIf Not value.Equals(_zipcode) Then
            changed = True
        End If
        ' Only a real difference stores the code and notifies.
        If changed Then
            _zipcode = value
            PropertyHasChanged("zipcode")
        End If
    End Set
End Property

#End Region

#Region " Field Dictionary "

#Region " Field Export "

''' <summary>
''' Builds a new name-to-type map on every call; the map is passed to SanitizeDictionary. It holds
''' 26 entries: the column keys plus each navigation name (Cust, Addresstype, City, Country,
''' Province, Subburb), all typed as Integer?. The default comparer is case-sensitive, so "city" and
''' "City" are separate keys.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' 20 is only the starting capacity; adding 26 entries makes the dictionary grow.
    Dim dict As New Dictionary(Of String, Type)(20)
    dict("addressno") = GetType(Integer)
    dict("custno") = GetType(Integer?)
    dict("Cust") = GetType(Integer?)
    dict("add1") = GetType(String)
    dict("add2") = GetType(String)
    dict("add3") = GetType(String)
    dict("addresstypeno") = GetType(Integer?)
    dict("Addresstype") = GetType(Integer?)
    dict("boxno") = GetType(String)
    dict("branchno") = GetType(Integer)
    dict("building") = GetType(String)
    dict("buildingnumber") = GetType(String)
    dict("city") = GetType(Integer?)
    dict("City") = GetType(Integer?)
    dict("countryno") = GetType(Integer?)
    dict("Country") = GetType(Integer?)
    dict("is_pobox") = GetType(Boolean)
    dict("erfno") = GetType(String)
    dict("gpslat") = GetType(String)
    dict("gpslong") = GetType(String)
    dict("provinceno") = GetType(Integer?)
    dict("Province") = GetType(Integer?)
    dict("serverno") = GetType(Integer)
    dict("subburb") = GetType(Integer?)
    dict("Subburb") = GetType(Integer?)
    dict("zipcode") = GetType(String)
    Return dict
End Function

Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    ' Hands this table's field map and the caller's dictionary to the inherited SanitizeDictionary
    ' and returns whatever it produces.
    Return SanitizeDictionary(_Fields, dict)
End Function

#End Region

#Region " Field Import "
''' <summary>
''' Loads fields straight from a dictionary keyed by column name and bypasses every setter: there is
''' no PropertyModify, truncation, existence check or PropertyHasChanged, and cached related objects
''' are left as they are. A key missing from dict leaves its field unchanged, so a partial
''' dictionary updates only the columns it names.
''' </summary>
Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' With sanitize set, the dictionary returned by _SanitizeDictionary is read instead of the one
    ' passed in.
    If sanitize Then dict = _SanitizeDictionary(dict)
    Dim d As Object = Nothing
    ' TryGetValue reuses d for every lookup, and each block reads d only after its own lookup
    ' succeeds.
    If dict.TryGetValue("addressno", d) Then
        ' DBNull maps to 0 for this non-nullable key. Any other value is converted implicitly, so
        ' a value that cannot convert raises InvalidCastException.
        If d Is DBNull.Value Then
            _addressno = 0
        Else
           _addressno = d
        End If
    End If
    ' DBNull clears the key, but the setter's 0-to-Nothing rule does not apply here, so an
    ' incoming 0 is stored as 0.
    If dict.TryGetValue("custno", d) Then
        If d Is DBNull.Value Then
            _custno = Nothing
        Else
           _custno = d
        End If
    End If
    ' Strings are stored as given, even when they are longer than the column width the setter
    ' enforces.
    If dict.TryGetValue("add1", d) Then
        If d Is DBNull.Value Then
            _add1 = Nothing
        Else
           _add1 = d
        End If
    End If
    If dict.TryGetValue("add2", d) Then
        If d Is DBNull.Value Then
            _add2 = Nothing
        Else
           _add2 = d
        End If
    End If
    If dict.TryGetValue("add3", d) Then
        If d Is DBNull.Value Then
            _add3 = Nothing
        Else
           _add3 = d
        End If
    End If
    ' As with custno, a 0 from the dictionary is kept, and the cached address type is not cleared.
    If dict.TryGetValue("addresstypeno", d) Then
        If d Is DBNull.Value Then
            _addresstypeno = Nothing
        Else
           _addresstypeno = d
        End If
    End If
    If dict.TryGetValue("boxno", d) Then
        If d Is DBNull.Value Then
            _boxno = Nothing
        Else
           _boxno = d
        End If
    End If
    ' DBNull becomes 0 for this non-nullable integer.
    If dict.TryGetValue("branchno", d) Then
        If d Is DBNull.Value Then
            _branchno = 0
        Else
           _branchno = d
        End If
    End If
    If dict.TryGetValue("building", d) Then
        If d Is DBNull.Value Then
            _building = Nothing
        Else
           _building = d
        End If
    End If
    If dict.TryGetValue("buildingnumber", d) Then
        If d Is DBNull.Value Then
            _buildingnumber = Nothing
        Else
           _buildingnumber = d
        End If
    End If
    ' The column key is "city"; an entry named "cityno" is not read.
    If dict.TryGetValue("city", d) Then
        If d Is DBNull.Value Then
            _cityno = Nothing
        Else
           _cityno = d
        End If
    End If
    If dict.TryGetValue("countryno", d) Then
        If d Is DBNull.Value Then
            _countryno = Nothing
        Else
           _countryno = d
        End If
    End If
    If dict.TryGetValue("is_pobox", d) Then
        ' Nothing assigned to a Boolean becomes False, so a null flag reads as not a PO box.
        If d Is DBNull.Value Then
            _is_pobox = Nothing
        Else
           _is_pobox = d
        End If
    End If
    If dict.TryGetValue("erfno", d) Then
        If d Is DBNull.Value Then
            _erfno = Nothing
        Else
           _erfno = d
        End If
    End If
    If dict.TryGetValue("gpslat", d) Then
        If d Is DBNull.Value Then
            _gpslat = Nothing
        Else
           _gpslat = d
        End If
    End If
    If dict.TryGetValue("gpslong", d) Then
        If d Is DBNull.Value Then
            _gpslong = Nothing
        Else
           _gpslong = d
        End If
    End If
    ' The province key is stored without the existence check its setter performs.
    If dict.TryGetValue("provinceno", d) Then
        If d Is DBNull.Value Then
            _provinceno = Nothing
        Else
           _provinceno = d
        End If
    End If
    ' DBNull becomes 0 for this non-nullable integer.
    If dict.TryGetValue("serverno", d) Then
        If d Is DBNull.Value Then
            _serverno = 0
        Else
           _serverno = d
        End If
    End If
    ' The column key is "subburb"; an entry named "subburbno" is not read.
    If dict.TryGetValue("subburb", d) Then
        If d Is DBNull.Value Then
            _subburbno = Nothing
        Else
           _subburbno = d
        End If
    End If
    ' The last column; no step runs after the imports, so nothing is notified.
    If dict.TryGetValue("zipcode", d) Then
        If d Is DBNull.Value Then
            _zipcode = Nothing
        Else
           _zipcode = d
        End If
    End If
End Sub

#End Region

#Region " Field Export "
''' <summary>
''' Writes every backing field under the same keys _FromDictionary reads, so a round trip restores
''' the columns. Null fields are written as Nothing rather than DBNull, and navigation objects are
''' not exported.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' The capacity of 20 matches the 20 entries written below.
    Dim dict As New Dictionary(Of String, Object)(20)
        dict("addressno") = _addressno
        dict("custno") = _custno
        dict("add1") = _add1
        dict("add2") = _add2
        dict("add3") = _add3
        dict("addresstypeno") = _addresstypeno
        dict("boxno") = _boxno
        dict("branchno") = _branchno
        dict("building") = _building
        dict("buildingnumber") = _buildingnumber
        ' Exported under the column key "city", which is what _FromDictionary and _FromSQLReader
        ' expect.
        dict("city") = _cityno
        dict("countryno") = _countryno
        dict("is_pobox") = _is_pobox
        dict("erfno") = _erfno
        dict("gpslat") = _gpslat
        dict("gpslong") = _gpslong
        dict("provinceno") = _provinceno
        dict("serverno") = _serverno
        ' Exported under the column key "subburb".
        dict("subburb") = _subburbno
        dict("zipcode") = _zipcode
    Return dict
End Function
#End Region

#End Region

#Region " SQL Support Functions "

#Region " Field Import FromSQLReader() "

''' <summary>
''' Reads the reader's current row; colidx maps column names to ordinals, so only columns present in
''' the result set are read and the other fields keep their values. Like _FromDictionary, it writes
''' fields directly and raises no notifications.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
    Dim idx As Integer = 0
    If colidx.TryGetValue("addressno", idx) Then
        If reader.IsDBNull(idx) Then
            _addressno = 0
        Else
            ' GetInt32 expects a 32-bit integer column, and DBNull is caught before the read
            ' because the typed getters do not accept nulls.
            _addressno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("custno", idx) Then
        If reader.IsDBNull(idx) Then
            _custno = Nothing
        Else
            ' A stored 0 stays 0 here, unlike in the setter.
            _custno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("add1", idx) Then
        If reader.IsDBNull(idx) Then
            _add1 = Nothing
        Else
            ' GetString returns the full column text with no truncation.
            _add1 = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("add2", idx) Then
        If reader.IsDBNull(idx) Then
            _add2 = Nothing
        Else
            _add2 = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("add3", idx) Then
        If reader.IsDBNull(idx) Then
            _add3 = Nothing
        Else
            _add3 = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("addresstypeno", idx) Then
        If reader.IsDBNull(idx) Then
            _addresstypeno = Nothing
        Else
            _addresstypeno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("boxno", idx) Then
        If reader.IsDBNull(idx) Then
            _boxno = Nothing
        Else
            _boxno = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("branchno", idx) Then
        If reader.IsDBNull(idx) Then
            _branchno = 0
        Else
            _branchno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("building", idx) Then
        If reader.IsDBNull(idx) Then
            _building = Nothing
        Else
            _building = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("buildingnumber", idx) Then
        If reader.IsDBNull(idx) Then
            _buildingnumber = Nothing
        Else
            _buildingnumber = reader.GetString(idx)
        End If
    End If
    ' The column name looked up is "city".
    If colidx.TryGetValue("city", idx) Then
        If reader.IsDBNull(idx) Then
            _cityno = Nothing
        Else
            _cityno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("countryno", idx) Then
        If reader.IsDBNull(idx) Then
            _countryno = Nothing
        Else
            _countryno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("is_pobox", idx) Then
        If reader.IsDBNull(idx) Then
            ' A null flag becomes False.
            _is_pobox = Nothing
        Else
            ' GetBoolean expects a boolean column.
            _is_pobox = reader.GetBoolean(idx)
        End If
    End If
    If colidx.TryGetValue("erfno", idx) Then
        If reader.IsDBNull(idx) Then
            _erfno = Nothing
        Else
            _erfno = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("gpslat", idx) Then
        If reader.IsDBNull(idx) Then
            _gpslat = Nothing
        Else
            _gpslat = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("gpslong", idx) Then
        If reader.IsDBNull(idx) Then
            _gpslong = Nothing
        Else
            _gpslong = reader.GetString(idx)
        End If
    End If
    If colidx.TryGetValue("provinceno", idx) Then
        If reader.IsDBNull(idx) Then
            _provinceno = Nothing
        Else
            _provinceno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("serverno", idx) Then
        If reader.IsDBNull(idx) Then
            _serverno = 0
        Else
            _serverno = reader.GetInt32(idx)
        End If
    End If
    ' The column name looked up is "subburb".
    If colidx.TryGetValue("subburb", idx) Then
        If reader.IsDBNull(idx) Then
            _subburbno = Nothing
        Else
            _subburbno = reader.GetInt32(idx)
        End If
    End If
    If colidx.TryGetValue("zipcode", idx) Then
        If reader.IsDBNull(idx) Then
            _zipcode = Nothing
        Else
            ' Reads the last mapped column; cached related objects are not touched by any step of
            ' the import.
            _zipcode = reader.GetString(idx)
        End If
    End If
End Sub

#End Region

#End Region

End Class
End Namespace
