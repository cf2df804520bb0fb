' Maps one DB_IMAGE row to an object with an integer key and two optional foreign keys: one to a
' Dbmaster customer record and one to a C_Document_Image record. Property setters pass each value
' through the base class's PropertyModify and call PropertyHasChanged only when the stored value
' really changes. Each foreign key has a parent object that is loaded lazily through the _ddx data
' context and dropped whenever the key changes. _FromSQLReader and _FromDictionary fill the
' backing fields directly, so loading skips change signalling and existence checks, and
' _ToDictionary returns the three key values.
Namespace DD.Customer

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Db_Image
	Inherits DDbase

	Private _dbimageno As Int32
	''' <summary>
	''' Nothing means no customer link; the custno setter turns 0 into Nothing, so 0 is never stored
	''' through it.
	''' </summary>
	Private _custno As Nullable(Of Int32)
	Private _docimgno As Nullable(Of Int32)

#Region "Auto-Generated Properties"

	<Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "DB_IMAGE"
		End Get
	End Property

	''' <summary>
	''' Exposes dbimageno as Object so the base class can handle keys of any type; the setter goes
	''' through the dbimageno setter, so change signalling still applies.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember()>
	Public Overrides Property __primarykey() As Object
		Get
			Return dbimageno
		End Get
		Set(ByVal value As Object)
			dbimageno = value
		End Set
	End Property

	<Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "dbimageno"
		End Get
	End Property

	Public ReadOnly Property dbimageno_NiceID As String
		Get
			Return dbimageno.ToString()
		End Get
	End Property

	<Runtime.Serialization.DataMember()> _
	Public Overridable Property dbimageno() As Int32
		Get
			Return _dbimageno
		End Get
		Set(ByVal value As Int32)
			Dim _doset As Boolean = False

			' PropertyModify may replace the incoming value, so the comparison below uses the
			' replaced value, not the caller's.
			value = PropertyModify("dbimageno", value)

			' Assigning the value already held leaves _doset False, so no change is signalled.
			If _dbimageno <> value Then
				_doset = True
			End If

			If _doset Then

				'go !
				_dbimageno = value

				PropertyHasChanged("dbimageno")

			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()> _
	Public Overridable Property custno() As Nullable(Of Int32)
		Get
			Return _custno
		End Get
		Set(ByVal value As Nullable(Of Int32))
			Dim _doset As Boolean = False

			'nullify on zero
			If value = 0 Then
				value = Nothing
			End If

			value = PropertyModify("custno", value)

			' Nothing over Nothing is no change, and Nothing over a stored value is a change;
			' otherwise Equals decides, so assigning 5 over a stored 5 signals nothing.
			If Not value.HasValue Then
				If _custno.HasValue Then
					_doset = True
				End If
			ElseIf Not value.Equals(_custno) Then
				_doset = True
			End If

			If _doset Then

				' The parent row is checked only when a context is attached, the new key is not
				' Nothing, the context is not loading and __checkForeignExists is set; for
				' example, custno = 42 with no DBMASTER 42 throws here, before any field changes.
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then
					Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Db_Image]", value))
				End If


				'unload reference
				_Cust = Nothing

				'go !
				_custno = value

				' The cached Cust was cleared just above, so the next access to Cust loads the
				' parent that matches the new key instead of returning the old one.
				PropertyHasChanged("custno")

			End If
		End Set
	End Property

#End Region

#Region "Links To Parents"

	Private _Cust As Global.melredor.Customer.Dbmaster = Nothing
	<Newtonsoft.Json.JsonIgnore()>
	<Runtime.Serialization.IgnoreDataMember()>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Cust() As Global.melredor.Customer.Dbmaster
		Get
			' A missing key returns Nothing without touching the context; with __AutoLoad, a
			' missing context makes loadCust return quietly, so this can still return Nothing when
			' a key is set.
			If Not _custno.HasValue Then
				Return Nothing
			End If
			If _Cust Is Nothing Then
				If __AutoLoad Then
					loadCust()
				Else
					Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
				End If
			End If
			Return _Cust
		End Get
	End Property

	Public ReadOnly Property custno_NiceID As String
		Get
			If Not custno.HasValue Then
				Return Nothing
			Else
				Return custno.ToString()
			End If
		End Get
	End Property

	Public Function isloadedCust() As Boolean
		If _Cust Is Nothing Then
			Return False
		End If
		Return True
	End Function

	Public Sub unloadCust()
		_Cust = Nothing
	End Sub

	''' <summary>
	''' reload forces a fresh fetch, and cached picks LoadCached over Load; without a context this
	''' returns quietly under __AutoLoad and throws otherwise.
	''' </summary>
	Public Sub loadCust(Optional ByVal reload As Boolean = False,
	 Optional ByVal cached As Boolean = False)

		Dim _ddx = Me._ddx

		'sanity checks
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadCust")
			End If
		End If

		If Not _custno.HasValue Then
			_Cust = Nothing
		Else
			' A fetch happens when no parent is held, when reload is requested, or when the held
			' parent's key differs from _custno, e.g. an object for customer 7 after the key
			' became 9.
			If _Cust Is Nothing OrElse reload OrElse (_Cust Is Nothing OrElse _Cust.__primarykey <> _custno) Then
				If cached Then
					_Cust = _ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_custno)
				Else
					_Cust = _ddx.Load(Of Global.melredor.Customer.Dbmaster)(_custno)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Sets the parent object and keeps custno in step with it; unlike the custno setter, this
	''' skips zero handling, PropertyModify and the existence check.
	''' </summary>
	Public Sub setCust(ByVal ob As Global.melredor.Customer.Dbmaster)

		Dim _doset As Boolean
		If isloadedCust() Then
			If Cust IsNot ob Then
				_doset = True
			Else
				_doset = False
			End If
		Else
			_doset = True
		End If


		'load to memory reference
		_Cust = ob

		' The key comparison decides last: a new object whose primary key equals the current
		' _custno signals nothing, while a different key is copied through Convert.ToInt32 and
		' signalled.
		If ob Is Nothing Then
			'unload FK value
			_custno = Nothing
		ElseIf _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
			_doset = False
		Else
			'transfer FK value
			_custno = Convert.ToInt32(ob.__primarykey)
			_doset = True
		End If

		If _doset Then
			'signal property has changed
			PropertyHasChanged("custno")
		End If
	End Sub

	<Runtime.Serialization.DataMember()> _
	Public Overridable Property docimgno() As Nullable(Of Int32)
		Get
			Return _docimgno
		End Get
		Set(ByVal value As Nullable(Of Int32))
			Dim _doset As Boolean = False

			'nullify on zero
			If value = 0 Then
				value = Nothing
			End If

			value = PropertyModify("docimgno", value)

			If Not value.HasValue Then
				If _docimgno.HasValue Then
					_doset = True
				End If
			ElseIf Not value.Equals(_docimgno) Then
				_doset = True
			End If

			If _doset Then

				' Same rule as for custno: the new key must exist in C_DOCUMENT_IMAGE unless the
				' context is loading or checks are off.
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then
					Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Db_Image]", value))
				End If


				'unload reference
				_Docimg = Nothing

				'go !
				_docimgno = value

				PropertyHasChanged("docimgno")

			End If
		End Set
	End Property

#End Region

#Region "Links To Parents"

	Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing
	<Newtonsoft.Json.JsonIgnore()>
	<Runtime.Serialization.IgnoreDataMember()>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
		Get
			' Follows the same lazy-load rules as Cust: a missing key gives Nothing, __AutoLoad
			' loads on demand, and otherwise the getter throws.
			If Not _docimgno.HasValue Then
				Return Nothing
			End If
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

	Public ReadOnly Property docimgno_NiceID As String
		Get
			If Not docimgno.HasValue Then
				Return Nothing
			Else
				Return docimgno.ToString()
			End If
		End Get
	End Property

	Public Function isloadedDocimg() As Boolean
		If _Docimg Is Nothing Then
			Return False
		End If
		Return True
	End Function

	Public Sub unloadDocimg()
		_Docimg = Nothing
	End Sub

	Public Sub loadDocimg(Optional ByVal reload As Boolean = False,
	 Optional ByVal cached As Boolean = False)

		Dim _ddx = Me._ddx

		'sanity checks
		If _ddx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadDocimg")
			End If
		End If

		If Not _docimgno.HasValue Then
			_Docimg = Nothing
		Else
			' Reloads when nothing is held, reload is requested, or the held image's key no longer
			' matches _docimgno.
			If _Docimg Is Nothing OrElse reload OrElse (_Docimg Is Nothing OrElse _Docimg.__primarykey <> _docimgno) Then
				If cached Then
					_Docimg = _ddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)
				Else
					_Docimg = _ddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Sets the image object and keeps docimgno in step with it; the change is signalled only when
	''' the resulting key differs or no matching object was held before.
	''' </summary>
	Public Sub setDocimg(ByVal ob As Global.melredor.Common.C_Document_Image)

		Dim _doset As Boolean
		If isloadedDocimg() Then
			If Docimg IsNot ob Then
				_doset = True
			Else
				_doset = False
			End If
		Else
			_doset = True
		End If


		'load to memory reference
		_Docimg = ob

		If ob Is Nothing Then
			'unload FK value
			_docimgno = Nothing
		ElseIf _docimgno IsNot Nothing AndAlso _docimgno = ob.__primarykey Then
			_doset = False
		Else
			'transfer FK value
			_docimgno = Convert.ToInt32(ob.__primarykey)
			_doset = True
		End If

		If _doset Then
			'signal property has changed
			PropertyHasChanged("docimgno")
		End If
	End Sub

#End Region

#Region "Public Overrides Functions Etc..."

	''' <summary>
	''' Lists the names SanitizeDictionary accepts for this row, with their expected types; a new
	''' column must be added here as well as in _FromDictionary and _ToDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim _field_dict = New Dictionary(Of String, Type)(3)
		_field_dict("dbimageno") = GetType(Int32)
		_field_dict("custno") = GetType(Nullable(Of Int32))
		_field_dict("Cust") = GetType(Nullable(Of Int32))
		_field_dict("docimgno") = GetType(Nullable(Of Int32))
		_field_dict("Docimg") = GetType(Nullable(Of Int32))
		Return _field_dict
	End Function

	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Writes backing fields directly, so no PropertyModify, zero handling, existence check or
	''' change signal happens, and cached parents are not cleared; keys absent from dict leave their
	''' fields as they were.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If

		Dim _tfld As Object = Nothing

		If dict.TryGetValue("dbimageno", _tfld) Then
			If _tfld Is DBNull.Value Then
				' DBNull on the non-nullable key becomes Nothing, which for Int32 is 0.
				_dbimageno = Nothing
			Else
				_dbimageno = CType(_tfld, Int32)
			End If
		End If
		If dict.TryGetValue("custno", _tfld) Then
			If _tfld Is DBNull.Value Then
				_custno = Nothing
			Else
				_custno = CType(_tfld, Nullable(Of Int32))
			End If
		End If
		If dict.TryGetValue("docimgno", _tfld) Then
			If _tfld Is DBNull.Value Then
				_docimgno = Nothing
			Else
				_docimgno = CType(_tfld, Nullable(Of Int32))
			End If
		End If
	End Sub

	''' <summary>
	''' Holds only the three key fields, not the parent objects; a missing foreign key is returned
	''' as Nothing, not DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict = New Dictionary(Of String, Object)(3)
		dict("dbimageno") = _dbimageno
		dict("custno") = _custno
		dict("docimgno") = _docimgno
		Return dict
	End Function


#End Region

#Region "SQLReader [Loading From Database]"

	''' <summary>
	''' colidx maps column names to reader ordinals, and columns missing from it are skipped; parent
	''' objects already held are not cleared here, but loadCust and loadDocimg refetch when the held
	''' object's key no longer matches the loaded one.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))

		Dim _tidx As Int32 = 0

		If colidx.TryGetValue("dbimageno", _tidx) Then
			If reader.IsDBNull(_tidx) Then
				_dbimageno = Nothing
			Else
				_dbimageno = reader.GetInt32(_tidx)
			End If
		End If
		If colidx.TryGetValue("custno", _tidx) Then
			If reader.IsDBNull(_tidx) Then
				_custno = Nothing
			Else
				_custno = reader.GetInt32(_tidx)
			End If
		End If
		If colidx.TryGetValue("docimgno", _tidx) Then
			If reader.IsDBNull(_tidx) Then
				_docimgno = Nothing
			Else
				_docimgno = reader.GetInt32(_tidx)
			End If
		End If
	End Sub

#End Region

End Class

End Namespace
