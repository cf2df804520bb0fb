' Represents one row of a labour-booking report: the booking's own minutes and note, values copied
' from its employee, job detail line, job card, stock item and customer, and figures the query
' computes, such as hours, the worked-minus-booked difference, each booking's pro-rata share of
' its line total, and wages at the employee's rates. __SQL_Select_All holds the query text, and
' __SQL_Count_All counts the rows that query returns. _FromSQLReader fills an instance from one
' reader row, finding each column's ordinal by name in a map it is given. _FromDictionary and
' _ToDictionary move the same 46 values through a name-keyed dictionary, and _Fields lists those
' names with their .NET types. A field is loaded only under its own name, so a renamed property
' has to be renamed in every list and lookup together.
Imports System.Collections.Generic
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml.Linq

Namespace Queries
''' <summary>
''' Each row is one labour booking from JOBCARD_DETAIL_LABOUR, joined to its employee, job detail
''' line, job card, stock item and customer. The loaders write the backing fields directly, so
''' loading raises no PropertyHasChanged. Only the property setters raise it.
''' </summary>
Public Class jobcard_labour_lookup
	Inherits DDBaseGeneric(Of jobcard_labour_lookup)
    #Region "Constructors"
    #End Region

    #Region "Properties"
    ''' <summary>
    ''' Like the other __ members, this is kept out of data contract serialization, so only the
    ''' row's columns are serialized.
    ''' </summary>
    <IgnoreDataMember> _
    Public ReadOnly Property __qhash() As String
        Get
            ' The value is a literal. Nothing in this class computes it, so it stays the same
            ' whatever the query properties return or the instance holds.
            Return "22336f4e7ad6e4c9e36ed57cacbf6a9f7b90a7cf"
        End Get
    End Property
    ''' <summary>
    ''' The rows come from a join of several tables, so there is no single table to name.
    ''' </summary>
    <IgnoreDataMember> _
     Public Overrides ReadOnly Property __table() As String  
        Get
            Return Nothing
        End Get
     End Property

    ''' <summary>
    ''' No column of the join is treated as the row's key.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The setter discards what it is given, so reading __primarykey straight after
            ' assigning it still returns Nothing.
            Return Nothing
        End Get
        Set(ByVal value As Object)
            REM ignored.
        End Set
    End Property

    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' minutes_booked carries JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED as stored. The query derives
    ''' hours_booked, difference and both pro-rata totals from that column, but only when the row is
    ''' selected. Assigning minutes_booked afterwards leaves all four at their loaded values, so
    ''' code that edits it and needs the derived figures must set them too or reload the row.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property minutes_booked() As System.Decimal
        Get
            Return _minutes_booked
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            ' Decimal equality ignores trailing zeros, so assigning 1.50 over 1.5 is not a change.
            If _minutes_booked <> value Then
                changed = True
            End If
            If changed Then
                ' The field is written before PropertyHasChanged runs, so a handler that reads the
                ' property back during the notification sees the new value. Every setter in this
                ' class keeps that order, and swapping the two lines would hand handlers the old
                ' value.
                _minutes_booked = value
                ' The notification is raised only on a real change, so assigning the current value
                ' does not mark the object as changed.
                Me.PropertyHasChanged("minutes_booked")
            End If
        End Set
    End Property
    Private _minutes_booked As System.Decimal
    ''' <summary>
    ''' minutes_worked carries JOBCARD_DETAIL_LABOUR.MINUTES_WORKED. The query derives hours_worked,
    ''' difference and wages_normal from it. For example, 90 minutes worked against 60 booked loads
    ''' difference as 30. Assigning minutes_worked later recomputes none of those three.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property minutes_worked() As System.Decimal
        Get
            Return _minutes_worked
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _minutes_worked <> value Then
                changed = True
            End If
            If changed Then
                _minutes_worked = value
                Me.PropertyHasChanged("minutes_worked")
            End If
        End Set
    End Property
    Private _minutes_worked As System.Decimal
    ''' <summary>
    ''' This holds MINUTES_BOOKED/60 from the query. Setting it does not update minutes_booked, and
    ''' setting minutes_booked does not update it.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property hours_booked() As System.Decimal
        Get
            ' Keeping the two figures in agreement is up to the caller. To record 120 minutes
            ' booked as 2 hours, both minutes_booked and hours_booked must be assigned, and each
            ' assignment raises its own notification.
            Return _hours_booked
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _hours_booked <> value Then
                changed = True
            End If
            If changed Then
                _hours_booked = value
                Me.PropertyHasChanged("hours_booked")
            End If
        End Set
    End Property
    Private _hours_booked As System.Decimal
    ''' <summary>
    ''' This holds MINUTES_WORKED/60 from the query and is independent of minutes_worked once
    ''' loaded.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property hours_worked() As System.Decimal
        Get
            ' hours_worked and wages_normal both start from MINUTES_WORKED / 60. For 120 worked
            ' minutes, hours_worked loads as 2 and wages_normal as 2 times normal_rate.
            ' Reassigning hours_worked later changes neither wages_normal nor minutes_worked.
            Return _hours_worked
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _hours_worked <> value Then
                changed = True
            End If
            If changed Then
                _hours_worked = value
                Me.PropertyHasChanged("hours_worked")
            End If
        End Set
    End Property
    Private _hours_worked As System.Decimal
    ''' <summary>
    ''' Minutes worked minus minutes booked. It is positive when more time was worked than booked.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property difference() As System.Decimal
        Get
            ' The sign follows the query's MINUTES_WORKED - MINUTES_BOOKED. 75 worked against 90
            ' booked loads -15, so a negative value means less time was worked than booked. If
            ' either column is null, the SQL result is null and the field loads as 0, the same as
            ' an exact match between worked and booked time.
            Return _difference
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _difference <> value Then
                changed = True
            End If
            If changed Then
                _difference = value
                Me.PropertyHasChanged("difference")
            End If
        End Set
    End Property
    Private _difference As System.Decimal
    ''' <summary>
    ''' nota carries JOBCARD_DETAIL_LABOUR.NOTA. A database null stays Nothing through both loaders
    ''' and through _ToDictionary, so code reading it has to cope with Nothing as well as with text.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property nota() As System.String
        Get
            Return _nota
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            ' Nothing and "" are different values, so going from Nothing to "" raises a change.
            If value Is Nothing Then
                If Not _nota Is Nothing Then changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so "abc" assigned over "ABC" counts
                ' as a change.
                If Not value.Equals(_nota) Then
                    changed = True
                End If

            End If
            If changed Then
                _nota = value
                Me.PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _nota As System.String
    ''' <summary>
    ''' employeeno carries JOBCARD_DETAIL_LABOUR.EMPLOYEENO, which the query joins to
    ''' EMPLOYEES.EMPNO with an INNER JOIN. A booking whose employee number is null or matches no
    ''' employee is absent from the select. On a returned row, empcode, securitygroupno, both rates
    ''' and both wage figures therefore come from the matched employee.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property employeeno() As System.Nullable(Of System.Int32)
        Get
            Return _employeeno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            ' Clearing an empty value is not a change. Clearing a set value is.
            If value Is Nothing Then
                If _employeeno IsNot Nothing Then
                    changed = True
                End If
            Else
                ' When the old value is Nothing, Equals is never true, so setting 5 over Nothing
                ' raises a change.
                If Not value.Equals(_employeeno) Then
                    changed = True
                End If
            End If
            If changed Then
                _employeeno = value
                Me.PropertyHasChanged("employeeno")
            End If

        End Set
    End Property
    Private _employeeno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' jobcardetailno links the booking to JOBDETAILS.JOBDETAILNO through an INNER JOIN, and
    ''' labour_linetotal_exc, labour_linetotal_inc, line_qty, stcode and description1 all come from
    ''' that line. When several bookings share one line, each row repeats the full line totals, so
    ''' summing labour_linetotal_exc over rows counts the line once per booking. The pro-rata
    ''' properties hold the split.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property jobcardetailno() As System.Nullable(Of System.Int32)
        Get
            Return _jobcardetailno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _jobcardetailno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_jobcardetailno) Then
                    changed = True
                End If
            End If
            If changed Then
                _jobcardetailno = value
                Me.PropertyHasChanged("jobcardetailno")
            End If

        End Set
    End Property
    Private _jobcardetailno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' date_begin is the only date taken from the booking itself. datein, datestart and
    ''' datecompleted come from JOBCARD, so they repeat unchanged on every booking row of the same
    ''' job.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property date_begin() As System.Nullable(Of System.DateTime)
        Get
            Return _date_begin
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _date_begin IsNot Nothing Then
                    changed = True
                End If
            Else
                ' DateTime equality compares ticks only. A value that differs only in its Kind is
                ' not treated as a change.
                If Not value.Equals(_date_begin) Then
                    changed = True
                End If
            End If
            If changed Then
                _date_begin = value
                Me.PropertyHasChanged("date_begin")
            End If

        End Set
    End Property
    Private _date_begin As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' empcode comes from EMPLOYEES.EMPCODE. The INNER JOIN ensures a matching employee for rows of
    ''' the select, but the field is still Nothing when that employee's EMPCODE column is null.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property empcode() As System.String
        Get
            Return _empcode
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _empcode Is Nothing Then changed = True
            Else
                If Not value.Equals(_empcode) Then
                    changed = True
                End If

            End If
            If changed Then
                _empcode = value
                Me.PropertyHasChanged("empcode")
            End If
        End Set
    End Property
    Private _empcode As System.String
    ''' <summary>
    ''' jobno is JOBCARD.JOBNO, reached through JOBDETAILS.JOBNO. Both correlated subqueries in the
    ''' select, has_comeback and has_creditnote, are keyed on this value. Within one run of the
    ''' query, two bookings on the same job therefore load the same two flags.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property jobno() As System.Nullable(Of System.Int32)
        Get
            Return _jobno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _jobno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_jobno) Then
                    changed = True
                End If
            End If
            If changed Then
                _jobno = value
                Me.PropertyHasChanged("jobno")
            End If

        End Set
    End Property
    Private _jobno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' Copied from JOBCARD.COMPLETED. A null in the database loads as False.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property completed() As System.Boolean
        Get
            Return _completed
        End Get
        Set(value As System.Boolean)
            Dim changed As Boolean = False
            ' Boolean fields compare by value, so only a flip between True and False raises a
            ' change.
            If _completed <> value Then
                changed = True
            End If
            If changed Then
                _completed = value
                Me.PropertyHasChanged("completed")
            End If
        End Set
    End Property
    Private _completed As System.Boolean
    ''' <summary>
    ''' datecompleted is read independently of completed, and nothing in this class keeps the flag
    ''' and the date consistent. A null date loads as Nothing, while a null flag loads as False.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property datecompleted() As System.Nullable(Of System.DateTime)
        Get
            Return _datecompleted
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _datecompleted IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_datecompleted) Then
                    changed = True
                End If
            End If
            If changed Then
                _datecompleted = value
                Me.PropertyHasChanged("datecompleted")
            End If

        End Set
    End Property
    Private _datecompleted As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' datein carries JOBCARD.DATEIN and is Nothing when that column is null, rather than holding a
    ''' default date.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property datein() As System.Nullable(Of System.DateTime)
        Get
            Return _datein
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _datein IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_datein) Then
                    changed = True
                End If
            End If
            If changed Then
                _datein = value
                Me.PropertyHasChanged("datein")
            End If

        End Set
    End Property
    Private _datein As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' datestart carries JOBCARD.DATESTART. Like datein, a null loads as Nothing, so a job with no
    ''' start date shows as Nothing and not as DateTime.MinValue.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property datestart() As System.Nullable(Of System.DateTime)
        Get
            Return _datestart
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _datestart IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_datestart) Then
                    changed = True
                End If
            End If
            If changed Then
                _datestart = value
                Me.PropertyHasChanged("datestart")
            End If

        End Set
    End Property
    Private _datestart As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' total_exc is the job card's whole total, not this booking's, and it repeats on every booking
    ''' row of the job. Adding it across rows counts each job once per booking, so a job with three
    ''' bookings contributes its total three times.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property total_exc() As System.Decimal
        Get
            Return _total_exc
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _total_exc <> value Then
                changed = True
            End If
            If changed Then
                _total_exc = value
                Me.PropertyHasChanged("total_exc")
            End If
        End Set
    End Property
    Private _total_exc As System.Decimal
    ''' <summary>
    ''' total_inc is the inclusive counterpart of total_exc and repeats per booking in the same way.
    ''' The class does not derive one from the other. Both are loaded from their own columns, and
    ''' each setter changes only its own field.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property total_inc() As System.Decimal
        Get
            Return _total_inc
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _total_inc <> value Then
                changed = True
            End If
            If changed Then
                _total_inc = value
                Me.PropertyHasChanged("total_inc")
            End If
        End Set
    End Property
    Private _total_inc As System.Decimal
    ''' <summary>
    ''' The job this one is a comeback of. It is Nothing when the job is not a comeback.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property comeback_of() As System.Nullable(Of System.Int32)
        Get
            ' comeback_of holds a JOBNO. For the job it points to, the has_comeback column counts
            ' this job among that job's comebacks, because that subquery matches COMEBACK_OF
            ' against the outer JOBNO.
            Return _comeback_of
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _comeback_of IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_comeback_of) Then
                    changed = True
                End If
            End If
            If changed Then
                _comeback_of = value
                Me.PropertyHasChanged("comeback_of")
            End If

        End Set
    End Property
    Private _comeback_of As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' Loaded from a count of later comeback jobs; see the has_comeback column in __SQL_Select_All.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property has_comeback() As System.Boolean
        Get
            Return _has_comeback
        End Get
        Set(value As System.Boolean)
            Dim changed As Boolean = False
            If _has_comeback <> value Then
                changed = True
            End If
            If changed Then
                _has_comeback = value
                Me.PropertyHasChanged("has_comeback")
            End If
        End Set
    End Property
    Private _has_comeback As System.Boolean
    ''' <summary>
    ''' minutes_overtime carries JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME. The query derives
    ''' hours_overtime and wages_overtime from it, but not difference or wages_normal, which use
    ''' worked and booked minutes only. Sixty overtime minutes therefore change neither of those two
    ''' figures.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property minutes_overtime() As System.Decimal
        Get
            Return _minutes_overtime
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _minutes_overtime <> value Then
                changed = True
            End If
            If changed Then
                _minutes_overtime = value
                Me.PropertyHasChanged("minutes_overtime")
            End If
        End Set
    End Property
    Private _minutes_overtime As System.Decimal
    ''' <summary>
    ''' This holds MINUTES_OVERTIME/60 from the query and is independent of minutes_overtime once
    ''' loaded.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property hours_overtime() As System.Decimal
        Get
            ' hours_overtime is the same quotient that wages_overtime multiplies by the overtime
            ' rate. 120 overtime minutes load as 2 hours, and at an overtime rate of 40 the
            ' query's wages_overtime is 80.
            Return _hours_overtime
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _hours_overtime <> value Then
                changed = True
            End If
            If changed Then
                _hours_overtime = value
                Me.PropertyHasChanged("hours_overtime")
            End If
        End Set
    End Property
    Private _hours_overtime As System.Decimal
    ''' <summary>
    ''' Comes from a LEFT JOIN, so it is Nothing when the job line has no stock item. The same
    ''' applies to description1.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property stcode() As System.String
        Get
            Return _stcode
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _stcode Is Nothing Then changed = True
            Else
                If Not value.Equals(_stcode) Then
                    changed = True
                End If

            End If
            If changed Then
                _stcode = value
                Me.PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As System.String
    ''' <summary>
    ''' description1 is STMASTER.DESCRIPTION1 for the line's stock item. The query takes no
    ''' description from the job detail line itself, so a line without a stock item has no
    ''' description here.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property description1() As System.String
        Get
            Return _description1
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _description1 Is Nothing Then changed = True
            Else
                If Not value.Equals(_description1) Then
                    changed = True
                End If

            End If
            If changed Then
                _description1 = value
                Me.PropertyHasChanged("description1")
            End If
        End Set
    End Property
    Private _description1 As System.String
    ''' <summary>
    ''' contact is JOBCARD.CONTACT, a column of the job card itself, while name comes from the
    ''' customer record. contact can therefore hold text on rows where the customer join found
    ''' nothing and name is Nothing.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property contact() As System.String
        Get
            Return _contact
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _contact Is Nothing Then changed = True
            Else
                If Not value.Equals(_contact) Then
                    changed = True
                End If

            End If
            If changed Then
                _contact = value
                Me.PropertyHasChanged("contact")
            End If
        End Set
    End Property
    Private _contact As System.String
    ''' <summary>
    ''' From DBMASTER through a LEFT JOIN. It is Nothing when the job card's CUSTNO matches no
    ''' customer.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property name() As System.String
        Get
            Return _name
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _name Is Nothing Then changed = True
            Else
                If Not value.Equals(_name) Then
                    changed = True
                End If

            End If
            If changed Then
                _name = value
                Me.PropertyHasChanged("name")
            End If
        End Set
    End Property
    Private _name As System.String
    ''' <summary>
    ''' hours_authorized is read as stored from JOBCARD_DETAIL_LABOUR.HOURS_AUTHORIZED. Unlike
    ''' hours_booked, hours_worked and hours_overtime, it is not derived from a minutes column, so
    ''' no minutes property corresponds to it.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property hours_authorized() As System.Decimal
        Get
            Return _hours_authorized
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _hours_authorized <> value Then
                changed = True
            End If
            If changed Then
                _hours_authorized = value
                Me.PropertyHasChanged("hours_authorized")
            End If
        End Set
    End Property
    Private _hours_authorized As System.Decimal
    ''' <summary>
    ''' Loaded from a count of credit notes on the job's invoices; see the has_creditnote column in
    ''' __SQL_Select_All.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property has_creditnote() As System.Boolean
        Get
            Return _has_creditnote
        End Get
        Set(value As System.Boolean)
            Dim changed As Boolean = False
            If _has_creditnote <> value Then
                changed = True
            End If
            If changed Then
                _has_creditnote = value
                Me.PropertyHasChanged("has_creditnote")
            End If
        End Set
    End Property
    Private _has_creditnote As System.Boolean
    ''' <summary>
    ''' joblabourno carries JOBCARD_DETAIL_LABOUR.JOBLABOURNO. It is not wired to __primarykey,
    ''' which stays Nothing, so nothing in this class treats it as the row's identity.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property joblabourno() As System.Nullable(Of System.Int32)
        Get
            Return _joblabourno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _joblabourno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_joblabourno) Then
                    changed = True
                End If
            End If
            If changed Then
                _joblabourno = value
                Me.PropertyHasChanged("joblabourno")
            End If

        End Set
    End Property
    Private _joblabourno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' securitygroupno comes from EMPLOYEES.SECURITYGROUPNO through the employee join, not from the
    ''' booking or the job card. Bookings by the same employee therefore all load the same group.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property securitygroupno() As System.Nullable(Of System.Int32)
        Get
            Return _securitygroupno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _securitygroupno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_securitygroupno) Then
                    changed = True
                End If
            End If
            If changed Then
                _securitygroupno = value
                Me.PropertyHasChanged("securitygroupno")
            End If

        End Set
    End Property
    Private _securitygroupno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' estimated_hours_labour is JOBCARD.ESTIMATED_HOURS_LABOUR, a job-level figure repeated on
    ''' each booking row of the job, and a null loads as 0. Each row holds one booking's
    ''' hours_booked but the whole job's estimate.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property estimated_hours_labour() As System.Decimal
        Get
            Return _estimated_hours_labour
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _estimated_hours_labour <> value Then
                changed = True
            End If
            If changed Then
                _estimated_hours_labour = value
                Me.PropertyHasChanged("estimated_hours_labour")
            End If
        End Set
    End Property
    Private _estimated_hours_labour As System.Decimal
    ''' <summary>
    ''' The whole job detail line's total, not just this booking's share. The pro-rata properties
    ''' below hold the share.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property labour_linetotal_exc() As System.Decimal
        Get
            Return _labour_linetotal_exc
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _labour_linetotal_exc <> value Then
                changed = True
            End If
            If changed Then
                _labour_linetotal_exc = value
                Me.PropertyHasChanged("labour_linetotal_exc")
            End If
        End Set
    End Property
    Private _labour_linetotal_exc As System.Decimal
    ''' <summary>
    ''' labour_linetotal_inc is JOBDETAILS.LINETOTAL_INC for the whole line. It repeats across
    ''' bookings on that line just as labour_linetotal_exc does.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property labour_linetotal_inc() As System.Decimal
        Get
            Return _labour_linetotal_inc
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _labour_linetotal_inc <> value Then
                changed = True
            End If
            If changed Then
                _labour_linetotal_inc = value
                Me.PropertyHasChanged("labour_linetotal_inc")
            End If
        End Set
    End Property
    Private _labour_linetotal_inc As System.Decimal
    ''' <summary>
    ''' line_qty is JOBDETAILS.QUANTITY, the divisor in both pro-rata expressions. With a quantity
    ''' of 2 and a line total of 300, that calculation prices each unit at 150.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property line_qty() As System.Decimal
        Get
            Return _line_qty
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _line_qty <> value Then
                changed = True
            End If
            If changed Then
                _line_qty = value
                Me.PropertyHasChanged("line_qty")
            End If
        End Set
    End Property
    Private _line_qty As System.Decimal
    ''' <summary>
    ''' This booking's share of the line total, computed in the query. It is 0 when the line
    ''' quantity or the minutes booked is zero.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property labour_linetotal_exc_prorata() As System.Decimal
        Get
            ' The query computes LINETOTAL_EXC / QUANTITY * MINUTES_BOOKED / 60, left to right.
            ' With a line total of 300, a quantity of 2 and 90 minutes booked: 300 / 2 = 150, then
            ' 150 * 90 = 13500, then 13500 / 60 = 225. The iif guard first tests QUANTITY cast to
            ' double times the booked hours against 0 and returns 0 on a match, so a zero quantity
            ' never reaches the division.
            Return _labour_linetotal_exc_prorata
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _labour_linetotal_exc_prorata <> value Then
                changed = True
            End If
            If changed Then
                _labour_linetotal_exc_prorata = value
                Me.PropertyHasChanged("labour_linetotal_exc_prorata")
            End If
        End Set
    End Property
    Private _labour_linetotal_exc_prorata As System.Decimal
    <DataMemberAttribute()> _
    Public Overridable Property labour_linetotal_inc_prorata() As System.Decimal
        Get
            ' The formula matches labour_linetotal_exc_prorata, with LINETOTAL_INC in place of
            ' LINETOTAL_EXC. A null QUANTITY or MINUTES_BOOKED makes the guard test fail and the
            ' result null. A null line total gives null unless the guard has already returned 0. A
            ' null result loads as 0.
            Return _labour_linetotal_inc_prorata
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _labour_linetotal_inc_prorata <> value Then
                changed = True
            End If
            If changed Then
                _labour_linetotal_inc_prorata = value
                Me.PropertyHasChanged("labour_linetotal_inc_prorata")
            End If
        End Set
    End Property
    Private _labour_linetotal_inc_prorata As System.Decimal
    ''' <summary>
    ''' Always one of Cash, Account, Internal or UNKNOWN when loaded from the query.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property jobcardtypedesc() As System.String
        Get
            ' The query maps JOBCARD.JOBCARDTYPE 'C' to Cash, 'A' to Account and 'I' to Internal.
            ' Any other code, including a null, falls through to the ELSE and gives UNKNOWN. The
            ' setter accepts any string, so these four values hold only for rows loaded from the
            ' query.
            Return _jobcardtypedesc
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _jobcardtypedesc Is Nothing Then changed = True
            Else
                If Not value.Equals(_jobcardtypedesc) Then
                    changed = True
                End If

            End If
            If changed Then
                _jobcardtypedesc = value
                Me.PropertyHasChanged("jobcardtypedesc")
            End If
        End Set
    End Property
    Private _jobcardtypedesc As System.String
    ''' <summary>
    ''' normal_rate is EMPLOYEES.worknormal, the rate the query multiplies by hours worked to get
    ''' wages_normal. Changing it here does not recompute wages_normal.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property normal_rate() As System.Decimal
        Get
            Return _normal_rate
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _normal_rate <> value Then
                changed = True
            End If
            If changed Then
                _normal_rate = value
                Me.PropertyHasChanged("normal_rate")
            End If
        End Set
    End Property
    Private _normal_rate As System.Decimal
    ''' <summary>
    ''' normal_overtime_rate is EMPLOYEES.overnormal, the rate applied to overtime hours in
    ''' wages_overtime. As with normal_rate, assigning it leaves the loaded wage figure unchanged.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property normal_overtime_rate() As System.Decimal
        Get
            Return _normal_overtime_rate
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _normal_overtime_rate <> value Then
                changed = True
            End If
            If changed Then
                _normal_overtime_rate = value
                Me.PropertyHasChanged("normal_overtime_rate")
            End If
        End Set
    End Property
    Private _normal_overtime_rate As System.Decimal
    ''' <summary>
    ''' Priced on all minutes worked. Overtime minutes are priced again, separately, in
    ''' wages_overtime.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property wages_normal() As System.Decimal
        Get
            ' wages_normal is (MINUTES_WORKED / 60) * worknormal, so 120 minutes worked at a rate
            ' of 25 gives 2 * 25 = 50. A null rate or null minutes gives a null product, which
            ' loads as 0.
            Return _wages_normal
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _wages_normal <> value Then
                changed = True
            End If
            If changed Then
                _wages_normal = value
                Me.PropertyHasChanged("wages_normal")
            End If
        End Set
    End Property
    Private _wages_normal As System.Decimal
    ''' <summary>
    ''' wages_overtime is (MINUTES_OVERTIME / 60) * overnormal, so 60 overtime minutes at 40 gives 1
    ''' * 40 = 40. Together with the 50 from the wages_normal example, that booking's two wage
    ''' figures add to 90, because overtime is priced on top of normal pay for all worked minutes.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property wages_overtime() As System.Decimal
        Get
            Return _wages_overtime
        End Get
        Set(value As System.Decimal)
            Dim changed As Boolean = False
            If _wages_overtime <> value Then
                changed = True
            End If
            If changed Then
                _wages_overtime = value
                Me.PropertyHasChanged("wages_overtime")
            End If
        End Set
    End Property
    Private _wages_overtime As System.Decimal
    ''' <summary>
    ''' custom_bool_1 and custom_bool_2 are copied from JOBCARD.CUSTOM_BOOL_1 and CUSTOM_BOOL_2. As
    ''' plain Booleans they load False for a database null, so a null and a stored false look the
    ''' same afterwards.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property custom_bool_1() As System.Boolean
        Get
            Return _custom_bool_1
        End Get
        Set(value As System.Boolean)
            Dim changed As Boolean = False
            If _custom_bool_1 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_1 = value
                Me.PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property
    Private _custom_bool_1 As System.Boolean
    <DataMemberAttribute()> _
    Public Overridable Property custom_bool_2() As System.Boolean
        Get
            Return _custom_bool_2
        End Get
        Set(value As System.Boolean)
            Dim changed As Boolean = False
            If _custom_bool_2 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_2 = value
                Me.PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property
    Private _custom_bool_2 As System.Boolean
    ''' <summary>
    ''' The four custom_str properties copy JOBCARD.CUSTOM_STR_1 through CUSTOM_STR_4. They are
    ''' job-level values repeated on every booking row of the job, and a null stays Nothing.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property custom_str_1() As System.String
        Get
            Return _custom_str_1
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_1 Is Nothing Then changed = True
            Else
                If Not value.Equals(_custom_str_1) Then
                    changed = True
                End If

            End If
            If changed Then
                _custom_str_1 = value
                Me.PropertyHasChanged("custom_str_1")
            End If
        End Set
    End Property
    Private _custom_str_1 As System.String
    <DataMemberAttribute()> _
    Public Overridable Property custom_str_2() As System.String
        Get
            Return _custom_str_2
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_2 Is Nothing Then changed = True
            Else
                If Not value.Equals(_custom_str_2) Then
                    changed = True
                End If

            End If
            If changed Then
                _custom_str_2 = value
                Me.PropertyHasChanged("custom_str_2")
            End If
        End Set
    End Property
    Private _custom_str_2 As System.String
    <DataMemberAttribute()> _
    Public Overridable Property custom_str_3() As System.String
        Get
            Return _custom_str_3
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_3 Is Nothing Then changed = True
            Else
                If Not value.Equals(_custom_str_3) Then
                    changed = True
                End If

            End If
            If changed Then
                _custom_str_3 = value
                Me.PropertyHasChanged("custom_str_3")
            End If
        End Set
    End Property
    Private _custom_str_3 As System.String
    <DataMemberAttribute()> _
    Public Overridable Property custom_str_4() As System.String
        Get
            Return _custom_str_4
        End Get
        Set(value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_4 Is Nothing Then changed = True
            Else
                If Not value.Equals(_custom_str_4) Then
                    changed = True
                End If

            End If
            If changed Then
                _custom_str_4 = value
                Me.PropertyHasChanged("custom_str_4")
            End If
        End Set
    End Property
    Private _custom_str_4 As System.String
    #End Region
    ''' <summary>
    ''' Maps each field name to its .NET type. The keys must match the property names and the keys
    ''' used in _FromDictionary and _ToDictionary. Add throws ArgumentException on a repeated name,
    ''' so a duplicate fails the first time this runs.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity 46 matches the number of fields added below.
        Dim F As New Dictionary(Of String, Type)(46)
        ' The types here mirror the backing fields. The Nullable(Of Int32), Nullable(Of DateTime)
        ' and String entries are the fields that can hold Nothing. The Decimal and Boolean entries
        ' are the fields where a database null ends up as 0 or False.
        F.Add("minutes_booked", GetType(System.Decimal))
        F.Add("minutes_worked", GetType(System.Decimal))
        F.Add("hours_booked", GetType(System.Decimal))
        F.Add("hours_worked", GetType(System.Decimal))
        F.Add("difference", GetType(System.Decimal))
        F.Add("nota", GetType(System.String))
        F.Add("employeeno", GetType(System.Nullable(Of System.Int32)))
        F.Add("jobcardetailno", GetType(System.Nullable(Of System.Int32)))
        F.Add("date_begin", GetType(System.Nullable(Of System.DateTime)))
        F.Add("empcode", GetType(System.String))
        F.Add("jobno", GetType(System.Nullable(Of System.Int32)))
        F.Add("completed", GetType(System.Boolean))
        F.Add("datecompleted", GetType(System.Nullable(Of System.DateTime)))
        F.Add("datein", GetType(System.Nullable(Of System.DateTime)))
        F.Add("datestart", GetType(System.Nullable(Of System.DateTime)))
        F.Add("total_exc", GetType(System.Decimal))
        F.Add("total_inc", GetType(System.Decimal))
        F.Add("comeback_of", GetType(System.Nullable(Of System.Int32)))
        F.Add("has_comeback", GetType(System.Boolean))
        F.Add("minutes_overtime", GetType(System.Decimal))
        F.Add("hours_overtime", GetType(System.Decimal))
        F.Add("stcode", GetType(System.String))
        F.Add("description1", GetType(System.String))
        F.Add("contact", GetType(System.String))
        F.Add("name", GetType(System.String))
        F.Add("hours_authorized", GetType(System.Decimal))
        F.Add("has_creditnote", GetType(System.Boolean))
        F.Add("joblabourno", GetType(System.Nullable(Of System.Int32)))
        F.Add("securitygroupno", GetType(System.Nullable(Of System.Int32)))
        F.Add("estimated_hours_labour", GetType(System.Decimal))
        F.Add("labour_linetotal_exc", GetType(System.Decimal))
        F.Add("labour_linetotal_inc", GetType(System.Decimal))
        F.Add("line_qty", GetType(System.Decimal))
        F.Add("labour_linetotal_exc_prorata", GetType(System.Decimal))
        F.Add("labour_linetotal_inc_prorata", GetType(System.Decimal))
        F.Add("jobcardtypedesc", GetType(System.String))
        F.Add("normal_rate", GetType(System.Decimal))
        F.Add("normal_overtime_rate", GetType(System.Decimal))
        F.Add("wages_normal", GetType(System.Decimal))
        F.Add("wages_overtime", GetType(System.Decimal))
        F.Add("custom_bool_1", GetType(System.Boolean))
        F.Add("custom_bool_2", GetType(System.Boolean))
        F.Add("custom_str_1", GetType(System.String))
        F.Add("custom_str_2", GetType(System.String))
        F.Add("custom_str_3", GetType(System.String))
        F.Add("custom_str_4", GetType(System.String))
        ' A new Dictionary is built on each call, so changes a caller makes to the returned map do
        ' not carry into later calls.
        return F
    End Function
    ''' <summary>
    ''' Keys missing from dict leave their fields unchanged, so a partial dictionary updates only
    ''' the values it carries. Fields are written directly and no PropertyHasChanged is raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
        ' o is reused for every key. TryGetValue overwrites it on each call, and o is read only
        ' inside the branch where the key was found, so a value left from an earlier key is never
        ' used for a later one.
        Dim o As Object = Nothing
        If dict.TryGetValue("minutes_booked", o) Then
            ' DBNull on a Decimal field stores 0, so a null cannot be told from a zero afterwards.
            If o Is system.DBNull.Value Then
                _minutes_booked  = Nothing
            Else
            ' CDec converts any numeric type and numeric strings, parsing strings with the current
            ' culture. A string that is not a number throws InvalidCastException.
            _minutes_booked  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("minutes_worked", o) Then
            If o Is system.DBNull.Value Then
                _minutes_worked  = Nothing
            Else
            _minutes_worked  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("hours_booked", o) Then
            If o Is system.DBNull.Value Then
                _hours_booked  = Nothing
            Else
            _hours_booked  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("hours_worked", o) Then
            If o Is system.DBNull.Value Then
                _hours_worked  = Nothing
            Else
            _hours_worked  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("difference", o) Then
            If o Is system.DBNull.Value Then
                _difference  = Nothing
            Else
            _difference  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("nota", o) Then
            If o Is system.DBNull.Value Then
                _nota  = Nothing
            Else
            ' CStr turns non-string values into their text form. A Nothing value, such as one
            ' produced by _ToDictionary, stays Nothing.
            _nota  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("employeeno", o) Then
            If o Is system.DBNull.Value Then
                _employeeno  = Nothing
            Else
            ' DirectCast only unboxes a boxed Int32 or Nothing. A boxed Int64, Int16 or Decimal
            ' throws InvalidCastException. The Decimal fields use CDec instead, which converts.
            _employeeno=DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("jobcardetailno", o) Then
            If o Is system.DBNull.Value Then
                _jobcardetailno  = Nothing
            Else
            _jobcardetailno=DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("date_begin", o) Then
            If o Is system.DBNull.Value Then
                _date_begin  = Nothing
            Else
            ' The same unboxing rule applies to dates: only a boxed DateTime or Nothing is
            ' accepted. A date held as a string throws.
            _date_begin=DirectCast(o, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("empcode", o) Then
            If o Is system.DBNull.Value Then
                _empcode  = Nothing
            Else
            _empcode  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("jobno", o) Then
            If o Is system.DBNull.Value Then
                _jobno  = Nothing
            Else
            _jobno=DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("completed", o) Then
            If o Is system.DBNull.Value Then
                ' DBNull on a Boolean field stores False.
                _completed  = Nothing
            Else
            ' CBool converts numbers (non-zero is True) and the strings "True" and "False". Other
            ' strings throw.
            _completed  = CBool(o) 
            End If
        End If
        If dict.TryGetValue("datecompleted", o) Then
            If o Is system.DBNull.Value Then
                _datecompleted  = Nothing
            Else
            _datecompleted=DirectCast(o, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("datein", o) Then
            If o Is system.DBNull.Value Then
                _datein  = Nothing
            Else
            _datein=DirectCast(o, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("datestart", o) Then
            If o Is system.DBNull.Value Then
                _datestart  = Nothing
            Else
            _datestart=DirectCast(o, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("total_exc", o) Then
            If o Is system.DBNull.Value Then
                _total_exc  = Nothing
            Else
            _total_exc  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("total_inc", o) Then
            If o Is system.DBNull.Value Then
                _total_inc  = Nothing
            Else
            _total_inc  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("comeback_of", o) Then
            If o Is system.DBNull.Value Then
                _comeback_of  = Nothing
            Else
            _comeback_of=DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        ' has_comeback may arrive as the count the query produces. CBool turns 0 into False and
        ' any other number into True, so a count of 2 loads as True.
        If dict.TryGetValue("has_comeback", o) Then
            If o Is system.DBNull.Value Then
                _has_comeback  = Nothing
            Else
            _has_comeback  = CBool(o) 
            End If
        End If
        If dict.TryGetValue("minutes_overtime", o) Then
            If o Is system.DBNull.Value Then
                _minutes_overtime  = Nothing
            Else
            _minutes_overtime  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("hours_overtime", o) Then
            If o Is system.DBNull.Value Then
                _hours_overtime  = Nothing
            Else
            _hours_overtime  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("stcode", o) Then
            If o Is system.DBNull.Value Then
                _stcode  = Nothing
            Else
            _stcode  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("description1", o) Then
            If o Is system.DBNull.Value Then
                _description1  = Nothing
            Else
            _description1  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("contact", o) Then
            If o Is system.DBNull.Value Then
                _contact  = Nothing
            Else
            _contact  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("name", o) Then
            If o Is system.DBNull.Value Then
                _name  = Nothing
            Else
            _name  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("hours_authorized", o) Then
            If o Is system.DBNull.Value Then
                _hours_authorized  = Nothing
            Else
            _hours_authorized  = CDec(o) 
            End If
        End If
        ' has_creditnote is converted the same way: a count of 0 gives False, and 1 or more gives
        ' True.
        If dict.TryGetValue("has_creditnote", o) Then
            If o Is system.DBNull.Value Then
                _has_creditnote  = Nothing
            Else
            _has_creditnote  = CBool(o) 
            End If
        End If
        If dict.TryGetValue("joblabourno", o) Then
            If o Is system.DBNull.Value Then
                _joblabourno  = Nothing
            Else
            _joblabourno=DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("securitygroupno", o) Then
            If o Is system.DBNull.Value Then
                _securitygroupno  = Nothing
            Else
            _securitygroupno=DirectCast(o, System.Nullable(Of System.Int32))
            End If
        End If
        ' A DBNull here leaves 0, so an estimate that was never entered reads the same as an
        ' estimate of zero hours.
        If dict.TryGetValue("estimated_hours_labour", o) Then
            If o Is system.DBNull.Value Then
                _estimated_hours_labour  = Nothing
            Else
            _estimated_hours_labour  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("labour_linetotal_exc", o) Then
            If o Is system.DBNull.Value Then
                _labour_linetotal_exc  = Nothing
            Else
            _labour_linetotal_exc  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("labour_linetotal_inc", o) Then
            If o Is system.DBNull.Value Then
                _labour_linetotal_inc  = Nothing
            Else
            _labour_linetotal_inc  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("line_qty", o) Then
            If o Is system.DBNull.Value Then
                _line_qty  = Nothing
            Else
            _line_qty  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("labour_linetotal_exc_prorata", o) Then
            If o Is system.DBNull.Value Then
                _labour_linetotal_exc_prorata  = Nothing
            Else
            _labour_linetotal_exc_prorata  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("labour_linetotal_inc_prorata", o) Then
            If o Is system.DBNull.Value Then
                _labour_linetotal_inc_prorata  = Nothing
            Else
            _labour_linetotal_inc_prorata  = CDec(o) 
            End If
        End If
        ' jobcardtypedesc goes through CStr like the other strings. Any text is stored as given,
        ' with no check against the four values the query produces.
        If dict.TryGetValue("jobcardtypedesc", o) Then
            If o Is system.DBNull.Value Then
                _jobcardtypedesc  = Nothing
            Else
            _jobcardtypedesc  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("normal_rate", o) Then
            If o Is system.DBNull.Value Then
                _normal_rate  = Nothing
            Else
            _normal_rate  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("normal_overtime_rate", o) Then
            If o Is system.DBNull.Value Then
                _normal_overtime_rate  = Nothing
            Else
            _normal_overtime_rate  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("wages_normal", o) Then
            If o Is system.DBNull.Value Then
                _wages_normal  = Nothing
            Else
            _wages_normal  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("wages_overtime", o) Then
            If o Is system.DBNull.Value Then
                _wages_overtime  = Nothing
            Else
            _wages_overtime  = CDec(o) 
            End If
        End If
        If dict.TryGetValue("custom_bool_1", o) Then
            If o Is system.DBNull.Value Then
                _custom_bool_1  = Nothing
            Else
            _custom_bool_1  = CBool(o) 
            End If
        End If
        If dict.TryGetValue("custom_bool_2", o) Then
            If o Is system.DBNull.Value Then
                _custom_bool_2  = Nothing
            Else
            _custom_bool_2  = CBool(o) 
            End If
        End If
        If dict.TryGetValue("custom_str_1", o) Then
            If o Is system.DBNull.Value Then
                _custom_str_1  = Nothing
            Else
            _custom_str_1  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("custom_str_2", o) Then
            If o Is system.DBNull.Value Then
                _custom_str_2  = Nothing
            Else
            _custom_str_2  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("custom_str_3", o) Then
            If o Is system.DBNull.Value Then
                _custom_str_3  = Nothing
            Else
            _custom_str_3  = CStr(o) 
            End If
        End If
        If dict.TryGetValue("custom_str_4", o) Then
            If o Is system.DBNull.Value Then
                _custom_str_4  = Nothing
            Else
            _custom_str_4  = CStr(o) 
            End If
        End If
    End Sub

    ''' <summary>
    ''' The keys match those read by _FromDictionary, so the result can be fed back in unchanged.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity 46 matches the number of entries added below.
        Dim dict As New Dictionary(Of String, Object)(46)
        ' Each field is boxed as it stands. Decimal and Boolean fields always add a value, so a
        ' null that loaded as 0 or False comes back out as 0 or False, not as DBNull.
        dict.Add("minutes_booked", _minutes_booked)
        dict.Add("minutes_worked", _minutes_worked)
        dict.Add("hours_booked", _hours_booked)
        dict.Add("hours_worked", _hours_worked)
        dict.Add("difference", _difference)
        dict.Add("nota", _nota)
        ' A Nullable field with no value boxes to Nothing, not DBNull.Value. _FromDictionary takes
        ' Nothing through its DirectCast branch and restores the empty Nullable, so the round trip
        ' keeps the field empty.
        dict.Add("employeeno", _employeeno)
        dict.Add("jobcardetailno", _jobcardetailno)
        dict.Add("date_begin", _date_begin)
        dict.Add("empcode", _empcode)
        dict.Add("jobno", _jobno)
        dict.Add("completed", _completed)
        dict.Add("datecompleted", _datecompleted)
        dict.Add("datein", _datein)
        dict.Add("datestart", _datestart)
        dict.Add("total_exc", _total_exc)
        dict.Add("total_inc", _total_inc)
        dict.Add("comeback_of", _comeback_of)
        dict.Add("has_comeback", _has_comeback)
        dict.Add("minutes_overtime", _minutes_overtime)
        dict.Add("hours_overtime", _hours_overtime)
        dict.Add("stcode", _stcode)
        dict.Add("description1", _description1)
        dict.Add("contact", _contact)
        dict.Add("name", _name)
        dict.Add("hours_authorized", _hours_authorized)
        dict.Add("has_creditnote", _has_creditnote)
        dict.Add("joblabourno", _joblabourno)
        dict.Add("securitygroupno", _securitygroupno)
        dict.Add("estimated_hours_labour", _estimated_hours_labour)
        dict.Add("labour_linetotal_exc", _labour_linetotal_exc)
        dict.Add("labour_linetotal_inc", _labour_linetotal_inc)
        dict.Add("line_qty", _line_qty)
        dict.Add("labour_linetotal_exc_prorata", _labour_linetotal_exc_prorata)
        dict.Add("labour_linetotal_inc_prorata", _labour_linetotal_inc_prorata)
        dict.Add("jobcardtypedesc", _jobcardtypedesc)
        dict.Add("normal_rate", _normal_rate)
        dict.Add("normal_overtime_rate", _normal_overtime_rate)
        dict.Add("wages_normal", _wages_normal)
        dict.Add("wages_overtime", _wages_overtime)
        dict.Add("custom_bool_1", _custom_bool_1)
        dict.Add("custom_bool_2", _custom_bool_2)
        dict.Add("custom_str_1", _custom_str_1)
        dict.Add("custom_str_2", _custom_str_2)
        dict.Add("custom_str_3", _custom_str_3)
        dict.Add("custom_str_4", _custom_str_4)
        ' Each entry holds the field's value at the time of the call, so changing an entry in the
        ' returned dictionary does not change the instance.
        return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A name missing from colidx leaves that field as
    ''' it was, so a narrower select updates only the columns it returns.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused for each lookup. When a name is missing, TryGetValue resets it, but it is
        ' read only inside the branch where the name was found.
        Dim idx as Integer = 0
        If colidx.TryGetValue("minutes_booked", idx) Then
            ' A null in a Decimal column leaves 0 in the field, because the field is not nullable.
            ' After loading, a null and a real zero cannot be told apart.
            If reader.IsDBNull(idx) Then
                _minutes_booked = Nothing
            Else
                ' GetDecimal must be able to convert the column to Decimal. hours_booked,
                ' difference, the pro-rata totals and the wages are computed columns, so their
                ' types come from the SQL expressions.
                _minutes_booked = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("minutes_worked", idx) Then
            If reader.IsDBNull(idx) Then
                _minutes_worked = Nothing
            Else
                _minutes_worked = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("hours_booked", idx) Then
            If reader.IsDBNull(idx) Then
                _hours_booked = Nothing
            Else
                _hours_booked = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("hours_worked", idx) Then
            If reader.IsDBNull(idx) Then
                _hours_worked = Nothing
            Else
                _hours_worked = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("difference", idx) Then
            If reader.IsDBNull(idx) Then
                _difference = Nothing
            Else
                _difference = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("nota", idx) Then
            If reader.IsDBNull(idx) Then
                _nota = Nothing
            Else
                ' Only the string columns and the Nullable fields keep a database null as Nothing.
                _nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("employeeno", idx) Then
            If reader.IsDBNull(idx) Then
                _employeeno = Nothing
            Else
                ' GetInt32 needs a column the provider can return as Int32. The Nullable field
                ' takes Nothing only through the IsDBNull branch above.
                _employeeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardetailno", idx) Then
            If reader.IsDBNull(idx) Then
                _jobcardetailno = Nothing
            Else
                _jobcardetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("date_begin", idx) Then
            If reader.IsDBNull(idx) Then
                _date_begin = Nothing
            Else
                _date_begin = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jobno", idx) Then
            If reader.IsDBNull(idx) Then
                _jobno = Nothing
            Else
                _jobno = reader.GetInt32(idx)
            End If
        End If
        ' A null in completed loads as False, because the field is a plain Boolean.
        If colidx.TryGetValue("completed", idx) Then
            If reader.IsDBNull(idx) Then
                _completed = Nothing
            Else
                _completed = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("datecompleted", idx) Then
            If reader.IsDBNull(idx) Then
                _datecompleted = Nothing
            Else
                _datecompleted = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("datein", idx) Then
            If reader.IsDBNull(idx) Then
                _datein = Nothing
            Else
                _datein = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("datestart", idx) Then
            If reader.IsDBNull(idx) Then
                _datestart = Nothing
            Else
                _datestart = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("total_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _total_exc = Nothing
            Else
                _total_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("total_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _total_inc = Nothing
            Else
                _total_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("comeback_of", idx) Then
            If reader.IsDBNull(idx) Then
                _comeback_of = Nothing
            Else
                _comeback_of = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("has_comeback", idx) Then
            If reader.IsDBNull(idx) Then
                _has_comeback = Nothing
            Else
                ' The has_comeback column is a count, not a boolean, so this load depends on
                ' GetBoolean accepting an integer column. A null count leaves False.
                _has_comeback = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("minutes_overtime", idx) Then
            If reader.IsDBNull(idx) Then
                _minutes_overtime = Nothing
            Else
                _minutes_overtime = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("hours_overtime", idx) Then
            If reader.IsDBNull(idx) Then
                _hours_overtime = Nothing
            Else
                _hours_overtime = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("contact", idx) Then
            If reader.IsDBNull(idx) Then
                _contact = Nothing
            Else
                _contact = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                _name = Nothing
            Else
                _name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("hours_authorized", idx) Then
            If reader.IsDBNull(idx) Then
                _hours_authorized = Nothing
            Else
                _hours_authorized = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("has_creditnote", idx) Then
            If reader.IsDBNull(idx) Then
                _has_creditnote = Nothing
            Else
                ' has_creditnote is also a count in the SQL. It reaches this Boolean field the
                ' same way as has_comeback.
                _has_creditnote = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("joblabourno", idx) Then
            If reader.IsDBNull(idx) Then
                _joblabourno = Nothing
            Else
                _joblabourno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("securitygroupno", idx) Then
            If reader.IsDBNull(idx) Then
                _securitygroupno = Nothing
            Else
                _securitygroupno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("estimated_hours_labour", idx) Then
            If reader.IsDBNull(idx) Then
                _estimated_hours_labour = Nothing
            Else
                _estimated_hours_labour = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("labour_linetotal_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _labour_linetotal_exc = Nothing
            Else
                _labour_linetotal_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("labour_linetotal_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _labour_linetotal_inc = Nothing
            Else
                _labour_linetotal_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("line_qty", idx) Then
            If reader.IsDBNull(idx) Then
                _line_qty = Nothing
            Else
                _line_qty = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("labour_linetotal_exc_prorata", idx) Then
            If reader.IsDBNull(idx) Then
                _labour_linetotal_exc_prorata = Nothing
            Else
                _labour_linetotal_exc_prorata = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("labour_linetotal_inc_prorata", idx) Then
            If reader.IsDBNull(idx) Then
                _labour_linetotal_inc_prorata = Nothing
            Else
                _labour_linetotal_inc_prorata = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardtypedesc", idx) Then
            If reader.IsDBNull(idx) Then
                _jobcardtypedesc = Nothing
            Else
                ' The CASE in the query ends in an ELSE literal, so for rows of __SQL_Select_All
                ' this column is never null and the IsDBNull branch above is not taken.
                _jobcardtypedesc = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("normal_rate", idx) Then
            If reader.IsDBNull(idx) Then
                _normal_rate = Nothing
            Else
                _normal_rate = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("normal_overtime_rate", idx) Then
            If reader.IsDBNull(idx) Then
                _normal_overtime_rate = Nothing
            Else
                _normal_overtime_rate = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("wages_normal", idx) Then
            If reader.IsDBNull(idx) Then
                _wages_normal = Nothing
            Else
                _wages_normal = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("wages_overtime", idx) Then
            If reader.IsDBNull(idx) Then
                _wages_overtime = Nothing
            Else
                _wages_overtime = reader.GetDecimal(idx)
            End If
        End If
        ' A null CUSTOM_BOOL_1 or CUSTOM_BOOL_2 leaves False here, as with completed, so the
        ' loaded value cannot show that the job card had no setting.
        If colidx.TryGetValue("custom_bool_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_1 = Nothing
            Else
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
        If colidx.TryGetValue("custom_str_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_1 = Nothing
            Else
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
    End Sub
    ''' <summary>
    ''' The FROM clause starts at JOBCARD_DETAIL_LABOUR and INNER JOINs EMPLOYEES, JOBDETAILS and
    ''' JOBCARD, so a booking is returned only when all three matches exist. STMASTER and DBMASTER
    ''' are LEFT JOINed, so a line with no stock item, or a job with no matching customer, still
    ''' yields a row, with stcode, description1 or name null.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String  
        Get
            ' The SQL goes into a CDATA section and Value returns it unescaped. Quotes, < and >
            ' inside the SQL therefore need no XML escaping.
            Dim sql As XElement = XElement.Parse("<sql></sql>")
            ' The hours columns divide minutes by 60. For example, 120 minutes booked gives
            ' hours_booked 2, and 60 overtime minutes gives hours_overtime 1.
            sql.Add(New XCData("SELECT" & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_WORKED," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60 as hours_booked," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_WORKED/60 as hours_worked,   " & vbLf & "  (JOBCARD_DETAIL_LABOUR.MINUTES_WORKED - JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED) as difference," & vbLf & "  JOBCARD_DETAIL_LABOUR.NOTA," & vbLf & "  JOBCARD_DETAIL_LABOUR.EMPLOYEENO," & vbLf & "  JOBCARD_DETAIL_LABOUR.JOBCARDETAILNO,    " & vbLf & "  JOBCARD_DETAIL_LABOUR.DATE_BEGIN," & vbLf & "  EMPLOYEES.EMPCODE," & vbLf & "  JOBCARD.JOBNO," & vbLf & "  JOBCARD.COMPLETED," & vbLf & "  JOBCARD.DATECOMPLETED," & vbLf & "  JOBCARD.DATEIN," & vbLf & "  JOBCARD.DATESTART," & vbLf & "  JOBCARD.TOTAL_EXC," & vbLf & "  JOBCARD.TOTAL_INC," & vbLf & "  JOBCARD.COMEBACK_OF," & vbLf & "  (select count(*) from JOBCARD as oj where oj.COMEBACK_OF = JOBCARD.JOBNO ) as has_comeback," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME,    " & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME/60 as hours_overtime," & vbLf & "  STMASTER.STCODE," & " " & vbLf & "  STMASTER.DESCRIPTION1," & vbLf & "  JOBCARD.CONTACT," & vbLf & "  DBMASTER.NAME," & vbLf & "  JOBCARD_DETAIL_LABOUR.HOURS_AUTHORIZED," & vbLf & "(  " & vbLf & "SELECT coalesce(count(INV_CREDITNOTE.CREDITNOTENO),0) AS CRNCOUNT" & vbLf & "FROM" & vbLf & "  JOBCARD as jc" & vbLf & "  LEFT JOIN INV_INVOICE ON INV_INVOICE.JOBCARDNO = jc.JOBNO" & vbLf & "  INNER JOIN INV_CREDITNOTE ON INV_CREDITNOTE.INVOICENO = INV_INVOICE.INVOICENO" & vbLf & "where jc.jobno = JOBCARD.JOBNO " & vbLf & ") as has_creditnote," & vbLf & "  JOBCARD_DETAIL_LABOUR.JOBLABOURNO," & vbLf & "  EMPLOYEES.SECURITYGROUPNO," & vbLf & "  JOBCARD.ESTIMATED_HOURS_LABOUR," & vbLf & "  JOBDETAILS.LINETOTAL_EXC as labour_linetotal_exc,  " & vbLf & "  JOBDETAILS.LINETOTAL_INC as labour_linetotal_inc," & vbLf & "  JOBDETAILS.QUANTITY as line_qty," & vbLf & "  iif(cast(JOBDETAILS.QUANTITY as double precision)*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60=0,0,JOBDETAILS.LINETOTAL_EXC/JOBDETAILS.QUANTITY*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60) as labour_linetotal_exc_prorata," & vbLf & "  iif(cast(JOBDETAILS.QUANTITY as double precision)*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60=0,0,JOBDETAILS.LINETOTAL_INC/JOBDETAILS.QUANTITY*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60) as labour_linetotal_inc_prorata, " & vbLf & "  CASE WHEN JOBCARD.JOBCARDTYPE = 'C' THEN 'Cash' WHEN JOBCARD.JOBCARDTYPE = 'A' THEN 'Account' WHEN JOBCARD.JOBCARDTYPE = 'I' THEN 'Internal' ELSE 'UNKNOWN' END AS JobCardTypeDesc," & vbLf & "  EMPLOYEES.worknormal as normal_rate," & vbLf & "  employees.overnormal as normal_overtime_rate," & vbLf & "  (JOBCARD_DETAIL_LABOUR.MINUTES_WORKED/60) * EMPLOYEES.worknormal as wages_normal," & vbLf & "  (JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME/60) * employees.overnormal as wages_overtime," & vbLf & "  JOBCARD.CUSTOM_BOOL_1,  " & vbLf & "  JOBCARD.CUSTOM_BOOL_2," & vbLf & "  JOBCARD.CUSTOM_STR_1,       " & vbLf & "  JOBCARD.CUSTOM_STR_2," & vbLf & "  JOBCARD.CUSTOM_STR_3," & vbLf & "  JOBCARD.CUSTOM_STR_4      " & vbLf & "FROM" & vbLf & "  JOBCARD_DETAIL_LABOUR" & vbLf & "  INNER JOIN EMPLOYEES ON JOBCARD_DETAIL_LABOUR.EMPLOYEENO = EMPLOYEES.EMPNO" & vbLf & "  INNER JOIN JOBDETAILS ON JOBCARD_DETAIL_LABOUR.JOBCARDETAILNO = JOBDETAILS.JOBDETAILNO" & vbLf & "  INNER JOIN JOBCARD ON JOBDETAILS.JOBNO = JOBCARD.JOBNO" & vbLf & "  LEFT JOIN STMASTER ON JOBDETAILS.STOCKNO = STMASTER.STOCKNO" & vbLf & "  LEFT JOIN DBMASTER ON JOBCARD.CUSTNO = DBMASTER.CUSTNO  " & vbLf))
            ' The has_creditnote subquery counts the CREDITNOTENO values of credit notes whose
            ' INVOICENO belongs to an invoice with JOBCARDNO equal to this job. A job with two
            ' invoices carrying one and two credit notes gives 3. The has_comeback subquery counts
            ' JOBCARD rows whose COMEBACK_OF equals this JOBNO. Both columns are numbers, and the
            ' loaders reduce them to True or False.
            Return sql.Value
        End Get
    End Property

    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String  
        Get
            Dim sql As XElement = XElement.Parse("<sql></sql>")
            ' This wraps the full select from __SQL_Select_All in count(*). The inner text must
            ' stay the same as that select, or the count will not match the number of rows the
            ' select returns.
            sql.Add(New XCData("SELECT count(*) FROM (SELECT" & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_WORKED," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60 as hours_booked," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_WORKED/60 as hours_worked,   " & vbLf & "  (JOBCARD_DETAIL_LABOUR.MINUTES_WORKED - JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED) as difference," & vbLf & "  JOBCARD_DETAIL_LABOUR.NOTA," & vbLf & "  JOBCARD_DETAIL_LABOUR.EMPLOYEENO," & vbLf & "  JOBCARD_DETAIL_LABOUR.JOBCARDETAILNO,    " & vbLf & "  JOBCARD_DETAIL_LABOUR.DATE_BEGIN," & vbLf & "  EMPLOYEES.EMPCODE," & vbLf & "  JOBCARD.JOBNO," & vbLf & "  JOBCARD.COMPLETED," & vbLf & "  JOBCARD.DATECOMPLETED," & vbLf & "  JOBCARD.DATEIN," & vbLf & "  JOBCARD.DATESTART," & vbLf & "  JOBCARD.TOTAL_EXC," & vbLf & "  JOBCARD.TOTAL_INC," & vbLf & "  JOBCARD.COMEBACK_OF," & vbLf & "  (select count(*) from JOBCARD as oj where oj.COMEBACK_OF = JOBCARD.JOBNO ) as has_comeback," & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME,    " & vbLf & "  JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME/60 as hours_overtime," & vbLf & "  STMASTER.STCODE," & " " & vbLf & "  STMASTER.DESCRIPTION1," & vbLf & "  JOBCARD.CONTACT," & vbLf & "  DBMASTER.NAME," & vbLf & "  JOBCARD_DETAIL_LABOUR.HOURS_AUTHORIZED," & vbLf & "(  " & vbLf & "SELECT coalesce(count(INV_CREDITNOTE.CREDITNOTENO),0) AS CRNCOUNT" & vbLf & "FROM" & vbLf & "  JOBCARD as jc" & vbLf & "  LEFT JOIN INV_INVOICE ON INV_INVOICE.JOBCARDNO = jc.JOBNO" & vbLf & "  INNER JOIN INV_CREDITNOTE ON INV_CREDITNOTE.INVOICENO = INV_INVOICE.INVOICENO" & vbLf & "where jc.jobno = JOBCARD.JOBNO " & vbLf & ") as has_creditnote," & vbLf & "  JOBCARD_DETAIL_LABOUR.JOBLABOURNO," & vbLf & "  EMPLOYEES.SECURITYGROUPNO," & vbLf & "  JOBCARD.ESTIMATED_HOURS_LABOUR," & vbLf & "  JOBDETAILS.LINETOTAL_EXC as labour_linetotal_exc,  " & vbLf & "  JOBDETAILS.LINETOTAL_INC as labour_linetotal_inc," & vbLf & "  JOBDETAILS.QUANTITY as line_qty," & vbLf & "  iif(cast(JOBDETAILS.QUANTITY as double precision)*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60=0,0,JOBDETAILS.LINETOTAL_EXC/JOBDETAILS.QUANTITY*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60) as labour_linetotal_exc_prorata," & vbLf & "  iif(cast(JOBDETAILS.QUANTITY as double precision)*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60=0,0,JOBDETAILS.LINETOTAL_INC/JOBDETAILS.QUANTITY*JOBCARD_DETAIL_LABOUR.MINUTES_BOOKED/60) as labour_linetotal_inc_prorata, " & vbLf & "  CASE WHEN JOBCARD.JOBCARDTYPE = 'C' THEN 'Cash' WHEN JOBCARD.JOBCARDTYPE = 'A' THEN 'Account' WHEN JOBCARD.JOBCARDTYPE = 'I' THEN 'Internal' ELSE 'UNKNOWN' END AS JobCardTypeDesc," & vbLf & "  EMPLOYEES.worknormal as normal_rate," & vbLf & "  employees.overnormal as normal_overtime_rate," & vbLf & "  (JOBCARD_DETAIL_LABOUR.MINUTES_WORKED/60) * EMPLOYEES.worknormal as wages_normal," & vbLf & "  (JOBCARD_DETAIL_LABOUR.MINUTES_OVERTIME/60) * employees.overnormal as wages_overtime," & vbLf & "  JOBCARD.CUSTOM_BOOL_1,  " & vbLf & "  JOBCARD.CUSTOM_BOOL_2," & vbLf & "  JOBCARD.CUSTOM_STR_1,       " & vbLf & "  JOBCARD.CUSTOM_STR_2," & vbLf & "  JOBCARD.CUSTOM_STR_3," & vbLf & "  JOBCARD.CUSTOM_STR_4      " & vbLf & "FROM" & vbLf & "  JOBCARD_DETAIL_LABOUR" & vbLf & "  INNER JOIN EMPLOYEES ON JOBCARD_DETAIL_LABOUR.EMPLOYEENO = EMPLOYEES.EMPNO" & vbLf & "  INNER JOIN JOBDETAILS ON JOBCARD_DETAIL_LABOUR.JOBCARDETAILNO = JOBDETAILS.JOBDETAILNO" & vbLf & "  INNER JOIN JOBCARD ON JOBDETAILS.JOBNO = JOBCARD.JOBNO" & vbLf & "  LEFT JOIN STMASTER ON JOBDETAILS.STOCKNO = STMASTER.STOCKNO" & vbLf & "  LEFT JOIN DBMASTER ON JOBCARD.CUSTNO = DBMASTER.CUSTNO  " & vbLf & ")"))
            ' Value gives the CDATA text exactly as it was added, including the vbLf line breaks
            ' and the trailing spaces in the literal.
            Return sql.Value
        End Get
    End Property

End Class
End Namespace
