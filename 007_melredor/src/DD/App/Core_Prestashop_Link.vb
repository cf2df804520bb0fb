' Holds one row of the CORE_PRESTASHOP_LINK table: a webshop URL, local and remote object names
' and ids, payload and server content text, and an optional siteno that refers to a
' Core_Prestashop_Site row. Rows enter through _FromSQLReader or _FromDictionary, which write the
' backing fields directly with no notification. Later edits go through the property setters, which
' cap most strings at 255 characters, pass the value through PropertyModify, and call
' PropertyHasChanged only when the stored value really changes. The siteno key and the cached
' _Site object are kept in step by the siteno setter, loadSite and setSite. _ToDictionary exports
' the same column keys that _FromDictionary reads.
Imports System.Runtime.Serialization
Imports ServiceStack.Text
Imports System.ComponentModel
Imports Newtonsoft.Json
Namespace DD.App
<DataContract(), Serializable()> _
Public Class Core_Prestashop_Link
    Inherits DDbase

	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property [__table]() As String
		Get
			Return "CORE_PRESTASHOP_LINK"
		End Get
	End Property

	''' <summary>
	''' Generic key access goes through the corepslinkno property rather than the field, so setting
	''' the key this way also runs PropertyModify and change notification.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property [__primarykey]() As Object
		Get
			Return corepslinkno
		End Get
		Set(value As Object)
			corepslinkno = value
		End Set
	End Property
	''' <summary>
	''' This column name matches the key used in _Fields, _ToDictionary and the reader lookups.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "corepslinkno"
        End Get
    End Property
	''' <summary>
	''' Text form of the key; an unsaved row with key 0 gives "0", not an empty string.
	''' </summary>
	Public ReadOnly Property corepslinkno_NiceID() As String
		Get
			Return corepslinkno.ToString()
		End Get
	End Property

	Private _corepslinkno As Integer
	<DataMember()> _
	Public Overridable Property corepslinkno() As Integer
		Get
			Return _corepslinkno
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			' The value returned by PropertyModify, not the caller's value, is what gets compared
			' and stored.
			value = PropertyModify("corepslinkno", value)
			If _corepslinkno <> value Then
				haschanged = True
			End If
			If haschanged Then
				_corepslinkno = value
				Me.PropertyHasChanged("corepslinkno")
			End If
		End Set
	End Property

	Private _webshopurl As String
	<DataMember()>
	Public Overridable Property webshopurl() As String
		Get
			Return _webshopurl
		End Get
		Set(value As String)
			' Strings over 255 characters are cut to their first 255 and always count as changed,
			' even if the cut text equals the stored one; a 300-character URL keeps characters 0
			' to 254.
			Dim haschanged As Boolean = False
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			' PropertyModify sees the capped text; if it returns null, that counts as a change
			' only when the stored value was not already null.
			value = PropertyModify("webshopurl", value)
			If value Is Nothing Then
				If _webshopurl IsNot Nothing Then haschanged = True
			Else

				' String.Equals is ordinal and case-sensitive, so "Shop" replacing "shop" is
				' treated as a change.
				If Not value.Equals(_webshopurl) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_webshopurl = value
				Me.PropertyHasChanged("webshopurl")
			End If
		End Set
	End Property


	Private _local_object As String
	<DataMember()>
	Public Overridable Property local_object() As String
		Get
			Return _local_object
		End Get
		Set(value As String)
			' Same cap, modify and compare steps as webshopurl; the field stays untouched and no
			' notification fires when nothing differs.
			Dim haschanged As Boolean = False
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			value = PropertyModify("local_object", value)
			If value Is Nothing Then
				If _local_object IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_local_object) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_local_object = value
				Me.PropertyHasChanged("local_object")
			End If
		End Set
	End Property


	Private _local_id As String
	<DataMember()>
	Public Overridable Property local_id() As String
		Get
			Return _local_id
		End Get
		Set(value As String)
			' Ids are kept as text with the same 255-character cap, so numeric ids are compared as
			' strings ("07" differs from "7").
			Dim haschanged As Boolean = False
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			value = PropertyModify("local_id", value)
			If value Is Nothing Then
				If _local_id IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_local_id) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_local_id = value
				Me.PropertyHasChanged("local_id")
			End If
		End Set
	End Property


	Private _prestashop_object As String
	<DataMember()>
	Public Overridable Property prestashop_object() As String
		Get
			Return _prestashop_object
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			value = PropertyModify("prestashop_object", value)
			If value Is Nothing Then
				If _prestashop_object IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_prestashop_object) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_prestashop_object = value
				Me.PropertyHasChanged("prestashop_object")
			End If
		End Set
	End Property


	Private _prestashop_id As String
	<DataMember()>
	Public Overridable Property prestashop_id() As String
		Get
			Return _prestashop_id
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			value = PropertyModify("prestashop_id", value)
			If value Is Nothing Then
				If _prestashop_id IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_prestashop_id) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_prestashop_id = value
				Me.PropertyHasChanged("prestashop_id")
			End If
		End Set
	End Property


	Private _payload As String
	<DataMember()>
	Public Overridable Property payload() As String
		Get
			Return _payload
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			' No length cap here, unlike the 255-character string columns above; server_content
			' behaves the same way.
			value = PropertyModify("payload", value)
			If value Is Nothing Then
				If _payload IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_payload) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_payload = value
				Me.PropertyHasChanged("payload")
			End If
		End Set
	End Property


	Private _server_content As String
	<DataMember()>
	Public Overridable Property server_content() As String
		Get
			Return _server_content
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			value = PropertyModify("server_content", value)
			If value Is Nothing Then
				If _server_content IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_server_content) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_server_content = value
				Me.PropertyHasChanged("server_content")
			End If
		End Set
	End Property


	Private _siteno As System.Nullable(Of Integer)
	<DataMember()>
	Public Overridable Property [siteno]() As System.Nullable(Of Integer)
		Get
			Return _siteno
		End Get
		Set(value As System.Nullable(Of Integer))
			' A site number of 0 is treated as no site and stored as Nothing; a Nothing input
			' skips this test because the comparison yields Nothing.
			If value = 0 Then value = Nothing
			Dim haschanged As Boolean = False
			value = PropertyModify("siteno", value)
			If Not value.HasValue() Then
				If _siteno.HasValue Then haschanged = True
			Else
				If Not value.Equals(_siteno) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				' The existence check runs only when a data context is attached, it is not
				' loading, __checkForeignExists is set and a value is present; setting siteno to 7
				' with no site 7 throws before anything is stored.
				If Not _ddx Is Nothing Then
					If (value.HasValue) AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso (Not _ddx.Exists(Of Core_Prestashop_Site)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("CORE_PRESTASHOP_SITE #{0} Does Not Exist In Database [Core_Prestashop_Link]", value))
					End If
				End If
				' Dropping the cached site forces the next Site access or loadSite to fetch the
				' row for the new key.
				_Site = Nothing
				_siteno = value
				Me.PropertyHasChanged("siteno")
			End If
		End Set
	End Property

	Private _Site As Core_Prestashop_Site = Nothing
	<IgnoreDataMember(), JsonIgnore(), Browsable(True)> _
	Public Overridable ReadOnly Property [Site]() As Core_Prestashop_Site
		Get
			' Site is loaded lazily: with no key it is Nothing; with no cached object it loads
			' when __AutoLoad is on and throws otherwise.
			If Not _siteno.HasValue Then Return Nothing
			If _Site Is Nothing Then
				If __AutoLoad Then
					loadSite()
				Else
					Throw New Exception("Attempted to access Site before calling loadSite [CORE_PRESTASHOP_SITE]")
				End If
			End If
			Return _Site
		End Get
	End Property
	Public ReadOnly Property [siteno_NiceID]() As String
		Get
			If Not siteno.HasValue Then Return Nothing
			Return siteno.ToString()
		End Get
	End Property

	''' <summary>
	''' True only when a site object is cached, whether or not siteno is set.
	''' </summary>
	Public Function isloadedSite() As Boolean
		If _Site Is Nothing Then
			Return False
		End If
		Return True
	End Function

	''' <summary>
	''' Clears only the cached object; siteno is kept, so the site can be loaded again later.
	''' </summary>
	Public Sub unloadSite()
		_Site = Nothing
    End Sub

	''' <summary>
	''' Fills _Site from the data context, using LoadCached when cached is True and Load otherwise.
	''' </summary>
	Public Sub loadSite(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim localddx = _ddx
		If localddx Is Nothing Then
			' With no data context and __AutoLoad on, it returns quietly, so the Site getter then
			' returns Nothing instead of failing.
			If Me.__AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadSite")
		End If
		If (Not _siteno.HasValue()) Then
			_Site = Nothing
			Exit Sub
		End If
		' A cached site whose key already equals siteno is kept unless reload is True; a cached
		' site with a different key is replaced.
		If Not (_Site Is Nothing) Then
			If reload = False Then
				If (_Site Is Nothing) OrElse (_Site.__primarykey = _siteno) Then GoTo nosite
			End If
		End If
		If cached Then
			_Site = localddx.LoadCached(Of Core_Prestashop_Site)(_siteno)
		Else
			_Site = localddx.Load(Of Core_Prestashop_Site)(_siteno)
		End If
nosite:
	End Sub

	''' <summary>
	''' Sets the object and its key together, bypassing the siteno setter, so neither PropertyModify
	''' nor the existence check runs.
	''' </summary>
	Public Sub setSite(ob As Core_Prestashop_Site)
		Dim haschanged As Boolean = False
		If isloadedSite() Then
			If [Site] IsNot ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Site = ob
		' Clearing with Nothing always reports a change, because haschanged was set True by one of
		' the branches above.
		If ob Is Nothing Then
			_siteno = Nothing
		Else
			' When the object's key equals the current siteno, no change is reported even if a
			' different object instance was swapped in.
			If (_siteno.HasValue) AndAlso (_siteno = ob.__primarykey) Then
				haschanged = False
			Else
				_siteno = System.Convert.ToInt32(ob.__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then Me.PropertyHasChanged("siteno")
	End Sub

	''' <summary>
	''' Field map passed to SanitizeDictionary; Site is listed with the same nullable integer type
	''' as siteno.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim _newFielDict As New Dictionary(Of String, Type)(9)
        _newFielDict.Add("corepslinkno", GetType(Integer))
        _newFielDict.Add("webshopurl", GetType(String))
        _newFielDict.Add("local_object", GetType(String))
        _newFielDict.Add("local_id", GetType(String))
        _newFielDict.Add("prestashop_object", GetType(String))
        _newFielDict.Add("prestashop_id", GetType(String))
        _newFielDict.Add("payload", GetType(String))
        _newFielDict.Add("server_content", GetType(String))
        _newFielDict.Add("siteno", GetType(System.Nullable(Of Integer)))
        _newFielDict.Add("Site", GetType(System.Nullable(Of Integer)))
		Return _newFielDict
	End Function

	Public Shared Shadows Function [_SanitizeDictionary](dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(Core_Prestashop_Link._Fields(), dict)
	End Function

	''' <summary>
	''' Writes backing fields directly, so setters, truncation, the foreign check and change
	''' notification are all skipped; keys absent from dict leave their fields as they are.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = Core_Prestashop_Link._SanitizeDictionary(dict)
        Dim oc As Object = Nothing
		If dict.TryGetValue("corepslinkno", oc) Then
			' DBNull clears the field; for the Integer key this stores 0.
			If oc Is DBNull.Value Then
                _corepslinkno = Nothing
            Else
				' The Object value is converted implicitly to the field's type, so a value that
				' cannot convert throws here.
				_corepslinkno = oc
            End If
        End If

		If dict.TryGetValue("webshopurl", oc) Then
			If oc Is DBNull.Value Then
                _webshopurl = Nothing
            Else
				_webshopurl = oc
            End If
        End If

		If dict.TryGetValue("local_object", oc) Then
			If oc Is DBNull.Value Then
                _local_object = Nothing
            Else
				_local_object = oc
            End If
        End If

		If dict.TryGetValue("local_id", oc) Then
			If oc Is DBNull.Value Then
                _local_id = Nothing
            Else
				_local_id = oc
            End If
        End If

		If dict.TryGetValue("prestashop_object", oc) Then
			If oc Is DBNull.Value Then
                _prestashop_object = Nothing
            Else
				_prestashop_object = oc
            End If
        End If

		If dict.TryGetValue("prestashop_id", oc) Then
			If oc Is DBNull.Value Then
                _prestashop_id = Nothing
            Else
				_prestashop_id = oc
            End If
        End If

		If dict.TryGetValue("payload", oc) Then
			If oc Is DBNull.Value Then
                _payload = Nothing
            Else
				_payload = oc
            End If
        End If

		If dict.TryGetValue("server_content", oc) Then
			If oc Is DBNull.Value Then
                _server_content = Nothing
            Else
				_server_content = oc
            End If
        End If

		If dict.TryGetValue("siteno", oc) Then
			If oc Is DBNull.Value Then
                _siteno = Nothing
            Else
                _siteno = oc
            End If
        End If

	End Sub

	''' <summary>
	''' Exports raw field values, leaving out the Site object; siteno is boxed as Nothing or an
	''' Integer.
	''' </summary>
	Public Overrides Function [_ToDictionary]() As Dictionary(Of String, Object)
        Dim __out As New Dictionary(Of String, Object)(9)
        __out.Add("corepslinkno", _corepslinkno)
        __out.Add("webshopurl", _webshopurl)
        __out.Add("local_object", _local_object)
        __out.Add("local_id", _local_id)
        __out.Add("prestashop_object", _prestashop_object)
        __out.Add("prestashop_id", _prestashop_id)
        __out.Add("payload", _payload)
        __out.Add("server_content", _server_content)
        __out.Add("siteno", _siteno)
        Return __out
	End Function


	''' <summary>
	''' colidx maps column names to reader ordinals; columns missing from it are skipped and keep
	''' their current values.
	''' </summary>
	Public Overrides Sub [_FromSQLReader](reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
        If colidx.TryGetValue("corepslinkno", i) Then
            If reader.IsDBNull(i) Then
                _corepslinkno = Nothing
            Else
				' GetInt32 needs an integer column; another column type throws rather than
				' converting.
				_corepslinkno = reader.GetInt32(i)
			End If
			End If
		If colidx.TryGetValue("webshopurl", i) Then
            If reader.IsDBNull(i) Then
                _webshopurl = Nothing
            Else
				_webshopurl = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("local_object", i) Then
            If reader.IsDBNull(i) Then
                _local_object = Nothing
            Else
				_local_object = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("local_id", i) Then
            If reader.IsDBNull(i) Then
                _local_id = Nothing
            Else
				_local_id = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("prestashop_object", i) Then
            If reader.IsDBNull(i) Then
                _prestashop_object = Nothing
            Else
				_prestashop_object = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("prestashop_id", i) Then
            If reader.IsDBNull(i) Then
                _prestashop_id = Nothing
            Else
				_prestashop_id = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("payload", i) Then
            If reader.IsDBNull(i) Then
                _payload = Nothing
            Else
				_payload = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("server_content", i) Then
            If reader.IsDBNull(i) Then
                _server_content = Nothing
            Else
				_server_content = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("siteno", i) Then
			If reader.IsDBNull(i) Then
				_siteno = Nothing
			Else
				' Reading siteno does not clear a cached _Site.
				_siteno = reader.GetInt32(i)
			End If
		End If

	End Sub

End Class

End Namespace
