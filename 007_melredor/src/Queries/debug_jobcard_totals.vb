' Produces a report of job cards that are not cancelled and whose linked invoice total (ex)
' differs by more than 1 from the sum of the job's detail lines, using the fixed SQL in
' __SQL_Select_All with no parameters. debug_jobcard_totals_qry.All builds a query over the
' supplied context, calls Run, then returns List, so Run has to come before List is read. Each
' result row is a debug_jobcard_totals, filled column by column from a data reader through
' _FromSQLReader or from a name-keyed dictionary through _FromDictionary. _ToDictionary returns
' the same twelve keys. The entity has no table and no primary key, so it only carries computed
' rows.
Imports System.Runtime.Serialization
Imports melredor.Entity

Namespace Queries

Public Class debug_jobcard_totals_qry
    Inherits MelreDorQuery(Of debug_jobcard_totals)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Every instance built through this constructor sets the inherited _readonly_fast_mode
        ' flag before any Run, including the instance All creates.
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Each call builds and runs a fresh query against ddx. There is no filter argument, so the
    ''' rows are exactly what __SQL_Select_All yields, with the latest job start first.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of debug_jobcard_totals)
        ' The query object is local and is not kept, so its List is all the caller holds after the
        ' call.
        Dim qry As New debug_jobcard_totals_qry(ddx)
        qry.Run()
        Return qry.List
    End Function

End Class


 ''' <summary>
 ''' One instance stands for one group of the report query: a job card with one invoice and at most
 ''' one credit note, plus the summed detail total and the two differences.
 ''' </summary>
 Public Class debug_jobcard_totals
     Inherits DDBaseGeneric(Of debug_jobcard_totals)
 ''' <summary>
 ''' The nullable integer and date fields keep a database NULL as an empty value, unlike the Decimal
 ''' fields below.
 ''' </summary>
 Private _jobno as Nullable(Of Integer)
''' <summary>
''' Decimal fields are not nullable, so a NULL read by _FromSQLReader or _FromDictionary is stored
''' as 0 and can't be told apart from a real zero.
''' </summary>
Private _jobcard_linetotal as Decimal
Private _jobcard_total_ex as Decimal
Private _jobcard_total_diff as Decimal
Private _invoice_total_ex as Decimal
Private _invoice_total_diff as Decimal
Private _invoicedate as Nullable(Of DateTime)
Private _creditnoteno as Nullable(Of Integer)
Private _invoiceno as Nullable(Of Integer)
Private _auditno as Nullable(Of Integer)
Private _invoicetype as String
Private _datestart as Nullable(Of DateTime)


    ''' <summary>
    ''' Like the other double-underscore members, this is left out of serialization, so only the
    ''' twelve DataMember properties are serialized.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
		Get
			Return "93973933d6af27747cf043981b0a17bc3c4fdf56"
		End Get
	End Property
	
    ''' <summary>
    ''' Returns Nothing because the rows come from the aggregate SQL below, not from a single table.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
		Get
			Return Nothing
		End Get
	End Property 



    ''' <summary>
    ''' Aggregated rows have no identity: the getter always yields Nothing and the setter discards
    ''' whatever is assigned.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Returns an empty column name, which matches the absence of a key above.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

<DataMember()> _
Public Overridable Property jobno() As Nullable(Of Integer)
        Get
            Return _jobno
        End Get
        Set(Value As Nullable(Of Integer))
            ' Raises PropertyHasChanged only on a real change. Example: with _jobno = 5, assigning
            ' 5 does nothing, while assigning 7 or Nothing stores it and raises the event. With
            ' _jobno empty, assigning Nothing does nothing. The other Nullable setters below
            ' follow the same pattern.
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _jobno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_jobno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _jobno = Value
                PropertyHasChanged("jobno")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property jobcard_linetotal() As Decimal
        Get
            Return _jobcard_linetotal
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            ' Decimal equality ignores trailing zeros, so going from 1.0 to 1.00 raises no event
            ' and keeps the stored scale. The other Decimal setters follow the same rule.
            If _jobcard_linetotal <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobcard_linetotal = Value
                PropertyHasChanged("jobcard_linetotal")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property jobcard_total_ex() As Decimal
        Get
            Return _jobcard_total_ex
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            If _jobcard_total_ex <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobcard_total_ex = Value
                PropertyHasChanged("jobcard_total_ex")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property jobcard_total_diff() As Decimal
        Get
            Return _jobcard_total_diff
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            If _jobcard_total_diff <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _jobcard_total_diff = Value
                PropertyHasChanged("jobcard_total_diff")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property invoice_total_ex() As Decimal
        Get
            Return _invoice_total_ex
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            If _invoice_total_ex <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _invoice_total_ex = Value
                PropertyHasChanged("invoice_total_ex")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property invoice_total_diff() As Decimal
        Get
            Return _invoice_total_diff
        End Get
        Set(Value As Decimal)
            Dim hasChanged As Boolean = False
            If _invoice_total_diff <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _invoice_total_diff = Value
                PropertyHasChanged("invoice_total_diff")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property invoicedate() As Nullable(Of DateTime)
        Get
            Return _invoicedate
        End Get
        Set(Value As Nullable(Of DateTime))
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _invoicedate.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_invoicedate) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _invoicedate = Value
                PropertyHasChanged("invoicedate")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property creditnoteno() As Nullable(Of Integer)
        Get
            Return _creditnoteno
        End Get
        Set(Value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _creditnoteno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_creditnoteno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _creditnoteno = Value
                PropertyHasChanged("creditnoteno")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property invoiceno() As Nullable(Of Integer)
        Get
            Return _invoiceno
        End Get
        Set(Value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _invoiceno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_invoiceno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _invoiceno = Value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property auditno() As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(Value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _auditno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_auditno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _auditno = Value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property invoicetype() As String
        Get
            Return _invoicetype
        End Get
        Set(Value As String)
            Dim hasChanged As Boolean = False
            ' String.Equals is ordinal and case-sensitive, so "A" to "a" counts as a change and
            ' raises the event, while Nothing to Nothing does not.
            If Value Is Nothing Then
                If _invoicetype IsNot Nothing Then
                    hasChanged = True
                End If
            ElseIf Not Value.Equals(_invoicetype) Then
                    hasChanged = True
            End If
            If hasChanged Then
                _invoicetype = Value
                PropertyHasChanged("invoicetype")
            End If
        End Set
    End Property


<DataMember()> _
Public Overridable Property datestart() As Nullable(Of DateTime)
        Get
            Return _datestart
        End Get
        Set(Value As Nullable(Of DateTime))
            Dim hasChanged As Boolean = False
            If Not Value.HasValue Then
                If _datestart.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not Value.Equals(_datestart) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _datestart = Value
                PropertyHasChanged("datestart")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps each of the twelve column names to its CLR type. The keys have to match those used in
    ''' _FromDictionary, _ToDictionary and _FromSQLReader, and the initial capacity of 12 matches
    ''' that count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(12)
        fields("jobno") = GetType(Nullable(Of Integer))
        fields("jobcard_linetotal") = GetType(Decimal)
        fields("jobcard_total_ex") = GetType(Decimal)
        fields("jobcard_total_diff") = GetType(Decimal)
        fields("invoice_total_ex") = GetType(Decimal)
        fields("invoice_total_diff") = GetType(Decimal)
        fields("invoicedate") = GetType(Nullable(Of DateTime))
        fields("creditnoteno") = GetType(Nullable(Of Integer))
        fields("invoiceno") = GetType(Nullable(Of Integer))
        fields("auditno") = GetType(Nullable(Of Integer))
        fields("invoicetype") = GetType(String)
        fields("datestart") = GetType(Nullable(Of DateTime))
        Return fields
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no PropertyHasChanged is raised. A key missing from
    ''' dict leaves its field as it was. A DBNull value clears the field, and Decimals become 0. Any
    ''' other value goes through CType, which throws InvalidCastException when it cannot convert,
    ''' for example a non-numeric string for a Decimal field.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim __rvalue As Object = Nothing
        If dict.TryGetValue("jobno", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._jobno = Nothing
            Else
                Me._jobno = CType(__rvalue, Integer?)
            End If
        End If
        If dict.TryGetValue("jobcard_linetotal", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                ' Assigning Nothing to a Decimal gives 0, so a NULL line total reads back as 0.
                Me._jobcard_linetotal = Nothing
            Else
                Me._jobcard_linetotal = CType(__rvalue, Decimal)
            End If
        End If
        If dict.TryGetValue("jobcard_total_ex", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._jobcard_total_ex = Nothing
            Else
                Me._jobcard_total_ex = CType(__rvalue, Decimal)
            End If
        End If
        If dict.TryGetValue("jobcard_total_diff", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._jobcard_total_diff = Nothing
            Else
                Me._jobcard_total_diff = CType(__rvalue, Decimal)
            End If
        End If
        If dict.TryGetValue("invoice_total_ex", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._invoice_total_ex = Nothing
            Else
                Me._invoice_total_ex = CType(__rvalue, Decimal)
            End If
        End If
        If dict.TryGetValue("invoice_total_diff", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._invoice_total_diff = Nothing
            Else
                Me._invoice_total_diff = CType(__rvalue, Decimal)
            End If
        End If
        If dict.TryGetValue("invoicedate", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._invoicedate = Nothing
            Else
                Me._invoicedate = CType(__rvalue, DateTime?)
            End If
        End If
        If dict.TryGetValue("creditnoteno", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._creditnoteno = Nothing
            Else
                Me._creditnoteno = CType(__rvalue, Integer?)
            End If
        End If
        If dict.TryGetValue("invoiceno", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._invoiceno = Nothing
            Else
                Me._invoiceno = CType(__rvalue, Integer?)
            End If
        End If
        If dict.TryGetValue("auditno", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._auditno = Nothing
            Else
                Me._auditno = CType(__rvalue, Integer?)
            End If
        End If
        If dict.TryGetValue("invoicetype", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._invoicetype = Nothing
            Else
                Me._invoicetype = CType(__rvalue, String)
            End If
        End If
        If dict.TryGetValue("datestart", __rvalue) Then
            If __rvalue Is DBNull.Value Then
                Me._datestart = Nothing
            Else
                Me._datestart = CType(__rvalue, DateTime?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always returns all twelve keys. Empty Nullable fields box to Nothing, not DBNull, and
    ''' _FromDictionary converts Nothing back to an empty value, so a round trip through both
    ''' methods keeps every field.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(12)
            dict("jobno") = Me._jobno
            dict("jobcard_linetotal") = Me._jobcard_linetotal
            dict("jobcard_total_ex") = Me._jobcard_total_ex
            dict("jobcard_total_diff") = Me._jobcard_total_diff
            dict("invoice_total_ex") = Me._invoice_total_ex
            dict("invoice_total_diff") = Me._invoice_total_diff
            dict("invoicedate") = Me._invoicedate
            dict("creditnoteno") = Me._creditnoteno
            dict("invoiceno") = Me._invoiceno
            dict("auditno") = Me._auditno
            dict("invoicetype") = Me._invoicetype
            dict("datestart") = Me._datestart
        Return dict
    End Function

    ''' <summary>
    ''' colidx is looked up with lower-case names mapped to reader ordinals, so whatever builds it
    ''' must supply these exact keys; a name missing from colidx leaves its field unchanged. Each
    ''' typed getter needs the provider's column type to match, so GetInt32 on a 64-bit column, for
    ''' example, can throw. Like _FromDictionary, this bypasses the setters and raises no change
    ''' events.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' i is shared by every column, and each TryGetValue overwrites it before it is used.
        If colidx.TryGetValue("jobno", i) Then
                If reader.IsDBNull(i) Then
                    Me._jobno = Nothing
                Else
                    Me._jobno = reader.GetInt32(i)
                End If
            End If
        If colidx.TryGetValue("jobcard_linetotal", i) Then
                If reader.IsDBNull(i) Then
                    Me._jobcard_linetotal = Nothing
                Else
                    Me._jobcard_linetotal = reader.GetDecimal(i)
                End If
            End If
        If colidx.TryGetValue("jobcard_total_ex", i) Then
                If reader.IsDBNull(i) Then
                    Me._jobcard_total_ex = Nothing
                Else
                    Me._jobcard_total_ex = reader.GetDecimal(i)
                End If
            End If
        If colidx.TryGetValue("jobcard_total_diff", i) Then
                If reader.IsDBNull(i) Then
                    Me._jobcard_total_diff = Nothing
                Else
                    Me._jobcard_total_diff = reader.GetDecimal(i)
                End If
            End If
        If colidx.TryGetValue("invoice_total_ex", i) Then
                If reader.IsDBNull(i) Then
                    Me._invoice_total_ex = Nothing
                Else
                    Me._invoice_total_ex = reader.GetDecimal(i)
                End If
            End If
        If colidx.TryGetValue("invoice_total_diff", i) Then
                If reader.IsDBNull(i) Then
                    Me._invoice_total_diff = Nothing
                Else
                    Me._invoice_total_diff = reader.GetDecimal(i)
                End If
            End If
        If colidx.TryGetValue("invoicedate", i) Then
                If reader.IsDBNull(i) Then
                    Me._invoicedate = Nothing
                Else
                    Me._invoicedate = reader.GetDateTime(i)
                End If
            End If
        If colidx.TryGetValue("creditnoteno", i) Then
                If reader.IsDBNull(i) Then
                    Me._creditnoteno = Nothing
                Else
                    Me._creditnoteno = reader.GetInt32(i)
                End If
            End If
        If colidx.TryGetValue("invoiceno", i) Then
                If reader.IsDBNull(i) Then
                    Me._invoiceno = Nothing
                Else
                    Me._invoiceno = reader.GetInt32(i)
                End If
            End If
        If colidx.TryGetValue("auditno", i) Then
                If reader.IsDBNull(i) Then
                    Me._auditno = Nothing
                Else
                    Me._auditno = reader.GetInt32(i)
                End If
            End If
        If colidx.TryGetValue("invoicetype", i) Then
                If reader.IsDBNull(i) Then
                    Me._invoicetype = Nothing
                Else
                    ' GetString runs only after the IsDBNull check, so a NULL becomes Nothing and
                    ' does not throw.
                    Me._invoicetype = reader.GetString(i)
                End If
            End If
        If colidx.TryGetValue("datestart", i) Then
                If reader.IsDBNull(i) Then
                    Me._datestart = Nothing
                Else
                    Me._datestart = reader.GetDateTime(i)
                End If
            End If
    End Sub

    ''' <summary>
    ''' Returns the SQL held in the XML literal's CDATA section, read through .Value. Detail lines
    ''' are joined to their job card, then left-joined to invoices by job card number and to credit
    ''' notes by invoice number. Cancelled job cards are dropped before grouping.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Grouping by the invoice and credit note columns means a job with two invoices, or an
            ' invoice with two credit notes, gives separate rows, and each row sums the job's
            ' detail lines once. Example: lines of 100 and 50.50 sum to 150.50. With TOTALEX 152,
            ' invoice_total_diff is 1.50 and the row is kept; with 151 it is 0.50 and the row is
            ' dropped. A job with no invoice has TOTALEX NULL, so the HAVING test is unknown and
            ' the job never appears. jobcard_total_diff is reported but plays no part in the
            ' filter.
            Dim sqlText = <sql><![CDATA[SELECT
  JOBDETAILS.JOBNO,
  Sum(JOBDETAILS.LINETOTAL_EXC) AS jobcard_linetotal,
  JOBCARD.TOTAL_EXC AS jobcard_total_ex,
  Sum(JOBDETAILS.LINETOTAL_EXC) - JOBCARD.TOTAL_EXC AS jobcard_total_diff,
  INV_INVOICE.TOTALEX AS invoice_total_ex,
  INV_INVOICE.TOTALEX - Sum(JOBDETAILS.LINETOTAL_EXC) AS invoice_total_diff,
  INV_INVOICE.INVOICEDATE,
  INV_CREDITNOTE.CREDITNOTENO,
  INV_INVOICE.INVOICENO,
  INV_INVOICE.AUDITNO,
  INV_INVOICE.INVOICETYPE,
  JOBCARD.DATESTART
FROM
  JOBDETAILS
  INNER JOIN JOBCARD ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  LEFT JOIN INV_INVOICE ON INV_INVOICE.JOBCARDNO = JOBCARD.JOBNO
  LEFT JOIN INV_CREDITNOTE ON INV_CREDITNOTE.INVOICENO = INV_INVOICE.INVOICENO
WHERE
JOBCARD.CANCELLED = 0
GROUP BY
  JOBDETAILS.JOBNO,
  JOBCARD.TOTAL_EXC,
  INV_INVOICE.TOTALEX,
  INV_INVOICE.INVOICEDATE,
  INV_CREDITNOTE.CREDITNOTENO,
  INV_INVOICE.INVOICENO,
  INV_INVOICE.AUDITNO,
  INV_INVOICE.INVOICETYPE,
  JOBCARD.DATESTART
HAVING
  abs(INV_INVOICE.TOTALEX - Sum(JOBDETAILS.LINETOTAL_EXC)) > 1
ORDER BY
  JOBCARD.DATESTART DESC   ]]></sql>
            Return sqlText.Value
        End Get
    End Property
    ''' <summary>
    ''' Wraps the whole select text, ORDER BY included, in a count(*) subquery. The inner text
    ''' repeats __SQL_Select_All, so any change to one has to be made in the other, or counts and
    ''' lists will disagree.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            Dim sqlText = <sql><![CDATA[SELECT count(*) FROM (SELECT
  JOBDETAILS.JOBNO,
  Sum(JOBDETAILS.LINETOTAL_EXC) AS jobcard_linetotal,
  JOBCARD.TOTAL_EXC AS jobcard_total_ex,
  Sum(JOBDETAILS.LINETOTAL_EXC) - JOBCARD.TOTAL_EXC AS jobcard_total_diff,
  INV_INVOICE.TOTALEX AS invoice_total_ex,
  INV_INVOICE.TOTALEX - Sum(JOBDETAILS.LINETOTAL_EXC) AS invoice_total_diff,
  INV_INVOICE.INVOICEDATE,
  INV_CREDITNOTE.CREDITNOTENO,
  INV_INVOICE.INVOICENO,
  INV_INVOICE.AUDITNO,
  INV_INVOICE.INVOICETYPE,
  JOBCARD.DATESTART
FROM
  JOBDETAILS
  INNER JOIN JOBCARD ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  LEFT JOIN INV_INVOICE ON INV_INVOICE.JOBCARDNO = JOBCARD.JOBNO
  LEFT JOIN INV_CREDITNOTE ON INV_CREDITNOTE.INVOICENO = INV_INVOICE.INVOICENO
WHERE
JOBCARD.CANCELLED = 0
GROUP BY
  JOBDETAILS.JOBNO,
  JOBCARD.TOTAL_EXC,
  INV_INVOICE.TOTALEX,
  INV_INVOICE.INVOICEDATE,
  INV_CREDITNOTE.CREDITNOTENO,
  INV_INVOICE.INVOICENO,
  INV_INVOICE.AUDITNO,
  INV_INVOICE.INVOICETYPE,
  JOBCARD.DATESTART
HAVING
  abs(INV_INVOICE.TOTALEX - Sum(JOBDETAILS.LINETOTAL_EXC)) > 1
ORDER BY
  JOBCARD.DATESTART DESC   )]]></sql>
            Return sqlText.Value
        End Get
    End Property
 End Class
End Namespace
