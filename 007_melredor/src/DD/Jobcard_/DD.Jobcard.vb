' Gives the jobcard entity typed column properties and on-demand navigation to its linked project,
' quote, technician, job type, last-editing employee and status records. Each link pairs an
' integer key with a cached object held in sync: setting the key clears the cached object, and
' setting the object rewrites the key. The navigation getter fills the cache through the matching
' load method when __AutoLoad is on, and throws otherwise. Every setter routes the value through
' PropertyModify, stores it only when it differs from the current value, and then raises
' PropertyHasChanged with the column name. Decimal totals are clamped to the (12,2) range except
' while the _ddx context is loading.
Imports FirebirdSql.Data.FirebirdClient
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json

Imports melredor.Main

Namespace DD.Jobcard_
	Partial Public Class Jobcard
		Inherits DDbase

		#Region "PROPERTIES"
		'JOBCARD [_projectno]
		''' <summary>
		''' The linked record is left out of JSON and data-contract output and has to be loaded
		''' again after deserializing.
		''' </summary>
		<Browsable(True),JsonIgnore(),IgnoreDataMember()>
		Public Overridable ReadOnly Property [Project]() As Global.melredor.Common.C_Projects 
			Get
				' A missing key means no link, so this returns Nothing before any load is tried,
				' even when __AutoLoad is off.
				If Not _projectno.HasValue Then
					Return Nothing
				End If
				' The getter loads only when nothing is cached. With __AutoLoad off, callers must
				' call loadProject first or this throws.
				If _Project Is Nothing Then
					If (__AutoLoad) Then
						loadProject() 
					Else
						Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
					End If
				End If
				Return _Project
			End Get
		End Property
		#End Region
		#Region "FOREIGN PROPERTIES"
		''' <summary>
		''' Renders the key as text, for example projectno 42 gives "42", or Nothing when no project
		''' is linked.
		''' </summary>
		Public ReadOnly Property projectno_NiceID As String
			Get
				If Not projectno.HasValue Then Return Nothing
				Dim tmp As Integer? = projectno
				Return tmp.ToString
			End Get
		End Property
		''' <summary>
		''' Tests only that an object is cached, not that its key still matches _projectno.
		''' loadProject does that check.
		''' </summary>
		Public Function isloadedProject() As Boolean
			If _Project Is Nothing Then Return False
			Return True
		End Function

		''' <summary>
		''' Drops only the cached object and leaves the key alone, so the next Project access
		''' reloads the object or throws, depending on __AutoLoad.
		''' </summary>
		Public Sub unloadProject()
			_Project = nothing
		End Sub
		''' <summary>
		''' With no context and __AutoLoad on, this returns quietly and leaves _Project empty, so
		''' the Project getter yields Nothing instead of an exception.
		''' </summary>
		Public Sub loadProject(Optional reload As Boolean=False, Optional cached as Boolean=false)
			Dim ctx As MelreDorContext = _ddx
			If ctx is Nothing Then
				If  __AutoLoad Then Return
               Throw New Exception("_ddx DataContext not set - loadProject")
			End If
			If Not _projectno.HasValue Then
				_Project = Nothing
				Exit Sub
			End If
			' Skips the fetch only when an object is cached, reload is False and the cached
			' object's key still equals _projectno. For example, a cached key of 5 against
			' _projectno 7 forces a reload.
			If _Project IsNot Nothing AndAlso reload = False AndAlso Not (_Project IsNot Nothing AndAlso _Project.__primarykey <> _projectno) Then Exit Sub
         
			' The cached flag only picks LoadCached over Load. Both receive the current key.
			If cached Then
				_Project = ctx.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
			Else
				_Project = ctx.Load(Of Global.melredor.Common.C_Projects)(_projectno)
			End If
		End Sub
		''' <summary>
		''' Links a project object directly and derives the key from it. A notification fires only
		''' when the key actually moves, or when the object is cleared while one differed.
		''' </summary>
		Public Sub setProject(ob As Global.melredor.Common.C_Projects)
			Dim changed As Boolean = false
			If isloadedProject Then
				If Not (Project Is ob) Then changed = True
			Else
				changed = True
			End If
			_Project = ob
			' Passing Nothing also clears the key. Whether a notification follows depends on the
			' identity comparison made above.
			If ob Is Nothing Then
				_projectno = Nothing
			Else If _projectno IsNot Nothing AndAlso _projectno = ob.__primarykey Then
				changed = False
			Else 
				' The object's primary key must convert to Int32, or Convert.ToInt32 throws after
				' _Project has already been replaced.
				_projectno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			' The notification uses the key column name, not the navigation property name.
			If (changed) Then PropertyHasChanged("projectno")
		End Sub
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_quoteno]
		<DataMember()>
		Public Overridable Property quoteno() As Integer? 
			Get
				Return _quoteno
			End Get
			Set(ByVal value As Integer?)
				' Zero is treated as "no quote", so setting 0 stores Nothing. A Nothing input
				' fails the comparison and passes through unchanged.
				If value = 0 Then value = Nothing
				Dim changed As Boolean = False
				' PropertyModify may substitute the value, and its result is what gets compared
				' and stored.
				value = PropertyModify("quoteno",value)
            
				' Change detection covers a Nothing-to-Nothing set (no change), a value-to-Nothing
				' set (change) and Equals on two values.
				If value Is Nothing Then
					If _quoteno IsNot Nothing Then changed=true
				Else If Not value.Equals(_quoteno) Then
					changed = true
				End If
				If changed Then
                ' Existence is checked only with a context present, a non-Nothing value, no load
                ' in progress and __checkForeignExists set. The throw happens before any field
                ' changes, so a rejected key leaves the old link intact.
                If _ddx isNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Quote.Quote)(value) Then Throw New DatabaseNotFoundException(String.Format("QUOTE #{0} Does Not Exist In Database [Jobcard]",value))
					' Clears the cached Quote so the next access fetches the record for the new
					' key instead of returning the old one.
					_Quote = Nothing
					_quoteno = value
					PropertyHasChanged("quoteno")
				End If
			End Set
		End Property
		#End Region
		#Region "FOREIGN PROPERTIES"
		<JsonIgnore(),IgnoreDataMember(),Browsable(True)>
		Public Overridable ReadOnly Property [Quote]() As Global.melredor.Quote.Quote 
			Get
				' Same lazy-load rules as Project: no key gives Nothing, and an empty cache either
				' loads or throws.
				If Not _quoteno.HasValue Then
					Return Nothing
				End If
				If _Quote Is Nothing Then
					If (__AutoLoad) Then
						loadQuote() 
					Else
						Throw New Exception("Attempted to access Quote before calling loadQuote [QUOTE]")
					End If
				End If
				Return _Quote
			End Get
		End Property
		''' <summary>
		''' Text form of quoteno, or Nothing when unset.
		''' </summary>
		Public ReadOnly Property quoteno_NiceID As String
			Get
				If Not quoteno.HasValue Then Return Nothing
				Dim tmp As Integer? = quoteno
				Return tmp.ToString
			End Get
		End Property
		Public Function isloadedQuote() As Boolean
			If _Quote Is Nothing Then Return False
			Return True
		End Function

		Public Sub unloadQuote()
			_Quote = nothing
		End Sub
		''' <summary>
		''' Mirrors loadProject: a silent return when the context is missing under __AutoLoad, and a
		''' refetch when the cached quote's key no longer matches _quoteno.
		''' </summary>
		Public Sub loadQuote(Optional reload As Boolean=False, Optional cached as Boolean=false)
			Dim ctx As MelreDorContext = _ddx
			If ctx is Nothing Then
				If  __AutoLoad Then Return
               Throw New Exception("_ddx DataContext not set - loadQuote")
			End If
			If Not _quoteno.HasValue Then
				_Quote = Nothing
				Exit Sub
			End If
			If _Quote IsNot Nothing AndAlso reload = False AndAlso Not (_Quote IsNot Nothing AndAlso _Quote.__primarykey <> _quoteno) Then Exit Sub
         
			If cached Then
				_Quote = ctx.LoadCached(Of Global.melredor.Quote.Quote)(_quoteno)
			Else
				_Quote = ctx.Load(Of Global.melredor.Quote.Quote)(_quoteno)
			End If
		End Sub
		''' <summary>
		''' Mirrors setProject. Only a real key change, or clearing, raises the quoteno
		''' notification.
		''' </summary>
		Public Sub setQuote(ob As Global.melredor.Quote.Quote)
			Dim changed As Boolean = false
			If isloadedQuote Then
				If Not (Me.Quote Is ob) Then changed = True
			Else
				changed = True
			End If
			_Quote = ob
			If ob Is Nothing Then
				_quoteno = Nothing
			Else If _quoteno IsNot Nothing AndAlso _quoteno = ob.__primarykey Then
				changed = False
			Else 
				' A quote key that does not fit Int32 throws here, after _Quote has already been
				' set.
				_quoteno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If (changed) Then PropertyHasChanged("quoteno")
		End Sub
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_serverno]
		<DataMember()>
		Public Overridable Property serverno() As Integer 
			Get
				Return _serverno
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				' Non-nullable and not a link, so 0 is stored as 0 and no existence check is done.
				value = PropertyModify("serverno",value)
            
				' A plain inequality decides the change, so reassigning the same number raises
				' nothing.
				If _serverno <> value Then
					changed = true
				End If
				If changed Then
					_serverno = value
					PropertyHasChanged("serverno")
				End If
			End Set
		End Property
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_technicianno]
		<DataMember()>
		Public Overridable Property technicianno() As Integer? 
			Get
				Return _technicianno
			End Get
			Set(ByVal value As Integer?)
				' Zero means "no technician" and is stored as Nothing.
				If value = 0 Then value = Nothing
				Dim changed As Boolean = False
				value = PropertyModify("technicianno",value)
            
				If value Is Nothing Then
					If _technicianno IsNot Nothing Then changed=true
				Else If Not value.Equals(_technicianno) Then
					changed = true
				End If
				If changed Then
                ' Validated against the employees table, the same table as usereditno.
                If _ddx isNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobcard]",value))
					' Dropping the cached employee keeps Technician consistent with the new key.
					_Technician = Nothing
					_technicianno = value
					PropertyHasChanged("technicianno")
				End If
			End Set
		End Property
		#End Region
		#Region "FOREIGN PROPERTIES"
		<JsonIgnore(),IgnoreDataMember(),Browsable(True)>
		Public Overridable ReadOnly Property [Technician]() As Global.melredor.Employee.Employees 
			Get
				' Technician follows the same rules: no key gives Nothing, and an empty cache
				' loads or throws depending on __AutoLoad.
				If Not _technicianno.HasValue Then
					Return Nothing
				End If
				If _Technician Is Nothing Then
					If (__AutoLoad) Then
						loadTechnician() 
					Else
						Throw New Exception("Attempted to access Technician before calling loadTechnician [EMPLOYEES]")
					End If
				End If
				Return _Technician
			End Get
		End Property
		Public ReadOnly Property technicianno_NiceID As String
			Get
				If Not technicianno.HasValue Then Return Nothing
				Dim tmp As Integer? = technicianno
				Return tmp.ToString
			End Get
		End Property
		Public Function isloadedTechnician() As Boolean
			If _Technician Is Nothing Then Return False
			Return True
		End Function

		Public Sub unloadTechnician()
			_Technician = nothing
		End Sub
		''' <summary>
		''' Same flow as the other load methods, applied to the employee linked through
		''' _technicianno.
		''' </summary>
		Public Sub loadTechnician(Optional reload As Boolean=False, Optional cached as Boolean=false)
			Dim ctx As MelreDorContext = _ddx
			If ctx is Nothing Then
				If  __AutoLoad Then Return
               Throw New Exception("_ddx DataContext not set - loadTechnician")
			End If
			If Not _technicianno.HasValue Then
				_Technician = Nothing
				Exit Sub
			End If
			If _Technician IsNot Nothing AndAlso reload = False AndAlso Not (_Technician IsNot Nothing AndAlso _Technician.__primarykey <> _technicianno) Then Exit Sub
         
			If cached Then
				_Technician = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_technicianno)
			Else
				_Technician = ctx.Load(Of Global.melredor.Employee.Employees)(_technicianno)
			End If
		End Sub
		''' <summary>
		''' Identity is compared through the Technician getter, which can only return the cached
		''' object here because isloadedTechnician was true.
		''' </summary>
		Public Sub setTechnician(ob As Global.melredor.Employee.Employees)
			Dim changed As Boolean = false
			If isloadedTechnician Then
				If Not (Technician Is ob) Then changed = True
			Else
				changed = True
			End If
			_Technician = ob
			If ob Is Nothing Then
				_technicianno = Nothing
			Else If _technicianno IsNot Nothing AndAlso _technicianno = ob.__primarykey Then
				changed = False
			Else 
				_technicianno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If (changed) Then PropertyHasChanged("technicianno")
		End Sub
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_timepromised]
		<DataMember()>
		Public Overridable Property timepromised() As DateTime? 
			Get
				' Nullable date with no range limit. Nothing and a value count as different, and
				' two values are compared with Equals.
				Return _timepromised
			End Get
			Set(ByVal value As DateTime?)
				Dim changed As Boolean = False
				value = PropertyModify("timepromised",value)
            
				If value Is Nothing Then
					If _timepromised IsNot Nothing Then changed=true
				Else If Not value.Equals(_timepromised) Then
					changed = true
				End If
				If changed Then
					_timepromised = value
					PropertyHasChanged("timepromised")
				End If
			End Set
		End Property
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_timetableno]
		<DataMember()>
		Public Overridable Property timetableno() As Integer 
			Get
				Return _timetableno
			End Get
			Set(ByVal value As Integer)
				Dim changed As Boolean = False
				' Plain integer column with no link or zero mapping.
				value = PropertyModify("timetableno",value)
            
				If _timetableno <> value Then
					changed = true
				End If
				If changed Then
					_timetableno = value
					PropertyHasChanged("timetableno")
				End If
			End Set
		End Property
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_total_exc]
		<DataMember()>
		Public Overridable Property total_exc() As Decimal 
			Get
				' The stored amount is whatever survived clamping and PropertyModify.
				Return _total_exc
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
				' Values outside the (12,2) range are pulled to the limit returned by
				' MaxValuePrecisionScale/MinValuePrecisionScale. While the context is loading, the
				' value read in is kept as-is.
				If (value > MaxValuePrecisionScale(12,2)) Then
					If _ddx Is nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12,2)
				End If
				If (value < MinValuePrecisionScale(12,2)) Then
					If _ddx Is nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12,2)
				End If
				' Clamping runs before PropertyModify, so PropertyModify sees the already-limited
				' amount.
				value = PropertyModify("total_exc",value)
            
				If _total_exc <> value Then
					changed = true
				End If
				If changed Then
					_total_exc = value
					PropertyHasChanged("total_exc")
				End If
			End Set
		End Property
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_total_inc]
		<DataMember()>
		Public Overridable Property total_inc() As Decimal 
			Get
				Return _total_inc
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
				' Same (12,2) clamping as total_exc, also skipped during context loading.
				If (value > MaxValuePrecisionScale(12,2)) Then
					If _ddx Is nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12,2)
				End If
				If (value < MinValuePrecisionScale(12,2)) Then
					If _ddx Is nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("total_inc",value)
            
				If _total_inc <> value Then
					changed = true
				End If
				If changed Then
					_total_inc = value
					PropertyHasChanged("total_inc")
				End If
			End Set
		End Property
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_total_tax]
		<DataMember()>
		Public Overridable Property total_tax() As Decimal 
			Get
				Return _total_tax
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
				' Same (12,2) clamping as the other totals.
				If (value > MaxValuePrecisionScale(12,2)) Then
					If _ddx Is nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12,2)
				End If
				If (value < MinValuePrecisionScale(12,2)) Then
					If _ddx Is nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("total_tax",value)
            
				If _total_tax <> value Then
					changed = true
				End If
				If changed Then
					_total_tax = value
					PropertyHasChanged("total_tax")
				End If
			End Set
		End Property
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_typeno]
		<DataMember()>
		Public Overridable Property typeno() As Integer? 
			Get
				Return _typeno
			End Get
			Set(ByVal value As Integer?)
				' Zero means "no job type" and is stored as Nothing.
				If value = 0 Then value = Nothing
				Dim changed As Boolean = False
				value = PropertyModify("typeno",value)
            
				If value Is Nothing Then
					If _typeno IsNot Nothing Then changed=true
				Else If Not value.Equals(_typeno) Then
					changed = true
				End If
				If changed Then
                ' Checked against the job types table under the same conditions as the other keys.
                ' The cached Type is cleared only after the check passes.
                If _ddx isNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobtypes)(value) Then Throw New DatabaseNotFoundException(String.Format("JOBTYPES #{0} Does Not Exist In Database [Jobcard]",value))
					_Type = Nothing
					_typeno = value
					PropertyHasChanged("typeno")
				End If
			End Set
		End Property
		#End Region
		#Region "FOREIGN PROPERTIES"
		<Browsable(True),JsonIgnore(),IgnoreDataMember()>
		Public Overridable ReadOnly Property [Type]() As Global.melredor.Jobcard_.Jobtypes 
			Get
				' Type follows the lazy-load rules of the other links.
				If Not _typeno.HasValue Then
					Return Nothing
				End If
				If _Type Is Nothing Then
					If (__AutoLoad) Then
						loadType() 
					Else
						Throw New Exception("Attempted to access Type before calling loadType [JOBTYPES]")
					End If
				End If
				Return _Type
			End Get
		End Property
		Public ReadOnly Property typeno_NiceID As String
			Get
				If Not typeno.HasValue Then Return Nothing
				Dim tmp As Integer? = typeno
				Return tmp.ToString
			End Get
		End Property
		Public Function isloadedType() As Boolean
			If _Type Is Nothing Then Return False
			Return True
		End Function

		Public Sub unloadType()
			_Type = nothing
		End Sub
		''' <summary>
		''' Loads the job type for _typeno, skipping the fetch when a matching object is already
		''' cached and reload is False.
		''' </summary>
		Public Sub loadType(Optional reload As Boolean=False, Optional cached as Boolean=false)
			Dim ctx As MelreDorContext = _ddx
			If ctx is Nothing Then
				If  __AutoLoad Then Return
               Throw New Exception("_ddx DataContext not set - loadType")
			End If
			If Not _typeno.HasValue Then
				_Type = Nothing
				Exit Sub
			End If
			If _Type IsNot Nothing AndAlso reload = False AndAlso Not (_Type IsNot Nothing AndAlso _Type.__primarykey <> _typeno) Then Exit Sub
         
			If cached Then
				_Type = ctx.LoadCached(Of Global.melredor.Jobcard_.Jobtypes)(_typeno)
			Else
				_Type = ctx.Load(Of Global.melredor.Jobcard_.Jobtypes)(_typeno)
			End If
		End Sub
		''' <summary>
		''' The member access is qualified with Me so Type resolves to this property. Only a key
		''' change or a clear raises typeno.
		''' </summary>
		Public Sub setType(ob As Global.melredor.Jobcard_.Jobtypes)
			Dim changed As Boolean = false
			If isloadedType Then
				If Not (Me.Type Is ob) Then changed = True
			Else
				changed = True
			End If
			_Type = ob
			If ob Is Nothing Then
				_typeno = Nothing
			Else If _typeno IsNot Nothing AndAlso _typeno = ob.__primarykey Then
				changed = False
			Else 
				_typeno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If (changed) Then PropertyHasChanged("typeno")
		End Sub
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_usereditno]
		<DataMember()>
		Public Overridable Property usereditno() As Integer? 
			Get
				Return _usereditno
			End Get
			Set(ByVal value As Integer?)
				' Zero means "no editing employee" and is stored as Nothing.
				If value = 0 Then value = Nothing
				Dim changed As Boolean = False
				value = PropertyModify("usereditno",value)
            
				If value Is Nothing Then
					If _usereditno IsNot Nothing Then changed=true
				Else If Not value.Equals(_usereditno) Then
					changed = true
				End If
				If changed Then
                ' Validated against the employees table, like technicianno, but cached separately
                ' in _Useredit.
                If _ddx isNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobcard]",value))
					_Useredit = Nothing
					_usereditno = value
					PropertyHasChanged("usereditno")
				End If
			End Set
		End Property
		#End Region
		#Region "FOREIGN PROPERTIES"
		<Browsable(True),JsonIgnore(),IgnoreDataMember()>
		Public Overridable ReadOnly Property [Useredit]() As Global.melredor.Employee.Employees 
			Get
				' Useredit returns Nothing without a key, and otherwise loads or throws like the
				' other links.
				If Not _usereditno.HasValue Then
					Return Nothing
				End If
				If _Useredit Is Nothing Then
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
				If Not usereditno.HasValue Then Return Nothing
				Dim tmp As Integer? = usereditno
				Return tmp.ToString
			End Get
		End Property
		Public Function isloadedUseredit() As Boolean
			If _Useredit Is Nothing Then Return False
			Return True
		End Function

		Public Sub unloadUseredit()
			_Useredit = nothing
		End Sub
		''' <summary>
		''' Same skip-or-refetch rules as the other load methods, applied to _usereditno.
		''' </summary>
		Public Sub loadUseredit(Optional reload As Boolean=False, Optional cached as Boolean=false)
			Dim ctx As MelreDorContext = _ddx
			If ctx is Nothing Then
				If  __AutoLoad Then Return
               Throw New Exception("_ddx DataContext not set - loadUseredit")
			End If
			If Not _usereditno.HasValue Then
				_Useredit = Nothing
				Exit Sub
			End If
			If _Useredit IsNot Nothing AndAlso reload = False AndAlso Not (_Useredit IsNot Nothing AndAlso _Useredit.__primarykey <> _usereditno) Then Exit Sub
         
			If cached Then
				_Useredit = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
			Else
				_Useredit = ctx.Load(Of Global.melredor.Employee.Employees)(_usereditno)
			End If
		End Sub
		''' <summary>
		''' Assigning an employee whose key already equals _usereditno swaps the cached object
		''' without raising a notification.
		''' </summary>
		Public Sub setUseredit(ob As Global.melredor.Employee.Employees)
			Dim changed As Boolean = false
			If isloadedUseredit Then
				If Not (Useredit Is ob) Then changed = True
			Else
				changed = True
			End If
			_Useredit = ob
			If ob Is Nothing Then
				_usereditno = Nothing
			Else If _usereditno IsNot Nothing AndAlso _usereditno = ob.__primarykey Then
				changed = False
			Else 
				_usereditno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If (changed) Then PropertyHasChanged("usereditno")
		End Sub
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_statusno]
		<DataMember()>
		Public Overridable Property statusno() As Integer? 
			Get
				Return _statusno
			End Get
			Set(ByVal value As Integer?)
				' Zero means "no status" and is stored as Nothing.
				If value = 0 Then value = Nothing
				Dim changed As Boolean = False
				value = PropertyModify("statusno",value)
            
				If value Is Nothing Then
					If _statusno IsNot Nothing Then changed=true
				Else If Not value.Equals(_statusno) Then
					changed = true
				End If
				If changed Then
                ' Existence is checked in the job status table. A failure throws before _Status or
                ' _statusno change.
                If _ddx isNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobstatus)(value) Then Throw New DatabaseNotFoundException(String.Format("JOBSTATUS #{0} Does Not Exist In Database [Jobcard]",value))
					_Status = Nothing
					_statusno = value
					PropertyHasChanged("statusno")
				End If
			End Set
		End Property
		#End Region
		#Region "FOREIGN PROPERTIES"
		<JsonIgnore(),IgnoreDataMember(),Browsable(True)>
		Public Overridable ReadOnly Property [Status]() As Global.melredor.Jobcard_.Jobstatus 
			Get
				' Status follows the same lazy-load rules as the other links.
				If Not _statusno.HasValue Then
					Return Nothing
				End If
				If _Status Is Nothing Then
					If (__AutoLoad) Then
						loadStatus() 
					Else
						Throw New Exception("Attempted to access Status before calling loadStatus [JOBSTATUS]")
					End If
				End If
				Return _Status
			End Get
		End Property
		Public ReadOnly Property statusno_NiceID As String
			Get
				If Not statusno.HasValue Then Return Nothing
				Dim tmp As Integer? = statusno
				Return tmp.ToString
			End Get
		End Property
		Public Function isloadedStatus() As Boolean
			If _Status Is Nothing Then Return False
			Return True
		End Function

		Public Sub unloadStatus()
			_Status = nothing
		End Sub
		''' <summary>
		''' Loads the status for _statusno. An empty key clears _Status instead of calling the
		''' context.
		''' </summary>
		Public Sub loadStatus(Optional reload As Boolean=False, Optional cached as Boolean=false)
			Dim ctx As MelreDorContext = _ddx
			If ctx is Nothing Then
				If  __AutoLoad Then Return
               Throw New Exception("_ddx DataContext not set - loadStatus")
			End If
			If Not _statusno.HasValue Then
				_Status = Nothing
				Exit Sub
			End If
			If _Status IsNot Nothing AndAlso reload = False AndAlso Not (_Status IsNot Nothing AndAlso _Status.__primarykey <> _statusno) Then Exit Sub
         
			If cached Then
				_Status = ctx.LoadCached(Of Global.melredor.Jobcard_.Jobstatus)(_statusno)
			Else
				_Status = ctx.Load(Of Global.melredor.Jobcard_.Jobstatus)(_statusno)
			End If
		End Sub
		''' <summary>
		''' Mirrors the other set methods: the key is taken from the object, and the statusno
		''' notification fires only when it moves or is cleared.
		''' </summary>
		Public Sub setStatus(ob As Global.melredor.Jobcard_.Jobstatus)
			Dim changed As Boolean = false
			If isloadedStatus Then
				If Not (Status Is ob) Then changed = True
			Else
				changed = True
			End If
			_Status = ob
			If ob Is Nothing Then
				_statusno = Nothing
			Else If _statusno IsNot Nothing AndAlso _statusno = ob.__primarykey Then
				changed = False
			Else 
				_statusno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If (changed) Then PropertyHasChanged("statusno")
		End Sub
		#End Region
		#Region "PROPERTIES"
		'JOBCARD [_serviceenquiry]
		<DataMember()>
		Public Overridable Property serviceenquiry() As Boolean 
			Get
				Return _serviceenquiry
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
				' PropertyModify may override the flag before it is compared with the stored
				' value.
				value = PropertyModify("serviceenquiry",value)
            
				If _serviceenquiry <> value Then
					changed = true
				End If
				If changed Then
					_serviceenquiry = value
					PropertyHasChanged("serviceenquiry")
				End If
			End Set
		End Property
		#End Region
	End Class
End Namespace
