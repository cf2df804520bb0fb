' Holds one row of a consignment stock report per item, and supplies the SQL that produces those
' rows along with the code that fills and dumps its fields. Rows arrive either through
' _FromSQLReader, which reads columns at the ordinals in a name-to-index map, or through
' _FromDictionary. Both write the private fields directly and skip the change notifications that
' the property setters raise. _ToDictionary emits the same fourteen names, so its output can be
' fed back to _FromDictionary. The report SQL needs @fromdate and @todate bound before it runs,
' and the count query repeats the same select, so the two texts must change together.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Entities

Namespace Queries
''' <summary>
''' Has no table or key of its own (see __table and __primarykey); every value is computed by the
''' select in __SQL_Select_All.
''' </summary>
Public Class stock_consignment
    Inherits DDBaseGeneric(OF stock_consignment)

    ''' <summary>
    ''' Backing fields for the properties below. The Integer? and String fields can hold Nothing.
    ''' The Decimal fields hold 0 when Nothing is assigned, because Nothing for a value type is its
    ''' default.
    ''' </summary>
    Private _stockno As Integer?
    Private _stcode As String
    Private _description1 As String
    Private _supplier_nametrading As String
    Private _supplierno As Integer?
    Private _supplier_itemcode As String
    Private _stock_received_qty As Decimal
    Private _stock_sentback_qty As Decimal
    Private _stock_sold_qty As Decimal
    Private _stock_adjusted As Decimal
    ''' <summary>
    ''' Sums every consignment row in the period whatever its module. It equals received minus sent
    ''' back minus sold plus adjusted only when no other module codes occur: for example 10
    ''' received, 2 sent back, 3 sold and 1 adjusted give 10 - 2 - 3 + 1 = 6.
    ''' </summary>
    Private _stock_movement As Decimal
    Private _stock_begin As Decimal
    Private _stock_end As Decimal
    Private _stock_end_nonconsignment As Decimal

    ''' <summary>
    ''' Fixed string, excluded from data-contract serialization like the other double-underscore
    ''' members.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "78df322d27ae77dea5b2c51fc67187177c4a8072"
        End Get
    End Property


    ''' <summary>
    ''' Returns Nothing because rows come from the join in __SQL_Select_All, not from a single
    ''' table.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Always reads Nothing, and the setter discards any value, so this class carries no primary
    ''' key.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property


    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The setter raises PropertyHasChanged only on a real change. Nothing counts as a change only
    ''' if the field was set; otherwise Equals compares with the current value, so assigning the
    ''' same number twice notifies once.
    ''' </summary>
    <DataMember>
    Public Overridable Property stockno As Integer?
        Get
            Return _stockno
        End Get
        Set
            Dim _changed as boolean = false
            If Value Is Nothing Then
                If _stockno IsNot Nothing Then _changed = true
            ElseIf Not Value.Equals(_stockno) Then
                _changed = true
            End If
            If _changed Then
                _stockno = Value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' String Equals is ordinal and case-sensitive, so changing only the letter case counts as a
    ''' change and raises the notification.
    ''' </summary>
    <DataMember>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set
            Dim _changed as boolean = false
            If Value Is Nothing Then
                If _stcode IsNot Nothing Then _changed = true
            ElseIf Not Value.Equals(_stcode) Then
                _changed = true
            End If
            If _changed Then
                _stcode = Value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set
            Dim _changed as boolean = false
            If Value Is Nothing Then
                If _description1 IsNot Nothing Then _changed = true
            ElseIf Not Value.Equals(_description1) Then
                _changed = true
            End If
            If _changed Then
                _description1 = Value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property supplier_nametrading As String
        Get
            Return _supplier_nametrading
        End Get
        Set
            Dim _changed as boolean = false
            If Value Is Nothing Then
                If _supplier_nametrading IsNot Nothing Then _changed = true
            ElseIf Not Value.Equals(_supplier_nametrading) Then
                _changed = true
            End If
            If _changed Then
                _supplier_nametrading = Value
                PropertyHasChanged("supplier_nametrading")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Filled from CRMASTER.CREDITORNO, not stmaster.SUPPLIERNO. It is therefore Nothing when the
    ''' left join finds no creditor, even if stmaster.SUPPLIERNO holds a value.
    ''' </summary>
    <DataMember>
    Public Overridable Property supplierno As Integer?
        Get
            Return _supplierno
        End Get
        Set
            Dim _changed as boolean = false
            If Value Is Nothing Then
                If _supplierno IsNot Nothing Then _changed = true
            ElseIf Not Value.Equals(_supplierno) Then
                _changed = true
            End If
            If _changed Then
                _supplierno = Value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property supplier_itemcode As String
        Get
            Return _supplier_itemcode
        End Get
        Set
            Dim _changed as boolean = false
            If Value Is Nothing Then
                If _supplier_itemcode IsNot Nothing Then _changed = true
            ElseIf Not Value.Equals(_supplier_itemcode) Then
                _changed = true
            End If
            If _changed Then
                _supplier_itemcode = Value
                PropertyHasChanged("supplier_itemcode")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Decimal setters compare by value with &lt;&gt;. So 1.0 and 1.00 count as equal, raise no
    ''' PropertyHasChanged, and the stored scale stays as it was.
    ''' </summary>
    <DataMember>
    Public Overridable Property stock_received_qty As Decimal
        Get
            Return _stock_received_qty
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_received_qty <> Value then _changed = true
            If _changed Then
                _stock_received_qty = Value
                PropertyHasChanged("stock_received_qty")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The select negates the summed quantity of 'RTS' rows, so a stored qty of -5 reports here as
    ''' 5.
    ''' </summary>
    <DataMember>
    Public Overridable Property stock_sentback_qty As Decimal
        Get
            Return _stock_sentback_qty
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_sentback_qty <> Value then _changed = true
            If _changed Then
                _stock_sentback_qty = Value
                PropertyHasChanged("stock_sentback_qty")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Also negated in the select, with 'INV' and 'CRN' rows summed together: a row of -3 and a row
    ''' of 1 give 3 + (-1) = 2.
    ''' </summary>
    <DataMember>
    Public Overridable Property stock_sold_qty As Decimal
        Get
            Return _stock_sold_qty
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_sold_qty <> Value then _changed = true
            If _changed Then
                _stock_sold_qty = Value
                PropertyHasChanged("stock_sold_qty")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Not negated: 'SADJ' and 'STAKE' quantities are summed as stored, so they enter
    ''' stock_movement with their own sign.
    ''' </summary>
    <DataMember>
    Public Overridable Property stock_adjusted As Decimal
        Get
            Return _stock_adjusted
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_adjusted <> Value then _changed = true
            If _changed Then
                _stock_adjusted = Value
                PropertyHasChanged("stock_adjusted")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property stock_movement As Decimal
        Get
            Return _stock_movement
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_movement <> Value then _changed = true
            If _changed Then
                _stock_movement = Value
                PropertyHasChanged("stock_movement")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property stock_begin As Decimal
        Get
            Return _stock_begin
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_begin <> Value then _changed = true
            If _changed Then
                _stock_begin = Value
                PropertyHasChanged("stock_begin")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property stock_end As Decimal
        Get
            Return _stock_end
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_end <> Value then _changed = true
            If _changed Then
                _stock_end = Value
                PropertyHasChanged("stock_end")
            End If
        End Set
    End Property


    <DataMember>
    Public Overridable Property stock_end_nonconsignment As Decimal
        Get
            Return _stock_end_nonconsignment
        End Get
        Set
            Dim _changed as boolean = false
                        if _stock_end_nonconsignment <> Value then _changed = true
            If _changed Then
                _stock_end_nonconsignment = Value
                PropertyHasChanged("stock_end_nonconsignment")
            End If
        End Set
    End Property


''' <summary>
''' Builds a name-to-type map whose keys and types mirror the fourteen properties. The initial
''' capacity of 14 matches that count, so the dictionary never resizes. A fresh dictionary is built
''' on each call.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String,Type)
    Dim _dict As New Dictionary(Of String,Type)(14)
    _dict("stockno") = GetType(Integer?)
    _dict("stcode") = GetType(String)
    _dict("description1") = GetType(String)
    _dict("supplier_nametrading") = GetType(String)
    _dict("supplierno") = GetType(Integer?)
    _dict("supplier_itemcode") = GetType(String)
    _dict("stock_received_qty") = GetType(Decimal)
    _dict("stock_sentback_qty") = GetType(Decimal)
    _dict("stock_sold_qty") = GetType(Decimal)
    _dict("stock_adjusted") = GetType(Decimal)
    _dict("stock_movement") = GetType(Decimal)
    _dict("stock_begin") = GetType(Decimal)
    _dict("stock_end") = GetType(Decimal)
    _dict("stock_end_nonconsignment") = GetType(Decimal)
    Return _dict
End Function

    ''' <summary>
    ''' Copies values from dict straight into the fields, bypassing the setters, so no
    ''' PropertyHasChanged fires. Absent keys leave their field as it was; DBNull.Value clears the
    ''' field to Nothing, which for Decimal fields means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(of String, object), Optional sanitize As Boolean = False)
        Dim _tmp As Object = Nothing

        If dict.TryGetValue("stockno", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stockno = Nothing
            Else
                ' A Nothing entry, as _ToDictionary writes for an empty field, is not DBNull.Value
                ' and reaches this line; CType turns it into an empty Integer?.
                _stockno = CType(_tmp, Integer?)
            End If    
        End If   

        If dict.TryGetValue("stcode", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CType(_tmp, String)
            End If    
        End If   

        If dict.TryGetValue("description1", _tmp) Then
            If _tmp Is DbNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CType(_tmp, String)
            End If    
        End If   

        If dict.TryGetValue("supplier_nametrading", _tmp) Then
            If _tmp Is DbNull.Value Then
                _supplier_nametrading = Nothing
            Else
                _supplier_nametrading = CType(_tmp, String)
            End If    
        End If   

        If dict.TryGetValue("supplierno", _tmp) Then
            If _tmp Is DbNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = CType(_tmp, Integer?)
            End If    
        End If   

        If dict.TryGetValue("supplier_itemcode", _tmp) Then
            If _tmp Is DbNull.Value Then
                _supplier_itemcode = Nothing
            Else
                _supplier_itemcode = CType(_tmp, String)
            End If    
        End If   

        If dict.TryGetValue("stock_received_qty", _tmp) Then
            If _tmp Is DbNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a null quantity cannot be told apart
                ' from a zero total. The select's coalesce already turns empty sums into 0.
                _stock_received_qty = Nothing
            Else
                _stock_received_qty = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_sentback_qty", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_sentback_qty = Nothing
            Else
                _stock_sentback_qty = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_sold_qty", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_sold_qty = Nothing
            Else
                _stock_sold_qty = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_adjusted", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_adjusted = Nothing
            Else
                _stock_adjusted = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_movement", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_movement = Nothing
            Else
                _stock_movement = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_begin", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_begin = Nothing
            Else
                _stock_begin = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_end", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_end = Nothing
            Else
                _stock_end = CType(_tmp, Decimal)
            End If    
        End If   

        If dict.TryGetValue("stock_end_nonconsignment", _tmp) Then
            If _tmp Is DbNull.Value Then
                _stock_end_nonconsignment = Nothing
            Else
                _stock_end_nonconsignment = CType(_tmp, Decimal)
            End If    
        End If   
    End Sub

    ''' <summary>
    ''' Emits every field under its property name. An empty Integer? or String is stored as Nothing,
    ''' not DBNull.Value, and each Decimal is boxed as its value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim _dict As New Dictionary(Of String,Object)(14)
        _dict("stockno") = _stockno
        _dict("stcode") = _stcode
        _dict("description1") = _description1
        _dict("supplier_nametrading") = _supplier_nametrading
        _dict("supplierno") = _supplierno
        _dict("supplier_itemcode") = _supplier_itemcode
        _dict("stock_received_qty") = _stock_received_qty
        _dict("stock_sentback_qty") = _stock_sentback_qty
        _dict("stock_sold_qty") = _stock_sold_qty
        _dict("stock_adjusted") = _stock_adjusted
        _dict("stock_movement") = _stock_movement
        _dict("stock_begin") = _stock_begin
        _dict("stock_end") = _stock_end
        _dict("stock_end_nonconsignment") = _stock_end_nonconsignment
        Return _dict
    End Function

    ''' <summary>
    ''' Reads each column at the ordinal that colidx gives for its name. Names missing from colidx
    ''' leave their fields untouched, so a select returning fewer columns fills only a subset.
    ''' Fields are written directly, without change notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader as System.Data.IDataReader, colidx As Dictionary(Of String,Integer))
        Dim _index As Integer = 0
        
        If colidx.TryGetValue("stockno", _index) Then
            If reader.IsDBNull(_index) Then
                _stockno = Nothing
            Else
                ' GetInt32 reads the value as a 32-bit integer, so the select must return stockno
                ' in a form the reader can give as that type.
                _stockno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("stcode", _index) Then
            If reader.IsDBNull(_index) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("description1", _index) Then
            If reader.IsDBNull(_index) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("supplier_nametrading", _index) Then
            If reader.IsDBNull(_index) Then
                _supplier_nametrading = Nothing
            Else
                _supplier_nametrading = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("supplierno", _index) Then
            If reader.IsDBNull(_index) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("supplier_itemcode", _index) Then
            If reader.IsDBNull(_index) Then
                _supplier_itemcode = Nothing
            Else
                _supplier_itemcode = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("stock_received_qty", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_received_qty = Nothing
            Else
                ' With coalesce(...,0) around each sum in the select, these quantity columns never
                ' come back null from it, so in that case the IsDBNull branch is not taken.
                _stock_received_qty = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_sentback_qty", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_sentback_qty = Nothing
            Else
                _stock_sentback_qty = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_sold_qty", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_sold_qty = Nothing
            Else
                _stock_sold_qty = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_adjusted", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_adjusted = Nothing
            Else
                _stock_adjusted = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_movement", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_movement = Nothing
            Else
                _stock_movement = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_begin", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_begin = Nothing
            Else
                _stock_begin = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_end", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_end = Nothing
            Else
                _stock_end = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("stock_end_nonconsignment", _index) Then
            If reader.IsDBNull(_index) Then
                _stock_end_nonconsignment = Nothing
            Else
                _stock_end_nonconsignment = reader.GetDecimal(_index)
            End If
        End If
    End Sub


    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            Dim _xml As XElement = <sql><![CDATA[select 
stockno,
stcode,
description1,
CRMASTER.NAMETRADING as supplier_nametrading,
CRMASTER.CREDITORNO as supplierno,
stmaster.SUPPLIERSTNO as supplier_itemcode,
coalesce(
(select sum(qty) as qty from stdetail  where MODULE = 'GRV' and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_received_qty,
coalesce(
(select sum(qty*-1) as qty from stdetail  where MODULE = 'RTS' and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_sentback_qty,
coalesce(
(select sum(qty*-1) as qty from stdetail  where (MODULE = 'INV' OR MODULE = 'CRN') and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_sold_qty,
coalesce(
(select sum(qty) as qty from stdetail  where (MODULE = 'SADJ' OR MODULE = 'STAKE') and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_adjusted,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 1 AND stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_movement,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 1 AND stdetail.stockno = stmaster.stockno AND STDATE < @fromdate )
,0) as stock_begin,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 1 AND stdetail.stockno = stmaster.stockno AND STDATE <= @todate)
,0) as stock_end,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 0 AND stdetail.stockno = stmaster.stockno AND STDATE <= @todate)
,0) as stock_end_nonconsignment


from
stmaster
left join CRMASTER on (stmaster.SUPPLIERNO = CRMASTER.CREDITORNO)
WHERE
stmaster.is_consignment = 1
]]></sql>
            Return _xml.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows of the same select by wrapping it as a derived table. Any change to the text
    ''' of __SQL_Select_All must be copied here, or the count will disagree with the rows returned.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim _xml As XElement = <sql><![CDATA[SELECT count(*) FROM (select 
stockno,
stcode,
description1,
CRMASTER.NAMETRADING as supplier_nametrading,
CRMASTER.CREDITORNO as supplierno,
stmaster.SUPPLIERSTNO as supplier_itemcode,
coalesce(
(select sum(qty) as qty from stdetail  where MODULE = 'GRV' and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_received_qty,
coalesce(
(select sum(qty*-1) as qty from stdetail  where MODULE = 'RTS' and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_sentback_qty,
coalesce(
(select sum(qty*-1) as qty from stdetail  where (MODULE = 'INV' OR MODULE = 'CRN') and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_sold_qty,
coalesce(
(select sum(qty) as qty from stdetail  where (MODULE = 'SADJ' OR MODULE = 'STAKE') and is_consignment = 1 and stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_adjusted,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 1 AND stdetail.stockno = stmaster.stockno AND STDATE between @fromdate and @todate)
,0) as stock_movement,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 1 AND stdetail.stockno = stmaster.stockno AND STDATE < @fromdate )
,0) as stock_begin,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 1 AND stdetail.stockno = stmaster.stockno AND STDATE <= @todate)
,0) as stock_end,
coalesce(
(select sum(qty) as qty from stdetail  where is_consignment = 0 AND stdetail.stockno = stmaster.stockno AND STDATE <= @todate)
,0) as stock_end_nonconsignment


from
stmaster
left join CRMASTER on (stmaster.SUPPLIERNO = CRMASTER.CREDITORNO)
WHERE
stmaster.is_consignment = 1
)]]></sql>
            Return _xml.Value
        End Get
    End Property

End Class
End Namespace
