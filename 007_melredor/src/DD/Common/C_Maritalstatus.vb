' Represents one row of C_MARITALSTATUS, a marital-status label keyed by an integer. The label
' setter cuts input to 50 characters before PropertyModify sees it, and it calls
' PropertyHasChanged when the stored text changes or was cut. _FromDictionary and _FromSQLReader
' load fields directly with no notification, and _ToDictionary returns both columns.
Imports System.Runtime.Serialization
Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Maritalstatus
	Inherits DDbase
	Private _maritalstatusno As Int32
	Private _maritalstatus As String

  Public Sub New()
  End Sub


	#Region "Properties"
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
	  Get
	    Return "C_MARITALSTATUS"
	  End Get
	End Property

	''' <summary>
	''' Reads and writes go through maritalstatusno, so setting the key here runs PropertyModify and
	''' PropertyHasChanged; CInt throws on a value that cannot convert.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
	  Get
	    Return maritalstatusno
	  End Get
	  Set(value As Object)
	    maritalstatusno = CInt(value)
	  End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
	  Get
	    Return "maritalstatusno"
	  End Get
	End Property
	Public ReadOnly Property maritalstatusno_NiceID() As String
	  Get
	    Return maritalstatusno.ToString
	  End Get
	End Property
	
	
	<DataMember()> _
	Public Overridable Property maritalstatusno() As Int32
	  Get
	    Return _maritalstatusno
	  End Get
	  Set(value As Int32)
	    Dim mod__ As Boolean = False
	    value = CInt(PropertyModify("maritalstatusno", value))
	    If _maritalstatusno <> value Then mod__ = True
	    If mod__ Then
	    	_maritalstatusno = value
	      PropertyHasChanged("maritalstatusno")
	    End If
	  End Set
	End Property
	
	<DataMember()> _
	Public Overridable Property maritalstatus() As String
	  Get
	    Return _maritalstatus
	  End Get
	  Set(value As String)
	    Dim mod__ As Boolean = False
	    ' A label over 50 characters keeps its first 50 and sets mod__ early, so a change is
	    ' reported even when the cut text matches the stored label.
	    If value IsNot Nothing AndAlso value.Length > 50 Then
	    	value = value.Substring(0, 50)
	    	mod__ = True
	  	End If
	    ' Truncation comes before this call, so whatever PropertyModify returns is stored without
	    ' being cut again.
	    value = CStr(PropertyModify("maritalstatus", value))
	    If value Is Nothing Then
	      If _maritalstatus IsNot Nothing Then mod__ = True
	    ElseIf Not value.Equals(_maritalstatus) Then
	      mod__ = True
	  	End If
	    If mod__ Then
	    	_maritalstatus = value
	      PropertyHasChanged("maritalstatus")
	    End If
	  End Set
	End Property
	
	
#End Region

#Region "Dictionary"

	''' <summary>
	''' Name-to-type map of the two columns, passed by _SanitizeDictionary to
	''' DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
	  Dim d As New Dictionary(Of String, Type)(2)
	  d("maritalstatusno") = GetType(Int32)
	  d("maritalstatus") = GetType(String)
	  Return d
	End Function
	Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function
  ''' <summary>
  ''' Backing fields are written directly, with no truncation and no notification; keys absent from
  ''' dict leave their fields unchanged, and DBNull gives 0 for the key and Nothing for the label.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize = True Then dict = _SanitizeDictionary(dict)
    Dim v As Object = Nothing
    If dict.TryGetValue("maritalstatusno", v) = True Then
    	If v Is DBNull.Value Then
      	_maritalstatusno = 0I
    	Else
	      _maritalstatusno = CType(v, Int32)
	    End If
  	End If
    If dict.TryGetValue("maritalstatus", v) = True Then
    	If v Is DBNull.Value Then
      	_maritalstatus = Nothing
    	Else
      	_maritalstatus = CStr(v)
	    End If
	  End If
  End Sub
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim d As New Dictionary(Of String, Object)(2)    
    d("maritalstatusno") = _maritalstatusno
    d("maritalstatus") = _maritalstatus
	  Return d
  End Function
  ''' <summary>
  ''' Only columns listed in colidx are read; a DBNull column gives 0 or Nothing, as in
  ''' _FromDictionary.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("maritalstatusno", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_maritalstatusno = 0I
    	Else
      	_maritalstatusno = reader.GetInt32(i)
    	End If
    End If
    If colidx.TryGetValue("maritalstatus", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_maritalstatus = Nothing
    	Else
      	_maritalstatus = reader.GetString(i)
    	End If
    End If
  End Sub

#End Region

End Class
End Namespace
