' Represents one CORE_LINK_ASSOC row: a key (assocno), a local id and reference, remote id and
' reference strings, sent and received times, a payload hash, and optional links to an entity
' type, stock item, sales order, invoice, credit note and debtor payment. Rows are filled from a
' database reader or a dictionary, and both write the backing fields directly. Edits made through
' the properties go through normalising steps instead: zero link keys become null, text is cut to
' 255 characters, values pass through PropertyModify, and each real change is reported through
' PropertyHasChanged. Each link key has a matching related object that is held privately and
' loaded lazily through the _ddx context. That object is dropped whenever its key changes, so the
' next access fetches the row for the new key.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Utilities
Imports Newtonsoft.Json

Namespace DD.App
''' <summary>
''' Only members marked DataMember, the column properties, take part in data-contract serialization.
''' The base metadata properties and the loaded related objects carry IgnoreDataMember and stay out.
''' </summary>
<Serializable()> _
  <DataContract()> _
 Public Class Core_Link_Assoc
  Inherits DDbase

#Region "Public Properties"

   ''' <summary>
   ''' Fixed table name that this row type reports through the base class's __table member.
   ''' </summary>
   <IgnoreDataMember()> _
   Public Overrides ReadOnly Property __table As String
      Get
         Return "CORE_LINK_ASSOC"
      End Get
   End Property

  ''' <summary>
  ''' Generic key accessor over assocno. The setter assigns through the assocno property rather than
  ''' the field, so PropertyModify and change notification still apply, and the Object value must
  ''' convert to Integer.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides Property __primarykey As Object
    Get
      Return assocno
    End Get
    Set
		assocno = value
    End Set
  End Property

  ''' <summary>
  ''' Column name paired with __primarykey. It matches the "assocno" key used by the dictionary and
  ''' reader methods below.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return "assocno"
    End Get
  End Property

  'ASSOC_NICEID
  Public ReadOnly Property assocno_NiceID() As String
   Get
     ' Plain decimal text of the key, e.g. key 42 gives "42". A row whose key was never set shows
     ' "0", because Integer defaults to zero.
     Return assocno.ToString()
   End Get
  End Property

  'PRIMARY KEY - INTEGER(4) - Not Required
  Private _assocno As Integer
  <DataMember()> _
  Public Overridable Property assocno() As Integer
    Get
      Return _assocno
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      ' PropertyModify may replace the incoming value, and the comparison below uses its result.
      ' If it returns the current value, nothing is stored and nothing is reported.
      value = PropertyModify("assocno", value)
      ' Storing and notifying happen only on a real change, so assigning the same number twice
      ' reports once.
      If _assocno <> value Then
        changed = True
      End If
      If (changed = True) Then
        _assocno = value
        PropertyHasChanged("assocno")
      End If
    End Set
  End Property

  'INTEGER(4) - Not Required
  Private _entitytypeno As Integer?
  <DataMember()> _
  Public Overridable Property entitytypeno() As Integer?
    Get
      Return _entitytypeno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' Zero means no link. For 0 the test is True and the key becomes Nothing. For Nothing the
      ' comparison yields Nothing, which If treats as False, so the value stays null.
      If value = 0 Then value = Nothing
      value = PropertyModify("entitytypeno", value)
      ' The change test covers both directions. A stored 5 set to null counts as a change, and so
      ' does null set to 5 or 5 set to 6. Null to null and 5 to 5 leave changed False.
      If (Not value.HasValue AndAlso _entitytypeno.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_entitytypeno)) Then
        changed = True
      End If
      If (changed = True) Then
        ' The existence lookup runs only when a context is attached, the new key is non-null, the
        ' context is not loading and __checkForeignExists is on; otherwise the key is accepted
        ' unchecked. A failed lookup throws before any field is touched.
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Core_Link_Entitytype)(value) Then
          Throw New DatabaseNotFoundException(String.Format("CORE_LINK_ENTITYTYPE #{0} Does Not Exist In Database [Core_Link_Assoc]", value))
        End If
        ' Dropping the held object before storing the new key makes the next Entitytype access or
        ' loadEntitytype call fetch the row for the new key.
        _Entitytype = Nothing
        _entitytypeno = value
        PropertyHasChanged("entitytypeno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Lazily loaded entity type row. Nothing means either not loaded yet or no key.
  ''' </summary>
  Private _Entitytype As Core_Link_Entitytype = Nothing
  ''' <summary>
  ''' JsonIgnore and IgnoreDataMember keep the loaded object out of serialized output, so only
  ''' entitytypeno travels with the row.
  ''' </summary>
  <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Entitytype() As Core_Link_Entitytype
   Get
     ' A null key returns Nothing without touching the context. With a key but nothing held,
     ' __AutoLoad decides between loading now and throwing. If auto-load is on but no context is
     ' attached, loadEntitytype returns quietly and this getter still yields Nothing.
     If Not _entitytypeno.HasValue Then
       Return Nothing
     End If
     If (_Entitytype Is Nothing) Then
      If __AutoLoad Then
       loadEntitytype()
      Else
       Throw New Exception("Attempted to access Entitytype before calling loadEntitytype [CORE_LINK_ENTITYTYPE]")
      End If
     End If
     Return _Entitytype
   End Get
   End Property
   'CORE_LINK_ENTITYTYPE_NICEID
   Public ReadOnly Property entitytypeno_NiceID() As String
    Get
      ' Reads through the public property, so key 7 gives "7" and an unset link gives Nothing.
      If Not entitytypeno.HasValue Then Return Nothing
      Dim tval As Integer? = entitytypeno
      return tval.ToString()
    End Get
   End Property

  ''' <summary>
  ''' Reports only whether an object is held, not whether its key still matches entitytypeno.
  ''' </summary>
  Public Function isloadedEntitytype() As Boolean
    If _Entitytype Is Nothing Then Return False
    Return True
  End Function
  ''' <summary>
  ''' Forgets the held object but keeps entitytypeno, so the next access loads it again.
  ''' </summary>
  Public Sub unloadEntitytype()
    _Entitytype = Nothing
  End Sub
  ''' <summary>
  ''' reload forces a fetch even when the held object already matches the key. cached chooses the
  ''' context's LoadCached over Load.
  ''' </summary>
  Public Sub loadEntitytype(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddinstance As MelreDorContext = _ddx
    ' Without a context, the call does nothing under auto-load, which lets the getter fall through
    ' to Nothing. Otherwise it is an error.
    If (ddinstance Is Nothing) Then
      If __AutoLoad Then Exit Sub
      Throw New Exception("_ddx DataContext not set - loadEntitytype")
    End If
    If Not _entitytypeno.HasValue Then
      _Entitytype = Nothing
      Exit Sub
    End If
    ' The held object is kept only when reload is False and its __primarykey equals the current
    ' key; Not binds looser than <>, so the inner test reads as equal keys. Example: a held object
    ' with key 3 and entitytypeno 3 returns early, while entitytypeno 4 fetches again.
    If (Not _Entitytype Is Nothing AndAlso Not reload AndAlso _Entitytype IsNot Nothing) Then
      If Not _Entitytype.__primarykey <> _entitytypeno Then
        Exit Sub
      End If
    End If
    ' Either branch replaces the held object with whatever the context returns for the current
    ' key.
    If cached Then
      _Entitytype = ddinstance.LoadCached(Of Core_Link_Entitytype)(_entitytypeno)
    Else
      _Entitytype = ddinstance.Load(Of Core_Link_Entitytype)(_entitytypeno)
    End If
  End Sub
  ''' <summary>
  ''' Sets the related object and its key together, bypassing the entitytypeno setter.
  ''' PropertyModify, the zero-to-null step and the existence check do not run here.
  ''' </summary>
  Public Sub setEntitytype(ByVal ob As Core_Link_Entitytype)
    Dim changed As Boolean
    ' First guess at whether anything changed: a different instance from the one loaded, or
    ' nothing loaded yet. Reading Entitytype here cannot trigger a load, because
    ' isloadedEntitytype has just confirmed an object is held.
    If isloadedEntitytype() Then
      If Entitytype IsNot ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If
    _Entitytype = ob
    ' Passing Nothing clears the key and keeps the guess above. So clearing a link that was never
    ' loaded reports a change even when the key was already null.
    If ob Is Nothing Then
      _entitytypeno = Nothing
    Else
      ' For a real object the key decides the outcome. If the stored key equals the object's key,
      ' e.g. both 5, nothing is reported even for a different instance. Otherwise the key is taken
      ' through Convert.ToInt32 and a change is reported.
      If _entitytypeno.HasValue AndAlso _entitytypeno = ob.__primarykey Then
        changed = False
      Else
        _entitytypeno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    ' The notification names the key column, the same name the entitytypeno setter reports.
    If (changed = True) Then
      PropertyHasChanged("entitytypeno")
    End If
  End Sub

  'INTEGER(4) - Not Required
  Private _local_id As Integer
  <DataMember()> _
  Public Overridable Property local_id() As Integer
    Get
      Return _local_id
    End Get
    Set(value As Integer)
      Dim changed As Boolean = False
      ' Unlike the nullable link keys, zero is an ordinary stored value here. There is no
      ' zero-to-null step and no existence check.
      value = PropertyModify("local_id", value)
      If _local_id <> value Then
        changed = True
      End If
      If (changed = True) Then
        _local_id = value
        PropertyHasChanged("local_id")
      End If
    End Set
  End Property

  'NVARCHAR(255) - Not Required
  Private _local_ref As String
  <DataMember()> _
  Public Overridable Property local_ref() As String
    Get
      Return _local_ref
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      ' Input longer than 255 characters is cut to its first 255 before PropertyModify sees it,
      ' e.g. a 300-character string keeps characters 0 to 254. The cut itself sets changed, so a
      ' truncated assignment always notifies, even if the stored text already equals the cut
      ' result.
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("local_ref", value)
      ' AndAlso binds tighter than OrElse, so this reads as (new null and old non-null) or (new
      ' non-null and different from old). String Equals is ordinal and case-sensitive, so changing
      ' "abc" to "ABC" counts as a change.
      If value Is Nothing AndAlso _local_ref IsNot Nothing OrElse value IsNot Nothing AndAlso Not value.Equals(_local_ref) Then
        changed = True
      End If
      If (changed = True) Then
        _local_ref = value
        PropertyHasChanged("local_ref")
      End If
    End Set
  End Property

  'NVARCHAR(255) - Not Required
  Private _remote_id As String
  <DataMember()> _
  Public Overridable Property remote_id() As String
    Get
      Return _remote_id
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      ' Same 255-character cut and change rules as local_ref.
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("remote_id", value)
      If value Is Nothing AndAlso _remote_id IsNot Nothing OrElse value IsNot Nothing AndAlso Not value.Equals(_remote_id) Then
        changed = True
      End If
      If (changed = True) Then
        _remote_id = value
        PropertyHasChanged("remote_id")
      End If
    End Set
  End Property

  'NVARCHAR(255) - Not Required
  Private _remote_ref As String
  <DataMember()> _
  Public Overridable Property remote_ref() As String
    Get
      Return _remote_ref
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      ' Same 255-character cut and change rules as local_ref.
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("remote_ref", value)
      If value Is Nothing AndAlso _remote_ref IsNot Nothing OrElse value IsNot Nothing AndAlso Not value.Equals(_remote_ref) Then
        changed = True
      End If
      If (changed = True) Then
        _remote_ref = value
        PropertyHasChanged("remote_ref")
      End If
    End Set
  End Property

  'DATETIME(8) - Not Required
  Private _received_datetime As Date?
  <DataMember()> _
  Public Overridable Property received_datetime() As Date?
    Get
      Return _received_datetime
    End Get
    Set(value As Date?)
      Dim changed As Boolean = False
      ' No range or precision normalisation happens here. Equals on Date? compares the full value,
      ' so two times one tick apart count as a change.
      value = PropertyModify("received_datetime", value)
      If (Not value.HasValue AndAlso _received_datetime.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_received_datetime)) Then
        changed = True
      End If
      If (changed = True) Then
        _received_datetime = value
        PropertyHasChanged("received_datetime")
      End If
    End Set
  End Property

  'DATETIME(8) - Not Required
  Private _sent_datetime As Date?
  <DataMember()> _
  Public Overridable Property sent_datetime() As Date?
    Get
      Return _sent_datetime
    End Get
    Set(value As Date?)
      Dim changed As Boolean = False
      ' Same null-aware comparison as received_datetime: setting Nothing over a stored time
      ' reports a change.
      value = PropertyModify("sent_datetime", value)
      If (Not value.HasValue AndAlso _sent_datetime.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_sent_datetime)) Then
        changed = True
      End If
      If (changed = True) Then
        _sent_datetime = value
        PropertyHasChanged("sent_datetime")
      End If
    End Set
  End Property

  'NVARCHAR(255) - Not Required
  Private _sent_payload_hash As String
  <DataMember()> _
  Public Overridable Property sent_payload_hash() As String
    Get
      Return _sent_payload_hash
    End Get
    Set(value As String)
      Dim changed As Boolean = False
      ' Cut to 255 characters like the other text columns, so a longer hash string is stored
      ' truncated.
      If value IsNot Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = PropertyModify("sent_payload_hash", value)
      If value Is Nothing AndAlso _sent_payload_hash IsNot Nothing OrElse value IsNot Nothing AndAlso Not value.Equals(_sent_payload_hash) Then
        changed = True
      End If
      If (changed = True) Then
        _sent_payload_hash = value
        PropertyHasChanged("sent_payload_hash")
      End If
    End Set
  End Property

  'INTEGER(4) - Not Required
  Private _local_stockno As Integer?
  <DataMember()> _
  Public Overridable Property local_stockno() As Integer?
    Get
      Return _local_stockno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' Same pattern as entitytypeno: zero becomes null, then PropertyModify runs. Stock existence
      ' is checked through the context before the key changes and the held object is dropped.
      If value = 0 Then value = Nothing
      value = PropertyModify("local_stockno", value)
      If (Not value.HasValue AndAlso _local_stockno.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_local_stockno)) Then
        changed = True
      End If
      If (changed = True) Then
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Stock.Stmaster)(value) Then
          Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Core_Link_Assoc]", value))
        End If
        _Local_Stock = Nothing
        _local_stockno = value
        PropertyHasChanged("local_stockno")
      End If
    End Set
  End Property

  Private _Local_Stock As Stock.Stmaster = Nothing
  <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Local_Stock() As Stock.Stmaster
   Get
     ' Mirrors Entitytype: a null key gives Nothing, otherwise the object is auto-loaded or an
     ' exception is thrown.
     If Not _local_stockno.HasValue Then
       Return Nothing
     End If
     If (_Local_Stock Is Nothing) Then
      If __AutoLoad Then
       loadLocal_Stock()
      Else
       Throw New Exception("Attempted to access Local_Stock before calling loadLocal_Stock [STMASTER]")
      End If
     End If
     Return _Local_Stock
   End Get
   End Property
   'STMASTER_NICEID
   Public ReadOnly Property local_stockno_NiceID() As String
    Get
      If Not local_stockno.HasValue Then Return Nothing
      Dim tval As Integer? = local_stockno
      return tval.ToString()
    End Get
   End Property

  ''' <summary>
  ''' True whenever a stock object is held, whatever key it carries.
  ''' </summary>
  Public Function isloadedLocal_Stock() As Boolean
    If _Local_Stock Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadLocal_Stock()
    _Local_Stock = Nothing
  End Sub
  ''' <summary>
  ''' Same steps as loadEntitytype, run against Stock.Stmaster. The early exit needs a held object
  ''' whose key equals local_stockno.
  ''' </summary>
  Public Sub loadLocal_Stock(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddinstance As MelreDorContext = _ddx
    If (ddinstance Is Nothing) Then
      If __AutoLoad Then Exit Sub
      Throw New Exception("_ddx DataContext not set - loadLocal_Stock")
    End If
    If Not _local_stockno.HasValue Then
      _Local_Stock = Nothing
      Exit Sub
    End If
    If (Not _Local_Stock Is Nothing AndAlso Not reload AndAlso _Local_Stock IsNot Nothing) Then
      If Not _Local_Stock.__primarykey <> _local_stockno Then
        Exit Sub
      End If
    End If
    If cached Then
      _Local_Stock = ddinstance.LoadCached(Of Stock.Stmaster)(_local_stockno)
    Else
      _Local_Stock = ddinstance.Load(Of Stock.Stmaster)(_local_stockno)
    End If
  End Sub
  ''' <summary>
  ''' Same rules as setEntitytype. The local_stockno setter's checks are bypassed, and notification
  ''' uses the local_stockno name.
  ''' </summary>
  Public Sub setLocal_Stock(ByVal ob As Stock.Stmaster)
    Dim changed As Boolean
    If isloadedLocal_Stock() Then
      If Local_Stock IsNot ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If
    _Local_Stock = ob
    If ob Is Nothing Then
      _local_stockno = Nothing
    Else
      If _local_stockno.HasValue AndAlso _local_stockno = ob.__primarykey Then
        changed = False
      Else
        _local_stockno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If (changed = True) Then
      PropertyHasChanged("local_stockno")
    End If
  End Sub

  'INTEGER(4) - Not Required
  Private _local_salesorderno As Integer?
  <DataMember()> _
  Public Overridable Property local_salesorderno() As Integer?
    Get
      Return _local_salesorderno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' Zero clears the sales order link. A non-zero number is checked against
      ' Quote.Qu_Sales_Order under the same conditions as the other links.
      If value = 0 Then value = Nothing
      value = PropertyModify("local_salesorderno", value)
      If (Not value.HasValue AndAlso _local_salesorderno.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_local_salesorderno)) Then
        changed = True
      End If
      If (changed = True) Then
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Quote.Qu_Sales_Order)(value) Then
          Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [Core_Link_Assoc]", value))
        End If
        ' Dropping the held order here makes Local_Salesorder reload for the new number.
        _Local_Salesorder = Nothing
        _local_salesorderno = value
        PropertyHasChanged("local_salesorderno")
      End If
    End Set
  End Property

  Private _Local_Salesorder As Quote.Qu_Sales_Order = Nothing
  <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Local_Salesorder() As Quote.Qu_Sales_Order
   Get
     ' Null order number gives Nothing. Otherwise the order is auto-loaded or an exception is
     ' thrown.
     If Not _local_salesorderno.HasValue Then
       Return Nothing
     End If
     If (_Local_Salesorder Is Nothing) Then
      If __AutoLoad Then
       loadLocal_Salesorder()
      Else
       Throw New Exception("Attempted to access Local_Salesorder before calling loadLocal_Salesorder [QU_SALES_ORDER]")
      End If
     End If
     Return _Local_Salesorder
   End Get
   End Property
   'QU_SALES_ORDER_NICEID
   Public ReadOnly Property local_salesorderno_NiceID() As String
    Get
      If Not local_salesorderno.HasValue Then Return Nothing
      Dim tval As Integer? = local_salesorderno
      return tval.ToString()
    End Get
   End Property

  Public Function isloadedLocal_Salesorder() As Boolean
    If _Local_Salesorder Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadLocal_Salesorder()
    _Local_Salesorder = Nothing
  End Sub
  ''' <summary>
  ''' Same steps as loadEntitytype, run against Quote.Qu_Sales_Order, with reload and cached meaning
  ''' the same.
  ''' </summary>
  Public Sub loadLocal_Salesorder(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddinstance As MelreDorContext = _ddx
    If (ddinstance Is Nothing) Then
      If __AutoLoad Then Exit Sub
      Throw New Exception("_ddx DataContext not set - loadLocal_Salesorder")
    End If
    If Not _local_salesorderno.HasValue Then
      _Local_Salesorder = Nothing
      Exit Sub
    End If
    If (Not _Local_Salesorder Is Nothing AndAlso Not reload AndAlso _Local_Salesorder IsNot Nothing) Then
      If Not _Local_Salesorder.__primarykey <> _local_salesorderno Then
        Exit Sub
      End If
    End If
    If cached Then
      _Local_Salesorder = ddinstance.LoadCached(Of Quote.Qu_Sales_Order)(_local_salesorderno)
    Else
      _Local_Salesorder = ddinstance.Load(Of Quote.Qu_Sales_Order)(_local_salesorderno)
    End If
  End Sub
  ''' <summary>
  ''' Same rules as setEntitytype for the sales order link. The key comes from the order's
  ''' __primarykey through Convert.ToInt32.
  ''' </summary>
  Public Sub setLocal_Salesorder(ByVal ob As Quote.Qu_Sales_Order)
    Dim changed As Boolean
    If isloadedLocal_Salesorder() Then
      If Local_Salesorder IsNot ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If
    _Local_Salesorder = ob
    If ob Is Nothing Then
      _local_salesorderno = Nothing
    Else
      If _local_salesorderno.HasValue AndAlso _local_salesorderno = ob.__primarykey Then
        changed = False
      Else
        _local_salesorderno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If (changed = True) Then
      PropertyHasChanged("local_salesorderno")
    End If
  End Sub

  'INTEGER(4) - Not Required
  Private _local_invoiceno As Integer?
  <DataMember()> _
  Public Overridable Property local_invoiceno() As Integer?
    Get
      Return _local_invoiceno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' Zero clears the invoice link. A non-zero number is checked against Invoice.Inv_Invoice
      ' when a context is attached, not loading, and foreign checks are on.
      If value = 0 Then value = Nothing
      value = PropertyModify("local_invoiceno", value)
      If (Not value.HasValue AndAlso _local_invoiceno.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_local_invoiceno)) Then
        changed = True
      End If
      If (changed = True) Then
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Invoice.Inv_Invoice)(value) Then
          Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Core_Link_Assoc]", value))
        End If
        _Local_Invoice = Nothing
        _local_invoiceno = value
        PropertyHasChanged("local_invoiceno")
      End If
    End Set
  End Property

  Private _Local_Invoice As Invoice.Inv_Invoice = Nothing
  <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Local_Invoice() As Invoice.Inv_Invoice
   Get
     ' Null invoice number gives Nothing. Otherwise the invoice is auto-loaded or an exception is
     ' thrown.
     If Not _local_invoiceno.HasValue Then
       Return Nothing
     End If
     If (_Local_Invoice Is Nothing) Then
      If __AutoLoad Then
       loadLocal_Invoice()
      Else
       Throw New Exception("Attempted to access Local_Invoice before calling loadLocal_Invoice [INV_INVOICE]")
      End If
     End If
     Return _Local_Invoice
   End Get
   End Property
   'INV_INVOICE_NICEID
   Public ReadOnly Property local_invoiceno_NiceID() As String
    Get
      If Not local_invoiceno.HasValue Then Return Nothing
      Dim tval As Integer? = local_invoiceno
      return tval.ToString()
    End Get
   End Property

  Public Function isloadedLocal_Invoice() As Boolean
    If _Local_Invoice Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadLocal_Invoice()
    _Local_Invoice = Nothing
  End Sub
  ''' <summary>
  ''' Same steps as loadEntitytype, run against Invoice.Inv_Invoice.
  ''' </summary>
  Public Sub loadLocal_Invoice(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddinstance As MelreDorContext = _ddx
    If (ddinstance Is Nothing) Then
      If __AutoLoad Then Exit Sub
      Throw New Exception("_ddx DataContext not set - loadLocal_Invoice")
    End If
    If Not _local_invoiceno.HasValue Then
      _Local_Invoice = Nothing
      Exit Sub
    End If
    If (Not _Local_Invoice Is Nothing AndAlso Not reload AndAlso _Local_Invoice IsNot Nothing) Then
      If Not _Local_Invoice.__primarykey <> _local_invoiceno Then
        Exit Sub
      End If
    End If
    If cached Then
      _Local_Invoice = ddinstance.LoadCached(Of Invoice.Inv_Invoice)(_local_invoiceno)
    Else
      _Local_Invoice = ddinstance.Load(Of Invoice.Inv_Invoice)(_local_invoiceno)
    End If
  End Sub
  ''' <summary>
  ''' Same rules as setEntitytype for the invoice link, reporting local_invoiceno on change.
  ''' </summary>
  Public Sub setLocal_Invoice(ByVal ob As Invoice.Inv_Invoice)
    Dim changed As Boolean
    If isloadedLocal_Invoice() Then
      If Local_Invoice IsNot ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If
    _Local_Invoice = ob
    If ob Is Nothing Then
      _local_invoiceno = Nothing
    Else
      If _local_invoiceno.HasValue AndAlso _local_invoiceno = ob.__primarykey Then
        changed = False
      Else
        _local_invoiceno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If (changed = True) Then
      PropertyHasChanged("local_invoiceno")
    End If
  End Sub

  'INTEGER(4) - Not Required
  Private _local_creditnote As Integer?
  <DataMember()> _
  Public Overridable Property local_creditnote() As Integer?
    Get
      Return _local_creditnote
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' Zero clears the credit note link, then the usual PropertyModify and existence check
      ' against Invoice.Inv_Creditnote follow.
      If value = 0 Then value = Nothing
      value = PropertyModify("local_creditnote", value)
      If (Not value.HasValue AndAlso _local_creditnote.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_local_creditnote)) Then
        changed = True
      End If
      If (changed = True) Then
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Invoice.Inv_Creditnote)(value) Then
          Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE #{0} Does Not Exist In Database [Core_Link_Assoc]", value))
        End If
        ' The held credit note field and its members use the Local_Creditte spelling. The key and
        ' every dictionary and reader entry use local_creditnote.
        _Local_Creditte = Nothing
        _local_creditnote = value
        PropertyHasChanged("local_creditnote")
      End If
    End Set
  End Property

  Private _Local_Creditte As Invoice.Inv_Creditnote = Nothing
  <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Local_Creditte() As Invoice.Inv_Creditnote
   Get
     ' Null credit note key gives Nothing. Otherwise the credit note is auto-loaded or an
     ' exception is thrown.
     If Not _local_creditnote.HasValue Then
       Return Nothing
     End If
     If (_Local_Creditte Is Nothing) Then
      If __AutoLoad Then
       loadLocal_Creditte()
      Else
       Throw New Exception("Attempted to access Local_Creditte before calling loadLocal_Creditte [INV_CREDITNOTE]")
      End If
     End If
     Return _Local_Creditte
   End Get
   End Property
   'INV_CREDITNOTE_NICEID
   Public ReadOnly Property local_creditnote_NiceID() As String
    Get
      If Not local_creditnote.HasValue Then Return Nothing
      Dim tval As Integer? = local_creditnote
      return tval.ToString()
    End Get
   End Property

  Public Function isloadedLocal_Creditte() As Boolean
    If _Local_Creditte Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadLocal_Creditte()
    _Local_Creditte = Nothing
  End Sub
  ''' <summary>
  ''' Same steps as loadEntitytype, run against Invoice.Inv_Creditnote.
  ''' </summary>
  Public Sub loadLocal_Creditte(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddinstance As MelreDorContext = _ddx
    If (ddinstance Is Nothing) Then
      If __AutoLoad Then Exit Sub
      Throw New Exception("_ddx DataContext not set - loadLocal_Creditte")
    End If
    If Not _local_creditnote.HasValue Then
      _Local_Creditte = Nothing
      Exit Sub
    End If
    If (Not _Local_Creditte Is Nothing AndAlso Not reload AndAlso _Local_Creditte IsNot Nothing) Then
      If Not _Local_Creditte.__primarykey <> _local_creditnote Then
        Exit Sub
      End If
    End If
    If cached Then
      _Local_Creditte = ddinstance.LoadCached(Of Invoice.Inv_Creditnote)(_local_creditnote)
    Else
      _Local_Creditte = ddinstance.Load(Of Invoice.Inv_Creditnote)(_local_creditnote)
    End If
  End Sub
  ''' <summary>
  ''' Same rules as setEntitytype, storing the credit note's key into local_creditnote.
  ''' </summary>
  Public Sub setLocal_Creditte(ByVal ob As Invoice.Inv_Creditnote)
    Dim changed As Boolean
    If isloadedLocal_Creditte() Then
      If Local_Creditte IsNot ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If
    _Local_Creditte = ob
    If ob Is Nothing Then
      _local_creditnote = Nothing
    Else
      If _local_creditnote.HasValue AndAlso _local_creditnote = ob.__primarykey Then
        changed = False
      Else
        _local_creditnote = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If (changed = True) Then
      PropertyHasChanged("local_creditnote")
    End If
  End Sub

  'INTEGER(4) - Not Required
  Private _local_dbpaymentno As Integer?
  <DataMember()> _
  Public Overridable Property local_dbpaymentno() As Integer?
    Get
      Return _local_dbpaymentno
    End Get
    Set(value As Integer?)
      Dim changed As Boolean = False
      ' Zero clears the payment link. A non-zero number is checked against Customer.Dbpayment
      ' under the usual conditions.
      If value = 0 Then value = Nothing
      value = PropertyModify("local_dbpaymentno", value)
      If (Not value.HasValue AndAlso _local_dbpaymentno.HasValue) OrElse (value.HasValue AndAlso Not value.Equals(_local_dbpaymentno)) Then
        changed = True
      End If
      If (changed = True) Then
        If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Customer.Dbpayment)(value) Then
          Throw New DatabaseNotFoundException(String.Format("DBPAYMENT #{0} Does Not Exist In Database [Core_Link_Assoc]", value))
        End If
        _Local_Dbpayment = Nothing
        _local_dbpaymentno = value
        PropertyHasChanged("local_dbpaymentno")
      End If
    End Set
  End Property

  Private _Local_Dbpayment As Customer.Dbpayment = Nothing
  <Browsable(True), JsonIgnore(), IgnoreDataMember()> _
  Public Overridable ReadOnly Property Local_Dbpayment() As Customer.Dbpayment
   Get
     ' Null payment key gives Nothing. Otherwise the payment is auto-loaded or an exception is
     ' thrown.
     If Not _local_dbpaymentno.HasValue Then
       Return Nothing
     End If
     If (_Local_Dbpayment Is Nothing) Then
      If __AutoLoad Then
       loadLocal_Dbpayment()
      Else
       Throw New Exception("Attempted to access Local_Dbpayment before calling loadLocal_Dbpayment [DBPAYMENT]")
      End If
     End If
     Return _Local_Dbpayment
   End Get
   End Property
   'DBPAYMENT_NICEID
   Public ReadOnly Property local_dbpaymentno_NiceID() As String
    Get
      If Not local_dbpaymentno.HasValue Then Return Nothing
      Dim tval As Integer? = local_dbpaymentno
      return tval.ToString()
    End Get
   End Property

  Public Function isloadedLocal_Dbpayment() As Boolean
    If _Local_Dbpayment Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadLocal_Dbpayment()
    _Local_Dbpayment = Nothing
  End Sub
  ''' <summary>
  ''' Same steps as loadEntitytype, run against Customer.Dbpayment.
  ''' </summary>
  Public Sub loadLocal_Dbpayment(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddinstance As MelreDorContext = _ddx
    If (ddinstance Is Nothing) Then
      If __AutoLoad Then Exit Sub
      Throw New Exception("_ddx DataContext not set - loadLocal_Dbpayment")
    End If
    If Not _local_dbpaymentno.HasValue Then
      _Local_Dbpayment = Nothing
      Exit Sub
    End If
    If (Not _Local_Dbpayment Is Nothing AndAlso Not reload AndAlso _Local_Dbpayment IsNot Nothing) Then
      If Not _Local_Dbpayment.__primarykey <> _local_dbpaymentno Then
        Exit Sub
      End If
    End If
    If cached Then
      _Local_Dbpayment = ddinstance.LoadCached(Of Customer.Dbpayment)(_local_dbpaymentno)
    Else
      _Local_Dbpayment = ddinstance.Load(Of Customer.Dbpayment)(_local_dbpaymentno)
    End If
  End Sub
  ''' <summary>
  ''' Same rules as setEntitytype for the payment link, reporting local_dbpaymentno on change.
  ''' </summary>
  Public Sub setLocal_Dbpayment(ByVal ob As Customer.Dbpayment)
    Dim changed As Boolean
    If isloadedLocal_Dbpayment() Then
      If Local_Dbpayment IsNot ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If
    _Local_Dbpayment = ob
    If ob Is Nothing Then
      _local_dbpaymentno = Nothing
    Else
      If _local_dbpaymentno.HasValue AndAlso _local_dbpaymentno = ob.__primarykey Then
        changed = False
      Else
        _local_dbpaymentno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If (changed = True) Then
      PropertyHasChanged("local_dbpaymentno")
    End If
  End Sub

#End Region

#Region "Private Functions"

#End Region

#Region "Local Fields"
''' <summary>
''' Lists every name accepted in dictionary input together with its type, for SanitizeDictionary.
''' Each navigation name, such as Local_Stock, is mapped to Integer? alongside its key column. A new
''' dictionary is built on every call, and the capacity of 14 only sizes it at first; it grows to
''' hold the 20 entries added.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
  Dim dic As New Dictionary(Of String, Type)(14)
  dic("assocno") = GetType(Integer)
  dic("entitytypeno") = GetType(Integer?)
  dic("Entitytype") = GetType(Integer?)
  dic("local_id") = GetType(Integer)
  dic("local_ref") = GetType(String)
  dic("remote_id") = GetType(String)
  dic("remote_ref") = GetType(String)
  dic("received_datetime") = GetType(Date?)
  dic("sent_datetime") = GetType(Date?)
  dic("sent_payload_hash") = GetType(String)
  dic("local_stockno") = GetType(Integer?)
  dic("Local_Stock") = GetType(Integer?)
  dic("local_salesorderno") = GetType(Integer?)
  dic("Local_Salesorder") = GetType(Integer?)
  dic("local_invoiceno") = GetType(Integer?)
  dic("Local_Invoice") = GetType(Integer?)
  dic("local_creditnote") = GetType(Integer?)
  dic("Local_Creditte") = GetType(Integer?)
  dic("local_dbpaymentno") = GetType(Integer?)
  dic("Local_Dbpayment") = GetType(Integer?)
  Return dic
End Function
''' <summary>
''' Shadows the base member so that callers on this class get sanitising against the field list
''' above. The result is whatever the base SanitizeDictionary returns.
''' </summary>
Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
  Return SanitizeDictionary(_Fields(), dict)
End Function
''' <summary>
''' Writes fields directly, so no setter logic runs: no PropertyModify, no zero-to-null, no
''' truncation, no existence check and no PropertyHasChanged. Keys missing from dict leave their
''' fields as they were. Held related objects are not cleared; loadX reloads them when keys differ,
''' but the getters return whatever object is held.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
  ' With sanitize set, dict is replaced by the sanitised copy for the rest of the method.
  If sanitize Then
    dict = _SanitizeDictionary(dict)
  End If
  Dim xval As Object = Nothing
  If dict.TryGetValue("assocno", xval) Then
    ' DBNull maps to Nothing. For the non-nullable assocno and local_id that stores 0; for the
    ' nullable columns it stores null.
    If xval Is DBNull.Value Then
      _assocno = Nothing
    Else
      ' The boxed value converts implicitly to the field type, so a value that cannot convert
      ' throws at this assignment.
      _assocno = xval
    End If
  End if
  If dict.TryGetValue("entitytypeno", xval) Then
    If xval Is DBNull.Value Then
      _entitytypeno = Nothing
    Else
      ' A 0 arriving here is stored as 0, not turned into null as the entitytypeno setter would
      ' do.
      _entitytypeno = xval
    End If
  End if
  If dict.TryGetValue("local_id", xval) Then
    If xval Is DBNull.Value Then
      _local_id = Nothing
    Else
      ' Plain Nothing, not DBNull, also lands here and stores 0 in the non-nullable local_id.
      _local_id = xval
    End If
  End if
  If dict.TryGetValue("local_ref", xval) Then
    If xval Is DBNull.Value Then
      _local_ref = Nothing
    Else
      _local_ref = xval
    End If
  End if
  If dict.TryGetValue("remote_id", xval) Then
    If xval Is DBNull.Value Then
      _remote_id = Nothing
    Else
      _remote_id = xval
    End If
  End if
  If dict.TryGetValue("remote_ref", xval) Then
    If xval Is DBNull.Value Then
      _remote_ref = Nothing
    Else
      _remote_ref = xval
    End If
  End if
  If dict.TryGetValue("received_datetime", xval) Then
    If xval Is DBNull.Value Then
      _received_datetime = Nothing
    Else
      _received_datetime = xval
    End If
  End if
  If dict.TryGetValue("sent_datetime", xval) Then
    If xval Is DBNull.Value Then
      _sent_datetime = Nothing
    Else
      _sent_datetime = xval
    End If
  End if
  If dict.TryGetValue("sent_payload_hash", xval) Then
    If xval Is DBNull.Value Then
      _sent_payload_hash = Nothing
    Else
      _sent_payload_hash = xval
    End If
  End if
  If dict.TryGetValue("local_stockno", xval) Then
    If xval Is DBNull.Value Then
      _local_stockno = Nothing
    Else
      ' Link keys from a dictionary are taken as given, with no existence check against the stock
      ' table.
      _local_stockno = xval
    End If
  End if
  If dict.TryGetValue("local_salesorderno", xval) Then
    If xval Is DBNull.Value Then
      _local_salesorderno = Nothing
    Else
      _local_salesorderno = xval
    End If
  End if
  If dict.TryGetValue("local_invoiceno", xval) Then
    If xval Is DBNull.Value Then
      _local_invoiceno = Nothing
    Else
      _local_invoiceno = xval
    End If
  End if
  If dict.TryGetValue("local_creditnote", xval) Then
    If xval Is DBNull.Value Then
      _local_creditnote = Nothing
    Else
      _local_creditnote = xval
    End If
  End if
  If dict.TryGetValue("local_dbpaymentno", xval) Then
    If xval Is DBNull.Value Then
      _local_dbpaymentno = Nothing
    Else
      _local_dbpaymentno = xval
    End If
  End if
End Sub
''' <summary>
''' Emits the 14 column values under their column names, without the loaded related objects or their
''' names. A null nullable field comes out as Nothing rather than DBNull. Passing that output back
''' to _FromDictionary restores it as null through the plain assignment branch.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
  Dim dic As New Dictionary(Of String, Object)(14)
  dic("assocno") = _assocno
  dic("entitytypeno") = _entitytypeno
  dic("local_id") = _local_id
  dic("local_ref") = _local_ref
  dic("remote_id") = _remote_id
  dic("remote_ref") = _remote_ref
  dic("received_datetime") = _received_datetime
  dic("sent_datetime") = _sent_datetime
  dic("sent_payload_hash") = _sent_payload_hash
  dic("local_stockno") = _local_stockno
  dic("local_salesorderno") = _local_salesorderno
  dic("local_invoiceno") = _local_invoiceno
  dic("local_creditnote") = _local_creditnote
  dic("local_dbpaymentno") = _local_dbpaymentno
  Return dic
End Function
''' <summary>
''' colidx maps column names to reader ordinals, so columns may come in any order and any column
''' left out of the query is skipped. Like _FromDictionary, this writes fields directly, without
''' setter logic or change notification.
''' </summary>
Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
  Dim cidx As Integer = 0

  If colidx.TryGetValue("assocno", cidx) Then
    ' IsDBNull must be checked first because the typed getters do not return null. For assocno, a
    ' NULL leaves 0.
    If reader.IsDBNull(cidx) Then
      _assocno = Nothing
    Else
      ' GetInt32 expects an integer column at that ordinal.
      _assocno = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("entitytypeno", cidx) Then
    If reader.IsDBNull(cidx) Then
      _entitytypeno = Nothing
    Else
      _entitytypeno = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("local_id", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_id = Nothing
    Else
      _local_id = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("local_ref", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_ref = Nothing
    Else
      ' Text columns are read with GetString, and values longer than 255 characters are not cut
      ' here.
      _local_ref = reader.GetString(cidx)
    End If
  End If

  If colidx.TryGetValue("remote_id", cidx) Then
    If reader.IsDBNull(cidx) Then
      _remote_id = Nothing
    Else
      _remote_id = reader.GetString(cidx)
    End If
  End If

  If colidx.TryGetValue("remote_ref", cidx) Then
    If reader.IsDBNull(cidx) Then
      _remote_ref = Nothing
    Else
      _remote_ref = reader.GetString(cidx)
    End If
  End If

  If colidx.TryGetValue("received_datetime", cidx) Then
    If reader.IsDBNull(cidx) Then
      _received_datetime = Nothing
    Else
      ' Date columns are read with GetDateTime into the nullable date fields.
      _received_datetime = reader.GetDateTime(cidx)
    End If
  End If

  If colidx.TryGetValue("sent_datetime", cidx) Then
    If reader.IsDBNull(cidx) Then
      _sent_datetime = Nothing
    Else
      _sent_datetime = reader.GetDateTime(cidx)
    End If
  End If

  If colidx.TryGetValue("sent_payload_hash", cidx) Then
    If reader.IsDBNull(cidx) Then
      _sent_payload_hash = Nothing
    Else
      _sent_payload_hash = reader.GetString(cidx)
    End If
  End If

  ' Link keys keep whatever number the database holds, including 0, without the existence check
  ' the setters apply.
  If colidx.TryGetValue("local_stockno", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_stockno = Nothing
    Else
      ' Reading a new stock key does not drop an already held Local_Stock object.
      _local_stockno = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("local_salesorderno", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_salesorderno = Nothing
    Else
      _local_salesorderno = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("local_invoiceno", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_invoiceno = Nothing
    Else
      _local_invoiceno = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("local_creditnote", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_creditnote = Nothing
    Else
      _local_creditnote = reader.GetInt32(cidx)
    End If
  End If

  If colidx.TryGetValue("local_dbpaymentno", cidx) Then
    If reader.IsDBNull(cidx) Then
      _local_dbpaymentno = Nothing
    Else
      _local_dbpaymentno = reader.GetInt32(cidx)
    End If
  End If

End Sub
#End Region


#Region "Other Code"

#End Region

End Class
End Namespace
