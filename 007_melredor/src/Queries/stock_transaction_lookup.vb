' Holds one row of a stock-item query that returns each stock master record, its group display
' text, its supplier's code and names, and a 0/1 flag saying whether any of eleven detail tables
' refers to the item's stock number. Rows are filled either from a dictionary through
' _FromDictionary or from a data reader through _FromSQLReader. Both loaders write the private
' fields directly, so loading raises no change notifications. _ToDictionary hands back the same
' fifteen keys, so a dictionary round trip keeps every value. Edits made through the public
' properties call PropertyHasChanged only when the new value really differs. The select text and
' the count text share one query body and must be kept identical.
Imports System.Runtime.Serialization

Namespace Queries
Public Class stock_transaction_lookup
	Inherits melredor.DDBaseGeneric(Of stock_transaction_lookup)

	'[MELREDOR_START]
	Private _stcode As String
	Private _description1 As String
	Private _supplistdate As Date?
	Private _stockno As Integer?
	Private _is_discontinued As Boolean
	Private _isactive As Boolean
	Private _delete_ As Boolean
	''' <summary>
	''' Kept as Integer? rather than Boolean because the query produces it as a 1 or 0 number.
	''' </summary>
	Private _has_transactions As Integer?
	Private _display_text As String
	Private _crcode As String
	Private _nameregistered As String
	Private _nametrading As String
	Private _editdate As Date?
	Private _date_added As Date?
	''' <summary>
	''' Every row loaded from the query starts as False, because the select supplies the constant 0
	''' for this column.
	''' </summary>
	Private _selected As Boolean

	''' <summary>
	''' The IgnoreDataMember marks keep the hash, table, key and SQL members out of data-contract
	''' serialization, so only the column properties are written.
	''' </summary>
	<IgnoreDataMember()>
	Public ReadOnly Property __qhash As String
		Get
			' Returns a fixed string constant. Nothing in this class computes it or checks it.
			Return "f327535dee2c70c6d38b7880ca71ded93806a3e5"
		End Get
	End Property

	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __table As String
		Get
			' The row is a query result with no single backing table, so no table name is given.
			Return Nothing
		End Get
	End Property

	<IgnoreDataMember()>
	Public Overrides Property __primarykey As Object
		Get
			' The getter always returns Nothing and the setter discards whatever is assigned, so
			' setting a key on this row has no effect.
			Return Nothing
		End Get
		Set(value As Object)
		End Set
	End Property

	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

	<DataMember()>
	Public Overridable Property stcode As String
		Get
			Return _stcode
		End Get
		Set(value As String)
			' A changed flag is used so that assignment and notification happen together, and only
			' once, at the end.
			Dim changed As Boolean = False
			' Setting Nothing over Nothing is no change, while setting Nothing over a string is a
			' change. String.Equals is ordinal and case-sensitive, so "ab12" replacing "AB12"
			' counts as a change, but assigning the same text again raises nothing.
			If value Is Nothing Then
				If _stcode IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_stcode) Then
				changed = True
			End If
			If changed Then
				_stcode = value
				' The notification is sent after the field is updated, so a listener that reads
				' stcode sees the new value.
				PropertyHasChanged("stcode")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property description1 As String
		Get
			Return _description1
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _description1 IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_description1) Then
				changed = True
			End If
			If changed Then
				_description1 = value
				PropertyHasChanged("description1")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property supplistdate As Date?
		Get
			Return _supplistdate
		End Get
		Set(value As Date?)
			Dim changed As Boolean = False
			' Clearing an already empty date is no change. When value holds a date,
			' Nullable.Equals returns False if the field is empty, so a date replacing Nothing
			' counts as a change. DateTime equality compares ticks only, so the same instant with
			' a different Kind is treated as unchanged.
			If Not value.HasValue Then
				If _supplistdate.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_supplistdate) Then
				changed = True
			End If
			If changed Then
				_supplistdate = value
				PropertyHasChanged("supplistdate")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property stockno As Integer?
		Get
			Return _stockno
		End Get
		Set(value As Integer?)
			Dim changed As Boolean = False
			' Uses the same nullable pattern as supplistdate: Nothing over Nothing is ignored, and
			' 5 replacing Nothing or 5 replacing 6 each notify.
			If Not value.HasValue Then
				If _stockno.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_stockno) Then
				changed = True
			End If
			If changed Then
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property is_discontinued As Boolean
		Get
			Return _is_discontinued
		End Get
		Set(value As Boolean)
			Dim changed As Boolean = False
			' A plain Boolean has no null case, so a direct inequality test is enough.
			If _is_discontinued <> value Then
				changed = True
			End If
			If changed Then
				_is_discontinued = value
				PropertyHasChanged("is_discontinued")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property isactive As Boolean
		Get
			Return _isactive
		End Get
		Set(value As Boolean)
			Dim changed As Boolean = False
			If _isactive <> value Then
				changed = True
			End If
			If changed Then
				_isactive = value
				PropertyHasChanged("isactive")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property delete_ As Boolean
		Get
			Return _delete_
		End Get
		Set(value As Boolean)
			Dim changed As Boolean = False
			If _delete_ <> value Then
				changed = True
			End If
			If changed Then
				_delete_ = value
				PropertyHasChanged("delete_")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property has_transactions As Integer?
		Get
			Return _has_transactions
		End Get
		Set(value As Integer?)
			Dim changed As Boolean = False
			' The query only ever yields 0 or 1 here, but the setter accepts any integer or
			' Nothing.
			If Not value.HasValue Then
				If _has_transactions.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_has_transactions) Then
				changed = True
			End If
			If changed Then
				_has_transactions = value
				PropertyHasChanged("has_transactions")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property display_text As String
		Get
			Return _display_text
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' This value comes through a LEFT JOIN, so a row whose item has no group carries
			' Nothing here.
			If value Is Nothing Then
				If _display_text IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_display_text) Then
				changed = True
			End If
			If changed Then
				_display_text = value
				PropertyHasChanged("display_text")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property crcode As String
		Get
			Return _crcode
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' Like the two supplier names below, this is Nothing when the item's supplier number
			' matches no creditor.
			If value Is Nothing Then
				If _crcode IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_crcode) Then
				changed = True
			End If
			If changed Then
				_crcode = value
				PropertyHasChanged("crcode")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property nameregistered As String
		Get
			Return _nameregistered
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _nameregistered IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_nameregistered) Then
				changed = True
			End If
			If changed Then
				_nameregistered = value
				PropertyHasChanged("nameregistered")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property nametrading As String
		Get
			Return _nametrading
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _nametrading IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_nametrading) Then
				changed = True
			End If
			If changed Then
				_nametrading = value
				PropertyHasChanged("nametrading")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property editdate As Date?
		Get
			Return _editdate
		End Get
		Set(value As Date?)
			Dim changed As Boolean = False
			' Same nullable comparison as supplistdate.
			If Not value.HasValue Then
				If _editdate.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_editdate) Then
				changed = True
			End If
			If changed Then
				_editdate = value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property date_added As Date?
		Get
			Return _date_added
		End Get
		Set(value As Date?)
			Dim changed As Boolean = False
			If Not value.HasValue Then
				If _date_added.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_date_added) Then
				changed = True
			End If
			If changed Then
				_date_added = value
				PropertyHasChanged("date_added")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property selected As Boolean
		Get
			Return _selected
		End Get
		Set(value As Boolean)
			Dim changed As Boolean = False
			' Same Boolean comparison as is_discontinued. The query always loads this as False, so
			' only the setter ever makes it True.
			If _selected <> value Then
				changed = True
			End If
			If changed Then
				_selected = value
				PropertyHasChanged("selected")
			End If
		End Set
	End Property

	''' <summary>
	''' Maps each column name to its .NET type, using the same fifteen names as the properties and
	''' loaders. Nullable types mark columns that may be NULL, and plain Boolean marks the flags
	''' that loaders turn from NULL into False. The capacity of 15 matches that count.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim fields As New Dictionary(Of String, Type)(15)
		fields("stcode") = GetType(String)
		fields("description1") = GetType(String)
		fields("supplistdate") = GetType(Date?)
		fields("stockno") = GetType(Integer?)
		fields("is_discontinued") = GetType(Boolean)
		fields("isactive") = GetType(Boolean)
		fields("delete_") = GetType(Boolean)
		fields("has_transactions") = GetType(Integer?)
		fields("display_text") = GetType(String)
		fields("crcode") = GetType(String)
		fields("nameregistered") = GetType(String)
		fields("nametrading") = GetType(String)
		fields("editdate") = GetType(Date?)
		fields("date_added") = GetType(Date?)
		fields("selected") = GetType(Boolean)
		Return fields
	End Function

	''' <summary>
	''' Updates only the keys that are present, so a partial dictionary changes some fields and
	''' leaves the rest as they were. A DBNull becomes Nothing, or False for the Boolean fields.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		Dim value As Object = Nothing
		If dict.TryGetValue("stcode", value) Then
			If value Is DBNull.Value Then
				_stcode = Nothing
			Else
				' CStr converts non-string values, so a boxed number such as 42 loads as "42".
				_stcode = CStr(value)
			End If
		End If
		If dict.TryGetValue("description1", value) Then
			If value Is DBNull.Value Then
				_description1 = Nothing
			Else
				_description1 = CStr(value)
			End If
		End If
		If dict.TryGetValue("supplistdate", value) Then
			If value Is DBNull.Value Then
				_supplistdate = Nothing
			Else
				' DirectCast unboxes without converting. It needs a boxed Date or Nothing, and a
				' date held as a string throws InvalidCastException.
				_supplistdate = DirectCast(value, Date?)
			End If
		End If
		If dict.TryGetValue("stockno", value) Then
			If value Is DBNull.Value Then
				_stockno = Nothing
			Else
				_stockno = DirectCast(value, Integer?)
			End If
		End If
		If dict.TryGetValue("is_discontinued", value) Then
			If value Is DBNull.Value Then
				' NULL and False load to the same value, so after loading the two cannot be told
				' apart.
				_is_discontinued = False
			Else
				' CBool converts numbers and Boolean strings, so 1 gives True and 0 gives False.
				_is_discontinued = CBool(value)
			End If
		End If
		If dict.TryGetValue("isactive", value) Then
			If value Is DBNull.Value Then
				_isactive = False
			Else
				_isactive = CBool(value)
			End If
		End If
		If dict.TryGetValue("delete_", value) Then
			If value Is DBNull.Value Then
				_delete_ = False
			Else
				_delete_ = CBool(value)
			End If
		End If
		If dict.TryGetValue("has_transactions", value) Then
			If value Is DBNull.Value Then
				_has_transactions = Nothing
			Else
				' DirectCast needs a boxed Integer here. A boxed Long or Decimal throws instead of
				' converting.
				_has_transactions = DirectCast(value, Integer?)
			End If
		End If
		If dict.TryGetValue("display_text", value) Then
			If value Is DBNull.Value Then
				_display_text = Nothing
			Else
				_display_text = CStr(value)
			End If
		End If
		If dict.TryGetValue("crcode", value) Then
			If value Is DBNull.Value Then
				_crcode = Nothing
			Else
				_crcode = CStr(value)
			End If
		End If
		If dict.TryGetValue("nameregistered", value) Then
			If value Is DBNull.Value Then
				_nameregistered = Nothing
			Else
				_nameregistered = CStr(value)
			End If
		End If
		If dict.TryGetValue("nametrading", value) Then
			If value Is DBNull.Value Then
				_nametrading = Nothing
			Else
				_nametrading = CStr(value)
			End If
		End If
		If dict.TryGetValue("editdate", value) Then
			If value Is DBNull.Value Then
				_editdate = Nothing
			Else
				_editdate = DirectCast(value, Date?)
			End If
		End If
		If dict.TryGetValue("date_added", value) Then
			If value Is DBNull.Value Then
				_date_added = Nothing
			Else
				_date_added = DirectCast(value, Date?)
			End If
		End If
		If dict.TryGetValue("selected", value) Then
			If value Is DBNull.Value Then
				_selected = False
			Else
				_selected = CBool(value)
			End If
		End If
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' Stores Nothing for empty values rather than DBNull. _FromDictionary accepts both, so
		' feeding this dictionary back in restores the row exactly.
		Dim dict As New Dictionary(Of String, Object)(15)
		dict("stcode") = _stcode
		dict("description1") = _description1
		dict("supplistdate") = _supplistdate
		dict("stockno") = _stockno
		dict("is_discontinued") = _is_discontinued
		dict("isactive") = _isactive
		dict("delete_") = _delete_
		dict("has_transactions") = _has_transactions
		dict("display_text") = _display_text
		dict("crcode") = _crcode
		dict("nameregistered") = _nameregistered
		dict("nametrading") = _nametrading
		dict("editdate") = _editdate
		dict("date_added") = _date_added
		dict("selected") = _selected
		Return dict
	End Function

	''' <summary>
	''' colidx maps each column name to its ordinal in the reader. Names missing from colidx are
	''' skipped, so a narrower select still loads the columns it does have and leaves the other
	''' fields untouched.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("stcode", idx) Then
			' IsDBNull is checked before each typed getter because the typed getters cannot return
			' NULL.
			If reader.IsDBNull(idx) Then
				_stcode = Nothing
			Else
				_stcode = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("description1", idx) Then
			If reader.IsDBNull(idx) Then
				_description1 = Nothing
			Else
				_description1 = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("supplistdate", idx) Then
			If reader.IsDBNull(idx) Then
				_supplistdate = Nothing
			Else
				' GetDateTime returns a plain Date, which widens into the nullable field.
				_supplistdate = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockno = Nothing
			Else
				_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("is_discontinued", idx) Then
			If reader.IsDBNull(idx) Then
				_is_discontinued = False
			Else
				_is_discontinued = reader.GetBoolean(idx)
			End If
		End If
		If colidx.TryGetValue("isactive", idx) Then
			If reader.IsDBNull(idx) Then
				_isactive = False
			Else
				_isactive = reader.GetBoolean(idx)
			End If
		End If
		If colidx.TryGetValue("delete_", idx) Then
			If reader.IsDBNull(idx) Then
				_delete_ = False
			Else
				_delete_ = reader.GetBoolean(idx)
			End If
		End If
		If colidx.TryGetValue("has_transactions", idx) Then
			If reader.IsDBNull(idx) Then
				_has_transactions = Nothing
			Else
				' The computed 1/0 flag is read as a 32-bit integer.
				_has_transactions = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("display_text", idx) Then
			If reader.IsDBNull(idx) Then
				_display_text = Nothing
			Else
				_display_text = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("crcode", idx) Then
			If reader.IsDBNull(idx) Then
				_crcode = Nothing
			Else
				_crcode = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("nameregistered", idx) Then
			If reader.IsDBNull(idx) Then
				_nameregistered = Nothing
			Else
				_nameregistered = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("nametrading", idx) Then
			If reader.IsDBNull(idx) Then
				_nametrading = Nothing
			Else
				_nametrading = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("editdate", idx) Then
			If reader.IsDBNull(idx) Then
				_editdate = Nothing
			Else
				_editdate = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("date_added", idx) Then
			If reader.IsDBNull(idx) Then
				_date_added = Nothing
			Else
				_date_added = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("selected", idx) Then
			If reader.IsDBNull(idx) Then
				_selected = False
			Else
				' The query column is the literal 0, read here as a Boolean.
				_selected = reader.GetBoolean(idx)
			End If
		End If
	End Sub

	''' <summary>
	''' has_transactions adds eleven EXISTS tests, one for each table that references STOCKNO, then
	''' collapses the sum to 1 if it is above 0. For example, an item on two invoices and one quote
	''' scores 1+1 = 2, which becomes 1, and an item referenced nowhere scores 0. Each EXISTS counts
	''' a table at most once, however many rows match.
	''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' There is no WHERE clause, so every STMASTER row is returned, including items flagged
			' as deleted, inactive or discontinued. The LEFT JOINs keep items that have no group
			' or supplier, and for those items the group and creditor columns come back NULL.
			Return <sql><![CDATA[SELECT
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1, 
  STMASTER.SUPPLISTDATE,
  STMASTER.STOCKNO,     
  STMASTER.IS_DISCONTINUED,
  STMASTER.isactive,
  STMASTER.DELETE_,
                                                                                                       
  iif(
  (
  iif(exists(select * from INV_INVOICE_DETAIL WHERE  INV_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from INV_CREDITNOTE_DETAIL WHERE  INV_CREDITNOTE_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from JOBDETAILS WHERE  JOBDETAILS.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from QUOTEDETAIL WHERE  QUOTEDETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from QU_SALES_ORDER_DETAIL WHERE  QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from STDETAIL WHERE  STDETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from ST_GOODS_RECEIVING_DETAIL WHERE  ST_GOODS_RECEIVING_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from ST_ORDER_DETAIL WHERE  ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from ST_BILL_OF_MATERIAL WHERE ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO),1,0)  
  +
  iif(exists(select * from ST_BILL_OF_MATERIAL_COMPONENT WHERE ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = STMASTER.STOCKNO),1,0)  
  +
  iif(exists(select * from ST_RETURN_TO_SUPPLIER_DETAIL WHERE  ST_RETURN_TO_SUPPLIER_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  ) > 0,1,0) as has_transactions,
  
  STGROUPS.DISPLAY_TEXT,
  CRMASTER.CRCODE,
  CRMASTER.NAMEREGISTERED,
  CRMASTER.NAMETRADING,  
  STMASTER.EDITDATE,
  STMASTER.DATE_ADDED,             
  
  0 as selected
    
  
FROM
  STMASTER
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
                 ]]></sql>.Value
		End Get
	End Property

	''' <summary>
	''' Counts the rows of the exact select used by __SQL_Select_All, so both texts must be edited
	''' together or the count and the loaded list will disagree.
	''' </summary>
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1, 
  STMASTER.SUPPLISTDATE,
  STMASTER.STOCKNO,     
  STMASTER.IS_DISCONTINUED,
  STMASTER.isactive,
  STMASTER.DELETE_,
                                                                                                       
  iif(
  (
  iif(exists(select * from INV_INVOICE_DETAIL WHERE  INV_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from INV_CREDITNOTE_DETAIL WHERE  INV_CREDITNOTE_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from JOBDETAILS WHERE  JOBDETAILS.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from QUOTEDETAIL WHERE  QUOTEDETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from QU_SALES_ORDER_DETAIL WHERE  QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from STDETAIL WHERE  STDETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from ST_GOODS_RECEIVING_DETAIL WHERE  ST_GOODS_RECEIVING_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from ST_ORDER_DETAIL WHERE  ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  +
  iif(exists(select * from ST_BILL_OF_MATERIAL WHERE ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO),1,0)  
  +
  iif(exists(select * from ST_BILL_OF_MATERIAL_COMPONENT WHERE ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = STMASTER.STOCKNO),1,0)  
  +
  iif(exists(select * from ST_RETURN_TO_SUPPLIER_DETAIL WHERE  ST_RETURN_TO_SUPPLIER_DETAIL.STOCKNO = STMASTER.STOCKNO),1,0)
  ) > 0,1,0) as has_transactions,
  
  STGROUPS.DISPLAY_TEXT,
  CRMASTER.CRCODE,
  CRMASTER.NAMEREGISTERED,
  CRMASTER.NAMETRADING,  
  STMASTER.EDITDATE,
  STMASTER.DATE_ADDED,             
  
  0 as selected
    
  
FROM
  STMASTER
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
                 )]]></sql>.Value
		End Get
	End Property
	'[MELREDOR_END]

End Class

End Namespace
