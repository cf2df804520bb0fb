' Maps a STOCK_CONDITION row to an object with an integer key, a description of at most 255
' characters and a code of at most 20 characters. Each setter shortens over-long text, passes the
' value through PropertyModify and raises PropertyHasChanged only when something changed. The
' dictionary and reader methods fill the fields directly, without truncation or notification.
Imports System.Runtime.Serialization

Namespace DD.Stock
<DataContract(), Serializable()> _
Public Class Stock_Condition
	Inherits DDbase

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "STOCK_CONDITION"
		End Get
	End Property

	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			Return Me.stockconditionno
		End Get
		Set(ByVal value As Object)
			' Routed through the stockconditionno setter, so PropertyModify and notification
			' apply. CInt throws on values that cannot convert.
			Me.stockconditionno = CInt(value)
		End Set
	End Property

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "stockconditionno"
		End Get
	End Property

	Public ReadOnly Property stockconditionno_NiceID() As String
		Get
			Return Me.stockconditionno.ToString()
		End Get
	End Property

	Private _stockconditionno As Integer
	<DataMember(Name:="stockconditionno")> _
	Public Overridable Property stockconditionno() As Integer
		Get
			Return _stockconditionno
		End Get
		Set(ByVal value As Integer)
			Dim _xvalue As Boolean = False
			' Assigning the current value after PropertyModify raises no notification.
			value = CInt(PropertyModify("stockconditionno", value))
			If _stockconditionno <> value Then
				_xvalue = True
			End If
			If _xvalue Then
				_stockconditionno = value
				PropertyHasChanged("stockconditionno")
			End If
		End Set
	End Property
	Private _description As String
	<DataMember(Name:="description")> _
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			Dim _xvalue As Boolean = False
			' Truncation happens before PropertyModify, and the result of PropertyModify is not
			' shortened again. Truncating also marks a change by itself: if the stored text equals
			' the first 255 characters of a longer input, notification is still raised.
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				_xvalue = True
			End If
			value = CType(PropertyModify("description", value), String)
			If value Is Nothing Then
				If Not _description Is Nothing Then
					_xvalue = True
				End If
			Else
				' String.Equals is ordinal and case-sensitive, so "abc" replacing "ABC" counts as
				' a change, and so does an empty string replacing Nothing.
				If Not value.Equals(_description) Then
					_xvalue = True
				End If
			End If
			If _xvalue Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	Private _code As String
	<DataMember(Name:="code")> _
	Public Overridable Property code() As String
		Get
			Return _code
		End Get
		Set(ByVal value As String)
			Dim _xvalue As Boolean = False
			' The code limit is 20 characters. For example, a 25-character input keeps its first
			' 20 characters and always raises notification.
			If Not value Is Nothing AndAlso value.Length > 20 Then
				value = value.Substring(0, 20)
				_xvalue = True
			End If
			value = CType(PropertyModify("code", value), String)
			If value Is Nothing Then
				If Not _code Is Nothing Then
					_xvalue = True
				End If
			Else
				If Not value.Equals(_code) Then
					_xvalue = True
				End If
			End If
			If _xvalue Then
				_code = value
				PropertyHasChanged("code")
			End If
		End Set
	End Property


	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim _t As New Dictionary(Of String, Type)(3)
		_t("stockconditionno") = GetType(Integer)
		_t("description") = GetType(String)
		_t("code") = GetType(String)
		Return _t
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Absent keys leave fields unchanged. DBNull gives 0 for the key and Nothing for the strings.
	''' Strings are stored without the length limits the setters apply.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim _oval As Object = Nothing
		If dict.TryGetValue("stockconditionno", _oval) Then
			If _oval Is DBNull.Value Then
				_stockconditionno = CType(0, Integer)
			Else
				_stockconditionno = CType(_oval, Integer)
			End If
		End If
		If dict.TryGetValue("description", _oval) Then
			If _oval Is DBNull.Value Then
				_description = CType(Nothing, String)
			Else
				_description = CType(_oval, String)
			End If
		End If
		If dict.TryGetValue("code", _oval) Then
			If _oval Is DBNull.Value Then
				_code = CType(Nothing, String)
			Else
				_code = CType(_oval, String)
			End If
		End If
	End Sub
	''' <summary>
	''' Returns the three column values under their column names, with empty strings left as
	''' Nothing.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim _t As New Dictionary(Of String, Object)(3)
		_t("stockconditionno") = _stockconditionno
		_t("description") = _description
		_t("code") = _code
		Return _t
	End Function
	''' <summary>
	''' Columns missing from colidx are skipped. GetString and GetInt32 expect the matching column
	''' types.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("stockconditionno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockconditionno = CType(0, Integer)
			Else
				_stockconditionno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("description", idx) Then
			If reader.IsDBNull(idx) Then
				_description = CType(Nothing, String)
			Else
				_description = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("code", idx) Then
			If reader.IsDBNull(idx) Then
				_code = CType(Nothing, String)
			Else
				_code = reader.GetString(idx)
			End If
		End If
	End Sub
End Class
End Namespace
