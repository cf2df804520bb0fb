' Holds one row of the C_ADDRESSTYPE table, keyed by addresstypeno, as an object derived from
' DDbase. Values arrive in two ways. The public setters pass each new value through PropertyModify
' and call PropertyHasChanged only when the result differs. _FromDictionary and _FromSQLReader
' write the backing fields directly and make neither call. _ToDictionary hands the same two fields
' back by column name, and _Fields supplies the name-to-type map that _SanitizeDictionary passes
' to SanitizeDictionary.
Option Explicit On

Namespace DD.Common
	<System.Serializable(), System.Runtime.Serialization.DataContract()> _
	Public Class C_Addresstype
		Inherits DDbase


#Region "Schema"

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_ADDRESSTYPE"
			End Get
		End Property

		''' <summary>
		''' The setter goes through the addresstypeno property, so writes by key also get
		''' PropertyModify and change notification; the Object value is converted to Integer on
		''' assignment.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey As Object
			Get
				Return addresstypeno
			End Get
			Set(ByVal value As Object)
				addresstypeno = value
			End Set
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "addresstypeno"
			End Get
		End Property

		''' <summary>
		''' Gives the key as text, e.g. addresstypeno 12 gives "12".
		''' </summary>
		Public ReadOnly Property addresstypeno_NiceID As String
			Get
				Return addresstypeno.ToString
			End Get
		End Property
		Private _addresstypeno As Integer
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property addresstypeno() As Integer
			Get
				Return _addresstypeno
			End Get
			Set(ByVal value As Integer)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				' Whatever PropertyModify returns is what gets compared and stored, not the
				' caller's original value.
				value = PropertyModify("addresstypeno", value)
				If _addresstypeno <> value Then hasChanged = True

				If hasChanged Then
					_addresstypeno = value
					PropertyHasChanged("addresstypeno")
				End If
			End Set
		End Property

		Private _description As String
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				' Text over 50 characters keeps only its first 50 and counts as a change even when
				' the cut text equals the stored text, so a 60-character value whose first 50
				' match still raises PropertyHasChanged.
				If Not value Is Nothing Then
					If value.Length > 50 Then
						value = value.Substring(0, 50)
						hasChanged = True
					End If
				End If

				value = PropertyModify("description", value)
				' Setting Nothing is a change only if something was stored; otherwise Equals
				' compares case-sensitively, so "Home" replacing "home" counts as a change.
				If value Is Nothing Then
					If Not _description Is Nothing Then hasChanged = True
				Else
					If Not value.Equals(_description) Then hasChanged = True
				End If

				If hasChanged Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property


#End Region

#Region "Helper Functions"

		''' <summary>
		''' Column names with their .NET types for SanitizeDictionary; it lists the same keys that
		''' _FromDictionary reads.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(2)
			dict("addresstypeno") = GetType(Integer)
			dict("description") = GetType(String)
			Return dict
		End Function

		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields, dict)
		End Function

		''' <summary>
		''' Only keys present in the dictionary are applied, so missing keys leave fields untouched.
		''' DBNull becomes Nothing, which for the Integer key means 0. Values are converted
		''' implicitly and bypass truncation, PropertyModify and notification, so a non-numeric
		''' addresstypeno throws InvalidCastException.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim val As Object = Nothing
			If dict.TryGetValue("addresstypeno", val) Then
				If val Is DBNull.Value Then
					_addresstypeno = Nothing
				Else
					_addresstypeno = val
				End If
			End If
			If dict.TryGetValue("description", val) Then
				If val Is DBNull.Value Then
					_description = Nothing
				Else
					_description = val
				End If
			End If
		End Sub

		''' <summary>
		''' A Nothing description is returned as Nothing, not DBNull.Value.
		''' </summary>
		Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
			Dim dict As New Generic.Dictionary(Of String, Object)(2)
			dict("addresstypeno") = _addresstypeno
			dict("description") = _description
			Return dict
		End Function

		''' <summary>
		''' colidx maps column names to reader ordinals, and val is reused as that ordinal; a column
		''' absent from the map is skipped, so a query returning only some columns fills only those
		''' fields.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim val As Integer = Nothing
			If colidx.TryGetValue("addresstypeno", val) Then
				If reader.IsDBNull(val) Then
					_addresstypeno = Nothing
				Else
					_addresstypeno = reader.GetInt32(val)
				End If
			End If
			If colidx.TryGetValue("description", val) Then
				If reader.IsDBNull(val) Then
					_description = Nothing
				Else
					_description = reader.GetString(val)
				End If
			End If

		End Sub

#End Region

	End Class


End Namespace
