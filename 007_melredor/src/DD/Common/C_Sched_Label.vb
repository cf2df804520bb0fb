Option Explicit On

Namespace DD.Common
	''' <summary>
	''' Entity for one C_SCHED_LABEL row: an integer key labelno plus name and colour strings, each
	''' capped at 255 characters when set through the properties.
	''' </summary>
	<Serializable, System.Runtime.Serialization.DataContract()> _
	Public Class C_Sched_Label
		Inherits DDbase
	
		#Region " Properties "
		
		Private _labelno as Integer
		Private _name as String
		Private _colour as String
		
		
		''' <summary>
		''' Database Table Name: C_SCHED_LABEL
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "C_SCHED_LABEL"
			End Get
		End Property
		
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return Me.labelno
			End Get
			Set(value As Object)
				' Routes through the labelno setter, so change tracking applies. CInt throws on a
				' non-numeric key.
				Me.labelno = CInt(value)
			End Set
		End Property
		
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "labelno"
			End Get
		End Property
		
		''' <summary>
		''' __NiceID Property, Convert to String the Return the column value for the Table Primary Key. 
		''' </summary>
		Public ReadOnly Property labelno_NiceID() As String
			Get
				Return labelno.ToString
			End Get
		End Property
		
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property labelno() as Integer
			Get
				Return _labelno
			End Get
			Set
				Dim haschanged as Boolean = false
				Value = CInt(Me.PropertyModify("labelno", Value))
				If Me._labelno <> Value Then
					haschanged = True
				End If
				If haschanged Then
					Me._labelno = Value
					Me.PropertyHasChanged("labelno")
				End If
			End Set
		End Property
		
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property name() as String
			Get
				Return _name
			End Get
			Set
				Dim haschanged as Boolean = false
				' Strings longer than 255 characters are cut to the first 255 before
				' PropertyModify, so a 300-character name keeps characters 0 to 254. Truncation
				' alone marks the value as changed, so PropertyHasChanged fires even when the cut
				' text equals the stored one.
				If Value IsNot Nothing AndAlso Value.Length > 255 Then
					Value = Value.Substring(0,255)
					haschanged = True
				End If
				Value = CStr(Me.PropertyModify("name", Value))
				If Value Is Nothing Then 
					If Me._name IsNot Nothing Then
						haschanged = True
					End If
				ElseIf Not Value.Equals(Me._name) Then 
					haschanged = True
				End If
				If haschanged Then
					Me._name = Value
					Me.PropertyHasChanged("name")
				End If
			End Set
		End Property
		
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property colour() as String
			Get
				Return _colour
			End Get
			Set
				Dim haschanged as Boolean = false
				' Same 255-character cap and change rule as name.
				If Value IsNot Nothing AndAlso Value.Length > 255 Then
					Value = Value.Substring(0,255)
					haschanged = True
				End If
				Value = CStr(Me.PropertyModify("colour", Value))
				If Value Is Nothing Then 
					If Me._colour IsNot Nothing Then
						haschanged = True
					End If
				ElseIf Not Value.Equals(Me._colour) Then 
					haschanged = True
				End If
				If haschanged Then
					Me._colour = Value
					Me.PropertyHasChanged("colour")
				End If
			End Set
		End Property
		
		#End Region
		
		#Region " "
		
		private shared Function _Fields() as Dictionary(Of String, System.Type)
			Dim d as New Dictionary(Of String, System.Type)(3)
			d("labelno") = GetType(Integer)
			d("name") = GetType(String)
			d("colour") = GetType(String)
			Return d
		End Function
		''' <summary>
		''' Sanitizes the dictionary by removing invalid objects from the dictionary, and makes sure all fields are valid in the dictionary
		''' </summary>
		''' <param name="dict"> the dictionary to look at, based on reflection off of the properties</param>
		''' <returns>the dictionary sanitized</returns>
		Public shared Function _SanitizeDictionary(dict as Dictionary(Of String,Object)) as Dictionary(Of String,Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' loads the current object state from the dictionary
		''' </summary>
		''' <param name="dict"> the dictionary to read the values from</param>
		''' <param name="sanitize"> sanitize the dictionary before reading</param>
		Public Overrides Sub _FromDictionary(dict as Dictionary(Of String,Object), optional sanitize as Boolean = False)
			' Fields are written directly here, so the 255-character cap, PropertyModify and
			' change notification do not apply. DBNull sets labelno to 0 and the strings to
			' Nothing.
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim ob as Object = Nothing
			If dict.TryGetValue("labelno", ob) Then
				If ob Is DBNull.Value Then
					_labelno = Nothing
				Else
					_labelno = CInt(ob)
				End If
			End If
			If dict.TryGetValue("name", ob) Then
				If ob Is DBNull.Value Then
					_name = Nothing
				Else
					_name = CStr(ob)
				End If
			End If
			If dict.TryGetValue("colour", ob) Then
				If ob Is DBNull.Value Then
					_colour = Nothing
				Else
					_colour = CStr(ob)
				End If
			End If
		End Sub
		''' <summary>
		''' returns the disctionary from the current object state
		''' </summary>
		''' <returns>the dictionary representation based on the reflected fields and current object state</returns>
		Public Overrides Function _ToDictionary() as Dictionary(Of String,Object)
			Dim output as New Dictionary(Of String,Object)(3)
			output("labelno") = _labelno
			output("name") = _name
			output("colour") = _colour
			Return output
		End Function
		
		
		''' <exclude />
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx as Dictionary(Of String,Integer))
			Dim ido as Integer
			' Columns missing from colidx keep their current values. Strings are read as stored,
			' without the 255-character cap.
			If colidx.TryGetValue("labelno", ido) Then
									If reader.IsDBNull(ido) Then
						_labelno = Nothing
					Else
						_labelno = reader.GetInt32(ido)
					End If
							End If
			If colidx.TryGetValue("name", ido) Then
									If reader.IsDBNull(ido) Then
						_name = Nothing
					Else
						_name = reader.GetString(ido)
					End If
							End If
			If colidx.TryGetValue("colour", ido) Then
									If reader.IsDBNull(ido) Then
						_colour = Nothing
					Else
						_colour = reader.GetString(ido)
					End If
							End If
					End Sub
		
		#End Region
	End Class
	
End Namespace
