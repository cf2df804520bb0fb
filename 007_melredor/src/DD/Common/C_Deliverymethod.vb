' Maps one row of the C_DELIVERYMETHOD table onto a serializable object with an integer key,
' deliverymethodno, and two text columns capped at 255 characters. Values arrive in three ways.
' The property setters pass each value through PropertyModify and call PropertyHasChanged only
' when the stored value actually changes. _FromDictionary and _FromSQLReader instead write the
' backing fields directly. _ToDictionary returns the same three keys, and _Fields supplies the
' name-to-type map that _SanitizeDictionary hands to the shared base routine.
Imports melredor.DD.XPathHelper

Namespace DD.Common
	<Serializable()> _
	<System.Runtime.Serialization.DataContract()> _
	Public Class C_Deliverymethod
		Inherits DDbase

		Private _deliverymethodno As Integer

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_DELIVERYMETHOD"
			End Get
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return deliverymethodno
			End Get
			Set(ByVal Value As Object)
				deliverymethodno = Value
			End Set
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "deliverymethodno"
			End Get
		End Property
		Public ReadOnly Property deliverymethodno_NiceID() As String
			Get
				Return deliverymethodno.ToString
			End Get
		End Property
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property deliverymethodno() As Integer
			Get
				Return _deliverymethodno
			End Get
			Set(ByVal value As Integer)
				' The comparison happens after PropertyModify, so a value that PropertyModify
				' turns into the stored one counts as no change and raises no notice.
				Dim changed As Boolean = False
				value = PropertyModify("deliverymethodno", value)
				If Not _deliverymethodno = value Then changed = True
				If changed Then
					_deliverymethodno = value
					PropertyHasChanged("deliverymethodno")
				End If
			End Set
		End Property

		Private _name As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' Truncation on its own marks the property as changed. For example, a
				' 300-character string keeps its first 255 characters, and PropertyHasChanged
				' fires even if those equal the stored text.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					changed = True
				End If
				value = PropertyModify("name", value)
				' Nothing is handled separately because Equals cannot be called on it, and setting
				' Nothing over Nothing is no change. Otherwise String.Equals does a case-sensitive
				' ordinal comparison.
				If value Is Nothing Then
					If Not _name Is Nothing Then changed = True
				ElseIf Not value.Equals(_name) Then
					changed = True
				End If
				If changed Then
					_name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property
		Private _nota As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property nota() As String
			Get
				Return _nota
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' Follows the same 255-character cap and change rules as name.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					changed = True
				End If
				value = PropertyModify("nota", value)
				If value Is Nothing Then
					If Not _nota Is Nothing Then changed = True
				ElseIf Not value.Equals(_nota) Then
					changed = True
				End If
				If changed Then
					_nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property

		''' <summary>
		''' Pairs each column name with its CLR type. A new dictionary is built on every call, and
		''' _SanitizeDictionary is its only caller here.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(3)
			dict("deliverymethodno") = GetType(Integer)
			dict("name") = GetType(String)
			dict("nota") = GetType(String)
			Return dict
		End Function
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' Writes the backing fields directly, so no truncation, PropertyModify step or change
		''' notice happens. A missing key leaves its field unchanged, and DBNull becomes 0 or
		''' Nothing. When sanitize is True, the dictionary first goes through _SanitizeDictionary.
		''' CInt and CStr throw on values they cannot convert.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim o As Object = Nothing
			If dict.TryGetValue("deliverymethodno", o) Then
				If o Is DBNull.Value Then
					_deliverymethodno = 0
				Else
					_deliverymethodno = CInt(o)
				End If
			End If
			If dict.TryGetValue("name", o) Then
				If o Is DBNull.Value Then
					_name = Nothing
				Else
					_name = CStr(o)
				End If
			End If
			If dict.TryGetValue("nota", o) Then
				If o Is DBNull.Value Then
					_nota = Nothing
				Else
					_nota = CStr(o)
				End If
			End If
		End Sub
		''' <summary>
		''' A string that is Nothing goes out as Nothing, not DBNull. The keys match the ones
		''' _FromDictionary reads, so the output can be fed straight back in.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(3)
			dict("deliverymethodno") = _deliverymethodno
			dict("name") = _name
			dict("nota") = _nota
			Return dict
		End Function
		''' <summary>
		''' colidx maps column names to reader ordinals, and a column absent from colidx is skipped,
		''' leaving its field unchanged. GetInt32 and GetString do no conversion, so the column must
		''' already hold that type.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			If colidx.TryGetValue("deliverymethodno", idx) Then
				If reader.IsDBNull(idx) Then
					_deliverymethodno = 0
				Else
					_deliverymethodno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("name", idx) Then
				If reader.IsDBNull(idx) Then
					_name = Nothing
				Else
					_name = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("nota", idx) Then
				If reader.IsDBNull(idx) Then
					_nota = Nothing
				Else
					_nota = reader.GetString(idx)
				End If
			End If
		End Sub
	End Class
End Namespace
