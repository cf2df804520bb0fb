' Holds one row of the CORE_PRESTASHOP_SITE table: a URL, a web-service key, export and import
' flags, and price level and price list numbers, keyed by siteno. Core_Prestashop_Link refers to
' these rows through its siteno. Rows are read through _FromSQLReader or _FromDictionary, which
' fill the backing fields with no notification. Edits go through setters that cap strings at 255
' characters, pass the value through PropertyModify, and call PropertyHasChanged only when the
' value differs. _ToDictionary exports the same keys that _FromDictionary reads.
Imports System.Runtime.Serialization
Imports ServiceStack.Text
Imports System.ComponentModel
Imports Newtonsoft.Json
Namespace DD.App
<DataContract(), Serializable()> _
Public Class Core_Prestashop_Site
    Inherits DDbase

	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property [__table]() As String
		Get
			Return "CORE_PRESTASHOP_SITE"
		End Get
	End Property

	''' <summary>
	''' Generic key reads and writes go through the siteno property, so a key set this way runs
	''' PropertyModify and raises change notification.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property [__primarykey]() As Object
		Get
			Return siteno
		End Get
		Set(value As Object)
			siteno = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "siteno"
        End Get
    End Property
	''' <summary>
	''' Returns the key as text; a new row with key 0 gives "0".
	''' </summary>
	Public ReadOnly Property siteno_NiceID() As String
		Get
			Return siteno.ToString()
		End Get
	End Property

	Private _siteno As Integer
	<DataMember()> _
	Public Overridable Property siteno() As Integer
		Get
			Return _siteno
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			' The value returned by PropertyModify is the one compared and stored.
			value = PropertyModify("siteno", value)
			If _siteno <> value Then
				haschanged = True
			End If
			If haschanged Then
				_siteno = value
				Me.PropertyHasChanged("siteno")
			End If
		End Set
	End Property

	Private _url As String
	<DataMember()>
	Public Overridable Property url() As String
		Get
			Return _url
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			' Values longer than 255 characters are cut to the first 255 and always count as
			' changed; a 400-character URL keeps characters 0 to 254.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			value = PropertyModify("url", value)
			If value Is Nothing Then
				If _url IsNot Nothing Then haschanged = True
			Else

				' The comparison is ordinal and case-sensitive, so changing only the letter case
				' still raises a change.
				If Not value.Equals(_url) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_url = value
				Me.PropertyHasChanged("url")
			End If
		End Set
	End Property


	Private _webservice_apikey As String
	<DataMember()>
	Public Overridable Property webservice_apikey() As String
		Get
			Return _webservice_apikey
		End Get
		Set(value As String)
			' Same cap, modify and compare steps as url; a null result counts as a change only
			' when a key was stored before.
			Dim haschanged As Boolean = False
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
			End If
			value = PropertyModify("webservice_apikey", value)
			If value Is Nothing Then
				If _webservice_apikey IsNot Nothing Then haschanged = True
			Else

				If Not value.Equals(_webservice_apikey) Then
					haschanged = True
				End If
			End If
			If haschanged Then
				_webservice_apikey = value
				Me.PropertyHasChanged("webservice_apikey")
			End If
		End Set
	End Property


	Private _do_export As Boolean
	<DataMember()> _
	Public Overridable Property do_export() As Boolean
		Get
			Return _do_export
		End Get
		Set(value As Boolean)
			Dim haschanged As Boolean = False
			' The flag changes only when PropertyModify's result differs from the stored flag.
			value = PropertyModify("do_export", value)
			If _do_export <> value Then
				haschanged = True
			End If
			If haschanged Then
				_do_export = value
				Me.PropertyHasChanged("do_export")
			End If
		End Set
	End Property

	Private _do_import As Boolean
	<DataMember()> _
	Public Overridable Property do_import() As Boolean
		Get
			Return _do_import
		End Get
		Set(value As Boolean)
			Dim haschanged As Boolean = False
			value = PropertyModify("do_import", value)
			If _do_import <> value Then
				haschanged = True
			End If
			If haschanged Then
				_do_import = value
				Me.PropertyHasChanged("do_import")
			End If
		End Set
	End Property

	Private _pricelevel As Integer
	<DataMember()> _
	Public Overridable Property pricelevel() As Integer
		Get
			Return _pricelevel
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			' pricelevel and pricelist are plain Integers, so 0 is stored as a real value rather
			' than as missing.
			value = PropertyModify("pricelevel", value)
			If _pricelevel <> value Then
				haschanged = True
			End If
			If haschanged Then
				_pricelevel = value
				Me.PropertyHasChanged("pricelevel")
			End If
		End Set
	End Property

	Private _pricelist As Integer
	<DataMember()> _
	Public Overridable Property pricelist() As Integer
		Get
			Return _pricelist
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			value = PropertyModify("pricelist", value)
			If _pricelist <> value Then
				haschanged = True
			End If
			If haschanged Then
				_pricelist = value
				Me.PropertyHasChanged("pricelist")
			End If
		End Set
	End Property

	''' <summary>
	''' Field map passed to SanitizeDictionary, listing every column with its .NET type.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim _newFielDict As New Dictionary(Of String, Type)(7)
        _newFielDict.Add("siteno", GetType(Integer))
        _newFielDict.Add("url", GetType(String))
        _newFielDict.Add("webservice_apikey", GetType(String))
        _newFielDict.Add("do_export", GetType(Boolean))
        _newFielDict.Add("do_import", GetType(Boolean))
        _newFielDict.Add("pricelevel", GetType(Integer))
        _newFielDict.Add("pricelist", GetType(Integer))
		Return _newFielDict
	End Function

	Public Shared Shadows Function [_SanitizeDictionary](dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(Core_Prestashop_Site._Fields(), dict)
	End Function

	''' <summary>
	''' Writes backing fields directly with no truncation or notification; keys missing from dict
	''' leave fields unchanged.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = Core_Prestashop_Site._SanitizeDictionary(dict)
        Dim oc As Object = Nothing
		If dict.TryGetValue("siteno", oc) Then
			If oc Is DBNull.Value Then
                _siteno = Nothing
            Else
				' The Object value is converted implicitly to Integer, so a value that cannot
				' convert throws here.
				_siteno = oc
            End If
        End If

		If dict.TryGetValue("url", oc) Then
			If oc Is DBNull.Value Then
                _url = Nothing
            Else
				_url = oc
            End If
        End If

		If dict.TryGetValue("webservice_apikey", oc) Then
			If oc Is DBNull.Value Then
                _webservice_apikey = Nothing
            Else
				_webservice_apikey = oc
            End If
        End If

		' DBNull for either flag becomes False.
		If dict.TryGetValue("do_export", oc) Then
			If oc Is DBNull.Value Then
				_do_export = False
			Else
				_do_export = oc
			End If
		End If

		If dict.TryGetValue("do_import", oc) Then
			If oc Is DBNull.Value Then
				_do_import = False
			Else
				_do_import = oc
			End If
		End If

		If dict.TryGetValue("pricelevel", oc) Then
			If oc Is DBNull.Value Then
                ' Nothing assigned to an Integer stores 0, so a DBNull price level reads back as
                ' 0.
                _pricelevel = Nothing
            Else
				_pricelevel = oc
            End If
        End If

		If dict.TryGetValue("pricelist", oc) Then
			If oc Is DBNull.Value Then
                _pricelist = Nothing
            Else
				_pricelist = oc
            End If
        End If

	End Sub

	''' <summary>
	''' Exports the raw field values, including webservice_apikey, under the same keys
	''' _FromDictionary reads.
	''' </summary>
	Public Overrides Function [_ToDictionary]() As Dictionary(Of String, Object)
        Dim __out As New Dictionary(Of String, Object)(7)
        __out.Add("siteno", _siteno)
        __out.Add("url", _url)
        __out.Add("webservice_apikey", _webservice_apikey)
        __out.Add("do_export", _do_export)
        __out.Add("do_import", _do_import)
        __out.Add("pricelevel", _pricelevel)
        __out.Add("pricelist", _pricelist)
        Return __out
	End Function


	''' <summary>
	''' Columns absent from colidx are skipped; present ones are read by ordinal with typed getters.
	''' </summary>
	Public Overrides Sub [_FromSQLReader](reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
        If colidx.TryGetValue("siteno", i) Then
            If reader.IsDBNull(i) Then
                _siteno = Nothing
            Else
				_siteno = reader.GetInt32(i)
			End If
			End If
		If colidx.TryGetValue("url", i) Then
            If reader.IsDBNull(i) Then
                _url = Nothing
            Else
				_url = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("webservice_apikey", i) Then
            If reader.IsDBNull(i) Then
                _webservice_apikey = Nothing
            Else
				_webservice_apikey = reader.GetString(i)
			End If
			End If
		If colidx.TryGetValue("do_export", i) Then
			' A NULL flag column becomes False, matching _FromDictionary's handling of DBNull.
			If reader.IsDBNull(i) Then
				_do_export = False
			Else
				_do_export = reader.GetBoolean(i)
			End If
		End If

		If colidx.TryGetValue("do_import", i) Then
			If reader.IsDBNull(i) Then
				_do_import = False
			Else
				_do_import = reader.GetBoolean(i)
			End If
		End If

		If colidx.TryGetValue("pricelevel", i) Then
            ' A NULL price column becomes 0, the same value that _FromDictionary stores for
            ' DBNull.
            If reader.IsDBNull(i) Then
                _pricelevel = Nothing
            Else
				_pricelevel = reader.GetInt32(i)
			End If
			End If
		If colidx.TryGetValue("pricelist", i) Then
            If reader.IsDBNull(i) Then
                _pricelist = Nothing
            Else
				_pricelist = reader.GetInt32(i)
			End If
			End If
	End Sub

End Class

End Namespace
