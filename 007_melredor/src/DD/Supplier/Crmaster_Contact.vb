' Represents one row of the CRMASTER_CONTACT table: a contact's number, the supplier it belongs
' to, name, cell number, email address, designation and a note. Values come in one at a time
' through the property setters, which normalise them, may check foreign keys and report changes.
' They can also come in as a batch through _FromDictionary or _FromSQLReader, which write the
' backing fields directly, and they go back out through _ToDictionary. Each of the two foreign
' keys, supplierno and designationno, has a cached related object: changing the key drops that
' object, and the set methods update the object and the key together. Loading a related object
' needs the _ddx context that the class gets from DDbase.
#If LINQPAD Then
#load "..\model\datastructures.vb"
#End If
#If Not LINQPAD Then
Imports System.Runtime.Serialization

Namespace DD.Supplier

<Serializable()> _
<DataContract()> _
Public Class Crmaster_Contact
    Inherits DDbase
    Private _contactno As Integer
    Private _supplierno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached supplier object for _supplierno. It is filled by loadSupplier or setSupplier and
    ''' cleared whenever the supplierno setter accepts a new key.
    ''' </summary>
    Private _Supplier As Global.melredor.Supplier.Crmaster = Nothing
    Private _name As String
    Private _cellno As String
    Private _emailaddress As String
    Private _designationno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached designation object for _designationno. It follows the same rules as _Supplier,
    ''' through loadDesignation, setDesignation and the designationno setter.
    ''' </summary>
    Private _Designation As Global.melredor.Common.C_Designation = Nothing
    Private _nota As String

#Region "Constructors"
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Table name the base class uses for this entity.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            Return "CRMASTER_CONTACT"
        End Get
    End Property

    ''' <summary>
    ''' Exposes contactno as the generic key, so callers that work through DDbase can read or set it
    ''' without knowing the column name.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return contactno
        End Get
        Set(value As Object)
            ' The Object is converted to Integer when passed to the contactno setter, so the
            ' change check and PropertyHasChanged still run.
            contactno = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "contactno"
        End Get
    End Property

    ' NICE PROPERTIES
    ''' <summary>
    ''' A user-friendly way of accessing the primary key, contactno
    ''' </summary>
    ''' <value>String with the contactno</value>
    ''' <returns>returns String with the contactno</returns>
    ''' <remarks>This is ReadOnly because you can't edit a primary key.</remarks>
    Public ReadOnly Property contactno_NiceID() As String
        Get
            ' For example, a contactno of 42 gives "42". A contact whose key was never set gives
            ' "0", because the backing field is a plain Integer.
            Return contactno.ToString()
        End Get
    End Property

    <DataMember()> _
    Public Overridable Property contactno() As Integer
        Get
            Return _contactno
        End Get
        Set(value As Integer)
            Dim _changed As Boolean = False
            ' Whatever PropertyModify returns becomes the value that is compared and stored, so a
            ' subclass or base hook can replace the incoming value.
            value = PropertyModify("contactno", value)
            ' The change is reported only when the value really differs, so assigning the same
            ' number does not mark the object as changed.
            If _contactno <> value Then _changed = True
            If _changed Then
                _contactno = value
                PropertyHasChanged("contactno")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property supplierno() As System.Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' Zero is treated as "no supplier" and stored as null. A null input stays null,
            ' because the comparison with 0 gives Nothing, which If treats as False.
            If value = 0 Then value = Nothing
            Dim _changed As Boolean = False
            ' The null branch is separate because Equals cannot be called on a null Nullable.
            ' Clearing an existing key counts as a change, and clearing an empty key does not.
            value = CType(PropertyModify("supplierno", value), System.Nullable(Of Integer))
            If value Is Nothing Then
                If Not _supplierno Is Nothing Then _changed = True
            Else
                If Not value.Equals(_supplierno) Then _changed = True
            End If

            If _changed Then
                ' The existence check runs only when a context is attached, the new key is
                ' non-null, the context is not in the middle of loading and __checkForeignExists
                ' is set. Otherwise any number is accepted.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Crmaster_Contact]", value))
                End If
                ' The cached object is dropped before the key is stored, so a later read of
                ' Supplier loads the row that matches the new key.
                _Supplier = Nothing
                _supplierno = value
                PropertyHasChanged("supplierno")

            End If
        End Set
    End Property

#Region "supplier reverse lookup"
    <IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnoreAttribute> _
            <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Supplier As Global.melredor.Supplier.Crmaster
        Get
            ' With no key, the getter returns Nothing and tries no load.
            If Not _supplierno.HasValue Then Return Nothing
            If _Supplier Is Nothing Then
                ' With __AutoLoad set, a missing object is loaded on first read. If no context is
                ' attached, loadSupplier exits quietly and the getter can still return Nothing.
                If __AutoLoad Then
                    loadSupplier(False)
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return _Supplier
        End Get
    End Property

    ' NICE PROPERTIES
    ''' <summary>
    ''' A user-friendly way of accessing the foreign key, supplierno
    ''' </summary>
    ''' <value>String with the supplierno</value>
    ''' <returns>returns String with the supplierno</returns>
    ''' <remarks>It's probably best to use supplierno instead.</remarks>
    Public ReadOnly Property supplierno_NiceID() As String
        Get
            ' Returns Nothing rather than an empty string when no supplier is set.
            If Not supplierno.HasValue Then Return Nothing
            Return supplierno.ToString()
        End Get
    End Property

    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub

    ''' <summary>
    ''' Returns early when no context is attached and __AutoLoad is set, and throws when no context
    ''' is attached and __AutoLoad is off. With no key it clears the cache. Otherwise it keeps a
    ''' cached object unless reload is True or the cached object's key no longer matches
    ''' _supplierno. The cached flag chooses LoadCached instead of Load.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadSupplier")
        End If
        If Not _supplierno.HasValue Then
            _Supplier = Nothing
            Exit Sub
        End If
        If Not _Supplier Is Nothing Then
            If Not reload Then
                ' A cached object whose key differs from _supplierno falls through to a fresh
                ' load. For example, if the cache holds supplier 5 and _supplierno is now 7,
                ' supplier 7 is loaded.
                If Not _Supplier Is Nothing AndAlso _Supplier.__primarykey <> _supplierno Then
                    ' do nothing - continue ahead
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Supplier = ctx.LoadCached(Of Global.melredor.Supplier.Crmaster)(_supplierno)
        Else
            _Supplier = ctx.Load(Of Global.melredor.Supplier.Crmaster)(_supplierno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and the key together without going through the supplierno setter. This skips
    ''' PropertyModify and the existence check but still reports supplierno as changed when needed.
    ''' </summary>
    Public Sub setSupplier(ByVal ob As Global.melredor.Supplier.Crmaster)
        ' this one has to be tricky.
        ' need to update foreign key
        Dim _changed As Boolean
        If isloadedSupplier() Then
            ' Since _Supplier is known to be non-null here, reading Supplier returns it without
            ' loading. The comparison is by reference.
            If Not Supplier Is ob Then _changed = True Else _changed = False
        Else
            _changed = True
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        Else
            ' The final decision rests on the key, not the object. For example, if key 5 is stored
            ' and ob has key 5, no change is reported even if ob is a different instance.
            If _supplierno.HasValue AndAlso _supplierno = ob.__primarykey Then
                _changed = False
            Else
                _supplierno = ob.__primarykey
                _changed = True
            End If
        End If
        ' When ob is Nothing, the key is cleared and a change is reported, except when the old
        ' object was already loaded and was the same reference.
        If _changed Then
            PropertyHasChanged("supplierno")
        End If
    End Sub

#End Region

    <DataMember()> _
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            ' Strings longer than 255 characters are cut to their first 255, and the cut always
            ' counts as a change. A 300-character name is stored as its first 255 characters.
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _changed = True
                End If
            End If
            value = PropertyModify("name", value)
            If value Is Nothing Then
                If Not _name Is Nothing Then _changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so changing only the letter case
                ' counts as a change.
                If Not value.Equals(_name) Then _changed = True
            End If
            If _changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as name: cut to 255 characters, passed through PropertyModify and reported only
    ''' on a real change.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property cellno() As String
        Get
            Return _cellno
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _changed = True
                End If
            End If
            value = PropertyModify("cellno", value)
            If value Is Nothing Then
                If Not _cellno Is Nothing Then _changed = True
            Else
                If Not value.Equals(_cellno) Then _changed = True
            End If
            If _changed Then
                _cellno = value
                PropertyHasChanged("cellno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as name: cut to 255 characters, passed through PropertyModify and reported only
    ''' on a real change.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property emailaddress() As String
        Get
            Return _emailaddress
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _changed = True
                End If
            End If
            value = PropertyModify("emailaddress", value)
            If value Is Nothing Then
                If Not _emailaddress Is Nothing Then _changed = True
            Else
                If Not value.Equals(_emailaddress) Then _changed = True
            End If
            If _changed Then
                _emailaddress = value
                PropertyHasChanged("emailaddress")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property designationno() As System.Nullable(Of Integer)
        Get
            Return _designationno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' As with supplierno, zero means "no designation" and is stored as null.
            If value = 0 Then value = Nothing
            Dim _changed As Boolean = False
            value = CType(PropertyModify("designationno", value), System.Nullable(Of Integer))
            If value Is Nothing Then
                If Not _designationno Is Nothing Then _changed = True
            Else
                If Not value.Equals(_designationno) Then _changed = True
            End If

            If _changed Then
                ' A designation number is checked against the database only under the same
                ' conditions as supplierno: a context is attached, the key is non-null, the
                ' context is not loading and __checkForeignExists is set.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Designation)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DESIGNATION #{0} Does Not Exist In Database [Crmaster_Contact]", value))
                End If
                ' The cached designation is cleared so that the next read reloads it to match the
                ' new key.
                _Designation = Nothing
                _designationno = value
                PropertyHasChanged("designationno")

            End If
        End Set
    End Property

#Region "designation reverse lookup"
    <IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnoreAttribute> _
            <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Designation As Global.melredor.Common.C_Designation
        Get
            ' The Designation getter follows the Supplier getter: it returns Nothing when there is
            ' no key, loads on first read when __AutoLoad is set, and otherwise throws until
            ' loadDesignation has been called.
            If Not _designationno.HasValue Then Return Nothing
            If _Designation Is Nothing Then
                If __AutoLoad Then
                    loadDesignation(False)
                Else
                    Throw New Exception("Attempted to access Designation before calling loadDesignation [C_DESIGNATION]")
                End If
            End If
            Return _Designation
        End Get
    End Property

    ' NICE PROPERTIES
    ''' <summary>
    ''' A user-friendly way of accessing the foreign key, designationno
    ''' </summary>
    ''' <value>String with the designationno</value>
    ''' <returns>returns String with the designationno</returns>
    ''' <remarks>It's probably best to use designationno instead.</remarks>
    Public ReadOnly Property designationno_NiceID() As String
        Get
            If Not designationno.HasValue Then Return Nothing
            Return designationno.ToString()
        End Get
    End Property

    Public Function isloadedDesignation() As Boolean
        If _Designation Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadDesignation()
        _Designation = Nothing
    End Sub

    ''' <summary>
    ''' Follows loadSupplier step by step: it handles a missing context, clears the cache when there
    ''' is no key, reuses the cache unless reload is True or the keys differ, and uses LoadCached
    ''' when cached is True.
    ''' </summary>
    Public Sub loadDesignation(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadDesignation")
        End If
        If Not _designationno.HasValue Then
            _Designation = Nothing
            Exit Sub
        End If
        If Not _Designation Is Nothing Then
            If Not reload Then
                If Not _Designation Is Nothing AndAlso _Designation.__primarykey <> _designationno Then
                    ' do nothing - continue ahead
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Designation = ctx.LoadCached(Of Global.melredor.Common.C_Designation)(_designationno)
        Else
            _Designation = ctx.Load(Of Global.melredor.Common.C_Designation)(_designationno)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setSupplier: it stores the object, copies its key and reports designationno only
    ''' when the stored key actually changes or the object is cleared.
    ''' </summary>
    Public Sub setDesignation(ByVal ob As Global.melredor.Common.C_Designation)
        ' this one has to be tricky.
        ' need to update foreign key
        Dim _changed As Boolean
        If isloadedDesignation() Then
            If Not Designation Is ob Then _changed = True Else _changed = False
        Else
            _changed = True
        End If
        _Designation = ob
        If ob Is Nothing Then
            _designationno = Nothing
        Else
            If _designationno.HasValue AndAlso _designationno = ob.__primarykey Then
                _changed = False
            Else
                _designationno = ob.__primarykey
                _changed = True
            End If
        End If
        If _changed Then
            PropertyHasChanged("designationno")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Same rules as name: cut to 255 characters, passed through PropertyModify and reported only
    ''' on a real change.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim _changed As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _changed = True
                End If
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If Not _nota Is Nothing Then _changed = True
            Else
                If Not value.Equals(_nota) Then _changed = True
            End If
            If _changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

#End Region

#Region "Constructors"

#End Region

#Region "Field Definitions"
    ''' <summary>
    ''' Builds the map of field names to types that _SanitizeDictionary passes to the base class.
    ''' The "Supplier" and "Designation" entries are given the same nullable integer type as their
    ''' keys.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(7)
        dict("contactno") = GetType(Integer)
        dict("supplierno") = GetType(System.Nullable(Of Integer))
        dict("Supplier") = GetType(System.Nullable(Of Integer))
        dict("name") = GetType(String)
        dict("cellno") = GetType(String)
        dict("emailaddress") = GetType(String)
        dict("designationno") = GetType(System.Nullable(Of Integer))
        dict("Designation") = GetType(System.Nullable(Of Integer))
        dict("nota") = GetType(String)
        Return dict
    End Function

    ''' <summary>
    ''' A new map is built on every call and handed with the input to SanitizeDictionary in the base
    ''' class.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so there is no length cut, no zero-to-null rule, no
    ''' PropertyModify, no existence check and no change report. Keys missing from the dictionary
    ''' leave their fields as they were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim tempob As Object = Nothing
        If dict.TryGetValue("contactno", tempob) Then
            ' DBNull marks a database null. For the Integer key, assigning Nothing stores 0.
            If tempob Is DBNull.Value Then
                _contactno = Nothing
            Else
                _contactno = CType(tempob, Integer)
            End If
        End If
        If dict.TryGetValue("supplierno", tempob) Then
            If tempob Is DBNull.Value Then
                _supplierno = Nothing
            Else
                ' The CType conversion needs the stored object to convert to a nullable integer,
                ' so a value of the wrong type makes this line throw.
                _supplierno = CType(tempob, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("name", tempob) Then
            If tempob Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(tempob, String)
            End If
        End If
        If dict.TryGetValue("cellno", tempob) Then
            If tempob Is DBNull.Value Then
                _cellno = Nothing
            Else
                _cellno = CType(tempob, String)
            End If
        End If
        If dict.TryGetValue("emailaddress", tempob) Then
            If tempob Is DBNull.Value Then
                _emailaddress = Nothing
            Else
                _emailaddress = CType(tempob, String)
            End If
        End If
        If dict.TryGetValue("designationno", tempob) Then
            If tempob Is DBNull.Value Then
                _designationno = Nothing
            Else
                _designationno = CType(tempob, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("nota", tempob) Then
            If tempob Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(tempob, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the seven column values are written, not the cached Supplier or Designation objects.
    ''' Null fields appear as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(7)
        dict("contactno") = _contactno
        dict("supplierno") = _supplierno
        dict("name") = _name
        dict("cellno") = _cellno
        dict("emailaddress") = _emailaddress
        dict("designationno") = _designationno
        dict("nota") = _nota
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps each column name to its position in the reader. Columns missing from colidx are
    ''' skipped and keep their current values. As with _FromDictionary, the fields are set directly,
    ''' with no checks and no change reports.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim cidx As Integer = 0
        If colidx.TryGetValue("contactno", cidx) Then
            If reader.IsDBNull(cidx) Then
                _contactno = Nothing
            Else
                ' GetInt32 requires the column to be a 32-bit integer. A column of a different
                ' type makes the reader throw.
                _contactno = reader.GetInt32(cidx)
            End If
        End If
        If colidx.TryGetValue("supplierno", cidx) Then
            If reader.IsDBNull(cidx) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(cidx)
            End If
        End If
        If colidx.TryGetValue("name", cidx) Then
            If reader.IsDBNull(cidx) Then
                _name = Nothing
            Else
                _name = reader.GetString(cidx)
            End If
        End If
        If colidx.TryGetValue("cellno", cidx) Then
            If reader.IsDBNull(cidx) Then
                _cellno = Nothing
            Else
                _cellno = reader.GetString(cidx)
            End If
        End If
        If colidx.TryGetValue("emailaddress", cidx) Then
            If reader.IsDBNull(cidx) Then
                _emailaddress = Nothing
            Else
                _emailaddress = reader.GetString(cidx)
            End If
        End If
        If colidx.TryGetValue("designationno", cidx) Then
            If reader.IsDBNull(cidx) Then
                _designationno = Nothing
            Else
                _designationno = reader.GetInt32(cidx)
            End If
        End If
        If colidx.TryGetValue("nota", cidx) Then
            If reader.IsDBNull(cidx) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(cidx)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
#End If
