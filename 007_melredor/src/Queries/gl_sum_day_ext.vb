' Holds one row of a daily general-ledger summary query, joined with its account and account type,
' and moves it between a data reader, a name-keyed dictionary and bindable properties. A caller
' pairs __SQL_Select_All with a reader and a column-name-to-ordinal map, and hands both to
' _FromSQLReader. _ToDictionary and _FromDictionary carry the same nineteen names, and _Fields
' records their CLR types. The three load methods write backing fields directly and raise no
' notification, while each property setter raises PropertyHasChanged only when the stored value
' differs. The class reports no table, key or key column through __table, __primarykey and
' __pkcolname.
Imports System.Runtime.Serialization
Imports BackendServiceClient

Namespace Queries
''' <summary>
''' Read-only record for one daily ledger summary row, joined with its account and account type.
''' Every field mirrors a column of __SQL_Select_All by name. A rename has to be made in the SQL
''' alias, _Fields, both dictionary methods and _FromSQLReader together.
''' </summary>
Public Class gl_sum_day_ext
    Inherits DDBaseGeneric(Of gl_sum_day_ext)

   ''' <summary>
   ''' One backing field per selected column, in the order of the SELECT list. The load methods
   ''' assign these directly, so only assignments made through the properties raise change
   ''' notifications.
   ''' </summary>
   Private _description As String
   Private _c_path As String
   Private _accountingtype As String
   Private _acctype_descr As String
   Private _accountno As Integer?
   ''' <summary>
   ''' debit, credit, vatamount, debitmincredit and creditmindebit are plain Decimal. A new object
   ''' holds 0 in each, and an unset amount cannot be told apart from a zero one.
   ''' </summary>
   Private _debit As Decimal
   Private _credit As Decimal
   Private _gldate As Date?
   ''' <summary>
   ''' year_, month_ and day_ are stored separately from gldate. No code here derives them from
   ''' gldate or checks that they agree, so setting one leaves the others unchanged.
   ''' </summary>
   Private _year_ As Integer?
   Private _month_ As Integer?
   Private _day_ As Integer?
   Private _vatno As Integer?
   Private _vatrekonno As Integer?
   Private _vatamount As Decimal
   Private _max_auditno As Integer?
   Private _last_modified As Date?
   ''' <summary>
   ''' Filled only from the query's computed columns or from a dictionary. No code here recomputes
   ''' them from _debit and _credit.
   ''' </summary>
   Private _debitmincredit As Decimal
   Private _creditmindebit As Decimal
   Private _branchno As Integer?

   ''' <summary>
   ''' Declared Shadows rather than Overrides, so code that holds this object through a base-typed
   ''' reference reads the base member, not this hash.
   ''' </summary>
   <IgnoreDataMember>
   Public Shadows ReadOnly Property __qhash As String
      Get
         ' A fixed literal returned on every read. Nothing in this class computes, compares or
         ' changes it.
         Return "66f2b0c3e066132a7e023b4710b01af9802d0ba3"
      End Get
   End Property

   ''' <summary>
   ''' This record has no backing table or key. __table and __primarykey return Nothing, and any
   ''' value assigned to the key is discarded.
   ''' </summary>
   <IgnoreDataMember>
   Public Overrides ReadOnly Property __table As String
      Get
         Return Nothing
      End Get
   End Property

   <IgnoreDataMember>
   Public Overrides Property __primarykey As Object
      Get
         Return Nothing
      End Get
      Set(value As Object)
      End Set
   End Property

   ''' <summary>
   ''' Unlike __table and __primarykey, this returns an empty string rather than Nothing. An Is
   ''' Nothing test therefore does not detect the missing key column, while String.IsNullOrEmpty
   ''' does.
   ''' </summary>
   <IgnoreDataMember>
   Public Overrides ReadOnly Property __pkcolname As String
      Get
         Return ""
      End Get
   End Property

   <DataMember>
   Public Overridable Property description As String
      Get
         Return _description
      End Get
      Set(value As String)
         ' Setters raise PropertyHasChanged only on a real change. Strings compare with
         ' String.Equals, which is ordinal and case-sensitive, so "abc" to "ABC" notifies while
         ' Nothing to Nothing does not.
         Dim changed As Boolean = False
         ' The Nothing case is handled first, so value.Equals below is only called on a real
         ' string; calling it on a Nothing value would throw NullReferenceException. A non-Nothing
         ' value over a stored Nothing counts as a change, since Equals(Nothing) is False.
         If value Is Nothing Then
            If _description IsNot Nothing Then
               changed = True
            End If
         ElseIf Not value.Equals(_description) Then
            changed = True
         End If
         ' The field is assigned before PropertyHasChanged runs, so a listener that reads
         ' description during the notification already sees the new value.
         If changed Then
            _description = value
            PropertyHasChanged("description")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property c_path As String
      Get
         Return _c_path
      End Get
      Set(value As String)
         Dim changed As Boolean = False
         ' Example: with "A/B" stored, assigning "A/B" gives no notification. Assigning "a/b"
         ' notifies because the comparison is case-sensitive, and assigning Nothing notifies and
         ' clears the path.
         If value Is Nothing Then
            If _c_path IsNot Nothing Then
               changed = True
            End If
         ElseIf Not value.Equals(_c_path) Then
            changed = True
         End If
         If changed Then
            _c_path = value
            PropertyHasChanged("c_path")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property accountingtype As String
      Get
         Return _accountingtype
      End Get
      Set(value As String)
         Dim changed As Boolean = False
         If value Is Nothing Then
            If _accountingtype IsNot Nothing Then
               changed = True
            End If
         ElseIf Not value.Equals(_accountingtype) Then
            changed = True
         End If
         If changed Then
            _accountingtype = value
            PropertyHasChanged("accountingtype")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Holds GLACCTYPE.DESCRIPTION through its acctype_descr alias, while description holds
   ''' GLACCOUNT.DESCRIPTION. The two are separate values, and changing one never touches the other.
   ''' </summary>
   <DataMember>
   Public Overridable Property acctype_descr As String
      Get
         Return _acctype_descr
      End Get
      Set(value As String)
         Dim changed As Boolean = False
         If value Is Nothing Then
            If _acctype_descr IsNot Nothing Then
               changed = True
            End If
         ElseIf Not value.Equals(_acctype_descr) Then
            changed = True
         End If
         If changed Then
            _acctype_descr = value
            PropertyHasChanged("acctype_descr")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property accountno As Integer?
      Get
         Return _accountno
      End Get
      Set(value As Integer?)
         ' Nullable Equals is true only when both sides lack a value or both hold the same value,
         ' so 5 to Nothing and Nothing to 5 both notify.
         Dim changed As Boolean = False
         If Not value.HasValue Then
            If _accountno.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_accountno) Then
            changed = True
         End If
         ' With 5 stored, assigning 5 again leaves changed False, so neither the field write nor
         ' the notification happens.
         If changed Then
            _accountno = value
            PropertyHasChanged("accountno")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property debit As Decimal
      Get
         Return _debit
      End Get
      Set(value As Decimal)
         ' Decimal comparison ignores scale. Assigning 1.0 over 1.00 counts as equal, raises no
         ' notification and leaves 1.00 stored.
         Dim changed As Boolean = False
         ' Decimal cannot be Nothing, so there is no Nothing branch. Assigning Nothing to this
         ' property passes 0, which notifies only if a nonzero amount was stored.
         If _debit <> value Then
            changed = True
         End If
         If changed Then
            ' Changing debit does not update debitmincredit or creditmindebit; they keep the
            ' values last loaded.
            _debit = value
            PropertyHasChanged("debit")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property credit As Decimal
      Get
         Return _credit
      End Get
      Set(value As Decimal)
         Dim changed As Boolean = False
         ' Example: a row is loaded with debit 150 and credit 40, then credit is set to 50. credit
         ' notifies, but debitmincredit still reads 110 until the row is loaded again.
         If _credit <> value Then
            changed = True
         End If
         If changed Then
            _credit = value
            PropertyHasChanged("credit")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property gldate As Date?
      Get
         Return _gldate
      End Get
      Set(value As Date?)
         Dim changed As Boolean = False
         If Not value.HasValue Then
            If _gldate.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_gldate) Then
            changed = True
         End If
         If changed Then
            _gldate = value
            PropertyHasChanged("gldate")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property year_ As Integer?
      Get
         Return _year_
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         If Not value.HasValue Then
            If _year_.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_year_) Then
            changed = True
         End If
         If changed Then
            _year_ = value
            PropertyHasChanged("year_")
         End If
      End Set
   End Property

   ''' <summary>
   ''' No range check is made, so month_ 0 or 13 is stored and notified like any other value.
   ''' </summary>
   <DataMember>
   Public Overridable Property month_ As Integer?
      Get
         Return _month_
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         If Not value.HasValue Then
            If _month_.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_month_) Then
            changed = True
         End If
         If changed Then
            _month_ = value
            PropertyHasChanged("month_")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property day_ As Integer?
      Get
         Return _day_
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         ' day_ is not checked against month_ or year_ either, so day_ 31 with month_ 2 is
         ' accepted.
         If Not value.HasValue Then
            If _day_.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_day_) Then
            changed = True
         End If
         If changed Then
            _day_ = value
            PropertyHasChanged("day_")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property vatno As Integer?
      Get
         Return _vatno
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         ' vatno and vatrekonno are independent nullable numbers. Nothing here links either one to
         ' vatamount.
         If Not value.HasValue Then
            If _vatno.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_vatno) Then
            changed = True
         End If
         If changed Then
            _vatno = value
            PropertyHasChanged("vatno")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property vatrekonno As Integer?
      Get
         Return _vatrekonno
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         If Not value.HasValue Then
            If _vatrekonno.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_vatrekonno) Then
            changed = True
         End If
         If changed Then
            _vatrekonno = value
            PropertyHasChanged("vatrekonno")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property vatamount As Decimal
      Get
         Return _vatamount
      End Get
      Set(value As Decimal)
         Dim changed As Boolean = False
         ' vatamount is set on its own. Changing debit or credit does not recompute it.
         If _vatamount <> value Then
            changed = True
         End If
         If changed Then
            _vatamount = value
            PropertyHasChanged("vatamount")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property max_auditno As Integer?
      Get
         Return _max_auditno
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         If Not value.HasValue Then
            If _max_auditno.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_max_auditno) Then
            changed = True
         End If
         If changed Then
            _max_auditno = value
            PropertyHasChanged("max_auditno")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property last_modified As Date?
      Get
         Return _last_modified
      End Get
      Set(value As Date?)
         Dim changed As Boolean = False
         ' The setter stores the given value and does not stamp the current time. last_modified
         ' changes only when it is assigned or reloaded.
         If Not value.HasValue Then
            If _last_modified.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_last_modified) Then
            changed = True
         End If
         If changed Then
            _last_modified = value
            PropertyHasChanged("last_modified")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property debitmincredit As Decimal
      Get
         Return _debitmincredit
      End Get
      Set(value As Decimal)
         Dim changed As Boolean = False
         ' This property can be set directly. After such an assignment it need not equal debit
         ' minus credit, nor be the negation of creditmindebit.
         If _debitmincredit <> value Then
            changed = True
         End If
         If changed Then
            _debitmincredit = value
            PropertyHasChanged("debitmincredit")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property creditmindebit As Decimal
      Get
         Return _creditmindebit
      End Get
      Set(value As Decimal)
         Dim changed As Boolean = False
         If _creditmindebit <> value Then
            changed = True
         End If
         If changed Then
            _creditmindebit = value
            PropertyHasChanged("creditmindebit")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property branchno As Integer?
      Get
         Return _branchno
      End Get
      Set(value As Integer?)
         Dim changed As Boolean = False
         ' branchno comes straight from GL_SUMMARY_DAY.BRANCHNO. The query joins it to no other
         ' table.
         If Not value.HasValue Then
            If _branchno.HasValue Then
               changed = True
            End If
         ElseIf Not value.Equals(_branchno) Then
            changed = True
         End If
         If changed Then
            _branchno = value
            PropertyHasChanged("branchno")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Maps each of the 19 field names to its CLR type. Nullable columns use Nullable(Of T), while
   ''' the five amount fields are plain Decimal. The capacity of 19 matches the entry count.
   ''' </summary>
   Private Shared Function _Fields() As Dictionary(Of String, Type)
      ' Keys are the same literals used by _ToDictionary, _FromDictionary and the column map in
      ' _FromSQLReader. The default string comparer is case-sensitive, so "Debit" would be a
      ' different key from "debit". A new dictionary is built on each call.
      Dim fields As New Dictionary(Of String, Type)(19)
      fields("description") = GetType(String)
      fields("c_path") = GetType(String)
      fields("accountingtype") = GetType(String)
      fields("acctype_descr") = GetType(String)
      ' Nullable(Of Integer) matches the Integer? DirectCast in _FromDictionary and the GetInt32
      ' read in _FromSQLReader. Changing a type here alone changes neither loader.
      fields("accountno") = GetType(Nullable(Of Integer))
      fields("debit") = GetType(Decimal)
      fields("credit") = GetType(Decimal)
      fields("gldate") = GetType(Nullable(Of Date))
      fields("year_") = GetType(Nullable(Of Integer))
      fields("month_") = GetType(Nullable(Of Integer))
      fields("day_") = GetType(Nullable(Of Integer))
      fields("vatno") = GetType(Nullable(Of Integer))
      fields("vatrekonno") = GetType(Nullable(Of Integer))
      ' vatamount is plain Decimal while vatno and vatrekonno are Nullable(Of Integer), so of the
      ' three only the amount can never be reported as missing.
      fields("vatamount") = GetType(Decimal)
      fields("max_auditno") = GetType(Nullable(Of Integer))
      fields("last_modified") = GetType(Nullable(Of Date))
      fields("debitmincredit") = GetType(Decimal)
      fields("creditmindebit") = GetType(Decimal)
      fields("branchno") = GetType(Nullable(Of Integer))
      Return fields
   End Function

   ''' <summary>
   ''' Writes backing fields directly, so no PropertyHasChanged fires. Keys absent from dict leave
   ''' the current value untouched, and DBNull clears it.
   ''' </summary>
   Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      ' value is reused for every lookup. TryGetValue overwrites it on each hit, and each branch
      ' reads it only after a hit.
      Dim value As Object = Nothing
      If dict.TryGetValue("description", value) Then
         If value Is DBNull.Value Then
            _description = Nothing
         Else
            ' CStr converts rather than casts, so a boxed 42 stores "42". A Nothing value, as
            ' opposed to DBNull, stores Nothing.
            _description = CStr(value)
         End If
      End If
      If dict.TryGetValue("c_path", value) Then
         If value Is DBNull.Value Then
            _c_path = Nothing
         Else
            _c_path = CStr(value)
         End If
      End If
      If dict.TryGetValue("accountingtype", value) Then
         If value Is DBNull.Value Then
            _accountingtype = Nothing
         Else
            _accountingtype = CStr(value)
         End If
      End If
      If dict.TryGetValue("acctype_descr", value) Then
         If value Is DBNull.Value Then
            _acctype_descr = Nothing
         Else
            _acctype_descr = CStr(value)
         End If
      End If
      If dict.TryGetValue("accountno", value) Then
         If value Is DBNull.Value Then
            _accountno = Nothing
         Else
            ' DirectCast unboxes only a boxed Integer or Nothing. A boxed Long or Short here
            ' throws InvalidCastException, unlike the CStr and CDec conversions, which convert.
            Me._accountno = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("debit", value) Then
         If value Is DBNull.Value Then
            ' Assigning Nothing to a Decimal yields 0, so a NULL debit becomes indistinguishable
            ' from a zero debit. The same holds for every Decimal field below.
            _debit = Nothing
         Else
            ' CDec converts numeric input, so a boxed Integer 12 becomes 12D and a boxed Double
            ' 12.5 becomes 12.5D. A Nothing value yields 0, the same result as DBNull.
            _debit = CDec(value)
         End If
      End If
      If dict.TryGetValue("credit", value) Then
         If value Is DBNull.Value Then
            _credit = Nothing
         Else
            _credit = CDec(value)
         End If
      End If
      If dict.TryGetValue("gldate", value) Then
         If value Is DBNull.Value Then
            _gldate = Nothing
         Else
            ' Requires a boxed Date or Nothing. A date held as a string is not parsed and throws.
            Me._gldate = DirectCast(value, Date?)
         End If
      End If
      If dict.TryGetValue("year_", value) Then
         If value Is DBNull.Value Then
            _year_ = Nothing
         Else
            Me._year_ = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("month_", value) Then
         If value Is DBNull.Value Then
            _month_ = Nothing
         Else
            Me._month_ = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("day_", value) Then
         If value Is DBNull.Value Then
            _day_ = Nothing
         Else
            Me._day_ = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("vatno", value) Then
         If value Is DBNull.Value Then
            _vatno = Nothing
         Else
            Me._vatno = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("vatrekonno", value) Then
         If value Is DBNull.Value Then
            _vatrekonno = Nothing
         Else
            Me._vatrekonno = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("vatamount", value) Then
         If value Is DBNull.Value Then
            _vatamount = Nothing
         Else
            _vatamount = CDec(value)
         End If
      End If
      If dict.TryGetValue("max_auditno", value) Then
         If value Is DBNull.Value Then
            _max_auditno = Nothing
         Else
            Me._max_auditno = DirectCast(value, Integer?)
         End If
      End If
      If dict.TryGetValue("last_modified", value) Then
         If value Is DBNull.Value Then
            _last_modified = Nothing
         Else
            Me._last_modified = DirectCast(value, Date?)
         End If
      End If
      If dict.TryGetValue("debitmincredit", value) Then
         If value Is DBNull.Value Then
            _debitmincredit = Nothing
         Else
            _debitmincredit = CDec(value)
         End If
      End If
      If dict.TryGetValue("creditmindebit", value) Then
         If value Is DBNull.Value Then
            _creditmindebit = Nothing
         Else
            _creditmindebit = CDec(value)
         End If
      End If
      If dict.TryGetValue("branchno", value) Then
         If value Is DBNull.Value Then
            _branchno = Nothing
         Else
            Me._branchno = DirectCast(value, Integer?)
         End If
      End If
   End Sub

   ''' <summary>
   ''' An empty nullable or string field is stored as Nothing, not DBNull, and Decimal fields always
   ''' hold a number. Passing this dictionary back to _FromDictionary therefore restores the same
   ''' values.
   ''' </summary>
   Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      ' Each nullable field boxes either to Nothing or to its plain underlying value.
      ' dict("accountno") therefore holds a boxed Integer such as 5, which is exactly the type the
      ' DirectCast in _FromDictionary accepts.
      Dim dict As New Dictionary(Of String, Object)(19)
      dict("description") = _description
      dict("c_path") = _c_path
      dict("accountingtype") = _accountingtype
      dict("acctype_descr") = _acctype_descr
      dict("accountno") = _accountno
      ' Decimal amounts box as Decimal. An amount loaded from a NULL column comes back here as 0,
      ' not as DBNull or Nothing.
      dict("debit") = _debit
      dict("credit") = _credit
      dict("gldate") = _gldate
      dict("year_") = _year_
      dict("month_") = _month_
      dict("day_") = _day_
      dict("vatno") = _vatno
      dict("vatrekonno") = _vatrekonno
      dict("vatamount") = _vatamount
      dict("max_auditno") = _max_auditno
      dict("last_modified") = _last_modified
      dict("debitmincredit") = _debitmincredit
      dict("creditmindebit") = _creditmindebit
      dict("branchno") = _branchno
      Return dict
   End Function

   ''' <summary>
   ''' colidx maps column names to reader ordinals. Names not present are skipped, so a select that
   ''' returns only some columns still loads. The typed getters do not convert, so each column's
   ''' type must match the getter used for it.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
      ' idx is reused. TryGetValue sets it only for names present in colidx, and the reader is
      ' then read at that ordinal with no check against the reader's field count.
      Dim idx As Integer = 0
      If colidx.TryGetValue("description", idx) Then
         ' IsDBNull is tested before every typed getter, so a NULL column never reaches GetString,
         ' GetInt32, GetDecimal or GetDateTime.
         If reader.IsDBNull(idx) Then
            _description = Nothing
         Else
            _description = reader.GetString(idx)
         End If
      End If
      If colidx.TryGetValue("c_path", idx) Then
         If reader.IsDBNull(idx) Then
            _c_path = Nothing
         Else
            _c_path = reader.GetString(idx)
         End If
      End If
      If colidx.TryGetValue("accountingtype", idx) Then
         If reader.IsDBNull(idx) Then
            _accountingtype = Nothing
         Else
            _accountingtype = reader.GetString(idx)
         End If
      End If
      If colidx.TryGetValue("acctype_descr", idx) Then
         If reader.IsDBNull(idx) Then
            _acctype_descr = Nothing
         Else
            _acctype_descr = reader.GetString(idx)
         End If
      End If
      If colidx.TryGetValue("accountno", idx) Then
         If reader.IsDBNull(idx) Then
            _accountno = Nothing
         Else
            ' GetInt32 widens into Integer?, so a non-NULL ACCOUNTNO always leaves the field with
            ' HasValue True.
            _accountno = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("debit", idx) Then
         If reader.IsDBNull(idx) Then
            ' As in _FromDictionary, a NULL amount is stored as 0.
            _debit = Nothing
         Else
            _debit = reader.GetDecimal(idx)
         End If
      End If
      If colidx.TryGetValue("credit", idx) Then
         If reader.IsDBNull(idx) Then
            _credit = Nothing
         Else
            _credit = reader.GetDecimal(idx)
         End If
      End If
      If colidx.TryGetValue("gldate", idx) Then
         If reader.IsDBNull(idx) Then
            _gldate = Nothing
         Else
            _gldate = reader.GetDateTime(idx)
         End If
      End If
      If colidx.TryGetValue("year_", idx) Then
         If reader.IsDBNull(idx) Then
            _year_ = Nothing
         Else
            _year_ = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("month_", idx) Then
         If reader.IsDBNull(idx) Then
            _month_ = Nothing
         Else
            _month_ = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("day_", idx) Then
         If reader.IsDBNull(idx) Then
            _day_ = Nothing
         Else
            _day_ = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("vatno", idx) Then
         If reader.IsDBNull(idx) Then
            _vatno = Nothing
         Else
            _vatno = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("vatrekonno", idx) Then
         If reader.IsDBNull(idx) Then
            _vatrekonno = Nothing
         Else
            _vatrekonno = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("vatamount", idx) Then
         If reader.IsDBNull(idx) Then
            _vatamount = Nothing
         Else
            _vatamount = reader.GetDecimal(idx)
         End If
      End If
      If colidx.TryGetValue("max_auditno", idx) Then
         If reader.IsDBNull(idx) Then
            _max_auditno = Nothing
         Else
            _max_auditno = reader.GetInt32(idx)
         End If
      End If
      If colidx.TryGetValue("last_modified", idx) Then
         If reader.IsDBNull(idx) Then
            _last_modified = Nothing
         Else
            _last_modified = reader.GetDateTime(idx)
         End If
      End If
      If colidx.TryGetValue("debitmincredit", idx) Then
         If reader.IsDBNull(idx) Then
            _debitmincredit = Nothing
         Else
            ' Taken from the query's computed column and never derived from _debit and _credit
            ' here. A select that omits debitmincredit leaves the field at its prior value, which
            ' is 0 on a new object.
            _debitmincredit = reader.GetDecimal(idx)
         End If
      End If
      If colidx.TryGetValue("creditmindebit", idx) Then
         If reader.IsDBNull(idx) Then
            _creditmindebit = Nothing
         Else
            _creditmindebit = reader.GetDecimal(idx)
         End If
      End If
      If colidx.TryGetValue("branchno", idx) Then
         If reader.IsDBNull(idx) Then
            _branchno = Nothing
         Else
            _branchno = reader.GetInt32(idx)
         End If
      End If
   End Sub

   ''' <summary>
   ''' The statement has no WHERE or ORDER BY, so it returns every joined row in no guaranteed
   ''' order.
   ''' </summary>
   <IgnoreDataMember>
   Public Overrides ReadOnly Property __SQL_Select_All As String
      Get
         ' The XML literal with CDATA holds the multi-line SQL verbatim, and .Value returns the
         ' text. GLACCTYPE.DESCRIPTION is aliased acctype_descr because a name-keyed column index
         ' cannot tell two DESCRIPTION columns apart. The INNER JOINs drop summary rows whose
         ' ACCOUNTNO has no GLACCOUNT row, or whose account's ACCTYPE has no GLACCTYPE row. The
         ' two balance columns are computed here: DEBIT 150 and CREDIT 40 give debitmincredit 110
         ' and creditmindebit -110. If either side is NULL, both results are NULL and load as 0.
         Return <sql><![CDATA[SELECT
  GLACCOUNT.DESCRIPTION,
  GLACCOUNT.C_PATH,
  GLACCTYPE.ACCOUNTINGTYPE,
  GLACCTYPE.DESCRIPTION AS acctype_descr,
  GL_SUMMARY_DAY.ACCOUNTNO,
  GL_SUMMARY_DAY.DEBIT,
  GL_SUMMARY_DAY.CREDIT,
  GL_SUMMARY_DAY.GLDATE,
  GL_SUMMARY_DAY.YEAR_,
  GL_SUMMARY_DAY.MONTH_,
  GL_SUMMARY_DAY.DAY_,
  GL_SUMMARY_DAY.VATNO,
  GL_SUMMARY_DAY.VATREKONNO,
  GL_SUMMARY_DAY.VATAMOUNT,
  GL_SUMMARY_DAY.MAX_AUDITNO,
  GL_SUMMARY_DAY.LAST_MODIFIED,
  GL_SUMMARY_DAY.DEBIT - GL_SUMMARY_DAY.CREDIT AS debitmincredit,
  GL_SUMMARY_DAY.CREDIT - GL_SUMMARY_DAY.DEBIT AS creditmindebit,
  GL_SUMMARY_DAY.BRANCHNO
FROM
  GLACCTYPE
  INNER JOIN GLACCOUNT ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
  INNER JOIN GL_SUMMARY_DAY ON GL_SUMMARY_DAY.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
]]></sql>.Value
      End Get
   End Property

   ''' <summary>
   ''' The count wraps the same joined select, so summary rows dropped by the INNER JOINs are not
   ''' counted either. count(*) therefore equals the number of rows __SQL_Select_All returns.
   ''' </summary>
   <IgnoreDataMember>
   Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
         ' Counts the rows of the same select wrapped as a subquery. The inner text must stay
         ' identical to __SQL_Select_All, or counts and loaded rows diverge.
         Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  GLACCOUNT.DESCRIPTION,
  GLACCOUNT.C_PATH,
  GLACCTYPE.ACCOUNTINGTYPE,
  GLACCTYPE.DESCRIPTION AS acctype_descr,
  GL_SUMMARY_DAY.ACCOUNTNO,
  GL_SUMMARY_DAY.DEBIT,
  GL_SUMMARY_DAY.CREDIT,
  GL_SUMMARY_DAY.GLDATE,
  GL_SUMMARY_DAY.YEAR_,
  GL_SUMMARY_DAY.MONTH_,
  GL_SUMMARY_DAY.DAY_,
  GL_SUMMARY_DAY.VATNO,
  GL_SUMMARY_DAY.VATREKONNO,
  GL_SUMMARY_DAY.VATAMOUNT,
  GL_SUMMARY_DAY.MAX_AUDITNO,
  GL_SUMMARY_DAY.LAST_MODIFIED,
  GL_SUMMARY_DAY.DEBIT - GL_SUMMARY_DAY.CREDIT AS debitmincredit,
  GL_SUMMARY_DAY.CREDIT - GL_SUMMARY_DAY.DEBIT AS creditmindebit,
  GL_SUMMARY_DAY.BRANCHNO
FROM
  GLACCTYPE
  INNER JOIN GLACCOUNT ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
  INNER JOIN GL_SUMMARY_DAY ON GL_SUMMARY_DAY.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
)]]></sql>.Value
      End Get
   End Property
End Class
End Namespace
