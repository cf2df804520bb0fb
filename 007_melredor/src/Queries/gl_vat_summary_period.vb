' Represents one grouped row of a VAT summary over a range of periods, and moves its 18 columns
' between SQL results, dictionaries and serialized data. Rows come in through _FromSQLReader,
' which reads ordinals looked up by name in colidx, or through _FromDictionary. They go out
' through _ToDictionary. All three methods work on the backing fields directly and raise no change
' notification, whereas the public setters call PropertyHasChanged from the DDBaseGeneric base.
' The select and count queries both need @fperod and @tperod bound, and a new column has to appear
' in their SQL as well as in the members.
Imports System.Runtime.Serialization

Namespace Queries

''' <summary>
''' One row per VAT code and VAT period in the chosen period range. It is built only from
''' __SQL_Select_All; there is no table behind it.
''' </summary>
Public Class gl_vat_summary_period:Inherits DDBaseGeneric(Of gl_vat_summary_period)
        ''' <summary>
        ''' Returns the same fixed string for every instance. Unlike the members below it is not an
        ''' override, and IgnoreDataMember keeps it out of serialized rows.
        ''' </summary>
        <IgnoreDataMember()>
        Public ReadOnly Property __qhash() As String
            Get
                Return "350cc296fbfe776e778711ef415ba3f7446001c9"
            End Get
        End Property

    ''' <summary>
    ''' There is no backing table or key. __table and __primarykey return Nothing, __pkcolname is
    ''' empty, and the key setter discards what it is given.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property



    ''' <summary>
    ''' Sum of CREDIT over every gl_summary_day row in the group. A group whose CREDIT values are
    ''' all null sums to null and so loads as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property credits() As Decimal
        Get
            Return _credits
        End Get
        Set(value As Decimal)
            ' Every setter in this class raises PropertyHasChanged only when the value really
            ' differs, so assigning the same amount twice raises nothing.
            Dim hasChanged As Boolean = False
            ' Decimal comparison is by value, so 1.0 and 1.00 count as equal. Assigning one over
            ' the other raises nothing, and the field keeps its old scale.
            If _credits <> value Then hasChanged = True
            If hasChanged Then
                _credits = value
                PropertyHasChanged("credits")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new instance starts at 0, the same value a null sum loads as, so a fresh row and a loaded
    ''' all-null group look alike here.
    ''' </summary>
    Private _credits As Decimal

    <DataMember()>
    Public Overridable Property debits() As Decimal
        Get
            Return _debits
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _debits <> value Then hasChanged = True
            If hasChanged Then
                _debits = value
                PropertyHasChanged("debits")
            End If
        End Set
    End Property

    Private _debits As Decimal

    ''' <summary>
    ''' DMS is Sum(DEBIT) - Sum(CREDIT), so debits of 100 and credits of 40 give 60.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dms() As Decimal
        Get
            Return _dms
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _dms <> value Then hasChanged = True
            If hasChanged Then
                _dms = value
                PropertyHasChanged("dms")
            End If
        End Set
    End Property

    Private _dms As Decimal

    ''' <summary>
    ''' CMD is the same difference reversed: with debits of 100 and credits of 40 it is -60.
    ''' Whenever both sums are present it is the negation of dms.
    ''' </summary>
    <DataMember()>
    Public Overridable Property cmd() As Decimal
        Get
            Return _cmd
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _cmd <> value Then hasChanged = True
            If hasChanged Then
                _cmd = value
                PropertyHasChanged("cmd")
            End If
        End Set
    End Property

    Private _cmd As Decimal

    ''' <summary>
    ''' Comes from gl_summary_day.VATNO, one of the grouping columns. The query's WHERE clause drops
    ''' null VATNO, so rows read from it carry a value, and a null here comes only from a dictionary
    ''' or a direct assignment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatno() As System.Nullable(Of Int32)
        Get
            Return _vatno
        End Get
        Set(value As System.Nullable(Of Int32))
            Dim hasChanged As Boolean = False
            ' Nullable Equals returns True when both sides are empty and compares the values
            ' otherwise, so this first branch is what catches a change from a value to null.
            If (Not value.HasValue AndAlso _vatno.HasValue) Then
                hasChanged = True
            Else
                If (Not value.Equals(_vatno)) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _vatno = value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property

    Private _vatno As System.Nullable(Of Int32)

    ''' <summary>
    ''' A plain sum of VATAMOUNT with no rounding. vatdiff, by contrast, rounds each recorded amount
    ''' to two places before it subtracts.
    ''' </summary>
    <DataMember()>
    Public Overridable Property sumvatamount() As Decimal
        Get
            Return _sumvatamount
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _sumvatamount <> value Then hasChanged = True
            If hasChanged Then
                _sumvatamount = value
                PropertyHasChanged("sumvatamount")
            End If
        End Set
    End Property

    Private _sumvatamount As Decimal

    ''' <summary>
    ''' The SQL upper-cases C_VATTABLE.IDENTIFICATION before mapping it, so 'i' and 'I' both give
    ''' Input, 'O' gives Output and 'Z' gives Zero. Any other code gives Unknown, and so does a null
    ''' one when the VAT number has no C_VATTABLE row, so rows read from the query never leave this
    ''' null.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vat_type() As String
        Get
            Return _vat_type
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' String Equals is ordinal and case-sensitive here, so "input" replacing "Input"
            ' counts as a change.
            If value Is Nothing Then
                If Not _vat_type Is Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_vat_type) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _vat_type = value
                PropertyHasChanged("vat_type")
            End If
        End Set
    End Property

    Private _vat_type As String

    ''' <summary>
    ''' When is_levy is 1 and the code is 'I', consideration is the absolute sum of the VAT amounts.
    ''' Otherwise it is abs(sum of VATAMOUNT) plus abs(sum of CREDIT - DEBIT). A group with a VAT
    ''' sum of -200 and a net credit of 800 gives 200 + 800 = 1000. Both signs are dropped, so a
    ''' charge and a refund of equal size give the same figure.
    ''' </summary>
    <DataMember()>
    Public Overridable Property consideration() As Decimal
        Get
            Return _consideration
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _consideration <> value Then hasChanged = True
            If hasChanged Then
                _consideration = value
                PropertyHasChanged("consideration")
            End If
        End Set
    End Property

    Private _consideration As Decimal

    <DataMember()>
    Public Overridable Property vatrekonno() As System.Nullable(Of Int32)
        Get
            Return _vatrekonno
        End Get
        Set(value As System.Nullable(Of Int32))
            Dim hasChanged As Boolean = False
            If (Not value.HasValue AndAlso _vatrekonno.HasValue) Then
                hasChanged = True
            Else
                If (Not value.Equals(_vatrekonno)) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _vatrekonno = value
                PropertyHasChanged("vatrekonno")
            End If
        End Set
    End Property

    Private _vatrekonno As System.Nullable(Of Int32)

    ''' <summary>
    ''' C_VATTABLE.RATE, used as the multiplier in vatcalced: a net of 800 at a rate of 0.25 gives
    ''' 200. It is null when the VAT number has no C_VATTABLE row, and it then loads as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatrate() As Decimal
        Get
            Return _vatrate
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _vatrate <> value Then hasChanged = True
            If hasChanged Then
                _vatrate = value
                PropertyHasChanged("vatrate")
            End If
        End Set
    End Property

    Private _vatrate As Decimal

    ''' <summary>
    ''' C_VATTABLE.DESCRIPTION of the VAT code. It is null when the LEFT JOIN finds no VAT table row
    ''' for the number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _description Is Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_description) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    Private _description As String

    ''' <summary>
    ''' C_VATTABLE.RATE_PER, passed through as selected. Unlike vatrate, it takes no part in any
    ''' computed column of the query.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatrateperc() As Decimal
        Get
            Return _vatrateperc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _vatrateperc <> value Then hasChanged = True
            If hasChanged Then
                _vatrateperc = value
                PropertyHasChanged("vatrateperc")
            End If
        End Set
    End Property

    Private _vatrateperc As Decimal

    ''' <summary>
    ''' For each ledger row, a levy code marked 'I' contributes its VAT amount and every other row
    ''' contributes CREDIT - DEBIT; the group then sums these. When a VAT number has no VAT table
    ''' row its is_levy is null, the iif condition is not true, and its rows fall into the CREDIT -
    ''' DEBIT branch.
    ''' </summary>
    <DataMember()>
    Public Overridable Property turnover() As Decimal
        Get
            Return _turnover
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _turnover <> value Then hasChanged = True
            If hasChanged Then
                _turnover = value
                PropertyHasChanged("turnover")
            End If
        End Set
    End Property

    Private _turnover As Decimal

    ''' <summary>
    ''' Levy codes take the recorded VAT amount as it is. For other codes, each ledger row's CREDIT
    ''' - DEBIT is multiplied by the rate and rounded to two places before summing. Two rows of
    ''' 10.01 at 0.25 each round to 2.50 and sum to 5.00, while the unrounded product of their total
    ''' is 5.005. With no VAT table row the rate is null, every term is null, and the sum loads as
    ''' 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatcalced() As Decimal
        Get
            Return _vatcalced
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _vatcalced <> value Then hasChanged = True
            If hasChanged Then
                _vatcalced = value
                PropertyHasChanged("vatcalced")
            End If
        End Set
    End Property

    Private _vatcalced As Decimal

    ''' <summary>
    ''' The sum over ledger rows of the vatcalced term minus the recorded VAT amount rounded to two
    ''' places. A non-levy row with a net of 800, a rate of 0.25 and recorded VAT of 199.99 adds
    ''' 200.00 - 199.99 = 0.01. For a levy code only the part of each recorded amount beyond two
    ''' places remains. A missing rate makes it load as 0, as with vatcalced.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatdiff() As Decimal
        Get
            Return _vatdiff
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If _vatdiff <> value Then hasChanged = True
            If hasChanged Then
                _vatdiff = value
                PropertyHasChanged("vatdiff")
            End If
        End Set
    End Property

    Private _vatdiff As Decimal

    ''' <summary>
    ''' The raw C_VATTABLE.IDENTIFICATION in its stored case, the code from which vat_type is
    ''' derived. It is null when the VAT number has no VAT table row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vatidentcode() As String
        Get
            Return _vatidentcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _vatidentcode Is Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_vatidentcode) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _vatidentcode = value
                PropertyHasChanged("vatidentcode")
            End If
        End Set
    End Property

    Private _vatidentcode As String

    ''' <summary>
    ''' C_VATTABLE.is_levy. The query treats exactly 1 as a levy code in turnover, consideration,
    ''' vatcalced and vatdiff, and treats any other value, or null, as not a levy code.
    ''' </summary>
    <DataMember()>
    Public Overridable Property vat_is_levy() As System.Nullable(Of Int16)
        Get
            Return _vat_is_levy
        End Get
        Set(value As System.Nullable(Of Int16))
            Dim hasChanged As Boolean = False
            If (Not value.HasValue AndAlso _vat_is_levy.HasValue) Then
                hasChanged = True
            Else
                If (Not value.Equals(_vat_is_levy)) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _vat_is_levy = value
                PropertyHasChanged("vat_is_levy")
            End If
        End Set
    End Property

    Private _vat_is_levy As System.Nullable(Of Int16)

    ''' <summary>
    ''' Reached through a second LEFT JOIN from the VAT table. It is null when the VAT number has no
    ''' C_VATTABLE row or when that row's TAXSYSTEMNO matches no C_TAX_SYSTEM row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property tax_system_description() As String
        Get
            Return _tax_system_description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _tax_system_description Is Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_tax_system_description) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _tax_system_description = value
                PropertyHasChanged("tax_system_description")
            End If
        End Set
    End Property

    Private _tax_system_description As String

    ''' <summary>
    ''' Names and types of the 18 columns. When a field is added, keep this list in step with the
    ''' properties and with the three load and save methods below.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Builds a new dictionary on every call, so a caller can change the result without
        ' affecting later calls. The capacity of 18 equals the number of entries added.
        Dim ff As New Dictionary(Of String, Type)(18)
        ff("credits") = GetType(Decimal)
        ff("debits") = GetType(Decimal)
        ff("dms") = GetType(Decimal)
        ff("cmd") = GetType(Decimal)
        ff("vatno") = GetType(System.Nullable(Of Int32))
        ff("sumvatamount") = GetType(Decimal)
        ff("vat_type") = GetType(String)
        ff("consideration") = GetType(Decimal)
        ff("vatrekonno") = GetType(System.Nullable(Of Int32))
        ff("vatrate") = GetType(Decimal)
        ff("description") = GetType(String)
        ff("vatrateperc") = GetType(Decimal)
        ff("turnover") = GetType(Decimal)
        ff("vatcalced") = GetType(Decimal)
        ff("vatdiff") = GetType(Decimal)
        ff("vatidentcode") = GetType(String)
        ff("vat_is_levy") = GetType(System.Nullable(Of Int16))
        ff("tax_system_description") = GetType(String)
        Return ff
    End Function

    ''' <summary>
    ''' A key missing from dict leaves its field as it was, so loading a partial dictionary into a
    ''' used instance mixes old and new values. Keys are the lower-case property names, and whether
    ''' an upper-case key such as "DMS" matches depends on the dictionary's comparer.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object),Optional sanitize as Boolean = False)
            ' o is reused for every key. Each TryGetValue overwrites it, so no value carries over
            ' from one field to the next.
            Dim o As Object = Nothing
            If dict.TryGetValue("credits", o) Then
                If o Is DBNull.Value Then
                    ' Nothing assigned to a Decimal is 0, so a null sum loads as 0 and cannot be
                    ' told apart from a real zero total. Only the nullable integer fields keep a
                    ' null.
                    _credits = Nothing
                Else
                    ' CType from Object converts other numeric types, but a value that cannot be
                    ' converted to Decimal throws.
                    _credits = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("debits", o) Then
                If o Is DBNull.Value Then
                    _debits = Nothing
                Else
                    _debits = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("dms", o) Then
                If o Is DBNull.Value Then
                    _dms = Nothing
                Else
                    _dms = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("cmd", o) Then
                If o Is DBNull.Value Then
                    _cmd = Nothing
                Else
                    _cmd = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("vatno", o) Then
                If o Is DBNull.Value Then
                    _vatno = Nothing
                Else
                    ' A boxed Int32 or Nothing converts directly, which lets the output of
                    ' _ToDictionary load back unchanged.
                    _vatno = CType(o, System.Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("sumvatamount", o) Then
                If o Is DBNull.Value Then
                    _sumvatamount = Nothing
                Else
                    _sumvatamount = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("vat_type", o) Then
                If o Is DBNull.Value Then
                    _vat_type = Nothing
                Else
                    ' A String or Nothing passes through CType unchanged, and a number becomes its
                    ' text.
                    _vat_type = CType(o, String)
                End If
            End If
            If dict.TryGetValue("consideration", o) Then
                If o Is DBNull.Value Then
                    _consideration = Nothing
                Else
                    _consideration = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("vatrekonno", o) Then
                If o Is DBNull.Value Then
                    _vatrekonno = Nothing
                Else
                    _vatrekonno = CType(o, System.Nullable(Of Int32))
                End If
            End If
            If dict.TryGetValue("vatrate", o) Then
                If o Is DBNull.Value Then
                    _vatrate = Nothing
                Else
                    _vatrate = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CType(o, String)
                End If
            End If
            If dict.TryGetValue("vatrateperc", o) Then
                If o Is DBNull.Value Then
                    _vatrateperc = Nothing
                Else
                    _vatrateperc = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("turnover", o) Then
                If o Is DBNull.Value Then
                    _turnover = Nothing
                Else
                    _turnover = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("vatcalced", o) Then
                If o Is DBNull.Value Then
                    _vatcalced = Nothing
                Else
                    _vatcalced = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("vatdiff", o) Then
                If o Is DBNull.Value Then
                    _vatdiff = Nothing
                Else
                    _vatdiff = CType(o, Decimal)
                End If
            End If
            If dict.TryGetValue("vatidentcode", o) Then
                If o Is DBNull.Value Then
                    _vatidentcode = Nothing
                Else
                    _vatidentcode = CType(o, String)
                End If
            End If
            If dict.TryGetValue("vat_is_levy", o) Then
                If o Is DBNull.Value Then
                    _vat_is_levy = Nothing
                Else
                    _vat_is_levy = CType(o, System.Nullable(Of Int16))
                End If
            End If
            If dict.TryGetValue("tax_system_description", o) Then
                If o Is DBNull.Value Then
                    _tax_system_description = Nothing
                Else
                    _tax_system_description = CType(o, String)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Decimals that were null on load come out here as 0. Empty nullable fields come out as
        ''' Nothing, not DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Each call returns a new dictionary with all 18 keys present, even for empty fields.
            ' Passing it back to _FromDictionary restores every field, because decimals, nullable
            ' Nothing and string Nothing all pass through CType unchanged.
            Dim d As New Dictionary(Of String, Object)(18)
            d("credits") = _credits
            d("debits") = _debits
            d("dms") = _dms
            d("cmd") = _cmd
            d("vatno") = _vatno
            d("sumvatamount") = _sumvatamount
            d("vat_type") = _vat_type
            d("consideration") = _consideration
            d("vatrekonno") = _vatrekonno
            d("vatrate") = _vatrate
            d("description") = _description
            d("vatrateperc") = _vatrateperc
            d("turnover") = _turnover
            d("vatcalced") = _vatcalced
            d("vatdiff") = _vatdiff
            d("vatidentcode") = _vatidentcode
            d("vat_is_levy") = _vat_is_levy
            d("tax_system_description") = _tax_system_description
            Return d
        End Function

        ''' <summary>
        ''' colidx maps each lower-case property name to its reader ordinal, and names absent from
        ''' it leave the field untouched. GetDecimal, GetInt32 and GetString expect the provider to
        ''' return those types for the column.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            ' i is reused and overwritten by each TryGetValue. The IsDBNull check has to come
            ' before the typed getter, because GetDecimal, GetInt32 and GetString do not accept a
            ' null column.
            Dim i As Integer = 0
            If colidx.TryGetValue("credits", i) Then
                If reader.IsDBNull(i) Then
                    _credits = Nothing
                Else
                    _credits = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("debits", i) Then
                If reader.IsDBNull(i) Then
                    _debits = Nothing
                Else
                    _debits = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("dms", i) Then
                If reader.IsDBNull(i) Then
                    _dms = Nothing
                Else
                    _dms = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("cmd", i) Then
                If reader.IsDBNull(i) Then
                    _cmd = Nothing
                Else
                    _cmd = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("vatno", i) Then
                If reader.IsDBNull(i) Then
                    _vatno = Nothing
                Else
                    _vatno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("sumvatamount", i) Then
                If reader.IsDBNull(i) Then
                    _sumvatamount = Nothing
                Else
                    _sumvatamount = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("vat_type", i) Then
                If reader.IsDBNull(i) Then
                    _vat_type = Nothing
                Else
                    _vat_type = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("consideration", i) Then
                If reader.IsDBNull(i) Then
                    _consideration = Nothing
                Else
                    _consideration = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("vatrekonno", i) Then
                If reader.IsDBNull(i) Then
                    _vatrekonno = Nothing
                Else
                    _vatrekonno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("vatrate", i) Then
                If reader.IsDBNull(i) Then
                    _vatrate = Nothing
                Else
                    _vatrate = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("vatrateperc", i) Then
                If reader.IsDBNull(i) Then
                    _vatrateperc = Nothing
                Else
                    _vatrateperc = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("turnover", i) Then
                If reader.IsDBNull(i) Then
                    _turnover = Nothing
                Else
                    _turnover = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("vatcalced", i) Then
                If reader.IsDBNull(i) Then
                    _vatcalced = Nothing
                Else
                    _vatcalced = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("vatdiff", i) Then
                If reader.IsDBNull(i) Then
                    _vatdiff = Nothing
                Else
                    _vatdiff = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("vatidentcode", i) Then
                If reader.IsDBNull(i) Then
                    _vatidentcode = Nothing
                Else
                    _vatidentcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("vat_is_levy", i) Then
                If reader.IsDBNull(i) Then
                    _vat_is_levy = Nothing
                Else
                    ' Read through GetValue and CType so that whatever numeric type the provider
                    ' returns for is_levy is converted to Int16.
                    _vat_is_levy = CType(reader.GetValue(i), System.Nullable(Of Int16))
                End If
            End If
            If colidx.TryGetValue("tax_system_description", i) Then
                If reader.IsDBNull(i) Then
                    _tax_system_description = Nothing
                Else
                    _tax_system_description = reader.GetString(i)
                End If
            End If
        End Sub


        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Select_All() As String
            Get
                ' The XML literal with CDATA lets the <= and >= in the SQL stand without escaping;
                ' .Value returns the text as written.
                Return <sql><![CDATA[SELECT
  Sum(gl_summary_day.CREDIT) as credits,
  Sum(gl_summary_day.DEBIT) as debits,
  Sum(gl_summary_day.DEBIT) - Sum(gl_summary_day.CREDIT) AS DMS,
  Sum(gl_summary_day.credit) - Sum(gl_summary_day.debit) AS CMD,
  gl_summary_day.VATNO as vatno,
  Sum(gl_summary_day.VATAMOUNT) as SUMVATAMOUNT,
  
  case upper(C_VATTABLE.IDENTIFICATION)
         when 'I' then 'Input'
         when 'O' then 'Output'
         when 'Z' then 'Zero'
         else 'Unknown'
  end as VAT_TYPE,
   
          iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',
                         abs(sum(vatamount)),
                         abs(sum(gl_summary_day.VATAMOUNT))+abs(sum(gl_summary_day.credit-gl_summary_day.debit))
                         )
                         
  as Consideration,
  gl_summary_day.VATREKONNO as VATREKONNO,     
  C_VATTABLE.RATE as VATrate,
  --round( (sum(gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE)-Sum(gl_summary_day.VATAMOUNT),2) as VATdiff
  --sum(abs(round( round((gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2)-round(gl_summary_day.VATAMOUNT,2), 2))) as VATdiff,
  C_VATTABLE.DESCRIPTION as DESCRIPTION,
  C_VATTABLE.RATE_PER  as VATratePerc,
  sum(  
    iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',                                                  
                         gl_summary_day.vatamount,
                         gl_summary_day.credit - gl_summary_day.debit
                         )
    ) as turnover,
                   
    
  sum(
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  ) as VATcalced,            
  sum(
  
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  -  
  round(gl_summary_day.VATAMOUNT,2)
  ) as VATdiff,
  C_VATTABLE.IDENTIFICATION as vatidentcode,
  C_VATTABLE.is_levy as vat_is_levy,
  C_TAX_SYSTEM.DESCRIPTION AS tax_system_description   
  
FROM
  gl_summary_day          
  LEFT JOIN C_VATTABLE ON gl_summary_day.VATNO = C_VATTABLE.VATNO
  LEFT JOIN C_TAX_SYSTEM ON C_VATTABLE.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO
WHERE
  gl_summary_day.vatno is not null
  and
  gl_summary_day.VATREKONNO >= @fperod
  and
  gl_summary_day.VATREKONNO <= @tperod
GROUP BY
  gl_summary_day.VATNO,
  gl_summary_day.VATREKONNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION               
]]></sql>.Value
            End Get
        End Property


        ''' <summary>
        ''' Returns one row holding the number of groups. Three VAT codes, each posted in periods 4
        ''' and 5, give 6. It needs the same two parameters, and an empty period range gives a count
        ''' of 0 rather than no row.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Count_All() As String
            Get
                ' This must stay the same query as __SQL_Select_All, wrapped in a derived table.
                ' It counts VAT code and period groups, not ledger rows.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  Sum(gl_summary_day.CREDIT) as credits,
  Sum(gl_summary_day.DEBIT) as debits,
  Sum(gl_summary_day.DEBIT) - Sum(gl_summary_day.CREDIT) AS DMS,
  Sum(gl_summary_day.credit) - Sum(gl_summary_day.debit) AS CMD,
  gl_summary_day.VATNO as vatno,
  Sum(gl_summary_day.VATAMOUNT) as SUMVATAMOUNT,
  
  case upper(C_VATTABLE.IDENTIFICATION)
         when 'I' then 'Input'
         when 'O' then 'Output'
         when 'Z' then 'Zero'
         else 'Unknown'
  end as VAT_TYPE,
   
          iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',
                         abs(sum(vatamount)),
                         abs(sum(gl_summary_day.VATAMOUNT))+abs(sum(gl_summary_day.credit-gl_summary_day.debit))
                         )
                         
  as Consideration,
  gl_summary_day.VATREKONNO as VATREKONNO,     
  C_VATTABLE.RATE as VATrate,
  --round( (sum(gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE)-Sum(gl_summary_day.VATAMOUNT),2) as VATdiff
  --sum(abs(round( round((gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2)-round(gl_summary_day.VATAMOUNT,2), 2))) as VATdiff,
  C_VATTABLE.DESCRIPTION as DESCRIPTION,
  C_VATTABLE.RATE_PER  as VATratePerc,
  sum(  
    iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',                                                  
                         gl_summary_day.vatamount,
                         gl_summary_day.credit - gl_summary_day.debit
                         )
    ) as turnover,
                   
    
  sum(
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  ) as VATcalced,            
  sum(
  
iif(C_VATTABLE.is_levy = 1,gl_summary_day.vatamount,round( (gl_summary_day.CREDIT-gl_summary_day.DEBIT)*C_VATTABLE.RATE,2))
  -  
  round(gl_summary_day.VATAMOUNT,2)
  ) as VATdiff,
  C_VATTABLE.IDENTIFICATION as vatidentcode,
  C_VATTABLE.is_levy as vat_is_levy,
  C_TAX_SYSTEM.DESCRIPTION AS tax_system_description   
  
FROM
  gl_summary_day          
  LEFT JOIN C_VATTABLE ON gl_summary_day.VATNO = C_VATTABLE.VATNO
  LEFT JOIN C_TAX_SYSTEM ON C_VATTABLE.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO
WHERE
  gl_summary_day.vatno is not null
  and
  gl_summary_day.VATREKONNO >= @fperod
  and
  gl_summary_day.VATREKONNO <= @tperod
GROUP BY
  gl_summary_day.VATNO,
  gl_summary_day.VATREKONNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION               
)]]></sql>.Value
            End Get
        End Property

    End Class

End Namespace
