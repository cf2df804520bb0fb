' Maps one DBSATISFACTION row to a change-tracked DDbase object: the integer key satisfactionno,
' the integers compno and custno, the text columns description (up to 100 characters) and nota (up
' to 255), and the decimal point. Setters run each value through PropertyModify and raise
' PropertyHasChanged only on a real change. Before that, the text is truncated and point is
' clamped to bounds taken from Main. _FromSQLReader and _FromDictionary load fields directly
' without notification, and _ToDictionary exports the same six keys.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.Linq

Namespace DD.Customer

  <Serializable()>
  <DataContract()>
  Public Class Dbsatisfaction
    Inherits DDbase

    Public sub new()
    end sub
    
    <IgnoreDataMember()>
	Public Overrides ReadOnly Property __table as string
		Get
			return "DBSATISFACTION"
		end Get
	End Property
    
    ''' <summary>
    ''' Goes through the satisfactionno property, so setting the key runs PropertyModify and raises
    ''' a change notification.
    ''' </summary>
    <IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return satisfactionno
		End Get
		Set(ByVal value As Object)
			satisfactionno = value
		End Set
	End Property
    
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "satisfactionno"
		End Get
	End Property

    Public ReadOnly Property satisfactionno_NiceID as string
        Get
            return satisfactionno.ToString
        End Get
    End Property
    
	Private _satisfactionno As Integer 
    <DataMember()>
	Public Overridable Property satisfactionno() As Integer
		Get
			Return _satisfactionno
		End Get
		Set(ByVal Value As Integer)
            Dim modded As boolean=false
			' The value that PropertyModify returns, converted to Integer, is what gets compared
			' and stored.
			Dim new_value=PropertyModify("satisfactionno", value)
            value=CInt(new_value)
			if _satisfactionno <> value Then modded=True
			if modded Then
				_satisfactionno = value
				PropertyHasChanged( "satisfactionno" )
			End If
		End Set
	End Property
	
	Private _compno As Integer 
    <DataMember()>
	Public Overridable Property compno() As Integer
		Get
			Return _compno
		End Get
		Set(ByVal Value As Integer)
            Dim modded As boolean=false
			Dim new_value=PropertyModify("compno", value)
            value=CInt(new_value)
			if _compno <> value Then modded=True
			if modded Then
				_compno = value
				PropertyHasChanged( "compno" )
			End If
		End Set
	End Property
	
	Private _custno As Integer 
    <DataMember()>
	Public Overridable Property custno() As Integer
		Get
			Return _custno
		End Get
		Set(ByVal Value As Integer)
            Dim modded As boolean=false
			Dim new_value=PropertyModify("custno", value)
            value=CInt(new_value)
			if _custno <> value Then modded=True
			if modded Then
				_custno = value
				PropertyHasChanged( "custno" )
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
            ' This column is capped at 100 characters, unlike nota at 255, so a 120-character text
            ' stores its first 100 and always counts as changed.
            If value IsNot Nothing AndAlso value.Length > 100 Then
                value = value.Substring(0,100)
                modded=True
            End If
			Dim new_value=PropertyModify("description", value)
            value=CStr(new_value)
			' Nothing over a stored value is a change, and otherwise the comparison is ordinal and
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
	
	Private _nota As String 
    <DataMember()>
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal Value As String)
            Dim modded As boolean=false
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                modded=True
            End If
			Dim new_value=PropertyModify("nota", value)
            value=CStr(new_value)
			if value Is Nothing Then
				if _nota IsNot Nothing then modded=True
			Else
				if not value.Equals(_nota) then modded=True
			End If
			if modded Then
				_nota = value
				PropertyHasChanged( "nota" )
			End If
		End Set
	End Property
	
	Private _point As decimal 
    <DataMember()>
	Public Overridable Property point() As decimal
		Get
			Return _point
		End Get
		Set(ByVal Value As decimal)
            Dim modded As boolean=false
			' Out-of-range values are clamped to the bounds that Main.MaxValuePrecisionScale and
			' Main.MinValuePrecisionScale return for 5 and 2. This happens only when no data
			' context is attached or it is not loading; while _ddx._loading is set, the value
			' passes through as given.
			If Value > Main.MaxValuePrecisionScale(5,2) Then 
                if _ddx Is nothing OrElse not _ddx._loading then Value = Main.MaxValuePrecisionScale(5,2)
            End If
            If Value < Main.MinValuePrecisionScale(5,2) Then 
                if _ddx Is nothing OrElse not _ddx._loading then Value = Main.MinValuePrecisionScale(5,2)
            End If
			' Clamping happens before PropertyModify, so whatever it returns is stored without a
			' second range check.
			Dim new_value=PropertyModify("point", value)
            value=CDec(new_value)
			' Decimal equality ignores trailing zeros, so 1.5 replacing 1.50 is not reported as a
			' change.
			if _point <> value Then modded=True
			if modded Then
				_point = value
				PropertyHasChanged( "point" )
			End If
		End Set
	End Property
	
	''' <summary>
	''' Column-to-type map that SanitizeDictionary uses when _FromDictionary is called with sanitize
	''' True.
	''' </summary>
	Private shared Function _Fields() As Generic.Dictionary(Of String, Type)
		Dim ret As New Generic.Dictionary(Of String, Type)(6)
		ret("satisfactionno") = GetType(Int32)
		ret("compno") = GetType(Int32)
		ret("custno") = GetType(Int32)
		ret("description") = GetType(String)
		ret("nota") = GetType(String)
		ret("point") = GetType(decimal)
		Return ret
	End Function

	Public shared Function _SanitizeDictionary(dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function


	''' <summary>
	''' Writes fields directly, without truncation, clamping, PropertyModify or notification. Absent
	''' keys keep their fields, and DBNull becomes 0 or Nothing.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		if sanitize then 
			dict = _SanitizeDictionary(dict)
		End If
		Dim obj as Object=nothing
		If dict.TryGetValue("satisfactionno", obj) Then
			If obj Is DBNull.Value Then
				_satisfactionno = 0
                
			Else
				_satisfactionno = obj
			End If
        End If
		If dict.TryGetValue("compno", obj) Then
			If obj Is DBNull.Value Then
				_compno = 0
                
			Else
				_compno = obj
			End If
        End If
		If dict.TryGetValue("custno", obj) Then
			If obj Is DBNull.Value Then
				_custno = 0
                
			Else
				_custno = obj
			End If
        End If
		If dict.TryGetValue("description", obj) Then
			If obj Is DBNull.Value Then
				_description = Nothing
                
			Else
				_description = obj
			End If
        End If
		If dict.TryGetValue("nota", obj) Then
			If obj Is DBNull.Value Then
				_nota = Nothing
                
			Else
				_nota = obj
			End If
        End If
		If dict.TryGetValue("point", obj) Then
			If obj Is DBNull.Value Then
				_point = 0
                
			Else
				' point is stored as given here, with no range clamping.
				_point = obj
			End If
        End If
	End Sub

	''' <summary>
	''' Emits the same six keys that _FromDictionary reads, so the two round-trip.
	''' </summary>
	Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
		Dim ret as New Generic.Dictionary(of string, Object)(6)
		ret("satisfactionno") = _satisfactionno
		ret("compno") = _compno
		ret("custno") = _custno
		ret("description") = _description
		ret("nota") = _nota
		ret("point") = _point
		Return ret
	End Function


	''' <summary>
	''' Columns missing from colidx are skipped and keep their values, and each typed getter needs a
	''' matching column type.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
		Dim idx As Integer=0
        
		If colidx.TryGetValue("satisfactionno", idx) Then
			If Reader.IsDBNull(idx) Then
				_satisfactionno = 0
			Else
				_satisfactionno = Reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("compno", idx) Then
			If Reader.IsDBNull(idx) Then
				_compno = 0
			Else
				_compno = Reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("custno", idx) Then
			If Reader.IsDBNull(idx) Then
				_custno = 0
			Else
				_custno = Reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("description", idx) Then
			If Reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = Reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("nota", idx) Then
			If Reader.IsDBNull(idx) Then
				_nota = Nothing
			Else
				_nota = Reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("point", idx) Then
			If Reader.IsDBNull(idx) Then
				_point = 0
			Else
				' Math.Min caps a database value at the upper bound only, so values below the
				' minimum are stored as read.
				_point = Math.min(Reader.GetDecimal(idx), Main.MaxValuePrecisionScale(5,2))
			End If
		End If
	End Sub
End Class
End Namespace
