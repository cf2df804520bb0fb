' Represents one row of a read-only conversation lookup query, and carries that query's SELECT and
' COUNT text. The query joins each conversation to its customer, its employee, its
' conversation-type and conversation-about lookups, the customer's lead rating and lead source,
' and two sales-pipeline rows. Rows are filled from an open IDataReader through a caller-supplied
' name-to-ordinal map, or from a name-to-value dictionary, and _ToDictionary writes the same 31
' lowercase keys back out. Both loaders write the backing fields directly, so loading raises no
' change notifications, while the public setters call PropertyHasChanged only when a value really
' differs. The class reports no table and no primary key, and a field is filled only when its
' lowercase key is found in the map or dictionary it is loaded from.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace Queries

    ''' <summary>
    ''' Closes the generic base over this same class, so any base member typed by that parameter
    ''' works with customer_conversation_lookup itself. The overrides below supply the row-specific
    ''' loaders, the dictionary export and the SQL text.
    ''' </summary>
    Public Class customer_conversation_lookup
        Inherits DDBaseGeneric(Of customer_conversation_lookup)

        ''' <summary>
        ''' Every instance returns the same fixed string. The property has no Overrides keyword, so
        ''' it belongs to this class alone, and IgnoreDataMember keeps it out of data-contract
        ''' serialization.
        ''' </summary>
        <IgnoreDataMember> Public ReadOnly Property __qhash As String
            Get
                Return "995d648fc9d6ca8bb40249837499fc7cc5484a5c"
            End Get
        End Property

        ''' <summary>
        ''' Reports no table name (Nothing), because the row is built from a multi-table join in
        ''' __SQL_Select_All rather than read from one table.
        ''' </summary>
        <IgnoreDataMember> Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Reads always return Nothing and the setter discards its argument. Assigning a key to a
        ''' row therefore has no effect, and a later read still yields Nothing.
        ''' </summary>
        <IgnoreDataMember> Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        ''' <summary>
        ''' Returns an empty column name, which is consistent with __primarykey never holding a
        ''' value.
        ''' </summary>
        <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The SQL selects the literal 0 for this column rather than stored data. Any other state
        ''' of the flag comes from this setter or from _FromDictionary.
        ''' </summary>
        <DataMember> Public Overridable Property selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                ' Boolean setters compare with <> before writing, so assigning the current value
                ' does nothing. With _selected False, setting False raises no PropertyHasChanged,
                ' while setting True stores it and raises exactly one notification.
                Dim setProp As Boolean = False
                If _selected <> value Then
                    setProp = True
                End If
                ' setprop and setProp name the same local variable, because Visual Basic
                ' identifiers are case-insensitive.
                If setprop = True Then
                    _selected = value
                    ' The notification is raised after the field is written, so a handler that
                    ' reads the property sees the new value.
                    PropertyHasChanged("selected")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The backing fields are assigned directly by _FromDictionary and _FromSQLReader, which
        ''' bypasses both the change check and the notification.
        ''' </summary>
        Private _selected As Boolean

        ''' <summary>
        ''' Display text of the pipeline stage stored on the conversation, from DBSALESPIPELINE
        ''' joined on PIPELINE_STAGE. It is Nothing when that left join finds no row.
        ''' </summary>
        <DataMember> Public Overridable Property pipelinedescr As String
            Get
                Return _pipelinedescr
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                ' String and nullable setters check for Nothing first, because calling Equals on a
                ' Nothing value would throw. A Nothing value counts as a change only when the
                ' field currently holds something.
                If value Is Nothing Then
                    If _pipelinedescr IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    ' String.Equals is ordinal and case-sensitive, so replacing "Open" with "open"
                    ' counts as a change and raises the notification. Any text replacing a Nothing
                    ' field also compares unequal and is stored.
                    If Not value.Equals(_pipelinedescr) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _pipelinedescr = value
                    PropertyHasChanged("pipelinedescr")
                End If
            End Set
        End Property
        Private _pipelinedescr As String

        ''' <summary>
        ''' Pipeline number of the conversation's own stage, taken from the joined DBSALESPIPELINE
        ''' row. It equals pipeline_stage when that row exists and is Nothing otherwise. For
        ''' example, a conversation at stage 3 whose customer is now at 5 loads conv_pipelineno 3
        ''' and current_pipelineno 5.
        ''' </summary>
        <DataMember> Public Overridable Property conv_pipelineno As Nullable(Of Integer)
            Get
                Return _conv_pipelineno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _conv_pipelineno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    ' value holds a number at this point, and Equals boxes the field and compares
                    ' values. So 7 against a stored 7 is equal and skipped, while 7 against an
                    ' empty field compares unequal and is stored with a notification.
                    If Not value.Equals(_conv_pipelineno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _conv_pipelineno = value
                    PropertyHasChanged("conv_pipelineno")
                End If
            End Set
        End Property
        Private _conv_pipelineno As Nullable(Of Integer)

        ''' <summary>
        ''' Pipeline the customer is at now, reached through the second DBSALESPIPELINE join (alias
        ''' currentpl) on DBMASTER.PIPELINENO. It is independent of the conversation's own stage.
        ''' </summary>
        <DataMember> Public Overridable Property current_pipelineno As Nullable(Of Integer)
            Get
                Return _current_pipelineno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _current_pipelineno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_current_pipelineno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _current_pipelineno = value
                    PropertyHasChanged("current_pipelineno")
                End If
            End Set
        End Property
        Private _current_pipelineno As Nullable(Of Integer)

        ''' <summary>
        ''' Display text of the customer's current pipeline. It is Nothing when DBMASTER.PIPELINENO
        ''' matches no pipeline row.
        ''' </summary>
        <DataMember> Public Overridable Property current_pipeline_descr As String
            Get
                Return _current_pipeline_descr
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _current_pipeline_descr IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_current_pipeline_descr) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _current_pipeline_descr = value
                    PropertyHasChanged("current_pipeline_descr")
                End If
            End Set
        End Property
        Private _current_pipeline_descr As String

        ''' <summary>
        ''' IS_WON of the customer's current pipeline. A missing pipeline row yields NULL, which
        ''' both loaders turn into False, so False alone does not tell "not won" apart from "no
        ''' current pipeline".
        ''' </summary>
        <DataMember> Public Overridable Property current_pipeline_won As Boolean
            Get
                Return _current_pipeline_won
            End Get
            Set(value As Boolean)
                Dim setProp As Boolean = False
                If _current_pipeline_won <> value Then
                    setProp = True
                End If
                If setprop = True Then
                    _current_pipeline_won = value
                    PropertyHasChanged("current_pipeline_won")
                End If
            End Set
        End Property
        Private _current_pipeline_won As Boolean

        ''' <summary>
        ''' Counterpart of current_pipeline_won for IS_LOST. A row with both flags False may be an
        ''' open pipeline or have no current pipeline at all; current_pipelineno being Nothing
        ''' identifies the second case.
        ''' </summary>
        <DataMember> Public Overridable Property current_pipeline_lost As Boolean
            Get
                Return _current_pipeline_lost
            End Get
            Set(value As Boolean)
                Dim setProp As Boolean = False
                If _current_pipeline_lost <> value Then
                    setProp = True
                End If
                If setprop = True Then
                    _current_pipeline_lost = value
                    PropertyHasChanged("current_pipeline_lost")
                End If
            End Set
        End Property
        Private _current_pipeline_lost As Boolean

        ''' <summary>
        ''' Conversation number from DBCONVERSATIONS. Nothing in the class treats it as a key, since
        ''' __primarykey and __pkcolname stay empty.
        ''' </summary>
        <DataMember> Public Overridable Property conversationsno As Nullable(Of Integer)
            Get
                Return _conversationsno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _conversationsno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_conversationsno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _conversationsno = value
                    PropertyHasChanged("conversationsno")
                End If
            End Set
        End Property
        Private _conversationsno As Nullable(Of Integer)

        ''' <summary>
        ''' Raw ABOUTNO of the conversation. convaboutdescr holds its looked-up description, which
        ''' can be Nothing even when aboutno has a value, if no DBCONVABOUT row matches.
        ''' </summary>
        <DataMember> Public Overridable Property aboutno As Nullable(Of Integer)
            Get
                Return _aboutno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _aboutno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_aboutno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _aboutno = value
                    PropertyHasChanged("aboutno")
                End If
            End Set
        End Property
        Private _aboutno As Nullable(Of Integer)

        ''' <summary>
        ''' COMPLETED flag of the conversation. A database NULL loads as False, the same as an
        ''' explicit false.
        ''' </summary>
        <DataMember> Public Overridable Property completed As Boolean
            Get
                Return _completed
            End Get
            Set(value As Boolean)
                Dim setProp As Boolean = False
                If _completed <> value Then
                    setProp = True
                End If
                If setprop = True Then
                    _completed = value
                    PropertyHasChanged("completed")
                End If
            End Set
        End Property
        Private _completed As Boolean

        ''' <summary>
        ''' Nullable dates compare through Nullable(Of Date).Equals, which relies on DateTime.Equals
        ''' and so compares ticks only. Two values with equal ticks but a different Kind therefore
        ''' count as equal and raise no notification.
        ''' </summary>
        <DataMember> Public Overridable Property conversationdate As Nullable(Of Date)
            Get
                Return _conversationdate
            End Get
            Set(value As Nullable(Of Date))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _conversationdate IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_conversationdate) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _conversationdate = value
                    PropertyHasChanged("conversationdate")
                End If
            End Set
        End Property
        Private _conversationdate As Nullable(Of Date)

        ''' <summary>
        ''' Customer number from DBCONVERSATIONS. DBMASTER is the query's only inner join and it
        ''' joins on this column, so rows read through __SQL_Select_All never have custno Nothing.
        ''' </summary>
        <DataMember> Public Overridable Property custno As Nullable(Of Integer)
            Get
                Return _custno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _custno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_custno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _custno = value
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property
        Private _custno As Nullable(Of Integer)

        ''' <summary>
        ''' Employee number on the conversation. empcode comes from a left join on it, so a number
        ''' with no EMPLOYEES row leaves empcode Nothing while empno keeps its value.
        ''' </summary>
        <DataMember> Public Overridable Property empno As Nullable(Of Integer)
            Get
                Return _empno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _empno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_empno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _empno = value
                    PropertyHasChanged("empno")
                End If
            End Set
        End Property
        Private _empno As Nullable(Of Integer)

        ''' <summary>
        ''' FOLLOWUPDATE of the conversation, read with GetDateTime. A NULL loads as Nothing.
        ''' </summary>
        <DataMember> Public Overridable Property followupdate As Nullable(Of Date)
            Get
                Return _followupdate
            End Get
            Set(value As Nullable(Of Date))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _followupdate IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_followupdate) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _followupdate = value
                    PropertyHasChanged("followupdate")
                End If
            End Set
        End Property
        Private _followupdate As Nullable(Of Date)

        ''' <summary>
        ''' Text from the conversation's NOTA column, loaded with GetString. The value is stored
        ''' exactly as read, with no trimming.
        ''' </summary>
        <DataMember> Public Overridable Property nota As String
            Get
                Return _nota
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _nota IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_nota) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property
        Private _nota As String

        ''' <summary>
        ''' Raw TYPENO of the conversation. convtypedescr is its description from the DBCONVTYPE
        ''' left join.
        ''' </summary>
        <DataMember> Public Overridable Property typeno As Nullable(Of Integer)
            Get
                Return _typeno
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _typeno IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_typeno) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _typeno = value
                    PropertyHasChanged("typeno")
                End If
            End Set
        End Property
        Private _typeno As Nullable(Of Integer)

        ''' <summary>
        ''' WITHWHOM text from the conversation, stored as read.
        ''' </summary>
        <DataMember> Public Overridable Property withwhom As String
            Get
                Return _withwhom
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _withwhom IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_withwhom) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _withwhom = value
                    PropertyHasChanged("withwhom")
                End If
            End Set
        End Property
        Private _withwhom As String

        ''' <summary>
        ''' Stage number stored on the conversation. The first DBSALESPIPELINE join uses it, so
        ''' pipelinedescr and conv_pipelineno are both derived from this value. Changing it in
        ''' memory does not update those two properties.
        ''' </summary>
        <DataMember> Public Overridable Property pipeline_stage As Nullable(Of Integer)
            Get
                Return _pipeline_stage
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _pipeline_stage IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_pipeline_stage) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _pipeline_stage = value
                    PropertyHasChanged("pipeline_stage")
                End If
            End Set
        End Property
        Private _pipeline_stage As Nullable(Of Integer)

        ''' <summary>
        ''' Aliased ConvTypeDescr in the SQL. The loaders look it up by its lowercase name, so the
        ''' map or dictionary passed in has to resolve that spelling.
        ''' </summary>
        <DataMember> Public Overridable Property convtypedescr As String
            Get
                Return _convtypedescr
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _convtypedescr IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_convtypedescr) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _convtypedescr = value
                    PropertyHasChanged("convtypedescr")
                End If
            End Set
        End Property
        Private _convtypedescr As String

        ''' <summary>
        ''' Description of the conversation's ABOUTNO from DBCONVABOUT. It is Nothing when the left
        ''' join finds no match.
        ''' </summary>
        <DataMember> Public Overridable Property convaboutdescr As String
            Get
                Return _convaboutdescr
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _convaboutdescr IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_convaboutdescr) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _convaboutdescr = value
                    PropertyHasChanged("convaboutdescr")
                End If
            End Set
        End Property
        Private _convaboutdescr As String

        ''' <summary>
        ''' DBCODE from the customer's DBMASTER row.
        ''' </summary>
        <DataMember> Public Overridable Property dbcode As String
            Get
                Return _dbcode
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_dbcode) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If
            End Set
        End Property
        Private _dbcode As String

        ''' <summary>
        ''' EMPCODE of the employee on the conversation. It is Nothing when empno is Nothing or has
        ''' no EMPLOYEES row.
        ''' </summary>
        <DataMember> Public Overridable Property empcode As String
            Get
                Return _empcode
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _empcode IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_empcode) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _empcode = value
                    PropertyHasChanged("empcode")
                End If
            End Set
        End Property
        Private _empcode As String

        ''' <summary>
        ''' Description of the customer's lead rating. It is reached through DBMASTER.LEADRATINGNO,
        ''' not through the conversation.
        ''' </summary>
        <DataMember> Public Overridable Property leadrating As String
            Get
                Return _leadrating
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _leadrating IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_leadrating) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _leadrating = value
                    PropertyHasChanged("leadrating")
                End If
            End Set
        End Property
        Private _leadrating As String

        ''' <summary>
        ''' NAME from the customer's DBMASTER row.
        ''' </summary>
        <DataMember> Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_name) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _name = value
                    PropertyHasChanged("name")
                End If
            End Set
        End Property
        Private _name As String

        ''' <summary>
        ''' Date the customer's account was opened. The SQL computes daysinceopened from it.
        ''' </summary>
        <DataMember> Public Overridable Property dateaccopen As Nullable(Of Date)
            Get
                Return _dateaccopen
            End Get
            Set(value As Nullable(Of Date))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _dateaccopen IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_dateaccopen) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _dateaccopen = value
                    PropertyHasChanged("dateaccopen")
                End If
            End Set
        End Property
        Private _dateaccopen As Nullable(Of Date)

        ''' <summary>
        ''' IS_FOLLOWUP flag on the conversation, loaded independently of followupdate. A NULL loads
        ''' as False.
        ''' </summary>
        <DataMember> Public Overridable Property is_followup As Boolean
            Get
                Return _is_followup
            End Get
            Set(value As Boolean)
                Dim setProp As Boolean = False
                If _is_followup <> value Then
                    setProp = True
                End If
                If setprop = True Then
                    _is_followup = value
                    PropertyHasChanged("is_followup")
                End If
            End Set
        End Property
        Private _is_followup As Boolean

        ''' <summary>
        ''' Computed in the SQL as Current_Date minus DATEACCOPEN at query time, and read with
        ''' GetInt32. A NULL open date gives NULL, which loads as Nothing. Setting this property in
        ''' memory does not change dateaccopen, and setting dateaccopen does not change this
        ''' property.
        ''' </summary>
        <DataMember> Public Overridable Property daysinceopened As Nullable(Of Integer)
            Get
                Return _daysinceopened
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _daysinceopened IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_daysinceopened) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _daysinceopened = value
                    PropertyHasChanged("daysinceopened")
                End If
            End Set
        End Property
        Private _daysinceopened As Nullable(Of Integer)

        ''' <summary>
        ''' Description of the customer's lead source, via DBMASTER.LEADSOURCENO. It is Nothing when
        ''' the left join finds no match.
        ''' </summary>
        <DataMember> Public Overridable Property leadsource As String
            Get
                Return _leadsource
            End Get
            Set(value As String)
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _leadsource IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_leadsource) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _leadsource = value
                    PropertyHasChanged("leadsource")
                End If
            End Set
        End Property
        Private _leadsource As String

        ''' <summary>
        ''' Unlike the other optional columns, this is a plain TimeSpan and cannot hold "no value".
        ''' Both loaders map NULL to Nothing, which for a TimeSpan is TimeSpan.Zero and looks the
        ''' same as a real 00:00 start.
        ''' </summary>
        <DataMember> Public Overridable Property time_begin As TimeSpan
            Get
                Return _time_begin
            End Get
            Set(value As TimeSpan)
                Dim setProp As Boolean = False
                ' TimeSpan compares by value, so <> compares durations. Setting the same time
                ' again is ignored and raises nothing.
                If _time_begin <> value Then
                    setProp = True
                End If
                If setprop = True Then
                    _time_begin = value
                    PropertyHasChanged("time_begin")
                End If
            End Set
        End Property
        Private _time_begin As TimeSpan

        ''' <summary>
        ''' Same storage as time_begin: a plain TimeSpan, where a NULL end time loads as
        ''' TimeSpan.Zero.
        ''' </summary>
        <DataMember> Public Overridable Property time_end As TimeSpan
            Get
                Return _time_end
            End Get
            Set(value As TimeSpan)
                Dim setProp As Boolean = False
                If _time_end <> value Then
                    setProp = True
                End If
                If setprop = True Then
                    _time_end = value
                    PropertyHasChanged("time_end")
                End If
            End Set
        End Property
        Private _time_end As TimeSpan

        ''' <summary>
        ''' DURATION_MINUTES as stored on the conversation. Nothing here derives it from time_begin
        ''' and time_end, so the three values can disagree when set separately.
        ''' </summary>
        <DataMember> Public Overridable Property duration_minutes As Nullable(Of Integer)
            Get
                Return _duration_minutes
            End Get
            Set(value As Nullable(Of Integer))
                Dim setProp As Boolean = False
                If value Is Nothing Then
                    If _duration_minutes IsNot Nothing Then
                        setProp = True
                    End If
                Else
                    If Not value.Equals(_duration_minutes) Then
                        setProp = True
                    End If
                End If
                If setprop = True Then
                    _duration_minutes = value
                    PropertyHasChanged("duration_minutes")
                End If
            End Set
        End Property
        Private _duration_minutes As Nullable(Of Integer)


        ''' <summary>
        ''' Builds a fresh name-to-type map on each call, so a caller can change the result without
        ''' affecting later calls. It holds 31 entries, one per data property, under the same
        ''' lowercase keys that _ToDictionary and the loaders use.
        ''' </summary>
        Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, Type)
            ' Capacity 31 equals the number of entries added below, so the dictionary does not
            ' need to grow while it is filled.
            Dim fieldTypes = New System.Collections.Generic.Dictionary(Of String, Type)(31)

            fieldTypes("selected") = GetType(Boolean)
            fieldTypes("pipelinedescr") = GetType(String)
            ' Optional columns are recorded as Nullable(Of T) rather than T, so a consumer of this
            ' map can tell which fields accept Nothing.
            fieldTypes("conv_pipelineno") = GetType(Nullable(Of Integer))
            fieldTypes("current_pipelineno") = GetType(Nullable(Of Integer))
            fieldTypes("current_pipeline_descr") = GetType(String)
            fieldTypes("current_pipeline_won") = GetType(Boolean)
            fieldTypes("current_pipeline_lost") = GetType(Boolean)
            fieldTypes("conversationsno") = GetType(Nullable(Of Integer))
            fieldTypes("aboutno") = GetType(Nullable(Of Integer))
            fieldTypes("completed") = GetType(Boolean)
            fieldTypes("conversationdate") = GetType(Nullable(Of Date))
            fieldTypes("custno") = GetType(Nullable(Of Integer))
            fieldTypes("empno") = GetType(Nullable(Of Integer))
            fieldTypes("followupdate") = GetType(Nullable(Of Date))
            fieldTypes("nota") = GetType(String)
            fieldTypes("typeno") = GetType(Nullable(Of Integer))
            fieldTypes("withwhom") = GetType(String)
            fieldTypes("pipeline_stage") = GetType(Nullable(Of Integer))
            fieldTypes("convtypedescr") = GetType(String)
            fieldTypes("convaboutdescr") = GetType(String)
            fieldTypes("dbcode") = GetType(String)
            fieldTypes("empcode") = GetType(String)
            fieldTypes("leadrating") = GetType(String)
            fieldTypes("name") = GetType(String)
            fieldTypes("dateaccopen") = GetType(Nullable(Of Date))
            fieldTypes("is_followup") = GetType(Boolean)
            fieldTypes("daysinceopened") = GetType(Nullable(Of Integer))
            fieldTypes("leadsource") = GetType(String)
            ' The two time fields are recorded as plain TimeSpan, matching their non-nullable
            ' properties.
            fieldTypes("time_begin") = GetType(TimeSpan)
            fieldTypes("time_end") = GetType(TimeSpan)
            fieldTypes("duration_minutes") = GetType(Nullable(Of Integer))
            Return fieldTypes
        End Function

        ''' <summary>
        ''' Copies the value of each key present in dict straight into its backing field, without
        ''' raising PropertyHasChanged. An absent key leaves its field untouched, so a partial
        ''' dictionary updates only those fields. dict must not be Nothing, because TryGetValue is
        ''' called on it.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' v is reused for every key; each TryGetValue overwrites it before it is read.
            Dim v As Object = Nothing

            If dict.TryGetValue("selected", v) Then
                ' DBNull becomes the field's empty value: False for Booleans, Nothing for strings
                ' and nullables, and TimeSpan.Zero for the times.
                If v Is System.DBNull.Value Then
                    _selected = False
                Else
                    ' CType from Object to Boolean follows Visual Basic conversion rules, so it
                    ' accepts numbers and strings as well as a boxed Boolean. For example, 1 gives
                    ' True, 0 gives False, and the string "True" gives True.
                    _selected = CType(v, Boolean)
                End If
            End If

            If dict.TryGetValue("pipelinedescr", v) Then
                If v Is System.DBNull.Value Then
                    _pipelinedescr = Nothing
                Else
                    ' CType to String turns a non-string value into its text and leaves Nothing as
                    ' Nothing. That is also what _ToDictionary writes for a string field holding
                    ' Nothing.
                    _pipelinedescr = CType(v, String)
                End If
            End If

            If dict.TryGetValue("conv_pipelineno", v) Then
                If v Is System.DBNull.Value Then
                    _conv_pipelineno = Nothing
                Else
                    ' A boxed Integer converts to its value. A Nothing entry, which is what
                    ' _ToDictionary produces for an empty nullable, gives back Nothing, so a round
                    ' trip through the two methods preserves the field.
                    _conv_pipelineno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("current_pipelineno", v) Then
                If v Is System.DBNull.Value Then
                    _current_pipelineno = Nothing
                Else
                    _current_pipelineno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("current_pipeline_descr", v) Then
                If v Is System.DBNull.Value Then
                    _current_pipeline_descr = Nothing
                Else
                    _current_pipeline_descr = CType(v, String)
                End If
            End If

            If dict.TryGetValue("current_pipeline_won", v) Then
                If v Is System.DBNull.Value Then
                    _current_pipeline_won = False
                Else
                    _current_pipeline_won = CType(v, Boolean)
                End If
            End If

            If dict.TryGetValue("current_pipeline_lost", v) Then
                If v Is System.DBNull.Value Then
                    _current_pipeline_lost = False
                Else
                    _current_pipeline_lost = CType(v, Boolean)
                End If
            End If

            If dict.TryGetValue("conversationsno", v) Then
                If v Is System.DBNull.Value Then
                    _conversationsno = Nothing
                Else
                    _conversationsno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("aboutno", v) Then
                If v Is System.DBNull.Value Then
                    _aboutno = Nothing
                Else
                    _aboutno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("completed", v) Then
                If v Is System.DBNull.Value Then
                    _completed = False
                Else
                    _completed = CType(v, Boolean)
                End If
            End If

            If dict.TryGetValue("conversationdate", v) Then
                If v Is System.DBNull.Value Then
                    _conversationdate = Nothing
                Else
                    ' Dates take the same path: a boxed Date is stored, and DBNull clears the
                    ' field to Nothing.
                    _conversationdate = CType(v, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("custno", v) Then
                If v Is System.DBNull.Value Then
                    _custno = Nothing
                Else
                    _custno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("empno", v) Then
                If v Is System.DBNull.Value Then
                    _empno = Nothing
                Else
                    _empno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("followupdate", v) Then
                If v Is System.DBNull.Value Then
                    _followupdate = Nothing
                Else
                    _followupdate = CType(v, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("nota", v) Then
                If v Is System.DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CType(v, String)
                End If
            End If

            If dict.TryGetValue("typeno", v) Then
                If v Is System.DBNull.Value Then
                    _typeno = Nothing
                Else
                    _typeno = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("withwhom", v) Then
                If v Is System.DBNull.Value Then
                    _withwhom = Nothing
                Else
                    _withwhom = CType(v, String)
                End If
            End If

            If dict.TryGetValue("pipeline_stage", v) Then
                If v Is System.DBNull.Value Then
                    _pipeline_stage = Nothing
                Else
                    _pipeline_stage = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("convtypedescr", v) Then
                If v Is System.DBNull.Value Then
                    _convtypedescr = Nothing
                Else
                    _convtypedescr = CType(v, String)
                End If
            End If

            If dict.TryGetValue("convaboutdescr", v) Then
                If v Is System.DBNull.Value Then
                    _convaboutdescr = Nothing
                Else
                    _convaboutdescr = CType(v, String)
                End If
            End If

            If dict.TryGetValue("dbcode", v) Then
                If v Is System.DBNull.Value Then
                    _dbcode = Nothing
                Else
                    _dbcode = CType(v, String)
                End If
            End If

            If dict.TryGetValue("empcode", v) Then
                If v Is System.DBNull.Value Then
                    _empcode = Nothing
                Else
                    _empcode = CType(v, String)
                End If
            End If

            If dict.TryGetValue("leadrating", v) Then
                If v Is System.DBNull.Value Then
                    _leadrating = Nothing
                Else
                    _leadrating = CType(v, String)
                End If
            End If

            If dict.TryGetValue("name", v) Then
                If v Is System.DBNull.Value Then
                    _name = Nothing
                Else
                    _name = CType(v, String)
                End If
            End If

            If dict.TryGetValue("dateaccopen", v) Then
                If v Is System.DBNull.Value Then
                    _dateaccopen = Nothing
                Else
                    _dateaccopen = CType(v, Nullable(Of Date))
                End If
            End If

            If dict.TryGetValue("is_followup", v) Then
                If v Is System.DBNull.Value Then
                    _is_followup = False
                Else
                    _is_followup = CType(v, Boolean)
                End If
            End If

            If dict.TryGetValue("daysinceopened", v) Then
                If v Is System.DBNull.Value Then
                    _daysinceopened = Nothing
                Else
                    _daysinceopened = CType(v, Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("leadsource", v) Then
                If v Is System.DBNull.Value Then
                    _leadsource = Nothing
                Else
                    _leadsource = CType(v, String)
                End If
            End If

            If dict.TryGetValue("time_begin", v) Then
                If v Is System.DBNull.Value Then
                    _time_begin = Nothing
                Else
                    ' CType from Object to TimeSpan is not one of the Visual Basic intrinsic
                    ' conversions. The entry has to hold a boxed TimeSpan; a string or number
                    ' fails the cast.
                    _time_begin = CType(v, TimeSpan)
                End If
            End If

            If dict.TryGetValue("time_end", v) Then
                If v Is System.DBNull.Value Then
                    _time_end = Nothing
                Else
                    _time_end = CType(v, TimeSpan)
                End If
            End If

            If dict.TryGetValue("duration_minutes", v) Then
                If v Is System.DBNull.Value Then
                    _duration_minutes = Nothing
                Else
                    ' Last of the 31 keys. Adding a property means adding a matching block here,
                    ' in _FromSQLReader, in _ToDictionary and in _Fields.
                    _duration_minutes = CType(v, Nullable(Of Integer))
                End If
            End If

        End Sub

        ''' <summary>
        ''' Builds a new dictionary with all 31 keys on every call, reading the backing fields
        ''' directly. Booleans and TimeSpans always carry a value. An empty nullable boxes to
        ''' Nothing rather than DBNull.Value, and _FromDictionary reads that back as empty too.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Sized for the 31 entries written below, so it does not grow while being filled.
            Dim dict As New Dictionary(Of String, Object)(31)
            dict("selected") = _selected
            dict("pipelinedescr") = _pipelinedescr
            dict("conv_pipelineno") = _conv_pipelineno
            dict("current_pipelineno") = _current_pipelineno
            dict("current_pipeline_descr") = _current_pipeline_descr
            dict("current_pipeline_won") = _current_pipeline_won
            dict("current_pipeline_lost") = _current_pipeline_lost
            dict("conversationsno") = _conversationsno
            dict("aboutno") = _aboutno
            dict("completed") = _completed
            dict("conversationdate") = _conversationdate
            dict("custno") = _custno
            dict("empno") = _empno
            dict("followupdate") = _followupdate
            dict("nota") = _nota
            dict("typeno") = _typeno
            dict("withwhom") = _withwhom
            dict("pipeline_stage") = _pipeline_stage
            dict("convtypedescr") = _convtypedescr
            dict("convaboutdescr") = _convaboutdescr
            dict("dbcode") = _dbcode
            dict("empcode") = _empcode
            dict("leadrating") = _leadrating
            dict("name") = _name
            dict("dateaccopen") = _dateaccopen
            dict("is_followup") = _is_followup
            dict("daysinceopened") = _daysinceopened
            dict("leadsource") = _leadsource
            ' Times are boxed as TimeSpan, which is the type the cast in _FromDictionary requires.
            dict("time_begin") = _time_begin
            dict("time_end") = _time_end
            dict("duration_minutes") = _duration_minutes
            Return dict
        End Function

        ''' <summary>
        ''' Reads the reader's current row, using colidx to find each column's ordinal. A name
        ''' missing from colidx leaves its field untouched, so a narrower SELECT fills only its own
        ''' columns. The reader must already be positioned on a row. The typed getters ask the
        ''' provider for each type directly, without the Visual Basic conversions used in
        ''' _FromDictionary.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            ' Each TryGetValue overwrites idx, and idx is used only when the lookup succeeds, so
            ' its starting 0 is never used as an ordinal.
            Dim idx As Integer = 0


            ' The keys here are lowercase, while the SQL's column names are upper or mixed case
            ' (CONVERSATIONSNO, PipelineDescr). colidx has to resolve these lowercase spellings,
            ' for example through a case-insensitive comparer.
            If colidx.TryGetValue("selected", idx) Then
                ' IsDBNull is checked before every typed getter, because those getters return
                ' plain values and have no way to represent a database NULL.
                If reader.IsDBNull(idx) Then
                    _selected = False
                Else
                    _selected = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("pipelinedescr", idx) Then
                If reader.IsDBNull(idx) Then
                    _pipelinedescr = Nothing
                Else
                    _pipelinedescr = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("conv_pipelineno", idx) Then
                If reader.IsDBNull(idx) Then
                    _conv_pipelineno = Nothing
                Else
                    ' GetInt32 returns an Integer, which widens implicitly into the Nullable(Of
                    ' Integer) field.
                    _conv_pipelineno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("current_pipelineno", idx) Then
                If reader.IsDBNull(idx) Then
                    _current_pipelineno = Nothing
                Else
                    _current_pipelineno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("current_pipeline_descr", idx) Then
                If reader.IsDBNull(idx) Then
                    _current_pipeline_descr = Nothing
                Else
                    _current_pipeline_descr = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("current_pipeline_won", idx) Then
                If reader.IsDBNull(idx) Then
                    _current_pipeline_won = False
                Else
                    _current_pipeline_won = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("current_pipeline_lost", idx) Then
                If reader.IsDBNull(idx) Then
                    _current_pipeline_lost = False
                Else
                    _current_pipeline_lost = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("conversationsno", idx) Then
                If reader.IsDBNull(idx) Then
                    _conversationsno = Nothing
                Else
                    _conversationsno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("aboutno", idx) Then
                If reader.IsDBNull(idx) Then
                    _aboutno = Nothing
                Else
                    _aboutno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("completed", idx) Then
                If reader.IsDBNull(idx) Then
                    _completed = False
                Else
                    _completed = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("conversationdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _conversationdate = Nothing
                Else
                    ' GetDateTime returns a Date, which is stored into the nullable date field.
                    _conversationdate = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("custno", idx) Then
                If reader.IsDBNull(idx) Then
                    _custno = Nothing
                Else
                    _custno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("empno", idx) Then
                If reader.IsDBNull(idx) Then
                    _empno = Nothing
                Else
                    _empno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("followupdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _followupdate = Nothing
                Else
                    _followupdate = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("typeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _typeno = Nothing
                Else
                    _typeno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("withwhom", idx) Then
                If reader.IsDBNull(idx) Then
                    _withwhom = Nothing
                Else
                    _withwhom = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("pipeline_stage", idx) Then
                If reader.IsDBNull(idx) Then
                    _pipeline_stage = Nothing
                Else
                    _pipeline_stage = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("convtypedescr", idx) Then
                If reader.IsDBNull(idx) Then
                    _convtypedescr = Nothing
                Else
                    _convtypedescr = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("convaboutdescr", idx) Then
                If reader.IsDBNull(idx) Then
                    _convaboutdescr = Nothing
                Else
                    _convaboutdescr = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("dbcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _dbcode = Nothing
                Else
                    _dbcode = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("empcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _empcode = Nothing
                Else
                    _empcode = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("leadrating", idx) Then
                If reader.IsDBNull(idx) Then
                    _leadrating = Nothing
                Else
                    _leadrating = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("name", idx) Then
                If reader.IsDBNull(idx) Then
                    _name = Nothing
                Else
                    _name = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("dateaccopen", idx) Then
                If reader.IsDBNull(idx) Then
                    _dateaccopen = Nothing
                Else
                    _dateaccopen = reader.GetDateTime(idx)
                End If
            End If

            If colidx.TryGetValue("is_followup", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_followup = False
                Else
                    _is_followup = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("daysinceopened", idx) Then
                If reader.IsDBNull(idx) Then
                    _daysinceopened = Nothing
                Else
                    ' This column is a computed expression, so its type is whatever the database
                    ' produces for Current_Date minus a date. GetInt32 has to be able to read that
                    ' type.
                    _daysinceopened = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("leadsource", idx) Then
                If reader.IsDBNull(idx) Then
                    _leadsource = Nothing
                Else
                    _leadsource = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("time_begin", idx) Then
                If reader.IsDBNull(idx) Then
                    _time_begin = Nothing
                Else
                    ' IDataReader has no typed getter for TimeSpan, so GetValue is cast instead.
                    ' The provider has to return a TimeSpan object for TIME_BEGIN.
                    _time_begin = CType(reader.GetValue(idx), TimeSpan)
                End If
            End If

            If colidx.TryGetValue("time_end", idx) Then
                If reader.IsDBNull(idx) Then
                    _time_end = Nothing
                Else
                    ' Same GetValue cast as time_begin: TIME_END has to come back as a TimeSpan
                    ' object.
                    _time_end = CType(reader.GetValue(idx), TimeSpan)
                End If
            End If

            If colidx.TryGetValue("duration_minutes", idx) Then
                If reader.IsDBNull(idx) Then
                    _duration_minutes = Nothing
                Else
                    ' DURATION_MINUTES is read as stored; nothing here computes it from the two
                    ' times.
                    _duration_minutes = reader.GetInt32(idx)
                End If
            End If

        End Sub

        ''' <summary>
        ''' DBCONVERSATIONS is the driving table. The only inner join, to DBMASTER, drops
        ''' conversations with no matching customer, and every other join is a left outer join whose
        ''' missing match appears as NULL columns. DBSALESPIPELINE is joined twice: once on the
        ''' conversation's PIPELINE_STAGE and once, as currentpl, on the customer's PIPELINENO. With
        ''' no WHERE or ORDER BY, all such rows come back in the database's own order.
        ''' </summary>
        <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' The XML literal with CDATA keeps the SQL text verbatim, and .Value returns it as
                ' a plain string. Renaming, adding or removing a column means updating the
                ' matching property, _Fields, _ToDictionary, both loaders, and the copy of this
                ' query inside __SQL_Count_All.
                Return <sql><![CDATA[SELECT
  0 AS selected,
  DBSALESPIPELINE.DISPLAY_TEXT AS PipelineDescr,
  DBSALESPIPELINE.PIPELINENO as conv_pipelineno, 
  currentpl.PIPELINENO as current_pipelineno,
  currentpl.display_text as current_pipeline_descr,  
  currentpl.IS_WON as current_pipeline_won,
  currentpl.IS_LOST as current_pipeline_lost,
  DBCONVERSATIONS.CONVERSATIONSNO,
  DBCONVERSATIONS.ABOUTNO,
  DBCONVERSATIONS.COMPLETED,
  DBCONVERSATIONS.CONVERSATIONDATE,
  DBCONVERSATIONS.CUSTNO,
  DBCONVERSATIONS.EMPNO,
  DBCONVERSATIONS.FOLLOWUPDATE,
  DBCONVERSATIONS.NOTA,
  DBCONVERSATIONS.TYPENO,
  DBCONVERSATIONS.WITHWHOM,
  DBCONVERSATIONS.PIPELINE_STAGE,
  DBCONVTYPE.DESCRIPTION AS ConvTypeDescr,
  DBCONVABOUT.DESCRIPTION AS ConvAboutDescr,
  DBMASTER.DBCODE,
  EMPLOYEES.EMPCODE,
  DBLEADRATING.DESCRIPTION AS LeadRating,
  DBMASTER.NAME,
  DBMASTER.DATEACCOPEN,
  DBCONVERSATIONS.IS_FOLLOWUP,
  (Current_Date - DBMASTER.DATEACCOPEN) AS daysinceopened,
  DBLEADSOURCE.DESCRIPTION AS LeadSource,
  DBCONVERSATIONS.TIME_BEGIN,
  DBCONVERSATIONS.TIME_END,
  DBCONVERSATIONS.DURATION_MINUTES
FROM
  DBCONVERSATIONS
  INNER JOIN DBMASTER ON DBCONVERSATIONS.CUSTNO = DBMASTER.CUSTNO
  LEFT OUTER JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT OUTER JOIN EMPLOYEES ON DBCONVERSATIONS.EMPNO = EMPLOYEES.EMPNO
  LEFT OUTER JOIN DBSALESPIPELINE ON DBCONVERSATIONS.PIPELINE_STAGE = DBSALESPIPELINE.PIPELINENO
  LEFT OUTER JOIN DBCONVTYPE ON DBCONVERSATIONS.TYPENO = DBCONVTYPE.TYPENO
  LEFT OUTER JOIN DBCONVABOUT ON DBCONVERSATIONS.ABOUTNO = DBCONVABOUT.ABOUTNO
  left outer JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO  
  LEFT OUTER JOIN DBSALESPIPELINE as currentpl ON DBMASTER.PIPELINENO = currentpl.PIPELINENO
  ]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Wraps a copy of the select in a derived table and counts its rows. Its result matches
        ''' the number of rows from __SQL_Select_All only while the two query texts stay identical.
        ''' </summary>
        <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' The inner column list does not affect the count, but it keeps the derived table
                ' identical to the select. count(*) counts every row, including rows whose columns
                ' are NULL.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  0 AS selected,
  DBSALESPIPELINE.DISPLAY_TEXT AS PipelineDescr,
  DBSALESPIPELINE.PIPELINENO as conv_pipelineno, 
  currentpl.PIPELINENO as current_pipelineno,
  currentpl.display_text as current_pipeline_descr,  
  currentpl.IS_WON as current_pipeline_won,
  currentpl.IS_LOST as current_pipeline_lost,
  DBCONVERSATIONS.CONVERSATIONSNO,
  DBCONVERSATIONS.ABOUTNO,
  DBCONVERSATIONS.COMPLETED,
  DBCONVERSATIONS.CONVERSATIONDATE,
  DBCONVERSATIONS.CUSTNO,
  DBCONVERSATIONS.EMPNO,
  DBCONVERSATIONS.FOLLOWUPDATE,
  DBCONVERSATIONS.NOTA,
  DBCONVERSATIONS.TYPENO,
  DBCONVERSATIONS.WITHWHOM,
  DBCONVERSATIONS.PIPELINE_STAGE,
  DBCONVTYPE.DESCRIPTION AS ConvTypeDescr,
  DBCONVABOUT.DESCRIPTION AS ConvAboutDescr,
  DBMASTER.DBCODE,
  EMPLOYEES.EMPCODE,
  DBLEADRATING.DESCRIPTION AS LeadRating,
  DBMASTER.NAME,
  DBMASTER.DATEACCOPEN,
  DBCONVERSATIONS.IS_FOLLOWUP,
  (Current_Date - DBMASTER.DATEACCOPEN) AS daysinceopened,
  DBLEADSOURCE.DESCRIPTION AS LeadSource,
  DBCONVERSATIONS.TIME_BEGIN,
  DBCONVERSATIONS.TIME_END,
  DBCONVERSATIONS.DURATION_MINUTES
FROM
  DBCONVERSATIONS
  INNER JOIN DBMASTER ON DBCONVERSATIONS.CUSTNO = DBMASTER.CUSTNO
  LEFT OUTER JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT OUTER JOIN EMPLOYEES ON DBCONVERSATIONS.EMPNO = EMPLOYEES.EMPNO
  LEFT OUTER JOIN DBSALESPIPELINE ON DBCONVERSATIONS.PIPELINE_STAGE = DBSALESPIPELINE.PIPELINENO
  LEFT OUTER JOIN DBCONVTYPE ON DBCONVERSATIONS.TYPENO = DBCONVTYPE.TYPENO
  LEFT OUTER JOIN DBCONVABOUT ON DBCONVERSATIONS.ABOUTNO = DBCONVABOUT.ABOUTNO
  left outer JOIN DBLEADSOURCE ON DBMASTER.LEADSOURCENO = DBLEADSOURCE.LEADSOURCENO  
  LEFT OUTER JOIN DBSALESPIPELINE as currentpl ON DBMASTER.PIPELINENO = currentpl.PIPELINENO
  )]]></sql>.Value
            End Get
        End Property

    End Class

End Namespace
