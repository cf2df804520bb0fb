' Maps one row of ST_GOODS_RECEIVING_SERIAL, keyed by grvserialno. A row holds a serial string of
' up to 100 characters, an optional expiry date, a plain integer grvno and a nullable grvdetailno
' that links to a St_Goods_Receiving_Detail loaded on demand. Setters pass each value through
' PropertyModify and call PropertyHasChanged only when the stored value differs. The grvdetailno
' setter also drops the cached detail and can reject a missing id when a context is attached.
' _FromDictionary, _ToDictionary and _FromSQLReader move the five column values in and out through
' the backing fields without notices.
Imports melredor.Common
Imports melredor.Stock

Namespace DD.Stock
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Partial Public Class St_Goods_Receiving_Serial
	Inherits DDbase
#Region "constructors"
	Sub New()

	End Sub
#End Region


#Region "Base Table properties"
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "ST_GOODS_RECEIVING_SERIAL"
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			' Reads and writes go through the grvserialno property, so assigning __primarykey is
			' subject to PropertyModify and change tracking.
			Return grvserialno
		End Get
		Set(value As Object)
			grvserialno = value
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "grvserialno"
		End Get
	End Property

	Public ReadOnly Property grvserialno_NiceID() As String
		Get
			Return grvserialno.ToString
		End Get
	End Property

#End Region

#Region "Fields"
	Private _grvserialno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property grvserialno() As Integer
		Get
			Return _grvserialno
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			value = PropertyModify("grvserialno", value)
			If _grvserialno <> value Then haschanged = True
			If haschanged Then
				_grvserialno = value
				PropertyHasChanged("grvserialno")
			End If
		End Set
	End Property
	Private _grvdetailno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property grvdetailno() As Nullable(Of Integer)
		Get
			Return _grvdetailno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero is treated as no detail: a stored 4 set to 0 becomes Nothing and raises a
			' change for grvdetailno.
			If value Is Nothing OrElse (value = 0) Then value = Nothing
			Dim haschanged As Boolean = False
			value = PropertyModify("grvdetailno", value)
			If value Is Nothing Then
				If _grvdetailno.HasValue Then haschanged = True
			Else
				If Not value.Equals(_grvdetailno) Then haschanged = True
			End If
			If haschanged Then
				' The existence check runs only when a context is attached, a value is present,
				' the context is not loading and __checkForeignExists is on.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Goods_Receiving_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING_DETAIL #{0} Does Not Exist In Database [St_Goods_Receiving_Serial]", value))

				' Dropping the cached detail makes the next Grvdetail access load the row for the
				' new id.
				_Grvdetail = Nothing
				_grvdetailno = value
				PropertyHasChanged("grvdetailno")
			End If
		End Set
	End Property
#End Region

#Region "Foreign Objects"

	Private _Grvdetail As Global.melredor.Stock.St_Goods_Receiving_Detail = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Grvdetail As Global.melredor.Stock.St_Goods_Receiving_Detail
		Get
			' With no id the getter returns Nothing; if nothing is cached, __AutoLoad chooses
			' between loading now and throwing.
			If Not _grvdetailno.HasValue Then Return Nothing
			If _Grvdetail Is Nothing Then
				If __AutoLoad Then
					loadGrvdetail()
				Else
					Throw New Exception("Attempted to access Grvdetail before calling loadGrvdetail [ST_GOODS_RECEIVING_DETAIL]")
				End If
			End If
			Return _Grvdetail
		End Get
	End Property

	Public ReadOnly Property grvdetailno_NiceID() As String
		Get
			If Not grvdetailno.HasValue Then Return Nothing
			Dim id As Nullable(Of Integer) = grvdetailno
			Return id.ToString
		End Get
	End Property

	Public Function isloadedGrvdetail() As Boolean
		If _Grvdetail Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadGrvdetail()
		_Grvdetail = Nothing
	End Sub
	''' <summary>
	''' reload forces a fetch, and cached selects dx.LoadCached over dx.Load; with no context the
	''' method is a silent no-op under __AutoLoad and throws otherwise.
	''' </summary>
	Public Sub loadGrvdetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim dx = _ddx
		If dx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadGrvdetail")
		End If
		If Not _grvdetailno.HasValue Then _Grvdetail = Nothing : Exit Sub
		' A loaded detail is kept only when reload is False and its key still equals _grvdetailno.
		If _Grvdetail IsNot Nothing Then
			If reload Then
			ElseIf _Grvdetail Is Nothing OrElse _Grvdetail.__primarykey <> _grvdetailno Then
			Else
				Exit Sub
			End If
		End If
		If cached Then
			_Grvdetail = dx.LoadCached(Of Global.melredor.Stock.St_Goods_Receiving_Detail)(_grvdetailno)
		Else
			_Grvdetail = dx.Load(Of Global.melredor.Stock.St_Goods_Receiving_Detail)(_grvdetailno)
		End If
	End Sub

	''' <summary>
	''' Example: with _grvdetailno 3 and ob keyed 3, ob is cached and the method returns with no
	''' notice; with ob keyed 8, the id becomes 8 and grvdetailno is reported changed; Nothing
	''' clears both. The id is written directly, so no existence check runs.
	''' </summary>
	Public Sub setGrvdetail(ob As Global.melredor.Stock.St_Goods_Receiving_Detail)
		Dim haschanged As Boolean
		If isloadedGrvdetail() Then
			If Not Grvdetail Is ob Then haschanged = True Else haschanged = False
		Else : haschanged = True
		End If
		_Grvdetail = ob
		If ob Is Nothing Then
			_grvdetailno = Nothing
		Else
			If _grvdetailno.HasValue AndAlso _grvdetailno = ob.__primarykey Then Exit Sub
			_grvdetailno = Convert.ToInt32(ob.__primarykey)
			haschanged = True
		End If
		If haschanged Then PropertyHasChanged("grvdetailno")
	End Sub
#End Region

#Region "Foreign Object Id proxies"
#End Region

#Region "Fields"
	Private _grvno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property grvno() As Integer
		Get
			Return _grvno
		End Get
		Set(value As Integer)
			' As an Integer, grvno keeps 0 as a value rather than turning it into Nothing, and no
			' foreign existence check is made.
			Dim haschanged As Boolean = False
			value = PropertyModify("grvno", value)
			If _grvno <> value Then haschanged = True
			If haschanged Then
				_grvno = value
				PropertyHasChanged("grvno")
			End If
		End Set
	End Property
	Private _serial As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property serial() As String
		Get
			Return _serial
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			' Values longer than 100 characters are cut to the first 100 before PropertyModify,
			' and haschanged is forced to True, so a 120-character value raises a change even when
			' its first 100 characters match the stored serial.
			If Not value Is Nothing AndAlso value.Length > 100 Then
				value = value.Substring(0, 100)
				haschanged = True
			End If
			value = PropertyModify("serial", value)
			If value Is Nothing Then
				If _serial IsNot Nothing Then haschanged = True
			Else
				' String.Equals compares ordinally and is case-sensitive, so "ab" replacing "AB"
				' counts as a change.
				If Not value.Equals(_serial) Then haschanged = True
			End If
			If haschanged Then
				_serial = value
				PropertyHasChanged("serial")
			End If
		End Set
	End Property
	Private _expiry_date As Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property expiry_date() As Nullable(Of Date)
		Get
			Return _expiry_date
		End Get
		Set(value As Nullable(Of Date))
			Dim haschanged As Boolean = False
			value = PropertyModify("expiry_date", value)
			If value Is Nothing Then
				If _expiry_date.HasValue Then haschanged = True
			Else
				' Equality compares the full DateTime, so the same date with a different time of
				' day counts as a change.
				If Not value.Equals(_expiry_date) Then haschanged = True
			End If
			If haschanged Then
				_expiry_date = value
				PropertyHasChanged("expiry_date")
			End If
		End Set
	End Property
#End Region

#Region "fielddef, sanitizedict,fromdict,  todict, fromsqlreader"
	''' <summary>
	''' Name-to-type map passed to DDbase.SanitizeDictionary; Grvdetail appears with the type of its
	''' id column.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(5)
		dict("grvserialno") = GetType(Integer)
		dict("grvdetailno") = GetType(Nullable(Of Integer))
		dict("Grvdetail") = GetType(Nullable(Of Integer))
		dict("grvno") = GetType(Integer)
		dict("serial") = GetType(String)
		dict("expiry_date") = GetType(Nullable(Of Date))
		Return dict
	End Function


	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' Fields are set directly, so the 100-character limit, PropertyModify and notices are skipped.
	''' DBNull gives 0 for grvserialno and grvno and Nothing for the other fields, and keys missing
	''' from dict leave their fields unchanged.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim o As Object = Nothing
		If dict.TryGetValue("grvserialno", o) Then
			If o Is DBNull.Value Then _grvserialno = Nothing Else _grvserialno = CType(o, Integer)
		End If
		If dict.TryGetValue("grvdetailno", o) Then
			If o Is DBNull.Value Then _grvdetailno = Nothing Else _grvdetailno = CType(o, Nullable(Of Integer))
		End If
		If dict.TryGetValue("grvno", o) Then
			If o Is DBNull.Value Then _grvno = Nothing Else _grvno = CType(o, Integer)
		End If
		If dict.TryGetValue("serial", o) Then
			If o Is DBNull.Value Then _serial = Nothing Else _serial = CType(o, String)
		End If
		If dict.TryGetValue("expiry_date", o) Then
			If o Is DBNull.Value Then _expiry_date = Nothing Else _expiry_date = CType(o, Nullable(Of Date))
		End If
	End Sub

	''' <summary>
	''' Holds the five column values only; the loaded Grvdetail object is not included.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(5)
		dict("grvserialno") = _grvserialno
		dict("grvdetailno") = _grvdetailno
		dict("grvno") = _grvno
		dict("serial") = _serial
		dict("expiry_date") = _expiry_date
		Return dict
	End Function


	''' <summary>
	''' Columns absent from colidx are skipped, and serial is read as is with no length cut.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("grvserialno", idx) Then
			If reader.IsDBNull(idx) Then _grvserialno = Nothing Else _grvserialno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("grvdetailno", idx) Then
			If reader.IsDBNull(idx) Then _grvdetailno = Nothing Else _grvdetailno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("grvno", idx) Then
			If reader.IsDBNull(idx) Then _grvno = Nothing Else _grvno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("serial", idx) Then
			If reader.IsDBNull(idx) Then _serial = Nothing Else _serial = reader.GetString(idx)
		End If
		If colidx.TryGetValue("expiry_date", idx) Then
			If reader.IsDBNull(idx) Then _expiry_date = Nothing Else _expiry_date = reader.GetDateTime(idx)
		End If
	End Sub
#End Region

End Class
End Namespace
