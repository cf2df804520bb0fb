' Maps each row of a lot-level stock query, limited to stock items with lot tracking on, that
' joins the item master, lot, warehouse level, warehouse and unit price tables. Each of the
' seventeen columns has a backing field and a property whose setter calls PropertyHasChanged only
' when the value really changes. Rows come in through _FromSQLReader, which reads columns by
' ordinal from a name-to-index map, or through _FromDictionary. Both loaders write the fields
' directly, so loading raises no change notices. _ToDictionary hands the fields back under the
' same names, and the two SQL properties hold the select and its row count.
Imports melredor.API
Imports OFXSharp
Imports System.Xml.Linq
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' A row type for a query rather than a table: it has no table name or key, and its columns are the
''' aliases of the select in __SQL_Select_All.
''' </summary>
Public Class stock_lot_warehouse_levels
    Inherits DDBaseGeneric(Of stock_lot_warehouse_levels)

    ''' <summary>
    ''' A fixed hex string returned as is; IgnoreDataMember keeps it, like the other
    ''' double-underscore members, out of serialized data.
    ''' </summary>
    <IgnoreDataMember>
    Readonly Property [__qhash] As String
        Get
            Return "dacce7d7aaef91b29e1c44e09f9055905a626459"
        End Get
    End Property

    ''' <summary>
    ''' Nothing here, together with the empty key members below, leaves the row with no backing
    ''' table to write to.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Always reads as Nothing, and the empty setter discards any value given, so assigning a key
    ''' has no effect.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' An empty column name, matching the absent key above.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Nullable, so the setter and both loaders can hold a missing value instead of forcing 0.
    ''' </summary>
    Private _stockno As Integer?
    <DataMember>
    Public Overridable Property stockno() As Integer?
        Get
            Return _stockno
        End Get
        Set(value As Integer?)
            ' A null value counts as a change only when the field holds something, and a non-null
            ' value is compared with Equals. Setting 5 over 5 does nothing, while 5 over Nothing
            ' or Nothing over 5 raises the notice once.
            Dim _chg = False
            If value Is Nothing Then
                If _stockno IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_stockno) Then
                _chg = True
            End If
            ' The field update and the notice happen together and only on a change, so a listener
            ' never sees a notice without a new value.
            If _chg Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    Private _stcode As String
    <DataMember>
    Public Overridable Property stcode() As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            ' String.Equals(Object) compares ordinally and is case-sensitive, so "abc" set over
            ' "ABC" counts as a change.
            Dim _chg = False
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_stcode) Then
                _chg = True
            End If
            If _chg Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    Private _description1 As String
    <DataMember>
    Public Overridable Property description1() As String
        Get
            Return _description1
        End Get
        Set(value As String)
            Dim _chg = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_description1) Then
                _chg = True
            End If
            If _chg Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled from STOCK_UNIT_PRICE.priceno, the unit price row that the level's UNITNO points to.
    ''' </summary>
    Private _unitno As Integer?
    <DataMember>
    Public Overridable Property unitno() As Integer?
        Get
            Return _unitno
        End Get
        Set(value As Integer?)
            Dim _chg = False
            If value Is Nothing Then
                If _unitno IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_unitno) Then
                _chg = True
            End If
            If _chg Then
                _unitno = value
                PropertyHasChanged("unitno")
            End If
        End Set
    End Property

    Private _unit_name As String
    <DataMember>
    Public Overridable Property unit_name() As String
        Get
            Return _unit_name
        End Get
        Set(value As String)
            Dim _chg = False
            If value Is Nothing Then
                If _unit_name IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_unit_name) Then
                _chg = True
            End If
            If _chg Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal, not nullable: a null column reaches this field as Nothing, which Visual Basic
    ''' stores as 0, so a missing quantity reads as 0.
    ''' </summary>
    Private _unit_quantity As Decimal
    <DataMember>
    Public Overridable Property unit_quantity() As Decimal
        Get
            Return _unit_quantity
        End Get
        Set(value As Decimal)
            Dim _chg = False
            ' The = operator on Decimal compares numeric value and ignores scale, so setting 1.00
            ' over 1.0 raises no notice.
            If Not _unit_quantity = value Then
                _chg = True
            End If
            If _chg Then
                _unit_quantity = value
                PropertyHasChanged("unit_quantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The warehouse's NAME, found through the level row's WAREHOUSENO.
    ''' </summary>
    Private _warehouse_name As String
    <DataMember>
    Public Overridable Property warehouse_name() As String
        Get
            Return _warehouse_name
        End Get
        Set(value As String)
            Dim _chg = False
            If value Is Nothing Then
                If _warehouse_name IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_warehouse_name) Then
                _chg = True
            End If
            If _chg Then
                _warehouse_name = value
                PropertyHasChanged("warehouse_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from the level row; like the other Decimal columns, a null turns into 0.
    ''' </summary>
    Private _quantity_on_hand As Decimal
    <DataMember>
    Public Overridable Property quantity_on_hand() As Decimal
        Get
            Return _quantity_on_hand
        End Get
        Set(value As Decimal)
            Dim _chg = False
            If Not _quantity_on_hand = value Then
                _chg = True
            End If
            If _chg Then
                _quantity_on_hand = value
                PropertyHasChanged("quantity_on_hand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The C_MODIFIED column of the warehouse level row, renamed so it does not clash with other
    ''' tables' columns.
    ''' </summary>
    Private _c_mod_wlevel As Date?
    <DataMember>
    Public Overridable Property c_mod_wlevel() As Date?
        Get
            Return _c_mod_wlevel
        End Get
        Set(value As Date?)
            Dim _chg = False
            If value Is Nothing Then
                If _c_mod_wlevel IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_c_mod_wlevel) Then
                _chg = True
            End If
            If _chg Then
                _c_mod_wlevel = value
                PropertyHasChanged("c_mod_wlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The warehouse number as stored on the level row, the same key used to look up
    ''' warehouse_name.
    ''' </summary>
    Private _warehouseno As Integer?
    <DataMember>
    Public Overridable Property warehouseno() As Integer?
        Get
            Return _warehouseno
        End Get
        Set(value As Integer?)
            Dim _chg = False
            If value Is Nothing Then
                If _warehouseno IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_warehouseno) Then
                _chg = True
            End If
            If _chg Then
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.AVECOPR, uncast. stockvalue is built from both inputs cast to two decimals, so it
    ''' need not equal unitvalue times quantity_on_hand. For a unitvalue of 1.255 and a quantity of
    ''' 3, the plain product 3.765 has three decimals, while stockvalue never carries more than two.
    ''' </summary>
    Private _unitvalue As Decimal
    <DataMember>
    Public Overridable Property unitvalue() As Decimal
        Get
            Return _unitvalue
        End Get
        Set(value As Decimal)
            Dim _chg = False
            If Not _unitvalue = value Then
                _chg = True
            End If
            If _chg Then
                _unitvalue = value
                PropertyHasChanged("unitvalue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Worked example from the select: an AVECOPR of 2.50 and a quantity of 4 give 2.50 × 4.00 =
    ''' 10.00.
    ''' </summary>
    Private _stockvalue As Decimal
    <DataMember>
    Public Overridable Property stockvalue() As Decimal
        Get
            Return _stockvalue
        End Get
        Set(value As Decimal)
            Dim _chg = False
            If Not _stockvalue = value Then
                _chg = True
            End If
            If _chg Then
                _stockvalue = value
                PropertyHasChanged("stockvalue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lot key; it also links the lot to its warehouse level rows in the select.
    ''' </summary>
    Private _lotno As Integer?
    <DataMember>
    Public Overridable Property lotno() As Integer?
        Get
            Return _lotno
        End Get
        Set(value As Integer?)
            Dim _chg = False
            If value Is Nothing Then
                If _lotno IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_lotno) Then
                _chg = True
            End If
            If _chg Then
                _lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property

    Private _lot_reference As String
    <DataMember>
    Public Overridable Property lot_reference() As String
        Get
            Return _lot_reference
        End Get
        Set(value As String)
            Dim _chg = False
            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_lot_reference) Then
                _chg = True
            End If
            If _chg Then
                _lot_reference = value
                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean, so a null ACTIVE column loads as False; the setter can use &lt;&gt; because there
    ''' is no null case.
    ''' </summary>
    Private _active As Boolean
    <DataMember>
    Public Overridable Property active() As Boolean
        Get
            Return _active
        End Get
        Set(value As Boolean)
            Dim _chg = False
            If _active <> value Then
                _chg = True
            End If
            If _chg Then
                _active = value
                PropertyHasChanged("active")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a lot with no expiry stays Nothing instead of taking a default date.
    ''' </summary>
    Private _expiry_date As Date?
    <DataMember>
    Public Overridable Property expiry_date() As Date?
        Get
            Return _expiry_date
        End Get
        Set(value As Date?)
            Dim _chg = False
            If value Is Nothing Then
                If _expiry_date IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_expiry_date) Then
                _chg = True
            End If
            If _chg Then
                _expiry_date = value
                PropertyHasChanged("expiry_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The lot's nota column, passed through as text.
    ''' </summary>
    Private _nota As String
    <DataMember>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim _chg = False
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    _chg = True
                End If
            ElseIf Not value.Equals(_nota) Then
                _chg = True
            End If
            If _chg Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property


    ''' <summary>
    ''' A name-to-type map for the seventeen columns, built with capacity 17 so it never resizes.
    ''' Nullable types mark columns that can stay null, while Decimal and Boolean columns turn null
    ''' into 0 or False. The keys must stay spelled as in the loaders and in _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(17)
        ret("stockno") = GetType(Integer?)
        ret("stcode") = GetType(String)
        ret("description1") = GetType(String)
        ret("unitno") = GetType(Integer?)
        ret("unit_name") = GetType(String)
        ret("unit_quantity") = GetType(Decimal)
        ret("warehouse_name") = GetType(String)
        ret("quantity_on_hand") = GetType(Decimal)
        ret("c_mod_wlevel") = GetType(Date?)
        ret("warehouseno") = GetType(Integer?)
        ret("unitvalue") = GetType(Decimal)
        ret("stockvalue") = GetType(Decimal)
        ret("lotno") = GetType(Integer?)
        ret("lot_reference") = GetType(String)
        ret("active") = GetType(Boolean)
        ret("expiry_date") = GetType(Date?)
        ret("nota") = GetType(String)
        Return ret
    End Function

    ''' <summary>
    ''' Writes the fields straight from a dictionary, bypassing the setters, so no change notice
    ''' fires. An absent key leaves its field as it was, so a partial dictionary updates only the
    ''' named columns. Any value other than DBNull goes through Visual Basic's implicit conversion
    ''' from Object, which throws InvalidCastException when it cannot convert, such as a non-numeric
    ''' string for stockno.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' One Object slot is reused for every lookup; each TryGetValue overwrites it before it is
        ' read.
        Dim o As Object = Nothing
        If dict.TryGetValue("stockno", o) Then
            If o Is System.DBNull.Value Then
                _stockno = Nothing
            Else
                ' A plain Nothing, not DBNull, also lands here and leaves the nullable field
                ' empty. That is what _ToDictionary writes for null fields, so a round trip keeps
                ' nulls.
                _stockno = o
            End If
        End If
        If dict.TryGetValue("stcode", o) Then
            If o Is System.DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = o
            End If
        End If
        If dict.TryGetValue("description1", o) Then
            If o Is System.DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = o
            End If
        End If
        If dict.TryGetValue("unitno", o) Then
            If o Is System.DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = o
            End If
        End If
        If dict.TryGetValue("unit_name", o) Then
            If o Is System.DBNull.Value Then
                _unit_name = Nothing
            Else
                _unit_name = o
            End If
        End If
        If dict.TryGetValue("unit_quantity", o) Then
            If o Is System.DBNull.Value Then
                ' For a Decimal field this Nothing is stored as 0.
                _unit_quantity = Nothing
            Else
                _unit_quantity = o
            End If
        End If
        If dict.TryGetValue("warehouse_name", o) Then
            If o Is System.DBNull.Value Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = o
            End If
        End If
        If dict.TryGetValue("quantity_on_hand", o) Then
            If o Is System.DBNull.Value Then
                _quantity_on_hand = Nothing
            Else
                _quantity_on_hand = o
            End If
        End If
        If dict.TryGetValue("c_mod_wlevel", o) Then
            If o Is System.DBNull.Value Then
                _c_mod_wlevel = Nothing
            Else
                _c_mod_wlevel = o
            End If
        End If
        If dict.TryGetValue("warehouseno", o) Then
            If o Is System.DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = o
            End If
        End If
        If dict.TryGetValue("unitvalue", o) Then
            If o Is System.DBNull.Value Then
                _unitvalue = Nothing
            Else
                _unitvalue = o
            End If
        End If
        If dict.TryGetValue("stockvalue", o) Then
            If o Is System.DBNull.Value Then
                _stockvalue = Nothing
            Else
                _stockvalue = o
            End If
        End If
        If dict.TryGetValue("lotno", o) Then
            If o Is System.DBNull.Value Then
                _lotno = Nothing
            Else
                _lotno = o
            End If
        End If
        If dict.TryGetValue("lot_reference", o) Then
            If o Is System.DBNull.Value Then
                _lot_reference = Nothing
            Else
                _lot_reference = o
            End If
        End If
        If dict.TryGetValue("active", o) Then
            If o Is System.DBNull.Value Then
                ' Stored as False when ACTIVE is null.
                _active = Nothing
            Else
                _active = o
            End If
        End If
        If dict.TryGetValue("expiry_date", o) Then
            If o Is System.DBNull.Value Then
                _expiry_date = Nothing
            Else
                _expiry_date = o
            End If
        End If
        If dict.TryGetValue("nota", o) Then
            If o Is System.DBNull.Value Then
                _nota = Nothing
            Else
                _nota = o
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every field into a new 17-entry dictionary keyed as in _FromDictionary. Null fields
    ''' go in as Nothing, not DBNull, and Decimal and Boolean fields always carry a value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(17)
        ret("stockno") = _stockno
        ret("stcode") = _stcode
        ret("description1") = _description1
        ret("unitno") = _unitno
        ret("unit_name") = _unit_name
        ret("unit_quantity") = _unit_quantity
        ret("warehouse_name") = _warehouse_name
        ret("quantity_on_hand") = _quantity_on_hand
        ret("c_mod_wlevel") = _c_mod_wlevel
        ret("warehouseno") = _warehouseno
        ret("unitvalue") = _unitvalue
        ret("stockvalue") = _stockvalue
        ret("lotno") = _lotno
        ret("lot_reference") = _lot_reference
        ret("active") = _active
        ret("expiry_date") = _expiry_date
        ret("nota") = _nota
        Return ret
    End Function

    ''' <summary>
    ''' Reads the reader's current row. colidx maps each column name to its ordinal, so one map
    ''' built for a result set serves every row; a name missing from it skips that field and leaves
    ''' it unchanged. IsDBNull is checked first because the typed getters cannot return null.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' Reused for every lookup; TryGetValue sets it before each read.
        Dim i As Integer = 0
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                ' The typed getters expect the column's provider type to match, so a column of
                ' another type can make them throw.
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("stcode", i) Then
            If reader.IsDBNull(i) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("description1", i) Then
            If reader.IsDBNull(i) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("unitno", i) Then
            If reader.IsDBNull(i) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("unit_name", i) Then
            If reader.IsDBNull(i) Then
                _unit_name = Nothing
            Else
                _unit_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("unit_quantity", i) Then
            If reader.IsDBNull(i) Then
                _unit_quantity = Nothing
            Else
                ' GetDecimal also fits stockvalue, which the select declares as decimal(18,2).
                _unit_quantity = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("warehouse_name", i) Then
            If reader.IsDBNull(i) Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("quantity_on_hand", i) Then
            If reader.IsDBNull(i) Then
                _quantity_on_hand = Nothing
            Else
                _quantity_on_hand = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("c_mod_wlevel", i) Then
            If reader.IsDBNull(i) Then
                _c_mod_wlevel = Nothing
            Else
                _c_mod_wlevel = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("warehouseno", i) Then
            If reader.IsDBNull(i) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("unitvalue", i) Then
            If reader.IsDBNull(i) Then
                _unitvalue = Nothing
            Else
                _unitvalue = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("stockvalue", i) Then
            If reader.IsDBNull(i) Then
                _stockvalue = Nothing
            Else
                _stockvalue = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("lotno", i) Then
            If reader.IsDBNull(i) Then
                _lotno = Nothing
            Else
                _lotno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("lot_reference", i) Then
            If reader.IsDBNull(i) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("active", i) Then
            If reader.IsDBNull(i) Then
                _active = Nothing
            Else
                ' A null ACTIVE column is handled by the Nothing branch above, giving False.
                _active = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("expiry_date", i) Then
            If reader.IsDBNull(i) Then
                _expiry_date = Nothing
            Else
                _expiry_date = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The base select. The inner join to STOCK_LOT keeps only items that have at least one lot,
    ''' and the WHERE clause keeps only items with IS_LOT_TRACKING = 1. Each output row pairs a lot
    ''' with one of its level rows and that row's warehouse and unit price.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The XML literal with CDATA lets the SQL keep its quotes, such as the quoted "ACTIVE"
            ' identifier, and its casts verbatim; r.Value returns the CDATA text without the sql
            ' tags.
            Dim r As XElement = <sql><![CDATA[SELECT
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,     
  STOCK_UNIT_PRICE.priceno as unitno,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_WAREHOUSE.NAME AS warehouse_name,
  STOCK_LOT_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
  STOCK_LOT_WAREHOUSE_LEVEL.C_MODIFIED AS c_mod_wlevel,
  STOCK_LOT_WAREHOUSE_LEVEL.WAREHOUSENO,
  STMASTER.AVECOPR as unitvalue,
  cast(cast(STMASTER.AVECOPR as decimal(18,2)) * cast(STOCK_LOT_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as decimal(18,2)) as decimal(18,2)) as stockvalue,
  stock_lot.lotno,
  STOCK_LOT.LOT_REFERENCE,
  STOCK_LOT."ACTIVE",
  STOCK_LOT.EXPIRY_DATE,
  stock_lot.nota  
FROM
  STMASTER
  inner join STOCK_LOT on stock_lot.stockno = stmaster.stockno
  LEFT JOIN STOCK_LOT_WAREHOUSE_LEVEL ON STOCK_LOT_WAREHOUSE_LEVEL.lotno = stock_lot.lotno
  INNER JOIN STOCK_WAREHOUSE ON STOCK_LOT_WAREHOUSE_LEVEL.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_LOT_WAREHOUSE_LEVEL.UNITNO = STOCK_UNIT_PRICE.PRICENO  
where STMASTER.IS_LOT_TRACKING = 1]]></sql>
            ' A new XElement is built from the literal on each read of the property.
            Return r.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows of the same select by wrapping it as a subquery. The count matches the rows
    ''' __SQL_Select_All returns only while the two texts stay identical, so they must be changed
    ''' together.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' count(*) does not use the inner column list; it is kept identical to the select so
            ' the two stay easy to compare.
            Dim r As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,     
  STOCK_UNIT_PRICE.priceno as unitno,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_WAREHOUSE.NAME AS warehouse_name,
  STOCK_LOT_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
  STOCK_LOT_WAREHOUSE_LEVEL.C_MODIFIED AS c_mod_wlevel,
  STOCK_LOT_WAREHOUSE_LEVEL.WAREHOUSENO,
  STMASTER.AVECOPR as unitvalue,
  cast(cast(STMASTER.AVECOPR as decimal(18,2)) * cast(STOCK_LOT_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as decimal(18,2)) as decimal(18,2)) as stockvalue,
  stock_lot.lotno,
  STOCK_LOT.LOT_REFERENCE,
  STOCK_LOT."ACTIVE",
  STOCK_LOT.EXPIRY_DATE,
  stock_lot.nota  
FROM
  STMASTER
  inner join STOCK_LOT on stock_lot.stockno = stmaster.stockno
  LEFT JOIN STOCK_LOT_WAREHOUSE_LEVEL ON STOCK_LOT_WAREHOUSE_LEVEL.lotno = stock_lot.lotno
  INNER JOIN STOCK_WAREHOUSE ON STOCK_LOT_WAREHOUSE_LEVEL.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_LOT_WAREHOUSE_LEVEL.UNITNO = STOCK_UNIT_PRICE.PRICENO  
where STMASTER.IS_LOT_TRACKING = 1)]]></sql>
            ' Returned as plain text, like the select, without the sql tags.
            Return r.Value
        End Get
    End Property

End Class

End Namespace
