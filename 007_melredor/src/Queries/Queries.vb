' Turns the grouped rows of a deferred-VAT query over general-ledger lines into
' gl_vat_summary_deferred objects, and supplies a query object for a per-branch summary row type.
' The row class carries its own SQL: a select and a matching count, both cut off by the @asofp
' parameter. It has no table and no key. Rows are filled by _FromSQLReader from a reader plus a
' column-name-to-ordinal map, or by _FromDictionary, and _ToDictionary writes the same eighteen
' keys back out; all three work on the backing fields directly. gl_vat_summary_perbranch_qry
' passes a context and two named parameters to its MelreDorQuery base.
Imports melredor.AppCore
Imports System.Runtime.Serialization

Namespace Queries

    ''' <summary>
    ''' One group of the deferred-VAT query: amounts summed per VAT code, together with that code's
    ''' rate, description and tax system. The overrides below give DDBaseGeneric the SQL text, the
    ''' no-table and no-key markers, and the loaders.
    ''' </summary>
    Public Class gl_vat_summary_deferred
        Inherits DDBaseGeneric(Of gl_vat_summary_deferred)

        ''' <summary>
        ''' Backing fields for the eighteen columns. Only the property setters raise
        ''' PropertyHasChanged. _FromSQLReader also assigns these fields straight away, so a bulk
        ''' load from the database leaves listeners unnotified as well.
        ''' </summary>
        Private _credits As Decimal
        Private _debits As Decimal
        Private _dms As Decimal
        Private _cmd As Decimal
        ''' <summary>
        ''' Integer? so it can hold Nothing. Rows read through the SQL below always carry a value
        ''' here, because its WHERE clause drops ledger lines whose vatno is NULL.
        ''' </summary>
        Private _vatno As Integer?
        Private _sumvatamount As Decimal
        Private _vat_type As String
        Private _consideration As Decimal
        Private _vatrekonno As Integer?
        Private _vatrate As Decimal
        Private _description As String
        Private _vatrateperc As Decimal
        Private _turnover As Decimal
        Private _vatcalced As Decimal
        Private _vatdiff As Decimal
        Private _vatidentcode As String
        ''' <summary>
        ''' Int16? rather than Integer?, so a loaded is_levy value has to fit in 16 bits when it is
        ''' assigned, or the conversion throws an OverflowException.
        ''' </summary>
        Private _vat_is_levy As Int16?
        Private _tax_system_description As String

        ''' <summary>
        ''' Returns the same fixed literal on every call. Nothing here derives it from the SQL text,
        ''' so editing the query leaves this value as it is.
        ''' </summary>
        <IgnoreDataMember()> Public ReadOnly Property __qhash As String
            Get
                Return "6fb868e0cbb57206606f2e0b845fea123848519d"
            End Get
        End Property

        ''' <summary>
        ''' Returning Nothing marks this row as having no table behind it, so it maps to no table.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A grouped row has no single identity, so there is no key, and the setter throws away
        ''' whatever is assigned.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        ''' <summary>
        ''' Kept as an empty string, to match the missing key above.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Total of gldetail.CREDIT across the group's ledger lines, read from the credits column
        ''' of the select.
        ''' </summary>
        <DataMember()> Public Overridable Property credits As Decimal
            Get
                Return _credits
            End Get
            Set(ByVal value As Decimal)
                ' PropertyHasChanged fires only when the value really differs, so writing back the
                ' same amount raises no change.
                Dim changed As Boolean = False
                ' Decimal comparison ignores scale, so setting 1.00 over a stored 1.0 counts as
                ' equal. No event fires, and the stored value keeps its scale of 1.0.
                If _credits <> value Then
                    changed = True
                End If
                If changed Then
                    _credits = value
                    PropertyHasChanged("credits")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Total of gldetail.DEBIT for the group. Together with credits it feeds dms and cmd, but
        ''' the SQL computes those two itself rather than this class.
        ''' </summary>
        <DataMember()> Public Overridable Property debits As Decimal
            Get
                Return _debits
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _debits <> value Then
                    changed = True
                End If
                If changed Then
                    _debits = value
                    PropertyHasChanged("debits")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Debit total minus credit total, as computed in the SQL. For example, debits 100 and
        ''' credits 150 give -50.
        ''' </summary>
        <DataMember()> Public Overridable Property dms As Decimal
            Get
                Return _dms
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _dms <> value Then
                    changed = True
                End If
                If changed Then
                    _dms = value
                    PropertyHasChanged("dms")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Credit total minus debit total, the negation of dms. With the same figures it is 50.
        ''' After _FromSQLReader, dms equals -cmd because both come from the same two sums, and a
        ''' NULL result loads as 0 in both.
        ''' </summary>
        <DataMember()> Public Overridable Property cmd As Decimal
            Get
                Return _cmd
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _cmd <> value Then
                    changed = True
                End If
                If changed Then
                    _cmd = value
                    PropertyHasChanged("cmd")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Grouping key of the query. One result row comes back per distinct combination of
        ''' gldetail.VATNO with its C_VATTABLE and C_TAX_SYSTEM values.
        ''' </summary>
        <DataMember()> Public Overridable Property vatno As Integer?
            Get
                Return _vatno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                ' Going from Nothing to Nothing is not a change. Going from Nothing to a value, or
                ' back, is. Nullable.Equals compares the stored values, so 5 against 5 raises
                ' nothing.
                If Not value.HasValue Then
                    If _vatno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatno) Then
                    changed = True
                End If
                If changed Then
                    _vatno = value
                    PropertyHasChanged("vatno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plain total of gldetail.VATAMOUNT as posted. This differs from vatcalced, which
        ''' recomputes the tax from the net amount and the rate.
        ''' </summary>
        <DataMember()> Public Overridable Property sumvatamount As Decimal
            Get
                Return _sumvatamount
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _sumvatamount <> value Then
                    changed = True
                End If
                If changed Then
                    _sumvatamount = value
                    PropertyHasChanged("sumvatamount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Label produced by the SQL CASE over upper(IDENTIFICATION). 'I', 'O' and 'Z' in either
        ''' case give Input, Output and Zero. Any other code, or a NULL code from a missing
        ''' C_VATTABLE row, gives Unknown.
        ''' </summary>
        <DataMember()> Public Overridable Property vat_type As String
            Get
                Return _vat_type
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' String.Equals is case-sensitive and ordinal, so changing only the case, as in
                ' "abc" to "ABC", still counts as a change and raises the event.
                If value Is Nothing Then
                    If _vat_type IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vat_type) Then
                    changed = True
                End If
                If changed Then
                    _vat_type = value
                    PropertyHasChanged("vat_type")
                End If
            End Set
        End Property

        ''' <summary>
        ''' For an input levy code (is_levy 1 and IDENTIFICATION 'I') this is abs(sum of vatamount).
        ''' Otherwise it is abs(sum of VATAMOUNT) plus abs(sum of credit minus debit). For example,
        ''' a VAT total of 15 and a net of 100 give 115. A VAT total of -15 and a net of -100 also
        ''' give 115.
        ''' </summary>
        <DataMember()> Public Overridable Property consideration As Decimal
            Get
                Return _consideration
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _consideration <> value Then
                    changed = True
                End If
                If changed Then
                    _consideration = value
                    PropertyHasChanged("consideration")
                End If
            End Set
        End Property

        ''' <summary>
        ''' After a SQL load this holds the literal from the select, not the gldetail column of the
        ''' same name. The WHERE clause requires that column to be NULL for every line counted.
        ''' </summary>
        <DataMember()> Public Overridable Property vatrekonno As Integer?
            Get
                Return _vatrekonno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                ' Same null-aware test as vatno, so going from Nothing to 0 raises the event: 0 is
                ' a value, not Nothing.
                If Not value.HasValue Then
                    If _vatrekonno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatrekonno) Then
                    changed = True
                End If
                If changed Then
                    _vatrekonno = value
                    PropertyHasChanged("vatrekonno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' C_VATTABLE.RATE. In vatcalced the SQL multiplies it directly with the net amount, so a
        ''' rate of 0.15 on a net credit of 100 gives 15.00. A group with no C_VATTABLE row has a
        ''' NULL rate here.
        ''' </summary>
        <DataMember()> Public Overridable Property vatrate As Decimal
            Get
                Return _vatrate
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _vatrate <> value Then
                    changed = True
                End If
                If changed Then
                    _vatrate = value
                    PropertyHasChanged("vatrate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Description of the VAT code from C_VATTABLE, not of the tax system, which is
        ''' tax_system_description. It is Nothing when the code has no C_VATTABLE row.
        ''' </summary>
        <DataMember()> Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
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
        ''' C_VATTABLE.RATE_PER as stored. The SQL only selects it and groups by it, and uses it in
        ''' no calculation.
        ''' </summary>
        <DataMember()> Public Overridable Property vatrateperc As Decimal
            Get
                Return _vatrateperc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _vatrateperc <> value Then
                    changed = True
                End If
                If changed Then
                    _vatrateperc = value
                    PropertyHasChanged("vatrateperc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' For an input levy code it sums vatamount. For every other code it sums credit minus
        ''' debit per line. For example, one line with credit 100 and one with debit 40 give 60.
        ''' </summary>
        <DataMember()> Public Overridable Property turnover As Decimal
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
        ''' Per line, a levy code takes vatamount as posted and any other code takes
        ''' round((credit-debit)*RATE, 2), then the lines are summed. Rounding happens before
        ''' summing, so two lines of net 0.03 at rate 0.15 give 0.00 each and 0.00 in total, not
        ''' 0.01. The levy test checks is_levy alone, while turnover and consideration also require
        ''' IDENTIFICATION 'I'.
        ''' </summary>
        <DataMember()> Public Overridable Property vatcalced As Decimal
            Get
                Return _vatcalced
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _vatcalced <> value Then
                    changed = True
                End If
                If changed Then
                    _vatcalced = value
                    PropertyHasChanged("vatcalced")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Per line, the recomputed tax (as in vatcalced) minus the posted VATAMOUNT rounded to two
        ''' places, then summed. For example, credit 100 at rate 0.15 with 14.50 posted gives 15.00
        ''' - 14.50 = 0.50. For a levy code the first term is the raw vatamount, so only sub-cent
        ''' residue remains: 3.004 gives 0.004.
        ''' </summary>
        <DataMember()> Public Overridable Property vatdiff As Decimal
            Get
                Return _vatdiff
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _vatdiff <> value Then
                    changed = True
                End If
                If changed Then
                    _vatdiff = value
                    PropertyHasChanged("vatdiff")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The raw IDENTIFICATION code as stored, without the upper-casing that the CASE behind
        ''' vat_type applies.
        ''' </summary>
        <DataMember()> Public Overridable Property vatidentcode As String
            Get
                Return _vatidentcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _vatidentcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatidentcode) Then
                    changed = True
                End If
                If changed Then
                    _vatidentcode = value
                    PropertyHasChanged("vatidentcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raw is_levy flag. The SQL treats only the value 1 as a levy, so NULL (no C_VATTABLE row)
        ''' or any other value follows the non-levy formulas.
        ''' </summary>
        <DataMember()> Public Overridable Property vat_is_levy As Int16?
            Get
                Return _vat_is_levy
            End Get
            Set(ByVal value As Int16?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _vat_is_levy.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vat_is_levy) Then
                    changed = True
                End If
                If changed Then
                    _vat_is_levy = value
                    PropertyHasChanged("vat_is_levy")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Reached through two LEFT JOINs, so it is Nothing when the VAT code has no C_VATTABLE row
        ''' or when its TAXSYSTEMNO matches no C_TAX_SYSTEM row.
        ''' </summary>
        <DataMember()> Public Overridable Property tax_system_description As String
            Get
                Return _tax_system_description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _tax_system_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_tax_system_description) Then
                    changed = True
                End If
                If changed Then
                    _tax_system_description = value
                    PropertyHasChanged("tax_system_description")
                End If
            End Set
        End Property



        ''' <summary>
        ''' Lists the 18 column names with their CLR types, in the same order and spelling as
        ''' _ToDictionary. The capacity of 18 matches the entry count. The names are lower case, but
        ''' several SQL aliases are not (DMS, CMD, SUMVATAMOUNT, VATrate), so any matching against
        ''' the query's columns has to ignore case.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Built anew on each call, so a caller can change the returned dictionary without
            ' affecting later calls.
            Dim dict As New Dictionary(Of String, Type)(18)

            dict("credits") = GetType(Decimal)
            dict("debits") = GetType(Decimal)
            dict("dms") = GetType(Decimal)
            dict("cmd") = GetType(Decimal)
            ' Nullable fields are listed under their Nullable types, the same as their backing
            ' fields, so the map shows which columns can be Nothing.
            dict("vatno") = GetType(Integer?)
            dict("sumvatamount") = GetType(Decimal)
            dict("vat_type") = GetType(String)
            dict("consideration") = GetType(Decimal)
            dict("vatrekonno") = GetType(Integer?)
            dict("vatrate") = GetType(Decimal)
            dict("description") = GetType(String)
            dict("vatrateperc") = GetType(Decimal)
            dict("turnover") = GetType(Decimal)
            dict("vatcalced") = GetType(Decimal)
            dict("vatdiff") = GetType(Decimal)
            dict("vatidentcode") = GetType(String)
            dict("vat_is_levy") = GetType(Int16?)
            dict("tax_system_description") = GetType(String)


            Return dict
        End Function

        ''' <summary>
        ''' Only keys that are present are applied. A missing key leaves its field as it was. Fields
        ''' are written directly, so loading raises no PropertyHasChanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            ' value is reused for every key. TryGetValue overwrites it on a hit, and each branch
            ' runs only on a hit, so nothing carries over from one key to the next.
            Dim value As Object = Nothing


            ' Keys are matched exactly as written here, in lower case, using whatever comparer the
            ' caller built dict with.
            If dict.TryGetValue("credits", value) Then
                If value Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal stores 0, so a NULL sum loads as 0 and can't
                    ' be told apart from a real zero. The same holds for every Decimal field
                    ' below.
                    Me._credits = Nothing
                Else
                    ' CType from Object goes through the VB runtime conversion, so a boxed Double
                    ' or a numeric string also loads. A non-numeric string throws
                    ' InvalidCastException, and every field after this one stays unassigned.
                    Me._credits = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("debits", value) Then
                If value Is DBNull.Value Then
                    Me._debits = Nothing
                Else
                    Me._debits = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("dms", value) Then
                If value Is DBNull.Value Then
                    Me._dms = Nothing
                Else
                    Me._dms = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("cmd", value) Then
                If value Is DBNull.Value Then
                    Me._cmd = Nothing
                Else
                    Me._cmd = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("vatno", value) Then
                If value Is DBNull.Value Then
                    ' For a nullable field, Nothing gives a Nullable with no value. This differs
                    ' from the Decimal fields, where Nothing stores 0.
                    Me._vatno = Nothing
                Else
                    ' Assigned from Object with no explicit CType. A boxed Integer or Nothing
                    ' converts to Integer? on assignment.
                    Me._vatno = value
                End If
            End If

            If dict.TryGetValue("sumvatamount", value) Then
                If value Is DBNull.Value Then
                    Me._sumvatamount = Nothing
                Else
                    Me._sumvatamount = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("vat_type", value) Then
                If value Is DBNull.Value Then
                    Me._vat_type = Nothing
                Else
                    ' CType to String also goes through the VB conversion, so a boxed number loads
                    ' as its text instead of failing.
                    Me._vat_type = CType(value, String)
                End If
            End If

            If dict.TryGetValue("consideration", value) Then
                If value Is DBNull.Value Then
                    Me._consideration = Nothing
                Else
                    Me._consideration = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("vatrekonno", value) Then
                If value Is DBNull.Value Then
                    Me._vatrekonno = Nothing
                Else
                    Me._vatrekonno = value
                End If
            End If

            If dict.TryGetValue("vatrate", value) Then
                If value Is DBNull.Value Then
                    Me._vatrate = Nothing
                Else
                    Me._vatrate = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("description", value) Then
                If value Is DBNull.Value Then
                    Me._description = Nothing
                Else
                    Me._description = CType(value, String)
                End If
            End If

            If dict.TryGetValue("vatrateperc", value) Then
                If value Is DBNull.Value Then
                    Me._vatrateperc = Nothing
                Else
                    Me._vatrateperc = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("turnover", value) Then
                If value Is DBNull.Value Then
                    Me._turnover = Nothing
                Else
                    Me._turnover = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("vatcalced", value) Then
                If value Is DBNull.Value Then
                    Me._vatcalced = Nothing
                Else
                    Me._vatcalced = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("vatdiff", value) Then
                If value Is DBNull.Value Then
                    Me._vatdiff = Nothing
                Else
                    Me._vatdiff = CType(value, Decimal)
                End If
            End If

            If dict.TryGetValue("vatidentcode", value) Then
                If value Is DBNull.Value Then
                    Me._vatidentcode = Nothing
                Else
                    Me._vatidentcode = CType(value, String)
                End If
            End If

            If dict.TryGetValue("vat_is_levy", value) Then
                If value Is DBNull.Value Then
                    Me._vat_is_levy = Nothing
                Else
                    ' Also converted implicitly from Object. The boxed value has to be convertible
                    ' to Int16.
                    Me._vat_is_levy = value
                End If
            End If

            If dict.TryGetValue("tax_system_description", value) Then
                If value Is DBNull.Value Then
                    Me._tax_system_description = Nothing
                Else
                    Me._tax_system_description = CType(value, String)
                End If
            End If


        End Sub

        ''' <summary>
        ''' Uses the same keys as _Fields. A nullable field with no value boxes to Nothing, not
        ''' DBNull, and _FromDictionary reads it back as Nothing through its non-DBNull branch.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' A new dictionary on each call, sized for the eighteen entries. Changing it does not
            ' touch the row.
            Dim dict As New Dictionary(Of String, Object)(18)


            ' Decimals are boxed as Decimal, so the CType in _FromDictionary reads them back
            ' exactly, scale included.
            dict("credits") = Me._credits
            dict("debits") = Me._debits
            dict("dms") = Me._dms
            dict("cmd") = Me._cmd
            dict("vatno") = Me._vatno
            dict("sumvatamount") = Me._sumvatamount
            dict("vat_type") = Me._vat_type
            dict("consideration") = Me._consideration
            dict("vatrekonno") = Me._vatrekonno
            dict("vatrate") = Me._vatrate
            dict("description") = Me._description
            dict("vatrateperc") = Me._vatrateperc
            dict("turnover") = Me._turnover
            dict("vatcalced") = Me._vatcalced
            dict("vatdiff") = Me._vatdiff
            dict("vatidentcode") = Me._vatidentcode
            dict("vat_is_levy") = Me._vat_is_levy
            dict("tax_system_description") = Me._tax_system_description

            Return dict
        End Function

        ''' <summary>
        ''' Columns absent from colidx are skipped and keep their current value. IsDBNull is checked
        ''' first because the typed getters throw on a NULL column, and each getter has to match the
        ''' type the provider returns for that column.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))

            ' i is reused for every column. As with value in _FromDictionary, it is read only
            ' after a successful TryGetValue.
            Dim i As Integer = 0

            If colidx.TryGetValue("credits", i) Then
                If reader.IsDBNull(i) Then
                    Me._credits = Nothing
                Else
                    ' Each field is assigned on its own. If a getter throws, the fields already
                    ' read keep their new values and the later ones keep their old ones.
                    Me._credits = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("debits", i) Then
                If reader.IsDBNull(i) Then
                    Me._debits = Nothing
                Else
                    Me._debits = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("dms", i) Then
                If reader.IsDBNull(i) Then
                    Me._dms = Nothing
                Else
                    Me._dms = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("cmd", i) Then
                If reader.IsDBNull(i) Then
                    Me._cmd = Nothing
                Else
                    Me._cmd = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("vatno", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatno = Nothing
                Else
                    ' GetInt32 throws if the provider returns vatno as any type other than a
                    ' 32-bit integer.
                    Me._vatno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("sumvatamount", i) Then
                If reader.IsDBNull(i) Then
                    Me._sumvatamount = Nothing
                Else
                    Me._sumvatamount = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("vat_type", i) Then
                If reader.IsDBNull(i) Then
                    Me._vat_type = Nothing
                Else
                    ' The CASE in the SQL always yields a string through its else branch, so after
                    ' a SQL load the IsDBNull branch is not taken for vat_type.
                    Me._vat_type = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("consideration", i) Then
                If reader.IsDBNull(i) Then
                    Me._consideration = Nothing
                Else
                    Me._consideration = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("vatrekonno", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatrekonno = Nothing
                Else
                    ' VATREKONNO is the literal 0 in the SQL, so after a read through this method
                    ' this is always 0, never Nothing.
                    Me._vatrekonno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("vatrate", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatrate = Nothing
                Else
                    Me._vatrate = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    Me._description = Nothing
                Else
                    Me._description = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("vatrateperc", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatrateperc = Nothing
                Else
                    Me._vatrateperc = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("turnover", i) Then
                If reader.IsDBNull(i) Then
                    Me._turnover = Nothing
                Else
                    Me._turnover = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("vatcalced", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatcalced = Nothing
                Else
                    Me._vatcalced = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("vatdiff", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatdiff = Nothing
                Else
                    Me._vatdiff = reader.GetDecimal(i)
                End If
            End If

            If colidx.TryGetValue("vatidentcode", i) Then
                If reader.IsDBNull(i) Then
                    Me._vatidentcode = Nothing
                Else
                    Me._vatidentcode = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("vat_is_levy", i) Then
                If reader.IsDBNull(i) Then
                    Me._vat_is_levy = Nothing
                Else
                    ' GetValue is used instead of a typed getter, so whatever numeric type the
                    ' provider returns for is_levy is converted to Int16? on assignment.
                    Me._vat_is_levy = reader.GetValue(i)
                End If
            End If

            If colidx.TryGetValue("tax_system_description", i) Then
                If reader.IsDBNull(i) Then
                    Me._tax_system_description = Nothing
                Else
                    Me._tax_system_description = reader.GetString(i)
                End If
            End If


        End Sub


        <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
            Get

                ' The INNER JOIN repeats a gldetail line once for each matching GL_VAT_DEFERRED
                ' row, so an auditno listed twice there doubles that line in every sum. The LEFT
                ' JOINs keep lines whose VAT code or tax system is missing, with NULL lookup
                ' columns. Every selected C_VATTABLE and C_TAX_SYSTEM column is also in GROUP BY,
                ' which lets those columns appear unaggregated. The consideration iif, outside
                ' sum(), depends on is_levy and IDENTIFICATION being grouped.
                Dim q = <sql><![CDATA[SELECT
  Sum(gldetail.CREDIT) as credits,
  Sum(gldetail.DEBIT) as debits,
  Sum(gldetail.DEBIT) - Sum(gldetail.CREDIT) AS DMS,
  Sum(gldetail.credit) - Sum(gldetail.debit) AS CMD,
  gldetail.VATNO as vatno,
  Sum(gldetail.VATAMOUNT) as SUMVATAMOUNT,
  
  case upper(C_VATTABLE.IDENTIFICATION)
         when 'I' then 'Input'
         when 'O' then 'Output'
         when 'Z' then 'Zero'
         else 'Unknown'
  end as VAT_TYPE,
   
          iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',
                         abs(sum(vatamount)),
                         abs(sum(gldetail.VATAMOUNT))+abs(sum(gldetail.credit-gldetail.debit))
                         )
                         
  as Consideration,
  0 as VATREKONNO,     
  C_VATTABLE.RATE as VATrate,
  C_VATTABLE.DESCRIPTION as DESCRIPTION,
  C_VATTABLE.RATE_PER  as VATratePerc,
  sum(  
    iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',                                                  
                         gldetail.vatamount,
                         gldetail.credit - gldetail.debit
                         )
    ) as turnover,
                   
    
  sum(
iif(C_VATTABLE.is_levy = 1,gldetail.vatamount,round( (gldetail.CREDIT-gldetail.DEBIT)*C_VATTABLE.RATE,2))
  ) as VATcalced,            
  sum(
  
iif(C_VATTABLE.is_levy = 1,gldetail.vatamount,round( (gldetail.CREDIT-gldetail.DEBIT)*C_VATTABLE.RATE,2))
  -  
  round(gldetail.VATAMOUNT,2)
  ) as VATdiff,
  C_VATTABLE.IDENTIFICATION as vatidentcode,
  C_VATTABLE.is_levy as vat_is_levy,
  C_TAX_SYSTEM.DESCRIPTION AS tax_system_description
  
FROM
  gldetail                                  
  inner join GL_VAT_DEFERRED on gldetail.auditno = GL_VAT_DEFERRED.AUDITNO
  LEFT JOIN C_VATTABLE ON gldetail.VATNO = C_VATTABLE.VATNO
  LEFT JOIN C_TAX_SYSTEM ON C_VATTABLE.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO    
WHERE
  gldetail.vatno is not null
  AND
  gldetail.VATREKONNO is null      
  AND
  gldetail.gldate <= @asofp
GROUP BY
  gldetail.VATNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,         
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION
]]></sql>
                ' The XML literal holds the SQL as CDATA, so quotes and '<' need no escaping.
                ' .Value returns only the text, without the sql element tags.
                Return q.Value
            End Get
        End Property

        ''' <summary>
        ''' Counts the rows the select would return, one per group. The inner query has to stay
        ''' word-for-word the same as __SQL_Select_All, or the count and the rows will drift apart.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
            Get

                ' Wrapping the grouped select as a derived table makes count(*) count groups
                ' rather than ledger lines. For example, 40 qualifying lines across 3 VAT codes
                ' count as 3. It uses the same @asofp placeholder, so it needs the same bound
                ' value for the count to match the rows.
                Dim q = <sql><![CDATA[SELECT count(*) FROM (SELECT
  Sum(gldetail.CREDIT) as credits,
  Sum(gldetail.DEBIT) as debits,
  Sum(gldetail.DEBIT) - Sum(gldetail.CREDIT) AS DMS,
  Sum(gldetail.credit) - Sum(gldetail.debit) AS CMD,
  gldetail.VATNO as vatno,
  Sum(gldetail.VATAMOUNT) as SUMVATAMOUNT,
  
  case upper(C_VATTABLE.IDENTIFICATION)
         when 'I' then 'Input'
         when 'O' then 'Output'
         when 'Z' then 'Zero'
         else 'Unknown'
  end as VAT_TYPE,
   
          iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',
                         abs(sum(vatamount)),
                         abs(sum(gldetail.VATAMOUNT))+abs(sum(gldetail.credit-gldetail.debit))
                         )
                         
  as Consideration,
  0 as VATREKONNO,     
  C_VATTABLE.RATE as VATrate,
  C_VATTABLE.DESCRIPTION as DESCRIPTION,
  C_VATTABLE.RATE_PER  as VATratePerc,
  sum(  
    iif(C_VATTABLE.is_levy = 1 and C_VATTABLE.IDENTIFICATION = 'I',                                                  
                         gldetail.vatamount,
                         gldetail.credit - gldetail.debit
                         )
    ) as turnover,
                   
    
  sum(
iif(C_VATTABLE.is_levy = 1,gldetail.vatamount,round( (gldetail.CREDIT-gldetail.DEBIT)*C_VATTABLE.RATE,2))
  ) as VATcalced,            
  sum(
  
iif(C_VATTABLE.is_levy = 1,gldetail.vatamount,round( (gldetail.CREDIT-gldetail.DEBIT)*C_VATTABLE.RATE,2))
  -  
  round(gldetail.VATAMOUNT,2)
  ) as VATdiff,
  C_VATTABLE.IDENTIFICATION as vatidentcode,
  C_VATTABLE.is_levy as vat_is_levy,
  C_TAX_SYSTEM.DESCRIPTION AS tax_system_description
  
FROM
  gldetail                                  
  inner join GL_VAT_DEFERRED on gldetail.auditno = GL_VAT_DEFERRED.AUDITNO
  LEFT JOIN C_VATTABLE ON gldetail.VATNO = C_VATTABLE.VATNO
  LEFT JOIN C_TAX_SYSTEM ON C_VATTABLE.TAXSYSTEMNO = C_TAX_SYSTEM.TAXSYSTEMNO    
WHERE
  gldetail.vatno is not null
  AND
  gldetail.VATREKONNO is null      
  AND
  gldetail.gldate <= @asofp
GROUP BY
  gldetail.VATNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,         
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION
)]]></sql>
                Return q.Value
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Query wrapper for gl_vat_summary_perbranch. It passes the cut-off date and the branch in as
    ''' named parameters.
    ''' </summary>
    Public Class gl_vat_summary_perbranch_qry
        Inherits MelreDorQuery(Of gl_vat_summary_perbranch)

        ''' <summary>
        ''' ddx goes straight to the base constructor. asofp and branchno then become the only
        ''' entries this constructor leaves in _query_parameters.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, asofp As Date?, branchno As Integer?)
            MyBase.New(ddx)
            ' Assigned after MyBase.New, so it replaces any value the base constructor set. What
            ' the flag changes is decided in MelreDorQuery.
            Me._readonly_fast_mode = True

            ' The parameters are cleared before adding, so nothing already in _query_parameters is
            ' carried into this query.
            _query_parameters.Clear()

            ' Parameter names are given without '@' and must match the placeholders in the row
            ' type's SQL, such as @asofp. Both values may be Nothing, and they are added as given.
            _query_parameters.Add("asofp", asofp)

            _query_parameters.Add("branchno", branchno)

        End Sub

    End Class


End Namespace
