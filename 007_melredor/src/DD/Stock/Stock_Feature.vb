' Maps a STOCK_FEATURE row to an object with an integer key, a name and a possiblevalues text of
' at most 255 characters each, and an integer orderer. Setters shorten over-long text, pass each
' value through PropertyModify and raise PropertyHasChanged only on change. _FromDictionary and
' _FromSQLReader write the fields directly, and _ToDictionary reads all four back under their
' column names.
Imports System.Runtime.Serialization

Namespace DD.Stock
<DataContract(), Serializable()> _
Public Class Stock_Feature
	Inherits DDbase

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "STOCK_FEATURE"
		End Get
	End Property

	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			Return Me.stockfeatureno
		End Get
		Set(ByVal value As Object)
			' Goes through the stockfeatureno setter, so PropertyModify and change notification
			' apply. CInt throws if the value cannot convert.
			Me.stockfeatureno = CInt(value)
		End Set
	End Property

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "stockfeatureno"
		End Get
	End Property

	Public ReadOnly Property stockfeatureno_NiceID() As String
		Get
			Return Me.stockfeatureno.ToString()
		End Get
	End Property

	Private _stockfeatureno As Integer
	<DataMember(Name:="stockfeatureno")> _
	Public Overridable Property stockfeatureno() As Integer
		Get
			Return _stockfeatureno
		End Get
		Set(ByVal value As Integer)
			Dim _xvalue As Boolean = False
			' PropertyModify may alter the number first, and assigning the current key again
			' raises no notification.
			value = CInt(PropertyModify("stockfeatureno", value))
			If _stockfeatureno <> value Then
				_xvalue = True
			End If
			If _xvalue Then
				_stockfeatureno = value
				PropertyHasChanged("stockfeatureno")
			End If
		End Set
	End Property
	Private _name As String
	<DataMember(Name:="name")> _
	Public Overridable Property name() As String
		Get
			Return _name
		End Get
		Set(ByVal value As String)
			Dim _xvalue As Boolean = False
			' Input is cut to 255 characters before PropertyModify, and cutting alone marks a
			' change, so notification is raised even when the shortened text equals the stored
			' name.
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				_xvalue = True
			End If
			value = CType(PropertyModify("name", value), String)
			If value Is Nothing Then
				If Not _name Is Nothing Then
					_xvalue = True
				End If
			Else
				' Ordinal, case-sensitive comparison: changing only letter case, or replacing
				' Nothing with an empty string, counts as a change.
				If Not value.Equals(_name) Then
					_xvalue = True
				End If
			End If
			If _xvalue Then
				_name = value
				PropertyHasChanged("name")
			End If
		End Set
	End Property
	Private _possiblevalues As String
	<DataMember(Name:="possiblevalues")> _
	Public Overridable Property possiblevalues() As String
		Get
			Return _possiblevalues
		End Get
		Set(ByVal value As String)
			Dim _xvalue As Boolean = False
			' Has the same 255-character limit and change rules as name. The stored text is kept
			' exactly as given, with no parsing or splitting here.
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				_xvalue = True
			End If
			value = CType(PropertyModify("possiblevalues", value), String)
			If value Is Nothing Then
				If Not _possiblevalues Is Nothing Then
					_xvalue = True
				End If
			Else
				If Not value.Equals(_possiblevalues) Then
					_xvalue = True
				End If
			End If
			If _xvalue Then
				_possiblevalues = value
				PropertyHasChanged("possiblevalues")
			End If
		End Set
	End Property
	Private _orderer As Integer
	<DataMember(Name:="orderer")> _
	Public Overridable Property orderer() As Integer
		Get
			Return _orderer
		End Get
		Set(ByVal value As Integer)
			Dim _xvalue As Boolean = False
			' orderer is a plain Integer with no null state. A value equal to the stored one after
			' PropertyModify raises nothing.
			value = CInt(PropertyModify("orderer", value))
			If _orderer <> value Then
				_xvalue = True
			End If
			If _xvalue Then
				_orderer = value
				PropertyHasChanged("orderer")
			End If
		End Set
	End Property


	''' <summary>
	''' The type map passed to SanitizeDictionary lists the four columns with their declared types.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim _t As New Dictionary(Of String, Type)(4)
		_t("stockfeatureno") = GetType(Integer)
		_t("name") = GetType(String)
		_t("possiblevalues") = GetType(String)
		_t("orderer") = GetType(Integer)
		Return _t
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Keys absent from the dictionary leave fields untouched. DBNull becomes 0 for stockfeatureno
	''' and orderer and Nothing for the strings. No truncation, PropertyModify or notification
	''' happens here.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim _oval As Object = Nothing
		If dict.TryGetValue("stockfeatureno", _oval) Then
			If _oval Is DBNull.Value Then
				_stockfeatureno = CType(0, Integer)
			Else
				_stockfeatureno = CType(_oval, Integer)
			End If
		End If
		If dict.TryGetValue("name", _oval) Then
			If _oval Is DBNull.Value Then
				_name = CType(Nothing, String)
			Else
				_name = CType(_oval, String)
			End If
		End If
		If dict.TryGetValue("possiblevalues", _oval) Then
			If _oval Is DBNull.Value Then
				_possiblevalues = CType(Nothing, String)
			Else
				_possiblevalues = CType(_oval, String)
			End If
		End If
		If dict.TryGetValue("orderer", _oval) Then
			If _oval Is DBNull.Value Then
				_orderer = CType(0, Integer)
			Else
				_orderer = CType(_oval, Integer)
			End If
		End If
	End Sub
	''' <summary>
	''' The four values are copied out as they are, with strings that were never set left as
	''' Nothing.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim _t As New Dictionary(Of String, Object)(4)
		_t("stockfeatureno") = _stockfeatureno
		_t("name") = _name
		_t("possiblevalues") = _possiblevalues
		_t("orderer") = _orderer
		Return _t
	End Function
	''' <summary>
	''' Reads only the columns present in colidx. A NULL orderer becomes 0, just as in
	''' _FromDictionary.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("stockfeatureno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockfeatureno = CType(0, Integer)
			Else
				_stockfeatureno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("name", idx) Then
			If reader.IsDBNull(idx) Then
				_name = CType(Nothing, String)
			Else
				_name = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("possiblevalues", idx) Then
			If reader.IsDBNull(idx) Then
				_possiblevalues = CType(Nothing, String)
			Else
				_possiblevalues = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("orderer", idx) Then
			If reader.IsDBNull(idx) Then
				_orderer = CType(0, Integer)
			Else
				_orderer = reader.GetInt32(idx)
			End If
		End If
	End Sub
End Class
End Namespace
