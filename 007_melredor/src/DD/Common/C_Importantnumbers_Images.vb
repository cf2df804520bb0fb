' Represents one row of C_IMPORTANTNUMBERS_IMAGES, which links an important-number record to a
' document image through two nullable integer foreign keys and gives access to the linked objects.
' Each key setter turns 0 into Nothing, may check through the data context that the target exists,
' and drops the cached linked object. A lazy getter, the load, unload and isloaded helpers, and a
' set method that writes the object and its key together keep each cached object in step with its
' key. Rows come in through _FromDictionary or _FromSQLReader, which fill backing fields directly,
' and go out through _ToDictionary, which emits only the three key columns.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Common
Namespace DD.Common
<Serializable(), DataContract()> _
Public Class C_Importantnumbers_Images
	Inherits DDbase
	''' <summary>
	''' Primary key of the row; a DBNull read stores 0 here.
	''' </summary>
	Private _importantnumberimageno As Int32
	''' <summary>
	''' Foreign key to C_IMPORTANTNUMBERS; Nothing means no link, and the property setter never
	''' stores 0.
	''' </summary>
	Private _importantnumberno As Nullable(Of Integer)
	''' <summary>
	''' Cached linked record, filled by loadImportantnumber or setImportantnumber and reset to
	''' Nothing whenever the key changes through the importantnumberno setter.
	''' </summary>
	Private _Importantnumber As Global.melredor.Common.C_Importantnumbers = Nothing
	Private _docimgno As Nullable(Of Integer)
	''' <summary>
	''' Cached document image for _docimgno, kept under the same rules as _Importantnumber.
	''' </summary>
	Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing
	
	#Region "Properties"
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
	  Get
	    Return "C_IMPORTANTNUMBERS_IMAGES"
	  End Get
	End Property

	''' <summary>
	''' Reads and writes go through importantnumberimageno, so assigning here also runs
	''' PropertyModify and PropertyHasChanged; CInt throws if the value cannot convert to an
	''' integer.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
	  Get
	    Return importantnumberimageno
	  End Get
	  Set(value As Object)
	    importantnumberimageno = CInt(value)
	  End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
	  Get
	    Return "importantnumberimageno"
	  End Get
	End Property
	Public ReadOnly Property importantnumberimageno_NiceID() As String
	  Get
	    Return importantnumberimageno.ToString
	  End Get
	End Property
	
	
	<DataMember()> _
	Public Overridable Property importantnumberimageno() As Int32
	  Get
	    Return _importantnumberimageno
	  End Get
	  Set(value As Int32)
	    Dim mod__ As Boolean = False
	    ' PropertyModify receives the incoming value, and its return is what gets compared and
	    ' stored, so it can replace the value before the change test.
	    value = CInt(PropertyModify("importantnumberimageno", value))
	    If _importantnumberimageno <> value Then mod__ = True
	    If mod__ Then
	    	_importantnumberimageno = value
	      PropertyHasChanged("importantnumberimageno")
	    End If
	  End Set
	End Property
	
	<DataMember()> _
	Public Overridable Property importantnumberno() As Nullable(Of Integer)
	  Get
	    Return _importantnumberno
	  End Get
	  Set(value As Nullable(Of Integer))
	    ' A key of 0 counts as no link: 0 becomes Nothing, and Nothing stays Nothing because
	    ' comparing Nothing with 0 yields Nothing, which If treats as false.
	    If value = 0 Then value = Nothing
	    Dim mod__ As Boolean = False
	    value = CType(PropertyModify("importantnumberno", value), Nullable(Of Integer))
	    If value Is Nothing Then
	      If _importantnumberno IsNot Nothing Then mod__ = True
	    ElseIf Not value.Equals(_importantnumberno) Then
	      mod__ = True
	  	End If
	    If mod__ Then
	      ' Run DataContext Related Routines prior to data being initially set, if context is set
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of Global.melredor.Common.C_Importantnumbers)(value) = False Then
						Throw New DatabaseNotFoundException("C_IMPORTANTNUMBERS #" & value.ToString & " Does Not Exist In Database [C_Importantnumbers_Images]")
					End If
				End If
				' Dropping the cached object stops Importantnumber from returning the record of
				' the old key; the next access reloads it or throws.
				_Importantnumber = Nothing
	    	_importantnumberno = value
	      PropertyHasChanged("importantnumberno")
	    End If
	  End Set
	End Property
	
	<Browsable(True), IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
	Public Overridable ReadOnly Property Importantnumber() As Global.melredor.Common.C_Importantnumbers
		Get
			' No key means no linked record, so this returns Nothing without touching the context.
			If _importantnumberno Is Nothing Then Return Nothing
			If _Importantnumber Is Nothing Then
				' With __AutoLoad on, the first access loads the record; if no context is set,
				' loadImportantnumber returns quietly and this getter returns Nothing.
				If __AutoLoad Then
					loadImportantnumber()
				Else
					Throw New Exception("Attempted to access Importantnumber before calling loadImportantnumber [C_IMPORTANTNUMBERS]")
				End If
			End If
			Return _Importantnumber
		End Get
	End Property
	Public ReadOnly Property importantnumberno_NiceID() As String
	  Get
	    If importantnumberno Is Nothing Then Return Nothing
	    Dim v = importantnumberno
	  	Return v.ToString
	  End Get
	End Property
	
	''' <summary>
	''' True only while a linked object is cached; it says nothing about whether the key is set.
	''' </summary>
	Public Function isloadedImportantnumber() As Boolean
		If _Importantnumber Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Forgets the cached object but keeps the key, so the next Importantnumber access reloads it
	''' or throws.
	''' </summary>
	Public Sub unloadImportantnumber()
		_Importantnumber = Nothing
	End Sub
	Public Sub loadImportantnumber(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			' Without a context, auto-load mode returns and leaves the cache as it is, while
			' explicit mode throws.
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadImportantnumber")
		End If
		If _importantnumberno Is Nothing Then
			_Importantnumber = Nothing
		Else
		  ' Load Foreign Data
		  If reload = True OrElse _Importantnumber Is Nothing OrElse _Importantnumber.__primarykey <> _importantnumberno Then
		    If cached = True Then ' will use cached data if available...
					' LoadCached lets the context hand back a copy it already holds; the Else
					' branch asks Load for a fresh read.
					_Importantnumber = CType(ddx.LoadCached(Of Global.melredor.Common.C_Importantnumbers)(_importantnumberno), C_Importantnumbers)
		    Else        ' always goes to database...
		  		_Importantnumber = CType(ddx.Load(Of Global.melredor.Common.C_Importantnumbers)(_importantnumberno), C_Importantnumbers)
		    End If
		  End If
		End If
	End Sub
	''' <summary>
	''' Stores ob as the cached object and copies its primary key into the foreign key, bypassing
	''' the PropertyModify call and the existence check that the importantnumberno setter runs.
	''' </summary>
	Public Sub setImportantnumber(ob As Global.melredor.Common.C_Importantnumbers)
		Dim mod_ As Boolean = False
  	' The flag computed here only decides the outcome when ob is Nothing: passing Nothing always
  	' clears the key and calls PropertyHasChanged, since either nothing was cached or the cached
  	' object differs from Nothing.
  	If isloadedImportantnumber() = True Then
  		If Importantnumber IsNot ob Then mod_ = True
  	Else
  		mod_ = True
		End If
		_Importantnumber = ob
  	If ob Is Nothing Then
  		_importantnumberno = Nothing
  	ElseIf _importantnumberno IsNot Nothing AndAlso _importantnumberno = ob.__primarykey Then
  		mod_ = False
  	Else
  	' PRIMARY KEY HAS CHANGED
  		_importantnumberno = Convert.ToInt32(ob.__primarykey)
  		mod_= True
	  End If
		If mod_ = True Then PropertyHasChanged("importantnumberno")
	End Sub
  
	<DataMember()> _
	Public Overridable Property docimgno() As Nullable(Of Integer)
	  Get
	    Return _docimgno
	  End Get
	  Set(value As Nullable(Of Integer))
	    ' Same rules as importantnumberno: 0 becomes Nothing, and only a real change goes on to
	    ' the checks and the notification.
	    If value = 0 Then value = Nothing
	    Dim mod__ As Boolean = False
	    value = CType(PropertyModify("docimgno", value), Nullable(Of Integer))
	    If value Is Nothing Then
	      If _docimgno IsNot Nothing Then mod__ = True
	    ElseIf Not value.Equals(_docimgno) Then
	      mod__ = True
	  	End If
	    If mod__ Then
	      ' Run DataContext Related Routines prior to data being initially set, if context is set
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) = False Then
						Throw New DatabaseNotFoundException("C_DOCUMENT_IMAGE #" & value.ToString & " Does Not Exist In Database [C_Importantnumbers_Images]")
					End If
				End If
				_Docimg = Nothing
	    	_docimgno = value
	      PropertyHasChanged("docimgno")
	    End If
	  End Set
	End Property
	
	<Browsable(True), Newtonsoft.Json.JsonIgnore(), IgnoreDataMember()> _
	Public Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
		Get
			If _docimgno Is Nothing Then Return Nothing
			If _Docimg Is Nothing Then
				' Auto-load follows the same path as Importantnumber, including returning Nothing
				' when no context is set.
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
	    If docimgno Is Nothing Then Return Nothing
	    Dim v = docimgno
	  	Return v.ToString
	  End Get
	End Property
	
	Public Function isloadedDocimg() As Boolean
		If _Docimg Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadDocimg()
		_Docimg = Nothing
	End Sub
	Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadDocimg")
		End If
		If _docimgno Is Nothing Then
			_Docimg = Nothing
		Else
		  ' Load Foreign Data
		  If reload = True OrElse _Docimg Is Nothing OrElse _Docimg.__primarykey <> _docimgno Then
		    If cached = True Then ' will use cached data if available...
					_Docimg = CType(ddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno), C_Document_Image)
		    Else        ' always goes to database...
		  		_Docimg = CType(ddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno), C_Document_Image)
		    End If
		  End If
		End If
	End Sub
	''' <summary>
	''' Works like setImportantnumber: the cached image and _docimgno are written together, and
	''' PropertyHasChanged runs on a key change or on passing Nothing.
	''' </summary>
	Public Sub setDocimg(ob As Global.melredor.Common.C_Document_Image)
		Dim mod_ As Boolean = False
  	If isloadedDocimg() = True Then
  		If Docimg IsNot ob Then mod_ = True
  	Else
  		mod_ = True
		End If
		_Docimg = ob
  	If ob Is Nothing Then
  		_docimgno = Nothing
  	ElseIf _docimgno IsNot Nothing AndAlso _docimgno = ob.__primarykey Then
  		mod_ = False
  	Else
  	' PRIMARY KEY HAS CHANGED
  		_docimgno = Convert.ToInt32(ob.__primarykey)
  		mod_= True
	  End If
		If mod_ = True Then PropertyHasChanged("docimgno")
	End Sub
  
#End Region

#Region "Dictionary"

	''' <summary>
	''' Name-to-type map passed to DDbase.SanitizeDictionary; beside the three key columns it lists
	''' the names Importantnumber and Docimg as Nullable(Of Integer). The capacity of 3 is only a
	''' starting size, and the dictionary grows to hold all five entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
	  Dim d As New Dictionary(Of String, Type)(3)
	  d("importantnumberimageno") = GetType(Int32)
	  d("importantnumberno") = GetType(Nullable(Of Integer))
	  d("Importantnumber") = GetType(Nullable(Of Integer))
	  d("docimgno") = GetType(Nullable(Of Integer))
	  d("Docimg") = GetType(Nullable(Of Integer))
	  Return d
	End Function
	Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields, dict)
	End Function
  ''' <summary>
  ''' Writes backing fields directly, so there is no PropertyModify, no change notification and no
  ''' existence check, and cached linked objects are not cleared; a loaded object can disagree with
  ''' a new key until a load method runs. Keys absent from dict leave their fields unchanged.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize = True Then dict = _SanitizeDictionary(dict)
    Dim v As Object = Nothing
    If dict.TryGetValue("importantnumberimageno", v) = True Then
    	' DBNull becomes 0 for the primary key and Nothing for the two foreign keys.
    	If v Is DBNull.Value Then
      	_importantnumberimageno = 0I
    	Else
	      _importantnumberimageno = CType(v, Int32)
	    End If
  	End If
    If dict.TryGetValue("importantnumberno", v) = True Then
    	If v Is DBNull.Value Then
      	_importantnumberno = Nothing
    	Else
      	_importantnumberno = CType(v, Nullable(Of Integer))
	    End If
	  End If
    If dict.TryGetValue("docimgno", v) = True Then
    	If v Is DBNull.Value Then
      	_docimgno = Nothing
    	Else
      	_docimgno = CType(v, Nullable(Of Integer))
	    End If
	  End If
  End Sub
  ''' <summary>
  ''' Emits only the three key columns; an unset foreign key comes out as Nothing, not DBNull.Value.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim d As New Dictionary(Of String, Object)(3)    
    d("importantnumberimageno") = _importantnumberimageno
    d("importantnumberno") = _importantnumberno
    d("docimgno") = _docimgno
	  Return d
  End Function
  ''' <summary>
  ''' colidx maps column names to reader ordinals, and a column missing from it is skipped; GetInt32
  ''' expects each of these columns to hold an integer.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("importantnumberimageno", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_importantnumberimageno = 0I
    	Else
      	_importantnumberimageno = reader.GetInt32(i)
    	End If
    End If
    If colidx.TryGetValue("importantnumberno", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_importantnumberno = Nothing
    	Else
      	_importantnumberno = reader.GetInt32(i)
    	End If
    End If
    If colidx.TryGetValue("docimgno", i) = True Then
    	If reader.IsDBNull(i) = True Then
      	_docimgno = Nothing
    	Else
      	_docimgno = reader.GetInt32(i)
    	End If
    End If
  End Sub

#End Region

End Class
End Namespace
