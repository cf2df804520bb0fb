' Holds one row of the C_BANKACCOUNTYPE table, keyed by banktypeno, including an optional foreign
' key branchno that points at a C_Branches record. The setters pass values through PropertyModify
' and raise PropertyHasChanged on a real difference. The branchno setter also treats 0 as no
' branch and can reject a key that does not exist. The related C_Branches object is cached in
' _Branch: loadBranch fills it through the _ddx context, Branch reads it and optionally loads it,
' and setBranch assigns object and key together. Bulk loaders write fields directly and skip these
' checks.
Option Explicit On

Imports melredor.Common

Namespace DD.Common
	<System.Serializable(), System.Runtime.Serialization.DataContract()> _
	Public Class C_Bankaccountype
		Inherits DDbase


#Region "Schema"

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_BANKACCOUNTYPE"
			End Get
		End Property

		''' <summary>
		''' Routes key writes through banktypeno, so PropertyModify and change notification apply.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey As Object
			Get
				Return banktypeno
			End Get
			Set(ByVal value As Object)
				banktypeno = value
			End Set
		End Property

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "banktypeno"
			End Get
		End Property

		''' <summary>
		''' Text form of the key, e.g. 4 gives "4".
		''' </summary>
		Public ReadOnly Property banktypeno_NiceID As String
			Get
				Return banktypeno.ToString
			End Get
		End Property
		Private _banktypeno As Integer
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property banktypeno() As Integer
			Get
				Return _banktypeno
			End Get
			Set(ByVal value As Integer)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				value = PropertyModify("banktypeno", value)
				If _banktypeno <> value Then hasChanged = True

				If hasChanged Then
					_banktypeno = value
					PropertyHasChanged("banktypeno")
				End If
			End Set
		End Property

		Private _banktypedesc As String
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property banktypedesc() As String
			Get
				Return _banktypedesc
			End Get
			Set(ByVal value As String)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				' Descriptions longer than 80 characters keep their first 80 and are always
				' treated as changed.
				If Not value Is Nothing Then
					If value.Length > 80 Then
						value = value.Substring(0, 80)
						hasChanged = True
					End If
				End If

				value = PropertyModify("banktypedesc", value)
				If value Is Nothing Then
					If Not _banktypedesc Is Nothing Then hasChanged = True
				Else
					If Not value.Equals(_banktypedesc) Then hasChanged = True
				End If

				If hasChanged Then
					_banktypedesc = value
					PropertyHasChanged("banktypedesc")
				End If
			End Set
		End Property

		Private _branchno As Nullable(Of Integer)
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property branchno() As Nullable(Of Integer)
			Get
				Return _branchno
			End Get
			Set(ByVal value As Nullable(Of Integer))

				' A key of 0 is stored as Nothing, meaning no branch. When value is already
				' Nothing the comparison is not True, so it stays Nothing.
				If value = 0 Then
					value = Nothing
				End If
				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				value = PropertyModify("branchno", value)
				If value Is Nothing Then
					If _branchno.HasValue Then hasChanged = True
				Else
					If Not value.Equals(_branchno) Then hasChanged = True
				End If

				If hasChanged Then
					' The existence check runs only with a context, a non-empty key, no load in
					' progress and __checkForeignExists on. It throws before any field changes, so
					' a rejected key leaves the old one in place.
					If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [C_Bankaccountype]", value))
					' Dropping the cached branch makes the next loadBranch or Branch access fetch
					' the record for the new key.
					_Branch = Nothing
					_branchno = value
					PropertyHasChanged("branchno")
				End If
			End Set
		End Property

		Private _Branch As melredor.Common.C_Branches = Nothing
		''' <summary>
		''' With no context it returns quietly under __AutoLoad and throws otherwise. With no key it
		''' clears the cache. reload forces a fetch, and cached chooses LoadCached over Load.
		''' </summary>
		Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then
					Return
				Else
					Throw New System.Exception("_ddx DataContext not set - loadBranch")
				End If
			End If

			If Not _branchno.HasValue Then
				_Branch = Nothing
				Return
			End If

			' Skips the fetch when the cached branch already has this key, e.g. _branchno 5 with a
			' loaded branch 5 and reload False.
			If Not _Branch Is Nothing AndAlso Not reload AndAlso _Branch IsNot Nothing AndAlso _Branch.__primarykey = _branchno Then
				Return
			End If

			If cached Then
				_Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
			Else
				_Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
			End If
		End Sub
		<Newtonsoft.Json.JsonIgnore()> _
		<System.Runtime.Serialization.IgnoreDataMember()> _
		<System.ComponentModel.Browsable(True)> _
		Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
			Get
				' Returns the cached object without comparing its key to _branchno. If none is
				' cached, it loads under __AutoLoad or throws. Under __AutoLoad with no context,
				' loadBranch returns early and this yields Nothing.
				If Not _branchno.HasValue Then Return Nothing
				If _Branch Is Nothing Then
					If __AutoLoad Then
						loadBranch()
					Else
						Throw New System.Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
					End If
				End If
				Return _Branch
			End Get
		End Property

		Public ReadOnly Property branchno_NiceID As String
			Get
				' Nothing when there is no branch, otherwise the key as text.
				If Not branchno.HasValue Then Return Nothing
				Return branchno.ToString
			End Get
		End Property
		''' <summary>
		''' Reports only whether an object is cached, not whether it matches branchno.
		''' </summary>
		Public Function isloadedBranch() As Boolean
			If _Branch Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadBranch()
			_Branch = Nothing
		End Sub

		''' <summary>
		''' Writes the fields directly, so unlike the branchno setter it skips PropertyModify, the
		''' zero rule and the existence check. Passing Nothing always raises a change. Passing a
		''' branch whose key equals _branchno raises none: with _branchno 3 and ob key 3 there is no
		''' notification, while ob key 8 sets _branchno to 8 and notifies.
		''' </summary>
		Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)

			Dim setChanged As Boolean
			If isloadedBranch() Then
				setChanged = If(Branch Is ob, False, True)
			Else
				setChanged = True
			End If

			_Branch = ob
			If ob Is Nothing Then
				_branchno = Nothing
			Else
				If _branchno.HasValue Then
					If _branchno = ob.__primarykey Then
						'no change required
						setChanged = False
					Else
						_branchno = Convert.ToInt32(ob.__primarykey)
						setChanged = True
					End If
				Else
					_branchno = Convert.ToInt32(ob.__primarykey)
					setChanged = True
				End If
			End If
			If setChanged Then
				PropertyHasChanged("branchno")
			End If

		End Sub


		''' <summary>
		''' Plain integer column with the same modify-then-compare pattern as the key.
		''' </summary>
		Private _serverno As Integer
		<System.Runtime.Serialization.DataMember()> _
		Overridable Property serverno() As Integer
			Get
				Return _serverno
			End Get
			Set(ByVal value As Integer)

				Dim hasChanged As Boolean = False 'Assume the property value has not changed
				value = PropertyModify("serverno", value)
				If _serverno <> value Then hasChanged = True

				If hasChanged Then
					_serverno = value
					PropertyHasChanged("serverno")
				End If
			End Set
		End Property


#End Region

#Region "Helper Functions"

		''' <summary>
		''' Column types for SanitizeDictionary; besides the four columns it lists "Branch" with
		''' type Integer?, and the dictionary grows past its initial capacity of 4 to hold it.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(4)
			dict("banktypeno") = GetType(Integer)
			dict("banktypedesc") = GetType(String)
			dict("branchno") = GetType(Integer?)
			dict("Branch") = GetType(Integer?)
			dict("serverno") = GetType(Integer)
			Return dict
		End Function

		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields, dict)
		End Function

		''' <summary>
		''' Present keys overwrite fields, DBNull clears them, and values convert implicitly.
		''' branchno skips the zero rule, the existence check and the _Branch reset, so a cached
		''' branch from an earlier key stays cached.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim val As Object = Nothing
			If dict.TryGetValue("banktypeno", val) Then
				If val Is DBNull.Value Then
					_banktypeno = Nothing
				Else
					_banktypeno = val
				End If
			End If
			If dict.TryGetValue("banktypedesc", val) Then
				If val Is DBNull.Value Then
					_banktypedesc = Nothing
				Else
					_banktypedesc = val
				End If
			End If
			If dict.TryGetValue("branchno", val) Then
				If val Is DBNull.Value Then
					_branchno = Nothing
				Else
					_branchno = val
				End If
			End If
			If dict.TryGetValue("serverno", val) Then
				If val Is DBNull.Value Then
					_serverno = Nothing
				Else
					_serverno = val
				End If
			End If
		End Sub

		''' <summary>
		''' branchno is returned as a Nullable, so an empty key comes back as Nothing; the Branch
		''' object is not included.
		''' </summary>
		Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
			Dim dict As New Generic.Dictionary(Of String, Object)(4)
			dict("banktypeno") = _banktypeno
			dict("banktypedesc") = _banktypedesc
			dict("branchno") = _branchno
			dict("serverno") = _serverno
			Return dict
		End Function

		''' <summary>
		''' Columns missing from colidx are skipped; a NULL branchno becomes Nothing, and a non-null
		''' one is read with GetInt32 without applying the zero rule.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim val As Integer = Nothing
			If colidx.TryGetValue("banktypeno", val) Then
				If reader.IsDBNull(val) Then
					_banktypeno = Nothing
				Else
					_banktypeno = reader.GetInt32(val)
				End If
			End If
			If colidx.TryGetValue("banktypedesc", val) Then
				If reader.IsDBNull(val) Then
					_banktypedesc = Nothing
				Else
					_banktypedesc = reader.GetString(val)
				End If
			End If
			If colidx.TryGetValue("branchno", val) Then
				If reader.IsDBNull(val) Then
					_branchno = Nothing
				Else
					_branchno = reader.GetInt32(val)
				End If
			End If
			If colidx.TryGetValue("serverno", val) Then
				If reader.IsDBNull(val) Then
					_serverno = Nothing
				Else
					_serverno = reader.GetInt32(val)
				End If
			End If

		End Sub

#End Region

	End Class


End Namespace
