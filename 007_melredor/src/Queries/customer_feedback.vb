' Holds one row of a query that joins DB_SERVICE_FEEDBACK rows with a DBMASTER code and a JOBCARD
' completion flag, keeping each of the sixteen columns in a typed private field. Rows arrive by
' two loaders: _FromSQLReader reads an open IDataReader through a column-name-to-ordinal map, and
' _FromDictionary reads name/value pairs. _ToDictionary writes the same keys back out. Both
' loaders write the fields directly, while the public setters raise PropertyHasChanged only when a
' value really differs. Two read-only properties supply fixed SQL text for selecting and counting
' the rows.
Namespace Queries
    Public Class customer_feedback : Inherits DDBaseGeneric(Of customer_feedback)
        #Region "Properties"
        
        ''' <summary>
        ''' Nullable fields keep a null column as "no value". The value-typed fields (_datum, the
        ''' Booleans and the Int16 criteria) cannot hold null, so the loaders turn a null into
        ''' Date.MinValue, False or 0.
        ''' </summary>
        Private _servicefeedbackno As Integer?
        Private _customerno As Integer?
        Private _jobcardno As Integer?
        Private _employeeno As Integer?
        Private _memo As String
        Private _datum As Date
        Private _followupdate As Date?
        Private _resolved As Boolean
        Private _feedback_complete As Boolean
        ''' <summary>
        ''' The criteria fields are declared, mapped and selected in the order 2, 1, 3, 4, 5
        ''' everywhere in the class, so any new criterion must follow the same listing.
        ''' </summary>
        Private _criteria2 As Int16
        Private _criteria1 As Int16
        Private _criteria3 As Int16
        Private _criteria4 As Int16
        Private _criteria5 As Int16
        Private _dbcode As String
        Private _completed As Boolean

        ''' <summary>
        ''' Returns the same fixed string for every instance. IgnoreDataMember keeps it, like the
        ''' other double-underscore members, out of data-contract serialization.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public ReadOnly Property __qhash As String
            Get
                Return "00e8d6937e7412763a5f9f583158016d907d6e8b"
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing, so the object names no single backing table; its columns come from the
        ''' joined SELECT in __SQL_Select_All.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly property __table As string
            Get
                Return Nothing
            End Get 
        End Property

        ''' <summary>
        ''' The getter always returns Nothing and the setter discards its argument, so assigning a
        ''' key leaves the object unchanged.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' DataMember marks each column property for data-contract serialization, in contrast to
        ''' the ignored double-underscore members above.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property servicefeedbackno As Integer?
            Get
                Return _servicefeedbackno
            End Get
            Set(value As Integer?)
                ' A Nothing value counts as a change only if the field currently holds a number.
                ' Otherwise Integer?.Equals compares both HasValue and the number: setting 5 over
                ' 5 raises nothing, while 5 over Nothing or 7 over 5 raises one
                ' PropertyHasChanged.
                Dim changed as Boolean = false
                If Not value.HasValue Then
                    If _servicefeedbackno.HasValue Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_servicefeedbackno) Then
                    changed = True
                End If
                ' The field is stored before the notification fires, so listeners read the new
                ' value, and repeated identical assignments stay silent.
                If changed Then
                    _servicefeedbackno = value
                    PropertyHasChanged("servicefeedbackno")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property customerno As Integer?
            Get
                Return _customerno
            End Get
            Set(value As Integer?)
                ' Same null-aware compare-then-notify sequence as servicefeedbackno, applied to
                ' _customerno.
                Dim changed as Boolean = false
                If Not value.HasValue Then
                    If _customerno.HasValue Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_customerno) Then
                    changed = True
                End If
                If changed Then
                    _customerno = value
                    PropertyHasChanged("customerno")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property jobcardno As Integer?
            Get
                Return _jobcardno
            End Get
            Set(value As Integer?)
                ' Same null-aware comparison; only a real difference in job card number stores and
                ' notifies.
                Dim changed as Boolean = false
                If Not value.HasValue Then
                    If _jobcardno.HasValue Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_jobcardno) Then
                    changed = True
                End If
                If changed Then
                    _jobcardno = value
                    PropertyHasChanged("jobcardno")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property employeeno As Integer?
            Get
                Return _employeeno
            End Get
            Set(value As Integer?)
                ' Same null-aware comparison for _employeeno.
                Dim changed as Boolean = false
                If Not value.HasValue Then
                    If _employeeno.HasValue Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_employeeno) Then
                    changed = True
                End If
                If changed Then
                    _employeeno = value
                    PropertyHasChanged("employeeno")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property memo As String
            Get
                Return _memo
            End Get
            Set(value As String)
                ' String.Equals here is ordinal and case-sensitive, so "abc" to "ABC" counts as a
                ' change. Replacing Nothing with any string also counts, because Equals on a
                ' non-null string is False for Nothing.
                Dim changed as Boolean = false
                If value Is Nothing Then
                    If _memo IsNot Nothing Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_memo) Then
                    changed = True
                End If
                If changed Then
                    _memo = value
                    PropertyHasChanged("memo")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property datum As Date
            Get
                Return _datum
            End Get
            Set(value As Date)
                Dim changed as Boolean = false
                ' A plain Date has no null state, so a single inequality decides. DateTime
                ' comparison uses ticks, so two values with equal ticks but different Kind raise
                ' no notification.
                If _datum <> value Then
                    changed = True
                End If
                If changed Then
                    _datum = value
                    PropertyHasChanged("datum")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property followupdate As Date?
            Get
                Return _followupdate
            End Get
            Set(value As Date?)
                ' Nullable Date follows the same pattern as the nullable integers: clearing an
                ' already empty value is silent, and Equals compares presence and ticks.
                Dim changed as Boolean = false
                If Not value.HasValue Then
                    If _followupdate.HasValue Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_followupdate) Then
                    changed = True
                End If
                If changed Then
                    _followupdate = value
                    PropertyHasChanged("followupdate")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property resolved As Boolean
            Get
                Return _resolved
            End Get
            Set(value As Boolean)
                Dim changed as Boolean = false
                ' A Boolean needs only an inequality check; assigning the current value raises
                ' nothing.
                If _resolved <> value Then
                    changed = True
                End If
                If changed Then
                    _resolved = value
                    PropertyHasChanged("resolved")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property feedback_complete As Boolean
            Get
                Return _feedback_complete
            End Get
            Set(value As Boolean)
                Dim changed as Boolean = false
                If _feedback_complete <> value Then
                    changed = True
                End If
                If changed Then
                    _feedback_complete = value
                    PropertyHasChanged("feedback_complete")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property criteria2 As Int16
            Get
                Return _criteria2
            End Get
            Set(value As Int16)
                Dim changed as Boolean = false
                ' Int16 comparison; the same check guards criteria1 through criteria5 below.
                If _criteria2 <> value Then
                    changed = True
                End If
                If changed Then
                    _criteria2 = value
                    PropertyHasChanged("criteria2")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property criteria1 As Int16
            Get
                Return _criteria1
            End Get
            Set(value As Int16)
                Dim changed as Boolean = false
                If _criteria1 <> value Then
                    changed = True
                End If
                If changed Then
                    _criteria1 = value
                    PropertyHasChanged("criteria1")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property criteria3 As Int16
            Get
                Return _criteria3
            End Get
            Set(value As Int16)
                Dim changed as Boolean = false
                If _criteria3 <> value Then
                    changed = True
                End If
                If changed Then
                    _criteria3 = value
                    PropertyHasChanged("criteria3")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property criteria4 As Int16
            Get
                Return _criteria4
            End Get
            Set(value As Int16)
                Dim changed as Boolean = false
                If _criteria4 <> value Then
                    changed = True
                End If
                If changed Then
                    _criteria4 = value
                    PropertyHasChanged("criteria4")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property criteria5 As Int16
            Get
                Return _criteria5
            End Get
            Set(value As Int16)
                Dim changed as Boolean = false
                If _criteria5 <> value Then
                    changed = True
                End If
                If changed Then
                    _criteria5 = value
                    PropertyHasChanged("criteria5")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property dbcode As String
            Get
                Return _dbcode
            End Get
            Set(value As String)
                ' Same null-aware ordinal string comparison as memo. The value comes from the
                ' joined DBMASTER row and is Nothing when that side of the join is null.
                Dim changed as Boolean = false
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        changed = true
                    End If
                ElseIf Not value.Equals(_dbcode) Then
                    changed = True
                End If
                If changed Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property completed As Boolean
            Get
                Return _completed
            End Get
            Set(value As Boolean)
                ' Comes from the joined JOBCARD row. Rows produced by __SQL_Select_All have passed
                ' its COMPLETED = 1 filter.
                Dim changed as Boolean = false
                If _completed <> value Then
                    changed = True
                End If
                If changed Then
                    _completed = value
                    PropertyHasChanged("completed")
                End If
            End Set
        End Property

        #End Region

        ''' <summary>
        ''' Builds a fresh map on each call, presized to 16, from each column key to its declared
        ''' .NET type. The keys and types mirror the field declarations and the keys used by the
        ''' loaders and _ToDictionary, so a column added in one place must be added in all of them.
        ''' </summary>
        Private shared Function _Fields() As Dictionary(Of String, Type)
            Dim rval As New Dictionary(Of String, Type)(16)
            rval("servicefeedbackno") = GetType(Integer?)
            rval("customerno") = GetType(Integer?)
            rval("jobcardno") = GetType(Integer?)
            rval("employeeno") = GetType(Integer?)
            rval("memo") = GetType(String)
            rval("datum") = GetType(Date)
            rval("followupdate") = GetType(Date?)
            rval("resolved") = GetType(Boolean)
            rval("feedback_complete") = GetType(Boolean)
            rval("criteria2") = GetType(Int16)
            rval("criteria1") = GetType(Int16)
            rval("criteria3") = GetType(Int16)
            rval("criteria4") = GetType(Int16)
            rval("criteria5") = GetType(Int16)
            rval("dbcode") = GetType(String)
            rval("completed") = GetType(Boolean)
            Return rval 
        End Function

        ''' <summary>
        ''' Writes straight into the fields and bypasses the setters, so no PropertyHasChanged
        ''' fires. A missing key leaves its field as it was, so a partial dictionary updates only
        ''' the columns it names. DBNull.Value becomes Nothing for nullable and String fields and
        ''' the type default for the rest.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, object), Optional sanitize As Boolean = false)
            ' val is reused for every key. Each branch runs only when TryGetValue found the key
            ' and has just set val, so a value never leaks from one column to the next.
            Dim val as Object = Nothing
            If dict.TryGetValue("servicefeedbackno", val) Then
                If val Is DBNull.Value Then
                    _servicefeedbackno = Nothing
                Else
                    ' CType unboxes the stored object. A plain Nothing entry, as _ToDictionary
                    ' emits for an empty nullable, yields an Integer? without a value rather than
                    ' taking the DBNull branch.
                    _servicefeedbackno = CType(val,Integer?)
                End If
            End If
            If dict.TryGetValue("customerno", val) Then
                If val Is DBNull.Value Then
                    _customerno = Nothing
                Else
                    _customerno = CType(val,Integer?)
                End If
            End If
            If dict.TryGetValue("jobcardno", val) Then
                If val Is DBNull.Value Then
                    _jobcardno = Nothing
                Else
                    _jobcardno = CType(val,Integer?)
                End If
            End If
            If dict.TryGetValue("employeeno", val) Then
                If val Is DBNull.Value Then
                    _employeeno = Nothing
                Else
                    _employeeno = CType(val,Integer?)
                End If
            End If
            If dict.TryGetValue("memo", val) Then
                If val Is DBNull.Value Then
                    _memo = Nothing
                Else
                    ' CType on a String entry keeps the same reference; a plain Nothing entry
                    ' leaves _memo as Nothing.
                    _memo = CType(val,String)
                End If
            End If
            If dict.TryGetValue("datum", val) Then
                If val Is DBNull.Value Then
                    ' Assigning Nothing to a Date stores Date.MinValue, not a null. By the same
                    ' rule, _resolved, _feedback_complete and _completed become False in their
                    ' DBNull branches below.
                    _datum = nothing
                Else
                    ' Date and DateTime are the same type in Visual Basic, so this cast fills the
                    ' Date field directly.
                    _datum = CType(val,DateTime)
                End If
            End If
            If dict.TryGetValue("followupdate", val) Then
                If val Is DBNull.Value Then
                    _followupdate = Nothing
                Else
                    _followupdate = CType(val,Date?)
                End If
            End If
            If dict.TryGetValue("resolved", val) Then
                If val Is DBNull.Value Then
                    _resolved = nothing
                Else
                    _resolved = CType(val,Boolean)
                End If
            End If
            If dict.TryGetValue("feedback_complete", val) Then
                If val Is DBNull.Value Then
                    _feedback_complete = nothing
                Else
                    _feedback_complete = CType(val,Boolean)
                End If
            End If
            If dict.TryGetValue("criteria2", val) Then
                If val Is DBNull.Value Then
                    ' A null criterion is stored as 0 and can no longer be told apart from a
                    ' stored 0.
                    _criteria2 = 0
                Else
                    _criteria2 = CType(val,Int16)
                End If
            End If
            If dict.TryGetValue("criteria1", val) Then
                If val Is DBNull.Value Then
                    _criteria1 = 0
                Else
                    _criteria1 = CType(val,Int16)
                End If
            End If
            If dict.TryGetValue("criteria3", val) Then
                If val Is DBNull.Value Then
                    _criteria3 = 0
                Else
                    _criteria3 = CType(val,Int16)
                End If
            End If
            If dict.TryGetValue("criteria4", val) Then
                If val Is DBNull.Value Then
                    _criteria4 = 0
                Else
                    _criteria4 = CType(val,Int16)
                End If
            End If
            If dict.TryGetValue("criteria5", val) Then
                If val Is DBNull.Value Then
                    _criteria5 = 0
                Else
                    _criteria5 = CType(val,Int16)
                End If
            End If
            If dict.TryGetValue("dbcode", val) Then
                If val Is DBNull.Value Then
                    _dbcode = Nothing
                Else
                    _dbcode = CType(val,String)
                End If
            End If
            If dict.TryGetValue("completed", val) Then
                If val Is DBNull.Value Then
                    _completed = nothing
                Else
                    _completed = CType(val,Boolean)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Emits every field under the keys _FromDictionary reads, so feeding the result back
        ''' restores the same state. Empty nullables are boxed as Nothing rather than DBNull.Value.
        ''' Value-typed fields are always present, so a datum that was never loaded appears as
        ''' Date.MinValue.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim rval As New Dictionary(Of String, Object)(16)
            rval("servicefeedbackno") = _servicefeedbackno
            rval("customerno") = _customerno
            rval("jobcardno") = _jobcardno
            rval("employeeno") = _employeeno
            rval("memo") = _memo
            rval("datum") = _datum
            rval("followupdate") = _followupdate
            rval("resolved") = _resolved
            rval("feedback_complete") = _feedback_complete
            rval("criteria2") = _criteria2
            rval("criteria1") = _criteria1
            rval("criteria3") = _criteria3
            rval("criteria4") = _criteria4
            rval("criteria5") = _criteria5
            rval("dbcode") = _dbcode
            rval("completed") = _completed
            Return rval 
        End Function

        ''' <summary>
        ''' Reads the reader's current row, so the reader must already be positioned on a row.
        ''' colidx maps the lowercase keys shown here to column ordinals. A key that colidx lacks,
        ''' as judged by colidx's own comparer, leaves that field unchanged, and a Nothing colidx
        ''' changes nothing. Like _FromDictionary, it writes the fields directly and fires no
        ''' notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            ' i is reused for every column; each TryGetValue sets it before IsDBNull or a getter
            ' reads it.
            Dim i as Integer = 0
            If colidx IsNot Nothing Then
                If colidx.TryGetValue("servicefeedbackno", i) Then
                    If reader.IsDBNull(i) Then
                        _servicefeedbackno = Nothing
                    Else
                        ' The typed getters (GetInt32, GetString, GetDateTime, GetBoolean) expect
                        ' the provider's column type to match the field. The criteria columns
                        ' below use GetValue instead.
                        _servicefeedbackno = reader.GetInt32(i)
                    End If
                End If
                If colidx.TryGetValue("customerno", i) Then
                    If reader.IsDBNull(i) Then
                        _customerno = Nothing
                    Else
                        _customerno = reader.GetInt32(i)
                    End If
                End If
                If colidx.TryGetValue("jobcardno", i) Then
                    If reader.IsDBNull(i) Then
                        _jobcardno = Nothing
                    Else
                        _jobcardno = reader.GetInt32(i)
                    End If
                End If
                If colidx.TryGetValue("employeeno", i) Then
                    If reader.IsDBNull(i) Then
                        _employeeno = Nothing
                    Else
                        _employeeno = reader.GetInt32(i)
                    End If
                End If
                If colidx.TryGetValue("memo", i) Then
                    If reader.IsDBNull(i) Then
                        _memo = Nothing
                    Else
                        _memo = reader.GetString(i)
                    End If
                End If
                If colidx.TryGetValue("datum", i) Then
                    If reader.IsDBNull(i) Then
                        ' Nothing assigned to the Date field gives Date.MinValue, the same result
                        ' as the DBNull branch in _FromDictionary.
                        _datum = Nothing
                    Else
                        _datum = reader.GetDateTime(i)
                    End If
                End If
                If colidx.TryGetValue("followupdate", i) Then
                    If reader.IsDBNull(i) Then
                        _followupdate = Nothing
                    Else
                        ' The DateTime from the reader widens to Date? with HasValue True.
                        _followupdate = reader.GetDateTime(i)
                    End If
                End If
                If colidx.TryGetValue("resolved", i) Then
                    If reader.IsDBNull(i) Then
                        _resolved = Nothing
                    Else
                        _resolved = reader.GetBoolean(i)
                    End If
                End If
                If colidx.TryGetValue("feedback_complete", i) Then
                    If reader.IsDBNull(i) Then
                        _feedback_complete = Nothing
                    Else
                        _feedback_complete = reader.GetBoolean(i)
                    End If
                End If
                If colidx.TryGetValue("criteria2", i) Then
                    If reader.IsDBNull(i) Then
                        _criteria2 = 0
                    Else
                        ' GetValue returns Object, and the assignment converts it to Int16 at run
                        ' time, so any numeric column type works as long as the value fits. For
                        ' example, 40000 exceeds the Int16 maximum of 32767 and raises
                        ' OverflowException.
                        _criteria2 = reader.GetValue(i)
                    End If
                End If
                If colidx.TryGetValue("criteria1", i) Then
                    If reader.IsDBNull(i) Then
                        _criteria1 = 0
                    Else
                        _criteria1 = reader.GetValue(i)
                    End If
                End If
                If colidx.TryGetValue("criteria3", i) Then
                    If reader.IsDBNull(i) Then
                        _criteria3 = 0
                    Else
                        _criteria3 = reader.GetValue(i)
                    End If
                End If
                If colidx.TryGetValue("criteria4", i) Then
                    If reader.IsDBNull(i) Then
                        _criteria4 = 0
                    Else
                        _criteria4 = reader.GetValue(i)
                    End If
                End If
                If colidx.TryGetValue("criteria5", i) Then
                    If reader.IsDBNull(i) Then
                        _criteria5 = 0
                    Else
                        _criteria5 = reader.GetValue(i)
                    End If
                End If
                If colidx.TryGetValue("dbcode", i) Then
                    If reader.IsDBNull(i) Then
                        _dbcode = Nothing
                    Else
                        _dbcode = reader.GetString(i)
                    End If
                End If
                If colidx.TryGetValue("completed", i) Then
                    If reader.IsDBNull(i) Then
                        ' Nothing for a Boolean is False, so a null COMPLETED column reads the
                        ' same as a stored false.
                        _completed = Nothing
                    Else
                        _completed = reader.GetBoolean(i)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' The RIGHT JOIN keeps every DB_SERVICE_FEEDBACK row even without a DBMASTER customer, and
        ''' DBCODE is then null. The WHERE on JOBCARD.COMPLETED keeps only rows whose LEFT-joined
        ''' job card exists and has COMPLETED = 1. The column order matches the field order used
        ''' throughout the class.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Dim rval As XElement
                Dim ns0 As XNamespace = ""
                ' ns0 is the empty namespace, so the element is a plain sql element. Only its
                ' Value is returned, which is the CDATA text unescaped, rebuilt on every get.
                rval = new XElement(ns0+"sql")
                rval.Add(<![CDATA[SELECT
  DB_SERVICE_FEEDBACK.SERVICEFEEDBACKNO,
  DB_SERVICE_FEEDBACK.CUSTOMERNO,
  DB_SERVICE_FEEDBACK.JOBCARDNO,
  DB_SERVICE_FEEDBACK.EMPLOYEENO,
  DB_SERVICE_FEEDBACK.MEMO,
  DB_SERVICE_FEEDBACK.DATUM,
  DB_SERVICE_FEEDBACK.FOLLOWUPDATE,
  DB_SERVICE_FEEDBACK.RESOLVED,
  DB_SERVICE_FEEDBACK.FEEDBACK_COMPLETE,
  DB_SERVICE_FEEDBACK.CRITERIA2,
  DB_SERVICE_FEEDBACK.CRITERIA1,
  DB_SERVICE_FEEDBACK.CRITERIA3,
  DB_SERVICE_FEEDBACK.CRITERIA4,
  DB_SERVICE_FEEDBACK.CRITERIA5,
  DBMASTER.DBCODE,
  JOBCARD.COMPLETED
FROM
  DBMASTER
  RIGHT JOIN DB_SERVICE_FEEDBACK ON DB_SERVICE_FEEDBACK.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN JOBCARD ON DB_SERVICE_FEEDBACK.JOBCARDNO = JOBCARD.JOBNO
WHERE
  JOBCARD.COMPLETED = 1]]>)
                Return rval.Value
            End Get
        End Property

        ''' <summary>
        ''' Wraps the same SELECT as __SQL_Select_All in a derived table and counts its rows, so the
        ''' count follows the same joins and COMPLETED filter; the two strings must be edited
        ''' together.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                Dim rval As XElement
                Dim ns0 As XNamespace = ""
                rval = new XElement(ns0+"sql")
                rval.Add(<![CDATA[SELECT count(*) FROM (SELECT
  DB_SERVICE_FEEDBACK.SERVICEFEEDBACKNO,
  DB_SERVICE_FEEDBACK.CUSTOMERNO,
  DB_SERVICE_FEEDBACK.JOBCARDNO,
  DB_SERVICE_FEEDBACK.EMPLOYEENO,
  DB_SERVICE_FEEDBACK.MEMO,
  DB_SERVICE_FEEDBACK.DATUM,
  DB_SERVICE_FEEDBACK.FOLLOWUPDATE,
  DB_SERVICE_FEEDBACK.RESOLVED,
  DB_SERVICE_FEEDBACK.FEEDBACK_COMPLETE,
  DB_SERVICE_FEEDBACK.CRITERIA2,
  DB_SERVICE_FEEDBACK.CRITERIA1,
  DB_SERVICE_FEEDBACK.CRITERIA3,
  DB_SERVICE_FEEDBACK.CRITERIA4,
  DB_SERVICE_FEEDBACK.CRITERIA5,
  DBMASTER.DBCODE,
  JOBCARD.COMPLETED
FROM
  DBMASTER
  RIGHT JOIN DB_SERVICE_FEEDBACK ON DB_SERVICE_FEEDBACK.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN JOBCARD ON DB_SERVICE_FEEDBACK.JOBCARDNO = JOBCARD.JOBNO
WHERE
  JOBCARD.COMPLETED = 1)]]>)
                Return rval.Value
            End Get
        End Property

    End Class

End Namespace
