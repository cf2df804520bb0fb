' Maps one row of the INV_TYPE table, a type number with two length-limited text fields, using the
' same pattern as the other table classes: guarded setters that notify only on change, a
' field-type map for sanitizing dictionaries, and direct loaders from a dictionary or a data
' reader that skip the setters.
Imports System.Runtime.Serialization
Namespace DD.Invoice
<Serializable(),DataContract()> Public Class Inv_Type
Inherits DDbase

#Region "Database I/O"
<IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
	Get
		Return "INV_TYPE"
	End Get
End Property
''' <summary>
''' The key is routed through the typeno property, so assigning it still runs PropertyModify and the
''' change notification.
''' </summary>
<IgnoreDataMember()> Public Overrides Property __primarykey() As Object
	Get
		Return typeno
	End Get
	Set(value As Object)
		typeno = value
	End Set
End Property
<IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
	Get
		Return "typeno"
	End Get
End Property
Public ReadOnly Property typeno_NiceID() As String
Get
	Return typeno.ToString()
End Get
End Property
#End Region

#Region "Field Properties"
	Private _typeno As Integer
	<DataMember()> Public Overridable Property typeno() As  Integer
		Get
			Return _typeno
		End Get
		Set(Value As Integer)
			Dim _changed As Boolean = False
			Value = PropertyModify("typeno", Value)
			If _typeno <> Value Then
				_changed = true
			End If
			If _changed Then
				_typeno = Value
				PropertyHasChanged("typeno")
			End If
		End Set
	End Property
	Private _nota As String
	<DataMember()> Public Overridable Property nota() As  String
		Get
			Return _nota
		End Get
		Set(Value As String)
			Dim _changed As Boolean = False
			' Text longer than 150 characters is cut to its first 150. The forced _changed raises
			' a notification even when the cut text matches the stored value.
			If Value IsNot Nothing AndAlso Value.Length > 150 Then
				Value = Value.Substring(0,150)
				_changed = True
			End If 
			Value = PropertyModify("nota", Value)
			If Value Is Nothing Then
				If _nota IsNot Nothing Then
					_changed = true
				End If
			Else If Not Value.Equals( _nota ) then
				_changed = true
			End If
			If _changed Then
				_nota = Value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property
	Private _typedescription As String
	<DataMember()> Public Overridable Property typedescription() As  String
		Get
			Return _typedescription
		End Get
		Set(Value As String)
			Dim _changed As Boolean = False
			' Same rule as nota but with a 60-character limit. For example, a 75-character input
			' stores characters 0 to 59.
			If Value IsNot Nothing AndAlso Value.Length > 60 Then
				Value = Value.Substring(0,60)
				_changed = True
			End If 
			Value = PropertyModify("typedescription", Value)
			If Value Is Nothing Then
				If _typedescription IsNot Nothing Then
					_changed = true
				End If
			Else If Not Value.Equals( _typedescription ) then
				_changed = true
			End If
			If _changed Then
				_typedescription = Value
				PropertyHasChanged("typedescription")
			End If
		End Set
	End Property
#End Region

#Region "Dictionary and Sanitizer"
	''' <summary>
	''' The map lists the three persisted columns and their types, and SanitizeDictionary uses it
	''' when _SanitizeDictionary is called.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		Dim ret As New Dictionary(Of String,Type)(3)
		ret("typeno") = GetType(Integer)
		ret("nota") = GetType(String)
		ret("typedescription") = GetType(String)
		Return ret
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String,Object)) As Dictionary(Of String,Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Writes the backing fields directly, so truncation and notifications are skipped. Missing
	''' keys leave their fields unchanged, and DBNull becomes 0 or Nothing.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String,Object), Optional sanitize As Boolean = False )
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim val As Object = Nothing
		If dict.TryGetValue("typeno", val) Then
			If val Is DBNull.Value Then
				_typeno = 0
			Else
				_typeno = val
			End If
		End If
		If dict.TryGetValue("nota", val) Then
			If val Is DBNull.Value Then
				_nota = Nothing
			Else
				_nota = val
			End If
		End If
		If dict.TryGetValue("typedescription", val) Then
			If val Is DBNull.Value Then
				_typedescription = Nothing
			Else
				_typedescription = val
			End If
		End If
	End Sub
	Public Overrides Function _ToDictionary() As Dictionary(Of String,Object)
		Dim ret As New Dictionary(Of String,Object)(3)
		ret("typeno") = _typeno
		ret("nota") = _nota
		ret("typedescription") = _typedescription
		Return ret
	End Function
	''' <summary>
	''' Reads only the columns present in colidx, so a partial column set keeps the current values
	''' of the other fields.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader,colidx As Dictionary(Of String,Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("typeno", idx) Then
			If reader.IsDBNull(idx) Then
			   _typeno = 0
			Else
			   _typeno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("nota", idx) Then
			If reader.IsDBNull(idx) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("typedescription", idx) Then
			If reader.IsDBNull(idx) Then
				_typedescription = Nothing
			Else
				_typedescription = reader.GetString(idx)
			End If
		End If
	End Sub
#End Region

End Class
End Namespace
