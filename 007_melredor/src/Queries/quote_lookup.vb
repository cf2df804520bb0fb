' Holds one row of the quote search list and fills it from a Firebird select that LEFT JOINs each
' quote to its customer, staff, status, type, request method, lead data, one customer address,
' branch and project. A row is loaded either by _FromSQLReader, from an open data reader plus a
' map of column names to ordinals, or by _FromDictionary. Both write the backing fields directly,
' and _ToDictionary turns those same fields back into a dictionary under the same keys. The public
' setters write a field only when the value really differs, and only then call PropertyHasChanged
' with the property's name. Profit, Markup, Margin and WonAmtExcl are recomputed on every read
' from total_exc, costprice_ext and is_won and are never stored. The field list, _Fields, the two
' dictionary methods, the reader method and the column aliases in both SQL strings name the same
' 47 values, so they have to be changed together.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' A result row for the quote search list, filled from __SQL_Select_All. It names no table and no
''' primary key. It adds Profit, Markup, Margin and WonAmtExcl, which are computed from the loaded
''' totals.
''' </summary>
Public Class quote_lookup
    Inherits DDBaseGeneric(Of quote_lookup)

    ''' <summary>
    ''' Backing fields for the 47 row values. The setters, both loaders and _ToDictionary read and
    ''' write these directly, and each string key elsewhere in the class is the field name without
    ''' its leading underscore. The loaders bypass the setters, so after a load no change notice has
    ''' been sent for any value.
    ''' </summary>
    Private _selected As Boolean
    ''' <summary>
    ''' Integer? fields keep "no value" apart from 0. The loaders set them to Nothing for a NULL
    ''' column or a DBNull entry, so a quote with no invoice number reads as empty rather than as
    ''' invoice 0.
    ''' </summary>
    Private _quoteno As Integer?
    Private _invoiceno As Integer?
    Private _jobno As Integer?
    Private _contact As String
    ''' <summary>
    ''' The three Date? fields and editdate stay empty when the database column is NULL. Their
    ''' setters compare with Nullable Equals, which for DateTime looks at ticks only, so two values
    ''' with the same ticks but a different Kind count as equal.
    ''' </summary>
    Private _datequote As Date?
    Private _datefollowup As Date?
    Private _datecompleted As Date?
    ''' <summary>
    ''' Plain Boolean, so a NULL COMPLETED column and a stored false both end up as False, and the
    ''' two cannot be told apart after loading.
    ''' </summary>
    Private _completed As Boolean
    Private _editdate As Date?
    Private _name As String
    ''' <summary>
    ''' Filled from DBMASTER.CUSTNO in the select, not QUOTE.CUSTNO, so it is empty whenever the
    ''' customer join finds no row, even if the quote itself carries a customer number.
    ''' </summary>
    Private _custno As Integer?
    Private _quote_empcode As String
    Private _is_won As Boolean
    ''' <summary>
    ''' Comes from coalesce(DBMASTER.DBCODE, 'Cash'), so it reads 'Cash' in two cases: when no
    ''' customer row matched, and when the customer row exists but its DBCODE is NULL.
    ''' </summary>
    Private _dbcode As String 'code
    Private _orderno As String
    Private _qtype As String 'description
    Private _qstatus As String 'description
    Private _edituser As Integer?
    Private _edit_empcode As String
    ''' <summary>
    ''' No computed property reads this total. Profit, Markup, Margin and WonAmtExcl use only
    ''' _total_exc and _costprice_ext.
    ''' </summary>
    Private _total_inc As Decimal
    ''' <summary>
    ''' Decimal and not nullable, so a NULL TOTAL_EXC loads as 0, and WonAmtExcl and Profit then
    ''' count it as zero.
    ''' </summary>
    Private _total_exc As Decimal
    Private _is_template As Boolean
    Private _nota As String
    Private _custom_str_1 As String
    Private _custom_str_2 As String
    Private _requestdescription As String
    Private _statusno As Integer?
    Private _typeno As Integer?
    Private _howrequested As Integer?
    Private _leadrating As String
    Private _leadsource As String
    Private _customer_rep_empcode As String
    ''' <summary>
    ''' Taken straight from QUOTE.EMPLOYEENO, so it can hold a number even when quote_empcode is
    ''' empty because no EMPLOYEES row matched that number.
    ''' </summary>
    Private _qempno As Integer?
    ''' <summary>
    ''' Taken from the joined emp_rep row rather than from DBMASTER.REP_EMPNO, so it is empty when
    ''' the customer has no rep, when the rep number matches no employee, or when the quote has no
    ''' customer row at all.
    ''' </summary>
    Private _custrepno As Integer?
    Private _is_proforma As Boolean
    Private _addresstypeno As Integer?
    ''' <summary>
    ''' The name is spelled adresstype in the field, the property, every dictionary key, the reader
    ''' lookup and the SQL alias. Changing the spelling in only one of these places silently stops
    ''' the value from loading.
    ''' </summary>
    Private _adresstype As String
    Private _town As String
    Private _suburb As String
    Private _province As String
    Private _countryname As String
    ''' <summary>
    ''' Sum of cost times quantity over the quote's detail lines. It is 0 both for a quote whose
    ''' lines cost nothing and for a quote with no lines, and the loaders make no distinction
    ''' between the two.
    ''' </summary>
    Private _costprice_ext As Decimal
    Private _nota2 As String
    Private _branchno As Integer?
    Private _branch_name As String
    Private _project_name As String


    ''' <summary>
    ''' Profit is total_exc less costprice_ext and goes negative when the cost is higher. For
    ''' example, a total of 80 and a cost of 100 give -20.
    ''' </summary>
    Public ReadOnly Property Profit As Decimal
        Get
            ' Reads costprice_ext and total_exc through their Overridable properties, not the
            ' fields, so a subclass that overrides either property changes Profit too.
            Dim cost = Me.costprice_ext
            Return Me.total_exc - cost
        End Get
    End Property

    ''' <summary>
    ''' Markup is recomputed on every read. A loss gives a negative markup: total_exc 80 and cost
    ''' 100 give a profit of -20, then -20 / 100 * 100 = -20 before SmartRound is applied.
    ''' </summary>
    Public ReadOnly Property Markup As Decimal
        Get
            Dim cost = Me.costprice_ext
            ' The profit is computed before the cost check but is used only on the division path
            ' below.
            Dim profitAmt = Me.total_exc - cost
            ' This zero check has to come before the division, because dividing a Decimal by zero
            ' throws. A quote with no cost reports a markup of 100 whatever its total is, a total
            ' of 0 included.
            If cost = 0 Then Return 100
            ' Markup is profit as a percentage of cost. For example, total_exc 150 and cost 100
            ' give a profit of 50 and a markup of 50. The result goes through SmartRound with 2.
            Return AppCore.Utils.SmartRound((profitAmt / cost) * 100, 2)
        End Get
    End Property

    ''' <summary>
    ''' Each read of Margin runs the Markup getter again, including its division and rounding, so
    ''' looping over Margin and Markup for a large list repeats that work twice per row.
    ''' </summary>
    Public ReadOnly Property Margin As Decimal
        Get
            ' Built on Markup after its rounding and its cost-zero rule, so a quote with no cost
            ' gets whatever margin a markup of 100 converts to.
            Return Utils.MarkupToMargin(Me.Markup)
        End Get
    End Property

    ''' <summary>
    ''' A quote that is not won counts as 0, so summing this over a list gives the total_exc of won
    ''' quotes only.
    ''' </summary>
    Public ReadOnly Property WonAmtExcl As Decimal
        Get
            ' Uses the excluding-VAT total, never total_inc. For example, quotes of 100 (won), 50
            ' (lost) and 30 (won) sum to 130.
            If Me.is_won Then Return Me.total_exc
            Return 0
        End Get
    End Property

#Region " Supporting Vars/Methods "

    ''' <summary>
    ''' Returns the same literal on every call and nothing in this class changes it.
    ''' IgnoreDataMember keeps it, and the other members marked the same way, out of data-contract
    ''' serialization, so only the DataMember properties travel with the row.
    ''' </summary>
    <IgnoreDataMember()> Public ReadOnly Property __qhash As String
        Get
            Return "014dec9c5425e884e03b7e1d1ed1ea608c668097"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing because this row type reads from a multi-table select and has no single
    ''' table behind it.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter discards the value, so assigning a key has
    ''' no effect.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing, unlike __table. A caller that tests only for
    ''' Nothing will therefore see a value here.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

#End Region

#Region " Properties "
    ''' <summary>
    ''' Like every setter below, this stores the value and raises PropertyHasChanged only when the
    ''' value differs, so assigning the current value raises nothing.
    ''' </summary>
    <DataMember> Public Overridable Property selected() As Boolean
        Get
            ' The select supplies this column as a constant, so a freshly loaded row starts with
            ' selected at False until something sets it.
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            ' The comparison and the write are kept apart so that the field is written, and the
            ' notice sent, only inside the changed branch. The same pattern repeats in every
            ' setter below.
            Dim changed As Boolean = False
            If _selected <> value Then
                changed = True
            End If

            If changed Then
                _selected = value
                ' The field is assigned before PropertyHasChanged is called, so any handler that
                ' reads selected during the notice already sees the new value.
                PropertyHasChanged("selected")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable setters treat Nothing to Nothing as no change. Otherwise Equals compares the held
    ''' values, so setting 5 over 5 raises nothing.
    ''' </summary>
    <DataMember> Public Overridable Property quoteno() As Integer?
        Get
            Return _quoteno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            ' Worked cases: old 5 and new Nothing go through this branch and count as a change.
            ' Old Nothing and new Nothing do not. Old Nothing and new 5 fall to Equals below,
            ' which compares 5 with an empty boxed value and gets False, so that counts as a
            ' change.
            If Not value.HasValue Then
                If _quoteno.HasValue Then changed = True
            ElseIf Not value.Equals(_quoteno) Then
                changed = True
            End If
            If changed Then
                _quoteno = value
                ' The string passed must match the property name exactly, because listeners look
                ' up the changed member by that name.
                PropertyHasChanged("quoteno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _invoiceno.HasValue Then changed = True
            ElseIf Not value.Equals(_invoiceno) Then
                changed = True
            End If
            If changed Then
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property jobno() As Integer?
        Get
            Return _jobno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _jobno.HasValue Then changed = True
            ElseIf Not value.Equals(_jobno) Then
                changed = True
            End If
            If changed Then
                _jobno = value
                PropertyHasChanged("jobno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' String setters compare with String.Equals, which is ordinal and case-sensitive, so "abc" to
    ''' "ABC" counts as a change. Nothing to Nothing does not.
    ''' </summary>
    <DataMember> Public Overridable Property contact() As String
        Get
            Return _contact
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _contact IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_contact) Then
                changed = True
            End If
            If changed Then
                _contact = value
                PropertyHasChanged("contact")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property datequote() As Date?
        Get
            Return _datequote
        End Get
        Set(ByVal value As Date?)
            ' For example, setting 2020-01-01 00:00 Utc over a stored 2020-01-01 00:00 Local
            ' compares equal on ticks and raises nothing, and the stored value keeps its old Kind.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datequote.HasValue Then changed = True
            ElseIf Not value.Equals(_datequote) Then
                changed = True
            End If
            If changed Then
                _datequote = value
                PropertyHasChanged("datequote")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property datefollowup() As Date?
        Get
            Return _datefollowup
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datefollowup.HasValue Then changed = True
            ElseIf Not value.Equals(_datefollowup) Then
                changed = True
            End If
            If changed Then
                _datefollowup = value
                PropertyHasChanged("datefollowup")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property datecompleted() As Date?
        Get
            Return _datecompleted
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datecompleted.HasValue Then changed = True
            ElseIf Not value.Equals(_datecompleted) Then
                changed = True
            End If
            If changed Then
                _datecompleted = value
                PropertyHasChanged("datecompleted")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property completed() As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _completed <> value Then
                changed = True
            End If

            If changed Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from QUOTE.EDITDATE. Edits made through this class do not update it, because no
    ''' setter here touches another field.
    ''' </summary>
    <DataMember> Public Overridable Property editdate() As Date?
        Get
            Return _editdate
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _editdate.HasValue Then changed = True
            ElseIf Not value.Equals(_editdate) Then
                changed = True
            End If
            If changed Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from DBMASTER.NAME, so it is empty when the quote has no matching customer, while
    ''' dbcode for the same row reads 'Cash'.
    ''' </summary>
    <DataMember> Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_name) Then
                changed = True
            End If
            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigning this setter only changes the stored number; name, dbcode and the address values
    ''' stay as they were loaded.
    ''' </summary>
    <DataMember> Public Overridable Property custno() As Integer?
        Get
            Return _custno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _custno.HasValue Then changed = True
            ElseIf Not value.Equals(_custno) Then
                changed = True
            End If
            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property quote_empcode() As String
        Get
            Return _quote_empcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _quote_empcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_quote_empcode) Then
                changed = True
            End If
            If changed Then
                _quote_empcode = value
                PropertyHasChanged("quote_empcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only "is_won" is raised here, although WonAmtExcl depends on it.
    ''' </summary>
    <DataMember> Public Overridable Property is_won() As Boolean
        Get
            Return _is_won
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_won <> value Then
                changed = True
            End If

            If changed Then
                _is_won = value
                PropertyHasChanged("is_won")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A NULL DBCODE never reaches this property from the select-all query because of the coalesce,
    ''' but a dictionary load can still set it to Nothing.
    ''' </summary>
    <DataMember> Public Overridable Property dbcode() As String
        Get
            Return _dbcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _dbcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_dbcode) Then
                changed = True
            End If
            If changed Then
                _dbcode = value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property orderno() As String
        Get
            Return _orderno
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _orderno IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_orderno) Then
                changed = True
            End If
            If changed Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the type description text. The matching number is kept separately in typeno, and
    ''' setting one does not update the other.
    ''' </summary>
    <DataMember> Public Overridable Property qtype() As String
        Get
            Return _qtype
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _qtype IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_qtype) Then
                changed = True
            End If
            If changed Then
                _qtype = value
                PropertyHasChanged("qtype")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The status description text, joined on QUOTE.STATUSNO. statusno keeps the number even when
    ''' no QUOTESTATUS row matched and this text is empty.
    ''' </summary>
    <DataMember> Public Overridable Property qstatus() As String
        Get
            Return _qstatus
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _qstatus IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_qstatus) Then
                changed = True
            End If
            If changed Then
                _qstatus = value
                PropertyHasChanged("qstatus")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The number comes straight from QUOTE.EDITUSER, while edit_empcode comes from the emp_edit
    ''' join and can be empty for a number that matches no employee.
    ''' </summary>
    <DataMember> Public Overridable Property edituser() As Integer?
        Get
            Return _edituser
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _edituser.HasValue Then changed = True
            ElseIf Not value.Equals(_edituser) Then
                changed = True
            End If
            If changed Then
                _edituser = value
                PropertyHasChanged("edituser")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property edit_empcode() As String
        Get
            Return _edit_empcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _edit_empcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_edit_empcode) Then
                changed = True
            End If
            If changed Then
                _edit_empcode = value
                PropertyHasChanged("edit_empcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal &lt;&gt; compares numeric value and ignores scale, so setting 1.00 over a stored 1.0
    ''' counts as no change and the stored value keeps its old scale.
    ''' </summary>
    <DataMember> Public Overridable Property total_inc() As Decimal
        Get
            Return _total_inc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _total_inc <> value Then
                changed = True
            End If

            If changed Then
                _total_inc = value
                PropertyHasChanged("total_inc")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only "total_exc" is raised here, although Profit, Markup, Margin and WonAmtExcl read this
    ''' value, so listeners on those names get no notice.
    ''' </summary>
    <DataMember> Public Overridable Property total_exc() As Decimal
        Get
            Return _total_exc
        End Get
        Set(ByVal value As Decimal)
            ' The test is exact Decimal equality, so a change as small as 0.01 stores the value
            ' and sends the notice.
            Dim changed As Boolean = False
            If _total_exc <> value Then
                changed = True
            End If

            If changed Then
                _total_exc = value
                PropertyHasChanged("total_exc")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as QUOTE.IS_TEMPLATE holds it. The select-all query does not filter on it, so
    ''' template quotes appear in the list alongside ordinary ones.
    ''' </summary>
    <DataMember> Public Overridable Property is_template() As Boolean
        Get
            Return _is_template
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_template <> value Then
                changed = True
            End If

            If changed Then
                _is_template = value
                PropertyHasChanged("is_template")
            End If
        End Set
    End Property
    ''' <summary>
    ''' nota and nota2 are loaded from two separate QUOTE columns and are compared and stored
    ''' independently.
    ''' </summary>
    <DataMember> Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _nota IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_nota) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property custom_str_1() As String
        Get
            Return _custom_str_1
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custom_str_1 IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_custom_str_1) Then
                changed = True
            End If
            If changed Then
                _custom_str_1 = value
                PropertyHasChanged("custom_str_1")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property custom_str_2() As String
        Get
            Return _custom_str_2
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _custom_str_2 IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_custom_str_2) Then
                changed = True
            End If
            If changed Then
                _custom_str_2 = value
                PropertyHasChanged("custom_str_2")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Description text from the QUOTEREQUESTED join on QUOTE.HOWREQUESTED. The number itself stays
    ''' in howrequested.
    ''' </summary>
    <DataMember> Public Overridable Property requestdescription() As String
        Get
            Return _requestdescription
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _requestdescription IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_requestdescription) Then
                changed = True
            End If
            If changed Then
                _requestdescription = value
                PropertyHasChanged("requestdescription")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from QUOTE.STATUSNO, the same column the qstatus join uses, so the two agree right
    ''' after a load until one of them is set on its own.
    ''' </summary>
    <DataMember> Public Overridable Property statusno() As Integer?
        Get
            Return _statusno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _statusno.HasValue Then changed = True
            ElseIf Not value.Equals(_statusno) Then
                changed = True
            End If
            If changed Then
                _statusno = value
                PropertyHasChanged("statusno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property typeno() As Integer?
        Get
            Return _typeno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _typeno.HasValue Then changed = True
            ElseIf Not value.Equals(_typeno) Then
                changed = True
            End If
            If changed Then
                _typeno = value
                PropertyHasChanged("typeno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property howrequested() As Integer?
        Get
            Return _howrequested
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _howrequested.HasValue Then changed = True
            ElseIf Not value.Equals(_howrequested) Then
                changed = True
            End If
            If changed Then
                _howrequested = value
                PropertyHasChanged("howrequested")
            End If
        End Set
    End Property
    ''' <summary>
    ''' leadrating and leadsource are reached through DBMASTER, so both are empty when the quote has
    ''' no customer row, even though the quote itself loaded.
    ''' </summary>
    <DataMember> Public Overridable Property leadrating() As String
        Get
            Return _leadrating
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _leadrating IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_leadrating) Then
                changed = True
            End If
            If changed Then
                _leadrating = value
                PropertyHasChanged("leadrating")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property leadsource() As String
        Get
            Return _leadsource
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _leadsource IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_leadsource) Then
                changed = True
            End If
            If changed Then
                _leadsource = value
                PropertyHasChanged("leadsource")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The employee code of the customer's rep, taken from emp_rep. It sits beside custrepno from
    ''' the same joined row, so the two are filled or empty together after a load.
    ''' </summary>
    <DataMember> Public Overridable Property customer_rep_empcode() As String
        Get
            Return _customer_rep_empcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _customer_rep_empcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_customer_rep_empcode) Then
                changed = True
            End If
            If changed Then
                _customer_rep_empcode = value
                PropertyHasChanged("customer_rep_empcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The quote's own employee number. quote_empcode is the code looked up for this same number.
    ''' </summary>
    <DataMember> Public Overridable Property qempno() As Integer?
        Get
            Return _qempno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _qempno.HasValue Then changed = True
            ElseIf Not value.Equals(_qempno) Then
                changed = True
            End If
            If changed Then
                _qempno = value
                PropertyHasChanged("qempno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property custrepno() As Integer?
        Get
            Return _custrepno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _custrepno.HasValue Then changed = True
            ElseIf Not value.Equals(_custrepno) Then
                changed = True
            End If
            If changed Then
                _custrepno = value
                PropertyHasChanged("custrepno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored as QUOTE.IS_PROFORMA holds it, and nothing in the computed totals looks at it.
    ''' </summary>
    <DataMember> Public Overridable Property is_proforma() As Boolean
        Get
            Return _is_proforma
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If _is_proforma <> value Then
                changed = True
            End If

            If changed Then
                _is_proforma = value
                PropertyHasChanged("is_proforma")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The address type of the one DBMASTERADDRESS row picked by the select's subquery, which
    ''' filters to types 1 and 4. It is empty when the customer has no such address.
    ''' </summary>
    <DataMember> Public Overridable Property addresstypeno() As Integer?
        Get
            Return _addresstypeno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _addresstypeno.HasValue Then changed = True
            ElseIf Not value.Equals(_addresstypeno) Then
                changed = True
            End If
            If changed Then
                _addresstypeno = value
                PropertyHasChanged("addresstypeno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Description joined on the chosen address's ADDRESSTYPENO, so it is empty whenever
    ''' addresstypeno is empty.
    ''' </summary>
    <DataMember> Public Overridable Property adresstype() As String
        Get
            Return _adresstype
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _adresstype IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_adresstype) Then
                changed = True
            End If
            If changed Then
                _adresstype = value
                PropertyHasChanged("adresstype")
            End If
        End Set
    End Property
    ''' <summary>
    ''' town, suburb, province and countryname each come from their own lookup join on the chosen
    ''' address. Any one of them can be empty while the others are filled.
    ''' </summary>
    <DataMember> Public Overridable Property town() As String
        Get
            Return _town
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _town IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_town) Then
                changed = True
            End If
            If changed Then
                _town = value
                PropertyHasChanged("town")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property suburb() As String
        Get
            Return _suburb
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _suburb IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_suburb) Then
                changed = True
            End If
            If changed Then
                _suburb = value
                PropertyHasChanged("suburb")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property province() As String
        Get
            Return _province
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _province IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_province) Then
                changed = True
            End If
            If changed Then
                _province = value
                PropertyHasChanged("province")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property countryname() As String
        Get
            Return _countryname
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _countryname IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_countryname) Then
                changed = True
            End If
            If changed Then
                _countryname = value
                PropertyHasChanged("countryname")
            End If
        End Set
    End Property
    ''' <summary>
    ''' As with total_exc, Profit, Markup and Margin depend on this value, but only "costprice_ext"
    ''' is raised.
    ''' </summary>
    <DataMember> Public Overridable Property costprice_ext() As Decimal
        Get
            Return _costprice_ext
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _costprice_ext <> value Then
                changed = True
            End If

            If changed Then
                _costprice_ext = value
                PropertyHasChanged("costprice_ext")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property nota2() As String
        Get
            Return _nota2
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _nota2 IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_nota2) Then
                changed = True
            End If
            If changed Then
                _nota2 = value
                PropertyHasChanged("nota2")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The branch number comes from QUOTE and branch_name from the c_branches join. A number with
    ''' no branch row leaves the name empty.
    ''' </summary>
    <DataMember> Public Overridable Property branchno() As Integer?
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _branchno.HasValue Then changed = True
            ElseIf Not value.Equals(_branchno) Then
                changed = True
            End If
            If changed Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property branch_name() As String
        Get
            Return _branch_name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branch_name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_branch_name) Then
                changed = True
            End If
            If changed Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the project name is selected. The query returns no project number, so this class has no
    ''' field that identifies the project.
    ''' </summary>
    <DataMember> Public Overridable Property project_name() As String
        Get
            Return _project_name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _project_name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_project_name) Then
                changed = True
            End If
            If changed Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property


#End Region

#Region " Fields "
    ''' <summary>
    ''' One entry per property, using the same names as the dictionary keys and reader columns
    ''' below. The capacity of 47 equals the number of entries. A property added to the class needs
    ''' an entry here and in _FromDictionary, _ToDictionary and _FromSQLReader.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Shared and private, and it builds a new dictionary on every call, so whatever receives
        ' the result can change it without affecting later calls. Each type listed matches the
        ' declared type of the field with the same name.
        Dim ret As New Dictionary(Of String, Type)(47)
        ' Boolean and Decimal entries are non-nullable types, matching the fields that the loaders
        ' collapse to False or 0 on NULL.
        ret("selected") = GetType(Boolean)
        ret("quoteno") = GetType(Integer?)
        ret("invoiceno") = GetType(Integer?)
        ret("jobno") = GetType(Integer?)
        ret("contact") = GetType(String)
        ret("datequote") = GetType(Date?)
        ret("datefollowup") = GetType(Date?)
        ret("datecompleted") = GetType(Date?)
        ret("completed") = GetType(Boolean)
        ret("editdate") = GetType(Date?)
        ret("name") = GetType(String)
        ret("custno") = GetType(Integer?)
        ret("quote_empcode") = GetType(String)
        ret("is_won") = GetType(Boolean)
        ret("dbcode") = GetType(String)
        ret("orderno") = GetType(String)
        ret("qtype") = GetType(String)
        ret("qstatus") = GetType(String)
        ret("edituser") = GetType(Integer?)
        ret("edit_empcode") = GetType(String)
        ret("total_inc") = GetType(Decimal)
        ret("total_exc") = GetType(Decimal)
        ret("is_template") = GetType(Boolean)
        ret("nota") = GetType(String)
        ret("custom_str_1") = GetType(String)
        ret("custom_str_2") = GetType(String)
        ret("requestdescription") = GetType(String)
        ret("statusno") = GetType(Integer?)
        ret("typeno") = GetType(Integer?)
        ret("howrequested") = GetType(Integer?)
        ret("leadrating") = GetType(String)
        ret("leadsource") = GetType(String)
        ret("customer_rep_empcode") = GetType(String)
        ret("qempno") = GetType(Integer?)
        ret("custrepno") = GetType(Integer?)
        ret("is_proforma") = GetType(Boolean)
        ret("addresstypeno") = GetType(Integer?)
        ret("adresstype") = GetType(String)
        ret("town") = GetType(String)
        ret("suburb") = GetType(String)
        ret("province") = GetType(String)
        ret("countryname") = GetType(String)
        ret("costprice_ext") = GetType(Decimal)
        ret("nota2") = GetType(String)
        ret("branchno") = GetType(Integer?)
        ret("branch_name") = GetType(String)
        ret("project_name") = GetType(String)
        ' The result holds only loadable values. The computed properties have no entry.
        Return ret
    End Function
#End Region

#Region " Overload Methods "

    ''' <summary>
    ''' Writes the backing fields directly, so PropertyHasChanged is not raised. A key missing from
    ''' dict leaves that field unchanged. DBNull.Value clears the field, which means False for
    ''' Boolean fields and 0 for Decimal fields. A value that CType cannot convert throws part way
    ''' through, and the fields before it stay assigned.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' One variable is reused for every key. Each branch reads it only after TryGetValue has
        ' returned True for that key, so a value left over from an earlier key is never used.
        Dim val As Object = Nothing
        ' TryGetValue uses whatever comparer dict was built with, so the keys must match these
        ' lowercase names under that comparer to be found.
        If dict.TryGetValue("selected", val) Then
            ' DBNull.Value is a single shared instance, so Is is enough to detect it. Assigning
            ' Nothing to a Boolean field stores False.
            If val Is DBNull.Value Then _selected = Nothing Else _selected = CType(val, Boolean)
        End If
        If dict.TryGetValue("quoteno", val) Then
            ' For an Integer? field, Nothing means empty, so a DBNull quoteno leaves the row with
            ' no quote number instead of 0.
            If val Is DBNull.Value Then _quoteno = Nothing Else _quoteno = CType(val, Integer?)
        End If
        If dict.TryGetValue("invoiceno", val) Then
            If val Is DBNull.Value Then _invoiceno = Nothing Else _invoiceno = CType(val, Integer?)
        End If
        If dict.TryGetValue("jobno", val) Then
            If val Is DBNull.Value Then _jobno = Nothing Else _jobno = CType(val, Integer?)
        End If
        If dict.TryGetValue("contact", val) Then
            ' An entry that holds Nothing rather than DBNull also leaves the string empty, because
            ' CType of Nothing to String gives Nothing.
            If val Is DBNull.Value Then _contact = Nothing Else _contact = CType(val, String)
        End If
        If dict.TryGetValue("datequote", val) Then
            ' Date fields accept both DBNull and Nothing as empty, matching what _ToDictionary
            ' writes for an empty date.
            If val Is DBNull.Value Then _datequote = Nothing Else _datequote = CType(val, Date?)
        End If
        If dict.TryGetValue("datefollowup", val) Then
            If val Is DBNull.Value Then _datefollowup = Nothing Else _datefollowup = CType(val, Date?)
        End If
        If dict.TryGetValue("datecompleted", val) Then
            If val Is DBNull.Value Then _datecompleted = Nothing Else _datecompleted = CType(val, Date?)
        End If
        If dict.TryGetValue("completed", val) Then
            If val Is DBNull.Value Then _completed = Nothing Else _completed = CType(val, Boolean)
        End If
        If dict.TryGetValue("editdate", val) Then
            If val Is DBNull.Value Then _editdate = Nothing Else _editdate = CType(val, Date?)
        End If
        If dict.TryGetValue("name", val) Then
            If val Is DBNull.Value Then _name = Nothing Else _name = CType(val, String)
        End If
        If dict.TryGetValue("custno", val) Then
            If val Is DBNull.Value Then _custno = Nothing Else _custno = CType(val, Integer?)
        End If
        If dict.TryGetValue("quote_empcode", val) Then
            If val Is DBNull.Value Then _quote_empcode = Nothing Else _quote_empcode = CType(val, String)
        End If
        If dict.TryGetValue("is_won", val) Then
            ' A DBNull is_won becomes False, so WonAmtExcl returns 0 for that row.
            If val Is DBNull.Value Then _is_won = Nothing Else _is_won = CType(val, Boolean)
        End If
        If dict.TryGetValue("dbcode", val) Then
            If val Is DBNull.Value Then _dbcode = Nothing Else _dbcode = CType(val, String)
        End If
        If dict.TryGetValue("orderno", val) Then
            If val Is DBNull.Value Then _orderno = Nothing Else _orderno = CType(val, String)
        End If
        If dict.TryGetValue("qtype", val) Then
            If val Is DBNull.Value Then _qtype = Nothing Else _qtype = CType(val, String)
        End If
        If dict.TryGetValue("qstatus", val) Then
            If val Is DBNull.Value Then _qstatus = Nothing Else _qstatus = CType(val, String)
        End If
        If dict.TryGetValue("edituser", val) Then
            If val Is DBNull.Value Then _edituser = Nothing Else _edituser = CType(val, Integer?)
        End If
        If dict.TryGetValue("edit_empcode", val) Then
            If val Is DBNull.Value Then _edit_empcode = Nothing Else _edit_empcode = CType(val, String)
        End If
        If dict.TryGetValue("total_inc", val) Then
            ' DBNull gives 0 here, so Profit, Markup and WonAmtExcl treat an unknown total as
            ' zero.
            If val Is DBNull.Value Then _total_inc = Nothing Else _total_inc = CType(val, Decimal)
        End If
        If dict.TryGetValue("total_exc", val) Then
            ' No notice is sent for this or for the computed properties that depend on it. A view
            ' showing Profit needs to refresh on its own after a dictionary load.
            If val Is DBNull.Value Then _total_exc = Nothing Else _total_exc = CType(val, Decimal)
        End If
        If dict.TryGetValue("is_template", val) Then
            If val Is DBNull.Value Then _is_template = Nothing Else _is_template = CType(val, Boolean)
        End If
        If dict.TryGetValue("nota", val) Then
            If val Is DBNull.Value Then _nota = Nothing Else _nota = CType(val, String)
        End If
        If dict.TryGetValue("custom_str_1", val) Then
            If val Is DBNull.Value Then _custom_str_1 = Nothing Else _custom_str_1 = CType(val, String)
        End If
        If dict.TryGetValue("custom_str_2", val) Then
            If val Is DBNull.Value Then _custom_str_2 = Nothing Else _custom_str_2 = CType(val, String)
        End If
        If dict.TryGetValue("requestdescription", val) Then
            If val Is DBNull.Value Then _requestdescription = Nothing Else _requestdescription = CType(val, String)
        End If
        If dict.TryGetValue("statusno", val) Then
            If val Is DBNull.Value Then _statusno = Nothing Else _statusno = CType(val, Integer?)
        End If
        If dict.TryGetValue("typeno", val) Then
            If val Is DBNull.Value Then _typeno = Nothing Else _typeno = CType(val, Integer?)
        End If
        If dict.TryGetValue("howrequested", val) Then
            If val Is DBNull.Value Then _howrequested = Nothing Else _howrequested = CType(val, Integer?)
        End If
        If dict.TryGetValue("leadrating", val) Then
            If val Is DBNull.Value Then _leadrating = Nothing Else _leadrating = CType(val, String)
        End If
        If dict.TryGetValue("leadsource", val) Then
            If val Is DBNull.Value Then _leadsource = Nothing Else _leadsource = CType(val, String)
        End If
        If dict.TryGetValue("customer_rep_empcode", val) Then
            If val Is DBNull.Value Then _customer_rep_empcode = Nothing Else _customer_rep_empcode = CType(val, String)
        End If
        If dict.TryGetValue("qempno", val) Then
            If val Is DBNull.Value Then _qempno = Nothing Else _qempno = CType(val, Integer?)
        End If
        If dict.TryGetValue("custrepno", val) Then
            If val Is DBNull.Value Then _custrepno = Nothing Else _custrepno = CType(val, Integer?)
        End If
        If dict.TryGetValue("is_proforma", val) Then
            If val Is DBNull.Value Then _is_proforma = Nothing Else _is_proforma = CType(val, Boolean)
        End If
        If dict.TryGetValue("addresstypeno", val) Then
            If val Is DBNull.Value Then _addresstypeno = Nothing Else _addresstypeno = CType(val, Integer?)
        End If
        If dict.TryGetValue("adresstype", val) Then
            If val Is DBNull.Value Then _adresstype = Nothing Else _adresstype = CType(val, String)
        End If
        If dict.TryGetValue("town", val) Then
            If val Is DBNull.Value Then _town = Nothing Else _town = CType(val, String)
        End If
        If dict.TryGetValue("suburb", val) Then
            If val Is DBNull.Value Then _suburb = Nothing Else _suburb = CType(val, String)
        End If
        If dict.TryGetValue("province", val) Then
            If val Is DBNull.Value Then _province = Nothing Else _province = CType(val, String)
        End If
        If dict.TryGetValue("countryname", val) Then
            If val Is DBNull.Value Then _countryname = Nothing Else _countryname = CType(val, String)
        End If
        If dict.TryGetValue("costprice_ext", val) Then
            ' DBNull becomes 0 here, which leads Markup into its zero-cost branch.
            If val Is DBNull.Value Then _costprice_ext = Nothing Else _costprice_ext = CType(val, Decimal)
        End If
        If dict.TryGetValue("nota2", val) Then
            If val Is DBNull.Value Then _nota2 = Nothing Else _nota2 = CType(val, String)
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then _branchno = Nothing Else _branchno = CType(val, Integer?)
        End If
        If dict.TryGetValue("branch_name", val) Then
            If val Is DBNull.Value Then _branch_name = Nothing Else _branch_name = CType(val, String)
        End If
        If dict.TryGetValue("project_name", val) Then
            If val Is DBNull.Value Then _project_name = Nothing Else _project_name = CType(val, String)
        End If
    End Sub

    ''' <summary>
    ''' Holds only the backing fields, so Profit, Markup, Margin and WonAmtExcl are not included. An
    ''' empty nullable field is stored as Nothing, not DBNull.Value. _FromDictionary turns Nothing
    ''' back into an empty value, so a round trip keeps the field empty.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity matches the 47 keys written below, so the dictionary does not resize while
        ' it is filled.
        Dim ret As New Dictionary(Of String, Object)(47)
        With Me
            ' Values are boxed. A Boolean is stored as a boxed Boolean, and _FromDictionary can
            ' read it straight back.
            ret("selected") = ._selected
            ' A nullable with a value boxes as its plain Integer, so quoteno 12 is stored as 12
            ' and an empty one as Nothing. Code that reads these entries has to test for Nothing,
            ' not DBNull.Value.
            ret("quoteno") = ._quoteno
            ret("invoiceno") = ._invoiceno
            ret("jobno") = ._jobno
            ret("contact") = ._contact
            ret("datequote") = ._datequote
            ret("datefollowup") = ._datefollowup
            ret("datecompleted") = ._datecompleted
            ret("completed") = ._completed
            ret("editdate") = ._editdate
            ret("name") = ._name
            ret("custno") = ._custno
            ret("quote_empcode") = ._quote_empcode
            ret("is_won") = ._is_won
            ret("dbcode") = ._dbcode
            ret("orderno") = ._orderno
            ret("qtype") = ._qtype
            ret("qstatus") = ._qstatus
            ret("edituser") = ._edituser
            ret("edit_empcode") = ._edit_empcode
            ' Decimal totals are stored with their scale unchanged, and CType in _FromDictionary
            ' reads them back as the same Decimal.
            ret("total_inc") = ._total_inc
            ret("total_exc") = ._total_exc
            ret("is_template") = ._is_template
            ret("nota") = ._nota
            ret("custom_str_1") = ._custom_str_1
            ret("custom_str_2") = ._custom_str_2
            ret("requestdescription") = ._requestdescription
            ret("statusno") = ._statusno
            ret("typeno") = ._typeno
            ret("howrequested") = ._howrequested
            ret("leadrating") = ._leadrating
            ret("leadsource") = ._leadsource
            ret("customer_rep_empcode") = ._customer_rep_empcode
            ret("qempno") = ._qempno
            ret("custrepno") = ._custrepno
            ret("is_proforma") = ._is_proforma
            ret("addresstypeno") = ._addresstypeno
            ret("adresstype") = ._adresstype
            ret("town") = ._town
            ret("suburb") = ._suburb
            ret("province") = ._province
            ret("countryname") = ._countryname
            ret("costprice_ext") = ._costprice_ext
            ret("nota2") = ._nota2
            ret("branchno") = ._branchno
            ret("branch_name") = ._branch_name
            ret("project_name") = ._project_name

        End With
        ' The dictionary is new on each call and holds no reference back to this row, so changing
        ' an entry does not change the row's fields.
        Return ret
    End Function

    ''' <summary>
    ''' colidx maps each column name to its ordinal in reader. Names absent from it are skipped and
    ''' leave their field as it was, so a narrower select still loads. Like _FromDictionary, this
    ''' sets fields without raising PropertyHasChanged. A NULL Boolean or Decimal column becomes
    ''' False or 0.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' One ordinal variable serves every column. Each lookup overwrites it before the reader is
        ' touched.
        Dim ordinal As Integer = 0
        ' A column name that is in colidx but not in the current reader would make the typed
        ' getter fail, so colidx must be built from this same reader.
        If colidx.TryGetValue("selected", ordinal) Then
            ' The select-all query always supplies the constant 0 for this column.
            If reader.IsDBNull(ordinal) Then _selected = Nothing Else _selected = reader.GetBoolean(ordinal)
        End If
        If colidx.TryGetValue("quoteno", ordinal) Then
            ' IsDBNull is checked first because the typed getters are not meant for NULL values.
            ' The Integer from GetInt32 then widens to Integer?.
            If reader.IsDBNull(ordinal) Then _quoteno = Nothing Else _quoteno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("invoiceno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _invoiceno = Nothing Else _invoiceno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("jobno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _jobno = Nothing Else _jobno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("contact", ordinal) Then
            ' GetString returns the text as the reader gives it, with no trimming, so any padding
            ' held in the column is kept.
            If reader.IsDBNull(ordinal) Then _contact = Nothing Else _contact = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("datequote", ordinal) Then
            ' GetDateTime yields a Date, which is widened to Date? so that the NULL branch and the
            ' value branch share one field type.
            If reader.IsDBNull(ordinal) Then _datequote = Nothing Else _datequote = CType(reader.GetDateTime(ordinal), Date?)
        End If
        If colidx.TryGetValue("datefollowup", ordinal) Then
            If reader.IsDBNull(ordinal) Then _datefollowup = Nothing Else _datefollowup = CType(reader.GetDateTime(ordinal), Date?)
        End If
        If colidx.TryGetValue("datecompleted", ordinal) Then
            If reader.IsDBNull(ordinal) Then _datecompleted = Nothing Else _datecompleted = CType(reader.GetDateTime(ordinal), Date?)
        End If
        If colidx.TryGetValue("completed", ordinal) Then
            If reader.IsDBNull(ordinal) Then _completed = Nothing Else _completed = reader.GetBoolean(ordinal)
        End If
        If colidx.TryGetValue("editdate", ordinal) Then
            If reader.IsDBNull(ordinal) Then _editdate = Nothing Else _editdate = CType(reader.GetDateTime(ordinal), Date?)
        End If
        If colidx.TryGetValue("name", ordinal) Then
            If reader.IsDBNull(ordinal) Then _name = Nothing Else _name = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("custno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _custno = Nothing Else _custno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("quote_empcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then _quote_empcode = Nothing Else _quote_empcode = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("is_won", ordinal) Then
            ' A NULL IS_WON column becomes False, which is the same result the dictionary loader
            ' gives for DBNull.
            If reader.IsDBNull(ordinal) Then _is_won = Nothing Else _is_won = reader.GetBoolean(ordinal)
        End If
        If colidx.TryGetValue("dbcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then _dbcode = Nothing Else _dbcode = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("orderno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _orderno = Nothing Else _orderno = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("qtype", ordinal) Then
            If reader.IsDBNull(ordinal) Then _qtype = Nothing Else _qtype = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("qstatus", ordinal) Then
            If reader.IsDBNull(ordinal) Then _qstatus = Nothing Else _qstatus = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("edituser", ordinal) Then
            If reader.IsDBNull(ordinal) Then _edituser = Nothing Else _edituser = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("edit_empcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then _edit_empcode = Nothing Else _edit_empcode = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("total_inc", ordinal) Then
            ' GetDecimal requires the provider to supply the column as a Decimal-compatible value,
            ' and the result is stored without rounding.
            If reader.IsDBNull(ordinal) Then _total_inc = Nothing Else _total_inc = reader.GetDecimal(ordinal)
        End If
        If colidx.TryGetValue("total_exc", ordinal) Then
            If reader.IsDBNull(ordinal) Then _total_exc = Nothing Else _total_exc = reader.GetDecimal(ordinal)
        End If
        If colidx.TryGetValue("is_template", ordinal) Then
            If reader.IsDBNull(ordinal) Then _is_template = Nothing Else _is_template = reader.GetBoolean(ordinal)
        End If
        If colidx.TryGetValue("nota", ordinal) Then
            If reader.IsDBNull(ordinal) Then _nota = Nothing Else _nota = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("custom_str_1", ordinal) Then
            If reader.IsDBNull(ordinal) Then _custom_str_1 = Nothing Else _custom_str_1 = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("custom_str_2", ordinal) Then
            If reader.IsDBNull(ordinal) Then _custom_str_2 = Nothing Else _custom_str_2 = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("requestdescription", ordinal) Then
            If reader.IsDBNull(ordinal) Then _requestdescription = Nothing Else _requestdescription = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("statusno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _statusno = Nothing Else _statusno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("typeno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _typeno = Nothing Else _typeno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("howrequested", ordinal) Then
            If reader.IsDBNull(ordinal) Then _howrequested = Nothing Else _howrequested = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("leadrating", ordinal) Then
            If reader.IsDBNull(ordinal) Then _leadrating = Nothing Else _leadrating = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("leadsource", ordinal) Then
            If reader.IsDBNull(ordinal) Then _leadsource = Nothing Else _leadsource = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("customer_rep_empcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then _customer_rep_empcode = Nothing Else _customer_rep_empcode = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("qempno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _qempno = Nothing Else _qempno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("custrepno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _custrepno = Nothing Else _custrepno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("is_proforma", ordinal) Then
            If reader.IsDBNull(ordinal) Then _is_proforma = Nothing Else _is_proforma = reader.GetBoolean(ordinal)
        End If
        If colidx.TryGetValue("addresstypeno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _addresstypeno = Nothing Else _addresstypeno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("adresstype", ordinal) Then
            If reader.IsDBNull(ordinal) Then _adresstype = Nothing Else _adresstype = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("town", ordinal) Then
            If reader.IsDBNull(ordinal) Then _town = Nothing Else _town = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("suburb", ordinal) Then
            If reader.IsDBNull(ordinal) Then _suburb = Nothing Else _suburb = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("province", ordinal) Then
            If reader.IsDBNull(ordinal) Then _province = Nothing Else _province = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("countryname", ordinal) Then
            If reader.IsDBNull(ordinal) Then _countryname = Nothing Else _countryname = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("costprice_ext", ordinal) Then
            ' The query sums cost times quantity over the quote's detail lines. A quote with no
            ' detail lines gets NULL, which lands here as 0, so its Markup reads 100.
            If reader.IsDBNull(ordinal) Then _costprice_ext = Nothing Else _costprice_ext = reader.GetDecimal(ordinal)
        End If
        If colidx.TryGetValue("nota2", ordinal) Then
            If reader.IsDBNull(ordinal) Then _nota2 = Nothing Else _nota2 = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("branchno", ordinal) Then
            If reader.IsDBNull(ordinal) Then _branchno = Nothing Else _branchno = CType(reader.GetInt32(ordinal), Integer?)
        End If
        If colidx.TryGetValue("branch_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then _branch_name = Nothing Else _branch_name = reader.GetString(ordinal)
        End If
        If colidx.TryGetValue("project_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then _project_name = Nothing Else _project_name = reader.GetString(ordinal)
        End If
    End Sub

#End Region

#Region " SQL "
    ''' <summary>
    ''' The reader maps columns by name through colidx, not by position, so the order of the select
    ''' list does not matter to _FromSQLReader, but every alias has to match a key it looks up.
    ''' Columns without an alias come back under their Firebird column names.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Every join is a LEFT JOIN, so a quote still appears when its customer, staff,
            ' status, type, address, branch or project row is missing, and those columns come back
            ' NULL. dbcode falls back to 'Cash' when the quote has no matching customer. The
            ' address comes from one addressno that the subquery picks among the customer's
            ' addresses of type 1 or 4, using Firebird's ROWS 1. That subquery has no ORDER BY, so
            ' when there are several such addresses the query does not fix which one is used.
            ' Joining on that single addressno rather than on CUSTNO keeps each quote to one
            ' address number. selected is always the constant 0. The CDATA block lets the SQL hold
            ' characters such as < and & without XML escaping.
            Dim sql As XElement = <sql><![CDATA[SELECT
  0 as selected,
  QUOTE.QUOTENO,
  QUOTE.INVOICENO,
  QUOTE.JOBNO,
  QUOTE.CONTACT,
  QUOTE.DATEQUOTE,
  QUOTE.DATEFOLLOWUP,    
  QUOTE.DATECOMPLETED,
  QUOTE.COMPLETED,
  QUOTE.EDITDATE,
  DBMASTER.NAME,
  DBMASTER.CUSTNO,
  quote_emp.EMPCODE AS quote_empcode,
  QUOTE.IS_WON,
  coalesce(DBMASTER.DBCODE, 'Cash') AS dbcode,
  QUOTE.ORDERNO,
  QUOTETYPE.TYPEDESCRIPTION AS qtype,
  QUOTESTATUS.STATUSDESCRIPTION AS qstatus,
  QUOTE.EDITUSER,
  emp_edit.EMPCODE as edit_empcode,
  QUOTE.TOTAL_INC,
  QUOTE.TOTAL_EXC,
  QUOTE.IS_TEMPLATE,
  QUOTE.NOTA,
  QUOTE.CUSTOM_STR_1,
  QUOTE.CUSTOM_STR_2,
  QUOTEREQUESTED.REQUESTDESCRIPTION,
  QUOTE.STATUSNO,
  QUOTE.TYPENO,
  QUOTE.HOWREQUESTED,
  DBLEADRATING.DESCRIPTION AS leadrating,
  DBLEADSOURCE.DESCRIPTION AS leadsource,
  emp_rep.EMPCODE AS customer_rep_empcode,
  QUOTE.EMPLOYEENO as qempno,
  emp_rep.empno as custrepno,
  QUOTE.IS_PROFORMA,
  DBMASTERADDRESS.ADDRESSTYPENO,
  C_ADDRESSTYPE.DESCRIPTION as adresstype,
  C_TOWN.TOWN,
  C_SUBURB.SUBURB,
  C_PROVINCE.PROVINCE,
  C_COUNTRY.COUNTRYNAME,
  (select sum(cast(QUOTEDETAIL.COSTPRICE as double precision)*QUOTEDETAIL.QUANTITY) from QUOTEDETAIL where QUOTEDETAIL.quoteno = QUOTE.quoteno) as costprice_ext,
  QUOTE.NOTA2,
  QUOTE.BRANCHNO,
  c_branches.branch_name,
  c_projects.PROJECT_NAME        
FROM
  QUOTE
  LEFT JOIN DBMASTER ON QUOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES quote_emp ON QUOTE.EMPLOYEENO = quote_emp.EMPNO
  LEFT JOIN EMPLOYEES emp_edit ON QUOTE.EDITUSER = emp_edit.EMPNO
  LEFT JOIN QUOTESTATUS ON QUOTE.STATUSNO = QUOTESTATUS.STATUSNO
  LEFT JOIN QUOTETYPE ON QUOTE.TYPENO = QUOTETYPE.TYPENO
  LEFT JOIN QUOTEREQUESTED ON QUOTE.HOWREQUESTED = QUOTEREQUESTED.REQUESTEDNO
  LEFT JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN EMPLOYEES emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
  
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  LEFT JOIN C_PROVINCE ON DBMASTERADDRESS.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_ADDRESSTYPE ON DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO
  LEFT JOIN C_COUNTRY ON DBMASTERADDRESS.COUNTRYNO = C_COUNTRY.COUNTRYNO
  
  left join c_branches on  c_branches.branchno = quote.branchno
  left join c_projects on c_projects.projectno = quote.projectno
  ]]></sql>
            ' Value returns the text inside the CDATA block, which is the SQL string itself.
            Return sql.Value
        End Get
    End Property

    ''' <summary>
    ''' count(*) counts every row the inner select yields. If a join ever matches more than one row
    ''' for a quote, the list and the count include the extra rows in the same way.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Wraps the whole select-all query as a derived table, so the count equals the number
            ' of rows that query returns. Any change to the select list or joins in
            ' __SQL_Select_All has to be made here too, or the count and the list will disagree.
            Dim sql As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  0 as selected,
  QUOTE.QUOTENO,
  QUOTE.INVOICENO,
  QUOTE.JOBNO,
  QUOTE.CONTACT,
  QUOTE.DATEQUOTE,
  QUOTE.DATEFOLLOWUP,    
  QUOTE.DATECOMPLETED,
  QUOTE.COMPLETED,
  QUOTE.EDITDATE,
  DBMASTER.NAME,
  DBMASTER.CUSTNO,
  quote_emp.EMPCODE AS quote_empcode,
  QUOTE.IS_WON,
  coalesce(DBMASTER.DBCODE, 'Cash') AS dbcode,
  QUOTE.ORDERNO,
  QUOTETYPE.TYPEDESCRIPTION AS qtype,
  QUOTESTATUS.STATUSDESCRIPTION AS qstatus,
  QUOTE.EDITUSER,
  emp_edit.EMPCODE as edit_empcode,
  QUOTE.TOTAL_INC,
  QUOTE.TOTAL_EXC,
  QUOTE.IS_TEMPLATE,
  QUOTE.NOTA,
  QUOTE.CUSTOM_STR_1,
  QUOTE.CUSTOM_STR_2,
  QUOTEREQUESTED.REQUESTDESCRIPTION,
  QUOTE.STATUSNO,
  QUOTE.TYPENO,
  QUOTE.HOWREQUESTED,
  DBLEADRATING.DESCRIPTION AS leadrating,
  DBLEADSOURCE.DESCRIPTION AS leadsource,
  emp_rep.EMPCODE AS customer_rep_empcode,
  QUOTE.EMPLOYEENO as qempno,
  emp_rep.empno as custrepno,
  QUOTE.IS_PROFORMA,
  DBMASTERADDRESS.ADDRESSTYPENO,
  C_ADDRESSTYPE.DESCRIPTION as adresstype,
  C_TOWN.TOWN,
  C_SUBURB.SUBURB,
  C_PROVINCE.PROVINCE,
  C_COUNTRY.COUNTRYNAME,
  (select sum(cast(QUOTEDETAIL.COSTPRICE as double precision)*QUOTEDETAIL.QUANTITY) from QUOTEDETAIL where QUOTEDETAIL.quoteno = QUOTE.quoteno) as costprice_ext,
  QUOTE.NOTA2,
  QUOTE.BRANCHNO,
  c_branches.branch_name,
  c_projects.PROJECT_NAME        
FROM
  QUOTE
  LEFT JOIN DBMASTER ON QUOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES quote_emp ON QUOTE.EMPLOYEENO = quote_emp.EMPNO
  LEFT JOIN EMPLOYEES emp_edit ON QUOTE.EDITUSER = emp_edit.EMPNO
  LEFT JOIN QUOTESTATUS ON QUOTE.STATUSNO = QUOTESTATUS.STATUSNO
  LEFT JOIN QUOTETYPE ON QUOTE.TYPENO = QUOTETYPE.TYPENO
  LEFT JOIN QUOTEREQUESTED ON QUOTE.HOWREQUESTED = QUOTEREQUESTED.REQUESTEDNO
  LEFT JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN EMPLOYEES emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
  
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  LEFT JOIN C_PROVINCE ON DBMASTERADDRESS.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_ADDRESSTYPE ON DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO
  LEFT JOIN C_COUNTRY ON DBMASTERADDRESS.COUNTRYNO = C_COUNTRY.COUNTRYNO
  
  left join c_branches on  c_branches.branchno = quote.branchno
  left join c_projects on c_projects.projectno = quote.projectno
  )]]></sql>
            ' Returns only the SQL text, which yields a single row with a single count column when
            ' it is run.
            Return sql.Value
        End Get
    End Property
#End Region

End Class
End Namespace
