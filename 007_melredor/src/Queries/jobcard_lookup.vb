' Represents one row of a job card listing built by joining JOBCARD to its customer, type, status,
' bin, employees, feedback, service item, branch and linked purchase orders, with one property per
' output column. Rows enter either through _FromSQLReader, which reads a positioned IDataReader
' through a name-to-ordinal map, or through _FromDictionary. Both write the backing fields
' directly, while the public setters compare old and new values and call PropertyHasChanged only
' on a real change. _ToDictionary and _Fields produce the same key set in the other direction, so
' each column name must match across the query alias, both loaders, both dictionaries and the
' property. __SQL_Select_All supplies the query text and __SQL_Count_All wraps a second copy of it
' in a count.
Imports System.Linq
Imports System.Data

Imports melredor.Utils.ext

Namespace Queries
	''' <summary>
	''' Lookup row for job cards, filled from the join in __SQL_Select_All. It has no table of its
	''' own and no primary key, so the record carries data for display and selection rather than for
	''' writing back. Each property raises PropertyHasChanged only when its value really changes.
	''' The dictionary and reader loaders write the backing fields directly, so loading a row raises
	''' no change events.
	''' </summary>
	Public Class jobcard_lookup
		Inherits DDBaseGeneric(Of jobcard_lookup)

#Region " PURE VIRTUAL PROPERTY IMPLEMENTATION "

		''' <summary>
		''' A constant per class; no instance data feeds into it. Like the other metadata members,
		''' it is excluded from data-contract serialization.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember>
		Public ReadOnly Property __qhash As String
			Get
				Return "9108102a90fbd9f0b4163d509d9f2233c1b0f0a8"
			End Get
		End Property

		''' <summary>
		''' Returning Nothing leaves the row bound to no single table; its data comes only from the
		''' select query below.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember>
		Public Overrides ReadOnly Property __table As String
			Get
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' The getter always returns Nothing and the setter discards its argument. Assigning a key
		''' therefore has no effect and raises no change event.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember>
		Public Overrides Property __primarykey As Object
			Get
				Return Nothing
			End Get
			Set(value As Object)
			End Set
		End Property


		''' <summary>
		''' Kept consistent with __primarykey above: both report that there is no key.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember>
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return ""	' "" -> No Primary Key
			End Get
		End Property


#End Region

#Region " FIELD ACCESSOR PROPERTY MAPPING "


		''' <summary>
		''' Loaded from JOBCARD.JOBNO, which is also the key the query uses to attach feedback and
		''' purchase orders. The record declares no primary key and the feedback join can repeat a
		''' job card, so two loaded rows can carry the same jobno. It is therefore not a unique row
		''' identity within a result list.
		''' </summary>
		Private _jobno As Nullable(Of Integer)
		''' <summary>
		''' If a data-contract serializer restores this property, it goes through the setter, unlike
		''' the two loaders. Deserializing into a fresh record therefore raises PropertyHasChanged
		''' for every value that differs from the type default: jobno 5 over the empty default
		''' raises it, and completed False over the default False does not.
		''' </summary>
		<Runtime.Serialization.DataMember> _
		Public Overridable Property jobno() As Nullable(Of Integer)
			Get
				' The loaders and _ToDictionary read and write _jobno directly, not through this
				' property. An override of the property in a derived class is therefore bypassed
				' both when a row is loaded and when the dictionary is built.
				Return _jobno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' This is the setter pattern used for every nullable field. Assigning Nothing
				' counts as a change only if a value was held before. A non-null value is compared
				' with Equals against the old value, which is boxed, and an empty old value boxes
				' to Nothing. So Nothing to 5 and 5 to 6 both raise the event, while 5 to 5 and
				' Nothing to Nothing do not.
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._jobno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._jobno) Then
                    changed = True
                End If
				If changed = True Then
					' The field is stored before PropertyHasChanged runs, so handlers already see
					' the new value.
					Me._jobno = value
					' The name is a string literal, so renaming the property also means editing
					' the string here. Otherwise listeners are told about a name that no longer
					' exists.
					PropertyHasChanged("jobno")
				End If
			End Set
		End Property


		''' <summary>
		''' Comes straight from JOBCARD.DATEIN, with no join. The Equals test in the setter compares
		''' DateTime ticks and ignores Kind. A value with the same ticks but a different Kind
		''' therefore counts as unchanged, and the stored Kind stays as it was.
		''' </summary>
		Private _datein As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property datein() As Nullable(Of Date)
			Get
				Return _datein
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._datein.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._datein) Then
                    changed = True
                End If
				If changed = True Then
					Me._datein = value
					PropertyHasChanged("datein")
				End If
			End Set
		End Property


		''' <summary>
		''' Raw JOBCARD.EDITDATE, copied as stored. Nothing in this class updates it when other
		''' properties on the record are changed.
		''' </summary>
		Private _editdate As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property editdate() As Nullable(Of Date)
			Get
				Return _editdate
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._editdate.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._editdate) Then
                    changed = True
                End If
				If changed = True Then
					Me._editdate = value
					PropertyHasChanged("editdate")
				End If
			End Set
		End Property


		''' <summary>
		''' An integer from JOBCARD.USEREDIT. Employeeno and technicianno each get an employee join,
		''' but the query joins no table for this one, so no user code or name is loaded alongside
		''' it.
		''' </summary>
		Private _useredit As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property useredit() As Nullable(Of Integer)
			Get
				Return _useredit
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._useredit.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._useredit) Then
                    changed = True
                End If
				If changed = True Then
					Me._useredit = value
					PropertyHasChanged("useredit")
				End If
			End Set
		End Property


		''' <summary>
		''' String setters compare with String.Equals, which is ordinal and case-sensitive. Changing
		''' "abc" to "ABC" counts as a change, and an empty string is different from Nothing.
		''' </summary>
		Private _contact As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property contact() As String
			Get
				Return _contact
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._contact IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._contact) Then
                    changed = True
                End If
				If changed = True Then
					Me._contact = value
					PropertyHasChanged("contact")
				End If
			End Set
		End Property


		''' <summary>
		''' Comes from DBMASTER.NAME, or the text 'Cash' when the job has no matching customer row.
		''' Both sides of the coalesce are cast to varchar(150) so the column has one type.
		''' </summary>
		Private _name As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._name IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._name) Then
                    changed = True
                End If
				If changed = True Then
					Me._name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property


		''' <summary>
		''' Comes from DBMASTER.INITIAL. Unlike name, it has no fallback and is null when no
		''' customer row matches.
		''' </summary>
		Private _initial As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property initial() As String
			Get
				Return _initial
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._initial IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._initial) Then
                    changed = True
                End If
				If changed = True Then
					Me._initial = value
					PropertyHasChanged("initial")
				End If
			End Set
		End Property


		''' <summary>
		''' A null custno means no customer join can match. In that case name reads 'Cash' and
		''' initial is null.
		''' </summary>
		Private _custno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custno() As Nullable(Of Integer)
			Get
				Return _custno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._custno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._custno) Then
                    changed = True
                End If
				If changed = True Then
					Me._custno = value
					PropertyHasChanged("custno")
				End If
			End Set
		End Property


		''' <summary>
		''' The raw type code. The query only recognises 'C', 'A' and 'I'.
		''' </summary>
		Private _jobcardtype As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property jobcardtype() As String
			Get
				Return _jobcardtype
			End Get
			Set(ByVal value As String)
				' Comparison is ordinal and case-sensitive. Assigning "c" over "C" raises the
				' event, even though the query's CASE matches only the upper-case "C" when it
				' builds jobcardtypedesc.
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._jobcardtype IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._jobcardtype) Then
                    changed = True
                End If
				If changed = True Then
					Me._jobcardtype = value
					PropertyHasChanged("jobcardtype")
				End If
			End Set
		End Property


		''' <summary>
		''' Set by the query's CASE: 'C' gives Cash, 'A' gives Account, 'I' gives Internal, and any
		''' other code, including null, gives UNKNOWN. Setting jobcardtype on this record does not
		''' recompute it.
		''' </summary>
		Private _jobcardtypedesc As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property jobcardtypedesc() As String
			Get
				Return _jobcardtypedesc
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._jobcardtypedesc IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._jobcardtypedesc) Then
                    changed = True
                End If
				If changed = True Then
					Me._jobcardtypedesc = value
					PropertyHasChanged("jobcardtypedesc")
				End If
			End Set
		End Property


		''' <summary>
		''' Boolean setters compare with &lt;&gt;, so only a flip between True and False raises the
		''' event. A null column loads as False.
		''' </summary>
		Private _completed As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property completed() As Boolean
			Get
				Return _completed
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._completed <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._completed = value
					PropertyHasChanged("completed")
				End If
			End Set
		End Property


		''' <summary>
		''' Raw JOBCARD.AKTIEF flag. It is read independently of completed and cancelled, and
		''' nothing in this class relates the three flags to each other.
		''' </summary>
		Private _aktief As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property aktief() As Boolean
			Get
				Return _aktief
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._aktief <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._aktief = value
					PropertyHasChanged("aktief")
				End If
			End Set
		End Property


		''' <summary>
		''' A null CANCELLED column loads as False, so after loading, a row with no value there
		''' reads the same as one explicitly set to false.
		''' </summary>
		Private _cancelled As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property cancelled() As Boolean
			Get
				Return _cancelled
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._cancelled <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._cancelled = value
					PropertyHasChanged("cancelled")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds the bin location's description, not its number; the query joins JOBCARD.BINNO to
		''' STBINLOCATIONS.GROUPNO. It is null when no location matches.
		''' </summary>
		Private _bin As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property bin() As String
			Get
				Return _bin
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._bin IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._bin) Then
                    changed = True
                End If
				If changed = True Then
					Me._bin = value
					PropertyHasChanged("bin")
				End If
			End Set
		End Property


		''' <summary>
		''' Copied verbatim from JOBCARD.CONTACT_TELNO as text, so formatting such as spaces or a
		''' leading zero is kept. No join or normalisation is applied to it.
		''' </summary>
		Private _contact_telno As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property contact_telno() As String
			Get
				Return _contact_telno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._contact_telno IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._contact_telno) Then
                    changed = True
                End If
				If changed = True Then
					Me._contact_telno = value
					PropertyHasChanged("contact_telno")
				End If
			End Set
		End Property


		''' <summary>
		''' JOBCARD.INVOICENO as a bare number. The query joins no invoice table, so nothing here
		''' checks that the invoice exists. A null column loads as Nothing, which stays distinct
		''' from 0 in this nullable field.
		''' </summary>
		Private _invoiceno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property invoiceno() As Nullable(Of Integer)
			Get
				Return _invoiceno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._invoiceno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._invoiceno) Then
                    changed = True
                End If
				If changed = True Then
					Me._invoiceno = value
					PropertyHasChanged("invoiceno")
				End If
			End Set
		End Property


		''' <summary>
		''' The Decimal setter compares by value, so 10.0 and 10.00 are equal. Assigning 10.00 over
		''' 10.0 keeps the old scale and raises nothing.
		''' </summary>
		Private _total_exc As Decimal
		<Runtime.Serialization.DataMember> _
		Public Overridable Property total_exc() As Decimal
			Get
				Return _total_exc
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
                If Me._total_exc <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._total_exc = value
					PropertyHasChanged("total_exc")
				End If
			End Set
		End Property


		''' <summary>
		''' Same comparison rule as total_exc. The two totals are loaded independently, and nothing
		''' here keeps them consistent with each other.
		''' </summary>
		Private _total_inc As Decimal
		<Runtime.Serialization.DataMember> _
		Public Overridable Property total_inc() As Decimal
			Get
				Return _total_inc
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
                If Me._total_inc <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._total_inc = value
					PropertyHasChanged("total_inc")
				End If
			End Set
		End Property


		''' <summary>
		''' From JOBCARD.DATESTART. Neither this nor datecompleted is tied to the completed flag in
		''' this class, so a job marked completed can still load with no completion date.
		''' </summary>
		Private _datestart As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property datestart() As Nullable(Of Date)
			Get
				Return _datestart
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._datestart.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._datestart) Then
                    changed = True
                End If
				If changed = True Then
					Me._datestart = value
					PropertyHasChanged("datestart")
				End If
			End Set
		End Property


		''' <summary>
		''' Independent of datestart: nothing here compares the two dates, so a datecompleted
		''' earlier than datestart loads as it is.
		''' </summary>
		Private _datecompleted As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property datecompleted() As Nullable(Of Date)
			Get
				Return _datecompleted
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._datecompleted.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._datecompleted) Then
                    changed = True
                End If
				If changed = True Then
					Me._datecompleted = value
					PropertyHasChanged("datecompleted")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds JOBTYPES.DESCRIPTION, joined on JOBCARD.TYPENO. The type number itself is not part
		''' of this record.
		''' </summary>
		Private _jobtype As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property jobtype() As String
			Get
				Return _jobtype
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._jobtype IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._jobtype) Then
                    changed = True
                End If
				If changed = True Then
					Me._jobtype = value
					PropertyHasChanged("jobtype")
				End If
			End Set
		End Property


		''' <summary>
		''' Setting this does not refresh jobstatusd. The description only changes when the row is
		''' reloaded.
		''' </summary>
		Private _statusno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property statusno() As Nullable(Of Integer)
			Get
				Return _statusno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._statusno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._statusno) Then
                    changed = True
                End If
				If changed = True Then
					Me._statusno = value
					PropertyHasChanged("statusno")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds the JOBSTATUS description for statusno as it was at load time. It is null when no
		''' status row matches.
		''' </summary>
		Private _jobstatusd As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property jobstatusd() As String
			Get
				Return _jobstatusd
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._jobstatusd IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._jobstatusd) Then
                    changed = True
                End If
				If changed = True Then
					Me._jobstatusd = value
					PropertyHasChanged("jobstatusd")
				End If
			End Set
		End Property


		''' <summary>
		''' Straight from JOBCARD.TIMEPROMISED. It is a separate column from due_date, and the query
		''' neither compares nor coalesces the two.
		''' </summary>
		Private _timepromised As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property timepromised() As Nullable(Of Date)
			Get
				Return _timepromised
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._timepromised.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._timepromised) Then
                    changed = True
                End If
				If changed = True Then
					Me._timepromised = value
					PropertyHasChanged("timepromised")
				End If
			End Set
		End Property


		''' <summary>
		''' Source of empcode_rep, through the EMP_REP join on EMPLOYEES.EMPNO. Changing employeeno
		''' on a loaded record leaves empcode_rep at the code read at load time until the row is
		''' reloaded.
		''' </summary>
		Private _employeeno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property employeeno() As Nullable(Of Integer)
			Get
				Return _employeeno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._employeeno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._employeeno) Then
                    changed = True
                End If
				If changed = True Then
					Me._employeeno = value
					PropertyHasChanged("employeeno")
				End If
			End Set
		End Property


		''' <summary>
		''' Linked to empcode_tech through EMPLOYEES.EMPNO. The query joins EMPLOYEES twice, once
		''' for the technician and once for employeeno.
		''' </summary>
		Private _technicianno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property technicianno() As Nullable(Of Integer)
			Get
				Return _technicianno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._technicianno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._technicianno) Then
                    changed = True
                End If
				If changed = True Then
					Me._technicianno = value
					PropertyHasChanged("technicianno")
				End If
			End Set
		End Property


		''' <summary>
		''' Raw JOBCARD.QUOTENO, with no join. Null and 0 stay distinct in this nullable field.
		''' </summary>
		Private _quoteno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property quoteno() As Nullable(Of Integer)
			Get
				Return _quoteno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._quoteno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._quoteno) Then
                    changed = True
                End If
				If changed = True Then
					Me._quoteno = value
					PropertyHasChanged("quoteno")
				End If
			End Set
		End Property


		''' <summary>
		''' EMPCODE of the employee whose EMPNO equals technicianno. It is null when technicianno is
		''' null or has no matching employee.
		''' </summary>
		Private _empcode_tech As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property empcode_tech() As String
			Get
				Return _empcode_tech
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._empcode_tech IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._empcode_tech) Then
                    changed = True
                End If
				If changed = True Then
					Me._empcode_tech = value
					PropertyHasChanged("empcode_tech")
				End If
			End Set
		End Property


		''' <summary>
		''' EMPCODE of the employee whose EMPNO equals employeeno, taken from the second EMPLOYEES
		''' join.
		''' </summary>
		Private _empcode_rep As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property empcode_rep() As String
			Get
				Return _empcode_rep
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._empcode_rep IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._empcode_rep) Then
                    changed = True
                End If
				If changed = True Then
					Me._empcode_rep = value
					PropertyHasChanged("empcode_rep")
				End If
			End Set
		End Property


		''' <summary>
		''' Selected without a coalesce, unlike feedback_complete. A null column is therefore turned
		''' into False by the loaders rather than by the query.
		''' </summary>
		Private _is_ready_for_collection As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property is_ready_for_collection() As Boolean
			Get
				Return _is_ready_for_collection
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._is_ready_for_collection <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._is_ready_for_collection = value
					PropertyHasChanged("is_ready_for_collection")
				End If
			End Set
		End Property


		''' <summary>
		''' The query coalesces this to 0, so a job with no feedback row reads as False instead of
		''' null.
		''' </summary>
		Private _feedback_complete As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property feedback_complete() As Boolean
			Get
				Return _feedback_complete
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._feedback_complete <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._feedback_complete = value
					PropertyHasChanged("feedback_complete")
				End If
			End Set
		End Property


		''' <summary>
		''' Coalesced to 0 in the same way as feedback_complete. Without a feedback row, False means
		''' "no feedback", not "unresolved".
		''' </summary>
		Private _feedback_resolved As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property feedback_resolved() As Boolean
			Get
				Return _feedback_resolved
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._feedback_resolved <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._feedback_resolved = value
					PropertyHasChanged("feedback_resolved")
				End If
			End Set
		End Property


		''' <summary>
		''' Has no coalesce, so it is null whenever the job has no feedback row.
		''' </summary>
		Private _feedback_followupdate As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property feedback_followupdate() As Nullable(Of Date)
			Get
				Return _feedback_followupdate
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._feedback_followupdate.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._feedback_followupdate) Then
                    changed = True
                End If
				If changed = True Then
					Me._feedback_followupdate = value
					PropertyHasChanged("feedback_followupdate")
				End If
			End Set
		End Property


		''' <summary>
		''' Score from DB_SERVICE_FEEDBACK, held as Int16. The same rules apply to criteria1 through
		''' criteria5. Each is null when the job has no feedback row, and each is read through
		''' GetValue rather than a typed getter.
		''' </summary>
		Private _criteria1 As Nullable(Of Int16)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property criteria1() As Nullable(Of Int16)
			Get
				Return _criteria1
			End Get
			Set(ByVal value As Nullable(Of Int16))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._criteria1.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._criteria1) Then
                    changed = True
                End If
				If changed = True Then
					Me._criteria1 = value
					PropertyHasChanged("criteria1")
				End If
			End Set
		End Property


		''' <summary>
		''' One of five scores taken from the same feedback row. When the job has no feedback row,
		''' all five load as Nothing together.
		''' </summary>
		Private _criteria2 As Nullable(Of Int16)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property criteria2() As Nullable(Of Int16)
			Get
				Return _criteria2
			End Get
			Set(ByVal value As Nullable(Of Int16))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._criteria2.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._criteria2) Then
                    changed = True
                End If
				If changed = True Then
					Me._criteria2 = value
					PropertyHasChanged("criteria2")
				End If
			End Set
		End Property


		Private _criteria3 As Nullable(Of Int16)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property criteria3() As Nullable(Of Int16)
			Get
				Return _criteria3
			End Get
			Set(ByVal value As Nullable(Of Int16))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._criteria3.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._criteria3) Then
                    changed = True
                End If
				If changed = True Then
					Me._criteria3 = value
					PropertyHasChanged("criteria3")
				End If
			End Set
		End Property


		Private _criteria4 As Nullable(Of Int16)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property criteria4() As Nullable(Of Int16)
			Get
				Return _criteria4
			End Get
			Set(ByVal value As Nullable(Of Int16))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._criteria4.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._criteria4) Then
                    changed = True
                End If
				If changed = True Then
					Me._criteria4 = value
					PropertyHasChanged("criteria4")
				End If
			End Set
		End Property


		''' <summary>
		''' All five criteria come from the one DB_SERVICE_FEEDBACK row matched on JOBCARDNO. A job
		''' with two feedback rows therefore yields two records, each with its own set of scores.
		''' </summary>
		Private _criteria5 As Nullable(Of Int16)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property criteria5() As Nullable(Of Int16)
			Get
				Return _criteria5
			End Get
			Set(ByVal value As Nullable(Of Int16))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._criteria5.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._criteria5) Then
                    changed = True
                End If
				If changed = True Then
					Me._criteria5 = value
					PropertyHasChanged("criteria5")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds JOBCARD.ORDERCLIENT, the client's order reference. Purchase order numbers are kept
		''' separately in purchaseordernos.
		''' </summary>
		Private _orderno As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property orderno() As String
			Get
				Return _orderno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._orderno IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._orderno) Then
                    changed = True
                End If
				If changed = True Then
					Me._orderno = value
					PropertyHasChanged("orderno")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds at most the first 500 characters of JOBCARD.NOTE1, cast to varchar so the reader
		''' gets a plain string. Text beyond 500 characters is not loaded.
		''' </summary>
		Private _faultdescription As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property faultdescription() As String
			Get
				Return _faultdescription
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._faultdescription IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._faultdescription) Then
                    changed = True
                End If
				If changed = True Then
					Me._faultdescription = value
					PropertyHasChanged("faultdescription")
				End If
			End Set
		End Property


		''' <summary>
		''' Comes from DB_SERVICEITEMS, joined on JOBCARD.CUSTOMERSERVICEITEMNO. Both service item
		''' fields are null when no item matches.
		''' </summary>
		Private _serviceitem_description As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property serviceitem_description() As String
			Get
				Return _serviceitem_description
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._serviceitem_description IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._serviceitem_description) Then
                    changed = True
                End If
				If changed = True Then
					Me._serviceitem_description = value
					PropertyHasChanged("serviceitem_description")
				End If
			End Set
		End Property


		''' <summary>
		''' DB_SERVICEITEMS.ITEMCODE, aliased to serviceitem_code in the query so that the lowercase
		''' loader key can find it.
		''' </summary>
		Private _serviceitem_code As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property serviceitem_code() As String
			Get
				Return _serviceitem_code
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._serviceitem_code IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._serviceitem_code) Then
                    changed = True
                End If
				If changed = True Then
					Me._serviceitem_code = value
					PropertyHasChanged("serviceitem_code")
				End If
			End Set
		End Property


		''' <summary>
		''' Copied from JOBCARD.COMEBACK_OF. The query does not join it back to JOBCARD, so only the
		''' number is loaded and none of the referenced job's other columns.
		''' </summary>
		Private _comeback_of As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property comeback_of() As Nullable(Of Integer)
			Get
				Return _comeback_of
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._comeback_of.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._comeback_of) Then
                    changed = True
                End If
				If changed = True Then
					Me._comeback_of = value
					PropertyHasChanged("comeback_of")
				End If
			End Set
		End Property


		''' <summary>
		''' The four custom string columns are selected from JOBCARD unchanged. Unlike
		''' faultdescription and memo, they are neither cast nor truncated.
		''' </summary>
		Private _custom_str_1 As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custom_str_1() As String
			Get
				Return _custom_str_1
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._custom_str_1 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._custom_str_1) Then
                    changed = True
                End If
				If changed = True Then
					Me._custom_str_1 = value
					PropertyHasChanged("custom_str_1")
				End If
			End Set
		End Property


		Private _custom_str_2 As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custom_str_2() As String
			Get
				Return _custom_str_2
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._custom_str_2 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._custom_str_2) Then
                    changed = True
                End If
				If changed = True Then
					Me._custom_str_2 = value
					PropertyHasChanged("custom_str_2")
				End If
			End Set
		End Property


		Private _custom_str_3 As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custom_str_3() As String
			Get
				Return _custom_str_3
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._custom_str_3 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._custom_str_3) Then
                    changed = True
                End If
				If changed = True Then
					Me._custom_str_3 = value
					PropertyHasChanged("custom_str_3")
				End If
			End Set
		End Property


		Private _custom_str_4 As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custom_str_4() As String
			Get
				Return _custom_str_4
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._custom_str_4 IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._custom_str_4) Then
                    changed = True
                End If
				If changed = True Then
					Me._custom_str_4 = value
					PropertyHasChanged("custom_str_4")
				End If
			End Set
		End Property


		''' <summary>
		''' Both custom flags come unchanged from JOBCARD, and, like the other Booleans, a null
		''' column loads as False.
		''' </summary>
		Private _custom_bool_1 As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custom_bool_1() As Boolean
			Get
				Return _custom_bool_1
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._custom_bool_1 <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._custom_bool_1 = value
					PropertyHasChanged("custom_bool_1")
				End If
			End Set
		End Property


		Private _custom_bool_2 As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property custom_bool_2() As Boolean
			Get
				Return _custom_bool_2
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._custom_bool_2 <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._custom_bool_2 = value
					PropertyHasChanged("custom_bool_2")
				End If
			End Set
		End Property


		''' <summary>
		''' Join key for branch_name. Changing it does not refresh branch_name, which keeps the name
		''' read at load time.
		''' </summary>
		Private _branchno As Nullable(Of Integer)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property branchno() As Nullable(Of Integer)
			Get
				Return _branchno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._branchno.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._branchno) Then
                    changed = True
                End If
				If changed = True Then
					Me._branchno = value
					PropertyHasChanged("branchno")
				End If
			End Set
		End Property


		''' <summary>
		''' Comes from C_BRANCHES, joined on branchno. It is null when branchno has no matching
		''' branch.
		''' </summary>
		Private _branch_name As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property branch_name() As String
			Get
				Return _branch_name
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._branch_name IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._branch_name) Then
                    changed = True
                End If
				If changed = True Then
					Me._branch_name = value
					PropertyHasChanged("branch_name")
				End If
			End Set
		End Property


		''' <summary>
		''' Raw JOBCARD.IS_DEPOSIT_PAID. A null column loads as False.
		''' </summary>
		Private _is_deposit_paid As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property is_deposit_paid() As Boolean
			Get
				Return _is_deposit_paid
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._is_deposit_paid <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._is_deposit_paid = value
					PropertyHasChanged("is_deposit_paid")
				End If
			End Set
		End Property


		''' <summary>
		''' A null column loads as 0. This amount is read independently of is_deposit_paid, and the
		''' two are not checked against each other.
		''' </summary>
		Private _deposit_amount_paid As Decimal
		<Runtime.Serialization.DataMember> _
		Public Overridable Property deposit_amount_paid() As Decimal
			Get
				Return _deposit_amount_paid
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
                If Me._deposit_amount_paid <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._deposit_amount_paid = value
					PropertyHasChanged("deposit_amount_paid")
				End If
			End Set
		End Property


		''' <summary>
		''' Uses the same Decimal rules as the totals: comparison is by value, and a null column
		''' loads as 0.
		''' </summary>
		Private _counterreading As Decimal
		<Runtime.Serialization.DataMember> _
		Public Overridable Property counterreading() As Decimal
			Get
				Return _counterreading
			End Get
			Set(ByVal value As Decimal)
				Dim changed As Boolean = False
                If Me._counterreading <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._counterreading = value
					PropertyHasChanged("counterreading")
				End If
			End Set
		End Property


		''' <summary>
		''' Read as stored in JOBCARD.CAN_BE_FULFILLED. The query computes nothing for it, so it
		''' holds whatever value that column had when the row was read.
		''' </summary>
		Private _can_be_fulfilled As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property can_be_fulfilled() As Boolean
			Get
				Return _can_be_fulfilled
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._can_be_fulfilled <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._can_be_fulfilled = value
					PropertyHasChanged("can_be_fulfilled")
				End If
			End Set
		End Property


		''' <summary>
		''' The query always returns 0 here, so every loaded row starts unselected. The flag only
		''' changes through this setter, which raises PropertyHasChanged.
		''' </summary>
		Private _selected As Boolean
		<Runtime.Serialization.DataMember> _
		Public Overridable Property selected() As Boolean
			Get
				Return _selected
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
                If Me._selected <> value Then
                    changed = True
                End If
				If changed = True Then
					Me._selected = value
					PropertyHasChanged("selected")
				End If
			End Set
		End Property


		''' <summary>
		''' From JOBCARD.due_date, which the query writes in lower case, so its column name already
		''' equals the loader key.
		''' </summary>
		Private _due_date As Nullable(Of Date)
		<Runtime.Serialization.DataMember> _
		Public Overridable Property due_date() As Nullable(Of Date)
			Get
				Return _due_date
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim changed As Boolean = False
                If value.HasValue = False Then
                    If Me._due_date.HasValue = True Then changed = True
                ElseIf Not value.Equals(Me._due_date) Then
                    changed = True
                End If
				If changed = True Then
					Me._due_date = value
					PropertyHasChanged("due_date")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds at most the first 3200 characters of JOBCARD.MEMO, cast to varchar. Text beyond
		''' 3200 characters is not loaded.
		''' </summary>
		Private _memo As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property memo() As String
			Get
				Return _memo
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._memo IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._memo) Then
                    changed = True
                End If
				If changed = True Then
					Me._memo = value
					PropertyHasChanged("memo")
				End If
			End Set
		End Property


		''' <summary>
		''' Holds order numbers concatenated by the LIST aggregate in PORDERS4JOBS, as a single
		''' string rather than a collection. It is null when no order links to the job. Because the
		''' union keeps duplicates, the same order number can appear more than once.
		''' </summary>
		Private _purchaseordernos As String
		<Runtime.Serialization.DataMember> _
		Public Overridable Property purchaseordernos() As String
			Get
				Return _purchaseordernos
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
                If value Is Nothing Then
                    If Me._purchaseordernos IsNot Nothing Then changed = True
                ElseIf Not value.Equals(Me._purchaseordernos) Then
                    changed = True
                End If
				If changed = True Then
					Me._purchaseordernos = value
					PropertyHasChanged("purchaseordernos")
				End If
			End Set
		End Property


#End Region

#Region " TYPECLASS SERIALIZATION "

		''' <summary>
		''' Maps every field name to its type, using the same keys as _ToDictionary and the two
		''' loaders. The initial capacity of 59 equals the number of entries, so the dictionary
		''' never resizes while filling; adding a field means raising it. Short here is the same
		''' type as Int16 in the criteria properties. A new dictionary is built on every call.
		''' </summary>
		Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
			Dim result As New Generic.Dictionary(Of String, Type)(59)
			' Entries are added in property order, but a Dictionary makes no contract about
			' enumeration order, so callers should look types up by key rather than by position.
			result("jobno") = GetType(Nullable(Of Integer))
			result("datein") = GetType(Nullable(Of Date))
			result("editdate") = GetType(Nullable(Of Date))
			result("useredit") = GetType(Nullable(Of Integer))
			result("contact") = GetType(String)
			result("name") = GetType(String)
			result("initial") = GetType(String)
			result("custno") = GetType(Nullable(Of Integer))
			result("jobcardtype") = GetType(String)
			result("jobcardtypedesc") = GetType(String)
			' Booleans and Decimals are listed as plain value types even where the query can
			' return null. This matches the loaders, which turn a null column into False or 0.
			result("completed") = GetType(Boolean)
			result("aktief") = GetType(Boolean)
			result("cancelled") = GetType(Boolean)
			result("bin") = GetType(String)
			result("contact_telno") = GetType(String)
			result("invoiceno") = GetType(Nullable(Of Integer))
			result("total_exc") = GetType(Decimal)
			result("total_inc") = GetType(Decimal)
			result("datestart") = GetType(Nullable(Of Date))
			result("datecompleted") = GetType(Nullable(Of Date))
			result("jobtype") = GetType(String)
			result("statusno") = GetType(Nullable(Of Integer))
			result("jobstatusd") = GetType(String)
			result("timepromised") = GetType(Nullable(Of Date))
			result("employeeno") = GetType(Nullable(Of Integer))
			result("technicianno") = GetType(Nullable(Of Integer))
			result("quoteno") = GetType(Nullable(Of Integer))
			result("empcode_tech") = GetType(String)
			result("empcode_rep") = GetType(String)
			result("is_ready_for_collection") = GetType(Boolean)
			result("feedback_complete") = GetType(Boolean)
			result("feedback_resolved") = GetType(Boolean)
			result("feedback_followupdate") = GetType(Nullable(Of Date))
			' Short and Int16 are the same type, so this entry matches the criteria property
			' declarations.
			result("criteria1") = GetType(Nullable(Of Short))
			result("criteria2") = GetType(Nullable(Of Short))
			result("criteria3") = GetType(Nullable(Of Short))
			result("criteria4") = GetType(Nullable(Of Short))
			result("criteria5") = GetType(Nullable(Of Short))
			result("orderno") = GetType(String)
			result("faultdescription") = GetType(String)
			result("serviceitem_description") = GetType(String)
			result("serviceitem_code") = GetType(String)
			result("comeback_of") = GetType(Nullable(Of Integer))
			result("custom_str_1") = GetType(String)
			result("custom_str_2") = GetType(String)
			result("custom_str_3") = GetType(String)
			result("custom_str_4") = GetType(String)
			result("custom_bool_1") = GetType(Boolean)
			result("custom_bool_2") = GetType(Boolean)
			result("branchno") = GetType(Nullable(Of Integer))
			result("branch_name") = GetType(String)
			result("is_deposit_paid") = GetType(Boolean)
			result("deposit_amount_paid") = GetType(Decimal)
			result("counterreading") = GetType(Decimal)
			result("can_be_fulfilled") = GetType(Boolean)
			result("selected") = GetType(Boolean)
			result("due_date") = GetType(Nullable(Of Date))
			result("memo") = GetType(String)
			result("purchaseordernos") = GetType(String)
			Return result
		End Function

		''' <summary>
		''' Only keys present in dict are applied. Absent keys leave the current field untouched, so
		''' a partial dictionary updates only part of the record. Fields are set directly, bypassing
		''' the setters, so no PropertyHasChanged fires. DBNull.Value becomes Nothing for string and
		''' nullable fields, False for Booleans and 0 for Decimals. dict itself must not be Nothing.
		''' Key matching uses whatever comparer dict was created with.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			' This is reused as the out slot for every lookup. Each successful TryGetValue
			' overwrites it, and a failed one skips the branch, so no value leaks from one key
			' into the next.
			Dim obj As Object = Nothing

            ' Each key writes only its own field, so the order of these blocks does not change the
            ' result of a successful load. It only decides which fields are already set when a
            ' conversion throws.
            If dict.TryGetValue("jobno", obj) Then
                If (obj Is DBNull.Value) Then
                    ' The test compares by reference with DBNull.Value. A key that holds a plain
                    ' Nothing skips this branch and reaches CType, which also produces an empty
                    ' nullable, so both forms load the same.
                    Me._jobno = Nothing
                Else
                    ' CType converts the stored object to the field's type. A value that cannot be
                    ' converted throws and ends the load, leaving the fields read before it
                    ' already assigned and the later ones unchanged.
                    Me._jobno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("datein", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._datein = Nothing
                Else
                    Me._datein = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("editdate", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._editdate = Nothing
                Else
                    Me._editdate = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("useredit", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._useredit = Nothing
                Else
                    Me._useredit = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("contact", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._contact = Nothing
                Else
                    ' CType to String on an Object turns a boxed number into its text, so 42
                    ' stored under this key loads as "42" rather than failing.
                    Me._contact = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("name", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._name = Nothing
                Else
                    Me._name = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("initial", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._initial = Nothing
                Else
                    Me._initial = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("custno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custno = Nothing
                Else
                    Me._custno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("jobcardtype", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._jobcardtype = Nothing
                Else
                    Me._jobcardtype = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("jobcardtypedesc", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._jobcardtypedesc = Nothing
                Else
                    Me._jobcardtypedesc = CType(obj, String)
                End If
            End If

            ' A DBNull Boolean reads as False, the same as on the reader path, so null and false
            ' look identical once loaded.
            If dict.TryGetValue("completed", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._completed = False
                Else
                    ' CType to Boolean on an Object also accepts numbers and text: a boxed 0 gives
                    ' False, any other number gives True, and "True" or "False" are parsed. A key
                    ' holding Nothing gives False.
                    Me._completed = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("aktief", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._aktief = False
                Else
                    Me._aktief = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("cancelled", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._cancelled = False
                Else
                    Me._cancelled = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("bin", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._bin = Nothing
                Else
                    Me._bin = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("contact_telno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._contact_telno = Nothing
                Else
                    Me._contact_telno = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("invoiceno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._invoiceno = Nothing
                Else
                    Me._invoiceno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("total_exc", obj) Then
                If (obj Is DBNull.Value) Then
                    ' A DBNull Decimal becomes 0 here; _FromSQLReader gives the same result for a
                    ' null column.
                    Me._total_exc = 0
                Else
                    Me._total_exc = CType(obj, Decimal)
                End If
            End If

            If dict.TryGetValue("total_inc", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._total_inc = 0
                Else
                    ' A key that holds Nothing rather than DBNull goes through CType and also
                    ' loads as 0, so Nothing, DBNull and zero all end up the same.
                    Me._total_inc = CType(obj, Decimal)
                End If
            End If

            If dict.TryGetValue("datestart", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._datestart = Nothing
                Else
                    Me._datestart = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("datecompleted", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._datecompleted = Nothing
                Else
                    Me._datecompleted = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("jobtype", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._jobtype = Nothing
                Else
                    Me._jobtype = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("statusno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._statusno = Nothing
                Else
                    Me._statusno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("jobstatusd", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._jobstatusd = Nothing
                Else
                    Me._jobstatusd = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("timepromised", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._timepromised = Nothing
                Else
                    Me._timepromised = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("employeeno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._employeeno = Nothing
                Else
                    Me._employeeno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("technicianno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._technicianno = Nothing
                Else
                    Me._technicianno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("quoteno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._quoteno = Nothing
                Else
                    Me._quoteno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("empcode_tech", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._empcode_tech = Nothing
                Else
                    Me._empcode_tech = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("empcode_rep", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._empcode_rep = Nothing
                Else
                    Me._empcode_rep = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("is_ready_for_collection", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._is_ready_for_collection = False
                Else
                    Me._is_ready_for_collection = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("feedback_complete", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._feedback_complete = False
                Else
                    Me._feedback_complete = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("feedback_resolved", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._feedback_resolved = False
                Else
                    Me._feedback_resolved = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("feedback_followupdate", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._feedback_followupdate = Nothing
                Else
                    Me._feedback_followupdate = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("criteria1", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._criteria1 = Nothing
                Else
                    Me._criteria1 = CType(obj, Nullable(Of Int16))
                End If
            End If

            If dict.TryGetValue("criteria2", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._criteria2 = Nothing
                Else
                    Me._criteria2 = CType(obj, Nullable(Of Int16))
                End If
            End If

            If dict.TryGetValue("criteria3", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._criteria3 = Nothing
                Else
                    Me._criteria3 = CType(obj, Nullable(Of Int16))
                End If
            End If

            If dict.TryGetValue("criteria4", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._criteria4 = Nothing
                Else
                    Me._criteria4 = CType(obj, Nullable(Of Int16))
                End If
            End If

            If dict.TryGetValue("criteria5", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._criteria5 = Nothing
                Else
                    Me._criteria5 = CType(obj, Nullable(Of Int16))
                End If
            End If

            If dict.TryGetValue("orderno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._orderno = Nothing
                Else
                    Me._orderno = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("faultdescription", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._faultdescription = Nothing
                Else
                    Me._faultdescription = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("serviceitem_description", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._serviceitem_description = Nothing
                Else
                    Me._serviceitem_description = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("serviceitem_code", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._serviceitem_code = Nothing
                Else
                    Me._serviceitem_code = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("comeback_of", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._comeback_of = Nothing
                Else
                    Me._comeback_of = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("custom_str_1", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custom_str_1 = Nothing
                Else
                    Me._custom_str_1 = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("custom_str_2", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custom_str_2 = Nothing
                Else
                    Me._custom_str_2 = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("custom_str_3", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custom_str_3 = Nothing
                Else
                    Me._custom_str_3 = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("custom_str_4", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custom_str_4 = Nothing
                Else
                    Me._custom_str_4 = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("custom_bool_1", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custom_bool_1 = False
                Else
                    Me._custom_bool_1 = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("custom_bool_2", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._custom_bool_2 = False
                Else
                    Me._custom_bool_2 = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("branchno", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._branchno = Nothing
                Else
                    Me._branchno = CType(obj, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("branch_name", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._branch_name = Nothing
                Else
                    Me._branch_name = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("is_deposit_paid", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._is_deposit_paid = False
                Else
                    Me._is_deposit_paid = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("deposit_amount_paid", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._deposit_amount_paid = 0
                Else
                    Me._deposit_amount_paid = CType(obj, Decimal)
                End If
            End If

            If dict.TryGetValue("counterreading", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._counterreading = 0
                Else
                    Me._counterreading = CType(obj, Decimal)
                End If
            End If

            If dict.TryGetValue("can_be_fulfilled", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._can_be_fulfilled = False
                Else
                    Me._can_be_fulfilled = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("selected", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._selected = False
                Else
                    Me._selected = CType(obj, Boolean)
                End If
            End If

            If dict.TryGetValue("due_date", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._due_date = Nothing
                Else
                    Me._due_date = CType(obj, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("memo", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._memo = Nothing
                Else
                    Me._memo = CType(obj, String)
                End If
            End If

            If dict.TryGetValue("purchaseordernos", obj) Then
                If (obj Is DBNull.Value) Then
                    Me._purchaseordernos = Nothing
                Else
                    ' The order list stays one string. Nothing here splits it into separate order
                    ' numbers.
                    Me._purchaseordernos = CType(obj, String)
                End If
            End If

		End Sub

		''' <summary>
		''' Builds a fresh dictionary on each call, with the same 59 keys as _Fields. Nullable
		''' fields that hold no value are stored as Nothing, not DBNull.Value. _FromDictionary turns
		''' Nothing back into Nothing for those fields, so a round trip keeps them empty.
		''' </summary>
		Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
			Dim result As New Generic.Dictionary(Of String, Object)(59)
			' Value-type fields are boxed copies, so later changes to this record do not show up
			' in a dictionary already returned.
			result("jobno") = Me._jobno
			' A Nullable that holds a value is boxed as its plain underlying value. A reader of
			' this dictionary therefore sees a Date or Nothing, never a Nullable wrapper, and the
			' same holds for the Integer and Int16 entries.
			result("datein") = Me._datein
			result("editdate") = Me._editdate
			result("useredit") = Me._useredit
			' Strings are stored by reference, but since .NET strings are immutable, a later
			' assignment to this record replaces its field without altering the string already in
			' the dictionary.
			result("contact") = Me._contact
			result("name") = Me._name
			result("initial") = Me._initial
			result("custno") = Me._custno
			result("jobcardtype") = Me._jobcardtype
			result("jobcardtypedesc") = Me._jobcardtypedesc
			' Booleans are always stored as True or False, so a column that was null in the
			' database comes back here as False, never as DBNull or Nothing.
			result("completed") = Me._completed
			result("aktief") = Me._aktief
			result("cancelled") = Me._cancelled
			result("bin") = Me._bin
			result("contact_telno") = Me._contact_telno
			result("invoiceno") = Me._invoiceno
			' A boxed Decimal keeps its scale, so a total loaded as 10.50 stays 10.50 in the
			' dictionary rather than 10.5.
			result("total_exc") = Me._total_exc
			result("total_inc") = Me._total_inc
			result("datestart") = Me._datestart
			result("datecompleted") = Me._datecompleted
			result("jobtype") = Me._jobtype
			result("statusno") = Me._statusno
			result("jobstatusd") = Me._jobstatusd
			result("timepromised") = Me._timepromised
			result("employeeno") = Me._employeeno
			result("technicianno") = Me._technicianno
			result("quoteno") = Me._quoteno
			result("empcode_tech") = Me._empcode_tech
			result("empcode_rep") = Me._empcode_rep
			result("is_ready_for_collection") = Me._is_ready_for_collection
			result("feedback_complete") = Me._feedback_complete
			result("feedback_resolved") = Me._feedback_resolved
			result("feedback_followupdate") = Me._feedback_followupdate
			result("criteria1") = Me._criteria1
			result("criteria2") = Me._criteria2
			result("criteria3") = Me._criteria3
			result("criteria4") = Me._criteria4
			result("criteria5") = Me._criteria5
			result("orderno") = Me._orderno
			result("faultdescription") = Me._faultdescription
			result("serviceitem_description") = Me._serviceitem_description
			result("serviceitem_code") = Me._serviceitem_code
			result("comeback_of") = Me._comeback_of
			result("custom_str_1") = Me._custom_str_1
			result("custom_str_2") = Me._custom_str_2
			result("custom_str_3") = Me._custom_str_3
			result("custom_str_4") = Me._custom_str_4
			result("custom_bool_1") = Me._custom_bool_1
			result("custom_bool_2") = Me._custom_bool_2
			result("branchno") = Me._branchno
			result("branch_name") = Me._branch_name
			result("is_deposit_paid") = Me._is_deposit_paid
			result("deposit_amount_paid") = Me._deposit_amount_paid
			result("counterreading") = Me._counterreading
			result("can_be_fulfilled") = Me._can_be_fulfilled
			' Copies the current selection state. A round trip through _ToDictionary and
			' _FromDictionary therefore keeps a row selected, although a reload through the query
			' always starts it unselected.
			result("selected") = Me._selected
			result("due_date") = Me._due_date
			result("memo") = Me._memo
			result("purchaseordernos") = Me._purchaseordernos
			' The caller owns the returned dictionary. Editing it changes nothing in this record
			' unless it is passed back to _FromDictionary.
			Return result
		End Function

		''' <summary>
		''' colidx maps column names to ordinals in reader, and the caller must have the reader
		''' positioned on a row. A name absent from colidx leaves that field at its current value.
		''' The keys looked up here are all lowercase, while the query's aliases include mixed case
		''' such as JobCardTypeDesc and FEEDBACK_COMPLETE. Those columns are found only if colidx is
		''' built so that these lowercase names match. The typed getters such as GetInt32,
		''' GetDecimal, GetDateTime and GetBoolean expect the provider value to be that type, and a
		''' column of another type throws part way through, leaving earlier fields already assigned.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Collections.Generic.Dictionary(Of String, Integer))
			' Reused as the out slot for every column lookup. TryGetValue overwrites it before
			' each use.
			Dim idx As Integer = 0
		
			' A key missing from colidx leaves the field as it was. If one record object is reused
			' across several rows, a value from the previous row can therefore remain in any field
			' whose column is not mapped.
			If colidx.TryGetValue("jobno", idx) Then
                ' IsDBNull has to be checked first, because the typed getters do not return
                ' Nothing for a null column.
                If reader.IsDBNull(idx) Then
                    Me._jobno = Nothing
                Else
                    ' GetInt32 returns a plain Integer, which widens implicitly into the nullable
                    ' field.
                    Me._jobno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("datein", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._datein = Nothing
                Else
                    ' The Date keeps whatever Kind the provider assigns. Nothing here converts
                    ' between time zones.
                    Me._datein = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("editdate", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._editdate = Nothing
                Else
                    Me._editdate = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("useredit", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._useredit = Nothing
                Else
                    Me._useredit = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("contact", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._contact = Nothing
                Else
                    ' GetString returns the column text as it is. Nothing here trims or normalises
                    ' it, so a padded value keeps its trailing spaces.
                    Me._contact = reader.GetString(idx)
                End If
            End If

            ' The query coalesces NAME to 'Cash', so with __SQL_Select_All this null branch is not
            ' reached. It only matters if the column is produced some other way.
            If colidx.TryGetValue("name", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._name = Nothing
                Else
                    Me._name = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("initial", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._initial = Nothing
                Else
                    Me._initial = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custno = Nothing
                Else
                    Me._custno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("jobcardtype", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._jobcardtype = Nothing
                Else
                    Me._jobcardtype = reader.GetString(idx)
                End If
            End If

            ' The CASE always ends in 'UNKNOWN', so rows from __SQL_Select_All never take this
            ' null branch.
            If colidx.TryGetValue("jobcardtypedesc", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._jobcardtypedesc = Nothing
                Else
                    Me._jobcardtypedesc = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("completed", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._completed = False
                Else
                    Me._completed = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("aktief", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._aktief = False
                Else
                    Me._aktief = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("cancelled", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._cancelled = False
                Else
                    Me._cancelled = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("bin", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bin = Nothing
                Else
                    Me._bin = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("contact_telno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._contact_telno = Nothing
                Else
                    Me._contact_telno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("invoiceno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._invoiceno = Nothing
                Else
                    Me._invoiceno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("total_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    ' Assigning Nothing to a Decimal field stores 0, the same value the dictionary
                    ' path writes for DBNull. A null total therefore cannot be told apart from a
                    ' zero total after loading.
                    Me._total_exc = Nothing
                Else
                    Me._total_exc = reader.GetDecimal(idx)
                End If
            End If

            If colidx.TryGetValue("total_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._total_inc = Nothing
                Else
                    Me._total_inc = reader.GetDecimal(idx)
                End If
            End If

            If colidx.TryGetValue("datestart", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._datestart = Nothing
                Else
                    Me._datestart = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("datecompleted", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._datecompleted = Nothing
                Else
                    Me._datecompleted = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("jobtype", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._jobtype = Nothing
                Else
                    Me._jobtype = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("statusno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._statusno = Nothing
                Else
                    Me._statusno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("jobstatusd", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._jobstatusd = Nothing
                Else
                    Me._jobstatusd = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("timepromised", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._timepromised = Nothing
                Else
                    Me._timepromised = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("employeeno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._employeeno = Nothing
                Else
                    Me._employeeno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("technicianno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._technicianno = Nothing
                Else
                    Me._technicianno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("quoteno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._quoteno = Nothing
                Else
                    Me._quoteno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("empcode_tech", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._empcode_tech = Nothing
                Else
                    Me._empcode_tech = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("empcode_rep", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._empcode_rep = Nothing
                Else
                    Me._empcode_rep = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("is_ready_for_collection", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._is_ready_for_collection = False
                Else
                    Me._is_ready_for_collection = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("feedback_complete", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._feedback_complete = False
                Else
                    Me._feedback_complete = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("feedback_resolved", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._feedback_resolved = False
                Else
                    Me._feedback_resolved = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("feedback_followupdate", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._feedback_followupdate = Nothing
                Else
                    Me._feedback_followupdate = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("criteria1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._criteria1 = Nothing
                Else
                    ' Read as Object through GetValue and converted with CType, instead of through
                    ' a typed getter. A value that cannot be converted, or that lies outside
                    ' -32768..32767, fails with an exception either way.
                    Me._criteria1 = CType(reader.GetValue(idx), Nullable(Of Int16))
                End If
            End If

            If colidx.TryGetValue("criteria2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._criteria2 = Nothing
                Else
                    Me._criteria2 = CType(reader.GetValue(idx), Nullable(Of Int16))
                End If
            End If

            If colidx.TryGetValue("criteria3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._criteria3 = Nothing
                Else
                    Me._criteria3 = CType(reader.GetValue(idx), Nullable(Of Int16))
                End If
            End If

            If colidx.TryGetValue("criteria4", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._criteria4 = Nothing
                Else
                    Me._criteria4 = CType(reader.GetValue(idx), Nullable(Of Int16))
                End If
            End If

            If colidx.TryGetValue("criteria5", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._criteria5 = Nothing
                Else
                    Me._criteria5 = CType(reader.GetValue(idx), Nullable(Of Int16))
                End If
            End If

            ' The query aliases JOBCARD.ORDERCLIENT as orderno, so this key matches the alias, not
            ' the underlying column name.
            If colidx.TryGetValue("orderno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._orderno = Nothing
                Else
                    Me._orderno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("faultdescription", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._faultdescription = Nothing
                Else
                    Me._faultdescription = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("serviceitem_description", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._serviceitem_description = Nothing
                Else
                    Me._serviceitem_description = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("serviceitem_code", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._serviceitem_code = Nothing
                Else
                    Me._serviceitem_code = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("comeback_of", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._comeback_of = Nothing
                Else
                    Me._comeback_of = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_1 = Nothing
                Else
                    Me._custom_str_1 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_2 = Nothing
                Else
                    Me._custom_str_2 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_3", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_3 = Nothing
                Else
                    Me._custom_str_3 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_str_4", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_str_4 = Nothing
                Else
                    Me._custom_str_4 = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("custom_bool_1", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_bool_1 = False
                Else
                    Me._custom_bool_1 = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("custom_bool_2", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custom_bool_2 = False
                Else
                    Me._custom_bool_2 = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("branchno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._branchno = Nothing
                Else
                    Me._branchno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("branch_name", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._branch_name = Nothing
                Else
                    Me._branch_name = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("is_deposit_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._is_deposit_paid = False
                Else
                    Me._is_deposit_paid = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("deposit_amount_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._deposit_amount_paid = Nothing
                Else
                    Me._deposit_amount_paid = reader.GetDecimal(idx)
                End If
            End If

            If colidx.TryGetValue("counterreading", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._counterreading = Nothing
                Else
                    Me._counterreading = reader.GetDecimal(idx)
                End If
            End If

            If colidx.TryGetValue("can_be_fulfilled", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._can_be_fulfilled = False
                Else
                    Me._can_be_fulfilled = reader.GetBoolean(idx)
                End If
            End If

            ' The query emits a literal 0 for every row, so this column is never null for rows
            ' from __SQL_Select_All.
            If colidx.TryGetValue("selected", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._selected = False
                Else
                    Me._selected = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("due_date", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._due_date = Nothing
                Else
                    Me._due_date = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("memo", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._memo = Nothing
                Else
                    Me._memo = reader.GetString(idx)
                End If
            End If

            ' This is the last block. Only the names looked up in this method are read from the
            ' reader, and any other column in the result is ignored.
            If colidx.TryGetValue("purchaseordernos", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._purchaseordernos = Nothing
                Else
                    Me._purchaseordernos = reader.GetString(idx)
                End If
            End If

		End Sub
#End Region

#Region " QUERIES "
		
		''' <summary>
		''' This is the text of the query that fills this record. The XML literal with CDATA keeps
		''' the SQL verbatim, so characters such as &lt; and &amp; need no escaping; .Value returns
		''' the inner text. A column added here needs a backing field, a property, and an entry in
		''' _Fields, _FromDictionary, _ToDictionary and _FromSQLReader, or it is read and then
		''' dropped.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember>
		Public Overrides ReadOnly Property __SQL_Select_All As String
			Get
				' PORDERS4JOBS gathers the order numbers linked to each job in two ways: directly
				' on ST_ORDER.JOBCARDNO, or through an order detail line in
				' St_Order_Lnkdetailjobcard. UNION ALL keeps duplicates, so an order linked both
				' ways, or through two of its detail lines, is listed more than once. GROUP BY
				' jobcardno leaves one row per job, so the final left join to it never adds rows.
				' Every join below is an outer join, so a job card still appears when its
				' customer, type, status, bin, employees, feedback, service item, branch or orders
				' are missing; those columns then come back null. A join that matches several
				' rows, such as more than one feedback row for a job, repeats the job card once
				' per match.
				Return <sql><![CDATA[with PORDERS4JOBS as (
select 
jobcardno,list(orderno) as purchaseordernos
FROM
(
select orderno,JOBCARDNO from ST_ORDER where JOBCARDNO is not null
UNION ALL
select ST_ORDER_DETAIL.ORDERNO,St_Order_Lnkdetailjobcard.JOBCARDNO from St_Order_Lnkdetailjobcard inner join ST_ORDER_DETAIL on (St_Order_Lnkdetailjobcard.ORDERDETAILNO = ST_ORDER_DETAIL.ORDERDETAILNO)
)
GROUP BY jobcardno
)
SELECT
  JOBCARD.JOBNO,
  JOBCARD.DATEIN,
  JOBCARD.EDITDATE,     
  JOBCARD.USEREDIT,
  JOBCARD.CONTACT,
  coalesce(cast(DBMASTER.NAME as varchar(150)),cast('Cash' as varchar(150))) as name,
  DBMASTER.INITIAL,
  JOBCARD.CUSTNO,
  JOBCARD.JOBCARDTYPE,
  CASE WHEN JOBCARD.JOBCARDTYPE = 'C' THEN 'Cash' WHEN JOBCARD.JOBCARDTYPE = 'A' THEN 'Account' WHEN JOBCARD.JOBCARDTYPE = 'I' THEN 'Internal' ELSE 'UNKNOWN' END AS JobCardTypeDesc,
  JOBCARD.COMPLETED,
  JOBCARD.AKTIEF,
  JOBCARD.CANCELLED,
  STBINLOCATIONS.DESCRIPTION AS Bin,
  JOBCARD.CONTACT_TELNO,
  JOBCARD.INVOICENO,
  JOBCARD.TOTAL_EXC,
  JOBCARD.TOTAL_INC,
  JOBCARD.DATESTART,
  JOBCARD.DATECOMPLETED,
  JOBTYPES.DESCRIPTION AS JobType,           
  JOBCARD.STATUSNO,
  JOBSTATUS.DESCRIPTION AS JobStatusD,
  JOBCARD.TIMEPROMISED,
  JOBCARD.EMPLOYEENO,
  JOBCARD.TECHNICIANNO,
  JOBCARD.QUOTENO,
  EMP_TECH.EMPCODE AS empcode_tech,
  EMP_REP.EMPCODE AS empcode_rep,
  JOBCARD.IS_READY_FOR_COLLECTION,
  coalesce(DB_SERVICE_FEEDBACK.FEEDBACK_COMPLETE,0) as FEEDBACK_COMPLETE,
  coalesce(DB_SERVICE_FEEDBACK.RESOLVED,0) as feedback_resolved,
  DB_SERVICE_FEEDBACK.FOLLOWUPDATE as feedback_FOLLOWUPDATE,
  DB_SERVICE_FEEDBACK.CRITERIA1, 
  DB_SERVICE_FEEDBACK.CRITERIA2,
  DB_SERVICE_FEEDBACK.CRITERIA3,
  DB_SERVICE_FEEDBACK.CRITERIA4,
  DB_SERVICE_FEEDBACK.CRITERIA5,
  JOBCARD.ORDERCLIENT as orderno,
  cast(substring(jobcard.note1 from 1 for 500) as varchar(500)) as faultdescription,
  DB_SERVICEITEMS.DESCRIPTION as serviceitem_description,
  DB_SERVICEITEMS.ITEMCODE as serviceitem_code,
  JOBCARD.COMEBACK_OF,
  JOBCARD.CUSTOM_STR_1,
  JOBCARD.CUSTOM_STR_2,
  JOBCARD.CUSTOM_STR_3,
  JOBCARD.CUSTOM_STR_4,
  JOBCARD.CUSTOM_BOOL_1,
  JOBCARD.CUSTOM_BOOL_2,
  JOBCARD.BRANCHNO,
  C_BRANCHES.BRANCH_NAME,    
  JOBCARD.IS_DEPOSIT_PAID, 
  JOBCARD.DEPOSIT_AMOUNT_PAID,
  JOBCARD.COUNTERREADING,           
  JOBCARD.CAN_BE_FULFILLED,
  0 as selected,
  JOBCARD.due_date,
  cast(SUBSTRING(JOBCARD.MEMO FROM 1 FOR 3200) as VARCHAR(3200)) as memo,
  PORDERS4JOBS.purchaseordernos
FROM
  JOBCARD
  LEFT OUTER JOIN JOBTYPES ON JOBCARD.TYPENO = JOBTYPES.TYPENO
  LEFT OUTER JOIN JOBSTATUS ON JOBCARD.STATUSNO = JOBSTATUS.STATUSNO
  LEFT OUTER JOIN STBINLOCATIONS ON JOBCARD.BINNO = STBINLOCATIONS.GROUPNO
  LEFT OUTER JOIN DBMASTER ON JOBCARD.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMP_TECH ON JOBCARD.TECHNICIANNO = EMP_TECH.EMPNO
  LEFT JOIN EMPLOYEES EMP_REP ON JOBCARD.EMPLOYEENO = EMP_REP.EMPNO    
  left join DB_SERVICE_FEEDBACK on JOBCARD.JOBNO = DB_SERVICE_FEEDBACK.JOBCARDNO
  LEFT JOIN DB_SERVICEITEMS ON JOBCARD.CUSTOMERSERVICEITEMNO = DB_SERVICEITEMS.SERVICEITEMNO
  left join C_BRANCHES on (JOBCARD.BRANCHNO = C_BRANCHES.BRANCHNO)
  left join PORDERS4JOBS on PORDERS4JOBS.jobcardno = jobcard.jobno 
]]></sql>.Value
			End Get
		End Property

		''' <summary>
		''' Like __SQL_Select_All, it is excluded from data-contract serialization, so the query
		''' text does not travel with serialized records.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember>
		Public Overrides ReadOnly Property __SQL_Count_All As String
			Get
				' This wraps the whole select as a derived table, so it counts exactly the rows
				' that query returns, including any a join repeats. A job card with two feedback
				' rows counts 2, not 1. The inner text is a separate literal from __SQL_Select_All
				' and must be edited in step with it, or the count and the rows shown drift apart.
				Return <sql><![CDATA[SELECT count(*) FROM (with PORDERS4JOBS as (
select 
jobcardno,list(orderno) as purchaseordernos
FROM
(
select orderno,JOBCARDNO from ST_ORDER where JOBCARDNO is not null
UNION ALL
select ST_ORDER_DETAIL.ORDERNO,St_Order_Lnkdetailjobcard.JOBCARDNO from St_Order_Lnkdetailjobcard inner join ST_ORDER_DETAIL on (St_Order_Lnkdetailjobcard.ORDERDETAILNO = ST_ORDER_DETAIL.ORDERDETAILNO)
)
GROUP BY jobcardno
)
SELECT
  JOBCARD.JOBNO,
  JOBCARD.DATEIN,
  JOBCARD.EDITDATE,     
  JOBCARD.USEREDIT,
  JOBCARD.CONTACT,
  coalesce(cast(DBMASTER.NAME as varchar(150)),cast('Cash' as varchar(150))) as name,
  DBMASTER.INITIAL,
  JOBCARD.CUSTNO,
  JOBCARD.JOBCARDTYPE,
  CASE WHEN JOBCARD.JOBCARDTYPE = 'C' THEN 'Cash' WHEN JOBCARD.JOBCARDTYPE = 'A' THEN 'Account' WHEN JOBCARD.JOBCARDTYPE = 'I' THEN 'Internal' ELSE 'UNKNOWN' END AS JobCardTypeDesc,
  JOBCARD.COMPLETED,
  JOBCARD.AKTIEF,
  JOBCARD.CANCELLED,
  STBINLOCATIONS.DESCRIPTION AS Bin,
  JOBCARD.CONTACT_TELNO,
  JOBCARD.INVOICENO,
  JOBCARD.TOTAL_EXC,
  JOBCARD.TOTAL_INC,
  JOBCARD.DATESTART,
  JOBCARD.DATECOMPLETED,
  JOBTYPES.DESCRIPTION AS JobType,           
  JOBCARD.STATUSNO,
  JOBSTATUS.DESCRIPTION AS JobStatusD,
  JOBCARD.TIMEPROMISED,
  JOBCARD.EMPLOYEENO,
  JOBCARD.TECHNICIANNO,
  JOBCARD.QUOTENO,
  EMP_TECH.EMPCODE AS empcode_tech,
  EMP_REP.EMPCODE AS empcode_rep,
  JOBCARD.IS_READY_FOR_COLLECTION,
  coalesce(DB_SERVICE_FEEDBACK.FEEDBACK_COMPLETE,0) as FEEDBACK_COMPLETE,
  coalesce(DB_SERVICE_FEEDBACK.RESOLVED,0) as feedback_resolved,
  DB_SERVICE_FEEDBACK.FOLLOWUPDATE as feedback_FOLLOWUPDATE,
  DB_SERVICE_FEEDBACK.CRITERIA1, 
  DB_SERVICE_FEEDBACK.CRITERIA2,
  DB_SERVICE_FEEDBACK.CRITERIA3,
  DB_SERVICE_FEEDBACK.CRITERIA4,
  DB_SERVICE_FEEDBACK.CRITERIA5,
  JOBCARD.ORDERCLIENT as orderno,
  cast(substring(jobcard.note1 from 1 for 500) as varchar(500)) as faultdescription,
  DB_SERVICEITEMS.DESCRIPTION as serviceitem_description,
  DB_SERVICEITEMS.ITEMCODE as serviceitem_code,
  JOBCARD.COMEBACK_OF,
  JOBCARD.CUSTOM_STR_1,
  JOBCARD.CUSTOM_STR_2,
  JOBCARD.CUSTOM_STR_3,
  JOBCARD.CUSTOM_STR_4,
  JOBCARD.CUSTOM_BOOL_1,
  JOBCARD.CUSTOM_BOOL_2,
  JOBCARD.BRANCHNO,
  C_BRANCHES.BRANCH_NAME,    
  JOBCARD.IS_DEPOSIT_PAID, 
  JOBCARD.DEPOSIT_AMOUNT_PAID,
  JOBCARD.COUNTERREADING,           
  JOBCARD.CAN_BE_FULFILLED,
  0 as selected,
  JOBCARD.due_date,
  cast(SUBSTRING(JOBCARD.MEMO FROM 1 FOR 3200) as VARCHAR(3200)) as memo,
  PORDERS4JOBS.purchaseordernos
FROM
  JOBCARD
  LEFT OUTER JOIN JOBTYPES ON JOBCARD.TYPENO = JOBTYPES.TYPENO
  LEFT OUTER JOIN JOBSTATUS ON JOBCARD.STATUSNO = JOBSTATUS.STATUSNO
  LEFT OUTER JOIN STBINLOCATIONS ON JOBCARD.BINNO = STBINLOCATIONS.GROUPNO
  LEFT OUTER JOIN DBMASTER ON JOBCARD.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMP_TECH ON JOBCARD.TECHNICIANNO = EMP_TECH.EMPNO
  LEFT JOIN EMPLOYEES EMP_REP ON JOBCARD.EMPLOYEENO = EMP_REP.EMPNO    
  left join DB_SERVICE_FEEDBACK on JOBCARD.JOBNO = DB_SERVICE_FEEDBACK.JOBCARDNO
  LEFT JOIN DB_SERVICEITEMS ON JOBCARD.CUSTOMERSERVICEITEMNO = DB_SERVICEITEMS.SERVICEITEMNO
  left join C_BRANCHES on (JOBCARD.BRANCHNO = C_BRANCHES.BRANCHNO)
  left join PORDERS4JOBS on PORDERS4JOBS.jobcardno = jobcard.jobno 
)]]></sql>.Value
			End Get
		End Property

#End Region
	End Class
End Namespace
