' Represents one row of a customer loyalty report: each customer with a loyalty card type, the
' card name, welcome and expiry details, points, per-customer counts of invoices, quotes, sales
' orders and job cards, and whether any accounts contact may be emailed. Rows are filled either
' from a data reader through _FromSQLReader, which uses a column-name-to-ordinal map, or from a
' name-value dictionary through _FromDictionary. _ToDictionary gives back the same fifteen keys.
' Both loaders write the backing fields directly, so no PropertyHasChanged notifications fire
' while loading; only the public setters raise them. The SQL text for the rows and for their count
' comes from the two __SQL properties, and the class reports no table and no primary key.
Imports System.Runtime.Serialization

Namespace Queries

    ''' <summary>
    ''' Passes its own type to the generic base, which declares the members marked Overrides here
    ''' and supplies PropertyHasChanged. The backing fields are all private and are reached only
    ''' through the properties and the three conversion methods.
    ''' </summary>
    Public Class customer_loyalty_lookup
        Inherits DDBaseGeneric(Of customer_loyalty_lookup)

        ''' <summary>
        ''' Fixed string, the same for every instance. IgnoreDataMember keeps it, like the other
        ''' double-underscore members, out of data-contract serialization.
        ''' </summary>
        <IgnoreDataMember> _
        Public ReadOnly Property __qhash() As String
            Get
                Return "d16dc9b58cd700478d8914746012a45e8e6dbd5b"
            End Get
        End Property

        ''' <summary>
        ''' Nothing rather than a table name, because the rows come from a joined query over several
        ''' tables and not from one table.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' No key: the getter always returns Nothing and the empty setter discards whatever is
        ''' assigned, so a row carries no key identity.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)

            End Set
        End Property

        ''' <summary>
        ''' Empty column name, matching the absent key above.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The query returns a constant 0 in this column for every row, so its value comes from the
        ''' caller rather than from the database.
        ''' </summary>
        <DataMember> _
         Public Overridable Property selected As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                ' Every setter follows the same pattern: compare first, then assign and call
                ' PropertyHasChanged with the property's name only when the value differs. Setting
                ' selected to True twice notifies once, on the first call.
                Dim hasChanged As Boolean = False
                If _selected <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _selected = value

                    Me.PropertyHasChanged("selected")
                End If
            End Set
        End Property

        Private _selected As Boolean

        ''' <summary>
        ''' Text code column read from DBMASTER. Nothing in this class checks or trims it.
        ''' </summary>
        <DataMember> _
         Public Overridable Property dbcode As String
            Get
                Return _dbcode
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' Nothing is handled first because calling Equals on a null string would throw.
                ' Going from Nothing to Nothing is no change, while going from "A1" to Nothing is
                ' a change. String.Equals is ordinal and case-sensitive, so "a1" replacing "A1"
                ' also notifies.
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_dbcode) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _dbcode = value

                    Me.PropertyHasChanged("dbcode")
                End If
            End Set
        End Property

        Private _dbcode As String

        ''' <summary>
        ''' Customer number. The query joins every count subquery on it, which links this row to its
        ''' invoice, quote, sales order and job card totals.
        ''' </summary>
        <DataMember> _
         Public Overridable Property custno As System.Nullable(Of Integer)
            Get
                Return _custno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' For nullables, an empty new value counts as a change only if the old one had a
                ' value. Otherwise value.Equals compares against the old value boxed: old empty
                ' and new 7 gives False, so it notifies; old 7 and new 7 gives True, so it stays
                ' silent.
                If Not value.HasValue Then
                    If _custno.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_custno) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _custno = value

                    Me.PropertyHasChanged("custno")
                End If
            End Set
        End Property

        Private _custno As System.Nullable(Of Integer)

        ''' <summary>
        ''' Customer name from DBMASTER, using the same null-first string comparison as dbcode.
        ''' </summary>
        <DataMember> _
         Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_name) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _name = value

                    Me.PropertyHasChanged("name")
                End If
            End Set
        End Property

        Private _name As String

        ''' <summary>
        ''' The query inner-joins DBMASTER to DB_LOYALTYCARD_TYPE on this number, so every row it
        ''' returns has a value here. Customers whose number is null or matches no card type are
        ''' left out of the result entirely.
        ''' </summary>
        <DataMember> _
         Public Overridable Property loyaltycard_typeno As System.Nullable(Of Integer)
            Get
                Return _loyaltycard_typeno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _loyaltycard_typeno.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_loyaltycard_typeno) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _loyaltycard_typeno = value

                    Me.PropertyHasChanged("loyaltycard_typeno")
                End If
            End Set
        End Property

        Private _loyaltycard_typeno As System.Nullable(Of Integer)

        ''' <summary>
        ''' Card type name taken from the joined DB_LOYALTYCARD_TYPE row, not from DBMASTER.
        ''' </summary>
        <DataMember> _
         Public Overridable Property cardname As String
            Get
                Return _cardname
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If value Is Nothing Then
                    If _cardname IsNot Nothing Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_cardname) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _cardname = value

                    Me.PropertyHasChanged("cardname")
                End If
            End Set
        End Property

        Private _cardname As String

        ''' <summary>
        ''' A plain Boolean cannot hold a missing value, so both loaders turn a DBNull column into
        ''' False.
        ''' </summary>
        <DataMember> _
         Public Overridable Property loyaltycard_welcome_sent As Boolean
            Get
                Return _loyaltycard_welcome_sent
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                If _loyaltycard_welcome_sent <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _loyaltycard_welcome_sent = value

                    Me.PropertyHasChanged("loyaltycard_welcome_sent")
                End If
            End Set
        End Property

        Private _loyaltycard_welcome_sent As Boolean

        ''' <summary>
        ''' Nullable, so a missing send date stays distinct from any real date. It is loaded
        ''' independently of the sent flag above.
        ''' </summary>
        <DataMember> _
         Public Overridable Property loyaltycard_welcome_sent_date As System.Nullable(Of Date)
            Get
                Return _loyaltycard_welcome_sent_date
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _loyaltycard_welcome_sent_date.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_loyaltycard_welcome_sent_date) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _loyaltycard_welcome_sent_date = value

                    Me.PropertyHasChanged("loyaltycard_welcome_sent_date")
                End If
            End Set
        End Property

        Private _loyaltycard_welcome_sent_date As System.Nullable(Of Date)

        ''' <summary>
        ''' Expiry date from DBMASTER. It is empty when the column was NULL or was never loaded.
        ''' </summary>
        <DataMember> _
         Public Overridable Property loyaltycard_expiry As System.Nullable(Of Date)
            Get
                Return _loyaltycard_expiry
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _loyaltycard_expiry.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_loyaltycard_expiry) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _loyaltycard_expiry = value

                    Me.PropertyHasChanged("loyaltycard_expiry")
                End If
            End Set
        End Property

        Private _loyaltycard_expiry As System.Nullable(Of Date)

        ''' <summary>
        ''' Decimal compares by value, so setting 5.00 while 5.0 is held counts as no change: no
        ''' notification fires and the stored 5.0 keeps its scale. A NULL column loads as 0.
        ''' </summary>
        <DataMember> _
         Public Overridable Property loyaltycard_points As Decimal
            Get
                Return _loyaltycard_points
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                If _loyaltycard_points <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _loyaltycard_points = value

                    Me.PropertyHasChanged("loyaltycard_points")
                End If
            End Set
        End Property

        Private _loyaltycard_points As Decimal

        ''' <summary>
        ''' Nullable, but the query wraps each count in coalesce, so a customer with no invoices
        ''' loads as 0, not empty. Each count subquery groups by customer and yields at most one row
        ''' per customer, so the joins never multiply customer rows.
        ''' </summary>
        <DataMember> _
         Public Overridable Property invoice_count As System.Nullable(Of Integer)
            Get
                Return _invoice_count
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _invoice_count.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_invoice_count) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _invoice_count = value

                    Me.PropertyHasChanged("invoice_count")
                End If
            End Set
        End Property

        Private _invoice_count As System.Nullable(Of Integer)

        ''' <summary>
        ''' Number of quote rows for this customer, or 0 when there are none.
        ''' </summary>
        <DataMember> _
         Public Overridable Property quote_count As System.Nullable(Of Integer)
            Get
                Return _quote_count
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _quote_count.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_quote_count) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _quote_count = value

                    Me.PropertyHasChanged("quote_count")
                End If
            End Set
        End Property

        Private _quote_count As System.Nullable(Of Integer)

        ''' <summary>
        ''' Counted from QU_SALES_ORDER, whose customer column is CUSTOMERNO rather than CUSTNO; the
        ''' join maps it back onto DBMASTER.CUSTNO.
        ''' </summary>
        <DataMember> _
         Public Overridable Property salesorder_count As System.Nullable(Of Integer)
            Get
                Return _salesorder_count
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _salesorder_count.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_salesorder_count) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _salesorder_count = value

                    Me.PropertyHasChanged("salesorder_count")
                End If
            End Set
        End Property

        Private _salesorder_count As System.Nullable(Of Integer)

        ''' <summary>
        ''' Number of JOBCARD rows for this customer, coalesced to 0 like the other counts.
        ''' </summary>
        <DataMember> _
         Public Overridable Property jobcard_count As System.Nullable(Of Integer)
            Get
                Return _jobcard_count
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                If Not value.HasValue Then
                    If _jobcard_count.HasValue Then
                        hasChanged = True
                    End If
                ElseIf Not value.Equals(_jobcard_count) Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _jobcard_count = value

                    Me.PropertyHasChanged("jobcard_count")
                End If
            End Set
        End Property

        Private _jobcard_count As System.Nullable(Of Integer)

        ''' <summary>
        ''' True when at least one of the customer's contacts has ALLOWEMAIL = 1, a non-null
        ''' EMAILADDRESS and ACCOUNTS = 1. The query counts such contacts and maps the count to 1 or
        ''' 0: two qualifying contacts give 2 &gt; 0, so 1, and none give 0.
        ''' </summary>
        <DataMember> _
         Public Overridable Property can_email As Boolean
            Get
                Return _can_email
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                If _can_email <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _can_email = value

                    Me.PropertyHasChanged("can_email")
                End If
            End Set
        End Property

        Private _can_email As Boolean

        ''' <summary>
        ''' Maps the names of all fifteen properties to their types, with capacity 15 so the
        ''' dictionary never resizes. The types repeat the property declarations and must be edited
        ''' together with them.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim ret As New Dictionary(Of String, Type)(15)

            ret("selected") = GetType(Boolean)
            ret("dbcode") = GetType(String)
            ret("custno") = GetType(System.Nullable(Of Integer))
            ret("name") = GetType(String)
            ret("loyaltycard_typeno") = GetType(System.Nullable(Of Integer))
            ret("cardname") = GetType(String)
            ret("loyaltycard_welcome_sent") = GetType(Boolean)
            ret("loyaltycard_welcome_sent_date") = GetType(System.Nullable(Of Date))
            ret("loyaltycard_expiry") = GetType(System.Nullable(Of Date))
            ret("loyaltycard_points") = GetType(Decimal)
            ret("invoice_count") = GetType(System.Nullable(Of Integer))
            ret("quote_count") = GetType(System.Nullable(Of Integer))
            ret("salesorder_count") = GetType(System.Nullable(Of Integer))
            ret("jobcard_count") = GetType(System.Nullable(Of Integer))
            ret("can_email") = GetType(Boolean)

            Return ret
        End Function

        ''' <summary>
        ''' Fills fields from a name-value map. A missing key leaves its field as it was, so a
        ''' partial map updates only the named fields. DBNull.Value clears a field to Nothing, which
        ''' means False for Boolean fields and 0 for Decimal. Values pass through VB's CType
        ''' conversion, so a boxed Integer 1 becomes True for a Boolean field, and a value that
        ''' cannot convert throws. Because fields are set directly, no PropertyHasChanged
        ''' notification fires.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Out slot shared by every TryGetValue call; each lookup overwrites it before it is
            ' read.
            Dim obj As Object = Nothing

            If dict.TryGetValue("selected", obj) Then
                ' Reference test against the DBNull singleton. A plain Nothing instead falls
                ' through to CType, which also yields Nothing, or False and 0 for value types.
                If obj Is DBNull.Value Then
                    _selected = Nothing
                Else
                    _selected = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("dbcode", obj) Then
                If obj Is DBNull.Value Then
                    _dbcode = Nothing
                Else
                    _dbcode = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("custno", obj) Then
                If obj Is DBNull.Value Then
                    _custno = Nothing
                Else
                    _custno = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("name", obj) Then
                If obj Is DBNull.Value Then
                    _name = Nothing
                Else
                    _name = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("loyaltycard_typeno", obj) Then
                If obj Is DBNull.Value Then
                    _loyaltycard_typeno = Nothing
                Else
                    _loyaltycard_typeno = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("cardname", obj) Then
                If obj Is DBNull.Value Then
                    _cardname = Nothing
                Else
                    _cardname = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("loyaltycard_welcome_sent", obj) Then
                If obj Is DBNull.Value Then
                    _loyaltycard_welcome_sent = Nothing
                Else
                    _loyaltycard_welcome_sent = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("loyaltycard_welcome_sent_date", obj) Then
                If obj Is DBNull.Value Then
                    _loyaltycard_welcome_sent_date = Nothing
                Else
                    _loyaltycard_welcome_sent_date = CType(obj, System.Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("loyaltycard_expiry", obj) Then
                If obj Is DBNull.Value Then
                    _loyaltycard_expiry = Nothing
                Else
                    _loyaltycard_expiry = CType(obj, System.Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("loyaltycard_points", obj) Then
                If obj Is DBNull.Value Then
                    ' Nothing assigned to a Decimal is 0, so a NULL points value and a genuine
                    ' zero look the same afterwards.
                    _loyaltycard_points = Nothing
                Else
                    _loyaltycard_points = CType(obj, Decimal)
                End If
            End If

            If dict.TryGetValue("invoice_count", obj) Then
                If obj Is DBNull.Value Then
                    _invoice_count = Nothing
                Else
                    _invoice_count = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("quote_count", obj) Then
                If obj Is DBNull.Value Then
                    _quote_count = Nothing
                Else
                    _quote_count = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("salesorder_count", obj) Then
                If obj Is DBNull.Value Then
                    _salesorder_count = Nothing
                Else
                    _salesorder_count = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("jobcard_count", obj) Then
                If obj Is DBNull.Value Then
                    _jobcard_count = Nothing
                Else
                    _jobcard_count = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("can_email", obj) Then
                If obj Is DBNull.Value Then
                    _can_email = Nothing
                Else
                    _can_email = CType(obj, Boolean)
                End If
            End If


        End Sub

        ''' <summary>
        ''' Builds the reverse of _FromDictionary with the same fifteen keys. Value-type fields are
        ''' boxed, and an empty nullable or null string is stored as Nothing rather than
        ''' DBNull.Value. Feeding the result back into _FromDictionary restores the same values.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim ret As New Dictionary(Of String, Object)(15)

            ret("selected") = _selected
            ret("dbcode") = _dbcode
            ret("custno") = _custno
            ret("name") = _name
            ret("loyaltycard_typeno") = _loyaltycard_typeno
            ret("cardname") = _cardname
            ret("loyaltycard_welcome_sent") = _loyaltycard_welcome_sent
            ret("loyaltycard_welcome_sent_date") = _loyaltycard_welcome_sent_date
            ret("loyaltycard_expiry") = _loyaltycard_expiry
            ret("loyaltycard_points") = _loyaltycard_points
            ret("invoice_count") = _invoice_count
            ret("quote_count") = _quote_count
            ret("salesorder_count") = _salesorder_count
            ret("jobcard_count") = _jobcard_count
            ret("can_email") = _can_email

            Return ret
        End Function

        ''' <summary>
        ''' Fills fields from the reader's current row. colidx, supplied by the caller, maps the
        ''' lowercase names used here to ordinals; columns it lacks are skipped and keep their field
        ''' values. Each column is checked with IsDBNull before its typed getter is called, because
        ''' the getters cannot return null. DBNull gives Nothing, or False and 0 for Boolean and
        ''' Decimal fields. Like _FromDictionary, it writes fields directly without notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim ord As Integer = 0
            If colidx.TryGetValue("selected", ord) Then
                If reader.IsDBNull(ord) Then
                    _selected = Nothing
                Else
                    ' Each typed getter expects the column in its matching type: Boolean here,
                    ' Int32 for numbers and counts, Decimal for points, DateTime for dates.
                    _selected = reader.GetBoolean(ord)
                End If
            End If
            If colidx.TryGetValue("dbcode", ord) Then
                If reader.IsDBNull(ord) Then
                    _dbcode = Nothing
                Else
                    _dbcode = reader.GetString(ord)
                End If
            End If
            If colidx.TryGetValue("custno", ord) Then
                If reader.IsDBNull(ord) Then
                    _custno = Nothing
                Else
                    ' The Integer read here widens implicitly into the nullable field.
                    _custno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("name", ord) Then
                If reader.IsDBNull(ord) Then
                    _name = Nothing
                Else
                    _name = reader.GetString(ord)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_typeno", ord) Then
                If reader.IsDBNull(ord) Then
                    _loyaltycard_typeno = Nothing
                Else
                    _loyaltycard_typeno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("cardname", ord) Then
                If reader.IsDBNull(ord) Then
                    _cardname = Nothing
                Else
                    _cardname = reader.GetString(ord)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_welcome_sent", ord) Then
                If reader.IsDBNull(ord) Then
                    _loyaltycard_welcome_sent = Nothing
                Else
                    _loyaltycard_welcome_sent = reader.GetBoolean(ord)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_welcome_sent_date", ord) Then
                If reader.IsDBNull(ord) Then
                    _loyaltycard_welcome_sent_date = Nothing
                Else
                    _loyaltycard_welcome_sent_date = reader.GetDateTime(ord)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_expiry", ord) Then
                If reader.IsDBNull(ord) Then
                    _loyaltycard_expiry = Nothing
                Else
                    _loyaltycard_expiry = reader.GetDateTime(ord)
                End If
            End If
            If colidx.TryGetValue("loyaltycard_points", ord) Then
                If reader.IsDBNull(ord) Then
                    ' As in _FromDictionary, a NULL points column becomes 0.
                    _loyaltycard_points = Nothing
                Else
                    _loyaltycard_points = reader.GetDecimal(ord)
                End If
            End If
            If colidx.TryGetValue("invoice_count", ord) Then
                If reader.IsDBNull(ord) Then
                    _invoice_count = Nothing
                Else
                    _invoice_count = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("quote_count", ord) Then
                If reader.IsDBNull(ord) Then
                    _quote_count = Nothing
                Else
                    _quote_count = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("salesorder_count", ord) Then
                If reader.IsDBNull(ord) Then
                    _salesorder_count = Nothing
                Else
                    _salesorder_count = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("jobcard_count", ord) Then
                If reader.IsDBNull(ord) Then
                    _jobcard_count = Nothing
                Else
                    _jobcard_count = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("can_email", ord) Then
                If reader.IsDBNull(ord) Then
                    _can_email = Nothing
                Else
                    _can_email = reader.GetBoolean(ord)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Query text for all rows. The VB XML literal returns the inner text of its CDATA section
        ''' through .Value, so the SQL can span lines and use &lt; and &gt; without escaping. The
        ''' result column names match the property names apart from case.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __SQL_Select_All() As String
            Get
                ' One row per DBMASTER customer with a matching card type. Each LEFT JOIN brings
                ' in a per-customer count grouped in a subquery, and coalesce turns a missing
                ' match into 0. For example, a customer with 3 invoices and no quotes gets
                ' invoice_count 3 and quote_count 0. The correlated can_email subquery runs once
                ' for each customer row.
                Return <sql><![CDATA[SELECT
  0 AS selected, 
  DBMASTER.DBCODE,
  DBMASTER.CUSTNO,
  DBMASTER.NAME,                   
  DBMASTER.LOYALTYCARD_TYPENO,
  DB_LOYALTYCARD_TYPE.CARDNAME,
  DBMASTER.LOYALTYCARD_WELCOME_SENT,
  DBMASTER.LOYALTYCARD_WELCOME_SENT_DATE, 
  DBMASTER.LOYALTYCARD_EXPIRY,
  DBMASTER.LOYALTYCARD_POINTS,
  coalesce(invoicecount,0) as invoice_count,
  coalesce(quotecount,0) as quote_count,
  coalesce(socount,0) as salesorder_count,
  coalesce(jobcardcount,0) as jobcard_count,
  iif(
  (select count(*) from DBCONTACTDETAIL where ALLOWEMAIL = 1 AND EMAILADDRESS is not null and ACCOUNTS = 1 AND DBCONTACTDETAIL.CUSTNO = dbmaster.custno)
  > 0,1,0) as can_email  
FROM
  DBMASTER
  JOIN DB_LOYALTYCARD_TYPE ON DBMASTER.LOYALTYCARD_TYPENO = DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO
  LEFT JOIN (select count(*) as invoicecount,custno from INV_INVOICE where custno is not null group by CUSTNO) as invcount ON invcount.CUSTNO = DBMASTER.CUSTNO
  left join (select count(*) as quotecount,custno from quote where custno is not null group by CUSTNO) as quotestats on quotestats.CUSTNO = DBMASTER.CUSTNO
  left join (select count(*) as socount,CUSTOMERNO from QU_SALES_ORDER where CUSTOMERNO is not null group by CUSTOMERNO) as sostats on sostats.customerno = DBMASTER.CUSTNO
  left join (select count(*) as jobcardcount,custno from JOBCARD where custno is not null group by CUSTNO) as jobcardstats on jobcardstats.custno = DBMASTER.CUSTNO
  ]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Row count for the same query. It wraps the full select text of __SQL_Select_All as an
        ''' inner query and counts its rows, so any edit to one text must be copied into the other,
        ''' or the count and the rows will disagree.
        ''' </summary>
        <IgnoreDataMember> _
        Public Overrides ReadOnly Property __SQL_Count_All() As String
            Get
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  0 AS selected, 
  DBMASTER.DBCODE,
  DBMASTER.CUSTNO,
  DBMASTER.NAME,                   
  DBMASTER.LOYALTYCARD_TYPENO,
  DB_LOYALTYCARD_TYPE.CARDNAME,
  DBMASTER.LOYALTYCARD_WELCOME_SENT,
  DBMASTER.LOYALTYCARD_WELCOME_SENT_DATE, 
  DBMASTER.LOYALTYCARD_EXPIRY,
  DBMASTER.LOYALTYCARD_POINTS,
  coalesce(invoicecount,0) as invoice_count,
  coalesce(quotecount,0) as quote_count,
  coalesce(socount,0) as salesorder_count,
  coalesce(jobcardcount,0) as jobcard_count,
  iif(
  (select count(*) from DBCONTACTDETAIL where ALLOWEMAIL = 1 AND EMAILADDRESS is not null and ACCOUNTS = 1 AND DBCONTACTDETAIL.CUSTNO = dbmaster.custno)
  > 0,1,0) as can_email  
FROM
  DBMASTER
  JOIN DB_LOYALTYCARD_TYPE ON DBMASTER.LOYALTYCARD_TYPENO = DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO
  LEFT JOIN (select count(*) as invoicecount,custno from INV_INVOICE where custno is not null group by CUSTNO) as invcount ON invcount.CUSTNO = DBMASTER.CUSTNO
  left join (select count(*) as quotecount,custno from quote where custno is not null group by CUSTNO) as quotestats on quotestats.CUSTNO = DBMASTER.CUSTNO
  left join (select count(*) as socount,CUSTOMERNO from QU_SALES_ORDER where CUSTOMERNO is not null group by CUSTOMERNO) as sostats on sostats.customerno = DBMASTER.CUSTNO
  left join (select count(*) as jobcardcount,custno from JOBCARD where custno is not null group by CUSTNO) as jobcardstats on jobcardstats.custno = DBMASTER.CUSTNO
  )]]></sql>.Value
            End Get
        End Property

    End Class


End Namespace
