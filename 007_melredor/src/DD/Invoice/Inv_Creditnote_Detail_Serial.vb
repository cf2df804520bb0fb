' Maps one row of the INV_CREDITNOTE_DETAIL_SERIAL table onto a DDbase entity. The row holds an
' integer key, a nullable foreign key to a credit note detail and a serial number string. Setters
' run PropertyModify, compare with the stored field and call PropertyHasChanged only on a real
' change. The foreign-key setter also verifies the target exists through _ddx and clears the
' cached detail object so it reloads lazily. Dictionary and data-reader population write the
' private fields directly, without those setter rules.
Imports System.Runtime.Serialization

Namespace DD.Invoice
<Serializable(), DataContract()> _
Public Class Inv_Creditnote_Detail_Serial
	Inherits DDbase
	
	Sub New() 
    End Sub

    <IgnoreDataMember()>
	Public Overrides ReadOnly Property __table() As String
        Get
            Return "INV_CREDITNOTE_DETAIL_SERIAL"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            ' Access is routed through the creditnotedetailserialno property, so key assignment
            ' still passes through PropertyModify and notifies on change.
            Return creditnotedetailserialno
        End Get
        Set(ByVal value) 
            creditnotedetailserialno = value
        End Set
    End Property

    <IgnoreDataMember()> 
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "creditnotedetailserialno"
        End Get
    End Property


    Public ReadOnly Property creditnotedetailserialno_NiceID() As String
        Get
            Return creditnotedetailserialno.ToString()
        End Get
    End Property
    Private _creditnotedetailserialno As Integer
    <DataMember()>
    Public Overridable Property creditnotedetailserialno As Integer
        Get
            Return _creditnotedetailserialno
        End Get
        set(byval value As Integer)
            
            value = PropertyModify("creditnotedetailserialno", value)
            If _creditnotedetailserialno = value Then Exit Property
            _creditnotedetailserialno = value
            PropertyHasChanged("creditnotedetailserialno")
            
        End Set
    End Property

    Private _creditnotedetailno As Integer?
    <DataMember()>
    Public Overridable Property creditnotedetailno As Integer?
        Get
            Return _creditnotedetailno
        End Get
        set(byval value As Integer?)
            ' Because Nothing+0 evaluates to 0, a detail number of 0 is stored as no reference.
            If value.HasValue AndAlso value = Nothing+0 Then
                value = Nothing
            End If
            Dim _changed As Boolean = False
            
            value = PropertyModify("creditnotedetailno", value)
            ' For example, stored 5 and new 5 exits silently, while stored 5 and new Nothing
            ' counts as a change.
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
            	' A non-null key must exist as an INV_CREDITNOTE_DETAIL row unless loading is in
            	' progress or __checkForeignExists is off. On failure the exception leaves the old
            	' key in place.
            	If value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Creditnote_Detail)(value) Then 
        			Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE_DETAIL #{0} Does Not Exist In Database [Inv_Creditnote_Detail_Serial]",value))
    			End If
    		End If
            
            ' The cached detail is cleared so Creditnotedetail loads the row for the new key on
            ' next access.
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
        	If Not _creditnotedetailno.HasValue Then Return Nothing 'default value
            
        	' Without __AutoLoad, reading this before loadCreditnotedetail throws. With autoload
        	' on but no context, the getter returns Nothing.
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
    ''' The reload flag bypasses reuse of a matching cached object. The cached flag picks LoadCached
    ''' instead of Load.
    ''' </summary>
    Public Sub loadCreditnotedetail(Optional reload as Boolean = false, Optional cached as Boolean = false)
    	Dim ddx = _ddx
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
    		' A cached detail is kept only while its primary key still equals _creditnotedetailno
    		' and no reload was requested.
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
		' Starts as changed unless the same instance is already loaded. For non-null objects, the
		' key comparison below decides the final result.
		If isloadedCreditnotedetail() Then
			changed = (Not(Creditnotedetail is ob))
		Else
			changed = True
		End If
    	
    	_Creditnotedetail = ob

		if ob is nothing then
			_creditnotedetailno = Nothing
        Else
    		' If the given detail's key equals the stored key, no notification is raised even for
    		' a different instance. Otherwise the key is converted with Convert.ToInt32, stored,
    		' and creditnotedetailno is notified.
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

    Private _serialno As String
    <DataMember()>
    Public Overridable Property serialno As String
        Get
        	Return _serialno
        End Get
        set(byval value As String)
        	Dim _changed As Boolean = false
        	' Input over 255 characters is cut to 255, and the cut itself flags a change even when
        	' the shortened text equals the stored serial.
        	If value IsNot Nothing AndAlso value.length > 255
                value = value.Substring(0,255)
                _changed = True
            End If
            value = PropertyModify("serialno", value)
        	If value Is Nothing Then
            	If _serialno IsNot Nothing Then 
                    _changed = True
                End IF
            Else
            	If Not value.Equals(_serialno) Then
                    _changed = True
            	End If
            End If
                        
        	If Not _changed Then Exit Property 
            
			_serialno = value
            PropertyHasChanged("serialno")
        End Set
    End Property

	''' <summary>
	''' Supplies column names and types for SanitizeDictionary. The navigation name Creditnotedetail
	''' is listed as a nullable integer.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(3)
		
		dict("creditnotedetailserialno") = GetType(Integer)
		dict("creditnotedetailno") = GetType(Integer?)
		dict("Creditnotedetail") = GetType(INT32?)
		dict("serialno") = GetType(String)
		
		return dict
	End Function
	
	Public shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of string, Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

    ''' <summary>
    ''' Fields are assigned directly without PropertyModify, truncation, existence checks or
    ''' notifications. Missing keys leave their fields unchanged, and DBNull gives 0 for the primary
    ''' key and Nothing otherwise.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
    	If sanitize Then dict = _SanitizeDictionary(dict)
		Dim oval As Object = Nothing  'temporary object from dictionary
        If dict.TryGetValue("creditnotedetailserialno", oval) Then
            If IsDbNull(oval) Then
                _creditnotedetailserialno = 0
            Else
                _creditnotedetailserialno = oval
            End If
        End If
        If dict.TryGetValue("creditnotedetailno", oval) Then
            If IsDbNull(oval) Then
                _creditnotedetailno = Nothing
            Else
                _creditnotedetailno = oval
            End If
        End If
        If dict.TryGetValue("serialno", oval) Then
            If IsDbNull(oval) Then
                _serialno = Nothing
            Else
                _serialno = oval
            End If
        End If
    End Sub

    ''' <summary>
    ''' Produces the raw field values by column name, leaving nulls as Nothing and omitting the
    ''' cached detail object.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(3)
        dict("creditnotedetailserialno") = _creditnotedetailserialno
        dict("creditnotedetailno") = _creditnotedetailno
        dict("serialno") = _serialno
        return dict
    End Function


    ''' <summary>
    ''' Populate properties from Sql Reader using Ordinals (faster)
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim oidx As Integer = 0   ' temporary ordinal from sqlreader

        ' Reads only columns listed in colidx, by ordinal, and assigns fields without raising
        ' change notifications.
        If colidx.TryGetValue("creditnotedetailserialno", oidx) Then
            If reader.IsDbNull(oidx) Then
                _creditnotedetailserialno = 0
            Else
                _creditnotedetailserialno = reader.GetInt32(oidx)
            End If
        End If
        If colidx.TryGetValue("creditnotedetailno", oidx) Then
            If reader.IsDbNull(oidx) Then
                _creditnotedetailno = Nothing
            Else
                _creditnotedetailno = reader.GetInt32(oidx)
            End If
        End If
        If colidx.TryGetValue("serialno", oidx) Then
            If reader.IsDbNull(oidx) Then
                _serialno = Nothing
            Else
                _serialno = reader.GetString(oidx)
            End If
        End If
    End Sub

End Class
End Namespace
