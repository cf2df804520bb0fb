' Holds one customer statement line produced by a joined SQL query, keeping each result column in
' a private field behind a property. Rows enter through _FromSQLReader, which reads by ordinal
' from a name-to-ordinal map, or through _FromDictionary. Both write the fields directly without
' change notifications, and _ToDictionary copies them back out. After loading, each setter
' compares the new and stored values and calls the inherited PropertyHasChanged only on a real
' difference. The SQL select list, the _Fields keys, both dictionary methods and the reader name
' the same 34 columns, so an added or renamed column must change in all of them.
Imports System.Runtime.Serialization
Imports System.Xml.Linq

Namespace Queries
''' <summary>
''' Read-only row for one customer statement line, filled from the joined query below. It has no
''' table or primary key of its own, so it is loaded through the query and not saved back by key.
''' </summary>
Public Class customer_statement_detail
    Inherits DDBaseGeneric(Of customer_statement_detail)

    ''' <summary>
    ''' Gives the document reference as text for display. Example: docrefno 1042 gives "1042".
    ''' </summary>
    Public ReadOnly Property docrefno_NiceID() As String
        Get
            ' An unset docrefno returns Nothing rather than an empty string, so callers can tell a
            ' missing reference from a blank one.
            If Me.docrefno.HasValue Then
                ' Int32.ToString with no format gives plain digits and no group separators, so
                ' 1042 gives "1042" and -7 gives "-7". The number is never padded or prefixed.
                Return Me.docrefno.Value.ToString
            End If
            Return Nothing
        End Get
    End Property

#Region "Boilerplate Code"

    ''' <summary>
    ''' IgnoreDataMember keeps this value out of data-contract serialization, like the other members
    ''' in this region.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            ' A fixed literal returned unchanged for every instance. It is not computed from the
            ' SQL text below, so editing the queries leaves this value as it is.
            Return "9056ebf6b91cb8e5679f847be80a3214506d31fd"
        End Get
    End Property
    ''' <summary>
    ''' Nothing here means the row is not tied to a single table; its columns come from several
    ''' joined tables.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The getter always returns Nothing.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The setter below discards whatever is assigned, so writing a key and reading it back
            ' still gives Nothing.
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property
    ''' <summary>
    ''' Excluded from serialization by the attribute, so a serialized row carries no key column
    ''' name.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' A constant, the same for every instance and independent of every field value.
            Return ""
        End Get
    End Property
#Region "Field Properties"


    ''' <summary>
    ''' All nullable field properties below follow this pattern: the private field holds the value
    ''' and the setter reports a change only when the value really differs.
    ''' </summary>
    Private _dbdetailno As Nullable(Of Integer)
    ''' <summary>
    ''' With no Name given, DataMember serializes this property under its own name, dbdetailno, so
    ''' renaming the property also renames it in serialized data.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property dbdetailno As Nullable(Of Integer)
        Get
            Return _dbdetailno
        End Get
        Set(value As Nullable(Of Integer))
            ' PropertyHasChanged is raised only on a real change, so assigning the same value
            ' again never marks the row as changed.
            Dim changed As Boolean = False
            ' For a Nullable, "Is Nothing" means no value. Clearing a field that is already empty
            ' raises nothing.
            If value Is Nothing Then
                ' Here value is empty, and the change is real only if the stored field holds a
                ' number. Example: stored 12 and value Nothing sets changed; stored Nothing and
                ' value Nothing leaves the field untouched.
                If _dbdetailno IsNot Nothing Then
                    changed = True
                End If
            Else
                ' value has a value here. If the field is empty, Equals returns False, so going
                ' from empty to any number counts as a change.
                If Not value.Equals(_dbdetailno) Then
                    ' Equals is called on the Nullable with the stored Nullable boxed as its
                    ' argument. With both holding 12 it returns True and nothing is raised; with
                    ' 12 against 13 it returns False.
                    changed = True
                End If
            End If
            ' changed is the single decision point, so any path that leaves it False leaves both
            ' the field and the notification alone.
            If changed Then
                ' The field is written before PropertyHasChanged is called, so anything that reads
                ' dbdetailno during that call already sees the new value.
                _dbdetailno = value
                PropertyHasChanged("dbdetailno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Holds the line date as loaded. Nothing in this class derives it from editdate or
    ''' invoice_date, and no time zone conversion is applied anywhere here.
    ''' </summary>
    Private _dbdate As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property dbdate As Nullable(Of DateTime)
        Get
            Return _dbdate
        End Get
        Set(value As Nullable(Of DateTime))
            ' DateTime equality compares ticks only and ignores Kind. Assigning the same instant
            ' with a different Kind is not reported and does not replace the stored value.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _dbdate IsNot Nothing Then
                    changed = True
                End If
            Else
                ' Any difference in ticks counts, so the same day with a different time of day is
                ' reported as a change, for example midnight replaced by noon.
                If Not value.Equals(_dbdate) Then
                    changed = True
                End If
            End If
            If changed Then
                ' Only the single notification named dbdate is raised. Although the query orders
                ' rows by this column, the order of rows already loaded elsewhere is not changed
                ' by setting it.
                _dbdate = value
                PropertyHasChanged("dbdate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Example: with custno stored as 15, assigning 15 leaves changed False and raises nothing.
    ''' Assigning 16 stores 16 and raises once with the name custno.
    ''' </summary>
    Private _custno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property custno As Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(value As Nullable(Of Integer))
            ' The select query has no WHERE clause, so this column is what tells one customer's
            ' lines from another's. Setting it here changes only this object.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_custno) Then
                    changed = True
                End If
            End If
            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' auditno is the value the query joins on for the invoice, credit note, payment and journal
    ''' tables. Setting it here replaces only this field; the invoice_ and currency fields keep what
    ''' was loaded until the row is read again.
    ''' </summary>
    Private _auditno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property auditno As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _auditno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_auditno) Then
                    changed = True
                End If
            End If
            If changed Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' docrefno_NiceID is derived from this field on each read, so it follows a change at once. The
    ''' setter, however, raises PropertyHasChanged only for docrefno and never for docrefno_NiceID.
    ''' </summary>
    Private _docrefno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property docrefno As Nullable(Of Integer)
        Get
            Return _docrefno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _docrefno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_docrefno) Then
                    changed = True
                End If
            End If
            If changed Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property


    Private _description As String
    <DataMember()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' String fields use the same pattern as the nullable fields: Nothing over Nothing is
            ' no change, and a value over Nothing is a change.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    changed = True
                End If
            Else
                ' String.Equals is ordinal and case-sensitive, so "abc" replacing "ABC" counts as
                ' a change.
                If Not value.Equals(_description) Then
                    changed = True
                End If
            End If
            ' A string of spaces is a value, not Nothing. Assigning " " over a stored Nothing goes
            ' through the Else branch, where Equals(Nothing) is False, and it is reported as a
            ' change.
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property


    Private _reference As String
    <DataMember()> _
    Public Overridable Property reference As String
        Get
            Return _reference
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _reference IsNot Nothing Then
                    changed = True
                End If
            Else
                ' The comparison is exact, so trailing spaces count. "A1 " replacing "A1" is
                ' reported, as is the reverse.
                If Not value.Equals(_reference) Then
                    changed = True
                End If
            End If
            If changed Then
                _reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The trailing underscore matches the SQL alias module_ given to the MODULE column. The
    ''' dictionary key, the change notification and the serialized name all use module_ too.
    ''' </summary>
    Private _module_ As String
    <DataMember()> _
    Public Overridable Property module_ As String
        Get
            Return _module_
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _module_ IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_module_) Then
                    changed = True
                End If
            End If
            If changed Then
                _module_ = value
                PropertyHasChanged("module_")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Amount fields are plain Decimal, so a database NULL cannot be held here. The loaders store 0
    ''' instead, and NULL and zero look the same after loading.
    ''' </summary>
    Private _debit As Decimal
    ''' <summary>
    ''' Setting debit does not touch netcd, netdc, neta or currency_amt. Example: a row loaded with
    ''' debit 150.00 and netdc 150.00, then debit set to 200.00, still reads netdc 150.00 until it
    ''' is loaded again.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property debit As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal equality is numeric, not by scale. Setting 1.00 over a stored 1.0 raises
            ' nothing and keeps the 1.0 representation.
            If Not _debit = value Then
                changed = True
            End If
            If changed Then
                _debit = value
                ' The name passed is a string literal matching the property name. Renaming the
                ' property means renaming this literal and the matching keys in _Fields and the
                ' loaders as well.
                PropertyHasChanged("debit")
            End If
        End Set
    End Property


    Private _credit As Decimal
    <DataMember()> _
    Public Overridable Property credit As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Example: with credit stored as 0, assigning 0.00 raises nothing because the values
            ' are numerically equal. Assigning 25.50 stores it and raises once with the name
            ' credit.
            If Not _credit = value Then
                changed = True
            End If
            If changed Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Nothing and 0 are distinct here. Setting 0 over an empty vatno is a change, and setting
    ''' Nothing over 0 is another.
    ''' </summary>
    Private _vatno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property vatno As Nullable(Of Integer)
        Get
            Return _vatno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _vatno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_vatno) Then
                    changed = True
                End If
            End If
            If changed Then
                _vatno = value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property


    Private _nota As String
    <DataMember()> _
    Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    changed = True
                End If
            Else
                ' Example: with "paid" stored, assigning "paid" raises nothing. Assigning Nothing
                ' over it raises once and leaves nota empty.
                If Not value.Equals(_nota) Then
                    changed = True
                End If
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property


    ''' <summary>
    ''' There is no range check, so a negative number such as -1 over an empty empno is stored and
    ''' reported like any other change.
    ''' </summary>
    Private _empno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property empno As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_empno) Then
                    changed = True
                End If
            End If
            If changed Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' clerkno, empno and useredit are set independently. Nothing in this class keeps them
    ''' consistent with each other.
    ''' </summary>
    Private _clerkno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property clerkno As Nullable(Of Integer)
        Get
            Return _clerkno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _clerkno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_clerkno) Then
                    changed = True
                End If
            End If
            If changed Then
                _clerkno = value
                PropertyHasChanged("clerkno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The query subtracts this column when building neta. Setting allocations later leaves neta as
    ''' loaded: neta 50.00 stays 50.00 after allocations changes from 100.00 to 150.00.
    ''' </summary>
    Private _allocations As Decimal
    <DataMember()> _
    Public Overridable Property allocations As Decimal
        Get
            Return _allocations
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If Not _allocations = value Then
                changed = True
            End If
            If changed Then
                _allocations = value
                PropertyHasChanged("allocations")
            End If
        End Set
    End Property


    Private _allocationnote As String
    <DataMember()> _
    Public Overridable Property allocationnote As String
        Get
            Return _allocationnote
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _allocationnote IsNot Nothing Then
                    changed = True
                End If
            Else
                ' Example: assigning the same note text twice raises PropertyHasChanged only the
                ' first time, provided it differs from what was stored before.
                If Not value.Equals(_allocationnote) Then
                    changed = True
                End If
            End If
            If changed Then
                _allocationnote = value
                PropertyHasChanged("allocationnote")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Held as text, not Boolean. Whatever string the column held is kept as it is, and this class
    ''' maps no value to true or false.
    ''' </summary>
    Private _allocated As String
    <DataMember()> _
    Public Overridable Property allocated As String
        Get
            Return _allocated
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _allocated IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_allocated) Then
                    changed = True
                End If
            End If
            If changed Then
                _allocated = value
                PropertyHasChanged("allocated")
            End If
        End Set
    End Property


    ''' <summary>
    ''' orderno is text, unlike the integer number fields, so "007" and "7" are different values and
    ''' assigning one over the other is reported.
    ''' </summary>
    Private _orderno As String
    <DataMember()> _
    Public Overridable Property orderno As String
        Get
            Return _orderno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _orderno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_orderno) Then
                    changed = True
                End If
            End If
            If changed Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property


    Private _bdreftype As String
    <DataMember()> _
    Public Overridable Property bdreftype As String
        Get
            Return _bdreftype
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _bdreftype IsNot Nothing Then
                    changed = True
                End If
            Else
                ' The value is kept exactly as loaded and is not checked against any set of
                ' reference types in this class.
                If Not value.Equals(_bdreftype) Then
                    changed = True
                End If
            End If
            If changed Then
                _bdreftype = value
                PropertyHasChanged("bdreftype")
            End If
        End Set
    End Property


    ''' <summary>
    ''' branchno, useredit and serverno are copied straight from DBDETAIL with no join and no check,
    ''' so any integer or NULL in those columns ends up here unchanged.
    ''' </summary>
    Private _branchno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property branchno As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branchno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_branchno) Then
                    changed = True
                End If
            End If
            If changed Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property


    Private _useredit As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property useredit As Nullable(Of Integer)
        Get
            Return _useredit
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _useredit IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_useredit) Then
                    changed = True
                End If
            End If
            If changed Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property


    Private _serverno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property serverno As Nullable(Of Integer)
        Get
            Return _serverno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _serverno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_serverno) Then
                    changed = True
                End If
            End If
            If changed Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' editdate is loaded as stored and no other setter updates it. Changing amounts or text
    ''' through the properties leaves it at its loaded value.
    ''' </summary>
    Private _editdate As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property editdate As Nullable(Of DateTime)
        Get
            Return _editdate
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _editdate IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_editdate) Then
                    changed = True
                End If
            End If
            If changed Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Filled by the query as CREDIT - DEBIT. Example: debit 150.00, credit 0 gives -150.00. If
    ''' either column is NULL, the result is NULL and loads as 0.
    ''' </summary>
    Private _netcd As Decimal
    <DataMember()> _
    Public Overridable Property netcd As Decimal
        Get
            Return _netcd
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Setting netcd does not update netdc. After netcd is set to 20.00 over a loaded
            ' -150.00, netdc still holds 150.00 and the two no longer add up to zero.
            If Not _netcd = value Then
                changed = True
            End If
            If changed Then
                _netcd = value
                PropertyHasChanged("netcd")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Filled by the query as DEBIT - CREDIT, always the negative of netcd. Example: debit 150.00,
    ''' credit 0 gives 150.00.
    ''' </summary>
    Private _netdc As Decimal
    <DataMember()> _
    Public Overridable Property netdc As Decimal
        Get
            Return _netdc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Example: with netdc loaded as 150.00, assigning 150 raises nothing. Assigning 0
            ' stores 0 and raises once, while netcd keeps -150.00.
            If Not _netdc = value Then
                changed = True
            End If
            If changed Then
                _netdc = value
                PropertyHasChanged("netdc")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Filled by the query as DEBIT - CREDIT - ALLOCATIONS. Example: debit 150.00, credit 0,
    ''' allocations 100.00 gives 50.00. A NULL allocation makes the whole result NULL, which loads
    ''' as 0.
    ''' </summary>
    Private _neta As Decimal
    <DataMember()> _
    Public Overridable Property neta As Decimal
        Get
            Return _neta
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Example of the query result: debit 0, credit 80.00 and allocations 0 give -80.00. A
            ' negative neta means credit plus allocations exceeded debit.
            If Not _neta = value Then
                changed = True
            End If
            If changed Then
                _neta = value
                PropertyHasChanged("neta")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The invoice_ fields come only from INV_INVOICE. On lines linked to a credit note, payment or
    ''' journal they stay Nothing.
    ''' </summary>
    Private _invoice_note As String
    <DataMember()> _
    Public Overridable Property invoice_note As String
        Get
            Return _invoice_note
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _invoice_note IsNot Nothing Then
                    changed = True
                End If
            Else
                ' Example: a line linked only to a payment loads invoice_note as Nothing. Setting
                ' text afterwards stores it with no link to any invoice.
                If Not value.Equals(_invoice_note) Then
                    changed = True
                End If
            End If
            If changed Then
                _invoice_note = value
                PropertyHasChanged("invoice_note")
            End If
        End Set
    End Property


    ''' <summary>
    ''' invoice_date and invoice_duedate come from the same invoice row, but this class never
    ''' compares them. Each is stored as given.
    ''' </summary>
    Private _invoice_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property invoice_date As Nullable(Of DateTime)
        Get
            Return _invoice_date
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _invoice_date IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_invoice_date) Then
                    changed = True
                End If
            End If
            If changed Then
                _invoice_date = value
                PropertyHasChanged("invoice_date")
            End If
        End Set
    End Property


    Private _invoice_duedate As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property invoice_duedate As Nullable(Of DateTime)
        Get
            Return _invoice_duedate
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _invoice_duedate IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_invoice_duedate) Then
                    changed = True
                End If
            End If
            If changed Then
                _invoice_duedate = value
                PropertyHasChanged("invoice_duedate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Taken from INV_INVOICE.CUSTOMER_NAME on the joined invoice row, not looked up by custno. It
    ''' is Nothing whenever no invoice matched the line's auditno.
    ''' </summary>
    Private _invoice_customername As String
    <DataMember()> _
    Public Overridable Property invoice_customername As String
        Get
            Return _invoice_customername
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _invoice_customername IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_invoice_customername) Then
                    changed = True
                End If
            End If
            If changed Then
                _invoice_customername = value
                PropertyHasChanged("invoice_customername")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Taken from the first linked document that has a currency: invoice, then credit note, then
    ''' payment, then journal.
    ''' </summary>
    Private _currencyno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property currencyno As Nullable(Of Integer)
        Get
            Return _currencyno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _currencyno IsNot Nothing Then
                    changed = True
                End If
            Else
                ' Example: a line matching no invoice or credit note but a payment in currency 3
                ' gets 3. A line matching none of the four documents gets Nothing.
                If Not value.Equals(_currencyno) Then
                    changed = True
                End If
            End If
            If changed Then
                ' Setting currencyno does not refresh iso_currency_code, the rate or currency_amt.
                ' Changing 3 to 5 leaves the code that was loaded for currency 3.
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Uses the same source order as currencyno. When no linked document has a rate, the query
    ''' returns NULL and this loads as 0.
    ''' </summary>
    Private _currency_exchangerate As Decimal
    <DataMember()> _
    Public Overridable Property currency_exchangerate As Decimal
        Get
            Return _currency_exchangerate
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Example: with rate 18.5 loaded, setting 18.50 raises nothing since the numbers are
            ' equal. Setting 19 stores it and reports the change, but currency_amt keeps the value
            ' computed with 18.5.
            If Not _currency_exchangerate = value Then
                changed = True
            End If
            If changed Then
                _currency_exchangerate = value
                PropertyHasChanged("currency_exchangerate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Filled by the query as round((DEBIT - CREDIT) / max(1, rate), 2). Example: debit 1000.00,
    ''' rate 18.5 gives 54.05. A rate of 0.8 is raised to 1, giving 1000.00.
    ''' </summary>
    Private _currency_amt As Decimal
    <DataMember()> _
    Public Overridable Property currency_amt As Decimal
        Get
            Return _currency_amt
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Example of the query result: debit 0, credit 500.00 and rate 20 give -25.00. Credits
            ' therefore come out negative in this amount, just as in netdc.
            If Not _currency_amt = value Then
                changed = True
            End If
            If changed Then
                _currency_amt = value
                PropertyHasChanged("currency_amt")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Joined on the same coalesced currency number as currencyno, so the code and the number
    ''' always refer to the same currency row.
    ''' </summary>
    Private _iso_currency_code As String
    ''' <summary>
    ''' Filled from C_CURRENCY through a left join. A currency number with no matching C_CURRENCY
    ''' row loads a number into currencyno but Nothing here.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property iso_currency_code As String
        Get
            Return _iso_currency_code
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _iso_currency_code IsNot Nothing Then
                    changed = True
                End If
            Else
                ' The code is stored exactly as returned from C_CURRENCY, with no trimming or
                ' change of case.
                If Not value.Equals(_iso_currency_code) Then
                    changed = True
                End If
            End If
            If changed Then
                _iso_currency_code = value
                PropertyHasChanged("iso_currency_code")
            End If
        End Set
    End Property


#End Region
    ''' <summary>
    ''' Lists each field name and its .NET type. The keys must match the property names and the keys
    ''' used by _ToDictionary and _FromDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 34 equals the number of fields. A new field needs an entry here and in the two
        ' dictionary methods.
        Dim l As New Dictionary(Of String, Type)(34)
        ' Integer and date columns are listed as Nullable(Of T), strings as String and amounts as
        ' plain Decimal. This is the same split the loaders use to decide between Nothing and 0
        ' for a NULL.
        l("dbdetailno") = GetType(Nullable(Of Integer))
        l("dbdate") = GetType(Nullable(Of DateTime))
        l("custno") = GetType(Nullable(Of Integer))
        l("auditno") = GetType(Nullable(Of Integer))
        l("docrefno") = GetType(Nullable(Of Integer))
        l("description") = GetType(String)
        l("reference") = GetType(String)
        l("module_") = GetType(String)
        ' The eight Decimal entries in this map are the fields that load a NULL as 0 rather than
        ' Nothing: debit, credit, allocations, the three nets, the rate and currency_amt.
        l("debit") = GetType(Decimal)
        l("credit") = GetType(Decimal)
        l("vatno") = GetType(Nullable(Of Integer))
        l("nota") = GetType(String)
        l("empno") = GetType(Nullable(Of Integer))
        l("clerkno") = GetType(Nullable(Of Integer))
        l("allocations") = GetType(Decimal)
        l("allocationnote") = GetType(String)
        l("allocated") = GetType(String)
        l("orderno") = GetType(String)
        l("bdreftype") = GetType(String)
        l("branchno") = GetType(Nullable(Of Integer))
        l("useredit") = GetType(Nullable(Of Integer))
        l("serverno") = GetType(Nullable(Of Integer))
        l("editdate") = GetType(Nullable(Of DateTime))
        ' The three net keys have no column in DBDETAIL and exist only as aliases in the query. A
        ' result set without those aliases leaves these fields untouched when it is read.
        l("netcd") = GetType(Decimal)
        l("netdc") = GetType(Decimal)
        l("neta") = GetType(Decimal)
        l("invoice_note") = GetType(String)
        l("invoice_date") = GetType(Nullable(Of DateTime))
        l("invoice_duedate") = GetType(Nullable(Of DateTime))
        l("invoice_customername") = GetType(String)
        l("currencyno") = GetType(Nullable(Of Integer))
        l("currency_exchangerate") = GetType(Decimal)
        l("currency_amt") = GetType(Decimal)
        l("iso_currency_code") = GetType(String)
        ' A new dictionary is built on every call, so callers may change the result without
        ' affecting later calls.
        Return l
    End Function
    ''' <summary>
    ''' Writes the private fields directly, so no PropertyHasChanged is raised while loading. Keys
    ''' missing from dict leave their fields as they were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' TryGetValue overwrites o on every call, so one variable can be reused without a value
        ' carrying over from the previous key.
        Dim o As Object = Nothing
        ' dict must not be Nothing; TryGetValue on it throws before any field is set.
        If dict.TryGetValue("dbdetailno", o) Then
            ' DBNull.Value becomes Nothing for nullable and string fields. Amount fields become 0
            ' a few lines below.
            If o Is DBNull.Value Then
                ' DBNull.Value is a single shared instance, so the Is test identifies it by
                ' reference.
                _dbdetailno = Nothing
            Else
                ' A plain Nothing stored under this key also reaches this branch. CType of Nothing
                ' to a Nullable gives an empty value, the same result as DBNull.
                _dbdetailno = CType(o, Nullable(Of Integer))
            End If
        End If
        ' Each block is independent, so their order has no effect. A failed cast throws after the
        ' earlier fields are already written, leaving the object partly loaded.
        If dict.TryGetValue("dbdate", o) Then
            If o Is DBNull.Value Then
                _dbdate = Nothing
            Else
                _dbdate = CType(o, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("custno", o) Then
            If o Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("auditno", o) Then
            If o Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("docrefno", o) Then
            If o Is DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", o) Then
            If o Is DBNull.Value Then
                _description = Nothing
            Else
                ' CType to String converts other values as well, so a boxed number such as 42
                ' becomes the text "42" rather than failing.
                _description = CType(o, String)
            End If
        End If
        If dict.TryGetValue("reference", o) Then
            If o Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CType(o, String)
            End If
        End If
        ' The key is the alias module_, not MODULE. A dictionary keyed by the raw column name
        ' leaves this field unchanged.
        If dict.TryGetValue("module_", o) Then
            If o Is DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = CType(o, String)
            End If
        End If
        ' Decimal fields cannot hold Nothing, so a DBNull amount is stored as 0.
        If dict.TryGetValue("debit", o) Then
            If o Is DBNull.Value Then
                _debit = 0.0
            Else
                ' CType also converts a boxed Integer or Double to Decimal, so a boxed 150 becomes
                ' 150. A plain Nothing under this key gives 0, like DBNull.
                _debit = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("credit", o) Then
            If o Is DBNull.Value Then
                _credit = 0.0
            Else
                _credit = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("vatno", o) Then
            If o Is DBNull.Value Then
                _vatno = Nothing
            Else
                _vatno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("nota", o) Then
            If o Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(o, String)
            End If
        End If
        If dict.TryGetValue("empno", o) Then
            If o Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("clerkno", o) Then
            If o Is DBNull.Value Then
                _clerkno = Nothing
            Else
                _clerkno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("allocations", o) Then
            If o Is DBNull.Value Then
                _allocations = 0.0
            Else
                _allocations = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("allocationnote", o) Then
            If o Is DBNull.Value Then
                _allocationnote = Nothing
            Else
                _allocationnote = CType(o, String)
            End If
        End If
        If dict.TryGetValue("allocated", o) Then
            If o Is DBNull.Value Then
                _allocated = Nothing
            Else
                _allocated = CType(o, String)
            End If
        End If
        If dict.TryGetValue("orderno", o) Then
            If o Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = CType(o, String)
            End If
        End If
        If dict.TryGetValue("bdreftype", o) Then
            If o Is DBNull.Value Then
                _bdreftype = Nothing
            Else
                _bdreftype = CType(o, String)
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("useredit", o) Then
            If o Is DBNull.Value Then
                _useredit = Nothing
            Else
                _useredit = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("serverno", o) Then
            If o Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("editdate", o) Then
            If o Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(o, Nullable(Of DateTime))
            End If
        End If
        ' The nets are taken as given, with no check against debit and credit. A dictionary
        ' holding debit 10 and netcd 99 loads both as they are.
        If dict.TryGetValue("netcd", o) Then
            If o Is DBNull.Value Then
                _netcd = 0.0
            Else
                _netcd = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("netdc", o) Then
            If o Is DBNull.Value Then
                _netdc = 0.0
            Else
                _netdc = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("neta", o) Then
            If o Is DBNull.Value Then
                _neta = 0.0
            Else
                _neta = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("invoice_note", o) Then
            If o Is DBNull.Value Then
                _invoice_note = Nothing
            Else
                _invoice_note = CType(o, String)
            End If
        End If
        If dict.TryGetValue("invoice_date", o) Then
            If o Is DBNull.Value Then
                _invoice_date = Nothing
            Else
                _invoice_date = CType(o, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("invoice_duedate", o) Then
            If o Is DBNull.Value Then
                _invoice_duedate = Nothing
            Else
                _invoice_duedate = CType(o, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("invoice_customername", o) Then
            If o Is DBNull.Value Then
                _invoice_customername = Nothing
            Else
                _invoice_customername = CType(o, String)
            End If
        End If
        If dict.TryGetValue("currencyno", o) Then
            If o Is DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("currency_exchangerate", o) Then
            If o Is DBNull.Value Then
                _currency_exchangerate = 0.0
            Else
                _currency_exchangerate = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("currency_amt", o) Then
            If o Is DBNull.Value Then
                _currency_amt = 0.0
            Else
                _currency_amt = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("iso_currency_code", o) Then
            If o Is DBNull.Value Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = CType(o, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every field into a new dictionary keyed by property name, so changes to the
    ''' dictionary do not affect this object.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Holds the same 34 keys as _Fields.
        Dim d As New Dictionary(Of String, Object)(34)
        ' An empty Nullable boxes to Nothing, not DBNull.Value, so readers of this dictionary see
        ' Nothing for missing values.
        d("dbdetailno") = _dbdetailno
        ' Every key is written even when its value is empty, so a reader can rely on all 34 keys
        ' being present.
        d("dbdate") = _dbdate
        d("custno") = _custno
        d("auditno") = _auditno
        d("docrefno") = _docrefno
        d("description") = _description
        d("reference") = _reference
        d("module_") = _module_
        d("debit") = _debit
        d("credit") = _credit
        d("vatno") = _vatno
        d("nota") = _nota
        d("empno") = _empno
        d("clerkno") = _clerkno
        d("allocations") = _allocations
        d("allocationnote") = _allocationnote
        d("allocated") = _allocated
        d("orderno") = _orderno
        d("bdreftype") = _bdreftype
        d("branchno") = _branchno
        d("useredit") = _useredit
        d("serverno") = _serverno
        d("editdate") = _editdate
        d("netcd") = _netcd
        d("netdc") = _netdc
        d("neta") = _neta
        d("invoice_note") = _invoice_note
        d("invoice_date") = _invoice_date
        d("invoice_duedate") = _invoice_duedate
        d("invoice_customername") = _invoice_customername
        d("currencyno") = _currencyno
        d("currency_exchangerate") = _currency_exchangerate
        d("currency_amt") = _currency_amt
        d("iso_currency_code") = _iso_currency_code
        ' Passing this dictionary back to _FromDictionary restores every field. Each key is
        ' present and no value is DBNull, so each block takes its CType branch.
        Return d
    End Function
    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader. Only columns found in colidx are read;
    ''' the rest keep their current values. As in _FromDictionary, the fields are set directly and
    ''' no change events are raised.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' i is reused for every column. TryGetValue replaces it on each call, so a column missing
        ' from colidx never reads the previous column's ordinal.
        Dim i As Integer = 0
        ' IsDBNull is checked first because the typed getters cannot return NULL.
        If colidx.TryGetValue("dbdetailno", i) Then
            If reader.IsDBNull(i) Then
                _dbdetailno = Nothing
            Else
                ' GetInt32 reads the column as a 32-bit integer. A column of another type will
                ' fail here rather than be converted.
                _dbdetailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("dbdate", i) Then
            If reader.IsDBNull(i) Then
                _dbdate = Nothing
            Else
                ' GetDateTime returns the value as the provider supplies it, and no time zone or
                ' Kind change is applied after reading.
                _dbdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("auditno", i) Then
            If reader.IsDBNull(i) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docrefno", i) Then
            If reader.IsDBNull(i) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                ' GetString returns the text with no trimming, so any trailing spaces the provider
                ' returns are kept and then count in the setters' exact comparisons.
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("reference", i) Then
            If reader.IsDBNull(i) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(i)
            End If
        End If
        ' The map is looked up by the alias module_, so a result set that names the column MODULE
        ' without the alias leaves this field as it was.
        If colidx.TryGetValue("module_", i) Then
            If reader.IsDBNull(i) Then
                _module_ = Nothing
            Else
                _module_ = reader.GetString(i)
            End If
        End If
        ' A NULL amount, including a NULL from one of the computed nets, is stored as 0.
        If colidx.TryGetValue("debit", i) Then
            If reader.IsDBNull(i) Then
                _debit = 0.0
            Else
                _debit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("credit", i) Then
            If reader.IsDBNull(i) Then
                _credit = 0.0
            Else
                _credit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("vatno", i) Then
            If reader.IsDBNull(i) Then
                _vatno = Nothing
            Else
                _vatno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("empno", i) Then
            If reader.IsDBNull(i) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("clerkno", i) Then
            If reader.IsDBNull(i) Then
                _clerkno = Nothing
            Else
                _clerkno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("allocations", i) Then
            If reader.IsDBNull(i) Then
                _allocations = 0.0
            Else
                _allocations = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("allocationnote", i) Then
            If reader.IsDBNull(i) Then
                _allocationnote = Nothing
            Else
                _allocationnote = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("allocated", i) Then
            If reader.IsDBNull(i) Then
                _allocated = Nothing
            Else
                _allocated = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("orderno", i) Then
            If reader.IsDBNull(i) Then
                _orderno = Nothing
            Else
                _orderno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("bdreftype", i) Then
            If reader.IsDBNull(i) Then
                _bdreftype = Nothing
            Else
                _bdreftype = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                _useredit = Nothing
            Else
                _useredit = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("netcd", i) Then
            If reader.IsDBNull(i) Then
                _netcd = 0.0
            Else
                ' Computed columns such as netcd go through the same GetDecimal path as the stored
                ' amounts, so the database must return them in a form the provider can read as
                ' decimal.
                _netcd = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("netdc", i) Then
            If reader.IsDBNull(i) Then
                _netdc = 0.0
            Else
                _netdc = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("neta", i) Then
            If reader.IsDBNull(i) Then
                _neta = 0.0
            Else
                _neta = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("invoice_note", i) Then
            If reader.IsDBNull(i) Then
                _invoice_note = Nothing
            Else
                _invoice_note = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("invoice_date", i) Then
            If reader.IsDBNull(i) Then
                _invoice_date = Nothing
            Else
                _invoice_date = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("invoice_duedate", i) Then
            If reader.IsDBNull(i) Then
                _invoice_duedate = Nothing
            Else
                _invoice_duedate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("invoice_customername", i) Then
            If reader.IsDBNull(i) Then
                _invoice_customername = Nothing
            Else
                _invoice_customername = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("currencyno", i) Then
            If reader.IsDBNull(i) Then
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("currency_exchangerate", i) Then
            If reader.IsDBNull(i) Then
                _currency_exchangerate = 0.0
            Else
                _currency_exchangerate = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("currency_amt", i) Then
            If reader.IsDBNull(i) Then
                _currency_amt = 0.0
            Else
                ' The query has already rounded this to two places, so 54.054 arrives as 54.05. No
                ' further rounding happens here.
                _currency_amt = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("iso_currency_code", i) Then
            If reader.IsDBNull(i) Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = reader.GetString(i)
            End If
        End If
    End Sub
    ''' <summary>
    ''' There is no WHERE clause, so every customer's lines are returned, ordered by date, then
    ''' audit number, then line number.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Example of the coalesced columns: a line whose auditno matches only a payment with
            ' currency 3 and rate 18.5 gets currencyno 3, currency_exchangerate 18.5 and the ISO
            ' code of C_CURRENCY row 3.
            Dim ns As XNamespace = ""
            ' The XML literal with CDATA lets the SQL span many lines and contain characters such
            ' as < or & without escaping. The aliases (module_, netcd, invoice_note and so on)
            ' must match the field keys used by the loaders.
            Dim nn As XElement = <sql><![CDATA[SELECT
  DBDETAIL.DBDETAILNO,
  DBDETAIL.DBDATE,
  DBDETAIL.CUSTNO,
  DBDETAIL.AUDITNO,
  DBDETAIL.DOCREFNO,
  DBDETAIL.DESCRIPTION,
  DBDETAIL.REFERENCE,
  DBDETAIL.MODULE as module_,
  DBDETAIL.DEBIT,
  DBDETAIL.CREDIT,
  DBDETAIL.VATNO,
  DBDETAIL.NOTA,
  DBDETAIL.EMPNO,
  DBDETAIL.CLERKNO,
  DBDETAIL.ALLOCATIONS,
  DBDETAIL.ALLOCATIONNOTE,
  DBDETAIL.ALLOCATED,
  DBDETAIL.ORDERNO,
  DBDETAIL.BDREFTYPE,
  DBDETAIL.BRANCHNO,
  DBDETAIL.USEREDIT,
  DBDETAIL.SERVERNO,
  DBDETAIL.EDITDATE,
  DBDETAIL.CREDIT - DBDETAIL.DEBIT AS netcd,
  DBDETAIL.DEBIT - DBDETAIL.CREDIT AS netdc,
  DBDETAIL.DEBIT - DBDETAIL.CREDIT - DBDETAIL.ALLOCATIONS AS neta,
  INV_INVOICE.NOTE as invoice_note,
  INV_INVOICE.INVOICEDATE as invoice_date,
  INV_INVOICE.DUE_DATE as invoice_duedate,
  INV_INVOICE.CUSTOMER_NAME as invoice_customername,
  coalesce(INV_INVOICE.CURRENCYNO,INV_CREDITNOTE.CURRENCYNO,DBPAYMENT.CURRENCYNO,DB_JOURNAL.CURRENCYNO) as currencyno,
  coalesce(INV_INVOICE.CURRENCY_ROE_DEFAULT,INV_CREDITNOTE.CURRENCY_ROE_DEFAULT,DBPAYMENT.CURRENCY_ROE_DEFAULT,DB_JOURNAL.CURRENCY_ROE_DEFAULT) as currency_exchangerate,
  round( (DBDETAIL.DEBIT - DBDETAIL.CREDIT) / maxvalue(1,coalesce(INV_INVOICE.CURRENCY_ROE_DEFAULT,INV_CREDITNOTE.CURRENCY_ROE_DEFAULT,DBPAYMENT.CURRENCY_ROE_DEFAULT,DB_JOURNAL.CURRENCY_ROE_DEFAULT)) ,2) as currency_amt,
  C_CURRENCY.ISO_CURRENCY_CODE
    
FROM
  DBDETAIL     
  left join INV_INVOICE on dbdetail.auditno=inv_invoice.auditno
  left join INV_CREDITNOTE on dbdetail.auditno=inv_creditnote.auditno
  left join DBPAYMENT on dbdetail.auditno=DBPAYMENT.AUDITNO
  left join DB_JOURNAL on dbdetail.auditno=DB_JOURNAL.AUDITNO
  left join C_CURRENCY on C_CURRENCY.CURRENCYNO=coalesce(INV_INVOICE.CURRENCYNO,INV_CREDITNOTE.CURRENCYNO,DBPAYMENT.CURRENCYNO,DB_JOURNAL.CURRENCYNO)   
ORDER BY
DBDATE,auditno,DBDETAILNO ]]></sql>
            ' Value returns the text inside the CDATA section without the sql tags.
            Return nn.Value
        End Get
    End Property
    ''' <summary>
    ''' Counts the rows of the select query by wrapping it as a subquery. The inner SQL must stay
    ''' identical to __SQL_Select_All so the count matches the rows returned.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Both queries use left joins on the same five tables. A detail line with no matching
            ' document still appears once, with its invoice and currency columns NULL, and the
            ' count includes it.
            Dim ns As XNamespace = ""
            ' The detail line is joined to four document tables by auditno. If any of them holds
            ' more than one row for the same auditno, the line appears more than once and is
            ' counted more than once.
            Dim nn As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBDETAIL.DBDETAILNO,
  DBDETAIL.DBDATE,
  DBDETAIL.CUSTNO,
  DBDETAIL.AUDITNO,
  DBDETAIL.DOCREFNO,
  DBDETAIL.DESCRIPTION,
  DBDETAIL.REFERENCE,
  DBDETAIL.MODULE as module_,
  DBDETAIL.DEBIT,
  DBDETAIL.CREDIT,
  DBDETAIL.VATNO,
  DBDETAIL.NOTA,
  DBDETAIL.EMPNO,
  DBDETAIL.CLERKNO,
  DBDETAIL.ALLOCATIONS,
  DBDETAIL.ALLOCATIONNOTE,
  DBDETAIL.ALLOCATED,
  DBDETAIL.ORDERNO,
  DBDETAIL.BDREFTYPE,
  DBDETAIL.BRANCHNO,
  DBDETAIL.USEREDIT,
  DBDETAIL.SERVERNO,
  DBDETAIL.EDITDATE,
  DBDETAIL.CREDIT - DBDETAIL.DEBIT AS netcd,
  DBDETAIL.DEBIT - DBDETAIL.CREDIT AS netdc,
  DBDETAIL.DEBIT - DBDETAIL.CREDIT - DBDETAIL.ALLOCATIONS AS neta,
  INV_INVOICE.NOTE as invoice_note,
  INV_INVOICE.INVOICEDATE as invoice_date,
  INV_INVOICE.DUE_DATE as invoice_duedate,
  INV_INVOICE.CUSTOMER_NAME as invoice_customername,
  coalesce(INV_INVOICE.CURRENCYNO,INV_CREDITNOTE.CURRENCYNO,DBPAYMENT.CURRENCYNO,DB_JOURNAL.CURRENCYNO) as currencyno,
  coalesce(INV_INVOICE.CURRENCY_ROE_DEFAULT,INV_CREDITNOTE.CURRENCY_ROE_DEFAULT,DBPAYMENT.CURRENCY_ROE_DEFAULT,DB_JOURNAL.CURRENCY_ROE_DEFAULT) as currency_exchangerate,
  round( (DBDETAIL.DEBIT - DBDETAIL.CREDIT) / maxvalue(1,coalesce(INV_INVOICE.CURRENCY_ROE_DEFAULT,INV_CREDITNOTE.CURRENCY_ROE_DEFAULT,DBPAYMENT.CURRENCY_ROE_DEFAULT,DB_JOURNAL.CURRENCY_ROE_DEFAULT)) ,2) as currency_amt,
  C_CURRENCY.ISO_CURRENCY_CODE
    
FROM
  DBDETAIL     
  left join INV_INVOICE on dbdetail.auditno=inv_invoice.auditno
  left join INV_CREDITNOTE on dbdetail.auditno=inv_creditnote.auditno
  left join DBPAYMENT on dbdetail.auditno=DBPAYMENT.AUDITNO
  left join DB_JOURNAL on dbdetail.auditno=DB_JOURNAL.AUDITNO
  left join C_CURRENCY on C_CURRENCY.CURRENCYNO=coalesce(INV_INVOICE.CURRENCYNO,INV_CREDITNOTE.CURRENCYNO,DBPAYMENT.CURRENCYNO,DB_JOURNAL.CURRENCYNO)   
ORDER BY
DBDATE,auditno,DBDETAILNO )]]></sql>
            ' Returns the wrapped count query as plain SQL text.
            Return nn.Value
        End Get
    End Property

#End Region
End Class
End Namespace
