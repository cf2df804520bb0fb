' Maps one row of the ST_ORDER_LNKDETAILJOBCARD table, keyed by joborderlinkno, that links an
' order detail to a job card and a job detail through three nullable foreign keys. Each foreign
' key follows one pattern. Its setter turns 0 into null, checks that the target row exists through
' the attached context, and drops the cached related object. A navigation property loads that
' object on demand, and load, unload, isloaded and set methods work around it. Rows come in
' through _FromSQLReader or _FromDictionary, which write the backing fields directly, and go out
' through _ToDictionary.
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization


Namespace DD.Stock
<Serializable>
<DataContract()>
Public Class St_Order_Lnkdetailjobcard
	Inherits DDbase
	
	Sub New()
		MyBase.New
	End Sub
	
	
	''' <summary>
	''' Table and key metadata; IgnoreDataMember keeps these out of data contract serialization.
	''' </summary>
	<IgnoreDataMember()>
	Overrides  ReadOnly Property __table As String
		Get
			Return "ST_ORDER_LNKDETAILJOBCARD"
		End Get
	End Property
	
	''' <summary>
	''' The setter goes through CInt and then the joborderlinkno setter, so a value that cannot
	''' convert to Integer throws, and a real change raises a change notice.
	''' </summary>
	<IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return joborderlinkno
		End Get
		Set(ByVal value As Object)
			joborderlinkno = CInt(value)
		End Set
	End Property
	
	<IgnoreDataMember()>
	Public Overrides Readonly Property __pkcolname As String
		Get
			Return "joborderlinkno"
		End Get
	End Property
	
	
	Public ReadOnly Property joborderlinkno_NiceID As String
		Get
			Return joborderlinkno.ToString
		End Get
	End Property
	
	Private _joborderlinkno As Integer
	<DataMember()>
	Public Overridable Property joborderlinkno As Integer
		Get
			Return Me._joborderlinkno
		End Get
		Set(value As Integer)
			' The value returned by PropertyModify, not the one passed in, is what gets compared
			' and stored. The notice fires only when it differs from the field. Unlike the foreign
			' keys, 0 is kept as is.
			Dim dirty As Boolean = False
			value = CInt(Me.PropertyModify("joborderlinkno", value))
			If Me._joborderlinkno <> value Then
				dirty = True
			End If
			If dirty Then
				Me._joborderlinkno = value
				Me.PropertyHasChanged("joborderlinkno")
			End If
		End Set
	End Property
	
	Private _orderdetailno As Integer?
	<DataMember()>
	Public Overridable Property orderdetailno As Integer?
		Get
			Return Me._orderdetailno
		End Get
		Set(value As Integer?)
			Dim dirty As Boolean
			' Comparing a null Integer? with 0 gives null, which If treats as False. So null stays
			' null while 0 becomes null, and setting 0 on a row whose orderdetailno is already
			' null raises no change.
			If value = 0 Then
				value = Nothing
			End If
			dirty = False
			value = CType(Me.PropertyModify("orderdetailno", value), Integer?)
			' A null result counts as a change only if a key was held; otherwise Equals decides.
			' For example, 5 against a stored 5 is no change, while 5 against null is.
			If value Is Nothing Then
				If Me._orderdetailno.HasValue Then
					dirty = True
				End If
			ElseIf Not value.Equals(Me._orderdetailno) Then
				dirty = True
			End If
			If dirty Then
				' The existence lookup runs only when a context is attached, the new key is not
				' null, the context is not loading and __checkForeignExists is on. A missing
				' ST_ORDER_DETAIL row throws before any field changes.
				If Me._ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso Not Me._ddx.Exists(Of Global.melredor.Stock.St_Order_Detail)(value) Then
					Throw New DatabaseNotFoundException(String.Format("ST_ORDER_DETAIL #{0} Does Not Exist In Database [St_Order_Lnkdetailjobcard]", value))
				End If
				' Dropping the cached object makes the next Orderdetail read load the row for the
				' new key instead of returning the old one.
				Me._Orderdetail = Nothing
				Me._orderdetailno = value
				Me.PropertyHasChanged("orderdetailno")
			End If
		End Set
	End Property
	
	Private _Orderdetail As Global.melredor.Stock.St_Order_Detail = Nothing
	<Browsable(True)>
	<Newtonsoft.Json.JsonIgnore()>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Orderdetail As Global.melredor.Stock.St_Order_Detail
		Get
			' A null key means there is no related row, so Nothing is returned without touching
			' the context.
			If Me._orderdetailno Is Nothing Then
				Return Nothing
			End If
			
			If Me._Orderdetail Is Nothing Then
				' With __AutoLoad on, the first read tries to load. If no context is attached,
				' loadOrderdetail returns quietly and this getter gives Nothing even though
				' orderdetailno is set. With __AutoLoad off, callers must call loadOrderdetail
				' first or this throws.
				If Me.__AutoLoad Then
					Me.loadOrderdetail()
				Else
					Throw New Exception("Attempted to access Orderdetail before calling loadOrderdetail [ST_ORDER_DETAIL]")
				End If
			End If
			Return Me._Orderdetail
		End Get
	End Property
	
	''' <summary>
	''' A null key gives Nothing rather than an empty string.
	''' </summary>
	Public ReadOnly Property orderdetailno_NiceID As String
		Get
			if Me.orderdetailno Is Nothing Then
				Return Nothing
			Else
				Return Me.orderdetailno.ToString
			End If
		End Get
	End Property
	
	Function isloadedOrderdetail() As Boolean
		If Me._Orderdetail Is Nothing Then
			return False
		End If
		Return True
	End Function
	
	Public Sub unloadOrderdetail()
		Me._Orderdetail = nothing
	End Sub
	
	''' <summary>
	''' reload forces a fresh fetch even when an object is already held; cached chooses the
	''' context's LoadCached over Load.
	''' </summary>
	Public Sub loadOrderdetail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim parent As melredor.MelreDorContext  =  Me._ddx
		If parent Is Nothing Then
			' Without a context, auto-load mode treats loading as a no-op, while explicit mode
			' throws.
			If me.__AutoLoad Then
				Return
			Else
				Throw new Exception("_ddx DataContext not set - loadOrderdetail")
			End If
		End If
		
		If Not Me.orderdetailno Is Nothing Then
			If Not Me._Orderdetail Is Nothing Then	
				If reload = false Then
					' Not a <> b means a = b, so without reload this returns early only when the
					' held object's key already equals orderdetailno. An object with a different
					' key is replaced.
					If Me._Orderdetail Is Nothing OrElse Not CType(Me._Orderdetail, St_Order_Detail).__primarykey <> Me.orderdetailno Then
						return
					End If
				End If
			End If
			If cached
				Me._Orderdetail = parent.LoadCached(Of melredor.Stock.St_Order_Detail)(Me.orderdetailno)
			Else
				Me._Orderdetail = parent.Load(Of melredor.Stock.St_Order_Detail)(Me.orderdetailno)
			End If
		Else
			' A null key clears any held object.
			Me._Orderdetail = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Attaches an object already in hand and copies its key into orderdetailno directly, so
	''' neither PropertyModify nor the existence check runs.
	''' </summary>
	Public Sub setOrderdetail(Byval ob As Global.melredor.Stock.St_Order_Detail)
		Dim dirty As Boolean
		
		If Me.isloadedOrderdetail() Then
			If Not Me.Orderdetail Is ob Then
				dirty = True
			Else
				dirty = False
			End If
		Else
			dirty = True
		End If
		
		Me._Orderdetail = ob
		If ob Is Nothing Then
			Me._orderdetailno  = Nothing
		Else
			' An unchanged key suppresses the notice even when a different instance is attached.
			' With orderdetailno 5, an object with key 5 swaps the reference silently, while one
			' with key 7 stores 7 and raises the notice. When ob is Nothing, the comparison above
			' decides.
			If Not Me._orderdetailno  Is Nothing AndAlso  Me._orderdetailno = CType(ob, St_Order_Detail).__primarykey Then
				dirty = False
			Else
				Me._orderdetailno = Convert.ToInt32(CType(ob, St_Order_Detail).__primarykey)
				dirty = True
			End If
		End If
		If dirty 
			Me.PropertyHasChanged("orderdetailno")
		End If
			
	End Sub	
	
	Private _jobcardno As Integer?
	''' <summary>
	''' jobcardno follows the same rules as orderdetailno. 0 becomes null, PropertyModify may alter
	''' the value, and a non-null key is checked against JOBCARD when a context is attached and not
	''' loading.
	''' </summary>
	<DataMember()>
	Public Overridable Property jobcardno As Integer?
		Get
			Return Me._jobcardno
		End Get
		Set(value As Integer?)
			Dim dirty As Boolean
			If value = 0 Then
				value = Nothing
			End If
			dirty = False
			value = CType(Me.PropertyModify("jobcardno", value), Integer?)
			If value Is Nothing Then
				If Me._jobcardno.HasValue Then
					dirty = True
				End If
			ElseIf Not value.Equals(Me._jobcardno) Then
				dirty = True
			End If
			If dirty Then
				If Me._ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso Not Me._ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(value) Then
					Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [St_Order_Lnkdetailjobcard]", value))
				End If
				' Clearing _Jobcard forces the Jobcard getter or loadJobcard to fetch the row for
				' the new key.
				Me._Jobcard = Nothing
				Me._jobcardno = value
				Me.PropertyHasChanged("jobcardno")
			End If
		End Set
	End Property
	
	Private _Jobcard As Global.melredor.Jobcard_.Jobcard = Nothing
	<Newtonsoft.Json.JsonIgnore()>
	<Browsable(True)>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Jobcard As Global.melredor.Jobcard_.Jobcard
		Get
			If Me._jobcardno Is Nothing Then
				Return Nothing
			End If
			
			' This uses the same load-on-read rule as Orderdetail: auto-load tries loadJobcard and
			' may still return Nothing without a context, otherwise it throws.
			If Me._Jobcard Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadJobcard()
				Else
					Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
				End If
			End If
			Return Me._Jobcard
		End Get
	End Property
	
	Public ReadOnly Property jobcardno_NiceID As String
		Get
			if Me.jobcardno Is Nothing Then
				Return Nothing
			Else
				Return Me.jobcardno.ToString
			End If
		End Get
	End Property
	
	Function isloadedJobcard() As Boolean
		If Me._Jobcard Is Nothing Then
			return False
		End If
		Return True
	End Function
	
	Public Sub unloadJobcard()
		Me._Jobcard = nothing
	End Sub
	
	Public Sub loadJobcard(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim parent As melredor.MelreDorContext  =  Me._ddx
		If parent Is Nothing Then
			If me.__AutoLoad Then
				Return
			Else
				Throw new Exception("_ddx DataContext not set - loadJobcard")
			End If
		End If
		
		If Not Me.jobcardno Is Nothing Then
			If Not Me._Jobcard Is Nothing Then	
				If reload = false Then
					' As in loadOrderdetail, the early return happens only when reload is False
					' and the held Jobcard's key equals jobcardno.
					If Me._Jobcard Is Nothing OrElse Not CType(Me._Jobcard, Global.melredor.DD.Jobcard_.Jobcard).__primarykey <> Me.jobcardno Then
						return
					End If
				End If
			End If
			If cached
				Me._Jobcard = parent.LoadCached(Of melredor.Jobcard_.Jobcard)(Me.jobcardno)
			Else
				Me._Jobcard = parent.Load(Of melredor.Jobcard_.Jobcard)(Me.jobcardno)
			End If
		Else
			Me._Jobcard = Nothing
		End If
	End Sub
	
	Public Sub setJobcard(Byval ob As Global.melredor.Jobcard_.Jobcard)
		Dim dirty As Boolean
		
		If Me.isloadedJobcard() Then
			If Not Me.Jobcard Is ob Then
				dirty = True
			Else
				dirty = False
			End If
		Else
			dirty = True
		End If
		
		Me._Jobcard = ob
		If ob Is Nothing Then
			Me._jobcardno  = Nothing
		Else
			' Matching keys leave the notice off; a new key is converted with Convert.ToInt32,
			' stored and announced.
			If Not Me._jobcardno  Is Nothing AndAlso  Me._jobcardno = CType(ob, Global.melredor.DD.Jobcard_.Jobcard).__primarykey Then
				dirty = False
			Else
				Me._jobcardno = Convert.ToInt32(CType(ob, Global.melredor.DD.Jobcard_.Jobcard).__primarykey)
				dirty = True
			End If
		End If
		If dirty 
			Me.PropertyHasChanged("jobcardno")
		End If
			
	End Sub	
	
	''' <summary>
	''' This third foreign key points to JOBDETAILS and uses the same zero-to-null, existence check
	''' and cache-clearing rules as the other two.
	''' </summary>
	Private _jobdetailno As Integer?
	<DataMember()>
	Public Overridable Property jobdetailno As Integer?
		Get
			Return Me._jobdetailno
		End Get
		Set(value As Integer?)
			Dim dirty As Boolean
			If value = 0 Then
				value = Nothing
			End If
			dirty = False
			value = CType(Me.PropertyModify("jobdetailno", value), Integer?)
			If value Is Nothing Then
				If Me._jobdetailno.HasValue Then
					dirty = True
				End If
			ElseIf Not value.Equals(Me._jobdetailno) Then
				dirty = True
			End If
			If dirty Then
				If Me._ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso Not Me._ddx.Exists(Of Global.melredor.Jobcard_.Jobdetails)(value) Then
					Throw New DatabaseNotFoundException(String.Format("JOBDETAILS #{0} Does Not Exist In Database [St_Order_Lnkdetailjobcard]", value))
				End If
				Me._Jobdetail = Nothing
				Me._jobdetailno = value
				Me.PropertyHasChanged("jobdetailno")
			End If
		End Set
	End Property
	
	Private _Jobdetail As Global.melredor.Jobcard_.Jobdetails = Nothing
	<Browsable(True)>
	<Newtonsoft.Json.JsonIgnore()>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Jobdetail As Global.melredor.Jobcard_.Jobdetails
		Get
			If Me._jobdetailno Is Nothing Then
				Return Nothing
			End If
			
			' Loads on first read under __AutoLoad, otherwise throws until loadJobdetail has been
			' called.
			If Me._Jobdetail Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadJobdetail()
				Else
					Throw New Exception("Attempted to access Jobdetail before calling loadJobdetail [JOBDETAILS]")
				End If
			End If
			Return Me._Jobdetail
		End Get
	End Property
	
	Public ReadOnly Property jobdetailno_NiceID As String
		Get
			if Me.jobdetailno Is Nothing Then
				Return Nothing
			Else
				Return Me.jobdetailno.ToString
			End If
		End Get
	End Property
	
	Function isloadedJobdetail() As Boolean
		If Me._Jobdetail Is Nothing Then
			return False
		End If
		Return True
	End Function
	
	Public Sub unloadJobdetail()
		Me._Jobdetail = nothing
	End Sub
	
	Public Sub loadJobdetail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim parent As melredor.MelreDorContext  =  Me._ddx
		If parent Is Nothing Then
			If me.__AutoLoad Then
				Return
			Else
				Throw new Exception("_ddx DataContext not set - loadJobdetail")
			End If
		End If
		
		If Not Me.jobdetailno Is Nothing Then
			If Not Me._Jobdetail Is Nothing Then	
				If reload = false Then
					' The early return happens only when reload is False and the held Jobdetails
					' key already equals jobdetailno.
					If Me._Jobdetail Is Nothing OrElse Not CType(Me._Jobdetail, Global.melredor.DD.Jobcard_.Jobdetails).__primarykey <> Me.jobdetailno Then
						return
					End If
				End If
			End If
			If cached
				Me._Jobdetail = parent.LoadCached(Of melredor.Jobcard_.Jobdetails)(Me.jobdetailno)
			Else
				Me._Jobdetail = parent.Load(Of melredor.Jobcard_.Jobdetails)(Me.jobdetailno)
			End If
		Else
			Me._Jobdetail = Nothing
		End If
	End Sub
	
	Public Sub setJobdetail(Byval ob As Global.melredor.Jobcard_.Jobdetails)
		Dim dirty As Boolean
		
		If Me.isloadedJobdetail() Then
			If Not Me.Jobdetail Is ob Then
				dirty = True
			Else
				dirty = False
			End If
		Else
			dirty = True
		End If
		
		Me._Jobdetail = ob
		If ob Is Nothing Then
			Me._jobdetailno  = Nothing
		Else
			' As in setOrderdetail, only a key change raises the notice for jobdetailno.
			If Not Me._jobdetailno  Is Nothing AndAlso  Me._jobdetailno = CType(ob, Global.melredor.DD.Jobcard_.Jobdetails).__primarykey Then
				dirty = False
			Else
				Me._jobdetailno = Convert.ToInt32(CType(ob, Global.melredor.DD.Jobcard_.Jobdetails).__primarykey)
				dirty = True
			End If
		End If
		If dirty 
			Me.PropertyHasChanged("jobdetailno")
		End If
			
	End Sub	
	
	''' <summary>
	''' Builds the name-to-type map handed to DDbase.SanitizeDictionary. Besides the four key
	''' columns it lists the three navigation names, each typed Integer?. The constructor argument 4
	''' is only an initial capacity, so the map grows to hold all seven entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim d As New Dictionary(Of String, Type)(4)
		d("joborderlinkno") = GetType(Global.System.Int32)
		d("orderdetailno") = GetType(Global.System.Int32?)
		d("Orderdetail") = GetType(Integer?)
		d("jobcardno") = GetType(Global.System.Int32?)
		d("Jobcard") = GetType(Integer?)
		d("jobdetailno") = GetType(Global.System.Int32?)
		d("Jobdetail") = GetType(Integer?)
		
		Return d
	End Function
	
	''' <summary>
	''' Shadows hides any base member with this name. The sanitizing itself is done by
	''' DDbase.SanitizeDictionary using this class's field map.
	''' </summary>
	Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	
	''' <summary>
	''' Writes the backing fields directly, so no PropertyModify, existence check or change notice
	''' runs, and cached related objects are left as they are. A key absent from dict leaves its
	''' field unchanged.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object),Optional ByVal sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		
		Dim o As Object = Nothing
		If dict.TryGetValue("joborderlinkno", o) Then
			If o Is DBNull.Value Then
				' Assigning Nothing to the non-nullable Integer field stores 0.
				Me._joborderlinkno = Nothing
			Else
				Me._joborderlinkno = CInt(o)
			End If
		End If
		If dict.TryGetValue("orderdetailno", o) Then
			If o Is DBNull.Value Then
				Me._orderdetailno = Nothing
			Else
				' Other values go through CType to Integer?, so a value that cannot convert
				' throws.
				Me._orderdetailno = CType(o, Integer?)
			End If
		End If
		If dict.TryGetValue("jobcardno", o) Then
			If o Is DBNull.Value Then
				Me._jobcardno = Nothing
			Else
				Me._jobcardno = CType(o, Integer?)
			End If
		End If
		If dict.TryGetValue("jobdetailno", o) Then
			If o Is DBNull.Value Then
				Me._jobdetailno = Nothing
			Else
				Me._jobdetailno = CType(o, Integer?)
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Only the four key fields are written. Null foreign keys are stored as Nothing rather than
	''' DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(4)
		dict("joborderlinkno") = Me._joborderlinkno
		dict("orderdetailno") = Me._orderdetailno
		dict("jobcardno") = Me._jobcardno
		dict("jobdetailno") = Me._jobdetailno
		
		Return dict
	End Function
	
	''' <summary>
	''' colidx maps column names to reader ordinals, and columns absent from it leave their fields
	''' unchanged. Each non-null value is read with GetInt32, so the column must hold a 32-bit
	''' integer. Like _FromDictionary, this bypasses the property setters.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As dictionary(Of String,Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("joborderlinkno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._joborderlinkno = Nothing
			Else
				Me._joborderlinkno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("orderdetailno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._orderdetailno = Nothing
			Else
				Me._orderdetailno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("jobcardno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._jobcardno = Nothing
			Else
				Me._jobcardno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("jobdetailno", idx) Then
			If reader.IsDBNull(idx) Then
				Me._jobdetailno = Nothing
			Else
				Me._jobdetailno = reader.GetInt32(idx)
			End If
		End If
		
	End Sub
	
	
End Class
End Namespace
