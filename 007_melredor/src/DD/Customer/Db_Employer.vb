' Maps one DB_EMPLOYER row onto a DDbase entity keyed by the integer dbemployerno, holding an
' employer's name, phone, email and pay date and pay day. Each setter passes its value through
' PropertyModify and calls PropertyHasChanged only when the stored value changes; the three string
' columns are first cut to 255 characters. The serialization region provides a field-type map for
' SanitizeDictionary, loads backing fields directly from a dictionary or data reader without going
' through the setters, and exports every column as a dictionary.
Imports Newtonsoft.Json
Imports System.Collections.Generic
Imports System.Runtime.Serialization

Namespace DD.Customer
<Serializable()> <DataContract()> _
Public Class Db_Employer
	Inherits DDbase


#Region "Properties"


<IgnoreDataMember()> _
Public Overrides ReadOnly Property __table As String
    Get
         Return "DB_EMPLOYER"
    End Get
End Property

<IgnoreDataMember()> _
Public Overrides Property __primarykey As Object
	Get
		Return dbemployerno
	End Get
    Set(value As Object)
        ' Assignment goes through the dbemployerno setter, so CType must yield an Integer or it
        ' throws.
        dbemployerno = CType(value,Integer)
    End Set
End Property

<IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname As String
	Get
		Return "dbemployerno"
	End Get
End Property

Public ReadOnly Property dbemployerno_NiceID As String
    Get
        Return dbemployerno.ToString
    End Get
End Property
Private _dbemployerno As Integer
<DataMember()> _
Public Overridable Property dbemployerno As Integer
    Get
        Return _dbemployerno
    End Get
    Set(ByVal value As Integer)
		Dim changed As Boolean = False

        
		value = PropertyModify("dbemployerno", value)

		
		If _dbemployerno <> value Then
		    changed = True
		End If
		
		If changed Then
			_dbemployerno = value
		    PropertyHasChanged("dbemployerno")
		End If
    End Set
End Property

Private _name As String
<DataMember()> _
Public Overridable Property name As String
    Get
        Return _name
    End Get
    Set(ByVal value As String)
		Dim changed As Boolean = False

        ' Strings longer than 255 characters keep only their first 255, so a 300-character name
        ' loses its last 45. Truncation forces changed to True, so the change is raised even when
        ' the cut text equals the current value.
        If value IsNot Nothing AndAlso value.Length > 255 Then
			value = value.Substring(0,255)
            changed = True
        End If
		' PropertyModify receives the already truncated string.
		value = PropertyModify("name", value)

		
		If value Is Nothing Then
			If _name IsNot Nothing Then
				changed = True
			End If
		Else
			' String.Equals compares ordinally and case-sensitively, so "abc" replacing "ABC"
			' counts as a change.
			If _name Is Nothing OrElse Not value.Equals(_name) Then
				changed = True
			End If
		End If
		
		If changed Then
			_name = value
		    PropertyHasChanged("name")
		End If
    End Set
End Property

Private _telno As String
<DataMember()> _
Public Overridable Property telno As String
    Get
        Return _telno
    End Get
    Set(ByVal value As String)
		Dim changed As Boolean = False

        ' Same 255-character limit and forced change as name.
        If value IsNot Nothing AndAlso value.Length > 255 Then
			value = value.Substring(0,255)
            changed = True
        End If
		value = PropertyModify("telno", value)

		
		If value Is Nothing Then
			If _telno IsNot Nothing Then
				changed = True
			End If
		Else
			If _telno Is Nothing OrElse Not value.Equals(_telno) Then
				changed = True
			End If
		End If
		
		If changed Then
			_telno = value
		    PropertyHasChanged("telno")
		End If
    End Set
End Property

Private _email As String
<DataMember()> _
Public Overridable Property email As String
    Get
        Return _email
    End Get
    Set(ByVal value As String)
		Dim changed As Boolean = False

        ' Same 255-character limit and forced change as name.
        If value IsNot Nothing AndAlso value.Length > 255 Then
			value = value.Substring(0,255)
            changed = True
        End If
		value = PropertyModify("email", value)

		
		If value Is Nothing Then
			If _email IsNot Nothing Then
				changed = True
			End If
		Else
			If _email Is Nothing OrElse Not value.Equals(_email) Then
				changed = True
			End If
		End If
		
		If changed Then
			_email = value
		    PropertyHasChanged("email")
		End If
    End Set
End Property

Private _employee_paydate As Date?
<DataMember()> _
Public Overridable Property employee_paydate As Date?
    Get
        Return _employee_paydate
    End Get
    Set(ByVal value As Date?)
        
        
		Dim changed As Boolean = False

        
		value = PropertyModify("employee_paydate", value)

		
		' Nullable Date equality compares the full DateTime, so two values on the same day but
		' with different times count as a change.
		If Not value Is Nothing Then
			If Not _employee_paydate Is Nothing Then
				If Not value.Equals(_employee_paydate) Then
				    changed = True
				End If
			Else
				changed = True
			    
			End If
		Else
			If Not _employee_paydate Is Nothing Then
				changed = True
			End If
		End If
		
		If changed Then
			_employee_paydate = value
		    PropertyHasChanged("employee_paydate")
		End If
    End Set
End Property

Private _employee_payday As Integer
<DataMember()> _
Public Overridable Property employee_payday As Integer
    Get
        Return _employee_payday
    End Get
    Set(ByVal value As Integer)
		Dim changed As Boolean = False

        
		value = PropertyModify("employee_payday", value)

		
		' Any Integer is accepted here; the setter has no range check.
		If _employee_payday <> value Then
		    changed = True
		End If
		
		If changed Then
			_employee_payday = value
		    PropertyHasChanged("employee_payday")
		End If
    End Set
End Property

#End Region


#Region "Serialization"
''' <summary>
''' Gives SanitizeDictionary the type of each of the six columns.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String,Type)
    Dim d As New Dictionary(Of String,Type)(6)
	d.Add("dbemployerno", GetType(Integer))
	d.Add("name", GetType(String))
	d.Add("telno", GetType(String))
	d.Add("email", GetType(String))
	d.Add("employee_paydate", GetType(Date?))
	d.Add("employee_payday", GetType(Integer))
	Return d
End Function
Public Shared Shadows Function _SanitizeDictionary(dict as Dictionary(Of String,Object)) As Dictionary(Of String,Object)
	Return SanitizeDictionary(_Fields(), dict)
End Function
''' <summary>
''' Writes backing fields directly, bypassing truncation, PropertyModify and change notification.
''' Keys missing from the dictionary leave fields untouched, and DBNull stores 0 for the integers
''' and Nothing for the strings and the date.
''' </summary>
Public Overrides Sub _FromDictionary(dict as Dictionary(Of String,Object), Optional sanitize As Boolean=False)
	If sanitize Then dict = _SanitizeDictionary(dict)
	Dim o As Object = Nothing
	If dict.TryGetValue("dbemployerno", o) Then
		If o Is DBNull.Value Then
			_dbemployerno = 0 'unspecified
		Else
			_dbemployerno = CType(o,Integer)
		End If
	End If
	If dict.TryGetValue("name", o) Then
		If o Is DBNull.Value Then
			_name = Nothing 'unspecified
		Else
			_name = CType(o,String)
		End If
	End If
	If dict.TryGetValue("telno", o) Then
		If o Is DBNull.Value Then
			_telno = Nothing 'unspecified
		Else
			_telno = CType(o,String)
		End If
	End If
	If dict.TryGetValue("email", o) Then
		If o Is DBNull.Value Then
			_email = Nothing 'unspecified
		Else
			_email = CType(o,String)
		End If
	End If
	If dict.TryGetValue("employee_paydate", o) Then
		If o Is DBNull.Value Then
			_employee_paydate = Nothing 'unspecified
		Else
			_employee_paydate = CType(o, Date?)
		End If
	End If
	If dict.TryGetValue("employee_payday", o) Then
		If o Is DBNull.Value Then
			_employee_payday = 0 'unspecified
		Else
			_employee_payday = CType(o,Integer)
		End If
	End If
End Sub
''' <summary>
''' Exports all six backing fields under their column names.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String,Object)
	Dim dict As New Dictionary(Of String, Object)(6)
	dict.Add("dbemployerno", _dbemployerno)
	dict.Add("name", _name)
	dict.Add("telno", _telno)
	dict.Add("email", _email)
	dict.Add("employee_paydate", _employee_paydate)
	dict.Add("employee_payday", _employee_payday)
	Return dict
End Function

''' <summary>
''' Columns missing from colidx keep their current values; a string read here is stored without the
''' 255-character cut the setters apply.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String,Integer))
	Dim ordinal As Integer = 0
    If colidx.TryGetValue("dbemployerno", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _dbemployerno = 0 'unspecified
        Else
	        _dbemployerno = reader.GetInt32(ordinal)
        End If
    End If
	    
    If colidx.TryGetValue("name", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _name = Nothing 'unspecified
        Else
	        _name = reader.GetString(ordinal)
        End If
    End If
	    
    If colidx.TryGetValue("telno", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _telno = Nothing 'unspecified
        Else
	        _telno = reader.GetString(ordinal)
        End If
    End If
	    
    If colidx.TryGetValue("email", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _email = Nothing 'unspecified
        Else
	        _email = reader.GetString(ordinal)
        End If
    End If
	    
    If colidx.TryGetValue("employee_paydate", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _employee_paydate = Nothing 'unspecified
        Else
	        _employee_paydate = reader.GetDateTime(ordinal)
        End If
    End If
	    
    If colidx.TryGetValue("employee_payday", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _employee_payday = 0 'unspecified
        Else
	        _employee_payday = reader.GetInt32(ordinal)
        End If
    End If
	    
End Sub
#End Region

End Class
End Namespace
