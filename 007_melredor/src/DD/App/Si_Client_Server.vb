' Represents one row of the si_client_server table on top of DDbase, with one private field per
' column behind an overridable property. Scalar setters pass the incoming value through
' PropertyModify, return early when it equals the stored value, and otherwise store it and call
' PropertyHasChanged. The customer link has two parts: customerno holds the key, and _Customer
' caches the Dbmaster loaded through the _ddx context. loadCustomer, setCustomer and the Customer
' getter keep those two parts in step. _FromDictionary and _ToDictionary move column values in and
' out, and _Fields supplies the column types used for sanitizing.
Imports melredor.Customer
Namespace DD.App
Public Class Si_Client_Server
	Inherits DDbase

	Private _serverid As String 
	Private _companies As Integer 
	Private _computers As Integer 
	''' <summary>
	''' Holds the loaded customer for _customerno, or Nothing when it has not been loaded yet. The
	''' customerno setter clears it so the next access loads the record for the new key.
	''' </summary>
	Private _Customer As Dbmaster = Nothing
	Private _customerno As Nullable(Of Integer) 
	Private _date_license_issued As Nullable(Of Date) 
	Private _expiry As Nullable(Of Date) 
	Private _licensecode As String 
	Private _modified As Nullable(Of Date) 
	Private _nota As String 
	Private _program_version_datetime As Nullable(Of Date) 
	Private _programvariant As Integer 
	Private _programvariantstr As String 
	Private _suspended As Boolean 


Public Overrides ReadOnly Property __table() As String
	Get
		Return "si_client_server"
	End Get
End Property


	''' <summary>
	''' The row key is serverid. The setter converts the Object to String late-bound, so it goes
	''' through the serverid setter and its change notification.
	''' </summary>
	Public overrides Property __primarykey() As Object
		Get
			Return serverid
		End Get
		Set(value As Object)
			serverid = value
		End Set
	End Property
	Public overrides ReadOnly Property __pkcolname() As String
		Get
			Return "serverid"
		End Get
	End Property
	
Public Overridable Property serverid() As String
	Get
		Return _serverid
	End Get
	Set(value As String)
		' This setter skips PropertyModify. VB string equality treats Nothing and "" as equal, so
		' switching between them raises no change.
		If (_serverid = value) Then
			Exit Property
		End If
		_serverid = value
		PropertyHasChanged("serverid")
	End Set
End Property


Public Overridable Property companies() As Integer
	Get
		Return _companies
	End Get
	Set(value As Integer)
	Dim status As Boolean = False
		' PropertyModify runs before the equality test, so the test compares against the value it
		' returns, not the raw input.
		value = PropertyModify("companies", value)
		If (_companies = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_companies = value
		PropertyHasChanged("companies")
	End Set
End Property


Public Overridable Property computers() As Integer
	Get
		Return _computers
	End Get
	Set(value As Integer)
	Dim status As Boolean = False
		value = PropertyModify("computers", value)
		If (_computers = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_computers = value
		PropertyHasChanged("computers")
	End Set
End Property

Public Function isloadedCustomer() As Boolean
	If (_Customer Is Nothing) Then Return False
	Return True
End Function
''' <summary>
''' reload forces a fresh fetch even when a matching customer is cached. cached chooses LoadCached
''' over Load on the context.
''' </summary>
Public Sub loadCustomer(Optional reload As Boolean = False,Optional cached As Boolean = false)
	If (_ddx Is Nothing) Then
	' Without a context, auto-load mode returns quietly and leaves _Customer as it was. The
	' Customer getter can then return Nothing even though customerno has a value.
	If (Me.__AutoLoad = true) then exit sub
		Throw New Exception("_ddx DataContext not set - loadCustomer")
	End If
	If (Not _customerno.HasValue) Then
		_Customer = Nothing
		Exit Sub
	End If

If (_Customer IsNot Nothing) Then
	If (reload = false) Then
		' A cached customer whose key differs from _customerno falls through and is reloaded. A
		' matching one is kept unless reload is True.
		If (_Customer IsNot Nothing AndAlso _Customer.__primarykey <> _customerno) Then
			'do load
		Else
			Exit Sub
		End If
	End If
End If
	
	If (cached) Then
		_Customer = _ddx.LoadCached(Of Dbmaster)(_customerno)
	Else
		_Customer = _ddx.Load(Of Dbmaster)(_customerno)
	End If

End Sub
''' <summary>
''' Sets the object and the key together. The change flag starts True unless the same instance is
''' already loaded. It is then cleared whenever the new object's key equals the current key. For
''' example, with _customerno = 5 and a different instance whose key is 5, nothing is raised.
''' </summary>
Public Sub setCustomer(ob As Dbmaster)
	Dim changes As Boolean = False
	If (isloadedCustomer() ) Then
		If ( Me.Customer IsNot ob) Then
			changes = true
		Else
			changes = false
		End If
	Else
		changes = true
	End If
	_Customer = ob
	If (ob Is Nothing) Then
		' Passing Nothing clears the key. The change is raised only if a customer was loaded
		' before or nothing had been loaded yet.
		_customerno = Nothing
	ElseIf (_customerno.HasValue AndAlso _customerno = ob.__primarykey) Then
		changes = false
	Else
		_customerno = ob.__primarykey
		changes = true
	End If
	If (changes) Then
		PropertyHasChanged("customerno")
	End If
End Sub
<System.ComponentModel.Browsable(True)> _
<Newtonsoft.Json.JsonIgnore> _
<System.Runtime.Serialization.IgnoreDataMember> _
Public Overridable ReadOnly Property Customer() As Dbmaster
	Get
		' With no key the getter returns Nothing and never touches the context.
		If (customerno.HasValue) = False Then
			Return Nothing
		End If
        If (_Customer Is Nothing) Then
			If (Me.__AutoLoad = True) Then
' In auto-load mode the first access loads through the uncached path. Otherwise a caller must call
' loadCustomer first or the getter throws.
loadCustomer(false, false)
			Else
				Throw New System.Exception("Attempted to access Customer before calling loadCustomer [si_client_server]")
			End If
        End If
		Return _Customer
	End Get
End Property

Public Overridable Property customerno() As Nullable(Of Integer)
	Get
		Return _customerno
	End Get
	Set(value As Nullable(Of Integer))
		
		' Key 0 is treated as "no customer" and stored as Nothing.
		If value = 0 Then value = Nothing
		
		' Nullable comparison yields Nothing when either side is Nothing, and that does not count
		' as True. Any assignment involving Nothing on either side therefore carries on, clearing
		' _Customer and raising a change.
		If (_customerno = value) Then
			Exit Property
		End If
		' The database existence check runs only when a context is set, the key is non-null, the
		' context is not loading, and __checkForeignExists is on. A missing customer throws before
		' any state changes.
		If( _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading=False And __checkForeignExists= True) AndAlso (Not _ddx.Exists(Of Dbmaster)(value))) Then
			Throw New DatabaseNotFoundException(String.Format("Customer #{0} Does Not Exist In Database [si_client_server]", value))
		End If
        _customerno = value
		_Customer = Nothing
		PropertyHasChanged("customerno")
	End Set
End Property


Public Overridable Property date_license_issued() As Nullable(Of Date)
	Get
		Return _date_license_issued
	End Get
	Set(value As Nullable(Of Date))
	Dim status As Boolean = False
		If (value.HasValue) Then
			' A year of 1 is the default Date value. Such dates are stored as Nothing, so an unset
			' date and NULL behave the same.
			If (value.Value.Year = 1) Then
				value = Nothing
			End If
		End If
		value = PropertyModify("date_license_issued", value)
		' Nothing over Nothing is no change. Nothing over a value, or a value different from the
		' stored one, is a change.
		If (value Is Nothing) Then
			If (_date_license_issued.HasValue) Then
				status = True
			Else
			End If
		ElseIf (value.Equals(_date_license_issued)) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_date_license_issued = value
		PropertyHasChanged("date_license_issued")
	End Set
End Property


Public Overridable Property expiry() As Nullable(Of Date)
	Get
		Return _expiry
	End Get
	Set(value As Nullable(Of Date))
	Dim status As Boolean = False
		If (value.HasValue) Then
			If (value.Value.Year = 1) Then
				value = Nothing
			End If
		End If
		value = PropertyModify("expiry", value)
		If (value Is Nothing) Then
			If (_expiry.HasValue) Then
				status = True
			Else
			End If
		ElseIf (value.Equals(_expiry)) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_expiry = value
		PropertyHasChanged("expiry")
	End Set
End Property


Public Overridable Property licensecode() As String
	Get
		Return _licensecode
	End Get
	Set(value As String)
	Dim status As Boolean = False
		If (value IsNot Nothing) Then
		If (value.Length > 255) Then
			' Values are cut to 255 characters, matching the column size. Truncation forces status
			' True, so a 300-character input is stored as its first 255 characters even if that
			' matches the current value.
			value = Left(value, 255)
			status = True
		End If
		End If
		value = PropertyModify("licensecode", value)
		' Uses VB string equality, so Nothing and "" compare equal here as well.
		If (_licensecode = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_licensecode = value
		PropertyHasChanged("licensecode")
	End Set
End Property


Public Overridable Property modified() As Nullable(Of Date)
	Get
		Return _modified
	End Get
	Set(value As Nullable(Of Date))
	Dim status As Boolean = False
		' Unlike the expiry and issue dates, there is no year-1 normalization here, so a default
		' Date is stored as given.
		value = PropertyModify("modified", value)
		If (value Is Nothing) Then
			If (_modified.HasValue) Then
				status = True
			Else
			End If
		ElseIf (value.Equals(_modified)) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_modified = value
		PropertyHasChanged("modified")
	End Set
End Property


Public Overridable Property nota() As String
	Get
		Return _nota
	End Get
	Set(value As String)
	Dim status As Boolean = False
		If (value IsNot Nothing) Then
		' This column's limit is 2024 characters. Longer text is truncated and always stored.
		If (value.Length > 2024) Then
			value = Left(value, 2024)
			status = True
		End If
		End If
		value = PropertyModify("nota", value)
		If (_nota = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_nota = value
		PropertyHasChanged("nota")
	End Set
End Property


Public Overridable Property program_version_datetime() As Nullable(Of Date)
	Get
		Return _program_version_datetime
	End Get
	Set(value As Nullable(Of Date))
	Dim status As Boolean = False
		' Like modified, this setter stores a default Date unchanged rather than turning it into
		' Nothing.
		value = PropertyModify("program_version_datetime", value)
		If (value Is Nothing) Then
			If (_program_version_datetime.HasValue) Then
				status = True
			Else
			End If
		ElseIf (value.Equals(_program_version_datetime)) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_program_version_datetime = value
		PropertyHasChanged("program_version_datetime")
	End Set
End Property


Public Overridable Property programvariant() As Integer
	Get
		Return _programvariant
	End Get
	Set(value As Integer)
	Dim status As Boolean = False
		value = PropertyModify("programvariant", value)
		If (_programvariant = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_programvariant = value
		PropertyHasChanged("programvariant")
	End Set
End Property


Public Overridable Property programvariantstr() As String
	Get
		Return _programvariantstr
	End Get
	Set(value As String)
	Dim status As Boolean = False
		If (value IsNot Nothing) Then
		' Applies the same 255-character cut and forced store as licensecode.
		If (value.Length > 255) Then
			value = Left(value, 255)
			status = True
		End If
		End If
		value = PropertyModify("programvariantstr", value)
		If (_programvariantstr = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_programvariantstr = value
		PropertyHasChanged("programvariantstr")
	End Set
End Property


Public Overridable Property suspended() As Boolean
	Get
		Return _suspended
	End Get
	Set(value As Boolean)
	Dim status As Boolean = False
		value = PropertyModify("suspended", value)
		If (_suspended = value) Then
		Else
			status = True
		End If
		If (Not status) Then Exit Property
		_suspended = value
		PropertyHasChanged("suspended")
	End Set
End Property

''' <summary>
''' Maps each column name to its CLR type, and DDbase.SanitizeDictionary checks incoming
''' dictionaries against this map. A fresh dictionary is built on every call.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim d As New Dictionary(Of String, Type)
d("serverid") = GetType(String)
d("companies") = GetType(Integer)
d("computers") = GetType(Integer)
d("customerno") = GetType(Nullable(Of Integer))
d("customerno") = GetType(Nullable(Of Integer))
d("date_license_issued") = GetType(Nullable(Of Date))
d("expiry") = GetType(Nullable(Of Date))
d("licensecode") = GetType(String)
d("modified") = GetType(Nullable(Of Date))
d("nota") = GetType(String)
d("program_version_datetime") = GetType(Nullable(Of Date))
d("programvariant") = GetType(Integer)
d("programvariantstr") = GetType(String)
d("suspended") = GetType(Boolean)
    Return d
End Function

Public Shared Function _SanitizeDictionary ( dict As Dictionary(Of String, Object) ) As Dictionary (Of String, Object)
    ' Delegates to DDbase, passing this entity's column map.
    Return DDbase.SanitizeDictionary(_Fields(), dict)
End Function
''' <summary>
''' Only keys present in dict are applied, and absent columns keep their current values. Each value
''' goes through its property setter, so truncation, date normalization and the customer existence
''' check all apply.
''' </summary>
Public Overrides Sub _FromDictionary (dict As Dictionary (Of String, Object), Optional sanitize As Boolean = false)
    if (sanitize) Then dict = _SanitizeDictionary(dict)
    Dim _value As Object = Nothing
	If (dict.ContainsKey("serverid")) Then
		_value = dict("serverid")
		' A DBNull becomes Nothing before assignment. Late-bound conversion then turns Nothing
		' into 0 for Integer columns and False for suspended.
		If (_value Is DBNull.Value) Then _value = Nothing
        serverid = _value
    End If
	If (dict.ContainsKey("companies")) Then
		_value = dict("companies")
		If (_value Is DBNull.Value) Then _value = Nothing
        companies = _value
    End If
	If (dict.ContainsKey("computers")) Then
		_value = dict("computers")
		If (_value Is DBNull.Value) Then _value = Nothing
        computers = _value
    End If
	' Assigning customerno here may query the context for the customer, unless the context is
	' flagged as loading.
	If (dict.ContainsKey("customerno")) Then
		_value = dict("customerno")
		If (_value Is DBNull.Value) Then _value = Nothing
        customerno = _value
    End If
	If (dict.ContainsKey("date_license_issued")) Then
		_value = dict("date_license_issued")
		If (_value Is DBNull.Value) Then _value = Nothing
        date_license_issued = _value
    End If
	If (dict.ContainsKey("expiry")) Then
		_value = dict("expiry")
		If (_value Is DBNull.Value) Then _value = Nothing
        expiry = _value
    End If
	If (dict.ContainsKey("licensecode")) Then
		_value = dict("licensecode")
		If (_value Is DBNull.Value) Then _value = Nothing
        licensecode = _value
    End If
	If (dict.ContainsKey("modified")) Then
		_value = dict("modified")
		If (_value Is DBNull.Value) Then _value = Nothing
        modified = _value
    End If
	If (dict.ContainsKey("nota")) Then
		_value = dict("nota")
		If (_value Is DBNull.Value) Then _value = Nothing
        nota = _value
    End If
	If (dict.ContainsKey("program_version_datetime")) Then
		_value = dict("program_version_datetime")
		If (_value Is DBNull.Value) Then _value = Nothing
        program_version_datetime = _value
    End If
	If (dict.ContainsKey("programvariant")) Then
		_value = dict("programvariant")
		If (_value Is DBNull.Value) Then _value = Nothing
        programvariant = _value
    End If
	If (dict.ContainsKey("programvariantstr")) Then
		_value = dict("programvariantstr")
		If (_value Is DBNull.Value) Then _value = Nothing
        programvariantstr = _value
    End If
	If (dict.ContainsKey("suspended")) Then
		_value = dict("suspended")
		If (_value Is DBNull.Value) Then _value = Nothing
        suspended = _value
    End If
End Sub

''' <summary>
''' Values are read through the getters. The customer appears only as its customerno key, never as
''' the loaded Dbmaster.
''' </summary>
Public Overrides Function _ToDictionary () As Dictionary (Of String, Object)
	Dim ret As New Dictionary(Of String, Object)
	ret("serverid") = serverid
	ret("companies") = companies
	ret("computers") = computers
	ret("customerno") = customerno
	ret("date_license_issued") = date_license_issued
	ret("expiry") = expiry
	ret("licensecode") = licensecode
	ret("modified") = modified
	ret("nota") = nota
	ret("program_version_datetime") = program_version_datetime
	ret("programvariant") = programvariant
	ret("programvariantstr") = programvariantstr
	ret("suspended") = suspended
    Return ret
End Function

End Class
End Namespace
