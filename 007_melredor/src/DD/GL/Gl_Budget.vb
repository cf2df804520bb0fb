' Maps one GL_BUDGET row, keyed by glbudgetno, to an object holding a year, a month and a target
' amount, with an optional link to a GL account and to a branch. Property setters run each value
' through PropertyModify and call PropertyHasChanged only when the stored value actually differs.
' The two link keys treat 0 as no link, may check the target row exists through the context, and
' clear the cached related object. Related objects are fetched lazily by loadGlacc or loadBranch,
' or on first access when __AutoLoad is on. Rows enter through _FromDictionary or _FromSQLReader,
' which write fields directly without notification, and leave through _ToDictionary.
Namespace DD.GL
<System.Serializable(), System.Runtime.Serialization.DataContract()> _
Public Class Gl_Budget
    Inherits DDbase

	Private _glbudgetno As Integer
	Private _glaccno As System.Nullable(Of Integer)
	''' <summary>
	''' Cached related account; the glaccno setter sets it back to Nothing so it is never kept for
	''' an old key.
	''' </summary>
	Private _Glacc As melredor.GL.Glaccount = Nothing
	Private _year_ As Integer
	Private _month_ As Integer
	Private _target As Decimal
	Private _branchno As System.Nullable(Of Integer)
	Private _Branch As melredor.Common.C_Branches = Nothing

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return ("GL_BUDGET")
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			Return (Me.glbudgetno)
		End Get
		Set(value As Object)
			' Goes through the glbudgetno setter rather than the field, so PropertyModify and
			' change notification still apply; CInt throws if the value cannot be converted.
			Me.glbudgetno = CInt(value)
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "glbudgetno"
		End Get
	End Property

	ReadOnly Property glbudgetno_NiceID As String
		Get
			Return (Me.glbudgetno.ToString)
		End Get
	End Property

	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property glbudgetno() As Integer
		Get
			Return _glbudgetno
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			' PropertyModify may replace the value, and the comparison uses the replaced value, so
			' a hook that maps input back to the current value records no change.
			value = Me.PropertyModify("glbudgetno", value)
			If _glbudgetno <> value Then
				changed = True
			End If
			If changed = True Then
				_glbudgetno = value
				Me.PropertyHasChanged("glbudgetno")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property glaccno() As System.Nullable(Of Integer)
		Get
			Return _glaccno
		End Get
		Set(value As System.Nullable(Of Integer))
			' A key of 0 is stored as Nothing, so 0 and Nothing both mean no account; setting 0
			' when the key is already Nothing records no change.
			If value = (0) Then
				value = Nothing
			End If
			Dim changed As Boolean = False
			value = Me.PropertyModify("glaccno", value)
			If value Is Nothing Then
				If Not _glaccno Is Nothing Then
					changed = True
				End If
			Else
				' Nullable Equals compares both value and presence, so a value against a Nothing
				' field counts as a change.
				If Not value.Equals(_glaccno) Then
					changed = True
				End If
			End If
			If changed = True Then
				Dim fexist As Boolean = False
				' The existence check runs only with a context, a non-empty key, the context not
				' loading and __checkForeignExists on; a missing row throws before any field is
				' touched, leaving the old key in place.
				If Not _ddx Is Nothing AndAlso Not value Is Nothing Then
					If Not _ddx._loading And Me.__checkForeignExists = True Then
						fexist = _ddx.Exists(Of melredor.GL.Glaccount)((value))
						If fexist = False Then
							Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Budget]", value))
						End If
					End If
				End If
				' Dropping the cached account makes the next Glacc access load the row for the new
				' key.
				Me._Glacc = Nothing
				_glaccno = value
				Me.PropertyHasChanged("glaccno")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	Public Overridable ReadOnly Property Glacc As melredor.GL.Glaccount
		Get
			' With no key this returns Nothing without loading; otherwise it loads on demand or
			' throws when __AutoLoad is off.
			If _glaccno Is Nothing Then
				Return Nothing
			End If
			If _Glacc Is Nothing Then
				If Me.__AutoLoad = True Then
					' With __AutoLoad on and no context, loadGlacc returns quietly, so this getter
					' can return Nothing even though glaccno has a value.
					Me.loadGlacc()
				Else
					Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
				End If
			End If
			Return _Glacc
		End Get
	End Property

	ReadOnly Property glaccno_NiceID As String
		Get
			If Me.glaccno Is Nothing Then
				Return (Nothing)
			End If
			Dim vv As System.Nullable(Of Integer) = Me.glaccno
			Return (vv.ToString)
		End Get
	End Property

	Public Function isloadedGlacc() As Boolean
		If Me._Glacc Is Nothing Then
			Return (False)
		End If
		Return (True)
	End Function

	Public Sub unloadGlacc()
		Me._Glacc = Nothing
	End Sub

	''' <summary>
	''' reload forces a fetch; otherwise a cached account whose key matches glaccno is kept. cached
	''' chooses LoadCached over Load on the context.
	''' </summary>
	Public Sub loadGlacc(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If Me.__AutoLoad = True Then Return
			Throw New Exception("_ddx DataContext not set - loadGlacc")
		End If
		If _glaccno Is Nothing Then
			Me._Glacc = Nothing
		Else
			If Not Me._Glacc Is Nothing Then
				If reload = False Then
					If Not Me._Glacc Is Nothing Then
						If Me._Glacc.__primarykey = _glaccno Then Exit Sub
					End If
				End If
			End If
			If cached = True Then
				Me._Glacc = ddx.LoadCached(Of melredor.GL.Glaccount)((_glaccno))
			Else
				Me._Glacc = ddx.Load(Of melredor.GL.Glaccount)((_glaccno))
			End If
		End If
	End Sub

	''' <summary>
	''' Sets the object and the key together, skipping PropertyModify and the existence check.
	''' </summary>
	Public Sub setGlacc(ob As melredor.GL.Glaccount)
		Dim changed As Boolean = False
		If isloadedGlacc() = True Then
			If Not (Me.Glacc Is ob) Then
				changed = True
			End If
		Else
			changed = True
		End If
		Me._Glacc = ob
		If ob Is Nothing Then
			_glaccno = Nothing
		Else
			If Not _glaccno Is Nothing Then
				' When the key already matches the object's key, it returns without notification
				' even if a different object instance was stored.
				If Me._glaccno = ob.__primarykey Then
					changed = False
					Exit Sub
				End If
			End If
			' Any other non-empty object copies its key and always notifies; passing Nothing
			' clears the key and notifies too.
			_glaccno = Convert.ToInt32(ob.__primarykey)
			changed = True
		End If
		If changed = True Then
			Me.PropertyHasChanged("glaccno")
		End If
	End Sub

	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property year_() As Integer
		Get
			Return _year_
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			value = Me.PropertyModify("year_", value)
			If _year_ <> value Then
				changed = True
			End If
			If changed = True Then
				_year_ = value
				Me.PropertyHasChanged("year_")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property month_() As Integer
		Get
			Return _month_
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			value = Me.PropertyModify("month_", value)
			If _month_ <> value Then
				changed = True
			End If
			If changed = True Then
				_month_ = value
				Me.PropertyHasChanged("month_")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property target() As Decimal
		Get
			Return _target
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			' Out-of-range targets are clamped to the bounds Main gives for precision 12, scale 2,
			' except while the context is loading, when the value is kept as is.
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			' Clamping happens before PropertyModify, so a hook sees the already clamped value and
			' may still return one out of range.
			value = Me.PropertyModify("target", value)
			If _target <> value Then
				changed = True
			End If
			If changed = True Then
				_target = value
				Me.PropertyHasChanged("target")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property branchno() As System.Nullable(Of Integer)
		Get
			Return _branchno
		End Get
		Set(value As System.Nullable(Of Integer))
			' Same rules as glaccno: 0 becomes Nothing, a changed key may be checked for
			' existence, and the cached branch is dropped.
			If value = (0) Then
				value = Nothing
			End If
			Dim changed As Boolean = False
			value = Me.PropertyModify("branchno", value)
			If value Is Nothing Then
				If Not _branchno Is Nothing Then
					changed = True
				End If
			Else
				If Not value.Equals(_branchno) Then
					changed = True
				End If
			End If
			If changed = True Then
				Dim fexist As Boolean = False
				If Not _ddx Is Nothing AndAlso Not value Is Nothing Then
					If Not _ddx._loading And Me.__checkForeignExists = True Then
						fexist = _ddx.Exists(Of melredor.Common.C_Branches)((value))
						If fexist = False Then
							Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Budget]", value))
						End If
					End If
				End If
				Me._Branch = Nothing
				_branchno = value
				Me.PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
		Get
			If _branchno Is Nothing Then
				Return Nothing
			End If
			If _Branch Is Nothing Then
				If Me.__AutoLoad = True Then
					Me.loadBranch()
				Else
					Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
				End If
			End If
			Return _Branch
		End Get
	End Property

	ReadOnly Property branchno_NiceID As String
		Get
			If Me.branchno Is Nothing Then
				Return (Nothing)
			End If
			Dim vv As System.Nullable(Of Integer) = Me.branchno
			Return (vv.ToString)
		End Get
	End Property

	Public Function isloadedBranch() As Boolean
		If Me._Branch Is Nothing Then
			Return (False)
		End If
		Return (True)
	End Function

	Public Sub unloadBranch()
		Me._Branch = Nothing
	End Sub

	Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			' Without a context, auto-load mode gives up silently, while explicit loading throws.
			If Me.__AutoLoad = True Then Return
			Throw New Exception("_ddx DataContext not set - loadBranch")
		End If
		If _branchno Is Nothing Then
			Me._Branch = Nothing
		Else
			If Not Me._Branch Is Nothing Then
				If reload = False Then
					If Not Me._Branch Is Nothing Then
						If Me._Branch.__primarykey = _branchno Then Exit Sub
					End If
				End If
			End If
			If cached = True Then
				Me._Branch = ddx.LoadCached(Of melredor.Common.C_Branches)((_branchno))
			Else
				Me._Branch = ddx.Load(Of melredor.Common.C_Branches)((_branchno))
			End If
		End If
	End Sub

	''' <summary>
	''' Mirrors setGlacc: an object whose key equals branchno ends the call without notification;
	''' otherwise the key is copied and branchno is reported changed.
	''' </summary>
	Public Sub setBranch(ob As melredor.Common.C_Branches)
		Dim changed As Boolean = False
		If isloadedBranch() = True Then
			If Not (Me.Branch Is ob) Then
				changed = True
			End If
		Else
			changed = True
		End If
		Me._Branch = ob
		If ob Is Nothing Then
			_branchno = Nothing
		Else
			If Not _branchno Is Nothing Then
				If Me._branchno = ob.__primarykey Then
					changed = False
					Exit Sub
				End If
			End If
			_branchno = Convert.ToInt32(ob.__primarykey)
			changed = True
		End If
		If changed = True Then
			Me.PropertyHasChanged("branchno")
		End If
	End Sub

	''' <summary>
	''' Name-to-type map passed to DDbase.SanitizeDictionary; it also lists the navigation names
	''' Glacc and Branch, typed as nullable integers. The capacity of 6 is only an initial size, and
	''' the dictionary grows to hold all eight entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		Dim strret As New Dictionary(Of String, Type)(6)
		strret.Add("glbudgetno", GetType(Integer))
		strret.Add("glaccno", GetType(System.Nullable(Of Integer)))
		strret.Add("Glacc", GetType(System.Nullable(Of Integer)))
		strret.Add("year_", GetType(Integer))
		strret.Add("month_", GetType(Integer))
		strret.Add("target", GetType(Decimal))
		strret.Add("branchno", GetType(System.Nullable(Of Integer)))
		strret.Add("Branch", GetType(System.Nullable(Of Integer)))
		Return strret
	End Function

	Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return (DDbase.SanitizeDictionary(Gl_Budget._Fields, dict))
	End Function

	''' <summary>
	''' Writes backing fields directly, so no PropertyModify, clamping, existence check or change
	''' notification happens, and cached related objects are left as they were even if a key
	''' changes. Keys absent from dict leave their fields unchanged.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize = True Then
			dict = Gl_Budget._SanitizeDictionary(dict)
		End If
		Dim value As Object = Nothing
		If dict.TryGetValue("glbudgetno", value) Then
			' DBNull maps to 0 for integers and Nothing for keys; a non-null value is converted
			' implicitly from Object, so a value of the wrong type throws here.
			If value Is System.DBNull.Value Then
				Me._glbudgetno = 0
			Else
				Me._glbudgetno = value
			End If
		End If
		If dict.TryGetValue("glaccno", value) Then
			If value Is System.DBNull.Value Then
				Me._glaccno = Nothing
			Else
				Me._glaccno = value
			End If
		End If
		If dict.TryGetValue("year_", value) Then
			If value Is System.DBNull.Value Then
				Me._year_ = 0
			Else
				Me._year_ = value
			End If
		End If
		If dict.TryGetValue("month_", value) Then
			If value Is System.DBNull.Value Then
				Me._month_ = 0
			Else
				Me._month_ = value
			End If
		End If
		If dict.TryGetValue("target", value) Then
			If value Is System.DBNull.Value Then
				' Nothing assigned to a Decimal gives 0, so a null target reads back as 0.
				Me._target = Nothing
			Else
				Me._target = value
			End If
		End If
		If dict.TryGetValue("branchno", value) Then
			If value Is System.DBNull.Value Then
				Me._branchno = Nothing
			Else
				Me._branchno = value
			End If
		End If
	End Sub

	''' <summary>
	''' Holds only the six column values, not the related objects; an unset key is stored as Nothing
	''' rather than 0.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim strret As New Dictionary(Of String, Object)(6)
		strret.Add("glbudgetno", _glbudgetno)
		strret.Add("glaccno", _glaccno)
		strret.Add("year_", _year_)
		strret.Add("month_", _month_)
		strret.Add("target", _target)
		strret.Add("branchno", _branchno)
		Return strret
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals, and columns missing from it are skipped,
	''' leaving those fields unchanged. Like _FromDictionary, this bypasses setters and
	''' notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("glbudgetno", i) Then
			If reader.IsDBNull(i) Then
				Me._glbudgetno = 0
			Else
				Me._glbudgetno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("glaccno", i) Then
			If reader.IsDBNull(i) Then
				Me._glaccno = Nothing
			Else
				Me._glaccno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("year_", i) Then
			If reader.IsDBNull(i) Then
				Me._year_ = 0
			Else
				Me._year_ = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("month_", i) Then
			If reader.IsDBNull(i) Then
				Me._month_ = 0
			Else
				Me._month_ = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("target", i) Then
			If reader.IsDBNull(i) Then
				Me._target = Nothing
			Else
				' Only the upper bound is applied here, unlike the target setter, so a value below
				' the minimum is kept as read.
				Me._target = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("branchno", i) Then
			If reader.IsDBNull(i) Then
				Me._branchno = Nothing
			Else
				Me._branchno = reader.GetInt32(i)
			End If
		End If
	End Sub

End Class
End Namespace
