' Represents a row of STMASTER_SIMILAR, which links two stock records through the nullable keys
' main_stockno and similar_stockno. Each key is paired with a lazily loaded
' melredor.Stock.Stmaster object. The key setters turn 0 into Nothing, run PropertyModify,
' optionally confirm through the _ddx context that the referenced row exists, clear the cached
' object and raise PropertyHasChanged. Main_Stock and Similar_Stock return the cached object; when
' it is missing they load it through loadMain_Stock or loadSimilar_Stock if __AutoLoad is set, and
' throw otherwise. setMain_Stock and setSimilar_Stock work the other way, copying an object's
' primary key into the key field, while the dictionary and reader loaders write keys directly and
' leave the cached objects as they are.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Runtime.Serialization
#If DD_VER = "v4.5" Then
Imports System.ComponentModel.DataAnnotations
#End If

Namespace DD.Stock
''' <summary>
''' STMASTER_SIMILAR Table DataClass [AUTO-GENERATED]
''' </summary>
''' <remarks>THIS IS AUTO-GENERATED CODE AND SHOULD NOT BE CHANGED AS IT WILL BE OVER-WRITTEN NEXT TIME THE CODE-GENERATOR RUNS
''' </remarks>
<Serializable>
<DataContract>
Public Class Stmaster_Similar
    Inherits DDbase

    Private _stmaster_similar_no As Integer
    ''' <summary>
    ''' Each key and its object field form a pair: the key is authoritative, and the object is a
    ''' cache that the key setter clears and the load method refreshes when its key no longer
    ''' matches.
    ''' </summary>
    Private _main_stockno As Integer?
    Private _Main_Stock As melredor.Stock.Stmaster = Nothing
    Private _similar_stockno As Integer?
    Private _Similar_Stock As melredor.Stock.Stmaster = Nothing

#Region "Constructor"

    Public Sub New()

    End Sub
#End Region

#Region "Meta-Data"

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STMASTER_SIMILAR"
        End Get
    End Property

    ''' <summary>
    ''' Return a Nice Version of the ID/Primary Key
    ''' </summary>
    Public ReadOnly Property stmaster_similar_no_NiceID As String
        Get
            Return stmaster_similar_no.ToString()
        End Get
    End Property


    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return stmaster_similar_no
        End Get
        Set(ByVal value As Object)
            ' Routed through the stmaster_similar_no setter so that the change is reported. CInt
            ' turns Nothing into 0 and throws on an object that cannot be converted.
            stmaster_similar_no = CInt(value)
        End Set
    End Property


    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "stmaster_similar_no"
        End Get
    End Property

    ''' <summary>
    ''' Sanitize this Dictionary such that it only contains valid column names/properties
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
#End Region

#Region "Table Properties"


    ''' <summary>
    ''' STMASTER_SIMILAR_NO INTEGER [Unique/PK/Identity]
    ''' </summary>
    <DataMember>
    Public Overridable Property stmaster_similar_no As Integer
        Get
            Return _stmaster_similar_no
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            ' The stored value and the comparison both use what PropertyModify returns.
            value = CInt(Me.PropertyModify("stmaster_similar_no", value))
            If _stmaster_similar_no <> value Then changed = True
            If changed Then
                _stmaster_similar_no = value
                PropertyHasChanged("stmaster_similar_no")
            End If
        End Set
    End Property

    ''' <summary>
    ''' MAIN_STOCKNO INTEGER
    ''' </summary>
    <DataMember>
    Public Overridable Property main_stockno As Integer?
        Get
            Return _main_stockno
        End Get
        Set(value As Integer?)
            ' Zero means no reference, so setting 0 stores Nothing. When value is already Nothing
            ' the comparison itself yields Nothing, which If treats as False.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = CType(Me.PropertyModify("main_stockno", value), Integer?)
            ' Nothing differs only from a stored key. Otherwise Nullable.Equals compares the
            ' numbers, so setting 5 over a stored 5 leaves changed False and skips both the lookup
            ' and the notification.
            If Not value.HasValue Then
                If _main_stockno.HasValue Then changed = True
            ElseIf Not value.Equals(_main_stockno) Then
                changed = True
            End If
            If changed Then
                ' The existence lookup runs only with a context attached, a non-empty key, _ddx
                ' not loading and __checkForeignExists set. This And does not short-circuit, so
                ' both flags are always read. A key with no STMASTER row throws before any field
                ' is modified.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stmaster_Similar]", value))
                End If
                ' Dropping the cached object makes the next Main_Stock access or loadMain_Stock
                ' call fetch the row for the new key instead of returning the old one.
                _Main_Stock = Nothing
                _main_stockno = value
                PropertyHasChanged("main_stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SIMILAR_STOCKNO INTEGER
    ''' </summary>
    <DataMember>
    Public Overridable Property similar_stockno As Integer?
        Get
            Return _similar_stockno
        End Get
        Set(value As Integer?)
            ' Same zero-to-Nothing rule as main_stockno: a similar_stockno of 0 is stored as no
            ' reference.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = CType(Me.PropertyModify("similar_stockno", value), Integer?)
            If Not value.HasValue Then
                If _similar_stockno.HasValue Then changed = True
            ElseIf Not value.Equals(_similar_stockno) Then
                changed = True
            End If
            If changed Then
                ' Same existence rule as main_stockno, checked against STMASTER for the similar
                ' key.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stmaster_Similar]", value))
                End If
                ' Clears the cached Similar_Stock so that it cannot outlive the key it was loaded
                ' for.
                _Similar_Stock = Nothing
                _similar_stockno = value
                PropertyHasChanged("similar_stockno")
            End If
        End Set
    End Property


#End Region

#Region "Table Relationships"


    ''' <summary>
    ''' [AUTO GENERATED]
    ''' </summary>
    ''' <remarks>THIS IS AUTO-GENERATED CODE AND SHOULD NOT BE CHANGED AS IT WILL BE OVER-WRITTEN NEXT TIME THE CODE-GENERATOR RUNS</remarks>
    <Newtonsoft.Json.JsonIgnore>
    <System.ComponentModel.Browsable(True)>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Main_Stock() As melredor.Stock.Stmaster
        Get
            ' Without a key there is no related row, so Nothing is returned without touching the
            ' context or the __AutoLoad rule.
            If Not _main_stockno.HasValue Then Return Nothing
            If _Main_Stock Is Nothing Then
                ' With __AutoLoad set but no _ddx context, loadMain_Stock returns quietly and this
                ' getter yields Nothing. Without __AutoLoad, a caller must call loadMain_Stock
                ' before reading this property.
                If __AutoLoad Then
                    loadMain_Stock(False)
                Else
                    Throw New Exception("Attempted to access Main_Stock before calling loadMain_Stock [STMASTER]")
                End If
            End If

            Return _Main_Stock
        End Get
    End Property

    Public ReadOnly Property main_stockno_NiceID As String
        Get
            ' Reads through the public property and returns Nothing rather than an empty string
            ' when no key is set.
            If Not main_stockno.HasValue Then Return Nothing
            Return main_stockno.ToString()
        End Get
    End Property

    Public Function isloadedMain_Stock() As Boolean
        ' Reports only whether an object is cached; it does not check that the object's key still
        ' matches _main_stockno.
        If _Main_Stock Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadMain_Stock()
        _Main_Stock = Nothing
    End Sub

    Public Sub loadMain_Stock(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        ' A missing context is tolerated only under __AutoLoad, which is how the Main_Stock getter
        ' can end up returning Nothing for a set key.
        If ddx Is Nothing Then
            If __AutoLoad Then Return

            Throw New Exception("_ddx DataContext not set - loadMain_Stock")
        End If
        If (Not _main_stockno.HasValue) Then
            _Main_Stock = Nothing
            Return
        End If
        ' Fetches in three cases: nothing is cached, reload is requested, or the cached object's
        ' primary key differs from _main_stockno. cached chooses the context's LoadCached over
        ' Load.
        If (_Main_Stock Is Nothing) OrElse (reload) OrElse ((_Main_Stock IsNot Nothing) AndAlso (_Main_Stock.__primarykey <> _main_stockno)) Then
            If cached Then
                _Main_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_main_stockno)
            Else
                _Main_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_main_stockno)
            End If
        End If
    End Sub

    Public Sub setMain_Stock(ob As melredor.Stock.Stmaster)
        Dim changed As Boolean
        ' changed starts True when nothing is cached. Otherwise it is True only if ob is a
        ' different instance from the cached one.
        If Not isloadedMain_Stock() Then
            changed = True
        Else
            changed = Me.Main_Stock IsNot ob
        End If

        ' Unlike the main_stockno setter, this path skips PropertyModify, the zero rule and the
        ' existence lookup, and writes both backing fields directly.
        _Main_Stock = ob

        ' When ob is Nothing, changed keeps its earlier value, so clearing a relation that was
        ' never loaded raises a notification even if the key was already Nothing.
        If ob Is Nothing Then
            Me._main_stockno = Nothing
        Else
            ' An object whose key already equals _main_stockno suppresses the notification, even
            ' when it is a new instance. Otherwise the key is copied: an Stmaster keyed 42 sets
            ' _main_stockno to 42 and raises main_stockno.
            If _main_stockno.HasValue AndAlso _main_stockno = ob.__primarykey Then
                changed = False
            Else
                Me._main_stockno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If

        If changed Then Me.PropertyHasChanged("main_stockno")
    End Sub
    ''' <summary>
    ''' [AUTO GENERATED]
    ''' </summary>
    ''' <remarks>THIS IS AUTO-GENERATED CODE AND SHOULD NOT BE CHANGED AS IT WILL BE OVER-WRITTEN NEXT TIME THE CODE-GENERATOR RUNS</remarks>
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Similar_Stock() As melredor.Stock.Stmaster
        Get
            ' Follows the same rules as Main_Stock, using the similar_stockno key and
            ' loadSimilar_Stock.
            If Not _similar_stockno.HasValue Then Return Nothing
            If _Similar_Stock Is Nothing Then
                If __AutoLoad Then
                    loadSimilar_Stock(False)
                Else
                    Throw New Exception("Attempted to access Similar_Stock before calling loadSimilar_Stock [STMASTER]")
                End If
            End If

            Return _Similar_Stock
        End Get
    End Property

    Public ReadOnly Property similar_stockno_NiceID As String
        Get
            ' Returns Nothing when no similar key is set, otherwise the number as text.
            If Not similar_stockno.HasValue Then Return Nothing
            Return similar_stockno.ToString()
        End Get
    End Property

    Public Function isloadedSimilar_Stock() As Boolean
        If _Similar_Stock Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSimilar_Stock()
        _Similar_Stock = Nothing
    End Sub

    ''' <summary>
    ''' Same steps as loadMain_Stock, applied to _similar_stockno and _Similar_Stock, including the
    ''' silent return without a context under __AutoLoad.
    ''' </summary>
    Public Sub loadSimilar_Stock(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return

            Throw New Exception("_ddx DataContext not set - loadSimilar_Stock")
        End If
        If (Not _similar_stockno.HasValue) Then
            _Similar_Stock = Nothing
            Return
        End If
        ' Reloads when the cached object's key no longer matches, which can happen after
        ' _FromDictionary or _FromSQLReader replaced the key.
        If (_Similar_Stock Is Nothing) OrElse (reload) OrElse ((_Similar_Stock IsNot Nothing) AndAlso (_Similar_Stock.__primarykey <> _similar_stockno)) Then
            If cached Then
                _Similar_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_similar_stockno)
            Else
                _Similar_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_similar_stockno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same change rules as setMain_Stock: a notification fires when the key value moves, or when a
    ''' relation is cleared that was not loaded or held another object.
    ''' </summary>
    Public Sub setSimilar_Stock(ob As melredor.Stock.Stmaster)
        Dim changed As Boolean
        If Not isloadedSimilar_Stock() Then
            changed = True
        Else
            changed = Me.Similar_Stock IsNot ob
        End If

        _Similar_Stock = ob

        If ob Is Nothing Then
            Me._similar_stockno = Nothing
        Else
            If _similar_stockno.HasValue AndAlso _similar_stockno = ob.__primarykey Then
                changed = False
            Else
                Me._similar_stockno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If

        If changed Then Me.PropertyHasChanged("similar_stockno")
    End Sub

#End Region

#Region "Constructors & Clone & Fields"

    ''' <summary>
    ''' The map also holds entries under the relation names Main_Stock and Similar_Stock, five in
    ''' all. The initial capacity of 3 is only a hint, and the dictionary grows to fit.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim dict = New Dictionary(Of String, System.Type)(3)

        dict("stmaster_similar_no") = GetType(Integer)
        dict("main_stockno") = GetType(Integer?)
        dict("Main_Stock") = GetType(Integer?)
        dict("similar_stockno") = GetType(Integer?)
        dict("Similar_Stock") = GetType(Integer?)

        Return dict
    End Function

#End Region

#Region "From-Dict/To-Dict"

    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim obj As Object = Nothing

        ' Keys absent from dict leave their field untouched. DBNull.Value sets the non-nullable
        ' primary key to 0 through CInt(Nothing).
        If dict.TryGetValue("stmaster_similar_no", obj) Then
            If obj Is DBNull.Value Then
                _stmaster_similar_no = CInt(Nothing)
            Else
                _stmaster_similar_no = CInt(obj)
            End If
        End If

        ' Writing the key here does not clear _Main_Stock. A stale cached object is only replaced
        ' when loadMain_Stock sees that its key no longer matches.
        If dict.TryGetValue("main_stockno", obj) Then
            If obj Is DBNull.Value Then
                _main_stockno = Nothing
            Else
                ' CType accepts a boxed Integer or Nothing here; a value of another type may fail
                ' the cast.
                _main_stockno = CType(obj, Integer?)
            End If
        End If

        If dict.TryGetValue("similar_stockno", obj) Then
            If obj Is DBNull.Value Then
                _similar_stockno = Nothing
            Else
                _similar_stockno = CType(obj, Integer?)
            End If
        End If

    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(3)

        dict("stmaster_similar_no") = _stmaster_similar_no
        ' An empty Integer? boxes to Nothing rather than DBNull.Value. _FromDictionary reads that
        ' back as an empty key through CType, so the dictionary round trip keeps the key empty.
        dict("main_stockno") = _main_stockno
        dict("similar_stockno") = _similar_stockno

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so missing columns are skipped. Setters,
    ''' existence lookups and notifications are all bypassed.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("stmaster_similar_no", idx) Then

            If (reader.IsDBNull(idx)) Then
                _stmaster_similar_no = CInt(Nothing)
            Else
                _stmaster_similar_no = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("main_stockno", idx) Then

            If (reader.IsDBNull(idx)) Then
                ' A NULL key column becomes Nothing; a non-NULL one is read by GetInt32 as a
                ' 32-bit integer.
                _main_stockno = Nothing
            Else
                _main_stockno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("similar_stockno", idx) Then

            If (reader.IsDBNull(idx)) Then
                _similar_stockno = Nothing
            Else
                _similar_stockno = reader.GetInt32(idx)
            End If
        End If

    End Sub
#End Region


End Class
End Namespace
