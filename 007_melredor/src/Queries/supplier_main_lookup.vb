' Holds one supplier row from a Firebird select that joins CRMASTER with employees, one address,
' town, two status tables, banks, groups and business forms. Data arrives either from an
' IDataReader through _FromSQLReader or from a name-keyed dictionary through _FromDictionary. Both
' write the private fields directly, while the public setters call PropertyHasChanged only when a
' value really differs. _Fields, _ToDictionary and the two load methods share the same 45 names,
' and these must stay aligned with the aliases in the select and in the count query that wraps it.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Supplier record built from CRMASTER joined with its lookup tables, loaded by the select at the
''' end of the class. It names no table and no primary key, and the key setter discards what it is
''' given. An instance therefore does not identify a single row by key.
''' </summary>
Public Class supplier_main_lookup
    Inherits DDBaseGeneric(Of supplier_main_lookup)

    ''' <summary>
    ''' Nullable, so a supplier number missing from the source stays Nothing instead of becoming 0,
    ''' as the Integer? setter, reader and dictionary paths all show.
    ''' </summary>
    Private _creditorno As Integer?
    ''' <summary>
    ''' Flags are plain Boolean, so after loading, a NULL column and a stored false both hold False
    ''' and cannot be told apart.
    ''' </summary>
    Private _active As Boolean
    Private _dispute As Boolean
    Private _telno As String
    Private _faxno As String
    Private _empcode As String
    ''' <summary>
    ''' Dates are Date?, which keeps NULL apart from every real date; the other Date? fields and
    ''' terms use the same rule.
    ''' </summary>
    Private _editdate As Date?
    Private _crcode As String
    Private _nametrading As String
    Private _terms As Integer?
    Private _backorder As Boolean
    Private _keywords As String
    Private _autodiscount As Decimal
    Private _selected As Boolean
    Private _is_vat_registered As Boolean
    Private _creditlimit As Decimal
    Private _dateaccopen As Date?
    Private _datelastbought As Date?
    Private _accountant_name As String
    ''' <summary>
    ''' Holds CRSTATUS.DESCRIPTION, the text of the supplier's first status, and not a column of
    ''' CRMASTER.
    ''' </summary>
    Private _description As String
    Private _vatregistration As String
    Private _companyno As String
    Private _town As String
    Private _allocation_type As String
    Private _is_po_approval_required As Boolean
    Private _purchaser_empcode As String
    Private _purchaser_firstname As String
    Private _last_price_increase As Date?
    Private _next_price_increase As Date?
    Private _brisavex_enable As Boolean
    Private _bank_name As String
    Private _bankaccno As String
    Private _industry_name As String
    Private _email_admin As String
    Private _email_orders As String
    Private _businessform_description As String
    Private _nota As String
    Private _settlementdiscount As Decimal
    Private _craccnoatsup As String
    Private _grn_update_supplier_listprice As Boolean
    Private _status2_description As String
    Private _custom_bool_1 As Boolean
    Private _custom_bool_2 As Boolean
    Private _custom_bool_3 As Boolean
    Private _custom_bool_4 As Boolean

    ''' <summary>
    ''' Fixed string, not computed from the SQL below. Like the other double-underscore members, it
    ''' is left out of data contract serialization.
    ''' </summary>
    <IgnoreDataMember()>
    Public ReadOnly Property __qhash As String
        Get
            Return "69bee36a849f9f5143dbc1ba9f033b98f47f0e9a"
        End Get
    End Property

    ''' <summary>
    ''' No table name, because the data comes from a multi-table query rather than one table.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' __pkcolname gives an empty string instead, so the two members show an absent value
            ' in different forms.
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Always Nothing; assignments are discarded.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Empty, in line with the absent primary key.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


#Region "Properties"

    ''' <summary>
    ''' Filled from CRMASTER.CREDITORNO, the same column the address subquery matches on. The
    ''' properties are Overridable, but the load and dictionary methods write the backing fields
    ''' directly, so an override of a setter is bypassed whenever rows are loaded.
    ''' </summary>
    <DataMember()>
    Public Overridable Property creditorno As Integer?
        Get
            Return _creditorno
        End Get
        Set(value As Integer?)
            ' PropertyHasChanged is raised only when the value differs, so assigning the current
            ' value again is silent. Nothing over Nothing is no change. A value over a stored
            ' Nothing compares unequal through Equals and counts as a change.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _creditorno.HasValue Then
                    ' Example: with 7 stored, setting Nothing marks a change, clears the field and
                    ' calls PropertyHasChanged("creditorno"); setting 7 again does nothing.
                    changed = True
                End If
            ElseIf Not value.Equals(_creditorno) Then
                changed = True
            End If
            If changed Then
                ' The field is written before PropertyHasChanged runs, so anything it does that
                ' reads this property already sees the new value, and if it throws the new value
                ' stays stored.
                _creditorno = value
                PropertyHasChanged("creditorno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from CRMASTER.AKTIEF through the alias active. Without that alias the reader would find
    ''' no column named active, and the flag would keep its earlier value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property active As Boolean
        Get
            Return _active
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Flags compare by value, so only a real flip is recorded as a change.
            If _active <> value Then
                changed = True
            End If
            If changed Then
                _active = value
                PropertyHasChanged("active")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.DISPUTE. As with every Boolean setter here, setting True twice in a row calls
    ''' PropertyHasChanged at most once.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dispute As Boolean
        Get
            Return _dispute
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _dispute <> value Then
                changed = True
            End If
            If changed Then
                _dispute = value
                PropertyHasChanged("dispute")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.TELNO. The setter does no trimming, so "123 " and "123" are different values
    ''' and replacing one with the other counts as a change.
    ''' </summary>
    <DataMember()>
    Public Overridable Property telno As String
        Get
            Return _telno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' String Equals is ordinal and case-sensitive. "abc" replacing "ABC" reports a change,
            ' and an empty string replacing Nothing also counts as a change.
            If value Is Nothing Then
                If _telno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_telno) Then
                changed = True
            End If
            If changed Then
                _telno = value
                PropertyHasChanged("telno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.FAXNO, with the same null handling and ordinal comparison as telno.
    ''' </summary>
    <DataMember()>
    Public Overridable Property faxno As String
        Get
            Return _faxno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _faxno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_faxno) Then
                changed = True
            End If
            If changed Then
                _faxno = value
                PropertyHasChanged("faxno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not a code of the supplier itself: it is EMPLOYEES.EMPCODE of the employee whose EMPNO
    ''' equals CRMASTER.USEREDIT. With a NULL USEREDIT or no matching employee, the left join gives
    ''' NULL and the field loads as Nothing.
    ''' </summary>
    <DataMember()>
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
    ''' From CRMASTER.EDITDATE, on the same supplier row whose USEREDIT supplies empcode.
    ''' </summary>
    <DataMember()>
    Public Overridable Property editdate As Date?
        Get
            Return _editdate
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            ' Dates compare by full value including the time part. A new time on the same day
            ' counts as a change.
            If Not value.HasValue Then
                If _editdate.HasValue Then
                    changed = True
                End If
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
    ''' From CRMASTER.CRCODE. Setting Nothing while Nothing is stored, or setting the same text
    ''' again, leaves both the field and the change reporting untouched.
    ''' </summary>
    <DataMember()>
    Public Overridable Property crcode As String
        Get
            Return _crcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _crcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_crcode) Then
                changed = True
            End If
            If changed Then
                _crcode = value
                PropertyHasChanged("crcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.NAMETRADING. An empty string is stored as given and is not turned into
    ''' Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property nametrading As String
        Get
            Return _nametrading
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _nametrading IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_nametrading) Then
                changed = True
            End If
            If changed Then
                _nametrading = value
                PropertyHasChanged("nametrading")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.TERMS. The reader path uses GetInt32 and the dictionary path accepts only a
    ''' boxed Integer, so the value must arrive as a 32-bit integer.
    ''' </summary>
    <DataMember()>
    Public Overridable Property terms As Integer?
        Get
            Return _terms
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _terms.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_terms) Then
                changed = True
            End If
            If changed Then
                _terms = value
                PropertyHasChanged("terms")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.BACKORDER. A new instance starts with False, so setting False before any load
    ''' reports nothing; only a switch between True and False is reported.
    ''' </summary>
    <DataMember()>
    Public Overridable Property backorder As Boolean
        Get
            Return _backorder
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _backorder <> value Then
                changed = True
            End If
            If changed Then
                _backorder = value
                PropertyHasChanged("backorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.KEYWORDS, loaded whole; unlike nota, the select does not cut it to a fixed
    ''' length.
    ''' </summary>
    <DataMember()>
    Public Overridable Property keywords As String
        Get
            Return _keywords
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _keywords IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_keywords) Then
                changed = True
            End If
            If changed Then
                _keywords = value
                PropertyHasChanged("keywords")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.AUTODISCOUNT. A new instance already holds 0, so setting 0 before any load
    ''' calls no PropertyHasChanged.
    ''' </summary>
    <DataMember()>
    Public Overridable Property autodiscount As Decimal
        Get
            Return _autodiscount
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal comparison ignores scale. Setting 5.00 while 5.0 is stored reports no change
            ' and keeps the stored 5.0.
            If _autodiscount <> value Then
                changed = True
            End If
            If changed Then
                _autodiscount = value
                PropertyHasChanged("autodiscount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Produced by the literal 0 in the select, so no database row carries a stored value for it.
    ''' It becomes True only through this setter or through a dictionary passed to _FromDictionary.
    ''' </summary>
    <DataMember()>
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _selected <> value Then
                changed = True
            End If
            If changed Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.IS_VAT_REGISTERED. This class does not link it to vatregistration; each one is
    ''' loaded and changed on its own.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_vat_registered As Boolean
        Get
            Return _is_vat_registered
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_vat_registered <> value Then
                changed = True
            End If
            If changed Then
                _is_vat_registered = value
                PropertyHasChanged("is_vat_registered")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.CREDITLIMIT. The setter accepts any Decimal, including negative values,
    ''' because no range is checked here.
    ''' </summary>
    <DataMember()>
    Public Overridable Property creditlimit As Decimal
        Get
            Return _creditlimit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Same scale rule as autodiscount: 1000.00 over a stored 1000 is no change.
            If _creditlimit <> value Then
                changed = True
            End If
            If changed Then
                _creditlimit = value
                PropertyHasChanged("creditlimit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.DATEACCOPEN. Setting Nothing while a date is stored reports a change and
    ''' clears the date.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dateaccopen As Date?
        Get
            Return _dateaccopen
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dateaccopen.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dateaccopen) Then
                changed = True
            End If
            If changed Then
                _dateaccopen = value
                PropertyHasChanged("dateaccopen")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.DATELASTBOUGHT, compared by full value like the other dates.
    ''' </summary>
    <DataMember()>
    Public Overridable Property datelastbought As Date?
        Get
            Return _datelastbought
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datelastbought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datelastbought) Then
                changed = True
            End If
            If changed Then
                _datelastbought = value
                PropertyHasChanged("datelastbought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.ACCOUNTANT_NAME, a text column of the supplier row and not a lookup into the
    ''' employees table.
    ''' </summary>
    <DataMember()>
    Public Overridable Property accountant_name As String
        Get
            Return _accountant_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _accountant_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_accountant_name) Then
                changed = True
            End If
            If changed Then
                _accountant_name = value
                PropertyHasChanged("accountant_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from CRSTATUS.DESCRIPTION for the status whose STATUSNO equals CRMASTER.STATUSNO1. The
    ''' select leaves that column without an alias, so its bare name DESCRIPTION is what maps here.
    ''' A second unaliased DESCRIPTION column would give two result columns with this name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.VATREGISTRATION. It is kept as text, so characters such as leading zeros or
    ''' spaces survive exactly as stored.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatregistration As String
        Get
            Return _vatregistration
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _vatregistration IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_vatregistration) Then
                changed = True
            End If
            If changed Then
                _vatregistration = value
                PropertyHasChanged("vatregistration")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.COMPANYNO, also held as text rather than as a number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property companyno As String
        Get
            Return _companyno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _companyno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_companyno) Then
                changed = True
            End If
            If changed Then
                _companyno = value
                PropertyHasChanged("companyno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Found in two steps: the correlated subquery picks at most one CRMASTERADDRESS row for the
    ''' supplier, and that row's CITY is matched to C_TOWN.TOWNNO. A supplier with no address, or
    ''' with a CITY that matches no town, gets Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property town As String
        Get
            Return _town
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _town IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_town) Then
                changed = True
            End If
            If changed Then
                _town = value
                PropertyHasChanged("town")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.ALLOCATION_TYPE. Any text is accepted, because the setter checks no list of
    ''' allowed values.
    ''' </summary>
    <DataMember()>
    Public Overridable Property allocation_type As String
        Get
            Return _allocation_type
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _allocation_type IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_allocation_type) Then
                changed = True
            End If
            If changed Then
                _allocation_type = value
                PropertyHasChanged("allocation_type")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.IS_PO_APPROVAL_REQUIRED. It is stored and changed like the other flags and has
    ''' no tie to purchaser_empcode in this class.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_po_approval_required As Boolean
        Get
            Return _is_po_approval_required
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_po_approval_required <> value Then
                changed = True
            End If
            If changed Then
                _is_po_approval_required = value
                PropertyHasChanged("is_po_approval_required")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From the second EMPLOYEES join, aliased emp_purchaser and matched on
    ''' CRMASTER.PURCHASER_EMPLOYEENO. It is separate from empcode, which follows USEREDIT, so the
    ''' two can name different employees for the same supplier.
    ''' </summary>
    <DataMember()>
    Public Overridable Property purchaser_empcode As String
        Get
            Return _purchaser_empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _purchaser_empcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_purchaser_empcode) Then
                changed = True
            End If
            If changed Then
                _purchaser_empcode = value
                PropertyHasChanged("purchaser_empcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From the same emp_purchaser row as purchaser_empcode, so both are Nothing together whenever
    ''' no purchaser employee matches.
    ''' </summary>
    <DataMember()>
    Public Overridable Property purchaser_firstname As String
        Get
            Return _purchaser_firstname
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _purchaser_firstname IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_purchaser_firstname) Then
                changed = True
            End If
            If changed Then
                _purchaser_firstname = value
                PropertyHasChanged("purchaser_firstname")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Selected without a table prefix, so the name has to resolve to a single joined table. A
    ''' column of the same name added to another joined table would make the reference ambiguous.
    ''' </summary>
    <DataMember()>
    Public Overridable Property last_price_increase As Date?
        Get
            Return _last_price_increase
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _last_price_increase.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_last_price_increase) Then
                changed = True
            End If
            If changed Then
                _last_price_increase = value
                PropertyHasChanged("last_price_increase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also unqualified in the select, so it follows the same rule as last_price_increase. The two
    ''' dates are stored and changed independently of each other.
    ''' </summary>
    <DataMember()>
    Public Overridable Property next_price_increase As Date?
        Get
            Return _next_price_increase
        End Get
        Set(value As Date?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _next_price_increase.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_next_price_increase) Then
                changed = True
            End If
            If changed Then
                _next_price_increase = value
                PropertyHasChanged("next_price_increase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.BRISAVEX_ENABLE. It is loaded, compared and serialized like the other flags.
    ''' </summary>
    <DataMember()>
    Public Overridable Property brisavex_enable As Boolean
        Get
            Return _brisavex_enable
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _brisavex_enable <> value Then
                changed = True
            End If
            If changed Then
                _brisavex_enable = value
                PropertyHasChanged("brisavex_enable")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The DESCRIPTION of the c_banks row whose bankno equals CRMASTER.BANKNO. The alias bank_name
    ''' keeps it apart from the unaliased status DESCRIPTION column.
    ''' </summary>
    <DataMember()>
    Public Overridable Property bank_name As String
        Get
            Return _bank_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _bank_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_bank_name) Then
                changed = True
            End If
            If changed Then
                _bank_name = value
                PropertyHasChanged("bank_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.bankaccno, the supplier's own column, not from c_banks.
    ''' </summary>
    <DataMember()>
    Public Overridable Property bankaccno As String
        Get
            Return _bankaccno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _bankaccno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_bankaccno) Then
                changed = True
            End If
            If changed Then
                _bankaccno = value
                PropertyHasChanged("bankaccno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from Dbgroups.display_text for the group whose groupno equals CRMASTER.GROUPNO, and
    ''' renamed to industry_name in the select.
    ''' </summary>
    <DataMember()>
    Public Overridable Property industry_name As String
        Get
            Return _industry_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _industry_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_industry_name) Then
                changed = True
            End If
            If changed Then
                _industry_name = value
                PropertyHasChanged("industry_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.EMAIL_ADMIN. No address format is checked, so any string, including an empty
    ''' one, is stored.
    ''' </summary>
    <DataMember()>
    Public Overridable Property email_admin As String
        Get
            Return _email_admin
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _email_admin IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_email_admin) Then
                changed = True
            End If
            If changed Then
                _email_admin = value
                PropertyHasChanged("email_admin")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.EMAIL_ORDERS, stored as given just like email_admin.
    ''' </summary>
    <DataMember()>
    Public Overridable Property email_orders As String
        Get
            Return _email_orders
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _email_orders IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_email_orders) Then
                changed = True
            End If
            If changed Then
                _email_orders = value
                PropertyHasChanged("email_orders")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The DESCRIPTION of the C_Businessform row matched on CRMASTER.BUSINESSFORMNO. The select
    ''' writes the alias as Businessform_DESCRIPTION, and because the alias is unquoted, Firebird
    ''' reports it in upper case.
    ''' </summary>
    <DataMember()>
    Public Overridable Property businessform_description As String
        Get
            Return _businessform_description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _businessform_description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_businessform_description) Then
                changed = True
            End If
            If changed Then
                _businessform_description = value
                PropertyHasChanged("businessform_description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loaded from the first 3200 characters of CRMASTER.nota, cast to VARCHAR(3200) in the select.
    ''' The setter places no length limit on text assigned here.
    ''' </summary>
    <DataMember()>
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
            ElseIf Not value.Equals(_nota) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.settlementdiscount. The setter checks no range, so any Decimal is stored.
    ''' </summary>
    <DataMember()>
    Public Overridable Property settlementdiscount As Decimal
        Get
            Return _settlementdiscount
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Same scale rule as autodiscount: 2.50 over a stored 2.5 is no change.
            If _settlementdiscount <> value Then
                changed = True
            End If
            If changed Then
                _settlementdiscount = value
                PropertyHasChanged("settlementdiscount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From crmaster.craccnoatsup, read as text exactly as stored.
    ''' </summary>
    <DataMember()>
    Public Overridable Property craccnoatsup As String
        Get
            Return _craccnoatsup
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _craccnoatsup IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_craccnoatsup) Then
                changed = True
            End If
            If changed Then
                _craccnoatsup = value
                PropertyHasChanged("craccnoatsup")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From crmaster.grn_update_supplier_listprice. Like every field here it is only stored,
    ''' compared and copied; this class applies no rule based on it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property grn_update_supplier_listprice As Boolean
        Get
            Return _grn_update_supplier_listprice
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _grn_update_supplier_listprice <> value Then
                changed = True
            End If
            If changed Then
                _grn_update_supplier_listprice = value
                PropertyHasChanged("grn_update_supplier_listprice")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From crstatus2.description for the row whose status2no equals CRMASTER.STATUSNO2. It is
    ''' separate from description, which follows STATUSNO1 into CRSTATUS.
    ''' </summary>
    <DataMember()>
    Public Overridable Property status2_description As String
        Get
            Return _status2_description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _status2_description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_status2_description) Then
                changed = True
            End If
            If changed Then
                _status2_description = value
                PropertyHasChanged("status2_description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The four custom flags map one to one onto CRMASTER.CUSTOM_BOOL_1 to CUSTOM_BOOL_4 and share
    ''' the same load, compare and copy rules.
    ''' </summary>
    <DataMember()>
    Public Overridable Property custom_bool_1 As Boolean
        Get
            Return _custom_bool_1
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool_1 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_1 = value
                PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.CUSTOM_BOOL_2, read by its own column name with no alias.
    ''' </summary>
    <DataMember()>
    Public Overridable Property custom_bool_2 As Boolean
        Get
            Return _custom_bool_2
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool_2 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_2 = value
                PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER.CUSTOM_BOOL_3, read by its own column name with no alias.
    ''' </summary>
    <DataMember()>
    Public Overridable Property custom_bool_3 As Boolean
        Get
            Return _custom_bool_3
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool_3 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_3 = value
                PropertyHasChanged("custom_bool_3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last of the 45 properties. Each one has a key of the same name in _Fields, _FromDictionary,
    ''' _ToDictionary and _FromSQLReader, so a new property needs an entry in all four as well as a
    ''' column or alias in both SQL texts.
    ''' </summary>
    <DataMember()>
    Public Overridable Property custom_bool_4 As Boolean
        Get
            Return _custom_bool_4
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool_4 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_4 = value
                PropertyHasChanged("custom_bool_4")
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Maps each of the 45 property names to its type. The keys must match the names used by
    ''' _FromDictionary, _ToDictionary and the aliases in the select. A new dictionary is built on
    ''' every call, and its capacity of 45 equals the entries added below.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity only sizes the table in advance. A 46th name would still be added; the
        ' dictionary would just grow.
        Dim d As New Dictionary(Of String, Type)(45)
        ' Nullable entries are recorded as Nullable(Of Integer) and Nullable(Of DateTime), which
        ' lets a caller tell the fields that can hold NULL apart from the Boolean, Decimal and
        ' String ones.
        d("creditorno") = GetType(Integer?)
        d("active") = GetType(Boolean)
        d("dispute") = GetType(Boolean)
        d("telno") = GetType(String)
        d("faxno") = GetType(String)
        d("empcode") = GetType(String)
        d("editdate") = GetType(Date?)
        d("crcode") = GetType(String)
        d("nametrading") = GetType(String)
        d("terms") = GetType(Integer?)
        d("backorder") = GetType(Boolean)
        d("keywords") = GetType(String)
        d("autodiscount") = GetType(Decimal)
        ' Listed with the rest although no table column supplies it; the select fills it with a
        ' literal.
        d("selected") = GetType(Boolean)
        d("is_vat_registered") = GetType(Boolean)
        d("creditlimit") = GetType(Decimal)
        d("dateaccopen") = GetType(Date?)
        d("datelastbought") = GetType(Date?)
        d("accountant_name") = GetType(String)
        d("description") = GetType(String)
        d("vatregistration") = GetType(String)
        d("companyno") = GetType(String)
        d("town") = GetType(String)
        d("allocation_type") = GetType(String)
        d("is_po_approval_required") = GetType(Boolean)
        d("purchaser_empcode") = GetType(String)
        d("purchaser_firstname") = GetType(String)
        d("last_price_increase") = GetType(Date?)
        d("next_price_increase") = GetType(Date?)
        d("brisavex_enable") = GetType(Boolean)
        d("bank_name") = GetType(String)
        d("bankaccno") = GetType(String)
        d("industry_name") = GetType(String)
        d("email_admin") = GetType(String)
        d("email_orders") = GetType(String)
        d("businessform_description") = GetType(String)
        d("nota") = GetType(String)
        d("settlementdiscount") = GetType(Decimal)
        d("craccnoatsup") = GetType(String)
        d("grn_update_supplier_listprice") = GetType(Boolean)
        d("status2_description") = GetType(String)
        d("custom_bool_1") = GetType(Boolean)
        d("custom_bool_2") = GetType(Boolean)
        d("custom_bool_3") = GetType(Boolean)
        d("custom_bool_4") = GetType(Boolean)
        ' Each caller gets its own dictionary, so changing it does not affect later calls.
        Return d
    End Function

    ''' <summary>
    ''' Loads the backing fields from a dictionary keyed by property name. The fields are written
    ''' directly, so PropertyHasChanged is not raised. A key that is absent leaves its field
    ''' unchanged, so a partial dictionary updates only the fields it names. DBNull becomes Nothing
    ''' for strings, dates and nullable integers, False for flags and 0 for decimals. A plain
    ''' Nothing, which _ToDictionary writes for empty fields, ends the same way through the casts
    ''' below. The output of _ToDictionary therefore loads back to the same state.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' varray is shared by every lookup. TryGetValue overwrites it each time and resets it to
        ' Nothing for a missing key, but it is read only inside an If that has just confirmed the
        ' key.
        Dim varray As Object = Nothing
        ' Example: a dictionary holding only creditorno = 12 and active = DBNull sets _creditorno
        ' to 12 and _active to False, and leaves the other 43 fields as they were.
        If (dict.TryGetValue("creditorno", varray)) Then
            ' DBNull is tested before any conversion because DirectCast and CBool throw
            ' InvalidCastException on a DBNull value.
            If (TypeOf varray Is System.DBNull) Then
                _creditorno = Nothing
            Else
                ' DirectCast only unboxes an Integer or Nothing. A Long, Short, Decimal or numeric
                ' string in the dictionary throws InvalidCastException instead of being converted.
                _creditorno = DirectCast(varray, Integer?)
            End If
        End If
        If (dict.TryGetValue("active", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _active = False
            Else
                ' CBool converts rather than unboxes. Any nonzero number gives True, and the words
                ' True and False are accepted. Text that is neither a Boolean word nor a number
                ' throws InvalidCastException.
                _active = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("dispute", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _dispute = False
            Else
                _dispute = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("telno", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _telno = Nothing
            Else
                ' CStr converts values that are not strings as well, so a boxed 42 loads as the
                ' text "42" instead of failing.
                _telno = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("faxno", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _faxno = Nothing
            Else
                _faxno = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("empcode", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _empcode = Nothing
            Else
                _empcode = CStr(varray)
            End If
        End If
        ' A boxed DateTime unboxes straight into Date?, so a value that came from a reader or from
        ' _ToDictionary loads unchanged.
        If (dict.TryGetValue("editdate", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _editdate = Nothing
            Else
                ' DirectCast needs a boxed Date or Nothing; a date held as a string throws
                ' InvalidCastException.
                _editdate = DirectCast(varray, Date?)
            End If
        End If
        If (dict.TryGetValue("crcode", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _crcode = Nothing
            Else
                _crcode = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("nametrading", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _nametrading = Nothing
            Else
                _nametrading = CStr(varray)
            End If
        End If
        ' An exception from any cast stops the method at that key. Fields handled earlier keep
        ' their new values, because nothing here undoes them.
        If (dict.TryGetValue("terms", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _terms = Nothing
            Else
                _terms = DirectCast(varray, Integer?)
            End If
        End If
        If (dict.TryGetValue("backorder", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _backorder = False
            Else
                _backorder = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("keywords", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _keywords = Nothing
            Else
                _keywords = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("autodiscount", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                ' Assigning Nothing to a Decimal stores 0, so a NULL discount loads as 0 and
                ' cannot be told apart from a stored zero.
                _autodiscount = Nothing
            Else
                ' CDec parses a string with the current culture. The same text can therefore give
                ' different values on machines with different decimal separators.
                _autodiscount = CDec(varray)
            End If
        End If
        ' Apart from the setter, this is the only route by which selected can become True; for
        ' example, a dictionary value of 1 gives True through CBool.
        If (dict.TryGetValue("selected", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _selected = False
            Else
                _selected = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("is_vat_registered", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _is_vat_registered = False
            Else
                _is_vat_registered = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("creditlimit", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                ' NULL loads as 0, the same as a credit limit of zero.
                _creditlimit = Nothing
            Else
                ' CDec converts any numeric type, unlike the DirectCast fields. A boxed Integer
                ' 1500 or Double 1500.5 loads as the same value in Decimal form.
                _creditlimit = CDec(varray)
            End If
        End If
        If (dict.TryGetValue("dateaccopen", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _dateaccopen = Nothing
            Else
                _dateaccopen = DirectCast(varray, Date?)
            End If
        End If
        If (dict.TryGetValue("datelastbought", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _datelastbought = Nothing
            Else
                _datelastbought = DirectCast(varray, Date?)
            End If
        End If
        If (dict.TryGetValue("accountant_name", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _accountant_name = Nothing
            Else
                _accountant_name = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("description", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _description = Nothing
            Else
                _description = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("vatregistration", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _vatregistration = Nothing
            Else
                _vatregistration = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("companyno", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _companyno = Nothing
            Else
                _companyno = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("town", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _town = Nothing
            Else
                _town = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("allocation_type", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _allocation_type = Nothing
            Else
                _allocation_type = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("is_po_approval_required", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _is_po_approval_required = False
            Else
                _is_po_approval_required = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("purchaser_empcode", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _purchaser_empcode = Nothing
            Else
                _purchaser_empcode = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("purchaser_firstname", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _purchaser_firstname = Nothing
            Else
                _purchaser_firstname = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("last_price_increase", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _last_price_increase = Nothing
            Else
                _last_price_increase = DirectCast(varray, Date?)
            End If
        End If
        If (dict.TryGetValue("next_price_increase", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _next_price_increase = Nothing
            Else
                _next_price_increase = DirectCast(varray, Date?)
            End If
        End If
        If (dict.TryGetValue("brisavex_enable", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _brisavex_enable = False
            Else
                _brisavex_enable = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("bank_name", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _bank_name = Nothing
            Else
                _bank_name = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("bankaccno", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _bankaccno = Nothing
            Else
                _bankaccno = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("industry_name", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _industry_name = Nothing
            Else
                _industry_name = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("email_admin", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _email_admin = Nothing
            Else
                _email_admin = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("email_orders", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _email_orders = Nothing
            Else
                _email_orders = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("businessform_description", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _businessform_description = Nothing
            Else
                _businessform_description = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("nota", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _nota = Nothing
            Else
                _nota = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("settlementdiscount", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                ' NULL loads as 0, as for autodiscount.
                _settlementdiscount = Nothing
            Else
                _settlementdiscount = CDec(varray)
            End If
        End If
        If (dict.TryGetValue("craccnoatsup", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _craccnoatsup = Nothing
            Else
                _craccnoatsup = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("grn_update_supplier_listprice", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _grn_update_supplier_listprice = False
            Else
                _grn_update_supplier_listprice = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("status2_description", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _status2_description = Nothing
            Else
                _status2_description = CStr(varray)
            End If
        End If
        If (dict.TryGetValue("custom_bool_1", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _custom_bool_1 = False
            Else
                _custom_bool_1 = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("custom_bool_2", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _custom_bool_2 = False
            Else
                _custom_bool_2 = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("custom_bool_3", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _custom_bool_3 = False
            Else
                _custom_bool_3 = CBool(varray)
            End If
        End If
        If (dict.TryGetValue("custom_bool_4", varray)) Then
            If (TypeOf varray Is System.DBNull) Then
                _custom_bool_4 = False
            Else
                ' Each key touches only its own field, so the order of these blocks has no effect
                ' on the result.
                _custom_bool_4 = CBool(varray)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every backing field into a new dictionary keyed by property name. Empty nullable and
    ''' string fields are stored as Nothing, not DBNull. The capacity of 45 equals the number of
    ''' keys added, and the keys must stay the same as those read by _FromDictionary.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The result always holds all 45 keys, even when the state was built from a partial
        ' dictionary or a partial colidx.
        Dim d As New Dictionary(Of String, Object)(45)
        ' Boxing an empty Integer? gives Nothing, and boxing a filled one gives a boxed Integer.
        ' Both are exactly what the DirectCast in _FromDictionary accepts.
        d("creditorno") = _creditorno
        ' Booleans and Decimals are boxed as values and never appear as Nothing.
        d("active") = _active
        d("dispute") = _dispute
        ' Strings go in as the same reference; because String is immutable, the dictionary cannot
        ' change the field's text.
        d("telno") = _telno
        d("faxno") = _faxno
        d("empcode") = _empcode
        d("editdate") = _editdate
        d("crcode") = _crcode
        d("nametrading") = _nametrading
        d("terms") = _terms
        d("backorder") = _backorder
        d("keywords") = _keywords
        ' A decimal that was loaded from NULL appears here as 0, so this dictionary alone cannot
        ' bring the NULL back.
        d("autodiscount") = _autodiscount
        ' selected is copied too, so a value set through its setter survives a round trip through
        ' the dictionary.
        d("selected") = _selected
        d("is_vat_registered") = _is_vat_registered
        d("creditlimit") = _creditlimit
        d("dateaccopen") = _dateaccopen
        d("datelastbought") = _datelastbought
        d("accountant_name") = _accountant_name
        d("description") = _description
        d("vatregistration") = _vatregistration
        d("companyno") = _companyno
        d("town") = _town
        d("allocation_type") = _allocation_type
        d("is_po_approval_required") = _is_po_approval_required
        d("purchaser_empcode") = _purchaser_empcode
        d("purchaser_firstname") = _purchaser_firstname
        d("last_price_increase") = _last_price_increase
        d("next_price_increase") = _next_price_increase
        d("brisavex_enable") = _brisavex_enable
        d("bank_name") = _bank_name
        d("bankaccno") = _bankaccno
        d("industry_name") = _industry_name
        d("email_admin") = _email_admin
        d("email_orders") = _email_orders
        d("businessform_description") = _businessform_description
        d("nota") = _nota
        d("settlementdiscount") = _settlementdiscount
        d("craccnoatsup") = _craccnoatsup
        d("grn_update_supplier_listprice") = _grn_update_supplier_listprice
        d("status2_description") = _status2_description
        d("custom_bool_1") = _custom_bool_1
        d("custom_bool_2") = _custom_bool_2
        d("custom_bool_3") = _custom_bool_3
        d("custom_bool_4") = _custom_bool_4
        ' Value-type fields were boxed as copies, so editing the returned dictionary leaves this
        ' instance unchanged.
        Return d
    End Function

    ''' <summary>
    ''' Fills the backing fields from the current reader row without going through the setters, so
    ''' no change is reported. colidx maps a column name to its ordinal. A name missing from colidx
    ''' leaves that field as it was; the field is not cleared. The keys are looked up in lower case,
    ''' but Firebird reports unquoted column names and aliases in upper case. colidx therefore has
    ''' to hold lower-cased names or use a case-insensitive comparer. A NULL column becomes Nothing
    ''' for strings, dates and nullable integers, False for flags and 0 for decimals.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' pos is reused for every column. Each read happens only when TryGetValue has just set pos
        ' for that column, so an ordinal from an earlier column is never used.
        Dim pos As Integer = 0
        ' Example: if colidx maps creditorno to 0 and the current row's CREDITORNO is 1042, pos
        ' becomes 0 and _creditorno becomes 1042. If colidx has no creditorno key, the reader is
        ' not touched for this field.
        If (colidx.TryGetValue("creditorno", pos)) Then
            ' IsDBNull is checked first because the typed Get methods of IDataReader are not meant
            ' for NULL values.
            If reader.IsDBNull(pos) Then
                _creditorno = Nothing
            Else
                _creditorno = reader.GetInt32(pos)
            End If
        End If
        If (colidx.TryGetValue("active", pos)) Then
            If reader.IsDBNull(pos) Then
                _active = False
            Else
                _active = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("dispute", pos)) Then
            If reader.IsDBNull(pos) Then
                _dispute = False
            Else
                _dispute = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("telno", pos)) Then
            If reader.IsDBNull(pos) Then
                _telno = Nothing
            Else
                ' Nothing here trims the text, so any trailing spaces the provider returns stay in
                ' the field and take part in the setter's ordinal comparison.
                _telno = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("faxno", pos)) Then
            If reader.IsDBNull(pos) Then
                _faxno = Nothing
            Else
                _faxno = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("empcode", pos)) Then
            If reader.IsDBNull(pos) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("editdate", pos)) Then
            If reader.IsDBNull(pos) Then
                _editdate = Nothing
            Else
                ' Any time part the column holds is kept, and it counts when the editdate setter
                ' later compares values.
                _editdate = reader.GetDateTime(pos)
            End If
        End If
        If (colidx.TryGetValue("crcode", pos)) Then
            If reader.IsDBNull(pos) Then
                _crcode = Nothing
            Else
                _crcode = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("nametrading", pos)) Then
            If reader.IsDBNull(pos) Then
                _nametrading = Nothing
            Else
                _nametrading = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("terms", pos)) Then
            If reader.IsDBNull(pos) Then
                _terms = Nothing
            Else
                _terms = reader.GetInt32(pos)
            End If
        End If
        If (colidx.TryGetValue("backorder", pos)) Then
            If reader.IsDBNull(pos) Then
                _backorder = False
            Else
                _backorder = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("keywords", pos)) Then
            If reader.IsDBNull(pos) Then
                _keywords = Nothing
            Else
                _keywords = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("autodiscount", pos)) Then
            If reader.IsDBNull(pos) Then
                ' Assigning Nothing to a Decimal stores 0, so a NULL column cannot be told apart
                ' from a stored zero.
                _autodiscount = Nothing
            Else
                _autodiscount = reader.GetDecimal(pos)
            End If
        End If
        ' With the select below this column is the literal 0, so the flag loads as False.
        If (colidx.TryGetValue("selected", pos)) Then
            If reader.IsDBNull(pos) Then
                _selected = False
            Else
                _selected = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("is_vat_registered", pos)) Then
            If reader.IsDBNull(pos) Then
                _is_vat_registered = False
            Else
                _is_vat_registered = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("creditlimit", pos)) Then
            If reader.IsDBNull(pos) Then
                ' NULL becomes a credit limit of 0.
                _creditlimit = Nothing
            Else
                _creditlimit = reader.GetDecimal(pos)
            End If
        End If
        If (colidx.TryGetValue("dateaccopen", pos)) Then
            If reader.IsDBNull(pos) Then
                _dateaccopen = Nothing
            Else
                _dateaccopen = reader.GetDateTime(pos)
            End If
        End If
        If (colidx.TryGetValue("datelastbought", pos)) Then
            If reader.IsDBNull(pos) Then
                _datelastbought = Nothing
            Else
                _datelastbought = reader.GetDateTime(pos)
            End If
        End If
        If (colidx.TryGetValue("accountant_name", pos)) Then
            If reader.IsDBNull(pos) Then
                _accountant_name = Nothing
            Else
                _accountant_name = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("description", pos)) Then
            If reader.IsDBNull(pos) Then
                _description = Nothing
            Else
                _description = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("vatregistration", pos)) Then
            If reader.IsDBNull(pos) Then
                _vatregistration = Nothing
            Else
                _vatregistration = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("companyno", pos)) Then
            If reader.IsDBNull(pos) Then
                _companyno = Nothing
            Else
                _companyno = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("town", pos)) Then
            If reader.IsDBNull(pos) Then
                _town = Nothing
            Else
                ' NULL here also covers a supplier whose address subquery found no row, because
                ' the town join then has no CITY to match.
                _town = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("allocation_type", pos)) Then
            If reader.IsDBNull(pos) Then
                _allocation_type = Nothing
            Else
                _allocation_type = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("is_po_approval_required", pos)) Then
            If reader.IsDBNull(pos) Then
                _is_po_approval_required = False
            Else
                _is_po_approval_required = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("purchaser_empcode", pos)) Then
            If reader.IsDBNull(pos) Then
                _purchaser_empcode = Nothing
            Else
                _purchaser_empcode = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("purchaser_firstname", pos)) Then
            If reader.IsDBNull(pos) Then
                _purchaser_firstname = Nothing
            Else
                _purchaser_firstname = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("last_price_increase", pos)) Then
            If reader.IsDBNull(pos) Then
                _last_price_increase = Nothing
            Else
                _last_price_increase = reader.GetDateTime(pos)
            End If
        End If
        If (colidx.TryGetValue("next_price_increase", pos)) Then
            If reader.IsDBNull(pos) Then
                _next_price_increase = Nothing
            Else
                _next_price_increase = reader.GetDateTime(pos)
            End If
        End If
        If (colidx.TryGetValue("brisavex_enable", pos)) Then
            If reader.IsDBNull(pos) Then
                _brisavex_enable = False
            Else
                _brisavex_enable = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("bank_name", pos)) Then
            If reader.IsDBNull(pos) Then
                _bank_name = Nothing
            Else
                _bank_name = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("bankaccno", pos)) Then
            If reader.IsDBNull(pos) Then
                _bankaccno = Nothing
            Else
                _bankaccno = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("industry_name", pos)) Then
            If reader.IsDBNull(pos) Then
                _industry_name = Nothing
            Else
                ' NULL when CRMASTER.GROUPNO matches no Dbgroups row, as well as when display_text
                ' itself is NULL.
                _industry_name = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("email_admin", pos)) Then
            If reader.IsDBNull(pos) Then
                _email_admin = Nothing
            Else
                _email_admin = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("email_orders", pos)) Then
            If reader.IsDBNull(pos) Then
                _email_orders = Nothing
            Else
                _email_orders = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("businessform_description", pos)) Then
            If reader.IsDBNull(pos) Then
                _businessform_description = Nothing
            Else
                _businessform_description = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("nota", pos)) Then
            If reader.IsDBNull(pos) Then
                _nota = Nothing
            Else
                ' Read through the select below, the note holds at most 3200 characters.
                _nota = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("settlementdiscount", pos)) Then
            If reader.IsDBNull(pos) Then
                ' NULL becomes a settlement discount of 0.
                _settlementdiscount = Nothing
            Else
                _settlementdiscount = reader.GetDecimal(pos)
            End If
        End If
        If (colidx.TryGetValue("craccnoatsup", pos)) Then
            If reader.IsDBNull(pos) Then
                _craccnoatsup = Nothing
            Else
                _craccnoatsup = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("grn_update_supplier_listprice", pos)) Then
            If reader.IsDBNull(pos) Then
                _grn_update_supplier_listprice = False
            Else
                _grn_update_supplier_listprice = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("status2_description", pos)) Then
            If reader.IsDBNull(pos) Then
                _status2_description = Nothing
            Else
                _status2_description = reader.GetString(pos)
            End If
        End If
        If (colidx.TryGetValue("custom_bool_1", pos)) Then
            If reader.IsDBNull(pos) Then
                _custom_bool_1 = False
            Else
                _custom_bool_1 = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("custom_bool_2", pos)) Then
            If reader.IsDBNull(pos) Then
                _custom_bool_2 = False
            Else
                _custom_bool_2 = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("custom_bool_3", pos)) Then
            If reader.IsDBNull(pos) Then
                _custom_bool_3 = False
            Else
                _custom_bool_3 = reader.GetBoolean(pos)
            End If
        End If
        If (colidx.TryGetValue("custom_bool_4", pos)) Then
            If reader.IsDBNull(pos) Then
                _custom_bool_4 = False
            Else
                ' The fields then match the current row only for keys present in colidx. Reusing
                ' one instance across rows with a partial colidx can therefore mix values from
                ' different rows.
                _custom_bool_4 = reader.GetBoolean(pos)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The aliases in this select give the names that _FromSQLReader looks up, and unaliased
    ''' columns such as CRSTATUS.DESCRIPTION and C_TOWN.TOWN are matched by their bare column name.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Every join is a LEFT JOIN, so each CRMASTER row appears even when a lookup has no
            ' match, and the unmatched columns come back NULL. The correlated subquery uses ROWS 1
            ' to keep at most one CRMASTERADDRESS row per supplier. The select has no WHERE or
            ' ORDER BY, so it returns every supplier in an order the database chooses.
            Return <sql><![CDATA[SELECT
  CRMASTER.CREDITORNO,
  CRMASTER.AKTIEF AS active,
  CRMASTER.DISPUTE,
  CRMASTER.TELNO,
  CRMASTER.FAXNO,
  EMPLOYEES.EMPCODE,
  CRMASTER.EDITDATE,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,
  CRMASTER.TERMS,
  CRMASTER.BACKORDER, 
  CRMASTER.KEYWORDS,
  CRMASTER.AUTODISCOUNT,
  0 AS selected, 
  CRMASTER.IS_VAT_REGISTERED,
  CRMASTER.CREDITLIMIT,
  CRMASTER.DATEACCOPEN,  
  CRMASTER.DATELASTBOUGHT,
  CRMASTER.ACCOUNTANT_NAME,
  CRSTATUS.DESCRIPTION,
  CRMASTER.VATREGISTRATION,
  CRMASTER.COMPANYNO,
  C_TOWN.TOWN,
  CRMASTER.ALLOCATION_TYPE,
  CRMASTER.IS_PO_APPROVAL_REQUIRED,
  emp_purchaser.empcode as purchaser_empcode,
  emp_purchaser.firstname as purchaser_firstname,
  last_price_increase,
  next_price_increase,
  CRMASTER.BRISAVEX_ENABLE,
  c_banks.description as bank_name,
  CRMASTER.bankaccno,
  Dbgroups.display_text as industry_name,
  CRMASTER.EMAIL_ADMIN,
  CRMASTER.EMAIL_ORDERS,
  C_Businessform.DESCRIPTION as Businessform_DESCRIPTION,
  cast(SUBSTRING(CRMASTER.nota FROM 1 FOR 3200) as VARCHAR(3200)) as nota,
  CRMASTER.settlementdiscount,
  crmaster.craccnoatsup,
  crmaster.grn_update_supplier_listprice,
  crstatus2.description as status2_description,
  CRMASTER.CUSTOM_BOOL_1,  
  CRMASTER.CUSTOM_BOOL_2,
  CRMASTER.CUSTOM_BOOL_3,
  CRMASTER.CUSTOM_BOOL_4
  
FROM
  CRMASTER
  LEFT JOIN EMPLOYEES ON CRMASTER.USEREDIT = EMPLOYEES.EMPNO
  LEFT JOIN CRMASTERADDRESS ON CRMASTERADDRESS.addressno = (select addressno from CRMASTERADDRESS where CRMASTERADDRESS.creditorno = CRMASTER.CREDITORNO rows 1)
  LEFT JOIN CRSTATUS ON CRMASTER.STATUSNO1 = CRSTATUS.STATUSNO
  LEFT JOIN C_TOWN ON CRMASTERADDRESS.CITY = C_TOWN.TOWNNO   
  left join employees as emp_purchaser on  emp_purchaser.empno = crmaster.purchaser_employeeno
  left join c_banks on c_banks.bankno = crmaster.bankno 
  left join Dbgroups on Dbgroups.groupno = crmaster.groupno   
  left join C_Businessform on C_Businessform.businessformno = crmaster.businessformno
  left join crstatus2 on crstatus2.status2no = crmaster.statusno2
   ]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Each LEFT JOIN can add rows only when its key value occurs more than once in the joined
    ''' table, and the address join is no exception; that is the only way the count can exceed the
    ''' number of CRMASTER rows.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The same select is wrapped as a derived table, so the count equals the number of
            ' rows that select returns, including any repeats caused by the joins. Keep the inner
            ' text identical to __SQL_Select_All whenever either one changes, or the count stops
            ' matching the rows. The closing parenthesis of the derived table sits inside the
            ' CDATA block. CDATA lets the SQL keep characters such as < and & unescaped, and
            ' .Value returns the text without the sql tags.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  CRMASTER.CREDITORNO,
  CRMASTER.AKTIEF AS active,
  CRMASTER.DISPUTE,
  CRMASTER.TELNO,
  CRMASTER.FAXNO,
  EMPLOYEES.EMPCODE,
  CRMASTER.EDITDATE,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,
  CRMASTER.TERMS,
  CRMASTER.BACKORDER, 
  CRMASTER.KEYWORDS,
  CRMASTER.AUTODISCOUNT,
  0 AS selected, 
  CRMASTER.IS_VAT_REGISTERED,
  CRMASTER.CREDITLIMIT,
  CRMASTER.DATEACCOPEN,  
  CRMASTER.DATELASTBOUGHT,
  CRMASTER.ACCOUNTANT_NAME,
  CRSTATUS.DESCRIPTION,
  CRMASTER.VATREGISTRATION,
  CRMASTER.COMPANYNO,
  C_TOWN.TOWN,
  CRMASTER.ALLOCATION_TYPE,
  CRMASTER.IS_PO_APPROVAL_REQUIRED,
  emp_purchaser.empcode as purchaser_empcode,
  emp_purchaser.firstname as purchaser_firstname,
  last_price_increase,
  next_price_increase,
  CRMASTER.BRISAVEX_ENABLE,
  c_banks.description as bank_name,
  CRMASTER.bankaccno,
  Dbgroups.display_text as industry_name,
  CRMASTER.EMAIL_ADMIN,
  CRMASTER.EMAIL_ORDERS,
  C_Businessform.DESCRIPTION as Businessform_DESCRIPTION,
  cast(SUBSTRING(CRMASTER.nota FROM 1 FOR 3200) as VARCHAR(3200)) as nota,
  CRMASTER.settlementdiscount,
  crmaster.craccnoatsup,
  crmaster.grn_update_supplier_listprice,
  crstatus2.description as status2_description,
  CRMASTER.CUSTOM_BOOL_1,  
  CRMASTER.CUSTOM_BOOL_2,
  CRMASTER.CUSTOM_BOOL_3,
  CRMASTER.CUSTOM_BOOL_4
  
FROM
  CRMASTER
  LEFT JOIN EMPLOYEES ON CRMASTER.USEREDIT = EMPLOYEES.EMPNO
  LEFT JOIN CRMASTERADDRESS ON CRMASTERADDRESS.addressno = (select addressno from CRMASTERADDRESS where CRMASTERADDRESS.creditorno = CRMASTER.CREDITORNO rows 1)
  LEFT JOIN CRSTATUS ON CRMASTER.STATUSNO1 = CRSTATUS.STATUSNO
  LEFT JOIN C_TOWN ON CRMASTERADDRESS.CITY = C_TOWN.TOWNNO   
  left join employees as emp_purchaser on  emp_purchaser.empno = crmaster.purchaser_employeeno
  left join c_banks on c_banks.bankno = crmaster.bankno 
  left join Dbgroups on Dbgroups.groupno = crmaster.groupno   
  left join C_Businessform on C_Businessform.businessformno = crmaster.businessformno
  left join crstatus2 on crstatus2.status2no = crmaster.statusno2
   )]]></sql>.Value
        End Get
    End Property


End Class
End Namespace
