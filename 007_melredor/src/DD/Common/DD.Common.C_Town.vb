' Represents one row of the C_TOWN table as a change-tracked entity built on DDbase. Each settable
' column passes through PropertyModify, string columns are first cut to their column length, and
' PropertyHasChanged is raised only when the stored value differs or was cut. The nullable
' provinceno column refers to C_Province, and a lazily loaded Province object is cached beside it
' and kept in step by provinceno, loadProvince and setProvince. Bulk loading from a dictionary or
' an IDataReader, and export to a dictionary, write the backing fields directly and skip the
' setters.
Imports System.Data
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Common
<Serializable()> <DataContract()>
Public Class C_Town
    Inherits DDbase

    Private _townno As Int32
    Private _districtno As Int32
    Private _phonecode As String
    ''' <summary>
    ''' Nothing means the town has no province; the setter maps 0 to Nothing, so the setter never
    ''' stores 0 here.
    ''' </summary>
    Private _provinceno As System.Nullable(Of Int32)

    ''' <summary>
    ''' Cached C_Province for _provinceno; Nothing means not loaded or no province. The provinceno
    ''' setter clears it whenever the key changes, so the next access does not return the row for
    ''' the old key.
    ''' </summary>
    Private _Province As melredor.Common.C_Province = Nothing

    Private _town As String
    Private _zippo As String
    Private _zipstreet As String


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_TOWN"
        End Get
    End Property

    ''' <summary>
    ''' Key reads and writes go through townno, so setting the key uses the townno setter and its
    ''' change tracking; the Object value is converted implicitly to Int32.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return townno
        End Get
        Set(ByVal value As Object)
            townno = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "townno"
        End Get
    End Property

    Public ReadOnly Property townno_NiceID() As String
        Get
            Return townno.ToString()
        End Get
    End Property


    <DataMember()> _
    Public Overridable Property townno() As Int32
        Get
            Return _townno
        End Get
        Set(ByVal value As Int32)
            Dim changing As Boolean = False

            ' Whatever PropertyModify returns replaces the incoming value before the comparison,
            ' so the change check and the stored value both use the modified value.
            value = PropertyModify("townno", value)

            If (_townno <> value) Then changing = True

            If (changing) Then
                _townno = value
                PropertyHasChanged("townno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property districtno() As Int32
        Get
            Return _districtno
        End Get
        Set(ByVal value As Int32)
            Dim changing As Boolean = False

            value = PropertyModify("districtno", value)

            If (_districtno <> value) Then changing = True

            If (changing) Then
                _districtno = value
                PropertyHasChanged("districtno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property phonecode() As String
        Get
            Return _phonecode
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            ' Strings longer than the 20-character column are cut, and a cut forces changing to
            ' True, so PropertyHasChanged fires even if the cut text equals the stored value.
            ' Example: a 25-character code keeps its first 20 characters.
            If (Not value Is Nothing) Then
                If (value.Length > 20) Then
                    value = value.Substring(0, 20)
                    changing = True
                End If
            End If

            value = PropertyModify("phonecode", value)

            ' Null-aware comparison: Nothing against Nothing is no change, and value.Equals is
            ' called only when value is not Nothing.
            If (value Is Nothing) Then
                If (Not _phonecode Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_phonecode)) Then changing = True
            End If

            If (changing) Then
                _phonecode = value
                PropertyHasChanged("phonecode")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property provinceno() As System.Nullable(Of Int32)
        Get
            Return _provinceno
        End Get
        Set(ByVal value As System.Nullable(Of Int32))
            ' 0 counts as no province, so setting 0 stores Nothing; for example, going from 5 to 0
            ' clears the key and raises a change.
            If (value = 0) Then value = Nothing

            Dim changing As Boolean = False

            value = PropertyModify("provinceno", value)

            If (Not value.HasValue) Then
                If (_provinceno.HasValue) Then changing = True
            Else
                If (Not value.Equals(_provinceno)) Then changing = True
            End If

            If (changing) Then
                ' The existence check runs only with a context attached, a non-null key, no load
                ' in progress on the context and __checkForeignExists on. It throws before any
                ' field is touched, so a rejected key leaves the entity unchanged.
                If (Not _ddx Is Nothing) Then
                    If (value.HasValue) Then
                        If (Not _ddx._loading And __checkForeignExists) Then
                            If (Not _ddx.[Exists](Of melredor.Common.C_Province)(value)) Then Throw New DatabaseNotFoundException(String.Format("C_PROVINCE #{0} Does Not Exist In Database [C_Town]", value))
                        End If
                    End If
                End If

                ' Dropping the cached object makes the next Province access or loadProvince fetch
                ' the row for the new key.
                _Province = Nothing
                _provinceno = value
                PropertyHasChanged("provinceno")
            End If
        End Set
    End Property

    <JsonIgnore()> <IgnoreDataMember()> <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Province() As melredor.Common.C_Province
        Get

            ' With no key there is nothing to load, so this returns Nothing without using the
            ' context.
            If (Not _provinceno.HasValue) Then Return Nothing


            ' Lazy load: with __AutoLoad on, the first access loads the province; otherwise
            ' callers must call loadProvince first. If autoload is on but no context is set,
            ' loadProvince returns quietly and this yields Nothing.
            If (_Province Is Nothing) Then
                If (__AutoLoad) Then
                    loadProvince()
                Else
                    Throw New Exception("Attempted to access Province before calling loadProvince [C_PROVINCE]")
                End If
            End If

            Return _Province
        End Get
    End Property
    Public ReadOnly Property provinceno_NiceID() As String
        Get
            If (provinceno Is Nothing) Then Return Nothing
            Return provinceno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached, not whether its key matches _provinceno.
    ''' </summary>
    Public Function isloadedProvince() As Boolean
        If _Province Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Clears only the cache and keeps the key, so the next Province access reloads or throws
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadProvince()
        _Province = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when a matching province is cached; cached chooses the
    ''' context's LoadCached over Load.
    ''' </summary>
    Public Sub loadProvince(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ldx As MelreDorContext = _ddx
        ' Without a context, autoload mode returns silently so the Province getter can yield
        ' Nothing, while an explicit call gets an exception.
        If (ldx Is Nothing) Then
            If (__AutoLoad) Then Return
            Throw New Exception("_ddx DataContext not set - loadProvince")
        End If


        If (Not _provinceno.HasValue) Then
            _Province = Nothing
            Return
        End If

        ' The fetch is skipped when the cached province's key still equals _provinceno; a
        ' mismatch, such as cached key 4 with _provinceno 7, falls through and loads again.
        If (Not _Province Is Nothing) Then
            If (Not reload) Then
                If (Not _Province Is Nothing) AndAlso (_Province.__primarykey <> _provinceno) Then
                Else
                    Return
                End If
            End If
        End If

        If (cached) Then
            _Province = ldx.LoadCached(Of melredor.Common.C_Province)(_provinceno)
        Else
            _Province = ldx.Load(Of melredor.Common.C_Province)(_provinceno)
        End If
    End Sub
    ''' <summary>
    ''' Assigns the related object directly, bypassing PropertyModify and the existence check, and
    ''' takes _provinceno from the object's key.
    ''' </summary>
    Public Sub setProvince(ByVal ob As melredor.Common.C_Province)
        Dim changing As Boolean
        ' changing starts True unless the same instance is already cached; isloadedProvince is
        ' checked first, so reading Province here does not start a load.
        If (Me.isloadedProvince()) Then
            If (Not Me.Province Is ob) Then
                changing = True
            Else
                changing = False
            End If
        Else
            changing = True
        End If


        _Province = ob

        ' Passing Nothing clears the key, and changing keeps the value worked out above.
        If (ob Is Nothing) Then
            _provinceno = Nothing
        Else
            ' A key equal to the current one counts as no change even when ob is a different
            ' instance. With current key 3, a new object with key 3 raises nothing, while one with
            ' key 8 stores 8 and raises provinceno.
            If (_provinceno.HasValue AndAlso _provinceno = ob.__primarykey) Then
                changing = False
            Else
                _provinceno = System.Convert.ToInt32(ob.__primarykey)
                changing = True
            End If
        End If

        If (changing) Then
            PropertyHasChanged("provinceno")
        End If
    End Sub

    <DataMember()> _
    Public Overridable Property town() As String
        Get
            Return _town
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            ' Same cut-then-compare pattern as phonecode, with a 255-character limit.
            If (Not value Is Nothing) Then
                If (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    changing = True
                End If
            End If

            value = PropertyModify("town", value)

            If (value Is Nothing) Then
                If (Not _town Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_town)) Then changing = True
            End If

            If (changing) Then
                _town = value
                PropertyHasChanged("town")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property zippo() As String
        Get
            Return _zippo
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            ' The limit is 255 characters, as for town.
            If (Not value Is Nothing) Then
                If (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    changing = True
                End If
            End If

            value = PropertyModify("zippo", value)

            If (value Is Nothing) Then
                If (Not _zippo Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_zippo)) Then changing = True
            End If

            If (changing) Then
                _zippo = value
                PropertyHasChanged("zippo")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property zipstreet() As String
        Get
            Return _zipstreet
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            ' The limit is 255 characters, as for town.
            If (Not value Is Nothing) Then
                If (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    changing = True
                End If
            End If

            value = PropertyModify("zipstreet", value)

            If (value Is Nothing) Then
                If (Not _zipstreet Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_zipstreet)) Then changing = True
            End If

            If (changing) Then
                _zipstreet = value
                PropertyHasChanged("zipstreet")
            End If
        End Set
    End Property


#Region "Standard Data Framework"

    ''' <summary>
    ''' Map from field name to type, passed to DDbase.SanitizeDictionary; besides the columns it
    ''' also lists a Province entry.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(7)
        d("townno") = GetType(Int32)
        d("districtno") = GetType(Int32)
        d("phonecode") = GetType(String)
        d("provinceno") = GetType(System.Nullable(Of Int32))
        d("Province") = GetType(System.Nullable(Of Int32))
        d("town") = GetType(String)
        d("zippo") = GetType(String)
        d("zipstreet") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes the backing fields directly, so no cutting, PropertyModify, existence check or
    ''' PropertyHasChanged happens, and _Province is left as it is. Keys missing from dict leave
    ''' their field unchanged. DBNull becomes 0 for the Int32 columns and Nothing for the rest. With
    ''' sanitize, the dictionary first goes through _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If (sanitize) Then dict = _SanitizeDictionary(dict)

        Dim oval As Object = Nothing


        If (dict.TryGetValue("townno", oval)) Then
            If (oval Is DBNull.Value) Then
                _townno = 0
            Else
                _townno = CInt(oval)
            End If
        End If


        If (dict.TryGetValue("districtno", oval)) Then
            If (oval Is DBNull.Value) Then
                _districtno = 0
            Else
                _districtno = CInt(oval)
            End If
        End If


        If (dict.TryGetValue("phonecode", oval)) Then
            If (oval Is DBNull.Value) Then
                _phonecode = Nothing
            Else
                _phonecode = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("provinceno", oval)) Then
            If (oval Is DBNull.Value) Then
                _provinceno = Nothing
            Else
                _provinceno = CType(oval, System.Nullable(Of Int32))
            End If
        End If

        If (dict.TryGetValue("town", oval)) Then
            If (oval Is DBNull.Value) Then
                _town = Nothing
            Else
                _town = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("zippo", oval)) Then
            If (oval Is DBNull.Value) Then
                _zippo = Nothing
            Else
                _zippo = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("zipstreet", oval)) Then
            If (oval Is DBNull.Value) Then
                _zipstreet = Nothing
            Else
                _zipstreet = CStr(oval)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Snapshot of the seven column fields keyed by column name, using the keys _FromDictionary
    ''' reads. Nulls are stored as Nothing rather than DBNull, and Province is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(7)

        d("townno") = _townno

        d("districtno") = _districtno

        d("phonecode") = _phonecode

        d("provinceno") = _provinceno

        d("town") = _town

        d("zippo") = _zippo

        d("zipstreet") = _zipstreet

        Return d
    End Function

    ''' <summary>
    ''' colidx maps column name to reader ordinal, so only columns in the result set are read and
    ''' the others keep their current values. NULL becomes 0 for the Int32 columns and Nothing
    ''' elsewhere. Like _FromDictionary, this bypasses the setters and change tracking.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Int32))
        Dim idx As Int32 = 0

        If (colidx.TryGetValue("townno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _townno = 0
            Else
                _townno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("districtno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _districtno = 0
            Else
                _districtno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("phonecode", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _phonecode = Nothing
            Else
                _phonecode = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("provinceno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _provinceno = Nothing
            Else
                _provinceno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("town", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _town = Nothing
            Else
                _town = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("zippo", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _zippo = Nothing
            Else
                _zippo = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("zipstreet", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _zipstreet = Nothing
            Else
                _zipstreet = reader.GetString(idx)
            End If
        End If

    End Sub

#End Region

End Class
End Namespace
