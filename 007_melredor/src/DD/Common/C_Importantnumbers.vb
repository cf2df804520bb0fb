' Maps one row of the C_IMPORTANTNUMBERS table onto a DDbase-derived object keyed by the integer
' i_no. The row carries a description, a file name, an edit timestamp, an onlymyself flag and two
' optional foreign keys to C_Branches and Employees rows. Setters pass each value through
' PropertyModify, compare it with the stored value and call PropertyHasChanged only on a real
' change; the foreign-key setters can also confirm that the referenced row exists through the _ddx
' context. Each foreign key pairs a number field with a lazily loaded object field, and the
' setters, load, unload and set methods keep the two in step. _FromDictionary and _FromSQLReader
' fill the backing fields directly, while _ToDictionary emits the matching column-keyed map.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Common
    ''' <summary>
    ''' Under DataContract, only members tagged DataMember take part in data-contract serialization,
    ''' so the table, key and navigation properties are left out.
    ''' </summary>
    <DataContract()> _
    <Serializable()> _
    Public Class C_Importantnumbers
        Inherits DDbase

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "C_IMPORTANTNUMBERS"
            End Get
        End Property

        ''' <summary>
        ''' The key is exposed as Object so the base type can handle any entity's key. The setter
        ''' runs through the i_no property, so it goes through PropertyModify and change
        ''' notification, and CInt throws when the value cannot be converted to Integer.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return i_no
            End Get
            Set(value As Object)
                i_no = CInt(value)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "i_no"
            End Get
        End Property

        <DataMember()> _
        Public Overridable Property i_no As Integer
            Get
                Return _i_no
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' The comparison uses whatever PropertyModify returns, so a substituted value
                ' decides whether the field changes.
                value = PropertyModify("i_no", value)
                If _i_no <> value Then changed = True
                If changed Then
                    _i_no = value
                    PropertyHasChanged("i_no")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The key is plain text with no extra formatting, so the number 12 gives "12".
        ''' </summary>
        Public ReadOnly Property i_no_NiceID As String
            Get
                Return i_no.ToString()
            End Get
        End Property

        Private _i_no As Integer


        Private _branchno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property branchno As Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(value As Nullable(Of Integer))
                ' A zero branch number is treated as no branch. Setting 0 while the field holds 5
                ' stores Nothing and reports a change; setting 0 while it already holds Nothing
                ' reports nothing.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("branchno", value)
                If Not value.HasValue Then
                    If _branchno.HasValue Then changed = True
                ElseIf Not value.Equals(_branchno) Then
                    changed = True
                End If
                If changed Then
                    ' The existence check runs only when a context is attached, the new value is
                    ' not Nothing, the context is not loading and __checkForeignExists is set. A
                    ' missing branch throws before any field changes, so the old number is kept.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso (Not _ddx._loading = True And __checkForeignExists) Then       'Dont check C_BRANCHES if we are loading the database.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException($"C_BRANCHES #{value} Does Not Exist In Database [C_Importantnumbers]")
                    End If
                    ' The cached branch object is cleared so that the next Branch access loads the
                    ' row for the new number, not the old one.
                    _Branch = Nothing
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        Private _Branch As Global.melredor.Common.C_Branches = Nothing
        <JsonIgnore()> _
        <IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
            Get
                ' With no branch number, the getter returns Nothing without touching the context.
                If (Not _branchno.HasValue) Then Return Nothing
                If (_Branch Is Nothing) Then
                    ' With auto-load on, loadBranch returns quietly when _ddx is Nothing, which
                    ' leaves _Branch empty, so this getter can still return Nothing for a set
                    ' number.
                    If (__AutoLoad) Then
                        loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If

                Return _Branch
            End Get
        End Property

        ''' <summary>
        ''' This reads the public branchno property, so it returns Nothing for an unset branch
        ''' rather than an empty string.
        ''' </summary>
        Public ReadOnly Property branchno_NiceID As String
            Get
                If (Not branchno.HasValue) Then Return Nothing
                Return branchno.Value.ToString()
            End Get
        End Property

        ''' <summary>
        ''' This reports only whether an object is cached; it does not check that the object's key
        ''' still matches branchno.
        ''' </summary>
        Public Function isloadedBranch() As Boolean
            If (_Branch Is Nothing) Then Return False
            Return True
        End Function

        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub

        Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim db = _ddx
            If (db Is Nothing) Then
                ' Without a context, auto-load mode gives up silently, while explicit loading
                ' throws.
                If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
            If (Not _branchno.HasValue) Then
                _Branch = Nothing
                Return
            End If
            If (_Branch IsNot Nothing) Then
                If (Not reload) Then
                    ' Unless reload is requested, the fetch is skipped when the cached branch's
                    ' key already equals the stored number.
                    If (TypeOf _Branch Is Global.melredor.Common.C_Branches) AndAlso (_Branch.__primarykey = _branchno) Then Return
                End If
            End If
            ' The cached flag only chooses between the context's LoadCached and Load; both results
            ' replace _Branch.
            If cached Then
                _Branch = db.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
            Else
                _Branch = db.Load(Of Global.melredor.Common.C_Branches)(_branchno)
            End If
        End Sub

        ''' <summary>
        ''' Assigns the object and derives branchno from its key, skipping the setter's existence
        ''' check and zero rule.
        ''' </summary>
        Public Sub setBranch(ob As Global.melredor.Common.C_Branches)
            Dim changed As Boolean
            If isloadedBranch() Then
                ' This early change flag is always overwritten below; whether a notification is
                ' raised depends only on the key comparison.
                If (Not Branch Is ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            _Branch = ob
            ' Passing Nothing clears both the object and the number and returns before
            ' PropertyHasChanged is called.
            If (ob Is Nothing) Then _branchno = Nothing : Return
            ' If the new object has the same key as the stored number, no notification is raised
            ' even when a different instance is swapped in.
            If (_branchno.HasValue) AndAlso (_branchno = ob.__primarykey) Then
                changed = False
            Else
                _branchno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If

            If changed Then PropertyHasChanged("branchno")
        End Sub

        Private _description As String
        <DataMember()> _
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Text longer than 255 characters is cut to its first 255, and the change flag is
                ' forced on. So a 300-character value whose first 255 characters equal the current
                ' text still triggers PropertyHasChanged.
                If (Not value Is Nothing) AndAlso (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("description", value)
                If value Is Nothing Then
                    If _description IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_description) Then
                    changed = True
                End If
                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _editdate As Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property editdate As Nullable(Of DateTime)
            Get
                Return _editdate
            End Get
            Set(value As Nullable(Of DateTime))
                Dim changed As Boolean = False
                value = PropertyModify("editdate", value)
                If Not value.HasValue Then
                    If _editdate.HasValue Then changed = True
                ElseIf Not value.Equals(_editdate) Then
                    changed = True
                End If
                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property

        Private _filename As String
        <DataMember()> _
        Public Overridable Property filename As String
            Get
                Return _filename
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Truncated to 255 characters exactly as description is, with the same forced
                ' change flag.
                If (Not value Is Nothing) AndAlso (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("filename", value)
                If value Is Nothing Then
                    If _filename IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_filename) Then
                    changed = True
                End If
                If changed Then
                    _filename = value
                    PropertyHasChanged("filename")
                End If
            End Set
        End Property

        Private _onlymyself As Boolean
        <DataMember()> _
        Public Overridable Property onlymyself As Boolean
            Get
                Return _onlymyself
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                value = PropertyModify("onlymyself", value)
                If _onlymyself <> value Then changed = True
                If changed Then
                    _onlymyself = value
                    PropertyHasChanged("onlymyself")
                End If
            End Set
        End Property

        Private _usereditno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property usereditno As Nullable(Of Integer)
            Get
                Return _usereditno
            End Get
            Set(value As Nullable(Of Integer))
                ' As with branchno, zero is stored as Nothing, meaning no editing employee.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("usereditno", value)
                If Not value.HasValue Then
                    If _usereditno.HasValue Then changed = True
                ElseIf Not value.Equals(_usereditno) Then
                    changed = True
                End If
                If changed Then
                    ' The same guarded existence check as branchno, here against the Employees
                    ' table.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso (Not _ddx._loading = True And __checkForeignExists) Then       'Dont check EMPLOYEES if we are loading the database.
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException($"EMPLOYEES #{value} Does Not Exist In Database [C_Importantnumbers]")
                    End If
                    _Useredit = Nothing
                    _usereditno = value
                    PropertyHasChanged("usereditno")
                End If
            End Set
        End Property

        Private _Useredit As Global.melredor.Employee.Employees = Nothing
        <System.ComponentModel.Browsable(True)> _
        <IgnoreDataMember()> _
        <JsonIgnore()> _
        Public Overridable ReadOnly Property Useredit As Global.melredor.Employee.Employees
            Get
                ' Follows the same lazy pattern as Branch: Nothing for an unset number, otherwise
                ' load on demand or throw when auto-load is off.
                If (Not _usereditno.HasValue) Then Return Nothing
                If (_Useredit Is Nothing) Then
                    If (__AutoLoad) Then
                        loadUseredit()
                    Else
                        Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                    End If
                End If

                Return _Useredit
            End Get
        End Property

        Public ReadOnly Property usereditno_NiceID As String
            Get
                If (Not usereditno.HasValue) Then Return Nothing
                Return usereditno.Value.ToString()
            End Get
        End Property

        Public Function isloadedUseredit() As Boolean
            If (_Useredit Is Nothing) Then Return False
            Return True
        End Function

        Public Sub unloadUseredit()
            _Useredit = Nothing
        End Sub

        Public Sub loadUseredit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim db = _ddx
            If (db Is Nothing) Then
                If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadUseredit")
            End If
            If (Not _usereditno.HasValue) Then
                _Useredit = Nothing
                Return
            End If
            If (_Useredit IsNot Nothing) Then
                If (Not reload) Then
                    ' Skips the fetch when the cached employee's key already matches, unless
                    ' reload is true.
                    If (TypeOf _Useredit Is Global.melredor.Employee.Employees) AndAlso (_Useredit.__primarykey = _usereditno) Then Return
                End If
            End If
            If cached Then
                _Useredit = db.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
            Else
                _Useredit = db.Load(Of Global.melredor.Employee.Employees)(_usereditno)
            End If
        End Sub

        Public Sub setUseredit(ob As Global.melredor.Employee.Employees)
            Dim changed As Boolean
            If isloadedUseredit() Then
                If (Not Useredit Is ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            _Useredit = ob
            ' Clearing with Nothing returns early without a change notification, as in setBranch.
            If (ob Is Nothing) Then _usereditno = Nothing : Return
            ' A notification is raised only when the employee's key differs from the stored
            ' number, which is then converted with Convert.ToInt32.
            If (_usereditno.HasValue) AndAlso (_usereditno = ob.__primarykey) Then
                changed = False
            Else
                _usereditno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If

            If changed Then PropertyHasChanged("usereditno")
        End Sub

        ''' <summary>
        ''' Lists the expected type for each accepted key, including the column name useredit and
        ''' the navigation names Branch and Useredit, and is handed to SanitizeDictionary together
        ''' with the caller's map.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(7)
            fields("i_no") = GetType(Integer)
            fields("branchno") = GetType(Nullable(Of Integer))
            fields("Branch") = GetType(Nullable(Of Integer))
            fields("description") = GetType(String)
            fields("editdate") = GetType(Nullable(Of DateTime))
            fields("filename") = GetType(String)
            fields("onlymyself") = GetType(Boolean)
            fields("useredit") = GetType(Nullable(Of Integer))
            fields("Useredit") = GetType(Nullable(Of Integer))
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Sanitizing is optional; without it, the raw map values must already have the types
            ' the casts below expect.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim tval As Object = Nothing

            ' Writes go straight to the backing fields, so PropertyModify, truncation, existence
            ' checks and change notifications are all skipped. Cached Branch and Useredit objects
            ' are also left as they are, and keys missing from the map leave their fields
            ' unchanged.
            If dict.TryGetValue("i_no", tval) Then If tval Is DBNull.Value Then _i_no = 0 Else _i_no = CInt(tval)

            ' DirectCast to Nullable(Of Integer) needs a boxed Integer (or Nothing); a boxed Long
            ' or a string throws InvalidCastException.
            If dict.TryGetValue("branchno", tval) Then If tval Is DBNull.Value Then _branchno = Nothing Else _branchno = DirectCast(tval, Nullable(Of Integer))
            If dict.TryGetValue("description", tval) Then If tval Is DBNull.Value Then _description = Nothing Else _description = CStr(tval)
            If dict.TryGetValue("editdate", tval) Then If tval Is DBNull.Value Then _editdate = Nothing Else _editdate = DirectCast(tval, Nullable(Of DateTime))
            If dict.TryGetValue("filename", tval) Then If tval Is DBNull.Value Then _filename = Nothing Else _filename = CStr(tval)
            ' DBNull sets the flag to Nothing, which for a Boolean field is False.
            If dict.TryGetValue("onlymyself", tval) Then If tval Is DBNull.Value Then _onlymyself = Nothing Else _onlymyself = CBool(tval)
            ' The map key is the column name useredit, but it fills _usereditno.
            If dict.TryGetValue("useredit", tval) Then If tval Is DBNull.Value Then _usereditno = Nothing Else _usereditno = DirectCast(tval, Nullable(Of Integer))
        End Sub

        ''' <summary>
        ''' Values come from the backing fields, with DBNull never used: an unset nullable is stored
        ''' as Nothing, and the employee number goes under useredit to match _FromDictionary.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(7)
            d("i_no") = _i_no
            d("branchno") = _branchno
            d("description") = _description
            d("editdate") = _editdate
            d("filename") = _filename
            d("onlymyself") = _onlymyself
            d("useredit") = _usereditno
            Return d
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals. A column missing from it leaves its field
        ''' untouched, and a SQL NULL sets the field to 0, Nothing or False according to its type.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim ordinal As Integer = 0

            ' GetInt32, GetString, GetDateTime and GetBoolean expect the column's provider type to
            ' match and throw on an incompatible type rather than converting.
            If colidx.TryGetValue("i_no", ordinal) Then If reader.IsDBNull(ordinal) Then _i_no = 0 Else _i_no = reader.GetInt32(ordinal)
            If colidx.TryGetValue("branchno", ordinal) Then If reader.IsDBNull(ordinal) Then _branchno = Nothing Else _branchno = reader.GetInt32(ordinal)
            If colidx.TryGetValue("description", ordinal) Then If reader.IsDBNull(ordinal) Then _description = Nothing Else _description = reader.GetString(ordinal)
            If colidx.TryGetValue("editdate", ordinal) Then If reader.IsDBNull(ordinal) Then _editdate = Nothing Else _editdate = reader.GetDateTime(ordinal)
            If colidx.TryGetValue("filename", ordinal) Then If reader.IsDBNull(ordinal) Then _filename = Nothing Else _filename = reader.GetString(ordinal)
            If colidx.TryGetValue("onlymyself", ordinal) Then If reader.IsDBNull(ordinal) Then _onlymyself = Nothing Else _onlymyself = reader.GetBoolean(ordinal)
            ' The employee number is read from the useredit column, as in the dictionary methods.
            If colidx.TryGetValue("useredit", ordinal) Then If reader.IsDBNull(ordinal) Then _usereditno = Nothing Else _usereditno = reader.GetInt32(ordinal)
        End Sub
    End Class

End Namespace
