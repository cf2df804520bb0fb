' Maps rows of a reporting query that joins payments to job cards and to the two sales reps'
' employee records, and adds a paired query class that loads such rows.
' commission_payments_jobcard holds one result row in private backing fields. Those fields are
' filled either from a dictionary (_FromDictionary) or from a data reader whose column ordinals
' are looked up by name (_FromSQLReader), and they are read back with _ToDictionary. The public
' setters report edits through PropertyHasChanged only when a value actually differs.
' __SQL_Select_All and __SQL_Count_All carry the same SELECT, so the row count always matches the
' rows selected.
Namespace Queries
''' <summary>
''' Read-only view row: every column is computed by the join in __SQL_Select_All rather than stored
''' in a single table of its own.
''' </summary>
Public Class commission_payments_jobcard
    Inherits DDBaseGeneric(Of commission_payments_jobcard)

    ''' <summary>
    ''' A fixed identifier string for this query; IgnoreDataMember keeps it, like the other
    ''' double-underscore members, out of data-contract serialization.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash() As String
        Get
            Return "aeaf3e53f974d4d8e2ca09c80965b105328371b2"
        End Get
    End Property


    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' No table is named for this type; the columns it maps are those produced by the join
            ' in __SQL_Select_All.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No primary key is exposed: the getter always returns Nothing and the setter discards
    ''' whatever it is given, so assigning a key has no effect.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property


    Private _paymentno As Integer?
    <Runtime.Serialization.DataMember>
    Public Overridable Property paymentno As Integer?
        Get
            Return _paymentno
        End Get
        Set(ByVal value As Integer?)
            ' Change detection for nullable fields: clearing a field counts as a change only if it
            ' held a value, and setting a value counts only if it differs from the stored one.
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _paymentno.HasValue Then haschanged = True
            Else
                ' Nullable Equals compares the underlying values, so setting 42 when 42 is stored
                ' raises nothing, while setting 42 over Nothing does.
                If Not value.Equals(_paymentno) Then haschanged = True
            End If
            If haschanged Then
                _paymentno = value
                ' Notification is raised only after the backing field is updated, so a handler
                ' that reads the property sees the new value.
                Me.PropertyHasChanged("paymentno")
            End If
        End Set
    End Property
    Private _transactiondate As DateTime?
    <Runtime.Serialization.DataMember>
    Public Overridable Property transactiondate As DateTime?
        Get
            Return _transactiondate
        End Get
        Set(ByVal value As DateTime?)
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _transactiondate.HasValue Then haschanged = True
            Else
                If Not value.Equals(_transactiondate) Then haschanged = True
            End If
            If haschanged Then
                _transactiondate = value
                Me.PropertyHasChanged("transactiondate")
            End If
        End Set
    End Property
    Private _amttendered As Decimal
    <Runtime.Serialization.DataMember>
    Public Overridable Property amttendered As Decimal
        Get
            Return _amttendered
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            ' Decimal equality ignores scale, so assigning 1.00 when 1.0 is stored is not a
            ' change: the stored 1.0 is kept and no notification fires.
            If Not _amttendered = value Then
                haschanged = True
            End If

            If haschanged Then
                _amttendered = value
                Me.PropertyHasChanged("amttendered")
            End If
        End Set
    End Property
    Private _jobno As Integer?
    <Runtime.Serialization.DataMember>
    Public Overridable Property jobno As Integer?
        Get
            Return _jobno
        End Get
        Set(ByVal value As Integer?)
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _jobno.HasValue Then haschanged = True
            Else
                If Not value.Equals(_jobno) Then haschanged = True
            End If
            If haschanged Then
                _jobno = value
                Me.PropertyHasChanged("jobno")
            End If
        End Set
    End Property
    Private _employeeno As Integer?
    <Runtime.Serialization.DataMember>
    Public Overridable Property employeeno As Integer?
        Get
            Return _employeeno
        End Get
        Set(ByVal value As Integer?)
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _employeeno.HasValue Then haschanged = True
            Else
                If Not value.Equals(_employeeno) Then haschanged = True
            End If
            If haschanged Then
                _employeeno = value
                Me.PropertyHasChanged("employeeno")
            End If
        End Set
    End Property
    Private _rep2no As Integer?
    <Runtime.Serialization.DataMember>
    Public Overridable Property rep2no As Integer?
        Get
            Return _rep2no
        End Get
        Set(ByVal value As Integer?)
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _rep2no.HasValue Then haschanged = True
            Else
                If Not value.Equals(_rep2no) Then haschanged = True
            End If
            If haschanged Then
                _rep2no = value
                Me.PropertyHasChanged("rep2no")
            End If
        End Set
    End Property
    Private _total_inc As Decimal
    <Runtime.Serialization.DataMember>
    Public Overridable Property total_inc As Decimal
        Get
            Return _total_inc
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            If Not _total_inc = value Then
                haschanged = True
            End If

            If haschanged Then
                _total_inc = value
                Me.PropertyHasChanged("total_inc")
            End If
        End Set
    End Property
    Private _total_exc As Decimal
    <Runtime.Serialization.DataMember>
    Public Overridable Property total_exc As Decimal
        Get
            Return _total_exc
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            If Not _total_exc = value Then
                haschanged = True
            End If

            If haschanged Then
                _total_exc = value
                Me.PropertyHasChanged("total_exc")
            End If
        End Set
    End Property
    Private _datein As DateTime?
    <Runtime.Serialization.DataMember>
    Public Overridable Property datein As DateTime?
        Get
            Return _datein
        End Get
        Set(ByVal value As DateTime?)
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _datein.HasValue Then haschanged = True
            Else
                If Not value.Equals(_datein) Then haschanged = True
            End If
            If haschanged Then
                _datein = value
                Me.PropertyHasChanged("datein")
            End If
        End Set
    End Property
    Private _rep1empcode As String
    <Runtime.Serialization.DataMember>
    Public Overridable Property rep1empcode As String
        Get
            Return _rep1empcode
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Strings use the same pattern as the nullables: Nothing over Nothing is no change,
            ' and Nothing over any text is a change.
            If value Is Nothing Then
                If _rep1empcode IsNot Nothing Then haschanged = True
            Else
                ' String.Equals is an ordinal, case-sensitive comparison, so "ab12" replacing
                ' "AB12" counts as a change and is notified.
                If Not value.Equals(_rep1empcode) Then haschanged = True
            End If
            If haschanged Then
                _rep1empcode = value
                Me.PropertyHasChanged("rep1empcode")
            End If
        End Set
    End Property
    Private _rep2empcode As String
    <Runtime.Serialization.DataMember>
    Public Overridable Property rep2empcode As String
        Get
            Return _rep2empcode
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _rep2empcode IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_rep2empcode) Then haschanged = True
            End If
            If haschanged Then
                _rep2empcode = value
                Me.PropertyHasChanged("rep2empcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds 0 when the job card has no second rep (REP2NO is null) and 1 otherwise, as computed by
    ''' the IIF in the SELECT.
    ''' </summary>
    Private _is_split_sale As Integer?
    <Runtime.Serialization.DataMember>
    Public Overridable Property is_split_sale As Integer?
        Get
            Return _is_split_sale
        End Get
        Set(ByVal value As Integer?)
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _is_split_sale.HasValue Then haschanged = True
            Else
                If Not value.Equals(_is_split_sale) Then haschanged = True
            End If
            If haschanged Then
                _is_split_sale = value
                Me.PropertyHasChanged("is_split_sale")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The amount credited to each rep: the full tendered amount when there is one rep, half of it
    ''' when there are two. For example, 150.00 tendered gives 150.00 without a second rep and 75.00
    ''' with one.
    ''' </summary>
    Private _total_split_excl As Decimal
    <Runtime.Serialization.DataMember>
    Public Overridable Property total_split_excl As Decimal
        Get
            Return _total_split_excl
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            If Not _total_split_excl = value Then
                haschanged = True
            End If

            If haschanged Then
                _total_split_excl = value
                Me.PropertyHasChanged("total_split_excl")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name-to-type map of the 13 mapped columns, using the same keys and CLR types as the
    ''' properties; the capacity of 13 matches the entry count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(13)
        ret("paymentno") = GetType(Integer?)
        ret("transactiondate") = GetType(DateTime?)
        ret("amttendered") = GetType(Decimal)
        ret("jobno") = GetType(Integer?)
        ret("employeeno") = GetType(Integer?)
        ret("rep2no") = GetType(Integer?)
        ret("total_inc") = GetType(Decimal)
        ret("total_exc") = GetType(Decimal)
        ret("datein") = GetType(DateTime?)
        ret("rep1empcode") = GetType(String)
        ret("rep2empcode") = GetType(String)
        ret("is_split_sale") = GetType(Integer?)
        ret("total_split_excl") = GetType(Decimal)
        Return ret
    End Function
    ''' <summary>
    ''' Fills the backing fields directly, so PropertyHasChanged is never raised here. Keys absent
    ''' from dict leave their fields unchanged, which lets a partial dictionary update only some
    ''' columns.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        Dim val As Object = Nothing
        If dict.TryGetValue("paymentno", val) Then
            If val Is DBNull.Value Then
                _paymentno = Nothing
            Else
                ' val is an Object, so it is converted to the field type at run time; a value that
                ' cannot be converted to Integer throws instead of being skipped.
                _paymentno = val
            End If
        End If
        If dict.TryGetValue("transactiondate", val) Then
            If val Is DBNull.Value Then
                _transactiondate = Nothing
            Else
                _transactiondate = val
            End If
        End If
        If dict.TryGetValue("amttendered", val) Then
            If val Is DBNull.Value Then
                ' Decimal is not nullable, so assigning Nothing stores 0; a database null amount
                ' is read back as 0 and cannot be told apart from a real zero.
                _amttendered = Nothing
            Else
                _amttendered = val
            End If
        End If
        If dict.TryGetValue("jobno", val) Then
            If val Is DBNull.Value Then
                _jobno = Nothing
            Else
                _jobno = val
            End If
        End If
        If dict.TryGetValue("employeeno", val) Then
            If val Is DBNull.Value Then
                _employeeno = Nothing
            Else
                _employeeno = val
            End If
        End If
        If dict.TryGetValue("rep2no", val) Then
            If val Is DBNull.Value Then
                _rep2no = Nothing
            Else
                _rep2no = val
            End If
        End If
        If dict.TryGetValue("total_inc", val) Then
            If val Is DBNull.Value Then
                _total_inc = Nothing
            Else
                _total_inc = val
            End If
        End If
        If dict.TryGetValue("total_exc", val) Then
            If val Is DBNull.Value Then
                _total_exc = Nothing
            Else
                _total_exc = val
            End If
        End If
        If dict.TryGetValue("datein", val) Then
            If val Is DBNull.Value Then
                _datein = Nothing
            Else
                _datein = val
            End If
        End If
        If dict.TryGetValue("rep1empcode", val) Then
            If val Is DBNull.Value Then
                _rep1empcode = Nothing
            Else
                _rep1empcode = val
            End If
        End If
        If dict.TryGetValue("rep2empcode", val) Then
            If val Is DBNull.Value Then
                _rep2empcode = Nothing
            Else
                _rep2empcode = val
            End If
        End If
        If dict.TryGetValue("is_split_sale", val) Then
            If val Is DBNull.Value Then
                _is_split_sale = Nothing
            Else
                _is_split_sale = val
            End If
        End If
        If dict.TryGetValue("total_split_excl", val) Then
            If val Is DBNull.Value Then
                _total_split_excl = Nothing
            Else
                _total_split_excl = val
            End If
        End If
    End Sub
    ''' <summary>
    ''' Snapshot of the backing fields under the same 13 keys that _FromDictionary reads, so its
    ''' output can be fed straight back in.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(13)
        ' A nullable with no value boxes to Nothing rather than DBNull; _FromDictionary accepts
        ' that too, and turns it into Nothing or, for Decimal fields, 0.
        ret("paymentno") = _paymentno
        ret("transactiondate") = _transactiondate
        ret("amttendered") = _amttendered
        ret("jobno") = _jobno
        ret("employeeno") = _employeeno
        ret("rep2no") = _rep2no
        ret("total_inc") = _total_inc
        ret("total_exc") = _total_exc
        ret("datein") = _datein
        ret("rep1empcode") = _rep1empcode
        ret("rep2empcode") = _rep2empcode
        ret("is_split_sale") = _is_split_sale
        ret("total_split_excl") = _total_split_excl
        Return ret
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; a column missing from it is skipped and its
    ''' field keeps its previous value. Like _FromDictionary, this bypasses the setters and raises
    ''' no notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("paymentno", idx) Then
            If reader.IsDBNull(idx) Then
                _paymentno = Nothing
            Else
                ' GetInt32 requires the column to hold a 32-bit integer; a column of any other
                ' numeric type throws here rather than being converted.
                _paymentno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("transactiondate", idx) Then
            If reader.IsDBNull(idx) Then
                _transactiondate = Nothing
            Else
                _transactiondate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("amttendered", idx) Then
            If reader.IsDBNull(idx) Then
                ' As in _FromDictionary, a null Decimal column becomes 0 because Decimal fields
                ' cannot hold Nothing.
                _amttendered = Nothing
            Else
                _amttendered = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("jobno", idx) Then
            If reader.IsDBNull(idx) Then
                _jobno = Nothing
            Else
                _jobno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("employeeno", idx) Then
            If reader.IsDBNull(idx) Then
                _employeeno = Nothing
            Else
                _employeeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("rep2no", idx) Then
            If reader.IsDBNull(idx) Then
                _rep2no = Nothing
            Else
                _rep2no = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("total_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _total_inc = Nothing
            Else
                _total_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("total_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _total_exc = Nothing
            Else
                _total_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("datein", idx) Then
            If reader.IsDBNull(idx) Then
                _datein = Nothing
            Else
                _datein = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("rep1empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _rep1empcode = Nothing
            Else
                _rep1empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("rep2empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _rep2empcode = Nothing
            Else
                _rep2empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_split_sale", idx) Then
            If reader.IsDBNull(idx) Then
                _is_split_sale = Nothing
            Else
                _is_split_sale = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("total_split_excl", idx) Then
            If reader.IsDBNull(idx) Then
                _total_split_excl = Nothing
            Else
                _total_split_excl = reader.GetDecimal(idx)
            End If
        End If
    End Sub
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' The XML literal with CDATA lets the SQL be written verbatim without escaping, and
            ' .Value returns its text. The inner join drops payments that have no matching job
            ' card, while the left joins keep rows whose rep numbers match no employee, leaving
            ' that empcode null.
            Dim ret As XElement = <sql><![CDATA[select 
DBPAYMENT.paymentno,
DBPAYMENT.TRANSACTIONDATE,
DBPAYMENT.AMTTENDERED,
jobcard.jobno,
jobcard.employeeno,
JOBCARD.REP2NO,
JOBCARD.TOTAL_INC,
JOBCARD.TOTAL_EXC,
jobcard.datein,
rep1emp.empcode as rep1empcode,
rep2emp.empcode as rep2empcode,
iif(JOBCARD.rep2no is null,0,1) as is_split_sale,
iif(JOBCARD.rep2no is null,DBPAYMENT.AMTTENDERED,DBPAYMENT.AMTTENDERED/2) as total_split_excl


from DBPAYMENT
inner join JOBCARD on (DBPAYMENT.JOBCARDNO = JOBCARD.JOBNO)
left join EMPLOYEES as rep1emp on rep1emp.EMPNO = jobcard.employeeno
left join EMPLOYEES as rep2emp on rep2emp.EMPNO = jobcard.REP2NO]]></sql>
            Return ret.Value
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Wraps exactly the same SELECT in a count(*) subquery, so the count equals the number
            ' of rows __SQL_Select_All returns; any change to one query text must be copied into
            ' the other.
            Dim ret As XElement = <sql><![CDATA[SELECT count(*) FROM (select 
DBPAYMENT.paymentno,
DBPAYMENT.TRANSACTIONDATE,
DBPAYMENT.AMTTENDERED,
jobcard.jobno,
jobcard.employeeno,
JOBCARD.REP2NO,
JOBCARD.TOTAL_INC,
JOBCARD.TOTAL_EXC,
jobcard.datein,
rep1emp.empcode as rep1empcode,
rep2emp.empcode as rep2empcode,
iif(JOBCARD.rep2no is null,0,1) as is_split_sale,
iif(JOBCARD.rep2no is null,DBPAYMENT.AMTTENDERED,DBPAYMENT.AMTTENDERED/2) as total_split_excl


from DBPAYMENT
inner join JOBCARD on (DBPAYMENT.JOBCARDNO = JOBCARD.JOBNO)
left join EMPLOYEES as rep1emp on rep1emp.EMPNO = jobcard.employeeno
left join EMPLOYEES as rep2emp on rep2emp.EMPNO = jobcard.REP2NO)]]></sql>
            Return ret.Value
        End Get
    End Property
End Class

''' <summary>
''' Query wrapper whose constructor takes the context and passes it to the base class.
''' </summary>
Public Class commission_sales_qry
    Inherits MelreDorQuery(Of commission_sales)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Sets the inherited fast-mode flag in the constructor, before Run can be called, so every
        ' instance has it set from the start.
        _readonly_fast_mode = True
    End Sub
    ''' <summary>
    ''' Convenience entry point that builds a query on the given context, runs it with no extra
    ''' conditions, and returns the resulting list.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of commission_sales)
        Dim q As New commission_sales_qry(ddx)
        ' Run must be called before List is read; the list is returned only after the query has
        ' executed.
        q.Run()
        Return q.List
    End Function
End Class
End Namespace
