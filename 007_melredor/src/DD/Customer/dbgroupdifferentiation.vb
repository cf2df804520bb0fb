' Maps one row of the DBGROUPDIFFERENTIATION table to an object that tracks its own changes and
' can point to a parent row in the same table. Each property setter passes the new value through
' the base class's PropertyModify, compares the result with the stored field and calls
' PropertyHasChanged only when the value really changes. The parentno key and the cached Parent
' object are kept in step. Changing the key drops the cached object, and loadParent or setParent
' fill it again through the data context held in _ddx. Rows come in through _FromSQLReader or
' _FromDictionary, which write the backing fields directly without going through the setters, and
' go out through _ToDictionary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer
<Serializable()>
<DataContractAttribute()>
Public Class Dbgroupdifferentiation
    Inherits DDBase

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBGROUPDIFFERENTIATION"
        End Get
    End Property

    ''' <summary>
    ''' Generic key accessor. Reading returns groupdifno boxed as Object. Writing converts with
    ''' CInt, so a Long or a numeric string such as "12" becomes 12. The write then goes through the
    ''' groupdifno setter, so assigning the key is tracked like any other property edit.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As System.Object
        Get
            Return groupdifno
        End Get
        Set(ByVal value As System.Object)
            groupdifno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Must name the same column that __primarykey reads and that the dictionary and reader methods
    ''' use as the key.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "groupdifno"
        End Get
    End Property

    Public ReadOnly Property groupdifno_NiceID() As String
        Get
            Return groupdifno.ToString
        End Get
    End Property

    'groupdifno
    Private _groupdifno As Integer

    <DataMember>
    Public Overridable Property groupdifno() As System.Int32
        Get
            Return _groupdifno
        End Get
        Set(ByVal Value As System.Int32)
            Dim markAsChanged As Boolean = False
            ' The value returned by PropertyModify, not the one passed in, is what gets compared,
            ' stored and reported.
            Value = MyBase.PropertyModify("groupdifno", Value)
            If _groupdifno <> Value Then markAsChanged = True

            If markAsChanged = True Then
                _groupdifno = Value

                MyBase.PropertyHasChanged("groupdifno")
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
                ' Example: a 150-character string keeps its first 100 characters. The flag is
                ' forced on here, so a change is reported even when the cut text equals the stored
                ' one.
                Value = Value.Substring(0, 100)
                markAsChanged = True
            End If
            Value = MyBase.PropertyModify("description", Value)
            ' Nothing counts as a change only if a description was stored before. Otherwise the
            ' ordinal, case-sensitive String.Equals decides, so "abc" to "ABC" is a change.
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
            ' A zero key is treated as no parent. Setting 0 while 5 is stored becomes Nothing,
            ' counts as a change and clears the cached Parent. When Value is already Nothing, the
            ' comparison Value = 0 yields Nothing, which If treats as False.
            If Value = 0 Then Value = Nothing
            Dim markAsChanged As Boolean = False
            Value = MyBase.PropertyModify("parentno", Value)
            If Not Value.HasValue Then
                If _parentno.HasValue Then
                    markAsChanged = True
                End If
            ElseIf Not Value.Equals(_parentno) Then
                ' Nullable Equals compares the held values, so setting 7 over a stored 7 leaves
                ' the field and the cached parent untouched and raises no notice.
                markAsChanged = True
            End If

            If markAsChanged = True Then
                'AutoCheck for foreign records
                If _ddx IsNot Nothing AndAlso Value.HasValue Then
                    ' Runs only outside a context load and only when __checkForeignExists is on.
                    ' It throws before _Parent or _parentno is touched, so a rejected key leaves
                    ' the old parent in place.
                    If (Not _ddx._loading) And Me.__checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Customer.Dbgroupdifferentiation)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("DBGROUPDIFFERENTIATION #{0} Does Not Exist In Database [Dbgroupdifferentiation]", Value))
                    End If
                End If

                ' Dropping the cached object keeps Parent from returning a row that no longer
                ' matches the new key. The next access reloads it.
                _Parent = Nothing

                _parentno = Value

                MyBase.PropertyHasChanged("parentno")
            End If
        End Set
    End Property

    Public ReadOnly Property parentno_NiceID() As String
        Get
            If Not parentno.HasValue Then Return Nothing
            Return parentno.ToString
        End Get
    End Property

    'Parent
    Private _Parent As melredor.Customer.Dbgroupdifferentiation = Nothing

    ''' <summary>
    ''' Lazy accessor for the parent row. With no key it returns Nothing. With a key but nothing
    ''' cached, it calls loadParent when __AutoLoad is set and otherwise throws, so callers without
    ''' auto-load must call loadParent first. It is left out of JSON and data-contract output, so
    ''' only parentno travels.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    <Browsable(True)>
    Public Overridable ReadOnly Property Parent() As melredor.Customer.Dbgroupdifferentiation
        Get
            If Not _parentno.HasValue Then Return Nothing
            If _Parent Is Nothing Then
                If __AutoLoad Then
                    Me.loadParent()
                Else
                    Throw New Exception("Attempted to access Parent before calling loadParent [DBGROUPDIFFERENTIATION]")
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
    ''' Fills _Parent from the data context. reload forces a fresh fetch even when the cached
    ''' object's key already matches, and cached picks LoadCached over Load. With no context under
    ''' __AutoLoad it returns silently, leaving Parent to return Nothing even though a key is set.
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

        If _Parent IsNot Nothing AndAlso Not reload AndAlso _Parent IsNot Nothing AndAlso _Parent.__primarykey = _parentno Then Exit Sub

        If cached = True Then
            _Parent = myDDX.LoadCached(Of melredor.Customer.Dbgroupdifferentiation)(_parentno)
        Else
            _Parent = myDDX.Load(Of melredor.Customer.Dbgroupdifferentiation)(_parentno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the parent by object rather than by key and writes _parentno directly. This skips the
    ''' zero rule, PropertyModify and the foreign-exists check found in the parentno setter.
    ''' Example: nothing loaded, stored key 9, ob with key 9. changed starts True, then the key
    ''' match sets it False, and no notice is raised.
    ''' </summary>
    Public Sub setParent(ByVal ob As melredor.Customer.Dbgroupdifferentiation)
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


    ''' <summary>
    ''' Name-to-type map that _SanitizeDictionary hands to DDBase.SanitizeDictionary when checking
    ''' incoming dictionaries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(3)
        fields("groupdifno") = GetType(System.Int32)
        fields("description") = GetType(System.String)
        fields("parentno") = GetType(Nullable(Of System.Int32))
        fields("Parent") = GetType(Nullable(Of System.Int32))
        Return fields
    End Function
    ''' <summary>
    ''' Shadows hides the shared base member of the same name, so calls through this type use this
    ''' entity's field map.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDBase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies values straight into the backing fields, with no truncation, no zero-to-Nothing rule
    ''' and no change notices. A missing key leaves its field as it is. DBNull clears the field,
    ''' which for groupdifno means 0. When sanitize is set, the dictionary first goes through
    ''' _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize = True Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim objVal As Object = Nothing
        If dict.TryGetValue("groupdifno", objVal) Then
            If objVal Is DBNull.Value Then
                _groupdifno = Nothing
            Else
                _groupdifno = CInt(objVal)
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
        End If
    End Sub

    ''' <summary>
    ''' Uses the same column-name keys that _FromDictionary reads, so the two round-trip. An empty
    ''' parentno boxes to Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ht As New Dictionary(Of String, Object)(3)
        ht("groupdifno") = _groupdifno
        ht("description") = _description
        ht("parentno") = _parentno
        Return ht
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column not in the result set is skipped, so a
    ''' partial select leaves the other fields unchanged. Like _FromDictionary, this bypasses the
    ''' setters.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim fieldIDX As Integer = 0
        If colidx.TryGetValue("groupdifno", fieldIDX) Then
            If reader.IsDBNull(fieldIDX) Then
                _groupdifno = Nothing
            Else
                _groupdifno = reader.GetInt32(fieldIDX)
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
        End If
    End Sub

End Class
End Namespace
