Imports melredor.Common
Imports melredor.Stock


Namespace DD.Stock
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Partial Public Class St_Return_To_Supplier_Image
	Inherits DDbase
#Region "constructors"
	''' <summary>
	''' Entity for one ST_RETURN_TO_SUPPLIER_IMAGE row. It links a return to supplier (rtsno) to a
	''' document image (docimgno), and both links are optional.
	''' </summary>
	Sub New()

	End Sub
#End Region


#Region "Base Table properties"
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "ST_RETURN_TO_SUPPLIER_IMAGE"
		End Get
	End Property

	''' <summary>
	''' The setter goes through rtsimageno, so PropertyModify and change tracking apply to key
	''' writes.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			Return rtsimageno
		End Get
		Set(value As Object)
			rtsimageno = value
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "rtsimageno"
		End Get
	End Property

	Public ReadOnly Property rtsimageno_NiceID() As String
		Get
			Return rtsimageno.ToString
		End Get
	End Property

#End Region

#Region "Fields"
	Private _rtsimageno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property rtsimageno() As Integer
		Get
			Return _rtsimageno
		End Get
		Set(value As Integer)
			Dim haschanged As Boolean = False
			value = PropertyModify("rtsimageno", value)
			If _rtsimageno <> value Then haschanged = True
			If haschanged Then
				_rtsimageno = value
				PropertyHasChanged("rtsimageno")
			End If
		End Set
	End Property
	Private _rtsno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property rtsno() As Nullable(Of Integer)
		Get
			Return _rtsno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero counts as no link, so 0 and Nothing both clear rtsno. This runs before
			' PropertyModify sees the value.
			If value Is Nothing OrElse (value = 0) Then value = Nothing
			Dim haschanged As Boolean = False
			value = PropertyModify("rtsno", value)
			If value Is Nothing Then
				If _rtsno.HasValue Then haschanged = True
			Else
				If Not value.Equals(_rtsno) Then haschanged = True
			End If
			If haschanged Then
				' The existence check runs only for a non-null key, with a data context, outside
				' loading and with __checkForeignExists on. It throws before any field changes, so
				' the old key and loaded return are kept.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Return_To_Supplier)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_RETURN_TO_SUPPLIER #{0} Does Not Exist In Database [St_Return_To_Supplier_Image]", value))

				' Drop the loaded return so that Rts fetches the one for the new key.
				_Rts = Nothing
				_rtsno = value
				PropertyHasChanged("rtsno")
			End If
		End Set
	End Property
#End Region

#Region "Foreign Objects"

	Private _Rts As Global.melredor.Stock.St_Return_To_Supplier = Nothing
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Rts As Global.melredor.Stock.St_Return_To_Supplier
		Get
			If Not _rtsno.HasValue Then Return Nothing
			If _Rts Is Nothing Then
				' With __AutoLoad off, reading Rts before loadRts throws instead of returning
				' Nothing. With it on and no context, loadRts returns silently and Rts is still
				' Nothing.
				If __AutoLoad Then
					loadRts()
				Else
					Throw New Exception("Attempted to access Rts before calling loadRts [ST_RETURN_TO_SUPPLIER]")
				End If
			End If
			Return _Rts
		End Get
	End Property

	Public ReadOnly Property rtsno_NiceID() As String
		Get
			If Not rtsno.HasValue Then Return Nothing
			Dim id As Nullable(Of Integer) = rtsno
			Return id.ToString
		End Get
	End Property

	Public Function isloadedRts() As Boolean
		If _Rts Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadRts()
		_Rts = Nothing
	End Sub
	''' <summary>
	''' reload forces a fetch, and cached reads through LoadCached. Otherwise a loaded return is kept
	''' only when its key equals rtsno.
	''' </summary>
	Public Sub loadRts(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim dx = _ddx
		If dx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadRts")
		End If
		' A cleared key also drops any loaded return.
		If Not _rtsno.HasValue Then _Rts = Nothing : Exit Sub
		' Both empty branches fall through to the fetch below.
		If _Rts IsNot Nothing Then
			If reload Then
			ElseIf _Rts Is Nothing OrElse _Rts.__primarykey <> _rtsno Then
			Else
				Exit Sub
			End If
		End If
		If cached Then
			_Rts = dx.LoadCached(Of Global.melredor.Stock.St_Return_To_Supplier)(_rtsno)
		Else
			_Rts = dx.Load(Of Global.melredor.Stock.St_Return_To_Supplier)(_rtsno)
		End If
	End Sub

	''' <summary>
	''' Sets the object and key together, bypassing PropertyModify and the existence check. Passing
	''' Nothing clears both.
	''' </summary>
	Public Sub setRts(ob As Global.melredor.Stock.St_Return_To_Supplier)
		Dim haschanged As Boolean
		If isloadedRts() Then
			If Not Rts Is ob Then haschanged = True Else haschanged = False
		Else : haschanged = True
		End If
		_Rts = ob
		If ob Is Nothing Then
			_rtsno = Nothing
		Else
			' If the key is unchanged, the new object is stored but no change is raised.
			If _rtsno.HasValue AndAlso _rtsno = ob.__primarykey Then Exit Sub
			' The return's key must convert to a 32-bit integer.
			_rtsno = Convert.ToInt32(ob.__primarykey)
			haschanged = True
		End If
		If haschanged Then PropertyHasChanged("rtsno")
	End Sub
#End Region

#Region "Foreign Object Id proxies"
	Private _docimgno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property docimgno() As Nullable(Of Integer)
		Get
			Return _docimgno
		End Get
		Set(value As Nullable(Of Integer))
			If value Is Nothing OrElse (value = 0) Then value = Nothing
			Dim haschanged As Boolean = False
			value = PropertyModify("docimgno", value)
			If value Is Nothing Then
				If _docimgno.HasValue Then haschanged = True
			Else
				If Not value.Equals(_docimgno) Then haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of C_Document_Image)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [St_Return_To_Supplier_Image]", value))

				' As with rtsno, a new key drops the loaded image.
				_Docimg = Nothing
				_docimgno = value
				PropertyHasChanged("docimgno")
			End If
		End Set
	End Property
#End Region

#Region "Foreign Objects (Autoloading)"

	Private _Docimg As C_Document_Image = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Docimg As C_Document_Image
		Get
			If Not _docimgno.HasValue Then Return Nothing
			If _Docimg Is Nothing Then
				If __AutoLoad Then
					loadDocimg()
				Else
					Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
				End If
			End If
			Return _Docimg
		End Get
	End Property

	Public ReadOnly Property docimgno_NiceID() As String
		Get
			If Not docimgno.HasValue Then Return Nothing
			Dim id As Nullable(Of Integer) = docimgno
			Return id.ToString
		End Get
	End Property

	Public Function isloadedDocimg() As Boolean
		If _Docimg Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadDocimg()
		_Docimg = Nothing
	End Sub

	Public Sub loadDocimg(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim dx = _ddx
		If dx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadDocimg")
		End If
		' A cleared key also drops any loaded image.
		If Not _docimgno.HasValue Then _Docimg = Nothing : Exit Sub
		' Reload or a key mismatch falls through to the fetch below.
		If _Docimg IsNot Nothing Then
			If reload Then
			ElseIf _Docimg Is Nothing OrElse _Docimg.__primarykey <> _docimgno Then
			Else
				Exit Sub
			End If
		End If
		If cached Then
			_Docimg = dx.LoadCached(Of C_Document_Image)(_docimgno)
		Else
			_Docimg = dx.Load(Of C_Document_Image)(_docimgno)
		End If
	End Sub

	Public Sub setDocimg(ob As C_Document_Image)
		Dim haschanged As Boolean
		If isloadedDocimg() Then
			If Not Docimg Is ob Then haschanged = True Else haschanged = False
		Else : haschanged = True
		End If
		_Docimg = ob
		If ob Is Nothing Then
			_docimgno = Nothing
		Else
			' If the key is unchanged, the new object is stored but no change is raised.
			If _docimgno.HasValue AndAlso _docimgno = ob.__primarykey Then Exit Sub
			_docimgno = Convert.ToInt32(ob.__primarykey)
			haschanged = True
		End If
		If haschanged Then PropertyHasChanged("docimgno")
	End Sub
#End Region

#Region "fielddef, sanitizedict,fromdict,  todict, fromsqlreader"
	''' <summary>
	''' The names Rts and Docimg are listed beside the columns, typed as the nullable key.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(3)
		dict("rtsimageno") = GetType(Integer)
		dict("rtsno") = GetType(Nullable(Of Integer))
		dict("Rts") = GetType(Nullable(Of Integer))
		dict("docimgno") = GetType(Nullable(Of Integer))
		dict("Docimg") = GetType(Nullable(Of Integer))
		Return dict
	End Function


	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' Writes the backing fields directly, with no zero-to-Nothing rule, PropertyModify, existence
	''' check or change event. Absent keys leave fields as they were, and loaded objects are not
	''' cleared.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim o As Object = Nothing
		If dict.TryGetValue("rtsimageno", o) Then
			' DBNull on the Integer key stores 0.
			If o Is DBNull.Value Then _rtsimageno = Nothing Else _rtsimageno = CType(o, Integer)
		End If
		If dict.TryGetValue("rtsno", o) Then
			If o Is DBNull.Value Then _rtsno = Nothing Else _rtsno = CType(o, Nullable(Of Integer))
		End If
		If dict.TryGetValue("docimgno", o) Then
			If o Is DBNull.Value Then _docimgno = Nothing Else _docimgno = CType(o, Nullable(Of Integer))
		End If
	End Sub

	''' <summary>
	''' Null ids go out as Nothing, not DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(3)
		dict("rtsimageno") = _rtsimageno
		dict("rtsno") = _rtsno
		dict("docimgno") = _docimgno
		Return dict
	End Function


	''' <summary>
	''' Columns missing from colidx are skipped. Id columns must read as Int32.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("rtsimageno", idx) Then
			If reader.IsDBNull(idx) Then _rtsimageno = Nothing Else _rtsimageno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("rtsno", idx) Then
			If reader.IsDBNull(idx) Then _rtsno = Nothing Else _rtsno = reader.GetInt32(idx)
		End If
		If colidx.TryGetValue("docimgno", idx) Then
			If reader.IsDBNull(idx) Then _docimgno = Nothing Else _docimgno = reader.GetInt32(idx)
		End If
	End Sub
#End Region

End Class
End Namespace
