Option Explicit On

Imports Newtonsoft.Json

Namespace DD.Common
	''' <summary>
	''' Entity for one C_SCHED_APTMNT_RESOURCE row linking an appointment to a resource. Each link
	''' holds a nullable key plus an optional cached related object.
	''' </summary>
	<Serializable, System.Runtime.Serialization.DataContract()> _
	Public Class C_Sched_Aptmnt_Resource
		Inherits DDbase
	
		#Region " Properties "
		
		Private _appresno as Integer
		Private _appointmentno as Nullable(Of Integer)
		Private _resourceno as Nullable(Of Integer)
		
		
		''' <summary>
		''' Database Table Name: C_SCHED_APTMNT_RESOURCE
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "C_SCHED_APTMNT_RESOURCE"
			End Get
		End Property
		
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return Me.appresno
			End Get
			Set(value As Object)
				' Goes through the appresno setter, so PropertyModify and change tracking apply.
				' CInt throws if the value cannot be converted.
				Me.appresno = CInt(value)
			End Set
		End Property
		
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "appresno"
			End Get
		End Property
		
		''' <summary>
		''' __NiceID Property, Convert to String the Return the column value for the Table Primary Key. 
		''' </summary>
		Public ReadOnly Property appresno_NiceID() As String
			Get
				Return appresno.ToString
			End Get
		End Property
		
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property appresno() as Integer
			Get
				Return _appresno
			End Get
			Set
				Dim haschanged as Boolean = false
				' The value returned by PropertyModify, not the one passed in, is what gets
				' compared and stored.
				Value = CInt(Me.PropertyModify("appresno", Value))
				If Me._appresno <> Value Then
					haschanged = True
				End If
				If haschanged Then
					Me._appresno = Value
					Me.PropertyHasChanged("appresno")
				End If
			End Set
		End Property
		
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property appointmentno() as Nullable(Of Integer)
			Get
				Return _appointmentno
			End Get
			Set
				' Zero means no appointment. Assigning 0 stores Nothing, so HasValue checks treat
				' the row as unlinked.
				If value = 0 Then value = nothing
				Dim haschanged as Boolean = false
				value = DirectCast(Me.PropertyModify("appointmentno", value),Nullable(Of Integer))
				If Not value.HasValue Then
					If _appointmentno.HasValue Then
						haschanged = True
					End If
				Else
					If Not value.Equals(_appointmentno) Then 
						haschanged = True
					End If
				End If
				If haschanged Then
					If _ddx IsNot Nothing Then
						' The existence lookup runs only for a non-null key, only outside loading
						' and only when __checkForeignExists is on. On failure it throws before
						' any field changes, so the old key and the cached object stay as they
						' were.
						If value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
							If Not _ddx.Exists(Of melredor.Common.C_Sched_Appointment)(value) Then
								Throw New melredor.DatabaseNotFoundException(string.Format("C_SCHED_APPOINTMENT #{0} Does Not Exist In Database [C_Sched_Aptmnt_Resource]", value))
							End If
						End If
					End If
					' Drops the cached Appointment so the next access loads the record for the new
					' key instead of the old one.
					Me._Appointment = Nothing
					Me._appointmentno = value
					Me.PropertyHasChanged("appointmentno")
				End If
			End Set
		End Property
		
		Private _Appointment as melredor.Common.C_Sched_Appointment = Nothing	
		''' <summary>
		''' FOREIGN TABLE: C_SCHED_APPOINTMENT </summary>
		''' <remarks>Relates by C_Sched_Aptmnt_Resource.appointmentno -> C_Sched_Appointment.appointmentno </remarks>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		<System.ComponentModel.Browsable(true)> _
		<JsonIgnore()> _
		Public Overridable ReadOnly Property Appointment as melredor.Common.C_Sched_Appointment
			Get
				' With no key this returns Nothing without loading. With a key but nothing cached,
				' it auto-loads or throws. If auto-load is on and there is no _ddx,
				' loadAppointment returns quietly and this returns Nothing.
				If Not _appointmentno.HasValue Then
					Return Nothing
				ElseIf _Appointment Is Nothing Then
					If __AutoLoad Then
						loadAppointment
					Else
						Throw New Exception("Attempted to access Appointment before calling loadAppointment [C_SCHED_APPOINTMENT]")
					End If
				End If
				Return _Appointment
			End Get
		End Property
		''' <summary>
		''' __NiceID Property, Convert to String the Return the column value for the Table Primary Key. 
		''' </summary>
		Public readonly Property appointmentno_NiceID() as String
			Get
				If Not appointmentno.HasValue Then Return Nothing
				Return appointmentno.ToString
			End Get
		End Property
		''' <summary>
		''' Returns TRUE if the property Appointment is set, does not lazy load data
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function isloadedAppointment() as Boolean
			Return Not (_Appointment is Nothing)
		End Function
		''' <summary>
		''' Clears the Loaded Relationship Object Appointment and will GC collect
		''' </summary>
		''' <remarks></remarks>
		Public Sub unloadAppointment()
			_Appointment = Nothing
		End Sub
		''' <summary>
		''' Loads the related object Appointment if the DataContext is available
		''' </summary>
		''' <param name="reload"> if object is already loaded, reload data from the database</param>
		''' <param name="cached"> lookup using the cache or database</param>
		''' <remarks></remarks>
		Public Sub loadAppointment(optional reload as Boolean = False, optional cached as Boolean = False) 	
			If Not Me._ddx Is Nothing Then
				If _appointmentno.HasValue Then
					' Loads when nothing is cached, when reload is asked for, or when the cached
					' object's key no longer matches appointmentno.
					If _Appointment Is Nothing OrElse reload OrElse (_Appointment) IsNot Nothing AndAlso _Appointment.__primarykey <> _appointmentno Then
						If cached Then
							_Appointment = _ddx.LoadCached(Of melredor.Common.C_Sched_Appointment)(_appointmentno)
						Else
							_Appointment = _ddx.Load(Of melredor.Common.C_Sched_Appointment)(_appointmentno)
						End If
					End If
				Else
					' A null key also clears any cached object.
					_Appointment = Nothing
				End If
				Return
			End If
			' Without a data context, this returns quietly only when auto-load is on. That lets
			' the Appointment getter yield Nothing rather than throw.
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadAppointment")
		End Sub
		''' <summary>
		''' Sets the related object Appointment, and will update the primary key Appointmentno
		''' </summary>
		''' <param name="ob"></param>
		''' <remarks></remarks>
		Public Sub setAppointment(ob as melredor.Common.C_Sched_Appointment) 	
			 ' Unlike the appointmentno setter, this skips PropertyModify and the existence check
			 ' and writes the key field directly.
			 Dim haschanged as Boolean
			If isloadedAppointment() Then
				' Appointment is already loaded at this point, so this read does not trigger a
				' load.
				If Not Appointment Is ob Then
					haschanged = True
				Else
					haschanged =  False
				End If
			Else
				haschanged  = True
			End If
			_Appointment = ob
			If ob Is Nothing Then
				_appointmentno = Nothing
			ElseIf _appointmentno.HasValue AndAlso _appointmentno = ob.__primarykey Then
				haschanged = False
			Else
				' Convert.ToInt32 throws if ob's key cannot be converted to an integer.
				_appointmentno= Convert.ToInt32(ob.__primarykey)
				haschanged = True
			End If
			If haschanged Then
				Me.PropertyHasChanged("appointmentno")
			End If
		End Sub
					
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property resourceno() as Nullable(Of Integer)
			Get
				Return _resourceno
			End Get
			Set
				' Same rules as appointmentno: 0 becomes Nothing, and the existence check runs
				' before anything changes.
				If value = 0 Then value = nothing
				Dim haschanged as Boolean = false
				value = DirectCast(Me.PropertyModify("resourceno", value),Nullable(Of Integer))
				If Not value.HasValue Then
					If _resourceno.HasValue Then
						haschanged = True
					End If
				Else
					If Not value.Equals(_resourceno) Then 
						haschanged = True
					End If
				End If
				If haschanged Then
					If _ddx IsNot Nothing Then
						If value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
							If Not _ddx.Exists(Of melredor.Common.C_Sched_Resource)(value) Then
								Throw New melredor.DatabaseNotFoundException(string.Format("C_SCHED_RESOURCE #{0} Does Not Exist In Database [C_Sched_Aptmnt_Resource]", value))
							End If
						End If
					End If
					Me._Resource = Nothing
					Me._resourceno = value
					Me.PropertyHasChanged("resourceno")
				End If
			End Set
		End Property
		
		Private _Resource as melredor.Common.C_Sched_Resource = Nothing	
		''' <summary>
		''' FOREIGN TABLE: C_SCHED_RESOURCE </summary>
		''' <remarks>Relates by C_Sched_Aptmnt_Resource.resourceno -> C_Sched_Resource.resourceno </remarks>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		<System.ComponentModel.Browsable(true)> _
		<JsonIgnore()> _
		Public Overridable ReadOnly Property Resource as melredor.Common.C_Sched_Resource
			Get
				If Not _resourceno.HasValue Then
					Return Nothing
				ElseIf _Resource Is Nothing Then
					If __AutoLoad Then
						loadResource
					Else
						Throw New Exception("Attempted to access Resource before calling loadResource [C_SCHED_RESOURCE]")
					End If
				End If
				Return _Resource
			End Get
		End Property
		''' <summary>
		''' __NiceID Property, Convert to String the Return the column value for the Table Primary Key. 
		''' </summary>
		Public readonly Property resourceno_NiceID() as String
			Get
				If Not resourceno.HasValue Then Return Nothing
				Return resourceno.ToString
			End Get
		End Property
		''' <summary>
		''' Returns TRUE if the property Resource is set, does not lazy load data
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function isloadedResource() as Boolean
			Return Not (_Resource is Nothing)
		End Function
		''' <summary>
		''' Clears the Loaded Relationship Object Resource and will GC collect
		''' </summary>
		''' <remarks></remarks>
		Public Sub unloadResource()
			_Resource = Nothing
		End Sub
		''' <summary>
		''' Loads the related object Resource if the DataContext is available
		''' </summary>
		''' <param name="reload"> if object is already loaded, reload data from the database</param>
		''' <param name="cached"> lookup using the cache or database</param>
		''' <remarks></remarks>
		Public Sub loadResource(optional reload as Boolean = False, optional cached as Boolean = False) 	
			If Not Me._ddx Is Nothing Then
				If _resourceno.HasValue Then
					' Same reload conditions as loadAppointment.
					If _Resource Is Nothing OrElse reload OrElse (_Resource) IsNot Nothing AndAlso _Resource.__primarykey <> _resourceno Then
						If cached Then
							_Resource = _ddx.LoadCached(Of melredor.Common.C_Sched_Resource)(_resourceno)
						Else
							_Resource = _ddx.Load(Of melredor.Common.C_Sched_Resource)(_resourceno)
						End If
					End If
				Else
					_Resource = Nothing
				End If
				Return
			End If
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadResource")
		End Sub
		''' <summary>
		''' Sets the related object Resource, and will update the primary key Resourceno
		''' </summary>
		''' <param name="ob"></param>
		''' <remarks></remarks>
		Public Sub setResource(ob as melredor.Common.C_Sched_Resource) 	
			 Dim haschanged as Boolean
			If isloadedResource() Then
				If Not Resource Is ob Then
					haschanged = True
				Else
					haschanged =  False
				End If
			Else
				haschanged  = True
			End If
			_Resource = ob
			If ob Is Nothing Then
				_resourceno = Nothing
			ElseIf _resourceno.HasValue AndAlso _resourceno = ob.__primarykey Then
				haschanged = False
			Else
				_resourceno= Convert.ToInt32(ob.__primarykey)
				haschanged = True
			End If
			If haschanged Then
				Me.PropertyHasChanged("resourceno")
			End If
		End Sub
					
		#End Region
		
		#Region " "
		
		''' <summary>
		''' These names and types are what DDbase.SanitizeDictionary checks against, so keep them in
		''' step with the properties.
		''' </summary>
		private shared Function _Fields() as Dictionary(Of String, System.Type)
			Dim d as New Dictionary(Of String, System.Type)(3)
			d("appresno") = GetType(Integer)
			d("appointmentno") = GetType(Nullable(Of Integer))
			d("Appointment") = GetType(Nullable(Of Integer))
			d("resourceno") = GetType(Nullable(Of Integer))
			d("Resource") = GetType(Nullable(Of Integer))
			Return d
		End Function
		''' <summary>
		''' Sanitizes the dictionary by removing invalid objects from the dictionary, and makes sure all fields are valid in the dictionary
		''' </summary>
		''' <param name="dict"> the dictionary to look at, based on reflection off of the properties</param>
		''' <returns>the dictionary sanitized</returns>
		Public shared Function _SanitizeDictionary(dict as Dictionary(Of String,Object)) as Dictionary(Of String,Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' loads the current object state from the dictionary
		''' </summary>
		''' <param name="dict"> the dictionary to read the values from</param>
		''' <param name="sanitize"> sanitize the dictionary before reading</param>
		Public Overrides Sub _FromDictionary(dict as Dictionary(Of String,Object), optional sanitize as Boolean = False)
			' Fields are written directly here: no PropertyModify, no change notification, no
			' existence check and no zero-to-Nothing mapping, so a 0 key stays 0. Cached related
			' objects are kept even when the key changes.
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim ob as Object = Nothing
			' A missing key leaves the field unchanged. DBNull clears it, which for the Integer
			' appresno means 0.
			If dict.TryGetValue("appresno", ob) Then
				If ob Is DBNull.Value Then
					_appresno = Nothing
				Else
					_appresno = CInt(ob)
				End If
			End If
			If dict.TryGetValue("appointmentno", ob) Then
				If ob Is DBNull.Value Then
					_appointmentno = Nothing
				Else
					' A boxed Integer unboxes to Nullable(Of Integer). A value of another type,
					' such as a Long, throws InvalidCastException.
					_appointmentno = DirectCast(ob, Nullable(Of Integer))
				End If
			End If
			If dict.TryGetValue("resourceno", ob) Then
				If ob Is DBNull.Value Then
					_resourceno = Nothing
				Else
					_resourceno = DirectCast(ob, Nullable(Of Integer))
				End If
			End If
		End Sub
		''' <summary>
		''' returns the disctionary from the current object state
		''' </summary>
		''' <returns>the dictionary representation based on the reflected fields and current object state</returns>
		Public Overrides Function _ToDictionary() as Dictionary(Of String,Object)
			' Null keys come out as Nothing, not DBNull.
			Dim output as New Dictionary(Of String,Object)(3)
			output("appresno") = _appresno
			output("appointmentno") = _appointmentno
			output("resourceno") = _resourceno
			Return output
		End Function
		
		
		''' <exclude />
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx as Dictionary(Of String,Integer))
			' Only columns named in colidx are read; all other fields keep their current values.
			' GetInt32 expects an integer column.
			Dim ido as Integer
			If colidx.TryGetValue("appresno", ido) Then
									If reader.IsDBNull(ido) Then
						_appresno = Nothing
					Else
						_appresno = reader.GetInt32(ido)
					End If
							End If
			If colidx.TryGetValue("appointmentno", ido) Then
									If reader.IsDBNull(ido) Then
						_appointmentno = Nothing
					Else
						_appointmentno = reader.GetInt32(ido)
					End If
							End If
			If colidx.TryGetValue("resourceno", ido) Then
									If reader.IsDBNull(ido) Then
						_resourceno = Nothing
					Else
						_resourceno = reader.GetInt32(ido)
					End If
							End If
					End Sub
		
		#End Region
	End Class
	
End Namespace
