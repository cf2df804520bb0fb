' Represents one row of the INV_RULE table as a serializable entity keyed by ruleno. It holds a
' rule's name, minimum total, invoice type, priority, web order, requirement operator, optional
' branch and a match-only-once flag. Each setter cuts strings to column width or clamps the
' decimal, passes the value through PropertyModify, and calls PropertyHasChanged only when the
' stored value ends up different. The branchno key can be checked against the database through the
' _ddx context, and it is paired with a lazily loaded Branch object that loadBranch, setBranch and
' unloadBranch keep consistent. The dictionary and reader methods write the backing fields
' directly, so they raise no notifications and skip the setter checks.
Imports System.Runtime.Serialization

Namespace DD.Invoice
<Serializable()>
<DataContract()>
Public Class Inv_Rule
    Inherits DDbase

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_RULE"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            ' The key is read and written through the public ruleno property, so setting it goes
            ' through PropertyModify and change notification; the Object value is converted to
            ' Integer on assignment.
            Return ruleno
        End Get

        Set(ByVal value As Object)
            ruleno = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "ruleno"
        End Get
    End Property

    Public ReadOnly Property ruleno_NiceID() As String
        Get
            Return ruleno.ToString
        End Get
    End Property

    '**** RULENO [pk]
    ' [DataMember()> Public ruleno [integer]
    Private _ruleno As Integer
    <DataMember()>
    Public Overridable Property ruleno() As Integer
        Get
            Return _ruleno
        End Get

        Set(ByVal value As Integer)
            Dim bNotify As Boolean = False
            ' PropertyModify may replace the incoming value, and the change test uses what it
            ' returns, so a replacement equal to the current value raises no notification.
            value = PropertyModify("ruleno", value)
            If (_ruleno <> value) Then
                bNotify = True
            End If
            If (bNotify) Then
                _ruleno = value
                PropertyHasChanged("ruleno")

            End If
        End Set
    End Property

    '**** NAME 
    ' [DataMember()> Public name [string] SIZE:255
    Private _name As String
    <DataMember()>
    Public Overridable Property name() As String
        Get
            Return _name
        End Get

        Set(ByVal value As String)
            Dim bNotify As Boolean = False
            ' Text longer than 255 characters keeps only its first 255, and the write is forced to
            ' notify; a 300-character string whose first 255 characters equal the stored name
            ' still fires PropertyHasChanged.
            If (Not value Is Nothing AndAlso value.Length > 255) Then
                value = value.Substring(0, 255)
                bNotify = True
            End If
            value = PropertyModify("name", value)
            ' Nothing is tested separately because Equals cannot be called on it: Nothing
            ' replacing a value notifies, while Nothing over Nothing does not.
            If (value Is Nothing) Then
                If (Not _name Is Nothing) Then
                    bNotify = True
                End If
            Else
                ' String.Equals compares ordinally and is case-sensitive, so changing "abc" to
                ' "ABC" counts as a change.
                If (Not value.Equals(_name)) Then
                    bNotify = True
                End If
            End If
            If (bNotify) Then
                _name = value
                PropertyHasChanged("name")

            End If
        End Set
    End Property

    '**** MINIMUM_TOTAL 
    ' [DataMember()> Public minimum_total [decimal] SIZE:12 SCALE:2
    Private _minimum_total As Decimal
    <DataMember()>
    Public Overridable Property minimum_total() As Decimal
        Get
            Return _minimum_total
        End Get

        Set(ByVal value As Decimal)
            Dim bNotify As Boolean = False
            ' A value above the 12,2 bound becomes the bound, but only when there is no context or
            ' the context is not loading; during a load the raw value is kept.
            If (value > Main.MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading)) Then

                value = Main.MaxValuePrecisionScale(12, 2)
            End If
            ' The lower bound follows the same rule, so out-of-range values set by callers are
            ' pinned to the nearest limit and never rejected.
            If (value < Main.MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading)) Then

                value = Main.MinValuePrecisionScale(12, 2)
            End If
            value = PropertyModify("minimum_total", value)
            If (_minimum_total <> value) Then
                bNotify = True
            End If
            If (bNotify) Then
                _minimum_total = value
                PropertyHasChanged("minimum_total")

            End If
        End Set
    End Property

    '**** INVOICETYPE 
    ' [DataMember()> Public invoicetype [string] SIZE:255
    Private _invoicetype As String
    <DataMember()>
    Public Overridable Property invoicetype() As String
        Get
            Return _invoicetype
        End Get

        Set(ByVal value As String)
            Dim bNotify As Boolean = False
            ' Follows the same 255-character cut and forced notification as name.
            If (Not value Is Nothing AndAlso value.Length > 255) Then
                value = value.Substring(0, 255)
                bNotify = True
            End If
            value = PropertyModify("invoicetype", value)
            If (value Is Nothing) Then
                If (Not _invoicetype Is Nothing) Then
                    bNotify = True
                End If
            Else
                If (Not value.Equals(_invoicetype)) Then
                    bNotify = True
                End If
            End If
            If (bNotify) Then
                _invoicetype = value
                PropertyHasChanged("invoicetype")

            End If
        End Set
    End Property

    '**** PRIORITY 
    ' [DataMember()> Public priority [integer]
    Private _priority As Integer
    <DataMember()>
    Public Overridable Property priority() As Integer
        Get
            Return _priority
        End Get

        Set(ByVal value As Integer)
            Dim bNotify As Boolean = False
            value = PropertyModify("priority", value)
            If (_priority <> value) Then
                bNotify = True
            End If
            If (bNotify) Then
                _priority = value
                PropertyHasChanged("priority")

            End If
        End Set
    End Property

    '**** WEBORDER 
    ' [DataMember()> Public weborder [string] SIZE:20
    Private _weborder As String
    <DataMember()>
    Public Overridable Property weborder() As String
        Get
            Return _weborder
        End Get

        Set(ByVal value As String)
            Dim bNotify As Boolean = False
            ' Only 20 characters are kept here; a 25-character value stores its first 20 and
            ' always notifies.
            If (Not value Is Nothing AndAlso value.Length > 20) Then
                value = value.Substring(0, 20)
                bNotify = True
            End If
            value = PropertyModify("weborder", value)
            If (value Is Nothing) Then
                If (Not _weborder Is Nothing) Then
                    bNotify = True
                End If
            Else
                If (Not value.Equals(_weborder)) Then
                    bNotify = True
                End If
            End If
            If (bNotify) Then
                _weborder = value
                PropertyHasChanged("weborder")

            End If
        End Set
    End Property

    '**** REQUIREMENT_OPERATOR 
    ' [DataMember()> Public requirement_operator [string] SIZE:20
    Private _requirement_operator As String
    <DataMember()>
    Public Overridable Property requirement_operator() As String
        Get
            Return _requirement_operator
        End Get

        Set(ByVal value As String)
            Dim bNotify As Boolean = False
            ' Uses the same 20-character limit as weborder, and the same null and ordinal-equality
            ' rules.
            If (Not value Is Nothing AndAlso value.Length > 20) Then
                value = value.Substring(0, 20)
                bNotify = True
            End If
            value = PropertyModify("requirement_operator", value)
            If (value Is Nothing) Then
                If (Not _requirement_operator Is Nothing) Then
                    bNotify = True
                End If
            Else
                If (Not value.Equals(_requirement_operator)) Then
                    bNotify = True
                End If
            End If
            If (bNotify) Then
                _requirement_operator = value
                PropertyHasChanged("requirement_operator")

            End If
        End Set
    End Property

    '**** BRANCHNO [fk]
    ' [DataMember()> Public branchno [integer]
    Private _branchno As System.Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property branchno() As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get

        Set(ByVal value As System.Nullable(Of Integer))
            ' A branch of 0 is stored as no branch. When value is Nothing, the comparison yields
            ' Nothing, which If treats as False, so Nothing passes through unchanged.
            If (value = 0) Then value = Nothing
            Dim bNotify As Boolean = False
            value = PropertyModify("branchno", value)
            If (value Is Nothing) Then
                If (Not _branchno Is Nothing) Then
                    bNotify = True
                End If
            Else
                ' Nullable Equals compares the underlying integers, so setting the same branch
                ' number twice does not notify.
                If (Not value.Equals(_branchno)) Then
                    bNotify = True
                End If
            End If
            If (bNotify) Then

                ' The existence lookup runs only when a context is attached, a branch is given,
                ' the context is not loading and __checkForeignExists is set. The exception is
                ' thrown before any field is touched, so a failed set leaves the previous branchno
                ' in place.
                If (Not _ddx Is Nothing _
                    AndAlso (value IsNot Nothing) _
                    AndAlso ((Not _ddx._loading) And __checkForeignExists) _
                    AndAlso (Not _ddx.Exists(Of melredor.Common.C_Branches)(value))) Then

                    Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Rule]", value))

                End If

                ' The cached branch belongs to the old key, so it is dropped here; the next Branch
                ' read loads the object for the new key.
                If bNotify AndAlso _Branch IsNot Nothing Then _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    '**** NAV C_BRANCHES BRANCHNO
    <NonSerialized()>
    Private _Branch As melredor.Common.C_Branches = Nothing
    <IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnoreAttribute()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get
            ' With no key, this returns Nothing without touching the context. With a key but
            ' nothing cached, it loads under __AutoLoad or else throws. An auto-load without a
            ' context still returns Nothing.
            If Not _branchno.HasValue Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property

    Public ReadOnly Property branchno_NiceID() As String
        Get
            ' Gives Nothing when there is no branch, otherwise the branch number as text.
            If branchno Is Nothing Then Return Nothing
            Return (branchno).ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches the current branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If (_Branch Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Clearing the cache means the next Branch read either reloads or throws, depending on
    ''' __AutoLoad.
    ''' </summary>
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx_ As MelreDorContext = _ddx
        ' Without a context, an auto-loading entity quietly stays unloaded, while an explicit call
        ' throws.
        If (_ddx_ Is Nothing) Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If

        ' A missing key also clears any cached object, so Branch cannot outlive a cleared
        ' branchno.
        If Not _branchno.HasValue Then
            _Branch = Nothing
            Exit Sub
        End If

        ' An object already cached is kept unless reload is asked for or its primary key no longer
        ' equals branchno. For example, a cached branch 3 against branchno 7 forces a fresh load.
        If (Not _Branch Is Nothing) Then
            If (Not reload) Then
                If (Not _Branch Is Nothing AndAlso _Branch.__primarykey <> _branchno) Then
                    reload = True
                Else
                    Exit Sub
                End If
            End If
        End If

        ' The cached flag chooses between LoadCached and Load; both are keyed by the current
        ' branchno.
        If cached Then
            _Branch = _ddx_.LoadCached(Of melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = _ddx_.Load(Of melredor.Common.C_Branches)(_branchno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and its key together, bypassing PropertyModify and the existence check, and
    ''' notifies "branchno" only when the key changes. Passing a different object with the same key
    ''' as the current one stores the object silently. Passing Nothing clears the key and always
    ''' notifies.
    ''' </summary>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
        Dim bNotify As Boolean
        If isloadedBranch() Then
            bNotify = Branch IsNot ob
        Else
            bNotify = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
                bNotify = False
            Else
                ' The object's primary key is converted with Convert.ToInt32 to match the integer
                ' column.
                _branchno = Convert.ToInt32(ob.__primarykey)
                bNotify = True
            End If

        End If
        If bNotify Then PropertyHasChanged("branchno")
    End Sub

    '**** MATCH_ONLY_ONCE 
    ' [DataMember()> Public match_only_once [boolean]
    Private _match_only_once As Boolean
    <DataMember()>
    Public Overridable Property match_only_once() As Boolean
        Get
            Return _match_only_once
        End Get

        Set(ByVal value As Boolean)
            Dim bNotify As Boolean = False
            ' Follows the same pattern as the integer setters: PropertyModify first, then notify
            ' only when the value changes.
            value = PropertyModify("match_only_once", value)
            If (_match_only_once <> value) Then
                bNotify = True
            End If
            If (bNotify) Then
                _match_only_once = value
                PropertyHasChanged("match_only_once")

            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each field name to its type for SanitizeDictionary. "Branch" is listed with the key's
    ''' nullable integer type, but _FromDictionary does not read that entry.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim _fieldtypes As New Dictionary(Of String, System.Type)(9)
        _fieldtypes("ruleno") = GetType(Integer)
        _fieldtypes("name") = GetType(String)
        _fieldtypes("minimum_total") = GetType(Decimal)
        _fieldtypes("invoicetype") = GetType(String)
        _fieldtypes("priority") = GetType(Integer)
        _fieldtypes("weborder") = GetType(String)
        _fieldtypes("requirement_operator") = GetType(String)
        _fieldtypes("branchno") = GetType(System.Nullable(Of Integer))
        _fieldtypes("Branch") = GetType(System.Nullable(Of Integer))
        _fieldtypes("match_only_once") = GetType(Boolean)
        Return _fieldtypes
    End Function

    ''' <summary>
    ''' Passes this type's name-to-type map along with the caller's dictionary to the shared
    ''' SanitizeDictionary.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Only keys present in the dictionary are applied, so absent keys leave fields as they are. A
    ''' DBNull value resets a field to its type default, which is 0, False or Nothing. Writing the
    ''' backing fields skips trimming, clamping, the foreign-key check and notifications, and it
    ''' does not drop a cached Branch when branchno changes.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If

        Dim _tempObj As Object = Nothing

        ' TryGetValue overwrites _tempObj on each call, so one temporary serves every field.
        If dict.TryGetValue("ruleno", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _ruleno = Nothing
            Else
                _ruleno = CType(_tempObj, System.Int32)
            End If
        End If


        If dict.TryGetValue("name", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(_tempObj, System.String)
            End If
        End If


        If dict.TryGetValue("minimum_total", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _minimum_total = Nothing
            Else
                _minimum_total = CType(_tempObj, System.Decimal)
            End If
        End If


        If dict.TryGetValue("invoicetype", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _invoicetype = Nothing
            Else
                _invoicetype = CType(_tempObj, System.String)
            End If
        End If


        If dict.TryGetValue("priority", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _priority = Nothing
            Else
                _priority = CType(_tempObj, System.Int32)
            End If
        End If


        If dict.TryGetValue("weborder", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _weborder = Nothing
            Else
                _weborder = CType(_tempObj, System.String)
            End If
        End If


        If dict.TryGetValue("requirement_operator", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _requirement_operator = Nothing
            Else
                _requirement_operator = CType(_tempObj, System.String)
            End If
        End If


        If dict.TryGetValue("branchno", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _branchno = Nothing
            Else
                ' The value is cast to a nullable integer, so a boxed integer becomes a branch
                ' number, and 0 is kept rather than turned into Nothing as the setter would.
                _branchno = CType(_tempObj, System.Nullable(Of Integer))
            End If
        End If


        If dict.TryGetValue("match_only_once", _tempObj) Then
            If _tempObj Is DBNull.Value Then
                _match_only_once = Nothing
            Else
                _match_only_once = CType(_tempObj, System.Boolean)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a snapshot of the nine backing fields. A missing branchno is boxed as Nothing, not
    ''' DBNull, and the Branch object is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(9)

        dict("ruleno") = _ruleno
        dict("name") = _name
        dict("minimum_total") = _minimum_total
        dict("invoicetype") = _invoicetype
        dict("priority") = _priority
        dict("weborder") = _weborder
        dict("requirement_operator") = _requirement_operator
        dict("branchno") = _branchno
        dict("match_only_once") = _match_only_once

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns missing from it are skipped. SQL
    ''' NULL resets a field to its type default. The typed getters expect each column's type to
    ''' match the field.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))

        ' Assigning Nothing to an Integer gives 0; TryGetValue replaces it before use.
        Dim fld_idx As Integer = Nothing

        If colidx.TryGetValue("ruleno", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _ruleno = Nothing
            Else
                _ruleno = reader.GetInt32(fld_idx)

            End If
        End If


        If colidx.TryGetValue("name", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _name = Nothing
            Else
                ' Strings from the reader are stored at their full length; the 255- and
                ' 20-character cuts apply only in the setters.
                _name = reader.GetString(fld_idx)

            End If
        End If


        If colidx.TryGetValue("minimum_total", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _minimum_total = Nothing
            Else
                ' Only the upper bound is enforced on read. A stored value below the lower bound
                ' is kept as it is, unlike the setter, which pins both ends.
                _minimum_total = System.Math.Min(reader.GetDecimal(fld_idx), Main.MaxValuePrecisionScale(12, 2))

            End If
        End If


        If colidx.TryGetValue("invoicetype", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _invoicetype = Nothing
            Else
                _invoicetype = reader.GetString(fld_idx)

            End If
        End If


        If colidx.TryGetValue("priority", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _priority = Nothing
            Else
                _priority = reader.GetInt32(fld_idx)

            End If
        End If


        If colidx.TryGetValue("weborder", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _weborder = Nothing
            Else
                _weborder = reader.GetString(fld_idx)

            End If
        End If


        If colidx.TryGetValue("requirement_operator", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _requirement_operator = Nothing
            Else
                _requirement_operator = reader.GetString(fld_idx)

            End If
        End If


        If colidx.TryGetValue("branchno", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _branchno = Nothing
            Else
                ' A zero branch read from the database stays 0 here; only the setter turns 0 into
                ' Nothing.
                _branchno = reader.GetInt32(fld_idx)

            End If
        End If


        If colidx.TryGetValue("match_only_once", fld_idx) Then
            If reader.IsDBNull(fld_idx) Then
                _match_only_once = Nothing
            Else
                ' As with every field in this method, no PropertyHasChanged is raised, so a
                ' freshly read entity starts with no pending change notifications.
                _match_only_once = reader.GetBoolean(fld_idx)

            End If
        End If

    End Sub

End Class
End Namespace
