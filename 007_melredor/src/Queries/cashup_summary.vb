' Holds one row of a grouped report over cashups: each INV_CASHUP_MAIN record with sums, dates and
' lists drawn from its till transactions, plus its till cashup row, the editing employees and
' their branches. Rows arrive through _FromSQLReader, which looks up column ordinals by name, or
' through _FromDictionary. Both write the backing fields directly and raise no change events,
' while _ToDictionary hands the fields back under the same 29 names that _Fields lists. The public
' properties raise PropertyHasChanged only when a set alters the stored value. The table and key
' members report no table and no key, and __SQL_Select_All with __SQL_Count_All supply the listing
' query and its row count. The serialization import provides the DataMember and IgnoreDataMember
' attributes that decide which members travel in a data contract.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' One summary row per INV_CASHUP_MAIN record, built only from the grouped query below. It has no
''' table or key of its own, so it is filled by loading rather than by saving.
''' </summary>
Public Class cashup_summary
    Inherits DDBaseGeneric(Of cashup_summary)

    ''' <summary>
    ''' Taken from INV_CASHUP_MAIN.CASHUPNO, the first GROUP BY column. It is Integer? so a NULL
    ''' column stays distinguishable from 0, unlike the Decimal fields further down.
    ''' </summary>
    Private _cashupno As Integer?
    ''' <summary>
    ''' Copied unchanged from INV_CASHUP_MAIN.AUDITNO. It is also a GROUP BY column, so it is one
    ''' value per cashup and never an aggregate.
    ''' </summary>
    Private _auditno As Integer?
    ''' <summary>
    ''' The cashup's own date from INV_CASHUP_MAIN.DATUM. The span of its transactions is kept
    ''' separately in _from_date and _to_date, so the two can differ.
    ''' </summary>
    Private _datum As Date?
    ''' <summary>
    ''' The stored INV_CASHUP_MAIN.TOTAL, read as is rather than summed. As a plain Decimal it
    ''' cannot hold Nothing, so a NULL column reads as 0 after loading.
    ''' </summary>
    Private _total As Decimal
    ''' <summary>
    ''' INV_CASHUP_MAIN.FLOAT_INCREASE, read directly and grouped on. SystemCountedTotalDifference
    ''' does not use it; the float there comes from _tillcashup_float_start.
    ''' </summary>
    Private _float_increase As Decimal
    ''' <summary>
    ''' Sum of AMOUNT_CASH over the transaction rows joined to this cashup. With transactions of
    ''' 12.50 and 7.50 in cash it holds 20.00; with none the sum is NULL and loads as 0.
    ''' </summary>
    Private _cash As Decimal
    ''' <summary>
    ''' _cheque through _other follow the same rule as _cash, each summing its own AMOUNT_ column of
    ''' INV_TILL_TRANSACTION, one payment method per field.
    ''' </summary>
    Private _cheque As Decimal
    Private _creditcard As Decimal
    Private _debitcard As Decimal
    Private _directbank As Decimal
    Private _voucher As Decimal
    Private _other As Decimal
    ''' <summary>
    ''' Sum of AMOUNT_payout. Nothing in this class combines it with the other amounts or with
    ''' _total.
    ''' </summary>
    Private _payout As Decimal
    ''' <summary>
    ''' Sum of INV_TILL_TRANSACTION.TOTAL, held apart from _total, which is the stored cashup
    ''' figure. Transactions totalling 40.00 and 60.00 give 100.00 here, whatever _total holds.
    ''' </summary>
    Private _total2 As Decimal
    ''' <summary>
    ''' Earliest TRANSACTION_DATE among the joined transactions, with _to_date holding the latest.
    ''' Both load as Nothing for a cashup with no transactions, because Min and Max over no rows are
    ''' NULL.
    ''' </summary>
    Private _from_date As Date?
    Private _to_date As Date?
    ''' <summary>
    ''' Filled by a correlated subquery rather than by counting joined rows, so extra rows from the
    ''' other joins do not inflate it. A cashup with no transactions gets 0 here rather than NULL.
    ''' </summary>
    Private _transactioncount As Integer?
    ''' <summary>
    ''' The cashup's own branch, from INV_CASHUP_MAIN.BRANCHNO, with _branch_name taken from the
    ''' C_BRANCHES row it joins. Both are GROUP BY columns.
    ''' </summary>
    Private _branchno As Integer?
    Private _branch_name As String
    ''' <summary>
    ''' INV_CASHUP_MAIN.TILLNO, the till the cashup record names. _tillno_from and _tillno_to
    ''' instead describe the tills seen in its transactions.
    ''' </summary>
    Private _cashupfor_tillno As Integer?
    ''' <summary>
    ''' These three hold the distinct editing users, their employee codes and their employees'
    ''' branch names as list() text. Two editors give one string that contains both values, so each
    ''' field is text even where every item is a number.
    ''' </summary>
    Private _transaction_userno As String
    Private _transaction_empcode As String
    Private _transaction_empbranch As String
    ''' <summary>
    ''' Lowest TILLNO across the transactions, with _tillno_to the highest. They bound a range and
    ''' do not say which tills in between occur: one till gives equal values, and no transactions
    ''' give Nothing for both.
    ''' </summary>
    Private _tillno_from As Integer?
    Private _tillno_to As Integer?
    ''' <summary>
    ''' Both come from the INV_CASHUP_TILL row joined by CASHUP_NO, and both feed
    ''' SystemCountedTotalDifference. They are plain Decimal, so a cashup with no such row shows 0
    ''' for each.
    ''' </summary>
    Private _tillcashup_total As Decimal
    Private _tillcashup_float_start As Decimal
    ''' <summary>
    ''' Employee code of the user who edited the INV_CASHUP_MAIN record, found through its
    ''' EDIT_USERNO, with _process_empbranch giving that employee's branch name. Unlike the
    ''' transaction_ fields these are single values, not lists.
    ''' </summary>
    Private _process_empcode As String
    Private _process_empbranch As String

#Region " Constructors "

#End Region

#Region " Properties "

    ''' <summary>
    ''' Counted till total minus what was expected in the till. Expected is the cashup total plus
    ''' the starting float. A positive result means more was counted than expected; a negative one
    ''' means a shortfall.
    ''' </summary>
    Public ReadOnly Property SystemCountedTotalDifference As Decimal
        Get
            ' This uses total from INV_CASHUP_MAIN, not total2 summed from the transactions. For
            ' example, a counted 1250.00 against a total of 1000.00 and a float of 200.00 gives
            ' 50.00. The Decimal fields load 0 for NULL columns, so a missing till row reads as a
            ' count of 0 and yields a negative difference.
            Return Me.tillcashup_total - (Me.total + Me.tillcashup_float_start)
        End Get
    End Property

    ''' <summary>
    ''' A fixed value tied to this query. It is excluded from data contract serialization so it
    ''' never travels with the record's data.
    ''' </summary>
    <IgnoreDataMember()>
    Public ReadOnly Property __qhash As String
        Get
            Return "79160ebcac7005546d3b5d48b19a2eea1e3cf709"
        End Get
    End Property

    ''' <summary>
    ''' No backing table, so there is no table name to write to.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' There is no key column. Assignments are discarded and reads always return Nothing.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' An empty name rather than Nothing, matching the absent key.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' DataMember puts the property into data contract serialization under its own name, while the
    ''' __ members carry IgnoreDataMember and stay out. Every property is Overridable, so a subclass
    ''' can replace its getter or setter.
    ''' </summary>
    <DataMember()>
    Public Overridable Property cashupno As Integer?
        Get
            ' Returns the stored value as is. It is Nothing when the column was NULL or when
            ' nothing has loaded or set it yet.
            Return _cashupno
        End Get
        Set(value As Integer?)
            ' The setter pattern shared by every Integer? and Date? property: PropertyHasChanged
            ' fires only on a real change. Assigning Nothing over Nothing, or an equal value,
            ' raises nothing.
            Dim changed As Boolean = False
            ' Nothing is tested first so that Nothing replacing a value still counts as a change.
            ' The later Equals call is only reached when value holds a value.
            If Not value.HasValue Then
                ' Worked case: the field holds 5 and value is Nothing, so this test is true and a
                ' change is recorded. If the field is already Nothing, changed stays False and no
                ' event is raised.
                If _cashupno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_cashupno) Then
                ' Nullable Equals boxes the stored value, and an empty field boxes to Nothing and
                ' compares unequal. So 5 over Nothing is a change, while 5 over 5 is not.
                changed = True
            End If
            If changed Then
                ' The field is written before the event is raised, so any handler that reads the
                ' property sees the new value.
                _cashupno = value
                ' The name passed must equal the property name; any other string would report the
                ' change under that other name.
                PropertyHasChanged("cashupno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property auditno As Integer?
        Get
            Return _auditno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _auditno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_auditno) Then
                changed = True
            End If
            If changed Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property datum As Date?
        Get
            Return _datum
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datum.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datum) Then
                ' Reached when value differs from the stored date. Date equality compares ticks
                ' and ignores DateTimeKind, so a value with the same ticks but a different Kind is
                ' not a change, and the old Kind is kept.
                changed = True
            End If
            If changed Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property total As Decimal
        Get
            Return _total
        End Get
        Set(value As Decimal)
            ' The setter pattern shared by every Decimal property. Decimal equality ignores scale,
            ' so setting 1.00 over 1.0 is not a change: the old 1.0 is kept and no event fires.
            Dim changed As Boolean = False
            If _total <> value Then
                changed = True
            End If
            If changed Then
                _total = value
                ' Only "total" is announced. SystemCountedTotalDifference reads this field, yet no
                ' notification under that name is raised anywhere in this class.
                PropertyHasChanged("total")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property float_increase As Decimal
        Get
            Return _float_increase
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _float_increase <> value Then
                changed = True
            End If
            If changed Then
                _float_increase = value
                PropertyHasChanged("float_increase")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property cash As Decimal
        Get
            Return _cash
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _cash <> value Then
                changed = True
            End If
            If changed Then
                ' Setting cash leaves total2 and the other amounts untouched. Each Decimal field
                ' is independent, so setting 30.00 cash and 20.00 cheque does not make total2
                ' 50.00 unless total2 is set too.
                _cash = value
                PropertyHasChanged("cash")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property cheque As Decimal
        Get
            Return _cheque
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _cheque <> value Then
                changed = True
            End If
            If changed Then
                _cheque = value
                PropertyHasChanged("cheque")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property creditcard As Decimal
        Get
            Return _creditcard
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _creditcard <> value Then
                changed = True
            End If
            If changed Then
                _creditcard = value
                PropertyHasChanged("creditcard")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property debitcard As Decimal
        Get
            Return _debitcard
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _debitcard <> value Then
                changed = True
            End If
            If changed Then
                _debitcard = value
                PropertyHasChanged("debitcard")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property directbank As Decimal
        Get
            Return _directbank
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _directbank <> value Then
                changed = True
            End If
            If changed Then
                _directbank = value
                PropertyHasChanged("directbank")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property voucher As Decimal
        Get
            Return _voucher
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _voucher <> value Then
                changed = True
            End If
            If changed Then
                _voucher = value
                PropertyHasChanged("voucher")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property other As Decimal
        Get
            Return _other
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _other <> value Then
                changed = True
            End If
            If changed Then
                _other = value
                PropertyHasChanged("other")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property payout As Decimal
        Get
            Return _payout
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _payout <> value Then
                changed = True
            End If
            If changed Then
                _payout = value
                PropertyHasChanged("payout")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property total2 As Decimal
        Get
            Return _total2
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _total2 <> value Then
                changed = True
            End If
            If changed Then
                _total2 = value
                PropertyHasChanged("total2")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property from_date As Date?
        Get
            Return _from_date
        End Get
        Set(value As Date?)
            ' Nothing here ties from_date to to_date. Loaded rows have from_date no later than
            ' to_date because they are Min and Max of the same column, but a direct assignment to
            ' either one is not checked against the other.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _from_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_from_date) Then
                changed = True
            End If
            If changed Then
                _from_date = value
                PropertyHasChanged("from_date")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property to_date As Date?
        Get
            Return _to_date
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _to_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_to_date) Then
                changed = True
            End If
            If changed Then
                _to_date = value
                PropertyHasChanged("to_date")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property transactioncount As Integer?
        Get
            Return _transactioncount
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _transactioncount.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_transactioncount) Then
                changed = True
            End If
            If changed Then
                _transactioncount = value
                PropertyHasChanged("transactioncount")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property branchno As Integer?
        Get
            Return _branchno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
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

    <DataMember()>
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            ' The setter pattern shared by every String property. String.Equals is ordinal and
            ' case-sensitive, so "a" replacing "A" is a change. An empty string replacing Nothing
            ' is also a change.
            Dim changed As Boolean = False
            ' Nothing is tested first because calling Equals on a Nothing value would throw a
            ' NullReferenceException. When the stored value is Nothing and value is not,
            ' value.Equals returns False and a change is recorded.
            If value Is Nothing Then
                If _branch_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branch_name) Then
                changed = True
            End If
            If changed Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property cashupfor_tillno As Integer?
        Get
            Return _cashupfor_tillno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _cashupfor_tillno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_cashupfor_tillno) Then
                changed = True
            End If
            If changed Then
                _cashupfor_tillno = value
                PropertyHasChanged("cashupfor_tillno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property transaction_userno As String
        Get
            Return _transaction_userno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _transaction_userno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_transaction_userno) Then
                ' The whole list text is compared, so the same users listed in another order count
                ' as a change and raise the event.
                changed = True
            End If
            If changed Then
                _transaction_userno = value
                PropertyHasChanged("transaction_userno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property transaction_empcode As String
        Get
            Return _transaction_empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _transaction_empcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_transaction_empcode) Then
                changed = True
            End If
            If changed Then
                _transaction_empcode = value
                PropertyHasChanged("transaction_empcode")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property transaction_empbranch As String
        Get
            Return _transaction_empbranch
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _transaction_empbranch IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_transaction_empbranch) Then
                changed = True
            End If
            If changed Then
                _transaction_empbranch = value
                PropertyHasChanged("transaction_empbranch")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property tillno_from As Integer?
        Get
            Return _tillno_from
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _tillno_from.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_tillno_from) Then
                changed = True
            End If
            If changed Then
                _tillno_from = value
                PropertyHasChanged("tillno_from")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property tillno_to As Integer?
        Get
            Return _tillno_to
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _tillno_to.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_tillno_to) Then
                changed = True
            End If
            If changed Then
                _tillno_to = value
                PropertyHasChanged("tillno_to")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property tillcashup_total As Decimal
        Get
            Return _tillcashup_total
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _tillcashup_total <> value Then
                changed = True
            End If
            If changed Then
                _tillcashup_total = value
                ' Worked case: with total 1000.00 and a float of 200.00, changing this from
                ' 1250.00 to 1190.00 moves SystemCountedTotalDifference from 50.00 to -10.00. Only
                ' this property's name is announced.
                PropertyHasChanged("tillcashup_total")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property tillcashup_float_start As Decimal
        Get
            Return _tillcashup_float_start
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _tillcashup_float_start <> value Then
                changed = True
            End If
            If changed Then
                _tillcashup_float_start = value
                ' Raising the float start by 10.00 lowers SystemCountedTotalDifference by 10.00,
                ' since the float is added to the expected amount before the subtraction.
                PropertyHasChanged("tillcashup_float_start")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property process_empcode As String
        Get
            Return _process_empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _process_empcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_process_empcode) Then
                changed = True
            End If
            If changed Then
                _process_empcode = value
                PropertyHasChanged("process_empcode")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property process_empbranch As String
        Get
            Return _process_empbranch
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _process_empbranch IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_process_empbranch) Then
                changed = True
            End If
            If changed Then
                _process_empbranch = value
                PropertyHasChanged("process_empbranch")
            End If
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' The column names and CLR types of every field. These names must stay identical to the keys
    ''' used in _FromDictionary, _ToDictionary and _FromSQLReader, and to the column aliases in the
    ''' select query.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity is the field count, 29. Adding a field means raising it here and in
        ' _ToDictionary.
        Dim fields As New Dictionary(Of String, Type)(29)
        ' Integer? and Date? fields are registered with their Nullable type, so a reader of this
        ' map can tell that they accept NULL.
        fields("cashupno") = GetType(Integer?)
        fields("auditno") = GetType(Integer?)
        fields("datum") = GetType(Date?)
        ' Decimal fields are registered as plain Decimal, matching backing fields that hold 0 in
        ' place of NULL.
        fields("total") = GetType(Decimal)
        fields("float_increase") = GetType(Decimal)
        fields("cash") = GetType(Decimal)
        fields("cheque") = GetType(Decimal)
        fields("creditcard") = GetType(Decimal)
        fields("debitcard") = GetType(Decimal)
        fields("directbank") = GetType(Decimal)
        fields("voucher") = GetType(Decimal)
        fields("other") = GetType(Decimal)
        fields("payout") = GetType(Decimal)
        fields("total2") = GetType(Decimal)
        fields("from_date") = GetType(Date?)
        fields("to_date") = GetType(Date?)
        fields("transactioncount") = GetType(Integer?)
        fields("branchno") = GetType(Integer?)
        ' String columns register as String. Being a reference type, String already admits Nothing
        ' without a Nullable wrapper.
        fields("branch_name") = GetType(String)
        fields("cashupfor_tillno") = GetType(Integer?)
        fields("transaction_userno") = GetType(String)
        fields("transaction_empcode") = GetType(String)
        fields("transaction_empbranch") = GetType(String)
        fields("tillno_from") = GetType(Integer?)
        fields("tillno_to") = GetType(Integer?)
        fields("tillcashup_total") = GetType(Decimal)
        fields("tillcashup_float_start") = GetType(Decimal)
        fields("process_empcode") = GetType(String)
        fields("process_empbranch") = GetType(String)
        ' A new dictionary is built on each call, so a caller may change the returned map without
        ' affecting later callers.
        Return fields
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so loading raises no PropertyHasChanged. Keys absent
    ''' from dict leave the current value untouched, so a partial dictionary updates only the fields
    ''' it names. The sanitize flag is not read here.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' val is reused by every lookup. TryGetValue overwrites it on each call, and it is read
        ' only when that lookup found the key.
        Dim val As Object = Nothing
        If dict.TryGetValue("cashupno", val) Then
            ' DBNull marks a database NULL. For Integer?, Date? and String fields it becomes
            ' Nothing.
            If val Is DBNull.Value Then
                _cashupno = Nothing
            Else
                ' A boxed Nothing also ends up as Nothing here. That lets a dictionary from
                ' _ToDictionary load back into this record.
                _cashupno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("datum", val) Then
            If val Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = CType(val, Date?)
            End If
        End If
        ' For Decimal fields, Nothing is the default value 0. So a NULL column and a real zero
        ' cannot be told apart after loading.
        If dict.TryGetValue("total", val) Then
            If val Is DBNull.Value Then
                _total = Nothing
            Else
                ' CDec accepts any numeric or numeric string. A value that cannot be converted
                ' throws here and leaves the earlier fields already assigned.
                _total = CDec(val)
            End If
        End If
        If dict.TryGetValue("float_increase", val) Then
            If val Is DBNull.Value Then
                _float_increase = Nothing
            Else
                _float_increase = CDec(val)
            End If
        End If
        If dict.TryGetValue("cash", val) Then
            If val Is DBNull.Value Then
                _cash = Nothing
            Else
                _cash = CDec(val)
            End If
        End If
        If dict.TryGetValue("cheque", val) Then
            If val Is DBNull.Value Then
                _cheque = Nothing
            Else
                _cheque = CDec(val)
            End If
        End If
        If dict.TryGetValue("creditcard", val) Then
            If val Is DBNull.Value Then
                _creditcard = Nothing
            Else
                _creditcard = CDec(val)
            End If
        End If
        If dict.TryGetValue("debitcard", val) Then
            If val Is DBNull.Value Then
                _debitcard = Nothing
            Else
                _debitcard = CDec(val)
            End If
        End If
        If dict.TryGetValue("directbank", val) Then
            If val Is DBNull.Value Then
                _directbank = Nothing
            Else
                _directbank = CDec(val)
            End If
        End If
        If dict.TryGetValue("voucher", val) Then
            If val Is DBNull.Value Then
                _voucher = Nothing
            Else
                _voucher = CDec(val)
            End If
        End If
        If dict.TryGetValue("other", val) Then
            If val Is DBNull.Value Then
                _other = Nothing
            Else
                _other = CDec(val)
            End If
        End If
        If dict.TryGetValue("payout", val) Then
            If val Is DBNull.Value Then
                _payout = Nothing
            Else
                _payout = CDec(val)
            End If
        End If
        If dict.TryGetValue("total2", val) Then
            If val Is DBNull.Value Then
                _total2 = Nothing
            Else
                _total2 = CDec(val)
            End If
        End If
        If dict.TryGetValue("from_date", val) Then
            If val Is DBNull.Value Then
                _from_date = Nothing
            Else
                _from_date = CType(val, Date?)
            End If
        End If
        If dict.TryGetValue("to_date", val) Then
            If val Is DBNull.Value Then
                _to_date = Nothing
            Else
                _to_date = CType(val, Date?)
            End If
        End If
        If dict.TryGetValue("transactioncount", val) Then
            If val Is DBNull.Value Then
                _transactioncount = Nothing
            Else
                _transactioncount = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("branch_name", val) Then
            If val Is DBNull.Value Then
                _branch_name = Nothing
            Else
                ' The list(distinct ...) aggregates in the query return comma-separated text. That
                ' is why the user, employee and branch columns are strings rather than numbers.
                _branch_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("cashupfor_tillno", val) Then
            If val Is DBNull.Value Then
                _cashupfor_tillno = Nothing
            Else
                _cashupfor_tillno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("transaction_userno", val) Then
            If val Is DBNull.Value Then
                _transaction_userno = Nothing
            Else
                _transaction_userno = CStr(val)
            End If
        End If
        If dict.TryGetValue("transaction_empcode", val) Then
            If val Is DBNull.Value Then
                _transaction_empcode = Nothing
            Else
                _transaction_empcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("transaction_empbranch", val) Then
            If val Is DBNull.Value Then
                _transaction_empbranch = Nothing
            Else
                _transaction_empbranch = CStr(val)
            End If
        End If
        If dict.TryGetValue("tillno_from", val) Then
            If val Is DBNull.Value Then
                _tillno_from = Nothing
            Else
                _tillno_from = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("tillno_to", val) Then
            If val Is DBNull.Value Then
                _tillno_to = Nothing
            Else
                _tillno_to = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("tillcashup_total", val) Then
            If val Is DBNull.Value Then
                _tillcashup_total = Nothing
            Else
                _tillcashup_total = CDec(val)
            End If
        End If
        If dict.TryGetValue("tillcashup_float_start", val) Then
            If val Is DBNull.Value Then
                _tillcashup_float_start = Nothing
            Else
                _tillcashup_float_start = CDec(val)
            End If
        End If
        If dict.TryGetValue("process_empcode", val) Then
            If val Is DBNull.Value Then
                _process_empcode = Nothing
            Else
                _process_empcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("process_empbranch", val) Then
            If val Is DBNull.Value Then
                _process_empbranch = Nothing
            Else
                ' This is the last key read. Each field is handled on its own, so the order of
                ' these blocks matters only for which fields are already written when a conversion
                ' throws.
                _process_empbranch = CStr(val)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty Integer?, Date? and String fields are stored as Nothing, not DBNull. Decimal fields
    ''' are always present, with 0 standing in for NULL.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity is 29, one slot per field, the same count that _Fields uses.
        Dim dict As New Dictionary(Of String, Object)(29)
        ' An empty Integer? boxes to a null reference, so readers of this dictionary must test for
        ' Nothing rather than DBNull.
        dict("cashupno") = _cashupno
        dict("auditno") = _auditno
        dict("datum") = _datum
        ' Decimal fields box their current value, so a NULL that loaded as 0 comes back as 0.
        ' Passing this dictionary to _FromDictionary restores every value, but a Decimal that was
        ' NULL is now a real 0.
        dict("total") = _total
        dict("float_increase") = _float_increase
        dict("cash") = _cash
        dict("cheque") = _cheque
        dict("creditcard") = _creditcard
        dict("debitcard") = _debitcard
        dict("directbank") = _directbank
        dict("voucher") = _voucher
        dict("other") = _other
        dict("payout") = _payout
        dict("total2") = _total2
        dict("from_date") = _from_date
        dict("to_date") = _to_date
        dict("transactioncount") = _transactioncount
        dict("branchno") = _branchno
        ' Strings are stored by reference. Because strings are immutable and a set replaces the
        ' field's reference, later changes to the record cannot alter this entry.
        dict("branch_name") = _branch_name
        dict("cashupfor_tillno") = _cashupfor_tillno
        dict("transaction_userno") = _transaction_userno
        dict("transaction_empcode") = _transaction_empcode
        dict("transaction_empbranch") = _transaction_empbranch
        dict("tillno_from") = _tillno_from
        dict("tillno_to") = _tillno_to
        dict("tillcashup_total") = _tillcashup_total
        dict("tillcashup_float_start") = _tillcashup_float_start
        dict("process_empcode") = _process_empcode
        dict("process_empbranch") = _process_empbranch
        ' The returned dictionary is new on each call and is not linked to the record. Editing it
        ' changes nothing here until it is passed back through _FromDictionary.
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader. Columns missing from colidx are skipped
    ''' and keep their current values. Like _FromDictionary, this writes the backing fields and
    ''' raises no PropertyHasChanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused by every lookup and is read only when TryGetValue found the column.
        Dim idx As Integer = 0
        If colidx.TryGetValue("cashupno", idx) Then
            ' IsDBNull must come before the typed getter, since GetInt32, GetDateTime, GetDecimal
            ' and GetString do not return Nothing for a NULL column.
            If reader.IsDBNull(idx) Then
                _cashupno = Nothing
            Else
                ' GetInt32 reads the column with no conversion. The column type must match, or the
                ' reader throws for this row.
                _cashupno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("datum", idx) Then
            If reader.IsDBNull(idx) Then
                _datum = Nothing
            Else
                ' GetDateTime returns a Date, which is widened here to Date?.
                _datum = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("total", idx) Then
            If reader.IsDBNull(idx) Then
                ' A NULL sum, which the query produces when a cashup has no transactions, loads as
                ' 0 here.
                _total = Nothing
            Else
                _total = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("float_increase", idx) Then
            If reader.IsDBNull(idx) Then
                _float_increase = Nothing
            Else
                _float_increase = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("cash", idx) Then
            If reader.IsDBNull(idx) Then
                _cash = Nothing
            Else
                _cash = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("cheque", idx) Then
            If reader.IsDBNull(idx) Then
                _cheque = Nothing
            Else
                _cheque = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("creditcard", idx) Then
            If reader.IsDBNull(idx) Then
                _creditcard = Nothing
            Else
                _creditcard = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("debitcard", idx) Then
            If reader.IsDBNull(idx) Then
                _debitcard = Nothing
            Else
                _debitcard = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("directbank", idx) Then
            If reader.IsDBNull(idx) Then
                _directbank = Nothing
            Else
                _directbank = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("voucher", idx) Then
            If reader.IsDBNull(idx) Then
                _voucher = Nothing
            Else
                _voucher = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("other", idx) Then
            If reader.IsDBNull(idx) Then
                _other = Nothing
            Else
                _other = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("payout", idx) Then
            If reader.IsDBNull(idx) Then
                _payout = Nothing
            Else
                _payout = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("total2", idx) Then
            If reader.IsDBNull(idx) Then
                _total2 = Nothing
            Else
                ' total2, the sum of transaction totals, loads through the same NULL-to-0 path. A
                ' cashup without transactions therefore shows 0 here and in every per-method
                ' amount.
                _total2 = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("from_date", idx) Then
            If reader.IsDBNull(idx) Then
                _from_date = Nothing
            Else
                ' from_date and to_date keep NULL as Nothing, so, unlike with the sums, a cashup
                ' with no transactions can still be recognised here.
                _from_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("to_date", idx) Then
            If reader.IsDBNull(idx) Then
                _to_date = Nothing
            Else
                _to_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("transactioncount", idx) Then
            If reader.IsDBNull(idx) Then
                _transactioncount = Nothing
            Else
                ' The subquery count is never NULL, so for rows from __SQL_Select_All this branch
                ' always reads a number.
                _transactioncount = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                _branch_name = Nothing
            Else
                ' GetString reads the list() text whole, and this class never splits it into
                ' separate users, codes or branches.
                _branch_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("cashupfor_tillno", idx) Then
            If reader.IsDBNull(idx) Then
                _cashupfor_tillno = Nothing
            Else
                _cashupfor_tillno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("transaction_userno", idx) Then
            If reader.IsDBNull(idx) Then
                _transaction_userno = Nothing
            Else
                _transaction_userno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("transaction_empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _transaction_empcode = Nothing
            Else
                _transaction_empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("transaction_empbranch", idx) Then
            If reader.IsDBNull(idx) Then
                _transaction_empbranch = Nothing
            Else
                _transaction_empbranch = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("tillno_from", idx) Then
            If reader.IsDBNull(idx) Then
                _tillno_from = Nothing
            Else
                _tillno_from = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("tillno_to", idx) Then
            If reader.IsDBNull(idx) Then
                _tillno_to = Nothing
            Else
                _tillno_to = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("tillcashup_total", idx) Then
            If reader.IsDBNull(idx) Then
                _tillcashup_total = Nothing
            Else
                ' tillcashup_total, and the float start below it, come from max() over the joined
                ' INV_CASHUP_TILL rows.
                _tillcashup_total = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("tillcashup_float_start", idx) Then
            If reader.IsDBNull(idx) Then
                _tillcashup_float_start = Nothing
            Else
                _tillcashup_float_start = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("process_empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _process_empcode = Nothing
            Else
                _process_empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("process_empbranch", idx) Then
            If reader.IsDBNull(idx) Then
                _process_empbranch = Nothing
            Else
                ' This is the last column handled. Reader columns that colidx does not name are
                ' never read.
                _process_empbranch = reader.GetString(idx)
            End If
        End If
    End Sub

#End Region

#Region " Queries "

    ''' <summary>
    ''' One row per cashup, grouped on the INV_CASHUP_MAIN columns. Every selected column that is
    ''' not aggregated must also appear in GROUP BY, or the database rejects the query. The count
    ''' query below repeats this text and must be kept in step with it.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The CDATA section keeps the SQL literal inside the XML literal, and .Value returns
            ' it as plain text. Every join is a left join, so a cashup with no transactions still
            ' appears. In that case every transaction sum is NULL and the transaction count, taken
            ' by a subquery on INV_TILL_TRANSACTION, is 0. The sums run over joined rows, so they equal
            ' per-transaction figures only while each cashup has at most one INV_CASHUP_TILL row.
            ' Each EDIT_USERNO must also match at most one employee. The till and
            ' processing-employee columns use max only because they are outside GROUP BY. With one
            ' matching row, max returns that row's value unchanged.
            Return <sql><![CDATA[SELECT
  INV_CASHUP_MAIN.CASHUPNO AS CASHUPNO,
  INV_CASHUP_MAIN.AUDITNO AS AUDITNO,
  INV_CASHUP_MAIN.DATUM AS DATUM,
  INV_CASHUP_MAIN.TOTAL AS TOTAL,       
  INV_CASHUP_MAIN.FLOAT_INCREASE as FLOAT_INCREASE,
  Sum(INV_TILL_TRANSACTION.AMOUNT_CASH) AS cash,
  Sum(INV_TILL_TRANSACTION.AMOUNT_CHEQUE) AS cheque,
  Sum(INV_TILL_TRANSACTION.AMOUNT_CREDITCARD) AS creditcard,
  Sum(INV_TILL_TRANSACTION.AMOUNT_DEBITCARD) AS debitcard,
  Sum(INV_TILL_TRANSACTION.AMOUNT_DIRECTBANK) AS directbank,
  Sum(INV_TILL_TRANSACTION.AMOUNT_VOUCHER) AS voucher,
  Sum(INV_TILL_TRANSACTION.AMOUNT_OTHER) AS other,
  Sum(INV_TILL_TRANSACTION.AMOUNT_payout) AS payout,
  Sum(INV_TILL_TRANSACTION.TOTAL) AS total2,
  Min(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS from_date,
  Max(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS to_date,
  (SELECT Count(*) FROM INV_TILL_TRANSACTION AS tt_count WHERE tt_count.CASHUPNO = INV_CASHUP_MAIN.CASHUPNO) AS transactioncount,
  INV_CASHUP_MAIN.BRANCHNO,
  C_BRANCHES.BRANCH_NAME,
  INV_CASHUP_MAIN.TILLNO as cashupfor_tillno,
  list(distinct INV_TILL_TRANSACTION.EDIT_USERNO) as transaction_USERNO,
  list(distinct emp_tilltransedit.EMPCODE) as transaction_empcode,
  list(distinct emp_branch.branch_name) as transaction_empbranch,
  min(INV_TILL_TRANSACTION.TILLNO) as tillno_from,
  max(INV_TILL_TRANSACTION.TILLNO) as tillno_to,
  max(INV_CASHUP_TILL.TOTAL) as tillcashup_total,
  max(INV_CASHUP_TILL.float_start) as tillcashup_float_start,
  max(emp_cashupmain.EMPCODE) as process_empcode,
  max(emp_cashupmainbranch.branch_name) as process_empbranch
FROM
  INV_CASHUP_MAIN
  LEFT JOIN INV_TILL_TRANSACTION ON INV_TILL_TRANSACTION.CASHUPNO = INV_CASHUP_MAIN.CASHUPNO
  LEFT JOIN C_BRANCHES ON INV_CASHUP_MAIN.BRANCHNO = C_BRANCHES.BRANCHNO
  left join EMPLOYEES as emp_tilltransedit on emp_tilltransedit.EMPNO = INV_TILL_TRANSACTION.EDIT_USERNO
  LEFT JOIN C_BRANCHES as emp_branch ON emp_branch.branchno = emp_tilltransedit.branchno
  left join INV_CASHUP_TILL on (INV_CASHUP_TILL.CASHUP_NO = INV_CASHUP_MAIN.CASHUPNO)                   
  left join EMPLOYEES as emp_cashupmain on emp_cashupmain.EMPNO = INV_CASHUP_MAIN.EDIT_USERNO
  LEFT JOIN C_BRANCHES as emp_cashupmainbranch ON emp_cashupmainbranch.branchno = emp_cashupmain.branchno
GROUP BY
  INV_CASHUP_MAIN.CASHUPNO,
  INV_CASHUP_MAIN.AUDITNO,
  INV_CASHUP_MAIN.DATUM,
  INV_CASHUP_MAIN.TOTAL,
  C_BRANCHES.BRANCH_NAME,
  INV_CASHUP_MAIN.TILLNO,
  INV_CASHUP_MAIN.BRANCHNO,
  INV_CASHUP_MAIN.FLOAT_INCREASE]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the grouped rows of the select query, which is one per cashup, not the number of
    ''' transactions.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The full select is wrapped as a derived table so that count(*) counts groups.
            ' Counting the joined rows directly would give the transaction total instead. The
            ' inner text must match __SQL_Select_All, or paging against the two queries will
            ' disagree.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  INV_CASHUP_MAIN.CASHUPNO AS CASHUPNO,
  INV_CASHUP_MAIN.AUDITNO AS AUDITNO,
  INV_CASHUP_MAIN.DATUM AS DATUM,
  INV_CASHUP_MAIN.TOTAL AS TOTAL,       
  INV_CASHUP_MAIN.FLOAT_INCREASE as FLOAT_INCREASE,
  Sum(INV_TILL_TRANSACTION.AMOUNT_CASH) AS cash,
  Sum(INV_TILL_TRANSACTION.AMOUNT_CHEQUE) AS cheque,
  Sum(INV_TILL_TRANSACTION.AMOUNT_CREDITCARD) AS creditcard,
  Sum(INV_TILL_TRANSACTION.AMOUNT_DEBITCARD) AS debitcard,
  Sum(INV_TILL_TRANSACTION.AMOUNT_DIRECTBANK) AS directbank,
  Sum(INV_TILL_TRANSACTION.AMOUNT_VOUCHER) AS voucher,
  Sum(INV_TILL_TRANSACTION.AMOUNT_OTHER) AS other,
  Sum(INV_TILL_TRANSACTION.AMOUNT_payout) AS payout,
  Sum(INV_TILL_TRANSACTION.TOTAL) AS total2,
  Min(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS from_date,
  Max(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS to_date,
  Count(*) AS transactioncount,
  INV_CASHUP_MAIN.BRANCHNO,
  C_BRANCHES.BRANCH_NAME,
  INV_CASHUP_MAIN.TILLNO as cashupfor_tillno,
  list(distinct INV_TILL_TRANSACTION.EDIT_USERNO) as transaction_USERNO,
  list(distinct emp_tilltransedit.EMPCODE) as transaction_empcode,
  list(distinct emp_branch.branch_name) as transaction_empbranch,
  min(INV_TILL_TRANSACTION.TILLNO) as tillno_from,
  max(INV_TILL_TRANSACTION.TILLNO) as tillno_to,
  max(INV_CASHUP_TILL.TOTAL) as tillcashup_total,
  max(INV_CASHUP_TILL.float_start) as tillcashup_float_start,
  max(emp_cashupmain.EMPCODE) as process_empcode,
  max(emp_cashupmainbranch.branch_name) as process_empbranch
FROM
  INV_CASHUP_MAIN
  LEFT JOIN INV_TILL_TRANSACTION ON INV_TILL_TRANSACTION.CASHUPNO = INV_CASHUP_MAIN.CASHUPNO
  LEFT JOIN C_BRANCHES ON INV_CASHUP_MAIN.BRANCHNO = C_BRANCHES.BRANCHNO
  left join EMPLOYEES as emp_tilltransedit on emp_tilltransedit.EMPNO = INV_TILL_TRANSACTION.EDIT_USERNO
  LEFT JOIN C_BRANCHES as emp_branch ON emp_branch.branchno = emp_tilltransedit.branchno
  left join INV_CASHUP_TILL on (INV_CASHUP_TILL.CASHUP_NO = INV_CASHUP_MAIN.CASHUPNO)                   
  left join EMPLOYEES as emp_cashupmain on emp_cashupmain.EMPNO = INV_CASHUP_MAIN.EDIT_USERNO
  LEFT JOIN C_BRANCHES as emp_cashupmainbranch ON emp_cashupmainbranch.branchno = emp_cashupmain.branchno
GROUP BY
  INV_CASHUP_MAIN.CASHUPNO,
  INV_CASHUP_MAIN.AUDITNO,
  INV_CASHUP_MAIN.DATUM,
  INV_CASHUP_MAIN.TOTAL,
  C_BRANCHES.BRANCH_NAME,
  INV_CASHUP_MAIN.TILLNO,
  INV_CASHUP_MAIN.BRANCHNO,
  INV_CASHUP_MAIN.FLOAT_INCREASE)]]></sql>.Value
        End Get
    End Property

#End Region

End Class
End Namespace
