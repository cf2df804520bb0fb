' Represents one row of C_JOBFUNCTION, a job-function name keyed by an integer. The name setter
' cuts input to 60 characters before PropertyModify sees it, and it calls PropertyHasChanged when
' the stored text changes or was cut. _FromDictionary and _FromSQLReader fill the fields directly
' with no notification, and _ToDictionary returns both columns.
Imports System.Runtime.Serialization
Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Jobfunction
	Inherits DDbase
	Private _jobfunctionno As Int32
	Private _jobfunction As String

  Public Sub New()
  End Sub


	#Region "Properties"
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
	  Get
	    Return "C_JOBFUNCTION"
	  End Get
	End Property

	''' <summary>
	''' Reading and writing go through jobfunctionno, so setting the key runs PropertyModify and the
	''' change notification; CInt throws on a value that cannot convert.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
	  Get
	    Return jobfunctionno
	  End Get
	  Set(value As Object)
	    jobfunctionno = CInt(value)
	  End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
	  Get
	    Return "jobfunctionno"
	  End Get
	End Property
	Public ReadOnly Property jobfunctionno_NiceID() As String
	  Get
	    Return jobfunctionno.ToString
	  End Get
	End Property
	
	
	<DataMember()> _
	Public Overridable Property jobfunctionno() As Int32
	  Get
	    Return _jobfunctionno
	  End Get
	  Set(value As Int32)
	    Dim mod__ As Boolean = False
	    value = CInt(PropertyModify("jobfunctionno", value))
	    If _jobfunctionno <> value Then mod__ = True
	    If mod__ Then
	    	_jobfunctionno = value
	      PropertyHasChanged("jobfunctionno")
	    End If
	  End Set
	End Property
	
	<DataMember()> _
	Public Overridable Property jobfunction() As String
	  Get
	    Return _jobfunction
	  End Get
	  Set(value As String)
	    Dim mod__ As Boolean = False
	    ' Cutting sets mod__ before the comparison, and nothing resets it, so a 65-character name
	    ' is stored as its first 60 characters and reports a change even when those 60 already
	    ' match the stored text.
	    If value IsNot Nothing AndAlso value.Length > 60 Then
	    	value = value.Substring(0, 60)
	    	mod__ = True
	  	End If
	    ' The length limit is applied only before this call, so whatever PropertyModify returns is
	    ' stored without being cut again.
	    value = CStr(PropertyModify("jobfunction", value))
	    If value Is Nothing Then
	      If _jobfunction IsNot Nothing Then mod__ = True
	    ElseIf Not value.Equals(_jobfunction) Then
	      mod__ = True
	  	End If
	    If mod__ Then
	    	_jobfunction = value
	      PropertyHasChanged("jobfunction")
	    End If
	  End Set
	End Property
	
	
#End Region

#Region "Dictionary"

	''' <summary>
	''' Name-to-type map that _SanitizeDictionary passes to DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
	  Dim d As New Dictionary(Of String, Type)(2)
	  d("jobfunctionno") = GetType(Int32)
	  d("jobfunction") = GetType(String)
	  Return d
	End Function
	Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function
  ''' <summary>
  ''' Fields are written directly, so there is no truncation, no PropertyModify and no notification;
  ''' keys absent from dict leave their fields unchanged, and DBNull becomes 0 or Nothing.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize = True Then dict = _SanitizeDictionary(dict)
    Dim v As Object = Nothing
    If dict.TryGetValue("jobfunctionno", v) = True Then
    	If v Is DBNull.Value Then
      	_jobfunctionno = 0I
    	Else
	      _jobfunctionno = CType(v, Int32)
	    End If
  	End If
    If dict.TryGetValue("jobfunction", v) = True Then
    	If v Is DBNull.Value Then
      	_jobfunction = Nothing
    	Else
      	_jobfunction = CStr(v)
	    End If
	  End If
  End Sub
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim d As New Dictionary(Of String, Object)(2)    
    d("jobfunctionno") = _jobfunctionno
    d("jobfunction") = _jobfunction
	  Return d
  End Function
  ''' <summary>
  ''' Only columns named in colidx are read; GetString expects a text column at that ordinal.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("jobfunctionno", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_jobfunctionno = 0I
    	Else
      	_jobfunctionno = reader.GetInt32(i)
    	End If
    End If
    If colidx.TryGetValue("jobfunction", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_jobfunction = Nothing
    	Else
      	_jobfunction = reader.GetString(i)
    	End If
    End If
  End Sub

#End Region

End Class
End Namespace
