' Maps one row of the QU_SALES_ORDER_SERIAL table to an object holding a serial string and two
' optional foreign keys, one to a sales order detail and one to an invoice. Each setter passes the
' value through PropertyModify and calls PropertyHasChanged only when the stored field really
' changes, and the two key setters can also check that the referenced row exists. Related objects
' are cached apart from their keys. The load methods fetch them from the _ddx context, and the set
' methods assign them while keeping key and object in step. The dictionary and data-reader
' routines read and write the backing fields directly, skipping the setters.
Option Explicit On

Imports melredor.utils
Imports melredor.DD.Invoice
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Collections.Concurrent
Imports Newtonsoft.Json

Namespace DD.Quote

<System.Serializable()> <DataContract()> Public Class Qu_Sales_Order_Serial : Inherits DDbase

    Private _salesorderserialno As Integer
    Private _salesorderdetailno As Integer?
    ''' <summary>
    ''' Cached related object for _salesorderdetailno; Nothing means not loaded, and the
    ''' salesorderdetailno setter clears it whenever the key changes.
    ''' </summary>
    Private _Salesorderdetail As Global.melredor.Quote.Qu_Sales_Order_Detail = Nothing
    Private _serial As String
    Private _invoiceno As Integer?
    Private _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing

    Public Sub New()
    End Sub

#Region "Properties"

    <IgnoreDataMember> _
       Public Overrides ReadOnly Property __table() As String
        Get
            Return "QU_SALES_ORDER_SERIAL"
        End Get
    End Property
	
	''' <summary>
	''' Setting the key goes through the salesorderserialno setter, so an Object value is converted
	''' to Integer there and gets the same PropertyModify and notification handling.
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			Return salesorderserialno
		End Get
		Set(ByVal value As Object)
			salesorderserialno = value
		End Set
	End Property
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "salesorderserialno"
		End Get
	End Property
	
	' NICE ID
    Public ReadOnly Property salesorderserialno_NiceID() As String
        Get
			Return salesorderserialno.ToString
        End Get
    End Property
    <DataMember()> Public Overridable Property salesorderserialno() As Integer
        Get
            Return _salesorderserialno
        End Get
        Set(ByVal Value As Integer)
            Dim notifychange As Boolean = False

            ' PropertyModify runs before the comparison, so its result, not the raw argument,
            ' decides whether anything changed; assigning the same number again raises no
            ' notification.
            Value = PropertyModify("salesorderserialno", Value)

            If _salesorderserialno <> Value Then notifychange = True

            If notifychange Then
                _salesorderserialno = Value
                PropertyHasChanged("salesorderserialno")
            End If
        End Set
    End Property


    <DataMember()> Public Overridable Property salesorderdetailno() As Integer?
        Get
            Return _salesorderdetailno
        End Get
        Set(ByVal Value As Integer?)
            Dim notifychange As Boolean = False

            ' A key of 0 counts as no reference, so 0 and Nothing both store Nothing; for example,
            ' assigning 0 to a field holding 12 clears it and notifies.
            If Value Is Nothing OrElse Value = 0 Then
                Value = Nothing
            End If
            Value = PropertyModify("salesorderdetailno", Value)
            If Value Is Nothing Then
                If _salesorderdetailno IsNot Nothing Then notifychange = True
            ElseIf Not Value.Equals(_salesorderdetailno) Then
                notifychange = True
            End If

            If notifychange Then
                ' The existence lookup runs only with a context attached, a non-null value, the
                ' context not loading and __checkForeignExists on; an unknown key then throws
                ' before any field is touched.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso _ddx._loading = False AndAlso __checkForeignExists AndAlso Me._ddx.Exists(Of Global.melredor.Quote.Qu_Sales_Order_Detail)(Value) = False Then
                    Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER_DETAIL #{0} Does Not Exist In Database [Qu_Sales_Order_Serial]", Value))
                End If
                ' Dropping the cached object makes the next Salesorderdetail access or
                ' loadSalesorderdetail call fetch the row for the new key.
                _Salesorderdetail = Nothing
                _salesorderdetailno = Value
                PropertyHasChanged("salesorderdetailno")
            End If
        End Set
    End Property


    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Salesorderdetail() As Global.melredor.Quote.Qu_Sales_Order_Detail
		Get
			' With no key this is Nothing without touching the context. With a key but nothing
			' cached, it loads when __AutoLoad is on and otherwise throws, so callers must run
			' loadSalesorderdetail first. Under __AutoLoad with no context attached, loading
			' returns quietly and the result is Nothing.
			If _salesorderdetailno Is Nothing Then Return Nothing
			If _Salesorderdetail Is Nothing Then
				If __AutoLoad Then
                    loadSalesorderdetail
				Else
					Throw New Exception("Attempted to access Salesorderdetail before calling loadSalesorderdetail [QU_SALES_ORDER_DETAIL]")
				End If
			End If
			Return _Salesorderdetail
		End Get
	End Property
    
		' NICE ID
    Public ReadOnly Property salesorderdetailno_NiceID() As String
        Get
            If salesorderdetailno Is Nothing Then Return Nothing
              
			Return salesorderdetailno.ToString
        End Get
    End Property
    Public Function isloadedSalesorderdetail() As Boolean
		If _Salesorderdetail Is Nothing Then Return False Else Return True
	End Function
	Public Sub unloadSalesorderdetail()
		_Salesorderdetail = Nothing
	End Sub
	''' <summary>
	''' Fills _Salesorderdetail for the current key: cached picks LoadCached over Load, and reload
	''' forces a fetch even when an object is already held.
	''' </summary>
	Public Sub loadSalesorderdetail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim context As MelreDorContext = _ddx
		If context Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadSalesorderdetail")
		End If
		If Me._salesorderdetailno Is Nothing Then _Salesorderdetail = Nothing: Return
		' A held object is kept only when reload is False and its primary key still equals
		' _salesorderdetailno; a mismatch falls through and refetches.
		If Not _Salesorderdetail Is Nothing Then
			If reload = False Then

				If _Salesorderdetail Is Nothing OrElse _Salesorderdetail.__primarykey <> _salesorderdetailno Then
				Else
					Return
				End If

			End If
		End If
		
		If cached Then
			_Salesorderdetail = context.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order_Detail)(_salesorderdetailno)
		Else
			_Salesorderdetail = context.Load(Of Global.melredor.Quote.Qu_Sales_Order_Detail)(_salesorderdetailno)
		End If

	End Sub
    ''' <summary>
    ''' Assigns the related object and its key together by writing the fields directly, so
    ''' PropertyModify and the existence check in the salesorderdetailno setter do not run.
    ''' </summary>
    Public Sub setSalesorderdetail(ByVal ob As Global.melredor.Quote.Qu_Sales_Order_Detail)
        Dim ischanged = False
        If Me.isloadedSalesorderdetail Then
            ' it's a new object
            If Me.Salesorderdetail IsNot ob Then
                ischanged = True
            Else
                ischanged = False
            End If
        Else
            ischanged = True
        End If

        _Salesorderdetail = ob

        ' Set primary id
        If ob Is Nothing Then
            ' Passing Nothing clears the key, and notification follows the object comparison
            ' above: it fires if no object was loaded or the loaded one was a different instance.
            _salesorderdetailno = Nothing
        Else
            ' For a non-null object only the key decides: the same key as stored raises no
            ' notification even for a different instance, while a new key, e.g. 7 replacing 5, is
            ' stored and notified.
            If _salesorderdetailno IsNot Nothing AndAlso _salesorderdetailno = ob.__primarykey Then
                ischanged = False
            Else
                _salesorderdetailno = Convert.ToInt32(ob.__primarykey)
                ischanged = True
            End If
        End If

        If ischanged Then
            PropertyHasChanged("salesorderdetailno")
        End If
    End Sub
    
	<DataMember()> Public Overridable Property serial() As String
		Get
			Return _serial
		End Get
		Set(ByVal Value As String)
			Dim notifychange As Boolean = False
			' Strings over 50 characters keep their first 50, and the cut alone marks a change, so
			' PropertyHasChanged fires even if the shortened text equals the stored value.
			If Value IsNot Nothing AndAlso Value.Length > 50 Then
				Value = Value.Substring(0,50)
				notifychange = True
			End If
			Value = PropertyModify("serial", Value)
			If Value Is Nothing Then
				If _serial IsNot Nothing Then notifychange = True
			ElseIf Not Value.Equals(_serial) Then
				notifychange = True
			End If

			If notifychange Then
				_serial = Value
				PropertyHasChanged("serial")
			End If
		End Set
	End Property
	

    <DataMember()> Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(ByVal Value As Integer?)
            Dim notifychange As Boolean = False

            ' Same rules as salesorderdetailno: 0 becomes Nothing, and a non-null key is checked
            ' against INV_INVOICE when an attached, non-loading context and __checkForeignExists
            ' allow it.
            If Value Is Nothing OrElse Value = 0 Then
                Value = Nothing
            End If
            Value = PropertyModify("invoiceno", Value)
            If Value Is Nothing Then
                If _invoiceno IsNot Nothing Then notifychange = True
            ElseIf Not Value.Equals(_invoiceno) Then
                notifychange = True
            End If

            If notifychange Then
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso _ddx._loading = False AndAlso __checkForeignExists AndAlso Me._ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(Value) = False Then
                    Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Qu_Sales_Order_Serial]", Value))
                End If
                _Invoice = Nothing
                _invoiceno = Value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Behaves like Salesorderdetail: Nothing without a key, an automatic load under __AutoLoad,
    ''' and otherwise an exception until loadInvoice has run.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Invoice() As Global.melredor.Invoice.Inv_Invoice
		Get
			If _invoiceno Is Nothing Then Return Nothing
			If _Invoice Is Nothing Then
				If __AutoLoad Then
                    loadInvoice()
				Else
					Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
				End If
			End If
			Return _Invoice
		End Get
	End Property
    
		' NICE ID
    Public ReadOnly Property invoiceno_NiceID() As String
        Get
            If invoiceno Is Nothing Then Return Nothing
              
			Return invoiceno.ToString
        End Get
    End Property
    Public Function isloadedInvoice() As Boolean
		If _Invoice Is Nothing Then Return False Else Return True
	End Function
	Public Sub unloadInvoice()
		_Invoice = Nothing
	End Sub
	Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim context As MelreDorContext = _ddx
		If context Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadInvoice")
		End If
		If Me._invoiceno Is Nothing Then _Invoice = Nothing: Return
		If Not _Invoice Is Nothing Then
			If reload = False Then

				If _Invoice Is Nothing OrElse _Invoice.__primarykey <> _invoiceno Then
				Else
					Return
				End If

			End If
		End If
		
		If cached Then
			_Invoice = context.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
		Else
			_Invoice = context.Load(Of Global.melredor.Invoice.Inv_Invoice)(_invoiceno)
		End If

	End Sub
    ''' <summary>
    ''' Mirrors setSalesorderdetail: object and key are written directly, and a non-null object
    ''' notifies only when its key differs from _invoiceno.
    ''' </summary>
    Public Sub setInvoice(ByVal ob As Global.melredor.Invoice.Inv_Invoice)
        Dim ischanged = False
        If Me.isloadedInvoice Then
            ' it's a new object
            If Me.Invoice IsNot ob Then
                ischanged = True
            Else
                ischanged = False
            End If
        Else
            ischanged = True
        End If

        _Invoice = ob

        ' Set primary id
        If ob Is Nothing Then
            _invoiceno = Nothing
        Else
            If _invoiceno IsNot Nothing AndAlso _invoiceno = ob.__primarykey Then
                ischanged = False
            Else
                _invoiceno = Convert.ToInt32(ob.__primarykey)
                ischanged = True
            End If
        End If

        If ischanged Then
            PropertyHasChanged("invoiceno")
        End If
    End Sub
    

#End Region
	

#Region "Datatable Routines"
    ''' <summary>
    ''' Field names with their expected types, handed to SanitizeDictionary. Besides the four
    ''' columns, it lists the Salesorderdetail and Invoice names, typed as nullable Integer like
    ''' their keys.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(4)
        ret.Add("salesorderserialno", GetType(Integer))
        ret.Add("salesorderdetailno", GetType(Integer?))
        ret.Add("Salesorderdetail", GetType(Integer?))
        ret.Add("serial", GetType(String))
        ret.Add("invoiceno", GetType(Integer?))
        ret.Add("Invoice", GetType(Integer?))


        Return ret
    End Function
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Copies values into the backing fields without the setters, so no notification, truncation,
    ''' 0-to-Nothing mapping or existence check happens, and cached related objects stay as they
    ''' were. Keys absent from dict leave their field unchanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim elem As Object = Nothing
        ' DBNull maps to 0 for the primary key, Nothing for the nullable keys and vbNullString for
        ' serial; any other value must convert with CType or an exception is thrown.
        If dict.TryGetValue("salesorderserialno", elem) Then If elem Is DBNull.Value Then _salesorderserialno = 0 Else _salesorderserialno = CType(elem, Integer)
        If dict.TryGetValue("salesorderdetailno", elem) Then If elem Is DBNull.Value Then _salesorderdetailno = Nothing Else _salesorderdetailno = CType(elem, Integer?)
        If dict.TryGetValue("serial", elem) Then If elem Is DBNull.Value Then _serial = vbNullString Else _serial = CType(elem, String)
        If dict.TryGetValue("invoiceno", elem) Then If elem Is DBNull.Value Then _invoiceno = Nothing Else _invoiceno = CType(elem, Integer?)

    End Sub
    ''' <summary>
    ''' Emits only the four stored columns, not the related objects; empty nullable keys are added
    ''' as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(4)
        ret.Add("salesorderserialno", _salesorderserialno)
        ret.Add("salesorderdetailno", _salesorderdetailno)
        ret.Add("serial", _serial)
        ret.Add("invoiceno", _invoiceno)


        Return ret
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns missing from it are skipped, so
    ''' their fields keep their values. Non-null key columns are read with GetInt32, so they must
    ''' hold 32-bit integers.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("salesorderserialno", i) Then If reader.IsDBNull(i) Then _salesorderserialno = 0 Else _salesorderserialno = reader.GetInt32(i)
        If colidx.TryGetValue("salesorderdetailno", i) Then If reader.IsDBNull(i) Then _salesorderdetailno = Nothing Else _salesorderdetailno = reader.GetInt32(i)
        If colidx.TryGetValue("serial", i) Then If reader.IsDBNull(i) Then _serial = vbNullString Else _serial = reader.GetString(i)
        If colidx.TryGetValue("invoiceno", i) Then If reader.IsDBNull(i) Then _invoiceno = Nothing Else _invoiceno = reader.GetInt32(i)

    End Sub
#End Region
	
End Class
End Namespace
