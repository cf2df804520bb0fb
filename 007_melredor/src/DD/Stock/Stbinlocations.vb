' Maps one row of the STBINLOCATIONS table, keyed by groupno, to an object whose setters clamp or
' normalise the incoming value, pass it through PropertyModify, and call PropertyHasChanged only
' when the stored value then differs. parentno points at another row of the same table. The
' matching Parent object is fetched lazily through the _ddx context by loadParent, or assigned
' with setParent, and is dropped whenever parentno changes. Rows come in through _FromSQLReader or
' _FromDictionary, which write the backing fields directly and so bypass the setters' checks and
' notifications; _ToDictionary writes the fields back out.
Option Strict Off
Imports ServiceStack.Text
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Stock
<Serializable(), DataContract()>
Public Class Stbinlocations
	Inherits DDbase


	Sub New()
		
		
	End Sub

	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "STBINLOCATIONS"
		End Get
	End Property
    <IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return groupno
		End Get
		Set
			' Routes through the groupno setter, so change tracking applies; CType throws if the
			' object cannot convert to Integer.
			Me.groupno = CType(value, Integer)
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "groupno"
		End Get
	End Property

	Public ReadOnly Property groupno_NiceID() As String
		Get
			Return groupno.ToString
		End Get
	End Property


	Private _groupno As Integer
	<DataMember()> _
	Public Overridable Property groupno() As Integer
		Get
			Return _groupno
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean = False
			' PropertyModify may replace the value, and the change test compares its result, not
			' the caller's value, with the stored one.
			value = PropertyModify("groupno", value)
			If Me._groupno <> value Then changed = True
			If changed Then
				Me._groupno = value
				Me.PropertyHasChanged("groupno")
			End If
		End Set
	End Property
	Private _description As String
	<DataMember()> _
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Truncation to 100 characters forces a change notification. Setting the same
			' 120-character string twice therefore notifies both times, even though the stored 100
			' characters are equal.
			If Not value Is Nothing AndAlso value.Length > 100 Then
				value = value.Substring(0, 100)
				changed = True
			End If

			value = PropertyModify("description", value)
			If value Is Nothing Then
				If Not Me._description Is Nothing Then changed = True
			Else
				If Not value.Equals(Me._description) Then changed = True
			End If
			If changed Then
				Me._description = value
				Me.PropertyHasChanged("description")
			End If
		End Set
	End Property
	Private _parentno As Nullable(Of Integer)
	<DataMember()> _
	Public Overridable Property parentno() As Nullable(Of Integer)
		Get
			Return _parentno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' Zero is treated as no parent, so parentno = 0 stores Nothing.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("parentno", value)
			If Not value.HasValue Then
				If Me._parentno.HasValue Then changed = True
			Else
				If Not value.Equals(Me._parentno) Then changed = True
			End If
			If changed Then
				If Not _ddx Is Nothing AndAlso value.HasValue Then
					' The existence query runs only when a context is attached, it is not loading
					' rows, and __checkForeignExists is set. A missing row throws before any field
					' changes.
					If Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of melredor.Stock.Stbinlocations)(value) Then Throw New DatabaseNotFoundException(String.Format("STBINLOCATIONS #{0} Does Not Exist In Database [Stbinlocations]", value))
					End If
				End If
				' Clears the cached object so the next Parent access loads the row matching the
				' new key.
				Me._Parent = Nothing
				Me._parentno = value
				Me.PropertyHasChanged("parentno")
			End If
		End Set
	End Property
	Private _Parent As melredor.Stock.Stbinlocations = Nothing
	<System.ComponentModel.Browsable(True)> _
	<JsonIgnore()> _
	<IgnoreDataMember()> _
	Public Overridable ReadOnly Property Parent() As melredor.Stock.Stbinlocations
		Get
			' Without a key there is no parent. With a key but nothing loaded, the getter either
			' auto-loads or throws. Auto-loading can still return Nothing when no context is
			' attached, because loadParent then exits silently.
			If Not _parentno.HasValue Then Return Nothing
			If Me._Parent Is Nothing Then
				If __AutoLoad Then
					loadParent(False, False)
				Else
					Throw New Exception("Attempted to access Parent before calling loadParent [STBINLOCATIONS]")
				End If
			End If
			Return Me._Parent
		End Get
	End Property
	Public ReadOnly Property parentno_NiceID() As String
		Get
			If Not parentno.HasValue Then Return Nothing
			Return parentno.ToString
		End Get
	End Property
	Public Function isloadedParent() As Boolean
		If Me._Parent Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadParent()
		Me._Parent = Nothing
	End Sub
	Public Sub loadParent(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		If ctx Is Nothing Then
			If Not __AutoLoad Then Throw New Exception("_ddx DataContext not set - loadParent")
			Exit Sub
		End If
		If Not Me._parentno.HasValue Then
			Me._Parent = Nothing
			Exit Sub
		End If
        ' Skips the query when the loaded object's key already equals _parentno, unless reload is
        ' requested.
        If Not Me._Parent Is Nothing AndAlso Not reload AndAlso Not Me._Parent Is Nothing AndAlso DirectCast(Me._Parent, Stbinlocations).__primarykey = Me._parentno Then Exit Sub
		If cached Then
			Me._Parent = ctx.LoadCached(Of melredor.Stock.Stbinlocations)(Me._parentno)
		Else
			Me._Parent = ctx.Load(Of melredor.Stock.Stbinlocations)(Me._parentno)
		End If
	End Sub
	''' <summary>
	''' Sets the object and key together without PropertyModify or an existence check. For a
	''' non-null object, the notification fires only if its key differs from _parentno. Passing
	''' Nothing notifies on every call.
	''' </summary>
	Public Sub setParent(ob As melredor.Stock.Stbinlocations)
		Dim changed As Boolean
		If Me.isloadedParent Then
			changed = If(Me.Parent Is ob, False, True)
		Else
			changed = True
		End If
		Me._Parent = ob
		If ob Is Nothing Then
			Me._parentno = Nothing
		Else
			If Me._parentno.HasValue AndAlso Me._parentno = DirectCast(ob, Stbinlocations).__primarykey Then
				changed = False
			Else
				Me._parentno = DirectCast(ob, Stbinlocations).__primarykey
				changed = True
			End If
		End If
		If changed Then Me.PropertyHasChanged("parentno")
	End Sub

	Private _square_meter As Decimal
	<DataMember()> _
	Public Overridable Property square_meter() As Decimal
		Get
			Return _square_meter
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' Values outside decimal(18,6) are clamped to its bounds, except while the context is
			' loading, when they are kept as given.
			If value > Main.MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(18, 6)
			End If
			If value < Main.MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(18, 6)
			End If
			value = PropertyModify("square_meter", value)
			If Not Me._square_meter = value Then changed = True
			If changed Then
				Me._square_meter = value
				Me.PropertyHasChanged("square_meter")
			End If
		End Set
	End Property


	''' <summary>
	''' Field-name-to-type map used by SanitizeDictionary; Parent is listed with the key's type,
	''' Nullable(Of Integer).
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		Dim _Type As Dictionary(Of String, System.Type) = New Dictionary(Of String, System.Type)(4)
		_Type("groupno") = GetType(Integer)
		_Type("description") = GetType(String)
		_Type("parentno") = GetType(Nullable(Of Integer))
		_Type("Parent") = GetType(Nullable(Of Integer))
		_Type("square_meter") = GetType(Decimal)
		Return _Type
	End Function
	Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function

	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' Sanitising is optional; without it, each value must already cast to the field's type or
		' CType throws.
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim O As Object = Nothing
		' Absent keys leave fields untouched, so a partial dictionary updates only the fields it
		' names. DBNull resets a field to its default, which is 0 for groupno and square_meter.
		If dict.TryGetValue("groupno", O) Then
			If O Is DBNull.Value Then
				Me._groupno = Nothing
			Else
				Me._groupno = CType(O, Integer)
			End If
		End If
		If dict.TryGetValue("description", O) Then
			If O Is DBNull.Value Then
				Me._description = Nothing
			Else
				Me._description = CType(O, String)
			End If
		End If
		If dict.TryGetValue("parentno", O) Then
			If O Is DBNull.Value Then
				Me._parentno = Nothing
			Else
				Me._parentno = CType(O, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("square_meter", O) Then
			If O Is DBNull.Value Then
				Me._square_meter = Nothing
			Else
				Me._square_meter = CType(O, Decimal)
			End If
		End If
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(4)
		' Emits the raw fields; a missing parentno appears as Nothing rather than DBNull.
		dict("groupno") = Me._groupno
		dict("description") = Me._description
		dict("parentno") = Me._parentno
		dict("square_meter") = Me._square_meter
		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals; columns it lacks are skipped and keep their
	''' current values.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim ord As Integer = 0
		If colidx.TryGetValue("groupno", ord) Then
			If reader.IsDBNull(ord) Then
				Me._groupno = Nothing
			Else
				Me._groupno = reader.GetInt32(ord)
			End If
		End If
		If colidx.TryGetValue("description", ord) Then
			If reader.IsDBNull(ord) Then
				Me._description = Nothing
			Else
				Me._description = reader.GetString(ord)
			End If
		End If
		If colidx.TryGetValue("parentno", ord) Then
			If reader.IsDBNull(ord) Then
				Me._parentno = Nothing
			Else
				Me._parentno = reader.GetInt32(ord)
			End If
		End If
		If colidx.TryGetValue("square_meter", ord) Then
			If reader.IsDBNull(ord) Then
				Me._square_meter = Nothing
			Else
				' Reader values are capped at the decimal(18,6) maximum only; no lower bound is
				' applied here.
				Me._square_meter = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(18, 6))
			End If
		End If
	End Sub
End Class
End Namespace
