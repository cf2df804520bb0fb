' Holds one result row of a grouped SQL query that totals gl_summary_day amounts per VAT code for
' one branch up to a given date, with rate, type and description columns taken from C_VATTABLE and
' C_TAX_SYSTEM. __SQL_Select_All supplies the query text and __SQL_Count_All counts its groups,
' and both need @asofp and @branchno bound by the caller. Rows are filled by _FromSQLReader or
' _FromDictionary, which write the backing fields directly, and _ToDictionary turns a row back
' into a name-keyed map. Within this class, only the property setters call PropertyHasChanged.
' _Fields lists the column names and types that the loaders and the dictionary form share.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Linq
Imports System.Data


Namespace Queries

''' <summary>
''' Row type for the per-branch VAT summary. Each instance is one VAT code group returned by
''' __SQL_Select_All. It maps to no table and has no key, so instances are results to read, not
''' records to save.
''' </summary>
Public Class gl_vat_summary_perbranch
Inherits DDBaseGeneric(Of gl_vat_summary_perbranch)
    
#Region "Query Object Properties"

#Region "Base methods and properties. These are common to all files and form the glue that allows the object to work. There is nothing specific here to this object"

    ''' <summary>
    ''' IgnoreDataMember leaves this and the other double-underscore members out when the row is
    ''' serialized, so only the DataMember properties below carry data.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMemberAttribute()>
    Public ReadOnly Property __qhash() As String
        Get
            Return "d5e5bffb4e710f8ec71e87dedf6e169e524345f0"
        End Get
    End Property
   
    
    <Runtime.Serialization.IgnoreDataMemberAttribute()>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' Nothing here marks the row as query-only. Its data comes from __SQL_Select_All, not
            ' from a table.
            Return Nothing
        End Get
    End Property
    
    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value, so any key assigned
    ''' here is lost.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMemberAttribute()>
    Public Overrides Property __primarykey() As Object
    Get
        Return Nothing
    End Get
    Set(value As Object)
    End Set
    End Property
    
    <Runtime.Serialization.IgnoreDataMemberAttribute()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Empty because no key column exists to name.
            Return ""
        End Get
    End Property
    
    ''' <summary>
    ''' The empty constructor leaves every Decimal field at 0 and every nullable and String field at
    ''' Nothing until a loader or a setter fills it.
    ''' </summary>
    Sub New()
    End Sub
    
#End Region

    ''' <summary>
    ''' Loaded from the credits column, the SUM of gl_summary_day.CREDIT over the group's rows.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property credits() As Decimal
        Get
            Return Me._credits
        End Get
        Set(value As Decimal)
            ' The change event is raised only when the value differs. Decimal equality ignores
            ' scale, so assigning 1.00 over 1.0 is not a change, and the stored 1.0 keeps its
            ' scale. The other Decimal setters follow the same rule.
            Dim hasChanged As Boolean = False
            If (Not Me._credits = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._credits = value
                PropertyHasChanged("credits")
            End If
        End Set
    End Property
    Private _credits As Decimal

    ''' <summary>
    ''' Loaded from the SUM of gl_summary_day.DEBIT for the group, and used with credits to give dms
    ''' and cmd.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property debits() As Decimal
        Get
            Return Me._debits
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._debits = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._debits = value
                PropertyHasChanged("debits")
            End If
        End Set
    End Property
    Private _debits As Decimal

    ''' <summary>
    ''' Loaded from the DMS column, debits minus credits. For example, debits 40 and credits 100
    ''' give -60. If either sum is NULL, the difference is NULL and loads as 0 even when the other
    ''' total is nonzero.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property dms() As Decimal
        Get
            Return Me._dms
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._dms = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._dms = value
                PropertyHasChanged("dms")
            End If
        End Set
    End Property
    Private _dms As Decimal

    ''' <summary>
    ''' Loaded from the CMD column, credits minus debits. Because it comes from the same two sums as
    ''' dms, it is the negation of dms for the same row: debits 40 and credits 100 give 60.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property cmd() As Decimal
        Get
            Return Me._cmd
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._cmd = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._cmd = value
                PropertyHasChanged("cmd")
            End If
        End Set
    End Property
    Private _cmd As Decimal

    ''' <summary>
    ''' Grouping key from gl_summary_day.VATNO. The query's WHERE excludes NULL VATNO, so a row
    ''' loaded from that query has a value here, unlike a row built by hand.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatno() As Integer?
        Get
            Return Me._vatno
        End Get
        Set(value As Integer?)
            Dim hasChanged As Boolean = False
            ' Nothing over Nothing is no change. Nothing over a value, or any differing value,
            ' raises the event. The other nullable setters behave the same way.
            If (Not value.HasValue) Then
                If Me._vatno.HasValue Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._vatno)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatno = value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property
    Private _vatno As Integer?

    ''' <summary>
    ''' Raw SUM of VATAMOUNT as posted, with no rounding. vatdiff compares the computed VAT against
    ''' VATAMOUNT only after rounding each posting to 2 places.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property sumvatamount() As Decimal
        Get
            Return Me._sumvatamount
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._sumvatamount = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._sumvatamount = value
                PropertyHasChanged("sumvatamount")
            End If
        End Set
    End Property
    Private _sumvatamount As Decimal

    ''' <summary>
    ''' The query maps IDENTIFICATION through upper(), so 'i' or 'I' gives "Input", 'O' gives
    ''' "Output" and 'Z' gives "Zero". Anything else gives "Unknown", including NULL when no
    ''' C_VATTABLE row matches.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vat_type() As String
        Get
            Return Me._vat_type
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' The String comparison is ordinal and case-sensitive, so "input" replacing "Input"
            ' counts as a change. The same holds for every String setter here.
            If (value Is Nothing) Then
                If Not Me._vat_type Is Nothing Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._vat_type)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vat_type = value
                PropertyHasChanged("vat_type")
            End If
        End Set
    End Property
    Private _vat_type As String

    ''' <summary>
    ''' For a levy input code (is_levy 1 and IDENTIFICATION 'I') the value is abs of the summed VAT.
    ''' Otherwise it is abs(summed VAT) plus abs(summed credit minus debit): VAT -15 and net 100
    ''' give 15 + 100 = 115. abs is applied after summing, so opposite signs within the group cancel
    ''' first.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property consideration() As Decimal
        Get
            Return Me._consideration
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._consideration = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._consideration = value
                PropertyHasChanged("consideration")
            End If
        End Set
    End Property
    Private _consideration As Decimal

    ''' <summary>
    ''' The query selects the constant 0 for this column, so loaded rows carry 0, not Nothing. The
    ''' WHERE clause keeps only postings whose own VATREKONNO is NULL.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatrekonno() As Integer?
        Get
            Return Me._vatrekonno
        End Get
        Set(value As Integer?)
            Dim hasChanged As Boolean = False
            If (Not value.HasValue) Then
                If Me._vatrekonno.HasValue Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._vatrekonno)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatrekonno = value
                PropertyHasChanged("vatrekonno")
            End If
        End Set
    End Property
    Private _vatrekonno As Integer?

    ''' <summary>
    ''' C_VATTABLE.RATE, used as a multiplier in vatcalced: a rate of 0.15 on a net of 100 gives
    ''' 15.00. It is NULL when the VAT code has no C_VATTABLE row, and loads as 0 in that case.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatrate() As Decimal
        Get
            Return Me._vatrate
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._vatrate = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatrate = value
                PropertyHasChanged("vatrate")
            End If
        End Set
    End Property
    Private _vatrate As Decimal

    ''' <summary>
    ''' C_VATTABLE.DESCRIPTION. It is Nothing when the LEFT JOIN finds no C_VATTABLE row for the VAT
    ''' code.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property description() As String
        Get
            Return Me._description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not Me._description Is Nothing Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._description)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String

    ''' <summary>
    ''' C_VATTABLE.RATE_PER, taken as stored. The query does no arithmetic with it, unlike vatrate.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatrateperc() As Decimal
        Get
            Return Me._vatrateperc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._vatrateperc = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatrateperc = value
                PropertyHasChanged("vatrateperc")
            End If
        End Set
    End Property
    Private _vatrateperc As Decimal

    ''' <summary>
    ''' Summed posting by posting. Levy input codes contribute VATAMOUNT and all other codes
    ''' contribute credit minus debit. A levy code whose IDENTIFICATION is not 'I' takes the
    ''' credit-minus-debit branch here but the VATAMOUNT branch in vatcalced.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property turnover() As Decimal
        Get
            Return Me._turnover
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._turnover = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._turnover = value
                PropertyHasChanged("turnover")
            End If
        End Set
    End Property
    Private _turnover As Decimal

    ''' <summary>
    ''' For is_levy 1 each posting contributes its VATAMOUNT. Otherwise each posting's net times
    ''' RATE is rounded to 2 places before summing. Two postings of net 0.03 at rate 0.15 each give
    ''' round(0.0045, 2) = 0.00, for a total of 0.00, whereas rounding the combined 0.009 would give
    ''' 0.01.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatcalced() As Decimal
        Get
            Return Me._vatcalced
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._vatcalced = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatcalced = value
                PropertyHasChanged("vatcalced")
            End If
        End Set
    End Property
    Private _vatcalced As Decimal

    ''' <summary>
    ''' For each posting, the vatcalced term minus VATAMOUNT rounded to 2 places, then summed. Net
    ''' 100 at rate 0.15 with VATAMOUNT 14.999 gives 15.00 - 15.00 = 0, and with 14.90 gives 0.10.
    ''' For levy codes each term is VATAMOUNT - round(VATAMOUNT, 2), which is nonzero only when VAT
    ''' was posted with more than 2 decimals: 12.344 gives 0.004.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatdiff() As Decimal
        Get
            Return Me._vatdiff
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If (Not Me._vatdiff = value) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatdiff = value
                PropertyHasChanged("vatdiff")
            End If
        End Set
    End Property
    Private _vatdiff As Decimal

    ''' <summary>
    ''' The raw C_VATTABLE.IDENTIFICATION value, before the mapping that produces vat_type.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatidentcode() As String
        Get
            Return Me._vatidentcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not Me._vatidentcode Is Nothing Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._vatidentcode)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vatidentcode = value
                PropertyHasChanged("vatidentcode")
            End If
        End Set
    End Property
    Private _vatidentcode As String

    ''' <summary>
    ''' C_VATTABLE.is_levy. The query branches on the value 1 only, so any other value, or NULL,
    ''' takes the non-levy arithmetic in turnover, vatcalced, vatdiff and consideration.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vat_is_levy() As Int16?
        Get
            Return Me._vat_is_levy
        End Get
        Set(value As Int16?)
            Dim hasChanged As Boolean = False
            If (Not value.HasValue) Then
                If Me._vat_is_levy.HasValue Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._vat_is_levy)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._vat_is_levy = value
                PropertyHasChanged("vat_is_levy")
            End If
        End Set
    End Property
    Private _vat_is_levy As Int16?

    ''' <summary>
    ''' Reached through two LEFT JOINs, so it is Nothing when either the VAT code or its TAXSYSTEMNO
    ''' finds no match.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property tax_system_description() As String
        Get
            Return Me._tax_system_description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not Me._tax_system_description Is Nothing Then
                    hasChanged = True
                End If
            ElseIf (Not value.Equals(Me._tax_system_description)) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._tax_system_description = value
                PropertyHasChanged("tax_system_description")
            End If
        End Set
    End Property
    Private _tax_system_description As String
   
  
  
#Region "Fields, serialization and dataread"

    
    ''' <summary>
    ''' Names and types of the 18 result columns. Each key must match a property name and the key
    ''' used in _FromDictionary, _ToDictionary and _FromSQLReader. A column added to the query needs
    ''' an entry in all four.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String,Type)
        ' A new dictionary is built on each call, so a caller may change the result without
        ' affecting later calls. The capacity of 18 equals the number of entries added.
        Dim _fieldsDict As New Dictionary(Of String,Type)(18)
        _fieldsDict("credits") = GetType(Decimal)
       _fieldsDict("debits") = GetType(Decimal)
       _fieldsDict("dms") = GetType(Decimal)
       _fieldsDict("cmd") = GetType(Decimal)
       _fieldsDict("vatno") = GetType(Integer?)
       _fieldsDict("sumvatamount") = GetType(Decimal)
       _fieldsDict("vat_type") = GetType(String)
       _fieldsDict("consideration") = GetType(Decimal)
       _fieldsDict("vatrekonno") = GetType(Integer?)
       _fieldsDict("vatrate") = GetType(Decimal)
       _fieldsDict("description") = GetType(String)
       _fieldsDict("vatrateperc") = GetType(Decimal)
       _fieldsDict("turnover") = GetType(Decimal)
       _fieldsDict("vatcalced") = GetType(Decimal)
       _fieldsDict("vatdiff") = GetType(Decimal)
       _fieldsDict("vatidentcode") = GetType(String)
       _fieldsDict("vat_is_levy") = GetType(Int16?)
       _fieldsDict("tax_system_description") = GetType(String)

        Return _fieldsDict
    End Function

    
    ''' <summary>
    ''' Keys absent from dict leave their field as it was. Present keys are written straight to the
    ''' backing fields, so loading never raises PropertyHasChanged. CDec, CStr and CType throw if a
    ''' value cannot be converted.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' tmp is reused for every lookup. Each assignment from it sits inside the True branch of
        ' its own TryGetValue, so a value left over from an earlier key is never written to the
        ' wrong field.
        Dim tmp As Object = Nothing

        If dict.TryGetValue("credits", tmp) Then
            ' DBNull becomes Nothing, which for a Decimal field is 0, here and below. A NULL sum
            ' therefore loads the same as a real zero total. Integer?, Int16? and String fields
            ' keep Nothing.
            If tmp Is DBNull.Value Then
                Me._credits = Nothing
            Else
                Me._credits = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("debits", tmp) Then
            If tmp Is DBNull.Value Then
                Me._debits = Nothing
            Else
                Me._debits = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("dms", tmp) Then
            If tmp Is DBNull.Value Then
                Me._dms = Nothing
            Else
                Me._dms = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("cmd", tmp) Then
            If tmp Is DBNull.Value Then
                Me._cmd = Nothing
            Else
                Me._cmd = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("vatno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatno = Nothing
            Else
                Me._vatno = CType(tmp, Integer?)
            End If
        End If

        If dict.TryGetValue("sumvatamount", tmp) Then
            If tmp Is DBNull.Value Then
                Me._sumvatamount = Nothing
            Else
                Me._sumvatamount = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("vat_type", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vat_type = Nothing
            Else
                Me._vat_type = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("consideration", tmp) Then
            If tmp Is DBNull.Value Then
                Me._consideration = Nothing
            Else
                Me._consideration = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("vatrekonno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatrekonno = Nothing
            Else
                Me._vatrekonno = CType(tmp, Integer?)
            End If
        End If

        If dict.TryGetValue("vatrate", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatrate = Nothing
            Else
                Me._vatrate = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("description", tmp) Then
            If tmp Is DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("vatrateperc", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatrateperc = Nothing
            Else
                Me._vatrateperc = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("turnover", tmp) Then
            If tmp Is DBNull.Value Then
                Me._turnover = Nothing
            Else
                Me._turnover = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("vatcalced", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatcalced = Nothing
            Else
                Me._vatcalced = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("vatdiff", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatdiff = Nothing
            Else
                Me._vatdiff = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("vatidentcode", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vatidentcode = Nothing
            Else
                Me._vatidentcode = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("vat_is_levy", tmp) Then
            If tmp Is DBNull.Value Then
                Me._vat_is_levy = Nothing
            Else
                Me._vat_is_levy = CType(tmp, Int16?)
            End If
        End If

        If dict.TryGetValue("tax_system_description", tmp) Then
            If tmp Is DBNull.Value Then
                Me._tax_system_description = Nothing
            Else
                Me._tax_system_description = CStr(tmp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decimal entries always come out as numbers, never Nothing, even when the column was NULL.
    ''' Integer?, Int16? and String entries may be Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Nullable fields are boxed into the dictionary. An Integer? or Int16? without a value
        ' becomes Nothing, and one with a value becomes the boxed number itself.
        Dim _dict As New Dictionary(Of String, Object)(18)
        _dict("credits") = Me._credits
       _dict("debits") = Me._debits
       _dict("dms") = Me._dms
       _dict("cmd") = Me._cmd
       _dict("vatno") = Me._vatno
       _dict("sumvatamount") = Me._sumvatamount
       _dict("vat_type") = Me._vat_type
       _dict("consideration") = Me._consideration
       _dict("vatrekonno") = Me._vatrekonno
       _dict("vatrate") = Me._vatrate
       _dict("description") = Me._description
       _dict("vatrateperc") = Me._vatrateperc
       _dict("turnover") = Me._turnover
       _dict("vatcalced") = Me._vatcalced
       _dict("vatdiff") = Me._vatdiff
       _dict("vatidentcode") = Me._vatidentcode
       _dict("vat_is_levy") = Me._vat_is_levy
       _dict("tax_system_description") = Me._tax_system_description

        Return _dict
    End Function
    
    ''' <summary>
    ''' colidx maps a column name to its reader ordinal, and a name it lacks leaves that field
    ''' unchanged. As in _FromDictionary, a NULL Decimal column becomes 0 and fields are set without
    ''' change events.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader,colidx As Dictionary(Of String, Integer))
            ' tmp holds the column ordinal taken from colidx, not from reader.GetOrdinal. The
            ' caller must therefore build colidx against the same result set the reader is
            ' positioned on.
            Dim tmp As Integer = 0

            ' Each column except vat_is_levy is read with the typed getter matching its _Fields
            ' type, rather than through the CDec, CStr and CType conversions used in
            ' _FromDictionary.
            If colidx.TryGetValue("credits", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._credits = Nothing
                Else
                    Me._credits = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("debits", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._debits = Nothing
                Else
                    Me._debits = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("dms", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._dms = Nothing
                Else
                    Me._dms = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("cmd", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._cmd = Nothing
                Else
                    Me._cmd = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("vatno", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatno = Nothing
                Else
                    Me._vatno = reader.GetInt32(tmp)
                End If
            End If

            If colidx.TryGetValue("sumvatamount", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._sumvatamount = Nothing
                Else
                    Me._sumvatamount = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("vat_type", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vat_type = Nothing
                Else
                    Me._vat_type = reader.GetString(tmp)
                End If
            End If

            If colidx.TryGetValue("consideration", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._consideration = Nothing
                Else
                    Me._consideration = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("vatrekonno", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatrekonno = Nothing
                Else
                    Me._vatrekonno = reader.GetInt32(tmp)
                End If
            End If

            If colidx.TryGetValue("vatrate", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatrate = Nothing
                Else
                    Me._vatrate = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("description", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._description = Nothing
                Else
                    Me._description = reader.GetString(tmp)
                End If
            End If

            If colidx.TryGetValue("vatrateperc", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatrateperc = Nothing
                Else
                    Me._vatrateperc = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("turnover", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._turnover = Nothing
                Else
                    Me._turnover = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("vatcalced", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatcalced = Nothing
                Else
                    Me._vatcalced = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("vatdiff", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatdiff = Nothing
                Else
                    Me._vatdiff = reader.GetDecimal(tmp)
                End If
            End If

            If colidx.TryGetValue("vatidentcode", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vatidentcode = Nothing
                Else
                    Me._vatidentcode = reader.GetString(tmp)
                End If
            End If

            If colidx.TryGetValue("vat_is_levy", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._vat_is_levy = Nothing
                Else
                    ' vat_is_levy alone is read with GetValue and converted with CType, rather
                    ' than with a typed getter such as GetInt16.
                    Me._vat_is_levy = CType(reader.GetValue(tmp), Int16?)
                End If
            End If

            If colidx.TryGetValue("tax_system_description", tmp) Then
                If reader.IsDBNull(tmp) Then
                    Me._tax_system_description = Nothing
                Else
                    Me._tax_system_description = reader.GetString(tmp)
                End If
            End If
    End Sub

#End Region

    <Runtime.Serialization.IgnoreDataMemberAttribute()>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Example: a non-levy output code at RATE 0.15 with postings credit 100 / VATAMOUNT
            ' 15.00 and credit 40 / VATAMOUNT 6.01. This gives credits 140, debits 0, DMS -140,
            ' CMD 140, SUMVATAMOUNT 21.01, turnover 140, VATcalced 15.00 + 6.00 = 21.00, VATdiff
            ' (15.00 - 15.00) + (6.00 - 6.01) = -0.01 and Consideration 21.01 + 140 = 161.01. The
            ' two lines beginning with -- are SQL comments and do not run.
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
  0 as VATREKONNO,     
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
  AND
  gl_summary_day.VATREKONNO is null
  AND
  gl_summary_day.gldate <= @asofp
  AND
  gl_summary_day.BRANCHNO = @branchno
GROUP BY
  gl_summary_day.VATNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,         
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION

               
]]></sql>.Value
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMemberAttribute()>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Wraps the same SELECT and counts its groups, giving 0 when nothing matches. It must
            ' stay identical to __SQL_Select_All, or the count and the rows will disagree.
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
  0 as VATREKONNO,     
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
  AND
  gl_summary_day.VATREKONNO is null
  AND
  gl_summary_day.gldate <= @asofp
  AND
  gl_summary_day.BRANCHNO = @branchno
GROUP BY
  gl_summary_day.VATNO,
  C_VATTABLE.RATE,
  C_VATTABLE.DESCRIPTION,
  C_VATTABLE.RATE_PER,         
  C_VATTABLE.IDENTIFICATION,
  C_VATTABLE.is_levy,
  C_TAX_SYSTEM.DESCRIPTION

               
)]]></sql>.Value
        End Get
    End Property

#End Region

End Class

End Namespace
