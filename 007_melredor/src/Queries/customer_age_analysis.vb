' Holds one customer row of an age analysis of debtor balances as of a cut-off date, together with
' the customer's flags, staff codes, status and payment terms lookups, last conversation and last
' invoice, payment and activity dates. __SQL_Select_All builds one row per DBMASTER customer and
' ages the DBDETAIL amounts into day buckets, and __SQL_Count_All wraps the same text to count
' those rows; both read the @asofp parameter, which must be bound. A row is filled from a data
' reader through _FromSQLReader, using a column-name to ordinal map, or from a dictionary through
' _FromDictionary, and _ToDictionary writes the same 42 lower-case keys back out. Those three
' methods write the backing fields directly and raise no notices, while the public setters call
' PropertyHasChanged only when a value really changes.
Namespace Queries

    ''' <summary>
    ''' The class passes itself as the type argument of DDBaseGeneric, and every Overrides member
    ''' below fills in a member declared there: the SQL text, the key details and the three
    ''' field-mapping methods.
    ''' </summary>
    Public Class customer_age_analysis
        Inherits DDBaseGeneric(Of customer_age_analysis)
        ''' <summary>
        ''' This is a plain field. It is not in _Fields, the dictionaries or the reader mapping, and
        ''' it has no DataMember attribute, so none of the conversion methods here set or copy it.
        ''' </summary>
        Public IsEmpty As Boolean = False
        ''' <summary>
        ''' The getter returns the same literal text on every call, and nothing in this class
        ''' derives it from the SQL or checks it against the SQL, so it changes only when this line
        ''' is edited.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "646a3af158ea8e2a7f7c8f3951d089eb9210db2a"
            End Get
        End Property
        ''' <summary>
        ''' IgnoreDataMember tells DataContract serialization to skip the member, so these
        ''' descriptive overrides and the long SQL strings are not written out with a record's data.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                ' Nothing here, because the record is built from the query and is not read from or
                ' written to a single table.
                Return Nothing
            End Get
        End Property
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                ' The getter always returns Nothing and the setter discards its value, so a key
                ' assigned to this record cannot be read back.
                Return Nothing
            End Get
            Set(value As Object)
                'do nothing, no primary key column
            End Set
        End Property
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' An empty string rather than Nothing, paired with the Nothing key above.
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' custno is DBMASTER.custno, and it is the column the three date CTEs, the grouped
        ''' balances and the conversation lookup are all joined on. It is nullable, so a DBNull from
        ''' either loader stores Nothing rather than 0.
        ''' </summary>
        Private _custno As System.Nullable(Of System.Int32)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property custno() As System.Nullable(Of System.Int32)
            Get
                Return _custno
            End Get
            Set(ByVal value As System.Nullable(Of System.Int32))
                ' A change notice is raised only when the value really changes. Assigning the same
                ' value, or Nothing over Nothing, leaves the field and any change tracking
                ' untouched.
                Dim changed As Boolean = False
                ' Example: with 5 stored, assigning Nothing takes this branch, finds a value and
                ' clears the field with one notice.
                If Not value.HasValue Then
                    If _custno.HasValue Then
                        changed = True
                    End If
                Else
                    ' value has a value in this branch. Nullable.Equals returns True only when
                    ' _custno holds the same number, so replacing a null with a number counts as a
                    ' change.
                    If Not value.Equals(_custno) Then
                        ' Example: with 5 stored, assigning 5 makes Equals return True and nothing
                        ' happens; assigning 6 sets changed, stores 6 and raises one notice.
                        changed = True
                    End If
                End If
                If changed = True Then
                    ' The field is written before PropertyHasChanged is called, so any code
                    ' reached from that call that reads custno already sees the new value.
                    _custno = value
                    Me.PropertyHasChanged("custno")
                End If

            End Set
        End Property

        Private _dbcode As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property dbcode() As String
            Get
                Return _dbcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' Only an actual Nothing takes this branch. An empty string goes to the Equals
                ' test below, so "" over Nothing counts as a change and raises a notice, and so
                ' does Nothing over "".
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    ' String.Equals is ordinal and case sensitive, so replacing "AB" with "ab"
                    ' counts as a change and raises a notice.
                    If Not value.Equals(_dbcode) Then
                        ' Equals compares content, not references, so assigning "A1" built as a
                        ' new string over a stored "A1" raises no notice.
                        changed = True
                    End If
                End If
                If changed = True Then
                    _dbcode = value
                    Me.PropertyHasChanged("dbcode")
                End If

            End Set
        End Property

        ''' <summary>
        ''' customer_name is DBMASTER.name. It follows the same change rule as dbcode, so a name
        ''' that differs only in letter case or a trailing space counts as a new value.
        ''' </summary>
        Private _customer_name As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property customer_name() As String
            Get
                Return _customer_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _customer_name IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_customer_name) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _customer_name = value
                    Me.PropertyHasChanged("customer_name")
                End If

            End Set
        End Property

        ''' <summary>
        ''' The reader fills this from DBMASTER.CASHCLIENT with GetBoolean, so the column must come
        ''' back as something the provider can return as Boolean. A database null is stored as
        ''' False, the same as a stored false.
        ''' </summary>
        Private _is_cash_client As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property is_cash_client() As Boolean
            Get
                Return _is_cash_client
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' A plain comparison is enough for a non-nullable Boolean. On a new record the
                ' field starts False, so assigning False raises no notice and assigning True
                ' raises one.
                If _is_cash_client <> value Then
                    changed = True
                End If
                If changed = True Then
                    _is_cash_client = value
                    Me.PropertyHasChanged("is_cash_client")
                End If

            End Set
        End Property

        Private _is_workshop_client As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property is_workshop_client() As Boolean
            Get
                Return _is_workshop_client
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' Same rule as is_cash_client: setting True and then False raises two notices and
                ' leaves the original value.
                If _is_workshop_client <> value Then
                    changed = True
                End If
                If changed = True Then
                    _is_workshop_client = value
                    Me.PropertyHasChanged("is_workshop_client")
                End If

            End Set
        End Property

        ''' <summary>
        ''' rep_empcode is the EMPCODE of the EMPLOYEES row whose EMPNO equals DBMASTER.REP_EMPNO.
        ''' It is Nothing when REP_EMPNO is null or matches no employee, because that join is a LEFT
        ''' JOIN.
        ''' </summary>
        Private _rep_empcode As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property rep_empcode() As String
            Get
                Return _rep_empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _rep_empcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_rep_empcode) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _rep_empcode = value
                    Me.PropertyHasChanged("rep_empcode")
                End If

            End Set
        End Property

        ''' <summary>
        ''' The same lookup through a second EMPLOYEES alias joined on CLERKNO_EMPNO. The two
        ''' aliases let the rep and the clerk resolve to different employees in one row.
        ''' </summary>
        Private _clerk_empcode As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property clerk_empcode() As String
            Get
                Return _clerk_empcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _clerk_empcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_clerk_empcode) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _clerk_empcode = value
                    Me.PropertyHasChanged("clerk_empcode")
                End If

            End Set
        End Property

        ''' <summary>
        ''' is_active is DBMASTER.AKTIEF. The query does not filter on it, so inactive customers are
        ''' returned and aged like active ones.
        ''' </summary>
        Private _is_active As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property is_active() As Boolean
            Get
                Return _is_active
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _is_active <> value Then
                    changed = True
                End If
                If changed = True Then
                    _is_active = value
                    Me.PropertyHasChanged("is_active")
                End If

            End Set
        End Property

        Private _asof As System.DateTime
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property asof() As System.DateTime
            Get
                Return _asof
            End Get
            Set(ByVal value As System.DateTime)
                Dim changed As Boolean = False
                ' DateTime equality compares ticks only and ignores Kind. A local and a UTC value
                ' with the same ticks count as equal, and the old value is kept.
                If _asof <> value Then
                    changed = True
                End If
                If changed = True Then
                    _asof = value
                    Me.PropertyHasChanged("asof")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Debits aged 0 to 30 days less to_allocate. It goes negative when unallocated credit
        ''' exceeds recent debits: 100 of recent debit against 150 of credit gives -50.
        ''' </summary>
        Private _b_0 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_0() As System.Decimal
            Get
                Return _b_0
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                ' Decimal comparison ignores scale. Setting 1.00 over 1.0 raises no notice and
                ' keeps the stored 1.0, scale included.
                If _b_0 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_0 = value
                    Me.PropertyHasChanged("b_0")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Debits aged 0 to 7 days. This amount is already inside b_0 and is not reduced by
        ''' to_allocate.
        ''' </summary>
        Private _b_7 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_7() As System.Decimal
            Get
                Return _b_7
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                ' The same scale rule as b_0 applies: 0 and 0.00 compare equal, so loading 0.00
                ' over the default 0 through the setter raises nothing.
                If _b_7 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_7 = value
                    Me.PropertyHasChanged("b_7")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Debits aged 8 to 14 days. This amount is already inside b_0 and is not reduced by
        ''' to_allocate.
        ''' </summary>
        Private _b_14 As System.Decimal
        ''' <summary>
        ''' The range is 8 to 14 days inclusive. A row 15 days old is in neither b_7 nor b_14 and
        ''' shows only in b_0, so b_7 plus b_14 can be less than the 0 to 30 day debits.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_14() As System.Decimal
            Get
                Return _b_14
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_14 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_14 = value
                    Me.PropertyHasChanged("b_14")
                End If

            End Set
        End Property

        Private _b_30 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_30() As System.Decimal
            Get
                Return _b_30
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_30 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_30 = value
                    Me.PropertyHasChanged("b_30")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This bucket covers 61 to 90 days. The ranges of b_30 through b_180 meet with no gap or
        ''' overlap, and day counts are whole numbers, so each row aged 31 days or more lands in
        ''' exactly one of them.
        ''' </summary>
        Private _b_60 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_60() As System.Decimal
            Get
                Return _b_60
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_60 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_60 = value
                    Me.PropertyHasChanged("b_60")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This bucket covers 91 to 120 days, both ends included: a row 120 days old is here, and
        ''' one 121 days old is in b_120.
        ''' </summary>
        Private _b_90 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_90() As System.Decimal
            Get
                Return _b_90
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_90 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_90 = value
                    Me.PropertyHasChanged("b_90")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This bucket covers 121 to 150 days. The value can be negative when allocations on rows
        ''' of this age exceed their debit, because each row adds DEBIT minus allocations with no
        ''' floor at zero.
        ''' </summary>
        Private _b_120 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_120() As System.Decimal
            Get
                Return _b_120
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_120 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_120 = value
                    Me.PropertyHasChanged("b_120")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This bucket covers 151 to 180 days, both ends included.
        ''' </summary>
        Private _b_150 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_150() As System.Decimal
            Get
                Return _b_150
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_150 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_150 = value
                    Me.PropertyHasChanged("b_150")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This bucket takes every row more than 180 days old with no upper limit. It is the only
        ''' open-ended bucket, so it holds all older debt however old it is.
        ''' </summary>
        Private _b_180 As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_180() As System.Decimal
            Get
                Return _b_180
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _b_180 <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_180 = value
                    Me.PropertyHasChanged("b_180")
                End If

            End Set
        End Property

        ''' <summary>
        ''' As returned by the query, b_total equals b_0 + b_30 + b_60 + b_90 + b_120 + b_150 +
        ''' b_180, because both b_total and b_0 have to_allocate taken off. b_7 and b_14 are not
        ''' part of this sum.
        ''' </summary>
        Private _b_total As System.Decimal
        ''' <summary>
        ''' Example: if b_0 is 100 after to_allocate is taken off, b_30 is 200, b_180 is 50 and the
        ''' other buckets are 0, then b_total is 350. b_7 and b_14 are not added on top.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property b_total() As System.Decimal
            Get
                Return _b_total
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                ' Setting b_total alone does not update any bucket or to_allocate, so the sum on
                ' b_total holds only for values that came from the query.
                If _b_total <> value Then
                    changed = True
                End If
                If changed = True Then
                    _b_total = value
                    Me.PropertyHasChanged("b_total")
                End If

            End Set
        End Property

        Private _to_allocate As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property to_allocate() As System.Decimal
            Get
                Return _to_allocate
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                ' Changing to_allocate here does not recompute b_0 or b_total. They keep the
                ' amounts already taken off in SQL.
                If _to_allocate <> value Then
                    changed = True
                End If
                If changed = True Then
                    _to_allocate = value
                    Me.PropertyHasChanged("to_allocate")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Taken from a second join to DBMASTER on PAIDBYNO. Both paidby fields are null when
        ''' PAIDBYNO matches no customer.
        ''' </summary>
        Private _paidby_custno As System.Nullable(Of System.Int32)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property paidby_custno() As System.Nullable(Of System.Int32)
            Get
                Return _paidby_custno
            End Get
            Set(ByVal value As System.Nullable(Of System.Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _paidby_custno.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_paidby_custno) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _paidby_custno = value
                    Me.PropertyHasChanged("paidby_custno")
                End If

            End Set
        End Property

        ''' <summary>
        ''' paidby_dbcode is the DBCODE from the same self-join on PAIDBYNO that gives
        ''' paidby_custno, so the two are set or Nothing together.
        ''' </summary>
        Private _paidby_dbcode As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property paidby_dbcode() As String
            Get
                Return _paidby_dbcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _paidby_dbcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_paidby_dbcode) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _paidby_dbcode = value
                    Me.PropertyHasChanged("paidby_dbcode")
                End If

            End Set
        End Property

        ''' <summary>
        ''' status1no is the STATUSNO read from DBSTATUS1, not DBMASTER.STATUSNO1. It is Nothing
        ''' when STATUSNO1 points to no existing status row, even if STATUSNO1 itself holds a
        ''' number.
        ''' </summary>
        Private _status1no As System.Nullable(Of System.Int32)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property status1no() As System.Nullable(Of System.Int32)
            Get
                Return _status1no
            End Get
            Set(ByVal value As System.Nullable(Of System.Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _status1no.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_status1no) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _status1no = value
                    Me.PropertyHasChanged("status1no")
                End If

            End Set
        End Property

        ''' <summary>
        ''' status1description is the DESCRIPTION of that same DBSTATUS1 row, and it is Nothing
        ''' together with status1no when nothing matches.
        ''' </summary>
        Private _status1description As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property status1description() As String
            Get
                Return _status1description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _status1description IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_status1description) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _status1description = value
                    Me.PropertyHasChanged("status1description")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This is the same lookup against DBSTATUS2 through DBMASTER.STATUSNO2. The two status
        ''' lookups are independent, so either can be Nothing while the other is set.
        ''' </summary>
        Private _status2no As System.Nullable(Of System.Int32)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property status2no() As System.Nullable(Of System.Int32)
            Get
                Return _status2no
            End Get
            Set(ByVal value As System.Nullable(Of System.Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _status2no.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_status2no) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _status2no = value
                    Me.PropertyHasChanged("status2no")
                End If

            End Set
        End Property

        Private _status2description As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property status2description() As String
            Get
                Return _status2description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _status2description IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_status2description) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _status2description = value
                    Me.PropertyHasChanged("status2description")
                End If

            End Set
        End Property

        ''' <summary>
        ''' terms_description is the DESCRIPTION from DBPAYMENTTERMS matched on PAYMENTTERMSNO. It
        ''' is Nothing when the customer has no matching terms row, and terms_days then reads 0.
        ''' </summary>
        Private _terms_description As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property terms_description() As String
            Get
                Return _terms_description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _terms_description IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_terms_description) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _terms_description = value
                    Me.PropertyHasChanged("terms_description")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Set to 0 when the customer has no payment terms row or PAIDWITHINDAYS is null, which
        ''' looks the same as terms of zero days.
        ''' </summary>
        Private _terms_days As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property terms_days() As System.Decimal
            Get
                Return _terms_days
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _terms_days <> value Then
                    changed = True
                End If
                If changed = True Then
                    _terms_days = value
                    Me.PropertyHasChanged("terms_days")
                End If

            End Set
        End Property

        ''' <summary>
        ''' The query always returns 0, so any other value is set after loading.
        ''' </summary>
        Private _selected As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property selected() As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                ' The query always returns 0 here, so a True value can come only from this setter
                ' or from _FromDictionary, and only the setter raises a notice.
                If _selected <> value Then
                    changed = True
                End If
                If changed = True Then
                    _selected = value
                    Me.PropertyHasChanged("selected")
                End If

            End Set
        End Property

        ''' <summary>
        ''' IS_SUSPENDED, BRANCHNO, BRANCH_NAME, HAS_DTORDER, LEADER, NAMEREGISTERED,
        ''' CONVERSATIONDATE and CREDITLIMIT have no alias in the query, so they keep their source
        ''' column names. Renaming one of those columns would leave the matching field at its
        ''' current value, because its key would then be missing from colidx.
        ''' </summary>
        Private _is_suspended As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property is_suspended() As Boolean
            Get
                Return _is_suspended
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _is_suspended <> value Then
                    changed = True
                End If
                If changed = True Then
                    _is_suspended = value
                    Me.PropertyHasChanged("is_suspended")
                End If

            End Set
        End Property

        ''' <summary>
        ''' branchno is DBMASTER.BRANCHNO as stored. It can hold a number even when C_BRANCHES has
        ''' no such branch, and branch_name is then Nothing.
        ''' </summary>
        Private _branchno As System.Nullable(Of System.Int32)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property branchno() As System.Nullable(Of System.Int32)
            Get
                Return _branchno
            End Get
            Set(ByVal value As System.Nullable(Of System.Int32))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _branchno.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_branchno) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _branchno = value
                    Me.PropertyHasChanged("branchno")
                End If

            End Set
        End Property

        Private _branch_name As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property branch_name() As String
            Get
                Return _branch_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _branch_name IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_branch_name) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _branch_name = value
                    Me.PropertyHasChanged("branch_name")
                End If

            End Set
        End Property

        Private _has_dtorder As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property has_dtorder() As Boolean
            Get
                Return _has_dtorder
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _has_dtorder <> value Then
                    changed = True
                End If
                If changed = True Then
                    _has_dtorder = value
                    Me.PropertyHasChanged("has_dtorder")
                End If

            End Set
        End Property

        Private _leader As Boolean
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property leader() As Boolean
            Get
                Return _leader
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _leader <> value Then
                    changed = True
                End If
                If changed = True Then
                    _leader = value
                    Me.PropertyHasChanged("leader")
                End If

            End Set
        End Property

        Private _nameregistered As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property nameregistered() As String
            Get
                Return _nameregistered
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _nameregistered IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_nameregistered) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _nameregistered = value
                    Me.PropertyHasChanged("nameregistered")
                End If

            End Set
        End Property

        ''' <summary>
        ''' The query always returns 0, so any other value is set after loading.
        ''' </summary>
        Private _due As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property due() As System.Decimal
            Get
                Return _due
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                ' As with selected, a non-zero due can come only from this setter or from
                ' _FromDictionary. Assigning 0 over the loaded 0 raises nothing.
                If _due <> value Then
                    changed = True
                End If
                If changed = True Then
                    _due = value
                    Me.PropertyHasChanged("due")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Comes from the conversation with the highest CONVERSATIONSNO, which need not be the one
        ''' with the latest date.
        ''' </summary>
        Private _conversationdate As System.Nullable(Of System.DateTime)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property conversationdate() As System.Nullable(Of System.DateTime)
            Get
                Return _conversationdate
            End Get
            Set(ByVal value As System.Nullable(Of System.DateTime))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _conversationdate.HasValue Then
                        changed = True
                    End If
                Else
                    ' Nullable(Of DateTime).Equals compares only ticks. Two values for the same
                    ' clock time but with different Kind count as equal, and the stored Kind is
                    ' kept.
                    If Not value.Equals(_conversationdate) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _conversationdate = value
                    Me.PropertyHasChanged("conversationdate")
                End If

            End Set
        End Property

        ''' <summary>
        ''' conversation_note is NOTA from the same DBCONVERSATIONS row as conversationdate, so the
        ''' two describe one conversation. Both are Nothing for a customer with no conversations,
        ''' because max over no rows is null and the join then matches nothing.
        ''' </summary>
        Private _conversation_note As String
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property conversation_note() As String
            Get
                Return _conversation_note
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _conversation_note IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_conversation_note) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _conversation_note = value
                    Me.PropertyHasChanged("conversation_note")
                End If

            End Set
        End Property

        ''' <summary>
        ''' creditlimit is the raw DBMASTER.CREDITLIMIT. Nothing in this class compares it with
        ''' b_total or the buckets.
        ''' </summary>
        Private _creditlimit As System.Decimal
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property creditlimit() As System.Decimal
            Get
                Return _creditlimit
            End Get
            Set(ByVal value As System.Decimal)
                Dim changed As Boolean = False
                If _creditlimit <> value Then
                    changed = True
                End If
                If changed = True Then
                    _creditlimit = value
                    Me.PropertyHasChanged("creditlimit")
                End If

            End Set
        End Property

        Private _last_invoice_date As System.Nullable(Of System.DateTime)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property last_invoice_date() As System.Nullable(Of System.DateTime)
            Get
                Return _last_invoice_date
            End Get
            Set(ByVal value As System.Nullable(Of System.DateTime))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _last_invoice_date.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_last_invoice_date) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _last_invoice_date = value
                    Me.PropertyHasChanged("last_invoice_date")
                End If

            End Set
        End Property

        ''' <summary>
        ''' last_payment_date is the latest DBDATE of a row with CREDIT above 0 and MODULE other
        ''' than 'CRN'. A row whose MODULE is null fails MODULE &lt;&gt; 'CRN' under SQL null rules
        ''' and is left out as well.
        ''' </summary>
        Private _last_payment_date As System.Nullable(Of System.DateTime)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property last_payment_date() As System.Nullable(Of System.DateTime)
            Get
                Return _last_payment_date
            End Get
            Set(ByVal value As System.Nullable(Of System.DateTime))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _last_payment_date.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_last_payment_date) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _last_payment_date = value
                    Me.PropertyHasChanged("last_payment_date")
                End If

            End Set
        End Property

        ''' <summary>
        ''' last_activity_date is the latest DBDATE of any of the customer's rows, whatever the
        ''' module or amount. It is therefore never earlier than last_invoice_date or
        ''' last_payment_date when those are set.
        ''' </summary>
        Private _last_activity_date As System.Nullable(Of System.DateTime)
        <System.Runtime.Serialization.DataMemberAttribute>
        Public Overridable Property last_activity_date() As System.Nullable(Of System.DateTime)
            Get
                Return _last_activity_date
            End Get
            Set(ByVal value As System.Nullable(Of System.DateTime))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _last_activity_date.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_last_activity_date) Then
                        changed = True
                    End If
                End If
                If changed = True Then
                    _last_activity_date = value
                    Me.PropertyHasChanged("last_activity_date")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Maps each of the 42 field names to its CLR type, and the capacity of 42 matches the
        ''' entry count. The names must match the property names and the keys used by the conversion
        ''' methods.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' A new dictionary is built on each call, so a caller can change the result without
            ' affecting later calls.
            Dim list As New Dictionary(Of String, Type)(42)
            ' Nullable types are recorded as Nullable(Of ...), so the map shows which fields may
            ' hold Nothing: custno, paidby_custno, both status numbers, branchno, conversationdate
            ' and the three last dates.
            list("custno") = GetType(System.Nullable(Of System.Int32))
            list("dbcode") = GetType(System.String)
            list("customer_name") = GetType(System.String)
            list("is_cash_client") = GetType(System.Boolean)
            list("is_workshop_client") = GetType(System.Boolean)
            list("rep_empcode") = GetType(System.String)
            list("clerk_empcode") = GetType(System.String)
            list("is_active") = GetType(System.Boolean)
            ' asof is a plain DateTime, unlike the four other dates, so it cannot hold Nothing.
            list("asof") = GetType(System.DateTime)
            list("b_0") = GetType(System.Decimal)
            list("b_7") = GetType(System.Decimal)
            list("b_14") = GetType(System.Decimal)
            list("b_30") = GetType(System.Decimal)
            list("b_60") = GetType(System.Decimal)
            list("b_90") = GetType(System.Decimal)
            list("b_120") = GetType(System.Decimal)
            list("b_150") = GetType(System.Decimal)
            list("b_180") = GetType(System.Decimal)
            list("b_total") = GetType(System.Decimal)
            list("to_allocate") = GetType(System.Decimal)
            list("paidby_custno") = GetType(System.Nullable(Of System.Int32))
            list("paidby_dbcode") = GetType(System.String)
            list("status1no") = GetType(System.Nullable(Of System.Int32))
            list("status1description") = GetType(System.String)
            list("status2no") = GetType(System.Nullable(Of System.Int32))
            list("status2description") = GetType(System.String)
            list("terms_description") = GetType(System.String)
            ' terms_days is typed Decimal even though it holds a day count, which is why both
            ' loaders read it as a decimal.
            list("terms_days") = GetType(System.Decimal)
            list("selected") = GetType(System.Boolean)
            list("is_suspended") = GetType(System.Boolean)
            list("branchno") = GetType(System.Nullable(Of System.Int32))
            list("branch_name") = GetType(System.String)
            list("has_dtorder") = GetType(System.Boolean)
            list("leader") = GetType(System.Boolean)
            list("nameregistered") = GetType(System.String)
            list("due") = GetType(System.Decimal)
            list("conversationdate") = GetType(System.Nullable(Of System.DateTime))
            list("conversation_note") = GetType(System.String)
            list("creditlimit") = GetType(System.Decimal)
            list("last_invoice_date") = GetType(System.Nullable(Of System.DateTime))
            list("last_payment_date") = GetType(System.Nullable(Of System.DateTime))
            list("last_activity_date") = GetType(System.Nullable(Of System.DateTime))
            Return list
        End Function

        ''' <summary>
        ''' This writes the backing fields directly, so no PropertyHasChanged is raised. A key that
        ''' is absent leaves its field unchanged. DBNull gives Nothing for strings and nullable
        ''' fields, False for Booleans, 0 for Decimals and DateTime.MinValue for asof.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' oval is reused for every key. TryGetValue overwrites it on each call, so a value
            ' from one key never carries into the next.
            Dim oval As Object = Nothing
            ' Each block handles one key, and no field depends on another, so the order of the
            ' blocks does not matter.
            If dict.TryGetValue("custno", oval) Then
                If oval Is DBNull.Value Then
                    ' Assigning Nothing to a Nullable clears it, so the field ends with HasValue
                    ' False, as when the reader meets a database null.
                    _custno = Nothing
                Else
                    ' DirectCast to Nullable(Of Int32) only unboxes a boxed Int32 or Nothing. A
                    ' boxed Int64, Int16, Decimal or a string throws InvalidCastException, whereas
                    ' the CStr, CBool and CDec branches convert. Whoever fills the dictionary must
                    ' supply Int32 for every Nullable(Of Int32) key.
                    _custno = DirectCast(oval, System.Nullable(Of System.Int32))
                End If
            End If
            If dict.TryGetValue("dbcode", oval) Then
                If oval Is DBNull.Value Then
                    _dbcode = Nothing
                Else
                    ' CStr converts values that are not strings as well: a boxed Int32 5 is stored
                    ' as "5" and a Boolean as "True", so a value of the wrong type becomes text
                    ' instead of being rejected.
                    _dbcode = CStr(oval)
                End If
            End If
            If dict.TryGetValue("customer_name", oval) Then
                If oval Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = CStr(oval)
                End If
            End If
            If dict.TryGetValue("is_cash_client", oval) Then
                If oval Is DBNull.Value Then
                    ' Because DBNull becomes False, once the record is loaded a missing flag looks
                    ' the same as a stored False.
                    _is_cash_client = False
                Else
                    ' CBool accepts numbers as well as Booleans: 0 gives False, and any other
                    ' number, such as 1 or -1, gives True.
                    _is_cash_client = CBool(oval)
                End If
            End If
            If dict.TryGetValue("is_workshop_client", oval) Then
                If oval Is DBNull.Value Then
                    _is_workshop_client = False
                Else
                    _is_workshop_client = CBool(oval)
                End If
            End If
            If dict.TryGetValue("rep_empcode", oval) Then
                If oval Is DBNull.Value Then
                    _rep_empcode = Nothing
                Else
                    _rep_empcode = CStr(oval)
                End If
            End If
            If dict.TryGetValue("clerk_empcode", oval) Then
                If oval Is DBNull.Value Then
                    _clerk_empcode = Nothing
                Else
                    _clerk_empcode = CStr(oval)
                End If
            End If
            If dict.TryGetValue("is_active", oval) Then
                If oval Is DBNull.Value Then
                    _is_active = False
                Else
                    _is_active = CBool(oval)
                End If
            End If
            If dict.TryGetValue("asof", oval) Then
                If oval Is DBNull.Value Then
                    _asof = Nothing
                Else
                    ' CDate takes a boxed DateTime as it is. A string is parsed, and text that is
                    ' not a date throws InvalidCastException.
                    _asof = CDate(oval)
                End If
            End If
            If dict.TryGetValue("b_0", oval) Then
                If oval Is DBNull.Value Then
                    _b_0 = Nothing
                Else
                    ' CDec widens Int32, Int64 and Double values, so a Double 2.5 is stored as
                    ' 2.5D. A Double outside the Decimal range throws OverflowException.
                    _b_0 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_7", oval) Then
                If oval Is DBNull.Value Then
                    _b_7 = Nothing
                Else
                    _b_7 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_14", oval) Then
                If oval Is DBNull.Value Then
                    _b_14 = Nothing
                Else
                    _b_14 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_30", oval) Then
                If oval Is DBNull.Value Then
                    _b_30 = Nothing
                Else
                    _b_30 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_60", oval) Then
                If oval Is DBNull.Value Then
                    _b_60 = Nothing
                Else
                    _b_60 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_90", oval) Then
                If oval Is DBNull.Value Then
                    _b_90 = Nothing
                Else
                    _b_90 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_120", oval) Then
                If oval Is DBNull.Value Then
                    _b_120 = Nothing
                Else
                    _b_120 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_150", oval) Then
                If oval Is DBNull.Value Then
                    _b_150 = Nothing
                Else
                    _b_150 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_180", oval) Then
                If oval Is DBNull.Value Then
                    _b_180 = Nothing
                Else
                    _b_180 = CDec(oval)
                End If
            End If
            If dict.TryGetValue("b_total", oval) Then
                If oval Is DBNull.Value Then
                    _b_total = Nothing
                Else
                    _b_total = CDec(oval)
                End If
            End If
            If dict.TryGetValue("to_allocate", oval) Then
                If oval Is DBNull.Value Then
                    _to_allocate = Nothing
                Else
                    _to_allocate = CDec(oval)
                End If
            End If
            If dict.TryGetValue("paidby_custno", oval) Then
                If oval Is DBNull.Value Then
                    _paidby_custno = Nothing
                Else
                    _paidby_custno = DirectCast(oval, System.Nullable(Of System.Int32))
                End If
            End If
            If dict.TryGetValue("paidby_dbcode", oval) Then
                If oval Is DBNull.Value Then
                    _paidby_dbcode = Nothing
                Else
                    _paidby_dbcode = CStr(oval)
                End If
            End If
            If dict.TryGetValue("status1no", oval) Then
                If oval Is DBNull.Value Then
                    _status1no = Nothing
                Else
                    _status1no = DirectCast(oval, System.Nullable(Of System.Int32))
                End If
            End If
            If dict.TryGetValue("status1description", oval) Then
                If oval Is DBNull.Value Then
                    _status1description = Nothing
                Else
                    _status1description = CStr(oval)
                End If
            End If
            If dict.TryGetValue("status2no", oval) Then
                If oval Is DBNull.Value Then
                    _status2no = Nothing
                Else
                    _status2no = DirectCast(oval, System.Nullable(Of System.Int32))
                End If
            End If
            If dict.TryGetValue("status2description", oval) Then
                If oval Is DBNull.Value Then
                    _status2description = Nothing
                Else
                    _status2description = CStr(oval)
                End If
            End If
            If dict.TryGetValue("terms_description", oval) Then
                If oval Is DBNull.Value Then
                    _terms_description = Nothing
                Else
                    _terms_description = CStr(oval)
                End If
            End If
            If dict.TryGetValue("terms_days", oval) Then
                If oval Is DBNull.Value Then
                    _terms_days = Nothing
                Else
                    ' terms_days goes through CDec, so an Int32 day count such as 30 is accepted
                    ' here, while the reader path uses GetDecimal for the same field.
                    _terms_days = CDec(oval)
                End If
            End If
            If dict.TryGetValue("selected", oval) Then
                If oval Is DBNull.Value Then
                    _selected = False
                Else
                    _selected = CBool(oval)
                End If
            End If
            If dict.TryGetValue("is_suspended", oval) Then
                If oval Is DBNull.Value Then
                    _is_suspended = False
                Else
                    _is_suspended = CBool(oval)
                End If
            End If
            If dict.TryGetValue("branchno", oval) Then
                If oval Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = DirectCast(oval, System.Nullable(Of System.Int32))
                End If
            End If
            If dict.TryGetValue("branch_name", oval) Then
                If oval Is DBNull.Value Then
                    _branch_name = Nothing
                Else
                    _branch_name = CStr(oval)
                End If
            End If
            If dict.TryGetValue("has_dtorder", oval) Then
                If oval Is DBNull.Value Then
                    _has_dtorder = False
                Else
                    _has_dtorder = CBool(oval)
                End If
            End If
            If dict.TryGetValue("leader", oval) Then
                If oval Is DBNull.Value Then
                    _leader = False
                Else
                    _leader = CBool(oval)
                End If
            End If
            If dict.TryGetValue("nameregistered", oval) Then
                If oval Is DBNull.Value Then
                    _nameregistered = Nothing
                Else
                    _nameregistered = CStr(oval)
                End If
            End If
            If dict.TryGetValue("due", oval) Then
                If oval Is DBNull.Value Then
                    _due = Nothing
                Else
                    _due = CDec(oval)
                End If
            End If
            If dict.TryGetValue("conversationdate", oval) Then
                If oval Is DBNull.Value Then
                    _conversationdate = Nothing
                Else
                    ' DirectCast to Nullable(Of DateTime) needs a boxed DateTime, and a date held
                    ' as a string throws. asof differs: it goes through CDate, which parses
                    ' strings using the current culture.
                    _conversationdate = DirectCast(oval, System.Nullable(Of System.DateTime))
                End If
            End If
            If dict.TryGetValue("conversation_note", oval) Then
                If oval Is DBNull.Value Then
                    _conversation_note = Nothing
                Else
                    _conversation_note = CStr(oval)
                End If
            End If
            If dict.TryGetValue("creditlimit", oval) Then
                If oval Is DBNull.Value Then
                    _creditlimit = Nothing
                Else
                    _creditlimit = CDec(oval)
                End If
            End If
            If dict.TryGetValue("last_invoice_date", oval) Then
                If oval Is DBNull.Value Then
                    _last_invoice_date = Nothing
                Else
                    _last_invoice_date = DirectCast(oval, System.Nullable(Of System.DateTime))
                End If
            End If
            If dict.TryGetValue("last_payment_date", oval) Then
                If oval Is DBNull.Value Then
                    _last_payment_date = Nothing
                Else
                    _last_payment_date = DirectCast(oval, System.Nullable(Of System.DateTime))
                End If
            End If
            If dict.TryGetValue("last_activity_date", oval) Then
                If oval Is DBNull.Value Then
                    _last_activity_date = Nothing
                Else
                    _last_activity_date = DirectCast(oval, System.Nullable(Of System.DateTime))
                End If
            End If
        End Sub

        ''' <summary>
        ''' A Nullable with no value boxes to Nothing, not DBNull.Value, so absent numbers and dates
        ''' come out as Nothing. Decimals and asof always carry a value, so a database null read
        ''' earlier shows here as 0 or DateTime.MinValue.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' All 42 keys are written on every call, so the result always has the full key set,
            ' even for fields that were never loaded.
            Dim d = New Dictionary(Of String, Object)(42)
            ' Value types are boxed when stored, and string fields are stored by reference. A
            ' later setter call on this record replaces the field, so it does not change values
            ' already placed in the dictionary.
            d("custno") = _custno
            d("dbcode") = _dbcode
            d("customer_name") = _customer_name
            d("is_cash_client") = _is_cash_client
            d("is_workshop_client") = _is_workshop_client
            d("rep_empcode") = _rep_empcode
            d("clerk_empcode") = _clerk_empcode
            d("is_active") = _is_active
            ' Passing this dictionary back to _FromDictionary restores the same values. Nothing
            ' entries are not DBNull, so DirectCast and CStr pass them through as Nothing.
            d("asof") = _asof
            d("b_0") = _b_0
            d("b_7") = _b_7
            d("b_14") = _b_14
            d("b_30") = _b_30
            d("b_60") = _b_60
            d("b_90") = _b_90
            d("b_120") = _b_120
            d("b_150") = _b_150
            d("b_180") = _b_180
            d("b_total") = _b_total
            d("to_allocate") = _to_allocate
            d("paidby_custno") = _paidby_custno
            d("paidby_dbcode") = _paidby_dbcode
            d("status1no") = _status1no
            d("status1description") = _status1description
            d("status2no") = _status2no
            d("status2description") = _status2description
            d("terms_description") = _terms_description
            d("terms_days") = _terms_days
            d("selected") = _selected
            d("is_suspended") = _is_suspended
            d("branchno") = _branchno
            d("branch_name") = _branch_name
            d("has_dtorder") = _has_dtorder
            d("leader") = _leader
            d("nameregistered") = _nameregistered
            d("due") = _due
            d("conversationdate") = _conversationdate
            d("conversation_note") = _conversation_note
            d("creditlimit") = _creditlimit
            d("last_invoice_date") = _last_invoice_date
            d("last_payment_date") = _last_payment_date
            d("last_activity_date") = _last_activity_date
            Return d
        End Function

        ''' <summary>
        ''' colidx maps a column name to its ordinal, and a field whose name is missing from colidx
        ''' keeps its current value. The keys here are lower case, while Firebird returns unquoted
        ''' aliases such as B_0, DBCODE and To_Allocate in upper case, so colidx must match names
        ''' without regard to case.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
            ' i is reused for every lookup. When a key is missing, TryGetValue sets i to 0, but
            ' that block is skipped, so ordinal 0 is never read by mistake.
            Dim i As Integer = 0
            ' Ordinals come from colidx, so only the column names in the SELECT matter, not their
            ' order.
            If colidx.TryGetValue("custno", i) Then
                ' IsDBNull is checked before each typed getter, because a typed getter called on a
                ' null column can throw instead of returning a default.
                If reader.IsDBNull(i) Then
                    _custno = Nothing
                Else
                    ' GetInt32 reads the value as a 32-bit integer, so a column the provider
                    ' returns as another numeric type can fail here.
                    _custno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("dbcode", i) Then
                If reader.IsDBNull(i) Then
                    _dbcode = Nothing
                Else
                    _dbcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("customer_name", i) Then
                If reader.IsDBNull(i) Then
                    _customer_name = Nothing
                Else
                    _customer_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("is_cash_client", i) Then
                If reader.IsDBNull(i) Then
                    _is_cash_client = False
                Else
                    _is_cash_client = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("is_workshop_client", i) Then
                If reader.IsDBNull(i) Then
                    _is_workshop_client = False
                Else
                    _is_workshop_client = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("rep_empcode", i) Then
                If reader.IsDBNull(i) Then
                    _rep_empcode = Nothing
                Else
                    _rep_empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("clerk_empcode", i) Then
                If reader.IsDBNull(i) Then
                    _clerk_empcode = Nothing
                Else
                    _clerk_empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("is_active", i) Then
                If reader.IsDBNull(i) Then
                    _is_active = False
                Else
                    _is_active = reader.GetBoolean(i)
                End If
            End If
            ' A null date here becomes DateTime.MinValue, since asof is not nullable. The query
            ' always supplies @asofp cast to a date.
            If colidx.TryGetValue("asof", i) Then
                If reader.IsDBNull(i) Then
                    _asof = Nothing
                Else
                    ' GetDateTime keeps any time part the provider returns. Because the query
                    ' casts asof to a date, it arrives with no time of day.
                    _asof = reader.GetDateTime(i)
                End If
            End If
            ' The query coalesces every B column, To_Allocate and terms_days to 0, and returns due
            ' as 0. The DBNull branches for these fields are reached only with readers from other
            ' queries.
            If colidx.TryGetValue("b_0", i) Then
                If reader.IsDBNull(i) Then
                    _b_0 = Nothing
                Else
                    ' GetDecimal keeps the scale the provider reports. Two reads of the same
                    ' amount at different scales compare equal in the setters but can print
                    ' differently.
                    _b_0 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_7", i) Then
                If reader.IsDBNull(i) Then
                    _b_7 = Nothing
                Else
                    _b_7 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_14", i) Then
                If reader.IsDBNull(i) Then
                    _b_14 = Nothing
                Else
                    _b_14 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_30", i) Then
                If reader.IsDBNull(i) Then
                    _b_30 = Nothing
                Else
                    _b_30 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_60", i) Then
                If reader.IsDBNull(i) Then
                    _b_60 = Nothing
                Else
                    _b_60 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_90", i) Then
                If reader.IsDBNull(i) Then
                    _b_90 = Nothing
                Else
                    _b_90 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_120", i) Then
                If reader.IsDBNull(i) Then
                    _b_120 = Nothing
                Else
                    _b_120 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_150", i) Then
                If reader.IsDBNull(i) Then
                    _b_150 = Nothing
                Else
                    _b_150 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_180", i) Then
                If reader.IsDBNull(i) Then
                    _b_180 = Nothing
                Else
                    _b_180 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_total", i) Then
                If reader.IsDBNull(i) Then
                    _b_total = Nothing
                Else
                    _b_total = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("to_allocate", i) Then
                If reader.IsDBNull(i) Then
                    _to_allocate = Nothing
                Else
                    ' to_allocate is stored as sent. The reader does not take it off b_0 or
                    ' b_total again, because the query already did.
                    _to_allocate = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("paidby_custno", i) Then
                If reader.IsDBNull(i) Then
                    _paidby_custno = Nothing
                Else
                    _paidby_custno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("paidby_dbcode", i) Then
                If reader.IsDBNull(i) Then
                    _paidby_dbcode = Nothing
                Else
                    _paidby_dbcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("status1no", i) Then
                If reader.IsDBNull(i) Then
                    _status1no = Nothing
                Else
                    _status1no = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("status1description", i) Then
                If reader.IsDBNull(i) Then
                    _status1description = Nothing
                Else
                    _status1description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("status2no", i) Then
                If reader.IsDBNull(i) Then
                    _status2no = Nothing
                Else
                    _status2no = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("status2description", i) Then
                If reader.IsDBNull(i) Then
                    _status2description = Nothing
                Else
                    _status2description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("terms_description", i) Then
                If reader.IsDBNull(i) Then
                    _terms_description = Nothing
                Else
                    _terms_description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("terms_days", i) Then
                If reader.IsDBNull(i) Then
                    _terms_days = Nothing
                Else
                    _terms_days = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("selected", i) Then
                If reader.IsDBNull(i) Then
                    _selected = False
                Else
                    _selected = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("is_suspended", i) Then
                If reader.IsDBNull(i) Then
                    _is_suspended = False
                Else
                    _is_suspended = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("branch_name", i) Then
                If reader.IsDBNull(i) Then
                    _branch_name = Nothing
                Else
                    _branch_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("has_dtorder", i) Then
                If reader.IsDBNull(i) Then
                    _has_dtorder = False
                Else
                    _has_dtorder = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("leader", i) Then
                If reader.IsDBNull(i) Then
                    _leader = False
                Else
                    _leader = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("nameregistered", i) Then
                If reader.IsDBNull(i) Then
                    _nameregistered = Nothing
                Else
                    _nameregistered = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("due", i) Then
                If reader.IsDBNull(i) Then
                    _due = Nothing
                Else
                    _due = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("conversationdate", i) Then
                If reader.IsDBNull(i) Then
                    _conversationdate = Nothing
                Else
                    ' GetDateTime returns the provider's DateTime, and its Kind is not changed
                    ' here.
                    _conversationdate = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("conversation_note", i) Then
                If reader.IsDBNull(i) Then
                    _conversation_note = Nothing
                Else
                    _conversation_note = reader.GetString(i)
                End If
            End If
            ' CREDITLIMIT is not coalesced in the query. A null limit reads as 0, the same as a
            ' limit of zero.
            If colidx.TryGetValue("creditlimit", i) Then
                If reader.IsDBNull(i) Then
                    _creditlimit = Nothing
                Else
                    _creditlimit = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("last_invoice_date", i) Then
                If reader.IsDBNull(i) Then
                    _last_invoice_date = Nothing
                Else
                    _last_invoice_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("last_payment_date", i) Then
                If reader.IsDBNull(i) Then
                    _last_payment_date = Nothing
                Else
                    _last_payment_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("last_activity_date", i) Then
                If reader.IsDBNull(i) Then
                    _last_activity_date = Nothing
                Else
                    _last_activity_date = reader.GetDateTime(i)
                End If
            End If
        End Sub
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' Every row starts from DBMASTER, and all other sources are LEFT JOINed with no
                ' outer WHERE. So every customer appears, including customers with no DBDETAIL
                ' rows. Those customers get 0 in every balance column, through the outer coalesce
                ' calls.
                Dim xml As XElement = <sql>
                                          <![CDATA[with last_invoice as 
(
select custno,max(dbdate) as last_invoice_date from DBDETAIL where MODULE = 'INV' group by custno
),
last_payment as
(
select custno,max(dbdate) as last_payment_date from DBDETAIL where credit > 0 AND MODULE <> 'CRN' group by custno
),
last_activity as
(
select custno,max(dbdate) as last_activity_date from DBDETAIL group by custno
)

SELECT
DBMASTER.custno as custno,
DBMASTER.DBCODE as DBCODE,
dbmaster.name as customer_name,
DBMASTER.CASHCLIENT as is_cash_client,
DBMASTER.WORKSHOPCLIENT as is_workshop_client,
emp_rep.EMPCODE AS rep_empcode,
emp_clerk.EMPCODE AS clerk_empcode,
DBMASTER.AKTIEF as is_active,
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0)-coalesce(detailgrouped.toallocate,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
DBMASTER_paidby.CUSTNO as paidby_custno,
DBMASTER_paidby.DBCODE as paidby_dbcode,
DBSTATUS1.STATUSNO as status1no,
DBSTATUS1.DESCRIPTION as status1description,
DBSTATUS2.STATUSNO as status2no,
DBSTATUS2.DESCRIPTION as status2description,
DBPAYMENTTERMS.DESCRIPTION as terms_description,
coalesce(DBPAYMENTTERMS.PAIDWITHINDAYS,0) as terms_days,
0 as selected,
DBMASTER.IS_SUSPENDED,
DBMASTER.BRANCHNO,
C_BRANCHES.BRANCH_NAME,
DBMASTER.HAS_DTORDER,
DBMASTER.LEADER,
DBMASTER.NAMEREGISTERED,
0 as due,
last_conv.CONVERSATIONDATE,
last_conv.NOTA as conversation_note,
DBMASTER.CREDITLIMIT,
last_invoice.last_invoice_date,
last_payment.last_payment_date,
last_activity.last_activity_date
FROM
DBMASTER
LEFT JOIN EMPLOYEES AS emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO
LEFT JOIN EMPLOYEES AS emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
LEFT JOIN DBMASTER DBMASTER_paidby ON DBMASTER.PAIDBYNO = DBMASTER_paidby.CUSTNO
LEFT JOIN DBPAYMENTTERMS ON dbmaster.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
left join C_BRANCHES on DBMASTER.BRANCHNO = C_BRANCHES.BRANCHNO
left join last_invoice on last_invoice.custno = dbmaster.custno
left join last_payment on last_payment.custno = dbmaster.custno
left join last_activity on last_activity.custno = dbmaster.custno
LEFT JOIN (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select custno,
coalesce(sum(B_0),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as ToAllocate
from
(
 SELECT    
 DBDETAIL.DBDETAILNO,
  DBDETAIL.CUSTNO AS custno,
  DBDETAIL.DBDATE,
  credit-allocations as ToAllocate,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp)
  <= 7,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_7,  
  
  datediff(day,DBDETAIL.DBDATE,@asofp) as days,
    
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 7 and datediff(day,DBDETAIL.DBDATE,@asofp) between 8 and 14
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_14,  
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 0 and 30  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 31 and 60  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 61 and 90  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 91 and 120 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 121 and 150  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 151 and 180  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 180  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_180,
  
  (DBDETAIL.DEBIT - DBDETAIL.allocations) as b_total
FROM
  DBDETAIL
WHERE
  DBDETAIL.DBDATE <= @asofp OR 1 = 0
  --AND
  --dbdetail.debit > 0         
)

group by custno )
as detailgrouped 
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
ON DBMASTER.custno = detailgrouped.custno  
left join DBCONVERSATIONS as last_conv on  CONVERSATIONSNO = (select max(dbl.CONVERSATIONSNO) from DBCONVERSATIONS as dbl where dbl.custno = dbmaster.custno )  
--GROUP BY 
--DBMASTER.custno,DBMASTER.DBCODE,DBMASTER.name,DBMASTER.CASHCLIENT,DBMASTER.WORKSHOPCLIENT,DBMASTER.AKTIEF
]]>
                                      </sql>
                ' Value returns only the text inside the element, so the SQL comes back without
                ' the sql tags.
                Return xml.Value
            End Get
        End Property
        ''' <summary>
        ''' detailgrouped and the three CTEs each group by custno, so each gives at most one row per
        ''' customer and cannot add rows. The count equals the number of DBMASTER rows as long as
        ''' each lookup join, including the conversation join on the highest CONVERSATIONSNO,
        ''' matches at most one row.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' This runs the full text of __SQL_Select_All as a derived table and counts its
                ' rows. Any change to that query has to be repeated here word for word, or the
                ' count will not match the rows returned. @asofp must be bound here as well.
                Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (with last_invoice as 
(
select custno,max(dbdate) as last_invoice_date from DBDETAIL where MODULE = 'INV' group by custno
),
last_payment as
(
select custno,max(dbdate) as last_payment_date from DBDETAIL where credit > 0 AND MODULE <> 'CRN' group by custno
),
last_activity as
(
select custno,max(dbdate) as last_activity_date from DBDETAIL group by custno
)

SELECT
DBMASTER.custno as custno,
DBMASTER.DBCODE as DBCODE,
dbmaster.name as customer_name,
DBMASTER.CASHCLIENT as is_cash_client,
DBMASTER.WORKSHOPCLIENT as is_workshop_client,
emp_rep.EMPCODE AS rep_empcode,
emp_clerk.EMPCODE AS clerk_empcode,
DBMASTER.AKTIEF as is_active,
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0)-coalesce(detailgrouped.toallocate,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
DBMASTER_paidby.CUSTNO as paidby_custno,
DBMASTER_paidby.DBCODE as paidby_dbcode,
DBSTATUS1.STATUSNO as status1no,
DBSTATUS1.DESCRIPTION as status1description,
DBSTATUS2.STATUSNO as status2no,
DBSTATUS2.DESCRIPTION as status2description,
DBPAYMENTTERMS.DESCRIPTION as terms_description,
coalesce(DBPAYMENTTERMS.PAIDWITHINDAYS,0) as terms_days,
0 as selected,
DBMASTER.IS_SUSPENDED,
DBMASTER.BRANCHNO,
C_BRANCHES.BRANCH_NAME,
DBMASTER.HAS_DTORDER,
DBMASTER.LEADER,
DBMASTER.NAMEREGISTERED,
0 as due,
last_conv.CONVERSATIONDATE,
last_conv.NOTA as conversation_note,
DBMASTER.CREDITLIMIT,
last_invoice.last_invoice_date,
last_payment.last_payment_date,
last_activity.last_activity_date
FROM
DBMASTER
LEFT JOIN EMPLOYEES AS emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO
LEFT JOIN EMPLOYEES AS emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
LEFT JOIN DBMASTER DBMASTER_paidby ON DBMASTER.PAIDBYNO = DBMASTER_paidby.CUSTNO
LEFT JOIN DBPAYMENTTERMS ON dbmaster.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
left join C_BRANCHES on DBMASTER.BRANCHNO = C_BRANCHES.BRANCHNO
left join last_invoice on last_invoice.custno = dbmaster.custno
left join last_payment on last_payment.custno = dbmaster.custno
left join last_activity on last_activity.custno = dbmaster.custno
LEFT JOIN (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select custno,
coalesce(sum(B_0),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as ToAllocate
from
(
 SELECT    
 DBDETAIL.DBDETAILNO,
  DBDETAIL.CUSTNO AS custno,
  DBDETAIL.DBDATE,
  credit-allocations as ToAllocate,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp)
  <= 7,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_7,  
  
  datediff(day,DBDETAIL.DBDATE,@asofp) as days,
    
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 7 and datediff(day,DBDETAIL.DBDATE,@asofp) between 8 and 14
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_14,  
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 0 and 30  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 31 and 60  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 61 and 90  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 91 and 120 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 121 and 150  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) between 151 and 180  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 180  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_180,
  
  (DBDETAIL.DEBIT - DBDETAIL.allocations) as b_total
FROM
  DBDETAIL
WHERE
  DBDETAIL.DBDATE <= @asofp OR 1 = 0
  --AND
  --dbdetail.debit > 0         
)

group by custno )
as detailgrouped 
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
ON DBMASTER.custno = detailgrouped.custno  
left join DBCONVERSATIONS as last_conv on  CONVERSATIONSNO = (select max(dbl.CONVERSATIONSNO) from DBCONVERSATIONS as dbl where dbl.custno = dbmaster.custno )  
--GROUP BY 
--DBMASTER.custno,DBMASTER.DBCODE,DBMASTER.name,DBMASTER.CASHCLIENT,DBMASTER.WORKSHOPCLIENT,DBMASTER.AKTIEF
)]]>
                                          </sql>
                ' The WHERE inside detailgrouped reduces to DBDETAIL.DBDATE <= @asofp, because 1 =
                ' 0 is always false. It limits which amounts are summed, not which customers are
                ' counted, so changing @asofp changes the balances but not this count.
                Return xml.Value
            End Get
        End Property
    End Class
End Namespace
