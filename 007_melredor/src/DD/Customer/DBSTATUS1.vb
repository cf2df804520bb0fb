' Maps one DBSTATUS1 row, an integer key statusno and a description of up to 255 characters, to a
' change-tracked DDbase object. Setters filter values through PropertyModify and notify only on
' change, while _FromSQLReader and _FromDictionary fill the fields directly and _ToDictionary
' exports both columns.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Customer

  <Serializable()>
  <DataContract()>
  Public Class Dbstatus1
    Inherits DDbase

    Public sub new()
    end sub
    
    <IgnoreDataMember()>
	Public Overrides ReadOnly Property __table as string
		Get
			return "DBSTATUS1"
		end Get
	End Property
    
    ''' <summary>
    ''' Setting the key goes through the statusno property, so PropertyModify and the change
    ''' notification both apply.
    ''' </summary>
    <IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return statusno
		End Get
		Set(ByVal value As Object)
			statusno = value
		End Set
	End Property
    
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "statusno"
		End Get
	End Property

    Public ReadOnly Property statusno_NiceID as string
        Get
            return statusno.ToString
        End Get
    End Property
    
	Private _statusno As Integer 
    <DataMember()>
	Public Overridable Property statusno() As Integer
		Get
			Return _statusno
		End Get
		Set(ByVal Value As Integer)
            Dim modded As boolean=false
			' The value that PropertyModify returns, converted to Integer, decides both the
			' comparison and what is stored.
			Dim new_value=PropertyModify("statusno", value)
            value=CInt(new_value)
			if _statusno <> value Then modded=True
			if modded Then
				_statusno = value
				PropertyHasChanged( "statusno" )
			End If
		End Set
	End Property
	
	Private _description As String 
    <DataMember()>
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal Value As String)
            Dim modded As boolean=false
            ' A 300-character description is cut to its first 255 characters and is always
            ' reported as changed.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                modded=True
            End If
			Dim new_value=PropertyModify("description", value)
            value=CStr(new_value)
			' Nothing replacing text is a change, and otherwise the comparison is ordinal and
			' case-sensitive.
			if value Is Nothing Then
				if _description IsNot Nothing then modded=True
			Else
				if not value.Equals(_description) then modded=True
			End If
			if modded Then
				_description = value
				PropertyHasChanged( "description" )
			End If
		End Set
	End Property
	
	Private shared Function _Fields() As Generic.Dictionary(Of String, Type)
		Dim ret As New Generic.Dictionary(Of String, Type)(2)
		ret("statusno") = GetType(Int32)
		ret("description") = GetType(String)
		Return ret
	End Function

	Public shared Function _SanitizeDictionary(dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function


	''' <summary>
	''' Bypasses the setters, so nothing is truncated or reported. Absent keys keep their fields,
	''' and DBNull becomes 0 or Nothing.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		if sanitize then 
			dict = _SanitizeDictionary(dict)
		End If
		Dim obj as Object=nothing
		If dict.TryGetValue("statusno", obj) Then
			If obj Is DBNull.Value Then
				_statusno = 0
                
			Else
				_statusno = obj
			End If
        End If
		If dict.TryGetValue("description", obj) Then
			If obj Is DBNull.Value Then
				_description = Nothing
                
			Else
				_description = obj
			End If
        End If
	End Sub

	''' <summary>
	''' Its keys match those that _FromDictionary reads, so the two round-trip.
	''' </summary>
	Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
		Dim ret as New Generic.Dictionary(of string, Object)(2)
		ret("statusno") = _statusno
		ret("description") = _description
		Return ret
	End Function


	''' <summary>
	''' Columns missing from colidx are skipped, and the typed getters need integer and string
	''' columns.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
		Dim idx As Integer=0
        
		If colidx.TryGetValue("statusno", idx) Then
			If Reader.IsDBNull(idx) Then
				_statusno = 0
			Else
				_statusno = Reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("description", idx) Then
			If Reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = Reader.GetString(idx)
			End If
		End If
	End Sub
End Class
End Namespace
