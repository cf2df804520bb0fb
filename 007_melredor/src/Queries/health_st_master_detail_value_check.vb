' Loads rows of a stock valuation check into typed fields. Each row compares a stock item's master
' value (quantity in stock times average cost) with the summed cost of its detail rows. Rows
' arrive either from an IDataReader through _FromSQLReader or from a dictionary keyed by column
' name through _FromDictionary, and _ToDictionary writes the same fourteen names back out. Both
' loaders write the private fields directly, so PropertyHasChanged fires only when a caller
' assigns through a public property. The two SQL properties carry the same select, one returning
' the rows and one counting them, so they have to be edited together.
Option Strict Off
Option Explicit On

Imports FirebirdSql.Data.FirebirdClient
Imports System.Data

Namespace Queries
''' <summary>
''' One instance holds one row of the query result; the overridden members below supply the row
''' mapping and SQL text to the generic base.
''' </summary>
Public Class health_st_master_detail_value_check
	Inherits DDBaseGeneric(Of health_st_master_detail_value_check)

    ''' <summary>
    ''' Returns a fixed constant string. Like the other double-underscore members here, it is left
    ''' out of data-contract serialization.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            Return "01145a4af3602b51f60c4257317c5557aef33142"
        End Get
    End Property

    ''' <summary>
    ''' Nothing, because each row is computed by the select below rather than read from one table.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The rows have no key: the getter always yields Nothing and the setter throws away whatever
    ''' it is given.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Empty string, in line with the absent primary key above.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Maps each result column name to its CLR type, in the same order as the select list. Only
    ''' stockno and datesold are nullable; the numeric columns are plain Decimal.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 14 matches the number of entries added below, so the dictionary never
        ' has to grow.
        Dim fields As New Dictionary(Of String, Type)(14)

        fields.Add("stockno", GetType(System.Nullable(Of Integer)))
        fields.Add("stcode", GetType(String))
        fields.Add("stmaster_value", GetType(Decimal))
        fields.Add("stdetail_value", GetType(Decimal))
        fields.Add("diff", GetType(Decimal))
        fields.Add("avgdiffeffect", GetType(Decimal))
        fields.Add("diffperc", GetType(Decimal))
        fields.Add("instock", GetType(Decimal))
        fields.Add("avecopr", GetType(Decimal))
        fields.Add("datesold", GetType(System.Nullable(Of Date)))
        fields.Add("stdetail_avg", GetType(Decimal))
        fields.Add("description1", GetType(String))
        fields.Add("valuationmethod", GetType(String))
        fields.Add("commentary", GetType(String))

        Return fields
    End Function

    ''' <summary>
    ''' Copies values from a dictionary keyed by the lower-case column names, matched with that
    ''' dictionary's own comparer. A missing key leaves its field unchanged, so a partial dictionary
    ''' updates only the columns it holds. Fields are set directly, so no change notification is
    ''' raised during loading.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim value As Object = Nothing

        If dict.TryGetValue("stockno", value) Then
            ' DBNull is tested first so that it becomes an empty Nullable instead of reaching
            ' CType.
            If value Is System.DBNull.Value Then
                _stockno = Nothing
            Else
                ' With Option Strict Off, CType converts the boxed value at run time; a value that
                ' cannot be turned into an Integer throws InvalidCastException.
                _stockno = CType(value, System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("stcode", value) Then
            If value Is System.DBNull.Value Then
                _stcode = Nothing
            Else
                ' CStr also accepts non-string values, so a number stored under this key loads as
                ' its text.
                _stcode = CStr(value)
            End If
        End If

        If dict.TryGetValue("stmaster_value", value) Then
            ' Assigning Nothing to a Decimal gives 0 in VB, so after loading, a database null and
            ' a real zero look the same in this and every other Decimal field.
            If value Is System.DBNull.Value Then
                _stmaster_value = Nothing
            Else
                _stmaster_value = CDec(value)
            End If
        End If

        If dict.TryGetValue("stdetail_value", value) Then
            If value Is System.DBNull.Value Then
                _stdetail_value = Nothing
            Else
                _stdetail_value = CDec(value)
            End If
        End If

        If dict.TryGetValue("diff", value) Then
            If value Is System.DBNull.Value Then
                _diff = Nothing
            Else
                _diff = CDec(value)
            End If
        End If

        If dict.TryGetValue("avgdiffeffect", value) Then
            If value Is System.DBNull.Value Then
                _avgdiffeffect = Nothing
            Else
                _avgdiffeffect = CDec(value)
            End If
        End If

        If dict.TryGetValue("diffperc", value) Then
            If value Is System.DBNull.Value Then
                _diffperc = Nothing
            Else
                _diffperc = CDec(value)
            End If
        End If

        If dict.TryGetValue("instock", value) Then
            If value Is System.DBNull.Value Then
                _instock = Nothing
            Else
                _instock = CDec(value)
            End If
        End If

        If dict.TryGetValue("avecopr", value) Then
            If value Is System.DBNull.Value Then
                _avecopr = Nothing
            Else
                _avecopr = CDec(value)
            End If
        End If

        If dict.TryGetValue("datesold", value) Then
            If value Is System.DBNull.Value Then
                _datesold = Nothing
            Else
                ' Same run-time conversion as stockno: a value that cannot be read as a date
                ' throws.
                _datesold = CType(value, System.Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("stdetail_avg", value) Then
            If value Is System.DBNull.Value Then
                _stdetail_avg = Nothing
            Else
                _stdetail_avg = CDec(value)
            End If
        End If

        If dict.TryGetValue("description1", value) Then
            If value Is System.DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CStr(value)
            End If
        End If

        If dict.TryGetValue("valuationmethod", value) Then
            If value Is System.DBNull.Value Then
                _valuationmethod = Nothing
            Else
                _valuationmethod = CStr(value)
            End If
        End If

        If dict.TryGetValue("commentary", value) Then
            If value Is System.DBNull.Value Then
                _commentary = Nothing
            Else
                _commentary = CStr(value)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reverse of _FromDictionary using the same fourteen keys. Decimal columns are boxed as
    ''' Decimal, so a loaded database null comes back as 0 rather than DBNull. An empty stockno or
    ''' datesold boxes as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Capacity 14 matches the keys added below.
        Dim dict As New Dictionary(Of String, Object)(14)

        dict.Add("stockno", _stockno)
        dict.Add("stcode", _stcode)
        dict.Add("stmaster_value", _stmaster_value)
        dict.Add("stdetail_value", _stdetail_value)
        dict.Add("diff", _diff)
        dict.Add("avgdiffeffect", _avgdiffeffect)
        dict.Add("diffperc", _diffperc)
        dict.Add("instock", _instock)
        dict.Add("avecopr", _avecopr)
        dict.Add("datesold", _datesold)
        dict.Add("stdetail_avg", _stdetail_avg)
        dict.Add("description1", _description1)
        dict.Add("valuationmethod", _valuationmethod)
        dict.Add("commentary", _commentary)
        Return dict
    End Function

    ''' <summary>
    ''' Loads the current reader row, taking each column's ordinal from colidx instead of asking the
    ''' reader by name. A column missing from colidx is skipped and its field keeps its previous
    ''' value. As with the dictionary loader, fields are set without notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0

        If colidx.TryGetValue("stockno", idx) Then
            ' IsDBNull is checked before every typed read because typed getters such as GetInt32
            ' throw when the column is null.
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                ' GetInt32 returns a plain Integer, which widens into the Nullable field.
                _stockno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("stmaster_value", idx) Then
            If reader.IsDBNull(idx) Then
                _stmaster_value = Nothing
            Else
                _stmaster_value = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("stdetail_value", idx) Then
            If reader.IsDBNull(idx) Then
                _stdetail_value = Nothing
            Else
                _stdetail_value = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("diff", idx) Then
            If reader.IsDBNull(idx) Then
                _diff = Nothing
            Else
                _diff = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("avgdiffeffect", idx) Then
            If reader.IsDBNull(idx) Then
                _avgdiffeffect = Nothing
            Else
                _avgdiffeffect = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("diffperc", idx) Then
            If reader.IsDBNull(idx) Then
                _diffperc = Nothing
            Else
                _diffperc = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("instock", idx) Then
            If reader.IsDBNull(idx) Then
                _instock = Nothing
            Else
                _instock = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("avecopr", idx) Then
            If reader.IsDBNull(idx) Then
                _avecopr = Nothing
            Else
                _avecopr = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("datesold", idx) Then
            If reader.IsDBNull(idx) Then
                _datesold = Nothing
            Else
                ' GetDateTime returns a Date that widens into the Nullable field, keeping its time
                ' part.
                _datesold = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("stdetail_avg", idx) Then
            If reader.IsDBNull(idx) Then
                _stdetail_avg = Nothing
            Else
                _stdetail_avg = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("valuationmethod", idx) Then
            If reader.IsDBNull(idx) Then
                _valuationmethod = Nothing
            Else
                _valuationmethod = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("commentary", idx) Then
            If reader.IsDBNull(idx) Then
                _commentary = Nothing
            Else
                _commentary = reader.GetString(idx)
            End If
        End If

    End Sub

    '''<summary>
    ''' The stockno property maps to the 'STOCKNO' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property stockno As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set
            ' PropertyHasChanged is raised only on a real change: clearing an already empty value
            ' or assigning the same number does nothing.
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _stockno.HasValue Then hasChanged = True
            ElseIf Not Value.Equals(_stockno) Then
                hasChanged = True
            End If
            If hasChanged Then
                ' The field is assigned before the notification, so handlers that read stockno see
                ' the new value.
                _stockno = Value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As System.Nullable(Of Integer)

    '''<summary>
    ''' The stcode property maps to the 'STCODE' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set
            ' Strings are compared with String.Equals, which is ordinal and case-sensitive, so
            ' changing "abc" to "ABC" counts as a change. Setting Nothing over Nothing does not.
            Dim hasChanged As Boolean = False
            If Value Is Nothing Then
                If _stcode IsNot Nothing Then hasChanged = True
            ElseIf Not Value.Equals(_stcode) Then
                hasChanged = True
            End If
            If hasChanged Then
                _stcode = Value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As String

    '''<summary>
    ''' The stmaster_value property maps to the 'STMASTER_VALUE' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property stmaster_value As Decimal
        Get
            Return _stmaster_value
        End Get
        Set
            Dim hasChanged As Boolean = False
            ' Decimal comparison is by numeric value, so 1.0 and 1.00 count as equal and raise no
            ' notification.
            If _stmaster_value <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _stmaster_value = Value
                PropertyHasChanged("stmaster_value")
            End If
        End Set
    End Property
    Private _stmaster_value As Decimal

    '''<summary>
    ''' The stdetail_value property maps to the 'STDETAIL_VALUE' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property stdetail_value As Decimal
        Get
            Return _stdetail_value
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _stdetail_value <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _stdetail_value = Value
                PropertyHasChanged("stdetail_value")
            End If
        End Set
    End Property
    Private _stdetail_value As Decimal

    '''<summary>
    ''' The diff property maps to the 'DIFF' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property diff As Decimal
        Get
            Return _diff
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _diff <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _diff = Value
                PropertyHasChanged("diff")
            End If
        End Set
    End Property
    Private _diff As Decimal

    '''<summary>
    ''' The avgdiffeffect property maps to the 'AVGDIFFEFFECT' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property avgdiffeffect As Decimal
        Get
            Return _avgdiffeffect
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _avgdiffeffect <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _avgdiffeffect = Value
                PropertyHasChanged("avgdiffeffect")
            End If
        End Set
    End Property
    Private _avgdiffeffect As Decimal

    '''<summary>
    ''' The diffperc property maps to the 'DIFFPERC' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property diffperc As Decimal
        Get
            Return _diffperc
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _diffperc <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _diffperc = Value
                PropertyHasChanged("diffperc")
            End If
        End Set
    End Property
    Private _diffperc As Decimal

    '''<summary>
    ''' The instock property maps to the 'INSTOCK' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property instock As Decimal
        Get
            Return _instock
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _instock <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _instock = Value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property
    Private _instock As Decimal

    '''<summary>
    ''' The avecopr property maps to the 'AVECOPR' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property avecopr As Decimal
        Get
            Return _avecopr
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _avecopr <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _avecopr = Value
                PropertyHasChanged("avecopr")
            End If
        End Set
    End Property
    Private _avecopr As Decimal

    '''<summary>
    ''' The datesold property maps to the 'DATESOLD' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property datesold As System.Nullable(Of Date)
        Get
            Return _datesold
        End Get
        Set
            ' The nullable comparison looks at the full date and time, so the same day at a
            ' different time counts as a change.
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _datesold.HasValue Then hasChanged = True
            ElseIf Not Value.Equals(_datesold) Then
                hasChanged = True
            End If
            If hasChanged Then
                _datesold = Value
                PropertyHasChanged("datesold")
            End If
        End Set
    End Property
    Private _datesold As System.Nullable(Of Date)

    '''<summary>
    ''' The stdetail_avg property maps to the 'STDETAIL_AVG' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property stdetail_avg As Decimal
        Get
            Return _stdetail_avg
        End Get
        Set
            Dim hasChanged As Boolean = False
            If _stdetail_avg <> Value Then
                hasChanged = True
            End If
            If hasChanged Then
                _stdetail_avg = Value
                PropertyHasChanged("stdetail_avg")
            End If
        End Set
    End Property
    Private _stdetail_avg As Decimal

    '''<summary>
    ''' The description1 property maps to the 'DESCRIPTION1' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set
            Dim hasChanged As Boolean = False
            If Value Is Nothing Then
                If _description1 IsNot Nothing Then hasChanged = True
            ElseIf Not Value.Equals(_description1) Then
                hasChanged = True
            End If
            If hasChanged Then
                _description1 = Value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property
    Private _description1 As String

    '''<summary>
    ''' The valuationmethod property maps to the 'VALUATIONMETHOD' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property valuationmethod As String
        Get
            Return _valuationmethod
        End Get
        Set
            Dim hasChanged As Boolean = False
            If Value Is Nothing Then
                If _valuationmethod IsNot Nothing Then hasChanged = True
            ElseIf Not Value.Equals(_valuationmethod) Then
                hasChanged = True
            End If
            If hasChanged Then
                _valuationmethod = Value
                PropertyHasChanged("valuationmethod")
            End If
        End Set
    End Property
    Private _valuationmethod As String

    '''<summary>
    ''' The commentary property maps to the 'COMMENTARY' column in the database.
    '''</summary>
    <System.Runtime.Serialization.DataMember()> _
    Overridable Property commentary As String
        Get
            Return _commentary
        End Get
        Set
            Dim hasChanged As Boolean = False
            If Value Is Nothing Then
                If _commentary IsNot Nothing Then hasChanged = True
            ElseIf Not Value.Equals(_commentary) Then
                hasChanged = True
            End If
            If hasChanged Then
                _commentary = Value
                PropertyHasChanged("commentary")
            End If
        End Set
    End Property
    Private _commentary As String


'<Sql_T Start_SQL_T>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
    
        ' The inner select keeps stock items whose SERVICEITEM and NSIITEM are both 0. Its
        ' stmaster_value is INSTOCK times AVECOPR rounded to 2 places. Its stdetail_value sums
        ' COSTPRICE rounded to 3 places times QTY over that item's STDETAIL rows that join a
        ' STOCK_UNIT_PRICE row, becomes 0 when there are none, and is cast to decimal(18,2). The
        ' outer select drops items where both values are 0, derives the comparison columns and
        ' sorts by stockno, highest first. commentary is always an empty string.
        Dim xml = <sql><![CDATA[select stockno,stcode,
stmaster_value,
stdetail_value,stmaster_value-iif(stdetail_value>0,stdetail_value,stdetail_value*-1) as diff,

(AVECOPR-round( iif(instock=0,0,cast(stdetail_value/instock as double precision)), 4)
)*instock
 as avgdiffeffect,
abs(iif(stdetail_value=0 and stmaster_value=0,0,iif(stmaster_value=0,100,100-(stdetail_value/stmaster_value)*100)))
as diffperc,
instock,AVECOPR,
DATESOLD,
round( iif(instock=0,0,cast(stdetail_value/instock as double precision)), 4) as stdetail_avg,
DESCRIPTION1,VALUATIONMETHOD,'' as commentary 
from
(
select 
stmaster.stockno,
stmaster.stcode,
DESCRIPTION1,
VALUATIONMETHOD,
instock,AVECOPR as AVECOPR,
DATESOLD,
STMASTER.INSTOCK*cast(round(STMASTER.AVECOPR,2) as double precision)  as stmaster_value,
cast(
coalesce(
(SELECT
  Sum(cast(round(STDETAIL.COSTPRICE,3) as double precision)*cast(STDETAIL.QTY as double precision))
FROM
  STDETAIL
  join STOCK_UNIT_PRICE on (STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO) 
  where stdetail.stockno = stmaster.stockno    )
,0)
as decimal(18,2))
   as stdetail_value               
  from STMASTER 
  where SERVICEITEM = 0 and NSIITEM = 0   
) 
where not (stmaster_value = 0 and stdetail_value = 0)
order by stockno desc]]></sql>
        ' Value returns the element text without the CDATA wrapper, so the > inside the select
        ' stays literal. Example: INSTOCK 10, AVECOPR 12.5 and detail rows 4 at 12 and 6 at 13
        ' give stmaster_value 125 and stdetail_value 126. Then diff is 125 - |126| = -1,
        ' stdetail_avg is 126/10 = 12.6, avgdiffeffect is (12.5 - 12.6) * 10 = -1, and diffperc is
        ' |100 - 126/125*100| = 0.8. diffperc is 0 when both values are 0 and 100 when only
        ' stmaster_value is 0. stdetail_avg is 0 when INSTOCK is 0, which avoids dividing by zero.
        Return xml.Value
    End Get
End Property
'</Sql_T End_SQL_T>

'<Sql_T Start_SQL_T>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
    
        ' Wraps the whole text of __SQL_Select_All in count(*), so the count matches the row list
        ' only while both texts stay identical; a change to one must be copied to the other.
        Dim xml = <sql><![CDATA[SELECT count(*) FROM (select stockno,stcode,
stmaster_value,
stdetail_value,stmaster_value-iif(stdetail_value>0,stdetail_value,stdetail_value*-1) as diff,

(AVECOPR-round( iif(instock=0,0,cast(stdetail_value/instock as double precision)), 4)
)*instock
 as avgdiffeffect,
abs(iif(stdetail_value=0 and stmaster_value=0,0,iif(stmaster_value=0,100,100-(stdetail_value/stmaster_value)*100)))
as diffperc,
instock,AVECOPR,
DATESOLD,
round( iif(instock=0,0,cast(stdetail_value/instock as double precision)), 4) as stdetail_avg,
DESCRIPTION1,VALUATIONMETHOD,'' as commentary 
from
(
select 
stmaster.stockno,
stmaster.stcode,
DESCRIPTION1,
VALUATIONMETHOD,
instock,AVECOPR as AVECOPR,
DATESOLD,
STMASTER.INSTOCK*cast(round(STMASTER.AVECOPR,2) as double precision)  as stmaster_value,
cast(
coalesce(
(SELECT
  Sum(cast(round(STDETAIL.COSTPRICE,3) as double precision)*cast(STDETAIL.QTY as double precision))
FROM
  STDETAIL
  join STOCK_UNIT_PRICE on (STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO) 
  where stdetail.stockno = stmaster.stockno    )
,0)
as decimal(18,2))
   as stdetail_value               
  from STMASTER 
  where SERVICEITEM = 0 and NSIITEM = 0   
) 
where not (stmaster_value = 0 and stdetail_value = 0)
order by stockno desc)]]></sql>
        ' Same CDATA unwrapping as the select text above.
        Return xml.Value
    End Get
End Property
'</Sql_T End_SQL_T>

End Class

End Namespace
