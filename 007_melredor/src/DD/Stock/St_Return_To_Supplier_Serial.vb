Imports melredor.Common
Imports melredor.Stock

Namespace DD.Stock
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Partial Public Class St_Return_To_Supplier_Serial
	Inherits DDbase
#Region "constructors"
	''' <summary>
	''' Entity for one ST_RETURN_TO_SUPPLIER_SERIAL row: a serial of a return-to-supplier detail
	''' line.
	''' </summary>
	Sub New()

	End Sub
#End Region


#Region "Base Table properties"
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "ST_RETURN_TO_SUPPLIER_SERIAL"
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			Return rtsserialno
		End Get
		Set(value As Object)
			rtsserialno = value
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "rtsserialno"
		End Get
	End Property

	Public ReadOnly Property rtsserialno_NiceID() As String
		Get
			Return rtsserialno.ToString
		End Get
	End Property

#End Region

#Region "Fields"
	Private _rtsserialno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property rtsserialno() As Integer
		Get
			Return _rtsserialno
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			value = PropertyModify("rtsserialno", value)
			If _rtsserialno <> value Then haschanged = True
			If haschanged Then
				_rtsserialno = value
				PropertyHasChanged("rtsserialno")
			End If
		End Set
	End Property
	Private _rtsdetailno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property rtsdetailno() As Nullable(Of Integer)
		Get
			Return _rtsdetailno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero counts as no link, so 0 and Nothing both clear rtsdetailno before
			' PropertyModify.
			If value Is Nothing OrElse (value = 0) Then value = Nothing
			Dim haschanged As Boolean = False
			value = PropertyModify("rtsdetailno", value)
			If value Is Nothing Then
				If _rtsdetailno.HasValue Then haschanged = True
			Else
				If Not value.Equals(_rtsdetailno) Then haschanged = True
			End If
			If haschanged Then
				' The existence check runs only for a non-null key, with a context, outside
				' loading and with __checkForeignExists on. It throws before any field changes.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Return_To_Supplier_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_RETURN_TO_SUPPLIER_DETAIL #{0} Does Not Exist In Database [St_Return_To_Supplier_Serial]", value))

				' Drop the loaded detail so that Rtsdetail fetches the one for the new key.
				_Rtsdetail = Nothing
				_rtsdetailno = value
				PropertyHasChanged("rtsdetailno")
			End If
		End Set
	End Property
#End Region

#Region "Foreign Objects"

	Private _Rtsdetail As Global.melredor.Stock.St_Return_To_Supplier_Detail = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Rtsdetail As Global.melredor.Stock.St_Return_To_Supplier_Detail
		Get
			If Not _rtsdetailno.HasValue Then Return Nothing
			If _Rtsdetail Is Nothing Then
				' With __AutoLoad off, reading before loadRtsdetail throws. With it on and no
				' context, the result stays Nothing.
				If __AutoLoad Then
					loadRtsdetail()
				Else
					Throw New Exception("Attempted to access Rtsdetail before calling loadRtsdetail [ST_RETURN_TO_SUPPLIER_DETAIL]")
				End If
			End If
			Return _Rtsdetail
		End Get
	End Property

	Public ReadOnly Property rtsdetailno_NiceID() As String
		Get
			If Not rtsdetailno.HasValue Then Return Nothing
			Dim id As Nullable(Of Integer) = rtsdetailno
			Return id.ToString
		End Get
	End Property

	Public Function isloadedRtsdetail() As Boolean
		If _Rtsdetail Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadRtsdetail()
		_Rtsdetail = Nothing
	End Sub
	''' <summary>
	''' reload forces a fetch, and cached uses LoadCached. Otherwise a loaded detail is kept only
	''' when its key equals rtsdetailno.
	''' </summary>
	Public Sub loadRtsdetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim dx = _ddx
		If dx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadRtsdetail")
		End If
		' A cleared key also drops any loaded detail.
		If Not _rtsdetailno.HasValue Then _Rtsdetail = Nothing : Exit Sub
		' Both empty branches fall through to the fetch below.
		If _Rtsdetail IsNot Nothing Then
			If reload Then
			ElseIf _Rtsdetail Is Nothing OrElse _Rtsdetail.__primarykey <> _rtsdetailno Then
			Else
				Exit Sub
			End If
		End If
		If cached Then
			_Rtsdetail = dx.LoadCached(Of Global.melredor.Stock.St_Return_To_Supplier_Detail)(_rtsdetailno)
		Else
			_Rtsdetail = dx.Load(Of Global.melredor.Stock.St_Return_To_Supplier_Detail)(_rtsdetailno)
		End If
	End Sub

	''' <summary>
	''' Sets the object and key together, bypassing PropertyModify and the existence check. Passing
	''' Nothing clears both.
	''' </summary>
	Public Sub setRtsdetail(ob As Global.melredor.Stock.St_Return_To_Supplier_Detail)
		Dim haschanged As Boolean
		If isloadedRtsdetail() Then
			If Not Rtsdetail Is ob Then haschanged = True Else haschanged = False
		Else : haschanged = True
		End If
		_Rtsdetail = ob
		If ob Is Nothing Then
			_rtsdetailno = Nothing
		Else
			' If the key is unchanged, the new object is stored but no change is raised.
			If _rtsdetailno.HasValue AndAlso _rtsdetailno = ob.__primarykey Then Exit Sub
			_rtsdetailno = Convert.ToInt32(ob.__primarykey)
			haschanged = True
		End If
		If haschanged Then PropertyHasChanged("rtsdetailno")
	End Sub
#End Region

#Region "Foreign Object Id proxies"
#End Region

#Region "Fields"
	Private _serial As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property serial() As String
		Get
			Return _serial
		End Get
		Set(value As String)
			Dim haschanged As Boolean = False
			' Serials over 100 characters are cut to the first 100 and always raise a change, even
			' when the cut value equals the stored one. For example, 120 characters become the
			' first 100.
			If Not value Is Nothing AndAlso value.Length > 100 Then
				value = value.Substring(0, 100)
				haschanged = True
			End If
			value = PropertyModify("serial", value)
			If value Is Nothing Then
				If _serial IsNot Nothing Then haschanged = True
			Else
				' String.Equals is ordinal and case-sensitive, so "ab" to "AB" counts as a change.
				If Not value.Equals(_serial) Then haschanged = True
			End If
			If haschanged Then
				_serial = value
				PropertyHasChanged("serial")
			End If
		End Set
	End Property
#End Region

#Region "fielddef, sanitizedict,fromdict,  todict, fromsqlreader"
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(5)
		dict("rtsserialno") = GetType(Integer)
		dict("rtsdetailno") = GetType(Nullable(Of Integer))
		' The name Rtsdetail is listed beside the columns, typed as the nullable key.
		dict("Rtsdetail") = GetType(Nullable(Of Integer))
		dict("serial") = GetType(String)
		Return dict
	End Function


	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' Writes the backing fields directly, with no truncation, zero rule, PropertyModify, existence
	''' check or change event. Absent keys leave fields unchanged.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim o As Object = Nothing
		If dict.TryGetValue("rtsserialno", o) Then
			If o Is DBNull.Value Then _rtsserialno = Nothing Else _rtsserialno = CType(o, Integer)
		End If
		If dict.TryGetValue("rtsdetailno", o) Then
			If o Is DBNull.Value Then _rtsdetailno = Nothing Else _rtsdetailno = CType(o, Nullable(Of Integer))
		End If
		If dict.TryGetValue("serial", o) Then
			If o Is DBNull.Value Then _serial = Nothing Else _serial = CType(o, String)
		End If
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(5)
		dict("rtsserialno") = _rtsserialno
		dict("rtsdetailno") = _rtsdetailno
		dict("serial") = _serial
		Return dict
	End Function


	''' <summary>
	''' Columns missing from colidx are skipped. Serial values read here are not cut to 100
	''' characters.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("rtsserialno", idx) Then
			If reader.IsDBNull(idx) Then _rtsserialno = Nothing Else _rtsserialno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("rtsdetailno", idx) Then
			If reader.IsDBNull(idx) Then _rtsdetailno = Nothing Else _rtsdetailno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("serial", idx) Then
			If reader.IsDBNull(idx) Then _serial = Nothing Else _serial = reader.GetString(idx)
		End If
	End Sub
#End Region

End Class
End Namespace
