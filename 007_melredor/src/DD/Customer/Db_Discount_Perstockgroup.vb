' Maps one row of the DB_DISCOUNT_PERSTOCKGROUP table onto a DDbase entity: a percentage discount
' linked to an optional stock group and an optional customer. Each setter passes its value through
' PropertyModify, compares it with the backing field and calls PropertyHasChanged only when the
' stored value really changes. The two key setters also check through the _ddx context that the
' referenced row exists, unless the context is loading. Stockgroup and Customer hold lazily loaded
' related objects that are dropped whenever their key changes, and the load, set and unload
' methods keep each object and its key in step. The serialization region fills backing fields
' straight from a dictionary or data reader, bypassing the setters.
Imports Newtonsoft.Json
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.Customer
<Serializable()> <DataContract()> _
Public Class Db_Discount_Perstockgroup
	Inherits DDbase


Public Sub New()
	'Public constructor
End Sub

#Region "Properties"


<IgnoreDataMember()> _
Public Overrides ReadOnly Property __table As String
    Get
         Return "DB_DISCOUNT_PERSTOCKGROUP"
    End Get
End Property

<IgnoreDataMember()> _
Public Overrides Property __primarykey As Object
	Get
		Return stgroupdiscno
	End Get
    Set(value As Object)
        ' The key is stored through the stgroupdiscno setter, so CType must be able to turn the
        ' object into an Integer or the assignment throws.
        stgroupdiscno = CType(value,Integer)
    End Set
End Property

<IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname As String
	Get
		Return "stgroupdiscno"
	End Get
End Property

Public ReadOnly Property stgroupdiscno_NiceID As String
    Get
        Return stgroupdiscno.ToString
    End Get
End Property
Private _stgroupdiscno As Integer
<DataMember()> _
Public Overridable Property stgroupdiscno As Integer
    Get
        Return _stgroupdiscno
    End Get
    Set(ByVal value As Integer)
		Dim changed As Boolean = False

        
		' PropertyModify runs before the comparison, so whatever it returns is the value compared
		' and stored.
		value = PropertyModify("stgroupdiscno", value)

		
		If _stgroupdiscno <> value Then
		    changed = True
		End If
		
		If changed Then
			_stgroupdiscno = value
		    PropertyHasChanged("stgroupdiscno")
		End If
    End Set
End Property

Private _discount_perc As Decimal
<DataMember()> _
Public Overridable Property discount_perc As Decimal
    Get
        Return _discount_perc
    End Get
    Set(ByVal value As Decimal)
    ' Outside loading, a value above or below the bounds Main gives for precision 12, scale 2 is
    ' replaced by that bound before the change check; while _ddx is loading, the value is kept as
    ' given.
    If value > Main.MaxValuePrecisionScale(12,2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
    If value < Main.MinValuePrecisionScale(12,2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
        Dim changed As Boolean = False

        
		value = PropertyModify("discount_perc", value)

		
		If _discount_perc <> value Then
		    changed = True
		End If
		
		If changed Then
			_discount_perc = value
		    PropertyHasChanged("discount_perc")
		End If
    End Set
End Property

Private _stockgroupno As Integer?
<DataMember()> _
Public Overridable Property stockgroupno As Integer?
    Get
        Return _stockgroupno
    End Get
    Set(ByVal value As Integer?)
        
        
        ' Zero means no stock group, so setting 0 stores Nothing just as setting Nothing does; a
        ' Nothing value makes this comparison Nothing, the If is false, and Nothing passes
        ' through.
        If value = 0 Then
        	value = Nothing
        End If
        
		Dim changed As Boolean = False

        
		value = PropertyModify("stockgroupno", value)

		
		' No change when both sides are Nothing or both hold equal values; every other null or
		' non-null combination counts as a change.
		If Not value Is Nothing Then
			If Not _stockgroupno Is Nothing Then
				If Not value.Equals(_stockgroupno) Then
				    changed = True
				End If
			Else
				changed = True
			    
			End If
		Else
			If Not _stockgroupno Is Nothing Then
				changed = True
			End If
		End If
		
		If changed Then
			' The STGROUPS row is checked only when a context is attached, the new key is not
			' Nothing, the context is not loading and __checkForeignExists is on; clearing the key
			' never queries the database.
			If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
			  If Not _ddx.Exists(Of melredor.Stock.Stgroups)(value) Then
			  	 Throw New DatabaseNotFoundException(String.Format("STGROUPS #{0} Does Not Exist In Database [Db_Discount_Perstockgroup]", value))
			  End If
			End If
			' The cached object belongs to the old key, so it is dropped before the new key is
			' stored and the next read of Stockgroup loads the right row.
			_Stockgroup = Nothing
			_stockgroupno = value
		    PropertyHasChanged("stockgroupno")
		End If
    End Set
End Property

Private _Stockgroup As melredor.Stock.Stgroups = Nothing
<JsonIgnore()> _
<Browsable(True),IgnoreDataMember()> _
Public Overridable ReadOnly Property Stockgroup As melredor.Stock.Stgroups
	Get
		If _stockgroupno Is Nothing Then
			Return Nothing
		End If
		If _Stockgroup Is Nothing Then
			' With __AutoLoad on, the first read loads the object; if loadStockgroup finds no
			' context it returns quietly and this getter returns Nothing. With __AutoLoad off,
			' callers must call loadStockgroup first.
			If __AutoLoad Then
				loadStockgroup()
			Else
				Throw New Exception("Attempted to access Stockgroup before calling loadStockgroup [STGROUPS]")
			End If
		End If
		return _Stockgroup
	End Get
End Property

Public ReadOnly Property stockgroupno_NiceID As String
    Get
		If stockgroupno Is Nothing Then
			Return Nothing
		End If
		Return stockgroupno.ToString
    End Get
End Property

Public Function isloadedStockgroup() As Boolean
	If _Stockgroup Is Nothing Then
		Return False
	End If
	Return True
End Function

Public Sub unloadStockgroup()
    _Stockgroup = Nothing
End Sub

''' <summary>
''' reload forces a fresh fetch even when the loaded object already matches the key; cached chooses
''' LoadCached instead of Load on the context.
''' </summary>
Public Sub loadStockgroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    ' Without a context, autoload mode skips loading silently while explicit mode throws.
    If ddx Is Nothing Then
        If __AutoLoad Then
            Return
        Else
            Throw New Exception("_ddx DataContext not set - loadStockgroup")
        End If
    End If

	If _stockgroupno Is Nothing Then
		_Stockgroup = Nothing
    Else
	    If _Stockgroup IsNot Nothing Then
	        If reload = False Then
	        	' An object already loaded whose primary key equals _stockgroupno is kept unless
	        	' reload is True.
	        	If (_Stockgroup Is Nothing OrElse _Stockgroup.__primarykey <> _stockgroupno) = False Then Exit Sub
	        
	        End If
	    End If
        If cached Then
	    	_Stockgroup = ddx.LoadCached(Of melredor.Stock.Stgroups)(_stockgroupno)
        Else
	        _Stockgroup = ddx.Load(Of melredor.Stock.Stgroups)(_stockgroupno)
        End If
	    
        
    End If
End Sub

''' <summary>
''' Sets the related object and its key together, skipping PropertyModify and the existence check
''' that the stockgroupno setter applies; passing Nothing clears both and reports a change.
''' </summary>
Public Sub setStockgroup(ob As melredor.Stock.Stgroups)
	Dim changed As Boolean
	If isloadedStockgroup() Then
		If Stockgroup IsNot ob Then changed = True Else changed = False
	Else
		changed = True
	End If
	_Stockgroup = ob
	If ob Is Nothing Then
		_stockgroupno = Nothing
	Else
		' With current key 5, an object with key 5 leaves the key alone and raises nothing; an
		' object with key 7 stores 7 and raises stockgroupno.
		If _stockgroupno IsNot Nothing AndAlso _stockgroupno = ob.__primarykey Then changed = False Else _stockgroupno = Convert.ToInt32(ob.__primarykey): changed = True
        
    End If
	If changed Then
		PropertyHasChanged("stockgroupno")
	End If
End Sub

Private _customerno As Integer?
<DataMember()> _
Public Overridable Property customerno As Integer?
    Get
        Return _customerno
    End Get
    Set(ByVal value As Integer?)
        
        
        ' As with stockgroupno, 0 is stored as Nothing.
        If value = 0 Then
        	value = Nothing
        End If
        
		Dim changed As Boolean = False

        
		value = PropertyModify("customerno", value)

		
		If Not value Is Nothing Then
			If Not _customerno Is Nothing Then
				If Not value.Equals(_customerno) Then
				    changed = True
				End If
			Else
				changed = True
			    
			End If
		Else
			If Not _customerno Is Nothing Then
				changed = True
			End If
		End If
		
		If changed Then
			' The DBMASTER row is checked under the same conditions as the stock group key.
			If _ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
			  If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
			  	 Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Db_Discount_Perstockgroup]", value))
			  End If
			End If
			' The loaded Customer belongs to the old key and is dropped so the next read reloads
			' it.
			_Customer = Nothing
			_customerno = value
		    PropertyHasChanged("customerno")
		End If
    End Set
End Property

Private _Customer As melredor.Customer.Dbmaster = Nothing
<JsonIgnore()> _
<Browsable(True),IgnoreDataMember()> _
Public Overridable ReadOnly Property Customer As melredor.Customer.Dbmaster
	Get
		If _customerno Is Nothing Then
			Return Nothing
		End If
		If _Customer Is Nothing Then
			If __AutoLoad Then
				loadCustomer()
			Else
				Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
			End If
		End If
		return _Customer
	End Get
End Property

Public ReadOnly Property customerno_NiceID As String
    Get
		If customerno Is Nothing Then
			Return Nothing
		End If
		Return customerno.ToString
    End Get
End Property

Public Function isloadedCustomer() As Boolean
	If _Customer Is Nothing Then
		Return False
	End If
	Return True
End Function

Public Sub unloadCustomer()
    _Customer = Nothing
End Sub

''' <summary>
''' Follows the same context, reload and cached rules as loadStockgroup.
''' </summary>
Public Sub loadCustomer(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
        If __AutoLoad Then
            Return
        Else
            Throw New Exception("_ddx DataContext not set - loadCustomer")
        End If
    End If

	If _customerno Is Nothing Then
		_Customer = Nothing
    Else
	    If _Customer IsNot Nothing Then
	        If reload = False Then
	        	If (_Customer Is Nothing OrElse _Customer.__primarykey <> _customerno) = False Then Exit Sub
	        
	        End If
	    End If
        If cached Then
	    	_Customer = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_customerno)
        Else
	        _Customer = ddx.Load(Of melredor.Customer.Dbmaster)(_customerno)
        End If
	    
        
    End If
End Sub

Public Sub setCustomer(ob As melredor.Customer.Dbmaster)
	Dim changed As Boolean
	If isloadedCustomer() Then
		If Customer IsNot ob Then changed = True Else changed = False
	Else
		changed = True
	End If
	_Customer = ob
	If ob Is Nothing Then
		_customerno = Nothing
	Else
		' With current key 5, an object with key 5 keeps the key and raises nothing; any other key
		' replaces it and raises customerno.
		If _customerno IsNot Nothing AndAlso _customerno = ob.__primarykey Then changed = False Else _customerno = Convert.ToInt32(ob.__primarykey): changed = True
        
    End If
	If changed Then
		PropertyHasChanged("customerno")
	End If
End Sub

#End Region


#Region "Serialization"
''' <summary>
''' Maps each field name to its type for SanitizeDictionary; the Stockgroup and Customer entries use
''' the same nullable integer type as their keys.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String,Type)
    Dim d As New Dictionary(Of String,Type)(4)
	d.Add("stgroupdiscno", GetType(Integer))
	d.Add("discount_perc", GetType(Decimal))
	d.Add("stockgroupno", GetType(Integer?))
	d.Add("Stockgroup", GetType(Integer?))
	d.Add("customerno", GetType(Integer?))
	d.Add("Customer", GetType(Integer?))
	Return d
End Function
Public Shared Shadows Function _SanitizeDictionary(dict as Dictionary(Of String,Object)) As Dictionary(Of String,Object)
	Return SanitizeDictionary(_Fields(), dict)
End Function
''' <summary>
''' Writes backing fields directly, so no clamping, zero-to-Nothing step, PropertyModify, existence
''' check or change notification happens. Keys missing from the dictionary leave their field
''' untouched. DBNull gives 0 for the integer key and for the Decimal, and Nothing for the two
''' nullable keys.
''' </summary>
Public Overrides Sub _FromDictionary(dict as Dictionary(Of String,Object), Optional sanitize As Boolean=False)
	If sanitize Then dict = _SanitizeDictionary(dict)
	Dim o As Object = Nothing
	If dict.TryGetValue("stgroupdiscno", o) Then
		If o Is DBNull.Value Then
			_stgroupdiscno = 0 'unspecified
		Else
			_stgroupdiscno = CType(o,Integer)
		End If
	End If
	If dict.TryGetValue("discount_perc", o) Then
		If o Is DBNull.Value Then
			_discount_perc = Nothing 'unspecified
		Else
			_discount_perc = CType(o,Decimal)
		End If
	End If
	If dict.TryGetValue("stockgroupno", o) Then
		If o Is DBNull.Value Then
			_stockgroupno = Nothing 'unspecified
		Else
			_stockgroupno = CType(o, Integer?)
		End If
		' A loaded Stockgroup whose key no longer matches is dropped; loaded group 3 with a new
		' key of 4 is cleared, while a new key of 3 keeps it.
		If _Stockgroup IsNot Nothing AndAlso (_stockgroupno Is Nothing OrElse _Stockgroup.__primarykey <> _stockgroupno) Then _Stockgroup = Nothing
	End If
	If dict.TryGetValue("customerno", o) Then
		If o Is DBNull.Value Then
			_customerno = Nothing 'unspecified
		Else
			_customerno = CType(o, Integer?)
		End If
		If _Customer IsNot Nothing AndAlso (_customerno Is Nothing OrElse _Customer.__primarykey <> _customerno) Then _Customer = Nothing
	End If
End Sub
''' <summary>
''' Only the four scalar columns are written; the related objects appear only through their keys.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String,Object)
	Dim dict As New Dictionary(Of String, Object)(4)
	dict.Add("stgroupdiscno", _stgroupdiscno)
	dict.Add("discount_perc", _discount_perc)
	dict.Add("stockgroupno", _stockgroupno)
	dict.Add("customerno", _customerno)
	Return dict
End Function

''' <summary>
''' Reads only the columns present in colidx and leaves other fields as they are, with the same
''' direct-field, DBNull and related-object rules as _FromDictionary.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String,Integer))
	Dim ordinal As Integer = 0
    If colidx.TryGetValue("stgroupdiscno", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _stgroupdiscno = 0 'unspecified
        Else
	        _stgroupdiscno = reader.GetInt32(ordinal)
        End If
    End If
	    
    If colidx.TryGetValue("discount_perc", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _discount_perc = Nothing 'unspecified
        Else
	        ' The decimal read is capped at the setter's upper bound; no lower bound is applied
	        ' here.
	        _discount_perc = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(12,2))
        End If
    End If
	    
    If colidx.TryGetValue("stockgroupno", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _stockgroupno = Nothing 'unspecified
        Else
	        _stockgroupno = reader.GetInt32(ordinal)
        End If
        If _Stockgroup IsNot Nothing AndAlso (_stockgroupno Is Nothing OrElse _Stockgroup.__primarykey <> _stockgroupno) Then _Stockgroup = Nothing
    End If
	    
    If colidx.TryGetValue("customerno", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            _customerno = Nothing 'unspecified
        Else
	        _customerno = reader.GetInt32(ordinal)
        End If
        If _Customer IsNot Nothing AndAlso (_customerno Is Nothing OrElse _Customer.__primarykey <> _customerno) Then _Customer = Nothing
    End If
	    
End Sub
#End Region

End Class
End Namespace
