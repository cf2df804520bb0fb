' Holds one row of a timeclock query that joins each timeclock entry to the employee's code, the
' approver's code and the employee's branch name, and adds a computed total of the three hour
' columns. A row is filled either from an open data reader by _FromSQLReader, which uses a map
' from column name to ordinal, or from a name-to-value dictionary by _FromDictionary.
' _ToDictionary returns the same fields under the same names. Both loaders write the backing
' fields directly and skip any name they are not given. The public setters raise
' PropertyHasChanged only when the new value really differs from the stored one. The two SQL text
' properties hold the select and count statements whose columns these fields mirror.
Imports System.Runtime.Serialization
Imports System.Text.Json.Serialization
Imports melredor.Interfaces
Namespace Queries
''' <summary>
''' Passes itself as the base class's type argument, so generic members inherited from DDBaseGeneric
''' are typed to this row class.
''' </summary>
Public Class employee_timeclock_lookup
    Inherits DDBaseGeneric(Of employee_timeclock_lookup)

    ''' <summary>
    ''' One backing field per select column, in column order. Nullable fields keep SQL NULL as "no
    ''' value". The Decimal and Boolean fields cannot hold NULL, so the loaders turn DBNull into 0
    ''' or False for them.
    ''' </summary>
    Private _timeclockno As System.Nullable(Of Int64)
    Private _server_idno As System.Nullable(Of Integer)
    Private _server_pk As System.Nullable(Of Int64)
    Private _employeeno As System.Nullable(Of Int64)
    Private _clock_in As System.Nullable(Of Date)
    Private _clock_out As System.Nullable(Of Date)
    ''' <summary>
    ''' hours_worked is a plain Decimal, so a NULL column loads as 0. After loading, a row with no
    ''' recorded hours looks the same as a row with zero hours.
    ''' </summary>
    Private _hours_worked As Decimal
    Private _overtime_worked As Decimal
    Private _nighthours_worked As Decimal
    Private _is_publicholiday As Boolean
    Private _is_complete As Boolean
    Private _approved As Boolean
    Private _approvedbyno As System.Nullable(Of Int64)
    ''' <summary>
    ''' note stays Nothing when the column is NULL. An empty string is a separate value and counts
    ''' as a change in the setter.
    ''' </summary>
    Private _note As String
    Private _payamount As Decimal
    Private _c_modified As System.Nullable(Of Date)
    Private _c_created As System.Nullable(Of Date)
    Private _c_version As System.Nullable(Of Int64)
    Private _c_hash As String
    ''' <summary>
    ''' The three string fields below come from left joins. Each is Nothing when the matching
    ''' employee, approver or branch row is absent, even though the timeclock row itself exists.
    ''' </summary>
    Private _empcode As String
    Private _approvedby_empcode As String
    Private _emp_branch_name As String
    ''' <summary>
    ''' total_hours is computed by the query, not by this class. With hours 7.5, night hours NULL
    ''' and overtime 1.25 it loads as 8.75. Changing hours_worked in code does not update it until
    ''' the row is read again.
    ''' </summary>
    Private _total_hours As Decimal

    ''' <summary>
    ''' A fixed string that is the same for every instance. JsonIgnore and IgnoreDataMember keep it,
    ''' and the other double-underscore members, out of serialized output.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "bde090cf8c0b1bded5710773b96beee443bb628e"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for the table name. Together with the empty key column name and the key
    ''' property, this ties the row to no single table and no key column.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always yields Nothing, and assigning a value has no effect.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Empty string, not Nothing, for the key column name.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Every Nullable setter in this class follows the same change test. Unset over unset raises
    ''' nothing. Unset over 5 is a change. 5 over 5 is not a change. 6 over 5 is a change.
    ''' </summary>
    <DataMember>
    Public Overridable Property timeclockno As System.Nullable(Of Int64)
        Get
            Return _timeclockno
        End Get
        Set(value As System.Nullable(Of Int64))
            ' The flag collects the outcome of the comparison, so the field is written and the
            ' event raised in one place, and only when needed.
            Dim a As Boolean = False
            ' The new value is checked for being unset first, so an unset value is never compared
            ' to the stored one through Equals.
            If Not value.HasValue Then
                If _timeclockno.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_timeclockno) Then
                a = True
            End If
            ' The field is stored before the notification is raised, so a listener that reads the
            ' property sees the new value.
            If a Then
                _timeclockno = value
                PropertyHasChanged("timeclockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the only key-like field typed Integer instead of Int64. Values above
    ''' Integer.MaxValue cannot be stored here.
    ''' </summary>
    <DataMember>
    Public Overridable Property server_idno As System.Nullable(Of Integer)
        Get
            Return _server_idno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _server_idno.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_server_idno) Then
                a = True
            End If
            If a Then
                _server_idno = value
                PropertyHasChanged("server_idno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compares the boxed stored value. When the stored value is unset, Equals returns False and
    ''' any set value counts as a change.
    ''' </summary>
    <DataMember>
    Public Overridable Property server_pk As System.Nullable(Of Int64)
        Get
            Return _server_pk
        End Get
        Set(value As System.Nullable(Of Int64))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _server_pk.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_server_pk) Then
                a = True
            End If
            If a Then
                _server_pk = value
                PropertyHasChanged("server_pk")
            End If
        End Set
    End Property

    ''' <summary>
    ''' employeeno is the column the query joins to the employee table to fill empcode and
    ''' emp_branch_name. Setting it in code does not reload those two fields.
    ''' </summary>
    <DataMember>
    Public Overridable Property employeeno As System.Nullable(Of Int64)
        Get
            Return _employeeno
        End Get
        Set(value As System.Nullable(Of Int64))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _employeeno.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_employeeno) Then
                a = True
            End If
            If a Then
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date equality compares ticks only and ignores DateTimeKind. A value that differs from the
    ''' stored one only in Kind is treated as unchanged, and the old Kind is kept.
    ''' </summary>
    <DataMember>
    Public Overridable Property clock_in As System.Nullable(Of Date)
        Get
            Return _clock_in
        End Get
        Set(value As System.Nullable(Of Date))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _clock_in.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_clock_in) Then
                a = True
            End If
            If a Then
                _clock_in = value
                PropertyHasChanged("clock_in")
            End If
        End Set
    End Property

    ''' <summary>
    ''' clock_out may stay unset while clock_in is set. Nothing here checks that clock_out comes
    ''' after clock_in.
    ''' </summary>
    <DataMember>
    Public Overridable Property clock_out As System.Nullable(Of Date)
        Get
            Return _clock_out
        End Get
        Set(value As System.Nullable(Of Date))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _clock_out.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_clock_out) Then
                a = True
            End If
            If a Then
                _clock_out = value
                PropertyHasChanged("clock_out")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Decimal setters compare by numeric value with &lt;&gt;. Setting 1.00 over a stored 1.0
    ''' raises no event and keeps the old scale, so 1.0 is what serializes afterward.
    ''' </summary>
    <DataMember>
    Public Overridable Property hours_worked As Decimal
        Get
            Return _hours_worked
        End Get
        Set(value As Decimal)
            Dim a As Boolean = False
            ' Plain Decimal has no unset state, so a single comparison is enough, unlike the
            ' Nullable setters.
            If _hours_worked <> value Then
                a = True
            End If
            If a Then
                _hours_worked = value
                PropertyHasChanged("hours_worked")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property overtime_worked As Decimal
        Get
            Return _overtime_worked
        End Get
        Set(value As Decimal)
            Dim a As Boolean = False
            If _overtime_worked <> value Then
                a = True
            End If
            If a Then
                _overtime_worked = value
                PropertyHasChanged("overtime_worked")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property nighthours_worked As Decimal
        Get
            Return _nighthours_worked
        End Get
        Set(value As Decimal)
            Dim a As Boolean = False
            If _nighthours_worked <> value Then
                a = True
            End If
            If a Then
                _nighthours_worked = value
                PropertyHasChanged("nighthours_worked")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Boolean setters raise an event only on a flip between True and False. Assigning the
    ''' current value again raises nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property is_publicholiday As Boolean
        Get
            Return _is_publicholiday
        End Get
        Set(value As Boolean)
            Dim a As Boolean = False
            If _is_publicholiday <> value Then
                a = True
            End If
            If a Then
                _is_publicholiday = value
                PropertyHasChanged("is_publicholiday")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property is_complete As Boolean
        Get
            Return _is_complete
        End Get
        Set(value As Boolean)
            Dim a As Boolean = False
            If _is_complete <> value Then
                a = True
            End If
            If a Then
                _is_complete = value
                PropertyHasChanged("is_complete")
            End If
        End Set
    End Property

    ''' <summary>
    ''' approved and approvedbyno are independent fields. Setting one does not change or clear the
    ''' other.
    ''' </summary>
    <DataMember>
    Public Overridable Property approved As Boolean
        Get
            Return _approved
        End Get
        Set(value As Boolean)
            Dim a As Boolean = False
            If _approved <> value Then
                a = True
            End If
            If a Then
                _approved = value
                PropertyHasChanged("approved")
            End If
        End Set
    End Property

    ''' <summary>
    ''' approvedbyno is the column the query joins to a second copy of the employee table to fill
    ''' approvedby_empcode.
    ''' </summary>
    <DataMember>
    Public Overridable Property approvedbyno As System.Nullable(Of Int64)
        Get
            Return _approvedbyno
        End Get
        Set(value As System.Nullable(Of Int64))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _approvedbyno.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_approvedbyno) Then
                a = True
            End If
            If a Then
                _approvedbyno = value
                PropertyHasChanged("approvedbyno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' String.Equals here is ordinal and case-sensitive. Setting "Late" over "late" raises an
    ''' event, and so does setting "" over Nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim a As Boolean = False
            ' When the value is Nothing it is checked first, so Equals is never called on a null
            ' reference.
            If value Is Nothing Then
                If _note IsNot Nothing Then
                    a = True
                End If
            ElseIf Not value.Equals(_note) Then
                a = True
            End If
            If a Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' payamount is loaded as given. Nothing in this class derives it from the hour fields.
    ''' </summary>
    <DataMember>
    Public Overridable Property payamount As Decimal
        Get
            Return _payamount
        End Get
        Set(value As Decimal)
            Dim a As Boolean = False
            If _payamount <> value Then
                a = True
            End If
            If a Then
                _payamount = value
                PropertyHasChanged("payamount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' c_modified and c_created are ordinary settable fields. Nothing in this class stamps them
    ''' when other properties change.
    ''' </summary>
    <DataMember>
    Public Overridable Property c_modified As System.Nullable(Of Date)
        Get
            Return _c_modified
        End Get
        Set(value As System.Nullable(Of Date))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _c_modified.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_c_modified) Then
                a = True
            End If
            If a Then
                _c_modified = value
                PropertyHasChanged("c_modified")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property c_created As System.Nullable(Of Date)
        Get
            Return _c_created
        End Get
        Set(value As System.Nullable(Of Date))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _c_created.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_c_created) Then
                a = True
            End If
            If a Then
                _c_created = value
                PropertyHasChanged("c_created")
            End If
        End Set
    End Property

    ''' <summary>
    ''' c_version raises PropertyHasChanged like any other field. This class neither increments it
    ''' nor checks it.
    ''' </summary>
    <DataMember>
    Public Overridable Property c_version As System.Nullable(Of Int64)
        Get
            Return _c_version
        End Get
        Set(value As System.Nullable(Of Int64))
            Dim a As Boolean = False
            If Not value.HasValue Then
                If _c_version.HasValue Then
                    a = True
                End If
            ElseIf Not value.Equals(_c_version) Then
                a = True
            End If
            If a Then
                _c_version = value
                PropertyHasChanged("c_version")
            End If
        End Set
    End Property

    ''' <summary>
    ''' c_hash is stored and compared as an opaque string.
    ''' </summary>
    <DataMember>
    Public Overridable Property c_hash As String
        Get
            Return _c_hash
        End Get
        Set(value As String)
            Dim a As Boolean = False
            If value Is Nothing Then
                If _c_hash IsNot Nothing Then
                    a = True
                End If
            ElseIf Not value.Equals(_c_hash) Then
                a = True
            End If
            If a Then
                _c_hash = value
                PropertyHasChanged("c_hash")
            End If
        End Set
    End Property

    ''' <summary>
    ''' empcode is filled by the join. Writing it here changes only this object, not the employee
    ''' record.
    ''' </summary>
    <DataMember>
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            Dim a As Boolean = False
            If value Is Nothing Then
                If _empcode IsNot Nothing Then
                    a = True
                End If
            ElseIf Not value.Equals(_empcode) Then
                a = True
            End If
            If a Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property approvedby_empcode As String
        Get
            Return _approvedby_empcode
        End Get
        Set(value As String)
            Dim a As Boolean = False
            If value Is Nothing Then
                If _approvedby_empcode IsNot Nothing Then
                    a = True
                End If
            ElseIf Not value.Equals(_approvedby_empcode) Then
                a = True
            End If
            If a Then
                _approvedby_empcode = value
                PropertyHasChanged("approvedby_empcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' emp_branch_name is Nothing either when the employee has no branch or when the employee row
    ''' itself is missing.
    ''' </summary>
    <DataMember>
    Public Overridable Property emp_branch_name As String
        Get
            Return _emp_branch_name
        End Get
        Set(value As String)
            Dim a As Boolean = False
            If value Is Nothing Then
                If _emp_branch_name IsNot Nothing Then
                    a = True
                End If
            ElseIf Not value.Equals(_emp_branch_name) Then
                a = True
            End If
            If a Then
                _emp_branch_name = value
                PropertyHasChanged("emp_branch_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any value, including one that does not equal the sum of the three hour
    ''' fields.
    ''' </summary>
    <DataMember>
    Public Overridable Property total_hours As Decimal
        Get
            Return _total_hours
        End Get
        Set(value As Decimal)
            Dim a As Boolean = False
            If _total_hours <> value Then
                a = True
            End If
            If a Then
                _total_hours = value
                PropertyHasChanged("total_hours")
            End If
        End Set
    End Property

    Public ReadOnly Property IDString As String
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Lists each column name with its .NET type, in the same order as the fields. Dictionary.Add
    ''' throws on a repeated key, so each name may appear only once.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim n As New Dictionary(Of String, Type)
        ' A Nullable type in this list marks a column that can come back unset. Decimal, Boolean
        ' and String do not carry that marker.
        n.Add("timeclockno", GetType(System.Nullable(Of Int64)))
        n.Add("server_idno", GetType(System.Nullable(Of Integer)))
        n.Add("server_pk", GetType(System.Nullable(Of Int64)))
        n.Add("employeeno", GetType(System.Nullable(Of Int64)))
        n.Add("clock_in", GetType(System.Nullable(Of Date)))
        n.Add("clock_out", GetType(System.Nullable(Of Date)))
        n.Add("hours_worked", GetType(Decimal))
        n.Add("overtime_worked", GetType(Decimal))
        n.Add("nighthours_worked", GetType(Decimal))
        n.Add("is_publicholiday", GetType(Boolean))
        n.Add("is_complete", GetType(Boolean))
        n.Add("approved", GetType(Boolean))
        n.Add("approvedbyno", GetType(System.Nullable(Of Int64)))
        n.Add("note", GetType(String))
        n.Add("payamount", GetType(Decimal))
        n.Add("c_modified", GetType(System.Nullable(Of Date)))
        n.Add("c_created", GetType(System.Nullable(Of Date)))
        n.Add("c_version", GetType(System.Nullable(Of Int64)))
        n.Add("c_hash", GetType(String))
        n.Add("empcode", GetType(String))
        n.Add("approvedby_empcode", GetType(String))
        n.Add("emp_branch_name", GetType(String))
        n.Add("total_hours", GetType(Decimal))
        Return n
    End Function


    ''' <summary>
    ''' Only keys present in the dictionary are applied. A dictionary that holds just "note" updates
    ''' note and leaves every other field as it was.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' v is reused for every lookup. TryGetValue overwrites it on each call, so a value from
        ' one key cannot carry over into the next assignment.
        Dim v As Object = Nothing
        ' Assigning the Object to a typed field relies on runtime conversion. A value that cannot
        ' convert to the field's type throws, and the fields already assigned above it keep their
        ' new values.
        If dict.TryGetValue("timeclockno", v) Then
            ' Only DBNull.Value is treated as SQL NULL here. A key mapped to Nothing also ends up
            ' unset for Nullable fields, but through the assignment in the Else branch.
            If v Is DBNull.Value Then
                Me._timeclockno = Nothing
            Else
                ' _FromDictionary writes the backing fields directly, so loading a row raises no
                ' PropertyHasChanged. Dates are taken as given here, without the DateTimeKind.Local
                ' marking _FromSQLReader applies.
                Me._timeclockno = v
            End If
        End If
        If dict.TryGetValue("server_idno", v) Then
            If v Is DBNull.Value Then
                Me._server_idno = Nothing
            Else
                Me._server_idno = v
            End If
        End If
        If dict.TryGetValue("server_pk", v) Then
            If v Is DBNull.Value Then
                Me._server_pk = Nothing
            Else
                Me._server_pk = v
            End If
        End If
        If dict.TryGetValue("employeeno", v) Then
            If v Is DBNull.Value Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = v
            End If
        End If
        ' Both clock fields take the DateTime exactly as it arrives in the dictionary, with
        ' whatever Kind it already has.
        If dict.TryGetValue("clock_in", v) Then
            If v Is DBNull.Value Then
                Me._clock_in = Nothing
            Else
                Me._clock_in = v
            End If
        End If
        If dict.TryGetValue("clock_out", v) Then
            If v Is DBNull.Value Then
                Me._clock_out = Nothing
            Else
                Me._clock_out = v
            End If
        End If
        ' For the Decimal fields, assigning Nothing stores 0, so DBNull here yields 0.
        If dict.TryGetValue("hours_worked", v) Then
            If v Is DBNull.Value Then
                Me._hours_worked = Nothing
            Else
                Me._hours_worked = v
            End If
        End If
        If dict.TryGetValue("overtime_worked", v) Then
            If v Is DBNull.Value Then
                Me._overtime_worked = Nothing
            Else
                Me._overtime_worked = v
            End If
        End If
        If dict.TryGetValue("nighthours_worked", v) Then
            If v Is DBNull.Value Then
                Me._nighthours_worked = Nothing
            Else
                Me._nighthours_worked = v
            End If
        End If
        ' For the Boolean fields, DBNull becomes False, so a NULL flag reads the same as an
        ' explicit False.
        If dict.TryGetValue("is_publicholiday", v) Then
            If v Is DBNull.Value Then
                Me._is_publicholiday = False
            Else
                Me._is_publicholiday = v
            End If
        End If
        If dict.TryGetValue("is_complete", v) Then
            If v Is DBNull.Value Then
                Me._is_complete = False
            Else
                Me._is_complete = v
            End If
        End If
        If dict.TryGetValue("approved", v) Then
            If v Is DBNull.Value Then
                Me._approved = False
            Else
                Me._approved = v
            End If
        End If
        If dict.TryGetValue("approvedbyno", v) Then
            If v Is DBNull.Value Then
                Me._approvedbyno = Nothing
            Else
                Me._approvedbyno = v
            End If
        End If
        ' A string value is stored as given. A non-string value goes through runtime conversion to
        ' String.
        If dict.TryGetValue("note", v) Then
            If v Is DBNull.Value Then
                Me._note = Nothing
            Else
                Me._note = v
            End If
        End If
        If dict.TryGetValue("payamount", v) Then
            If v Is DBNull.Value Then
                Me._payamount = Nothing
            Else
                Me._payamount = v
            End If
        End If
        If dict.TryGetValue("c_modified", v) Then
            If v Is DBNull.Value Then
                Me._c_modified = Nothing
            Else
                Me._c_modified = v
            End If
        End If
        If dict.TryGetValue("c_created", v) Then
            If v Is DBNull.Value Then
                Me._c_created = Nothing
            Else
                Me._c_created = v
            End If
        End If
        If dict.TryGetValue("c_version", v) Then
            If v Is DBNull.Value Then
                Me._c_version = Nothing
            Else
                Me._c_version = v
            End If
        End If
        If dict.TryGetValue("c_hash", v) Then
            If v Is DBNull.Value Then
                Me._c_hash = Nothing
            Else
                Me._c_hash = v
            End If
        End If
        If dict.TryGetValue("empcode", v) Then
            If v Is DBNull.Value Then
                Me._empcode = Nothing
            Else
                Me._empcode = v
            End If
        End If
        If dict.TryGetValue("approvedby_empcode", v) Then
            If v Is DBNull.Value Then
                Me._approvedby_empcode = Nothing
            Else
                Me._approvedby_empcode = v
            End If
        End If
        If dict.TryGetValue("emp_branch_name", v) Then
            If v Is DBNull.Value Then
                Me._emp_branch_name = Nothing
            Else
                Me._emp_branch_name = v
            End If
        End If
        ' total_hours is accepted from the dictionary like any other field, with no check against
        ' the three hour values.
        If dict.TryGetValue("total_hours", v) Then
            If v Is DBNull.Value Then
                Me._total_hours = Nothing
            Else
                Me._total_hours = v
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key names as _FromDictionary, so passing this output back to _FromDictionary
    ''' restores every field.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim n As New Dictionary(Of String, Object)
        ' An unset Nullable boxes to Nothing, not DBNull.Value. A null in this output therefore
        ' shows up as Nothing, and the Decimal and Boolean entries are always actual values.
        n.Add("timeclockno", _timeclockno)
        n.Add("server_idno", _server_idno)
        n.Add("server_pk", _server_pk)
        n.Add("employeeno", _employeeno)
        n.Add("clock_in", _clock_in)
        n.Add("clock_out", _clock_out)
        n.Add("hours_worked", _hours_worked)
        n.Add("overtime_worked", _overtime_worked)
        n.Add("nighthours_worked", _nighthours_worked)
        n.Add("is_publicholiday", _is_publicholiday)
        n.Add("is_complete", _is_complete)
        n.Add("approved", _approved)
        n.Add("approvedbyno", _approvedbyno)
        n.Add("note", _note)
        n.Add("payamount", _payamount)
        ' Dates are returned with their current Kind. Rows loaded through _FromSQLReader carry
        ' Local here.
        n.Add("c_modified", _c_modified)
        n.Add("c_created", _c_created)
        n.Add("c_version", _c_version)
        n.Add("c_hash", _c_hash)
        n.Add("empcode", _empcode)
        n.Add("approvedby_empcode", _approvedby_empcode)
        n.Add("emp_branch_name", _emp_branch_name)
        n.Add("total_hours", _total_hours)
        Return n
    End Function

    ''' <summary>
    ''' colidx maps lower-case column names to reader ordinals. Any field whose name is missing from
    ''' the map is skipped, so a narrower select fills only part of the row. Like _FromDictionary,
    ''' this writes the fields directly without raising events.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        ' The assignment casts the reader to FbDataReader, so any other IDataReader implementation
        ' fails here before a single field is read.
        Dim fbreader As FirebirdSql.Data.FirebirdClient.FbDataReader = reader


        ' idx is overwritten by each successful lookup. It is used only inside the branch where
        ' the name was found.
        If colidx.TryGetValue("timeclockno", idx) Then
            ' IsDBNull is tested before each typed getter because those getters throw on a NULL
            ' column.
            If reader.IsDBNull(idx) Then
                Me._timeclockno = Nothing
            Else
                Me._timeclockno = reader.GetInt64(idx)
            End If
        End If
        If colidx.TryGetValue("server_idno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._server_idno = Nothing
            Else
                ' GetValue returns whatever type the provider chooses, and runtime conversion then
                ' narrows it to Integer. A value outside the Integer range throws.
                Me._server_idno = reader.GetValue(idx)
            End If
        End If
        If colidx.TryGetValue("server_pk", idx) Then
            If reader.IsDBNull(idx) Then
                Me._server_pk = Nothing
            Else
                Me._server_pk = reader.GetInt64(idx)
            End If
        End If
        If colidx.TryGetValue("employeeno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = reader.GetInt64(idx)
            End If
        End If
        If colidx.TryGetValue("clock_in", idx) Then
            If reader.IsDBNull(idx) Then
                Me._clock_in = Nothing
            Else
                ' The stored local time is kept and only marked as Local, so a stored 08:00 reads
                ' as 08:00 on any machine. clock_out, c_modified and c_created go through the same
                ' step.
                Me._clock_in = Date.SpecifyKind(reader.GetDateTime(idx), DateTimeKind.Local)
            End If
        End If
        If colidx.TryGetValue("clock_out", idx) Then
            If reader.IsDBNull(idx) Then
                Me._clock_out = Nothing
            Else
                Me._clock_out = Date.SpecifyKind(reader.GetDateTime(idx), DateTimeKind.Local)
            End If
        End If
        ' GetDecimal requires a column the provider can return as Decimal, and a NULL column
        ' becomes 0 as in the dictionary path.
        If colidx.TryGetValue("hours_worked", idx) Then
            If reader.IsDBNull(idx) Then
                Me._hours_worked = Nothing
            Else
                Me._hours_worked = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("overtime_worked", idx) Then
            If reader.IsDBNull(idx) Then
                Me._overtime_worked = Nothing
            Else
                Me._overtime_worked = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("nighthours_worked", idx) Then
            If reader.IsDBNull(idx) Then
                Me._nighthours_worked = Nothing
            Else
                Me._nighthours_worked = reader.GetDecimal(idx)
            End If
        End If
        ' GetBoolean requires the column to come back as a boolean type. NULL maps to False.
        If colidx.TryGetValue("is_publicholiday", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_publicholiday = False
            Else
                Me._is_publicholiday = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_complete", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_complete = False
            Else
                Me._is_complete = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("approved", idx) Then
            If reader.IsDBNull(idx) Then
                Me._approved = False
            Else
                Me._approved = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("approvedbyno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._approvedbyno = Nothing
            Else
                Me._approvedbyno = reader.GetInt64(idx)
            End If
        End If
        ' GetString is used for every text column. A NULL note stays Nothing and does not become
        ' "".
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                Me._note = Nothing
            Else
                Me._note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("payamount", idx) Then
            If reader.IsDBNull(idx) Then
                Me._payamount = Nothing
            Else
                Me._payamount = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("c_modified", idx) Then
            If reader.IsDBNull(idx) Then
                Me._c_modified = Nothing
            Else
                Me._c_modified = Date.SpecifyKind(reader.GetDateTime(idx), DateTimeKind.Local)
            End If
        End If
        If colidx.TryGetValue("c_created", idx) Then
            If reader.IsDBNull(idx) Then
                Me._c_created = Nothing
            Else
                Me._c_created = Date.SpecifyKind(reader.GetDateTime(idx), DateTimeKind.Local)
            End If
        End If
        If colidx.TryGetValue("c_version", idx) Then
            If reader.IsDBNull(idx) Then
                Me._c_version = Nothing
            Else
                Me._c_version = reader.GetInt64(idx)
            End If
        End If
        If colidx.TryGetValue("c_hash", idx) Then
            If reader.IsDBNull(idx) Then
                Me._c_hash = Nothing
            Else
                Me._c_hash = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empcode = Nothing
            Else
                Me._empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("approvedby_empcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._approvedby_empcode = Nothing
            Else
                Me._approvedby_empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("emp_branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._emp_branch_name = Nothing
            Else
                Me._emp_branch_name = reader.GetString(idx)
            End If
        End If
        ' The computed column is read by name like a real column, so the select must keep the
        ' alias total_hours.
        If colidx.TryGetValue("total_hours", idx) Then
            If reader.IsDBNull(idx) Then
                Me._total_hours = Nothing
            Else
                Me._total_hours = reader.GetDecimal(idx)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every timeclock row is kept even without a matching employee, approver or branch, because
    ''' all three joins are left joins. The employee table is joined twice, and the second copy is
    ''' aliased approvedbyemp so the approver's code does not collide with the employee's.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Each hour column is wrapped in coalesce so a single NULL does not make the whole sum
            ' NULL. Hours 8, night hours NULL and overtime 2 give 10 instead of NULL. The text
            ' ends with a space, so any text appended directly after it stays a separate token.
            Return "select 
Emp_Timeclock.*,
EMPLOYEES.EMPCODE,
approvedbyemp.empcode as approvedby_empcode,
C_BRANCHES.BRANCH_NAME as emp_branch_name,
(coalesce(hours_worked,0)+coalesce(nighthours_worked,0)+coalesce(overtime_worked,0)) as total_hours 
from 
Emp_Timeclock
left join EMPLOYEES on (Emp_Timeclock.EMPLOYEENO = EMPLOYEES.EMPNO)
left join employees approvedbyemp on (Emp_Timeclock.APPROVEDBYNO = approvedbyemp.EMPNO)
left join C_BRANCHES on (EMPLOYEES.BRANCHNO = C_BRANCHES.BRANCHNO) "
        End Get
    End Property

    ''' <summary>
    ''' Wraps the same select as a derived table, so the count matches the number of rows the select
    ''' returns after the joins.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The inner select must be kept identical to the one in __SQL_Select_All. If the two
            ' drift apart, the count and the returned rows can disagree.
            Return "SELECT count(*) FROM (select 
Emp_Timeclock.*,
EMPLOYEES.EMPCODE,
approvedbyemp.empcode as approvedby_empcode,
C_BRANCHES.BRANCH_NAME as emp_branch_name,
(coalesce(hours_worked,0)+coalesce(nighthours_worked,0)+coalesce(overtime_worked,0)) as total_hours 
from 
Emp_Timeclock
left join EMPLOYEES on (Emp_Timeclock.EMPLOYEENO = EMPLOYEES.EMPNO)
left join employees approvedbyemp on (Emp_Timeclock.APPROVEDBYNO = approvedbyemp.EMPNO)
left join C_BRANCHES on (EMPLOYEES.BRANCHNO = C_BRANCHES.BRANCHNO) )"
        End Get
    End Property
End Class
End Namespace
