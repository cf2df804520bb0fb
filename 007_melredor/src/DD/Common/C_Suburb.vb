' Represents a C_SUBURB row keyed by suburbno, with a name, two postcode strings and an optional
' townno key pointing at a C_TOWN record. Plain fields follow one pattern: truncate, call
' PropertyModify, compare, then call PropertyHasChanged. The town link is held twice: townno holds
' the key and _Town holds a C_Town that loadTown fetches on demand through the _ddx data context.
' Changing townno drops _Town so the next Town access loads the new record, while setTown sets
' both at once. Reader and dictionary loading set only the key, never _Town.
Imports melredor.DD.Common
Imports melredor.Common
Imports ServiceStack.Text
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Common
<Serializable>
<DataContract>
Public Class C_Suburb
	Inherits DDbase

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "C_SUBURB"
		End Get
	End Property
	''' <summary>
	''' Key access goes through suburbno, so writes get PropertyModify and change tracking.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return suburbno
		End Get
		Set(ByVal value As Object)
			suburbno = value
		End Set
	End Property
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "suburbno"
		End Get
	End Property

	Public ReadOnly Property suburbno_NiceID As String
			Get
				Return suburbno.ToString()
			End Get
	End Property

	Private _suburbno As Integer
	<DataMember>
	Public Overridable Property suburbno As Integer
		Get
			Return _suburbno
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean = False
			value = Me.PropertyModify("suburbno", value)
			If (_suburbno <> value) Then changed = True

			If changed Then
				_suburbno = value
				PropertyHasChanged("suburbno")
			End If
		End Set
	End Property

	Private _suburb As String
	<DataMember>
	Public Overridable Property suburb As String
		Get
			Return _suburb
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Names over 100 characters keep their first 100 and are always reported as changed;
			' Equals then does an ordinal, case-sensitive compare.
			If (Not value Is Nothing) AndAlso (value.Length > 100) Then
				value = value.Substring(0, 100)
				changed = True
			End If
			value = Me.PropertyModify("suburb", value)
			If (value Is Nothing) Then
				If (Not _suburb Is Nothing) Then changed = True
			Else
				If Not value.Equals(_suburb) Then changed = True
			End If

			If changed Then
				_suburb = value
				PropertyHasChanged("suburb")
			End If
		End Set
	End Property

	Private _townno As Integer?
	''' <Summary>
	''' Access property linked to entity
	''' </Summary>
	<JsonIgnore()>
	<Browsable(True)>
	<IgnoreDataMember>
	Public Overridable ReadOnly Property Town As Global.melredor.Common.C_Town
		Get
			' With no townno there is nothing to load, so this returns Nothing without touching
			' _ddx. If no town is held, __AutoLoad decides between loading it now and throwing.
			' loadTown returns quietly when _ddx is unset under auto-load, so the getter can still
			' return Nothing while townno is set.
			If Not _townno.HasValue Then Return Nothing
			If _Town Is Nothing Then
				If __AutoLoad Then
					Me.loadTown()
				Else
					Throw New Exception("Attempted to access Town before calling loadTown [C_TOWN]")
				End If
			End If
			Return _Town
		End Get
	End Property
	Private _Town As Global.melredor.Common.C_Town = Nothing
	Public ReadOnly Property townno_NiceID() As String
		Get
			' Nothing when no town is linked; otherwise the key as text, so 12 gives "12".
			If Not townno.HasValue Then Return Nothing
			Return townno.ToString()
		End Get
	End Property
	Public Function isloadedTown() As Boolean
		If _Town Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadTown()
		_Town = Nothing
	End Sub
	Public Sub loadTown(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		' Without a data context, auto-load mode gives up quietly and manual mode throws.
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadTown")
		End If
		If Not _townno.HasValue Then
			_Town = Nothing
			Return
		End If
		' A loaded town is kept unless reload is requested, and only while its key still matches
		' _townno; a town holding another key falls through and is fetched again.
		If (Not _Town Is Nothing) AndAlso (Not reload) Then
			If (Not _Town Is Nothing) AndAlso (_Town.__primarykey = _townno) Then
				Return
			End If
		End If
		' cached chooses LoadCached over Load for the C_Town lookup by _townno.
		If cached Then
			_Town = _ddx.LoadCached(Of Global.melredor.Common.C_Town)(_townno)
		Else
			_Town = _ddx.Load(Of Global.melredor.Common.C_Town)(_townno)
		End If

	End Sub

	Public Sub setTown(ByVal ob As Global.melredor.Common.C_Town)
		Dim changed As Boolean
		' changed first reflects whether a different object replaces the loaded one; the key check
		' below then overrides it. With townno 7 and town A loaded, setTown(B) where B's key is
		' also 7 stores B but ends with changed False, so no notification is raised. Unlike the
		' townno setter, this path skips PropertyModify and the existence check.
		If isloadedTown() Then
			If ((Not Town Is ob)) Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Town = ob
		If ob Is Nothing Then
			_townno = Nothing
		Else
			If (Not _townno Is Nothing) AndAlso (_townno = ob.__primarykey()) Then
				changed = False
			Else
				_townno = ob.__primarykey()
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("townno")
		End If
	End Sub

	<DataMember>
	Public Overridable Property townno As Integer?
		Get
			Return _townno
		End Get
		Set(ByVal value As Integer?)
			' A zero key is treated as no town, so townno = 0 stores Nothing; for a Nothing input
			' the comparison yields Nothing, so the value passes through unchanged.
			If value = 0 Then value = Nothing

			Dim changed As Boolean = False
			value = Me.PropertyModify("townno", value)
			If value Is Nothing Then
				If (_townno IsNot Nothing) Then changed = True
			Else
				If Not value.Equals(_townno) Then changed = True
			End If

			If changed Then
				' The existence query runs only when a data context is set, the key is not
				' Nothing, __checkForeignExists is on and no load is in progress. A missing town
				' throws before any state changes. _Town is then cleared so that Town fetches the
				' record for the new key.
				If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso ((Not _ddx._loading) And (__checkForeignExists)) AndAlso (Not _ddx.Exists(Of Global.melredor.Common.C_Town)(value)) Then Throw New DatabaseNotFoundException(String.Format("C_TOWN #{0} Does Not Exist In Database [C_Suburb]", value))
				_Town = Nothing
				_townno = value
				PropertyHasChanged("townno")
			End If
		End Set
	End Property

	Private _zipbox As String
	<DataMember>
	Public Overridable Property zipbox As String
		Get
			Return _zipbox
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Both postcode fields are capped at 12 characters, and truncation alone marks the
			' field changed.
			If (Not value Is Nothing) AndAlso (value.Length > 12) Then
				value = value.Substring(0, 12)
				changed = True
			End If
			value = Me.PropertyModify("zipbox", value)
			If (value Is Nothing) Then
				If (Not _zipbox Is Nothing) Then changed = True
			Else
				If Not value.Equals(_zipbox) Then changed = True
			End If

			If changed Then
				_zipbox = value
				PropertyHasChanged("zipbox")
			End If
		End Set
	End Property

	Private _zipstreet As String
	<DataMember>
	Public Overridable Property zipstreet As String
		Get
			Return _zipstreet
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			If (Not value Is Nothing) AndAlso (value.Length > 12) Then
				value = value.Substring(0, 12)
				changed = True
			End If
			value = Me.PropertyModify("zipstreet", value)
			If (value Is Nothing) Then
				If (Not _zipstreet Is Nothing) Then changed = True
			Else
				If Not value.Equals(_zipstreet) Then changed = True
			End If

			If changed Then
				_zipstreet = value
				PropertyHasChanged("zipstreet")
			End If
		End Set
	End Property


	Private Shared Function _Fields() As Dictionary(Of String, Type)
		' The map lists six names: Town appears beside townno with the same Integer? type, and
		' both are passed to DDbase.SanitizeDictionary.
		Dim def = New Dictionary(Of String, Type)(5)
		def("suburbno") = GetType(Integer)
		def("suburb") = GetType(String)
		def("townno") = GetType(Integer?)
		def("Town") = GetType(Integer?)
		def("zipbox") = GetType(String)
		def("zipstreet") = GetType(String)
		Return def
	End Function

	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(C_Suburb._Fields(), dict)
	End Function

	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then
			dict = C_Suburb._SanitizeDictionary(dict)
		End If

		Dim val As Object = Nothing
		If dict.TryGetValue("suburbno", val) Then
			If val Is DBNull.Value Then
				_suburbno = 0
			Else
				_suburbno = val
			End If
		End If

		If dict.TryGetValue("suburb", val) Then
			If val Is DBNull.Value Then
				_suburb = Nothing
			Else
				_suburb = val
			End If
		End If

		' Only townno is read and _Town is left as it was, so the Town getter keeps returning a
		' town held under an older key until loadTown runs, whose key check then fetches the
		' record for the new key.
		If dict.TryGetValue("townno", val) Then
			If val Is DBNull.Value Then
				_townno = Nothing
			Else
				_townno = val
			End If
		End If

		If dict.TryGetValue("zipbox", val) Then
			If val Is DBNull.Value Then
				_zipbox = Nothing
			Else
				_zipbox = val
			End If
		End If

		If dict.TryGetValue("zipstreet", val) Then
			If val Is DBNull.Value Then
				_zipstreet = Nothing
			Else
				_zipstreet = val
			End If
		End If
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict = New Dictionary(Of String, Object)(5)

		dict("suburbno") = _suburbno
		dict("suburb") = _suburb
		' Only the key is written; the loaded Town object is never included.
		dict("townno") = _townno
		dict("zipbox") = _zipbox
		dict("zipstreet") = _zipstreet

		Return dict
	End Function

	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0

		If colidx.TryGetValue("suburbno", i) Then
		  If reader.IsDBNull(i) Then
		    _suburbno = 0
		  Else
		    _suburbno = reader.GetInt32(i)
		  End If
		End If

		If colidx.TryGetValue("suburb", i) Then
		  If reader.IsDBNull(i) Then
		    _suburb = Nothing
		  Else
		    _suburb = reader.GetString(i)
		  End If
		End If

		' As in _FromDictionary, setting _townno directly here does not clear _Town.
		If colidx.TryGetValue("townno", i) Then
		  If reader.IsDBNull(i) Then
		    _townno = Nothing
		  Else
		    _townno = reader.GetInt32(i)
		  End If
		End If

		If colidx.TryGetValue("zipbox", i) Then
		  If reader.IsDBNull(i) Then
		    _zipbox = Nothing
		  Else
		    _zipbox = reader.GetString(i)
		  End If
		End If

		If colidx.TryGetValue("zipstreet", i) Then
		  If reader.IsDBNull(i) Then
		    _zipstreet = Nothing
		  Else
		    _zipstreet = reader.GetString(i)
		  End If
		End If
	End Sub

End Class
End Namespace
