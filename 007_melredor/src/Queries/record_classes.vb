' Holds one row of a VAT summary that totals ledger summary lines per VAT code up to an as-of
' date, and moves that row between typed fields, a name-keyed dictionary and an open data reader.
' __SQL_Select_All produces the rows, and __SQL_Count_All wraps the same text to count them.
' _FromSQLReader or _FromDictionary then write the private fields directly, and _ToDictionary
' copies them back out. Only the property setters raise PropertyHasChanged; the loaders bypass
' them. A second class builds a read-only query for the deferred type, binding the as-of date and
' optionally narrowing its SQL to one branch.
Imports MelreDor.Database
Imports System.Data
Imports MelreDor.DataSchema
Imports System.Text
Imports ServiceStack.Text
Imports System.Runtime.CompilerServices


#Region "Queries"

Namespace Queries

''' <summary>
''' One row of the VAT summary query. It has no table and no primary key, so an instance holds a
''' query result only.
''' </summary>
Public Class gl_vat_summary
  Inherits DDBaseGeneric(Of gl_vat_summary)

#Region "Members"

  ''' <summary>
  ''' Sum of CREDIT over the VAT code's lines. A null sum, as when every CREDIT in the group is
  ''' null, loads as 0.
  ''' </summary>
  Private _credits As Decimal
  Private _debits As Decimal
  ''' <summary>
  ''' Filled from the DMS alias. It is the same net amount as _cmd with the opposite sign, so _dms
  ''' equals -_cmd for any row read from the SQL.
  ''' </summary>
  Private _dms As Decimal
  Private _cmd As Decimal
  ''' <summary>
  ''' Never empty for rows from the SQL, whose WHERE clause drops lines with no VAT number. Nothing
  ''' appears only through a dictionary or on a new instance.
  ''' </summary>
  Private _vatno As System.Nullable(Of Integer)
  ''' <summary>
  ''' Posted VAT summed without rounding, unlike VATcalced and VATdiff, which round each line to 2
  ''' places first.
  ''' </summary>
  Private _sumvatamount As Decimal
  ''' <summary>
  ''' Holds Input, Output, Zero or Unknown. The CASE upper-cases the code first, so 'i' and 'I' both
  ''' give Input. A VAT number with no C_VATTABLE row gives Unknown, because upper of null matches
  ''' no WHEN.
  ''' </summary>
  Private _vat_type As String
  Private _consideration As Decimal
  ''' <summary>
  ''' The SQL selects the constant 0 here, while its WHERE clause keeps only lines whose own
  ''' VATREKONNO is null, so a loaded row never carries the lines' value.
  ''' </summary>
  Private _vatrekonno As System.Nullable(Of Integer)
  ''' <summary>
  ''' Multiplier used in the VATcalced and VATdiff arithmetic, for example 0.15. It is 0 when the
  ''' VAT code has no C_VATTABLE row, since the left join leaves RATE null.
  ''' </summary>
  Private _vatrate As Decimal
  Private _description As String
  ''' <summary>
  ''' Taken from RATE_PER as stored. The SQL uses it in no calculation.
  ''' </summary>
  Private _vatrateperc As Decimal
  Private _turnover As Decimal
  Private _vatcalced As Decimal
  Private _vatdiff As Decimal
  Private _vatidentcode As String
  ''' <summary>
  ''' The SQL tests is_levy = 1, so any other value, null included, takes the computed-VAT branches.
  ''' </summary>
  Private _vat_is_levy As System.Nullable(Of Short)
  ''' <summary>
  ''' Nothing when the VAT code has no tax system, since C_TAX_SYSTEM is left joined.
  ''' </summary>
  Private _tax_system_description As String
#End Region

#Region "Properties"

  <Runtime.Serialization.IgnoreDataMember()>
  Public ReadOnly Property __qhash As String
    Get
      Return "ec2e1b2541c0dac4fa349315255924fbf8649764"
    End Get
  End Property

  <Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __table As String
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' The setter discards any value, so the key stays Nothing.
  ''' </summary>
  <Runtime.Serialization.IgnoreDataMember()>
  Public Overrides Property __primarykey As Object
    Get
      Return Nothing
    End Get
    Set(value As Object)
      'primary key is readonly
    End Set
  End Property
  ''' <summary>
  ''' Unlike __table and __primarykey, this returns an empty string rather than Nothing.
  ''' </summary>
  <Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return ""
    End Get
  End Property

''' <summary>
''' Setters raise PropertyHasChanged only when the new value differs, so assigning the same value is
''' silent.
''' </summary>
<Runtime.Serialization.DataMember()>
Public Overridable Property credits As Decimal
      Get
        Return _credits
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      ' Decimal comparison is by value, so 1.0 and 1.00 count as equal. Setting 1.00 over 1.0
      ' raises nothing and keeps the old scale.
      If _credits <> value Then changed = True
      If changed = True Then
        _credits = value
        PropertyHasChanged("credits")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property debits As Decimal
      Get
        Return _debits
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _debits <> value Then changed = True
      If changed = True Then
        _debits = value
        PropertyHasChanged("debits")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property dms As Decimal
      Get
        Return _dms
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _dms <> value Then changed = True
      If changed = True Then
        _dms = value
        PropertyHasChanged("dms")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property cmd As Decimal
      Get
        Return _cmd
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _cmd <> value Then changed = True
      If changed = True Then
        _cmd = value
        PropertyHasChanged("cmd")
      End If
    End Set
  End Property

''' <summary>
''' For nullables, Nothing replacing Nothing raises nothing, while a change between Nothing and a
''' value counts in either direction.
''' </summary>
<Runtime.Serialization.DataMember()>
Public Overridable Property vatno As System.Nullable(Of Integer)
      Get
        Return _vatno
      End Get
    Set(value As System.Nullable(Of Integer))
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _vatno IsNot Nothing Then changed = True
      Else
        ' Nullable Equals on a filled value returns False when _vatno is empty, which is how
        ' Nothing to 5 counts as a change; 5 to 5 does not.
        If Not value.Equals(_vatno) Then changed = True
      End If
      If changed = True Then
        _vatno = value
        PropertyHasChanged("vatno")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property sumvatamount As Decimal
      Get
        Return _sumvatamount
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _sumvatamount <> value Then changed = True
      If changed = True Then
        _sumvatamount = value
        PropertyHasChanged("sumvatamount")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vat_type As String
      Get
        Return _vat_type
      End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _vat_type IsNot Nothing Then changed = True
      Else
        ' String.Equals is ordinal and case-sensitive, so replacing 'Input' with 'INPUT' raises a
        ' notice. An equal string held in another instance does not.
        If Not value.Equals(_vat_type) Then changed = True
      End If
      If changed = True Then
        _vat_type = value
        PropertyHasChanged("vat_type")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property consideration As Decimal
      Get
        Return _consideration
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _consideration <> value Then changed = True
      If changed = True Then
        _consideration = value
        PropertyHasChanged("consideration")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vatrekonno As System.Nullable(Of Integer)
      Get
        Return _vatrekonno
      End Get
    Set(value As System.Nullable(Of Integer))
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _vatrekonno IsNot Nothing Then changed = True
      Else
        If Not value.Equals(_vatrekonno) Then changed = True
      End If
      If changed = True Then
        _vatrekonno = value
        PropertyHasChanged("vatrekonno")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vatrate As Decimal
      Get
        Return _vatrate
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _vatrate <> value Then changed = True
      If changed = True Then
        _vatrate = value
        PropertyHasChanged("vatrate")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property description As String
      Get
        Return _description
      End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _description IsNot Nothing Then changed = True
      Else
        If Not value.Equals(_description) Then changed = True
      End If
      If changed = True Then
        _description = value
        PropertyHasChanged("description")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vatrateperc As Decimal
      Get
        Return _vatrateperc
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _vatrateperc <> value Then changed = True
      If changed = True Then
        _vatrateperc = value
        PropertyHasChanged("vatrateperc")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property turnover As Decimal
      Get
        Return _turnover
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _turnover <> value Then changed = True
      If changed = True Then
        _turnover = value
        PropertyHasChanged("turnover")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vatcalced As Decimal
      Get
        Return _vatcalced
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _vatcalced <> value Then changed = True
      If changed = True Then
        _vatcalced = value
        PropertyHasChanged("vatcalced")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vatdiff As Decimal
      Get
        Return _vatdiff
      End Get
    Set(value As Decimal)
      Dim changed As Boolean = False
      If _vatdiff <> value Then changed = True
      If changed = True Then
        _vatdiff = value
        PropertyHasChanged("vatdiff")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vatidentcode As String
      Get
        Return _vatidentcode
      End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _vatidentcode IsNot Nothing Then changed = True
      Else
        If Not value.Equals(_vatidentcode) Then changed = True
      End If
      If changed = True Then
        _vatidentcode = value
        PropertyHasChanged("vatidentcode")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property vat_is_levy As System.Nullable(Of Short)
      Get
        Return _vat_is_levy
      End Get
    Set(value As System.Nullable(Of Short))
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _vat_is_levy IsNot Nothing Then changed = True
      Else
        If Not value.Equals(_vat_is_levy) Then changed = True
      End If
      If changed = True Then
        _vat_is_levy = value
        PropertyHasChanged("vat_is_levy")
      End If
    End Set
  End Property

<Runtime.Serialization.DataMember()>
Public Overridable Property tax_system_description As String
      Get
        Return _tax_system_description
      End Get
    Set(value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _tax_system_description IsNot Nothing Then changed = True
      Else
        If Not value.Equals(_tax_system_description) Then changed = True
      End If
      If changed = True Then
        _tax_system_description = value
        PropertyHasChanged("tax_system_description")
      End If
    End Set
  End Property

#End Region

#Region "Methods"
  ' these methods could be protected or public

  Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' Capacity 18 is the number of fields. The names and types here must stay in step with
    ' _ToDictionary, both readers and the SQL aliases.
    Dim dict As New Dictionary(Of String, Type)(18)
    ' The Decimal sums are registered as plain Decimal, not nullable, matching the loaders that
    ' turn null into 0.
    dict("credits") = GetType(Decimal)
    dict("debits") = GetType(Decimal)
    dict("dms") = GetType(Decimal)
    dict("cmd") = GetType(Decimal)
    ' Registered as Nullable(Of Integer), matching the field, so this entry and the other nullable
    ' ones are the only non-string entries that can hold an empty value.
    dict("vatno") = GetType(System.Nullable(Of Integer))
    dict("sumvatamount") = GetType(Decimal)
    dict("vat_type") = GetType(String)
    dict("consideration") = GetType(Decimal)
    dict("vatrekonno") = GetType(System.Nullable(Of Integer))
    dict("vatrate") = GetType(Decimal)
    dict("description") = GetType(String)
    dict("vatrateperc") = GetType(Decimal)
    dict("turnover") = GetType(Decimal)
    dict("vatcalced") = GetType(Decimal)
    dict("vatdiff") = GetType(Decimal)
    dict("vatidentcode") = GetType(String)
    dict("vat_is_levy") = GetType(System.Nullable(Of Short))
    dict("tax_system_description") = GetType(String)
    Return dict
  End Function
  ''' <summary>
  ''' Keys that are absent leave the field unchanged. DBNull becomes 0 for Decimal fields and
  ''' Nothing for the others. Fields are written directly, so no PropertyHasChanged is raised while
  ''' loading.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    'emit code to copy values from dictionary into members
    Dim tmp As Object = Nothing
    ' tmp is shared by every key and overwritten by each TryGetValue. A miss skips the branch, so
    ' a value left over from an earlier key is never used.
    If dict.TryGetValue("credits", tmp) Then
      If tmp Is System.DBNull.Value Then
        _credits = 0
      Else
        ' CDec also turns a plain Nothing into 0 and converts other numeric types, for example
        ' Integer 7 into 7D. DBNull needs the explicit test because CDec rejects it.
        _credits = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("debits", tmp) Then
      If tmp Is System.DBNull.Value Then
        _debits = 0
      Else
        _debits = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("dms", tmp) Then
      If tmp Is System.DBNull.Value Then
        _dms = 0
      Else
        _dms = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("cmd", tmp) Then
      If tmp Is System.DBNull.Value Then
        _cmd = 0
      Else
        _cmd = CDec(tmp)
      End If
    End If
    ' The fallback is Nothing, so the If changes nothing: a stored Nothing unboxes to an empty
    ' nullable and stays empty.
    Dim defval_vatno As System.Nullable(Of Integer) = Nothing
    If dict.TryGetValue("vatno", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatno = Nothing
      Else
        ' DirectCast unboxes only a boxed Integer or Nothing. A Long or Decimal stored under this
        ' key throws InvalidCastException.
        _vatno = If(DirectCast(tmp, System.Nullable(Of Integer)), defval_vatno)
      End If
    End If
    If dict.TryGetValue("sumvatamount", tmp) Then
      If tmp Is System.DBNull.Value Then
        _sumvatamount = 0
      Else
        _sumvatamount = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("vat_type", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vat_type = Nothing
      Else
        ' CStr turns a number into text, for example 7 into "7", and leaves Nothing as Nothing.
        _vat_type = CStr(tmp)
      End If
    End If
    If dict.TryGetValue("consideration", tmp) Then
      If tmp Is System.DBNull.Value Then
        _consideration = 0
      Else
        _consideration = CDec(tmp)
      End If
    End If
    Dim defval_vatrekonno As System.Nullable(Of Integer) = Nothing
    If dict.TryGetValue("vatrekonno", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatrekonno = Nothing
      Else
        _vatrekonno = If(DirectCast(tmp, System.Nullable(Of Integer)), defval_vatrekonno)
      End If
    End If
    If dict.TryGetValue("vatrate", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatrate = 0
      Else
        _vatrate = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("description", tmp) Then
      If tmp Is System.DBNull.Value Then
        _description = Nothing
      Else
        _description = CStr(tmp)
      End If
    End If
    If dict.TryGetValue("vatrateperc", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatrateperc = 0
      Else
        _vatrateperc = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("turnover", tmp) Then
      If tmp Is System.DBNull.Value Then
        _turnover = 0
      Else
        _turnover = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("vatcalced", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatcalced = 0
      Else
        _vatcalced = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("vatdiff", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatdiff = 0
      Else
        _vatdiff = CDec(tmp)
      End If
    End If
    If dict.TryGetValue("vatidentcode", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vatidentcode = Nothing
      Else
        _vatidentcode = CStr(tmp)
      End If
    End If
    Dim defval_vat_is_levy As System.Nullable(Of Short) = Nothing
    If dict.TryGetValue("vat_is_levy", tmp) Then
      If tmp Is System.DBNull.Value Then
        _vat_is_levy = Nothing
      Else
        ' The same rule applies here: the value must be a boxed Short or Nothing.
        _vat_is_levy = If(DirectCast(tmp, System.Nullable(Of Short)), defval_vat_is_levy)
      End If
    End If
    ' As with every key above, a missing key leaves the old value in place, so an empty dictionary
    ' changes none of the 18 fields.
    If dict.TryGetValue("tax_system_description", tmp) Then
      If tmp Is System.DBNull.Value Then
        _tax_system_description = Nothing
      Else
        _tax_system_description = CStr(tmp)
      End If
    End If
  End Sub

  ''' <summary>
  ''' The trailing numbers count the entries up to 18, the capacity. Empty nullables and strings are
  ''' stored as Nothing, not DBNull, and _FromDictionary reads them back as Nothing.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' The capacity of 18 equals the number of entries added below, so the dictionary never has to
    ' grow.
    Dim dict As New Dictionary(Of String, Object)(18)
    'emit code to standard types
    dict("credits") = _credits '1
    dict("debits") = _debits '2
    dict("dms") = _dms '3
    dict("cmd") = _cmd '4
    ' A filled nullable boxes as a plain Integer, which is the form the DirectCast in
    ' _FromDictionary accepts, so a round trip through both methods keeps the value.
    dict("vatno") = _vatno '5
    dict("sumvatamount") = _sumvatamount '6
    dict("vat_type") = _vat_type '7
    dict("consideration") = _consideration '8
    dict("vatrekonno") = _vatrekonno '9
    dict("vatrate") = _vatrate '10
    dict("description") = _description '11
    dict("vatrateperc") = _vatrateperc '12
    dict("turnover") = _turnover '13
    dict("vatcalced") = _vatcalced '14
    dict("vatdiff") = _vatdiff '15
    dict("vatidentcode") = _vatidentcode '16
    dict("vat_is_levy") = _vat_is_levy '17
    dict("tax_system_description") = _tax_system_description '18
    Return dict
  End Function

  ''' <summary>
  ''' Absent columns leave the field as it was, and nulls follow the same rules as _FromDictionary.
  ''' The keys are the lower-case names, while several SQL aliases are upper or mixed case (DMS,
  ''' CMD, SUMVATAMOUNT, VATrate, VATcalced). Those fields are filled only if colidx matches names
  ''' without regard to case.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
    'emit code to copy values from Database into members
    Dim i As Integer = 0
    ' i is reused for every column. A missed lookup skips its block, so an ordinal left from an
    ' earlier column is never read.
    If colidx.TryGetValue("credits", i) Then
      If reader.IsDBNull(i) Then
        ' A null sum, as when all CREDIT values in the group are null, becomes 0 rather than
        ' staying empty.
        _credits = 0
      Else
        _credits = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("debits", i) Then
      If reader.IsDBNull(i) Then
        _debits = 0
      Else
        _debits = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("dms", i) Then
      If reader.IsDBNull(i) Then
        _dms = 0
      Else
        _dms = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("cmd", i) Then
      If reader.IsDBNull(i) Then
        _cmd = 0
      Else
        _cmd = reader.GetDecimal(i)
      End If
    End If
    ' The WHERE clause drops lines with no VAT number, and rows are grouped by it, so this null
    ' branch is not reached for rows from __SQL_Select_All.
    If colidx.TryGetValue("vatno", i) Then
      If reader.IsDBNull(i) Then
        _vatno = Nothing
      Else
        _vatno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("sumvatamount", i) Then
      If reader.IsDBNull(i) Then
        _sumvatamount = 0
      Else
        _sumvatamount = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("vat_type", i) Then
      If reader.IsDBNull(i) Then
        ' VAT_TYPE comes from a CASE with an Unknown fallback, so the SQL's rows never reach this
        ' null branch.
        _vat_type = Nothing
      Else
        _vat_type = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("consideration", i) Then
      If reader.IsDBNull(i) Then
        _consideration = 0
      Else
        _consideration = reader.GetDecimal(i)
      End If
    End If
    ' The SQL supplies the constant 0 for this column, so its rows always load 0 here.
    If colidx.TryGetValue("vatrekonno", i) Then
      If reader.IsDBNull(i) Then
        _vatrekonno = Nothing
      Else
        _vatrekonno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("vatrate", i) Then
      If reader.IsDBNull(i) Then
        ' For a VAT number with no C_VATTABLE row, RATE is null and loads as 0 here. Each line's
        ' rate product is then null, so VATcalced and VATdiff also load as 0, while turnover still
        ' sums credit minus debit.
        _vatrate = 0
      Else
        _vatrate = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("description", i) Then
      If reader.IsDBNull(i) Then
        ' Null when the VAT number has no C_VATTABLE row.
        _description = Nothing
      Else
        _description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("vatrateperc", i) Then
      If reader.IsDBNull(i) Then
        _vatrateperc = 0
      Else
        _vatrateperc = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("turnover", i) Then
      If reader.IsDBNull(i) Then
        _turnover = 0
      Else
        _turnover = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("vatcalced", i) Then
      If reader.IsDBNull(i) Then
        _vatcalced = 0
      Else
        _vatcalced = reader.GetDecimal(i)
      End If
    End If
    ' The sum of each line's calculated VAT minus its rounded posted VAT, so a positive value
    ' means the computed VAT exceeds the posted amount.
    If colidx.TryGetValue("vatdiff", i) Then
      If reader.IsDBNull(i) Then
        _vatdiff = 0
      Else
        _vatdiff = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("vatidentcode", i) Then
      If reader.IsDBNull(i) Then
        _vatidentcode = Nothing
      Else
        _vatidentcode = reader.GetString(i)
      End If
    End If
    Dim defval_vat_is_levy As System.Nullable(Of Short) = Nothing
    ' A null here comes from a VAT number with no C_VATTABLE row, or from a null is_levy.
    If colidx.TryGetValue("vat_is_levy", i) Then
      If reader.IsDBNull(i) Then
        _vat_is_levy = Nothing
      Else
        ' The provider must hand this column back as a boxed Short. Any other integer type makes
        ' DirectCast throw InvalidCastException.
        _vat_is_levy = If(DirectCast(reader.GetValue(i), System.Nullable(Of Short)), defval_vat_is_levy)
      End If
    End If
    If colidx.TryGetValue("tax_system_description", i) Then
      If reader.IsDBNull(i) Then
        _tax_system_description = Nothing
      Else
        _tax_system_description = reader.GetString(i)
      End If
    End If
  End Sub

  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      ' VATcalced rounds each line's (credit - debit) * RATE to 2 places before summing. VATdiff
      ' subtracts each line's VAT, also rounded to 2 places. For example, a net of 33.33 at RATE
      ' 0.15 gives 4.9995, which rounds to 5.00; against a posted 4.99 the diff is 0.01. Levy
      ' codes use the posted VAT in place of the computed amount, so their diff is only the
      ' rounding of the posted figure. DMS is debits minus credits and CMD the reverse: debits
      ' 1000 and credits 1150 give DMS -150 and CMD 150. Consideration applies abs to the sums,
      ' not to each line: VAT 15 with net credits 100 gives 115, and VAT -15 with net -100 also
      ' gives 115. Turnover keeps the sign of credit minus debit, so debit-heavy codes come out
      ' negative; for levy input codes it is the summed posted VAT instead.
      Dim xml As XElement = <sql><![CDATA[SELECT
  Sum(gl_summary_day.CREDIT) as credits,
  Sum(gl_summary_day.DEBIT) as debits,
  Sum(gl_summary_day.DEBIT) - Sum(gl_summary_day.CREDIT) AS DMS,
  Sum(gl_summary_day.credit) - Sum(gl_summary_day.debit) AS CMD,
  gl_summary_day.VATNO as vatno,
  Sum(gl_summary_day.VATAMOUNT) as SUMVATAMOUNT,
  
  case upper(C_VATTABLE.IDENTIFICATION)
         when 'I' then 'Input'
         when 'O' then 'Output'
         when 'Z' then 'Zero'
         else 'Unknown'
  end as VAT_TYPE,
   
          iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',
                         abs(sum(vatamount)),
                         abs(sum(gl_summary_day.VATAMOUNT))+abs(sum(gl_summary_day.credit-gl_summary_day.debit))
                         )
                         
  as Consideration,
  0 as VATREKONNO,     
  C_VATTABLE.RATE as VATrate,
  --round( (sum(gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE)-Sum(gl_summary_day.VATAMOUNT),2) as VATdiff
  --sum(abs(round( round((gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2)-round(gl_summary_day.VATAMOUNT,2), 2))) as VATdiff,
  C_VATTABLE.DESCRIPTION as DESCRIPTION,
  C_VATTABLE.RATE_PER  as VATratePerc,
  sum(  
    iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',                                                  
                         gl_summary_day.vatamount,
                         gl_summary_day.credit - gl_summary_day.debit
                         )
    ) as turnover,
                   
    
  sum(
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  ) as VATcalced,            
  sum(
  
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  -  
  round(gl_summary_day.VATAMOUNT,2)
  ) as VATdiff,
  C_VATTABLE.IDENTIFICATION as vatidentcode,
  C_VATTABLE.is_levy as vat_is_levy,
  C_TAX_SYSTEM.DESCRIPTION AS tax_system_description
  
FROM
  gl_summary_day   
  LEFT JOIN C_VATTABLE ON gl_summary_day.VATNO = C_VATTABLE.VATNO
  LEFT JOIN C_TAX_SYSTEM ON C_VATTABLE.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO    
WHERE
  gl_summary_day.vatno is not null
  AND
  gl_summary_day.VATREKONNO is null
  AND
  gl_summary_day.gldate <= @asofp
GROUP BY
  gl_summary_day.VATNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,         
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION

               
]]></sql>
      ' The CDATA section lets the SQL keep characters such as the < in <= without XML escaping,
      ' and Value returns that text unchanged.
      Return xml.Value
    End Get
  End Property
  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
      ' The inner SELECT must stay identical to __SQL_Select_All, or the count and the rows
      ' disagree. It counts VAT code groups, not ledger lines.
      Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  Sum(gl_summary_day.CREDIT) as credits,
  Sum(gl_summary_day.DEBIT) as debits,
  Sum(gl_summary_day.DEBIT) - Sum(gl_summary_day.CREDIT) AS DMS,
  Sum(gl_summary_day.credit) - Sum(gl_summary_day.debit) AS CMD,
  gl_summary_day.VATNO as vatno,
  Sum(gl_summary_day.VATAMOUNT) as SUMVATAMOUNT,
  
  case upper(C_VATTABLE.IDENTIFICATION)
         when 'I' then 'Input'
         when 'O' then 'Output'
         when 'Z' then 'Zero'
         else 'Unknown'
  end as VAT_TYPE,
   
          iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',
                         abs(sum(vatamount)),
                         abs(sum(gl_summary_day.VATAMOUNT))+abs(sum(gl_summary_day.credit-gl_summary_day.debit))
                         )
                         
  as Consideration,
  0 as VATREKONNO,     
  C_VATTABLE.RATE as VATrate,
  --round( (sum(gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE)-Sum(gl_summary_day.VATAMOUNT),2) as VATdiff
  --sum(abs(round( round((gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2)-round(gl_summary_day.VATAMOUNT,2), 2))) as VATdiff,
  C_VATTABLE.DESCRIPTION as DESCRIPTION,
  C_VATTABLE.RATE_PER  as VATratePerc,
  sum(  
    iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',                                                  
                         gl_summary_day.vatamount,
                         gl_summary_day.credit - gl_summary_day.debit
                         )
    ) as turnover,
                   
    
  sum(
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  ) as VATcalced,            
  sum(
  
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  -  
  round(gl_summary_day.VATAMOUNT,2)
  ) as VATdiff,
  C_VATTABLE.IDENTIFICATION as vatidentcode,
  C_VATTABLE.is_levy as vat_is_levy,
  C_TAX_SYSTEM.DESCRIPTION AS tax_system_description
  
FROM
  gl_summary_day   
  LEFT JOIN C_VATTABLE ON gl_summary_day.VATNO = C_VATTABLE.VATNO
  LEFT JOIN C_TAX_SYSTEM ON C_VATTABLE.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO    
WHERE
  gl_summary_day.vatno is not null
  AND
  gl_summary_day.VATREKONNO is null
  AND
  gl_summary_day.gldate <= @asofp
GROUP BY
  gl_summary_day.VATNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,         
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION

               
)]]></sql>
      ' The closing parenthesis sits at the end of the literal, after the inner GROUP BY, so the
      ' count runs over the grouped rows. Edits to the inner text belong before it.
      Return xml.Value
    End Get
  End Property

#End Region

End Class

''' <summary>
''' Query class for the deferred VAT summary type. All of its setup happens in the constructor,
''' which fixes the parameter list and may rewrite the SQL text.
''' </summary>
Public Class gl_vat_summary_deferred_qry
  Inherits MelreDorQuery(Of gl_vat_summary_deferred)
  Public Sub New(ByVal ddx As MelreDorContext, ByVal asofp As System.Nullable(Of Date), Optional ByVal branchno As System.Nullable(Of Integer) = Nothing)
    MyBase.New(ddx)
    MyBase._readonly_fast_mode = True

    ' Clearing first means the list holds only the parameters added below, whatever the base
    ' constructor put there.
    MyBase._query_parameters.Clear()
    ' asofp is added even when it is Nothing. A branch filter is added only when branchno has a
    ' value.
    MyBase._query_parameters.Add("asofp", asofp)
    ' With a branch, only that branch's deferred entries are taken.
    If branchno.HasValue Then
      ' The branch condition is appended by text replacement, so the search text must match the
      ' SQL exactly, spacing and the gldetail prefix included.
      _ReplaceInSQLNoLower("gldetail.gldate <= @asofp", "gldetail.gldate <= @asofp AND gldetail.branchno = @branchno")
      ' Passed as the unwrapped Integer, while asofp above goes in as a nullable Date.
      MyBase._query_parameters.Add("branchno", branchno.Value)
    End If
  End Sub
End Class

End Namespace

#End Region
