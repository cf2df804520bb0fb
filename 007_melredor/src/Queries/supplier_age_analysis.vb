' Holds one row of a supplier ageing result: a supplier's master data plus its open purchase
' amounts, summed into age buckets as of the date bound to @asofp. Rows reach the object through
' _FromSQLReader, which reads a result set produced by the text in __SQL_Select_All, or through
' _FromDictionary, and _ToDictionary writes the same 25 keys back out. Both loaders assign the
' backing fields directly, while the public setters compare old and new values and call
' PropertyHasChanged only on a real change. __SQL_Count_All embeds the same select text, so both
' queries need @asofp bound and must be edited together.
Imports System.Runtime.Serialization
Imports melredor.Melredor


Namespace Queries
''' <summary>
''' Each instance is one result row with no table or key of its own. The type argument passes this
''' class itself to its generic base.
''' </summary>
Public Class [supplier_age_analysis]
Inherits DDBaseGeneric(Of [supplier_age_analysis])

	''' <summary>
	''' Like every other double-underscore member here, this carries IgnoreDataMember, so
	''' data-contract serialization sends only the 25 properties marked DataMember.
	''' </summary>
	<IgnoreDataMember>
	Public ReadOnly Property __qhash() As String
		Get
			Return "1880ffbf470dcdf4b9407a5d10621d77096acc21"
		End Get
	End Property
	
	''' <summary>
	''' No table name is given; the rows come from the query text further down.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table() As String
		Get
			Return Nothing
		End Get
	End Property
	
	''' <summary>
	''' There is no primary key. The getter always returns Nothing and the setter discards the
	''' value.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey() As Object
		Get
		Return Nothing
		End Get
		Set
		End Set
	End Property
	
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return ""
		End Get
	End Property
	
'==================================================================================================================
	Dim _supplierno  As Nullable(of int32)
    ''' <summary>
    ''' Filled from crmaster.CREDITORNO. Every crmaster row yields a row here, including suppliers
    ''' with no detail rows, whose amount columns then come back as 0 from the coalesce calls.
    ''' DataMember sits on the property, not the field, so a data-contract serializer goes through
    ''' this getter and setter.
    ''' </summary>
    <DataMember>
	Public Overridable Property supplierno() As Nullable(of int32)
		Get
			Return Me._supplierno
		End Get
		Set(value As Nullable(of int32))
			' PropertyHasChanged is raised only when the stored value actually changes. Setting
			' null over null, or the same number again, raises nothing.
			dim hasChanged as Boolean = false
			If Not value.HasValue Then
				If Me._supplierno.HasValue Then hasChanged = true
			Else
			' Equals boxes the stored field, so a null field compares unequal to any number.
			' Assigning 5 over null therefore raises the event.
			If Not value.Equals(Me._supplierno) Then hasChanged = true
			End If
			If hasChanged  Then
				' The field is assigned before PropertyHasChanged is called, so a handler that
				' reads the property back sees the new value.
				Me._supplierno = value
				PropertyHasChanged("supplierno")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _crcode  As String
    <DataMember>
	Public Overridable Property crcode() As String
		Get
			Return Me._crcode
		End Get
		Set(value As String)
			' String.Equals is ordinal and case-sensitive, so a change only in letter case counts
			' as a change and raises the event.
			dim hasChanged as Boolean = false
			If value is Nothing Then
				If Not Me._crcode is Nothing Then hasChanged = true
			Else
			' value is known to be non-null in this branch, so calling Equals on it cannot throw,
			' and a null field compares unequal.
			If Not value.Equals(Me._crcode) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._crcode = value
				PropertyHasChanged("crcode")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _name_trading  As String
    <DataMember>
	Public Overridable Property name_trading() As String
		Get
			Return Me._name_trading
		End Get
		Set(value As String)
			dim hasChanged as Boolean = false
			If value is Nothing Then
				If Not Me._name_trading is Nothing Then hasChanged = true
			Else
			If Not value.Equals(Me._name_trading) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._name_trading = value
				PropertyHasChanged("name_trading")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _is_active  As Boolean
    ''' <summary>
    ''' Filled from crmaster.AKTIEF.
    ''' </summary>
    <DataMember>
	Public Overridable Property is_active() As Boolean
		Get
			Return Me._is_active
		End Get
		Set(value As Boolean)
			dim hasChanged as Boolean = false
			' In VB a comparison binds tighter than Not, so this reads as Not (field = value), a
			' plain inequality test.
			If Not Me._is_active = value Then hasChanged = true
			If hasChanged  Then
				Me._is_active = value
				PropertyHasChanged("is_active")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _asof  As Date
    <DataMember>
	Public Overridable Property asof() As Date
		Get
			Return Me._asof
		End Get
		Set(value As Date)
			' Date = compares ticks only, so a value that differs only in Kind is not treated as a
			' change.
			dim hasChanged as Boolean = false
			If Not Me._asof = value Then hasChanged = true
			If hasChanged  Then
				Me._asof = value
				PropertyHasChanged("asof")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_0  As Decimal
    <DataMember>
	Public Overridable Property b_0() As Decimal
		Get
			Return Me._b_0
		End Get
		Set(value As Decimal)
			' Decimal = ignores scale, so assigning 1.00 over 1.0 is not a change and raises
			' nothing.
			dim hasChanged as Boolean = false
			If Not Me._b_0 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_0 = value
				PropertyHasChanged("b_0")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_7  As Decimal
    <DataMember>
	Public Overridable Property b_7() As Decimal
		Get
			Return Me._b_7
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_7 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_7 = value
				PropertyHasChanged("b_7")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_14  As Decimal
    ''' <summary>
    ''' Open amounts aged 8 to 14 days by day difference. Like b_7, these overlap the month buckets
    ''' and are not part of their sum.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_14() As Decimal
		Get
			Return Me._b_14
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_14 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_14 = value
				PropertyHasChanged("b_14")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_30  As Decimal
    ''' <summary>
    ''' Month difference 1. Example: an open amount of 40 with month difference 1 adds 40 to b_30
    ''' and to b_total, and nothing to b_0 or any later bucket.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_30() As Decimal
		Get
			Return Me._b_30
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_30 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_30 = value
				PropertyHasChanged("b_30")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_60  As Decimal
    ''' <summary>
    ''' Month difference 2.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_60() As Decimal
		Get
			Return Me._b_60
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_60 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_60 = value
				PropertyHasChanged("b_60")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_90  As Decimal
    ''' <summary>
    ''' Month difference 3.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_90() As Decimal
		Get
			Return Me._b_90
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_90 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_90 = value
				PropertyHasChanged("b_90")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_120  As Decimal
    ''' <summary>
    ''' Month difference 4.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_120() As Decimal
		Get
			Return Me._b_120
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_120 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_120 = value
				PropertyHasChanged("b_120")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_150  As Decimal
    ''' <summary>
    ''' Month difference 5.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_150() As Decimal
		Get
			Return Me._b_150
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_150 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_150 = value
				PropertyHasChanged("b_150")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_180  As Decimal
    ''' <summary>
    ''' Month difference 6 or more. Because the purdate filter keeps the difference at 0 or above,
    ''' the month buckets 0, 1, 2, 3, 4, 5 and 6-or-more leave no open amount unplaced.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_180() As Decimal
		Get
			Return Me._b_180
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_180 = value Then hasChanged = true
			If hasChanged  Then
				Me._b_180 = value
				PropertyHasChanged("b_180")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_total  As Decimal
    ''' <summary>
    ''' Sum over detail rows of credit minus allocation, with a null allocation counted as 0, less
    ''' to_allocate. Each row falls in exactly one month bucket, and to_allocate is taken off both
    ''' b_0 and b_total, so b_0 + b_30 + b_60 + b_90 + b_120 + b_150 + b_180 equals b_total.
    ''' Example: raw 500 and to_allocate 120 give 380.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_total() As Decimal
		Get
			Return Me._b_total
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_total = value Then hasChanged = true
			If hasChanged  Then
				Me._b_total = value
				PropertyHasChanged("b_total")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_total_raw  As Decimal
    ''' <summary>
    ''' The same sum before to_allocate is subtracted, so b_total_raw - to_allocate = b_total.
    ''' Example: 500 - 120 = 380.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_total_raw() As Decimal
		Get
			Return Me._b_total_raw
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_total_raw = value Then hasChanged = true
			If hasChanged  Then
				Me._b_total_raw = value
				PropertyHasChanged("b_total_raw")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _to_allocate  As Decimal
    ''' <summary>
    ''' Per detail row, debit minus allocation, with a null allocation counted as 0, summed per
    ''' supplier. A row with debit 50 and allocation 30 adds 20. The query subtracts allocation from
    ''' both the credit side and the debit side of each row.
    ''' </summary>
    <DataMember>
	Public Overridable Property to_allocate() As Decimal
		Get
			Return Me._to_allocate
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._to_allocate = value Then hasChanged = true
			If hasChanged  Then
				Me._to_allocate = value
				PropertyHasChanged("to_allocate")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _b_due  As Decimal
    ''' <summary>
    ''' Open amounts of rows whose age in days is at least crmaster.terms. When terms is null the
    ''' comparison is not true, so the iif returns 0 for every row and b_due is 0.
    ''' </summary>
    <DataMember>
	Public Overridable Property b_due() As Decimal
		Get
			Return Me._b_due
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._b_due = value Then hasChanged = true
			If hasChanged  Then
				Me._b_due = value
				PropertyHasChanged("b_due")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _status1no  As Nullable(of int32)
    ''' <summary>
    ''' From crSTATUS through the left join on crmaster.STATUSNO1. It is null when no status row
    ''' matches.
    ''' </summary>
    <DataMember>
	Public Overridable Property status1no() As Nullable(of int32)
		Get
			Return Me._status1no
		End Get
		Set(value As Nullable(of int32))
			dim hasChanged as Boolean = false
			If Not value.HasValue Then
				If Me._status1no.HasValue Then hasChanged = true
			Else
			If Not value.Equals(Me._status1no) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._status1no = value
				PropertyHasChanged("status1no")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _status1description  As String
    ''' <summary>
    ''' Null under the same condition as status1no, since both come from the left-joined crSTATUS
    ''' row.
    ''' </summary>
    <DataMember>
	Public Overridable Property status1description() As String
		Get
			Return Me._status1description
		End Get
		Set(value As String)
			dim hasChanged as Boolean = false
			If value is Nothing Then
				If Not Me._status1description is Nothing Then hasChanged = true
			Else
			If Not value.Equals(Me._status1description) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._status1description = value
				PropertyHasChanged("status1description")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _terms  As Nullable(of int32)
    ''' <summary>
    ''' Taken unaliased from crmaster.terms. It is also the day threshold the query uses to fill
    ''' b_due.
    ''' </summary>
    <DataMember>
	Public Overridable Property terms() As Nullable(of int32)
		Get
			Return Me._terms
		End Get
		Set(value As Nullable(of int32))
			dim hasChanged as Boolean = false
			If Not value.HasValue Then
				If Me._terms.HasValue Then hasChanged = true
			Else
			If Not value.Equals(Me._terms) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._terms = value
				PropertyHasChanged("terms")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _creditlimit  As Decimal
    <DataMember>
	Public Overridable Property creditlimit() As Decimal
		Get
			Return Me._creditlimit
		End Get
		Set(value As Decimal)
			dim hasChanged as Boolean = false
			If Not Me._creditlimit = value Then hasChanged = true
			If hasChanged  Then
				Me._creditlimit = value
				PropertyHasChanged("creditlimit")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _nota  As String
    ''' <summary>
    ''' The query keeps only the first 3200 characters of crmaster.nota, so longer text arrives cut
    ''' short.
    ''' </summary>
    <DataMember>
	Public Overridable Property nota() As String
		Get
			Return Me._nota
		End Get
		Set(value As String)
			dim hasChanged as Boolean = false
			If value is Nothing Then
				If Not Me._nota is Nothing Then hasChanged = true
			Else
			If Not value.Equals(Me._nota) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _craccnoatsup  As String
    <DataMember>
	Public Overridable Property craccnoatsup() As String
		Get
			Return Me._craccnoatsup
		End Get
		Set(value As String)
			dim hasChanged as Boolean = false
			If value is Nothing Then
				If Not Me._craccnoatsup is Nothing Then hasChanged = true
			Else
			If Not value.Equals(Me._craccnoatsup) Then hasChanged = true
			End If
			If hasChanged  Then
				Me._craccnoatsup = value
				PropertyHasChanged("craccnoatsup")
			End If
		End Set
	End Property
	
'==================================================================================================================
	Dim _has_unpaid_recon  As Boolean
    ''' <summary>
    ''' True when at least one Cr_Recon row for the supplier has IS_PAID = 0. The scalar subquery
    ''' yields 1 or null, and null = 1 is not true, so iif gives 0 when no such row exists.
    ''' </summary>
    <DataMember>
	Public Overridable Property has_unpaid_recon() As Boolean
		Get
			Return Me._has_unpaid_recon
		End Get
		Set(value As Boolean)
			dim hasChanged as Boolean = false
			If Not Me._has_unpaid_recon = value Then hasChanged = true
			If hasChanged  Then
				Me._has_unpaid_recon = value
				PropertyHasChanged("has_unpaid_recon")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Maps each field name to its CLR type. The names and the count of 25 must match the fields
	''' and the keys used by _FromDictionary and _ToDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(of string,Type)
		' The capacity of 25 equals the number of entries added below, so the dictionary is sized
		' once.
		Dim ret As New Dictionary(Of string,Type)(25)
		' Nullable(Of Int32) marks the three integer columns that may arrive null. The Boolean,
		' Date and Decimal entries cannot hold a null and fall back to their type defaults
		' instead.
		ret("supplierno") = GetType(Nullable(Of Int32))
		ret("crcode") = GetType(String)
		ret("name_trading") = GetType(String)
		ret("is_active") = GetType(Boolean)
		ret("asof") = GetType(Date)
		ret("b_0") = GetType(Decimal)
		ret("b_7") = GetType(Decimal)
		ret("b_14") = GetType(Decimal)
		ret("b_30") = GetType(Decimal)
		ret("b_60") = GetType(Decimal)
		ret("b_90") = GetType(Decimal)
		ret("b_120") = GetType(Decimal)
		ret("b_150") = GetType(Decimal)
		ret("b_180") = GetType(Decimal)
		ret("b_total") = GetType(Decimal)
		ret("b_total_raw") = GetType(Decimal)
		ret("to_allocate") = GetType(Decimal)
		ret("b_due") = GetType(Decimal)
		ret("status1no") = GetType(Nullable(Of Int32))
		ret("status1description") = GetType(String)
		ret("terms") = GetType(Nullable(Of Int32))
		ret("creditlimit") = GetType(Decimal)
		ret("nota") = GetType(String)
		ret("craccnoatsup") = GetType(String)
		ret("has_unpaid_recon") = GetType(Boolean)
	Return ret
	End Function
	''' <summary>
	''' Writes the backing fields directly, so PropertyHasChanged is not raised. A key absent from
	''' dict leaves its field unchanged.
	''' </summary>
	Public overrides sub _FromDictionary(dict as Dictionary(of string,object), Optional sanitize as Boolean = false)
		' obj is reused for every key. Each TryGetValue overwrites it, and it is only read inside
		' the If for a key that was found, so no value carries over between keys.
		Dim obj as Object = Nothing
		If dict.TryGetValue("supplierno",obj) Then
			If obj Is DBNull.Value Then
				Me._supplierno = Nothing
			Else
				' CType from Object converts at runtime, so a boxed number of another type or a
				' numeric string also loads. A value that cannot convert throws
				' InvalidCastException, and the fields assigned before it stay changed.
				Me._supplierno = CType(obj, Nullable(Of Int32))
			End If
		End If
		If dict.TryGetValue("crcode",obj) Then
			If obj Is DBNull.Value Then
				Me._crcode = Nothing
			Else
				' A present key whose value is Nothing also reaches this kind of Else branch.
				' CType of Nothing gives Nothing for String, a null for the Nullable fields, and
				' the type default for Boolean, Date and Decimal.
				Me._crcode = CType(obj, String)
			End If
		End If
		If dict.TryGetValue("name_trading",obj) Then
			If obj Is DBNull.Value Then
				Me._name_trading = Nothing
			Else
				Me._name_trading = CType(obj, String)
			End If
		End If
		If dict.TryGetValue("is_active",obj) Then
			If obj Is DBNull.Value Then
				' DBNull on a non-nullable field stores the type's default: False here, 0 for the
				' Decimal fields and Date.MinValue for asof.
				Me._is_active = Nothing
			Else
				' CType from Object to Boolean also accepts numbers, with 0 as False and any other
				' value as True, so a 1 or 0 from the query loads as True or False.
				Me._is_active = CType(obj, Boolean)
			End If
		End If
		If dict.TryGetValue("asof",obj) Then
			If obj Is DBNull.Value Then
				Me._asof = Nothing
			Else
				' A string value converts to Date using the current culture's date format, so the
				' same text can load differently under another culture.
				Me._asof = CType(obj, Date)
			End If
		End If
		If dict.TryGetValue("b_0",obj) Then
			If obj Is DBNull.Value Then
				Me._b_0 = Nothing
			Else
				Me._b_0 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_7",obj) Then
			If obj Is DBNull.Value Then
				Me._b_7 = Nothing
			Else
				Me._b_7 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_14",obj) Then
			If obj Is DBNull.Value Then
				Me._b_14 = Nothing
			Else
				Me._b_14 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_30",obj) Then
			If obj Is DBNull.Value Then
				Me._b_30 = Nothing
			Else
				Me._b_30 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_60",obj) Then
			If obj Is DBNull.Value Then
				Me._b_60 = Nothing
			Else
				Me._b_60 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_90",obj) Then
			If obj Is DBNull.Value Then
				Me._b_90 = Nothing
			Else
				Me._b_90 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_120",obj) Then
			If obj Is DBNull.Value Then
				Me._b_120 = Nothing
			Else
				Me._b_120 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_150",obj) Then
			If obj Is DBNull.Value Then
				Me._b_150 = Nothing
			Else
				Me._b_150 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_180",obj) Then
			If obj Is DBNull.Value Then
				Me._b_180 = Nothing
			Else
				Me._b_180 = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_total",obj) Then
			If obj Is DBNull.Value Then
				Me._b_total = Nothing
			Else
				Me._b_total = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_total_raw",obj) Then
			If obj Is DBNull.Value Then
				Me._b_total_raw = Nothing
			Else
				Me._b_total_raw = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("to_allocate",obj) Then
			If obj Is DBNull.Value Then
				Me._to_allocate = Nothing
			Else
				Me._to_allocate = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("b_due",obj) Then
			If obj Is DBNull.Value Then
				Me._b_due = Nothing
			Else
				Me._b_due = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("status1no",obj) Then
			If obj Is DBNull.Value Then
				Me._status1no = Nothing
			Else
				Me._status1no = CType(obj, Nullable(Of Int32))
			End If
		End If
		If dict.TryGetValue("status1description",obj) Then
			If obj Is DBNull.Value Then
				Me._status1description = Nothing
			Else
				Me._status1description = CType(obj, String)
			End If
		End If
		If dict.TryGetValue("terms",obj) Then
			If obj Is DBNull.Value Then
				Me._terms = Nothing
			Else
				Me._terms = CType(obj, Nullable(Of Int32))
			End If
		End If
		If dict.TryGetValue("creditlimit",obj) Then
			If obj Is DBNull.Value Then
				Me._creditlimit = Nothing
			Else
				Me._creditlimit = CType(obj, Decimal)
			End If
		End If
		If dict.TryGetValue("nota",obj) Then
			If obj Is DBNull.Value Then
				Me._nota = Nothing
			Else
				Me._nota = CType(obj, String)
			End If
		End If
		If dict.TryGetValue("craccnoatsup",obj) Then
			If obj Is DBNull.Value Then
				Me._craccnoatsup = Nothing
			Else
				Me._craccnoatsup = CType(obj, String)
			End If
		End If
		If dict.TryGetValue("has_unpaid_recon",obj) Then
			If obj Is DBNull.Value Then
				Me._has_unpaid_recon = Nothing
			Else
				Me._has_unpaid_recon = CType(obj, Boolean)
			End If
		End If
	End Sub
	''' <summary>
	''' Exports the backing fields under the same names that _FromDictionary reads, so the result
	''' loads back into an equal record. A null Nullable or String is stored as Nothing, not
	''' DBNull.Value; _FromDictionary accepts both.
	''' </summary>
	Public Overrides function _ToDictionary() as Dictionary(of string,object)
		' The capacity of 25 matches the 25 keys written below.
		Dim ret As New Dictionary(Of string,object)(25)
		' A Nullable that has a value is boxed as a plain Int32, so readers of the dictionary see
		' an Integer or Nothing, never a boxed Nullable.
		ret("supplierno") = (Me._supplierno)
		ret("crcode") = (Me._crcode)
		ret("name_trading") = (Me._name_trading)
		' Boolean, Date and Decimal fields are boxed, so the dictionary holds copies and later
		' changes to this object do not alter it.
		ret("is_active") = (Me._is_active)
		ret("asof") = (Me._asof)
		ret("b_0") = (Me._b_0)
		ret("b_7") = (Me._b_7)
		ret("b_14") = (Me._b_14)
		ret("b_30") = (Me._b_30)
		ret("b_60") = (Me._b_60)
		ret("b_90") = (Me._b_90)
		ret("b_120") = (Me._b_120)
		ret("b_150") = (Me._b_150)
		ret("b_180") = (Me._b_180)
		ret("b_total") = (Me._b_total)
		ret("b_total_raw") = (Me._b_total_raw)
		ret("to_allocate") = (Me._to_allocate)
		ret("b_due") = (Me._b_due)
		ret("status1no") = (Me._status1no)
		ret("status1description") = (Me._status1description)
		ret("terms") = (Me._terms)
		ret("creditlimit") = (Me._creditlimit)
		ret("nota") = (Me._nota)
		ret("craccnoatsup") = (Me._craccnoatsup)
		ret("has_unpaid_recon") = (Me._has_unpaid_recon)
	Return ret
	End Function
	''' <summary>
	''' colidx maps lower-case column names to reader ordinals. The query's aliases are mixed case,
	''' so the map must resolve these lower-case keys, or those columns are silently skipped. Fields
	''' are set directly and no change events are raised.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader as System.Data.IDataReader,colidx as Dictionary(of string,integer))
	' idx is reused; TryGetValue sets it only for found keys, and each use sits inside the
	' matching If.
	Dim idx as Integer = 0
		If colidx.TryGetValue("supplierno",idx) Then
			' IsDBNull is checked first because the typed getters do not return a null for a null
			' column.
			If reader.IsDBNull(idx) Then
				Me._supplierno = Nothing
			Else
				' The Int32 read from the reader is widened into the Nullable field.
				Me._supplierno = (reader.GetInt32(idx))
			End If
		End If
		If colidx.TryGetValue("crcode",idx) Then
			If reader.IsDBNull(idx) Then
				Me._crcode = Nothing
			Else
				Me._crcode = (reader.GetString(idx))
			End If
		End If
		If colidx.TryGetValue("name_trading",idx) Then
			If reader.IsDBNull(idx) Then
				Me._name_trading = Nothing
			Else
				Me._name_trading = (reader.GetString(idx))
			End If
		End If
		If colidx.TryGetValue("is_active",idx) Then
			If reader.IsDBNull(idx) Then
				' On a null column the Boolean, Date and Decimal fields take their type defaults
				' (False, Date.MinValue, 0), not a null.
				Me._is_active = Nothing
			Else
				Me._is_active = (reader.GetBoolean(idx))
			End If
		End If
		If colidx.TryGetValue("asof",idx) Then
			If reader.IsDBNull(idx) Then
				Me._asof = Nothing
			Else
				' The query casts asof to a date, so the DateTime read here has no time of day.
				Me._asof = (reader.GetDateTime(idx))
			End If
		End If
		If colidx.TryGetValue("b_0",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_0 = Nothing
			Else
				Me._b_0 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_7",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_7 = Nothing
			Else
				Me._b_7 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_14",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_14 = Nothing
			Else
				Me._b_14 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_30",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_30 = Nothing
			Else
				Me._b_30 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_60",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_60 = Nothing
			Else
				Me._b_60 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_90",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_90 = Nothing
			Else
				Me._b_90 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_120",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_120 = Nothing
			Else
				Me._b_120 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_150",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_150 = Nothing
			Else
				Me._b_150 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_180",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_180 = Nothing
			Else
				Me._b_180 = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_total",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_total = Nothing
			Else
				Me._b_total = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_total_raw",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_total_raw = Nothing
			Else
				Me._b_total_raw = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("to_allocate",idx) Then
			If reader.IsDBNull(idx) Then
				Me._to_allocate = Nothing
			Else
				Me._to_allocate = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("b_due",idx) Then
			If reader.IsDBNull(idx) Then
				Me._b_due = Nothing
			Else
				Me._b_due = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("status1no",idx) Then
			If reader.IsDBNull(idx) Then
				Me._status1no = Nothing
			Else
				' This Else branch runs only when the left join found a crSTATUS row. Suppliers
				' with no status take the IsDBNull branch.
				Me._status1no = (reader.GetInt32(idx))
			End If
		End If
		If colidx.TryGetValue("status1description",idx) Then
			If reader.IsDBNull(idx) Then
				Me._status1description = Nothing
			Else
				Me._status1description = (reader.GetString(idx))
			End If
		End If
		If colidx.TryGetValue("terms",idx) Then
			If reader.IsDBNull(idx) Then
				Me._terms = Nothing
			Else
				' Null terms stay null here, and the query has already turned that case into a
				' b_due of 0.
				Me._terms = (reader.GetInt32(idx))
			End If
		End If
		If colidx.TryGetValue("creditlimit",idx) Then
			If reader.IsDBNull(idx) Then
				Me._creditlimit = Nothing
			Else
				Me._creditlimit = (reader.GetDecimal(idx))
			End If
		End If
		If colidx.TryGetValue("nota",idx) Then
			If reader.IsDBNull(idx) Then
				Me._nota = Nothing
			Else
				' At most 3200 characters, since the query truncates nota before it reaches the
				' reader.
				Me._nota = (reader.GetString(idx))
			End If
		End If
		If colidx.TryGetValue("craccnoatsup",idx) Then
			If reader.IsDBNull(idx) Then
				Me._craccnoatsup = Nothing
			Else
				Me._craccnoatsup = (reader.GetString(idx))
			End If
		End If
		If colidx.TryGetValue("has_unpaid_recon",idx) Then
			If reader.IsDBNull(idx) Then
				Me._has_unpaid_recon = Nothing
			Else
				Me._has_unpaid_recon = (reader.GetBoolean(idx))
			End If
		End If
	End Sub
	
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Select_All() As String
		Get
			' The CDATA block is a multi-line string literal. sql.Value returns the query text
			' without the XML tags, so the SQL can hold < and > unescaped.
			Dim sql As XElement = <sql><![CDATA[SELECT
crmaster.CREDITORNO  as supplierno,
crmaster.crCODE as CRCODE,
crmaster.NAMETRADING as name_trading,
crmaster.AKTIEF  as is_active,
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0)-coalesce(detailgrouped.toallocate,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.B_TOTAL,0) as B_TOTAL_RAW,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
coalesce(detailgrouped.b_due,0) as b_due,
crSTATUS.STATUSNO as status1no,
crSTATUS.DESCRIPTION as status1description,
crmaster.terms,
crmaster.CREDITLIMIT,
cast(SUBSTRING(CRMASTER.nota FROM 1 FOR 3200) as VARCHAR(3200)) as nota,
crmaster.craccnoatsup,
iif((select 1 from Cr_Recon WHERE SUPPLIERNO = CRMASTER.CREDITORNO AND IS_PAID = 0 rows 1) = 1,1,0) as has_unpaid_recon
FROM
crmaster
LEFT JOIN crSTATUS ON crmaster.STATUSNO1 = crSTATUS.STATUSNO

LEFT JOIN (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select supplierno,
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
coalesce(sum(b_due),0) as b_due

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
  
  (crdetail.credit - coalesce(crdetail.allocation,0)) as b_total,
  
  iif(
  datediff(day,crdetail.PURDATE,@asofp) >= crmaster.terms  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_due  
FROM
  crdetail
inner join CRMASTER on (crdetail.CREDITORNO = CRMASTER.CREDITORNO)
WHERE
  crdetail.purdate <= @asofp
)

group by supplierno )
as detailgrouped 
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
ON crmaster.CREDITORNO = detailgrouped.supplierno    ]]></sql>
			' Only the text is returned. The caller must bind @asofp, which appears many times in
			' the query and drives the asof column, every age bucket, b_due and the purdate
			' filter.
			Return sql.Value
		End Get
	End Property		
	''' <summary>
	''' detailgrouped holds one row per supplierno, so that join cannot multiply crmaster rows, and
	''' the count follows the number of rows the select produces.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Count_All() As String
		Get
			' Wraps the full select text unchanged. Any edit to __SQL_Select_All must be copied
			' here, or the count and the rows disagree. The count also needs @asofp bound.
			Dim sql As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
crmaster.CREDITORNO  as supplierno,
crmaster.crCODE as CRCODE,
crmaster.NAMETRADING as name_trading,
crmaster.AKTIEF  as is_active,
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0)-coalesce(detailgrouped.toallocate,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.B_TOTAL,0) as B_TOTAL_RAW,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
coalesce(detailgrouped.b_due,0) as b_due,
crSTATUS.STATUSNO as status1no,
crSTATUS.DESCRIPTION as status1description,
crmaster.terms,
crmaster.CREDITLIMIT,
cast(SUBSTRING(CRMASTER.nota FROM 1 FOR 3200) as VARCHAR(3200)) as nota,
crmaster.craccnoatsup,
iif((select 1 from Cr_Recon WHERE SUPPLIERNO = CRMASTER.CREDITORNO AND IS_PAID = 0 rows 1) = 1,1,0) as has_unpaid_recon
FROM
crmaster
LEFT JOIN crSTATUS ON crmaster.STATUSNO1 = crSTATUS.STATUSNO

LEFT JOIN (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select supplierno,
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
coalesce(sum(b_due),0) as b_due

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
  
  (crdetail.credit - coalesce(crdetail.allocation,0)) as b_total,
  
  iif(
  datediff(day,crdetail.PURDATE,@asofp) >= crmaster.terms  
  ,(crdetail.credit - coalesce(crdetail.allocation,0)),0) as b_due  
FROM
  crdetail
inner join CRMASTER on (crdetail.CREDITORNO = CRMASTER.CREDITORNO)
WHERE
  crdetail.purdate <= @asofp
)

group by supplierno )
as detailgrouped 
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
ON crmaster.CREDITORNO = detailgrouped.supplierno    )]]></sql>
			' The returned text includes the closing parenthesis of the derived table, so count(*)
			' runs over the complete inner query, bucket computations included.
			Return sql.Value
		End Get
	End Property	
End Class
End Namespace
