' Turns one row of a Firebird sales query, which merges invoices and credit notes, into an object
' with 41 properties whose setters call PropertyHasChanged only when a value really changes. Rows
' arrive either from an IDataReader through _FromSQLReader or from a name-to-value dictionary
' through _FromDictionary. Both write the backing fields directly and raise nothing, while
' _ToDictionary writes the same 41 keys back out. _Fields lists those keys with their CLR types,
' so property names, SQL aliases and the keys in all four methods have to stay in step.
' __SQL_Select_All supplies the rows, __SQL_Count_All counts the same result, and the row has
' neither a table nor a primary key of its own.
Imports System.Runtime.Serialization
Namespace Queries

''' <summary>
''' A report row for one invoice or credit note, with customer, rep, terms, branch, till and
''' billing-location details. Credit-note amounts arrive negated, so rows of both kinds can be
''' totalled directly.
''' </summary>
Public Class sales_overview
    Inherits DDBaseGeneric(Of sales_overview)

    ''' <summary>
    ''' IgnoreDataMember keeps this fixed string out of data-contract serialization, as it does for
    ''' the other double-underscore members, so only the 41 column properties travel with a
    ''' serialized row.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash() As String
        Get
            Return "618e5a3edb63051237e26cdf9cc1748c1e60d3ff"
        End Get
    End Property


    ''' <summary>
    ''' Like the other metadata overrides, this is marked IgnoreDataMember, so it never appears
    ''' among the serialized row values.
    ''' </summary>
    <IgnoreDataMember>
    Overrides ReadOnly Property __table() As String
        Get
            ' There is no backing table. Rows come only from __SQL_Select_All.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The setter discards its value, so the key always reads Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Overrides Property __primarykey() As Object
        Get
            ' The getter returns Nothing on every call, so any code that compares keys sees every
            ' row as having the same key, Nothing.
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Together with __pkcolname returning an empty name and __primarykey returning Nothing, no
    ''' column of the SQL result is marked as the key.
    ''' </summary>
    <IgnoreDataMember>
    Overrides ReadOnly Property __pkcolname() As String
        Get
            ' An empty column name, consistent with the absence of a primary key.
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' In query rows this comes from CUSTNO on INV_INVOICE or INV_CREDITNOTE, not from the joined
    ''' DBMASTER. It is therefore set even when no customer record matches, and it is empty only
    ''' when the document's own CUSTNO is NULL.
    ''' </summary>
    Private _custno As System.Nullable(Of Integer)
    ''' <summary>
    ''' DataMember puts the property into data-contract serialization under its own name, so
    ''' renaming a property also renames its serialized member and its dictionary key.
    ''' </summary>
    <DataMember()>
    Public Overridable Property custno As System.Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' A change is raised only when the value really differs. Setting Nothing over Nothing,
            ' or the same number again, raises nothing.
            Dim propchange As Boolean = False
            ' An empty incoming value is handled first because HasValue is False there. Nothing
            ' over Nothing then raises nothing, and Nothing over a stored 7 raises a change.
            If Not value.HasValue Then
                If Me._custno.HasValue Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._custno) Then
                ' This is reached only when value holds a number. Nullable.Equals returns False
                ' when the stored field is empty, so 5 over Nothing counts as a change, and 5 over
                ' 5 does not.
                propchange = True
            End If
            If propchange Then
                ' The field is stored before PropertyHasChanged is called, so code that reacts to
                ' the notification and reads the getter already sees the new value.
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query fills this with 'INV' for invoices and 'CRN' for credit notes.
    ''' </summary>
    Private _modu As String
    ''' <summary>
    ''' The query only ever supplies 'INV' or 'CRN', and loading bypasses this setter. A different
    ''' code assigned here is stored without any check.
    ''' </summary>
    <DataMember()>
    Public Overridable Property modu As String
        Get
            Return _modu
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            ' Nothing over a stored string counts as a change, and Nothing over Nothing does not.
            ' That is the only way Nothing can be written through this setter.
            If value Is Nothing Then
                If Me._modu IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._modu) Then
                ' String.Equals here is ordinal and case-sensitive, so 'inv' over 'INV' counts as
                ' a change. When the stored field is Nothing, Equals returns False and the new
                ' string is stored.
                propchange = True
            End If
            If propchange Then
                _modu = value
                PropertyHasChanged("modu")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Document numbers come from two different tables, so the same number can occur once under
    ''' each modu. Use modu together with docno to tell documents apart.
    ''' </summary>
    Private _docno As System.Nullable(Of Integer)
    ''' <summary>
    ''' The value is taken from INVOICENO for invoices and from CREDITNOTENO for credit notes under
    ''' one alias, and _FromSQLReader reads it with GetInt32, so both columns must be integer
    ''' columns.
    ''' </summary>
    <DataMember()>
    Public Overridable Property docno As System.Nullable(Of Integer)
        Get
            Return _docno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim propchange As Boolean = False
            If Not value.HasValue Then
                If Me._docno.HasValue Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._docno) Then
                propchange = True
            End If
            If propchange Then
                _docno = value
                PropertyHasChanged("docno")
            End If
        End Set
    End Property

    Private _docdate As System.Nullable(Of Date)
    ''' <summary>
    ''' INVOICEDATE and CREDITNOTEDATE share this alias, and both are read with GetDateTime.
    ''' </summary>
    <DataMember()>
    Public Overridable Property docdate As System.Nullable(Of Date)
        Get
            Return _docdate
        End Get
        Set(value As System.Nullable(Of Date))
            Dim propchange As Boolean = False
            If Not value.HasValue Then
                If Me._docdate.HasValue Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._docdate) Then
                ' Nullable(Of Date).Equals compares the DateTime values by ticks only. Two values
                ' at the same instant but with a different DateTimeKind therefore raise no change.
                propchange = True
            End If
            If propchange Then
                _docdate = value
                PropertyHasChanged("docdate")
            End If
        End Set
    End Property

    Private _transactiondate As System.Nullable(Of Date)
    ''' <summary>
    ''' The value is passed through unchanged from TRANSACTIONDATE of either document table, and it
    ''' is kept separate from docdate, which comes from the document-date column.
    ''' </summary>
    <DataMember()>
    Public Overridable Property transactiondate As System.Nullable(Of Date)
        Get
            Return _transactiondate
        End Get
        Set(value As System.Nullable(Of Date))
            Dim propchange As Boolean = False
            If Not value.HasValue Then
                If Me._transactiondate.HasValue Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._transactiondate) Then
                propchange = True
            End If
            If propchange Then
                _transactiondate = value
                PropertyHasChanged("transactiondate")
            End If
        End Set
    End Property

    Private _totalinc As Decimal
    ''' <summary>
    ''' For credit notes the query negates TOTALINC. An invoice of 115.00 and a credit note of
    ''' 115.00 therefore load as +115.00 and -115.00, and they sum to 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property totalinc As Decimal
        Get
            Return _totalinc
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            ' Decimal compares by value regardless of scale, so replacing 1.0 with 1.00 raises no
            ' change.
            If Me._totalinc <> value Then
                propchange = True
            End If
            If propchange Then
                _totalinc = value
                PropertyHasChanged("totalinc")
            End If
        End Set
    End Property

    Private _paytype As String
    ''' <summary>
    ''' This is derived by a CASE on INVOICETYPE or CREDITNOTETYPE. 'C' gives Cash, 'A' gives
    ''' Account, and any other code, including NULL, falls to ELSE and gives UNKNOWN.
    ''' </summary>
    <DataMember()>
    Public Overridable Property paytype As String
        Get
            Return _paytype
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._paytype IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._paytype) Then
                propchange = True
            End If
            If propchange Then
                _paytype = value
                PropertyHasChanged("paytype")
            End If
        End Set
    End Property

    Private _dbcode As String
    ''' <summary>
    ''' The value comes from DBMASTER through a left outer join on CUSTNO. A document whose customer
    ''' has no DBMASTER row still appears, with dbcode set to Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dbcode As String
        Get
            Return _dbcode
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._dbcode IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._dbcode) Then
                propchange = True
            End If
            If propchange Then
                _dbcode = value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property

    Private _name As String
    ''' <summary>
    ''' DBMASTER.NAME is selected without an alias, so the result column is NAME. It is Nothing in
    ''' the same no-customer case as dbcode.
    ''' </summary>
    <DataMember()>
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._name IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._name) Then
                propchange = True
            End If
            If propchange Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query always returns 0 here, so this only becomes True after loading.
    ''' </summary>
    Private _selected As Boolean
    ''' <summary>
    ''' No table holds this value. Both query branches emit a literal 0, so setting it changes only
    ''' this object and raises PropertyHasChanged.
    ''' </summary>
    <DataMember()>
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim propchange As Boolean = False
            ' Loading writes the field directly, so right after a load the first assignment of
            ' True is the first change raised for selected.
            If Me._selected <> value Then
                propchange = True
            End If
            If propchange Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property

    Private _empcode As String
    ''' <summary>
    ''' The rep code comes through EMPLOYEES joined on INV_INVOICE.REPNO for invoices but on
    ''' INV_CREDITNOTE.EMPNO for credit notes. If that number matches no employee, empcode is
    ''' Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._empcode IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._empcode) Then
                propchange = True
            End If
            If propchange Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property

    Private _discount_amount As Decimal
    ''' <summary>
    ''' This is the document-level discount. The query also subtracts it from TOTALEX to form
    ''' turnover, and it is negated for credit notes.
    ''' </summary>
    <DataMember()>
    Public Overridable Property discount_amount As Decimal
        Get
            Return _discount_amount
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._discount_amount <> value Then
                propchange = True
            End If
            If propchange Then
                _discount_amount = value
                PropertyHasChanged("discount_amount")
            End If
        End Set
    End Property

    Private _discount_percent As Decimal
    ''' <summary>
    ''' Credit notes negate this percentage too, so a 10 percent credit-note discount arrives as
    ''' -10, and averaging this column over mixed rows mixes the signs.
    ''' </summary>
    <DataMember()>
    Public Overridable Property discount_percent As Decimal
        Get
            Return _discount_percent
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._discount_percent <> value Then
                propchange = True
            End If
            If propchange Then
                _discount_percent = value
                PropertyHasChanged("discount_percent")
            End If
        End Set
    End Property

    ''' <summary>
    ''' For invoices, the sign of due also decides the sign of every payment amount in the row.
    ''' </summary>
    Private _due As Decimal
    ''' <summary>
    ''' On an invoice the payment sign factor is 1 only when due is above 0. A due of 0 or less
    ''' gives -1, so due 0 with AMOUNT_CHEQUE 50 yields amount_cheque -50. Credit notes use a fixed
    ''' -1 instead.
    ''' </summary>
    <DataMember()>
    Public Overridable Property due As Decimal
        Get
            Return _due
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._due <> value Then
                propchange = True
            End If
            If propchange Then
                _due = value
                PropertyHasChanged("due")
            End If
        End Set
    End Property

    Private _total_discount_amt As Decimal
    ''' <summary>
    ''' The value is passed through from TOTAL_DISCOUNT_AMT and negated for credit notes. The query
    ''' does not combine it with discount_amount or total_discount_line.
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_discount_amt As Decimal
        Get
            Return _total_discount_amt
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._total_discount_amt <> value Then
                propchange = True
            End If
            If propchange Then
                _total_discount_amt = value
                PropertyHasChanged("total_discount_amt")
            End If
        End Set
    End Property

    Private _total_discount_perc As Decimal
    ''' <summary>
    ''' The value is passed through from TOTAL_DISCOUNT_PERC. Like discount_percent, it is negated
    ''' for credit notes, so a 5 percent credit note reads -5.
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_discount_perc As Decimal
        Get
            Return _total_discount_perc
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._total_discount_perc <> value Then
                propchange = True
            End If
            If propchange Then
                _total_discount_perc = value
                PropertyHasChanged("total_discount_perc")
            End If
        End Set
    End Property

    Private _total_discount_line As Decimal
    ''' <summary>
    ''' The value is passed through from TOTAL_DISCOUNT_LINE and negated for credit notes, and no
    ''' other column in the query uses it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_discount_line As Decimal
        Get
            Return _total_discount_line
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._total_discount_line <> value Then
                propchange = True
            End If
            If propchange Then
                _total_discount_line = value
                PropertyHasChanged("total_discount_line")
            End If
        End Set
    End Property

    ''' <summary>
    ''' TOTALEX less the document discount amount, negated for credit notes.
    ''' </summary>
    Private _turnover As Decimal
    ''' <summary>
    ''' With TOTALEX 1000 and discount_amount 50, turnover is 950 on an invoice and -950 on a credit
    ''' note. If either input is NULL, the SQL subtraction yields NULL and the row loads 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property turnover As Decimal
        Get
            Return _turnover
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._turnover <> value Then
                propchange = True
            End If
            If propchange Then
                _turnover = value
                PropertyHasChanged("turnover")
            End If
        End Set
    End Property

    Private _terms As String
    ''' <summary>
    ''' This lookup is two joins deep: the customer's DBMASTER.PAYMENTTERMSNO must match a
    ''' DBPAYMENTTERMS row. Terms is Nothing if the customer is missing or no terms row matches.
    ''' </summary>
    <DataMember()>
    Public Overridable Property terms As String
        Get
            Return _terms
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._terms IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._terms) Then
                propchange = True
            End If
            If propchange Then
                _terms = value
                PropertyHasChanged("terms")
            End If
        End Set
    End Property

    Private _cashclient As Boolean
    ''' <summary>
    ''' The value comes from DBMASTER.CASHCLIENT and is read with GetBoolean, so the reader has to
    ''' be able to return that column as a Boolean.
    ''' </summary>
    <DataMember()>
    Public Overridable Property cashclient As Boolean
        Get
            Return _cashclient
        End Get
        Set(value As Boolean)
            Dim propchange As Boolean = False
            If Me._cashclient <> value Then
                propchange = True
            End If
            If propchange Then
                _cashclient = value
                PropertyHasChanged("cashclient")
            End If
        End Set
    End Property

    Private _branchno As System.Nullable(Of Integer)
    ''' <summary>
    ''' This is the document's own BRANCHNO. It is set even when C_BRANCHES has no matching row and
    ''' branch_name comes back Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property branchno As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim propchange As Boolean = False
            If Not value.HasValue Then
                If Me._branchno.HasValue Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._branchno) Then
                propchange = True
            End If
            If propchange Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    Private _totalex As Decimal
    ''' <summary>
    ''' This is the total before the document discount, negated for credit notes. The query derives
    ''' turnover from it by subtracting discount_amount.
    ''' </summary>
    <DataMember()>
    Public Overridable Property totalex As Decimal
        Get
            Return _totalex
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._totalex <> value Then
                propchange = True
            End If
            If propchange Then
                _totalex = value
                PropertyHasChanged("totalex")
            End If
        End Set
    End Property

    Private _tillno As System.Nullable(Of Integer)
    ''' <summary>
    ''' The value is taken unchanged from TILLNO of either document table and read with GetInt32. It
    ''' keeps its sign on credit notes, because only amounts are negated.
    ''' </summary>
    <DataMember()>
    Public Overridable Property tillno As System.Nullable(Of Integer)
        Get
            Return _tillno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim propchange As Boolean = False
            If Not value.HasValue Then
                If Me._tillno.HasValue Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._tillno) Then
                propchange = True
            End If
            If propchange Then
                _tillno = value
                PropertyHasChanged("tillno")
            End If
        End Set
    End Property

    Private _cust_leadsource_descr As String
    ''' <summary>
    ''' The value is looked up through DBMASTER.LEADSOURCENO into DBLEADSOURCE.DESCRIPTION, and it
    ''' is Nothing when either the customer or the lead-source row is missing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property cust_leadsource_descr As String
        Get
            Return _cust_leadsource_descr
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._cust_leadsource_descr IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._cust_leadsource_descr) Then
                propchange = True
            End If
            If propchange Then
                _cust_leadsource_descr = value
                PropertyHasChanged("cust_leadsource_descr")
            End If
        End Set
    End Property

    Private _cust_salesarea_descr As String
    ''' <summary>
    ''' The value is looked up through DBMASTER.AREANO into DBAREA.DESCRIPTION. As with the lead
    ''' source, a missing link at either step gives Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property cust_salesarea_descr As String
        Get
            Return _cust_salesarea_descr
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._cust_salesarea_descr IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._cust_salesarea_descr) Then
                propchange = True
            End If
            If propchange Then
                _cust_salesarea_descr = value
                PropertyHasChanged("cust_salesarea_descr")
            End If
        End Set
    End Property

    Private _dealer_nametrading As String
    ''' <summary>
    ''' CRMASTER, aliased dealer, is joined on DBMASTER.DEALERNO = CREDITORNO, and its NAMETRADING
    ''' is returned. A customer without a dealer number gives Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dealer_nametrading As String
        Get
            Return _dealer_nametrading
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._dealer_nametrading IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._dealer_nametrading) Then
                propchange = True
            End If
            If propchange Then
                _dealer_nametrading = value
                PropertyHasChanged("dealer_nametrading")
            End If
        End Set
    End Property

    Private _note As String
    ''' <summary>
    ''' The note is taken as is from the document's note column. It is not negated or derived in
    ''' either branch.
    ''' </summary>
    <DataMember()>
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._note IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._note) Then
                propchange = True
            End If
            If propchange Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' For invoices this is cash tendered less change given.
    ''' </summary>
    Private _amount_cash As Decimal
    ''' <summary>
    ''' With 200 tendered, 30 in change and a due of 170, this is 170. On a credit note the raw
    ''' AMOUNT_CASH is negated with no change deducted, so 170 becomes -170.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_cash As Decimal
        Get
            Return _amount_cash
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_cash <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_cash = value
                PropertyHasChanged("amount_cash")
            End If
        End Set
    End Property

    Private _amount_cheque As Decimal
    ''' <summary>
    ''' The invoice cheque amount is multiplied by the due-based sign factor, and the credit-note
    ''' amount by -1.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_cheque As Decimal
        Get
            Return _amount_cheque
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_cheque <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_cheque = value
                PropertyHasChanged("amount_cheque")
            End If
        End Set
    End Property

    Private _amount_debitcard As Decimal
    ''' <summary>
    ''' The debit-card amount is signed like the other payments and also feeds amount_cards together
    ''' with amount_creditcard.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_debitcard As Decimal
        Get
            Return _amount_debitcard
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_debitcard <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_debitcard = value
                PropertyHasChanged("amount_debitcard")
            End If
        End Set
    End Property

    Private _amount_creditcard As Decimal
    ''' <summary>
    ''' The credit-card amount is signed like the other payments, and amount_cards includes it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_creditcard As Decimal
        Get
            Return _amount_creditcard
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_creditcard <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_creditcard = value
                PropertyHasChanged("amount_creditcard")
            End If
        End Set
    End Property

    Private _amount_directbank As Decimal
    ''' <summary>
    ''' The direct-bank amount carries the due-based sign on invoices and is negated on credit
    ''' notes.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_directbank As Decimal
        Get
            Return _amount_directbank
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_directbank <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_directbank = value
                PropertyHasChanged("amount_directbank")
            End If
        End Set
    End Property

    Private _amount_loyalty_currency As Decimal
    ''' <summary>
    ''' Credit notes emit a constant 0 here, so only invoice rows carry a loyalty-currency amount.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_loyalty_currency As Decimal
        Get
            Return _amount_loyalty_currency
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_loyalty_currency <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_loyalty_currency = value
                PropertyHasChanged("amount_loyalty_currency")
            End If
        End Set
    End Property

    Private _amount_onaccount As Decimal
    ''' <summary>
    ''' The on-account amount carries the due-based sign on invoices and is negated on credit notes.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_onaccount As Decimal
        Get
            Return _amount_onaccount
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_onaccount <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_onaccount = value
                PropertyHasChanged("amount_onaccount")
            End If
        End Set
    End Property

    Private _amount_other As Decimal
    ''' <summary>
    ''' The amount for other payment types carries the due-based sign on invoices and is negated on
    ''' credit notes.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_other As Decimal
        Get
            Return _amount_other
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_other <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_other = value
                PropertyHasChanged("amount_other")
            End If
        End Set
    End Property

    Private _amount_voucher As Decimal
    ''' <summary>
    ''' Like amount_loyalty_currency, this is a constant 0 on credit-note rows, so vouchers show up
    ''' only on invoices.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_voucher As Decimal
        Get
            Return _amount_voucher
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_voucher <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_voucher = value
                PropertyHasChanged("amount_voucher")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Debit card plus credit card, carrying the same sign as those two columns.
    ''' </summary>
    Private _amount_cards As Decimal
    ''' <summary>
    ''' Debit 40 and credit 60 give 100 on an invoice with a positive due and -100 on a credit note.
    ''' A NULL in either card column makes the sum NULL, which loads as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property amount_cards As Decimal
        Get
            Return _amount_cards
        End Get
        Set(value As Decimal)
            Dim propchange As Boolean = False
            If Me._amount_cards <> value Then
                propchange = True
            End If
            If propchange Then
                _amount_cards = value
                PropertyHasChanged("amount_cards")
            End If
        End Set
    End Property

    Private _branch_name As String
    ''' <summary>
    ''' The value comes from C_BRANCHES joined on the document's BRANCHNO, and it is Nothing when no
    ''' branch row matches.
    ''' </summary>
    <DataMember()>
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._branch_name IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._branch_name) Then
                propchange = True
            End If
            If propchange Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property

    Private _customer_billing_town As String
    ''' <summary>
    ''' The address row comes from a subquery that takes, with rows 1, one DBMASTERADDRESS row of
    ''' type 1 or 4 for the customer. It has no ORDER BY, so the query does not fix which row a
    ''' customer with several gets. Its city joins to C_TOWN.townno.
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_billing_town As String
        Get
            Return _customer_billing_town
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._customer_billing_town IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._customer_billing_town) Then
                propchange = True
            End If
            If propchange Then
                _customer_billing_town = value
                PropertyHasChanged("customer_billing_town")
            End If
        End Set
    End Property

    Private _customer_billing_province As String
    ''' <summary>
    ''' The province is joined through C_TOWN.provinceno, so it is Nothing whenever the town lookup
    ''' found no row, even if the address exists.
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_billing_province As String
        Get
            Return _customer_billing_province
        End Get
        Set(value As String)
            Dim propchange As Boolean = False
            If value Is Nothing Then
                If Me._customer_billing_province IsNot Nothing Then
                    propchange = True
                End If
            ElseIf Not value.Equals(Me._customer_billing_province) Then
                propchange = True
            End If
            If propchange Then
                _customer_billing_province = value
                PropertyHasChanged("customer_billing_province")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always False for credit notes. For invoices it is True only when a recurring invoice number
    ''' is present.
    ''' </summary>
    Private _is_recurring As Boolean
    ''' <summary>
    ''' The query sends 1 or 0, and both load paths convert it to True or False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_recurring As Boolean
        Get
            Return _is_recurring
        End Get
        Set(value As Boolean)
            Dim propchange As Boolean = False
            If Me._is_recurring <> value Then
                propchange = True
            End If
            If propchange Then
                _is_recurring = value
                PropertyHasChanged("is_recurring")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A name-to-type map of all 41 columns. Keys have to match the property names, the query
    ''' aliases and the keys read by the load methods. The capacity of 41 equals the number of
    ''' entries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The dictionary is built anew on each call, so callers always get their own copy. The
        ' Nullable entries are custno, docno, docdate, transactiondate, branchno and tillno, the
        ' only columns that can hold an empty value after loading.
        Dim temp As New Dictionary(Of String, Type)(41)
        temp("custno") = GetType(System.Nullable(Of Integer))
        temp("modu") = GetType(String)
        temp("docno") = GetType(System.Nullable(Of Integer))
        temp("docdate") = GetType(System.Nullable(Of Date))
        temp("transactiondate") = GetType(System.Nullable(Of Date))
        ' The Decimal entries are plain Decimal rather than Nullable because both load methods
        ' turn a NULL into 0.
        temp("totalinc") = GetType(Decimal)
        temp("paytype") = GetType(String)
        temp("dbcode") = GetType(String)
        temp("name") = GetType(String)
        ' selected is listed as Boolean even though the SQL produces an integer for it, and the
        ' same holds for is_recurring. The load methods do the conversion.
        temp("selected") = GetType(Boolean)
        temp("empcode") = GetType(String)
        temp("discount_amount") = GetType(Decimal)
        temp("discount_percent") = GetType(Decimal)
        temp("due") = GetType(Decimal)
        temp("total_discount_amt") = GetType(Decimal)
        temp("total_discount_perc") = GetType(Decimal)
        temp("total_discount_line") = GetType(Decimal)
        temp("turnover") = GetType(Decimal)
        temp("terms") = GetType(String)
        temp("cashclient") = GetType(Boolean)
        temp("branchno") = GetType(System.Nullable(Of Integer))
        temp("totalex") = GetType(Decimal)
        temp("tillno") = GetType(System.Nullable(Of Integer))
        temp("cust_leadsource_descr") = GetType(String)
        temp("cust_salesarea_descr") = GetType(String)
        temp("dealer_nametrading") = GetType(String)
        temp("note") = GetType(String)
        temp("amount_cash") = GetType(Decimal)
        temp("amount_cheque") = GetType(Decimal)
        temp("amount_debitcard") = GetType(Decimal)
        temp("amount_creditcard") = GetType(Decimal)
        temp("amount_directbank") = GetType(Decimal)
        temp("amount_loyalty_currency") = GetType(Decimal)
        temp("amount_onaccount") = GetType(Decimal)
        temp("amount_other") = GetType(Decimal)
        temp("amount_voucher") = GetType(Decimal)
        temp("amount_cards") = GetType(Decimal)
        temp("branch_name") = GetType(String)
        temp("customer_billing_town") = GetType(String)
        temp("customer_billing_province") = GetType(String)
        ' is_recurring is the 41st entry. A new column needs a line here, a block in both load
        ' methods, a line in _ToDictionary, and matching edits to both SQL texts and to the
        ' capacity of 41.
        temp("is_recurring") = GetType(Boolean)
        Return temp
    End Function


    ''' <summary>
    ''' Writes the backing fields directly, so loading raises no PropertyHasChanged. Keys absent
    ''' from dict leave their field untouched. DBNull.Value clears the field.
    ''' </summary>
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' dict is only read. A key it lacks is not an error; that field simply keeps its current
        ' value, so a partial dictionary updates part of the row.
        Dim temp As Object = Nothing
        ' temp is reused for every lookup. Each TryGetValue overwrites it, and it is only read
        ' when the key was found.
        If dict.TryGetValue("custno", temp) Then
            If temp Is System.DBNull.Value Then
                _custno = Nothing
            Else
                ' A boxed Integer converts into Nullable(Of Integer). A Nothing stored by
                ' _ToDictionary for an empty field reaches here as Nothing, not DBNull, and
                ' converts back to an empty nullable, so a round trip keeps it empty.
                Me._custno = CType(temp, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("modu", temp) Then
            If temp Is System.DBNull.Value Then
                _modu = Nothing
            Else
                ' CType from Object follows Visual Basic conversion rules, so a non-string value
                ' under this key is turned into its text rather than being rejected.
                _modu = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("docno", temp) Then
            If temp Is System.DBNull.Value Then
                _docno = Nothing
            Else
                Me._docno = CType(temp, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("docdate", temp) Then
            If temp Is System.DBNull.Value Then
                _docdate = Nothing
            Else
                Me._docdate = CType(temp, Global.System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("transactiondate", temp) Then
            If temp Is System.DBNull.Value Then
                _transactiondate = Nothing
            Else
                Me._transactiondate = CType(temp, Global.System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("totalinc", temp) Then
            If temp Is System.DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a NULL total loads as 0 rather than
                ' as missing.
                _totalinc = Nothing
            Else
                ' If a value cannot be converted, CType throws InvalidCastException. Fields
                ' handled earlier in this method are already overwritten, and those after it keep
                ' their old values.
                _totalinc = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("paytype", temp) Then
            If temp Is System.DBNull.Value Then
                _paytype = Nothing
            Else
                _paytype = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("dbcode", temp) Then
            If temp Is System.DBNull.Value Then
                _dbcode = Nothing
            Else
                _dbcode = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("name", temp) Then
            If temp Is System.DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("selected", temp) Then
            If temp Is System.DBNull.Value Then
                ' Assigning Nothing to a Boolean stores False.
                _selected = Nothing
            Else
                ' Under Visual Basic conversion rules an Integer 1 converts to True and 0 to
                ' False, so integer flags from a dictionary load like the reader's values.
                _selected = CType(temp, Boolean)
            End If
        End If
        If dict.TryGetValue("empcode", temp) Then
            If temp Is System.DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("discount_amount", temp) Then
            If temp Is System.DBNull.Value Then
                _discount_amount = Nothing
            Else
                _discount_amount = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("discount_percent", temp) Then
            If temp Is System.DBNull.Value Then
                _discount_percent = Nothing
            Else
                _discount_percent = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("due", temp) Then
            If temp Is System.DBNull.Value Then
                _due = Nothing
            Else
                _due = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("total_discount_amt", temp) Then
            If temp Is System.DBNull.Value Then
                _total_discount_amt = Nothing
            Else
                _total_discount_amt = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("total_discount_perc", temp) Then
            If temp Is System.DBNull.Value Then
                _total_discount_perc = Nothing
            Else
                _total_discount_perc = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("total_discount_line", temp) Then
            If temp Is System.DBNull.Value Then
                _total_discount_line = Nothing
            Else
                _total_discount_line = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("turnover", temp) Then
            If temp Is System.DBNull.Value Then
                _turnover = Nothing
            Else
                _turnover = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("terms", temp) Then
            If temp Is System.DBNull.Value Then
                _terms = Nothing
            Else
                _terms = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("cashclient", temp) Then
            If temp Is System.DBNull.Value Then
                _cashclient = Nothing
            Else
                _cashclient = CType(temp, Boolean)
            End If
        End If
        If dict.TryGetValue("branchno", temp) Then
            If temp Is System.DBNull.Value Then
                _branchno = Nothing
            Else
                Me._branchno = CType(temp, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("totalex", temp) Then
            If temp Is System.DBNull.Value Then
                _totalex = Nothing
            Else
                _totalex = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("tillno", temp) Then
            If temp Is System.DBNull.Value Then
                _tillno = Nothing
            Else
                Me._tillno = CType(temp, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("cust_leadsource_descr", temp) Then
            If temp Is System.DBNull.Value Then
                _cust_leadsource_descr = Nothing
            Else
                _cust_leadsource_descr = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("cust_salesarea_descr", temp) Then
            If temp Is System.DBNull.Value Then
                _cust_salesarea_descr = Nothing
            Else
                _cust_salesarea_descr = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("dealer_nametrading", temp) Then
            If temp Is System.DBNull.Value Then
                _dealer_nametrading = Nothing
            Else
                _dealer_nametrading = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("note", temp) Then
            If temp Is System.DBNull.Value Then
                _note = Nothing
            Else
                _note = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("amount_cash", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_cash = Nothing
            Else
                _amount_cash = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_cheque", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_cheque = Nothing
            Else
                _amount_cheque = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_debitcard", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_debitcard = Nothing
            Else
                _amount_debitcard = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_creditcard", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_creditcard = Nothing
            Else
                _amount_creditcard = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_directbank", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_directbank = Nothing
            Else
                _amount_directbank = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_loyalty_currency", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_loyalty_currency = Nothing
            Else
                _amount_loyalty_currency = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_onaccount", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_onaccount = Nothing
            Else
                _amount_onaccount = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_other", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_other = Nothing
            Else
                _amount_other = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_voucher", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_voucher = Nothing
            Else
                _amount_voucher = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_cards", temp) Then
            If temp Is System.DBNull.Value Then
                _amount_cards = Nothing
            Else
                _amount_cards = CType(temp, Decimal)
            End If
        End If
        If dict.TryGetValue("branch_name", temp) Then
            If temp Is System.DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("customer_billing_town", temp) Then
            If temp Is System.DBNull.Value Then
                _customer_billing_town = Nothing
            Else
                _customer_billing_town = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("customer_billing_province", temp) Then
            If temp Is System.DBNull.Value Then
                _customer_billing_province = Nothing
            Else
                _customer_billing_province = CType(temp, String)
            End If
        End If
        If dict.TryGetValue("is_recurring", temp) Then
            If temp Is System.DBNull.Value Then
                _is_recurring = Nothing
            Else
                ' Each block touches only its own field, so the order of these blocks does not
                ' matter. It only has to cover every key that _Fields lists.
                _is_recurring = CType(temp, Boolean)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Always writes all 41 keys. An empty nullable field is boxed as Nothing, not DBNull.Value, so
    ''' a dictionary built here never holds DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The dictionary is new on each call, so later changes to it do not touch this object.
        ' Decimal and Boolean fields always produce a value, for example 0 for a totalinc that was
        ' never loaded.
        Dim temp As New Dictionary(Of String, Object)(41)
        temp("custno") = _custno
        temp("modu") = _modu
        ' A filled Nullable boxes as a plain Integer or Date, not as a Nullable, which is the form
        ' _FromDictionary converts back.
        temp("docno") = _docno
        temp("docdate") = _docdate
        temp("transactiondate") = _transactiondate
        temp("totalinc") = _totalinc
        temp("paytype") = _paytype
        temp("dbcode") = _dbcode
        temp("name") = _name
        ' selected and is_recurring go out as Boolean values, not as the integers the query
        ' produced.
        temp("selected") = _selected
        temp("empcode") = _empcode
        temp("discount_amount") = _discount_amount
        temp("discount_percent") = _discount_percent
        temp("due") = _due
        temp("total_discount_amt") = _total_discount_amt
        temp("total_discount_perc") = _total_discount_perc
        temp("total_discount_line") = _total_discount_line
        temp("turnover") = _turnover
        temp("terms") = _terms
        temp("cashclient") = _cashclient
        temp("branchno") = _branchno
        temp("totalex") = _totalex
        temp("tillno") = _tillno
        temp("cust_leadsource_descr") = _cust_leadsource_descr
        temp("cust_salesarea_descr") = _cust_salesarea_descr
        temp("dealer_nametrading") = _dealer_nametrading
        temp("note") = _note
        temp("amount_cash") = _amount_cash
        temp("amount_cheque") = _amount_cheque
        temp("amount_debitcard") = _amount_debitcard
        temp("amount_creditcard") = _amount_creditcard
        temp("amount_directbank") = _amount_directbank
        temp("amount_loyalty_currency") = _amount_loyalty_currency
        temp("amount_onaccount") = _amount_onaccount
        temp("amount_other") = _amount_other
        temp("amount_voucher") = _amount_voucher
        temp("amount_cards") = _amount_cards
        temp("branch_name") = _branch_name
        temp("customer_billing_town") = _customer_billing_town
        temp("customer_billing_province") = _customer_billing_province
        temp("is_recurring") = _is_recurring
        Return temp
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column missing from it is skipped, and its
    ''' field keeps its earlier value. Fields are set directly, so no change notifications are
    ''' raised.
    ''' </summary>
    Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' tempidx is overwritten by each TryGetValue. The reader must already be on a row, because
        ' every Get call below reads the current row at the ordinal that colidx supplies.
        Dim tempidx As Integer = 0
        ' These keys are lower case, while Firebird reports unquoted aliases such as PAYTYPE in
        ' upper case. The names in colidx have to match these keys.
        If colidx.TryGetValue("custno", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _custno = Nothing
            Else
                ' The typed getters here must agree with the types listed in _Fields. GetInt32
                ' expects an integer column.
                _custno = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("modu", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _modu = Nothing
            Else
                ' modu is a string literal in both UNION branches, 'INV' or 'CRN', so the IsDBNull
                ' branch above never fires for query rows.
                _modu = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("docno", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _docno = Nothing
            Else
                ' docno is read as Int32. If INVOICENO or CREDITNOTENO were a wider integer type,
                ' this getter would have to change along with the Integer type in _Fields.
                _docno = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("docdate", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _docdate = Nothing
            Else
                ' A NULL INVOICEDATE or CREDITNOTEDATE loads here as an empty docdate rather than
                ' as a default date.
                _docdate = reader.GetDateTime(tempidx)
            End If
        End If
        If colidx.TryGetValue("transactiondate", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _transactiondate = Nothing
            Else
                _transactiondate = reader.GetDateTime(tempidx)
            End If
        End If
        If colidx.TryGetValue("totalinc", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                ' A NULL from the database loads as 0, so a document without TOTALINC adds 0 to
                ' any total.
                _totalinc = Nothing
            Else
                _totalinc = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("paytype", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _paytype = Nothing
            Else
                ' The CASE always yields one of three texts, so paytype is never NULL in query
                ' rows.
                _paytype = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("dbcode", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _dbcode = Nothing
            Else
                ' DBCODE is NULL whenever the outer join to DBMASTER finds no customer, and the
                ' field is then Nothing.
                _dbcode = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("name", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _name = Nothing
            Else
                _name = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("selected", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _selected = Nothing
            Else
                ' The query sends selected as the integer 0, so this read relies on GetBoolean
                ' accepting an integer column.
                _selected = reader.GetBoolean(tempidx)
            End If
        End If
        If colidx.TryGetValue("empcode", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("discount_amount", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _discount_amount = Nothing
            Else
                _discount_amount = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("discount_percent", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _discount_percent = Nothing
            Else
                _discount_percent = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("due", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _due = Nothing
            Else
                ' If DUE is NULL, the invoice sign test DUE>0 is not true, so iif takes the -1
                ' branch for every payment column in that row, while due itself loads as 0.
                _due = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("total_discount_amt", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _total_discount_amt = Nothing
            Else
                _total_discount_amt = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("total_discount_perc", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _total_discount_perc = Nothing
            Else
                _total_discount_perc = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("total_discount_line", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _total_discount_line = Nothing
            Else
                _total_discount_line = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("turnover", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _turnover = Nothing
            Else
                ' turnover is computed in SQL, so it can differ from totalex minus discount_amount
                ' only where a NULL made the whole expression NULL.
                _turnover = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("terms", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _terms = Nothing
            Else
                ' The terms name comes from a two-step join and is Nothing whenever either step
                ' finds no row.
                _terms = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("cashclient", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                ' cashclient is NULL whenever the customer join finds no row, and it then loads as
                ' False.
                _cashclient = Nothing
            Else
                _cashclient = reader.GetBoolean(tempidx)
            End If
        End If
        If colidx.TryGetValue("branchno", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _branchno = Nothing
            Else
                ' branchno is read as Int32 from the document table, independent of whether
                ' branch_name was found.
                _branchno = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("totalex", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _totalex = Nothing
            Else
                ' totalex is negated for credit notes, like turnover, so the two keep the same
                ' sign in each row.
                _totalex = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("tillno", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _tillno = Nothing
            Else
                ' tillno is read as Int32, and a NULL till loads as an empty value rather than 0.
                _tillno = reader.GetInt32(tempidx)
            End If
        End If
        If colidx.TryGetValue("cust_leadsource_descr", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _cust_leadsource_descr = Nothing
            Else
                _cust_leadsource_descr = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("cust_salesarea_descr", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _cust_salesarea_descr = Nothing
            Else
                _cust_salesarea_descr = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("dealer_nametrading", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _dealer_nametrading = Nothing
            Else
                _dealer_nametrading = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("note", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _note = Nothing
            Else
                _note = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_cash", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_cash = Nothing
            Else
                ' On invoices a NULL CHANGE makes the whole cash expression NULL, so the row loads
                ' 0 even when cash was tendered.
                _amount_cash = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_cheque", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_cheque = Nothing
            Else
                _amount_cheque = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_debitcard", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_debitcard = Nothing
            Else
                _amount_debitcard = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_creditcard", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_creditcard = Nothing
            Else
                _amount_creditcard = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_directbank", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_directbank = Nothing
            Else
                _amount_directbank = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_loyalty_currency", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_loyalty_currency = Nothing
            Else
                ' Credit-note rows always read 0 here, because that branch selects a literal
                ' instead of a column.
                _amount_loyalty_currency = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_onaccount", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_onaccount = Nothing
            Else
                _amount_onaccount = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_other", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_other = Nothing
            Else
                _amount_other = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_voucher", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_voucher = Nothing
            Else
                _amount_voucher = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("amount_cards", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _amount_cards = Nothing
            Else
                ' amount_cards is computed in SQL, not from the two fields above, so it can be 0
                ' while one card field is nonzero only if the other card column was NULL.
                _amount_cards = reader.GetDecimal(tempidx)
            End If
        End If
        If colidx.TryGetValue("branch_name", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("customer_billing_town", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _customer_billing_town = Nothing
            Else
                ' The town is NULL when no address of type 1 or 4 exists, because the subquery
                ' then returns no addressno and the join finds nothing.
                _customer_billing_town = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("customer_billing_province", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _customer_billing_province = Nothing
            Else
                ' The province depends on the town row, so it can be Nothing while
                ' customer_billing_town is filled only when C_TOWN.provinceno matches no province.
                _customer_billing_province = reader.GetString(tempidx)
            End If
        End If
        If colidx.TryGetValue("is_recurring", tempidx) Then
            If reader.IsDBNull(tempidx) Then
                _is_recurring = Nothing
            Else
                ' The query sends is_recurring as the integer 0 or 1, so this read relies on
                ' GetBoolean accepting an integer column.
                _is_recurring = reader.GetBoolean(tempidx)
            End If
        End If

    End Sub

    ''' <summary>
    ''' There is no WHERE or ORDER BY, so every invoice and credit note is returned in no order that
    ''' the statement fixes. UNION removes duplicate rows, and because modu differs between branches
    ''' an invoice never merges with a credit note. Two rows within one branch that match in all 41
    ''' columns would still become one.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Invoices and credit notes are merged with UNION. Both SELECT lists must keep the
            ' same number, order and types of columns. The result takes its column names from the
            ' invoice branch only, which is why the credit-note branch can leave most columns
            ' without an alias.
            Return <sql><![CDATA[SELECT
  INV_INVOICE.CUSTNO,   
  'INV' as modu,
  INV_INVOICE.INVOICENO  as docno,
  INV_INVOICE.INVOICEDATE  as docdate,
  INV_INVOICE.TRANSACTIONDATE,
  INV_INVOICE.TOTALINC,
  CASE WHEN INV_INVOICE.INVOICETYPE = 'C' THEN 'Cash' WHEN INV_INVOICE.INVOICETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS PAYTYPE,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  0 as selected,
  EMPREP.EMPCODE,
  INV_INVOICE.DISCOUNT_AMOUNT,
  INV_INVOICE.DISCOUNT_PERCENT,
  INV_INVOICE.due,
  INV_INVOICE.TOTAL_DISCOUNT_AMT,
  INV_INVOICE.TOTAL_DISCOUNT_PERC,
  INV_INVOICE.TOTAL_DISCOUNT_LINE,
  INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount as turnover,
  DBPAYMENTTERMS.NAME AS terms,
  DBMASTER.CASHCLIENT,
  INV_INVOICE.BRANCHNO,
  INV_INVOICE.TOTALEX,
  INV_INVOICE.TILLNO,
  DBLEADSOURCE.DESCRIPTION AS cust_leadsource_descr,
  DBAREA.DESCRIPTION AS cust_salesarea_descr,
  dealer.NAMETRADING AS dealer_nametrading,
  inv_invoice.note,
  (INV_INVOICE.AMOUNT_CASH-INV_INVOICE.CHANGE) * iif(INV_INVOICE.DUE>0,1,-1) as amount_cash,
  INV_INVOICE.AMOUNT_CHEQUE * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_CHEQUE,
  INV_INVOICE.AMOUNT_DEBITCARD * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_DEBITCARD,
  INV_INVOICE.AMOUNT_CREDITCARD * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_CREDITCARD,
  INV_INVOICE.AMOUNT_DIRECTBANK * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_DIRECTBANK,
  INV_INVOICE.AMOUNT_LOYALTY_CURRENCY * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_LOYALTY_CURRENCY,
  INV_INVOICE.AMOUNT_ONACCOUNT * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_ONACCOUNT,
  INV_INVOICE.AMOUNT_OTHER * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_OTHER,
  INV_INVOICE.AMOUNT_VOUCHER * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_VOUCHER,
  (AMOUNT_DEBITCARD+AMOUNT_CREDITCARD) * iif(INV_INVOICE.DUE>0,1,-1) as amount_cards,
  C_BRANCHES.BRANCH_NAME,
  C_TOWN.town as customer_billing_town,
  C_PROVINCE.province as customer_billing_province,
  (iif(INV_INVOICE.RECURINVOICENO is null,0,1)) as is_recurring       
FROM
  INV_INVOICE
  LEFT OUTER JOIN DBMASTER ON INV_INVOICE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON INV_INVOICE.REPNO = EMPREP.EMPNO 
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  left join C_BRANCHES on INV_INVOICE.BRANCHNO = C_BRANCHES.BRANCHNO     
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  left join C_TOWN on C_TOWN.townno =DBMASTERADDRESS.city
  left join C_PROVINCE on C_PROVINCE.provinceno = c_town.provinceno 
union
SELECT
  INV_CREDITNOTE.CUSTNO,   
  'CRN' as modu,
  INV_CREDITNOTE.CREDITNOTENO as docno,
  INV_CREDITNOTE.CREDITNOTEDATE as docdate,
  INV_CREDITNOTE.TRANSACTIONDATE,
  INV_CREDITNOTE.TOTALINC *-1,
  CASE WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'C' THEN 'Cash' WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS PAYTYPE,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  0 as selected,
  EMPREP.EMPCODE,
  INV_CREDITNOTE.DISCOUNT_AMOUNT *-1,
  INV_CREDITNOTE.DISCOUNT_PERCENT *-1,
  INV_CREDITNOTE.due *-1,
  INV_CREDITNOTE.TOTAL_DISCOUNT_AMT *-1,
  INV_CREDITNOTE.TOTAL_DISCOUNT_PERC *-1,
  INV_CREDITNOTE.TOTAL_DISCOUNT_LINE *-1,
  (INV_CREDITNOTE.TOTALEX - INV_CREDITNOTE.discount_amount) *-1 as turnover,
  DBPAYMENTTERMS.NAME AS terms,
  DBMASTER.CASHCLIENT,
  INV_CREDITNOTE.BRANCHNO,
  INV_CREDITNOTE.TOTALEX *-1,
  INV_CREDITNOTE.TILLNO,
  DBLEADSOURCE.DESCRIPTION AS cust_leadsource_descr,
  DBAREA.DESCRIPTION AS cust_salesarea_descr,
  dealer.NAMETRADING AS dealer_nametrading,
  INV_CREDITNOTE.note,
  AMOUNT_CASH *-1,
  AMOUNT_CHEQUE *-1,
  AMOUNT_DEBITCARD *-1,
  AMOUNT_CREDITCARD *-1,
  AMOUNT_DIRECTBANK *-1,   
  0 as AMOUNT_LOYALTY_CURRENCY,
  AMOUNT_ONACCOUNT *-1,
  AMOUNT_OTHER *-1,
  0 as AMOUNT_VOUCHER,
  (AMOUNT_DEBITCARD+AMOUNT_CREDITCARD) *-1 as amount_cards,
  C_BRANCHES.BRANCH_NAME,
  C_TOWN.town as customer_billing_town,
  C_PROVINCE.province as customer_billing_province,
  0 as is_recurring                   
FROM
  INV_CREDITNOTE
  LEFT OUTER JOIN DBMASTER ON INV_CREDITNOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON INV_CREDITNOTE.EMPNO = EMPREP.EMPNO 
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  left join C_BRANCHES on INV_CREDITNOTE.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  left join C_TOWN on C_TOWN.townno =DBMASTERADDRESS.city 
  left join C_PROVINCE on C_PROVINCE.provinceno = c_town.provinceno     ]]></sql>.Value
        End Get
    End Property


    ''' <summary>
    ''' The statement returns one row with one column holding the number of merged rows, taken over
    ''' the same unfiltered data that __SQL_Select_All reads.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' This wraps the same query as __SQL_Select_All in a derived table. The two texts must
            ' be edited together, or counts and rows will disagree. The count is taken after UNION
            ' has removed duplicate rows.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  INV_INVOICE.CUSTNO,   
  'INV' as modu,
  INV_INVOICE.INVOICENO  as docno,
  INV_INVOICE.INVOICEDATE  as docdate,
  INV_INVOICE.TRANSACTIONDATE,
  INV_INVOICE.TOTALINC,
  CASE WHEN INV_INVOICE.INVOICETYPE = 'C' THEN 'Cash' WHEN INV_INVOICE.INVOICETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS PAYTYPE,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  0 as selected,
  EMPREP.EMPCODE,
  INV_INVOICE.DISCOUNT_AMOUNT,
  INV_INVOICE.DISCOUNT_PERCENT,
  INV_INVOICE.due,
  INV_INVOICE.TOTAL_DISCOUNT_AMT,
  INV_INVOICE.TOTAL_DISCOUNT_PERC,
  INV_INVOICE.TOTAL_DISCOUNT_LINE,
  INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount as turnover,
  DBPAYMENTTERMS.NAME AS terms,
  DBMASTER.CASHCLIENT,
  INV_INVOICE.BRANCHNO,
  INV_INVOICE.TOTALEX,
  INV_INVOICE.TILLNO,
  DBLEADSOURCE.DESCRIPTION AS cust_leadsource_descr,
  DBAREA.DESCRIPTION AS cust_salesarea_descr,
  dealer.NAMETRADING AS dealer_nametrading,
  inv_invoice.note,
  (INV_INVOICE.AMOUNT_CASH-INV_INVOICE.CHANGE) * iif(INV_INVOICE.DUE>0,1,-1) as amount_cash,
  INV_INVOICE.AMOUNT_CHEQUE * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_CHEQUE,
  INV_INVOICE.AMOUNT_DEBITCARD * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_DEBITCARD,
  INV_INVOICE.AMOUNT_CREDITCARD * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_CREDITCARD,
  INV_INVOICE.AMOUNT_DIRECTBANK * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_DIRECTBANK,
  INV_INVOICE.AMOUNT_LOYALTY_CURRENCY * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_LOYALTY_CURRENCY,
  INV_INVOICE.AMOUNT_ONACCOUNT * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_ONACCOUNT,
  INV_INVOICE.AMOUNT_OTHER * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_OTHER,
  INV_INVOICE.AMOUNT_VOUCHER * iif(INV_INVOICE.DUE>0,1,-1) as AMOUNT_VOUCHER,
  (AMOUNT_DEBITCARD+AMOUNT_CREDITCARD) * iif(INV_INVOICE.DUE>0,1,-1) as amount_cards,
  C_BRANCHES.BRANCH_NAME,
  C_TOWN.town as customer_billing_town,
  C_PROVINCE.province as customer_billing_province,
  (iif(INV_INVOICE.RECURINVOICENO is null,0,1)) as is_recurring       
FROM
  INV_INVOICE
  LEFT OUTER JOIN DBMASTER ON INV_INVOICE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON INV_INVOICE.REPNO = EMPREP.EMPNO 
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  left join C_BRANCHES on INV_INVOICE.BRANCHNO = C_BRANCHES.BRANCHNO     
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  left join C_TOWN on C_TOWN.townno =DBMASTERADDRESS.city
  left join C_PROVINCE on C_PROVINCE.provinceno = c_town.provinceno 
union
SELECT
  INV_CREDITNOTE.CUSTNO,   
  'CRN' as modu,
  INV_CREDITNOTE.CREDITNOTENO as docno,
  INV_CREDITNOTE.CREDITNOTEDATE as docdate,
  INV_CREDITNOTE.TRANSACTIONDATE,
  INV_CREDITNOTE.TOTALINC *-1,
  CASE WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'C' THEN 'Cash' WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS PAYTYPE,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  0 as selected,
  EMPREP.EMPCODE,
  INV_CREDITNOTE.DISCOUNT_AMOUNT *-1,
  INV_CREDITNOTE.DISCOUNT_PERCENT *-1,
  INV_CREDITNOTE.due *-1,
  INV_CREDITNOTE.TOTAL_DISCOUNT_AMT *-1,
  INV_CREDITNOTE.TOTAL_DISCOUNT_PERC *-1,
  INV_CREDITNOTE.TOTAL_DISCOUNT_LINE *-1,
  (INV_CREDITNOTE.TOTALEX - INV_CREDITNOTE.discount_amount) *-1 as turnover,
  DBPAYMENTTERMS.NAME AS terms,
  DBMASTER.CASHCLIENT,
  INV_CREDITNOTE.BRANCHNO,
  INV_CREDITNOTE.TOTALEX *-1,
  INV_CREDITNOTE.TILLNO,
  DBLEADSOURCE.DESCRIPTION AS cust_leadsource_descr,
  DBAREA.DESCRIPTION AS cust_salesarea_descr,
  dealer.NAMETRADING AS dealer_nametrading,
  INV_CREDITNOTE.note,
  AMOUNT_CASH *-1,
  AMOUNT_CHEQUE *-1,
  AMOUNT_DEBITCARD *-1,
  AMOUNT_CREDITCARD *-1,
  AMOUNT_DIRECTBANK *-1,   
  0 as AMOUNT_LOYALTY_CURRENCY,
  AMOUNT_ONACCOUNT *-1,
  AMOUNT_OTHER *-1,
  0 as AMOUNT_VOUCHER,
  (AMOUNT_DEBITCARD+AMOUNT_CREDITCARD) *-1 as amount_cards,
  C_BRANCHES.BRANCH_NAME,
  C_TOWN.town as customer_billing_town,
  C_PROVINCE.province as customer_billing_province,
  0 as is_recurring                   
FROM
  INV_CREDITNOTE
  LEFT OUTER JOIN DBMASTER ON INV_CREDITNOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON INV_CREDITNOTE.EMPNO = EMPREP.EMPNO 
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  left join C_BRANCHES on INV_CREDITNOTE.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  left join C_TOWN on C_TOWN.townno =DBMASTERADDRESS.city 
  left join C_PROVINCE on C_PROVINCE.provinceno = c_town.provinceno     )]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
