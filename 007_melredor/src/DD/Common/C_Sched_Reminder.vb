' Maps one row of the C_SCHED_REMINDER table onto an object: an optional link to an appointment,
' an alert time, and flags for which customer and employee channels to use and which ones have
' already gone out. Each public setter passes the value through the base class's PropertyModify
' hook, compares it with the stored field, and calls PropertyHasChanged only when the value really
' differs. The appointment link keeps a numeric key and a cached object in step, and can load that
' object from the data context only when asked or lazily. The dictionary and SQL-reader routines
' write straight into the backing fields, so they skip the setters' notifications, checks and
' truncation.
Option Explicit On
Imports melredor.Common
Imports System.Collections.Generic
Imports System.Data
Imports System.Runtime.Serialization

Namespace DD.Common
<Serializable(),DataContract()> Public Class C_Sched_Reminder
	Inherits DDbase
	
	#Region " Class Variables "
	Private _reminderno As Integer
	Private _appointmentno As Nullable(Of Integer)
	''' <summary>
	''' Cached appointment object for _appointmentno; it stays Nothing until loadAppointment or
	''' setAppointment fills it, and it is cleared whenever the appointmentno setter changes the
	''' key.
	''' </summary>
	Private _Appointment As melredor.Common.C_Sched_Appointment = Nothing
	Private _alert_time As Nullable(Of DateTime)
	Private _customer_sms As Boolean
	Private _customer_sms_target As String
	Private _customer_email As Boolean
	Private _customer_email_target As String
	Private _employee_popup As Boolean
	Private _employee_sms As Boolean
	Private _employee_email As Boolean
	Private _is_dismissed As Boolean
	Private _is_reminder_email_sent As Boolean
	Private _is_reminder_sms_sent As Boolean
	#End Region
	
	#Region " Table Mappings "
	<IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
		Get
			Return "C_SCHED_REMINDER"
		End Get
	End Property
	
	''' <summary>
	''' The key is exposed as Object for the base class; the setter converts with CInt and goes
	''' through the reminderno setter, so setting it raises the same change notification.
	''' </summary>
	<IgnoreDataMember()> Public Overrides Property __primarykey() As Object
		Get
			Return reminderno
		End Get
		Set(ByVal value As Object)
			reminderno = CInt(value)
		End Set
	End Property
	
	<IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "reminderno"
		End Get
	End Property
	
	'unique identifier for table
	Public ReadOnly Property reminderno_NiceID() As String
		Get
			Return reminderno.ToString()
		End Get
	End Property
	#End Region
	
	#Region " Class Properties "
	
	<DataMember()> Public Overridable Property reminderno() As Integer
		Get
			Return _reminderno
		End Get
		Set(ByVal value As Integer)
			' Setter pattern shared by the scalar properties: PropertyModify may replace the
			' incoming value first, and the field is written and PropertyHasChanged raised only if
			' the result differs, so assigning the current value is a no-op.
			Dim haschanged As Boolean = False
			value = PropertyModify("reminderno",value)
			If _reminderno <> value Then
				haschanged = True
			End If
			If haschanged Then
				_reminderno = value
				PropertyHasChanged("reminderno")
			End If
		End Set
	End Property 
	
	'Link to C_SCHED_Appointment
	<DataMember()> Public Overridable Property appointmentno() As Nullable(Of Integer)
		Get
			Return _appointmentno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' A key of 0 is treated as no appointment, so both 0 and Nothing end up stored as an
			' empty link.
			If value = 0 Then
				value = Nothing
			End If
			Dim haschanged As Boolean = False
			value = PropertyModify("appointmentno",value)
			If Not value.HasValue Then
				If _appointmentno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_appointmentno) Then
				haschanged = True
			End If
			If haschanged Then
				' The existence check runs only when a context is attached, the key is not empty,
				' the context is not in the middle of loading, and __checkForeignExists is on;
				' clearing the link or loading rows never hits the database here.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
					If Not _ddx.Exists(Of melredor.Common.C_Sched_Appointment)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_SCHED_APPOINTMENT #{0} Does Not Exist In Database [C_Sched_Reminder]", value))
					End If
				End If
				' Drops the cached object so the next Appointment read cannot return the object
				' for the old key.
				_Appointment = Nothing
				_appointmentno = value 
				PropertyHasChanged("appointmentno")
			End If
		End Set
	End Property
	<IgnoreDataMember(),System.ComponentModel.Browsable(True),Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Appointment() As melredor.Common.C_Sched_Appointment 
		Get
			' With no key the getter returns Nothing without touching the context or the auto-load
			' setting.
			If Not _appointmentno.HasValue then
				Return Nothing
			End If

			If _Appointment Is Nothing Then
				' With __AutoLoad the first read loads the object; if no context is attached,
				' loadAppointment returns quietly and this getter returns Nothing. Without
				' __AutoLoad, callers must call loadAppointment or setAppointment before reading.
				If __AutoLoad Then
					'load object with auto load
					loadAppointment()
				Else
					Throw New Exception("Attempted to access Appointment before calling loadAppointment [C_SCHED_APPOINTMENT]")
				End If
			End If
			Return _Appointment
		End Get
	End Property

	'unique identifier for table
	Public ReadOnly Property appointmentno_NiceID() As String
		Get
			If Not appointmentno.HasValue Then
				Return Nothing
			End If

			Return appointmentno.ToString()
		End Get
	End Property

	''' <summary>
	''' Reports only whether an object is cached, not whether it matches the current key.
	''' </summary>
	Public Function isloadedAppointment() As Boolean
		If _Appointment is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Sub unloadAppointment()
		_Appointment = Nothing
	End Sub

	''' <summary>
	''' Loads the appointment for the current key through the context; reload forces a fresh fetch,
	''' and cached uses LoadCached instead of Load.
	''' </summary>
	Public Sub loadAppointment(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False) 
		Dim context As MelreDorContext = _ddx
		If context Is Nothing Then
			' A missing context is fatal only when auto-load is off; with auto-load on, the cache
			' is left as it is.
			If __AutoLoad Then
				Return
			End If
			Throw New Exception("_ddx DataContext not set - loadAppointment")
		End If
		If Not _appointmentno.HasValue Then
			_Appointment = Nothing
            Return 
		End If
		' An object already in the cache is kept when reload is False and its primary key equals
		' _appointmentno; a mismatched key falls through to a new load.
		If (Not _Appointment Is Nothing) Then
            If reload 'do nothing
			ElseIf _Appointment Is Nothing 'do nothing
            ElseIf _Appointment.__primarykey <> _appointmentno Then 'do nothing
            Else
				Return 
			End If
		End If
		If cached Then
			_Appointment = context.LoadCached(Of melredor.Common.C_Sched_Appointment)(_appointmentno)
		Else
			_Appointment = context.Load(Of melredor.Common.C_Sched_Appointment)(_appointmentno)
		End If
	End Sub
	
	''' <summary>
	''' Sets the object and the key together, skipping PropertyModify and the foreign-key existence
	''' check that the appointmentno setter performs.
	''' </summary>
	Public Sub setAppointment(ByVal ob as melredor.Common.C_Sched_Appointment) 
		Dim haschanged As Boolean
		If isloadedAppointment() Then
			' The object is already cached at this point, so reading Appointment returns it
			' without loading.
			If Not Appointment Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Appointment = ob
		If ob Is Nothing Then
			_appointmentno = Nothing
		ElseIf _appointmentno.HasValue AndAlso _appointmentno = ob.__primarykey Then
			haschanged = False
		Else
			' A different key, or a link that was empty before, is copied from the object and
			' always reported as a change.
			_appointmentno = Convert.ToInt32(ob.__primarykey)
			haschanged = True
		End If

		If haschanged Then
			PropertyHasChanged("appointmentno")
		End If
	End Sub

	<DataMember()> Public Overridable Property alert_time() As Nullable(Of DateTime)
		Get
			Return _alert_time
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim haschanged As Boolean = False
			value = PropertyModify("alert_time",value)
			' Nullable comparison: a change from a value to Nothing, from Nothing to a value, or
			' between two different values counts as a change; Nothing to Nothing does not.
			If Not value.HasValue Then
				If _alert_time.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_alert_time) Then
				haschanged = True
			End If
			If haschanged Then
				_alert_time = value
				PropertyHasChanged("alert_time")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property customer_sms() As Boolean
		Get
			Return _customer_sms
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("customer_sms",value)
			If _customer_sms <> value Then
				haschanged = True
			End If
			If haschanged Then
				_customer_sms = value
				PropertyHasChanged("customer_sms")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property customer_sms_target() As String
		Get
			Return _customer_sms_target
		End Get
		Set(ByVal value As String)
			Dim haschanged As Boolean = False
			' Values longer than 255 characters are cut to their first 255 before PropertyModify
			' runs, and a cut value always counts as a change; for example, a 300-character number
			' string is stored as its first 255 characters and PropertyHasChanged is raised even
			' if that prefix equals the stored value.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				haschanged = True
			End If
			value = PropertyModify("customer_sms_target",value)
			If value Is Nothing Then
				If _customer_sms_target IsNot Nothing Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_customer_sms_target) Then
				haschanged = True
			End If
			If haschanged Then
				_customer_sms_target = value
				PropertyHasChanged("customer_sms_target")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property customer_email() As Boolean
		Get
			Return _customer_email
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("customer_email",value)
			If _customer_email <> value Then
				haschanged = True
			End If
			If haschanged Then
				_customer_email = value
				PropertyHasChanged("customer_email")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property customer_email_target() As String
		Get
			Return _customer_email_target
		End Get
		Set(ByVal value As String)
			Dim haschanged As Boolean = False
			' Same 255-character limit and forced change as customer_sms_target.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				haschanged = True
			End If
			value = PropertyModify("customer_email_target",value)
			If value Is Nothing Then
				If _customer_email_target IsNot Nothing Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_customer_email_target) Then
				haschanged = True
			End If
			If haschanged Then
				_customer_email_target = value
				PropertyHasChanged("customer_email_target")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property employee_popup() As Boolean
		Get
			Return _employee_popup
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("employee_popup",value)
			If _employee_popup <> value Then
				haschanged = True
			End If
			If haschanged Then
				_employee_popup = value
				PropertyHasChanged("employee_popup")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property employee_sms() As Boolean
		Get
			Return _employee_sms
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("employee_sms",value)
			If _employee_sms <> value Then
				haschanged = True
			End If
			If haschanged Then
				_employee_sms = value
				PropertyHasChanged("employee_sms")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property employee_email() As Boolean
		Get
			Return _employee_email
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("employee_email",value)
			If _employee_email <> value Then
				haschanged = True
			End If
			If haschanged Then
				_employee_email = value
				PropertyHasChanged("employee_email")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property is_dismissed() As Boolean
		Get
			Return _is_dismissed
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("is_dismissed",value)
			If _is_dismissed <> value Then
				haschanged = True
			End If
			If haschanged Then
				_is_dismissed = value
				PropertyHasChanged("is_dismissed")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property is_reminder_email_sent() As Boolean
		Get
			Return _is_reminder_email_sent
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("is_reminder_email_sent",value)
			If _is_reminder_email_sent <> value Then
				haschanged = True
			End If
			If haschanged Then
				_is_reminder_email_sent = value
				PropertyHasChanged("is_reminder_email_sent")
			End If
		End Set
	End Property 
	
	<DataMember()> Public Overridable Property is_reminder_sms_sent() As Boolean
		Get
			Return _is_reminder_sms_sent
		End Get
		Set(ByVal value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("is_reminder_sms_sent",value)
			If _is_reminder_sms_sent <> value Then
				haschanged = True
			End If
			If haschanged Then
				_is_reminder_sms_sent = value
				PropertyHasChanged("is_reminder_sms_sent")
			End If
		End Set
	End Property 
	#End Region
	
	#Region " Dictionary Serialization "
	''' <summary>
	''' Maps each field name to the type that SanitizeDictionary in the base class receives for this
	''' entity; a new column needs an entry here as well as in _FromDictionary and _ToDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		Dim ht As New Dictionary(Of String, Type)(13)
		ht.Add("reminderno",GetType(Integer))
		ht.Add("appointmentno",GetType(Nullable(Of Integer)))
		ht.Add("Appointment",GetType(Nullable(Of Integer)))
		ht.Add("alert_time",GetType(Nullable(Of DateTime)))
		ht.Add("customer_sms",GetType(Boolean))
		ht.Add("customer_sms_target",GetType(String))
		ht.Add("customer_email",GetType(Boolean))
		ht.Add("customer_email_target",GetType(String))
		ht.Add("employee_popup",GetType(Boolean))
		ht.Add("employee_sms",GetType(Boolean))
		ht.Add("employee_email",GetType(Boolean))
		ht.Add("is_dismissed",GetType(Boolean))
		ht.Add("is_reminder_email_sent",GetType(Boolean))
		ht.Add("is_reminder_sms_sent",GetType(Boolean))
		Return ht
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String,Object)) as dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields(), dict)
		End Function
	''' <summary>
	''' Fills the backing fields directly from a dictionary, so no PropertyHasChanged,
	''' PropertyModify, existence check or 255-character cut happens. Keys that are absent leave
	''' their fields unchanged. With sanitize, the dictionary is first passed through
	''' _SanitizeDictionary using the _Fields type map.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim dictvalue As Object = Nothing
		If dict.TryGetValue("reminderno", dictvalue)
			' DBNull becomes Nothing, which for the non-nullable fields means the type's default:
			' 0 for reminderno and False for the Boolean flags.
			if dictvalue Is DBNull.Value Then _reminderno = Nothing Else _reminderno = CInt(dictvalue)
		End If
		If dict.TryGetValue("appointmentno", dictvalue)
			' Unlike the appointmentno setter, a 0 here is stored as 0 rather than as an empty
			' link, and the cached Appointment object is not cleared.
			if dictvalue Is DBNull.Value Then _appointmentno = Nothing Else _appointmentno = CType(dictvalue, Nullable(Of Integer))
		End If
		If dict.TryGetValue("alert_time", dictvalue)
			if dictvalue Is DBNull.Value Then _alert_time = Nothing Else _alert_time = CType(dictvalue, Nullable(Of DateTime))
		End If
		If dict.TryGetValue("customer_sms", dictvalue)
			if dictvalue Is DBNull.Value Then _customer_sms = Nothing Else _customer_sms = CBool(dictvalue)
		End If
		If dict.TryGetValue("customer_sms_target", dictvalue)
			if dictvalue Is DBNull.Value Then _customer_sms_target = Nothing Else _customer_sms_target = CStr(dictvalue)
		End If
		If dict.TryGetValue("customer_email", dictvalue)
			if dictvalue Is DBNull.Value Then _customer_email = Nothing Else _customer_email = CBool(dictvalue)
		End If
		If dict.TryGetValue("customer_email_target", dictvalue)
			if dictvalue Is DBNull.Value Then _customer_email_target = Nothing Else _customer_email_target = CStr(dictvalue)
		End If
		If dict.TryGetValue("employee_popup", dictvalue)
			if dictvalue Is DBNull.Value Then _employee_popup = Nothing Else _employee_popup = CBool(dictvalue)
		End If
		If dict.TryGetValue("employee_sms", dictvalue)
			if dictvalue Is DBNull.Value Then _employee_sms = Nothing Else _employee_sms = CBool(dictvalue)
		End If
		If dict.TryGetValue("employee_email", dictvalue)
			if dictvalue Is DBNull.Value Then _employee_email = Nothing Else _employee_email = CBool(dictvalue)
		End If
		If dict.TryGetValue("is_dismissed", dictvalue)
			if dictvalue Is DBNull.Value Then _is_dismissed = Nothing Else _is_dismissed = CBool(dictvalue)
		End If
		If dict.TryGetValue("is_reminder_email_sent", dictvalue)
			if dictvalue Is DBNull.Value Then _is_reminder_email_sent = Nothing Else _is_reminder_email_sent = CBool(dictvalue)
		End If
		If dict.TryGetValue("is_reminder_sms_sent", dictvalue)
			if dictvalue Is DBNull.Value Then _is_reminder_sms_sent = Nothing Else _is_reminder_sms_sent = CBool(dictvalue)
		End If
	End Sub
	''' <summary>
	''' Copies the raw field values, including Nothing for empty nullable fields; the cached
	''' Appointment object is not included, only its key.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim ht As New Dictionary(Of String, Object)(13)
		ht.Add("reminderno", _reminderno)
		ht.Add("appointmentno", _appointmentno)
		ht.Add("alert_time", _alert_time)
		ht.Add("customer_sms", _customer_sms)
		ht.Add("customer_sms_target", _customer_sms_target)
		ht.Add("customer_email", _customer_email)
		ht.Add("customer_email_target", _customer_email_target)
		ht.Add("employee_popup", _employee_popup)
		ht.Add("employee_sms", _employee_sms)
		ht.Add("employee_email", _employee_email)
		ht.Add("is_dismissed", _is_dismissed)
		ht.Add("is_reminder_email_sent", _is_reminder_email_sent)
		ht.Add("is_reminder_sms_sent", _is_reminder_sms_sent)
		Return ht
	End Function
	#End Region
	
	#Region " SQL Serialization "
	
	''' <summary>
	''' colidx maps column names to reader ordinals, so only the columns the query returned are read
	''' and the others keep their current values. Like _FromDictionary, it writes fields directly
	''' without change notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("reminderno",i) Then
			If reader.IsDBNull(i) Then
				' A NULL key column leaves reminderno at 0, since Nothing is the Integer default.
				_reminderno = Nothing
			Else
				_reminderno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("appointmentno",i) Then
			If reader.IsDBNull(i) Then
				_appointmentno = Nothing
			Else
				' The key is read as Int32 and stored without the 0-to-empty conversion or the
				' existence check, and the cached _Appointment is not reset.
				_appointmentno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("alert_time",i) Then
			If reader.IsDBNull(i) Then
				_alert_time = Nothing
			Else
				_alert_time = reader.GetDateTime(i)
			End If
		End If
		If colidx.TryGetValue("customer_sms",i) Then
			If reader.IsDBNull(i) Then
				' NULL in any Boolean column is read as False.
				_customer_sms = Nothing
			Else
				_customer_sms = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("customer_sms_target",i) Then
			If reader.IsDBNull(i) Then
				_customer_sms_target = Nothing
			Else
				' Strings are read as stored; the 255-character cut only applies through the
				' property setters.
				_customer_sms_target = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("customer_email",i) Then
			If reader.IsDBNull(i) Then
				_customer_email = Nothing
			Else
				_customer_email = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("customer_email_target",i) Then
			If reader.IsDBNull(i) Then
				_customer_email_target = Nothing
			Else
				_customer_email_target = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("employee_popup",i) Then
			If reader.IsDBNull(i) Then
				_employee_popup = Nothing
			Else
				_employee_popup = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("employee_sms",i) Then
			If reader.IsDBNull(i) Then
				_employee_sms = Nothing
			Else
				_employee_sms = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("employee_email",i) Then
			If reader.IsDBNull(i) Then
				_employee_email = Nothing
			Else
				_employee_email = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("is_dismissed",i) Then
			If reader.IsDBNull(i) Then
				_is_dismissed = Nothing
			Else
				_is_dismissed = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("is_reminder_email_sent",i) Then
			If reader.IsDBNull(i) Then
				_is_reminder_email_sent = Nothing
			Else
				_is_reminder_email_sent = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("is_reminder_sms_sent",i) Then
			If reader.IsDBNull(i) Then
				_is_reminder_sms_sent = Nothing
			Else
				_is_reminder_sms_sent = reader.GetBoolean(i)
			End If
		End If
	End Sub
	
	#End Region
	
End Class
End Namespace
