' Holds one row of the JOBDETAILS table as an object, with one property per column and a lazily
' loaded related object for each foreign key. Every public setter follows the same path: it clamps
' decimals or cuts strings to 255 characters, passes the value through PropertyModify, and stores
' it and calls PropertyHasChanged only when the result differs from what is held. Foreign-key
' setters also drop the cached related object and can check the target row through the shared _ddx
' context, unless that context is loading. The loadX, setX, isloadedX and unloadX methods manage
' each cached object against its id field. _FromSQLReader and _FromDictionary fill the private
' fields directly, and _ToDictionary writes them back out under the same keys.
Imports System.Runtime.Serialization

Namespace DD.Jobcard_
''' <summary>
''' Only members marked DataMember are written by data-contract serialization. The table metadata
''' and every navigation property are marked IgnoreDataMember, so a serialized line carries its ids
''' and scalar values but none of the related objects.
''' </summary>
<Serializable, DataContract> Public Class Jobdetails
    Inherits DDbase


	''' <summary>
	''' This is the table name this entity reports to the DDbase machinery. It is excluded from
	''' serialization so it never travels with the data.
	''' </summary>
	<IgnoreDataMember> Overrides ReadOnly Property __table As String
		Get
			Return "JOBDETAILS"
		End Get
	End Property

	''' <summary>
	''' Exposes the key as Object for generic code. The setter assigns through the public
	''' jobdetailno property, so it runs PropertyModify and raises change notification exactly like
	''' a direct assignment. A value that cannot be converted to Integer fails at that assignment.
	''' </summary>
	<IgnoreDataMember> Overrides Property __primarykey As Object
		Get
			Return Me.jobdetailno
		End Get
		Set(value As Object)
			Me.jobdetailno = value
		End Set
	End Property


	''' <summary>
	''' This column name must stay in step with __primarykey and with the "jobdetailno" key used by
	''' _Fields, the dictionary methods and the reader.
	''' </summary>
	<IgnoreDataMember> Overrides ReadOnly Property __pkcolname As String
		Get
			Return "jobdetailno"
		End Get
	End Property

    ''' <summary>
    ''' The key is a plain Integer, so this always returns text. It never returns Nothing, unlike
    ''' the NiceID properties of the nullable foreign keys.
    ''' </summary>
    Public ReadOnly Property jobdetailno_NiceID As String
      Get
      Return Me.jobdetailno.ToString
      End Get
    End Property

    Private _jobdetailno As Integer	 ' int 
    ''' <summary>
    ''' All simple setters in this class share this shape. PropertyModify runs first, the result is
    ''' compared with the stored field, and only a real difference stores the value and raises
    ''' PropertyHasChanged. Assigning 5 twice therefore raises one notification, not two.
    ''' </summary>
    <DataMember> Public Overridable Property jobdetailno As Integer
        Get
            Return _jobdetailno
        End Get
		Set(value As Integer)
			Dim __changed As Boolean = False
			' The comparison below uses what PropertyModify returns, not the caller's value. If
			' the hook maps the input back to the current value, no change is recorded.
			value = Me.PropertyModify("jobdetailno", value)

			If Me._jobdetailno <> value Then
				__changed = True
			End If

			If __changed Then
				Me._jobdetailno = value
				Me.PropertyHasChanged("jobdetailno")
			End If
		End Set
	End Property

    ''' <summary>
    ''' branchno follows the same plain-integer pattern as jobdetailno. It has no range check and no
    ''' foreign-key lookup.
    ''' </summary>
    Private _branchno As Integer	 ' int
    <DataMember> Public Overridable Property branchno As Integer
        Get
            Return _branchno
        End Get
		Set(value As Integer)
			Dim __changed As Boolean = False
			value = Me.PropertyModify("branchno", value)

			If Me._branchno <> value Then
				__changed = True
			End If

			If __changed Then
				Me._branchno = value
				Me.PropertyHasChanged("branchno")
			End If
		End Set
	End Property

    Private _costprice As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' The decimal setters clamp to the limits of a (12,2) column before anything else. An
    ''' over-range value is silently replaced by the bound, so the setter does not throw.
    ''' </summary>
    <DataMember> Public Overridable Property costprice As Decimal
        Get
            Return _costprice
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			' The bounds come from Main for precision 12 and scale 2. Clamping is skipped while
			' the context is loading, which keeps stored values exactly as read. With no context
			' attached, clamping always applies.
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			' This is the lower bound, applied under the same loading rule. A large negative input
			' ends up at Main's minimum rather than being rejected.
			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			' Clamping happens before PropertyModify. The hook sees an in-range value, but nothing
			' re-clamps whatever the hook returns.
			value = Me.PropertyModify("costprice", value)

			If Me._costprice <> value Then
				__changed = True
			End If

			If __changed Then
				Me._costprice = value
				Me.PropertyHasChanged("costprice")
			End If
		End Set
	End Property

    Private _description As String	 ' varchar(255) 
    ''' <summary>
    ''' String setters cut to the column width, then compare with null awareness. Nothing and text
    ''' are treated as different values.
    ''' </summary>
    <DataMember> Public Overridable Property description As String
        Get
            Return _description
        End Get
		Set(value As String)
			Dim __changed As Boolean = False
			' Input longer than 255 characters keeps only its first 255. For example, a
			' 300-character value stores characters 0 through 254. __changed is forced to True, so
			' a notification fires even if the truncated text equals what is already stored.
			If (value IsNot Nothing) AndAlso (value.Length > 255) Then
				value = value.Substring(0, 255)
				__changed = True
			End If


			value = Me.PropertyModify("description", value)
			' Nothing replacing Nothing is not a change, while Nothing replacing text is. When the
			' new value is text, String.Equals returns False against a Nothing field, which counts
			' as a change.
			If value Is Nothing Then
				If Me._description IsNot Nothing Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._description) Then
				__changed = True
			End If

			If __changed Then
				Me._description = value
				Me.PropertyHasChanged("description")
			End If
		End Set
	End Property

    Private _discount_amt As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' Clamped with the same (12,2) bounds and loading rule as costprice.
    ''' </summary>
    <DataMember> Public Overridable Property discount_amt As Decimal
        Get
            Return _discount_amt
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			value = Me.PropertyModify("discount_amt", value)

			If Me._discount_amt <> value Then
				__changed = True
			End If

			If __changed Then
				Me._discount_amt = value
				Me.PropertyHasChanged("discount_amt")
			End If
		End Set
	End Property

    Private _discount_perc As Decimal	 ' decimal (12,4)
    ''' <summary>
    ''' This percentage uses the (12,4) bounds from Main. Its limits differ from the (12,2) money
    ''' columns, so copying a clamp line from another property would change its range.
    ''' </summary>
    <DataMember> Public Overridable Property discount_perc As Decimal
        Get
            Return _discount_perc
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 4)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 4)
				End If
			End If
			value = Me.PropertyModify("discount_perc", value)

			If Me._discount_perc <> value Then
				__changed = True
			End If

			If __changed Then
				Me._discount_perc = value
				Me.PropertyHasChanged("discount_perc")
			End If
		End Set
	End Property

    Private _editdate As DateTime?	 ' datetime 
    ''' <summary>
    ''' The datetime column has no range clamp. It only goes through PropertyModify and the nullable
    ''' comparison below.
    ''' </summary>
    <DataMember> Public Overridable Property editdate As DateTime?
        Get
            Return _editdate
        End Get
		Set(value As DateTime?)
			Dim __changed As Boolean = False


			value = Me.PropertyModify("editdate", value)
			' An empty value replacing a set date is a change, and empty replacing empty is not.
			' Otherwise Nullable.Equals compares the underlying DateTime values.
			If Not value.HasValue Then
				If Me._editdate.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._editdate) Then
				__changed = True
			End If

			If __changed Then
				Me._editdate = value
				Me.PropertyHasChanged("editdate")
			End If
		End Set
	End Property

	' FK to JOBCARD
	Private _Job As Global.melredor.Jobcard_.Jobcard = Nothing

    ''' <summary>
    ''' This id holds the job the line belongs to. Nothing means no job; the setter never stores 0.
    ''' </summary>
    Private _jobno As Integer? ' int
    ''' <summary>
    ''' The foreign-key setters all share this sequence: normalise 0 to Nothing, run PropertyModify,
    ''' compare, optionally verify the target row exists, drop the cached object, store, then
    ''' notify.
    ''' </summary>
    <DataMember> Public Overridable Property jobno As Integer?
        Get
            Return _jobno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			' 0 and Nothing both mean "no job". Assigning 0 stores Nothing, so clearing the link
			' by writing 0 behaves the same as writing Nothing.
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			' PropertyModify runs after the 0-to-Nothing step. A hook can still return 0, and that
			' 0 would then be stored as given.
			value = Me.PropertyModify("jobno", value)
			If Not value.HasValue Then
				If Me._jobno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._jobno) Then
				__changed = True
			End If

			If __changed Then
				' The existence check runs only when all four conditions hold: a context is
				' attached, the new value is non-empty, the context is not loading, and
				' __checkForeignExists is set. Clearing the link or assigning during a load never
				' queries the database.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						' If the job row is missing, DatabaseNotFoundException is thrown before
						' any field is touched. The line then keeps its previous jobno and cached
						' Job.
						If Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(value) Then
							Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The cached Job is dropped so that the next read of Job loads the row for the new
				' id instead of returning the old object.
				Me._Job = Nothing
				Me._jobno = value
				Me.PropertyHasChanged("jobno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing when there is no jobno. With __AutoLoad on, it loads the job on
    ''' first use; with it off, it throws, so such callers must call loadJob first. JsonIgnore and
    ''' IgnoreDataMember keep the related object out of both serializers.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Job As Global.melredor.Jobcard_.Jobcard
	  Get
			' With no id the getter returns Nothing without consulting the context or __AutoLoad.
			If Not _jobno.HasValue Then
				Return Nothing
			End If

			If _Job Is Nothing Then
				' If __AutoLoad is on but no context is attached, loadJob returns quietly. This
				' getter then returns Nothing even though jobno holds a value.
				If Me.__AutoLoad Then
					Me.loadJob()
				Else
					Throw New System.Exception("Attempted to access Job before calling loadJob [JOBCARD]")
				End If
			End If
			Return _Job

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no job, otherwise the id as text. For example, jobno 42 gives
    ''' "42".
    ''' </summary>
    Public ReadOnly Property jobno_NiceID As String
      Get
      If Not jobno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.jobno.ToString
      End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is currently held in _Job. It performs no load and never
    ''' touches the context.
    ''' </summary>
    Public Function isloadedJob() As Boolean
	  	If _Job Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    ''' <summary>
    ''' Drops the cached object but keeps jobno. The next Job read reloads the row under __AutoLoad,
    ''' or throws without it.
    ''' </summary>
    Public Sub unloadJob()
	  	_Job = Nothing
    End Sub

    ''' <summary>
    ''' Fills _Job for the current _jobno. reload forces a fresh fetch, and cached chooses
    ''' LoadCached over Load on the context.
    ''' </summary>
    Public Sub loadJob(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	' Without a context, __AutoLoad mode returns silently and leaves _Job unchanged. Otherwise
	  	' an exception is thrown.
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadJob")
	  		End If
	  	End If
		' With no id there is nothing to load. Any stale object is cleared so Job and isloadedJob
		' agree that there is no job.
		If Not _jobno.HasValue Then
			_Job = Nothing
			Return
		End If

	' A fetch is skipped only when reload is False and the held object's key equals _jobno, since
	' Not a <> b means equality. For example, if _Job holds key 7 and _jobno is 9, row 9 is loaded
	' even without reload.
	If _Job IsNot Nothing Then
	  		If Not reload Then
	  			If _Job IsNot Nothing AndAlso Not _Job.__primarykey <> _jobno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	' The two context calls differ only by name here; both receive the nullable id. Whatever
	  	' they return, including Nothing, replaces _Job.
	  	If cached Then
	  		_Job = _db.LoadCached(Of Global.melredor.Jobcard_.Jobcard)(_jobno)
	  	Else
	  		_Job = _db.Load(Of Global.melredor.Jobcard_.Jobcard)(_jobno)
	  	End If

    End Sub

    ''' <summary>
    ''' Links a Job object directly and copies its key into _jobno. This bypasses the jobno setter,
    ''' so there is no PropertyModify call, no 0-to-Nothing rule and no existence check.
    ''' </summary>
    Public Sub setJob(ByVal ob As Global.melredor.Jobcard_.Jobcard)
	  Dim changed As Boolean
	  		' First guess at whether anything changed. An unloaded link always counts as changed,
	  		' and a loaded one counts only when ob is a different reference.
	  		If isloadedJob Then
			' isloadedJob was true on this path, so reading Me.Job returns the held object without
			' triggering a load.
			If Not Me.Job Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  ' The object is stored before the key is synchronised. Passing Nothing therefore also
		  ' empties _Job.
		  _Job = ob
		  If ob Is Nothing Then
			  ' Clearing keeps the earlier guess. Clearing a link that was never loaded still
			  ' notifies "jobno", even if _jobno was already empty.
			  Me._jobno = Nothing
		  ElseIf Me._jobno IsNot Nothing AndAlso Me._jobno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' The key is converted with Convert.ToInt32. For example, with _jobno 7, a different
			  ' instance whose key is 7 takes the no-change branch and raises no notification, but
			  ' it still replaces _Job. An object with key 12 sets _jobno to 12 and notifies.
			  Me._jobno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		' The notification uses the column name "jobno", the same name the jobno setter raises, so
		' listeners see one kind of event whichever path changed the link.
		If changed Then
			  Me.PropertyHasChanged("jobno")
		  End If
    End Sub


    Private _linetotal_exc As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' linetotal_exc uses the same (12,2) clamp and loading exemption as costprice.
    ''' </summary>
    <DataMember> Public Overridable Property linetotal_exc As Decimal
        Get
            Return _linetotal_exc
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			value = Me.PropertyModify("linetotal_exc", value)

			If Me._linetotal_exc <> value Then
				__changed = True
			End If

			If __changed Then
				Me._linetotal_exc = value
				Me.PropertyHasChanged("linetotal_exc")
			End If
		End Set
	End Property

    Private _linetotal_inc As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' linetotal_inc uses the (12,2) bounds. The setter does not check it against linetotal_exc or
    ''' vatamount.
    ''' </summary>
    <DataMember> Public Overridable Property linetotal_inc As Decimal
        Get
            Return _linetotal_inc
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			value = Me.PropertyModify("linetotal_inc", value)

			If Me._linetotal_inc <> value Then
				__changed = True
			End If

			If __changed Then
				Me._linetotal_inc = value
				Me.PropertyHasChanged("linetotal_inc")
			End If
		End Set
	End Property

    Private _quantity As Decimal	 ' decimal (18,4)
    ''' <summary>
    ''' Quantities use the wider (18,4) bounds, so they accept more digits and decimal places than
    ''' the money columns.
    ''' </summary>
    <DataMember> Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			' The upper limit for an (18,4) column is applied unless the context is loading.
			If value > Main.MaxValuePrecisionScale(18, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(18, 4)
				End If
			End If

			If value < Main.MinValuePrecisionScale(18, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(18, 4)
				End If
			End If
			value = Me.PropertyModify("quantity", value)

			If Me._quantity <> value Then
				__changed = True
			End If

			If __changed Then
				Me._quantity = value
				Me.PropertyHasChanged("quantity")
			End If
		End Set
	End Property

    Private _quantity_allocated As Decimal	 ' decimal (18,4)
    ''' <summary>
    ''' quantity_allocated shares the (18,4) bounds with quantity. Nothing here compares the two
    ''' values.
    ''' </summary>
    <DataMember> Public Overridable Property quantity_allocated As Decimal
        Get
            Return _quantity_allocated
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(18, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(18, 4)
				End If
			End If

			If value < Main.MinValuePrecisionScale(18, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(18, 4)
				End If
			End If
			value = Me.PropertyModify("quantity_allocated", value)

			If Me._quantity_allocated <> value Then
				__changed = True
			End If

			If __changed Then
				Me._quantity_allocated = value
				Me.PropertyHasChanged("quantity_allocated")
			End If
		End Set
	End Property

    Private _serverno As Integer	 ' int
    ''' <summary>
    ''' A plain integer column with no range check or foreign-key lookup.
    ''' </summary>
    <DataMember> Public Overridable Property serverno As Integer
        Get
            Return _serverno
        End Get
		Set(value As Integer)
			Dim __changed As Boolean = False
			value = Me.PropertyModify("serverno", value)

			If Me._serverno <> value Then
				__changed = True
			End If

			If __changed Then
				Me._serverno = value
				Me.PropertyHasChanged("serverno")
			End If
		End Set
	End Property

	' FK to STOCK_UNIT_PRICE
	Private _Stock_Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing

    Private _stock_unitno As Integer? ' int 
    ''' <summary>
    ''' Same foreign-key pattern as jobno, with a target of Stock_Unit_Price. Its dictionary and
    ''' reader key is "stock_unit", not the property name.
    ''' </summary>
    <DataMember> Public Overridable Property stock_unitno As Integer?
        Get
            Return _stock_unitno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			' A 0 is normalised to Nothing, so an unset stock unit is always stored as empty.
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("stock_unitno", value)
			If Not value.HasValue Then
				If Me._stock_unitno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._stock_unitno) Then
				__changed = True
			End If

			If __changed Then
				' The Stock_Unit_Price row is checked only under the same four conditions as the
				' job check. A missing row throws before _stock_unitno changes.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) Then
							Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The cached Stock_Unit object is cleared so it can never describe a different id
				' than the one just stored.
				Me._Stock_Unit = Nothing
				Me._stock_unitno = value
				Me.PropertyHasChanged("stock_unitno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy getter for the stock unit price. It follows the same Nothing, load-on-demand or throw
    ''' rules as Job.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Stock_Unit As Global.melredor.Stock.Stock_Unit_Price
	  Get
			If Not _stock_unitno.HasValue Then
				Return Nothing
			End If

			If _Stock_Unit Is Nothing Then
				If Me.__AutoLoad Then
					' Under __AutoLoad with no context this call returns quietly, and the getter
					' yields Nothing.
					Me.loadStock_Unit()
				Else
					Throw New System.Exception("Attempted to access Stock_Unit before calling loadStock_Unit [STOCK_UNIT_PRICE]")
				End If
			End If
			Return _Stock_Unit

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty id, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property stock_unitno_NiceID As String
      Get
      If Not stock_unitno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.stock_unitno.ToString
      End Get
    End Property

    Public Function isloadedStock_Unit() As Boolean
	  	If _Stock_Unit Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    ''' <summary>
    ''' Keeps stock_unitno and forgets only the cached object.
    ''' </summary>
    Public Sub unloadStock_Unit()
	  	_Stock_Unit = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadJob, applied to _stock_unitno and the Stock_Unit_Price type.
    ''' </summary>
    Public Sub loadStock_Unit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadStock_Unit")
	  		End If
	  	End If
		If Not _stock_unitno.HasValue Then
			_Stock_Unit = Nothing
			Return
		End If

	If _Stock_Unit IsNot Nothing Then
	  		If Not reload Then
	  			' A held object is reused only when its key matches _stock_unitno and reload is
	  			' False. Any mismatch forces a fetch.
	  			If _Stock_Unit IsNot Nothing AndAlso Not _Stock_Unit.__primarykey <> _stock_unitno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	' cached selects LoadCached, otherwise Load is used. The returned object replaces
	  	' _Stock_Unit even when it is Nothing.
	  	If cached Then
	  		_Stock_Unit = _db.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_stock_unitno)
	  	Else
	  		_Stock_Unit = _db.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_stock_unitno)
	  	End If

    End Sub

    ''' <summary>
    ''' Writes _stock_unitno directly from the object's key, skipping the property setter and
    ''' therefore the existence check and PropertyModify.
    ''' </summary>
    Public Sub setStock_Unit(ByVal ob As Global.melredor.Stock.Stock_Unit_Price)
	  Dim changed As Boolean
	  		If isloadedStock_Unit Then
			If Not Me.Stock_Unit Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Stock_Unit = ob
		  If ob Is Nothing Then
			  Me._stock_unitno = Nothing
		  ElseIf Me._stock_unitno IsNot Nothing AndAlso Me._stock_unitno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' A new key is taken through Convert.ToInt32, and then "stock_unitno" is notified.
			  Me._stock_unitno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  ' This raises the property name "stock_unitno", although _ToDictionary stores the
			  ' same value under "stock_unit".
			  Me.PropertyHasChanged("stock_unitno")
		  End If
    End Sub


	' FK to STMASTER
	Private _Stock As Global.melredor.Stock.Stmaster = Nothing

    Private _stockno As Integer? ' int 
    ''' <summary>
    ''' Link to a Stmaster row. It follows the same normalise, check, clear-cache and store order as
    ''' the other foreign keys.
    ''' </summary>
    <DataMember> Public Overridable Property stockno As Integer?
        Get
            Return _stockno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("stockno", value)
			If Not value.HasValue Then
				If Me._stockno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._stockno) Then
				__changed = True
			End If

			If __changed Then
				' Existence of the Stmaster row is verified only outside loading and only when
				' __checkForeignExists allows it.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
							Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The stale Stock object is dropped so that Stock reflects the newly stored
				' stockno.
				Me._Stock = Nothing
				Me._stockno = value
				Me.PropertyHasChanged("stockno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Returns Nothing with no stockno, loads on first use under __AutoLoad, and otherwise throws
    ''' until loadStock has run.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Stock As Global.melredor.Stock.Stmaster
	  Get
			If Not _stockno.HasValue Then
				Return Nothing
			End If

			If _Stock Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadStock()
				Else
					Throw New System.Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no stock item, otherwise the numeric id as text.
    ''' </summary>
    Public ReadOnly Property stockno_NiceID As String
      Get
      If Not stockno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.stockno.ToString
      End Get
    End Property

    Public Function isloadedStock() As Boolean
	  	If _Stock Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadStock()
	  	_Stock = Nothing
    End Sub

    ''' <summary>
    ''' Loads _Stock for _stockno, reusing a held object only when its key still matches and reload
    ''' is False.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadStock")
	  		End If
	  	End If
		If Not _stockno.HasValue Then
			_Stock = Nothing
			Return
		End If

	If _Stock IsNot Nothing Then
	  		If Not reload Then
	  			' Equality check written as a negated inequality. A held object for another stock
	  			' number does not stop the fetch.
	  			If _Stock IsNot Nothing AndAlso Not _Stock.__primarykey <> _stockno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	' The cached flag only decides which context method supplies the Stmaster object.
	  	If cached Then
	  		_Stock = _db.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
	  	Else
	  		_Stock = _db.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct object assignment. The same instance or the same key produces no "stockno"
    ''' notification, while a new key or a first link does.
    ''' </summary>
    Public Sub setStock(ByVal ob As Global.melredor.Stock.Stmaster)
	  Dim changed As Boolean
	  		If isloadedStock Then
			If Not Me.Stock Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Stock = ob
		  If ob Is Nothing Then
			  Me._stockno = Nothing
		  ElseIf Me._stockno IsNot Nothing AndAlso Me._stockno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' The key taken from the Stmaster object becomes _stockno, with no 0-to-Nothing
			  ' normalisation.
			  Me._stockno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("stockno")
		  End If
    End Sub


    Private _unitprice_exc As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' Unit price excluding tax, using the (12,2) clamp. The setter does not derive it from any
    ''' other field.
    ''' </summary>
    <DataMember> Public Overridable Property unitprice_exc As Decimal
        Get
            Return _unitprice_exc
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			value = Me.PropertyModify("unitprice_exc", value)

			If Me._unitprice_exc <> value Then
				__changed = True
			End If

			If __changed Then
				Me._unitprice_exc = value
				Me.PropertyHasChanged("unitprice_exc")
			End If
		End Set
	End Property

    Private _unitprice_inc As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' Unit price including tax, using the same clamp. No relationship to unitprice_exc is enforced
    ''' here.
    ''' </summary>
    <DataMember> Public Overridable Property unitprice_inc As Decimal
        Get
            Return _unitprice_inc
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			value = Me.PropertyModify("unitprice_inc", value)

			If Me._unitprice_inc <> value Then
				__changed = True
			End If

			If __changed Then
				Me._unitprice_inc = value
				Me.PropertyHasChanged("unitprice_inc")
			End If
		End Set
	End Property

	' FK to EMPLOYEES
	Private _Useredit As Global.melredor.Employee.Employees = Nothing

    Private _usereditno As Integer? ' int 
    ''' <summary>
    ''' Link to an Employees row. Its dictionary and reader key is "useredit", without the "no"
    ''' suffix.
    ''' </summary>
    <DataMember> Public Overridable Property usereditno As Integer?
        Get
            Return _usereditno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("usereditno", value)
			If Not value.HasValue Then
				If Me._usereditno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._usereditno) Then
				__changed = True
			End If

			If __changed Then
				' The employee row is checked only with a context attached, outside loading, and
				' with __checkForeignExists set.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
							Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The cached Useredit object is cleared whenever the id really changes.
				Me._Useredit = Nothing
				Me._usereditno = value
				Me.PropertyHasChanged("usereditno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy Employees getter following the same rules as Job: Nothing for no id, auto-load, or
    ''' throw.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Useredit As Global.melredor.Employee.Employees
	  Get
			If Not _usereditno.HasValue Then
				Return Nothing
			End If

			If _Useredit Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadUseredit()
				Else
					Throw New System.Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
				End If
			End If
			Return _Useredit

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for no editing user, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property usereditno_NiceID As String
      Get
      If Not usereditno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.usereditno.ToString
      End Get
    End Property

    Public Function isloadedUseredit() As Boolean
	  	If _Useredit Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadUseredit()
	  	_Useredit = Nothing
    End Sub

    ''' <summary>
    ''' Same loading rules as loadJob, applied to the Employees row for _usereditno.
    ''' </summary>
    Public Sub loadUseredit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadUseredit")
	  		End If
	  	End If
		If Not _usereditno.HasValue Then
			_Useredit = Nothing
			Return
		End If

	If _Useredit IsNot Nothing Then
	  		If Not reload Then
	  			' Skips the fetch only when the held employee's key equals _usereditno and no
	  			' reload was requested.
	  			If _Useredit IsNot Nothing AndAlso Not _Useredit.__primarykey <> _usereditno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Useredit = _db.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
	  	Else
	  		_Useredit = _db.Load(Of Global.melredor.Employee.Employees)(_usereditno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct link to an Employees object. "usereditno" is notified only when the first link is
    ''' made or the key or reference differs.
    ''' </summary>
    Public Sub setUseredit(ByVal ob As Global.melredor.Employee.Employees)
	  Dim changed As Boolean
	  		If isloadedUseredit Then
			If Not Me.Useredit Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Useredit = ob
		  If ob Is Nothing Then
			  Me._usereditno = Nothing
		  ElseIf Me._usereditno IsNot Nothing AndAlso Me._usereditno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' The key conversion uses Convert.ToInt32. A key that cannot be converted throws
			  ' here, after _Useredit has already been replaced.
			  Me._usereditno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("usereditno")
		  End If
    End Sub


    Private _vatamount As Decimal	 ' decimal (12,2)
    ''' <summary>
    ''' Tax amount using the (12,2) clamp. It is not computed from vatno or the line totals here.
    ''' </summary>
    <DataMember> Public Overridable Property vatamount As Decimal
        Get
            Return _vatamount
        End Get
		Set(value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If

			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			value = Me.PropertyModify("vatamount", value)

			If Me._vatamount <> value Then
				__changed = True
			End If

			If __changed Then
				Me._vatamount = value
				Me.PropertyHasChanged("vatamount")
			End If
		End Set
	End Property

	' FK to C_VATTABLE
	Private _Vat As Global.melredor.Common.C_Vattable = Nothing

    Private _vatno As Integer? ' int 
    ''' <summary>
    ''' Link to a C_Vattable row, using the same foreign-key setter sequence.
    ''' </summary>
    <DataMember> Public Overridable Property vatno As Integer?
        Get
            Return _vatno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("vatno", value)
			If Not value.HasValue Then
				If Me._vatno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._vatno) Then
				__changed = True
			End If

			If __changed Then
				' The C_Vattable row is verified under the usual four conditions. A missing row
				' throws DatabaseNotFoundException and leaves vatno as it was.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then
							Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The old Vat object is forgotten so the next Vat read fetches the rate for the
				' new id.
				Me._Vat = Nothing
				Me._vatno = value
				Me.PropertyHasChanged("vatno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy C_Vattable getter following the same Nothing, auto-load or throw rules as the other
    ''' navigation properties.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Vat As Global.melredor.Common.C_Vattable
	  Get
			If Not _vatno.HasValue Then
				Return Nothing
			End If

			If _Vat Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadVat()
				Else
					Throw New System.Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
				End If
			End If
			Return _Vat

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for no tax entry, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property vatno_NiceID As String
      Get
      If Not vatno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.vatno.ToString
      End Get
    End Property

    Public Function isloadedVat() As Boolean
	  	If _Vat Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadVat()
	  	_Vat = Nothing
    End Sub

    ''' <summary>
    ''' Loads _Vat for _vatno, or clears it when there is no id.
    ''' </summary>
    Public Sub loadVat(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadVat")
	  		End If
	  	End If
		If Not _vatno.HasValue Then
			_Vat = Nothing
			Return
		End If

	If _Vat IsNot Nothing Then
	  		If Not reload Then
	  			' A matching key with no reload request reuses the held object. Anything else
	  			' triggers a fetch.
	  			If _Vat IsNot Nothing AndAlso Not _Vat.__primarykey <> _vatno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Vat = _db.LoadCached(Of Global.melredor.Common.C_Vattable)(_vatno)
	  	Else
	  		_Vat = _db.Load(Of Global.melredor.Common.C_Vattable)(_vatno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct Vat assignment. Passing Nothing clears vatno and may notify "vatno" even when it was
    ''' already empty and unloaded.
    ''' </summary>
    Public Sub setVat(ByVal ob As Global.melredor.Common.C_Vattable)
	  Dim changed As Boolean
	  		If isloadedVat Then
			If Not Me.Vat Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Vat = ob
		  If ob Is Nothing Then
			  Me._vatno = Nothing
		  ElseIf Me._vatno IsNot Nothing AndAlso Me._vatno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' The new key comes from the C_Vattable object's key, with no existence check
			  ' against the database.
			  Me._vatno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("vatno")
		  End If
    End Sub


    Private _is_grouper As Boolean	 ' bit
    ''' <summary>
    ''' A bit column with no range check. It changes only when the value actually flips.
    ''' </summary>
    <DataMember> Public Overridable Property is_grouper As Boolean
        Get
            Return _is_grouper
        End Get
		Set(value As Boolean)
			Dim __changed As Boolean = False
			value = Me.PropertyModify("is_grouper", value)

			If Me._is_grouper <> value Then
				__changed = True
			End If

			If __changed Then
				Me._is_grouper = value
				Me.PropertyHasChanged("is_grouper")
			End If
		End Set
	End Property

    Private _group_heading As String	 ' varchar(255) 
    ''' <summary>
    ''' Cut to 255 characters and compared ordinally, exactly like description.
    ''' </summary>
    <DataMember> Public Overridable Property group_heading As String
        Get
            Return _group_heading
        End Get
		Set(value As String)
			Dim __changed As Boolean = False
			' Truncation forces __changed to True, so an over-long input always notifies even if
			' its first 255 characters match the stored text.
			If (value IsNot Nothing) AndAlso (value.Length > 255) Then
				value = value.Substring(0, 255)
				__changed = True
			End If


			value = Me.PropertyModify("group_heading", value)
			If value Is Nothing Then
				If Me._group_heading IsNot Nothing Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._group_heading) Then
				__changed = True
			End If

			If __changed Then
				Me._group_heading = value
				Me.PropertyHasChanged("group_heading")
			End If
		End Set
	End Property

    Private _orderer As Integer	 ' int
    ''' <summary>
    ''' A plain integer column with no bounds; 0 and negative values are stored as given.
    ''' </summary>
    <DataMember> Public Overridable Property orderer As Integer
        Get
            Return _orderer
        End Get
		Set(value As Integer)
			Dim __changed As Boolean = False
			value = Me.PropertyModify("orderer", value)

			If Me._orderer <> value Then
				__changed = True
			End If

			If __changed Then
				Me._orderer = value
				Me.PropertyHasChanged("orderer")
			End If
		End Set
	End Property

    Private _description_long As String	 ' varchar
    ''' <summary>
    ''' An unbounded text column with no truncation step, unlike description and group_heading.
    ''' </summary>
    <DataMember> Public Overridable Property description_long As String
        Get
            Return _description_long
        End Get
		Set(value As String)
			Dim __changed As Boolean = False


			' Only PropertyModify and the null-aware comparison apply, so text of any length is
			' stored as given.
			value = Me.PropertyModify("description_long", value)
			If value Is Nothing Then
				If Me._description_long IsNot Nothing Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._description_long) Then
				__changed = True
			End If

			If __changed Then
				Me._description_long = value
				Me.PropertyHasChanged("description_long")
			End If
		End Set
	End Property

	' FK to STOCK_WAREHOUSE
	Private _Sending_Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing

    Private _sending_warehouseno As Integer? ' int 
    ''' <summary>
    ''' Link to a Stock_Warehouse row. Writing 0 stores Nothing.
    ''' </summary>
    <DataMember> Public Overridable Property sending_warehouseno As Integer?
        Get
            Return _sending_warehouseno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("sending_warehouseno", value)
			If Not value.HasValue Then
				If Me._sending_warehouseno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._sending_warehouseno) Then
				__changed = True
			End If

			If __changed Then
				' The Stock_Warehouse row is checked only when a context is attached, it is not
				' loading, and __checkForeignExists is set.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
							Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' Clearing the cached warehouse keeps Sending_Warehouse from returning a warehouse
				' for a previous id.
				Me._Sending_Warehouse = Nothing
				Me._sending_warehouseno = value
				Me.PropertyHasChanged("sending_warehouseno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy Stock_Warehouse getter following the same Nothing, auto-load or throw rules as Job.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Sending_Warehouse As Global.melredor.Stock.Stock_Warehouse
	  Get
			If Not _sending_warehouseno.HasValue Then
				Return Nothing
			End If

			If _Sending_Warehouse Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadSending_Warehouse()
				Else
					Throw New System.Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Sending_Warehouse

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no warehouse is set, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property sending_warehouseno_NiceID As String
      Get
      If Not sending_warehouseno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.sending_warehouseno.ToString
      End Get
    End Property

    Public Function isloadedSending_Warehouse() As Boolean
	  	If _Sending_Warehouse Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadSending_Warehouse()
	  	_Sending_Warehouse = Nothing
    End Sub

    ''' <summary>
    ''' Same load flow as loadJob, applied to _sending_warehouseno.
    ''' </summary>
    Public Sub loadSending_Warehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadSending_Warehouse")
	  		End If
	  	End If
		If Not _sending_warehouseno.HasValue Then
			_Sending_Warehouse = Nothing
			Return
		End If

	If _Sending_Warehouse IsNot Nothing Then
	  		If Not reload Then
	  			' A held warehouse is reused only when its key equals _sending_warehouseno and
	  			' reload is False.
	  			If _Sending_Warehouse IsNot Nothing AndAlso Not _Sending_Warehouse.__primarykey <> _sending_warehouseno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Sending_Warehouse = _db.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
	  	Else
	  		_Sending_Warehouse = _db.Load(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct warehouse assignment that writes _sending_warehouseno from the object's key, without
    ''' the setter's checks.
    ''' </summary>
    Public Sub setSending_Warehouse(ByVal ob As Global.melredor.Stock.Stock_Warehouse)
	  Dim changed As Boolean
	  		If isloadedSending_Warehouse Then
			If Not Me.Sending_Warehouse Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Sending_Warehouse = ob
		  If ob Is Nothing Then
			  Me._sending_warehouseno = Nothing
		  ElseIf Me._sending_warehouseno IsNot Nothing AndAlso Me._sending_warehouseno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' A different key is converted, stored and then notified as "sending_warehouseno".
			  Me._sending_warehouseno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("sending_warehouseno")
		  End If
    End Sub


	' FK to DB_SERVICEITEMS
	Private _Customerequipment As Global.melredor.Customer.Db_Serviceitems = Nothing

    Private _customerequipmentno As Integer? ' int 
    ''' <summary>
    ''' Link to a Db_Serviceitems row, normalised so that 0 becomes Nothing.
    ''' </summary>
    <DataMember> Public Overridable Property customerequipmentno As Integer?
        Get
            Return _customerequipmentno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("customerequipmentno", value)
			If Not value.HasValue Then
				If Me._customerequipmentno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._customerequipmentno) Then
				__changed = True
			End If

			If __changed Then
				' The Db_Serviceitems row must exist when the check conditions hold. Otherwise the
				' exception leaves the old id in place.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Customer.Db_Serviceitems)(value) Then
							Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEMS #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' Drops the cached equipment object so the next read follows the new id.
				Me._Customerequipment = Nothing
				Me._customerequipmentno = value
				Me.PropertyHasChanged("customerequipmentno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy Db_Serviceitems getter following the same Nothing, auto-load or throw rules as the
    ''' other navigation properties.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Customerequipment As Global.melredor.Customer.Db_Serviceitems
	  Get
			If Not _customerequipmentno.HasValue Then
				Return Nothing
			End If

			If _Customerequipment Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadCustomerequipment()
				Else
					Throw New System.Exception("Attempted to access Customerequipment before calling loadCustomerequipment [DB_SERVICEITEMS]")
				End If
			End If
			Return _Customerequipment

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no equipment is linked, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property customerequipmentno_NiceID As String
      Get
      If Not customerequipmentno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.customerequipmentno.ToString
      End Get
    End Property

    Public Function isloadedCustomerequipment() As Boolean
	  	If _Customerequipment Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadCustomerequipment()
	  	_Customerequipment = Nothing
    End Sub

    ''' <summary>
    ''' Same load flow as loadJob, applied to _customerequipmentno.
    ''' </summary>
    Public Sub loadCustomerequipment(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadCustomerequipment")
	  		End If
	  	End If
		If Not _customerequipmentno.HasValue Then
			_Customerequipment = Nothing
			Return
		End If

	If _Customerequipment IsNot Nothing Then
	  		If Not reload Then
	  			' Reuses the held equipment object only when its key still equals
	  			' _customerequipmentno and reload is False.
	  			If _Customerequipment IsNot Nothing AndAlso Not _Customerequipment.__primarykey <> _customerequipmentno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Customerequipment = _db.LoadCached(Of Global.melredor.Customer.Db_Serviceitems)(_customerequipmentno)
	  	Else
	  		_Customerequipment = _db.Load(Of Global.melredor.Customer.Db_Serviceitems)(_customerequipmentno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct equipment assignment. The same key produces no notification but still replaces the
    ''' held object.
    ''' </summary>
    Public Sub setCustomerequipment(ByVal ob As Global.melredor.Customer.Db_Serviceitems)
	  Dim changed As Boolean
	  		If isloadedCustomerequipment Then
			If Not Me.Customerequipment Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Customerequipment = ob
		  If ob Is Nothing Then
			  Me._customerequipmentno = Nothing
		  ElseIf Me._customerequipmentno IsNot Nothing AndAlso Me._customerequipmentno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' Stores the converted key and marks the change for "customerequipmentno".
			  Me._customerequipmentno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("customerequipmentno")
		  End If
    End Sub


    Private _lot_reference As String	 ' varchar(255) 
    ''' <summary>
    ''' Free-text lot reference, cut to 255 characters. It is stored separately from lotno and is
    ''' not checked against any lot row.
    ''' </summary>
    <DataMember> Public Overridable Property lot_reference As String
        Get
            Return _lot_reference
        End Get
		Set(value As String)
			Dim __changed As Boolean = False
			' For example, a 256-character reference keeps its first 255 characters and always
			' notifies.
			If (value IsNot Nothing) AndAlso (value.Length > 255) Then
				value = value.Substring(0, 255)
				__changed = True
			End If


			value = Me.PropertyModify("lot_reference", value)
			If value Is Nothing Then
				If Me._lot_reference IsNot Nothing Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._lot_reference) Then
				__changed = True
			End If

			If __changed Then
				Me._lot_reference = value
				Me.PropertyHasChanged("lot_reference")
			End If
		End Set
	End Property

	' FK to STOCK_LOT
	Private _Lot As Global.melredor.Stock.Stock_Lot = Nothing

    Private _lotno As Integer? ' int 
    ''' <summary>
    ''' Link to a Stock_Lot row, independent of lot_reference. A 0 is stored as Nothing.
    ''' </summary>
    <DataMember> Public Overridable Property lotno As Integer?
        Get
            Return _lotno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("lotno", value)
			If Not value.HasValue Then
				If Me._lotno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._lotno) Then
				__changed = True
			End If

			If __changed Then
				' The Stock_Lot row is verified only under the usual four conditions.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Lot)(value) Then
							Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The stale Lot object is dropped before the new id is stored.
				Me._Lot = Nothing
				Me._lotno = value
				Me.PropertyHasChanged("lotno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy Stock_Lot getter following the same Nothing, auto-load or throw rules as Job.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Lot As Global.melredor.Stock.Stock_Lot
	  Get
			If Not _lotno.HasValue Then
				Return Nothing
			End If

			If _Lot Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadLot()
				Else
					Throw New System.Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
				End If
			End If
			Return _Lot

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for no lot, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property lotno_NiceID As String
      Get
      If Not lotno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.lotno.ToString
      End Get
    End Property

    Public Function isloadedLot() As Boolean
	  	If _Lot Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadLot()
	  	_Lot = Nothing
    End Sub

    ''' <summary>
    ''' Same load flow as loadJob, applied to _lotno.
    ''' </summary>
    Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadLot")
	  		End If
	  	End If
		If Not _lotno.HasValue Then
			_Lot = Nothing
			Return
		End If

	If _Lot IsNot Nothing Then
	  		If Not reload Then
	  			' Reuses the held lot only when its key matches _lotno and no reload was asked
	  			' for.
	  			If _Lot IsNot Nothing AndAlso Not _Lot.__primarykey <> _lotno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Lot = _db.LoadCached(Of Global.melredor.Stock.Stock_Lot)(_lotno)
	  	Else
	  		_Lot = _db.Load(Of Global.melredor.Stock.Stock_Lot)(_lotno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct lot assignment. The id is taken from the object and "lotno" is notified only on a
    ''' real change or a first link.
    ''' </summary>
    Public Sub setLot(ByVal ob As Global.melredor.Stock.Stock_Lot)
	  Dim changed As Boolean
	  		If isloadedLot Then
			If Not Me.Lot Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Lot = ob
		  If ob Is Nothing Then
			  Me._lotno = Nothing
		  ElseIf Me._lotno IsNot Nothing AndAlso Me._lotno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' The converted key replaces _lotno without any check against the database.
			  Me._lotno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("lotno")
		  End If
    End Sub


    Private _is_return As Boolean	 ' bit
    ''' <summary>
    ''' A bit column. Only an actual flip of the value notifies.
    ''' </summary>
    <DataMember> Public Overridable Property is_return As Boolean
        Get
            Return _is_return
        End Get
		Set(value As Boolean)
			Dim __changed As Boolean = False
			value = Me.PropertyModify("is_return", value)

			If Me._is_return <> value Then
				__changed = True
			End If

			If __changed Then
				Me._is_return = value
				Me.PropertyHasChanged("is_return")
			End If
		End Set
	End Property

	' FK to INV_RULE_ACTION
	Private _Inv_Rule_Action As Global.melredor.Invoice.Inv_Rule_Action = Nothing

    Private _inv_rule_actionno As Integer? ' int 
    ''' <summary>
    ''' Link to an Inv_Rule_Action row, following the same sequence as the other foreign keys.
    ''' </summary>
    <DataMember> Public Overridable Property inv_rule_actionno As Integer?
        Get
            Return _inv_rule_actionno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("inv_rule_actionno", value)
			If Not value.HasValue Then
				If Me._inv_rule_actionno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._inv_rule_actionno) Then
				__changed = True
			End If

			If __changed Then
				' The Inv_Rule_Action row is verified only with a context, outside loading, and
				' when __checkForeignExists is set.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Rule_Action)(value) Then
							Throw New DatabaseNotFoundException(String.Format("INV_RULE_ACTION #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' The cached rule action is cleared whenever the id changes.
				Me._Inv_Rule_Action = Nothing
				Me._inv_rule_actionno = value
				Me.PropertyHasChanged("inv_rule_actionno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy Inv_Rule_Action getter following the same rules as the other navigation properties.
    ''' </summary>
    <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore, IgnoreDataMember> Public Overridable ReadOnly Property Inv_Rule_Action As Global.melredor.Invoice.Inv_Rule_Action
	  Get
			If Not _inv_rule_actionno.HasValue Then
				Return Nothing
			End If

			If _Inv_Rule_Action Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadInv_Rule_Action()
				Else
					Throw New System.Exception("Attempted to access Inv_Rule_Action before calling loadInv_Rule_Action [INV_RULE_ACTION]")
				End If
			End If
			Return _Inv_Rule_Action

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no rule action is set, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property inv_rule_actionno_NiceID As String
      Get
      If Not inv_rule_actionno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.inv_rule_actionno.ToString
      End Get
    End Property

    Public Function isloadedInv_Rule_Action() As Boolean
	  	If _Inv_Rule_Action Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadInv_Rule_Action()
	  	_Inv_Rule_Action = Nothing
    End Sub

    ''' <summary>
    ''' Same load flow as loadJob, applied to _inv_rule_actionno.
    ''' </summary>
    Public Sub loadInv_Rule_Action(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadInv_Rule_Action")
	  		End If
	  	End If
		If Not _inv_rule_actionno.HasValue Then
			_Inv_Rule_Action = Nothing
			Return
		End If

	If _Inv_Rule_Action IsNot Nothing Then
	  		If Not reload Then
	  			' Reuses the held rule action only when its key equals _inv_rule_actionno and
	  			' reload is False.
	  			If _Inv_Rule_Action IsNot Nothing AndAlso Not _Inv_Rule_Action.__primarykey <> _inv_rule_actionno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Inv_Rule_Action = _db.LoadCached(Of Global.melredor.Invoice.Inv_Rule_Action)(_inv_rule_actionno)
	  	Else
	  		_Inv_Rule_Action = _db.Load(Of Global.melredor.Invoice.Inv_Rule_Action)(_inv_rule_actionno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct rule-action assignment that writes the id from the object's key without
    ''' PropertyModify.
    ''' </summary>
    Public Sub setInv_Rule_Action(ByVal ob As Global.melredor.Invoice.Inv_Rule_Action)
	  Dim changed As Boolean
	  		If isloadedInv_Rule_Action Then
			If Not Me.Inv_Rule_Action Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Inv_Rule_Action = ob
		  If ob Is Nothing Then
			  Me._inv_rule_actionno = Nothing
		  ElseIf Me._inv_rule_actionno IsNot Nothing AndAlso Me._inv_rule_actionno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' A new key is stored after Convert.ToInt32, and then "inv_rule_actionno" is
			  ' notified.
			  Me._inv_rule_actionno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("inv_rule_actionno")
		  End If
    End Sub


    Private _is_tradein As Boolean	 ' bit
    ''' <summary>
    ''' A bit column handled like is_return.
    ''' </summary>
    <DataMember> Public Overridable Property is_tradein As Boolean
        Get
            Return _is_tradein
        End Get
		Set(value As Boolean)
			Dim __changed As Boolean = False
			value = Me.PropertyModify("is_tradein", value)

			If Me._is_tradein <> value Then
				__changed = True
			End If

			If __changed Then
				Me._is_tradein = value
				Me.PropertyHasChanged("is_tradein")
			End If
		End Set
	End Property

	' FK to EMPLOYEES
	Private _Added_By_Emp As Global.melredor.Employee.Employees = Nothing

    Private _added_by_empno As Integer? ' int 
    ''' <summary>
    ''' A second Employees link, separate from usereditno. It has its own cached object and its own
    ''' notification name.
    ''' </summary>
    <DataMember> Public Overridable Property added_by_empno As Integer?
        Get
            Return _added_by_empno
        End Get
		Set(value As Integer?)
			Dim __changed As Boolean = False
			If value Is Nothing OrElse value = 0 Then
				value = Nothing
			End If


			value = Me.PropertyModify("added_by_empno", value)
			If Not value.HasValue Then
				If Me._added_by_empno.HasValue Then
					__changed = True
				End If
			ElseIf Not value.Equals(Me._added_by_empno) Then
				__changed = True
			End If

			If __changed Then
				' Like usereditno, it checks for the employee row only when the four conditions
				' hold.
				If (Me._ddx IsNot Nothing) AndAlso value.HasValue AndAlso Not Me._ddx._loading And Me.__checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
							Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobdetails]", value))
						End If
					End If
				' Clears only _Added_By_Emp. The Useredit cache is unaffected even when both ids
				' point at the same employee.
				Me._Added_By_Emp = Nothing
				Me._added_by_empno = value
				Me.PropertyHasChanged("added_by_empno")
			End If
		End Set
    End Property

    ''' <summary>
    ''' Lazy Employees getter for added_by_empno, following the same Nothing, auto-load or throw
    ''' rules as Job.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember, Newtonsoft.Json.JsonIgnore> Public Overridable ReadOnly Property Added_By_Emp As Global.melredor.Employee.Employees
	  Get
			If Not _added_by_empno.HasValue Then
				Return Nothing
			End If

			If _Added_By_Emp Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadAdded_By_Emp()
				Else
					Throw New System.Exception("Attempted to access Added_By_Emp before calling loadAdded_By_Emp [EMPLOYEES]")
				End If
			End If
			Return _Added_By_Emp

      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no added-by employee, otherwise the id as text.
    ''' </summary>
    Public ReadOnly Property added_by_empno_NiceID As String
      Get
      If Not added_by_empno.HasValue Then
	  		Return Nothing
	  	End If
      Return Me.added_by_empno.ToString
      End Get
    End Property

    Public Function isloadedAdded_By_Emp() As Boolean
	  	If _Added_By_Emp Is Nothing Then
	  		Return False
	  	Else
	  		Return True
	  	End If
    End Function

    Public Sub unloadAdded_By_Emp()
	  	_Added_By_Emp = Nothing
    End Sub

    ''' <summary>
    ''' Same load flow as loadJob, applied to _added_by_empno.
    ''' </summary>
    Public Sub loadAdded_By_Emp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
	  	Dim _db As MelreDorContext = _ddx
	  	If _db Is Nothing Then
	  		If Me.__AutoLoad Then
	  			Return
	  		Else
	  			Throw New System.Exception("_ddx DataContext not set - loadAdded_By_Emp")
	  		End If
	  	End If
		If Not _added_by_empno.HasValue Then
			_Added_By_Emp = Nothing
			Return
		End If

	If _Added_By_Emp IsNot Nothing Then
	  		If Not reload Then
	  			' Reuses the held employee only when its key equals _added_by_empno and reload is
	  			' False.
	  			If _Added_By_Emp IsNot Nothing AndAlso Not _Added_By_Emp.__primarykey <> _added_by_empno Then
	  				Return
	  			End If
	  		End If
	  	End If
	  	If cached Then
	  		_Added_By_Emp = _db.LoadCached(Of Global.melredor.Employee.Employees)(_added_by_empno)
	  	Else
	  		_Added_By_Emp = _db.Load(Of Global.melredor.Employee.Employees)(_added_by_empno)
	  	End If

    End Sub

    ''' <summary>
    ''' Direct assignment of the adding employee. It notifies "added_by_empno" on a first link or a
    ''' real change of reference or key.
    ''' </summary>
    Public Sub setAdded_By_Emp(ByVal ob As Global.melredor.Employee.Employees)
	  Dim changed As Boolean
	  		If isloadedAdded_By_Emp Then
			If Not Me.Added_By_Emp Is ob Then
				changed = True
			Else
				changed = False
			End If
		  Else
			changed = True
		  End If

		  _Added_By_Emp = ob
		  If ob Is Nothing Then
			  Me._added_by_empno = Nothing
		  ElseIf Me._added_by_empno IsNot Nothing AndAlso Me._added_by_empno = ob.__primarykey Then
			' no change
			changed = False
		  Else
			  ' The new key is converted and stored. There is no existence check on this path.
			  Me._added_by_empno = Convert.ToInt32(ob.__primarykey)
			  changed = True
		  End If
		If changed Then
			  Me.PropertyHasChanged("added_by_empno")
		  End If
    End Sub

    ''' <summary>
    ''' Builds a map from field names to CLR types, used by _SanitizeDictionary. Column keys sit
    ''' alongside navigation names such as "Job", and both map to Integer?. A new dictionary is
    ''' built on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim _ret As New Dictionary(Of String, System.Type)(32)
		_ret("jobdetailno") = GetType(Integer)	'int
		_ret("branchno") = GetType(Integer)	'int
		_ret("costprice") = GetType(Decimal)	'decimal
		_ret("description") = GetType(String)	'varchar
		_ret("discount_amt") = GetType(Decimal)	'decimal
		_ret("discount_perc") = GetType(Decimal)	'decimal
		_ret("editdate") = GetType(DateTime?)	'datetime
		_ret("jobno") = GetType(Integer?)	'int
		_ret("Job") = GetType(Integer?)  ' fk
		_ret("linetotal_exc") = GetType(Decimal)	'decimal
		_ret("linetotal_inc") = GetType(Decimal)	'decimal
		_ret("quantity") = GetType(Decimal)	'decimal
		_ret("quantity_allocated") = GetType(Decimal)	'decimal
		_ret("serverno") = GetType(Integer)	'int
		' The stock unit column appears as "stock_unit", matching the key used by the dictionary
		' methods and the reader.
		_ret("stock_unit") = GetType(Integer?)	'int
		_ret("Stock_Unit") = GetType(Integer?)  ' fk
		_ret("stockno") = GetType(Integer?)	'int
		_ret("Stock") = GetType(Integer?)  ' fk
		_ret("unitprice_exc") = GetType(Decimal)	'decimal
		_ret("unitprice_inc") = GetType(Decimal)	'decimal
		' The editing-user column appears as "useredit", matching the dictionary and reader key
		' rather than the property name.
		_ret("useredit") = GetType(Integer?)	'int
		_ret("Useredit") = GetType(Integer?)  ' fk
		_ret("vatamount") = GetType(Decimal)	'decimal
		_ret("vatno") = GetType(Integer?)	'int
		_ret("Vat") = GetType(Integer?)  ' fk
		_ret("is_grouper") = GetType(System.Boolean)
		_ret("group_heading") = GetType(System.String)
		_ret("orderer") = GetType(System.Int32)
		_ret("description_long") = GetType(System.String)
		_ret("sending_warehouseno") = GetType(System.Nullable(Of System.Int32))
		_ret("Sending_Warehouse") = GetType(System.Nullable(Of System.Int32))
		_ret("customerequipmentno") = GetType(System.Nullable(Of System.Int32))
		_ret("Customerequipment") = GetType(System.Nullable(Of System.Int32))
		_ret("lot_reference") = GetType(System.String)
		_ret("lotno") = GetType(System.Nullable(Of System.Int32))
		_ret("Lot") = GetType(System.Nullable(Of System.Int32))
		_ret("is_return") = GetType(System.Boolean)
		_ret("inv_rule_actionno") = GetType(System.Nullable(Of System.Int32))
		_ret("Inv_Rule_Action") = GetType(System.Nullable(Of System.Int32))
		_ret("is_tradein") = GetType(System.Boolean)
		_ret("added_by_empno") = GetType(System.Nullable(Of System.Int32))
		_ret("Added_By_Emp") = GetType(System.Nullable(Of System.Int32))
        Return _ret
    End Function

    ''' <summary>
    ''' Hands this class's field map and the incoming dictionary to the base SanitizeDictionary and
    ''' returns whatever that call produces.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

	''' <summary>
	''' Fills private fields straight from a name-to-value dictionary. Because the setters are
	''' bypassed, there is no clamping, truncation, PropertyModify, notification or existence check.
	''' Keys that are absent leave their fields as they were.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' Sanitising, when asked for, replaces dict before any value is read, so every lookup
		' below uses the sanitised dictionary.
		If sanitize Then dict = _SanitizeDictionary(dict)
		' val is reused across lookups. Each TryGetValue overwrites it before it is used.
		Dim val As Object = Nothing
		If dict.TryGetValue("jobdetailno", val) Then
			' DBNull stands for a database null. For a plain Integer column the field becomes 0.
			If val Is DBNull.Value Then
				_jobdetailno = 0
			Else
				' The Object value is converted to Integer at run time. A value that cannot be
				' converted throws, leaving the fields assigned before this one already changed.
				_jobdetailno = val
			End If
		End If

		If dict.TryGetValue("branchno", val) Then
			If val Is DBNull.Value Then
				_branchno = 0
			Else
				_branchno = val
			End If
		End If

		If dict.TryGetValue("costprice", val) Then
			If val Is DBNull.Value Then
				' Nothing assigned to a Decimal field yields 0, so a null cost price becomes 0
				' rather than staying empty.
				_costprice = Nothing
			Else
				_costprice = val
			End If
		End If

		If dict.TryGetValue("description", val) Then
			If val Is DBNull.Value Then
				_description = Nothing
			Else
				_description = val
			End If
		End If

		If dict.TryGetValue("discount_amt", val) Then
			If val Is DBNull.Value Then
				_discount_amt = Nothing
			Else
				_discount_amt = val
			End If
		End If

		If dict.TryGetValue("discount_perc", val) Then
			If val Is DBNull.Value Then
				_discount_perc = Nothing
			Else
				_discount_perc = val
			End If
		End If

		If dict.TryGetValue("editdate", val) Then
			If val Is DBNull.Value Then
				_editdate = Nothing
			Else
				' The explicit CType to a nullable DateTime lets a boxed DateTime or Nothing both
				' pass through.
				Me._editdate = CType(val, DateTime?)
			End If
		End If

		If dict.TryGetValue("jobno", val) Then
			If val Is DBNull.Value Then
				_jobno = Nothing
			Else
				' A boxed Integer becomes a set jobno. A Nothing value, as produced by
				' _ToDictionary for an empty link, becomes empty.
				Me._jobno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("linetotal_exc", val) Then
			If val Is DBNull.Value Then
				_linetotal_exc = Nothing
			Else
				_linetotal_exc = val
			End If
		End If

		If dict.TryGetValue("linetotal_inc", val) Then
			If val Is DBNull.Value Then
				_linetotal_inc = Nothing
			Else
				_linetotal_inc = val
			End If
		End If

		If dict.TryGetValue("quantity", val) Then
			If val Is DBNull.Value Then
				_quantity = Nothing
			Else
				_quantity = val
			End If
		End If

		If dict.TryGetValue("quantity_allocated", val) Then
			If val Is DBNull.Value Then
				_quantity_allocated = Nothing
			Else
				_quantity_allocated = val
			End If
		End If

		If dict.TryGetValue("serverno", val) Then
			If val Is DBNull.Value Then
				_serverno = 0
			Else
				_serverno = val
			End If
		End If

		' Read under "stock_unit", the same key _ToDictionary writes. A dictionary keyed
		' "stock_unitno" leaves this field untouched.
		If dict.TryGetValue("stock_unit", val) Then
			If val Is DBNull.Value Then
				_stock_unitno = Nothing
			Else
				Me._stock_unitno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("stockno", val) Then
			If val Is DBNull.Value Then
				_stockno = Nothing
			Else
				Me._stockno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("unitprice_exc", val) Then
			If val Is DBNull.Value Then
				_unitprice_exc = Nothing
			Else
				_unitprice_exc = val
			End If
		End If

		If dict.TryGetValue("unitprice_inc", val) Then
			If val Is DBNull.Value Then
				_unitprice_inc = Nothing
			Else
				_unitprice_inc = val
			End If
		End If

		' Read under "useredit", so a dictionary keyed "usereditno" is ignored for this field.
		If dict.TryGetValue("useredit", val) Then
			If val Is DBNull.Value Then
				_usereditno = Nothing
			Else
				Me._usereditno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("vatamount", val) Then
			If val Is DBNull.Value Then
				_vatamount = Nothing
			Else
				_vatamount = val
			End If
		End If

		If dict.TryGetValue("vatno", val) Then
			If val Is DBNull.Value Then
				_vatno = Nothing
			Else
				Me._vatno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("is_grouper", val) Then
			If val Is DBNull.Value Then
				' Nothing assigned to a Boolean field yields False, so a null bit column reads as
				' not a grouper.
				_is_grouper = Nothing
			Else
				Me._is_grouper = val
			End If
		End If

		If dict.TryGetValue("group_heading", val) Then
			If val Is DBNull.Value Then
				_group_heading = Nothing
			Else
				Me._group_heading = val
			End If
		End If

		If dict.TryGetValue("orderer", val) Then
			If val Is DBNull.Value Then
				' A null orderer becomes 0.
				_orderer = Nothing
			Else
				Me._orderer = val
			End If
		End If

		If dict.TryGetValue("description_long", val) Then
			If val Is DBNull.Value Then
				_description_long = Nothing
			Else
				Me._description_long = val
			End If
		End If

		If dict.TryGetValue("sending_warehouseno", val) Then
			If val Is DBNull.Value Then
				_sending_warehouseno = Nothing
			Else
				Me._sending_warehouseno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("customerequipmentno", val) Then
			If val Is DBNull.Value Then
				_customerequipmentno = Nothing
			Else
				Me._customerequipmentno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("lot_reference", val) Then
			If val Is DBNull.Value Then
				_lot_reference = Nothing
			Else
				Me._lot_reference = val
			End If
		End If

		If dict.TryGetValue("lotno", val) Then
			If val Is DBNull.Value Then
				_lotno = Nothing
			Else
				Me._lotno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("is_return", val) Then
			If val Is DBNull.Value Then
				' A null bit becomes False here, as with is_grouper.
				_is_return = Nothing
			Else
				Me._is_return = val
			End If
		End If

		If dict.TryGetValue("inv_rule_actionno", val) Then
			If val Is DBNull.Value Then
				_inv_rule_actionno = Nothing
			Else
				Me._inv_rule_actionno = CType(val, Integer?)
			End If
		End If

		If dict.TryGetValue("is_tradein", val) Then
			If val Is DBNull.Value Then
				_is_tradein = Nothing
			Else
				Me._is_tradein = val
			End If
		End If

		If dict.TryGetValue("added_by_empno", val) Then
			If val Is DBNull.Value Then
				_added_by_empno = Nothing
			Else
				Me._added_by_empno = CType(val, Integer?)
			End If
		End If

	End Sub

    ''' <summary>
    ''' Writes every column field under the same keys _FromDictionary reads, so the output can be
    ''' fed back unchanged. Related objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(32)
		dict("jobdetailno") = _jobdetailno
		dict("branchno") = _branchno
		dict("costprice") = _costprice
		dict("description") = _description
		dict("discount_amt") = _discount_amt
		dict("discount_perc") = _discount_perc
		' An empty nullable boxes to Nothing rather than DBNull. _FromDictionary's CType path
		' turns it back into an empty value.
		dict("editdate") = _editdate
		dict("jobno") = _jobno
		dict("linetotal_exc") = _linetotal_exc
		dict("linetotal_inc") = _linetotal_inc
		dict("quantity") = _quantity
		dict("quantity_allocated") = _quantity_allocated
		dict("serverno") = _serverno
		' The value of _stock_unitno is written under "stock_unit", keeping this output consistent
		' with _Fields and _FromDictionary.
		dict("stock_unit") = _stock_unitno
		dict("stockno") = _stockno
		dict("unitprice_exc") = _unitprice_exc
		dict("unitprice_inc") = _unitprice_inc
		' The value of _usereditno is written under "useredit".
		dict("useredit") = _usereditno
		dict("vatamount") = _vatamount
		dict("vatno") = _vatno
		dict("is_grouper") = _is_grouper
		dict("group_heading") = _group_heading
		dict("orderer") = _orderer
		dict("description_long") = _description_long
		dict("sending_warehouseno") = _sending_warehouseno
		dict("customerequipmentno") = _customerequipmentno
		dict("lot_reference") = _lot_reference
		dict("lotno") = _lotno
		dict("is_return") = _is_return
		dict("inv_rule_actionno") = _inv_rule_actionno
		dict("is_tradein") = _is_tradein
		dict("added_by_empno") = _added_by_empno
        Return dict
    End Function

	''' <summary>
	''' Fills fields from the current reader row. colidx maps column names to ordinals, and columns
	''' missing from it are skipped, leaving those fields unchanged. Writes go straight to the
	''' private fields, so no notification, PropertyModify or existence check runs.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim ordinal As Integer = 0

		' TryGetValue overwrites ordinal each time, so one variable serves every column.
		If colidx.TryGetValue("jobdetailno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_jobdetailno = 0
			Else
				' Uses the reader's typed Int32 getter, so the column's value must be readable as
				' an Int32.
				_jobdetailno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("branchno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_branchno = 0
			Else
				_branchno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("costprice", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_costprice = Nothing
			Else
				' Values read from the database above the (12,2) maximum are lowered to it.
				' Nothing else is changed on the way in.
				_costprice = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		If colidx.TryGetValue("description", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_description = Nothing
			Else
				_description = reader.GetString(ordinal)
			End If
		End If


		If colidx.TryGetValue("discount_amt", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_discount_amt = Nothing
			Else
				_discount_amt = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		If colidx.TryGetValue("discount_perc", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_discount_perc = Nothing
			Else
				' Percentages are capped at the (12,4) maximum, matching the discount_perc
				' setter's upper bound.
				_discount_perc = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,4))
			End If
		End If


		If colidx.TryGetValue("editdate", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_editdate = Nothing
			Else
				_editdate = reader.GetDateTime(ordinal)
			End If
		End If


		If colidx.TryGetValue("jobno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_jobno = Nothing
			Else
				_jobno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("linetotal_exc", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_linetotal_exc = Nothing
			Else
				_linetotal_exc = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		If colidx.TryGetValue("linetotal_inc", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_linetotal_inc = Nothing
			Else
				_linetotal_inc = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		If colidx.TryGetValue("quantity", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_quantity = Nothing
			Else
				' Quantities are capped at the (18,4) maximum.
				_quantity = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(18,4))
			End If
		End If


		If colidx.TryGetValue("quantity_allocated", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_quantity_allocated = Nothing
			Else
				_quantity_allocated = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(18,4))
			End If
		End If


		If colidx.TryGetValue("serverno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_serverno = 0
			Else
				_serverno = reader.GetInt32(ordinal)
			End If
		End If


		' The reader looks for a column named "stock_unit", not "stock_unitno".
		If colidx.TryGetValue("stock_unit", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_stock_unitno = Nothing
			Else
				_stock_unitno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("stockno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_stockno = Nothing
			Else
				_stockno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("unitprice_exc", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_unitprice_exc = Nothing
			Else
				_unitprice_exc = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		If colidx.TryGetValue("unitprice_inc", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_unitprice_inc = Nothing
			Else
				_unitprice_inc = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		' The editing-user id comes from a column named "useredit".
		If colidx.TryGetValue("useredit", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_usereditno = Nothing
			Else
				_usereditno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("vatamount", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_vatamount = Nothing
			Else
				_vatamount = Math.Min(reader.GetDecimal(ordinal),Main.MaxValuePrecisionScale(12,2))
			End If
		End If


		If colidx.TryGetValue("vatno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_vatno = Nothing
			Else
				_vatno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("is_grouper", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_is_grouper = Nothing
			Else
				' Bit columns are read with GetBoolean. A database null becomes False through the
				' Nothing assignment above.
				_is_grouper = reader.GetBoolean(ordinal)
			End If
		End If


		If colidx.TryGetValue("group_heading", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_group_heading = Nothing
			Else
				_group_heading = reader.GetString(ordinal)
			End If
		End If


		If colidx.TryGetValue("orderer", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_orderer = Nothing
			Else
				_orderer = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("description_long", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_description_long = Nothing
			Else
				' Long text is read as-is, with no length limit applied.
				_description_long = reader.GetString(ordinal)
			End If
		End If


		If colidx.TryGetValue("sending_warehouseno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_sending_warehouseno = Nothing
			Else
				_sending_warehouseno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("customerequipmentno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_customerequipmentno = Nothing
			Else
				_customerequipmentno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("lot_reference", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_lot_reference = Nothing
			Else
				_lot_reference = reader.GetString(ordinal)
			End If
		End If


		If colidx.TryGetValue("lotno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_lotno = Nothing
			Else
				_lotno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("is_return", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_is_return = Nothing
			Else
				_is_return = reader.GetBoolean(ordinal)
			End If
		End If


		If colidx.TryGetValue("inv_rule_actionno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_inv_rule_actionno = Nothing
			Else
				_inv_rule_actionno = reader.GetInt32(ordinal)
			End If
		End If


		If colidx.TryGetValue("is_tradein", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_is_tradein = Nothing
			Else
				_is_tradein = reader.GetBoolean(ordinal)
			End If
		End If


		If colidx.TryGetValue("added_by_empno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_added_by_empno = Nothing
			Else
				' The last column read. Any column added to the table needs matching entries here,
				' in _Fields, _FromDictionary and _ToDictionary so that all four stay aligned.
				_added_by_empno = reader.GetInt32(ordinal)
			End If
		End If

  	End Sub


End Class
End Namespace
