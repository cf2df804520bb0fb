' Holds one ASSETMAINTENANCE row as a change-tracked entity built on DDbase. Each property setter
' passes the incoming value through PropertyModify, compares the result with its backing field,
' and calls PropertyHasChanged only when they differ; string setters truncate and decimal setters
' clamp to column limits first. The branchno foreign key is paired with a lazily loaded Branch
' object that loadBranch fetches through the _ddx context and setBranch keeps in step with the
' key. _FromDictionary, _FromSQLReader and _ToDictionary read or write the backing fields
' directly, so they skip setter truncation, range clamping, foreign-key checks and change
' notification.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.ServicesModels.Request
Imports melredor.DD.Common

Namespace DD.Assets
	''' <summary>
	''' DataContract serialization includes only members marked DataMember, so the metadata
	''' properties and the loaded Branch object are left out of it.
	''' </summary>
	<Serializable> _
	<DataContract> _
	Public Class Assetmaintenance
		Inherits DDbase

        ''' <summary>
        ''' Backing field for the primary key; __primarykey reads and writes through the
        ''' assetmaintid property rather than this field directly.
        ''' </summary>
        Private _assetmaintid As Integer
        ''' <summary>
        ''' Null means no branch; the setter turns 0 into null, so a stored branch number is never 0
        ''' when set through the property.
        ''' </summary>
        Private _branchno As Nullable(Of Integer)
        ''' <summary>
        ''' Cached related branch row, filled by loadBranch or setBranch; the branchno setter clears
        ''' it so a stale object is not returned after the key changes.
        ''' </summary>
        Private _Branch As melredor.Common.C_Branches = Nothing
        Private _datecommited As Nullable(Of Date)
        Private _datemaint As Nullable(Of Date)
        Private _datenextservice As Nullable(Of Date)
        Private _datetimecommited As Nullable(Of Date)
        Private _editdate As Nullable(Of Date)
        ''' <summary>
        ''' Non-nullable decimals; a DBNull from either load path becomes 0 rather than null.
        ''' </summary>
        Private _maintcost As Decimal
        Private _maintdesc As String
        Private _maintperformedby As String
        Private _milessincelastsrvc As Decimal
        Private _nextservicereading As Decimal
        Private _serverno As Integer
        Private _servicerecordid As String
        Private _useredit As Nullable(Of Date)

        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "ASSETMAINTENANCE"
            End Get
        End Property

        ''' <summary>
        ''' The setter goes through CInt and then the assetmaintid property, so it raises change
        ''' notification; a value that cannot convert to Integer makes CInt throw.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides Property __primarykey As Object
            Get
                Return assetmaintid
            End Get
            Set(value As Object)
                assetmaintid = CInt(value)
            End Set
        End Property

        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "assetmaintid"
            End Get
        End Property

        ''' <summary>
        ''' Gives the key as text, e.g. 42 returns "42"; it never returns Nothing because the key is
        ''' a non-nullable Integer.
        ''' </summary>
        Public ReadOnly Property assetmaintid_NiceID As String
            Get
                Return assetmaintid.ToString()
            End Get
        End Property

        <DataMember> _
        Public Overridable Property assetmaintid As Integer
            Get
                Return _assetmaintid
            End Get
            Set(value As Integer)
                ' Every setter in this class follows this shape: PropertyModify may substitute a
                ' value, and its result, not the caller's value, is compared and stored.
                Dim changed As Boolean = False
                value = PropertyModify("assetmaintid", value)
                If _assetmaintid <> value Then changed = True
                If changed Then
                    _assetmaintid = value
                    PropertyHasChanged("assetmaintid")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property branchno As Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(value As Nullable(Of Integer))
                ' A value of 0 is stored as no branch. For example, if _branchno is 5 and 0 is
                ' assigned, value becomes Nothing, the change test sees the old value and clears
                ' the field. A null value makes this comparison Nothing, which the If treats as
                ' False.
                If value = 0 Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("branchno", value)
                ' A null incoming value counts as a change only when the field currently holds a
                ' number; otherwise Equals compares the two nullable values.
                If Not value.HasValue Then
                    If _branchno.HasValue Then changed = True
                ElseIf Not value.Equals(_branchno) Then
                    changed = True
                End If
                If changed Then
                    ' The existence check runs only with a context, a non-null value, outside
                    ' loading and with __checkForeignExists set. The exception is thrown before
                    ' any field is touched, so the entity keeps its previous branch.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Assetmaintenance]", value))
                    End If
                    ' Dropping the cached object forces the next Branch access or loadBranch to
                    ' fetch the row matching the new number.
                    _Branch = Nothing
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        <JsonIgnore> _
        <Browsable(True)> _
        <IgnoreDataMember> _
        Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
            Get
                ' With no branch number there is nothing to load, so Nothing is returned without
                ' checking __AutoLoad.
                If Not _branchno.HasValue Then Return Nothing
                If _Branch Is Nothing Then
                    ' With __AutoLoad set, the first access triggers a load; if no context is set,
                    ' loadBranch returns quietly and this getter returns Nothing. Without
                    ' __AutoLoad, callers must call loadBranch first or this throws.
                    If __AutoLoad Then
                        loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return _Branch
            End Get
        End Property

        Public ReadOnly Property branchno_NiceID As String
            Get
                ' Returns Nothing, not an empty string, when no branch is set; otherwise e.g. 7
                ' gives "7".
                If Not branchno.HasValue Then Return Nothing
                Return branchno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Reports only whether an object is cached; it does not check that the cached object's key
        ''' still matches _branchno.
        ''' </summary>
        Public Function isloadedBranch() As Boolean
            If _Branch Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Only the cached object is released; branchno keeps its value and no change is raised.
        ''' </summary>
        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fetch even when an object is cached; cached selects LoadCached instead
        ''' of Load on the context.
        ''' </summary>
        Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            ' Without a context, autoload mode fails silently so Branch can return Nothing, while
            ' an explicit call throws.
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
            If Not _branchno.HasValue Then
                _Branch = Nothing
            ElseIf _Branch Is Nothing OrElse reload OrElse (_Branch IsNot Nothing AndAlso _Branch.__primarykey <> _branchno) Then
                If cached Then
                    _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
                Else
                    _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Assigns the related object directly and derives branchno from its key; unlike the
        ''' branchno setter it runs no PropertyModify and no existence check.
        ''' </summary>
        Public Sub setBranch(ob As melredor.Common.C_Branches)
            Dim changed As Boolean
            ' This first decision only survives when ob is Nothing; for a non-null ob the key
            ' comparison below overrides it.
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
            If ob Is Nothing Then
                ' Clearing the object also clears the key, and notification then depends on the
                ' reference test above.
                _branchno = Nothing
            ElseIf _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
                changed = False
            Else
                ' Convert.ToInt32 converts the Object-typed key, so a key that cannot convert to
                ' Int32 throws here after _Branch has already been replaced.
                _branchno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
            If changed Then PropertyHasChanged("branchno")
        End Sub

        <DataMember> _
        Public Overridable Property datecommited As Nullable(Of Date)
            Get
                Return _datecommited
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("datecommited", value)
                If Not value.HasValue Then
                    If _datecommited.HasValue Then changed = True
                ElseIf Not value.Equals(_datecommited) Then
                    changed = True
                End If
                If changed Then
                    _datecommited = value
                    PropertyHasChanged("datecommited")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property datemaint As Nullable(Of Date)
            Get
                Return _datemaint
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("datemaint", value)
                If Not value.HasValue Then
                    If _datemaint.HasValue Then changed = True
                ElseIf Not value.Equals(_datemaint) Then
                    changed = True
                End If
                If changed Then
                    _datemaint = value
                    PropertyHasChanged("datemaint")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property datenextservice As Nullable(Of Date)
            Get
                Return _datenextservice
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("datenextservice", value)
                If Not value.HasValue Then
                    If _datenextservice.HasValue Then changed = True
                ElseIf Not value.Equals(_datenextservice) Then
                    changed = True
                End If
                If changed Then
                    _datenextservice = value
                    PropertyHasChanged("datenextservice")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property datetimecommited As Nullable(Of Date)
            Get
                Return _datetimecommited
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("datetimecommited", value)
                If Not value.HasValue Then
                    If _datetimecommited.HasValue Then changed = True
                ElseIf Not value.Equals(_datetimecommited) Then
                    changed = True
                End If
                If changed Then
                    _datetimecommited = value
                    PropertyHasChanged("datetimecommited")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property editdate As Nullable(Of Date)
            Get
                Return _editdate
            End Get
            Set(value As Nullable(Of Date))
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

        <DataMember> _
        Public Overridable Property maintcost As Decimal
            Get
                Return _maintcost
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Out-of-range values are clamped to the limits MaxValuePrecisionScale and
                ' MinValuePrecisionScale give for precision 11, scale 2. Clamping is skipped while
                ' the context is loading, so loaded values are stored as given.
                If value > MaxValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(11, 2)
                    End If
                End If
                ' Clamping happens before PropertyModify, so a value returned by PropertyModify is
                ' stored without being range-checked again.
                value = PropertyModify("maintcost", value)
                If _maintcost <> value Then changed = True
                If changed Then
                    _maintcost = value
                    PropertyHasChanged("maintcost")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property maintdesc As String
            Get
                Return _maintdesc
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Text over 80 characters is cut to its first 80 and flagged as changed up front.
                ' For example, if an 85-character value shares its first 80 characters with the
                ' stored text, the stored text stays the same but a change is still raised.
                If value IsNot Nothing AndAlso value.Length > 80 Then
                    value = value.Substring(0, 80)
                    changed = True
                End If
                value = PropertyModify("maintdesc", value)
                If value Is Nothing Then
                    If _maintdesc IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_maintdesc) Then
                    changed = True
                End If
                If changed Then
                    _maintdesc = value
                    PropertyHasChanged("maintdesc")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property maintperformedby As String
            Get
                Return _maintperformedby
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Same 80-character truncation and forced change flag as maintdesc.
                If value IsNot Nothing AndAlso value.Length > 80 Then
                    value = value.Substring(0, 80)
                    changed = True
                End If
                value = PropertyModify("maintperformedby", value)
                If value Is Nothing Then
                    If _maintperformedby IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_maintperformedby) Then
                    changed = True
                End If
                If changed Then
                    _maintperformedby = value
                    PropertyHasChanged("maintperformedby")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property milessincelastsrvc As Decimal
            Get
                Return _milessincelastsrvc
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Both readings are clamped to precision 18, scale 2 limits unless the context is
                ' loading.
                If value > MaxValuePrecisionScale(18, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(18, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(18, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(18, 2)
                    End If
                End If
                value = PropertyModify("milessincelastsrvc", value)
                If _milessincelastsrvc <> value Then changed = True
                If changed Then
                    _milessincelastsrvc = value
                    PropertyHasChanged("milessincelastsrvc")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property nextservicereading As Decimal
            Get
                Return _nextservicereading
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If value > MaxValuePrecisionScale(18, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(18, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(18, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(18, 2)
                    End If
                End If
                value = PropertyModify("nextservicereading", value)
                If _nextservicereading <> value Then changed = True
                If changed Then
                    _nextservicereading = value
                    PropertyHasChanged("nextservicereading")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property serverno As Integer
            Get
                Return _serverno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("serverno", value)
                If _serverno <> value Then changed = True
                If changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property servicerecordid As String
            Get
                Return _servicerecordid
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' This column allows 20 characters; longer text keeps its first 20 and is always
                ' reported as changed.
                If value IsNot Nothing AndAlso value.Length > 20 Then
                    value = value.Substring(0, 20)
                    changed = True
                End If
                value = PropertyModify("servicerecordid", value)
                If value Is Nothing Then
                    If _servicerecordid IsNot Nothing Then changed = True
                ElseIf Not value.Equals(_servicerecordid) Then
                    changed = True
                End If
                If changed Then
                    _servicerecordid = value
                    PropertyHasChanged("servicerecordid")
                End If
            End Set
        End Property

        <DataMember> _
        Public Overridable Property useredit As Nullable(Of Date)
            Get
                Return _useredit
            End Get
            Set(value As Nullable(Of Date))
                Dim changed As Boolean = False
                value = PropertyModify("useredit", value)
                If Not value.HasValue Then
                    If _useredit.HasValue Then changed = True
                ElseIf Not value.Equals(_useredit) Then
                    changed = True
                End If
                If changed Then
                    _useredit = value
                    PropertyHasChanged("useredit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps each accepted dictionary key to its type for DDbase.SanitizeDictionary. It has 16
        ''' entries, including "Branch" typed as a nullable Integer, so a "Branch" key survives
        ''' sanitizing even though _FromDictionary never reads it.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(15)
            fields("assetmaintid") = GetType(Integer)
            fields("branchno") = GetType(Nullable(Of Integer))
            fields("Branch") = GetType(Nullable(Of Integer))
            fields("datecommited") = GetType(Nullable(Of Date))
            fields("datemaint") = GetType(Nullable(Of Date))
            fields("datenextservice") = GetType(Nullable(Of Date))
            fields("datetimecommited") = GetType(Nullable(Of Date))
            fields("editdate") = GetType(Nullable(Of Date))
            fields("maintcost") = GetType(Decimal)
            fields("maintdesc") = GetType(String)
            fields("maintperformedby") = GetType(String)
            fields("milessincelastsrvc") = GetType(Decimal)
            fields("nextservicereading") = GetType(Decimal)
            fields("serverno") = GetType(Integer)
            fields("servicerecordid") = GetType(String)
            fields("useredit") = GetType(Nullable(Of Date))
            Return fields
        End Function
		
        ''' <summary>
        ''' Calls Sanitze Dictionary for values in Fields which do not 
        ''' match a property/column name in the object.  Removes keys that
        ''' don't apply to this class
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function
		
		''' <summary>
		''' Applies only the keys present; a missing key leaves its field untouched, and DBNull
		''' resets a field to 0, null or Nothing. Values are written straight to fields, so no
		''' truncation, clamping, PropertyModify, foreign-key check or PropertyHasChanged takes
		''' place, and _Branch is not cleared when branchno changes.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Sanitizing is opt-in; without it, keys that match no field are simply never looked
            ' up.
            If sanitize Then dict = _SanitizeDictionary(dict)
			' One variable is reused for every lookup; each TryGetValue overwrites it before it is
			' read.
			Dim value As Object = Nothing 
            If dict.TryGetValue("assetmaintid", value) Then
                If value Is DBNull.Value Then
                    Me._assetmaintid = 0
                Else
                    ' The Object value is converted implicitly to the field type, so a value that
                    ' cannot convert, such as a non-numeric string, throws InvalidCastException
                    ' and leaves the fields set so far already changed.
                    Me._assetmaintid = value
                End If
            End If
            If dict.TryGetValue("branchno", value) Then
                If value Is DBNull.Value Then
                    Me._branchno = New Nullable(Of Integer)      
                Else
                    Me._branchno = value
                End If
            End If
            If dict.TryGetValue("datecommited", value) Then
                If value Is DBNull.Value Then
                    Me._datecommited = New Nullable(Of Date)      
                Else
                    Me._datecommited = value
                End If
            End If
            If dict.TryGetValue("datemaint", value) Then
                If value Is DBNull.Value Then
                    Me._datemaint = New Nullable(Of Date)      
                Else
                    Me._datemaint = value
                End If
            End If
            If dict.TryGetValue("datenextservice", value) Then
                If value Is DBNull.Value Then
                    Me._datenextservice = New Nullable(Of Date)      
                Else
                    Me._datenextservice = value
                End If
            End If
            If dict.TryGetValue("datetimecommited", value) Then
                If value Is DBNull.Value Then
                    Me._datetimecommited = New Nullable(Of Date)      
                Else
                    Me._datetimecommited = value
                End If
            End If
            If dict.TryGetValue("editdate", value) Then
                If value Is DBNull.Value Then
                    Me._editdate = New Nullable(Of Date)      
                Else
                    Me._editdate = value
                End If
            End If
            If dict.TryGetValue("maintcost", value) Then
                If value Is DBNull.Value Then
                    Me._maintcost = 0
                Else
                    Me._maintcost = value
                End If
            End If
            If dict.TryGetValue("maintdesc", value) Then
                If value Is DBNull.Value Then
                    Me._maintdesc = Nothing
                Else
                    ' CStr turns non-string values into text, e.g. 12 becomes "12"; the
                    ' 80-character limit of the setter is not applied here.
                    Me._maintdesc = CStr(value)
                End If
            End If
            If dict.TryGetValue("maintperformedby", value) Then
                If value Is DBNull.Value Then
                    Me._maintperformedby = Nothing
                Else
                    Me._maintperformedby = CStr(value)
                End If
            End If
            If dict.TryGetValue("milessincelastsrvc", value) Then
                If value Is DBNull.Value Then
                    Me._milessincelastsrvc = 0
                Else
                    Me._milessincelastsrvc = value
                End If
            End If
            If dict.TryGetValue("nextservicereading", value) Then
                If value Is DBNull.Value Then
                    Me._nextservicereading = 0
                Else
                    Me._nextservicereading = value
                End If
            End If
            If dict.TryGetValue("serverno", value) Then
                If value Is DBNull.Value Then
                    Me._serverno = 0
                Else
                    Me._serverno = value
                End If
            End If
            If dict.TryGetValue("servicerecordid", value) Then
                If value Is DBNull.Value Then
                    Me._servicerecordid = Nothing
                Else
                    Me._servicerecordid = CStr(value)
                End If
            End If
            If dict.TryGetValue("useredit", value) Then
                If value Is DBNull.Value Then
                    Me._useredit = New Nullable(Of Date)      
                Else
                    Me._useredit = value
                End If
            End If

		End Sub

        ''' <summary>
        ''' Produces 15 entries whose keys match those _FromDictionary reads, so the output can be
        ''' fed back to restore the same field values. Branch is not included, and an empty nullable
        ''' boxes to Nothing rather than DBNull.Value.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(15)
            dict.Add("assetmaintid", Me._assetmaintid)
            dict.Add("branchno", Me._branchno)
            dict.Add("datecommited", Me._datecommited)
            dict.Add("datemaint", Me._datemaint)
            dict.Add("datenextservice", Me._datenextservice)
            dict.Add("datetimecommited", Me._datetimecommited)
            dict.Add("editdate", Me._editdate)
            dict.Add("maintcost", Me._maintcost)
            dict.Add("maintdesc", Me._maintdesc)
            dict.Add("maintperformedby", Me._maintperformedby)
            dict.Add("milessincelastsrvc", Me._milessincelastsrvc)
            dict.Add("nextservicereading", Me._nextservicereading)
            dict.Add("serverno", Me._serverno)
            dict.Add("servicerecordid", Me._servicerecordid)
            dict.Add("useredit", Me._useredit)

            Return dict
        End Function
		
		''' <summary>
		''' colidx maps column names to reader ordinals; a column missing from it leaves its field
		''' unchanged. Like _FromDictionary, this writes fields directly and raises no change
		''' notification.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader,colidx As Dictionary(Of String,Integer))
            ' The ordinal variable is reused; TryGetValue sets it before each read.
            Dim i As Integer = 0
            If colidx.TryGetValue("assetmaintid", i) Then
                If reader.IsDBNull(i) Then
                    Me._assetmaintid = 0      
                Else
                    ' Typed getters such as GetInt32, GetDateTime and GetDecimal expect the column
                    ' to hold the matching type; no conversion is attempted here.
                    Me._assetmaintid = reader.GetInt32(i)            
                End If
            End If
            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    Me._branchno = New Nullable(Of Integer)      
                Else
                    Me._branchno = reader.GetInt32(i)            
                End If
            End If
            If colidx.TryGetValue("datecommited", i) Then
                If reader.IsDBNull(i) Then
                    Me._datecommited = New Nullable(Of Date)      
                Else
                    Me._datecommited = reader.GetDateTime(i)            
                End If
            End If
            If colidx.TryGetValue("datemaint", i) Then
                If reader.IsDBNull(i) Then
                    Me._datemaint = New Nullable(Of Date)      
                Else
                    Me._datemaint = reader.GetDateTime(i)            
                End If
            End If
            If colidx.TryGetValue("datenextservice", i) Then
                If reader.IsDBNull(i) Then
                    Me._datenextservice = New Nullable(Of Date)      
                Else
                    Me._datenextservice = reader.GetDateTime(i)            
                End If
            End If
            If colidx.TryGetValue("datetimecommited", i) Then
                If reader.IsDBNull(i) Then
                    Me._datetimecommited = New Nullable(Of Date)      
                Else
                    Me._datetimecommited = reader.GetDateTime(i)            
                End If
            End If
            If colidx.TryGetValue("editdate", i) Then
                If reader.IsDBNull(i) Then
                    Me._editdate = New Nullable(Of Date)      
                Else
                    Me._editdate = reader.GetDateTime(i)            
                End If
            End If
            If colidx.TryGetValue("maintcost", i) Then
                If reader.IsDBNull(i) Then
                    Me._maintcost = 0      
                Else
                    ' Math.Min caps only the upper bound, e.g. a value above the precision 11,
                    ' scale 2 maximum is stored as that maximum, but a value below the minimum is
                    ' kept as read, unlike the setter which clamps both ends.
                    Me._maintcost = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(11,2))      
                End If
            End If
            If colidx.TryGetValue("maintdesc", i) Then
                If reader.IsDBNull(i) Then
                    Me._maintdesc = Nothing      
                Else
                    ' Text is stored as read, with no 80-character truncation.
                    Me._maintdesc = reader.GetString(i)            
                End If
            End If
            If colidx.TryGetValue("maintperformedby", i) Then
                If reader.IsDBNull(i) Then
                    Me._maintperformedby = Nothing      
                Else
                    Me._maintperformedby = reader.GetString(i)            
                End If
            End If
            If colidx.TryGetValue("milessincelastsrvc", i) Then
                If reader.IsDBNull(i) Then
                    Me._milessincelastsrvc = 0      
                Else
                    ' Both 18,2 readings get the same upper-bound-only cap as maintcost.
                    Me._milessincelastsrvc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(18,2))      
                End If
            End If
            If colidx.TryGetValue("nextservicereading", i) Then
                If reader.IsDBNull(i) Then
                    Me._nextservicereading = 0      
                Else
                    Me._nextservicereading = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(18,2))      
                End If
            End If
            If colidx.TryGetValue("serverno", i) Then
                If reader.IsDBNull(i) Then
                    Me._serverno = 0      
                Else
                    Me._serverno = reader.GetInt32(i)            
                End If
            End If
            If colidx.TryGetValue("servicerecordid", i) Then
                If reader.IsDBNull(i) Then
                    Me._servicerecordid = Nothing      
                Else
                    ' No 20-character truncation is applied to text read from the reader.
                    Me._servicerecordid = reader.GetString(i)            
                End If
            End If
            If colidx.TryGetValue("useredit", i) Then
                If reader.IsDBNull(i) Then
                    Me._useredit = New Nullable(Of Date)      
                Else
                    Me._useredit = reader.GetDateTime(i)            
                End If
            End If

		End Sub
		
	End Class
End Namespace
