' Holds a single aged summary of supplier purchase balances, built by the SQL in __SQL_Select_All
' from the crdetail rows dated on or before the @asofp parameter. That result is loaded into the
' backing fields by _FromSQLReader, which finds each column's ordinal through colidx, or by
' _FromDictionary, and _ToDictionary hands the same twelve keys back. Loaders write fields
' directly and raise no change events, while the public setters raise PropertyHasChanged only when
' a value really changes. The caller must bind @asofp before running either SQL text, because both
' reference it in several places.
Namespace Queries
''' <summary>
''' One-row aged summary of supplier purchase balances as of a date. It has no table or primary key
''' behind it, and assignments to __primarykey are discarded.
''' </summary>
Public Class supplier_age_analysis_summary
    Inherits DDBaseGeneric(Of supplier_age_analysis_summary)

    ''' <summary>
    ''' IgnoreDataMember keeps this and the next three housekeeping properties out of DataContract
    ''' serialization, while the twelve value properties below carry DataMemberAttribute and are the
    ''' only data written out.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "f11e51784439841d1a870651c28b14db34608f6f"
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property
#Region "Fields"
#Region "b_0"
    ''' <summary>
    ''' Like every backing field below, this starts at 0 (Date.MinValue for _asof) until a loader or
    ''' setter runs, so a new instance reads as an all-zero summary.
    ''' </summary>
    Private _b_0 As Decimal
    ''' <summary>
    ''' Under DataContract serialization this property is written and read under the name b_0, so
    ''' renaming it changes the serialized form.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_0() As Decimal
        Get
            Return _b_0
        End Get
        Set(ByVal value As Decimal)
            ' PropertyHasChanged fires only when the value differs, so assigning the same amount
            ' again raises nothing; the other setters follow the same rule.
            Dim _do As Boolean = False
            ' Decimal equality ignores scale, so with _b_0 holding 1.0, assigning 1.00 counts as
            ' equal: the stored value keeps its scale of 1.0 and no event fires.
            If Not _b_0 = value Then
                _do = True
            End If
            If _do Then
                ' The field is stored before PropertyHasChanged runs, so any listener that reads
                ' b_0 in response already sees the new amount.
                _b_0 = value
                Me.PropertyHasChanged("b_0")
            End If
        End Set
    End Property
#End Region
#Region "b_7"
    ''' <summary>
    ''' The 0 to 7 day amount is not a part of b_0, because days and calendar months are counted
    ''' separately: purdate 28 Jan with asof 2 Feb is 5 days old, so it lands in b_7, but it also
    ''' lands in b_30.
    ''' </summary>
    Private _b_7 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_7() As Decimal
        Get
            Return _b_7
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_7 = value Then
                _do = True
            End If
            If _do Then
                _b_7 = value
                Me.PropertyHasChanged("b_7")
            End If
        End Set
    End Property
#End Region
#Region "b_14"
    ''' <summary>
    ''' The 8 to 14 day amount can also straddle month buckets: purdate 25 Jan with asof 5 Feb is 11
    ''' days old, so it lands in b_14, and its month difference of 1 also puts it in b_30.
    ''' </summary>
    Private _b_14 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_14() As Decimal
        Get
            Return _b_14
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_14 = value Then
                _do = True
            End If
            If _do Then
                _b_14 = value
                Me.PropertyHasChanged("b_14")
            End If
        End Set
    End Property
#End Region
#Region "b_30"
    ''' <summary>
    ''' SQL Server datediff(month, ...) counts month boundaries crossed, not elapsed time, so
    ''' purdate 31 Jan with asof 1 Feb is one day old yet counts as month 1 and lands here rather
    ''' than in b_0.
    ''' </summary>
    Private _b_30 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_30() As Decimal
        Get
            Return _b_30
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_30 = value Then
                _do = True
            End If
            If _do Then
                _b_30 = value
                Me.PropertyHasChanged("b_30")
            End If
        End Set
    End Property
#End Region
#Region "b_60"
    ''' <summary>
    ''' A month difference of exactly 2 lands here, for example purdate 15 Mar with asof 1 May,
    ''' whatever the day of the month.
    ''' </summary>
    Private _b_60 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_60() As Decimal
        Get
            Return _b_60
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_60 = value Then
                _do = True
            End If
            If _do Then
                _b_60 = value
                Me.PropertyHasChanged("b_60")
            End If
        End Set
    End Property
#End Region
#Region "b_90"
    ''' <summary>
    ''' Same boundary rule: a month difference of exactly 3, so purdate 1 Feb and purdate 28 Feb
    ''' both land here for asof 10 May.
    ''' </summary>
    Private _b_90 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_90() As Decimal
        Get
            Return _b_90
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_90 = value Then
                _do = True
            End If
            If _do Then
                _b_90 = value
                Me.PropertyHasChanged("b_90")
            End If
        End Set
    End Property
#End Region
#Region "b_120"
    ''' <summary>
    ''' A month difference of exactly 4 lands here.
    ''' </summary>
    Private _b_120 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_120() As Decimal
        Get
            Return _b_120
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_120 = value Then
                _do = True
            End If
            If _do Then
                _b_120 = value
                Me.PropertyHasChanged("b_120")
            End If
        End Set
    End Property
#End Region
#Region "b_150"
    ''' <summary>
    ''' A month difference of exactly 5 lands here; anything older goes to b_180.
    ''' </summary>
    Private _b_150 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_150() As Decimal
        Get
            Return _b_150
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_150 = value Then
                _do = True
            End If
            If _do Then
                _b_150 = value
                Me.PropertyHasChanged("b_150")
            End If
        End Set
    End Property
#End Region
#Region "b_180"
    ''' <summary>
    ''' This is the open-ended bucket: every month difference of 6 or more lands here, so a purchase
    ''' several years old still counts toward b_total through this field.
    ''' </summary>
    Private _b_180 As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_180() As Decimal
        Get
            Return _b_180
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_180 = value Then
                _do = True
            End If
            If _do Then
                _b_180 = value
                Me.PropertyHasChanged("b_180")
            End If
        End Set
    End Property
#End Region
#Region "b_total"
    ''' <summary>
    ''' After a load from __SQL_Select_All, b_0 + b_30 + b_60 + b_90 + b_120 + b_150 + b_180 equals
    ''' this value, but the setters recompute nothing, so changing one bucket alone breaks that
    ''' equality.
    ''' </summary>
    Private _b_total As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property b_total() As Decimal
        Get
            Return _b_total
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _b_total = value Then
                _do = True
            End If
            If _do Then
                _b_total = value
                Me.PropertyHasChanged("b_total")
            End If
        End Set
    End Property
#End Region
#Region "toallocate"
    ''' <summary>
    ''' The SQL subtracts this from b_0 and b_total, so a negative value raises them instead. For
    ''' example, allocation 150 against debit 100 gives toallocate -50 and adds 50 to b_0.
    ''' </summary>
    Private _toallocate As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property toallocate() As Decimal
        Get
            Return _toallocate
        End Get
        Set(ByVal value As Decimal)
            Dim _do As Boolean = False
            If Not _toallocate = value Then
                _do = True
            End If
            If _do Then
                _toallocate = value
                Me.PropertyHasChanged("toallocate")
            End If
        End Set
    End Property
#End Region
#Region "asof"
    Private _asof As Date
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property asof() As Date
        Get
            Return _asof
        End Get
        Set(ByVal value As Date)
            Dim _do As Boolean = False
            ' Date equality compares ticks only and ignores Kind, so assigning the same instant
            ' marked Utc over one marked Local counts as equal and raises nothing.
            If Not _asof = value Then
                _do = True
            End If
            If _do Then
                _asof = value
                Me.PropertyHasChanged("asof")
            End If
        End Set
    End Property
#End Region
#End Region
#Region "DDBaseGeneric members"

    ''' <summary>
    ''' Lists all twelve columns with their types; the keys must match the property names used by
    ''' _FromDictionary, _ToDictionary and _FromSQLReader.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 12 matches the number of keys added below, so the dictionary never has
        ' to grow while it is filled.
        Dim result As New Dictionary(Of String, Type)(12)
        result("b_0") = GetType(Decimal)
        result("b_7") = GetType(Decimal)
        result("b_14") = GetType(Decimal)
        result("b_30") = GetType(Decimal)
        result("b_60") = GetType(Decimal)
        result("b_90") = GetType(Decimal)
        result("b_120") = GetType(Decimal)
        result("b_150") = GetType(Decimal)
        result("b_180") = GetType(Decimal)
        result("b_total") = GetType(Decimal)
        result("toallocate") = GetType(Decimal)
        result("asof") = GetType(Date)
        Return result
    End Function
    ''' <summary>
    ''' Writes the backing fields directly, so loading raises no PropertyHasChanged. A missing key
    ''' leaves that field as it was. DBNull becomes Nothing, which is 0 for the Decimal fields and
    ''' Date.MinValue for asof. A value CType cannot convert throws.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' d is reused for every lookup, and each TryGetValue overwrites it (with Nothing when the
        ' key is missing), so no value carries over from one key to the next.
        Dim d As Object = Nothing
        If dict.TryGetValue("b_0", d) Then
            If d Is DBNull.Value Then
                _b_0 = Nothing
            Else
                ' CType on an Object uses Visual Basic runtime conversion, so a boxed Double,
                ' Integer or numeric String such as "12.5" also loads. Strings are parsed by the
                ' current culture, and anything non-numeric throws.
                _b_0 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_7", d) Then
            If d Is DBNull.Value Then
                _b_7 = Nothing
            Else
                _b_7 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_14", d) Then
            If d Is DBNull.Value Then
                _b_14 = Nothing
            Else
                _b_14 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_30", d) Then
            If d Is DBNull.Value Then
                _b_30 = Nothing
            Else
                _b_30 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_60", d) Then
            If d Is DBNull.Value Then
                _b_60 = Nothing
            Else
                _b_60 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_90", d) Then
            If d Is DBNull.Value Then
                _b_90 = Nothing
            Else
                _b_90 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_120", d) Then
            If d Is DBNull.Value Then
                _b_120 = Nothing
            Else
                _b_120 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_150", d) Then
            If d Is DBNull.Value Then
                _b_150 = Nothing
            Else
                _b_150 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_180", d) Then
            If d Is DBNull.Value Then
                _b_180 = Nothing
            Else
                _b_180 = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("b_total", d) Then
            If d Is DBNull.Value Then
                _b_total = Nothing
            Else
                _b_total = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("toallocate", d) Then
            If d Is DBNull.Value Then
                _toallocate = Nothing
            Else
                _toallocate = CType(d, Decimal)
            End If
        End If
        If dict.TryGetValue("asof", d) Then
            If d Is DBNull.Value Then
                _asof = Nothing
            Else
                ' A boxed Date is taken as it is, and a String is parsed as a date by the current
                ' culture; other types throw here.
                _asof = CType(d, Date)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Fields are stored as plain values, never DBNull, so a null loaded earlier comes back as 0 or
    ''' Date.MinValue after a round trip through _FromDictionary.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Each Decimal or Date is boxed into the Object slot, and the keys are the same lowercase
        ' names _Fields lists, so the result can be fed straight back to _FromDictionary.
        Dim dict As New Dictionary(Of String, Object)(12)
        dict("b_0") = _b_0
        dict("b_7") = _b_7
        dict("b_14") = _b_14
        dict("b_30") = _b_30
        dict("b_60") = _b_60
        dict("b_90") = _b_90
        dict("b_120") = _b_120
        dict("b_150") = _b_150
        dict("b_180") = _b_180
        dict("b_total") = _b_total
        dict("toallocate") = _toallocate
        dict("asof") = _asof
        Return dict
    End Function
    ''' <summary>
    ''' Same null rules as _FromDictionary. Columns missing from colidx leave their fields
    ''' untouched.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' i is reused for every column and is overwritten by each TryGetValue, so only the ordinal
        ' found for the current key is read.
        Dim i As Integer = 0
        If colidx.TryGetValue("b_0", i) Then
            ' IsDBNull is checked before the typed getter because typed getters such as GetDecimal
            ' are not meant to read a null column.
            If reader.IsDBNull(i) Then
                _b_0 = Nothing
            Else
                ' Unlike _FromDictionary, no CType conversion happens here; the provider's
                ' GetDecimal decides which column types it accepts.
                _b_0 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_7", i) Then
            If reader.IsDBNull(i) Then
                _b_7 = Nothing
            Else
                _b_7 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_14", i) Then
            If reader.IsDBNull(i) Then
                _b_14 = Nothing
            Else
                _b_14 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_30", i) Then
            If reader.IsDBNull(i) Then
                _b_30 = Nothing
            Else
                _b_30 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_60", i) Then
            If reader.IsDBNull(i) Then
                _b_60 = Nothing
            Else
                _b_60 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_90", i) Then
            If reader.IsDBNull(i) Then
                _b_90 = Nothing
            Else
                _b_90 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_120", i) Then
            If reader.IsDBNull(i) Then
                _b_120 = Nothing
            Else
                _b_120 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_150", i) Then
            If reader.IsDBNull(i) Then
                _b_150 = Nothing
            Else
                _b_150 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_180", i) Then
            If reader.IsDBNull(i) Then
                _b_180 = Nothing
            Else
                _b_180 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_total", i) Then
            If reader.IsDBNull(i) Then
                _b_total = Nothing
            Else
                _b_total = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("toallocate", i) Then
            If reader.IsDBNull(i) Then
                _toallocate = Nothing
            Else
                _toallocate = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("asof", i) Then
            If reader.IsDBNull(i) Then
                ' cast(@asofp as date) is null when the parameter was null, so asof then reads as
                ' Date.MinValue.
                _asof = Nothing
            Else
                ' A SQL date column comes back through GetDateTime as a DateTime whose time part
                ' is midnight.
                _asof = reader.GetDateTime(i)
            End If
        End If

    End Sub
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Each row's outstanding amount is credit minus allocation, with a missing allocation
            ' counted as 0. Because purdate <= @asofp, the month difference is never negative, so
            ' b_0, b_30, b_60, b_90, b_120, b_150 and the open-ended b_180 each take every row
            ' exactly once, and their raw sums equal the raw b_total. ToAllocate (debit minus
            ' allocation) is subtracted from both B_0 and B_TOTAL, so the month buckets still add
            ' up to B_TOTAL. Example: 300 outstanding in b_0, 200 in b_60 and ToAllocate 100 give
            ' B_0 = 200, B_60 = 200, B_TOTAL = 400 and toallocate = 100. b_7 covers 0 to 7 days
            ' and b_14 covers 8 to 14 days. Both are counted in days from purdate to @asofp, so a
            ' purchase dated on the as-of date falls in b_7. These two overlap the month buckets,
            ' are not reduced by ToAllocate, and are not part of that sum. Any change here must be
            ' copied into __SQL_Count_All.
            Return <sql><![CDATA[select 
coalesce(sum(B_0),0)-coalesce(sum(ToAllocate),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0)-coalesce(sum(ToAllocate),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as toallocate,
cast(@asofp as date) as asof
from
(
 SELECT    
 crdetail.detailno,
  crdetail.CREDITORNO AS supplierno,
  crdetail.purDATE,
  debit-coalesce(crdetail.allocation,0) as ToAllocate,
  
  iif(
  datediff(day,crdetail.PURDATE,@asofp)
  <= 7,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_7,  
  
  datediff(day,crdetail.PURDATE,@asofp) as days,
    
  iif(
  datediff(day,crdetail.PURDATE,@asofp) > 7 and datediff(day,crdetail.PURDATE,@asofp) between 8 and 14
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_14,  
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 0  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_0,     
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 1  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_30,  
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 2  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_60,
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 3  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_90,
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 4  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_120,
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 5  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_150,   
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) >= 6  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_180,
  
  (crdetail.credit - coalesce(crdetail.allocation,0)) as b_total
FROM
  crdetail
WHERE
  crdetail.purdate <= @asofp
  --AND
  --crdetail.debit > 0         
)

 ]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' Wraps the same aggregate. An aggregate without GROUP BY always yields one row, so this count
    ''' is always 1. The inner text must stay identical to __SQL_Select_All.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Because the count is always 1, a caller that checks this count for an empty result
            ' always sees one row. It has to inspect b_total or the buckets to tell whether
            ' anything is outstanding.
            Return <sql><![CDATA[SELECT count(*) FROM (select 
coalesce(sum(B_0),0)-coalesce(sum(ToAllocate),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0)-coalesce(sum(ToAllocate),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as toallocate,
cast(@asofp as date) as asof
from
(
 SELECT    
 crdetail.detailno,
  crdetail.CREDITORNO AS supplierno,
  crdetail.purDATE,
  debit-coalesce(crdetail.allocation,0) as ToAllocate,
  
  iif(
  datediff(day,crdetail.PURDATE,@asofp)
  <= 7,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_7,  
  
  datediff(day,crdetail.PURDATE,@asofp) as days,
    
  iif(
  datediff(day,crdetail.PURDATE,@asofp) > 7 and datediff(day,crdetail.PURDATE,@asofp) between 8 and 14
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_14,  
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 0  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_0,     
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 1  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_30,  
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 2  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_60,
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 3  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_90,
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 4  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_120,
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) = 5  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_150,   
  
  iif(
  datediff(month,crdetail.PURDATE,@asofp) >= 6  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_180,
  
  (crdetail.credit - coalesce(crdetail.allocation,0)) as b_total
FROM
  crdetail
WHERE
  crdetail.purdate <= @asofp
  --AND
  --crdetail.debit > 0         
)

 )]]></sql>.Value
        End Get
    End Property
#End Region
End Class
End Namespace
