' Maps one row of the STOCK_IMAGE table to an entity with an integer key, two optional foreign
' keys (to Stmaster and C_Document_Image) and an external URL. Each column setter passes the
' incoming value through PropertyModify and compares it with the stored value. Only a real change
' is stored and reported through PropertyHasChanged. Foreign-key setters can check through the
' _ddx context that the target row exists, and they drop the cached related object so that the
' Stock and Docimg properties fetch it again through loadStock or loadDocimg. The dictionary and
' data-reader methods write the backing fields directly, skipping the setters, notifications and
' existence checks.
Imports System, System.Collections, System.Collections.Generic, System.Linq, System.Text, System.Data
Imports melredor.Stock
Imports melredor.Common

Namespace DD.Stock
''' <summary>
''' Only the four column properties are serialized as data members; the metadata and navigation
''' properties are marked IgnoreDataMember.
''' </summary>
<System.Serializable, System.Runtime.Serialization.DataContract> _
Public Class Stock_Image
	Inherits DDbase

  Public Sub New()
  
  End Sub


	<System.Runtime.Serialization.IgnoreDataMember> _
	Public Overrides ReadOnly Property __table() As String
		Get
    		Return "STOCK_IMAGE"
  		End Get
	End Property	

	<System.Runtime.Serialization.IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
  		Get
    		Return stockimageno
  		End Get
		Set(value As Object)
			' CInt converts the boxed key, so a non-numeric value throws and Nothing becomes 0.
			stockimageno = CInt(value)
		End Set
	End Property
  
	<System.Runtime.Serialization.IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
  		Get
   			Return "stockimageno"
 		 End Get
	End Property	
	

	Public ReadOnly Property stockimageno_NiceID() As String
  		Get
    		Return stockimageno.ToString()
  		End Get
	End Property	
	
	Private _stockimageno As Integer	
	<System.Runtime.Serialization.DataMember> _
	Public Overridable Property stockimageno() As Integer
  		Get
    		Return _stockimageno
  		End Get
  		Set(value As Integer)
    		Dim changed As Boolean = False
    		' The comparison uses whatever PropertyModify returns, so assigning the value already
    		' held raises no change notification.
    		value = PropertyModify("stockimageno", value)
    		If _stockimageno <> value Then changed = True
    		If changed
      			_stockimageno = value
      			PropertyHasChanged("stockimageno")
    		End If
  		End Set
	End Property
	
	Private _stockno As Integer?	
	<System.Runtime.Serialization.DataMember> _
	Public Overridable Property stockno() As Integer?
  		Get
    		Return _stockno
  		End Get
  		Set(value As Integer?)
			' Zero means "no reference": assigning 0 stores Nothing. For a null value, value = 0
			' evaluates to Nothing, which If treats as False, so null passes through unchanged.
			If value = 0 Then value = Nothing
    		Dim changed As Boolean = False
    		value = PropertyModify("stockno", value)
    		If value Is Nothing Then
	  			If Not _stockno Is Nothing Then changed = True
			Else
    			If Not value.Equals(_stockno) Then changed = True
			End If
    		If changed
				' The existence check runs only when a context is set, the value is non-null, the
				' context is not loading and __checkForeignExists is on. For example, assigning 42
				' with no STMASTER 42 throws and leaves the old key in place.
				If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(DirectCast(value, System.Nullable(Of Int32))) Then 
	  				Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Image]", value))
				End If
      			' Clearing the cached Stmaster makes the next Stock access load the record for the
      			' new key instead of the old one.
      			_Stock = Nothing
      			_stockno = value
      			PropertyHasChanged("stockno")
    		End If
  		End Set
	End Property
	
	Private _Stock As Global.melredor.Stock.Stmaster = Nothing
	<System.ComponentModel.Browsable(true), Newtonsoft.Json.JsonIgnore, System.Runtime.Serialization.IgnoreDataMember>  
	Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster 
  		Get
			' A null key yields Nothing without touching the database. An unloaded Stock either
			' loads on demand or throws, depending on __AutoLoad. With AutoLoad but no context,
			' loadStock returns early and this returns Nothing.
			If _stockno Is Nothing Then Return Nothing
    		If _Stock Is Nothing Then
      			If __AutoLoad Then
        			loadStock()
      			Else
        			Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
      			End If
			End If
    		Return _Stock
  		End Get
	End Property	
	
	Public ReadOnly Property stockno_NiceID() As String
  		Get
    		If stockno Is Nothing Then Return Nothing
    		Return DirectCast(stockno, Nullable(Of Int32)).ToString()
  		End Get
	End Property	
	
  	''' <summary>
  	''' This reports only whether an object is cached, not whether its key still matches stockno.
  	''' </summary>
  	Public Function isloadedStock() As Boolean
    	If _Stock Is Nothing Then Return False
    	Return True
  	End Function

  	Public Sub unloadStock()
    	_Stock = Nothing
  	End Sub
  
  	''' <summary>
  	''' reload forces a fetch even when an object is cached, and cached selects LoadCached instead
  	''' of Load. Without a context, the call silently does nothing under AutoLoad and throws
  	''' otherwise.
  	''' </summary>
  	Public Sub loadStock( Optional reload As Boolean = False, Optional cached As Boolean = False)
    	Dim __ddx As MelreDorContext = _ddx
    	If __ddx Is Nothing Then
      		If __AutoLoad Then
        		Return
      		Else 
      			Throw New Exception("_ddx DataContext not set - loadStock")
      		End If
    	End If
    	If _stockno Is Nothing then
      		_Stock = Nothing
	  		return
		End If
    	' The fetch is skipped only when an object is cached, reload is False and the cached
    	' object's primary key equals _stockno. A cached object with a different key is fetched
    	' again.
    	If (Not _Stock Is Nothing) AndAlso (reload = False) AndAlso Not (Not _Stock Is Nothing AndAlso DirectCast(_Stock, Stmaster).__primarykey <> _stockno) Then
			return
		End If
    	If cached Then
      		_Stock = __ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
		else
      		_Stock = __ddx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
		End If
  	End Sub
  	
  	''' <summary>
  	''' Assigns the related object directly, with no PropertyModify or existence check, and syncs
  	''' stockno from its primary key. The key comparison decides notification: passing a different
  	''' instance whose key equals the current stockno, say 42, raises nothing, while a new key does.
  	''' </summary>
  	Public Sub setStock(ob As Global.melredor.Stock.Stmaster)
    	Dim changed As Boolean
    	If isloadedStock() Then
 			changed = Not (Stock Is ob)
      	else
			changed = True
		end if
		_Stock = ob

		' Passing Nothing clears the key. Notification then depends only on the instance check
		' above, so it fires unless a loaded object was already Nothing.
		if ob Is Nothing Then
	  		_stockno = Nothing
		Elseif Not _stockno Is Nothing AndAlso _stockno = DirectCast(ob, Stmaster).__primarykey Then
			changed = False
		Else
    		_stockno = CType( Convert.ToInt32(DirectCast(ob, Stmaster).__primarykey), Int32? )
    		changed = True
		End If 

    	If changed Then
      		PropertyHasChanged("stockno")
    	End If
  	End Sub
  
	
	''' <summary>
	''' docimgno follows the same rules as stockno: 0 becomes Nothing, the optional existence check
	''' runs against C_DOCUMENT_IMAGE, and the cached Docimg is dropped on a change.
	''' </summary>
	Private _docimgno As Integer?	
	<System.Runtime.Serialization.DataMember> _
	Public Overridable Property docimgno() As Integer?
  		Get
    		Return _docimgno
  		End Get
  		Set(value As Integer?)
			If value = 0 Then value = Nothing
    		Dim changed As Boolean = False
    		value = PropertyModify("docimgno", value)
    		If value Is Nothing Then
	  			If Not _docimgno Is Nothing Then changed = True
			Else
    			If Not value.Equals(_docimgno) Then changed = True
			End If
    		If changed
				If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Document_Image)(DirectCast(value, System.Nullable(Of Int32))) Then 
	  				Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Stock_Image]", value))
				End If
      			_Docimg = Nothing
      			_docimgno = value
      			PropertyHasChanged("docimgno")
    		End If
  		End Set
	End Property
	
	Private _Docimg As C_Document_Image = Nothing
	<Newtonsoft.Json.JsonIgnore, System.Runtime.Serialization.IgnoreDataMember, System.ComponentModel.Browsable(true)>  
	Public Overridable ReadOnly Property Docimg() As C_Document_Image 
  		Get
			' Docimg behaves like Stock: null key gives Nothing, and an unloaded object either
			' autoloads or throws.
			If _docimgno Is Nothing Then Return Nothing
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
    		If docimgno Is Nothing Then Return Nothing
    		Return DirectCast(docimgno, Nullable(Of Int32)).ToString()
  		End Get
	End Property	
	
  	Public Function isloadedDocimg() As Boolean
    	If _Docimg Is Nothing Then Return False
    	Return True
  	End Function

  	Public Sub unloadDocimg()
    	_Docimg = Nothing
  	End Sub
  
  	Public Sub loadDocimg( Optional reload As Boolean = False, Optional cached As Boolean = False)
    	Dim __ddx As MelreDorContext = _ddx
    	If __ddx Is Nothing Then
      		If __AutoLoad Then
        		Return
      		Else 
      			Throw New Exception("_ddx DataContext not set - loadDocimg")
      		End If
    	End If
    	If _docimgno Is Nothing then
      		_Docimg = Nothing
	  		return
		End If
    	' Same skip rule as loadStock: a cached image is kept only when reload is False and its
    	' primary key equals _docimgno.
    	If (Not _Docimg Is Nothing) AndAlso (reload = False) AndAlso Not (Not _Docimg Is Nothing AndAlso DirectCast(_Docimg, melredor.DD.Common.C_Document_Image).__primarykey <> _docimgno) Then
			return
		End If
    	If cached Then
      		_Docimg = __ddx.LoadCached(Of C_Document_Image)(_docimgno)
		else
      		_Docimg = __ddx.Load(Of C_Document_Image)(_docimgno)
		End If
  	End Sub
  	
  	''' <summary>
  	''' Mirrors setStock: the image's primary key, converted with Convert.ToInt32, becomes docimgno,
  	''' and a matching key suppresses PropertyHasChanged.
  	''' </summary>
  	Public Sub setDocimg(ob As C_Document_Image)
    	Dim changed As Boolean
    	If isloadedDocimg() Then
 			changed = Not (Docimg Is ob)
      	else
			changed = True
		end if
		_Docimg = ob

		if ob Is Nothing Then
	  		_docimgno = Nothing
		Elseif Not _docimgno Is Nothing AndAlso _docimgno = DirectCast(ob, melredor.DD.Common.C_Document_Image).__primarykey Then
			changed = False
		Else
    		_docimgno = CType( Convert.ToInt32(DirectCast(ob, melredor.DD.Common.C_Document_Image).__primarykey), Int32? )
    		changed = True
		End If 

    	If changed Then
      		PropertyHasChanged("docimgno")
    	End If
  	End Sub
  
	
	Private _ext_url As String	
	<System.Runtime.Serialization.DataMember> _
	Public Overridable Property ext_url() As String
  		Get
    		Return _ext_url
  		End Get
  		Set(value As String)
    		Dim changed As Boolean = False
			' Values longer than 255 characters are cut to their first 255, and changed is set
			' before the comparison. So a 300-character input always raises PropertyHasChanged,
			' even when the cut text equals what is stored.
			If Not value Is Nothing AndAlso value.Length>255 Then
	  			value = value.Substring(0,255)
	  			changed = True
			End If
    		value = PropertyModify("ext_url", value)
    		If value Is Nothing Then
	  			If Not _ext_url Is Nothing Then changed = True
			Else
    			If Not value.Equals(_ext_url) Then changed = True
			End If
    		If changed
      			_ext_url = value
      			PropertyHasChanged("ext_url")
    		End If
  		End Set
	End Property
	
	
	''' <summary>
	''' Field-name-to-type map passed to SanitizeDictionary. It lists the navigation names Stock and
	''' Docimg with the same nullable integer type as their key columns.
	''' </summary>
	Private Overloads Shared Function _Fields() As Dictionary(Of String, Type)
    	Dim dict As New Dictionary(Of String, Type)(4)
    	Dim typeinst As Type
    	typeinst = GetType(Integer)
    	dict("stockimageno") = typeinst
    	typeinst = GetType(Nullable(Of Integer))
    	dict("stockno") = typeinst
    	typeinst = GetType(Nullable(Of Integer))
    	dict("Stock") = typeinst
    	typeinst = GetType(Nullable(Of Integer))
    	dict("docimgno") = typeinst
    	typeinst = GetType(Nullable(Of Integer))
    	dict("Docimg") = typeinst
    	typeinst = GetType(String)
    	dict("ext_url") = typeinst
    	Return dict
  	End Function

  	Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    	Return SanitizeDictionary(_Fields(), dict)
  	End Function

  	''' <summary>
  	''' Only keys present in dict are applied, and DBNull becomes Nothing (0 for stockimageno). The
  	''' foreign keys use DirectCast, so they must arrive as boxed Integer values. Nothing here
  	''' notifies, truncates, checks existence or clears cached related objects.
  	''' </summary>
  	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    	If sanitize Then
      		dict = _SanitizeDictionary(dict)
    	End If
    	Dim tempObj As Object = Nothing
    	If dict.TryGetValue("stockimageno", tempObj) Then If tempObj Is DBNull.Value Then _stockimageno = Nothing Else _stockimageno = CInt(tempObj)
    	If dict.TryGetValue("stockno", tempObj) Then If tempObj Is DBNull.Value Then _stockno = Nothing Else _stockno = DirectCast(tempObj, Integer?)
    	If dict.TryGetValue("docimgno", tempObj) Then If tempObj Is DBNull.Value Then _docimgno = Nothing Else _docimgno = DirectCast(tempObj, Integer?)
    	If dict.TryGetValue("ext_url", tempObj) Then If tempObj Is DBNull.Value Then _ext_url = Nothing Else _ext_url = CStr(tempObj)
  	End Sub

  	''' <summary>
  	''' Uses the same keys _FromDictionary reads, so its output can be fed back in. Null fields stay
  	''' Nothing rather than becoming DBNull.
  	''' </summary>
  	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    	Dim dict As New Dictionary(Of String, Object)(4)
    	dict("stockimageno") = _stockimageno
    	dict("stockno") = _stockno
    	dict("docimgno") = _docimgno
    	dict("ext_url") = _ext_url
    	Return dict
  	End Function

  	''' <summary>
  	''' colidx maps column names to reader ordinals. Absent columns leave their fields untouched,
  	''' and the key columns are read with GetInt32, so they must be 32-bit integer columns.
  	''' </summary>
  	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    	Dim idx As Integer = 0
    	If colidx.TryGetValue("stockimageno", idx) Then If reader.IsDBNull(idx) Then _stockimageno = Nothing Else _stockimageno = reader.GetInt32(idx)
    	If colidx.TryGetValue("stockno", idx) Then If reader.IsDBNull(idx) Then _stockno = Nothing Else _stockno = Convert.ToInt32(reader.GetInt32(idx))
    	If colidx.TryGetValue("docimgno", idx) Then If reader.IsDBNull(idx) Then _docimgno = Nothing Else _docimgno = Convert.ToInt32(reader.GetInt32(idx))
    	If colidx.TryGetValue("ext_url", idx) Then If reader.IsDBNull(idx) Then _ext_url = Nothing Else _ext_url = reader.GetString(idx)
  	End Sub
	
End Class
End Namespace
