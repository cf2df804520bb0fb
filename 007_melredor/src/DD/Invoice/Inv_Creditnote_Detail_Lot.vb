' Maps one row of the INV_CREDITNOTE_DETAIL_LOT table onto a DDbase entity. The row holds an
' integer key, two nullable foreign keys (to a credit note detail and to a stock lot), a lot
' reference string and a decimal quantity. Each public setter passes its value through
' PropertyModify, compares the result with the stored field and calls PropertyHasChanged only on a
' real change. The foreign-key setters also check through the _ddx context that the target row
' exists, and they drop any cached related object. Related objects load lazily through the
' navigation properties or explicitly through the load methods. Bulk population from dictionaries
' or data readers writes the private fields directly.
Imports System.Runtime.Serialization

Namespace DD.Invoice
<Serializable(), DataContract()> _
Public Class Inv_Creditnote_Detail_Lot
	Inherits DDbase
	
	Sub New() 
    End Sub

    <IgnoreDataMember()>
	Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_CREDITNOTE_DETAIL_LOT"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return creditnotedetaillotno
        End Get
        Set(ByVal value) 
            creditnotedetaillotno = value
        End Set
    End Property

    <IgnoreDataMember()> 
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "creditnotedetaillotno"
        End Get
    End Property


    Public ReadOnly Property creditnotedetaillotno_NiceID() As String
        Get
            Return creditnotedetaillotno.ToString()
        End Get
    End Property
    Private _creditnotedetaillotno As Integer
    <DataMember()>
    Public Overridable Property creditnotedetaillotno As Integer
        Get
            Return _creditnotedetaillotno
        End Get
        set(byval value As Integer)
            
            ' PropertyModify may replace the incoming value, and the equality test uses its
            ' result. If that result matches the stored key, the setter exits without notifying.
            value = PropertyModify("creditnotedetaillotno", value)
            If _creditnotedetaillotno = value Then Exit Property
            _creditnotedetaillotno = value
            PropertyHasChanged("creditnotedetaillotno")
            
        End Set
    End Property

    Private _creditnotedetailno As Integer?
    <DataMember()>
    Public Overridable Property creditnotedetailno As Integer?
        Get
            Return _creditnotedetailno
        End Get
        set(byval value As Integer?)
            ' In VB, Nothing+0 evaluates to 0, so a key of 0 is stored as no reference. Setting 0
            ' clears the foreign key exactly like setting Nothing.
            If value.HasValue AndAlso value = Nothing+0 Then
                value = Nothing
            End If
            Dim _changed As Boolean = False
            
            value = PropertyModify("creditnotedetailno", value)
            ' A change is a move between null and non-null, or between two different values. For
            ' example, stored 12 and new 12 exits silently, while stored Nothing and new 12
            ' continues.
            If Not value.HasValue Then
            	If _creditnotedetailno.HasValue Then 
                    _changed = True
                End IF
            Else
            	If Not value.Equals(_creditnotedetailno) Then
                    _changed = True
            	End If
            End If
                        
            If Not _changed Then Exit Property		' UNCHANGED
            If _ddx IsNot Nothing
            	' The existence check runs only for a non-null key, when no load is in progress
            	' and __checkForeignExists is set. A missing row raises DatabaseNotFoundException
            	' before any field is touched, so the old key and cached object stay as they were.
            	If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Creditnote_Detail)(value) Then 
        			Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE_DETAIL #{0} Does Not Exist In Database [Inv_Creditnote_Detail_Lot]",value))
    			End If
    		End If
            
            ' Clearing the cached detail makes the next read of Creditnotedetail fetch the row for
            ' the new key instead of returning the object for the old one.
            _Creditnotedetail = Nothing ' reset object, will autoload

            _creditnotedetailno = value
            PropertyHasChanged("creditnotedetailno")
            
            
        End Set
    End Property
    
	Private _Creditnotedetail As Global.melredor.Invoice.Inv_Creditnote_Detail = Nothing
	<System.ComponentModel.Browsable(True)>
    <IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Creditnotedetail As Global.melredor.Invoice.Inv_Creditnote_Detail
        Get
        	' With no key, the property yields Nothing without touching the data context.
        	If Not _creditnotedetailno.HasValue Then Return Nothing 'default value
            
        	' When no object is cached, __AutoLoad decides between loading now and throwing. With
        	' autoload on but no context, loadCreditnotedetail exits quietly and this getter
        	' returns Nothing.
        	If _Creditnotedetail Is Nothing Then ' load on demand
        		If __AutoLoad then
        			loadCreditnotedetail()
        		Else
            		Throw New System.Exception("Attempted to access Creditnotedetail before calling loadCreditnotedetail [INV_CREDITNOTE_DETAIL]")
                End If
            End If

            Return _Creditnotedetail
        End Get
        
    End Property

    	Public ReadOnly Property creditnotedetailno_NiceID() As String
    		Get
           	 	If Not creditnotedetailno.HasValue Then Return Nothing
           	 	Return creditnotedetailno.ToString()
        	End Get
    	End Property

    
    Public Function isloadedCreditnotedetail() As Boolean
    	If _Creditnotedetail Is Nothing Then Return False
    	Return True
	End Function
    Public Sub unloadCreditnotedetail() 
        _Creditnotedetail = Nothing
        
        
    End Sub
    ''' <summary>
    ''' Fetches the related detail through the context. Passing reload forces a fresh fetch even
    ''' when the cached object matches, and passing cached selects LoadCached over Load.
    ''' </summary>
    Public Sub loadCreditnotedetail(Optional reload as Boolean = false, Optional cached as Boolean = false)
    	Dim ddx = _ddx
    	' Without a context, autoload mode returns silently so lazy reads yield Nothing; in every
    	' other case the caller gets an exception.
    	If ddx Is Nothing Then
    		If __AutoLoad then
				Exit Sub
			End If
    		Throw New System.Exception("_ddx DataContext not set - loadCreditnotedetail")
    	End If
    		
    	If Not _creditnotedetailno.HasValue Then
    		_Creditnotedetail = Nothing
    		Exit Sub
    	End If
		
    	If _Creditnotedetail IsNot Nothing  Then
    		' The cached object is reused only when reload is false and its primary key equals the
    		' current foreign key. An object left over for a different key is replaced.
    		If _Creditnotedetail IsNot Nothing AndAlso Not reload AndAlso _Creditnotedetail.__primarykey = _creditnotedetailno Then Exit Sub
		End If
		If cached Then 
        			_Creditnotedetail = ddx.LoadCached(of Global.melredor.Invoice.Inv_Creditnote_Detail)(_creditnotedetailno)
		Else
        			_Creditnotedetail = ddx.Load(of Global.melredor.Invoice.Inv_Creditnote_Detail)(_creditnotedetailno)
		End If
    End Sub

    ''' <summary>
    ''' Set the value of Creditnotedetail
    ''' </summary>
	Public Sub setCreditnotedetail(ob As Global.melredor.Invoice.Inv_Creditnote_Detail)
		Dim changed As Boolean
		' This is a first guess at whether anything changed: the same instance as the loaded
		' object means no change, and nothing loaded counts as a change. For a non-null argument,
		' the key comparison below overrides this guess.
		If isloadedCreditnotedetail() Then
			changed = (Not(Creditnotedetail is ob))
		Else
			changed = True
		End If
    	
    	' The object is stored before the key is adjusted. Unlike the creditnotedetailno setter,
    	' this path skips PropertyModify and the existence check.
    	_Creditnotedetail = ob

		' Passing Nothing keeps the earlier flag. It therefore notifies when a different object
		' was loaded, or when none was loaded at all.
		if ob is nothing then
			_creditnotedetailno = Nothing
        Else
    		' Key equality decides the notification. With stored key 7, an object whose key is 7
    		' gives no notification even if it is a different instance; an object with key 9
    		' replaces 7 and notifies.
    		If _creditnotedetailno.HasValue AndAlso _creditnotedetailno = ob.__primarykey 
    			changed = False
    		Else
    			_creditnotedetailno = Convert.ToINT32(ob.__primarykey)
    			changed = True
			End If
    	End If
        If changed then
        	PropertyHasChanged("creditnotedetailno")
        End If
    End Sub

    Private _lot_reference As String
    <DataMember()>
    Public Overridable Property lot_reference As String
        Get
        	Return _lot_reference
        End Get
        set(byval value As String)
        	Dim _changed As Boolean = false
        	' Strings longer than 255 characters are cut to 255, and the cut alone marks the value
        	' as changed. So a 300-character input whose first 255 characters equal the stored
        	' value still raises PropertyHasChanged.
        	If value IsNot Nothing AndAlso value.length > 255
                value = value.Substring(0,255)
                _changed = True
            End If
            value = PropertyModify("lot_reference", value)
        	If value Is Nothing Then
            	If _lot_reference IsNot Nothing Then 
                    _changed = True
                End IF
            Else
            	' String.Equals compares ordinally and is case-sensitive, so "abc" replacing "ABC"
            	' counts as a change.
            	If Not value.Equals(_lot_reference) Then
                    _changed = True
            	End If
            End If
                        
        	If Not _changed Then Exit Property 
            
			_lot_reference = value
            PropertyHasChanged("lot_reference")
        End Set
    End Property
    Private _lotno As Integer?
    <DataMember()>
    Public Overridable Property lotno As Integer?
        Get
            Return _lotno
        End Get
        set(byval value As Integer?)
            ' As with creditnotedetailno, a lot number of 0 is stored as no lot.
            If value.HasValue AndAlso value = Nothing+0 Then
                value = Nothing
            End If
            Dim _changed As Boolean = False
            
            value = PropertyModify("lotno", value)
            If Not value.HasValue Then
            	If _lotno.HasValue Then 
                    _changed = True
                End IF
            Else
            	If Not value.Equals(_lotno) Then
                    _changed = True
            	End If
            End If
                        
            If Not _changed Then Exit Property		' UNCHANGED
            If _ddx IsNot Nothing
            	' Existence is checked against STOCK_LOT under the same conditions that apply to
            	' the credit note detail key.
            	If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Stock.STOCK_LOT)(value) Then 
        			Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Inv_Creditnote_Detail_Lot]",value))
    			End If
    		End If
            
            ' Dropping the cached lot forces the Lot property to load the lot for the new key.
            _Lot = Nothing ' reset object, will autoload

            _lotno = value
            PropertyHasChanged("lotno")
            
            
        End Set
    End Property
    
	Private _Lot As Stock.STOCK_LOT = Nothing
	<System.ComponentModel.Browsable(True)>
    <IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Lot As Stock.STOCK_LOT
        Get
        	If Not _lotno.HasValue Then Return Nothing 'default value
            
        	' Callers running without __AutoLoad must call loadLot first, or this access throws.
        	If _Lot Is Nothing Then ' load on demand
        		If __AutoLoad then
        			loadLot()
        		Else
            		Throw New System.Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
                End If
            End If

            Return _Lot
        End Get
        
    End Property

    	Public ReadOnly Property lotno_NiceID() As String
    		Get
           	 	If Not lotno.HasValue Then Return Nothing
           	 	Return lotno.ToString()
        	End Get
    	End Property

    
    Public Function isloadedLot() As Boolean
    	If _Lot Is Nothing Then Return False
    	Return True
	End Function
    Public Sub unloadLot() 
        _Lot = Nothing
        
        
    End Sub
    ''' <summary>
    ''' Works like loadCreditnotedetail for the stock lot. It exits silently without a context under
    ''' autoload, reuses a cached lot whose key still matches, and chooses Load or LoadCached by the
    ''' cached flag.
    ''' </summary>
    Public Sub loadLot(Optional reload as Boolean = false, Optional cached as Boolean = false)
    	Dim ddx = _ddx
    	If ddx Is Nothing Then
    		If __AutoLoad then
				Exit Sub
			End If
    		Throw New System.Exception("_ddx DataContext not set - loadLot")
    	End If
    		
    	If Not _lotno.HasValue Then
    		_Lot = Nothing
    		Exit Sub
    	End If
		
    	If _Lot IsNot Nothing  Then
    		If _Lot IsNot Nothing AndAlso Not reload AndAlso _Lot.__primarykey = _lotno Then Exit Sub
		End If
		If cached Then 
        			_Lot = ddx.LoadCached(of Stock.STOCK_LOT)(_lotno)
		Else
        			_Lot = ddx.Load(of Stock.STOCK_LOT)(_lotno)
		End If
    End Sub

    ''' <summary>
    ''' Set the value of Lot
    ''' </summary>
	Public Sub setLot(ob As Stock.STOCK_LOT)
		Dim changed As Boolean
		' Follows the same rules as setCreditnotedetail: whether lotno notifies depends on whether
		' the given lot's key equals the stored lotno.
		If isloadedLot() Then
			changed = (Not(Lot is ob))
		Else
			changed = True
		End If
    	
    	_Lot = ob

		if ob is nothing then
			_lotno = Nothing
        Else
    		If _lotno.HasValue AndAlso _lotno = ob.__primarykey 
    			changed = False
    		Else
    			_lotno = Convert.ToINT32(ob.__primarykey)
    			changed = True
			End If
    	End If
        If changed then
        	PropertyHasChanged("lotno")
        End If
    End Sub

    Private _quantity As Decimal
    <DataMember()>
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        set(byval value As Decimal)
            
			' Outside a load, values above the bound MaxValuePrecisionScale gives for precision
			' 18, scale 6 are clamped to it. While _ddx is loading, the raw value is kept.
			if value > MaxValuePrecisionScale(18, 6) AndAlso (_ddx is Nothing OrElse not _ddx._loading) then
        		value = MaxValuePrecisionScale(18, 6)
        	end if
    	
    		' Values below the lower bound are clamped the same way, and PropertyModify then sees
    		' the clamped value.
    		if value < MinValuePrecisionScale(18, 6) AndAlso (_ddx is Nothing OrElse not _ddx._loading) then
    			value = MinValuePrecisionScale(18, 6)
        	end if
            value = PropertyModify("quantity", value)
            If _quantity = value Then Exit Property
            _quantity = value
            PropertyHasChanged("quantity")
            
        End Set
    End Property

	''' <summary>
	''' Maps each column name to its expected type for SanitizeDictionary. The navigation names
	''' Creditnotedetail and Lot are listed as nullable integers next to the key columns.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(5)
		
		dict("creditnotedetaillotno") = GetType(Integer)
		dict("creditnotedetailno") = GetType(Integer?)
		dict("Creditnotedetail") = GetType(INT32?)
		dict("lot_reference") = GetType(String)
		dict("lotno") = GetType(Integer?)
		dict("Lot") = GetType(INT32?)
		dict("quantity") = GetType(Decimal)
		
		return dict
	End Function
	
	Public shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of string, Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

    ''' <summary>
    ''' Fields are written directly, so no truncation, clamping, PropertyModify, existence check or
    ''' change notification happens. Keys absent from the dictionary leave their fields untouched.
    ''' DBNull becomes 0 for the primary key and Nothing for the others, which for quantity means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
    	If sanitize Then dict = _SanitizeDictionary(dict)
		Dim oval As Object = Nothing  'temporary object from dictionary
        If dict.TryGetValue("creditnotedetaillotno", oval) Then
            If IsDbNull(oval) Then
                _creditnotedetaillotno = 0
            Else
                ' Implicit conversion from Object applies here, so an entry that cannot convert to
                ' Integer throws.
                _creditnotedetaillotno = oval
            End If
        End If
        If dict.TryGetValue("creditnotedetailno", oval) Then
            If IsDbNull(oval) Then
                _creditnotedetailno = Nothing
            Else
                _creditnotedetailno = oval
            End If
        End If
        If dict.TryGetValue("lot_reference", oval) Then
            If IsDbNull(oval) Then
                _lot_reference = Nothing
            Else
                _lot_reference = oval
            End If
        End If
        If dict.TryGetValue("lotno", oval) Then
            If IsDbNull(oval) Then
                _lotno = Nothing
            Else
                _lotno = oval
            End If
        End If
        If dict.TryGetValue("quantity", oval) Then
            If IsDbNull(oval) Then
                _quantity = Nothing
            Else
                _quantity = oval
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the raw field values keyed by column name. Null foreign keys and lot_reference stay
    ''' Nothing rather than DBNull, and cached related objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(5)
        dict("creditnotedetaillotno") = _creditnotedetaillotno
        dict("creditnotedetailno") = _creditnotedetailno
        dict("lot_reference") = _lot_reference
        dict("lotno") = _lotno
        dict("quantity") = _quantity
        return dict
    End Function


    ''' <summary>
    ''' Populate properties from Sql Reader using Ordinals (faster)
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim oidx As Integer = 0   ' temporary ordinal from sqlreader

        ' Only columns present in colidx are read, each at its ordinal. As in _FromDictionary,
        ' fields are set directly and no change notification fires.
        If colidx.TryGetValue("creditnotedetaillotno", oidx) Then
            If reader.IsDbNull(oidx) Then
                _creditnotedetaillotno = 0
            Else
                _creditnotedetaillotno = reader.GetInt32(oidx)
            End If
        End If
        If colidx.TryGetValue("creditnotedetailno", oidx) Then
            If reader.IsDbNull(oidx) Then
                _creditnotedetailno = Nothing
            Else
                _creditnotedetailno = reader.GetInt32(oidx)
            End If
        End If
        If colidx.TryGetValue("lot_reference", oidx) Then
            If reader.IsDbNull(oidx) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(oidx)
            End If
        End If
        If colidx.TryGetValue("lotno", oidx) Then
            If reader.IsDbNull(oidx) Then
                _lotno = Nothing
            Else
                _lotno = reader.GetInt32(oidx)
            End If
        End If
        If colidx.TryGetValue("quantity", oidx) Then
            If reader.IsDbNull(oidx) Then
                _quantity = Nothing
            Else
                ' Values read from the database are capped at the precision 18, scale 6 upper
                ' bound before being stored.
                _quantity = Math.Min(reader.GetDecimal(oidx),MaxValuePrecisionScale(18, 6))
            End If
        End If
    End Sub

End Class
End Namespace
