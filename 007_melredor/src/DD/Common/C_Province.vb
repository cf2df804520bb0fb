' Maps one row of the C_PROVINCE table to an object keyed by provinceno, which points to a country
' through the nullable countryno. Values arrive in two ways. The public setters pass each value
' through PropertyModify, compare it with the stored one and call PropertyHasChanged only on a
' real change. The bulk loaders _FromDictionary and _FromSQLReader write the backing fields
' directly and skip all of those steps. The related C_Country is cached in _Country, which Country
' fills lazily through the MelreDorContext in _ddx; the countryno setter and setCountry keep that
' cache in step with the key.
Imports System.Runtime.Serialization
Imports melredor.Common
Imports melredor.Utils

Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Province
    Inherits DDbase

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_PROVINCE"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return provinceno
        End Get
        Set(ByVal value As Object)
            provinceno = CInt(value)
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "provinceno"
        End Get
    End Property

    Public ReadOnly Property provinceno_NiceID() As String
        Get
            Return provinceno.ToString()
        End Get
    End Property

    Private _provinceno As Integer
    <DataMember()> _
    Public Overridable Property provinceno() As Integer
        Get
            Return _provinceno
        End Get
        Set(ByVal value As Integer)
            Dim PropertyHasChanged As Boolean = False


            value = PropertyModify("provinceno", value)

            ' The field is written and PropertyHasChanged called only for a differing value, so
            ' setting 0 on a new object, whose field is still 0, raises nothing.
            If Not _provinceno = value Then
                PropertyHasChanged = True
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _provinceno = value


                Me.PropertyHasChanged("provinceno")
            End If
        End Set
    End Property

    Private _countryno As Integer? 'Int
    <DataMember()> _
    Public Overridable Property countryno() As Integer?  'Int
        Get
            Return _countryno
        End Get
        Set(ByVal value As Integer?)
            Dim PropertyHasChanged As Boolean = False

            ' 0 means no country, so setting countryno to 0 stores Nothing and a key of 0 is never
            ' kept.
            If value = 0 Then value = Nothing

            value = PropertyModify("countryno", value)

            If value Is Nothing Then
                If Not _countryno Is Nothing Then PropertyHasChanged = True
            ElseIf Not value.Equals(_countryno) Then
                PropertyHasChanged = True
            End If

            If PropertyHasChanged = True Then
                ' The existence lookup runs only on a real change to a non-null value, with a
                ' context set, the context not loading and __checkForeignExists on; a failed
                ' lookup throws before the key or the cache is touched.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Country)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_COUNTRY #{0} Does Not Exist In Database [C_Province]", value))
                End If

                ' Clearing the cache makes Country fetch the row for the new key instead of
                ' returning the old country.
                _Country = Nothing
                _countryno = value
                Me.PropertyHasChanged("countryno")
            End If
        End Set
    End Property

#Region "_Country FK definition"
    Private _Country As Global.melredor.Common.C_Country = Nothing

    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> _
    Public Overridable ReadOnly Property Country() As Global.melredor.Common.C_Country 'Country
        Get
            If Not _countryno.HasValue Then
                Return Nothing
            End If

            ' A missing cache is filled on demand when __AutoLoad is on; if _ddx is Nothing,
            ' loadCountry returns without loading, so this can still return Nothing while
            ' countryno has a value.
            If _Country Is Nothing Then
                If __AutoLoad Then
                    loadCountry()
                Else
                    Throw New Exception("Attempted to access Country before calling loadCountry [C_COUNTRY]")
                End If
            End If

            Return _Country
        End Get
    End Property

    Public ReadOnly Property countryno_NiceID() As String
        Get
            If Not countryno.HasValue Then Return Nothing

            Return countryno.ToString()
        End Get
    End Property

    Function isloadedCountry() As Boolean
        If _Country Is Nothing Then Return False
        Return True
    End Function

    Sub unloadCountry()
        _Country = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when the cache already holds the country for the current key, and
    ''' cached chooses LoadCached over Load. Without a context, auto-load mode skips quietly while
    ''' explicit use throws.
    ''' </summary>
    Sub loadCountry(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx

        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCountry")
            End If
        End If

        If Not _countryno.HasValue Then
            _Country = Nothing

        ElseIf Not _Country Is Nothing AndAlso Not reload AndAlso Not _Country Is Nothing AndAlso _Country.__primarykey = _countryno Then
        Else
            If cached Then
                _Country = ddx.LoadCached(Of Global.melredor.Common.C_Country)(_countryno)
            Else
                _Country = ddx.Load(Of Global.melredor.Common.C_Country)(_countryno)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Unlike the countryno setter, this writes _countryno directly and skips PropertyModify, the
    ''' zero rule and the existence check. For a non-null object the notice depends only on the key.
    ''' With countryno 5 and an object whose key is 5, nothing is raised even if a different
    ''' instance was cached. With an object whose key is 6, the key becomes 6 and the notice fires
    ''' for countryno.
    ''' </summary>
    Sub setCountry(ByVal ob As Global.melredor.Common.C_Country) '_Country
        Dim PropertyHasChanged As Boolean
        If isloadedCountry() Then
            If Not Object.ReferenceEquals(Country, ob) Then
                PropertyHasChanged = True
            End If
        Else

            PropertyHasChanged = True
        End If

        _Country = ob
        If Not ob Is Nothing Then
            If _countryno.HasValue AndAlso _countryno = ob.__primarykey Then
                PropertyHasChanged = False
            Else
                _countryno = CInt(ob.__primarykey)
                PropertyHasChanged = True
            End If
        Else
            _countryno = Nothing
        End If

        If PropertyHasChanged = True Then Me.PropertyHasChanged("countryno")
    End Sub
#End Region

    Private _province As String 'Varchar(255)
    <DataMember()> _
    Public Overridable Property province() As String   'Varchar(255)
        Get
            Return _province
        End Get
        Set(ByVal value As String)
            Dim PropertyHasChanged As Boolean = False

            ' Text over the Varchar(255) width is cut to 255 characters, and the cut alone marks a
            ' change, so assigning the same 300-character string twice raises the notice both
            ' times.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                PropertyHasChanged = True
            End If

            value = PropertyModify("province", value)

            If value Is Nothing Then
                If Not _province Is Nothing Then PropertyHasChanged = True
            Else
                If Not value.Equals(_province) Then
                    PropertyHasChanged = True
                End If
            End If

            If PropertyHasChanged = True Then
                'Continue to set the property

                _province = value


                Me.PropertyHasChanged("province")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gives SanitizeDictionary the name and type of each field; Country is an alias declared with
    ''' the same type as countryno.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(3)

        dict("provinceno") = GetType(Integer)
        dict("countryno") = GetType(Integer?)
        dict("Country") = GetType(Integer?) 'FK Alias Field
        dict("province") = GetType(String)

        Return dict
    End Function


    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies the values present in dict straight into the backing fields. This skips the setters,
    ''' truncation, notices and the foreign-key check, and it leaves any cached Country in place.
    ''' Absent keys keep the old value, and DBNull clears a field, which for provinceno means 0.
    ''' Values go through VB implicit conversion, so one of the wrong type throws.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing

        If dict.TryGetValue("provinceno", value) Then
            If value Is DBNull.Value Then
                _provinceno = Nothing
            Else
                _provinceno = value
            End If
        End If

        If dict.TryGetValue("countryno", value) Then
            If value Is DBNull.Value Then
                _countryno = Nothing
            Else
                _countryno = value
            End If
        End If

        If dict.TryGetValue("province", value) Then
            If value Is DBNull.Value Then
                _province = Nothing
            Else
                _province = value
            End If
        End If

    End Sub
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)

        dict("provinceno") = _provinceno
        dict("countryno") = _countryno
        dict("province") = _province

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only the listed columns are read and the
    ''' others keep their values, with no notices. GetInt32 and GetString need the column to hold
    ''' that type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("provinceno", idx) Then
            If reader.IsDBNull(idx) Then
                _provinceno = Nothing
            Else
                _provinceno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("countryno", idx) Then
            If reader.IsDBNull(idx) Then
                _countryno = Nothing
            Else
                _countryno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("province", idx) Then
            If reader.IsDBNull(idx) Then
                _province = Nothing
            Else
                _province = reader.GetString(idx)
            End If
        End If

    End Sub


End Class
End Namespace
