' Maps each row of a multi-table licence and billing query onto a serialisable record whose
' setters report changes. __SQL_Select_All holds the query text, and __SQL_Count_All wraps that
' same text to count its rows; the class returns both strings but runs neither. A record is filled
' in one of two ways: from a data reader through _FromSQLReader, given a map from column name to
' ordinal, or from a name-to-value dictionary through _FromDictionary. _ToDictionary builds such a
' dictionary with the same 36 keys that _Fields lists. The properties, _Fields and the three
' mapping methods are tied together only by matching column names, so a column must be renamed or
' retyped in all of them at once.
Imports System.Runtime.Serialization

Namespace Queries
	
''' <summary>
''' Read-only result row of a multi-table query: one row per SI_CLIENT row with its customer, open
''' recurring invoice, licence totals and last invoice. __table and __primarykey return Nothing and
''' __pkcolname an empty string, so no single table or key identifies a row; its contents come from
''' __SQL_Select_All.
''' </summary>
Public Class si_license_lookup
    Inherits DDBaseGeneric(Of si_license_lookup)

#Region " Properties " 

    ''' <summary>
    ''' A literal, not derived from the SQL below, so editing the query leaves it unchanged.
    ''' </summary>
    <IgnoreDataMember()> Public ReadOnly Property __qhash() As String
        Get
            ' A fixed literal, the same for every instance. IgnoreDataMember keeps it out of the
            ' serialised record. Unlike the other double-underscore members it is neither
            ' Overridable nor an override, so a subclass cannot redefine it.
            Return "f97425ad22733f622e8149337d17006ee0be8fd2"
        End Get
    End Property

    ''' <summary>
    ''' IgnoreDataMember on this and the other double-underscore members keeps them out of
    ''' DataContract serialisation. A serialised record therefore carries only the 36 properties
    ''' marked DataMember, which are also exactly the names in _Fields.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value, so assigning a key to
    ''' this record has no effect.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property


    ''' <summary>
    ''' ReadOnly like __table, but it returns an empty string where __table returns Nothing. A check
    ''' for Nothing alone would treat these two members differently.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Every setter here raises PropertyHasChanged only when the value really differs. It assigns
    ''' the field first so handlers read the new value. String comparison is ordinal and
    ''' case-sensitive: a change of case alone counts as a change, and so does Nothing against an
    ''' empty string.
    ''' </summary>
    <DataMember()> Public Overridable Property dbcode() As String
        Get
            Return _dbcode
        End Get
        Set(ByVal val As String)
            ' changed starts False and only the comparison below can set it. Assigning the value
            ' the field already holds therefore leaves both the field and the notification
            ' untouched.
            Dim changed As Boolean = False

            ' The Nothing test has to come before val.Equals, because calling Equals on a Nothing
            ' reference throws NullReferenceException. The same order appears in every String
            ' setter.
            If val Is Nothing Then
                If Not _dbcode Is Nothing Then
                    changed = True
                End If
            Else
                ' String.Equals returns False for a Nothing argument, so a first value over an
                ' unset field always counts as a change. Example: field Nothing and val "A1" give
                ' changed True; field "A1" and val "a1" also give True; field "A1" and val "A1"
                ' give False.
                If Not val.Equals(_dbcode) Then
                    changed = True
                End If
            End If

            If changed Then
                _dbcode = val
                ' The literal passed here must stay equal to the property name. Renaming the
                ' property without this string would report a name that no property or _Fields key
                ' carries any more.
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field that _FromDictionary and _FromSQLReader write directly, bypassing the
    ''' comparison and notification above. It is loaded from DBMASTER.DBCODE, so it stays Nothing
    ''' for an SI_CLIENT row with no DBMASTER match.
    ''' </summary>
    Private _dbcode As String

    ''' <summary>
    ''' For the Nullable properties, Nothing against a value counts as a change in either direction.
    ''' Two empty values do not.
    ''' </summary>
    <DataMember()> Public Overridable Property custno() As Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custno.HasValue Then
                    changed = True
                End If
            Else
                ' Equals boxes _custno before comparing, and an empty field boxes to Nothing,
                ' which compares unequal to any value. Example: field empty and val 42 give
                ' changed True; field 42 and val 42 give False and no call.
                If Not val.Equals(_custno) Then
                    changed = True
                End If
            End If

            If changed Then
                _custno = val
                PropertyHasChanged("custno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from DBMASTER.CUSTNO, not from SI_CLIENT.CUSTOMERNO. A client whose CUSTOMERNO has no
    ''' DBMASTER row therefore has this field empty, although the SI_CLIENT row itself holds a
    ''' customer number.
    ''' </summary>
    Private _custno As Nullable(Of Integer)

    ''' <summary>
    ''' servercount, fecount and program_version_datetime are the only columns read from SI_CLIENT
    ''' itself. They keep their values on rows where every DBMASTER-based column and every column
    ''' keyed on DBMASTER.CUSTNO is NULL.
    ''' </summary>
    <DataMember()> Public Overridable Property servercount() As Nullable(Of Integer)
        Get
            Return _servercount
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _servercount.HasValue Then
                    changed = True
                End If
            Else
                ' Example: a field holding 3 set to 3 again keeps the field and reports nothing.
                ' Setting 4 stores 4 and reports "servercount". Setting Nothing over 4 then clears
                ' the field and reports once more.
                If Not val.Equals(_servercount) Then
                    changed = True
                End If
            End If

            If changed Then
                _servercount = val
                PropertyHasChanged("servercount")
            End If
        End Set
    End Property
    Private _servercount As Nullable(Of Integer)

    ''' <summary>
    ''' Same comparison as servercount. The reported name "fecount" matches the key used in _Fields,
    ''' _ToDictionary and both loaders.
    ''' </summary>
    <DataMember()> Public Overridable Property fecount() As Nullable(Of Integer)
        Get
            Return _fecount
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _fecount.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_fecount) Then
                    changed = True
                End If
            End If

            If changed Then
                _fecount = val
                PropertyHasChanged("fecount")
            End If
        End Set
    End Property
    Private _fecount As Nullable(Of Integer)

    ''' <summary>
    ''' DateTime equality compares ticks only. A value that differs only in Kind raises no change,
    ''' and the stored Kind stays the old one.
    ''' </summary>
    <DataMember()> Public Overridable Property program_version_datetime() As Nullable(Of DateTime)
        Get
            Return _program_version_datetime
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _program_version_datetime.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_program_version_datetime) Then
                    changed = True
                End If
            End If

            If changed Then
                _program_version_datetime = val
                PropertyHasChanged("program_version_datetime")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from SI_CLIENT.PROGRAM_VERSION_DATETIME with GetDateTime, or from a dictionary value.
    ''' The loaders replace the field outright, Kind included, while the setter keeps the old Kind
    ''' when only the Kind differs.
    ''' </summary>
    Private _program_version_datetime As Nullable(Of DateTime)

    ''' <summary>
    ''' Not nullable, so a NULL column loaded by _FromDictionary or _FromSQLReader becomes False.
    ''' False therefore cannot tell an inactive database from an SI_CLIENT row without a DBMASTER
    ''' match; is_suspended behaves the same.
    ''' </summary>
    <DataMember()> Public Overridable Property aktief() As Boolean
        Get
            Return _aktief
        End Get
        Set(ByVal val As Boolean)
            Dim changed As Boolean = False

            ' Boolean setters compare with = and need no Nothing branch, because a Boolean always
            ' holds True or False. Example: False over False reports nothing, and True over False
            ' reports "aktief".
            If Not _aktief = val Then
                changed = True
            End If

            If changed Then
                _aktief = val
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field for DBMASTER.AKTIEF. For a NULL column both loaders set it to False, which is
    ''' also the value a new record starts with, so a NULL load leaves a fresh record looking
    ''' untouched.
    ''' </summary>
    Private _aktief As Boolean

    ''' <summary>
    ''' Follows the same rules as aktief, read from DBMASTER.IS_SUSPENDED. True only comes from a
    ''' DBMASTER row that holds it; False covers both a row that is not suspended and a client with
    ''' no DBMASTER row.
    ''' </summary>
    <DataMember()> Public Overridable Property is_suspended() As Boolean
        Get
            Return _is_suspended
        End Get
        Set(ByVal val As Boolean)
            Dim changed As Boolean = False

            If Not _is_suspended = val Then
                changed = True
            End If

            If changed Then
                _is_suspended = val
                PropertyHasChanged("is_suspended")
            End If
        End Set
    End Property
    Private _is_suspended As Boolean

    ''' <summary>
    ''' Taken from DBMASTER.NAME, not from SI_CLIENT, so it is Nothing for a client without a
    ''' DBMASTER row. A non-empty name on a row therefore also shows that the DBMASTER join matched.
    ''' </summary>
    <DataMember()> Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal val As String)
            Dim changed As Boolean = False

            If val Is Nothing Then
                If Not _name Is Nothing Then
                    changed = True
                End If
            Else
                If Not val.Equals(_name) Then
                    changed = True
                End If
            End If

            If changed Then
                _name = val
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    Private _name As String

    ''' <summary>
    ''' The open recurring invoice of this row. A customer with several open ones appears once per
    ''' invoice.
    ''' </summary>
    <DataMember()> Public Overridable Property recurinvoiceno() As Nullable(Of Integer)
        Get
            Return _recurinvoiceno
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _recurinvoiceno.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_recurinvoiceno) Then
                    changed = True
                End If
            End If

            If changed Then
                _recurinvoiceno = val
                PropertyHasChanged("recurinvoiceno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from the main INV_RECUR_INVOICE join, which keys on DBMASTER.CUSTNO and keeps only
    ''' open invoices. It is empty both for a customer with no open recurring invoice and for a
    ''' client with no DBMASTER row.
    ''' </summary>
    Private _recurinvoiceno As Nullable(Of Integer)

    ''' <summary>
    ''' Nothing means the recurring invoice has no end date. Invoices whose end date is today or
    ''' earlier never reach this column.
    ''' </summary>
    <DataMember()> Public Overridable Property recurring_end_date() As Nullable(Of DateTime)
        Get
            Return _recurring_end_date
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _recurring_end_date.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_recurring_end_date) Then
                    changed = True
                End If
            End If

            If changed Then
                _recurring_end_date = val
                PropertyHasChanged("recurring_end_date")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from INV_RECUR_INVOICE.END_DATE under the alias recurring_end_date. The alias, not
    ''' END_DATE, is the name that the colidx key, the _Fields entry and the dictionary key must
    ''' match.
    ''' </summary>
    Private _recurring_end_date As Nullable(Of DateTime)

    ''' <summary>
    ''' The highest invoice number for the customer, not chosen by invoice date. Nothing when the
    ''' customer has no invoice.
    ''' </summary>
    <DataMember()> Public Overridable Property last_invoiceno() As Nullable(Of Integer)
        Get
            Return _last_invoiceno
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _last_invoiceno.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_last_invoiceno) Then
                    changed = True
                End If
            End If

            If changed Then
                _last_invoiceno = val
                PropertyHasChanged("last_invoiceno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled from the last_invoice subquery, which is joined on DBMASTER.CUSTNO. A client with no
    ''' DBMASTER row therefore gets Nothing here even when INV_INVOICE holds invoices under its
    ''' CUSTOMERNO.
    ''' </summary>
    Private _last_invoiceno As Nullable(Of Integer)

    ''' <summary>
    ''' Latest EXPIRYDATE among active, unrevoked licences only. A customer whose licences are all
    ''' inactive or revoked gets Nothing, even if expired or revoked licences exist.
    ''' </summary>
    <DataMember()> Public Overridable Property last_expirydate() As Nullable(Of DateTime)
        Get
            Return _last_expirydate
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _last_expirydate.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_last_expirydate) Then
                    changed = True
                End If
            End If

            If changed Then
                _last_expirydate = val
                PropertyHasChanged("last_expirydate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from a MAX over EXPIRYDATE per CUSTOMERNO, and MAX skips NULL values. A customer whose
    ''' qualifying licences all have a NULL EXPIRYDATE also ends up with Nothing here, even though
    ''' such licences exist.
    ''' </summary>
    Private _last_expirydate As Nullable(Of DateTime)

    ''' <summary>
    ''' Holds a SUM over SI_LICENSE and is read with GetInt64. The property type, the entry in
    ''' _Fields and that reader call have to change together.
    ''' </summary>
    <DataMember()> Public Overridable Property license_computercount() As Nullable(Of Long)
        Get
            ' Sum of SI_LICENSE.computercount over the customer's active, unrevoked licences.
            ' Example: two such licences with 2 and 3 computers give 5. A customer with no
            ' qualifying licence gets Nothing, not 0.
            Return _license_computercount
        End Get
        Set(ByVal val As Nullable(Of Long))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _license_computercount.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_license_computercount) Then
                    changed = True
                End If
            End If

            If changed Then
                _license_computercount = val
                PropertyHasChanged("license_computercount")
            End If
        End Set
    End Property
    Private _license_computercount As Nullable(Of Long)

    ''' <summary>
    ''' Same filter and grouping as license_computercount, summing COMPANYCOUNT instead. Both values
    ''' come from one license_summary row, so when a customer has no qualifying licence both are
    ''' empty together.
    ''' </summary>
    <DataMember()> Public Overridable Property license_companycount() As Nullable(Of Long)
        Get
            Return _license_companycount
        End Get
        Set(ByVal val As Nullable(Of Long))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _license_companycount.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_license_companycount) Then
                    changed = True
                End If
            End If

            If changed Then
                _license_companycount = val
                PropertyHasChanged("license_companycount")
            End If
        End Set
    End Property
    Private _license_companycount As Nullable(Of Long)

    ''' <summary>
    ''' Decimal, not nullable. The query returns NULL when the customer has no active, unrevoked
    ''' licence, and both loaders turn that into 0. The = comparison ignores scale, so setting 7.00
    ''' over 7.0 raises no change and the old scale is kept.
    ''' </summary>
    <DataMember()> Public Overridable Property license_computerpluscompany() As Decimal
        Get
            Return _license_computerpluscompany
        End Get
        Set(ByVal val As Decimal)
            Dim changed As Boolean = False

            If Not _license_computerpluscompany = val Then
                changed = True
            End If

            If changed Then
                _license_computerpluscompany = val
                PropertyHasChanged("license_computerpluscompany")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds licence computers plus companies minus one. Example: 5 computers and 3 companies load
    ''' as 7. One computer and no companies load as 1 + 0 - 1 = 0, which looks the same as a
    ''' customer with no licence at all.
    ''' </summary>
    Private _license_computerpluscompany As Decimal

    ''' <summary>
    ''' NULL when the customer has no open recurring invoice, or none of its lines carry one of the
    ''' listed stock numbers. It then loads as 0, the same as a real zero quantity.
    ''' </summary>
    <DataMember()> Public Overridable Property r_computer_qty() As Decimal
        Get
            Return _r_computer_qty
        End Get
        Set(ByVal val As Decimal)
            Dim changed As Boolean = False

            If Not _r_computer_qty = val Then
                changed = True
            End If

            If changed Then
                _r_computer_qty = val
                PropertyHasChanged("r_computer_qty")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sum of QUANTITY over the lines of all the customer's open recurring invoices whose stockno
    ''' is in the list inside r_computer. Example: two open invoices with matching quantities 2 and
    ''' 3 give 5, and that 5 appears on both invoice rows.
    ''' </summary>
    Private _r_computer_qty As Decimal

    ''' <summary>
    ''' The query gives NULL here whenever the licence total or the billed quantity is missing, and
    ''' that loads as 0. So 0 does not by itself mean the counts agree; diff_computerpluscompany
    ''' treats a missing side as zero instead.
    ''' </summary>
    <DataMember()> Public Overridable Property diff_computer() As Decimal
        Get
            Return _diff_computer
        End Get
        Set(ByVal val As Decimal)
            Dim changed As Boolean = False

            If Not _diff_computer = val Then
                changed = True
            End If

            If changed Then
                _diff_computer = val
                PropertyHasChanged("diff_computer")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Licence computers minus billed quantity. A positive value means more computers licensed than
    ''' billed, a negative one the reverse. Example: 5 licensed and 4 billed give 1; 3 licensed and
    ''' 4 billed give -1.
    ''' </summary>
    Private _diff_computer As Decimal

    ''' <summary>
    ''' Never NULL from the query, since both sides are coalesced. Missing licences give a negative
    ''' value, missing billing a positive one: licences 7, nothing billed gives 7.
    ''' </summary>
    <DataMember()> Public Overridable Property diff_computerpluscompany() As Decimal
        Get
            Return _diff_computerpluscompany
        End Get
        Set(ByVal val As Decimal)
            Dim changed As Boolean = False

            If Not _diff_computerpluscompany = val Then
                changed = True
            End If

            If changed Then
                _diff_computerpluscompany = val
                PropertyHasChanged("diff_computerpluscompany")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Compares the combined licence figure, not the computer count alone, with the billed
    ''' quantity. Example: 3 computers and 2 companies give 3 + 2 - 1 = 4; with 6 billed the result
    ''' is 4 - 6 = -2.
    ''' </summary>
    Private _diff_computerpluscompany As Decimal

    <DataMember()> Public Overridable Property interval() As Nullable(Of Integer)
        Get
            Return _interval
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _interval.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_interval) Then
                    changed = True
                End If
            End If

            If changed Then
                _interval = val
                PropertyHasChanged("interval")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from INV_RECUR_INVOICE.INTERVAL on the row's open recurring invoice. With no such
    ''' invoice it is empty, and intervaltype is Nothing on the same row.
    ''' </summary>
    Private _interval As Nullable(Of Integer)

    <DataMember()> Public Overridable Property intervaltype() As String
        Get
            Return _intervaltype
        End Get
        Set(ByVal val As String)
            Dim changed As Boolean = False

            If val Is Nothing Then
                If Not _intervaltype Is Nothing Then
                    changed = True
                End If
            Else
                If Not val.Equals(_intervaltype) Then
                    changed = True
                End If
            End If

            If changed Then
                _intervaltype = val
                PropertyHasChanged("intervaltype")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pairs with interval. Both describe the recurring invoice named by recurinvoiceno on the same
    ''' row, so a customer with two open invoices can show two different interval settings.
    ''' </summary>
    Private _intervaltype As String

    ''' <summary>
    ''' The custom columns come straight from DBMASTER and are all NULL when the client has no
    ''' DBMASTER row. The Boolean ones then load as False.
    ''' </summary>
    <DataMember()> Public Overridable Property custom_bool_1() As Boolean
        Get
            Return _custom_bool_1
        End Get
        Set(ByVal val As Boolean)
            Dim changed As Boolean = False

            If Not _custom_bool_1 = val Then
                changed = True
            End If

            If changed Then
                _custom_bool_1 = val
                PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each custom Boolean setter compares with = like aktief. A record loaded from a client
    ''' without a DBMASTER row shows False for all four, and setting False there reports nothing.
    ''' </summary>
    Private _custom_bool_1 As Boolean

    <DataMember()> Public Overridable Property custom_bool_2() As Boolean
        Get
            Return _custom_bool_2
        End Get
        Set(ByVal val As Boolean)
            Dim changed As Boolean = False

            If Not _custom_bool_2 = val Then
                changed = True
            End If

            If changed Then
                _custom_bool_2 = val
                PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property
    Private _custom_bool_2 As Boolean

    <DataMember()> Public Overridable Property custom_bool_3() As Boolean
        Get
            Return _custom_bool_3
        End Get
        Set(ByVal val As Boolean)
            Dim changed As Boolean = False

            If Not _custom_bool_3 = val Then
                changed = True
            End If

            If changed Then
                _custom_bool_3 = val
                PropertyHasChanged("custom_bool_3")
            End If
        End Set
    End Property
    Private _custom_bool_3 As Boolean

    <DataMember()> Public Overridable Property custom_bool_4() As Boolean
        Get
            Return _custom_bool_4
        End Get
        Set(ByVal val As Boolean)
            Dim changed As Boolean = False

            If Not _custom_bool_4 = val Then
                changed = True
            End If

            If changed Then
                _custom_bool_4 = val
                PropertyHasChanged("custom_bool_4")
            End If
        End Set
    End Property
    Private _custom_bool_4 As Boolean

    ''' <summary>
    ''' The four custom_str properties follow the String rules of dbcode, including the Nothing test
    ''' before Equals. Each is read with GetString from the matching DBMASTER.CUSTOM_STR column.
    ''' </summary>
    <DataMember()> Public Overridable Property custom_str_1() As String
        Get
            Return _custom_str_1
        End Get
        Set(ByVal val As String)
            Dim changed As Boolean = False

            If val Is Nothing Then
                If Not _custom_str_1 Is Nothing Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_str_1) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_str_1 = val
                PropertyHasChanged("custom_str_1")
            End If
        End Set
    End Property
    Private _custom_str_1 As String

    <DataMember()> Public Overridable Property custom_str_2() As String
        Get
            Return _custom_str_2
        End Get
        Set(ByVal val As String)
            Dim changed As Boolean = False

            If val Is Nothing Then
                If Not _custom_str_2 Is Nothing Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_str_2) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_str_2 = val
                PropertyHasChanged("custom_str_2")
            End If
        End Set
    End Property
    Private _custom_str_2 As String

    <DataMember()> Public Overridable Property custom_str_3() As String
        Get
            Return _custom_str_3
        End Get
        Set(ByVal val As String)
            Dim changed As Boolean = False

            If val Is Nothing Then
                If Not _custom_str_3 Is Nothing Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_str_3) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_str_3 = val
                PropertyHasChanged("custom_str_3")
            End If
        End Set
    End Property
    Private _custom_str_3 As String

    <DataMember()> Public Overridable Property custom_str_4() As String
        Get
            Return _custom_str_4
        End Get
        Set(ByVal val As String)
            Dim changed As Boolean = False

            If val Is Nothing Then
                If Not _custom_str_4 Is Nothing Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_str_4) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_str_4 = val
                PropertyHasChanged("custom_str_4")
            End If
        End Set
    End Property
    Private _custom_str_4 As String

    ''' <summary>
    ''' Integer custom columns use the Nullable comparison of custno. A DBMASTER value of 0 is kept
    ''' apart from an empty value here, unlike the Boolean custom columns, where NULL and False end
    ''' up the same.
    ''' </summary>
    <DataMember()> Public Overridable Property custom_int_1() As Nullable(Of Integer)
        Get
            Return _custom_int_1
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_int_1.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_int_1) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_int_1 = val
                PropertyHasChanged("custom_int_1")
            End If
        End Set
    End Property
    Private _custom_int_1 As Nullable(Of Integer)

    <DataMember()> Public Overridable Property custom_int_2() As Nullable(Of Integer)
        Get
            Return _custom_int_2
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_int_2.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_int_2) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_int_2 = val
                PropertyHasChanged("custom_int_2")
            End If
        End Set
    End Property
    Private _custom_int_2 As Nullable(Of Integer)

    <DataMember()> Public Overridable Property custom_int_3() As Nullable(Of Integer)
        Get
            Return _custom_int_3
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_int_3.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_int_3) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_int_3 = val
                PropertyHasChanged("custom_int_3")
            End If
        End Set
    End Property
    Private _custom_int_3 As Nullable(Of Integer)

    <DataMember()> Public Overridable Property custom_int_4() As Nullable(Of Integer)
        Get
            Return _custom_int_4
        End Get
        Set(ByVal val As Nullable(Of Integer))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_int_4.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_int_4) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_int_4 = val
                PropertyHasChanged("custom_int_4")
            End If
        End Set
    End Property
    Private _custom_int_4 As Nullable(Of Integer)

    ''' <summary>
    ''' The custom date columns behave like program_version_datetime: the setter ignores a change of
    ''' Kind alone, while both loaders overwrite the value exactly as read.
    ''' </summary>
    <DataMember()> Public Overridable Property custom_date_1() As Nullable(Of DateTime)
        Get
            Return _custom_date_1
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_date_1.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_date_1) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_date_1 = val
                PropertyHasChanged("custom_date_1")
            End If
        End Set
    End Property
    Private _custom_date_1 As Nullable(Of DateTime)

    <DataMember()> Public Overridable Property custom_date_2() As Nullable(Of DateTime)
        Get
            Return _custom_date_2
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_date_2.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_date_2) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_date_2 = val
                PropertyHasChanged("custom_date_2")
            End If
        End Set
    End Property
    Private _custom_date_2 As Nullable(Of DateTime)

    <DataMember()> Public Overridable Property custom_date_3() As Nullable(Of DateTime)
        Get
            Return _custom_date_3
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_date_3.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_date_3) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_date_3 = val
                PropertyHasChanged("custom_date_3")
            End If
        End Set
    End Property
    Private _custom_date_3 As Nullable(Of DateTime)

    <DataMember()> Public Overridable Property custom_date_4() As Nullable(Of DateTime)
        Get
            Return _custom_date_4
        End Get
        Set(ByVal val As Nullable(Of DateTime))
            Dim changed As Boolean = False

            If Not val.HasValue Then
                If _custom_date_4.HasValue Then
                    changed = True
                End If
            Else
                If Not val.Equals(_custom_date_4) Then
                    changed = True
                End If
            End If

            If changed Then
                _custom_date_4 = val
                PropertyHasChanged("custom_date_4")
            End If
        End Set
    End Property
    Private _custom_date_4 As Nullable(Of DateTime)


#End Region


#Region " Methods "

    ''' <summary>
    ''' Column name to .NET type for the same 36 names as the properties. When a column is added or
    ''' retyped, keep this in step with the property, _FromDictionary, _ToDictionary and
    ''' _FromSQLReader. Add throws on a repeated name.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' A new dictionary is built on every call, so a caller may add to or remove from the
        ' result without affecting later calls or other callers.
        Dim dict As New Dictionary(Of String, Type)(36)
        dict.Add("dbcode", GetType(String))
        dict.Add("custno", GetType(Nullable(Of Integer)))
        dict.Add("servercount", GetType(Nullable(Of Integer)))
        dict.Add("fecount", GetType(Nullable(Of Integer)))
        dict.Add("program_version_datetime", GetType(Nullable(Of DateTime)))
        ' Listed as Boolean, not Nullable(Of Boolean), to match the property. The declared type
        ' therefore cannot express the NULL that DBMASTER.AKTIEF takes for an unmatched client.
        dict.Add("aktief", GetType(Boolean))
        dict.Add("is_suspended", GetType(Boolean))
        dict.Add("name", GetType(String))
        dict.Add("recurinvoiceno", GetType(Nullable(Of Integer)))
        dict.Add("recurring_end_date", GetType(Nullable(Of DateTime)))
        dict.Add("last_invoiceno", GetType(Nullable(Of Integer)))
        dict.Add("last_expirydate", GetType(Nullable(Of DateTime)))
        ' Nullable(Of Long) here matches the property type and the GetInt64 call in
        ' _FromSQLReader. Every Nullable(Of Integer) entry in this list pairs with GetInt32 there
        ' instead.
        dict.Add("license_computercount", GetType(Nullable(Of Long)))
        dict.Add("license_companycount", GetType(Nullable(Of Long)))
        ' The four computed SQL columns are listed as plain Decimal. Nothing in this map therefore
        ' marks them as possibly NULL, although diff_computer and the two before it can be NULL in
        ' the query.
        dict.Add("license_computerpluscompany", GetType(Decimal))
        dict.Add("r_computer_qty", GetType(Decimal))
        dict.Add("diff_computer", GetType(Decimal))
        dict.Add("diff_computerpluscompany", GetType(Decimal))
        dict.Add("interval", GetType(Nullable(Of Integer)))
        dict.Add("intervaltype", GetType(String))
        dict.Add("custom_bool_1", GetType(Boolean))
        dict.Add("custom_bool_2", GetType(Boolean))
        dict.Add("custom_bool_3", GetType(Boolean))
        dict.Add("custom_bool_4", GetType(Boolean))
        dict.Add("custom_str_1", GetType(String))
        dict.Add("custom_str_2", GetType(String))
        dict.Add("custom_str_3", GetType(String))
        dict.Add("custom_str_4", GetType(String))
        dict.Add("custom_int_1", GetType(Nullable(Of Integer)))
        dict.Add("custom_int_2", GetType(Nullable(Of Integer)))
        dict.Add("custom_int_3", GetType(Nullable(Of Integer)))
        dict.Add("custom_int_4", GetType(Nullable(Of Integer)))
        dict.Add("custom_date_1", GetType(Nullable(Of DateTime)))
        dict.Add("custom_date_2", GetType(Nullable(Of DateTime)))
        dict.Add("custom_date_3", GetType(Nullable(Of DateTime)))
        dict.Add("custom_date_4", GetType(Nullable(Of DateTime)))
        ' Returns 36 entries whose key set equals the one _ToDictionary produces, since both lists
        ' are written name for name in the same order.
        Return dict
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no PropertyHasChanged is raised. A missing key leaves
    ''' its field as it was. DBNull and Nothing both clear String and Nullable fields, but Boolean
    ''' fields become False and Decimal fields become 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' objval is reused for every key. Each branch reads it only after TryGetValue has
        ' succeeded and filled it, so no value carries over from one key to the next.
        Dim objval As Object = Nothing

        ' TryGetValue rather than the indexer, so a dictionary holding only some of the columns is
        ' accepted without a KeyNotFoundException and the absent fields keep their values.
        If dict.TryGetValue("dbcode", objval) Then
            ' Is compares against the single DBNull.Value instance. A Nothing value falls to the
            ' Else branch instead, where CType of Nothing to String also gives Nothing.
            If objval Is DBNull.Value Then
                _dbcode = Nothing
            Else
                ' CType from Object uses the Visual Basic runtime conversion, so a non-string
                ' value such as a boxed number is converted to its text rather than rejected.
                _dbcode = CType(objval, String)
            End If
        End If

        If dict.TryGetValue("custno", objval) Then
            If objval Is DBNull.Value Then
                _custno = Nothing
            Else
                ' Assigned from Object without a cast, so the conversion happens at run time. It
                ' throws if the stored value cannot be converted to an Integer; the other Nullable
                ' fields are loaded the same way.
                _custno = objval
            End If
        End If

        If dict.TryGetValue("servercount", objval) Then
            If objval Is DBNull.Value Then
                _servercount = Nothing
            Else
                _servercount = objval
            End If
        End If

        If dict.TryGetValue("fecount", objval) Then
            If objval Is DBNull.Value Then
                _fecount = Nothing
            Else
                _fecount = objval
            End If
        End If

        If dict.TryGetValue("program_version_datetime", objval) Then
            If objval Is DBNull.Value Then
                _program_version_datetime = Nothing
            Else
                ' A Nothing value skips the DBNull test and reaches this assignment, which leaves
                ' the Nullable field empty, the same result as the DBNull branch.
                _program_version_datetime = objval
            End If
        End If

        If dict.TryGetValue("aktief", objval) Then
            If objval Is DBNull.Value Then
                ' Nothing here is the Boolean default, False, not an empty value. The same applies
                ' to the Decimal fields, which get 0.
                _aktief = Nothing
            Else
                ' CType from Object to Boolean uses the runtime conversion. A boxed Boolean passes
                ' through; a number converts too, with 0 giving False and 1 giving True.
                _aktief = CType(objval, Boolean)
            End If
        End If

        If dict.TryGetValue("is_suspended", objval) Then
            If objval Is DBNull.Value Then
                _is_suspended = Nothing
            Else
                _is_suspended = CType(objval, Boolean)
            End If
        End If

        If dict.TryGetValue("name", objval) Then
            If objval Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(objval, String)
            End If
        End If

        If dict.TryGetValue("recurinvoiceno", objval) Then
            If objval Is DBNull.Value Then
                _recurinvoiceno = Nothing
            Else
                _recurinvoiceno = objval
            End If
        End If

        If dict.TryGetValue("recurring_end_date", objval) Then
            If objval Is DBNull.Value Then
                _recurring_end_date = Nothing
            Else
                _recurring_end_date = objval
            End If
        End If

        If dict.TryGetValue("last_invoiceno", objval) Then
            If objval Is DBNull.Value Then
                _last_invoiceno = Nothing
            Else
                _last_invoiceno = objval
            End If
        End If

        If dict.TryGetValue("last_expirydate", objval) Then
            If objval Is DBNull.Value Then
                _last_expirydate = Nothing
            Else
                _last_expirydate = objval
            End If
        End If

        If dict.TryGetValue("license_computercount", objval) Then
            If objval Is DBNull.Value Then
                _license_computercount = Nothing
            Else
                ' A value written by _ToDictionary is a boxed Long or Nothing, so a round trip
                ' needs no numeric conversion for either licence count.
                _license_computercount = objval
            End If
        End If

        If dict.TryGetValue("license_companycount", objval) Then
            If objval Is DBNull.Value Then
                _license_companycount = Nothing
            Else
                _license_companycount = objval
            End If
        End If

        ' license_computerpluscompany is the first of four Decimal keys. Each one turns DBNull
        ' into 0, the same result _FromSQLReader gives for a NULL column, so both loaders agree.
        If dict.TryGetValue("license_computerpluscompany", objval) Then
            If objval Is DBNull.Value Then
                _license_computerpluscompany = Nothing
            Else
                ' CType to Decimal goes through the runtime conversion, so a boxed Integer or Long
                ' such as 7 loads as 7. This value comes from a SQL expression, not a stored
                ' column.
                _license_computerpluscompany = CType(objval, Decimal)
            End If
        End If

        If dict.TryGetValue("r_computer_qty", objval) Then
            If objval Is DBNull.Value Then
                _r_computer_qty = Nothing
            Else
                _r_computer_qty = CType(objval, Decimal)
            End If
        End If

        If dict.TryGetValue("diff_computer", objval) Then
            If objval Is DBNull.Value Then
                _diff_computer = Nothing
            Else
                _diff_computer = CType(objval, Decimal)
            End If
        End If

        If dict.TryGetValue("diff_computerpluscompany", objval) Then
            If objval Is DBNull.Value Then
                _diff_computerpluscompany = Nothing
            Else
                _diff_computerpluscompany = CType(objval, Decimal)
            End If
        End If

        If dict.TryGetValue("interval", objval) Then
            If objval Is DBNull.Value Then
                _interval = Nothing
            Else
                _interval = objval
            End If
        End If

        If dict.TryGetValue("intervaltype", objval) Then
            If objval Is DBNull.Value Then
                _intervaltype = Nothing
            Else
                _intervaltype = CType(objval, String)
            End If
        End If

        ' The custom Boolean keys follow aktief. The runtime conversion in CType also accepts the
        ' strings "True" and "False", so a text value from another source loads as well.
        If dict.TryGetValue("custom_bool_1", objval) Then
            If objval Is DBNull.Value Then
                _custom_bool_1 = Nothing
            Else
                _custom_bool_1 = CType(objval, Boolean)
            End If
        End If

        If dict.TryGetValue("custom_bool_2", objval) Then
            If objval Is DBNull.Value Then
                _custom_bool_2 = Nothing
            Else
                _custom_bool_2 = CType(objval, Boolean)
            End If
        End If

        If dict.TryGetValue("custom_bool_3", objval) Then
            If objval Is DBNull.Value Then
                _custom_bool_3 = Nothing
            Else
                _custom_bool_3 = CType(objval, Boolean)
            End If
        End If

        If dict.TryGetValue("custom_bool_4", objval) Then
            If objval Is DBNull.Value Then
                _custom_bool_4 = Nothing
            Else
                _custom_bool_4 = CType(objval, Boolean)
            End If
        End If

        ' The custom string keys follow dbcode: DBNull and Nothing both clear the field, and any
        ' other value is converted to text by CType.
        If dict.TryGetValue("custom_str_1", objval) Then
            If objval Is DBNull.Value Then
                _custom_str_1 = Nothing
            Else
                _custom_str_1 = CType(objval, String)
            End If
        End If

        If dict.TryGetValue("custom_str_2", objval) Then
            If objval Is DBNull.Value Then
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = CType(objval, String)
            End If
        End If

        If dict.TryGetValue("custom_str_3", objval) Then
            If objval Is DBNull.Value Then
                _custom_str_3 = Nothing
            Else
                _custom_str_3 = CType(objval, String)
            End If
        End If

        If dict.TryGetValue("custom_str_4", objval) Then
            If objval Is DBNull.Value Then
                _custom_str_4 = Nothing
            Else
                _custom_str_4 = CType(objval, String)
            End If
        End If

        If dict.TryGetValue("custom_int_1", objval) Then
            If objval Is DBNull.Value Then
                _custom_int_1 = Nothing
            Else
                _custom_int_1 = objval
            End If
        End If

        If dict.TryGetValue("custom_int_2", objval) Then
            If objval Is DBNull.Value Then
                _custom_int_2 = Nothing
            Else
                _custom_int_2 = objval
            End If
        End If

        If dict.TryGetValue("custom_int_3", objval) Then
            If objval Is DBNull.Value Then
                _custom_int_3 = Nothing
            Else
                _custom_int_3 = objval
            End If
        End If

        If dict.TryGetValue("custom_int_4", objval) Then
            If objval Is DBNull.Value Then
                _custom_int_4 = Nothing
            Else
                _custom_int_4 = objval
            End If
        End If

        ' Assigning a boxed DateTime keeps its Kind. A dictionary value marked Utc therefore loads
        ' as Utc, with no adjustment to local time.
        If dict.TryGetValue("custom_date_1", objval) Then
            If objval Is DBNull.Value Then
                _custom_date_1 = Nothing
            Else
                _custom_date_1 = objval
            End If
        End If

        If dict.TryGetValue("custom_date_2", objval) Then
            If objval Is DBNull.Value Then
                _custom_date_2 = Nothing
            Else
                _custom_date_2 = objval
            End If
        End If

        If dict.TryGetValue("custom_date_3", objval) Then
            If objval Is DBNull.Value Then
                _custom_date_3 = Nothing
            Else
                _custom_date_3 = objval
            End If
        End If

        If dict.TryGetValue("custom_date_4", objval) Then
            If objval Is DBNull.Value Then
                _custom_date_4 = Nothing
            Else
                _custom_date_4 = objval
            End If
        End If

    End Sub

    ''' <summary>
    ''' Capacity 36 equals the number of entries added. Empty Nullable fields go in as Nothing, not
    ''' DBNull. _FromDictionary accepts both, so they come back empty on a round trip, while Boolean
    ''' and Decimal fields always carry a value. Add throws on a repeated key.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(36)
        ' Strings go in as the field references themselves. .NET strings are immutable, so a
        ' caller cannot alter the record by changing these entries.
        dict.Add("dbcode", _dbcode)
        ' A Nullable field that has a value is boxed as its underlying Integer. The custno entry
        ' is therefore a boxed Integer or Nothing, never a boxed Nullable.
        dict.Add("custno", _custno)
        dict.Add("servercount", _servercount)
        dict.Add("fecount", _fecount)
        dict.Add("program_version_datetime", _program_version_datetime)
        ' aktief is boxed as True or False. A record loaded with a NULL AKTIEF produces False
        ' here, and feeding the dictionary back to _FromDictionary cannot bring the NULL back.
        dict.Add("aktief", _aktief)
        dict.Add("is_suspended", _is_suspended)
        dict.Add("name", _name)
        dict.Add("recurinvoiceno", _recurinvoiceno)
        dict.Add("recurring_end_date", _recurring_end_date)
        dict.Add("last_invoiceno", _last_invoiceno)
        dict.Add("last_expirydate", _last_expirydate)
        dict.Add("license_computercount", _license_computercount)
        dict.Add("license_companycount", _license_companycount)
        ' The four Decimal fields are boxed as Decimal values, 0 included. On a round trip through
        ' this dictionary, the DBNull branches for them in _FromDictionary are never taken.
        dict.Add("license_computerpluscompany", _license_computerpluscompany)
        dict.Add("r_computer_qty", _r_computer_qty)
        dict.Add("diff_computer", _diff_computer)
        dict.Add("diff_computerpluscompany", _diff_computerpluscompany)
        dict.Add("interval", _interval)
        dict.Add("intervaltype", _intervaltype)
        dict.Add("custom_bool_1", _custom_bool_1)
        dict.Add("custom_bool_2", _custom_bool_2)
        dict.Add("custom_bool_3", _custom_bool_3)
        dict.Add("custom_bool_4", _custom_bool_4)
        dict.Add("custom_str_1", _custom_str_1)
        dict.Add("custom_str_2", _custom_str_2)
        dict.Add("custom_str_3", _custom_str_3)
        dict.Add("custom_str_4", _custom_str_4)
        dict.Add("custom_int_1", _custom_int_1)
        dict.Add("custom_int_2", _custom_int_2)
        dict.Add("custom_int_3", _custom_int_3)
        dict.Add("custom_int_4", _custom_int_4)
        dict.Add("custom_date_1", _custom_date_1)
        dict.Add("custom_date_2", _custom_date_2)
        dict.Add("custom_date_3", _custom_date_3)
        dict.Add("custom_date_4", _custom_date_4)
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal. A name missing from colidx is skipped and its
    ''' field keeps its previous value. Like _FromDictionary this writes the fields directly, so no
    ''' PropertyHasChanged is raised. IsDBNull is checked before every typed getter because those
    ''' getters cannot return a NULL. Each getter must match the property type: GetInt32 for
    ''' Integer, GetInt64 for Long, GetDecimal for Decimal.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' idx starts at 0 but is only used after TryGetValue has set it for the current column
        ' name.
        Dim idx As Integer = 0
        ' With the default comparer a Dictionary lookup is case-sensitive. colidx must therefore
        ' hold these lower-case names for a column to load, or have been built with a comparer
        ' that ignores case.
        If colidx.TryGetValue("dbcode", idx) Then
            If reader.IsDBNull(idx) Then
                _dbcode = Nothing
            Else
                ' GetString is only reached after the NULL test has passed. The text is stored as
                ' read, with no trimming, so trailing spaces from the column stay in the field.
                _dbcode = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                ' Read from DBMASTER.CUSTNO. A client without a DBMASTER row reaches the DBNull
                ' branch above and keeps custno empty, even though SI_CLIENT has a CUSTOMERNO for
                ' it.
                _custno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("servercount", idx) Then
            If reader.IsDBNull(idx) Then
                _servercount = Nothing
            Else
                ' Taken from SI_CLIENT.SERVERCOUNT, so this branch runs on rows where the DBMASTER
                ' columns are all NULL, too.
                _servercount = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("fecount", idx) Then
            If reader.IsDBNull(idx) Then
                _fecount = Nothing
            Else
                _fecount = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("program_version_datetime", idx) Then
            If reader.IsDBNull(idx) Then
                _program_version_datetime = Nothing
            Else
                ' GetDateTime keeps whatever Kind the provider supplies, and the setter's
                ' tick-only comparison plays no part in this load.
                _program_version_datetime = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("aktief", idx) Then
            If reader.IsDBNull(idx) Then
                ' NULL becomes False here, which happens for every SI_CLIENT row without a
                ' DBMASTER match.
                _aktief = Nothing
            Else
                ' Only reached for a non-NULL column, so a False stored here is a value read from
                ' DBMASTER, not the default the NULL branch assigns.
                _aktief = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("is_suspended", idx) Then
            If reader.IsDBNull(idx) Then
                _is_suspended = Nothing
            Else
                _is_suspended = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                _name = Nothing
            Else
                _name = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("recurinvoiceno", idx) Then
            If reader.IsDBNull(idx) Then
                _recurinvoiceno = Nothing
            Else
                ' Read from the main INV_RECUR_INVOICE join. Two open invoices for one customer
                ' give two rows, and each row loads its own invoice number here.
                _recurinvoiceno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("recurring_end_date", idx) Then
            If reader.IsDBNull(idx) Then
                _recurring_end_date = Nothing
            Else
                _recurring_end_date = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("last_invoiceno", idx) Then
            If reader.IsDBNull(idx) Then
                _last_invoiceno = Nothing
            Else
                _last_invoiceno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("last_expirydate", idx) Then
            If reader.IsDBNull(idx) Then
                _last_expirydate = Nothing
            Else
                _last_expirydate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("license_computercount", idx) Then
            If reader.IsDBNull(idx) Then
                _license_computercount = Nothing
            Else
                ' GetInt64 matches the Nullable(Of Long) field. Example: licences summing to 5
                ' computers arrive as 5 and are stored as 5L.
                _license_computercount = reader.GetInt64(idx)
            End If
        End If

        If colidx.TryGetValue("license_companycount", idx) Then
            If reader.IsDBNull(idx) Then
                _license_companycount = Nothing
            Else
                _license_companycount = reader.GetInt64(idx)
            End If
        End If

        If colidx.TryGetValue("license_computerpluscompany", idx) Then
            If reader.IsDBNull(idx) Then
                ' NULL becomes 0 here, the same as a computed zero. The other Decimal columns
                ' below behave the same.
                _license_computerpluscompany = Nothing
            Else
                _license_computerpluscompany = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("r_computer_qty", idx) Then
            If reader.IsDBNull(idx) Then
                _r_computer_qty = Nothing
            Else
                ' A NULL here stands both for no open recurring invoice and for an open invoice
                ' without a matching stock line; both load as 0.
                _r_computer_qty = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("diff_computer", idx) Then
            If reader.IsDBNull(idx) Then
                _diff_computer = Nothing
            Else
                _diff_computer = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("diff_computerpluscompany", idx) Then
            If reader.IsDBNull(idx) Then
                _diff_computerpluscompany = Nothing
            Else
                _diff_computerpluscompany = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("interval", idx) Then
            If reader.IsDBNull(idx) Then
                _interval = Nothing
            Else
                ' Read from the open recurring invoice on this row with GetInt32, matching the
                ' Nullable(Of Integer) entry in _Fields.
                _interval = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("intervaltype", idx) Then
            If reader.IsDBNull(idx) Then
                _intervaltype = Nothing
            Else
                _intervaltype = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custom_bool_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_1 = Nothing
            Else
                ' The custom Boolean columns load like aktief: False for NULL, otherwise the value
                ' GetBoolean returns.
                _custom_bool_1 = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("custom_bool_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_2 = Nothing
            Else
                _custom_bool_2 = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("custom_bool_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_3 = Nothing
            Else
                _custom_bool_3 = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("custom_bool_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_4 = Nothing
            Else
                _custom_bool_4 = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("custom_str_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_1 = Nothing
            Else
                ' The custom string columns load like name: Nothing for NULL, otherwise the text
                ' as read.
                _custom_str_1 = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custom_str_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custom_str_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_3 = Nothing
            Else
                _custom_str_3 = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custom_str_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_4 = Nothing
            Else
                _custom_str_4 = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_1 = Nothing
            Else
                ' The custom Integer columns keep NULL as an empty value, so 0 from DBMASTER stays
                ' distinct from a missing value.
                _custom_int_1 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_2 = Nothing
            Else
                _custom_int_2 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_3 = Nothing
            Else
                _custom_int_3 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_4 = Nothing
            Else
                _custom_int_4 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_1 = Nothing
            Else
                ' The custom date columns load like program_version_datetime, with the Kind the
                ' provider supplies.
                _custom_date_1 = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_2 = Nothing
            Else
                _custom_date_2 = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_3 = Nothing
            Else
                _custom_date_3 = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_4 = Nothing
            Else
                _custom_date_4 = reader.GetDateTime(idx)
            End If
        End If

    End Sub

#End Region

#Region " Custom SQL "
    ''' <summary>
    ''' Rows are driven by SI_CLIENT, not DBMASTER. A client whose CUSTOMERNO has no DBMASTER row
    ''' still appears, with every DBMASTER column NULL. Every other join then misses too, because
    ''' they all key on dbmaster.custno. A customer with two open recurring invoices yields two
    ''' rows. Both rows repeat the same licence totals and the same r_computer qty, because
    ''' r_computer sums over all open recurring invoices of the customer, not just the one on the
    ''' row. Several SI_CLIENT or DBMASTER rows for one customer multiply the rows the same way.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' An open recurring invoice is one whose END_DATE is after current_date or NULL, so an
            ' invoice ending today is already excluded. The same test appears in r_computer and in
            ' the main INV_RECUR_INVOICE join; changing one without the other makes the quantity
            ' and the listed invoice describe different sets. In r_computer the stockno filter
            ' sits in the ON clause, so an open invoice with no matching line still gives its
            ' customer a group, with qty NULL. license_summary and license_expiry count only
            ' licences with is_active = 1 and revoked = 0. last_invoice takes the highest
            ' INVOICENO, not the latest date, and ignores invoices without a CUSTNO. Worked
            ' example: licences summing to 5 computers and 3 companies give
            ' license_computerpluscompany 5 + 3 - 1 = 7. Billed quantity 4 then gives
            ' diff_computer 5 - 4 = 1 and diff_computerpluscompany 7 - 4 = 3. With no such
            ' licence, the first two are NULL, while diff_computerpluscompany is 0 - 4 = -4
            ' because both sides are coalesced to 0.
            Return "with r_computer as " & vbLf & _
                 "(" & vbLf & _
                 "SELECT" & vbLf & _
                 "INV_RECUR_INVOICE.custno," & vbLf & _
                 "  sum(INV_RECUR_INVOICE_DETAIL.QUANTITY) as qty" & vbLf & _
                 "FROM" & vbLf & _
                 "  INV_RECUR_INVOICE" & vbLf & _
                 "  left join INV_RECUR_INVOICE_DETAIL on (INV_RECUR_INVOICE_DETAIL.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO)" & vbLf & _
                 "       and INV_RECUR_INVOICE_DETAIL.stockno in (33477,13316,11,33531)" & vbLf & _
                 "WHERE" & vbLf & _
                 "INV_RECUR_INVOICE.END_DATE > current_date or INV_RECUR_INVOICE.END_DATE is null " & vbLf & _
                 "group by" & vbLf & _
                 "INV_RECUR_INVOICE.custno" & vbLf & _
                 ")," & vbLf & _
                 "license_summary as (" & vbLf & _
                 "select " & vbLf & _
                 "CUSTOMERNO," & vbLf & _
                 "sum(computercount) as license_computercount," & vbLf & _
                 "sum(COMPANYCOUNT) as license_companycount " & vbLf & _
                 "from SI_LICENSE " & vbLf & _
                 "WHERE is_active = 1 and revoked = 0 " & vbLf & _
                 "GROUP BY CUSTOMERNO" & vbLf & _
                 ")," & vbLf & _
                 "license_expiry as (" & vbLf & _
                 "select " & vbLf & _
                 "CUSTOMERNO," & vbLf & _
                 "max(SI_LICENSE.EXPIRYDATE) as last_expirydate" & vbLf & _
                 "from SI_LICENSE " & vbLf & _
                 "WHERE is_active = 1 and revoked = 0" & vbLf & _
                 "GROUP BY CUSTOMERNO" & vbLf & _
                 ")," & vbLf & _
                 "last_invoice as (" & vbLf & _
                 "select INV_INVOICE.CUSTNO,Max(INV_INVOICE.INVOICENO) AS last_invoiceno from INV_INVOICE WHERE INV_INVOICE.CUSTNO is not null GROUP BY INV_INVOICE.CUSTNO" & vbLf & _
                 ")" & vbLf & _
                 "" & vbLf & _
                 "SELECT" & vbLf & _
                 "  DBMASTER.DBCODE," & vbLf & _
                 "  DBMASTER.CUSTNO," & vbLf & _
                 "  SI_CLIENT.SERVERCOUNT," & vbLf & _
                 "  SI_CLIENT.FECOUNT," & vbLf & _
                 "  SI_CLIENT.PROGRAM_VERSION_DATETIME," & vbLf & _
                 "  DBMASTER.AKTIEF," & vbLf & _
                 "  DBMASTER.IS_SUSPENDED," & vbLf & _
                 "  DBMASTER.NAME," & vbLf & _
                 "  INV_RECUR_INVOICE.RECURINVOICENO," & vbLf & _
                 "  INV_RECUR_INVOICE.END_DATE as recurring_end_date," & vbLf & _
                 "  last_invoice.last_invoiceno as last_invoiceno," & vbLf & _
                 "  license_expiry.last_expirydate as last_expirydate," & vbLf & _
                 "  license_summary.license_computercount," & vbLf & _
                 "  license_summary.license_companycount," & vbLf & _
                 "  (license_summary.license_computercount + license_summary.license_companycount - 1 ) as license_computerpluscompany, " & vbLf & _
                 "  r_computer.qty as r_computer_qty," & vbLf & _
                 "  (license_summary.license_computercount - r_computer.qty) as diff_computer," & vbLf & _
                 "  (coalesce((license_summary.license_computercount + license_summary.license_companycount - 1),0) - coalesce(r_computer.qty,0)) as diff_computerpluscompany," & vbLf & _
                 "  INV_RECUR_INVOICE.INTERVAL," & vbLf & _
                 "  INV_RECUR_INVOICE.INTERVALTYPE," & vbLf & _
                 "  DBMASTER.CUSTOM_BOOL_1," & vbLf & _
                 "  DBMASTER.CUSTOM_BOOL_2," & vbLf & _
                 "  DBMASTER.CUSTOM_BOOL_3," & vbLf & _
                 "  DBMASTER.CUSTOM_BOOL_4," & vbLf & _
                 "  DBMASTER.CUSTOM_STR_1," & vbLf & _
                 "  DBMASTER.CUSTOM_STR_2," & vbLf & _
                 "  DBMASTER.CUSTOM_STR_3," & vbLf & _
                 "  DBMASTER.CUSTOM_STR_4," & vbLf & _
                 "  DBMASTER.CUSTOM_INT_1," & vbLf & _
                 "  DBMASTER.CUSTOM_INT_2," & vbLf & _
                 "  DBMASTER.CUSTOM_INT_3," & vbLf & _
                 "  DBMASTER.CUSTOM_INT_4," & vbLf & _
                 "  DBMASTER.CUSTOM_DATE_1," & vbLf & _
                 "  DBMASTER.CUSTOM_DATE_2," & vbLf & _
                 "  DBMASTER.CUSTOM_DATE_3," & vbLf & _
                 "  DBMASTER.CUSTOM_DATE_4" & vbLf & _
                 "  " & vbLf & _
                 "FROM" & vbLf & _
                 "  SI_CLIENT" & vbLf & _
                 "  left JOIN DBMASTER ON SI_CLIENT.CUSTOMERNO = DBMASTER.CUSTNO" & vbLf & _
                 "  LEFT JOIN INV_RECUR_INVOICE ON INV_RECUR_INVOICE.CUSTNO = DBMASTER.CUSTNO AND (INV_RECUR_INVOICE.END_DATE > current_date OR INV_RECUR_INVOICE.END_DATE is null)" & vbLf & _
                 "  left join r_computer on r_computer.custno = dbmaster.custno    " & vbLf & _
                 "  left join license_summary on license_summary.CUSTOMERNO = dbmaster.custno" & vbLf & _
                 "  left join license_expiry on license_expiry.customerno = dbmaster.custno" & vbLf & _
                 "  left join last_invoice on last_invoice.custno = dbmaster.custno  " & vbLf & _
                 "  "
        End Get
    End Property
    ''' <summary>
    ''' The getter reads __SQL_Select_All each time it runs, so the count text always carries the
    ''' same joins and open-invoice filters as the select.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Counts the rows of the full select, including the repeats caused by several open
            ' recurring invoices, so it matches the number of records the select returns. Because
            ' the select text is embedded as a subquery here, it must stay a single statement with
            ' no terminator.
            Return "SELECT count(*) FROM (" & __SQL_Select_All & ")"

        End Get
    End Property
#End Region


End Class

End Namespace
