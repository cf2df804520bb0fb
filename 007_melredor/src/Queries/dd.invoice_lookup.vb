' Represents one row of an invoice listing that joins each INV_INVOICE row with its customer, the
' customer's paying account, three employee roles, a branch, a warehouse, a currency and several
' customer lookup tables, and carries that row between a data reader, a dictionary and
' change-notifying properties. __SQL_Select_All gives the select text, and __SQL_Count_All counts
' rows over the same joins. _FromSQLReader takes a reader plus a map from property names to column
' ordinals and writes the private fields, while _FromDictionary and _ToDictionary move the same 50
' keys in and out and _Fields lists the declared type of each key. The loaders write fields with
' no notification, whereas every property setter compares against the stored field and calls
' PropertyHasChanged with its own name only when the value differs. Because loads and sets take
' separate paths, a reload can change every field without raising a single notification.
Imports System
Imports System.Linq
Imports System.Collections.Generic
Imports System.Data
Imports System.Runtime.Serialization
Imports FirebirdSql.Data.FirebirdClient
Imports Newtonsoft.Json
Imports BackendServiceClient

Namespace Queries

    ''' <summary>
    ''' A read-only row of the invoice lookup query. __table and __primarykey return Nothing and
    ''' __pkcolname returns an empty string, so this class names no table or key column to write to.
    ''' The loaders shown fill it from a query reader or from a dictionary.
    ''' </summary>
    Public Class invoice_lookup
        Inherits DDBaseGeneric(Of invoice_lookup)

#Region " Fields "

        ''' <summary>
        ''' Both loaders write these fields directly, bypassing the setters. Only the properties
        ''' raise change notifications.
        ''' </summary>
        Private _custno As Nullable(Of Integer)
        ''' <summary>
        ''' Every field starts at its type's default on a new instance: Nothing for the Nullable and
        ''' String fields, 0 for Decimal, False for Boolean and Date.MinValue for _editdate. A key
        ''' missing from the dictionary or column map leaves that default, or the last loaded value,
        ''' in place.
        ''' </summary>
        Private _invoiceno As Nullable(Of Integer)
        ''' <summary>
        ''' Read as is from INV_INVOICE.INVOICEAMT. This class never combines it with _totalinc,
        ''' _totalex or the discount fields, so any relation between those amounts holds only as far
        ''' as the database row held it.
        ''' </summary>
        Private _invoiceamt As Decimal
        ''' <summary>
        ''' Nullable, so a NULL INVOICEDATE survives a load as Nothing and goes back out of
        ''' _ToDictionary as Nothing rather than as a date.
        ''' </summary>
        Private _invoicedate As Nullable(Of Date)
        ''' <summary>
        ''' Loaded separately from _invoicedate. Nothing in this class derives one date from the
        ''' other or checks their order.
        ''' </summary>
        Private _transactiondate As Nullable(Of Date)
        Private _totalinc As Decimal
        ''' <summary>
        ''' Holds the raw INVOICETYPE code, while _invtype holds the label the select derives from
        ''' it. The two are loaded from separate result columns and set by separate properties, so
        ''' setting one leaves the other as it was.
        ''' </summary>
        Private _invoicetype As String
        ''' <summary>
        ''' Only a load from the select limits this to the CASE labels. A dictionary load or a
        ''' property set can store any text, including Nothing.
        ''' </summary>
        Private _invtype As String
        Private _orderno As String
        Private _dbcode As String
        Private _name As String
        Private _recurinvoiceno As Nullable(Of Integer)
        ''' <summary>
        ''' Filled from the select's computed can_email column rather than from any INV_INVOICE
        ''' column, so its meaning depends entirely on the contact subquery in __SQL_Select_All.
        ''' </summary>
        Private _can_email As Boolean
        ''' <summary>
        ''' Has no table column behind it. The select returns a constant for it, so after a load it
        ''' reflects nothing stored for the invoice, only what was set on this object since.
        ''' </summary>
        Private _selected As Boolean
        Private _quoteno As Nullable(Of Integer)
        Private _jobcardno As Nullable(Of Integer)
        Private _empcode As String
        ''' <summary>
        ''' _discount_amount also feeds the turnover expression in the select. Setting
        ''' discount_amount changes only this field, and _turnover keeps the value the database
        ''' computed at load time.
        ''' </summary>
        Private _discount_amount As Decimal
        Private _discount_percent As Decimal
        ''' <summary>
        ''' The only Date field that is not Nullable, so it cannot hold an absent value.
        ''' </summary>
        Private _editdate As Date
        ''' <summary>
        ''' Loaded from inv_invoice.due. No code here derives it from _totalinc, the discounts or
        ''' _is_paid.
        ''' </summary>
        Private _due As Decimal
        ''' <summary>
        ''' The three _total_discount fields are read side by side from INV_INVOICE and never
        ''' combined in this class. None of them enters the turnover expression, which subtracts
        ''' DISCOUNT_AMOUNT only.
        ''' </summary>
        Private _total_discount_amt As Decimal
        Private _total_discount_perc As Decimal
        Private _total_discount_line As Decimal
        ''' <summary>
        ''' Holds a value computed by the database, not by this class. A dictionary load takes
        ''' whatever number the dictionary supplies, even one that does not equal totalex minus
        ''' discount_amount.
        ''' </summary>
        Private _turnover As Decimal
        Private _due_date As Nullable(Of Date)
        ''' <summary>
        ''' Kept apart from _pay_date and _due. Nothing here derives it from either of them or
        ''' checks them against it.
        ''' </summary>
        Private _is_paid As Boolean
        Private _pay_date As Nullable(Of Date)
        Private _sent_email_date As Nullable(Of Date)
        Private _terms As String
        Private _cashclient As Boolean
        Private _salesorderno As Nullable(Of Integer)
        Private _branchno As Nullable(Of Integer)
        ''' <summary>
        ''' Read from its own result column even though the select also uses TOTALEX inside
        ''' turnover, so after a load from the select both start from the same row value.
        ''' </summary>
        Private _totalex As Decimal
        Private _tillno As Nullable(Of Integer)
        Private _cust_leadsource_descr As String
        Private _cust_salesarea_descr As String
        Private _dealer_nametrading As String
        Private _note As String
        Private _warehouse_name As String
        Private _branch_name As String
        Private _currencyname As String
        Private _iso_currency_code As String
        ''' <summary>
        ''' Set independently of _name, even when _name was filled from this same CUSTOMER_NAME
        ''' through the select's coalesce. Setting customer_name later does not change name, and the
        ''' reverse holds too.
        ''' </summary>
        Private _customer_name As String
        Private _customer_rep_empcode As String
        Private _customer_delivery_trackingno As String
        Private _paidby_name As String
        Private _emp_edit_empcode As String
        ''' <summary>
        ''' Nullable although the select's count never yields NULL, so Nothing here comes only from
        ''' a fresh instance, a dictionary entry or a different reader.
        ''' </summary>
        Private _imagecount As Nullable(Of Integer)
        ''' <summary>
        ''' Copied straight from INV_INVOICE.AUDITNO without any join. Apart from its getter and
        ''' _ToDictionary, nothing in this class reads it back.
        ''' </summary>
        Private _auditno As Nullable(Of Integer)

#End Region

#Region " Properties "

        ''' <summary>
        ''' The meta properties carry IgnoreDataMember, so data-contract serialization covers only
        ''' the 50 DataMember properties.
        ''' </summary>
        <IgnoreDataMember()> _
        Public ReadOnly Property __qhash() As String
            Get
                ' Returns the same fixed string on every call. Nothing in this class computes or
                ' compares it, so editing the SQL below leaves it unchanged.
                Return "133ef473722f5a3e53620f237874bc2a801e75cc"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                ' The select reads INV_INVOICE plus twelve left-joined tables and aliases, and
                ' this returns no single table name.
                Return Nothing
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                ' Always Nothing. The setter below discards whatever is assigned, so reading back
                ' after a set still gives Nothing.
                Return Nothing
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' Returns an empty string, not Nothing as __table and __primarykey do. A caller
                ' testing for Nothing will not treat this as absent.
                Return ""
            End Get
        End Property


        ''' <summary>
        ''' Each data property is Overridable. Its setter raises PropertyHasChanged only on an
        ''' actual change, while the loaders below write the fields and raise nothing.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property custno() As Nullable(Of Integer)
            Get
                Return _custno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' A change counts when exactly one side is Nothing, or when both have values that
                ' differ. Nothing to 5 and 5 to Nothing notify; 5 to 5 and Nothing to Nothing do
                ' not. The field is written before PropertyHasChanged, so a handler reading the
                ' property sees the new value. The other Nullable setters follow this same rule.
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    ' Equals boxes _custno for the comparison. A stored Nothing boxes to a null
                    ' reference, which never equals a value, so assigning 5 over Nothing lands
                    ' here as a change, while 5 over 5 boxes to equal Integers and leaves changed
                    ' False.
                    If Not value.Equals(_custno) Then
                        changed = True
                    End If
                Else
                    ' Reached only when Nothing is assigned. IsNot Nothing on the Nullable field
                    ' tests whether it currently has a value, so only a value-to-Nothing
                    ' assignment counts as a change here.
                    If _custno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _custno = value
                    ' A later load through _FromSQLReader or _FromDictionary overwrites _custno
                    ' without passing through this line, so handlers see this set but never a
                    ' reload.
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Read straight from INV_INVOICE.INVOICENO, and the image count is correlated on it. This
        ''' record still declares no primary key.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property invoiceno() As Nullable(Of Integer)
            Get
                Return _invoiceno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_invoiceno) Then
                        changed = True
                    End If
                Else
                    If _invoiceno IsNot Nothing Then
                        changed = True
                    End If

                End If

                ' Setting invoiceno changes only this field. imagecount stays the count read for
                ' the number at load time: loaded as 1001 with 3 images and then set to 1002,
                ' imagecount still reads 3 until the row is read again.
                If changed Then
                    _invoiceno = value
                    PropertyHasChanged("invoiceno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' INVOICEAMT as read. Like every Decimal property here, it holds 0 on a fresh instance, so
        ''' a getter result of 0 does not show whether a load has happened.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property invoiceamt() As Decimal
            Get
                Return _invoiceamt
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                ' Decimal "<>" compares the numeric value, not the scale. Setting 1.50 over 1.5 is
                ' no change, so nothing is raised and the stored value keeps 1.5. The other
                ' Decimal setters behave the same.
                If _invoiceamt <> value Then
                    changed = True
                End If


                If changed Then
                    _invoiceamt = value
                    PropertyHasChanged("invoiceamt")
                End If
            End Set
        End Property


        <DataMember()> _
        Public Overridable Property invoicedate() As Nullable(Of Date)
            Get
                Return _invoicedate
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    ' DateTime equality compares only ticks, so a Local and a Utc value with the
                    ' same clock reading count as equal here and raise nothing.
                    If Not value.Equals(_invoicedate) Then
                        changed = True
                    End If
                Else
                    If _invoicedate IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _invoicedate = value
                    PropertyHasChanged("invoicedate")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Read straight from INV_INVOICE.TRANSACTIONDATE with no join, so it is filled for every
        ''' row whether or not a customer matches.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property transactiondate() As Nullable(Of Date)
            Get
                Return _transactiondate
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_transactiondate) Then
                        changed = True
                    End If
                Else
                    If _transactiondate IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _transactiondate = value
                    PropertyHasChanged("transactiondate")
                End If
            End Set
        End Property


        ''' <summary>
        ''' TOTALINC as read. No setter in this class recalculates it when totalex or a discount
        ''' property is set.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property totalinc() As Decimal
            Get
                Return _totalinc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _totalinc <> value Then
                    changed = True
                End If


                If changed Then
                    _totalinc = value
                    PropertyHasChanged("totalinc")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Changing this code through the setter does not rerun the select's CASE, so invtype keeps
        ''' its loaded label: setting invoicetype from 'C' to 'A' leaves invtype at 'Cash' until the
        ''' next load.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property invoicetype() As String
            Get
                Return _invoicetype
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                ' String.Equals is ordinal and case-sensitive, so "A" to "a" notifies. An empty
                ' string and Nothing are distinct, so "" over Nothing, or the reverse, also
                ' notifies. Every String setter here uses this rule.
                If Not value Is Nothing Then
                    If Not value.Equals(_invoicetype) Then
                        changed = True
                    End If
                Else
                    If _invoicetype IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _invoicetype = value
                    PropertyHasChanged("invoicetype")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Derived in SQL from INVOICETYPE: 'C' gives 'Cash', 'A' gives 'Account', and any other
        ''' value, NULL included, gives 'UNKNOWN'. So the select never returns NULL here, while
        ''' invoicetype keeps the raw code.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property invtype() As String
            Get
                Return _invtype
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_invtype) Then
                        changed = True
                    End If
                Else
                    If _invtype IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _invtype = value
                    PropertyHasChanged("invtype")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Text, while salesorderno is Nullable(Of Integer). They come from different INV_INVOICE
        ''' columns, and nothing here links them.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property orderno() As String
            Get
                Return _orderno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_orderno) Then
                        changed = True
                    End If
                Else
                    If _orderno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _orderno = value
                    PropertyHasChanged("orderno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Comes from DBMASTER, so it is NULL when no customer row matches. custno still holds the
        ''' invoice's own CUSTNO in that case.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property dbcode() As String
            Get
                Return _dbcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_dbcode) Then
                        changed = True
                    End If
                Else
                    If _dbcode IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Comes from coalesce(DBMASTER.NAME, INV_INVOICE.CUSTOMER_NAME). The master name wins, and
        ''' the invoice's own name is used only when no DBMASTER row matches or its NAME is NULL.
        ''' customer_name always carries the invoice's own value.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_name) Then
                        changed = True
                    End If
                Else
                    If _name IsNot Nothing Then
                        changed = True
                    End If

                End If

                ' Setting name does not touch customer_name, even when both held the same text
                ' after a load that fell back to CUSTOMER_NAME.
                If changed Then
                    _name = value
                    PropertyHasChanged("name")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Traced through the shared Nullable rule: with 12 stored, assigning 12 makes
        ''' value.Equals(12) True, so changed stays False and the field is not rewritten; assigning
        ''' Nothing takes the else branch and, since 12 is present, raises once.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property recurinvoiceno() As Nullable(Of Integer)
            Get
                Return _recurinvoiceno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_recurinvoiceno) Then
                        changed = True
                    End If
                Else
                    If _recurinvoiceno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _recurinvoiceno = value
                    PropertyHasChanged("recurinvoiceno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The query gives 1 when the customer has at least one DBCONTACTDETAIL row with ALLOWEMAIL
        ''' = 1, a non-NULL EMAILADDRESS and ACCOUNTS = 1, and 0 otherwise. The subquery is keyed on
        ''' dbmaster.custno, so an invoice whose CUSTNO matches no DBMASTER row gets 0.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property can_email() As Boolean
            Get
                Return _can_email
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False


                If _can_email <> value Then
                    changed = True
                End If

                ' A value set here lasts only until the next load from the select, which writes
                ' the computed 0 or 1 straight into the field.
                If changed Then
                    _can_email = value
                    PropertyHasChanged("can_email")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The query always returns 0 here, so every loaded row starts unselected. Only a later set
        ''' makes it True, and that set raises PropertyHasChanged.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property selected() As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False


                If _selected <> value Then
                    changed = True
                End If

                If changed Then
                    _selected = value
                    ' A load from the select resets this to False without a notification, so a
                    ' handler that tracks selection by these events does not see the reset.
                    PropertyHasChanged("selected")
                End If
            End Set
        End Property


        ''' <summary>
        ''' INV_INVOICE.QUOTENO as read. The select joins nothing on it, so no quote details come
        ''' with the number.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quoteno() As Nullable(Of Integer)
            Get
                Return _quoteno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_quoteno) Then
                        changed = True
                    End If
                Else
                    If _quoteno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _quoteno = value
                    PropertyHasChanged("quoteno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Likewise read from INV_INVOICE.JOBCARDNO with no join, so only the number is available
        ''' on this record.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property jobcardno() As Nullable(Of Integer)
            Get
                Return _jobcardno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_jobcardno) Then
                        changed = True
                    End If
                Else
                    If _jobcardno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _jobcardno = value
                    PropertyHasChanged("jobcardno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Code of the employee in INV_INVOICE.REPNO, alias EMPREP. EMPLOYEES is joined three
        ''' times: customer_rep_empcode comes from DBMASTER.REP_EMPNO and emp_edit_empcode from
        ''' INV_INVOICE.USEREDIT. These can differ for the same invoice.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property empcode() As String
            Get
                Return _empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_empcode) Then
                        changed = True
                    End If
                Else
                    If _empcode IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _empcode = value
                    PropertyHasChanged("empcode")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Also subtracted from TOTALEX in the select to form turnover, so TOTALEX 200.00 with
        ''' DISCOUNT_AMOUNT 20.00 gives 180.00. Setting this property afterwards leaves turnover at
        ''' its loaded value.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property discount_amount() As Decimal
            Get
                Return _discount_amount
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _discount_amount <> value Then
                    changed = True
                End If


                If changed Then
                    _discount_amount = value
                    PropertyHasChanged("discount_amount")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Loaded as read. Nothing here checks it against discount_amount or the total_discount
        ''' fields, so any combination of them is kept as it came.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property discount_percent() As Decimal
            Get
                Return _discount_percent
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _discount_percent <> value Then
                    changed = True
                End If


                If changed Then
                    _discount_percent = value
                    PropertyHasChanged("discount_percent")
                End If
            End Set
        End Property


        <DataMember()> _
        Public Overridable Property editdate() As Date
            Get
                Return _editdate
            End Get
            Set(ByVal value As Date)
                Dim changed As Boolean = False

                ' editdate is a plain Date, unlike the Nullable dates. A NULL from either loader
                ' lands as Date.MinValue (#1/1/0001#) and can't be told from that date later. Date
                ' "<>" ignores Kind, so two values that differ only in Kind count as no change.
                If _editdate <> value Then
                    changed = True
                End If


                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property


        ''' <summary>
        ''' inv_invoice.due as read. The select takes due and is_paid from separate columns, so this
        ''' class carries whatever pair the row holds and does not reconcile them.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property due() As Decimal
            Get
                Return _due
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _due <> value Then
                    changed = True
                End If


                If changed Then
                    _due = value
                    PropertyHasChanged("due")
                End If
            End Set
        End Property


        <DataMember()> _
        Public Overridable Property total_discount_amt() As Decimal
            Get
                Return _total_discount_amt
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _total_discount_amt <> value Then
                    changed = True
                End If


                If changed Then
                    _total_discount_amt = value
                    PropertyHasChanged("total_discount_amt")
                End If
            End Set
        End Property


        <DataMember()> _
        Public Overridable Property total_discount_perc() As Decimal
            Get
                Return _total_discount_perc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _total_discount_perc <> value Then
                    changed = True
                End If


                If changed Then
                    _total_discount_perc = value
                    PropertyHasChanged("total_discount_perc")
                End If
            End Set
        End Property


        <DataMember()> _
        Public Overridable Property total_discount_line() As Decimal
            Get
                Return _total_discount_line
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _total_discount_line <> value Then
                    changed = True
                End If


                If changed Then
                    _total_discount_line = value
                    PropertyHasChanged("total_discount_line")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Computed in SQL as TOTALEX - discount_amount, for example 1000.00 - 50.00 = 950.00. If
        ''' either column is NULL, the result is NULL, which both loaders store as 0 in this
        ''' non-nullable field.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property turnover() As Decimal
            Get
                Return _turnover
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _turnover <> value Then
                    changed = True
                End If


                If changed Then
                    _turnover = value
                    PropertyHasChanged("turnover")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Nullable, so a NULL DUE_DATE stays Nothing. Nothing in this class compares it with the
        ''' current date, pay_date or is_paid.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property due_date() As Nullable(Of Date)
            Get
                Return _due_date
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_due_date) Then
                        changed = True
                    End If
                Else
                    If _due_date IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _due_date = value
                    PropertyHasChanged("due_date")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The query wraps IS_PAID in coalesce(..., 0), so a NULL in the table arrives as 0 and
        ''' then becomes False. For rows from __SQL_Select_All, the DBNull branch in the reader is
        ''' not reached for this column.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_paid() As Boolean
            Get
                Return _is_paid
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False


                If _is_paid <> value Then
                    changed = True
                End If

                If changed Then
                    _is_paid = value
                    PropertyHasChanged("is_paid")
                End If
            End Set
        End Property


        ''' <summary>
        ''' PAY_DATE and IS_PAID come from separate columns and nothing here ties them, so a loaded
        ''' row can carry a pay_date alongside is_paid False, or the reverse.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property pay_date() As Nullable(Of Date)
            Get
                Return _pay_date
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_pay_date) Then
                        changed = True
                    End If
                Else
                    If _pay_date IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _pay_date = value
                    PropertyHasChanged("pay_date")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Read as is. can_email is computed from contact rows and does not depend on whether this
        ''' date is set.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property sent_email_date() As Nullable(Of Date)
            Get
                Return _sent_email_date
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_sent_email_date) Then
                        changed = True
                    End If
                Else
                    If _sent_email_date IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _sent_email_date = value
                    PropertyHasChanged("sent_email_date")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Like cust_leadsource_descr, cust_salesarea_descr and dealer_nametrading, this is reached
        ''' through DBMASTER. It is NULL whenever the invoice's CUSTNO matches no customer.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property terms() As String
            Get
                Return _terms
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_terms) Then
                        changed = True
                    End If
                Else
                    If _terms IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _terms = value
                    PropertyHasChanged("terms")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Comes from DBMASTER.CASHCLIENT. An invoice with no matching customer yields NULL, which
        ''' both loaders turn into False.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property cashclient() As Boolean
            Get
                Return _cashclient
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False


                If _cashclient <> value Then
                    changed = True
                End If

                If changed Then
                    _cashclient = value
                    PropertyHasChanged("cashclient")
                End If
            End Set
        End Property


        ''' <summary>
        ''' INV_INVOICE.SALESORDERNO as read, with no join to any other table.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property salesorderno() As Nullable(Of Integer)
            Get
                Return _salesorderno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_salesorderno) Then
                        changed = True
                    End If
                Else
                    If _salesorderno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _salesorderno = value
                    PropertyHasChanged("salesorderno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' INV_INVOICE.BRANCHNO. branch_name comes from the C_BRANCHES row matched on it and is
        ''' NULL when none matches, while branchno keeps the number.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property branchno() As Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_branchno) Then
                        changed = True
                    End If
                Else
                    If _branchno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' With TOTALEX 1000.00 and turnover 950.00 loaded, setting totalex to 1100 raises
        ''' PropertyHasChanged("totalex") only, and turnover still reads 950.00.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property totalex() As Decimal
            Get
                Return _totalex
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False

                If _totalex <> value Then
                    changed = True
                End If


                If changed Then
                    _totalex = value
                    PropertyHasChanged("totalex")
                End If
            End Set
        End Property


        ''' <summary>
        ''' INV_INVOICE.TILLNO as read, with no join. It is Nothing when the column is NULL.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property tillno() As Nullable(Of Integer)
            Get
                Return _tillno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_tillno) Then
                        changed = True
                    End If
                Else
                    If _tillno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _tillno = value
                    PropertyHasChanged("tillno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' DBLEADSOURCE.DESCRIPTION reached through DBMASTER.LEADSOURCENO. It is NULL when
        ''' LEADSOURCENO matches no DBLEADSOURCE row, as well as when the invoice has no customer.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property cust_leadsource_descr() As String
            Get
                Return _cust_leadsource_descr
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_cust_leadsource_descr) Then
                        changed = True
                    End If
                Else
                    If _cust_leadsource_descr IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _cust_leadsource_descr = value
                    PropertyHasChanged("cust_leadsource_descr")
                End If
            End Set
        End Property


        ''' <summary>
        ''' DBAREA.DESCRIPTION matched on DBMASTER.AREANO, so it is also NULL when AREANO matches no
        ''' DBAREA row.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property cust_salesarea_descr() As String
            Get
                Return _cust_salesarea_descr
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_cust_salesarea_descr) Then
                        changed = True
                    End If
                Else
                    If _cust_salesarea_descr IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _cust_salesarea_descr = value
                    PropertyHasChanged("cust_salesarea_descr")
                End If
            End Set
        End Property


        ''' <summary>
        ''' NAMETRADING from CRMASTER, aliased dealer and matched where the customer's DEALERNO
        ''' equals CREDITORNO. It is also NULL when DEALERNO matches no row.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property dealer_nametrading() As String
            Get
                Return _dealer_nametrading
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_dealer_nametrading) Then
                        changed = True
                    End If
                Else
                    If _dealer_nametrading IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _dealer_nametrading = value
                    PropertyHasChanged("dealer_nametrading")
                End If
            End Set
        End Property


        ''' <summary>
        ''' inv_invoice.note is read with GetString like the other text columns and compared
        ''' ordinally by the setter, so an edit that only adds or removes whitespace counts as a
        ''' change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property note() As String
            Get
                Return _note
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_note) Then
                        changed = True
                    End If
                Else
                    If _note IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _note = value
                    PropertyHasChanged("note")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Joined on INV_INVOICE.SENDING_WAREHOUSENO, a column this record does not carry. It is
        ''' NULL when no warehouse matches.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property warehouse_name() As String
            Get
                Return _warehouse_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_warehouse_name) Then
                        changed = True
                    End If
                Else
                    If _warehouse_name IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _warehouse_name = value
                    PropertyHasChanged("warehouse_name")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Setting branchno does not look up a new name, so this keeps the name loaded for the
        ''' original branch until the next load.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property branch_name() As String
            Get
                Return _branch_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_branch_name) Then
                        changed = True
                    End If
                Else
                    If _branch_name IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _branch_name = value
                    PropertyHasChanged("branch_name")
                End If
            End Set
        End Property


        ''' <summary>
        ''' currencyname and iso_currency_code come from the same C_CURRENCY row, matched on
        ''' INV_INVOICE.currencyno, so they are NULL together.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property currencyname() As String
            Get
                Return _currencyname
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_currencyname) Then
                        changed = True
                    End If
                Else
                    If _currencyname IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _currencyname = value
                    PropertyHasChanged("currencyname")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Comes from the same C_CURRENCY row as currencyname, but its setter changes only this
        ''' field, so after a set the two can describe different currencies.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property iso_currency_code() As String
            Get
                Return _iso_currency_code
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_iso_currency_code) Then
                        changed = True
                    End If
                Else
                    If _iso_currency_code IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _iso_currency_code = value
                    PropertyHasChanged("iso_currency_code")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Always the invoice's own CUSTOMER_NAME, unlike name, which prefers DBMASTER.NAME.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customer_name() As String
            Get
                Return _customer_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_customer_name) Then
                        changed = True
                    End If
                Else
                    If _customer_name IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _customer_name = value
                    PropertyHasChanged("customer_name")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The rep on the customer record (DBMASTER.REP_EMPNO). It is NULL when the invoice has no
        ''' matching customer, even if empcode is set.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customer_rep_empcode() As String
            Get
                Return _customer_rep_empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_customer_rep_empcode) Then
                        changed = True
                    End If
                Else
                    If _customer_rep_empcode IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _customer_rep_empcode = value
                    PropertyHasChanged("customer_rep_empcode")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Read from INV_INVOICE rather than DBMASTER, so unlike the customer-side columns it is
        ''' present even when CUSTNO matches no customer.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customer_delivery_trackingno() As String
            Get
                Return _customer_delivery_trackingno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_customer_delivery_trackingno) Then
                        changed = True
                    End If
                Else
                    If _customer_delivery_trackingno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _customer_delivery_trackingno = value
                    PropertyHasChanged("customer_delivery_trackingno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' NAME of a second DBMASTER row, aliased paidby, joined on the customer's PAIDBYNO. It is
        ''' NULL when the invoice matches no customer or PAIDBYNO matches no row.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property paidby_name() As String
            Get
                Return _paidby_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_paidby_name) Then
                        changed = True
                    End If
                Else
                    If _paidby_name IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _paidby_name = value
                    PropertyHasChanged("paidby_name")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Code of the employee in INV_INVOICE.USEREDIT. It is NULL when USEREDIT is NULL or
        ''' matches no EMPLOYEES row.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property emp_edit_empcode() As String
            Get
                Return _emp_edit_empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_emp_edit_empcode) Then
                        changed = True
                    End If
                Else
                    If _emp_edit_empcode IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _emp_edit_empcode = value
                    PropertyHasChanged("emp_edit_empcode")
                End If
            End Set
        End Property


        ''' <summary>
        ''' A correlated count of inv_invoice_image rows for the invoice. It is 0, not NULL, when
        ''' there are none, although the field is Nullable.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property imagecount() As Nullable(Of Integer)
            Get
                Return _imagecount
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_imagecount) Then
                        changed = True
                    End If
                Else
                    If _imagecount IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _imagecount = value
                    PropertyHasChanged("imagecount")
                End If
            End Set
        End Property


        ''' <summary>
        ''' INV_INVOICE.AUDITNO as read. It is the last column of the select and the last key in
        ''' each key list in this class.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property auditno() As Nullable(Of Integer)
            Get
                Return _auditno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Dim changed As Boolean = False


                If Not value Is Nothing Then
                    If Not value.Equals(_auditno) Then
                        changed = True
                    End If
                Else
                    If _auditno IsNot Nothing Then
                        changed = True
                    End If

                End If

                If changed Then
                    _auditno = value
                    PropertyHasChanged("auditno")
                End If
            End Set
        End Property


#End Region

#Region " Base Method Overrides "

        ''' <summary>
        ''' Maps each of the 50 property names to its declared type. The capacity of 50 equals the
        ''' entry count, so the dictionary never resizes. A repeated key would throw
        ''' ArgumentException from Add. A new field needs the same key here, in _FromDictionary, in
        ''' _ToDictionary and in _FromSQLReader.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Builds a new dictionary on every call, so a caller that changes the returned
            ' dictionary affects only its own copy and not later results.
            Dim dict As New Dictionary(Of String, Type)(50)
            ' Nullable fields are registered with their Nullable type, such as GetType(Nullable(Of
            ' Integer)) for custno, so the type alone shows which entries may hold Nothing.
            dict.Add("custno", GetType(Nullable(Of Integer)))
            dict.Add("invoiceno", GetType(Nullable(Of Integer)))
            dict.Add("invoiceamt", GetType(Decimal))
            dict.Add("invoicedate", GetType(Nullable(Of Date)))
            dict.Add("transactiondate", GetType(Nullable(Of Date)))
            dict.Add("totalinc", GetType(Decimal))
            dict.Add("invoicetype", GetType(String))
            dict.Add("invtype", GetType(String))
            dict.Add("orderno", GetType(String))
            dict.Add("dbcode", GetType(String))
            dict.Add("name", GetType(String))
            dict.Add("recurinvoiceno", GetType(Nullable(Of Integer)))
            ' can_email and selected, like is_paid and cashclient below, are registered as plain
            ' Boolean, so their fields never hold Nothing.
            dict.Add("can_email", GetType(Boolean))
            dict.Add("selected", GetType(Boolean))
            dict.Add("quoteno", GetType(Nullable(Of Integer)))
            dict.Add("jobcardno", GetType(Nullable(Of Integer)))
            dict.Add("empcode", GetType(String))
            dict.Add("discount_amount", GetType(Decimal))
            dict.Add("discount_percent", GetType(Decimal))
            ' editdate is registered as plain Date, matching its non-Nullable field, while every
            ' other date here is Nullable(Of Date).
            dict.Add("editdate", GetType(Date))
            dict.Add("due", GetType(Decimal))
            dict.Add("total_discount_amt", GetType(Decimal))
            dict.Add("total_discount_perc", GetType(Decimal))
            dict.Add("total_discount_line", GetType(Decimal))
            dict.Add("turnover", GetType(Decimal))
            dict.Add("due_date", GetType(Nullable(Of Date)))
            dict.Add("is_paid", GetType(Boolean))
            dict.Add("pay_date", GetType(Nullable(Of Date)))
            dict.Add("sent_email_date", GetType(Nullable(Of Date)))
            dict.Add("terms", GetType(String))
            dict.Add("cashclient", GetType(Boolean))
            dict.Add("salesorderno", GetType(Nullable(Of Integer)))
            dict.Add("branchno", GetType(Nullable(Of Integer)))
            dict.Add("totalex", GetType(Decimal))
            dict.Add("tillno", GetType(Nullable(Of Integer)))
            dict.Add("cust_leadsource_descr", GetType(String))
            dict.Add("cust_salesarea_descr", GetType(String))
            dict.Add("dealer_nametrading", GetType(String))
            dict.Add("note", GetType(String))
            dict.Add("warehouse_name", GetType(String))
            dict.Add("branch_name", GetType(String))
            dict.Add("currencyname", GetType(String))
            dict.Add("iso_currency_code", GetType(String))
            dict.Add("customer_name", GetType(String))
            dict.Add("customer_rep_empcode", GetType(String))
            dict.Add("customer_delivery_trackingno", GetType(String))
            dict.Add("paidby_name", GetType(String))
            dict.Add("emp_edit_empcode", GetType(String))
            dict.Add("imagecount", GetType(Nullable(Of Integer)))
            dict.Add("auditno", GetType(Nullable(Of Integer)))
            ' Insertion order follows the select's column order, but Dictionary does not promise
            ' to keep that order when it is enumerated.
            Return dict
        End Function

        ''' <summary>
        ''' Writes the fields directly, so no PropertyHasChanged is raised. A missing key leaves its
        ''' field untouched, and DBNull.Value clears it. Any other object goes through Visual
        ''' Basic's late-bound conversion to the field type. A value that cannot convert throws
        ''' InvalidCastException, and the fields handled before it stay overwritten. Key lookup uses
        ''' the comparer the caller built the dictionary with. A dict of Nothing throws on the first
        ''' TryGetValue.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' Reused for every key. Each TryGetValue overwrites it, so no value carries over from
            ' one key to the next.
            Dim value As Object = Nothing
            If dict.TryGetValue("custno", value) Then
                ' Only DBNull.Value is tested. A key that holds a plain Nothing falls to the else
                ' branch and ends with the same result: null for Nullable and String fields, the
                ' default for the others.
                If value Is DBNull.Value Then
                    _custno = Nothing
                Else
                    ' The assignment from Object is late-bound, so a boxed Integer such as 42
                    ' stores as 42, and anything that cannot become an Integer throws here.
                    _custno = value
                End If
            End If
            ' Each key follows the same pattern as custno with its own field. With the default
            ' ordinal comparer, a key spelled "InvoiceNo" finds nothing and leaves the field
            ' alone.
            If dict.TryGetValue("invoiceno", value) Then
                If value Is DBNull.Value Then
                    _invoiceno = Nothing
                Else
                    _invoiceno = value
                End If
            End If
            If dict.TryGetValue("invoiceamt", value) Then
                If value Is DBNull.Value Then
                    ' For the Decimal, Boolean and Date fields, Nothing means the type's default,
                    ' so DBNull stores 0 here, and False or Date.MinValue in the other such
                    ' fields. Only the Nullable and String fields keep a real null. After loading,
                    ' a NULL amount cannot be told from 0.
                    _invoiceamt = Nothing
                Else
                    ' A boxed Integer 5 under this key stores as 5D, because the late-bound
                    ' conversion widens it to Decimal.
                    _invoiceamt = value
                End If
            End If
            If dict.TryGetValue("invoicedate", value) Then
                If value Is DBNull.Value Then
                    _invoicedate = Nothing
                Else
                    ' A boxed Date stores as is and gives the Nullable field a value.
                    _invoicedate = value
                End If
            End If
            If dict.TryGetValue("transactiondate", value) Then
                If value Is DBNull.Value Then
                    _transactiondate = Nothing
                Else
                    _transactiondate = value
                End If
            End If
            If dict.TryGetValue("totalinc", value) Then
                If value Is DBNull.Value Then
                    _totalinc = Nothing
                Else
                    _totalinc = value
                End If
            End If
            If dict.TryGetValue("invoicetype", value) Then
                If value Is DBNull.Value Then
                    _invoicetype = Nothing
                Else
                    ' A non-String object is converted to its string form rather than rejected, so
                    ' a boxed Integer 7 stores "7".
                    _invoicetype = value
                End If
            End If
            If dict.TryGetValue("invtype", value) Then
                If value Is DBNull.Value Then
                    _invtype = Nothing
                Else
                    _invtype = value
                End If
            End If
            If dict.TryGetValue("orderno", value) Then
                If value Is DBNull.Value Then
                    _orderno = Nothing
                Else
                    _orderno = value
                End If
            End If
            If dict.TryGetValue("dbcode", value) Then
                If value Is DBNull.Value Then
                    _dbcode = Nothing
                Else
                    _dbcode = value
                End If
            End If
            If dict.TryGetValue("name", value) Then
                If value Is DBNull.Value Then
                    _name = Nothing
                Else
                    _name = value
                End If
            End If
            If dict.TryGetValue("recurinvoiceno", value) Then
                If value Is DBNull.Value Then
                    _recurinvoiceno = Nothing
                Else
                    _recurinvoiceno = value
                End If
            End If
            If dict.TryGetValue("can_email", value) Then
                If value Is DBNull.Value Then
                    _can_email = Nothing
                Else
                    ' A boxed number converts by Visual Basic rules: 0 stores False, and any other
                    ' number stores True.
                    _can_email = value
                End If
            End If
            If dict.TryGetValue("selected", value) Then
                If value Is DBNull.Value Then
                    _selected = Nothing
                Else
                    ' A True loaded here survives until the next load from the select, which
                    ' writes its constant 0 over it.
                    _selected = value
                End If
            End If
            If dict.TryGetValue("quoteno", value) Then
                If value Is DBNull.Value Then
                    _quoteno = Nothing
                Else
                    _quoteno = value
                End If
            End If
            If dict.TryGetValue("jobcardno", value) Then
                If value Is DBNull.Value Then
                    _jobcardno = Nothing
                Else
                    _jobcardno = value
                End If
            End If
            If dict.TryGetValue("empcode", value) Then
                If value Is DBNull.Value Then
                    _empcode = Nothing
                Else
                    _empcode = value
                End If
            End If
            If dict.TryGetValue("discount_amount", value) Then
                If value Is DBNull.Value Then
                    _discount_amount = Nothing
                Else
                    _discount_amount = value
                End If
            End If
            If dict.TryGetValue("discount_percent", value) Then
                If value Is DBNull.Value Then
                    _discount_percent = Nothing
                Else
                    _discount_percent = value
                End If
            End If
            If dict.TryGetValue("editdate", value) Then
                If value Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = value
                End If
            End If
            If dict.TryGetValue("due", value) Then
                If value Is DBNull.Value Then
                    _due = Nothing
                Else
                    _due = value
                End If
            End If
            If dict.TryGetValue("total_discount_amt", value) Then
                If value Is DBNull.Value Then
                    _total_discount_amt = Nothing
                Else
                    _total_discount_amt = value
                End If
            End If
            If dict.TryGetValue("total_discount_perc", value) Then
                If value Is DBNull.Value Then
                    _total_discount_perc = Nothing
                Else
                    _total_discount_perc = value
                End If
            End If
            If dict.TryGetValue("total_discount_line", value) Then
                If value Is DBNull.Value Then
                    _total_discount_line = Nothing
                Else
                    _total_discount_line = value
                End If
            End If
            If dict.TryGetValue("turnover", value) Then
                If value Is DBNull.Value Then
                    _turnover = Nothing
                Else
                    ' Taken as given, like every key here. turnover is not recomputed from totalex
                    ' and discount_amount on this path either.
                    _turnover = value
                End If
            End If
            If dict.TryGetValue("due_date", value) Then
                If value Is DBNull.Value Then
                    _due_date = Nothing
                Else
                    _due_date = value
                End If
            End If
            If dict.TryGetValue("is_paid", value) Then
                If value Is DBNull.Value Then
                    _is_paid = Nothing
                Else
                    ' A boxed String such as "True" or "False" goes through the same late-bound
                    ' Boolean conversion as a number.
                    _is_paid = value
                End If
            End If
            If dict.TryGetValue("pay_date", value) Then
                If value Is DBNull.Value Then
                    _pay_date = Nothing
                Else
                    _pay_date = value
                End If
            End If
            If dict.TryGetValue("sent_email_date", value) Then
                If value Is DBNull.Value Then
                    _sent_email_date = Nothing
                Else
                    _sent_email_date = value
                End If
            End If
            If dict.TryGetValue("terms", value) Then
                If value Is DBNull.Value Then
                    _terms = Nothing
                Else
                    _terms = value
                End If
            End If
            If dict.TryGetValue("cashclient", value) Then
                If value Is DBNull.Value Then
                    _cashclient = Nothing
                Else
                    _cashclient = value
                End If
            End If
            If dict.TryGetValue("salesorderno", value) Then
                If value Is DBNull.Value Then
                    _salesorderno = Nothing
                Else
                    _salesorderno = value
                End If
            End If
            If dict.TryGetValue("branchno", value) Then
                If value Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = value
                End If
            End If
            If dict.TryGetValue("totalex", value) Then
                If value Is DBNull.Value Then
                    _totalex = Nothing
                Else
                    _totalex = value
                End If
            End If
            If dict.TryGetValue("tillno", value) Then
                If value Is DBNull.Value Then
                    _tillno = Nothing
                Else
                    _tillno = value
                End If
            End If
            If dict.TryGetValue("cust_leadsource_descr", value) Then
                If value Is DBNull.Value Then
                    _cust_leadsource_descr = Nothing
                Else
                    _cust_leadsource_descr = value
                End If
            End If
            If dict.TryGetValue("cust_salesarea_descr", value) Then
                If value Is DBNull.Value Then
                    _cust_salesarea_descr = Nothing
                Else
                    _cust_salesarea_descr = value
                End If
            End If
            If dict.TryGetValue("dealer_nametrading", value) Then
                If value Is DBNull.Value Then
                    _dealer_nametrading = Nothing
                Else
                    _dealer_nametrading = value
                End If
            End If
            If dict.TryGetValue("note", value) Then
                If value Is DBNull.Value Then
                    _note = Nothing
                Else
                    _note = value
                End If
            End If
            If dict.TryGetValue("warehouse_name", value) Then
                If value Is DBNull.Value Then
                    _warehouse_name = Nothing
                Else
                    _warehouse_name = value
                End If
            End If
            If dict.TryGetValue("branch_name", value) Then
                If value Is DBNull.Value Then
                    _branch_name = Nothing
                Else
                    _branch_name = value
                End If
            End If
            If dict.TryGetValue("currencyname", value) Then
                If value Is DBNull.Value Then
                    _currencyname = Nothing
                Else
                    _currencyname = value
                End If
            End If
            If dict.TryGetValue("iso_currency_code", value) Then
                If value Is DBNull.Value Then
                    _iso_currency_code = Nothing
                Else
                    _iso_currency_code = value
                End If
            End If
            If dict.TryGetValue("customer_name", value) Then
                If value Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = value
                End If
            End If
            If dict.TryGetValue("customer_rep_empcode", value) Then
                If value Is DBNull.Value Then
                    _customer_rep_empcode = Nothing
                Else
                    _customer_rep_empcode = value
                End If
            End If
            If dict.TryGetValue("customer_delivery_trackingno", value) Then
                If value Is DBNull.Value Then
                    _customer_delivery_trackingno = Nothing
                Else
                    _customer_delivery_trackingno = value
                End If
            End If
            If dict.TryGetValue("paidby_name", value) Then
                If value Is DBNull.Value Then
                    _paidby_name = Nothing
                Else
                    _paidby_name = value
                End If
            End If
            If dict.TryGetValue("emp_edit_empcode", value) Then
                If value Is DBNull.Value Then
                    _emp_edit_empcode = Nothing
                Else
                    _emp_edit_empcode = value
                End If
            End If
            If dict.TryGetValue("imagecount", value) Then
                If value Is DBNull.Value Then
                    _imagecount = Nothing
                Else
                    ' A dictionary can set imagecount to any number or Nothing. It is not
                    ' recounted from inv_invoice_image.
                    _imagecount = value
                End If
            End If
            If dict.TryGetValue("auditno", value) Then
                If value Is DBNull.Value Then
                    _auditno = Nothing
                Else
                    ' The last assignment. On return every key the dictionary held has been
                    ' applied, fields were written directly so setters overridden in a derived
                    ' class were not called, and no PropertyHasChanged has been raised.
                    _auditno = value
                End If
            End If
        End Sub


        ''' <summary>
        ''' Uses the same keys that _FromDictionary reads, so a round trip restores every field.
        ''' Nullable fields with no value go in as Nothing, not DBNull.Value. Value-type fields are
        ''' never null, so a decimal loaded from NULL comes back as 0. The capacity of 50 matches
        ''' the entry count.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(50)
            ' Boxing a Nullable that has a value yields the underlying Integer or Date, so readers
            ' of this dictionary see Integer rather than Nullable(Of Integer).
            dict.Add("custno", _custno)
            dict.Add("invoiceno", _invoiceno)
            dict.Add("invoiceamt", _invoiceamt)
            dict.Add("invoicedate", _invoicedate)
            dict.Add("transactiondate", _transactiondate)
            dict.Add("totalinc", _totalinc)
            dict.Add("invoicetype", _invoicetype)
            dict.Add("invtype", _invtype)
            dict.Add("orderno", _orderno)
            dict.Add("dbcode", _dbcode)
            dict.Add("name", _name)
            dict.Add("recurinvoiceno", _recurinvoiceno)
            dict.Add("can_email", _can_email)
            ' selected goes out with whatever was set, so it survives a round trip through
            ' _FromDictionary, although a reload from the select clears it.
            dict.Add("selected", _selected)
            dict.Add("quoteno", _quoteno)
            dict.Add("jobcardno", _jobcardno)
            dict.Add("empcode", _empcode)
            dict.Add("discount_amount", _discount_amount)
            dict.Add("discount_percent", _discount_percent)
            ' An editdate loaded from NULL goes out as Date.MinValue, not DBNull.Value or Nothing,
            ' and comes back through _FromDictionary as that same date.
            dict.Add("editdate", _editdate)
            dict.Add("due", _due)
            dict.Add("total_discount_amt", _total_discount_amt)
            dict.Add("total_discount_perc", _total_discount_perc)
            dict.Add("total_discount_line", _total_discount_line)
            dict.Add("turnover", _turnover)
            dict.Add("due_date", _due_date)
            ' is_paid, like can_email and cashclient, goes out as a plain Boolean, so a NULL that
            ' became False on load leaves no trace here.
            dict.Add("is_paid", _is_paid)
            dict.Add("pay_date", _pay_date)
            dict.Add("sent_email_date", _sent_email_date)
            dict.Add("terms", _terms)
            dict.Add("cashclient", _cashclient)
            dict.Add("salesorderno", _salesorderno)
            dict.Add("branchno", _branchno)
            dict.Add("totalex", _totalex)
            dict.Add("tillno", _tillno)
            dict.Add("cust_leadsource_descr", _cust_leadsource_descr)
            dict.Add("cust_salesarea_descr", _cust_salesarea_descr)
            dict.Add("dealer_nametrading", _dealer_nametrading)
            dict.Add("note", _note)
            dict.Add("warehouse_name", _warehouse_name)
            dict.Add("branch_name", _branch_name)
            dict.Add("currencyname", _currencyname)
            dict.Add("iso_currency_code", _iso_currency_code)
            dict.Add("customer_name", _customer_name)
            dict.Add("customer_rep_empcode", _customer_rep_empcode)
            dict.Add("customer_delivery_trackingno", _customer_delivery_trackingno)
            dict.Add("paidby_name", _paidby_name)
            dict.Add("emp_edit_empcode", _emp_edit_empcode)
            dict.Add("imagecount", _imagecount)
            dict.Add("auditno", _auditno)
            ' The entries hold field values rather than property values, so getters overridden in
            ' a derived class do not affect this output.
            Return dict
        End Function


        ''' <summary>
        ''' colidx maps property names to reader ordinals. A name missing from colidx leaves its
        ''' field untouched, so a reader with fewer columns updates only the fields it carries. Each
        ''' field is read with the typed getter that matches its declared type, so if a select
        ''' column changes type, its getter here changes with it. Fields are written directly and
        ''' raise no PropertyHasChanged.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            ' Starts at 0. Each use follows a TryGetValue that either sets it or skips the block.
            Dim i As Integer = Nothing
            ' The reader must already be on a row, since nothing here advances it. A colidx of
            ' Nothing throws NullReferenceException here, before any field is written.
            If colidx.TryGetValue("custno", i) Then
                ' The typed getters return plain Integer, Decimal, Date or Boolean values with no
                ' way to signal NULL, so each column is tested with IsDBNull first.
                If reader.IsDBNull(i) Then
                    _custno = Nothing
                Else
                    ' GetInt32 returns an Integer, which widens into the Nullable(Of Integer)
                    ' field.
                    _custno = reader.GetInt32(i)
                End If
            End If
            ' colidx is looked up with the property name as written here. With a default comparer,
            ' a map keyed "INVOICENO" misses this block and leaves _invoiceno untouched.
            If colidx.TryGetValue("invoiceno", i) Then
                If reader.IsDBNull(i) Then
                    _invoiceno = Nothing
                Else
                    _invoiceno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("invoiceamt", i) Then
                If reader.IsDBNull(i) Then
                    _invoiceamt = Nothing
                Else
                    ' Fields are written in this fixed order, so an exception from any getter
                    ' leaves the fields above it updated and those below it as they were.
                    _invoiceamt = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("invoicedate", i) Then
                If reader.IsDBNull(i) Then
                    _invoicedate = Nothing
                Else
                    _invoicedate = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("transactiondate", i) Then
                If reader.IsDBNull(i) Then
                    _transactiondate = Nothing
                Else
                    _transactiondate = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("totalinc", i) Then
                If reader.IsDBNull(i) Then
                    _totalinc = Nothing
                Else
                    _totalinc = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("invoicetype", i) Then
                If reader.IsDBNull(i) Then
                    _invoicetype = Nothing
                Else
                    _invoicetype = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("invtype", i) Then
                If reader.IsDBNull(i) Then
                    _invtype = Nothing
                Else
                    _invtype = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("orderno", i) Then
                If reader.IsDBNull(i) Then
                    _orderno = Nothing
                Else
                    _orderno = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("dbcode", i) Then
                If reader.IsDBNull(i) Then
                    _dbcode = Nothing
                Else
                    ' DBCODE comes from the left-joined DBMASTER, so a row with no matching
                    ' customer takes the IsDBNull branch and stores Nothing.
                    _dbcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("name", i) Then
                If reader.IsDBNull(i) Then
                    _name = Nothing
                Else
                    ' name is the coalesce result, so it is NULL only when both DBMASTER.NAME and
                    ' INV_INVOICE.CUSTOMER_NAME are NULL, or when no customer matches and
                    ' CUSTOMER_NAME is NULL.
                    _name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("recurinvoiceno", i) Then
                If reader.IsDBNull(i) Then
                    _recurinvoiceno = Nothing
                Else
                    _recurinvoiceno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("can_email", i) Then
                If reader.IsDBNull(i) Then
                    _can_email = Nothing
                Else
                    ' Read with GetBoolean, while the query produces an integer 1 or 0 for this
                    ' column. Any change to the column's type in the select has to stay readable
                    ' by this getter; the same holds for selected and is_paid.
                    _can_email = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("selected", i) Then
                If reader.IsDBNull(i) Then
                    _selected = Nothing
                Else
                    ' Every row read from __SQL_Select_All passes 0 here, so reusing an object for
                    ' a reload sets _selected back to False without a notification.
                    _selected = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("quoteno", i) Then
                If reader.IsDBNull(i) Then
                    _quoteno = Nothing
                Else
                    _quoteno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("jobcardno", i) Then
                If reader.IsDBNull(i) Then
                    _jobcardno = Nothing
                Else
                    _jobcardno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("empcode", i) Then
                If reader.IsDBNull(i) Then
                    _empcode = Nothing
                Else
                    ' EMPREP.EMPCODE is NULL when REPNO is NULL or matches no EMPLOYEES row, and
                    ' is then stored as Nothing.
                    _empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("discount_amount", i) Then
                If reader.IsDBNull(i) Then
                    _discount_amount = Nothing
                Else
                    ' DISCOUNT_AMOUNT is loaded independently of turnover, even though the select
                    ' computed turnover from it.
                    _discount_amount = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("discount_percent", i) Then
                If reader.IsDBNull(i) Then
                    _discount_percent = Nothing
                Else
                    _discount_percent = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("editdate", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL editdate is stored as Date.MinValue, because the field is not
                    ' Nullable.
                    _editdate = Nothing
                Else
                    _editdate = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("due", i) Then
                If reader.IsDBNull(i) Then
                    _due = Nothing
                Else
                    _due = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("total_discount_amt", i) Then
                If reader.IsDBNull(i) Then
                    _total_discount_amt = Nothing
                Else
                    _total_discount_amt = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("total_discount_perc", i) Then
                If reader.IsDBNull(i) Then
                    _total_discount_perc = Nothing
                Else
                    _total_discount_perc = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("total_discount_line", i) Then
                If reader.IsDBNull(i) Then
                    _total_discount_line = Nothing
                Else
                    _total_discount_line = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("turnover", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL turnover arrives here when TOTALEX or DISCOUNT_AMOUNT is NULL in the
                    ' row, and is stored as 0.
                    _turnover = Nothing
                Else
                    _turnover = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("due_date", i) Then
                If reader.IsDBNull(i) Then
                    _due_date = Nothing
                Else
                    _due_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("is_paid", i) Then
                If reader.IsDBNull(i) Then
                    _is_paid = Nothing
                Else
                    _is_paid = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("pay_date", i) Then
                If reader.IsDBNull(i) Then
                    _pay_date = Nothing
                Else
                    _pay_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("sent_email_date", i) Then
                If reader.IsDBNull(i) Then
                    _sent_email_date = Nothing
                Else
                    _sent_email_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("terms", i) Then
                If reader.IsDBNull(i) Then
                    _terms = Nothing
                Else
                    _terms = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("cashclient", i) Then
                If reader.IsDBNull(i) Then
                    _cashclient = Nothing
                Else
                    ' For an invoice with no customer this takes the IsDBNull branch and stores
                    ' False, which looks the same as a customer that is not a cash client.
                    _cashclient = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("salesorderno", i) Then
                If reader.IsDBNull(i) Then
                    _salesorderno = Nothing
                Else
                    _salesorderno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    _branchno = Nothing
                Else
                    ' When BRANCHNO is NULL the C_BRANCHES join cannot match, so a Nothing here
                    ' always comes with a NULL branch_name in the same row.
                    _branchno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("totalex", i) Then
                If reader.IsDBNull(i) Then
                    _totalex = Nothing
                Else
                    _totalex = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("tillno", i) Then
                If reader.IsDBNull(i) Then
                    _tillno = Nothing
                Else
                    _tillno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("cust_leadsource_descr", i) Then
                If reader.IsDBNull(i) Then
                    _cust_leadsource_descr = Nothing
                Else
                    _cust_leadsource_descr = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("cust_salesarea_descr", i) Then
                If reader.IsDBNull(i) Then
                    _cust_salesarea_descr = Nothing
                Else
                    _cust_salesarea_descr = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("dealer_nametrading", i) Then
                If reader.IsDBNull(i) Then
                    _dealer_nametrading = Nothing
                Else
                    _dealer_nametrading = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("note", i) Then
                If reader.IsDBNull(i) Then
                    _note = Nothing
                Else
                    _note = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("warehouse_name", i) Then
                If reader.IsDBNull(i) Then
                    _warehouse_name = Nothing
                Else
                    _warehouse_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("branch_name", i) Then
                If reader.IsDBNull(i) Then
                    _branch_name = Nothing
                Else
                    _branch_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("currencyname", i) Then
                If reader.IsDBNull(i) Then
                    _currencyname = Nothing
                Else
                    _currencyname = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("iso_currency_code", i) Then
                If reader.IsDBNull(i) Then
                    _iso_currency_code = Nothing
                Else
                    _iso_currency_code = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("customer_name", i) Then
                If reader.IsDBNull(i) Then
                    _customer_name = Nothing
                Else
                    _customer_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("customer_rep_empcode", i) Then
                If reader.IsDBNull(i) Then
                    _customer_rep_empcode = Nothing
                Else
                    ' customer_rep.EMPCODE goes through DBMASTER.REP_EMPNO. It can also be set
                    ' while empcode above is NULL, when REPNO matches no employee but the
                    ' customer's rep is found.
                    _customer_rep_empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("customer_delivery_trackingno", i) Then
                If reader.IsDBNull(i) Then
                    _customer_delivery_trackingno = Nothing
                Else
                    _customer_delivery_trackingno = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("paidby_name", i) Then
                If reader.IsDBNull(i) Then
                    _paidby_name = Nothing
                Else
                    _paidby_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("emp_edit_empcode", i) Then
                If reader.IsDBNull(i) Then
                    _emp_edit_empcode = Nothing
                Else
                    _emp_edit_empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("imagecount", i) Then
                If reader.IsDBNull(i) Then
                    _imagecount = Nothing
                Else
                    ' From __SQL_Select_All this column is a count(*) and never NULL, so the
                    ' DBNull branch only matters for other readers.
                    _imagecount = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("auditno", i) Then
                If reader.IsDBNull(i) Then
                    _auditno = Nothing
                Else
                    ' No block calls reader.Read or Close, so advancing to the next row and
                    ' closing the reader stay with the caller.
                    _auditno = reader.GetInt32(i)
                End If
            End If
        End Sub


#Region " SQL "

        ''' <summary>
        ''' Trace an invoice whose CUSTNO matches no DBMASTER row: dbcode, terms, cashclient,
        ''' paidby_name, customer_rep_empcode and the lead source, area and dealer columns come back
        ''' NULL, name falls back to CUSTOMER_NAME, and can_email is 0 because its subquery compares
        ''' against a NULL dbmaster.custno. The can_email subquery only tests its count against
        ''' zero, so 3 matching contacts and 1 both give 1. Both correlated subqueries return one
        ''' value per row, so unlike the joins they never multiply rows.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Select_All() As String
            Get
                ' The SQL sits in the CDATA section of an XML literal, and .Value returns it as
                ' written. That is why the "> 0" below needs no escaping; outside CDATA, '<' and
                ' '&' would have to be escaped. Every join is a LEFT join, so an invoice with no
                ' matching customer, rep, branch, warehouse or currency still appears, with those
                ' columns NULL. A join key that matches more than one row repeats the invoice.
                ' There is no WHERE or ORDER BY, so this text does not fix the row order. Each
                ' result column pairs with a key read in _FromSQLReader; if an alias is renamed
                ' and its key is no longer in colidx, that field keeps its previous value.
                Return <sql><![CDATA[SELECT
  INV_INVOICE.CUSTNO,
  INV_INVOICE.INVOICENO,
  INV_INVOICE.INVOICEAMT,
  INV_INVOICE.INVOICEDATE,
  INV_INVOICE.TRANSACTIONDATE,
  INV_INVOICE.TOTALINC,
  INV_INVOICE.INVOICETYPE,
  CASE WHEN INV_INVOICE.INVOICETYPE = 'C' THEN 'Cash' WHEN INV_INVOICE.INVOICETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS INVTYPE,
  INV_INVOICE.ORDERNO,
  DBMASTER.DBCODE,
  coalesce(DBMASTER.NAME,INV_INVOICE.CUSTOMER_NAME ) as name,
  INV_INVOICE.RECURINVOICENO,
  iif(
  (select count(*) from DBCONTACTDETAIL where ALLOWEMAIL = 1 AND EMAILADDRESS is not null and ACCOUNTS = 1 AND DBCONTACTDETAIL.CUSTNO = dbmaster.custno)
  > 0,1,0) as can_email,
  0 as selected,
  INV_INVOICE.QUOTENO,
  INV_INVOICE.JOBCARDNO,
  EMPREP.EMPCODE,
  INV_INVOICE.DISCOUNT_AMOUNT,
  INV_INVOICE.DISCOUNT_PERCENT,
  inv_invoice.editdate,
  inv_invoice.due,
  INV_INVOICE.TOTAL_DISCOUNT_AMT,
  INV_INVOICE.TOTAL_DISCOUNT_PERC,
  INV_INVOICE.TOTAL_DISCOUNT_LINE,
  INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount as turnover,
  INV_INVOICE.due_date,
  coalesce(INV_INVOICE.IS_PAID,0) as IS_PAID,
  INV_INVOICE.PAY_DATE,
  INV_INVOICE.SENT_EMAIL_DATE,
  DBPAYMENTTERMS.NAME AS terms,
  DBMASTER.CASHCLIENT,
  INV_INVOICE.SALESORDERNO,
  INV_INVOICE.BRANCHNO,
  INV_INVOICE.TOTALEX,
  INV_INVOICE.TILLNO,
  DBLEADSOURCE.DESCRIPTION AS cust_leadsource_descr,
  DBAREA.DESCRIPTION AS cust_salesarea_descr,
  dealer.NAMETRADING AS dealer_nametrading,
  inv_invoice.note,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  C_BRANCHES.BRANCH_NAME,
  C_CURRENCy.description as currencyname,
  c_currency.ISO_CURRENCY_CODE,
  INV_INVOICE.CUSTOMER_NAME,
  customer_rep.EMPCODE as customer_rep_empcode,
  INV_INVOICE.CUSTOMER_DELIVERY_TRACKINGNO,
  paidby.NAME as paidby_name,
  emp_edit.empcode as emp_edit_empcode,
  (select count(*) from inv_invoice_image where inv_invoice_image.invoiceno = inv_invoice.invoiceno ) as ImageCount,
  INV_INVOICE.AUDITNO
  
FROM
  INV_INVOICE
  LEFT OUTER JOIN DBMASTER ON INV_INVOICE.CUSTNO = DBMASTER.CUSTNO
  left join dbmaster as paidby on paidby.custno = DBMASTER.PAIDBYNO
  LEFT JOIN EMPLOYEES EMPREP ON INV_INVOICE.REPNO = EMPREP.EMPNO 
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  left join STOCK_WAREHOUSE on INV_INVOICE.SENDING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  left join C_BRANCHES on (INV_INVOICE.BRANCHNO = C_BRANCHES.BRANCHNO)      
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = INV_INVOICE.currencyno  
  LEFT JOIN EMPLOYEES as customer_rep ON DBMASTER.REP_EMPNO = customer_rep.EMPNO
  LEFT JOIN EMPLOYEES as emp_edit ON INV_INVOICE.USEREDIT = emp_edit.EMPNO]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' With every join LEFT and no WHERE, the count is never below the number of INV_INVOICE
        ''' rows. An invoice whose join key matches two rows of a joined table adds two to the
        ''' count, just as it gives two rows in the select.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Count_All() As String
            Get
                ' Counts rows over the same FROM clause as __SQL_Select_All, so the count matches
                ' the rows that select returns. This text is built apart from the select, so
                ' editing one does not change the other.
                Return <sql><![CDATA[SELECT count(*)
FROM
  INV_INVOICE
  LEFT OUTER JOIN DBMASTER ON INV_INVOICE.CUSTNO = DBMASTER.CUSTNO
  left join dbmaster as paidby on paidby.custno = DBMASTER.PAIDBYNO
  LEFT JOIN EMPLOYEES EMPREP ON INV_INVOICE.REPNO = EMPREP.EMPNO 
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO
  LEFT JOIN DBAREA ON DBMASTER.AREANO = DBAREA.AREANO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  left join STOCK_WAREHOUSE on INV_INVOICE.SENDING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  left join C_BRANCHES on (INV_INVOICE.BRANCHNO = C_BRANCHES.BRANCHNO)      
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = INV_INVOICE.currencyno  
  LEFT JOIN EMPLOYEES as customer_rep ON DBMASTER.REP_EMPNO = customer_rep.EMPNO
  LEFT JOIN EMPLOYEES as emp_edit ON INV_INVOICE.USEREDIT = emp_edit.EMPNO]]></sql>.Value
            End Get
        End Property


#End Region

#End Region

    End Class

End Namespace
