' Maps one row of the DBCONTACTDETAIL table to an object whose properties track changes: each
' setter passes the incoming value through PropertyModify, compares the result with the stored
' field, and only then stores it and calls PropertyHasChanged. Five nullable integer keys (custno,
' jobfunctionno, titleno, typeno, jobdescriptionno) are each paired with a related object that
' loads on demand and is cached in a private field. Each pair has load, unload, isloaded and set
' methods that keep the key and the object consistent through _ddx. Rows come in through
' _FromSQLReader or _FromDictionary, which write the fields directly without any notification, and
' go out through _ToDictionary, whose keys match those _FromDictionary reads. A related-object
' getter works only when __AutoLoad is on or the matching load method has already been called.
Imports System.Data.Common
Imports System.Runtime.Serialization


Namespace DD.Customer

	''' <summary>
	''' Marked Serializable and DataContract so that the DataMember column properties are
	''' serialized, while the key metadata and the related-object properties carry IgnoreDataMember.
	''' The related objects also carry JsonIgnore, so a loaded DBMASTER or lookup row is never
	''' written out with this one.
	''' </summary>
	<Serializable()> _
	<DataContract>
	Public Class Dbcontactdetail
		Inherits DDbase


		''' <summary>
		''' Fixed table name handed to the base through the overridden __table, and kept out of
		''' serialization.
		''' </summary>
		<IgnoreDataMember>
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "DBCONTACTDETAIL"
			End Get
		End Property

		''' <summary>
		''' Reads and writes contactno as Object. Setting it goes through the contactno setter, so
		''' PropertyModify and change notification apply, and the Object is converted to Integer at
		''' run time, which throws for a value that cannot convert.
		''' </summary>
		<IgnoreDataMember>
		Public Overrides Property __primarykey() As Object
			Get
				Return contactno
			End Get
			Set(ByVal value As Object)
				contactno = value
			End Set
		End Property

		''' <summary>
		''' Column name of the key; the loaders and _ToDictionary use the same spelling, contactno.
		''' </summary>
		<IgnoreDataMember>
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "contactno"
			End Get
		End Property

		''' <summary>
		''' Key rendered as text; because contactno is a plain Integer, it shows "0" until a value
		''' is set.
		''' </summary>
		Public ReadOnly Property contactno_NiceID() As String
			Get
				Return contactno.ToString()
			End Get
		End Property

		Private _contactno As Integer
		<DataMember()> _
		Public Overridable Property contactno() As Integer
			Get
				Return _contactno
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False

				' The comparison below uses whatever PropertyModify returns, not the raw argument,
				' so a value that PropertyModify turns back into the current one raises no
				' notification.
				value = CInt(PropertyModify("contactno", value))

				If _contactno <> value Then _changed = True

				' Notification happens only on a real change: assigning 5 when _contactno is
				' already 5 leaves the field alone and calls nothing.
				If _changed Then
					_contactno = value
					PropertyHasChanged("contactno")
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean column with the same modify-compare-notify setter as contactno; both loaders
		''' turn a DBNull into False.
		''' </summary>
		Private _accounts As Boolean
		<DataMember()> _
		Public Overridable Property accounts() As Boolean
			Get
				Return _accounts
			End Get
			Set(ByVal value As Boolean)
				Dim _changed As Boolean = False

				value = CBool(PropertyModify("accounts", value))

				If _accounts <> value Then _changed = True

				If _changed Then
					_accounts = value
					PropertyHasChanged("accounts")
				End If
			End Set
		End Property

		''' <summary>
		''' Same Boolean setter shape as accounts.
		''' </summary>
		Private _allowcalls As Boolean
		<DataMember()> _
		Public Overridable Property allowcalls() As Boolean
			Get
				Return _allowcalls
			End Get
			Set(ByVal value As Boolean)
				Dim _changed As Boolean = False

				value = CBool(PropertyModify("allowcalls", value))

				If _allowcalls <> value Then _changed = True

				If _changed Then
					_allowcalls = value
					PropertyHasChanged("allowcalls")
				End If
			End Set
		End Property

		''' <summary>
		''' Same Boolean setter shape as accounts.
		''' </summary>
		Private _allowemail As Boolean
		<DataMember()> _
		Public Overridable Property allowemail() As Boolean
			Get
				Return _allowemail
			End Get
			Set(ByVal value As Boolean)
				Dim _changed As Boolean = False

				value = CBool(PropertyModify("allowemail", value))

				If _allowemail <> value Then _changed = True

				If _changed Then
					_allowemail = value
					PropertyHasChanged("allowemail")
				End If
			End Set
		End Property

		''' <summary>
		''' Holds at most 255 characters when set through the property; the loaders store whatever
		''' text they are given without cutting it.
		''' </summary>
		Private _cellno As String
		<DataMember()> _
		Public Overridable Property cellno() As String
			Get
				Return _cellno
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False

				' Truncation happens before PropertyModify and forces _changed. A 300-character
				' value is cut to its first 255 characters and is always stored and notified, even
				' if those 255 equal the current value.
				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)

					_changed = True
				End If
				value = CStr(PropertyModify("cellno", value))

				' Null-aware comparison: Nothing replacing Nothing is no change, and Nothing
				' replacing text is a change. Otherwise String.Equals compares ordinally and
				' case-sensitively, so "Abc" replacing "abc" notifies.
				If value Is Nothing Then
					If _cellno IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_cellno) Then
					_changed = True
				End If

				If _changed Then
					_cellno = value
					PropertyHasChanged("cellno")
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to a DBMASTER row, where Nothing means no customer; the loaded row itself is
		''' cached separately in _Cust.
		''' </summary>
		Private _custno As Global.System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property custno() As Global.System.Nullable(Of Integer)
			Get
				Return _custno
			End Get
			Set(ByVal value As Global.System.Nullable(Of Integer))
				' A key of 0 is turned into Nothing before PropertyModify, so custno = 0 clears
				' the link exactly as custno = Nothing does, and 0 never reaches the existence
				' check.
				If value.HasValue AndAlso value.GetValueOrDefault() = 0 Then
					value = Nothing
				End If
				Dim _changed As Boolean = False

				value = CType(PropertyModify("custno", value), Global.System.Nullable(Of Integer))

				' Equals compares the numbers inside the nullable: 12 replacing 12 raises nothing,
				' while 12 replacing 7 or Nothing is a change.
				If value Is Nothing Then
					If _custno IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_custno) Then
					_changed = True
				End If

				If _changed Then

					' The existence check runs only when _ddx is set, the new key is not Nothing,
					' _ddx._loading is False and __checkForeignExists is True. Because the throw
					' comes before both assignments, a missing DBMASTER row leaves _custno and
					' _Cust as they were.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Customer.Dbmaster)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbcontactdetail]", value))
					End If

					'- clear this so we know it needs to be updated..
					_Cust = Nothing


					_custno = value
					PropertyHasChanged("custno")
				End If
			End Set
		End Property

		''' <summary>
		''' Cache for the DBMASTER row of _custno. Nothing here means "not loaded", not "no
		''' customer", which is why the getter and the loader test the key on their own.
		''' </summary>
		Private _Cust As melredor.Customer.Dbmaster = Nothing
		<System.ComponentModel.Browsable(True)>
		<Newtonsoft.Json.JsonIgnore()>
		<IgnoreDataMember()>
		Public Overridable ReadOnly Property Cust() As melredor.Customer.Dbmaster
			Get
				' A missing key returns Nothing before _ddx is touched, so Cust never throws while
				' custno is Nothing.
				If Not _custno.HasValue Then Return Nothing
				If _Cust Is Nothing Then
					' Even with __AutoLoad on, loadCust can leave _Cust as Nothing, for instance
					' by returning quietly when _ddx is Nothing, and the getter then returns
					' Nothing. With __AutoLoad off, reading an unloaded customer is an error.
					If __AutoLoad Then
						Call loadCust()
					Else
						Throw New System.Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
					End If
				End If
				Return _Cust
			End Get
		End Property

		''' <summary>
		''' Gives the same text as the key's ToString when a key is set, but Nothing rather than an
		''' empty string when it is not.
		''' </summary>
		Public ReadOnly Property custno_NiceID() As String
			Get
				If Not (custno.HasValue) Then
					Return Nothing
				End If
				Dim _tmp = custno.Value
				Return _tmp.ToString()
			End Get
		End Property
		''' <summary>
		''' True whenever any object is cached; it does not check that object's key. The custno
		''' setter clears the cache on every key change, and setCust writes key and object together.
		''' </summary>
		Public Function isloadedCust() As Boolean
			If _Cust Is Nothing Then
				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' Drops the cached row but keeps _custno, so the next Cust read reloads it under
		''' __AutoLoad or throws otherwise.
		''' </summary>
		Public Sub unloadCust()
			_Cust = Nothing
		End Sub

		''' <summary>
		''' reload forces a fresh fetch even when the cached row's key already matches; cached
		''' chooses _ddx.LoadCached instead of _ddx.Load.
		''' </summary>
		Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim _ddx_instance = _ddx
			' _ddx is read once into a local. If it is missing, the method returns quietly under
			' __AutoLoad, keeping whatever is cached, and throws otherwise.
			If _ddx_instance Is Nothing Then
				'-- do NOT reset the values here...
				If __AutoLoad Then Return
				Throw New System.Exception("_ddx DataContext not set - loadCust")
			End If

			' No key means no related row, so the cache is cleared instead of loaded.
			If Not _custno.HasValue Then
				_Cust = Nothing
				Return
			End If

			' Skips the fetch when a row is cached and its __primarykey equals _custno, unless
			' reload is True. With a cached key of 12 and _custno 12 it returns at once; with
			' _custno 15 it goes on and loads row 15.
			If _Cust IsNot Nothing Then
				If Not reload AndAlso (_Cust Is Nothing OrElse _Cust.__primarykey = _custno) Then Return
			End If

			' Whatever Load or LoadCached returns becomes _Cust, even Nothing, in which case each
			' later Cust read under __AutoLoad tries the load again.
			If cached Then
				_Cust = _ddx_instance.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
			Else
				_Cust = _ddx_instance.Load(Of melredor.Customer.Dbmaster)(_custno)
			End If
		End Sub

		''' <summary>
		''' Sets the related row and the key together by writing _custno directly, so
		''' PropertyModify, the zero-to-Nothing rule and the existence check are all skipped.
		''' </summary>
		Public Sub setCust(ob As melredor.Customer.Dbmaster)
			' AndAlso keeps the Cust getter from running when nothing is loaded, so this line
			' never autoloads or throws. The starting value is False only when ob is the very
			' object already cached.
			Dim _changed As Boolean = Not (isloadedCust() AndAlso Cust Is ob)

			_Cust = ob

			' Passing Nothing clears the key, and notification then depends only on the starting
			' value; with nothing loaded it is True, so clearing notifies even when _custno was
			' already Nothing.
			If ob Is Nothing Then
				_custno = Nothing
			Else
				' A matching key suppresses notification: ob with key 12 while _custno is 12 swaps
				' the cached object silently. A key of 15 replacing 12 is converted with
				' Convert.ToInt32 and notifies.
				If _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
					_changed = False
				Else
					_custno = Convert.ToInt32(ob.__primarykey)
					_changed = True
				End If
			End If

			If _changed Then PropertyHasChanged("custno")
		End Sub

		Private _designation As Integer
		<DataMember()> _
		Public Overridable Property designation() As Integer
			Get
				Return _designation
			End Get
			Set(ByVal value As Integer)
				Dim _changed As Boolean = False

				value = CInt(PropertyModify("designation", value))

				If _designation <> value Then _changed = True

				If _changed Then
					_designation = value
					PropertyHasChanged("designation")
				End If
			End Set
		End Property

		Private _emailaddress As String
		<DataMember()> _
		Public Overridable Property emailaddress() As String
			Get
				Return _emailaddress
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False

				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)

					_changed = True
				End If
				value = CStr(PropertyModify("emailaddress", value))

				If value Is Nothing Then
					If _emailaddress IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_emailaddress) Then
					_changed = True
				End If

				If _changed Then
					_emailaddress = value
					PropertyHasChanged("emailaddress")
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to C_JOBFUNCTION, following the same zero-to-Nothing, existence-check and
		''' cache-clearing rules as custno. The loaders and _ToDictionary store it under the key
		''' jobfunction, not jobfunctionno.
		''' </summary>
		Private _jobfunctionno As Global.System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property jobfunctionno() As Global.System.Nullable(Of Integer)
			Get
				Return _jobfunctionno
			End Get
			Set(ByVal value As Global.System.Nullable(Of Integer))
				If value.HasValue AndAlso value.GetValueOrDefault() = 0 Then
					value = Nothing
				End If
				Dim _changed As Boolean = False

				value = CType(PropertyModify("jobfunctionno", value), Global.System.Nullable(Of Integer))

				If value Is Nothing Then
					If _jobfunctionno IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_jobfunctionno) Then
					_changed = True
				End If

				If _changed Then

					' Checked against C_JOBFUNCTION under the same four conditions as custno; a
					' failure throws before the key or _Jobfunction changes.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Common.C_Jobfunction)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("C_JOBFUNCTION #{0} Does Not Exist In Database [Dbcontactdetail]", value))
					End If

					'- clear this so we know it needs to be updated..
					_Jobfunction = Nothing


					_jobfunctionno = value
					PropertyHasChanged("jobfunctionno")
				End If
			End Set
		End Property

		''' <summary>
		''' Cache for the C_JOBFUNCTION row; the getter, isloaded, unload, load and set members
		''' below behave exactly like their Cust counterparts.
		''' </summary>
		Private _Jobfunction As melredor.Common.C_Jobfunction = Nothing
		<Newtonsoft.Json.JsonIgnore()>
		<IgnoreDataMember()>
		<System.ComponentModel.Browsable(True)>
		Public Overridable ReadOnly Property Jobfunction() As melredor.Common.C_Jobfunction
			Get
				If Not _jobfunctionno.HasValue Then Return Nothing
				If _Jobfunction Is Nothing Then
					If __AutoLoad Then
						Call loadJobfunction()
					Else
						Throw New System.Exception("Attempted to access Jobfunction before calling loadJobfunction [C_JOBFUNCTION]")
					End If
				End If
				Return _Jobfunction
			End Get
		End Property

		Public ReadOnly Property jobfunctionno_NiceID() As String
			Get
				If Not (jobfunctionno.HasValue) Then
					Return Nothing
				End If
				Dim _tmp = jobfunctionno.Value
				Return _tmp.ToString()
			End Get
		End Property
		Public Function isloadedJobfunction() As Boolean
			If _Jobfunction Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadJobfunction()
			_Jobfunction = Nothing
		End Sub

		''' <summary>
		''' Same early-return and reload logic as loadCust, keyed on _jobfunctionno.
		''' </summary>
		Public Sub loadJobfunction(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim _ddx_instance = _ddx
			If _ddx_instance Is Nothing Then
				'-- do NOT reset the values here...
				If __AutoLoad Then Return
				Throw New System.Exception("_ddx DataContext not set - loadJobfunction")
			End If

			If Not _jobfunctionno.HasValue Then
				_Jobfunction = Nothing
				Return
			End If

			If _Jobfunction IsNot Nothing Then
				If Not reload AndAlso (_Jobfunction Is Nothing OrElse _Jobfunction.__primarykey = _jobfunctionno) Then Return
			End If

			If cached Then
				_Jobfunction = _ddx_instance.LoadCached(Of melredor.Common.C_Jobfunction)(_jobfunctionno)
			Else
				_Jobfunction = _ddx_instance.Load(Of melredor.Common.C_Jobfunction)(_jobfunctionno)
			End If
		End Sub

		''' <summary>
		''' Writes _jobfunctionno directly, with the same notification rules as setCust.
		''' </summary>
		Public Sub setJobfunction(ob As melredor.Common.C_Jobfunction)
			Dim _changed As Boolean = Not (isloadedJobfunction() AndAlso Jobfunction Is ob)

			_Jobfunction = ob

			If ob Is Nothing Then
				_jobfunctionno = Nothing
			Else
				If _jobfunctionno IsNot Nothing AndAlso _jobfunctionno = ob.__primarykey Then
					_changed = False
				Else
					_jobfunctionno = Convert.ToInt32(ob.__primarykey)
					_changed = True
				End If
			End If

			If _changed Then PropertyHasChanged("jobfunctionno")
		End Sub

		Private _name As String
		<DataMember()> _
		Public Overridable Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False

				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)

					_changed = True
				End If
				value = CStr(PropertyModify("name", value))

				If value Is Nothing Then
					If _name IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_name) Then
					_changed = True
				End If

				If _changed Then
					_name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property

		Private _nota As String
		<DataMember()> _
		Public Overridable Property nota() As String
			Get
				Return _nota
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False

				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)

					_changed = True
				End If
				value = CStr(PropertyModify("nota", value))

				If value Is Nothing Then
					If _nota IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_nota) Then
					_changed = True
				End If

				If _changed Then
					_nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property

		''' <summary>
		''' Byte arrays are stored and returned by reference, so a caller that changes the returned
		''' array changes this object's photo without any notification.
		''' </summary>
		Private _photo() As Byte
		<DataMember()> _
		Public Overridable Property photo() As Byte()
			Get
				Return _photo
			End Get
			Set(ByVal value As Byte())
				Dim _changed As Boolean = False

				value = DirectCast(PropertyModify("photo", value), Byte())

				' Arrays are not compared, so every assignment, even of the same array or of
				' Nothing over Nothing, stores the value and calls PropertyHasChanged.
				_changed = True

				If _changed Then
					_photo = value
					PropertyHasChanged("photo")
				End If
			End Set
		End Property

		''' <summary>
		''' Same always-notify setter as photo.
		''' </summary>
		Private _signature() As Byte
		<DataMember()> _
		Public Overridable Property signature() As Byte()
			Get
				Return _signature
			End Get
			Set(ByVal value As Byte())
				Dim _changed As Boolean = False

				value = DirectCast(PropertyModify("signature", value), Byte())

				_changed = True

				If _changed Then
					_signature = value
					PropertyHasChanged("signature")
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to C_TITLE with the custno rules; the loaders and _ToDictionary use the key
		''' title, not titleno.
		''' </summary>
		Private _titleno As Global.System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property titleno() As Global.System.Nullable(Of Integer)
			Get
				Return _titleno
			End Get
			Set(ByVal value As Global.System.Nullable(Of Integer))
				If value.HasValue AndAlso value.GetValueOrDefault() = 0 Then
					value = Nothing
				End If
				Dim _changed As Boolean = False

				value = CType(PropertyModify("titleno", value), Global.System.Nullable(Of Integer))

				If value Is Nothing Then
					If _titleno IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_titleno) Then
					_changed = True
				End If

				If _changed Then

					' A failed C_TITLE check throws before _titleno or _Title changes.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Common.C_Title)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("C_TITLE #{0} Does Not Exist In Database [Dbcontactdetail]", value))
					End If

					'- clear this so we know it needs to be updated..
					_Title = Nothing


					_titleno = value
					PropertyHasChanged("titleno")
				End If
			End Set
		End Property

		Private _Title As melredor.Common.C_Title = Nothing
		<System.ComponentModel.Browsable(True)>
		<IgnoreDataMember()>
		<Newtonsoft.Json.JsonIgnore()>
		Public Overridable ReadOnly Property Title() As melredor.Common.C_Title
			Get
				If Not _titleno.HasValue Then Return Nothing
				If _Title Is Nothing Then
					If __AutoLoad Then
						Call loadTitle()
					Else
						Throw New System.Exception("Attempted to access Title before calling loadTitle [C_TITLE]")
					End If
				End If
				Return _Title
			End Get
		End Property

		Public ReadOnly Property titleno_NiceID() As String
			Get
				If Not (titleno.HasValue) Then
					Return Nothing
				End If
				Dim _tmp = titleno.Value
				Return _tmp.ToString()
			End Get
		End Property
		Public Function isloadedTitle() As Boolean
			If _Title Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadTitle()
			_Title = Nothing
		End Sub

		''' <summary>
		''' Same early-return and reload logic as loadCust, keyed on _titleno.
		''' </summary>
		Public Sub loadTitle(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim _ddx_instance = _ddx
			If _ddx_instance Is Nothing Then
				'-- do NOT reset the values here...
				If __AutoLoad Then Return
				Throw New System.Exception("_ddx DataContext not set - loadTitle")
			End If

			If Not _titleno.HasValue Then
				_Title = Nothing
				Return
			End If

			If _Title IsNot Nothing Then
				If Not reload AndAlso (_Title Is Nothing OrElse _Title.__primarykey = _titleno) Then Return
			End If

			If cached Then
				_Title = _ddx_instance.LoadCached(Of melredor.Common.C_Title)(_titleno)
			Else
				_Title = _ddx_instance.Load(Of melredor.Common.C_Title)(_titleno)
			End If
		End Sub

		Public Sub setTitle(ob As melredor.Common.C_Title)
			Dim _changed As Boolean = Not (isloadedTitle() AndAlso Title Is ob)

			_Title = ob

			If ob Is Nothing Then
				_titleno = Nothing
			Else
				If _titleno IsNot Nothing AndAlso _titleno = ob.__primarykey Then
					_changed = False
				Else
					_titleno = Convert.ToInt32(ob.__primarykey)
					_changed = True
				End If
			End If

			If _changed Then PropertyHasChanged("titleno")
		End Sub

		''' <summary>
		''' Foreign key checked against DBCONTACTJOBDESC, the same table jobdescriptionno refers to.
		''' The two keys and their cached rows are independent, so setting one never touches the
		''' other.
		''' </summary>
		Private _typeno As Global.System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property typeno() As Global.System.Nullable(Of Integer)
			Get
				Return _typeno
			End Get
			Set(ByVal value As Global.System.Nullable(Of Integer))
				If value.HasValue AndAlso value.GetValueOrDefault() = 0 Then
					value = Nothing
				End If
				Dim _changed As Boolean = False

				value = CType(PropertyModify("typeno", value), Global.System.Nullable(Of Integer))

				If value Is Nothing Then
					If _typeno IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_typeno) Then
					_changed = True
				End If

				If _changed Then

					' Existence check against DBCONTACTJOBDESC under the same conditions as
					' custno.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Customer.Dbcontactjobdesc)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("DBCONTACTJOBDESC #{0} Does Not Exist In Database [Dbcontactdetail]", value))
					End If

					'- clear this so we know it needs to be updated..
					_Type = Nothing


					_typeno = value
					PropertyHasChanged("typeno")
				End If
			End Set
		End Property

		Private _Type As melredor.Customer.Dbcontactjobdesc = Nothing
		<IgnoreDataMember()>
		<System.ComponentModel.Browsable(True)>
		<Newtonsoft.Json.JsonIgnore()>
		Public Overridable ReadOnly Property Type() As melredor.Customer.Dbcontactjobdesc
			Get
				If Not _typeno.HasValue Then Return Nothing
				If _Type Is Nothing Then
					If __AutoLoad Then
						Call loadType()
					Else
						Throw New System.Exception("Attempted to access Type before calling loadType [DBCONTACTJOBDESC]")
					End If
				End If
				Return _Type
			End Get
		End Property

		Public ReadOnly Property typeno_NiceID() As String
			Get
				If Not (typeno.HasValue) Then
					Return Nothing
				End If
				Dim _tmp = typeno.Value
				Return _tmp.ToString()
			End Get
		End Property
		Public Function isloadedType() As Boolean
			If _Type Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadType()
			_Type = Nothing
		End Sub

		''' <summary>
		''' Same early-return and reload logic as loadCust, keyed on _typeno.
		''' </summary>
		Public Sub loadType(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim _ddx_instance = _ddx
			If _ddx_instance Is Nothing Then
				'-- do NOT reset the values here...
				If __AutoLoad Then Return
				Throw New System.Exception("_ddx DataContext not set - loadType")
			End If

			If Not _typeno.HasValue Then
				_Type = Nothing
				Return
			End If

			If _Type IsNot Nothing Then
				If Not reload AndAlso (_Type Is Nothing OrElse _Type.__primarykey = _typeno) Then Return
			End If

			If cached Then
				_Type = _ddx_instance.LoadCached(Of melredor.Customer.Dbcontactjobdesc)(_typeno)
			Else
				_Type = _ddx_instance.Load(Of melredor.Customer.Dbcontactjobdesc)(_typeno)
			End If
		End Sub

		Public Sub setType(ob As melredor.Customer.Dbcontactjobdesc)
			Dim _changed As Boolean = Not (isloadedType() AndAlso Type Is ob)

			_Type = ob

			If ob Is Nothing Then
				_typeno = Nothing
			Else
				If _typeno IsNot Nothing AndAlso _typeno = ob.__primarykey Then
					_changed = False
				Else
					_typeno = Convert.ToInt32(ob.__primarykey)
					_changed = True
				End If
			End If

			If _changed Then PropertyHasChanged("typeno")
		End Sub

		''' <summary>
		''' Second key into DBCONTACTJOBDESC, with its own cache in _Jobdescription and the usual
		''' zero-to-Nothing and existence-check rules.
		''' </summary>
		Private _jobdescriptionno As Global.System.Nullable(Of Integer)
		<DataMember()> _
		Public Overridable Property jobdescriptionno() As Global.System.Nullable(Of Integer)
			Get
				Return _jobdescriptionno
			End Get
			Set(ByVal value As Global.System.Nullable(Of Integer))
				If value.HasValue AndAlso value.GetValueOrDefault() = 0 Then
					value = Nothing
				End If
				Dim _changed As Boolean = False

				value = CType(PropertyModify("jobdescriptionno", value), Global.System.Nullable(Of Integer))

				If value Is Nothing Then
					If _jobdescriptionno IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_jobdescriptionno) Then
					_changed = True
				End If

				If _changed Then

					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Customer.Dbcontactjobdesc)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("DBCONTACTJOBDESC #{0} Does Not Exist In Database [Dbcontactdetail]", value))
					End If

					'- clear this so we know it needs to be updated..
					_Jobdescription = Nothing


					_jobdescriptionno = value
					PropertyHasChanged("jobdescriptionno")
				End If
			End Set
		End Property

		Private _Jobdescription As melredor.Customer.Dbcontactjobdesc = Nothing
		<System.ComponentModel.Browsable(True)>
		<IgnoreDataMember()>
		<Newtonsoft.Json.JsonIgnore()>
		Public Overridable ReadOnly Property Jobdescription() As melredor.Customer.Dbcontactjobdesc
			Get
				If Not _jobdescriptionno.HasValue Then Return Nothing
				If _Jobdescription Is Nothing Then
					If __AutoLoad Then
						Call loadJobdescription()
					Else
						Throw New System.Exception("Attempted to access Jobdescription before calling loadJobdescription [DBCONTACTJOBDESC]")
					End If
				End If
				Return _Jobdescription
			End Get
		End Property

		Public ReadOnly Property jobdescriptionno_NiceID() As String
			Get
				If Not (jobdescriptionno.HasValue) Then
					Return Nothing
				End If
				Dim _tmp = jobdescriptionno.Value
				Return _tmp.ToString()
			End Get
		End Property
		Public Function isloadedJobdescription() As Boolean
			If _Jobdescription Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadJobdescription()
			_Jobdescription = Nothing
		End Sub

		''' <summary>
		''' Same early-return and reload logic as loadCust, keyed on _jobdescriptionno.
		''' </summary>
		Public Sub loadJobdescription(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim _ddx_instance = _ddx
			If _ddx_instance Is Nothing Then
				'-- do NOT reset the values here...
				If __AutoLoad Then Return
				Throw New System.Exception("_ddx DataContext not set - loadJobdescription")
			End If

			If Not _jobdescriptionno.HasValue Then
				_Jobdescription = Nothing
				Return
			End If

			If _Jobdescription IsNot Nothing Then
				If Not reload AndAlso (_Jobdescription Is Nothing OrElse _Jobdescription.__primarykey = _jobdescriptionno) Then Return
			End If

			If cached Then
				_Jobdescription = _ddx_instance.LoadCached(Of melredor.Customer.Dbcontactjobdesc)(_jobdescriptionno)
			Else
				_Jobdescription = _ddx_instance.Load(Of melredor.Customer.Dbcontactjobdesc)(_jobdescriptionno)
			End If
		End Sub

		Public Sub setJobdescription(ob As melredor.Customer.Dbcontactjobdesc)
			Dim _changed As Boolean = Not (isloadedJobdescription() AndAlso Jobdescription Is ob)

			_Jobdescription = ob

			If ob Is Nothing Then
				_jobdescriptionno = Nothing
			Else
				If _jobdescriptionno IsNot Nothing AndAlso _jobdescriptionno = ob.__primarykey Then
					_changed = False
				Else
					_jobdescriptionno = Convert.ToInt32(ob.__primarykey)
					_changed = True
				End If
			End If

			If _changed Then PropertyHasChanged("jobdescriptionno")
		End Sub

		''' <summary>
		''' Capped at 100 characters instead of 255: a 150-character value keeps its first 100
		''' characters and always notifies.
		''' </summary>
		Private _skype_id As String
		<DataMember()> _
		Public Overridable Property skype_id() As String
			Get
				Return _skype_id
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False

				If value IsNot Nothing AndAlso value.Length > 100 Then
					value = value.Substring(0, 100)

					_changed = True
				End If
				value = CStr(PropertyModify("skype_id", value))

				If value Is Nothing Then
					If _skype_id IsNot Nothing Then _changed = True
				ElseIf Not value.Equals(_skype_id) Then
					_changed = True
				End If

				If _changed Then
					_skype_id = value
					PropertyHasChanged("skype_id")
				End If
			End Set
		End Property

		''' <summary>
		''' Same Boolean setter shape as accounts.
		''' </summary>
		Private _receive_quote As Boolean
		<DataMember()> _
		Public Overridable Property receive_quote() As Boolean
			Get
				Return _receive_quote
			End Get
			Set(ByVal value As Boolean)
				Dim _changed As Boolean = False

				value = CBool(PropertyModify("receive_quote", value))

				If _receive_quote <> value Then _changed = True

				If _changed Then
					_receive_quote = value
					PropertyHasChanged("receive_quote")
				End If
			End Set
		End Property

		''' <summary>
		''' Builds a new name-to-type map on every call. Besides the column names it has the
		''' related-object names Cust, Jobfunction, Title, Type and Jobdescription, each typed as
		''' its nullable integer key. The default comparer is case-sensitive, so jobfunction and
		''' Jobfunction, or title and Title, are separate entries.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, System.Type)
			Dim _tmp As New Dictionary(Of String, System.Type)(18)

			_tmp("contactno") = GetType(Integer)
			_tmp("accounts") = GetType(Boolean)
			_tmp("allowcalls") = GetType(Boolean)
			_tmp("allowemail") = GetType(Boolean)
			_tmp("cellno") = GetType(String)
			_tmp("custno") = GetType(Global.System.Nullable(Of Integer))
			_tmp("Cust") = GetType(Global.System.Nullable(Of Integer))
			_tmp("designation") = GetType(Integer)
			_tmp("emailaddress") = GetType(String)
			_tmp("jobfunction") = GetType(Global.System.Nullable(Of Integer))
			_tmp("Jobfunction") = GetType(Global.System.Nullable(Of Integer))
			_tmp("name") = GetType(String)
			_tmp("nota") = GetType(String)
			_tmp("photo") = GetType(Byte())
			_tmp("signature") = GetType(Byte())
			_tmp("title") = GetType(Global.System.Nullable(Of Integer))
			_tmp("Title") = GetType(Global.System.Nullable(Of Integer))
			_tmp("typeno") = GetType(Global.System.Nullable(Of Integer))
			_tmp("Type") = GetType(Global.System.Nullable(Of Integer))
			_tmp("jobdescriptionno") = GetType(Global.System.Nullable(Of Integer))
			_tmp("Jobdescription") = GetType(Global.System.Nullable(Of Integer))
			_tmp("skype_id") = GetType(String)
			_tmp("receive_quote") = GetType(Boolean)

			Return _tmp
		End Function

		''' <summary>
		''' Passes this type's name-to-type map together with dict to the base's SanitizeDictionary
		''' and returns the result. Because it is Shared, it needs no instance.
		''' </summary>
		Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields(), dict)
		End Function

		''' <summary>
		''' Writes backing fields directly, so no setter logic runs: no PropertyModify, truncation,
		''' zero-to-Nothing mapping, existence check or PropertyHasChanged. A key missing from dict
		''' leaves its field unchanged, and the cached related rows are left as they are.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			If sanitize Then dict = _SanitizeDictionary(dict)

			Dim val As Object = Nothing

			If dict.TryGetValue("contactno", val) Then
				' A DBNull becomes Nothing, which for an Integer field means 0 and for a Boolean
				' field means False.
				If val Is DBNull.Value Then
					_contactno = Nothing
				Else
					_contactno = CInt(val)
				End If
			End If

			If dict.TryGetValue("accounts", val) Then
				If val Is DBNull.Value Then
					_accounts = Nothing
				Else
					_accounts = CBool(val)
				End If
			End If

			If dict.TryGetValue("allowcalls", val) Then
				If val Is DBNull.Value Then
					_allowcalls = Nothing
				Else
					_allowcalls = CBool(val)
				End If
			End If

			If dict.TryGetValue("allowemail", val) Then
				If val Is DBNull.Value Then
					_allowemail = Nothing
				Else
					_allowemail = CBool(val)
				End If
			End If

			If dict.TryGetValue("cellno", val) Then
				If val Is DBNull.Value Then
					_cellno = Nothing
				Else
					_cellno = CStr(val)
				End If
			End If

			' The value is stored as given, so a 0 here stays 0, unlike when it goes through the
			' custno setter.
			If dict.TryGetValue("custno", val) Then
				If val Is DBNull.Value Then
					_custno = Nothing
				Else
					_custno = CType(val, Global.System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("designation", val) Then
				If val Is DBNull.Value Then
					_designation = Nothing
				Else
					_designation = CInt(val)
				End If
			End If

			If dict.TryGetValue("emailaddress", val) Then
				If val Is DBNull.Value Then
					_emailaddress = Nothing
				Else
					_emailaddress = CStr(val)
				End If
			End If

			' Read from the key jobfunction rather than jobfunctionno; title below likewise fills
			' _titleno.
			If dict.TryGetValue("jobfunction", val) Then
				If val Is DBNull.Value Then
					_jobfunctionno = Nothing
				Else
					_jobfunctionno = CType(val, Global.System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("name", val) Then
				If val Is DBNull.Value Then
					_name = Nothing
				Else
					_name = CStr(val)
				End If
			End If

			If dict.TryGetValue("nota", val) Then
				If val Is DBNull.Value Then
					_nota = Nothing
				Else
					_nota = CStr(val)
				End If
			End If

			' DirectCast keeps the same array reference, and any value that is not a Byte array
			' throws InvalidCastException.
			If dict.TryGetValue("photo", val) Then
				If val Is DBNull.Value Then
					_photo = Nothing
				Else
					_photo = DirectCast(val, Byte())
				End If
			End If

			If dict.TryGetValue("signature", val) Then
				If val Is DBNull.Value Then
					_signature = Nothing
				Else
					_signature = DirectCast(val, Byte())
				End If
			End If

			If dict.TryGetValue("title", val) Then
				If val Is DBNull.Value Then
					_titleno = Nothing
				Else
					_titleno = CType(val, Global.System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("typeno", val) Then
				If val Is DBNull.Value Then
					_typeno = Nothing
				Else
					_typeno = CType(val, Global.System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("jobdescriptionno", val) Then
				If val Is DBNull.Value Then
					_jobdescriptionno = Nothing
				Else
					_jobdescriptionno = CType(val, Global.System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("skype_id", val) Then
				If val Is DBNull.Value Then
					_skype_id = Nothing
				Else
					_skype_id = CStr(val)
				End If
			End If

			If dict.TryGetValue("receive_quote", val) Then
				If val Is DBNull.Value Then
					_receive_quote = Nothing
				Else
					_receive_quote = CBool(val)
				End If
			End If
		End Sub

		''' <summary>
		''' Produces one entry per column field, 18 in all, using the same keys _FromDictionary
		''' reads, so passing the result back restores every field. An unset nullable key boxes to
		''' Nothing, not DBNull, and _FromDictionary reads that Nothing back as an unset key.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim _keyCount As Integer

			_keyCount = 18

			Dim dict As New Dictionary(Of String, Object)(_keyCount)
			dict("contactno") = _contactno
			dict("accounts") = _accounts
			dict("allowcalls") = _allowcalls
			dict("allowemail") = _allowemail
			dict("cellno") = _cellno
			dict("custno") = _custno
			dict("designation") = _designation
			dict("emailaddress") = _emailaddress
			dict("jobfunction") = _jobfunctionno
			dict("name") = _name
			dict("nota") = _nota
			' Arrays go in by reference, so changing the dictionary's photo or signature array
			' also changes this object.
			dict("photo") = _photo
			dict("signature") = _signature
			dict("title") = _titleno
			dict("typeno") = _typeno
			dict("jobdescriptionno") = _jobdescriptionno
			dict("skype_id") = _skype_id
			dict("receive_quote") = _receive_quote

			Return dict
		End Function

		''' <summary>
		''' colidx maps column names to ordinals in reader, and a column missing from colidx is
		''' skipped with its field kept. Like _FromDictionary, this writes fields directly without
		''' notifications and reads the job function and title columns as jobfunction and title.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
			Dim _ordinal As Integer = 0

			If colidx.TryGetValue("contactno", _ordinal) Then
				' Typed getters cannot return NULL, so IsDBNull is checked first; a NULL becomes
				' 0, False or Nothing depending on the field's type.
				If reader.IsDBNull(_ordinal) Then
					_contactno = Nothing
				Else
					_contactno = reader.GetInt32(_ordinal)
				End If
			End If

			If colidx.TryGetValue("accounts", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_accounts = Nothing
				Else
					_accounts = reader.GetBoolean(_ordinal)
				End If
			End If

			If colidx.TryGetValue("allowcalls", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_allowcalls = Nothing
				Else
					_allowcalls = reader.GetBoolean(_ordinal)
				End If
			End If

			If colidx.TryGetValue("allowemail", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_allowemail = Nothing
				Else
					_allowemail = reader.GetBoolean(_ordinal)
				End If
			End If

			If colidx.TryGetValue("cellno", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_cellno = Nothing
				Else
					_cellno = reader.GetString(_ordinal)
				End If
			End If

			If colidx.TryGetValue("custno", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_custno = Nothing
				Else
					' The column must come back as a 32-bit integer for GetInt32, and a zero is
					' stored as-is rather than turned into Nothing.
					_custno = Convert.ToInt32(reader.GetInt32(_ordinal))
				End If
			End If

			If colidx.TryGetValue("designation", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_designation = Nothing
				Else
					_designation = reader.GetInt32(_ordinal)
				End If
			End If

			If colidx.TryGetValue("emailaddress", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_emailaddress = Nothing
				Else
					_emailaddress = reader.GetString(_ordinal)
				End If
			End If

			If colidx.TryGetValue("jobfunction", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_jobfunctionno = Nothing
				Else
					_jobfunctionno = Convert.ToInt32(reader.GetInt32(_ordinal))
				End If
			End If

			If colidx.TryGetValue("name", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_name = Nothing
				Else
					_name = reader.GetString(_ordinal)
				End If
			End If

			If colidx.TryGetValue("nota", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_nota = Nothing
				Else
					_nota = reader.GetString(_ordinal)
				End If
			End If

			If colidx.TryGetValue("photo", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_photo = Nothing
				Else
					' GetValue returns the column as Object, and DirectCast requires it to be a
					' Byte array; any other column type throws InvalidCastException.
					_photo = DirectCast(reader.GetValue(_ordinal), Byte())
				End If
			End If

			If colidx.TryGetValue("signature", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_signature = Nothing
				Else
					_signature = DirectCast(reader.GetValue(_ordinal), Byte())
				End If
			End If

			If colidx.TryGetValue("title", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_titleno = Nothing
				Else
					_titleno = Convert.ToInt32(reader.GetInt32(_ordinal))
				End If
			End If

			If colidx.TryGetValue("typeno", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_typeno = Nothing
				Else
					_typeno = Convert.ToInt32(reader.GetInt32(_ordinal))
				End If
			End If

			If colidx.TryGetValue("jobdescriptionno", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_jobdescriptionno = Nothing
				Else
					_jobdescriptionno = Convert.ToInt32(reader.GetInt32(_ordinal))
				End If
			End If

			If colidx.TryGetValue("skype_id", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_skype_id = Nothing
				Else
					_skype_id = reader.GetString(_ordinal)
				End If
			End If

			If colidx.TryGetValue("receive_quote", _ordinal) Then
				If reader.IsDBNull(_ordinal) Then
					_receive_quote = Nothing
				Else
					' Last column read; this method does not use the order of the checks, since
					' each one looks up its own ordinal.
					_receive_quote = reader.GetBoolean(_ordinal)
				End If
			End If
		End Sub

	End Class

End Namespace
