' Represents one row of C_LANGUAGES, pairing an integer key with a culture code and a culture
' name. The two text setters cut input to 20 and 50 characters before PropertyModify sees it, and
' they call PropertyHasChanged when the stored value changes or was cut. _FromDictionary and
' _FromSQLReader fill backing fields directly, skipping those rules, and _ToDictionary returns all
' three columns.
Imports System.Runtime.Serialization
Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Languages
	Inherits DDbase
	Private _languageno As Int32
	Private _culturecode As String
	Private _culturename As String

  Public Sub New()
  End Sub


	#Region "Properties"
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
	  Get
	    Return "C_LANGUAGES"
	  End Get
	End Property

	''' <summary>
	''' Reads and writes go through languageno, so setting the key through this property runs
	''' PropertyModify and the change notification; CInt throws if the value cannot convert.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
	  Get
	    Return languageno
	  End Get
	  Set(value As Object)
	    languageno = CInt(value)
	  End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
	  Get
	    Return "languageno"
	  End Get
	End Property
	''' <summary>
	''' The key as text, so languageno 3 gives "3".
	''' </summary>
	Public ReadOnly Property languageno_NiceID() As String
	  Get
	    Return languageno.ToString
	  End Get
	End Property
	
	
	<DataMember()> _
	Public Overridable Property languageno() As Int32
	  Get
	    Return _languageno
	  End Get
	  Set(value As Int32)
	    Dim mod__ As Boolean = False
	    value = CInt(PropertyModify("languageno", value))
	    If _languageno <> value Then mod__ = True
	    If mod__ Then
	    	_languageno = value
	      PropertyHasChanged("languageno")
	    End If
	  End Set
	End Property
	
	<DataMember()> _
	Public Overridable Property culturecode() As String
	  Get
	    Return _culturecode
	  End Get
	  Set(value As String)
	    Dim mod__ As Boolean = False
	    ' Input longer than 20 characters keeps its first 20, and because mod__ is already True,
	    ' PropertyHasChanged runs even if the cut text equals the stored one.
	    If value IsNot Nothing AndAlso value.Length > 20 Then
	    	value = value.Substring(0, 20)
	    	mod__ = True
	  	End If
	    ' The limit is applied before this call, so a longer value returned by PropertyModify is
	    ' stored as it is.
	    value = CStr(PropertyModify("culturecode", value))
	    If value Is Nothing Then
	      If _culturecode IsNot Nothing Then mod__ = True
	    ElseIf Not value.Equals(_culturecode) Then
	      mod__ = True
	  	End If
	    If mod__ Then
	    	_culturecode = value
	      PropertyHasChanged("culturecode")
	    End If
	  End Set
	End Property
	
	<DataMember()> _
	Public Overridable Property culturename() As String
	  Get
	    Return _culturename
	  End Get
	  Set(value As String)
	    Dim mod__ As Boolean = False
	    ' Same pattern as culturecode with a limit of 50: a 55-character name keeps its first 50
	    ' and always reports a change.
	    If value IsNot Nothing AndAlso value.Length > 50 Then
	    	value = value.Substring(0, 50)
	    	mod__ = True
	  	End If
	    value = CStr(PropertyModify("culturename", value))
	    If value Is Nothing Then
	      If _culturename IsNot Nothing Then mod__ = True
	    ElseIf Not value.Equals(_culturename) Then
	      mod__ = True
	  	End If
	    If mod__ Then
	    	_culturename = value
	      PropertyHasChanged("culturename")
	    End If
	  End Set
	End Property
	
	
#End Region

#Region "Dictionary"

	''' <summary>
	''' Name-to-type map of the three columns, used when _SanitizeDictionary hands a dictionary to
	''' DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
	  Dim d As New Dictionary(Of String, Type)(3)
	  d("languageno") = GetType(Int32)
	  d("culturecode") = GetType(String)
	  d("culturename") = GetType(String)
	  Return d
	End Function
	Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function
  ''' <summary>
  ''' Backing fields are written directly, with no truncation, PropertyModify or notification;
  ''' absent keys leave their fields unchanged, and DBNull gives 0 for the key and Nothing for the
  ''' text.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize = True Then dict = _SanitizeDictionary(dict)
    Dim v As Object = Nothing
    If dict.TryGetValue("languageno", v) = True Then
    	If v Is DBNull.Value Then
      	_languageno = 0I
    	Else
	      _languageno = CType(v, Int32)
	    End If
  	End If
    If dict.TryGetValue("culturecode", v) = True Then
    	If v Is DBNull.Value Then
      	_culturecode = Nothing
    	Else
      	_culturecode = CStr(v)
	    End If
	  End If
    If dict.TryGetValue("culturename", v) = True Then
    	If v Is DBNull.Value Then
      	_culturename = Nothing
    	Else
      	_culturename = CStr(v)
	    End If
	  End If
  End Sub
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim d As New Dictionary(Of String, Object)(3)    
    d("languageno") = _languageno
    d("culturecode") = _culturecode
    d("culturename") = _culturename
	  Return d
  End Function
  ''' <summary>
  ''' Only columns listed in colidx are read, at the ordinals it gives; text columns are read with
  ''' GetString and integer ones with GetInt32.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("languageno", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_languageno = 0I
    	Else
      	_languageno = reader.GetInt32(i)
    	End If
    End If
    If colidx.TryGetValue("culturecode", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_culturecode = Nothing
    	Else
      	_culturecode = reader.GetString(i)
    	End If
    End If
    If colidx.TryGetValue("culturename", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_culturename = Nothing
    	Else
      	_culturename = reader.GetString(i)
    	End If
    End If
  End Sub

#End Region

End Class
End Namespace
