' Holds one row of a receivables aging summary per branch, computed by SQL as of a date parameter,
' plus a small query class that loads every employee timeclock lookup row. The SQL takes each
' DBDETAIL line dated on or before @asofp and computes its open amount as DEBIT minus allocations.
' It places that amount into day buckets and calendar-month buckets, then sums the results per
' BRANCHNO. Rows reach the object from a data reader or a dictionary, which write the backing
' fields directly. Only the public setters raise change notifications, and only when the value
' actually differs.
Imports System
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Runtime.Serialization
Imports AppCore
Imports Newtonsoft
Imports Newtonsoft.Json
Imports ServiceStack
Imports ServiceStack.Text
Imports ServiceStack.Text.Json
Imports OFXSharp
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Entities
Imports melredor.Extensions
Imports melredor.Queries


Namespace Queries
''' <summary>
''' Result row of the aging query. It has no table or primary key of its own, so it is meant to be
''' read and shown rather than saved back.
''' </summary>
Public Class customer_age_analysis_calendar_month_total
	Inherits DDBaseGeneric(Of customer_age_analysis_calendar_month_total)


#Region "Virtual Properties"

	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public ReadOnly Property __qhash As String
		Get
			Return "895e14b097e2ad1fff25be73e6a81f66c5307ec9"
		End Get
	End Property

	''' <summary>
	''' No backing table is returned, because the row comes from an aggregate SELECT and not from a
	''' single stored table.
	''' </summary>
	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' The key is always Nothing, and the setter discards any assigned value, so no row of this
	''' query can be identified by a key.
	''' </summary>
	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(value As Object)
		End Set
	End Property

	''' <summary>
	''' An empty primary-key column name matches the absent key above.
	''' </summary>
	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

#End Region

#Region "Public Properties"
	Private _asof As System.Nullable(Of Date)
	<DataMember()> Public Overridable Property asof As System.Nullable(Of Date)
		Get
			Return _asof
		End Get
		Set(value As System.Nullable(Of Date))
			' A change is detected in both directions: Nothing to Nothing stays unchanged, while a
			' value to Nothing, or Nothing to a value, counts as changed. PropertyHasChanged fires
			' only in those cases.
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _asof IsNot Nothing Then
					changed = True
				End If
			Else
				' Nullable Equals compares the underlying values, so setting the same date again
				' does not raise a notification.
				If value.Equals(_asof) = False Then
					changed = True
				End If
			End If
			If changed Then
				_asof = value
				Call PropertyHasChanged("asof")
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal fields cannot hold null, so a missing or NULL source value ends up as 0 here. The
	''' SQL also coalesces every bucket to 0.
	''' </summary>
	Private _b_0 As Decimal
	<DataMember()> Public Overridable Property b_0 As Decimal
		Get
			Return _b_0
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			' Plain value comparison, so assigning an equal amount, for example 12.50 over 12.5,
			' raises no notification.
			If (_b_0 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_0 = value
				Call PropertyHasChanged("b_0")
			End If
		End Set
	End Property

	Private _b_7 As Decimal
	<DataMember()> Public Overridable Property b_7 As Decimal
		Get
			Return _b_7
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_7 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_7 = value
				Call PropertyHasChanged("b_7")
			End If
		End Set
	End Property

	Private _b_14 As Decimal
	<DataMember()> Public Overridable Property b_14 As Decimal
		Get
			Return _b_14
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_14 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_14 = value
				Call PropertyHasChanged("b_14")
			End If
		End Set
	End Property

	Private _b_30 As Decimal
	<DataMember()> Public Overridable Property b_30 As Decimal
		Get
			Return _b_30
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_30 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_30 = value
				Call PropertyHasChanged("b_30")
			End If
		End Set
	End Property

	Private _b_60 As Decimal
	<DataMember()> Public Overridable Property b_60 As Decimal
		Get
			Return _b_60
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_60 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_60 = value
				Call PropertyHasChanged("b_60")
			End If
		End Set
	End Property

	Private _b_90 As Decimal
	<DataMember()> Public Overridable Property b_90 As Decimal
		Get
			Return _b_90
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_90 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_90 = value
				Call PropertyHasChanged("b_90")
			End If
		End Set
	End Property

	Private _b_120 As Decimal
	<DataMember()> Public Overridable Property b_120 As Decimal
		Get
			Return _b_120
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_120 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_120 = value
				Call PropertyHasChanged("b_120")
			End If
		End Set
	End Property

	Private _b_150 As Decimal
	<DataMember()> Public Overridable Property b_150 As Decimal
		Get
			Return _b_150
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_150 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_150 = value
				Call PropertyHasChanged("b_150")
			End If
		End Set
	End Property

	Private _b_180 As Decimal
	<DataMember()> Public Overridable Property b_180 As Decimal
		Get
			Return _b_180
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_180 = value) = False Then
				changed = True
			End If
			If changed Then
				_b_180 = value
				Call PropertyHasChanged("b_180")
			End If
		End Set
	End Property

	''' <summary>
	''' After the outer SELECT, this holds the sum of open debit amounts minus the branch's
	''' unallocated credit (to_allocate), not just the sum of the buckets.
	''' </summary>
	Private _b_total As Decimal
	<DataMember()> Public Overridable Property b_total As Decimal
		Get
			Return _b_total
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_b_total = value) = False Then
				changed = True
			End If
			If changed Then
				_b_total = value
				Call PropertyHasChanged("b_total")
			End If
		End Set
	End Property

	''' <summary>
	''' Sum of credit minus allocations for the branch. It is subtracted from b_total in the SQL and
	''' reported separately.
	''' </summary>
	Private _to_allocate As Decimal
	<DataMember()> Public Overridable Property to_allocate As Decimal
		Get
			Return _to_allocate
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If (_to_allocate = value) = False Then
				changed = True
			End If
			If changed Then
				_to_allocate = value
				Call PropertyHasChanged("to_allocate")
			End If
		End Set
	End Property

	''' <summary>
	''' Nullable because the SQL left-joins dbmaster. Detail lines whose customer has no master row
	''' group under a NULL branch, and that group arrives here as Nothing.
	''' </summary>
	Private _branchno As System.Nullable(Of System.Int64)
	<DataMember()> Public Overridable Property branchno As System.Nullable(Of System.Int64)
		Get
			Return _branchno
		End Get
		Set(value As System.Nullable(Of System.Int64))
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _branchno IsNot Nothing Then
					changed = True
				End If
			Else
				If value.Equals(_branchno) = False Then
					changed = True
				End If
			End If
			If changed Then
				_branchno = value
				Call PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	''' <summary>
	''' No string identity is defined for this row, which fits the missing primary key.
	''' </summary>
	Public ReadOnly Property IDString As String
		Get
			Return Nothing
		End Get
	End Property

#End Region

#Region "Public Methods"

	''' <summary>
	''' Name-to-type map of the columns this row exposes. The keys must stay identical to those used
	''' in _FromDictionary, _ToDictionary and _FromSQLReader.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim val As New Dictionary(Of String, Type)
		val.Add("asof", GetType(System.Nullable(Of Date)))
		val.Add("b_0", GetType(Decimal))
		val.Add("b_7", GetType(Decimal))
		val.Add("b_14", GetType(Decimal))
		val.Add("b_30", GetType(Decimal))
		val.Add("b_60", GetType(Decimal))
		val.Add("b_90", GetType(Decimal))
		val.Add("b_120", GetType(Decimal))
		val.Add("b_150", GetType(Decimal))
		val.Add("b_180", GetType(Decimal))
		val.Add("b_total", GetType(Decimal))
		val.Add("to_allocate", GetType(Decimal))
		val.Add("branchno", GetType(System.Nullable(Of Int64)))
		Return val
	End Function

	''' <summary>
	''' Keys missing from dict leave the current field untouched. Values go straight into the
	''' backing fields, so no change notification is raised. Conversion from Object happens at run
	''' time, and a value that cannot be converted to the field type throws.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		Dim obj As Object = Nothing
		If dict.TryGetValue("asof", obj) Then
			' DBNull becomes Nothing. For a Nullable field this means no value.
			If obj Is System.DBNull.Value Then
				_asof = Nothing
			Else
				_asof = obj
			End If
		End If
		If dict.TryGetValue("b_0", obj) Then
			If obj Is System.DBNull.Value Then
				' For a Decimal field, assigning Nothing stores 0, so a DBNull amount reads back
				' as 0.
				_b_0 = Nothing
			Else
				_b_0 = obj
			End If
		End If
		If dict.TryGetValue("b_7", obj) Then
			If obj Is System.DBNull.Value Then
				_b_7 = Nothing
			Else
				_b_7 = obj
			End If
		End If
		If dict.TryGetValue("b_14", obj) Then
			If obj Is System.DBNull.Value Then
				_b_14 = Nothing
			Else
				_b_14 = obj
			End If
		End If
		If dict.TryGetValue("b_30", obj) Then
			If obj Is System.DBNull.Value Then
				_b_30 = Nothing
			Else
				_b_30 = obj
			End If
		End If
		If dict.TryGetValue("b_60", obj) Then
			If obj Is System.DBNull.Value Then
				_b_60 = Nothing
			Else
				_b_60 = obj
			End If
		End If
		If dict.TryGetValue("b_90", obj) Then
			If obj Is System.DBNull.Value Then
				_b_90 = Nothing
			Else
				_b_90 = obj
			End If
		End If
		If dict.TryGetValue("b_120", obj) Then
			If obj Is System.DBNull.Value Then
				_b_120 = Nothing
			Else
				_b_120 = obj
			End If
		End If
		If dict.TryGetValue("b_150", obj) Then
			If obj Is System.DBNull.Value Then
				_b_150 = Nothing
			Else
				_b_150 = obj
			End If
		End If
		If dict.TryGetValue("b_180", obj) Then
			If obj Is System.DBNull.Value Then
				_b_180 = Nothing
			Else
				_b_180 = obj
			End If
		End If
		If dict.TryGetValue("b_total", obj) Then
			If obj Is System.DBNull.Value Then
				_b_total = Nothing
			Else
				_b_total = obj
			End If
		End If
		If dict.TryGetValue("to_allocate", obj) Then
			If obj Is System.DBNull.Value Then
				_to_allocate = Nothing
			Else
				_to_allocate = obj
			End If
		End If
		If dict.TryGetValue("branchno", obj) Then
			If obj Is System.DBNull.Value Then
				_branchno = Nothing
			Else
				_branchno = obj
			End If
		End If
	End Sub

	''' <summary>
	''' Builds a fresh dictionary with the same keys _FromDictionary reads, so the output can be fed
	''' back in to restore the row.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)
		' A Nullable without a value boxes to Nothing, so an empty date or branch appears as a
		' null entry.
		dict.Add("asof", _asof)
		dict.Add("b_0", _b_0)
		dict.Add("b_7", _b_7)
		dict.Add("b_14", _b_14)
		dict.Add("b_30", _b_30)
		dict.Add("b_60", _b_60)
		dict.Add("b_90", _b_90)
		dict.Add("b_120", _b_120)
		dict.Add("b_150", _b_150)
		dict.Add("b_180", _b_180)
		dict.Add("b_total", _b_total)
		dict.Add("to_allocate", _to_allocate)
		dict.Add("branchno", _branchno)
		Return dict
	End Function

	''' <summary>
	''' colidx maps a column name to its ordinal in reader. Columns absent from the map are skipped
	''' and keep their current value. As with the dictionary path, fields are written directly
	''' without notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("asof", i) Then
			If reader.IsDBNull(i) Then
				_asof = Nothing
			Else
				' SpecifyKind only relabels the value as local time without shifting the clock
				' value, so later formatting or serialization treats it as local.
				_asof = Date.SpecifyKind(reader.GetDateTime(i), DateTimeKind.Local)
			End If
		End If
		If colidx.TryGetValue("b_0", i) Then
			If reader.IsDBNull(i) Then
				_b_0 = Nothing
			Else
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
		If colidx.TryGetValue("to_allocate", i) Then
			If reader.IsDBNull(i) Then
				_to_allocate = Nothing
			Else
				_to_allocate = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("branchno", i) Then
			If reader.IsDBNull(i) Then
				_branchno = Nothing
			Else
				' The branch column is read as a 64-bit integer to match the Int64 field. A
				' narrower provider type is left to the reader to widen.
				_branchno = reader.GetInt64(i)
			End If
		End If

	End Sub

#End Region

#Region "SQL"
	''' <summary>
	''' Two-level aggregate. The innermost SELECT buckets each detail line, the middle SELECT sums
	''' per BRANCHNO, and the outer SELECT coalesces the sums and derives the net total.
	''' </summary>
	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' Day buckets and month buckets are independent, so one line can count in both b_7 and
			' b_0. For a line dated 10 days before @asofp with DEBIT 100 and allocations 40, the
			' open amount is 60. That 60 lands in b_14 because 10 is between 8 and 14, and in
			' whichever month bucket its DATEDIFF(month) selects. The WHERE clause drops lines
			' dated after @asofp, so the day difference is never negative. Month differences of 6
			' or more all go to b_180. The outer B_TOTAL then subtracts ToAllocate, which is
			' summed from credit minus allocations per line.
			Return "SELECT
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
branchno
FROM
 (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select 
coalesce(sum(B_0),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as ToAllocate,
BRANCHNO
from
(
 SELECT    
 DBDETAIL.DBDETAILNO,
  DBDETAIL.CUSTNO AS custno,
  DBDETAIL.DBDATE,
  credit-allocations as ToAllocate,
dbmaster.BRANCHNO    ,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp)
  <= 7,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_7,  
  
  datediff(day,DBDETAIL.DBDATE,@asofp) as days,
    
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 7 and datediff(day,DBDETAIL.DBDATE,@asofp) between 8 and 14
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_14,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 0
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 1
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 2  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 3 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 4  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 5  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) >= 6  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_180,
  
  (DBDETAIL.DEBIT - DBDETAIL.allocations) as b_total
FROM
  DBDETAIL  
left join dbmaster on DBDETAIL.CUSTNO = dbmaster.CUSTNO
WHERE
  DBDETAIL.DBDATE <= @asofp

)
group by BRANCHNO  

 )
as detailgrouped  

"
		End Get
	End Property

	''' <summary>
	''' Counts the rows of the full select, which is one per distinct BRANCHNO including a NULL
	''' branch. The inner text has to be kept identical to __SQL_Select_All, or counts and pages
	''' will disagree.
	''' </summary>
	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			' The whole aggregate is wrapped as a derived table, and only @asofp needs binding,
			' the same as for the full select.
			Return "SELECT count(*) FROM (SELECT
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
branchno
FROM
 (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select 
coalesce(sum(B_0),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as ToAllocate,
BRANCHNO
from
(
 SELECT    
 DBDETAIL.DBDETAILNO,
  DBDETAIL.CUSTNO AS custno,
  DBDETAIL.DBDATE,
  credit-allocations as ToAllocate,
dbmaster.BRANCHNO    ,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp)
  <= 7,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_7,  
  
  datediff(day,DBDETAIL.DBDATE,@asofp) as days,
    
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 7 and datediff(day,DBDETAIL.DBDATE,@asofp) between 8 and 14
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_14,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 0
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 1
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 2  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 3 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 4  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 5  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) >= 6  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_180,
  
  (DBDETAIL.DEBIT - DBDETAIL.allocations) as b_total
FROM
  DBDETAIL  
left join dbmaster on DBDETAIL.CUSTNO = dbmaster.CUSTNO
WHERE
  DBDETAIL.DBDATE <= @asofp

)
group by BRANCHNO  

 )
as detailgrouped  

)"
		End Get
	End Property

#End Region

End Class
End Namespace
Namespace Queries
''' <summary>
''' Query wrapper that produces employee_timeclock_lookup rows on a MelreDorContext.
''' </summary>
Public Class employee_timeclock_lookup_qry
	Inherits MelreDorQuery(Of employee_timeclock_lookup)

#Region "Public Methods"

	'Display all
	Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of employee_timeclock_lookup)
		' A new query object is created for each call, so every call runs the query again and
		' returns a separate list.
		Dim q As New employee_timeclock_lookup_qry(ddx)
		' Run has to finish before List is read, because List is only populated by executing the
		' query.
		q.Run()
		Return q.List
	End Function

#End Region

#Region "Constructors"

	Public Sub New(ByVal ddx As MelreDorContext)
		MyBase.New(ddx)
		' The base-class flag is set in the constructor, so it already holds for the first Run,
		' including the run made by All.
		Me._readonly_fast_mode = True
	End Sub

#End Region

End Class
End Namespace
