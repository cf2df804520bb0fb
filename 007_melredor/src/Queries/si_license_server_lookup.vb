' Defines a read-only lookup row that joins license server records with their customer master
' data, and a query class that loads these rows. The query class passes its context to the
' MelreDorQuery base, and All runs the query and returns the base's List. The row class overrides
' the base members that supply the SQL text, map IDataReader columns onto fields, and convert to
' and from a name/value dictionary. Loading writes backing fields directly, so it raises no change
' notifications. Only the public setters call PropertyHasChanged, and only when the new value
' differs from the stored one.
Imports System.Xml.Linq
Imports melredor.Attributes
Imports System.Runtime.Serialization
Imports melredor.Utils
Imports System.Text


Namespace Queries

    ''' <summary>
    ''' Typed query whose element type is the row class below. The loading logic lives in
    ''' MelreDorQuery; this class only fixes the row type and sets one base flag.
    ''' </summary>
    Public Class si_license_server_lookup_qry
        Inherits MelreDorQuery(Of si_license_server_lookup)

        ''' <summary>
        ''' The context goes to the base unchanged, and the flag is set here before any Run. Every
        ''' query built through this constructor, including the one All creates, therefore carries
        ''' it.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext)
            MyBase.New(ddx)
            _readonly_fast_mode = True
        End Sub

        ''' <summary>
        ''' Builds a fresh query on the given context, runs it without setting anything else on it,
        ''' and returns the base's List. The result therefore reflects the plain __SQL_Select_All
        ''' text. Each call issues a new query, and nothing is cached here.
        ''' </summary>
        Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of si_license_server_lookup)
            Dim q = New si_license_server_lookup_qry(ddx)
            q.Run()
            Return q.List
        End Function

    End Class

    ''' <summary>
    ''' One row of the joined license-server and customer select. It has no table or key of its own
    ''' and only carries the selected columns as typed, change-notifying properties.
    ''' </summary>
    Public Class si_license_server_lookup
        Inherits DDBaseGeneric(Of si_license_server_lookup)


        ''' <summary>
        ''' A constant string literal returned as is. It is not derived from the SQL text below, so
        ''' editing the query leaves it unchanged.
        ''' </summary>
        <IgnoreDataMember()> _
        Public ReadOnly Property __qhash As String
            Get
                Return "1bd98416cffbd8a2724fab6ad4cd6e55735b1508"
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing because the rows come from a joined select rather than a single table.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' No primary key: the getter returns Nothing and the setter discards whatever is assigned,
        ''' so a key set by calling code is silently lost.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        ''' <summary>
        ''' This "no value" property uses an empty string, while __table uses Nothing, so code
        ''' reading both sees two different forms.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>
        ''' Backing fields like this one are written directly by _FromDictionary and _FromSQLReader,
        ''' which bypasses the setter and its notification.
        ''' </summary>
        Private _dbcode As String
        <DataMember()> _
        Public Overridable Property dbcode() As String
            Get
                Return _dbcode
            End Get
            Set(ByVal value As String)

                ' String setters compare null-safely. Nothing against Nothing is no change, and
                ' Nothing against a value is a change. Otherwise String.Equals decides, and it is
                ' ordinal and case-sensitive: setting "ABC" over "abc" notifies, while setting
                ' "abc" again does not.
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_dbcode) Then
                        changed = True
                    End If
                End If

                ' The field is assigned before PropertyHasChanged, so a handler that reads the
                ' property sees the new value.
                If changed Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If

            End Set
        End Property
        Private _name As String
        <DataMember()> _
        Public Overridable Property name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)

                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_name) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _name = value
                    ' The name passed must match the property name exactly, because
                    ' PropertyHasChanged receives it only as text.
                    PropertyHasChanged("name")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Boolean fields have no null state. A NULL column or a DBNull dictionary entry loads as
        ''' False, so False can mean either a false flag or absent customer data.
        ''' </summary>
        Private _customer_active As Boolean
        <DataMember()> _
        Public Overridable Property customer_active() As Boolean
            Get
                Return _customer_active
            End Get
            Set(ByVal value As Boolean)

                Dim changed As Boolean = False
                ' Plain Booleans compare with <> directly, so no null handling is needed.
                If _customer_active <> value Then
                    changed = True
                End If

                If changed Then
                    _customer_active = value
                    PropertyHasChanged("customer_active")
                End If

            End Set
        End Property
        Private _customer_suspended As Boolean
        <DataMember()> _
        Public Overridable Property customer_suspended() As Boolean
            Get
                Return _customer_suspended
            End Get
            Set(ByVal value As Boolean)

                ' Only a real flip from False to True or back sets changed and notifies.
                Dim changed As Boolean = False
                If _customer_suspended <> value Then
                    changed = True
                End If

                If changed Then
                    _customer_suspended = value
                    PropertyHasChanged("customer_suspended")
                End If

            End Set
        End Property

        Private _serverid As String
        <DataMember()> _
        Public Overridable Property serverid() As String
            Get
                Return _serverid
            End Get
            Set(ByVal value As String)

                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _serverid IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_serverid) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _serverid = value
                    PropertyHasChanged("serverid")
                End If

            End Set
        End Property
        Private _nota As String
        <DataMember()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)

                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _nota IsNot Nothing Then
                        changed = True
                    End If
                Else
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
        Private _licensecode As String
        <DataMember()> _
        Public Overridable Property licensecode() As String
            Get
                Return _licensecode
            End Get
            Set(ByVal value As String)

                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _licensecode IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_licensecode) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _licensecode = value
                    PropertyHasChanged("licensecode")
                End If

            End Set
        End Property
        ''' <summary>
        ''' Nullable fields treat an empty value (HasValue False) as their null case.
        ''' </summary>
        Private _expiry As Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property expiry() As Nullable(Of DateTime)
            Get
                Return _expiry
            End Get
            Set(ByVal value As Nullable(Of DateTime))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _expiry.HasValue Then
                        changed = True
                    End If
                Else
                    ' Nullable.Equals boxes _expiry. When _expiry is empty and value holds a date,
                    ' Equals returns False and the change is recorded. DateTime equality compares
                    ' ticks only, so a value that differs only in Kind counts as unchanged.
                    If Not value.Equals(_expiry) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _expiry = value
                    PropertyHasChanged("expiry")
                End If

            End Set
        End Property
        Private _programvariant As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property programvariant() As Nullable(Of Integer)
            Get
                Return _programvariant
            End Get
            Set(ByVal value As Nullable(Of Integer))

                Dim changed As Boolean = False
                ' Example: holding 3 and assigning Nothing sets changed, while holding Nothing and
                ' assigning Nothing leaves changed False, so nothing is raised.
                If Not value.HasValue Then
                    If _programvariant.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_programvariant) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _programvariant = value
                    PropertyHasChanged("programvariant")
                End If

            End Set
        End Property
        Private _computers As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property computers() As Nullable(Of Integer)
            Get
                Return _computers
            End Get
            Set(ByVal value As Nullable(Of Integer))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _computers.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_computers) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _computers = value
                    PropertyHasChanged("computers")
                End If

            End Set
        End Property
        Private _companies As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property companies() As Nullable(Of Integer)
            Get
                Return _companies
            End Get
            Set(ByVal value As Nullable(Of Integer))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _companies.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_companies) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _companies = value
                    PropertyHasChanged("companies")
                End If

            End Set
        End Property
        ''' <summary>
        ''' A nullable 16-bit integer rather than a Boolean like the customer flags; _FromSQLReader
        ''' fills it by a different route from the other columns.
        ''' </summary>
        Private _server_suspended As Nullable(Of Int16)
        <DataMember()> _
        Public Overridable Property server_suspended() As Nullable(Of Int16)
            Get
                Return _server_suspended
            End Get
            Set(ByVal value As Nullable(Of Int16))

                ' Assigning Nothing while the field holds 0 notifies, because an empty Nullable is
                ' not equal to 0.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _server_suspended.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_server_suspended) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _server_suspended = value
                    PropertyHasChanged("server_suspended")
                End If

            End Set
        End Property
        Private _date_license_issued As Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property date_license_issued() As Nullable(Of DateTime)
            Get
                Return _date_license_issued
            End Get
            Set(ByVal value As Nullable(Of DateTime))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _date_license_issued.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_date_license_issued) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _date_license_issued = value
                    PropertyHasChanged("date_license_issued")
                End If

            End Set
        End Property
        Private _programvariantstr As String
        <DataMember()> _
        Public Overridable Property programvariantstr() As String
            Get
                Return _programvariantstr
            End Get
            Set(ByVal value As String)

                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _programvariantstr IsNot Nothing Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_programvariantstr) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _programvariantstr = value
                    PropertyHasChanged("programvariantstr")
                End If

            End Set
        End Property
        Private _modified As Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property modified() As Nullable(Of DateTime)
            Get
                Return _modified
            End Get
            Set(ByVal value As Nullable(Of DateTime))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _modified.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_modified) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _modified = value
                    PropertyHasChanged("modified")
                End If

            End Set
        End Property
        Private _program_version_datetime As Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property program_version_datetime() As Nullable(Of DateTime)
            Get
                Return _program_version_datetime
            End Get
            Set(ByVal value As Nullable(Of DateTime))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _program_version_datetime.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_program_version_datetime) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _program_version_datetime = value
                    PropertyHasChanged("program_version_datetime")
                End If

            End Set
        End Property
        Private _customerno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property customerno() As Nullable(Of Integer)
            Get
                Return _customerno
            End Get
            Set(ByVal value As Nullable(Of Integer))

                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _customerno.HasValue Then
                        changed = True
                    End If
                Else
                    If Not value.Equals(_customerno) Then
                        changed = True
                    End If
                End If

                If changed Then
                    _customerno = value
                    PropertyHasChanged("customerno")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map of the 17 properties, sized to that count. Its keys are the same names
        ''' used in _FromDictionary and _ToDictionary. Nullable value types are recorded as
        ''' Nullable(Of T), which separates them from the two plain Boolean fields.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim ret As New Dictionary(Of String, Type)(17)
            ret("dbcode") = GetType(String)
            ret("name") = GetType(String)
            ret("customer_active") = GetType(Boolean)
            ret("customer_suspended") = GetType(Boolean)
            ret("serverid") = GetType(String)
            ret("nota") = GetType(String)
            ret("licensecode") = GetType(String)
            ret("expiry") = GetType(Nullable(Of DateTime))
            ret("programvariant") = GetType(Nullable(Of Integer))
            ret("computers") = GetType(Nullable(Of Integer))
            ret("companies") = GetType(Nullable(Of Integer))
            ret("server_suspended") = GetType(Nullable(Of Int16))
            ret("date_license_issued") = GetType(Nullable(Of DateTime))
            ret("programvariantstr") = GetType(String)
            ret("modified") = GetType(Nullable(Of DateTime))
            ret("program_version_datetime") = GetType(Nullable(Of DateTime))
            ret("customerno") = GetType(Nullable(Of Integer))
            Return ret
        End Function

        ''' <summary>
        ''' Loads fields straight from a name/value dictionary, bypassing the setters, so no
        ''' PropertyHasChanged fires. A missing key leaves that field as it was, so a partial
        ''' dictionary updates only the fields it lists.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            Dim s As Object = Nothing


            ' DBNull marks a database null and is mapped to Nothing. A plain Nothing is not DBNull
            ' and goes to CType instead, which also yields Nothing for strings, so both null forms
            ' end the same.
            If dict.TryGetValue("dbcode", s) Then
                If s Is DBNull.Value Then
                    _dbcode = Nothing
                Else
                    _dbcode = CType(s, String)
                End If
            End If

            If dict.TryGetValue("name", s) Then
                If s Is DBNull.Value Then
                    _name = Nothing
                Else
                    _name = CType(s, String)
                End If
            End If

            If dict.TryGetValue("customer_active", s) Then
                If s Is DBNull.Value Then
                    ' A Boolean cannot hold Nothing, so DBNull becomes False.
                    _customer_active = False
                Else
                    ' CType uses VB conversion: a string such as "True" or a nonzero number gives
                    ' True. An unconvertible value throws InvalidCastException, and the fields
                    ' assigned before it keep their new values.
                    _customer_active = CType(s, Boolean)
                End If
            End If

            If dict.TryGetValue("customer_suspended", s) Then
                If s Is DBNull.Value Then
                    _customer_suspended = False
                Else
                    _customer_suspended = CType(s, Boolean)
                End If
            End If

            If dict.TryGetValue("serverid", s) Then
                If s Is DBNull.Value Then
                    _serverid = Nothing
                Else
                    _serverid = CType(s, String)
                End If
            End If

            If dict.TryGetValue("nota", s) Then
                If s Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CType(s, String)
                End If
            End If

            If dict.TryGetValue("licensecode", s) Then
                If s Is DBNull.Value Then
                    _licensecode = Nothing
                Else
                    _licensecode = CType(s, String)
                End If
            End If

            If dict.TryGetValue("expiry", s) Then
                If s Is DBNull.Value Then
                    _expiry = Nothing
                Else
                    ' Accepts a boxed DateTime, or Nothing, which leaves the field empty.
                    _expiry = CType(s, Nullable(Of DateTime))
                End If
            End If

            If dict.TryGetValue("programvariant", s) Then
                If s Is DBNull.Value Then
                    _programvariant = Nothing
                Else
                    _programvariant = CType(s, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("computers", s) Then
                If s Is DBNull.Value Then
                    _computers = Nothing
                Else
                    _computers = CType(s, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("companies", s) Then
                If s Is DBNull.Value Then
                    _companies = Nothing
                Else
                    _companies = CType(s, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("server_suspended", s) Then
                If s Is DBNull.Value Then
                    _server_suspended = Nothing
                Else
                    _server_suspended = CType(s, Nullable(Of Int16))
                End If
            End If

            If dict.TryGetValue("date_license_issued", s) Then
                If s Is DBNull.Value Then
                    _date_license_issued = Nothing
                Else
                    _date_license_issued = CType(s, Nullable(Of DateTime))
                End If
            End If

            If dict.TryGetValue("programvariantstr", s) Then
                If s Is DBNull.Value Then
                    _programvariantstr = Nothing
                Else
                    _programvariantstr = CType(s, String)
                End If
            End If

            If dict.TryGetValue("modified", s) Then
                If s Is DBNull.Value Then
                    _modified = Nothing
                Else
                    _modified = CType(s, Nullable(Of DateTime))
                End If
            End If

            If dict.TryGetValue("program_version_datetime", s) Then
                If s Is DBNull.Value Then
                    _program_version_datetime = Nothing
                Else
                    _program_version_datetime = CType(s, Nullable(Of DateTime))
                End If
            End If

            If dict.TryGetValue("customerno", s) Then
                If s Is DBNull.Value Then
                    _customerno = Nothing
                Else
                    _customerno = CType(s, Nullable(Of Integer))
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns a new dictionary of all 17 fields keyed by property name, sized so no resize
        ''' occurs. Changing the returned dictionary does not touch the row.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            Dim valdict As New Dictionary(Of String, Object)(17)
            valdict("dbcode") = _dbcode
            valdict("name") = _name
            valdict("customer_active") = _customer_active
            valdict("customer_suspended") = _customer_suspended
            valdict("serverid") = _serverid
            valdict("nota") = _nota
            valdict("licensecode") = _licensecode
            ' Empty nullable fields box to Nothing, not DBNull. Passing the result back to
            ' _FromDictionary sends these through CType, which turns Nothing back into an empty
            ' value, so a round trip keeps them.
            valdict("expiry") = _expiry
            valdict("programvariant") = _programvariant
            valdict("computers") = _computers
            valdict("companies") = _companies
            valdict("server_suspended") = _server_suspended
            valdict("date_license_issued") = _date_license_issued
            valdict("programvariantstr") = _programvariantstr
            valdict("modified") = _modified
            valdict("program_version_datetime") = _program_version_datetime
            valdict("customerno") = _customerno

            Return valdict

        End Function

        ''' <summary>
        ''' Reads the reader's current row into fields, bypassing the setters. colidx maps a column
        ''' name to its ordinal. A name absent from colidx is skipped and its field keeps its prior
        ''' value, so a result with fewer columns still loads. The lookup uses colidx's own
        ''' comparer, so whether the SQL labels (DBCODE, NAME and so on) reach these lowercase keys
        ''' depends on how that map was built.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))

            ' i is reused as the TryGetValue output slot for every column.
            Dim i As Integer = 0

            If colidx.TryGetValue("dbcode", i) Then
                ' IsDBNull is checked first because typed getters such as GetString do not hand
                ' back a null for a database NULL.
                If reader.IsDBNull(i) Then
                    _dbcode = Nothing
                Else
                    _dbcode = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("name", i) Then
                If reader.IsDBNull(i) Then
                    _name = Nothing
                Else
                    _name = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("customer_active", i) Then
                ' A NULL customer_active becomes False. The LEFT JOIN produces such NULLs for
                ' servers with no matching customer.
                If reader.IsDBNull(i) Then
                    _customer_active = False
                Else
                    _customer_active = reader.GetBoolean(i)
                End If
            End If

            If colidx.TryGetValue("customer_suspended", i) Then
                If reader.IsDBNull(i) Then
                    _customer_suspended = False
                Else
                    _customer_suspended = reader.GetBoolean(i)
                End If
            End If

            If colidx.TryGetValue("serverid", i) Then
                If reader.IsDBNull(i) Then
                    _serverid = Nothing
                Else
                    _serverid = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("nota", i) Then
                If reader.IsDBNull(i) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("licensecode", i) Then
                If reader.IsDBNull(i) Then
                    _licensecode = Nothing
                Else
                    _licensecode = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("expiry", i) Then
                If reader.IsDBNull(i) Then
                    _expiry = Nothing
                Else
                    ' The typed getters here rely on the provider returning that type for the
                    ' column. The DateTime result is wrapped into the nullable field.
                    _expiry = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("programvariant", i) Then
                If reader.IsDBNull(i) Then
                    _programvariant = Nothing
                Else
                    _programvariant = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("computers", i) Then
                If reader.IsDBNull(i) Then
                    _computers = Nothing
                Else
                    _computers = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("companies", i) Then
                If reader.IsDBNull(i) Then
                    _companies = Nothing
                Else
                    _companies = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("server_suspended", i) Then
                If reader.IsDBNull(i) Then
                    _server_suspended = Nothing
                Else
                    ' Uses GetValue instead of a typed getter, so the reader returns the boxed
                    ' provider value. VB's implicit conversion at assignment then turns it into
                    ' the nullable Int16 field.
                    _server_suspended = reader.GetValue(i)
                End If
            End If

            If colidx.TryGetValue("date_license_issued", i) Then
                If reader.IsDBNull(i) Then
                    _date_license_issued = Nothing
                Else
                    _date_license_issued = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("programvariantstr", i) Then
                If reader.IsDBNull(i) Then
                    _programvariantstr = Nothing
                Else
                    _programvariantstr = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("modified", i) Then
                If reader.IsDBNull(i) Then
                    _modified = Nothing
                Else
                    _modified = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("program_version_datetime", i) Then
                If reader.IsDBNull(i) Then
                    _program_version_datetime = Nothing
                Else
                    _program_version_datetime = reader.GetDateTime(i)
                End If
            End If

            ' customerno is the join key to DBMASTER.CUSTNO. It comes from the server table, so it
            ' can hold a value even when the customer columns are NULL because no master row
            ' matched.
            If colidx.TryGetValue("customerno", i) Then
                If reader.IsDBNull(i) Then
                    _customerno = Nothing
                Else
                    _customerno = reader.GetInt32(i)
                End If
            End If

        End Sub

        ''' <summary>
        ''' The XML literal with CDATA holds the multi-line SQL without escaping. The LEFT JOIN
        ''' keeps every SI_CLIENT_SERVER row: when no DBMASTER row has that CUSTNO, the DBMASTER
        ''' columns come back NULL, and when several do, the server row repeats once per match.
        ''' Column aliases align labels with property names, for example AKTIEF becomes
        ''' customer_active. The table alias and the alias of its SUSPENDED column are both
        ''' server_suspended.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Dim xml As XElement = _
                        <sql><![CDATA[SELECT
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  DBMASTER.AKTIEF AS customer_active,
  DBMASTER.IS_SUSPENDED AS customer_suspended,
  server_suspended.SERVERID,
  server_suspended.NOTA,
  server_suspended.LICENSECODE,
  server_suspended.EXPIRY,
  server_suspended.PROGRAMVARIANT,
  server_suspended.COMPUTERS,
  server_suspended.COMPANIES,
  server_suspended.SUSPENDED AS server_suspended,
  server_suspended.DATE_LICENSE_ISSUED,
  server_suspended.PROGRAMVARIANTSTR,
  server_suspended.MODIFIED,
  server_suspended.PROGRAM_VERSION_DATETIME,
  server_suspended.CUSTOMERNO
FROM
  SI_CLIENT_SERVER server_suspended
  LEFT JOIN DBMASTER ON DBMASTER.CUSTNO = server_suspended.CUSTOMERNO]]></sql>
                ' Value returns the element's text, which here is the CDATA content with its line
                ' breaks kept.
                Return xml.Value
            End Get
        End Property
        ''' <summary>
        ''' Wraps the same select text in count(*), so the count includes rows repeated by multiple
        ''' customer matches. Any edit to __SQL_Select_All has to be repeated here, or the count and
        ''' the loaded list will disagree.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                Dim xml As XElement = _
                        <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  DBMASTER.AKTIEF AS customer_active,
  DBMASTER.IS_SUSPENDED AS customer_suspended,
  server_suspended.SERVERID,
  server_suspended.NOTA,
  server_suspended.LICENSECODE,
  server_suspended.EXPIRY,
  server_suspended.PROGRAMVARIANT,
  server_suspended.COMPUTERS,
  server_suspended.COMPANIES,
  server_suspended.SUSPENDED AS server_suspended,
  server_suspended.DATE_LICENSE_ISSUED,
  server_suspended.PROGRAMVARIANTSTR,
  server_suspended.MODIFIED,
  server_suspended.PROGRAM_VERSION_DATETIME,
  server_suspended.CUSTOMERNO
FROM
  SI_CLIENT_SERVER server_suspended
  LEFT JOIN DBMASTER ON DBMASTER.CUSTNO = server_suspended.CUSTOMERNO)]]></sql>
                ' Same text extraction as the select property.
                Return xml.Value
            End Get
        End Property
    End Class

End Namespace
