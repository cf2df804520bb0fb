' Holds one row of the JOBCARD_DETAIL_LABOUR table as an object on the DDbase base class, keyed by
' joblabourno. It carries integer links to Jobdetails, Jobcard and Employees rows, plus minute and
' hour amounts, a note and a start date. Each link keeps a raw id and a lazily filled object side
' by side: the id setters validate the id against the data context and drop the cached object,
' while the load and set methods fill it. Public setters run PropertyModify, clamp or truncate
' values, and call PropertyHasChanged only on a real change. _FromDictionary and _FromSQLReader
' write the backing fields directly and so skip those steps, and _ToDictionary writes the ten
' column values back out.
Namespace DD.Jobcard_
<Serializable> _
<System.Runtime.Serialization.DataContract()> _
Public Class Jobcard_Detail_Labour
    Inherits DDbase


    Private _joblabourno As Integer
    Private _jobcardetailno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached Jobdetails object for _jobcardetailno, where Nothing means not loaded. The
    ''' jobcardetailno setter resets it, so a cached object never survives a key change made through
    ''' that setter.
    ''' </summary>
    Private _Jobcardetail As melredor.Jobcard_.Jobdetails = Nothing
    Private _jobcardno As Nullable(Of Integer)
    Private _Jobcard As melredor.Jobcard_.Jobcard = Nothing
    Private _employeeno As Nullable(Of Integer)
    Private _Employee As melredor.Employee.Employees = Nothing
    ''' <summary>
    ''' The four decimal amounts are clamped by their setters to the bounds returned for precision
    ''' 12 and scale 2, except while the context is loading.
    ''' </summary>
    Private _minutes_booked As Decimal
    Private _minutes_worked As Decimal
    Private _minutes_overtime As Decimal
    Private _hours_authorized As Decimal
    Private _nota As String
    Private _date_begin As Nullable(Of DateTime)
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reports the table this row belongs to. It is marked IgnoreDataMember, like the other
    ''' double-underscore members, so it is left out of DataContract serialization.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "JOBCARD_DETAIL_LABOUR"
        End Get
    End Property
    ''' <summary>
    ''' Generic access to the key. The getter boxes joblabourno, and the setter converts with CInt
    ''' and goes through the joblabourno setter, so PropertyModify and change notification still
    ''' apply. A value CInt cannot convert throws.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return joblabourno

        End Get
        Set(ByVal value As Object)
            joblabourno = CInt(value)
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "joblabourno"
        End Get
    End Property
    ''' <summary>
    ''' Text form of the key, e.g. 42 gives "42". Unlike the foreign key variants it never returns
    ''' Nothing, because the key is a non-nullable Integer.
    ''' </summary>
    Public ReadOnly Property joblabourno_NiceID() As String
        Get

            Return joblabourno.ToString
        End Get
    End Property
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property joblabourno() As Integer
        Get
            Return _joblabourno

        End Get
        Set(ByVal Value As Integer)

            Dim _changed As Boolean = False


            ' PropertyModify may replace the incoming value, so both the comparison and the stored
            ' value use its result.
            Value = PropertyModify("joblabourno", Value)
            If Me._joblabourno <> Value Then
                _changed = True
            End If

            If _changed Then
                Me._joblabourno = Value
                Me.PropertyHasChanged("joblabourno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Foreign key to Jobdetails, in which 0 and Nothing both mean no link. The Nullable comparison
    ''' Value = 0 is True only for a present 0, which becomes Nothing, while an empty value stays
    ''' empty.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property jobcardetailno As Nullable(Of Integer)
        Get
            Return _jobcardetailno
        End Get
        Set(ByVal Value As Nullable(Of Integer))


            If Value = 0 Then Value = Nothing
            Dim _changed As Boolean = False


            Value = PropertyModify("jobcardetailno", Value)
            ' An empty value counts as a change only if a link was set before. Otherwise Equals
            ' compares the integers, so setting 5 over a stored 5 does nothing, not even an
            ' existence query.
            If Not Value.HasValue Then

                If Me._jobcardetailno.HasValue Then _changed = True
            ElseIf Not Value.Equals(CObj(Me._jobcardetailno)) Then
                _changed = True
            End If

            If _changed Then
                ' The existence query runs only when a context is attached, the new id is present,
                ' the context is not loading and __checkForeignExists is set; the last two are
                ' both evaluated because they are joined with And. A missing row throws
                ' DatabaseNotFoundException before anything is stored, leaving the old id and
                ' cached object in place.
                If IsNothing(_ddx) = False AndAlso Value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobdetails)(Value) Then Throw New DatabaseNotFoundException(String.Format("JOBDETAILS #{0} Does Not Exist In Database [Jobcard_Detail_Labour]", Value))
                ' Dropping the cached object keeps it from pointing at the previous row. The next
                ' read of Jobcardetail then loads again or throws.
                Me._Jobcardetail = Nothing
                Me._jobcardetailno = Value
                Me.PropertyHasChanged("jobcardetailno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazy navigation to the linked Jobdetails row. It is excluded from DataContract and Json.NET
    ''' serialization, so only the id travels.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.Runtime.Serialization.IgnoreDataMember, Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Jobcardetail() As melredor.Jobcard_.Jobdetails
        Get

            ' With no id there is no related row, so Nothing is returned without touching the
            ' context.
            If Me._jobcardetailno.HasValue = False Then
                Return Nothing
            Else
                If Me._Jobcardetail Is Nothing Then
                    ' With __AutoLoad set, the first access loads the row; if no context is
                    ' attached, loadJobcardetail returns quietly and the result is still Nothing.
                    ' Without __AutoLoad, callers must call loadJobcardetail first.
                    If __AutoLoad Then
                        Me.loadJobcardetail()
                    Else
                        Throw New Exception("Attempted to access Jobcardetail before calling loadJobcardetail [JOBDETAILS]")
                    End If
                End If
                Return Me._Jobcardetail
            End If

        End Get
    End Property
    ''' <summary>
    ''' Returns the id as text, or Nothing when no link is set.
    ''' </summary>
    Public ReadOnly Property jobcardetailno_NiceID() As String
        Get
            If Not jobcardetailno.HasValue Then Return Nothing
            Return jobcardetailno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches the current id.
    ''' </summary>
    Public Function isloadedJobcardetail() As Boolean


        If Me._Jobcardetail Is Nothing Then
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Clears only the cached object and keeps the id, so the next read of Jobcardetail loads again
    ''' or throws, depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadJobcardetail()


        Me._Jobcardetail = Nothing


    End Sub
    ''' <summary>
    ''' Fills _Jobcardetail from the data context. reload forces a fresh fetch, and cached chooses
    ''' ctx.LoadCached instead of ctx.Load.
    ''' </summary>
    Public Sub loadJobcardetail(Optional reload As Boolean = False, Optional cached As Boolean = False)


        Dim ctx = _ddx
        ' A missing context is tolerated only in auto-load mode, where the navigation getter then
        ' hands back Nothing.
        If ctx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadJobcardetail")
            End If
        End If

        ' With no id, any cached object is cleared and nothing is fetched.
        If Me._jobcardetailno.HasValue = False Then Me._Jobcardetail = Nothing : Return
        ' Without reload, a cached object is kept only if its __primarykey equals the current id.
        ' For example, cached key 7 with id 7 returns here, while cached key 7 with id 9 falls
        ' through and fetches row 9.
        If Me._Jobcardetail IsNot Nothing Then If reload = False Then If Me._Jobcardetail Is Nothing OrElse CObj(Me._Jobcardetail.__primarykey) = _jobcardetailno Then Return

        If cached Then
            Me._Jobcardetail = ctx.LoadCached(Of melredor.Jobcard_.Jobdetails)(_jobcardetailno)
        Else
            Me._Jobcardetail = ctx.Load(Of melredor.Jobcard_.Jobdetails)(_jobcardetailno)
        End If

    End Sub
    ''' <summary>
    ''' Links an object directly, bypassing the jobcardetailno setter, so neither PropertyModify nor
    ''' the existence check runs.
    ''' </summary>
    Public Sub setJobcardetail(ob As melredor.Jobcard_.Jobdetails)

        Dim _changed As Boolean = True
        ' Reading Me.Jobcardetail here cannot trigger a load, because isloadedJobcardetail has
        ' already confirmed that an object is cached.
        If isloadedJobcardetail() AndAlso Me.Jobcardetail Is ob Then _changed = False

        ' The object is stored before the key test, so even the early return below leaves the new
        ' instance cached.
        Me._Jobcardetail = ob
        If ob Is Nothing Then
            Me._jobcardetailno = Nothing
        Else
            ' If the id already equals the object's key, this returns without notification.
            ' Example: a second instance of row 12 replaces the cached one while the id stays 12.
            If Me._jobcardetailno.HasValue AndAlso Me._jobcardetailno = CObj(ob.__primarykey) Then Return

            ' Convert.ToInt32 takes the id from the object's __primarykey. A key that cannot
            ' convert throws after _Jobcardetail has already been replaced.
            Me._jobcardetailno = Convert.ToInt32(ob.__primarykey)

            _changed = True
        End If

        ' Notification uses the name jobcardetailno, since the id is the value stored in the
        ' column.
        If _changed Then
            Me.PropertyHasChanged("jobcardetailno")
        End If
    End Sub
    ''' <summary>
    ''' Foreign key to Jobcard, handled like jobcardetailno: 0 becomes no link, an equal value is
    ''' ignored, and a new id is checked against the Jobcard table before it is stored.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property jobcardno As Nullable(Of Integer)
        Get
            Return _jobcardno
        End Get
        Set(ByVal Value As Nullable(Of Integer))


            If Value = 0 Then Value = Nothing
            Dim _changed As Boolean = False


            Value = PropertyModify("jobcardno", Value)
            If Not Value.HasValue Then

                If Me._jobcardno.HasValue Then _changed = True
            ElseIf Not Value.Equals(CObj(Me._jobcardno)) Then
                _changed = True
            End If

            If _changed Then
                ' Validation happens before _Jobcard is cleared, so a failed set that throws here
                ' leaves both the id and the cached object as they were.
                If IsNothing(_ddx) = False AndAlso Value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobcard)(Value) Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Jobcard_Detail_Labour]", Value))
                Me._Jobcard = Nothing
                Me._jobcardno = Value
                Me.PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazy reference to the linked Jobcard. It returns Nothing when jobcardno is empty and throws
    ''' when nothing is cached and __AutoLoad is off.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember, Newtonsoft.Json.JsonIgnore(), System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Jobcard() As melredor.Jobcard_.Jobcard
        Get

            If Me._jobcardno.HasValue = False Then
                Return Nothing
            Else
                If Me._Jobcard Is Nothing Then
                    If __AutoLoad Then
                        Me.loadJobcard()
                    Else
                        Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
                    End If
                End If
                Return Me._Jobcard
            End If

        End Get
    End Property
    Public ReadOnly Property jobcardno_NiceID() As String
        Get
            If Not jobcardno.HasValue Then Return Nothing
            Return jobcardno.ToString
        End Get
    End Property
    Public Function isloadedJobcard() As Boolean


        If Me._Jobcard Is Nothing Then
            Return False
        End If
        Return True

    End Function
    Public Sub unloadJobcard()


        Me._Jobcard = Nothing


    End Sub
    ''' <summary>
    ''' Same lookup rules as loadJobcardetail, applied to the Jobcard link and the jobcardno id.
    ''' </summary>
    Public Sub loadJobcard(Optional reload As Boolean = False, Optional cached As Boolean = False)


        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadJobcard")
            End If
        End If

        If Me._jobcardno.HasValue = False Then Me._Jobcard = Nothing : Return
        ' A cached Jobcard is kept only when not reloading and its key still equals jobcardno;
        ' otherwise the row is fetched again.
        If Me._Jobcard IsNot Nothing Then If reload = False Then If Me._Jobcard Is Nothing OrElse CObj(Me._Jobcard.__primarykey) = _jobcardno Then Return

        If cached Then
            Me._Jobcard = ctx.LoadCached(Of melredor.Jobcard_.Jobcard)(_jobcardno)
        Else
            Me._Jobcard = ctx.Load(Of melredor.Jobcard_.Jobcard)(_jobcardno)
        End If

    End Sub
    ''' <summary>
    ''' Caches the given Jobcard and copies its key into jobcardno. Passing Nothing clears jobcardno
    ''' as well, without any existence check.
    ''' </summary>
    Public Sub setJobcard(ob As melredor.Jobcard_.Jobcard)

        Dim _changed As Boolean = True
        If isloadedJobcard() AndAlso Me.Jobcard Is ob Then _changed = False

        Me._Jobcard = ob
        If ob Is Nothing Then
            Me._jobcardno = Nothing
        Else
            If Me._jobcardno.HasValue AndAlso Me._jobcardno = CObj(ob.__primarykey) Then Return

            Me._jobcardno = Convert.ToInt32(ob.__primarykey)

            _changed = True
        End If

        If _changed Then
            Me.PropertyHasChanged("jobcardno")
        End If
    End Sub
    ''' <summary>
    ''' Foreign key to Employees with the same rules: 0 means none, equal values are ignored, and
    ''' new values are checked with Exists for Employees unless the context is loading.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property employeeno As Nullable(Of Integer)
        Get
            Return _employeeno
        End Get
        Set(ByVal Value As Nullable(Of Integer))


            If Value = 0 Then Value = Nothing
            Dim _changed As Boolean = False


            Value = PropertyModify("employeeno", Value)
            If Not Value.HasValue Then

                If Me._employeeno.HasValue Then _changed = True
            ElseIf Not Value.Equals(CObj(Me._employeeno)) Then
                _changed = True
            End If

            If _changed Then
                If IsNothing(_ddx) = False AndAlso Value.HasValue AndAlso (_ddx._loading = False And Me.__checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobcard_Detail_Labour]", Value))
                ' Clearing _Employee means a later read of Employee fetches the row for the new
                ' id.
                Me._Employee = Nothing
                Me._employeeno = Value
                Me.PropertyHasChanged("employeeno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazy reference to the Employees row. JsonIgnore and IgnoreDataMember keep it out of
    ''' serialized output, leaving employeeno as the only serialized link.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember, System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Employee() As melredor.Employee.Employees
        Get

            If Me._employeeno.HasValue = False Then
                Return Nothing
            Else
                If Me._Employee Is Nothing Then
                    If __AutoLoad Then
                        Me.loadEmployee()
                    Else
                        Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                    End If
                End If
                Return Me._Employee
            End If

        End Get
    End Property
    Public ReadOnly Property employeeno_NiceID() As String
        Get
            If Not employeeno.HasValue Then Return Nothing
            Return employeeno.ToString
        End Get
    End Property
    Public Function isloadedEmployee() As Boolean


        If Me._Employee Is Nothing Then
            Return False
        End If
        Return True

    End Function
    Public Sub unloadEmployee()


        Me._Employee = Nothing


    End Sub
    ''' <summary>
    ''' Same lookup as loadJobcardetail, applied to the employee link.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)


        Dim ctx = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadEmployee")
            End If
        End If

        If Me._employeeno.HasValue = False Then Me._Employee = Nothing : Return
        If Me._Employee IsNot Nothing Then If reload = False Then If Me._Employee Is Nothing OrElse CObj(Me._Employee.__primarykey) = _employeeno Then Return

        If cached Then
            Me._Employee = ctx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
        Else
            Me._Employee = ctx.Load(Of melredor.Employee.Employees)(_employeeno)
        End If

    End Sub
    ''' <summary>
    ''' Links an Employees object. If employeeno already equals its key, the instance is swapped in
    ''' without a change notification.
    ''' </summary>
    Public Sub setEmployee(ob As melredor.Employee.Employees)

        Dim _changed As Boolean = True
        If isloadedEmployee() AndAlso Me.Employee Is ob Then _changed = False

        Me._Employee = ob
        If ob Is Nothing Then
            Me._employeeno = Nothing
        Else
            If Me._employeeno.HasValue AndAlso Me._employeeno = CObj(ob.__primarykey) Then Return

            Me._employeeno = Convert.ToInt32(ob.__primarykey)

            _changed = True
        End If

        If _changed Then
            Me.PropertyHasChanged("employeeno")
        End If
    End Sub
    ''' <summary>
    ''' The setter clamps values above the maximum or below the minimum for precision 12 and scale
    ''' 2. It does so only when no context is attached or the context is not loading; while loading,
    ''' out-of-range values pass through unchanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property minutes_booked() As Decimal
        Get
            Return _minutes_booked

        End Get
        Set(ByVal Value As Decimal)

            Dim _changed As Boolean = False

            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            ' Clamping comes before PropertyModify, so that hook sees the clamped value and its
            ' result is stored as returned.
            Value = PropertyModify("minutes_booked", Value)
            If Me._minutes_booked <> Value Then
                _changed = True
            End If

            If _changed Then
                Me._minutes_booked = Value
                Me.PropertyHasChanged("minutes_booked")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same clamping and change check as minutes_booked.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property minutes_worked() As Decimal
        Get
            Return _minutes_worked

        End Get
        Set(ByVal Value As Decimal)

            Dim _changed As Boolean = False

            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("minutes_worked", Value)
            If Me._minutes_worked <> Value Then
                _changed = True
            End If

            If _changed Then
                Me._minutes_worked = Value
                Me.PropertyHasChanged("minutes_worked")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same clamping and change check as minutes_booked.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property minutes_overtime() As Decimal
        Get
            Return _minutes_overtime

        End Get
        Set(ByVal Value As Decimal)

            Dim _changed As Boolean = False

            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("minutes_overtime", Value)
            If Me._minutes_overtime <> Value Then
                _changed = True
            End If

            If _changed Then
                Me._minutes_overtime = Value
                Me.PropertyHasChanged("minutes_overtime")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same precision 12, scale 2 clamping as the minute fields. The value is stored as given, with
    ''' no conversion between hours and minutes.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property hours_authorized() As Decimal
        Get
            Return _hours_authorized

        End Get
        Set(ByVal Value As Decimal)

            Dim _changed As Boolean = False

            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then

                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("hours_authorized", Value)
            If Me._hours_authorized <> Value Then
                _changed = True
            End If

            If _changed Then
                Me._hours_authorized = Value
                Me.PropertyHasChanged("hours_authorized")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Note text limited to 255 characters: a 300-character value keeps characters 0 to 254.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota

        End Get
        Set(ByVal Value As String)

            Dim _changed As Boolean = False

            If Not Value Is Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                ' Truncation marks a change up front, so PropertyHasChanged fires even when the
                ' truncated text equals what is already stored.
                _changed = True
            End If

            Value = PropertyModify("nota", Value)
            ' Nothing replacing stored text is a change. Otherwise String.Equals compares
            ' ordinally and case-sensitively, so "Ab" over "ab" counts as a change.
            If Value Is Nothing Then
                If Not Me._nota Is Nothing Then _changed = True
            ElseIf Not Value.Equals(Me._nota) Then
                _changed = True
            End If

            If _changed Then
                Me._nota = Value
                Me.PropertyHasChanged("nota")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Start date with no 0 mapping and no clamping; only PropertyModify and the change check
    ''' apply.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property date_begin As Nullable(Of DateTime)
        Get
            Return _date_begin
        End Get
        Set(ByVal Value As Nullable(Of DateTime))

            Dim _changed As Boolean = False


            Value = PropertyModify("date_begin", Value)
            If Not Value.HasValue Then

                If Me._date_begin.HasValue Then _changed = True
            ElseIf Not Value.Equals(CObj(Me._date_begin)) Then
                _changed = True
            End If

            If _changed Then
                Me._date_begin = Value
                Me.PropertyHasChanged("date_begin")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds, on each call, the accepted dictionary keys with their types. The navigation names
    ''' Jobcardetail, Jobcard and Employee are listed here too, typed as Nullable(Of Integer).
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim l As New Dictionary(Of String, Type)(10)

        l.Add("joblabourno", GetType(Integer))
        l.Add("jobcardetailno", GetType(Nullable(Of Integer)))
        l.Add("Jobcardetail", GetType(Nullable(Of Integer)))
        l.Add("jobcardno", GetType(Nullable(Of Integer)))
        l.Add("Jobcard", GetType(Nullable(Of Integer)))
        l.Add("employeeno", GetType(Nullable(Of Integer)))
        l.Add("Employee", GetType(Nullable(Of Integer)))
        l.Add("minutes_booked", GetType(Decimal))
        l.Add("minutes_worked", GetType(Decimal))
        l.Add("minutes_overtime", GetType(Decimal))
        l.Add("hours_authorized", GetType(Decimal))
        l.Add("nota", GetType(String))
        l.Add("date_begin", GetType(Nullable(Of DateTime)))

        Return l
    End Function
    ''' <summary>
    ''' Shared, so it needs no instance. It hands _Fields and the input to SanitizeDictionary and
    ''' returns that result.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Writes backing fields straight from dict. PropertyModify, clamping, truncation, existence
    ''' checks and notifications are skipped, and cached related objects are left as they were. Keys
    ''' absent from dict leave their fields untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' With sanitize set, dict is replaced by the SanitizeDictionary result before any field is
        ' read.
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim _tmp As Object = Nothing
        If dict.TryGetValue("joblabourno", _tmp) Then
            ' A null or DBNull key becomes 0.
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._joblabourno = 0
            Else
                Me._joblabourno = CInt(_tmp)
            End If
        End If
        If dict.TryGetValue("jobcardetailno", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._jobcardetailno = Nothing
            Else
                Me._jobcardetailno = CType(_tmp, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("jobcardno", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._jobcardno = Nothing
            Else
                Me._jobcardno = CType(_tmp, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("employeeno", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = CType(_tmp, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("minutes_booked", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                ' Nothing assigned to a Decimal gives 0, so a null amount reads back as 0 rather
                ' than empty.
                Me._minutes_booked = Nothing
            Else
                Me._minutes_booked = CDec(_tmp)
            End If
        End If
        If dict.TryGetValue("minutes_worked", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._minutes_worked = Nothing
            Else
                Me._minutes_worked = CDec(_tmp)
            End If
        End If
        If dict.TryGetValue("minutes_overtime", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._minutes_overtime = Nothing
            Else
                Me._minutes_overtime = CDec(_tmp)
            End If
        End If
        If dict.TryGetValue("hours_authorized", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._hours_authorized = Nothing
            Else
                Me._hours_authorized = CDec(_tmp)
            End If
        End If
        If dict.TryGetValue("nota", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._nota = Nothing
            Else
                ' Text from the dictionary is stored without the 255-character cut that the nota
                ' setter applies.
                Me._nota = CStr(_tmp)
            End If
        End If
        If dict.TryGetValue("date_begin", _tmp) Then
            If _tmp Is DBNull.Value OrElse _tmp Is Nothing Then
                Me._date_begin = Nothing
            Else
                Me._date_begin = CType(_tmp, Nullable(Of DateTime))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Emits the ten column values only, never the navigation objects. An empty id or date becomes
    ''' Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(10)

        ' IsNothing is never True for the Integer and Decimal fields, so their values are always
        ' added. Only the Nullable fields and nota can produce Nothing.
        If IsNothing(_joblabourno) Then dict.Add("joblabourno", Nothing) Else dict.Add("joblabourno", _joblabourno)
        If IsNothing(_jobcardetailno) Then dict.Add("jobcardetailno", Nothing) Else dict.Add("jobcardetailno", _jobcardetailno)

        If IsNothing(_jobcardno) Then dict.Add("jobcardno", Nothing) Else dict.Add("jobcardno", _jobcardno)

        If IsNothing(_employeeno) Then dict.Add("employeeno", Nothing) Else dict.Add("employeeno", _employeeno)
        If IsNothing(_minutes_booked) Then dict.Add("minutes_booked", Nothing) Else dict.Add("minutes_booked", _minutes_booked)
        If IsNothing(_minutes_worked) Then dict.Add("minutes_worked", Nothing) Else dict.Add("minutes_worked", _minutes_worked)
        If IsNothing(_minutes_overtime) Then dict.Add("minutes_overtime", Nothing) Else dict.Add("minutes_overtime", _minutes_overtime)
        If IsNothing(_hours_authorized) Then dict.Add("hours_authorized", Nothing) Else dict.Add("hours_authorized", _hours_authorized)
        If IsNothing(_nota) Then dict.Add("nota", Nothing) Else dict.Add("nota", _nota)
        If IsNothing(_date_begin) Then dict.Add("date_begin", Nothing) Else dict.Add("date_begin", _date_begin)

        Return dict
    End Function
    ''' <summary>
    ''' Fills fields from a data reader row, where colidx maps column names to ordinals. A column
    ''' absent from colidx leaves its field unchanged, and like _FromDictionary this bypasses the
    ''' setters.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        Dim _colidx As Integer = 0
        If colidx.TryGetValue("joblabourno", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                ' A null key column leaves joblabourno at 0.
                Me._joblabourno = Nothing
            Else

                ' GetInt32 expects the column to come back as a 32-bit integer; the reader may
                ' throw for other types.
                Me._joblabourno = reader.GetInt32(_colidx)
            End If
        End If
        If colidx.TryGetValue("jobcardetailno", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._jobcardetailno = Nothing
            Else

                Me._jobcardetailno = _
                    reader.GetInt32(_colidx)
            End If
        End If
        If colidx.TryGetValue("jobcardno", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._jobcardno = Nothing
            Else

                Me._jobcardno = _
                    reader.GetInt32(_colidx)
            End If
        End If
        If colidx.TryGetValue("employeeno", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._employeeno = Nothing
            Else

                Me._employeeno = _
                    reader.GetInt32(_colidx)
            End If
        End If
        If colidx.TryGetValue("minutes_booked", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._minutes_booked = Nothing
            Else

                ' Math.Min caps only the upper bound, so a value below the precision 12, scale 2
                ' minimum is kept as read.
                Me._minutes_booked = _
                    Math.Min(reader.GetDecimal(_colidx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("minutes_worked", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._minutes_worked = Nothing
            Else

                Me._minutes_worked = _
                    Math.Min(reader.GetDecimal(_colidx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("minutes_overtime", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._minutes_overtime = Nothing
            Else

                Me._minutes_overtime = _
                    Math.Min(reader.GetDecimal(_colidx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("hours_authorized", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._hours_authorized = Nothing
            Else

                Me._hours_authorized = _
                    Math.Min(reader.GetDecimal(_colidx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("nota", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._nota = Nothing
            Else

                ' nota is read as stored, without the 255-character cut that the setter applies.
                Me._nota = _
                    reader.GetString(_colidx)
            End If
        End If
        If colidx.TryGetValue("date_begin", _colidx) Then

            If reader.IsDBNull(_colidx) Then
                Me._date_begin = Nothing
            Else

                ' A non-null date is read with GetDateTime and wrapped in the Nullable field.
                Me._date_begin = _
                    reader.GetDateTime(_colidx)
            End If
        End If

    End Sub


End Class
End Namespace
