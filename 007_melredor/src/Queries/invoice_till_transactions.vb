' Holds one row of a joined query over till transactions: the transaction's own columns, plus
' branch, employee, till, invoice, customer and payment-terms values reached through left joins.
' Data comes in two ways. From a database reader it goes through the public setters, so each value
' that differs raises PropertyHasChanged. From a name-keyed dictionary it is written straight into
' the backing fields with no events. _ToDictionary writes the same 36 keys back out.
' __SQL_Select_All supplies the query text, and __SQL_Count_All wraps that same text to count its
' rows. Each field's name appears as a literal key in its setter, _Fields, both dictionary methods
' and the reader loader, so all of these must change in step.
Imports melredor.Components
Imports System.Data
Imports System.Runtime.Serialization
Namespace Queries

    ''' <summary>
    ''' Row of the select in __SQL_Select_All: the till transaction table's own columns plus names,
    ''' codes and invoice figures taken from joined tables. Every property raises PropertyHasChanged
    ''' when set to a different value. Loading comes either from a reader through the setters or
    ''' from a dictionary straight into the fields, and the two paths differ in whether changes are
    ''' reported.
    ''' </summary>
    Public Class invoice_till_transactions
        Inherits DDBaseGeneric(Of invoice_till_transactions)

        ''' <summary>
        ''' Starts with no value, so on a new object the first number set through tilltransno always
        ''' counts as a change and raises its event.
        ''' </summary>
        Private _tilltransno As Integer?
        ''' <summary>
        ''' Identifiers and dates are nullable, but the amount fields are plain Decimal, so a
        ''' missing amount is held as 0.
        ''' </summary>
        Private _amount_cash As Decimal
        ''' <summary>
        ''' Like the other amount fields it starts at 0. Setting 0 through amount_cheque on a new
        ''' object therefore raises nothing, because the setter sees no numeric difference.
        ''' </summary>
        Private _amount_cheque As Decimal
        ''' <summary>
        ''' As a plain Decimal, reading it cannot tell a NULL column from a recorded zero.
        ''' </summary>
        Private _amount_creditcard As Decimal
        ''' <summary>
        ''' Nothing in this class adds the amount fields together. total is loaded as its own value
        ''' and is never computed from them.
        ''' </summary>
        Private _amount_debitcard As Decimal
        ''' <summary>
        ''' Both loaders fill it the same way as the other amounts: 0 for NULL, the numeric value
        ''' otherwise.
        ''' </summary>
        Private _amount_directbank As Decimal
        ''' <summary>
        ''' Like every Decimal field here, its value survives a _ToDictionary and _FromDictionary
        ''' round trip unchanged, including its scale.
        ''' </summary>
        Private _amount_voucher As Decimal
        ''' <summary>
        ''' Same handling as the other amount fields in the setters, the loaders and _ToDictionary.
        ''' </summary>
        Private _amount_other As Decimal
        ''' <summary>
        ''' Nullable, so an empty value round-trips as Nothing through _ToDictionary and
        ''' _FromDictionary instead of collapsing to 0 as the Decimal fields do.
        ''' </summary>
        Private _auditno As Integer?
        ''' <summary>
        ''' Stays empty after loading a NULL column, unlike the Decimal fields, which become 0.
        ''' </summary>
        Private _cashupno As Integer?
        ''' <summary>
        ''' Held as a String, so the text is kept exactly as loaded, including any leading zeros.
        ''' </summary>
        Private _chequeno As String
        ''' <summary>
        ''' The select joins INV_CREDITNOTE on the transaction's CREDITNOTENO column, and that
        ''' credit note's CUSTNO is one of the candidates for choosing the customer row.
        ''' </summary>
        Private _creditnoteno As Integer?
        ''' <summary>
        ''' Nullable like the other linking numbers. The select joins DBPAYMENT on the transaction's
        ''' DBPAYMENTNO column.
        ''' </summary>
        Private _dbpaymentno As Integer?
        ''' <summary>
        ''' When the transaction's INVOICENO is NULL or matches no invoice, invoicedate loads empty,
        ''' invoice_due and invoice_total_incl load as 0, customername can come only from DBMASTER,
        ''' and RepEmpcode cannot take the invoice rep.
        ''' </summary>
        Private _invoiceno As Integer?
        ''' <summary>
        ''' The select joins INV_TILLNO on the transaction's TILLNO. till_description and
        ''' till_empcode come from that till and the employee it names.
        ''' </summary>
        Private _tillno As Integer?
        ''' <summary>
        ''' Loaded as stored. Nothing here checks it against the amount fields.
        ''' </summary>
        Private _total As Decimal
        ''' <summary>
        ''' Nullable, so a NULL date stays empty after either loader instead of becoming
        ''' Date.MinValue.
        ''' </summary>
        Private _transaction_date As Date?
        ''' <summary>
        ''' Kept apart from transaction_date. Both loaders and the setters treat the two dates the
        ''' same way.
        ''' </summary>
        Private _edit_datetime As Date?
        ''' <summary>
        ''' The select joins EMPLOYEES as EmpEdit on the transaction's EDIT_USERNO. That employee
        ''' supplies empcode and is the last fallback for RepEmpcode.
        ''' </summary>
        Private _edit_userno As Integer?
        ''' <summary>
        ''' Can stay empty even when customername is filled, because the customer row may have been
        ''' reached through the invoice or the credit note instead.
        ''' </summary>
        Private _custno As Integer?
        ''' <summary>
        ''' Compared case-sensitively by its setter, like every String field in this class.
        ''' </summary>
        Private _bankbranchcode As String
        ''' <summary>
        ''' Not the same field as _customername. This one is loaded under the key customer_name,
        ''' while _customername holds the select's computed customername, so both can be set at once
        ''' with different text.
        ''' </summary>
        Private _customer_name As String
        ''' <summary>
        ''' The select joins C_BRANCHES on this branch number to fetch branch_name. A number that
        ''' matches no branch leaves branch_name empty.
        ''' </summary>
        Private _branchno As Integer?
        ''' <summary>
        ''' Carried through both loaders and _ToDictionary like the other nullable integers. The
        ''' select uses it in no join.
        ''' </summary>
        Private _projectno As Integer?
        ''' <summary>
        ''' A plain Decimal like the tender amounts, so a NULL payout also loads as 0.
        ''' </summary>
        Private _amount_payout As Decimal
        ''' <summary>
        ''' Free text, held as loaded.
        ''' </summary>
        Private _note As String
        ''' <summary>
        ''' Filled from EmpEdit.EMPCODE, the code of the employee whose EMPNO equals the
        ''' transaction's EDIT_USERNO. It is empty when that user number matches no employee.
        ''' </summary>
        Private _empcode As String
        ''' <summary>
        ''' Filled from C_BRANCHES.BRANCH_NAME, found through the transaction's BRANCHNO.
        ''' </summary>
        Private _branch_name As String
        ''' <summary>
        ''' Computed in the select from the customer row's name, falling back to the invoice's
        ''' stored name. It can differ from _customer_name.
        ''' </summary>
        Private _customername As String
        ''' <summary>
        ''' Filled from the select's RepEmpcode. It is empty only when the invoice rep, the
        ''' customer's rep and the editing employee all fail to resolve.
        ''' </summary>
        Private _repempcode As String
        ''' <summary>
        ''' Filled from inv_invoice.INVOICEDATE. It is empty when the transaction has no matching
        ''' invoice.
        ''' </summary>
        Private _invoicedate As Date?
        ''' <summary>
        ''' Filled from INV_TILLNO.TILL_DESCRIPTION for the transaction's till.
        ''' </summary>
        Private _till_description As String
        ''' <summary>
        ''' Code of the employee that INV_TILLNO.EMPLOYEENO points to. It can differ from empcode,
        ''' which belongs to the editing employee.
        ''' </summary>
        Private _till_empcode As String
        ''' <summary>
        ''' Filled from inv_invoice.DUE under the name invoice_due.
        ''' </summary>
        Private _invoice_due As Decimal
        ''' <summary>
        ''' Filled from inv_invoice.TOTALINC under the name invoice_total_incl. As a plain Decimal
        ''' it also shows 0 when there is no invoice.
        ''' </summary>
        Private _invoice_total_incl As Decimal
        ''' <summary>
        ''' Filled from DBPAYMENTTERMS.DESCRIPTION, reached through the customer row and not the
        ''' invoice, so it follows whichever customer the select picked.
        ''' </summary>
        Private _payment_terms As String

        ''' <summary>
        ''' Fixed string returned for this query. IgnoreDataMember keeps it out of serialized data,
        ''' as it does for the other double-underscore members.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "9b4332e577f1ea8577660b4bfbff5237bed4ccd3"
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing because the record comes from the joined select, not from one table.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' No primary key is exposed. Assignments are discarded, so reading the key back after
        ''' setting it still gives Nothing.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        ''' <summary>
        ''' Goes with __primarykey returning Nothing: no key column is named for this joined query.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The setter raises PropertyHasChanged only on a real change, so setting the same number
        ''' twice raises it once at most. Clearing counts as a change only when a value was held.
        ''' Otherwise Nullable Equals decides, and it treats a new number against an empty field as
        ''' different.
        ''' </summary>
        <DataMember>
        Public Overridable Property tilltransno As Integer?
            Get
                ' Returns the stored field directly. Reading never raises an event.
                Return _tilltransno
            End Get
            Set(value As Integer?)
                ' changed stays False unless one of the two branches below finds a difference, so
                ' the field is written only when an event will also be raised.
                Dim changed As Boolean = False
                ' Setting Nothing over a held 7 is a change and raises the event. Setting Nothing
                ' over an empty field does nothing.
                If Not value.HasValue Then
                    If _tilltransno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_tilltransno) Then
                    changed = True
                End If
                If changed Then
                    ' The field is written before the event is raised, so code reacting to
                    ' PropertyHasChanged reads the new value through the getter.
                    _tilltransno = value
                    ' The literal passed is the property's own name, which also serves as its
                    ' dictionary key. Renaming the property means changing this string as well.
                    PropertyHasChanged("tilltransno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The Decimal &lt;&gt; operator compares numeric value only. Setting 1.00 over a held 1.0
        ''' is therefore not a change: no event is raised and the stored value keeps its one-decimal
        ''' scale.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_cash As Decimal
            Get
                Return _amount_cash
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Example: a new object holds 0. Setting 0 makes no change and raises no event.
                ' Setting 12.5 stores it and raises amount_cash.
                If _amount_cash <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_cash = value
                    PropertyHasChanged("amount_cash")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same compare-then-store rule as amount_cash: a numerically equal value such as 5.0 over
        ''' 5 raises no event and leaves the field as it was.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_cheque As Decimal
            Get
                Return _amount_cheque
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Comparing two Decimal values cannot throw, so the comparison adds no failure
                ' path to this setter.
                If _amount_cheque <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_cheque = value
                    ' This literal is the same string used as this field's key in _Fields,
                    ' _ToDictionary, _FromDictionary and _FromSQLReader.
                    PropertyHasChanged("amount_cheque")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal setter like the other amounts: assigning Nothing stores 0 and, over a held 0,
        ''' raises nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_creditcard As Decimal
            Get
                Return _amount_creditcard
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_creditcard <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_creditcard = value
                    PropertyHasChanged("amount_creditcard")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the amount_cash pattern. Only a numeric difference stores the value and raises
        ''' amount_debitcard.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_debitcard As Decimal
            Get
                Return _amount_debitcard
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_debitcard <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_debitcard = value
                    PropertyHasChanged("amount_debitcard")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the amount_cash pattern. Reloading the same row leaves this property silent.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_directbank As Decimal
            Get
                Return _amount_directbank
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_directbank <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_directbank = value
                    PropertyHasChanged("amount_directbank")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the amount_cash pattern. A negative value is stored like any other, with no
        ''' range check.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_voucher As Decimal
            Get
                Return _amount_voucher
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_voucher <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_voucher = value
                    PropertyHasChanged("amount_voucher")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the amount_cash pattern, with no range or sign check on the value.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_other As Decimal
            Get
                Return _amount_other
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_other <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_other = value
                    PropertyHasChanged("amount_other")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule as tilltransno: only a real move between numbers, or to or
        ''' from empty, raises auditno's event.
        ''' </summary>
        <DataMember>
        Public Overridable Property auditno As Integer?
            Get
                Return _auditno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                ' Checking for Nothing first keeps the empty-to-empty case silent.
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

        ''' <summary>
        ''' Same nullable-integer rule as tilltransno, raising cashupno on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property cashupno As Integer?
            Get
                Return _cashupno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _cashupno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_cashupno) Then
                    changed = True
                End If
                If changed Then
                    _cashupno = value
                    PropertyHasChanged("cashupno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' String Equals compares ordinally and is case-sensitive, so "abc" replacing "ABC" counts
        ''' as a change. Setting Nothing counts only when a string is currently held.
        ''' </summary>
        <DataMember>
        Public Overridable Property chequeno As String
            Get
                Return _chequeno
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' value.Equals cannot be called on Nothing, so this branch keeps the call below
                ' from throwing, and it counts Nothing over a held string as a change.
                If value Is Nothing Then
                    If _chequeno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_chequeno) Then
                    changed = True
                End If
                If changed Then
                    _chequeno = value
                    PropertyHasChanged("chequeno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises creditnoteno only on a real change. Setting the same credit note number twice
        ''' produces at most one event.
        ''' </summary>
        <DataMember>
        Public Overridable Property creditnoteno As Integer?
            Get
                Return _creditnoteno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _creditnoteno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_creditnoteno) Then
                    changed = True
                End If
                If changed Then
                    _creditnoteno = value
                    PropertyHasChanged("creditnoteno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule. Clearing the number raises dbpaymentno only if one was held.
        ''' </summary>
        <DataMember>
        Public Overridable Property dbpaymentno As Integer?
            Get
                Return _dbpaymentno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _dbpaymentno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dbpaymentno) Then
                    changed = True
                End If
                If changed Then
                    _dbpaymentno = value
                    PropertyHasChanged("dbpaymentno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule. The value is not checked against any invoice.
        ''' </summary>
        <DataMember>
        Public Overridable Property invoiceno As Integer?
            Get
                Return _invoiceno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _invoiceno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_invoiceno) Then
                    changed = True
                End If
                If changed Then
                    _invoiceno = value
                    PropertyHasChanged("invoiceno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule, raising tillno on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property tillno As Integer?
            Get
                Return _tillno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _tillno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_tillno) Then
                    changed = True
                End If
                If changed Then
                    _tillno = value
                    PropertyHasChanged("tillno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal setter: assigning Nothing stores 0 and, over a held 0, raises nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property total As Decimal
            Get
                Return _total
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _total <> value Then
                    changed = True
                End If
                If changed Then
                    _total = value
                    PropertyHasChanged("total")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date equality compares ticks only and ignores Kind. A local and a UTC date with the same
        ''' clock reading therefore count as equal, no event is raised, and the Kind already stored
        ''' is kept.
        ''' </summary>
        <DataMember>
        Public Overridable Property transaction_date As Date?
            Get
                Return _transaction_date
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _transaction_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_transaction_date) Then
                    changed = True
                End If
                If changed Then
                    _transaction_date = value
                    PropertyHasChanged("transaction_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Compares ticks like transaction_date, so reloading an identical timestamp raises no
        ''' event.
        ''' </summary>
        <DataMember>
        Public Overridable Property edit_datetime As Date?
            Get
                Return _edit_datetime
            End Get
            Set(value As Date?)
                ' Same shape as the nullable-integer setters: Nothing is tested before Equals so
                ' that an empty value never becomes the receiver of the call.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _edit_datetime.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_edit_datetime) Then
                    changed = True
                End If
                If changed Then
                    _edit_datetime = value
                    PropertyHasChanged("edit_datetime")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule, raising edit_userno on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property edit_userno As Integer?
            Get
                Return _edit_userno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _edit_userno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_edit_userno) Then
                    changed = True
                End If
                If changed Then
                    _edit_userno = value
                    PropertyHasChanged("edit_userno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule. Clearing custno does not touch customername or
        ''' customer_name.
        ''' </summary>
        <DataMember>
        Public Overridable Property custno As Integer?
            Get
                Return _custno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_custno) Then
                    changed = True
                End If
                If changed Then
                    _custno = value
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Case-sensitive String comparison: a trailing space makes a different value, so "AB "
        ''' over "AB" raises an event.
        ''' </summary>
        <DataMember>
        Public Overridable Property bankbranchcode As String
            Get
                Return _bankbranchcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _bankbranchcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_bankbranchcode) Then
                    changed = True
                End If
                If changed Then
                    _bankbranchcode = value
                    PropertyHasChanged("bankbranchcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule as chequeno. Text that differs only in case counts as a change.
        ''' </summary>
        <DataMember>
        Public Overridable Property customer_name As String
            Get
                Return _customer_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _customer_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customer_name) Then
                    changed = True
                End If
                If changed Then
                    _customer_name = value
                    PropertyHasChanged("customer_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same nullable-integer rule. Changing branchno does not update branch_name, which changes
        ''' only when it is set itself.
        ''' </summary>
        <DataMember>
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

        ''' <summary>
        ''' Same nullable-integer rule, raising projectno on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property projectno As Integer?
            Get
                Return _projectno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _projectno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_projectno) Then
                    changed = True
                End If
                If changed Then
                    _projectno = value
                    PropertyHasChanged("projectno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal setter like the amounts, raising amount_payout only on a numeric difference.
        ''' </summary>
        <DataMember>
        Public Overridable Property amount_payout As Decimal
            Get
                Return _amount_payout
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_payout <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_payout = value
                    PropertyHasChanged("amount_payout")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule. Nothing over a held note is a change, and Nothing over Nothing is not.
        ''' </summary>
        <DataMember>
        Public Overridable Property note As String
            Get
                Return _note
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _note IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_note) Then
                    changed = True
                End If
                If changed Then
                    _note = value
                    PropertyHasChanged("note")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule, raising empcode on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property empcode As String
            Get
                Return _empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_empcode) Then
                    changed = True
                End If
                If changed Then
                    _empcode = value
                    PropertyHasChanged("empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule, raising branch_name on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property branch_name As String
            Get
                Return _branch_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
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

        ''' <summary>
        ''' Same String rule. It is set independently of customer_name.
        ''' </summary>
        <DataMember>
        Public Overridable Property customername As String
            Get
                Return _customername
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _customername IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customername) Then
                    changed = True
                End If
                If changed Then
                    _customername = value
                    PropertyHasChanged("customername")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule, raising repempcode on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property repempcode As String
            Get
                Return _repempcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _repempcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_repempcode) Then
                    changed = True
                End If
                If changed Then
                    _repempcode = value
                    PropertyHasChanged("repempcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Compares ticks like transaction_date. A NULL invoice date loads as an empty value.
        ''' </summary>
        <DataMember>
        Public Overridable Property invoicedate As Date?
            Get
                Return _invoicedate
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _invoicedate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_invoicedate) Then
                    changed = True
                End If
                If changed Then
                    _invoicedate = value
                    PropertyHasChanged("invoicedate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule, raising till_description on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property till_description As String
            Get
                Return _till_description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _till_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_till_description) Then
                    changed = True
                End If
                If changed Then
                    _till_description = value
                    PropertyHasChanged("till_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule, raising till_empcode on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property till_empcode As String
            Get
                Return _till_empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _till_empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_till_empcode) Then
                    changed = True
                End If
                If changed Then
                    _till_empcode = value
                    PropertyHasChanged("till_empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal setter. A 0 loaded for a missing invoice over a held 0 raises nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property invoice_due As Decimal
            Get
                Return _invoice_due
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _invoice_due <> value Then
                    changed = True
                End If
                If changed Then
                    _invoice_due = value
                    PropertyHasChanged("invoice_due")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal setter, raising invoice_total_incl only on a numeric difference.
        ''' </summary>
        <DataMember>
        Public Overridable Property invoice_total_incl As Decimal
            Get
                Return _invoice_total_incl
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _invoice_total_incl <> value Then
                    changed = True
                End If
                If changed Then
                    _invoice_total_incl = value
                    PropertyHasChanged("invoice_total_incl")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same String rule, raising payment_terms on a real change.
        ''' </summary>
        <DataMember>
        Public Overridable Property payment_terms As String
            Get
                Return _payment_terms
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _payment_terms IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_payment_terms) Then
                    changed = True
                End If
                If changed Then
                    _payment_terms = value
                    PropertyHasChanged("payment_terms")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps each field name to the CLR type it is held as. The names and the count of 36 mirror
        ''' the keys used by _FromDictionary, _ToDictionary and _FromSQLReader. A new dictionary is
        ''' built on every call, so callers may change the result without affecting later calls.
        ''' </summary>
        Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
            ' The capacity of 36 is set up front, so adding the 36 entries below never has to grow
            ' the dictionary.
            Dim fields As New System.Collections.Generic.Dictionary(Of String, System.Type)(36)
            ' Every identifier is listed as Integer?, matching the nullable backing fields, so a
            ' reader of this map can tell which fields can be empty.
            fields("tilltransno") = GetType(Integer?)
            ' Decimal without ? marks the amounts as never empty, matching the 0 they take for
            ' NULL.
            fields("amount_cash") = GetType(Decimal)
            fields("amount_cheque") = GetType(Decimal)
            fields("amount_creditcard") = GetType(Decimal)
            fields("amount_debitcard") = GetType(Decimal)
            fields("amount_directbank") = GetType(Decimal)
            fields("amount_voucher") = GetType(Decimal)
            fields("amount_other") = GetType(Decimal)
            fields("auditno") = GetType(Integer?)
            fields("cashupno") = GetType(Integer?)
            ' String entries carry no nullability mark, because a String can already be Nothing.
            fields("chequeno") = GetType(String)
            fields("creditnoteno") = GetType(Integer?)
            fields("dbpaymentno") = GetType(Integer?)
            fields("invoiceno") = GetType(Integer?)
            fields("tillno") = GetType(Integer?)
            fields("total") = GetType(Decimal)
            ' Date? matches both the nullable backing field and the CType(val, Date?) conversion
            ' in _FromDictionary.
            fields("transaction_date") = GetType(Date?)
            fields("edit_datetime") = GetType(Date?)
            fields("edit_userno") = GetType(Integer?)
            fields("custno") = GetType(Integer?)
            fields("bankbranchcode") = GetType(String)
            fields("customer_name") = GetType(String)
            fields("branchno") = GetType(Integer?)
            fields("projectno") = GetType(Integer?)
            fields("amount_payout") = GetType(Decimal)
            fields("note") = GetType(String)
            fields("empcode") = GetType(String)
            fields("branch_name") = GetType(String)
            ' Listed separately from customer_name, at the key _FromSQLReader uses for the
            ' computed customer name.
            fields("customername") = GetType(String)
            fields("repempcode") = GetType(String)
            fields("invoicedate") = GetType(Date?)
            fields("till_description") = GetType(String)
            fields("till_empcode") = GetType(String)
            fields("invoice_due") = GetType(Decimal)
            fields("invoice_total_incl") = GetType(Decimal)
            ' The last of the 36 entries. Its key matches the payment_terms setter's event name.
            fields("payment_terms") = GetType(String)
            Return fields
        End Function

        ''' <summary>
        ''' Writes the backing fields directly, so loading this way raises no PropertyHasChanged. A
        ''' key absent from dict leaves its field as it was, so a partial dictionary updates only
        ''' the fields it names. Only DBNull.Value is tested for. A Nothing entry goes through the
        ''' conversion instead: CDec gives 0, CStr gives Nothing, and CType gives an Integer? or
        ''' Date? with no value. A value the conversion rejects throws InvalidCastException, and the
        ''' fields assigned before it keep their new values.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' val is reused by every lookup. TryGetValue resets it on a miss, and the miss branch
            ' never reads it.
            Dim val As Object = Nothing
            ' The lookup uses dict's own comparer, so whether key case matters is up to the
            ' caller. A key spelled differently is treated as absent.
            If dict.TryGetValue("tilltransno", val) Then
                If val Is DBNull.Value Then
                    ' Assigning Nothing to an Integer? leaves it empty, the same result a NULL
                    ' column gives in _FromSQLReader.
                    _tilltransno = Nothing
                Else
                    ' A boxed Integer converts directly: dict("tilltransno") = 17 stores 17.
                    _tilltransno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("amount_cash", val) Then
                If val Is DBNull.Value Then
                    ' Nothing assigned to a Decimal field is 0D, so a DBNull amount is stored as
                    ' zero rather than as an empty value.
                    _amount_cash = Nothing
                Else
                    ' CDec accepts any numeric type and also numeric strings. Strings are parsed
                    ' with the current culture, so "12,50" can read as 12.5 on one machine and as
                    ' 1250 on another.
                    _amount_cash = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_cheque", val) Then
                If val Is DBNull.Value Then
                    _amount_cheque = Nothing
                Else
                    ' CDec keeps the scale of a boxed Decimal, so 12.50 stays 12.50.
                    _amount_cheque = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_creditcard", val) Then
                If val Is DBNull.Value Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_debitcard", val) Then
                If val Is DBNull.Value Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_directbank", val) Then
                If val Is DBNull.Value Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_voucher", val) Then
                If val Is DBNull.Value Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = CDec(val)
                End If
            End If
            If dict.TryGetValue("amount_other", val) Then
                If val Is DBNull.Value Then
                    _amount_other = Nothing
                Else
                    _amount_other = CDec(val)
                End If
            End If
            If dict.TryGetValue("auditno", val) Then
                If val Is DBNull.Value Then
                    _auditno = Nothing
                Else
                    ' Same DBNull test and conversion as tilltransno. No event is raised even
                    ' though the field changes.
                    _auditno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("cashupno", val) Then
                If val Is DBNull.Value Then
                    _cashupno = Nothing
                Else
                    _cashupno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("chequeno", val) Then
                If val Is DBNull.Value Then
                    _chequeno = Nothing
                Else
                    ' CStr of a non-string, such as a boxed number, gives its text, so a numeric
                    ' value loads as a string instead of failing.
                    _chequeno = CStr(val)
                End If
            End If
            If dict.TryGetValue("creditnoteno", val) Then
                If val Is DBNull.Value Then
                    _creditnoteno = Nothing
                Else
                    _creditnoteno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("dbpaymentno", val) Then
                If val Is DBNull.Value Then
                    _dbpaymentno = Nothing
                Else
                    _dbpaymentno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("invoiceno", val) Then
                If val Is DBNull.Value Then
                    _invoiceno = Nothing
                Else
                    _invoiceno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("tillno", val) Then
                If val Is DBNull.Value Then
                    _tillno = Nothing
                Else
                    _tillno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("total", val) Then
                If val Is DBNull.Value Then
                    _total = Nothing
                Else
                    ' CDec follows VB conversion rules: a boxed Double 12.5 gives 12.5D, and a
                    ' boxed Boolean True gives -1D.
                    _total = CDec(val)
                End If
            End If
            If dict.TryGetValue("transaction_date", val) Then
                If val Is DBNull.Value Then
                    _transaction_date = Nothing
                Else
                    ' A boxed Date converts directly. This write, like all others here, bypasses
                    ' the tick comparison in the setter.
                    _transaction_date = CType(val, Date?)
                End If
            End If
            If dict.TryGetValue("edit_datetime", val) Then
                If val Is DBNull.Value Then
                    _edit_datetime = Nothing
                Else
                    _edit_datetime = CType(val, Date?)
                End If
            End If
            If dict.TryGetValue("edit_userno", val) Then
                If val Is DBNull.Value Then
                    _edit_userno = Nothing
                Else
                    ' Same pattern as tilltransno: DBNull clears the field, and anything else goes
                    ' through CType.
                    _edit_userno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("custno", val) Then
                If val Is DBNull.Value Then
                    _custno = Nothing
                Else
                    _custno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("bankbranchcode", val) Then
                If val Is DBNull.Value Then
                    _bankbranchcode = Nothing
                Else
                    _bankbranchcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("customer_name", val) Then
                If val Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    ' Loads the customer_name key only. The computed customername is a separate
                    ' key further down.
                    _customer_name = CStr(val)
                End If
            End If
            If dict.TryGetValue("branchno", val) Then
                If val Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("projectno", val) Then
                If val Is DBNull.Value Then
                    _projectno = Nothing
                Else
                    _projectno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("amount_payout", val) Then
                If val Is DBNull.Value Then
                    _amount_payout = Nothing
                Else
                    ' DBNull stores 0 here, the same as an explicit zero payout.
                    _amount_payout = CDec(val)
                End If
            End If
            If dict.TryGetValue("note", val) Then
                If val Is DBNull.Value Then
                    _note = Nothing
                Else
                    _note = CStr(val)
                End If
            End If
            If dict.TryGetValue("empcode", val) Then
                If val Is DBNull.Value Then
                    _empcode = Nothing
                Else
                    _empcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("branch_name", val) Then
                If val Is DBNull.Value Then
                    _branch_name = Nothing
                Else
                    ' Loaded straight into the field, so branch_name is not checked against
                    ' branchno.
                    _branch_name = CStr(val)
                End If
            End If
            If dict.TryGetValue("customername", val) Then
                If val Is DBNull.Value Then
                    _customername = Nothing
                Else
                    _customername = CStr(val)
                End If
            End If
            If dict.TryGetValue("repempcode", val) Then
                If val Is DBNull.Value Then
                    _repempcode = Nothing
                Else
                    _repempcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("invoicedate", val) Then
                If val Is DBNull.Value Then
                    _invoicedate = Nothing
                Else
                    ' Same Date? handling as transaction_date.
                    _invoicedate = CType(val, Date?)
                End If
            End If
            If dict.TryGetValue("till_description", val) Then
                If val Is DBNull.Value Then
                    _till_description = Nothing
                Else
                    _till_description = CStr(val)
                End If
            End If
            If dict.TryGetValue("till_empcode", val) Then
                If val Is DBNull.Value Then
                    _till_empcode = Nothing
                Else
                    _till_empcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("invoice_due", val) Then
                If val Is DBNull.Value Then
                    _invoice_due = Nothing
                Else
                    ' A DBNull due amount stores 0, the same as the reader path gives for a
                    ' missing invoice.
                    _invoice_due = CDec(val)
                End If
            End If
            If dict.TryGetValue("invoice_total_incl", val) Then
                If val Is DBNull.Value Then
                    _invoice_total_incl = Nothing
                Else
                    _invoice_total_incl = CDec(val)
                End If
            End If
            If dict.TryGetValue("payment_terms", val) Then
                If val Is DBNull.Value Then
                    _payment_terms = Nothing
                Else
                    ' The last key. A dictionary naming only a few keys leaves every other field
                    ' exactly as it was before the call.
                    _payment_terms = CStr(val)
                End If
            End If
        End Sub

        ''' <summary>
        ''' A nullable field with no value goes into the dictionary as Nothing, not DBNull.Value.
        ''' _FromDictionary reads that back as an empty value, so a round trip through both methods
        ''' keeps it empty. The Decimal fields are always present as numbers. The 36 keys, and the
        ''' capacity of 36, match the 36 fields. A new field must be added here, in _Fields, in
        ''' _FromDictionary and in _FromSQLReader together, or it silently drops out of one path.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            ' Built fresh on each call from the fields, not the properties, so a subclass
            ' overriding a getter does not change what goes in here.
            Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(36)
            ' Boxing unwraps a nullable, so the stored value's runtime type is Integer, not
            ' Integer?.
            dict("tilltransno") = _tilltransno
            ' A boxed Decimal keeps its scale, so 12.50 reads back as 12.50 through CDec.
            dict("amount_cash") = _amount_cash
            dict("amount_cheque") = _amount_cheque
            dict("amount_creditcard") = _amount_creditcard
            dict("amount_debitcard") = _amount_debitcard
            dict("amount_directbank") = _amount_directbank
            dict("amount_voucher") = _amount_voucher
            dict("amount_other") = _amount_other
            dict("auditno") = _auditno
            dict("cashupno") = _cashupno
            ' Strings are stored by reference. Because String is immutable, later changes to this
            ' object cannot alter what the dictionary holds.
            dict("chequeno") = _chequeno
            dict("creditnoteno") = _creditnoteno
            dict("dbpaymentno") = _dbpaymentno
            dict("invoiceno") = _invoiceno
            dict("tillno") = _tillno
            dict("total") = _total
            ' A Date? with a value boxes to a plain Date, which CType(val, Date?) in
            ' _FromDictionary reads back directly.
            dict("transaction_date") = _transaction_date
            dict("edit_datetime") = _edit_datetime
            dict("edit_userno") = _edit_userno
            dict("custno") = _custno
            dict("bankbranchcode") = _bankbranchcode
            dict("customer_name") = _customer_name
            dict("branchno") = _branchno
            dict("projectno") = _projectno
            dict("amount_payout") = _amount_payout
            dict("note") = _note
            dict("empcode") = _empcode
            dict("branch_name") = _branch_name
            dict("customername") = _customername
            dict("repempcode") = _repempcode
            dict("invoicedate") = _invoicedate
            dict("till_description") = _till_description
            dict("till_empcode") = _till_empcode
            dict("invoice_due") = _invoice_due
            dict("invoice_total_incl") = _invoice_total_incl
            dict("payment_terms") = _payment_terms
            ' The caller owns the returned dictionary. Changing it does not touch this object's
            ' fields.
            Return dict
        End Function

        ''' <summary>
        ''' This loader goes through the public setters, unlike _FromDictionary, so every column
        ''' whose value differs from what the object already holds raises PropertyHasChanged. On a
        ''' new object that means every non-NULL column, since the fields start as Nothing or 0. A
        ''' column missing from colidx is skipped and its property keeps its current value. The
        ''' typed getters throw when the column's provider type does not match, for example GetInt32
        ''' on a 64-bit column. Properties assigned before the throw stay assigned.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            ' id is overwritten by each TryGetValue and is read only when the lookup succeeded.
            Dim id As Integer = 0
            ' Lookups use colidx's own comparer. The select returns some of these columns under
            ' other casing (EMPCODE, BRANCH_NAME, RepEmpcode), so those load only if colidx
            ' matches names without regard to case.
            If colidx.TryGetValue("tilltransno", id) Then
                ' IsDBNull is checked before each typed getter because the getters are not meant
                ' to be called on a NULL column.
                If reader.IsDBNull(id) Then
                    ' Setting Nothing through the property raises no event on a new object, since
                    ' the field is already empty. On a reused object holding a number it raises
                    ' one event.
                    tilltransno = Nothing
                Else
                    ' GetInt32 returns an Integer, which widens to Integer? implicitly. Example:
                    ' column 0 holding 17 on a new object stores 17 and raises tilltransno.
                    tilltransno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("amount_cash", id) Then
                If reader.IsDBNull(id) Then
                    ' Assigning Nothing to a Decimal property stores 0, so after loading a NULL
                    ' amount looks the same as a real zero amount.
                    amount_cash = Nothing
                Else
                    ' Loading the same row twice into one object raises no amount_cash event the
                    ' second time, because the setter sees an equal value.
                    amount_cash = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("amount_cheque", id) Then
                If reader.IsDBNull(id) Then
                    amount_cheque = Nothing
                Else
                    ' Same NULL-or-GetDecimal choice as amount_cash, with the event decided by the
                    ' setter.
                    amount_cheque = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("amount_creditcard", id) Then
                If reader.IsDBNull(id) Then
                    amount_creditcard = Nothing
                Else
                    amount_creditcard = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("amount_debitcard", id) Then
                If reader.IsDBNull(id) Then
                    amount_debitcard = Nothing
                Else
                    amount_debitcard = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("amount_directbank", id) Then
                If reader.IsDBNull(id) Then
                    amount_directbank = Nothing
                Else
                    amount_directbank = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("amount_voucher", id) Then
                If reader.IsDBNull(id) Then
                    amount_voucher = Nothing
                Else
                    amount_voucher = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("amount_other", id) Then
                If reader.IsDBNull(id) Then
                    amount_other = Nothing
                Else
                    amount_other = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("auditno", id) Then
                If reader.IsDBNull(id) Then
                    auditno = Nothing
                Else
                    ' Same pattern as tilltransno: IsDBNull decides between clearing through the
                    ' setter and GetInt32.
                    auditno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("cashupno", id) Then
                If reader.IsDBNull(id) Then
                    cashupno = Nothing
                Else
                    cashupno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("chequeno", id) Then
                If reader.IsDBNull(id) Then
                    chequeno = Nothing
                Else
                    ' GetString returns the text as the provider gives it, including any padding
                    ' the column type adds. The setter then compares it case-sensitively.
                    chequeno = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("creditnoteno", id) Then
                If reader.IsDBNull(id) Then
                    creditnoteno = Nothing
                Else
                    creditnoteno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("dbpaymentno", id) Then
                If reader.IsDBNull(id) Then
                    dbpaymentno = Nothing
                Else
                    dbpaymentno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("invoiceno", id) Then
                If reader.IsDBNull(id) Then
                    invoiceno = Nothing
                Else
                    ' Loads the invoice number only. The invoice-derived columns come in
                    ' separately under their own keys further down.
                    invoiceno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("tillno", id) Then
                If reader.IsDBNull(id) Then
                    tillno = Nothing
                Else
                    tillno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("total", id) Then
                If reader.IsDBNull(id) Then
                    total = Nothing
                Else
                    ' A NULL total becomes 0 through the Decimal setter, the same as the amount
                    ' fields.
                    total = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("transaction_date", id) Then
                If reader.IsDBNull(id) Then
                    transaction_date = Nothing
                Else
                    ' GetDateTime returns a Date, which widens to Date?. An equal tick count over
                    ' a held date leaves the stored value untouched.
                    transaction_date = reader.GetDateTime(id)
                End If
            End If
            If colidx.TryGetValue("edit_datetime", id) Then
                If reader.IsDBNull(id) Then
                    edit_datetime = Nothing
                Else
                    edit_datetime = reader.GetDateTime(id)
                End If
            End If
            If colidx.TryGetValue("edit_userno", id) Then
                If reader.IsDBNull(id) Then
                    edit_userno = Nothing
                Else
                    edit_userno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("custno", id) Then
                If reader.IsDBNull(id) Then
                    custno = Nothing
                Else
                    ' A NULL here still allows customername to be filled from another customer
                    ' link.
                    custno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("bankbranchcode", id) Then
                If reader.IsDBNull(id) Then
                    bankbranchcode = Nothing
                Else
                    bankbranchcode = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("customer_name", id) Then
                If reader.IsDBNull(id) Then
                    customer_name = Nothing
                Else
                    customer_name = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("branchno", id) Then
                If reader.IsDBNull(id) Then
                    branchno = Nothing
                Else
                    ' branchno and branch_name load independently, each from its own column index.
                    branchno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("projectno", id) Then
                If reader.IsDBNull(id) Then
                    projectno = Nothing
                Else
                    projectno = reader.GetInt32(id)
                End If
            End If
            If colidx.TryGetValue("amount_payout", id) Then
                If reader.IsDBNull(id) Then
                    amount_payout = Nothing
                Else
                    amount_payout = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("note", id) Then
                If reader.IsDBNull(id) Then
                    note = Nothing
                Else
                    note = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("empcode", id) Then
                If reader.IsDBNull(id) Then
                    empcode = Nothing
                Else
                    ' This is the editing employee's code. till_empcode below is the till
                    ' employee's code, and both come from EMPLOYEES under different aliases.
                    empcode = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("branch_name", id) Then
                If reader.IsDBNull(id) Then
                    branch_name = Nothing
                Else
                    branch_name = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("customername", id) Then
                If reader.IsDBNull(id) Then
                    customername = Nothing
                Else
                    ' Loads the computed customer name, separate from customer_name above.
                    customername = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("repempcode", id) Then
                If reader.IsDBNull(id) Then
                    repempcode = Nothing
                Else
                    repempcode = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("invoicedate", id) Then
                If reader.IsDBNull(id) Then
                    invoicedate = Nothing
                Else
                    ' Empty when the transaction has no matching invoice, since the left join then
                    ' yields NULL.
                    invoicedate = reader.GetDateTime(id)
                End If
            End If
            If colidx.TryGetValue("till_description", id) Then
                If reader.IsDBNull(id) Then
                    till_description = Nothing
                Else
                    till_description = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("till_empcode", id) Then
                If reader.IsDBNull(id) Then
                    till_empcode = Nothing
                Else
                    ' Empty when the till is missing or names no employee.
                    till_empcode = reader.GetString(id)
                End If
            End If
            If colidx.TryGetValue("invoice_due", id) Then
                If reader.IsDBNull(id) Then
                    ' With no linked invoice the left join yields NULL here, and invoice_due
                    ' becomes 0, the same value a fully paid invoice would show.
                    invoice_due = Nothing
                Else
                    invoice_due = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("invoice_total_incl", id) Then
                If reader.IsDBNull(id) Then
                    invoice_total_incl = Nothing
                Else
                    ' NULL for a missing invoice becomes 0, as it does for invoice_due.
                    invoice_total_incl = reader.GetDecimal(id)
                End If
            End If
            If colidx.TryGetValue("payment_terms", id) Then
                If reader.IsDBNull(id) Then
                    payment_terms = Nothing
                Else
                    ' The last column read. Each TryGetValue above is independent, so the order of
                    ' the columns in the reader does not matter, only the index colidx gives.
                    payment_terms = reader.GetString(id)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Inside the CDATA section of a VB XML literal, .Value returns the SQL text verbatim, so
        ''' comparison signs and quotes need no escaping.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' Every join is a left join, so a till transaction is still returned when it has
                ' no invoice, branch, till, customer or editing employee. The joined columns then
                ' come back NULL and load as Nothing for strings, dates and integers, but as 0 for
                ' the Decimal fields invoice_due and invoice_total_incl. The customer master row
                ' is matched on the first non-NULL of the transaction's own CUSTNO, the invoice's
                ' custno and the credit note's CUSTNO. For example, a transaction with CUSTNO
                ' NULL, linked to an invoice whose custno is 42, reads customer 42's name, rep and
                ' payment terms. customername prefers that master name and falls back to the name
                ' stored on the invoice. RepEmpcode takes the invoice rep first, then the
                ' customer's rep, then the employee who last edited the transaction.
                Return <sql><![CDATA[select Inv_Till_Transaction.* ,EmpEdit.EMPCODE,C_BRANCHES.BRANCH_NAME,coalesce(DBMASTER.NAME,inv_invoice.customer_name) as customername,
coalesce(InvRep.empcode,CustRep.EMPCODe,EmpEdit.empcode) as RepEmpcode,
inv_invoice.INVOICEDATE,
INV_TILLNO.TILL_DESCRIPTION,
tillemp.EMPCODE as till_empcode,
inv_invoice.DUE as invoice_due,
inv_invoice.TOTALINC as invoice_total_incl,
DBPAYMENTTERMS.DESCRIPTION as payment_terms

from Inv_Till_Transaction
left join EMPLOYEES as EmpEdit on (Inv_Till_Transaction.EDIT_USERNO = EmpEdit.EMPNO)
left join C_BRANCHES on (Inv_Till_Transaction.BRANCHNO = C_BRANCHES.BRANCHNO)
left join inv_invoice on (Inv_Till_Transaction.INVOICENO = inv_invoice.INVOICENO)
left join INV_CREDITNOTE on INV_CREDITNOTE.CREDITNOTENO = Inv_Till_Transaction.CREDITNOTENO
left join DBPAYMENT on DBPAYMENT.PAYMENTNO = Inv_Till_Transaction.DBPAYMENTNO
left join EMPLOYEES as InvRep on (inv_invoice.REPNO = InvRep.EMPNO)
left join DBMASTER on (coalesce(Inv_Till_Transaction.CUSTNO,inv_invoice.custno,INV_CREDITNOTE.CUSTNO) = DBMASTER.CUSTNO)
left join EMPLOYEES as CustRep on (DBMASTER.REP_EMPNO = CustRep.EMPNO)
left join INV_TILLNO on (Inv_Till_Transaction.TILLNO = INV_TILLNO.TILLNO)
left join employees as tillemp on tillemp.empno = INV_TILLNO.EMPLOYEENO
left join DBPAYMENTTERMS on DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO 
]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' count(*) over the derived table returns a single row with a single number, whatever
        ''' columns the inner select lists.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' The count wraps the exact text of __SQL_Select_All as a derived table, so it
                ' counts the same rows the select returns, including any repeats a join produces.
                ' The two texts must be edited together or paging totals will disagree with the
                ' rows loaded.
                Return <sql><![CDATA[SELECT count(*) FROM (select Inv_Till_Transaction.* ,EmpEdit.EMPCODE,C_BRANCHES.BRANCH_NAME,coalesce(DBMASTER.NAME,inv_invoice.customer_name) as customername,
coalesce(InvRep.empcode,CustRep.EMPCODe,EmpEdit.empcode) as RepEmpcode,
inv_invoice.INVOICEDATE,
INV_TILLNO.TILL_DESCRIPTION,
tillemp.EMPCODE as till_empcode,
inv_invoice.DUE as invoice_due,
inv_invoice.TOTALINC as invoice_total_incl,
DBPAYMENTTERMS.DESCRIPTION as payment_terms

from Inv_Till_Transaction
left join EMPLOYEES as EmpEdit on (Inv_Till_Transaction.EDIT_USERNO = EmpEdit.EMPNO)
left join C_BRANCHES on (Inv_Till_Transaction.BRANCHNO = C_BRANCHES.BRANCHNO)
left join inv_invoice on (Inv_Till_Transaction.INVOICENO = inv_invoice.INVOICENO)
left join INV_CREDITNOTE on INV_CREDITNOTE.CREDITNOTENO = Inv_Till_Transaction.CREDITNOTENO
left join DBPAYMENT on DBPAYMENT.PAYMENTNO = Inv_Till_Transaction.DBPAYMENTNO
left join EMPLOYEES as InvRep on (inv_invoice.REPNO = InvRep.EMPNO)
left join DBMASTER on (coalesce(Inv_Till_Transaction.CUSTNO,inv_invoice.custno,INV_CREDITNOTE.CUSTNO) = DBMASTER.CUSTNO)
left join EMPLOYEES as CustRep on (DBMASTER.REP_EMPNO = CustRep.EMPNO)
left join INV_TILLNO on (Inv_Till_Transaction.TILLNO = INV_TILLNO.TILLNO)
left join employees as tillemp on tillemp.empno = INV_TILLNO.EMPLOYEENO
left join DBPAYMENTTERMS on DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO 
)]]></sql>.Value
            End Get
        End Property

    End Class

End Namespace
