' Holds one row of the C_AUDIT_TRAIL table, keyed by auditno, with two free-text columns,
' description and status, each capped at 255 characters. The property setters run every value
' through PropertyModify, compare the result with the stored field and call PropertyHasChanged
' only on a difference. Bulk loading through _FromDictionary or _FromSQLReader fills the private
' fields directly, so loaded rows neither raise change notifications nor pass through the length
' cap. _ToDictionary reverses the mapping, and _Fields gives SanitizeDictionary the column types.
Option Explicit On

Namespace DD.Common
	<System.Serializable(), System.Runtime.Serialization.DataContract()> _
	Public Class C_Audit_Trail
		Inherits DDbase


#Region "Schema"

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_AUDIT_TRAIL"
			End Get
		End Property

		''' <summary>
		''' Assigning the key goes through auditno, so it is modified and notified like any other
		''' write; the Object is converted to Integer.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey As Object
			Get
				Return auditno
			End Get
			Set(ByVal value As Object)
				auditno = value
			End Set
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "auditno"
			End Get
		End Property

		''' <summary>
		''' Text form of the key, e.g. 3051 gives "3051".
		''' </summary>
		Public ReadOnly Property auditno_NiceID As String
			Get
				Return auditno.ToString
			End Get
		End Property
		Private _auditno As Integer
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property auditno() As Integer
			Get
				Return _auditno
			End Get
			Set(ByVal value As Integer)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				' The comparison is made against PropertyModify's result, so if it returns the
				' current value no change is recorded.
				value = PropertyModify("auditno", value)
				If _auditno <> value Then hasChanged = True

				If hasChanged Then
					_auditno = value
					PropertyHasChanged("auditno")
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
				' A 300-character description is cut to its first 255 and always treated as
				' changed, even if those 255 match what is stored.
				If Not value Is Nothing Then
					If value.Length > 255 Then
						value = value.Substring(0, 255)
						hasChanged = True
					End If
				End If

				value = PropertyModify("description", value)
				' Nothing replacing Nothing is no change; any other pair is compared with
				' String.Equals, which is case-sensitive and ordinal.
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

		Private _status As String
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property status() As String
			Get
				Return _status
			End Get
			Set(ByVal value As String)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				' Same 255-character cap as description; an over-long status forces a change
				' notification even when the cut value matches the stored one.
				If Not value Is Nothing Then
					If value.Length > 255 Then
						value = value.Substring(0, 255)
						hasChanged = True
					End If
				End If

				value = PropertyModify("status", value)
				If value Is Nothing Then
					If Not _status Is Nothing Then hasChanged = True
				Else
					If Not value.Equals(_status) Then hasChanged = True
				End If

				If hasChanged Then
					_status = value
					PropertyHasChanged("status")
				End If
			End Set
		End Property


#End Region

#Region "Helper Functions"

		''' <summary>
		''' Maps each column name to its type for SanitizeDictionary; the keys match those read by
		''' _FromDictionary and written by _ToDictionary.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(3)
			dict("auditno") = GetType(Integer)
			dict("description") = GetType(String)
			dict("status") = GetType(String)
			Return dict
		End Function

		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields, dict)
		End Function

		''' <summary>
		''' Each key is optional: absent keys keep the current field value, DBNull clears it
		''' (auditno becomes 0), and anything else is converted implicitly to the field's type.
		''' Because the fields are set directly, a long description or status is stored in full
		''' here, unlike through the setters.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim val As Object = Nothing
			If dict.TryGetValue("auditno", val) Then
				If val Is DBNull.Value Then
					_auditno = Nothing
				Else
					_auditno = val
				End If
			End If
			If dict.TryGetValue("description", val) Then
				If val Is DBNull.Value Then
					_description = Nothing
				Else
					_description = val
				End If
			End If
			If dict.TryGetValue("status", val) Then
				If val Is DBNull.Value Then
					_status = Nothing
				Else
					_status = val
				End If
			End If
		End Sub

		''' <summary>
		''' Returns the raw field values, so unset strings come back as Nothing rather than
		''' DBNull.Value.
		''' </summary>
		Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
			Dim dict As New Generic.Dictionary(Of String, Object)(3)
			dict("auditno") = _auditno
			dict("description") = _description
			dict("status") = _status
			Return dict
		End Function

		''' <summary>
		''' Each field is read only if colidx holds an ordinal for its column; NULL columns become
		''' Nothing and others are read with the typed GetInt32 and GetString calls.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim val As Integer = Nothing
			If colidx.TryGetValue("auditno", val) Then
				If reader.IsDBNull(val) Then
					_auditno = Nothing
				Else
					_auditno = reader.GetInt32(val)
				End If
			End If
			If colidx.TryGetValue("description", val) Then
				If reader.IsDBNull(val) Then
					_description = Nothing
				Else
					_description = reader.GetString(val)
				End If
			End If
			If colidx.TryGetValue("status", val) Then
				If reader.IsDBNull(val) Then
					_status = Nothing
				Else
					_status = reader.GetString(val)
				End If
			End If

		End Sub

#End Region

	End Class


End Namespace
