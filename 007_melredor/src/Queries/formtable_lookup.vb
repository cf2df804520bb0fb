' Holds one row of a read-only lookup that joins the form table with its settings, user links and
' employees, grouping per form and combining employee codes into one text value. Rows are loaded
' either from a data reader, through a map of column names to ordinals, or from a name/value
' dictionary. Both loaders write the backing fields directly, so they raise no change
' notifications. Only the public property setters call PropertyHasChanged. _ToDictionary exports
' the same keys the dictionary loader reads. The class returns no table name and no primary key,
' and its saving region is empty.
Imports System.Text
Imports melredor.Utils

Namespace Queries

''' <summary>
''' Each property name matches a column name or alias in __SQL_Select_All, which is how the fill
''' methods find their values.
''' </summary>
Public Class formtable_lookup
Inherits DDBaseGeneric(Of formtable_lookup)

    ''' <summary>
    ''' Returns a fixed identifier string unchanged. IgnoreDataMember keeps it, like the other
    ''' double-underscore members, out of serialized output.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            Return "dd9b3b2261c9f8b029264399f4ad2403a933ab7a"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing because the row comes from a multi-table join, not from one table.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reading always yields Nothing and the setter discards its value, so assigning a key has no
    ''' effect.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    #Region "Properties"

    ''' <summary>
    ''' Nullable form number; an empty value is a real state the setter tracks separately from any
    ''' number.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property formno As Integer?
        Get
            Return _formno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            ' For an empty new value, a change is reported only if a number was stored. For
            ' example, setting Nothing over 5 notifies, but Nothing over Nothing does not.
            If Not value.HasValue Then
                If _formno.HasValue Then changed = True
            Else
                ' Nullable Equals compares the wrapped numbers, so setting 5 while 5 is stored
                ' raises no notification.
                If Not value.Equals(_formno) Then changed = True
            End If
            If changed Then
                _formno = value
                PropertyHasChanged("formno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written directly by the fill methods, which bypass the setter and therefore the
    ''' notification.
    ''' </summary>
    Private _formno As Integer?

    ''' <summary>
    ''' String setter pattern shared by the text properties below: Nothing is tested first, because
    ''' calling Equals on a Nothing value would throw.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property formname As String
        Get
            Return _formname
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _formname IsNot Nothing Then changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so changing "abc" to "ABC" counts
                ' as a change and notifies.
                If Not value.Equals(_formname) Then changed = True
            End If
            If changed Then
                _formname = value
                PropertyHasChanged("formname")
            End If
        End Set
    End Property
    Private _formname As String

    ''' <summary>
    ''' Named exactly after the GROUIP column, because the fill methods look values up by this
    ''' spelling.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property grouip As String
        Get
            Return _grouip
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _grouip IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_grouip) Then changed = True
            End If
            If changed Then
                _grouip = value
                PropertyHasChanged("grouip")
            End If
        End Set
    End Property
    Private _grouip As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property help_topic As String
        Get
            Return _help_topic
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _help_topic IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_help_topic) Then changed = True
            End If
            If changed Then
                _help_topic = value
                PropertyHasChanged("help_topic")
            End If
        End Set
    End Property
    Private _help_topic As String

    ''' <summary>
    ''' Filled from C_FORMTABLE.NOTE, which the query aliases so it does not collide with the
    ''' settings table's NOTE column.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property formtable_note As String
        Get
            Return _formtable_note
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _formtable_note IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_formtable_note) Then changed = True
            End If
            If changed Then
                _formtable_note = value
                PropertyHasChanged("formtable_note")
            End If
        End Set
    End Property
    Private _formtable_note As String

    ''' <summary>
    ''' Comes from C_FORMTABLE_SETTING through a LEFT JOIN. Forms without a settings row get a
    ''' database null here, which the loaders turn into Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property setting_note As String
        Get
            Return _setting_note
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _setting_note IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_setting_note) Then changed = True
            End If
            If changed Then
                _setting_note = value
                PropertyHasChanged("setting_note")
            End If
        End Set
    End Property
    Private _setting_note As String

    ''' <summary>
    ''' Also from the LEFT-joined settings table, so it can be Nothing for forms that have no
    ''' settings row.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property schedule As String
        Get
            Return _schedule
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _schedule IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_schedule) Then changed = True
            End If
            If changed Then
                _schedule = value
                PropertyHasChanged("schedule")
            End If
        End Set
    End Property
    Private _schedule As String

    ''' <summary>
    ''' Holds the list() aggregate over EMPLOYEES.EMPCODE for all user rows grouped with the form,
    ''' as a single string rather than a collection.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property employee_list As String
        Get
            Return _employee_list
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _employee_list IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_employee_list) Then changed = True
            End If
            If changed Then
                _employee_list = value
                PropertyHasChanged("employee_list")
            End If
        End Set
    End Property
    Private _employee_list As String

    ''' <summary>
    ''' Plain Boolean, not nullable, so a missing settings row cannot be told apart from an explicit
    ''' False after loading.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property checked As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            ' Value comparison. Assigning the same flag again does not notify.
            If Not _checked = value Then changed = True
            If changed Then
                _checked = value
                PropertyHasChanged("checked")
            End If
        End Set
    End Property
    Private _checked As Boolean

    ''' <summary>
    ''' Plain Date, not nullable. A database null is stored as Date's default value, so callers must
    ''' treat that default as "no date".
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property checked_dt As Date
        Get
            Return _checked_dt
        End Get
        Set(ByVal value As Date)
            Dim changed As Boolean = False
            If Not _checked_dt = value Then changed = True
            If changed Then
                _checked_dt = value
                PropertyHasChanged("checked_dt")
            End If
        End Set
    End Property
    Private _checked_dt As Date
    #End Region

    #Region "Fields"

    ''' <summary>
    ''' Maps each column key to its CLR type. The ten keys match those used by _FromDictionary,
    ''' _ToDictionary and _FromSQLReader, so a renamed column must change in all four places.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(10)
        fields("formno") = GetType(Integer?)
        fields("formname") = GetType(String)
        fields("grouip") = GetType(String)
        fields("help_topic") = GetType(String)
        fields("formtable_note") = GetType(String)
        fields("setting_note") = GetType(String)
        fields("schedule") = GetType(String)
        fields("employee_list") = GetType(String)
        fields("checked") = GetType(Boolean)
        fields("checked_dt") = GetType(Date)
        Return fields
    End Function

    #End Region

    #Region "Fill Methods"

        ''' <summary>
        ''' Copies values by key into the backing fields. A missing key leaves the current field
        ''' value in place, and DBNull clears the field. Assigning from Object relies on late-bound
        ''' conversion, so a value of an incompatible type throws at runtime.
        ''' </summary>
        Overrides Sub _FromDictionary(dict as Dictionary(of String, Object), Optional sanitize as Boolean = False)
            ' Reused for every lookup. TryGetValue overwrites it each time, so a stale value from
            ' an earlier key is never assigned.
            Dim value As Object = Nothing

            If dict.TryGetValue("formno", value) Then
                If value Is DBNull.Value Then
                    _formno = Nothing
                Else
                    _formno = value
                End If
            End If

            If dict.TryGetValue("formname", value) Then
                If value Is DBNull.Value Then
                    _formname = Nothing
                Else
                    _formname = value
                End If
            End If

            If dict.TryGetValue("grouip", value) Then
                If value Is DBNull.Value Then
                    _grouip = Nothing
                Else
                    _grouip = value
                End If
            End If

            If dict.TryGetValue("help_topic", value) Then
                If value Is DBNull.Value Then
                    _help_topic = Nothing
                Else
                    _help_topic = value
                End If
            End If

            If dict.TryGetValue("formtable_note", value) Then
                If value Is DBNull.Value Then
                    _formtable_note = Nothing
                Else
                    _formtable_note = value
                End If
            End If

            If dict.TryGetValue("setting_note", value) Then
                If value Is DBNull.Value Then
                    _setting_note = Nothing
                Else
                    _setting_note = value
                End If
            End If

            If dict.TryGetValue("schedule", value) Then
                If value Is DBNull.Value Then
                    _schedule = Nothing
                Else
                    _schedule = value
                End If
            End If

            If dict.TryGetValue("employee_list", value) Then
                If value Is DBNull.Value Then
                    _employee_list = Nothing
                Else
                    _employee_list = value
                End If
            End If

            ' DBNull maps to False, because the Boolean field cannot hold a null.
            If dict.TryGetValue("checked", value) Then
                If value Is DBNull.Value Then
                    _checked = False
                Else
                    _checked = value
                End If
            End If

            If dict.TryGetValue("checked_dt", value) Then
                If value Is DBNull.Value Then
                    ' Nothing assigned to a Date gives Date's default value, not a null.
                    _checked_dt = Nothing
                Else
                    _checked_dt = value
                End If
            End If

        End Sub

        ''' <summary>
        ''' Exports the backing fields under the same keys _FromDictionary reads, so passing the
        ''' result back restores the same field values. An empty formno boxes to Nothing rather than
        ''' DBNull, and checked_dt is always present, even when it holds the default date.
        ''' </summary>
        Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(10)
            dict("formno") = _formno
            dict("formname") = _formname
            dict("grouip") = _grouip
            dict("help_topic") = _help_topic
            dict("formtable_note") = _formtable_note
            dict("setting_note") = _setting_note
            dict("schedule") = _schedule
            dict("employee_list") = _employee_list
            dict("checked") = _checked
            dict("checked_dt") = _checked_dt

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps property names to reader ordinals. A name that is absent from the map is
        ''' skipped and its field keeps its previous value. The typed getters do no conversion here,
        ''' so the column types must already match what each getter reads.
        ''' </summary>
        Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx as Integer = 0

            ' TryGetValue overwrites idx on success. Reuse across columns is therefore safe,
            ' because idx is only read after a successful lookup.
            If colidx.TryGetValue("formno", idx) Then
                If reader.IsDBNull(idx) Then
                    _formno = Nothing
                Else
                    _formno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("formname", idx) Then
                If reader.IsDBNull(idx) Then
                    _formname = Nothing
                Else
                    _formname = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("grouip", idx) Then
                If reader.IsDBNull(idx) Then
                    _grouip = Nothing
                Else
                    _grouip = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("help_topic", idx) Then
                If reader.IsDBNull(idx) Then
                    _help_topic = Nothing
                Else
                    _help_topic = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("formtable_note", idx) Then
                If reader.IsDBNull(idx) Then
                    _formtable_note = Nothing
                Else
                    _formtable_note = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("setting_note", idx) Then
                If reader.IsDBNull(idx) Then
                    _setting_note = Nothing
                Else
                    _setting_note = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("schedule", idx) Then
                If reader.IsDBNull(idx) Then
                    _schedule = Nothing
                Else
                    _schedule = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("employee_list", idx) Then
                If reader.IsDBNull(idx) Then
                    _employee_list = Nothing
                Else
                    _employee_list = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("checked", idx) Then
                If reader.IsDBNull(idx) Then
                    ' Nothing assigned to a Boolean yields False, the same outcome as the DBNull
                    ' branch in _FromDictionary.
                    _checked = Nothing
                Else
                    _checked = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("checked_dt", idx) Then
                If reader.IsDBNull(idx) Then
                    _checked_dt = Nothing
                Else
                    _checked_dt = reader.GetDateTime(idx)
                End If
            End If

        End Sub

    #End Region

    #Region "Query Methods"

    ''' <summary>
    ''' Built fresh on every read. The text goes into a CDATA node and comes back through Value
    ''' unchanged. The GROUP BY lists every non-aggregated column, so each distinct combination of
    ''' form and settings values becomes one row. For example, a form with one settings row and two
    ''' linked users yields one row whose employee_list aggregates both employee codes.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' The element is only a carrier for the CDATA text. Its empty namespace and name do
            ' not appear in the returned string.
            Dim xelem As New XElement(XNamespace.Get("").GetName("sql"))
            xelem.Add(New XCData("SELECT" & ControlChars.Lf & "  C_FORMTABLE.FORMNO," & ControlChars.Lf & "  C_FORMTABLE.FORMNAME," & ControlChars.Lf & "  C_FORMTABLE.GROUIP," & ControlChars.Lf & "  C_FORMTABLE.HELP_TOPIC," & ControlChars.Lf & "  C_FORMTABLE.NOTE as formtable_note," & ControlChars.Lf & "  C_FORMTABLE_SETTING.NOTE as setting_note," & ControlChars.Lf & "  C_FORMTABLE_SETTING.SCHEDULE," & ControlChars.Lf & "  list(EMPLOYEES.EMPCODE) as employee_list," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED_DT  " & ControlChars.Lf & "FROM" & ControlChars.Lf & "  C_FORMTABLE" & ControlChars.Lf & "  LEFT JOIN C_FORMTABLE_SETTING ON C_FORMTABLE_SETTING.FORMNO = C_FORMTABLE.FORMNO" & ControlChars.Lf & "  LEFT JOIN C_FORMTABLE_USER ON C_FORMTABLE_USER.FORMNO = C_FORMTABLE.FORMNO" & ControlChars.Lf & "  LEFT JOIN EMPLOYEES ON C_FORMTABLE_USER.USERNO = EMPLOYEES.EMPNO" & ControlChars.Lf & "GROUP BY" & ControlChars.Lf & "  C_FORMTABLE_SETTING.NOTE," & ControlChars.Lf & "  C_FORMTABLE_SETTING.SCHEDULE," & ControlChars.Lf & "  C_FORMTABLE.FORMNO," & ControlChars.Lf & "  C_FORMTABLE.FORMNAME," & ControlChars.Lf & "  C_FORMTABLE.GROUIP," & ControlChars.Lf & "  C_FORMTABLE.HELP_TOPIC," & ControlChars.Lf & "  C_FORMTABLE.NOTE," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED_DT   " & ControlChars.Lf & "  "))
            ' Value returns the concatenated text content, which is just the SQL string added
            ' above.
            Return xelem.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows the select query returns by wrapping the same statement as a derived table.
    ''' The inner text must stay identical to __SQL_Select_All, or the count and the listed rows
    ''' will disagree.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim xelem As New XElement(XNamespace.Get("").GetName("sql"))
            ' The count is of grouped rows. A form joined to two distinct settings rows is counted
            ' twice, matching what the select returns.
            xelem.Add(New XCData("SELECT count(*) FROM (SELECT" & ControlChars.Lf & "  C_FORMTABLE.FORMNO," & ControlChars.Lf & "  C_FORMTABLE.FORMNAME," & ControlChars.Lf & "  C_FORMTABLE.GROUIP," & ControlChars.Lf & "  C_FORMTABLE.HELP_TOPIC," & ControlChars.Lf & "  C_FORMTABLE.NOTE as formtable_note," & ControlChars.Lf & "  C_FORMTABLE_SETTING.NOTE as setting_note," & ControlChars.Lf & "  C_FORMTABLE_SETTING.SCHEDULE," & ControlChars.Lf & "  list(EMPLOYEES.EMPCODE) as employee_list," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED_DT  " & ControlChars.Lf & "FROM" & ControlChars.Lf & "  C_FORMTABLE" & ControlChars.Lf & "  LEFT JOIN C_FORMTABLE_SETTING ON C_FORMTABLE_SETTING.FORMNO = C_FORMTABLE.FORMNO" & ControlChars.Lf & "  LEFT JOIN C_FORMTABLE_USER ON C_FORMTABLE_USER.FORMNO = C_FORMTABLE.FORMNO" & ControlChars.Lf & "  LEFT JOIN EMPLOYEES ON C_FORMTABLE_USER.USERNO = EMPLOYEES.EMPNO" & ControlChars.Lf & "GROUP BY" & ControlChars.Lf & "  C_FORMTABLE_SETTING.NOTE," & ControlChars.Lf & "  C_FORMTABLE_SETTING.SCHEDULE," & ControlChars.Lf & "  C_FORMTABLE.FORMNO," & ControlChars.Lf & "  C_FORMTABLE.FORMNAME," & ControlChars.Lf & "  C_FORMTABLE.GROUIP," & ControlChars.Lf & "  C_FORMTABLE.HELP_TOPIC," & ControlChars.Lf & "  C_FORMTABLE.NOTE," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED," & ControlChars.Lf & "  C_FORMTABLE_SETTING.CHECKED_DT   " & ControlChars.Lf & "  )"))
            Return xelem.Value
        End Get

    End Property

    #End Region

    #Region "Saving"

    #End Region

End Class

End Namespace
