' Maps one row of the C_SCHED_APPOINTMENT table to a change-tracked object built on DDbase. It
' holds the scalar appointment columns and three optional foreign keys that point to customer,
' jobcard and sales-order records. Each public setter first passes the incoming value through
' PropertyModify and then calls PropertyHasChanged when the stored value differs. String setters
' also cut values to 255 characters, and this cut alone also counts as a change. Each foreign key
' pairs a nullable number with a lazily loaded object: changing the number drops the object, and
' reading the object either loads it through the _ddx context when __AutoLoad is set or needs an
' earlier load or set call. Bulk loading through _FromDictionary and _FromSQLReader writes the
' backing fields directly and skips all setter logic, while _ToDictionary exports the sixteen
' column values by name.
Imports System.ComponentModel
Imports System.Text
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Common
''' <summary>
''' Both serializers see only members marked DataMember, so the __ key and table properties and the
''' loaded related objects, which carry IgnoreDataMember, are left out of data-contract output.
''' </summary>
<Serializable()>
<DataContract()>
Public Class C_Sched_Appointment
    Inherits DDbase


    ''' <summary>
    ''' The backing fields below are written directly by _FromDictionary and _FromSQLReader. Only
    ''' the public setters run PropertyModify, truncation and PropertyHasChanged. A new column
    ''' therefore needs a field, a setter, and an entry in _Fields, _ToDictionary and both loaders.
    ''' </summary>
    Private _appointmentno As Integer

    ''' <summary>
    ''' Nullable, so a database NULL or a dictionary DBNull is stored as Nothing rather than as a
    ''' default date.
    ''' </summary>
    Private _starttime As Global.System.Nullable(Of DateTime)

    Private _endtime As Global.System.Nullable(Of DateTime)

    Private _subject As String

    ''' <summary>
    ''' A plain Integer, so a NULL status read by either loader becomes 0.
    ''' </summary>
    Private _status As Integer

    Private _description As String

    Private _label As Integer

    Private _location As String

    ''' <summary>
    ''' A plain Boolean, so a NULL read by either loader becomes False.
    ''' </summary>
    Private _allday As Boolean

    Private _eventtype As Integer

    Private _recurrenceinfo As String

    Private _reminderinfo As String

    Private _outlook_id As String

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' Table name handed to DDbase through the override; it must match the real table for
            ' the base class's table-level work.
            Return "C_SCHED_APPOINTMENT"
        End Get
    End Property



    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            ' Exposes the Integer key boxed as Object so DDbase can treat keys of every entity
            ' alike.
            Return appointmentno
        End Get
        Set(ByVal value As Object)
            ' The Object is implicitly converted to Integer and sent through the appointmentno
            ' setter, so the key change is tracked. A value that can't convert to Integer throws
            ' here.
            appointmentno = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Column name of the key; it matches the "appointmentno" entry used by the
            ' dictionaries and the reader column map.
            Return "appointmentno"
        End Get
    End Property

    ''' <summary>
    ''' The key is a non-nullable Integer, so an object whose key was never set yields "0" here, not
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property appointmentno_NiceID As String
        Get
            Return appointmentno.ToString()
        End Get
    End Property

    ''' <summary>
    '''A field required for the Appointment object to match with an object in the Exchange store.
    ''' </summary>
    <DataMember()>
    Public Overridable Property appointmentno As Integer
        Get
            Return Me._appointmentno
        End Get
        Set(ByVal value As Integer)
            Dim _mustsave As Boolean = False
            ' The value that PropertyModify returns replaces the argument. The comparison and the
            ' stored value therefore both use the modified value.
            value = Me.PropertyModify("appointmentno", value)
            ' Assigning the current value again is a no-op: no store and no PropertyHasChanged
            ' call.
            If Not Me._appointmentno = value Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._appointmentno = value
                Me.PropertyHasChanged("appointmentno")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets a System.DateTime value that represents the start time of the appointment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property starttime As Global.System.Nullable(Of DateTime)
        Get
            Return Me._starttime
        End Get
        Set(ByVal value As Global.System.Nullable(Of DateTime))
            Dim _mustsave As Boolean = False
            ' The modified value decides the outcome. Nothing over Nothing is no change, and
            ' Nothing over any time marks a change.
            value = Me.PropertyModify("starttime", value)
            If Not value.HasValue Then
                If Not Me._starttime Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._starttime) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._starttime = value
                Me.PropertyHasChanged("starttime")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets a System.DateTime value that represents the end time of the appointment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property endtime As Global.System.Nullable(Of DateTime)
        Get
            Return Me._endtime
        End Get
        Set(ByVal value As Global.System.Nullable(Of DateTime))
            Dim _mustsave As Boolean = False
            ' Set on its own. This setter never compares the end time with starttime, so callers
            ' keep their own order.
            value = Me.PropertyModify("endtime", value)
            If Not value.HasValue Then
                If Not Me._endtime Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._endtime) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._endtime = value
                Me.PropertyHasChanged("endtime")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets an optional text description of the appointment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property subject As String
        Get
            Return Me._subject
        End Get
        Set(ByVal value As String)
            Dim _mustsave As Boolean = False
            ' For example, a 300-character subject is stored as its first 255 characters.
            ' _mustsave is forced on, so PropertyHasChanged fires even when those 255 characters
            ' already equal the stored subject. PropertyModify runs after the cut, and its result
            ' is stored without a second length check.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                _mustsave=True
            End If
            value = Me.PropertyModify("subject", value)
            If value Is Nothing Then
                If Not Me._subject Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._subject) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._subject = value
                Me.PropertyHasChanged("subject")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets an integer that represents the status of the appointment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property status As Integer
        Get
            Return Me._status
        End Get
        Set(ByVal value As Integer)
            Dim _mustsave As Boolean = False
            ' A plain integer comparison after PropertyModify. Only a different number stores and
            ' notifies.
            value = Me.PropertyModify("status", value)
            If Not Me._status = value Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._status = value
                Me.PropertyHasChanged("status")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets the text description of an appointment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property description As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Dim _mustsave As Boolean = False
            ' The same 255-character cut and forced change flag as subject, applied before
            ' PropertyModify sees the text.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                _mustsave=True
            End If
            ' A description reduced by the cut is passed on in its shortened form, never the
            ' caller's full text.
            value = Me.PropertyModify("description", value)
            If value Is Nothing Then
                If Not Me._description Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._description) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._description = value
                Me.PropertyHasChanged("description")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets an integer that represents the user-designated appointment label.
    ''' </summary>
    <DataMember()>
    Public Overridable Property label As Integer
        Get
            Return Me._label
        End Get
        Set(ByVal value As Integer)
            Dim _mustsave As Boolean = False
            ' The label number is stored as given. This class never checks it against a list of
            ' labels.
            value = Me.PropertyModify("label", value)
            If Not Me._label = value Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._label = value
                Me.PropertyHasChanged("label")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets or sets a text value that represents the location of the appointment.
    ''' </summary>
    <DataMember()>
    Public Overridable Property location As String
        Get
            Return Me._location
        End Get
        Set(ByVal value As String)
            Dim _mustsave As Boolean = False
            ' A location longer than 255 characters keeps only its first 255 characters and always
            ' counts as changed.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                _mustsave=True
            End If
            value = Me.PropertyModify("location", value)
            If value Is Nothing Then
                If Not Me._location Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._location) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._location = value
                Me.PropertyHasChanged("location")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Indicates whether an appointment lasts for one or more full days, or whether it covers intra-day times.
    ''' </summary>
    <DataMember()>
    Public Overridable Property allday As Boolean
        Get
            Return Me._allday
        End Get
        Set(ByVal value As Boolean)
            Dim _mustsave As Boolean = False
            ' False and True compare directly. Setting the same flag twice fires
            ' PropertyHasChanged only once.
            value = Me.PropertyModify("allday", value)
            If Not Me._allday = value Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._allday = value
                Me.PropertyHasChanged("allday")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Defines the appointment views.
    ''' </summary>
    <DataMember()>
    Public Overridable Property eventtype As Integer
        Get
            Return Me._eventtype
        End Get
        Set(ByVal value As Integer)
            Dim _mustsave As Boolean = False
            ' Any integer is accepted. The meaning of each number is left to the code that reads
            ' it.
            value = Me.PropertyModify("eventtype", value)
            If Not Me._eventtype = value Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._eventtype = value
                Me.PropertyHasChanged("eventtype")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Defines the pattern followed by recurring appointments.
    ''' </summary>
    <DataMember()>
    Public Overridable Property recurrenceinfo As String
        Get
            Return Me._recurrenceinfo
        End Get
        Set(ByVal value As String)
            Dim _mustsave As Boolean = False
            ' Recurrence text over 255 characters loses its tail here, so any text stored through
            ' this setter is at most 255 characters long.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                _mustsave=True
            End If
            value = Me.PropertyModify("recurrenceinfo", value)
            If value Is Nothing Then
                If Not Me._recurrenceinfo Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._recurrenceinfo) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._recurrenceinfo = value
                Me.PropertyHasChanged("recurrenceinfo")
            End If
        End Set
    End Property 

    ''' <summary>
    '''Gets a the appointment reminder.
    ''' </summary>
    <DataMember()>
    Public Overridable Property reminderinfo As String
        Get
            Return Me._reminderinfo
        End Get
        Set(ByVal value As String)
            Dim _mustsave As Boolean = False
            ' The same cut, change test and notification as the other string columns.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0,255)
                _mustsave=True
            End If
            value = Me.PropertyModify("reminderinfo", value)
            If value Is Nothing Then
                If Not Me._reminderinfo Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._reminderinfo) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._reminderinfo = value
                Me.PropertyHasChanged("reminderinfo")
            End If
        End Set
    End Property 


#Region " Foreign Properties "

#Region " Customer As Dbmaster  "
    ''' <summary>
    ''' Nothing means no customer is linked. Both loaders can still store 0 here, but the setter
    ''' never does.
    ''' </summary>
    Private _customerno As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' The cached related object. Nothing means either no link or not yet loaded; the Customer
    ''' getter tells these apart through _customerno.
    ''' </summary>
    Private _Customer As Melredor.Customer.Dbmaster = Nothing

    ''' <summary>
    ''' 	Future Reference# DBMASTER
    ''' </summary>
    <DataMember>
    Public Overridable Property customerno As Global.System.Nullable(Of Integer)
        Get
            Return Me._customerno
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Zero is treated as "no customer": for example, setting 0 while the key is 42 stores
            ' Nothing and notifies. A null argument compares to 0 as Nothing, which If treats as
            ' False, so null passes through unchanged.
            If value = 0 Then value = Nothing
            Dim _mustsave As Boolean = False
            ' PropertyModify runs after the zero mapping, so it sees Nothing instead of 0.
            value = Me.PropertyModify("customerno", value)
            If Not value.HasValue Then
                If Not Me._customerno Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._customerno) Then
                _mustsave = True
            End If
            If _mustsave Then
                ' The existence check runs only when a context is attached, a key is given, the
                ' context isn't loading and __checkForeignExists is set. Throwing happens before
                ' any field is touched, so a failed set leaves the old key and the loaded object
                ' as they were.
                If Not Me._ddx Is Nothing AndAlso value.HasValue Then
                    If Not Me._ddx._loading And Me.__checkForeignExists Then
                        If Not Me._ddx.Exists(Of Melredor.Customer.Dbmaster)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [C_Sched_Appointment]", value))
                        End If
                    End If
                End If
                ' What about the object itself? should we unload it automatically? I think so, I think it may be confusing for the user and dangerous for the developer not too.
                Me._Customer = Nothing
                ' Mark the foreign key as dirty !
                Me._customerno = value
                ' Notification happens only after the cached object is dropped and the new key is
                ' stored, so a read of Customer at that point no longer returns the old record.
                PropertyHasChanged("customerno")
            End If
        End Set
    End Property 

    ''' <summary>
    ''' DBMASTER
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore()>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Customer As Melredor.Customer.Dbmaster
        Get
            ' With no key, this returns Nothing without touching the context or __AutoLoad.
            If Not Me._customerno.HasValue Then Return Nothing
            If Me._Customer Is Nothing Then
                ' With __AutoLoad on and no _ddx, loadCustomer returns quietly, so this getter can
                ' return Nothing even though customerno has a value.
                If __AutoLoad Then
                    Me.loadCustomer()
                Else
                    ' Without __AutoLoad, callers must call loadCustomer or setCustomer before
                    ' reading this property.
                    Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
                End If
            End If
            Return Me._Customer
        End Get
    End Property

	''' <summary>
	''' Returns Nothing when no customer is linked; otherwise returns the key's digits, for example
	''' "42".
	''' </summary>
	Public ReadOnly Property customerno_NiceID As String
		Get
			If Not Me.customerno.HasValue Then Return Nothing
			Return Me.customerno.ToString()
		End Get
	End Property

    ''' <summary>
    ''' Reports only whether an object is held. It doesn't compare that object's key with
    ''' customerno.
    ''' </summary>
    Public Function isloadedCustomer() As Boolean
        If Me._Customer Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Drops only the cached object. The key stays, nothing is marked changed, and the next read of
    ''' Customer reloads it or throws.
    ''' </summary>
    Public Sub unloadCustomer()
        Me._Customer = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when a matching object is held. cached selects the context's
    ''' LoadCached path instead of Load.
    ''' </summary>
    Public Sub loadCustomer(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            ' A missing context is silent under __AutoLoad, so the getter above can fall through;
            ' otherwise it throws.
            If __AutoLoad Then Return
            Throw New Exception($"_ddx DataContext not set - loadCustomer")
        End If
        ' With no key, any held object is dropped so object and key stay consistent.
        If Not Me._customerno.HasValue Then
            Me._Customer = Nothing
            Return
        End If
        If Not Me._Customer Is Nothing Then
            If reload = False Then
                ' A fetch is skipped only when the held object is saved and its key equals
                ' customerno. For example, with key 42 and a saved customer 42 held, the method
                ' returns. A held record that is still new, or one with key 7, is replaced by a
                ' fresh load.
                If Not Me._Customer._IsNewRecord AndAlso Me._Customer.__primarykey = Me._customerno Then Return
            End If
        End If
        If Not cached Then
            ' The result of Load or LoadCached is stored as is; this method adds no null check
            ' after it.
            Me._Customer = ddx.Load(Of Melredor.Customer.Dbmaster)(Me._customerno)
        Else
            Me._Customer = ddx.LoadCached(Of Melredor.Customer.Dbmaster)(Me._customerno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and the key together. Unlike the customerno setter, this skips
    ''' PropertyModify, the zero mapping and the database existence check.
    ''' </summary>
    Public Sub setCustomer(ob as Melredor.Customer.Dbmaster)
        Dim _mustsave As Boolean
        If Me.isloadedCustomer Then
            ' Passing the very object already held starts with no change. Any other object, or
            ' none held yet, starts as a change.
            If Not Me.Customer Is ob Then _mustsave = True Else _mustsave = False
        Else
            _mustsave = True
        End If
        Me._Customer = ob
	    ' Passing Nothing clears the key. The notification then depends only on the first test: it
	    ' fires unless the held object was already Nothing.
	    If ob Is Nothing Then
		    Me._customerno = Nothing
        ElseIf Me._customerno IsNot Nothing AndAlso Me._customerno = ob.__primarykey Then
                _mustsave = False
        Else
		    ' Otherwise the object's key is converted with Convert.ToInt32 and stored, and a
		    ' change is always signalled.
		    Me._customerno = Convert.ToInt32(ob.__primarykey)
		    _mustsave = True
	    End If
        ' The notification names the key column, because the key is what gets persisted.
        If _mustsave Then Me.PropertyHasChanged("customerno")
    End Sub

#End Region
#Region " Jobcard As Jobcard  "
    ''' <summary>
    ''' Nothing means no jobcard is linked; the setter turns 0 into Nothing.
    ''' </summary>
    Private _jobcardno As Global.System.Nullable(Of Integer)

    Private _Jobcard As Melredor.Jobcard_.Jobcard = Nothing

    ''' <summary>
    ''' 	Linked Jobcard
    ''' </summary>
    <DataMember>
    Public Overridable Property jobcardno As Global.System.Nullable(Of Integer)
        Get
            Return Me._jobcardno
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' For example, setting 0 while the jobcard key is 15 clears the link and notifies, the
            ' same way customerno treats zero.
            If value = 0 Then value = Nothing
            Dim _mustsave As Boolean = False
            value = Me.PropertyModify("jobcardno", value)
            If Not value.HasValue Then
                If Not Me._jobcardno Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._jobcardno) Then
                _mustsave = True
            End If
            If _mustsave Then
                ' The jobcard existence check has the same four conditions as the customer one. A
                ' missing jobcard throws before any state changes.
                If Not Me._ddx Is Nothing AndAlso value.HasValue Then
                    If Not Me._ddx._loading And Me.__checkForeignExists Then
                        If Not Me._ddx.Exists(Of Melredor.Jobcard_.Jobcard)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [C_Sched_Appointment]", value))
                        End If
                    End If
                End If
                ' What about the object itself? should we unload it automatically? I think so, I think it may be confusing for the user and dangerous for the developer not too.
                Me._Jobcard = Nothing
                ' Mark the foreign key as dirty !
                Me._jobcardno = value
                ' Fires after the cached Jobcard has been dropped and the new key stored.
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property 

    ''' <summary>
    ''' JOBCARD
    ''' A unique number assigned to each Jobcard.
    ''' </summary>
    <Browsable(True)>
    <JsonIgnore()>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Jobcard As Melredor.Jobcard_.Jobcard
        Get
            ' An unlinked appointment yields Nothing. A linked one loads through __AutoLoad or
            ' throws if loadJobcard wasn't called.
            If Not Me._jobcardno.HasValue Then Return Nothing
            If Me._Jobcard Is Nothing Then
                If __AutoLoad Then
                    Me.loadJobcard()
                Else
                    Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
                End If
            End If
            Return Me._Jobcard
        End Get
    End Property

	Public ReadOnly Property jobcardno_NiceID As String
		Get
			If Not Me.jobcardno.HasValue Then Return Nothing
			Return Me.jobcardno.ToString()
		End Get
	End Property

    Public Function isloadedJobcard() As Boolean
        If Me._Jobcard Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadJobcard()
        Me._Jobcard = Nothing
    End Sub

    ''' <summary>
    ''' Same rules as loadCustomer: reload forces a fetch, cached picks LoadCached, and a held saved
    ''' object with a matching key is reused.
    ''' </summary>
    Public Sub loadJobcard(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception($"_ddx DataContext not set - loadJobcard")
        End If
        If Not Me._jobcardno.HasValue Then
            Me._Jobcard = Nothing
            Return
        End If
        If Not Me._Jobcard Is Nothing Then
            If reload = False Then
                ' For example, with key 15 and a saved jobcard 15 held, no query runs unless
                ' reload is True.
                If Not Me._Jobcard._IsNewRecord AndAlso Me._Jobcard.__primarykey = Me._jobcardno Then Return
            End If
        End If
        If Not cached Then
            Me._Jobcard = ddx.Load(Of Melredor.Jobcard_.Jobcard)(Me._jobcardno)
        Else
            Me._Jobcard = ddx.LoadCached(Of Melredor.Jobcard_.Jobcard)(Me._jobcardno)
        End If
    End Sub

    ''' <summary>
    ''' Links a jobcard object directly without PropertyModify or an existence check. The
    ''' notification follows the same rules as setCustomer.
    ''' </summary>
    Public Sub setJobcard(ob as Melredor.Jobcard_.Jobcard)
        Dim _mustsave As Boolean
        If Me.isloadedJobcard Then
            If Not Me.Jobcard Is ob Then _mustsave = True Else _mustsave = False
        Else
            _mustsave = True
        End If
        Me._Jobcard = ob
	    If ob Is Nothing Then
		    Me._jobcardno = Nothing
        ElseIf Me._jobcardno IsNot Nothing AndAlso Me._jobcardno = ob.__primarykey Then
                _mustsave = False
        Else
		    Me._jobcardno = Convert.ToInt32(ob.__primarykey)
		    _mustsave = True
	    End If
        If _mustsave Then Me.PropertyHasChanged("jobcardno")
    End Sub

#End Region
#Region " Salesorder As Qu_Sales_Order  "
    ''' <summary>
    ''' Nothing means no sales order is linked; the setter turns 0 into Nothing.
    ''' </summary>
    Private _salesorderno As Global.System.Nullable(Of Integer)

    Private _Salesorder As Melredor.Quote.Qu_Sales_Order = Nothing

    ''' <summary>
    ''' 	Linked Sales Order
    ''' </summary>
    <DataMember>
    Public Overridable Property salesorderno As Global.System.Nullable(Of Integer)
        Get
            Return Me._salesorderno
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Zero clears the link. Null stays null, because a null-to-0 comparison gives Nothing,
            ' which If treats as False.
            If value = 0 Then value = Nothing
            Dim _mustsave As Boolean = False
            value = Me.PropertyModify("salesorderno", value)
            If Not value.HasValue Then
                If Not Me._salesorderno Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._salesorderno) Then
                _mustsave = True
            End If
            If _mustsave Then
                ' The sales order is checked in the database only with a context attached, outside
                ' loading, and with __checkForeignExists on.
                If Not Me._ddx Is Nothing AndAlso value.HasValue Then
                    If Not Me._ddx._loading And Me.__checkForeignExists Then
                        If Not Me._ddx.Exists(Of Melredor.Quote.Qu_Sales_Order)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [C_Sched_Appointment]", value))
                        End If
                    End If
                End If
                ' What about the object itself? should we unload it automatically? I think so, I think it may be confusing for the user and dangerous for the developer not too.
                Me._Salesorder = Nothing
                ' Mark the foreign key as dirty !
                Me._salesorderno = value
                ' The cached Salesorder is already cleared when this fires.
                PropertyHasChanged("salesorderno")
            End If
        End Set
    End Property 

    ''' <summary>
    ''' QU_SALES_ORDER
    ''' Unique Serial Number of the Sales Order
    ''' </summary>
    <JsonIgnore()>
    <Browsable(True)>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Salesorder As Melredor.Quote.Qu_Sales_Order
        Get
            ' Returns Nothing for an unlinked appointment before any load is attempted.
            If Not Me._salesorderno.HasValue Then Return Nothing
            If Me._Salesorder Is Nothing Then
                If __AutoLoad Then
                    Me.loadSalesorder()
                Else
                    Throw New Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
                End If
            End If
            Return Me._Salesorder
        End Get
    End Property

	Public ReadOnly Property salesorderno_NiceID As String
		Get
			If Not Me.salesorderno.HasValue Then Return Nothing
			Return Me.salesorderno.ToString()
		End Get
	End Property

    Public Function isloadedSalesorder() As Boolean
        If Me._Salesorder Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSalesorder()
        Me._Salesorder = Nothing
    End Sub

    ''' <summary>
    ''' Follows the loadCustomer pattern, including the silent return when no context is attached
    ''' under __AutoLoad.
    ''' </summary>
    Public Sub loadSalesorder(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception($"_ddx DataContext not set - loadSalesorder")
        End If
        If Not Me._salesorderno.HasValue Then
            Me._Salesorder = Nothing
            Return
        End If
        If Not Me._Salesorder Is Nothing Then
            If reload = False Then
                ' A held sales order is reused only if it is saved and its key equals
                ' salesorderno. Otherwise it is fetched again.
                If Not Me._Salesorder._IsNewRecord AndAlso Me._Salesorder.__primarykey = Me._salesorderno Then Return
            End If
        End If
        If Not cached Then
            Me._Salesorder = ddx.Load(Of Melredor.Quote.Qu_Sales_Order)(Me._salesorderno)
        Else
            Me._Salesorder = ddx.LoadCached(Of Melredor.Quote.Qu_Sales_Order)(Me._salesorderno)
        End If
    End Sub

    ''' <summary>
    ''' Stores the object and derives salesorderno from its primary key with Convert.ToInt32. It
    ''' skips PropertyModify and the existence check.
    ''' </summary>
    Public Sub setSalesorder(ob as Melredor.Quote.Qu_Sales_Order)
        Dim _mustsave As Boolean
        If Me.isloadedSalesorder Then
            If Not Me.Salesorder Is ob Then _mustsave = True Else _mustsave = False
        Else
            _mustsave = True
        End If
        Me._Salesorder = ob
	    If ob Is Nothing Then
		    Me._salesorderno = Nothing
        ElseIf Me._salesorderno IsNot Nothing AndAlso Me._salesorderno = ob.__primarykey Then
                _mustsave = False
        Else
		    Me._salesorderno = Convert.ToInt32(ob.__primarykey)
		    _mustsave = True
	    End If
        If _mustsave Then Me.PropertyHasChanged("salesorderno")
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Declared after the foreign-key region but serialized, exported and loaded like the other
    ''' string columns.
    ''' </summary>
    <DataMember()>
    Public Overridable Property outlook_id As String
        Get
            Return Me._outlook_id
        End Get
        Set(ByVal value As String)
            Dim _mustsave As Boolean = False
            ' An identifier longer than 255 characters is cut to 255 and always counts as a
            ' change, as for the other strings.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _mustsave = True
            End If
            value = Me.PropertyModify("outlook_id", value)
            If value Is Nothing Then
                If Not Me._outlook_id Is Nothing Then _mustsave = True
            ElseIf Not value.Equals(Me._outlook_id) Then
                _mustsave = True
            End If
            If _mustsave Then
                Me._outlook_id = value
                Me.PropertyHasChanged("outlook_id")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Name-to-type map handed to SanitizeDictionary. Besides the sixteen columns, it lists
    ''' Customer, Jobcard and Salesorder as nullable integers, giving nineteen entries; the
    ''' dictionary grows past its initial capacity of 16.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim _t As New Dictionary(Of String, Type)(16)
        _t.Add("appointmentno", GetType(Integer))
        _t.Add("starttime", GetType(Global.System.Nullable(Of DateTime)))
        _t.Add("endtime", GetType(Global.System.Nullable(Of DateTime)))
        _t.Add("subject", GetType(String))
        _t.Add("status", GetType(Integer))
        _t.Add("description", GetType(String))
        _t.Add("label", GetType(Integer))
        _t.Add("location", GetType(String))
        _t.Add("allday", GetType(Boolean))
        _t.Add("eventtype", GetType(Integer))
        _t.Add("recurrenceinfo", GetType(String))
        _t.Add("reminderinfo", GetType(String))
        _t.Add("customerno", GetType(Global.System.Nullable(Of Integer)))
        ' The related-object names are typed like their key columns, not as the entity classes.
        _t.Add("Customer", GetType(Global.System.Nullable(Of Integer)))
        _t.Add("jobcardno", GetType(Global.System.Nullable(Of Integer)))
        _t.Add("Jobcard", GetType(Global.System.Nullable(Of Integer)))
        _t.Add("salesorderno", GetType(Global.System.Nullable(Of Integer)))
        _t.Add("Salesorder", GetType(Global.System.Nullable(Of Integer)))
        _t.Add("outlook_id", GetType(String))
        Return _t
    End Function

    ''' <summary>
    ''' Returns whatever SanitizeDictionary produces from this class's field map and the given
    ''' dictionary.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Keys missing from the dictionary leave their fields untouched, so a partial dictionary
    ''' updates only the columns it holds. No setter runs: no truncation, no zero mapping, no
    ''' existence check, no PropertyHasChanged. Loaded related objects are also kept. For example,
    ''' writing customerno 7 while customer 42 is held leaves Customer returning 42 until
    ''' loadCustomer sees the mismatch and fetches 7.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim _o As Object = Nothing

        If dict.TryGetValue("appointmentno", _o) Then
            ' DBNull becomes Nothing, which VB turns into 0 for an Integer key.
            If _o Is DBNull.Value Then
                Me._appointmentno = Nothing
            Else
                ' CType from Object converts boxed numbers and numeric strings to Integer and
                ' throws InvalidCastException for anything else.
                Me._appointmentno = CType(_o, Integer)
            End If
        End If

        If dict.TryGetValue("starttime", _o) Then
            If _o Is DBNull.Value Then
                Me._starttime = Nothing
            Else
                ' Accepts a boxed DateTime or Nothing. Other types must convert to DateTime or the
                ' cast throws.
                Me._starttime = CType(_o, Global.System.Nullable(Of DateTime))
            End If
        End If

        If dict.TryGetValue("endtime", _o) Then
            If _o Is DBNull.Value Then
                Me._endtime = Nothing
            Else
                Me._endtime = CType(_o, Global.System.Nullable(Of DateTime))
            End If
        End If

        If dict.TryGetValue("subject", _o) Then
            If _o Is DBNull.Value Then
                Me._subject = Nothing
            Else
                ' Strings are stored in full here, so text longer than 255 characters keeps its
                ' length, unlike in the setter.
                Me._subject = CType(_o, String)
            End If
        End If

        If dict.TryGetValue("status", _o) Then
            If _o Is DBNull.Value Then
                ' A DBNull status becomes 0.
                Me._status = Nothing
            Else
                Me._status = CType(_o, Integer)
            End If
        End If

        If dict.TryGetValue("description", _o) Then
            If _o Is DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description = CType(_o, String)
            End If
        End If

        If dict.TryGetValue("label", _o) Then
            If _o Is DBNull.Value Then
                Me._label = Nothing
            Else
                Me._label = CType(_o, Integer)
            End If
        End If

        If dict.TryGetValue("location", _o) Then
            If _o Is DBNull.Value Then
                Me._location = Nothing
            Else
                Me._location = CType(_o, String)
            End If
        End If

        If dict.TryGetValue("allday", _o) Then
            If _o Is DBNull.Value Then
                ' A DBNull all-day flag becomes False.
                Me._allday = Nothing
            Else
                Me._allday = CType(_o, Boolean)
            End If
        End If

        If dict.TryGetValue("eventtype", _o) Then
            If _o Is DBNull.Value Then
                Me._eventtype = Nothing
            Else
                Me._eventtype = CType(_o, Integer)
            End If
        End If

        If dict.TryGetValue("recurrenceinfo", _o) Then
            If _o Is DBNull.Value Then
                Me._recurrenceinfo = Nothing
            Else
                Me._recurrenceinfo = CType(_o, String)
            End If
        End If

        If dict.TryGetValue("reminderinfo", _o) Then
            If _o Is DBNull.Value Then
                Me._reminderinfo = Nothing
            Else
                Me._reminderinfo = CType(_o, String)
            End If
        End If

        If dict.TryGetValue("customerno", _o) Then
            If _o Is DBNull.Value Then
                Me._customerno = Nothing
            Else
                ' A 0 here is stored as 0, whereas the customerno setter would have mapped it to
                ' Nothing.
                Me._customerno = CType(_o, Global.System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("jobcardno", _o) Then
            If _o Is DBNull.Value Then
                Me._jobcardno = Nothing
            Else
                Me._jobcardno = CType(_o, Global.System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("salesorderno", _o) Then
            If _o Is DBNull.Value Then
                Me._salesorderno = Nothing
            Else
                Me._salesorderno = CType(_o, Global.System.Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("outlook_id", _o) Then
            If _o Is DBNull.Value Then
                Me._outlook_id = Nothing
            Else
                Me._outlook_id = CType(_o, String)
            End If
        End If

    End Sub

     ''' <summary>
     ''' Exports the sixteen backing fields under their column names. An empty nullable boxes to
     ''' Nothing, not DBNull. Feeding the result back into _FromDictionary restores the same field
     ''' values, except that Integer and Boolean fields stay as set.
     ''' </summary>
     Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim _t As New Dictionary(Of String, Object)(16)
        _t.Add("appointmentno", Me._appointmentno)
        _t.Add("starttime", Me._starttime)
        _t.Add("endtime", Me._endtime)
        _t.Add("subject", Me._subject)
        _t.Add("status", Me._status)
        _t.Add("description", Me._description)
        _t.Add("label", Me._label)
        _t.Add("location", Me._location)
        _t.Add("allday", Me._allday)
        _t.Add("eventtype", Me._eventtype)
        _t.Add("recurrenceinfo", Me._recurrenceinfo)
        _t.Add("reminderinfo", Me._reminderinfo)
        ' Only the key numbers are exported; the loaded Customer, Jobcard and Salesorder objects
        ' never appear here.
        _t.Add("customerno", Me._customerno)
        _t.Add("jobcardno", Me._jobcardno)
        _t.Add("salesorderno", Me._salesorderno)
        _t.Add("outlook_id", Me._outlook_id)
        Return _t
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals and is built by the caller. Columns absent from
    ''' it leave their fields unchanged, so a narrow SELECT updates only what it returns.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' Performs faster loads from a DataReader
        Dim _i As Integer = 0

        If colidx.TryGetValue("appointmentno", _i) Then
            If reader.IsDBNull(_i) Then
                Me._appointmentno = Nothing
            Else
                ' IDataReader's typed getters do not convert, so the column must really hold a
                ' 32-bit integer or the read fails.
                Me._appointmentno = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("starttime", _i) Then
            If reader.IsDBNull(_i) Then
                Me._starttime = Nothing
            Else
                ' A database NULL becomes an empty nullable; any other value must already be a
                ' date and time.
                Me._starttime = reader.GetDateTime(_i)
            End If

        End If

        If colidx.TryGetValue("endtime", _i) Then
            If reader.IsDBNull(_i) Then
                Me._endtime = Nothing
            Else
                Me._endtime = reader.GetDateTime(_i)
            End If

        End If

        If colidx.TryGetValue("subject", _i) Then
            If reader.IsDBNull(_i) Then
                Me._subject = Nothing
            Else
                ' The full string is read with no 255-character cut and no change notification.
                Me._subject = reader.GetString(_i)
            End If

        End If

        If colidx.TryGetValue("status", _i) Then
            If reader.IsDBNull(_i) Then
                Me._status = Nothing
            Else
                ' A NULL status column yields 0, because Nothing on an Integer is its default.
                Me._status = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("description", _i) Then
            If reader.IsDBNull(_i) Then
                Me._description = Nothing
            Else
                Me._description = reader.GetString(_i)
            End If

        End If

        If colidx.TryGetValue("label", _i) Then
            If reader.IsDBNull(_i) Then
                Me._label = Nothing
            Else
                Me._label = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("location", _i) Then
            If reader.IsDBNull(_i) Then
                Me._location = Nothing
            Else
                Me._location = reader.GetString(_i)
            End If

        End If

        If colidx.TryGetValue("allday", _i) Then
            If reader.IsDBNull(_i) Then
                Me._allday = Nothing
            Else
                ' GetBoolean needs a column the provider reports as boolean; a NULL gives False
                ' through the branch above.
                Me._allday = reader.GetBoolean(_i)
            End If

        End If

        If colidx.TryGetValue("eventtype", _i) Then
            If reader.IsDBNull(_i) Then
                Me._eventtype = Nothing
            Else
                Me._eventtype = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("recurrenceinfo", _i) Then
            If reader.IsDBNull(_i) Then
                Me._recurrenceinfo = Nothing
            Else
                Me._recurrenceinfo = reader.GetString(_i)
            End If

        End If

        If colidx.TryGetValue("reminderinfo", _i) Then
            If reader.IsDBNull(_i) Then
                Me._reminderinfo = Nothing
            Else
                Me._reminderinfo = reader.GetString(_i)
            End If

        End If

        If colidx.TryGetValue("customerno", _i) Then
            If reader.IsDBNull(_i) Then
                Me._customerno = Nothing
            Else
                ' As in _FromDictionary, a stored 0 stays 0 here instead of becoming Nothing, and
                ' any loaded Customer is left in place.
                Me._customerno = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("jobcardno", _i) Then
            If reader.IsDBNull(_i) Then
                Me._jobcardno = Nothing
            Else
                ' A jobcard key read here does not clear a previously loaded Jobcard object.
                Me._jobcardno = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("salesorderno", _i) Then
            If reader.IsDBNull(_i) Then
                Me._salesorderno = Nothing
            Else
                ' No existence check runs here; the number is taken as the database returns it.
                Me._salesorderno = reader.GetInt32(_i)
            End If

        End If

        If colidx.TryGetValue("outlook_id", _i) Then
            If reader.IsDBNull(_i) Then
                Me._outlook_id = Nothing
            Else
                ' Read like the other text columns, with no length limit and no tracking.
                Me._outlook_id = reader.GetString(_i)
            End If

        End If

    End Sub


End Class
End Namespace
