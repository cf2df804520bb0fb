' Represents one row of the ASSETLOCATION table: a location id, a name of at most 40 characters,
' an optional branch number and a server number. Each property setter passes the new value through
' PropertyModify, stores it only if it differs from the current value, and then calls
' PropertyHasChanged. The bulk loaders _FromDictionary and _FromSQLReader write the backing fields
' directly, so they skip those hooks. The branchno field and the Branch object are kept in step:
' setting branchno clears the cached object, and setBranch sets both. Branch is fetched through
' the _ddx context either on demand when __AutoLoad is on, or by calling loadBranch first.
Imports System.ComponentModel

Namespace DD.Assets
<Serializable()> <System.Runtime.Serialization.DataContractAttribute()> _
Public Class Assetlocation
    Inherits DDbase

#Region "Database Properties"
    Private _locationid As Integer
    Private _assetlocation As String
    Private _branchno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached C_Branches record for _branchno, where Nothing means not loaded; it is reset whenever
    ''' the branchno setter accepts a new value.
    ''' </summary>
    Private _Branch As melredor.Common.C_Branches = Nothing
    Private _serverno As Integer

#End Region

#Region "Table/PK Properties"
    ' Table name
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "ASSETLOCATION"
        End Get
    End Property

    ' Get/Set Primary Key Value
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides Property __primarykey() As Object
        Get
            Return locationid
        End Get
        Set(ByVal Value As Object)
            ' Goes through the locationid setter, so the late-bound Object is converted to Integer
            ' at run time and PropertyModify and change notification both run.
            locationid = Value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "locationid"
        End Get
    End Property
#End Region

    Public ReadOnly Property locationid_NiceID() As String
        ' user-friendly primary key value
        Get
            Return locationid.ToString
        End Get
    End Property

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property locationid() As Integer
        Get
            Return _locationid
        End Get
        Set(ByVal Value As Integer)
            Dim __hasChanged As Boolean = False
            ' The comparison uses PropertyModify's result, so setting 5 when the stored value is
            ' already 5 raises no change notification.
            Value = PropertyModify("locationid", Value)
            If _locationid <> Value Then
                __hasChanged = True
            End If
            If __hasChanged Then
                _locationid = Value
                PropertyHasChanged("locationid")
            End If
        End Set
    End Property

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property assetlocation() As String
        Get
            Return _assetlocation
        End Get
        Set(ByVal Value As String)
            Dim __hasChanged As Boolean = False
            ' size change
            If Not Value Is Nothing AndAlso Value.Length > 40 Then
                ' A 45-character value keeps only its first 40 characters, and truncation alone
                ' forces a change notification even when the cut string equals the stored one.
                Value = Value.Substring(0, 40)
                __hasChanged = True
            End If

            ' property change
            Value = PropertyModify("assetlocation", Value)

            ' Nothing replacing a value counts as a change, but Nothing replacing Nothing does
            ' not; otherwise String.Equals compares ordinally and case-sensitively, so "Dock"
            ' replacing "dock" is a change.
            If Value Is Nothing Then
                If _assetlocation IsNot Nothing Then
                    __hasChanged = True
                End If
            ElseIf Not Value.Equals(_assetlocation) Then
                __hasChanged = True
            End If
            If __hasChanged Then
                _assetlocation = Value
                PropertyHasChanged("assetlocation")
            End If
        End Set
    End Property

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            ' Zero is read as no branch, so setting 0 stores Nothing and 0 is never kept as a
            ' branch number.
            If Not Value Is Nothing AndAlso Value = 0 Then Value = Nothing
            Dim __hasChanged As Boolean = False

            ' property change
            Value = PropertyModify("branchno", Value)

            If Value Is Nothing Then
                If _branchno IsNot Nothing Then
                    __hasChanged = True
                End If
            ElseIf Not Value.Equals(_branchno) Then
                __hasChanged = True
            End If
            If __hasChanged Then
                ' Object relationship variable enforcement
                If _ddx IsNot Nothing AndAlso Not Value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(Value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Assetlocation]", Value))
                End If

                ' Dropping the cached object makes the next Branch access fetch the record
                ' matching the new number.
                _Branch = Nothing
                _branchno = Value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ' Load Object
    <Browsable(True)> <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get
            If Not _branchno Is Nothing Then
                If _Branch Is Nothing Then
                    ' The record is fetched uncached; if no context is attached, loadBranch
                    ' returns quietly under __AutoLoad, so Branch can return Nothing even though
                    ' branchno is set.
                    If __AutoLoad Then
                        loadBranch(False)
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return _Branch
            Else
                Return Nothing
            End If
        End Get
    End Property

    ' User-Friendly ID
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If branchno Is Nothing Then
                Return Nothing
            Else
                Return branchno.ToString
            End If
        End Get
    End Property

    ' Check if Object is Loaded
    Public Function isloadedBranch() As Boolean
        ' Reports only whether an object is cached, not whether it matches the current branchno.
        If _Branch Is Nothing Then Return False Else Return True
    End Function

    ' Unload Object
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    ' Load Object
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' With __AutoLoad on, a missing context is not an error and _Branch is left as it was.
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadBranch")
        End If

        If _branchno Is Nothing Then
            _Branch = Nothing
        Else
            ' The record is fetched again when nothing is cached, when reload is requested, or
            ' when the cached key differs; for example, a cached branch 3 with _branchno 7 fetches
            ' branch 7.
            If ((_Branch Is Nothing OrElse (reload = True) OrElse _Branch IsNot Nothing AndAlso ((CType(_Branch, melredor.DD.Common.C_Branches)).__primarykey <> _branchno))) Then
                If cached Then
                    _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
                Else
                    _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
                End If
            End If
        End If
    End Sub

    ' Set Object
    Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)
        Dim changed As Boolean

        ' The starting point is whether the object reference differs from the loaded one, and
        ' having nothing loaded counts as a change.
        If isloadedBranch() Then
            If Branch IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        _Branch = ob
        ' This path skips PropertyModify and the existence check. Passing Nothing clears the
        ' number. An object whose key already equals _branchno raises no notification, even if it
        ' is a different instance. Any other object's key is copied through Convert.ToInt32.
        If ob Is Nothing Then
            _branchno = Nothing
        ElseIf (Not _branchno Is Nothing AndAlso _branchno = CType(ob, melredor.DD.Common.C_Branches).__primarykey) Then
            changed = False
        Else
            _branchno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Branches).__primarykey)
            changed = True
        End If

        If (changed) Then
            PropertyHasChanged("branchno")
        End If
    End Sub

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal Value As Integer)
            Dim __hasChanged As Boolean = False
            ' Follows the same modify, compare and notify pattern as locationid.
            Value = PropertyModify("serverno", Value)
            If _serverno <> Value Then
                __hasChanged = True
            End If
            If __hasChanged Then
                _serverno = Value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each field name to its type, for DDbase.SanitizeDictionary to use.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim output As New Dictionary(Of String, System.Type)(4)
        output("locationid") = GetType(Integer)
        output("assetlocation") = GetType(String)
        output("branchno") = GetType(Nullable(Of Integer))
        output("Branch") = GetType(Nullable(Of Integer))
        output("serverno") = GetType(Integer)
        Return output
    End Function

    ''' <summary>
    ''' This Shared member hides the base member, so callers that use this class name get this
    ''' class's field list.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Assign Dictionary Values
        If (sanitize) Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        ' Only keys that are present are assigned, and a missing key leaves its field unchanged.
        ' DBNull becomes 0 or Nothing. Values are written straight to the fields, so no
        ' PropertyModify, notification or existence check runs.
        If (dict.TryGetValue("locationid", o)) Then
            If o Is DBNull.Value Then
                _locationid = 0
            Else
                _locationid = CType(o, Integer)
            End If
        End If
        If (dict.TryGetValue("assetlocation", o)) Then
            If o Is DBNull.Value Then
                _assetlocation = Nothing
            Else
                _assetlocation = CType(o, String)
            End If
        End If
        If (dict.TryGetValue("branchno", o)) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                ' Expects a boxed Integer or a Nullable(Of Integer); any other type fails the
                ' cast.
                _branchno = CType(o, Nullable(Of Integer))
            End If
        End If
        If (dict.TryGetValue("serverno", o)) Then
            If o Is DBNull.Value Then
                _serverno = 0
            Else
                _serverno = CType(o, Integer)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Convert to Dictionary
        Dim dict As New Dictionary(Of String, Object)(4)
        ' Emits the four column values only, without the Branch object; branchno is Nothing when
        ' there is no branch.
        dict("locationid") = _locationid
        dict("assetlocation") = _assetlocation
        dict("branchno") = _branchno
        dict("serverno") = _serverno
        Return dict
    End Function

    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' Assign SQL Reader
        Dim idx As Integer = 0

        ' colidx maps column names to reader ordinals, so columns missing from the result set are
        ' skipped. GetInt32 requires an integer-typed column.
        If (colidx.TryGetValue("locationid", idx)) Then
            If reader.IsDBNull(idx) Then
                _locationid = 0
            Else
                _locationid = reader.GetInt32(idx)
            End If
        End If

        '_assetlocation
        If (colidx.TryGetValue("assetlocation", idx)) Then
            If reader.IsDBNull(idx) Then
                _assetlocation = Nothing
            Else
                _assetlocation = reader.GetString(idx)
            End If
        End If

        '_branchno
        If (colidx.TryGetValue("branchno", idx)) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("serverno", idx)) Then
            If reader.IsDBNull(idx) Then
                _serverno = 0
            Else
                _serverno = reader.GetInt32(idx)
            End If
        End If

    End Sub
End Class
End Namespace
