' Maps one row of the DBGROUPS table to a change-tracking object that may point to a parent group
' in the same table. Setters pass values through PropertyModify, apply length limits of 100, 15
' and 255 characters, and raise PropertyHasChanged only on a real change. The parentno key and the
' cached Parent object move together. A new key set through the setter, or one that arrives in a
' data load, drops a cached parent whose key no longer matches. loadParent or setParent then fill
' the cache again through the _ddx context. _FromSQLReader and _FromDictionary write the backing
' fields directly, and _ToDictionary writes them back under the same column names.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer
<Serializable()>
<DataContractAttribute()>
Public Class Dbgroups
    Inherits DDBase

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBGROUPS"
        End Get
    End Property

    ''' <summary>
    ''' Reads return groupno boxed as Object. Writes are converted with CInt and routed through the
    ''' groupno setter, so a key assignment is tracked as an edit.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As System.Object
        Get
            Return groupno
        End Get
        Set(ByVal value As System.Object)
            groupno = CInt(value)
        End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "groupno"
        End Get
    End Property

    Public ReadOnly Property groupno_NiceID() As String
        Get
            Return groupno.ToString
        End Get
    End Property

    'groupno
    Private _groupno As Integer

    <DataMember>
    Public Overridable Property groupno() As System.Int32
        Get
            Return _groupno
        End Get
        Set(ByVal Value As System.Int32)
            Dim markAsChanged As Boolean = False
            ' What PropertyModify returns is the value that gets compared and stored.
            Value = MyBase.PropertyModify("groupno", Value)
            If _groupno <> Value Then markAsChanged = True

            If markAsChanged = True Then
                _groupno = Value

                MyBase.PropertyHasChanged("groupno")
            End If
        End Set
    End Property

    'description
    Private _description As String

    <DataMember>
    Public Overridable Property description() As System.String
        Get
            Return _description
        End Get
        Set(ByVal Value As System.String)
            Dim markAsChanged As Boolean = False
            'Character limit
            If Value IsNot Nothing AndAlso Value.Length > 100 Then
                ' Example: 120 characters keep the first 100. The forced flag reports a change
                ' even if those 100 equal the stored description.
                Value = Value.Substring(0, 100)
                markAsChanged = True
            End If
            Value = MyBase.PropertyModify("description", Value)
            ' Nothing is a change only if text was stored. Otherwise the ordinal, case-sensitive
            ' String.Equals decides.
            If Value Is Nothing Then
                If (_description IsNot Nothing) Then markAsChanged = True
            ElseIf Not Value.Equals(_description) Then
                markAsChanged = True
            End If

            If markAsChanged = True Then
                _description = Value

                MyBase.PropertyHasChanged("description")
            End If
        End Set
    End Property

    'parentno
    Private _parentno As Nullable(Of Int32)

    <DataMember>
    Public Overridable Property parentno() As Nullable(Of System.Int32)
        Get
            Return _parentno
        End Get
        Set(ByVal Value As Nullable(Of System.Int32))
            ' Zero means no parent. Setting 0 over a stored 5 becomes Nothing, counts as a change
            ' and clears the cached Parent. If Value is already Nothing, Value = 0 yields Nothing,
            ' and the If treats that as False.
            If Value = 0 Then Value = Nothing
            Dim markAsChanged As Boolean = False
            Value = MyBase.PropertyModify("parentno", Value)
            If Not Value.HasValue Then
                If _parentno.HasValue Then
                    markAsChanged = True
                End If
            ElseIf Not Value.Equals(_parentno) Then
                ' Nullable Equals compares held values, so setting 3 over a stored 3 changes
                ' nothing and raises no notice.
                markAsChanged = True
            End If

            If markAsChanged = True Then
                'AutoCheck for foreign records
                If _ddx IsNot Nothing AndAlso Value.HasValue Then
                    ' Checked only outside a context load and only when __checkForeignExists is
                    ' on. The exception is thrown before _Parent or _parentno is changed, so the
                    ' old parent stays in effect.
                    If (Not _ddx._loading) And Me.__checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Customer.Dbgroups)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("DBGROUPS #{0} Does Not Exist In Database [Dbgroups]", Value))
                    End If
                End If

                ' Clearing the cache makes the next Parent access fetch the group that matches the
                ' new key.
                _Parent = Nothing

                _parentno = Value

                MyBase.PropertyHasChanged("parentno")
            End If
        End Set
    End Property

    Public ReadOnly Property parentno_NiceID() As String
        Get
            ' An empty parent gives Nothing rather than an empty string.
            If Not parentno.HasValue Then Return Nothing
            Return parentno.ToString
        End Get
    End Property

    'Parent
    Private _Parent As melredor.Customer.Dbgroups = Nothing

    ''' <summary>
    ''' Lazy parent accessor. With no key it returns Nothing. With a key and an empty cache, it
    ''' calls loadParent under __AutoLoad and otherwise throws, so callers without auto-load must
    ''' call loadParent first. It is excluded from JSON and data-contract output.
    ''' </summary>
    <IgnoreDataMember>
    <JsonIgnore()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Parent() As melredor.Customer.Dbgroups
        Get
            If Not _parentno.HasValue Then Return Nothing
            If _Parent Is Nothing Then
                If __AutoLoad Then
                    Me.loadParent()
                Else
                    Throw New Exception("Attempted to access Parent before calling loadParent [DBGROUPS]")
                End If
            End If
            Return _Parent
        End Get
    End Property

    Public Function isloadedParent() As Boolean
        If Me._Parent Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadParent()
        _Parent = Nothing
    End Sub

    ''' <summary>
    ''' Fills _Parent through the context. cached chooses LoadCached over Load, and reload forces a
    ''' fetch even if the cached parent already matches. With no context under __AutoLoad it returns
    ''' quietly, leaving Parent as Nothing even though a key is set.
    ''' </summary>
    Public Sub loadParent(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim myDDX As MelreDorContext = _ddx
        If myDDX Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadParent")
        End If

        If Not _parentno.HasValue Then
            _Parent = Nothing
            Exit Sub
        End If

        ' Example: cached parent key 4 with _parentno 6 fails the key test, so group 6 is fetched.
        If _Parent IsNot Nothing AndAlso Not reload AndAlso _Parent IsNot Nothing AndAlso _Parent.__primarykey = _parentno Then Exit Sub

        If cached = True Then
            _Parent = myDDX.LoadCached(Of melredor.Customer.Dbgroups)(_parentno)
        Else
            _Parent = myDDX.Load(Of melredor.Customer.Dbgroups)(_parentno)
        End If
    End Sub

    ''' <summary>
    ''' Assigns the parent by object and writes _parentno directly. This bypasses the zero rule,
    ''' PropertyModify and the foreign-exists check in the parentno setter. Example: nothing loaded,
    ''' stored key 9, ob with key 9. changed starts True, and the key match turns it False, so no
    ''' notice is raised. Passing Nothing clears the key.
    ''' </summary>
    Public Sub setParent(ByVal ob As melredor.Customer.Dbgroups)
        Dim changed As Boolean
        If Me.isloadedParent Then
            If Not Me.Parent Is ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        _Parent = ob
        If ob Is Nothing Then
            _parentno = Nothing
        Else
            If _parentno.HasValue AndAlso _parentno = ob.__primarykey Then
                changed = False
            Else
                _parentno = ob.__primarykey
                changed = True
            End If
        End If
        If changed Then Me.PropertyHasChanged("parentno")
    End Sub

    'sarscode
    Private _sarscode As String

    <DataMember>
    Public Overridable Property sarscode() As System.String
        Get
            Return _sarscode
        End Get
        Set(ByVal Value As System.String)
            Dim markAsChanged As Boolean = False
            'Character limit
            If Value IsNot Nothing AndAlso Value.Length > 15 Then
                ' Example: a 20-character code keeps its first 15. The forced flag means a notice
                ' fires even when those 15 match the stored code.
                Value = Value.Substring(0, 15)
                markAsChanged = True
            End If
            Value = MyBase.PropertyModify("sarscode", Value)
            If Value Is Nothing Then
                If (_sarscode IsNot Nothing) Then markAsChanged = True
            ElseIf Not Value.Equals(_sarscode) Then
                markAsChanged = True
            End If

            If markAsChanged = True Then
                _sarscode = Value

                MyBase.PropertyHasChanged("sarscode")
            End If
        End Set
    End Property

    'display_text
    Private _display_text As String

    <DataMember>
    Public Overridable Property display_text() As System.String
        Get
            Return _display_text
        End Get
        Set(ByVal Value As System.String)
            Dim markAsChanged As Boolean = False
            'Character limit
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                ' display_text is capped at 255 characters and uses the same change test as the
                ' other text columns.
                Value = Value.Substring(0, 255)
                markAsChanged = True
            End If
            Value = MyBase.PropertyModify("display_text", Value)
            If Value Is Nothing Then
                If (_display_text IsNot Nothing) Then markAsChanged = True
            ElseIf Not Value.Equals(_display_text) Then
                markAsChanged = True
            End If

            If markAsChanged = True Then
                _display_text = Value

                MyBase.PropertyHasChanged("display_text")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Type map passed to DDBase.SanitizeDictionary by _SanitizeDictionary when cleaning incoming
    ''' dictionaries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(5)
        fields("groupno") = GetType(System.Int32)
        fields("description") = GetType(System.String)
        fields("parentno") = GetType(Nullable(Of System.Int32))
        fields("Parent") = GetType(Nullable(Of System.Int32))
        fields("sarscode") = GetType(System.String)
        fields("display_text") = GetType(System.String)
        Return fields
    End Function
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDBase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, with no length limits, zero rule, foreign check or
    ''' change notices. A missing key leaves its field alone. DBNull clears the field, so groupno
    ''' becomes 0. With sanitize set, the input first passes through _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize = True Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim objVal As Object = Nothing
        If dict.TryGetValue("groupno", objVal) Then
            If objVal Is DBNull.Value Then
                _groupno = Nothing
            Else
                _groupno = CInt(objVal)
            End If
        End If
        If dict.TryGetValue("description", objVal) Then
            If objVal Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(objVal)
            End If
        End If
        If dict.TryGetValue("parentno", objVal) Then
            If objVal Is DBNull.Value Then
                _parentno = Nothing
            Else
                _parentno = DirectCast(objVal, Nullable(Of System.Int32))
            End If
            ' The cached parent survives only if its key equals the new parentno. Example: cached
            ' key 4 and loaded parentno 6 means the cache is dropped, so the next Parent access
            ' loads group 6. If parentno is now empty, Equals against the non-null key is False
            ' and the cache is dropped too.
            If _Parent IsNot Nothing AndAlso Not _parentno.Equals(_Parent.__primarykey) Then _Parent = Nothing
        End If
        If dict.TryGetValue("sarscode", objVal) Then
            If objVal Is DBNull.Value Then
                _sarscode = Nothing
            Else
                _sarscode = CStr(objVal)
            End If
        End If
        If dict.TryGetValue("display_text", objVal) Then
            If objVal Is DBNull.Value Then
                _display_text = Nothing
            Else
                _display_text = CStr(objVal)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys match those read by _FromDictionary, so the output can be fed back in. An empty
    ''' parentno boxes to Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ht As New Dictionary(Of String, Object)(5)
        ht("groupno") = _groupno
        ht("description") = _description
        ht("parentno") = _parentno
        ht("sarscode") = _sarscode
        ht("display_text") = _display_text
        Return ht
    End Function

    ''' <summary>
    ''' colidx maps column names to ordinals, and columns missing from the result set are skipped,
    ''' so a partial select keeps the other fields. Values go straight to the backing fields without
    ''' notices.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim fieldIDX As Integer = 0
        If colidx.TryGetValue("groupno", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _groupno = Nothing
            Else
                _groupno = reader.GetInt32(fieldIDX)
            End If
        End If
        If colidx.TryGetValue("description", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _description = Nothing
            Else
                _description = reader.GetString(fieldIDX)
            End If
        End If
        If colidx.TryGetValue("parentno", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _parentno = Nothing
            Else
                _parentno = reader.GetInt32(fieldIDX)
            End If
            ' Same check as in _FromDictionary, so re-reading a row whose parentno differs from
            ' the cached parent's key drops that parent object.
            If _Parent IsNot Nothing AndAlso Not _parentno.Equals(_Parent.__primarykey) Then _Parent = Nothing
        End If
        If colidx.TryGetValue("sarscode", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _sarscode = Nothing
            Else
                _sarscode = reader.GetString(fieldIDX)
            End If
        End If
        If colidx.TryGetValue("display_text", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _display_text = Nothing
            Else
                _display_text = reader.GetString(fieldIDX)
            End If
        End If
    End Sub

End Class
End Namespace
