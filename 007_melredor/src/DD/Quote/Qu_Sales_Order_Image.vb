' Maps one row of QU_SALES_ORDER_IMAGE to an object with an integer primary key and two nullable
' foreign keys, one to a sales order and one to a document image. Each key setter passes the value
' through PropertyModify, checks through the context _ddx that the referenced row exists, drops
' the cached related object and raises PropertyHasChanged. Related objects are loaded on request
' by the load methods, or on first read of the navigation property when __AutoLoad is set. The set
' methods assign an object and its key together. Rows are filled from a dictionary or a data
' reader by column name and written back out as a dictionary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.DD.Common

Namespace DD.Quote

''' <summary>
''' Only the three DataMember key properties are serialized; table metadata and navigation objects
''' are marked IgnoreDataMember.
''' </summary>
<DataContract> _
<Serializable> _
Public Class Qu_Sales_Order_Image
Inherits DDbase
  Public Sub New()
  End Sub
  
  <IgnoreDataMember> _
  Public Overrides ReadOnly Property __table() As String
    Get 
      Return "QU_SALES_ORDER_IMAGE"
    End Get
  End Property

  ''' <summary>
  ''' Reads and writes go through salesorderimageno, so setting the key via the base class takes the
  ''' same PropertyModify and change-notification path.
  ''' </summary>
  <IgnoreDataMember> _
  Public Overrides Property __primarykey As Object
    Get 
      Return salesorderimageno
    End Get
    Set(ByVal value As Object)
      salesorderimageno = value
    End Set
  End Property
  
  <IgnoreDataMember> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get 
      Return "salesorderimageno"
    End Get
  End Property
  
  ''' <summary>
  ''' The key as text; an unset key gives "0".
  ''' </summary>
  Public ReadOnly Property salesorderimageno_NiceID As String
    Get 
      Return salesorderimageno.ToString()
    End Get
  End Property
  
  Private _salesorderimageno As Integer
  
  ''' <summary>
  '''  primary key
  ''' </summary>
  ''' <value>Primary key data type is Integer</value>
  ''' <returns>Integer</returns>  
  <DataMember> _  
  Public Overridable Property salesorderimageno() As Integer
    Get 
      Return _salesorderimageno
    End Get
    Set(ByVal value As Integer)
      Dim chg As Boolean = False
      ' PropertyModify may replace the value before comparison, so the value compared and stored
      ' is the returned one, not the one assigned.
      value = PropertyModify("salesorderimageno", value)
      ' Notification fires only on a real change, so assigning the current value again raises
      ' nothing.
      If _salesorderimageno <> value Then chg=True
      If chg = true Then
        _salesorderimageno = value
        PropertyHasChanged("salesorderimageno")
      End If
    End Set
  End Property
  
  Private _salesorderno? As Integer
  
  ''' <summary>
  ''' Resolves into the object QU_SALES_ORDER
  ''' </summary>
  ''' <value>Property data type is Integer?</value>
  ''' <returns>Integer?</returns>  
  <DataMember> _  
  Public Overridable Property salesorderno() As Integer?
    Get 
      Return _salesorderno
    End Get
    Set(ByVal value As Integer?)
      Dim chg As Boolean = False
      ' A key of 0 is treated as no reference: assigning 0 stores Nothing, so 0 never reaches the
      ' existence check.
      If value IsNot Nothing andalso value = 0 Then value = nothing
      value = PropertyModify("salesorderno", value)
      ' Nullable-aware change test: Nothing to 5 and 5 to Nothing count as changes; 5 to 5 and
      ' Nothing to Nothing do not.
      If _salesorderno IsNot Nothing then
        If value Is Nothing OrElse value <> _salesorderno Then chg=True
      ElseIf value IsNot Nothing Then
        chg=True
      End If
      If chg = true Then
        ' The existence check runs only with a context that is not loading, __checkForeignExists
        ' on and a non-null value. An unknown key throws before any field changes, so the old key
        ' and cached object stay.
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Quote.Qu_Sales_Order)(value) Then
          Throw New DatabaseNotFoundException(string.format("QU_SALES_ORDER #{0} Does Not Exist In Database [Qu_Sales_Order_Image]", value))
        End If
        ' Clears the cached order so the next access loads the row for the new key rather than the
        ' old one.
        _Salesorder = Nothing
        _salesorderno = value
        PropertyHasChanged("salesorderno")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' A null key yields Nothing without any load. Otherwise, an unloaded order is fetched here when
  ''' __AutoLoad is on; when it is off, loadSalesorder must be called first.
  ''' </summary>
  <JsonIgnore, IgnoreDataMember, Browsable(true)> _  
  Public Overridable ReadOnly Property Salesorder() As Global.melredor.Quote.Qu_Sales_Order
    Get 
      If _salesorderno Is Nothing Then Return Nothing
      If _Salesorder Is Nothing Then
        If __AutoLoad Then
          loadSalesorder()
        Else
          Throw New Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
        End If
      End If
      Return _Salesorder
    End Get
  End Property

  Public ReadOnly Property salesorderno_NiceID As String
    Get
      If salesorderno Is nothing Then Return Nothing
      
      Dim ob As Integer? = salesorderno
      Return ob.ToString()
    End Get
  End Property

  Public Function isloadedSalesorder() As Boolean
    If _Salesorder Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadSalesorder()
    _Salesorder = nothing
  End Sub
    
  ''' <summary>
  ''' With no context, this returns quietly under __AutoLoad, leaving the navigation property to
  ''' return Nothing, and throws otherwise. It fetches when nothing is loaded, when reload is True,
  ''' or when the loaded order's key differs from the current key. The cached flag chooses
  ''' LoadCached over Load.
  ''' </summary>
  Public Sub loadSalesorder(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
      If not __AutoLoad Then Throw new Exception("_ddx DataContext not set - loadSalesorder")
      Exit Sub
    End If    
    If _salesorderno Is Nothing Then
      _Salesorder = nothing
      Return
    End If
    If _Salesorder Is Nothing OrElse reload OrElse _Salesorder.__primarykey <> _salesorderno Then
      If cached Then
        _Salesorder = ddx.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order)(_salesorderno)
      Else
        _Salesorder = ddx.Load(Of Global.melredor.Quote.Qu_Sales_Order)(_salesorderno)
      End If
    End If
    
  End Sub
  
  
  Private _Salesorder As Global.melredor.Quote.Qu_Sales_Order = Nothing
  
  ''' <summary>
  ''' Sets object and key together, skipping PropertyModify and the existence check. The key comes
  ''' from ob.__primarykey via Convert.ToInt32, and passing Nothing clears the key.
  ''' </summary>
  Public Sub setSalesorder(ob As Global.melredor.Quote.Qu_Sales_Order)
    Dim chg As Boolean
    If isloadedSalesorder() Then
      chg = (Salesorder IsNot ob)
    Else
      chg = true
    End If
    _Salesorder = ob
    If ob Is Nothing Then
     _salesorderno = Nothing
    ElseIf _salesorderno IsNot nothing AndAlso _salesorderno = ob.__primarykey
      chg = false
    Else
      _salesorderno = Convert.ToInt32(ob.__primarykey)
      chg = true
    End If
    If chg Then PropertyHasChanged("salesorderno")
  End Sub
  
  Private _docimgno? As Integer
  
  ''' <summary>
  ''' Resolves into the object C_DOCUMENT_IMAGE
  ''' </summary>
  ''' <value>Property data type is Integer?</value>
  ''' <returns>Integer?</returns>  
  <DataMember> _  
  Public Overridable Property docimgno() As Integer?
    Get 
      Return _docimgno
    End Get
    Set(ByVal value As Integer?)
      Dim chg As Boolean = False
      ' Same rules as salesorderno: 0 becomes Nothing, and unknown keys throw when checking is
      ' active.
      If value IsNot Nothing andalso value = 0 Then value = nothing
      value = PropertyModify("docimgno", value)
      If _docimgno IsNot Nothing then
        If value Is Nothing OrElse value <> _docimgno Then chg=True
      ElseIf value IsNot Nothing Then
        chg=True
      End If
      If chg = true Then
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then
          Throw New DatabaseNotFoundException(string.format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Qu_Sales_Order_Image]", value))
        End If
        ' Clears the cached image so it is reloaded for the new key.
        _Docimg = Nothing
        _docimgno = value
        PropertyHasChanged("docimgno")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Same lazy rules as Salesorder: a null key gives Nothing, and without __AutoLoad the image must
  ''' be loaded with loadDocimg first.
  ''' </summary>
  <IgnoreDataMember, JsonIgnore, Browsable(true)> _  
  Public Overridable ReadOnly Property Docimg() As Global.melredor.Common.C_Document_Image
    Get 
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

  Public ReadOnly Property docimgno_NiceID As String
    Get
      If docimgno Is nothing Then Return Nothing
      
      Dim ob As Integer? = docimgno
      Return ob.ToString()
    End Get
  End Property

  Public Function isloadedDocimg() As Boolean
    If _Docimg Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadDocimg()
    _Docimg = nothing
  End Sub
    
  ''' <summary>
  ''' Mirrors loadSalesorder: it fetches only when nothing is loaded, reload is requested or the
  ''' loaded image's key differs.
  ''' </summary>
  Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then
      If not __AutoLoad Then Throw new Exception("_ddx DataContext not set - loadDocimg")
      Exit Sub
    End If    
    If _docimgno Is Nothing Then
      _Docimg = nothing
      Return
    End If
    If _Docimg Is Nothing OrElse reload OrElse _Docimg.__primarykey <> _docimgno Then
      If cached Then
        _Docimg = ddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)
      Else
        _Docimg = ddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
      End If
    End If
    
  End Sub
  
  
  Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing
  
  ''' <summary>
  ''' Assigns image and key together without the existence check; a matching key raises no event.
  ''' </summary>
  Public Sub setDocimg(ob As Global.melredor.Common.C_Document_Image)
    Dim chg As Boolean
    If isloadedDocimg() Then
      chg = (Docimg IsNot ob)
    Else
      chg = true
    End If
    _Docimg = ob
    If ob Is Nothing Then
     _docimgno = Nothing
    ElseIf _docimgno IsNot nothing AndAlso _docimgno = ob.__primarykey
      chg = false
    Else
      _docimgno = Convert.ToInt32(ob.__primarykey)
      chg = true
    End If
    If chg Then PropertyHasChanged("docimgno")
  End Sub
  
  ''' <summary>
  ''' Names accepted by _SanitizeDictionary, with their expected types; a new dictionary is built on
  ''' every call.
  ''' </summary>
  Private shared Function _Fields() As Dictionary(Of String, Type)
    Dim dict As New Dictionary(Of String, Type)(3)
    dict("salesorderimageno") = GetType(Integer)
    dict("salesorderno") = GetType(Integer?)
    dict("Salesorder") = GetType(Integer?)
    dict("docimgno") = GetType(Integer?)
    dict("Docimg") = GetType(Integer?)
    Return dict
  End Function
  
  ''' <summary>
  ''' Shared, so a dictionary can be prepared before any instance exists; the work is done by the
  ''' inherited SanitizeDictionary using this class's field list.
  ''' </summary>
  Public shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return SanitizeDictionary(_Fields(), dict)
  End Function

  ''' <summary>
  ''' Writes backing fields directly: no PropertyModify, no change events, no existence check, and
  ''' cached related objects are not cleared. A missing key leaves its field as it was. DBNull
  ''' becomes 0 for the primary key and Nothing for the foreign keys.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
    If sanitize Then dict = _SanitizeDictionary(dict)
    Dim oval As Object = Nothing
    if dict.TryGetValue("salesorderimageno", oval) Then
      If oval Is DbNull.Value Then
        _salesorderimageno = 0
      Else
        _salesorderimageno = CInt(oval)
      End If
    End If
    If dict.TryGetValue("salesorderno", oval) Then
      If oval Is DbNull.Value Then
        _salesorderno = Nothing
      Else
        ' DirectCast needs a boxed Integer or Nothing; a Long would throw. Unlike the setter, 0 is
        ' stored as is.
        _salesorderno = DirectCast(oval, Integer?)
      End If
    End If
    If dict.TryGetValue("docimgno", oval) Then
      If oval Is DbNull.Value Then
        _docimgno = Nothing
      Else
        _docimgno = DirectCast(oval, Integer?)
      End If
    End If
  End Sub
  
  ''' <summary>
  ''' Null foreign keys are written as Nothing, not DBNull, and _FromDictionary reads Nothing back
  ''' as Nothing.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(3)
    dict("salesorderimageno") = _salesorderimageno
    dict("salesorderno") = _salesorderno
    dict("docimgno") = _docimgno
    Return dict
  End Function

  ''' <summary>
  ''' colidx maps column names to reader ordinals. A column absent from the result set leaves its
  ''' field untouched. GetInt32 needs 32-bit integer columns, and, as in _FromDictionary, setters
  ''' and events are bypassed.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim tmp As Integer = 0
    If colidx.TryGetValue("salesorderimageno", tmp) Then
      If reader.IsDBNull(tmp) 
        _salesorderimageno = 0
      Else
        _salesorderimageno = reader.GetInt32(tmp)
      End If
    End If
    If colidx.TryGetValue("salesorderno", tmp) Then
      If reader.IsDBNull(tmp) 
        _salesorderno = Nothing
      Else
        _salesorderno = reader.GetInt32(tmp)
      End If
    End If
    If colidx.TryGetValue("docimgno", tmp) Then
      If reader.IsDBNull(tmp) 
        _docimgno = Nothing
      Else
        _docimgno = reader.GetInt32(tmp)
      End If
    End If
  End Sub
End Class
End Namespace
