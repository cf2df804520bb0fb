' Holds one row of the EMP_PAYMENTS table as an object keyed by payno, and moves that row between
' typed properties, string-keyed maps and a data reader. Each property setter passes the incoming
' value through PropertyModify, stores it only when it counts as changed, and then calls
' PropertyHasChanged. The Decimal setters also clamp amounts unless the attached _ddx is loading.
' _Fields, _FromDictionary, _ToDictionary and _FromSQLReader all use the same thirty column names,
' and _Fields is the list that _SanitizeDictionary checks maps against. The three bulk methods
' write the backing fields directly, so values loaded through them skip the setters' clamping,
' cutting and change notification.
Imports melredor.DD

Namespace DD.Employee
''' <summary>
''' Under the data contract, only members marked DataMemberAttribute are written. The __ members
''' carry IgnoreDataMember, and payno_NiceID has no attribute, so none of them are written.
''' </summary>
<System.Serializable()> _
<System.Runtime.Serialization.DataContractAttribute()> _
Public Class Emp_Payments
    Inherits DDbase
#Region "DB Table Details"
    ''' <summary>
    ''' Overrides the base member with a constant, so every instance of this type reports
    ''' EMP_PAYMENTS whatever its field values are.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            ' This table name is paired with the column names used as keys in _Fields and
            ' _FromSQLReader.
            Return "EMP_PAYMENTS"
        End Get
    End Property
    ''' <summary>
    ''' Gives code that only knows DDbase an untyped handle on the key. Reads and writes both go
    ''' through payno rather than through a field of their own, so the key and payno always agree.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The key value is boxed from payno on each read. It changes whenever payno changes.
            Return Me.payno
        End Get
        Set(ByVal value As Object)
            ' The Object value is converted to Integer on assignment. Numeric text such as "12"
            ' converts, and anything that cannot convert throws. The assignment goes through the
            ' payno setter, so PropertyModify and the change notification both run.
            Me.payno = value
        End Set
    End Property
    ''' <summary>
    ''' The same lower-case spelling is used as the key in _Fields and _ToDictionary, and their
    ''' dictionaries compare keys case-sensitively by default.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' This must name the same column that __primarykey reads and writes. Both use payno.
            Return "payno"
        End Get
    End Property
#End Region
    ''' <summary>
    ''' This is derived from payno on every read and has no backing field of its own.
    ''' </summary>
    Public ReadOnly Property payno_NiceID() As String
        Get
            ' Converts with Int32.ToString under the current culture. A payno of 42 gives "42", a
            ' fresh instance gives "0", and a negative payno takes the culture's negative sign.
            Return Me.payno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Integer properties have no range clamp. Any Int32 value is accepted, subject only to
    ''' PropertyModify.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property payno() As Integer
        Get
            ' Returns the backing field as it is. That value may have been filled by
            ' _FromDictionary or _FromSQLReader without the setter running.
            Return _payno
        End Get
        Set(ByVal value As Integer)
            ' changed starts False and only the comparison below can set it, so assigning the
            ' value already stored, such as 7 over 7, raises no notification.
            Dim changed As Boolean = False
            ' PropertyModify runs before the comparison. The stored value is compared with what
            ' PropertyModify returns, not with what the caller passed in. If it returns the
            ' current value, no change is raised.
            value = PropertyModify("payno", value)
            ' On a fresh instance _payno is 0, so setting payno to 0 counts as no change and
            ' PropertyHasChanged is not called.
            If Me._payno <> value Then
                changed = True
            End If
            If changed = True Then
                ' The field is written before PropertyHasChanged runs, so anything reacting to the
                ' notification reads the new value through payno, __primarykey and payno_NiceID
                ' alike.
                _payno = value
                PropertyHasChanged("payno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing store for payno and therefore for __primarykey. The bulk load methods write it
    ''' directly, without the setter.
    ''' </summary>
    Private _payno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property bonus() As Decimal
        Get
            ' Returns the stored amount. After a load through _FromDictionary this may lie outside
            ' the range that the setter enforces.
            Return _bonus
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Amounts are clamped to the precision 14, scale 2 range only when no _ddx is attached
            ' or _ddx is not loading. During a load the raw value passes through, so a
            ' setter-based load can store amounts outside the range. The clamp runs before
            ' PropertyModify, so a value that PropertyModify returns is stored without being
            ' clamped again. Every Decimal setter below follows this same pattern.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            ' The lower bound is checked after the upper bound. Only one of the two can apply to a
            ' given value, so their order does not change the result.
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("bonus", value)
            ' Decimal comparison ignores trailing zeros. Setting 5.00 over a stored 5.0 counts as
            ' no change, and the stored 5.0 is kept.
            If Me._bonus <> value Then
                ' Worked case with no _ddx attached: a stored bonus of 10 and an assigned value
                ' above MaxValuePrecisionScale(14, 2) leave the field at that maximum and raise
                ' one change. Assigning the same large value again clamps to the same maximum,
                ' compares equal, and raises nothing.
                changed = True
            End If
            If changed = True Then
                _bonus = value
                PropertyHasChanged("bonus")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds bonus. It stays zero until a setter or one of the bulk load methods writes it.
    ''' </summary>
    Private _bonus As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property branchno() As Integer
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' Like payno, branchno has no clamp. PropertyModify is the only step between the
            ' caller's value and the comparison.
            value = PropertyModify("branchno", value)
            If Me._branchno <> value Then
                changed = True
            End If
            If changed = True Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _branchno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property commission() As Decimal
        Get
            Return _commission
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' If _ddx is Nothing, OrElse stops before _loading is read, so an unattached instance
            ' always clamps. The test runs on every assignment, so the same value can be clamped
            ' or kept depending on whether a load is running at that moment.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("commission", value)
            If Me._commission <> value Then
                changed = True
            End If
            If changed = True Then
                _commission = value
                PropertyHasChanged("commission")
            End If
        End Set
    End Property
    Private _commission As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property complete() As Integer
        Get
            Return _complete
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' complete is an Integer, not a Boolean, so any Int32 passes. No mapping to True or
            ' False is done here.
            value = PropertyModify("complete", value)
            If Me._complete <> value Then
                changed = True
            End If
            If changed = True Then
                _complete = value
                PropertyHasChanged("complete")
            End If
        End Set
    End Property
    Private _complete As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property costtocompany() As Decimal
        Get
            Return _costtocompany
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Clamping applies only to values beyond the bounds. A value between them keeps all of
            ' its decimal places, because nothing in the setter rounds it to scale 2.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("costtocompany", value)
            If Me._costtocompany <> value Then
                changed = True
            End If
            If changed = True Then
                _costtocompany = value
                PropertyHasChanged("costtocompany")
            End If
        End Set
    End Property
    Private _costtocompany As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property dag() As Integer
        Get
            Return _dag
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' Stored as PropertyModify returns it. This class places no range on dag.
            value = PropertyModify("dag", value)
            If Me._dag <> value Then
                changed = True
            End If
            If changed = True Then
                _dag = value
                PropertyHasChanged("dag")
            End If
        End Set
    End Property
    Private _dag As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property deductions() As Decimal
        Get
            Return _deductions
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' A negative amount is accepted down to MinValuePrecisionScale(14, 2). The setter
            ' limits size only, not sign.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("deductions", value)
            If Me._deductions <> value Then
                changed = True
            End If
            If changed = True Then
                _deductions = value
                PropertyHasChanged("deductions")
            End If
        End Set
    End Property
    Private _deductions As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property editdate() As Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim changed As Boolean = False
            ' PropertyModify may return Nothing even when a real date was passed in, and the
            ' branch below then treats the assignment as a clear.
            value = PropertyModify("editdate", value)
            ' Clearing a date raises a change only if a date was stored. Nothing over Nothing is
            ' no change.
            If value Is Nothing Then
                ' HasValue tells a stored date from an empty one, so Nothing over an empty field
                ' leaves changed False.
                If Me._editdate.HasValue = True Then
                    changed = True
                End If
            ElseIf value.Equals(Me._editdate) = False Then
                ' Equals compares the wrapped Date by ticks and ignores DateTimeKind, so the same
                ' ticks labelled Utc and Local count as no change. A date assigned over an empty
                ' field always counts as a change, because the empty side compares as Nothing.
                changed = True
            End If
            If changed = True Then
                ' The whole Nullable is stored, so a cleared field holds no value rather than
                ' Date.MinValue.
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Empty by default. _ToDictionary boxes it to Nothing while it is empty.
    ''' </summary>
    Private _editdate As Nullable(Of Date)

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property empno() As Integer
        Get
            Return _empno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' No check here ties empno to any other field or record. PropertyModify is the only
            ' hook before the comparison.
            value = PropertyModify("empno", value)
            If Me._empno <> value Then
                changed = True
            End If
            If changed = True Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property
    Private _empno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property fortnightly() As Integer
        Get
            Return _fortnightly
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' An Integer field, so any Int32 passes. Nothing here limits it to particular values.
            value = PropertyModify("fortnightly", value)
            If Me._fortnightly <> value Then
                changed = True
            End If
            If changed = True Then
                _fortnightly = value
                PropertyHasChanged("fortnightly")
            End If
        End Set
    End Property
    Private _fortnightly As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property gross() As Decimal
        Get
            Return _gross
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' The setter does not relate gross to salary, deductions, nett or any other amount.
            ' Each Decimal property is clamped and stored on its own.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("gross", value)
            If Me._gross <> value Then
                changed = True
            End If
            If changed = True Then
                _gross = value
                PropertyHasChanged("gross")
            End If
        End Set
    End Property
    Private _gross As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property jaar() As Integer
        Get
            Return _jaar
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' Any Int32 is accepted after PropertyModify. No link to maand or week is checked
            ' here.
            value = PropertyModify("jaar", value)
            If Me._jaar <> value Then
                changed = True
            End If
            If changed = True Then
                _jaar = value
                PropertyHasChanged("jaar")
            End If
        End Set
    End Property
    Private _jaar As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property lastday() As Nullable(Of Date)
        Get
            Return _lastday
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim changed As Boolean = False
            ' Same order as editdate: PropertyModify first, then the empty and tick comparisons.
            ' Clearing lastday twice therefore raises one change.
            value = PropertyModify("lastday", value)
            If value Is Nothing Then
                If Me._lastday.HasValue = True Then
                    changed = True
                End If
            ElseIf value.Equals(Me._lastday) = False Then
                changed = True
            End If
            If changed = True Then
                _lastday = value
                PropertyHasChanged("lastday")
            End If
        End Set
    End Property
    Private _lastday As Nullable(Of Date)

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property lbs() As Decimal
        Get
            Return _lbs
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' A value beyond a bound is replaced by the bound itself, not rejected, so a caller
            ' gets no error for an oversized amount.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("lbs", value)
            If Me._lbs <> value Then
                changed = True
            End If
            If changed = True Then
                _lbs = value
                PropertyHasChanged("lbs")
            End If
        End Set
    End Property
    Private _lbs As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property maand() As Integer
        Get
            Return _maand
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' No range is enforced. Values such as -5 or 1000 are stored like any other Int32.
            value = PropertyModify("maand", value)
            If Me._maand <> value Then
                changed = True
            End If
            If changed = True Then
                _maand = value
                PropertyHasChanged("maand")
            End If
        End Set
    End Property
    Private _maand As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property medical() As Decimal
        Get
            Return _medical
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' When _ddx is attached and loading, both clamp tests fail and the raw amount goes
            ' straight to PropertyModify.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("medical", value)
            If Me._medical <> value Then
                changed = True
            End If
            If changed = True Then
                _medical = value
                PropertyHasChanged("medical")
            End If
        End Set
    End Property
    Private _medical As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property nett() As Decimal
        Get
            Return _nett
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' nett is stored as assigned. It is not computed from gross or deductions anywhere in
            ' this class.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("nett", value)
            If Me._nett <> value Then
                changed = True
            End If
            If changed = True Then
                _nett = value
                PropertyHasChanged("nett")
            End If
        End Set
    End Property
    Private _nett As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Text longer than 150 characters is cut to its first 150, so a 200-character note
            ' keeps characters 0 to 149. The cut also sets changed to True before PropertyModify
            ' runs. The later equality test can only set it to True, never back, so a cut note
            ' always raises PropertyHasChanged, even when the cut text equals the stored note.
            If Not value Is Nothing AndAlso value.Length > 150 Then value = value.Substring(0, 150) : changed = True
            ' PropertyModify receives the text after the cut, and its result is not cut again, so
            ' a longer string that it returns is stored whole.
            value = PropertyModify("nota", value)
            ' Nothing and an empty string are kept apart. Assigning Nothing counts as a change
            ' whenever any note is stored, even an empty one.
            If value Is Nothing Then
                If Not Me._nota Is Nothing Then
                    changed = True
                End If
            ElseIf value.Equals(Me._nota) = False Then
                ' String.Equals is ordinal and case-sensitive, so "Paid" over "paid" counts as a
                ' change, and so does "" over Nothing.
                changed = True
            End If
            If changed = True Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _nota As String

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property overtime() As Decimal
        Get
            Return _overtime
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' An out-of-range amount stored during a load stays until the next ordinary
            ' assignment. Assigning that same amount again clamps it to the bound, and because the
            ' result differs from the stored value, the bound is stored and a change is raised.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("overtime", value)
            If Me._overtime <> value Then
                changed = True
            End If
            If changed = True Then
                _overtime = value
                PropertyHasChanged("overtime")
            End If
        End Set
    End Property
    Private _overtime As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property pension() As Decimal
        Get
            Return _pension
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' The order is clamp, then PropertyModify, then compare. Because the clamp comes
            ' first, PropertyModify always has the last word on the value that is compared and
            ' stored.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("pension", value)
            If Me._pension <> value Then
                changed = True
            End If
            If changed = True Then
                _pension = value
                PropertyHasChanged("pension")
            End If
        End Set
    End Property
    Private _pension As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property salary() As Decimal
        Get
            Return _salary
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' With _ddx attached and _loading True, a salary above the bound passes through
            ' unchanged. With _loading False, the same value is replaced by
            ' MaxValuePrecisionScale(14, 2).
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("salary", value)
            If Me._salary <> value Then
                changed = True
            End If
            If changed = True Then
                _salary = value
                PropertyHasChanged("salary")
            End If
        End Set
    End Property
    Private _salary As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property sdl() As Decimal
        Get
            Return _sdl
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Amounts are Decimal, so values such as 0.1 are held exactly and the comparison below
            ' has no binary rounding error.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("sdl", value)
            If Me._sdl <> value Then
                changed = True
            End If
            If changed = True Then
                _sdl = value
                PropertyHasChanged("sdl")
            End If
        End Set
    End Property
    Private _sdl As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' serverno is an ordinary data member. It plays no part in the key, which is payno
            ' alone.
            value = PropertyModify("serverno", value)
            If Me._serverno <> value Then
                changed = True
            End If
            If changed = True Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
    Private _serverno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property taxableincome() As Decimal
        Get
            Return _taxableincome
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Nothing here computes taxableincome from other fields. It is clamped and stored like
            ' any other amount.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("taxableincome", value)
            If Me._taxableincome <> value Then
                changed = True
            End If
            If changed = True Then
                _taxableincome = value
                PropertyHasChanged("taxableincome")
            End If
        End Set
    End Property
    Private _taxableincome As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property transport() As Decimal
        Get
            Return _transport
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Clamping is silent: only the stored value shows that a transport amount was reduced
            ' to the bound.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("transport", value)
            If Me._transport <> value Then
                changed = True
            End If
            If changed = True Then
                _transport = value
                PropertyHasChanged("transport")
            End If
        End Set
    End Property
    Private _transport As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property uif() As Decimal
        Get
            Return _uif
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' uif and uife have separate fields and separate setters, so setting one never changes
            ' the other.
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("uif", value)
            If Me._uif <> value Then
                changed = True
            End If
            If changed = True Then
                _uif = value
                PropertyHasChanged("uif")
            End If
        End Set
    End Property
    Private _uif As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property uife() As Decimal
        Get
            Return _uife
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If value > MaxValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MaxValuePrecisionScale(14, 2)
            If value < MinValuePrecisionScale(14, 2) AndAlso (Me._ddx Is Nothing OrElse Me._ddx._loading = False) Then value = MinValuePrecisionScale(14, 2)
            value = PropertyModify("uife", value)
            If Me._uife <> value Then
                changed = True
            End If
            If changed = True Then
                _uife = value
                PropertyHasChanged("uife")
            End If
        End Set
    End Property
    Private _uife As Decimal

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property useredit() As Integer
        Get
            Return _useredit
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' A plain Integer field. No link to editdate is kept, so setting one does not update
            ' the other.
            value = PropertyModify("useredit", value)
            If Me._useredit <> value Then
                changed = True
            End If
            If changed = True Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property
    Private _useredit As Integer

    <System.Runtime.Serialization.DataMemberAttribute()> _
   Public Overridable Property week() As Integer
        Get
            Return _week
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' Like the other Integer fields, week accepts any Int32 that PropertyModify returns.
            value = PropertyModify("week", value)
            If Me._week <> value Then
                changed = True
            End If
            If changed = True Then
                _week = value
                PropertyHasChanged("week")
            End If
        End Set
    End Property
    Private _week As Integer


#Region "Standard Data access"

    ''' <summary>
    ''' This is the list of field names and types used to sanitize maps. It must list exactly the
    ''' keys read by _FromDictionary and written by _ToDictionary. A new field needs its property
    ''' plus an entry in all three, and a column branch in _FromSQLReader. A new Dictionary is built
    ''' on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' The capacity of 30 equals the number of entries added below.
        Dim c As New Dictionary(Of String, Type)(30)
        ' Keys are compared case-sensitively under the default comparer, so each spelling must
        ' match the one used in _FromDictionary and _ToDictionary exactly.
        c("payno") = GetType(Integer)
        c("bonus") = GetType(Decimal)
        c("branchno") = GetType(Integer)
        c("commission") = GetType(Decimal)
        c("complete") = GetType(Integer)
        c("costtocompany") = GetType(Decimal)
        c("dag") = GetType(Integer)
        c("deductions") = GetType(Decimal)
        ' Dates are registered as Nullable(Of Date), the type of their backing fields, rather than
        ' as Date.
        c("editdate") = GetType(Nullable(Of Date))
        c("empno") = GetType(Integer)
        c("fortnightly") = GetType(Integer)
        c("gross") = GetType(Decimal)
        c("jaar") = GetType(Integer)
        c("lastday") = GetType(Nullable(Of Date))
        c("lbs") = GetType(Decimal)
        c("maand") = GetType(Integer)
        c("medical") = GetType(Decimal)
        c("nett") = GetType(Decimal)
        ' nota is the only String field. Its entry carries a type but no length, so the
        ' 150-character limit is not part of this list.
        c("nota") = GetType(String)
        c("overtime") = GetType(Decimal)
        c("pension") = GetType(Decimal)
        c("salary") = GetType(Decimal)
        c("sdl") = GetType(Decimal)
        c("serverno") = GetType(Integer)
        c("taxableincome") = GetType(Decimal)
        c("transport") = GetType(Decimal)
        c("uif") = GetType(Decimal)
        c("uife") = GetType(Decimal)
        c("useredit") = GetType(Integer)
        c("week") = GetType(Integer)

        Return c
    End Function
    ''' <summary>
    ''' This is shared, so a map can be sanitized without an instance, for example before building
    ''' one.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Builds the field list fresh and passes it with dict to SanitizeDictionary.
        ' _FromDictionary calls this when its sanitize flag is True.
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Values are written straight to the backing fields. This skips the range clamp, the
    ''' 150-character cut on nota, PropertyModify and PropertyHasChanged. A key missing from dict
    ''' leaves that field as it was. A DBNull value resets the field to its type default: 0 for
    ''' Integer and Decimal, Nothing for dates and nota.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' When sanitize is True, dict is replaced by the result of SanitizeDictionary, checked
        ' against _Fields. When sanitize is False, dict is read as given, and any key not listed
        ' here is ignored.
        If sanitize = True Then dict = _SanitizeDictionary(dict)
        ' o is reused for every key. TryGetValue sets it to Nothing on a miss, and each branch
        ' reads it only after a hit.
        Dim o As Object = Nothing
        ' With sanitize False, dict must not be Nothing, because this first TryGetValue call would
        ' throw a NullReferenceException.
        If dict.TryGetValue("payno", o) = True Then
            ' Only DBNull.Value takes this branch. A key holding Nothing goes to the conversion
            ' instead, where CInt(Nothing) also gives 0, so both forms of empty end in the same
            ' state.
            If o Is DBNull.Value Then
                ' Assigning Nothing to an Integer field stores 0, so a null payno loads as key 0.
                Me._payno = Nothing
            Else
                ' CInt rounds fractions to the nearest even number, so 2.5 becomes 2 and 3.5
                ' becomes 4. A value that cannot be converted, such as non-numeric text, throws
                ' and stops the load. Fields already assigned before the throw keep their new
                ' values.
                Me._payno = CInt(o)
            End If
        End If
        If dict.TryGetValue("bonus", o) = True Then
            If o Is DBNull.Value Then
                ' Nothing in a Decimal field stores 0, which afterwards cannot be told apart from
                ' a real zero amount.
                Me._bonus = Nothing
            Else
                ' CDec keeps the value as given. An amount outside the precision 14, scale 2 range
                ' reaches the field here without being clamped.
                Me._bonus = CDec(o)
            End If
        End If
        If dict.TryGetValue("branchno", o) = True Then
            If o Is DBNull.Value Then
                Me._branchno = Nothing
            Else
                ' CInt also accepts Boolean and numeric text: True becomes -1 and "12" becomes 12.
                ' A Long beyond the Int32 range throws OverflowException.
                Me._branchno = CInt(o)
            End If
        End If
        If dict.TryGetValue("commission", o) = True Then
            If o Is DBNull.Value Then
                Me._commission = Nothing
            Else
                ' CDec(Nothing) gives 0, the same as the DBNull branch. A Double outside the
                ' Decimal range throws OverflowException.
                Me._commission = CDec(o)
            End If
        End If
        If dict.TryGetValue("complete", o) = True Then
            If o Is DBNull.Value Then
                Me._complete = Nothing
            Else
                Me._complete = CInt(o)
            End If
        End If
        If dict.TryGetValue("costtocompany", o) = True Then
            If o Is DBNull.Value Then
                Me._costtocompany = Nothing
            Else
                Me._costtocompany = CDec(o)
            End If
        End If
        If dict.TryGetValue("dag", o) = True Then
            If o Is DBNull.Value Then
                Me._dag = Nothing
            Else
                Me._dag = CInt(o)
            End If
        End If
        If dict.TryGetValue("deductions", o) = True Then
            If o Is DBNull.Value Then
                Me._deductions = Nothing
            Else
                Me._deductions = CDec(o)
            End If
        End If
        If dict.TryGetValue("editdate", o) = True Then
            If o Is DBNull.Value Then
                ' Nothing leaves the Nullable without a value, the same state a fresh instance
                ' starts in.
                Me._editdate = Nothing
            Else
                ' A missing Nullable date boxes to Nothing, not DBNull, so this branch is reached.
                ' CType of Nothing gives an empty date, so a round trip through _ToDictionary
                ' keeps an empty date empty.
                Me._editdate = CType(o, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("empno", o) = True Then
            If o Is DBNull.Value Then
                Me._empno = Nothing
            Else
                Me._empno = CInt(o)
            End If
        End If
        If dict.TryGetValue("fortnightly", o) = True Then
            If o Is DBNull.Value Then
                Me._fortnightly = Nothing
            Else
                Me._fortnightly = CInt(o)
            End If
        End If
        If dict.TryGetValue("gross", o) = True Then
            If o Is DBNull.Value Then
                Me._gross = Nothing
            Else
                Me._gross = CDec(o)
            End If
        End If
        If dict.TryGetValue("jaar", o) = True Then
            If o Is DBNull.Value Then
                Me._jaar = Nothing
            Else
                Me._jaar = CInt(o)
            End If
        End If
        If dict.TryGetValue("lastday", o) = True Then
            If o Is DBNull.Value Then
                Me._lastday = Nothing
            Else
                ' Handled like editdate, so an empty lastday written by _ToDictionary loads back
                ' as empty.
                Me._lastday = CType(o, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("lbs", o) = True Then
            If o Is DBNull.Value Then
                Me._lbs = Nothing
            Else
                Me._lbs = CDec(o)
            End If
        End If
        If dict.TryGetValue("maand", o) = True Then
            If o Is DBNull.Value Then
                Me._maand = Nothing
            Else
                Me._maand = CInt(o)
            End If
        End If
        If dict.TryGetValue("medical", o) = True Then
            If o Is DBNull.Value Then
                Me._medical = Nothing
            Else
                Me._medical = CDec(o)
            End If
        End If
        If dict.TryGetValue("nett", o) = True Then
            If o Is DBNull.Value Then
                Me._nett = Nothing
            Else
                Me._nett = CDec(o)
            End If
        End If
        If dict.TryGetValue("nota", o) = True Then
            If o Is DBNull.Value Then
                ' A DBNull note becomes Nothing, not an empty string, and the nota setter treats
                ' these two as different values.
                Me._nota = Nothing
            Else
                ' No length limit is applied on this path, so a note longer than 150 characters is
                ' stored whole.
                Me._nota = CStr(o)
            End If
        End If
        If dict.TryGetValue("overtime", o) = True Then
            If o Is DBNull.Value Then
                Me._overtime = Nothing
            Else
                Me._overtime = CDec(o)
            End If
        End If
        If dict.TryGetValue("pension", o) = True Then
            If o Is DBNull.Value Then
                Me._pension = Nothing
            Else
                Me._pension = CDec(o)
            End If
        End If
        If dict.TryGetValue("salary", o) = True Then
            If o Is DBNull.Value Then
                Me._salary = Nothing
            Else
                ' As with every Decimal key here, the value is stored at the scale it arrives
                ' with. 100.5 stays 100.5 and is not padded to two places.
                Me._salary = CDec(o)
            End If
        End If
        If dict.TryGetValue("sdl", o) = True Then
            If o Is DBNull.Value Then
                Me._sdl = Nothing
            Else
                Me._sdl = CDec(o)
            End If
        End If
        If dict.TryGetValue("serverno", o) = True Then
            If o Is DBNull.Value Then
                Me._serverno = Nothing
            Else
                Me._serverno = CInt(o)
            End If
        End If
        If dict.TryGetValue("taxableincome", o) = True Then
            If o Is DBNull.Value Then
                Me._taxableincome = Nothing
            Else
                Me._taxableincome = CDec(o)
            End If
        End If
        If dict.TryGetValue("transport", o) = True Then
            If o Is DBNull.Value Then
                Me._transport = Nothing
            Else
                Me._transport = CDec(o)
            End If
        End If
        If dict.TryGetValue("uif", o) = True Then
            If o Is DBNull.Value Then
                Me._uif = Nothing
            Else
                Me._uif = CDec(o)
            End If
        End If
        If dict.TryGetValue("uife", o) = True Then
            If o Is DBNull.Value Then
                Me._uife = Nothing
            Else
                Me._uife = CDec(o)
            End If
        End If
        If dict.TryGetValue("useredit", o) = True Then
            If o Is DBNull.Value Then
                Me._useredit = Nothing
            Else
                Me._useredit = CInt(o)
            End If
        End If
        ' Last key read. If an earlier conversion throws, week and every key after the failing one
        ' keep their previous values.
        If dict.TryGetValue("week", o) = True Then
            If o Is DBNull.Value Then
                Me._week = Nothing
            Else
                Me._week = CInt(o)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The keys here must match those in _Fields and _FromDictionary, so that a map produced here
    ''' can be fed back or sanitized. Fields are copied as stored, with no clamping.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity of 30 matches the number of fields added below.
        Dim _ret As New Dictionary(Of String, Object)(30)
        ' Integer and Decimal values are boxed, so each entry is a copy, and later edits to the
        ' map do not reach this instance.
        _ret("payno") = Me._payno
        _ret("bonus") = Me._bonus
        _ret("branchno") = Me._branchno
        _ret("commission") = Me._commission
        _ret("complete") = Me._complete
        _ret("costtocompany") = Me._costtocompany
        _ret("dag") = Me._dag
        _ret("deductions") = Me._deductions
        ' An empty Nullable date is boxed as Nothing, not DBNull. Callers writing this map to a
        ' database must handle Nothing.
        _ret("editdate") = Me._editdate
        _ret("empno") = Me._empno
        _ret("fortnightly") = Me._fortnightly
        _ret("gross") = Me._gross
        _ret("jaar") = Me._jaar
        _ret("lastday") = Me._lastday
        _ret("lbs") = Me._lbs
        _ret("maand") = Me._maand
        _ret("medical") = Me._medical
        _ret("nett") = Me._nett
        ' nota is copied at its stored length, which can exceed 150 characters when the note
        ' arrived through _FromDictionary or _FromSQLReader.
        _ret("nota") = Me._nota
        _ret("overtime") = Me._overtime
        _ret("pension") = Me._pension
        _ret("salary") = Me._salary
        _ret("sdl") = Me._sdl
        _ret("serverno") = Me._serverno
        _ret("taxableincome") = Me._taxableincome
        _ret("transport") = Me._transport
        _ret("uif") = Me._uif
        _ret("uife") = Me._uife
        _ret("useredit") = Me._useredit
        _ret("week") = Me._week
        ' Every field is always present in the result. Feeding it back to _FromDictionary
        ' overwrites all thirty fields and restores the same values, empty dates and a Nothing
        ' note included.
        Return _ret
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns missing from colidx are skipped and
    ''' keep their current values. Each typed getter expects the column to hold the matching type:
    ''' Int32 for the Integer fields, Decimal for amounts, DateTime for dates and String for nota.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As dictionary(of string, integer))
        ' The same ordinal variable is reused for every column. It is only read after a successful
        ' TryGetValue, so a stale value from an earlier column is never used.
        Dim iOrdinal As Integer = Nothing
        ' colidx must hold an entry for each column to be read. Keys are matched as spelled here,
        ' under whatever comparer colidx was built with.
        If colidx.TryGetValue("payno", iOrdinal) = True Then
            ' IsDBNull is tested first, so the typed getter is only called on a column that holds
            ' a value.
            If reader.IsDBNull(iOrdinal) = True Then
                ' A null key column leaves payno at 0, so payno_NiceID then reports "0".
                Me._payno = Nothing
            Else
                ' GetInt32 reads the key column directly. It does not go through the payno setter
                ' or __primarykey.
                Me._payno = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("bonus", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._bonus = Nothing
            Else
                ' Reader values bypass the setters, so no PropertyModify call or change
                ' notification happens here. Only the upper bound is enforced, through Math.Min. A
                ' value below MinValuePrecisionScale(14, 2) is stored unchanged, unlike in the
                ' setter. The other Decimal columns in this method follow the same rule.
                Me._bonus = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("branchno", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._branchno = Nothing
            Else
                ' GetInt32 expects an Int32 column. This code does not convert a column of another
                ' type, such as a 64-bit integer.
                Me._branchno = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("commission", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._commission = Nothing
            Else
                ' Worked case: a column holding -5 reads back as -5, and one holding more than
                ' MaxValuePrecisionScale(14, 2) reads back as that maximum. Neither assignment
                ' raises PropertyHasChanged.
                Me._commission = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("complete", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._complete = Nothing
            Else
                Me._complete = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("costtocompany", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._costtocompany = Nothing
            Else
                Me._costtocompany = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("dag", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._dag = Nothing
            Else
                Me._dag = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("deductions", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._deductions = Nothing
            Else
                Me._deductions = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("editdate", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                ' Unlike the Integer and Decimal fields, a null date stays distinguishable from a
                ' real value after loading.
                Me._editdate = Nothing
            Else
                ' A non-null DateTime is wrapped into the Nullable field. Only DBNull yields an
                ' empty date.
                Me._editdate = reader.GetDateTime(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("empno", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._empno = Nothing
            Else
                Me._empno = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("fortnightly", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._fortnightly = Nothing
            Else
                Me._fortnightly = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("gross", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._gross = Nothing
            Else
                Me._gross = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("jaar", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._jaar = Nothing
            Else
                Me._jaar = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("lastday", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._lastday = Nothing
            Else
                Me._lastday = reader.GetDateTime(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("lbs", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._lbs = Nothing
            Else
                Me._lbs = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("maand", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._maand = Nothing
            Else
                Me._maand = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("medical", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._medical = Nothing
            Else
                Me._medical = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("nett", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._nett = Nothing
            Else
                Me._nett = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("nota", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._nota = Nothing
            Else
                ' The note is read at full length. The 150-character limit applies only when the
                ' value is set through nota.
                Me._nota = reader.GetString(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("overtime", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._overtime = Nothing
            Else
                Me._overtime = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("pension", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._pension = Nothing
            Else
                Me._pension = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("salary", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._salary = Nothing
            Else
                Me._salary = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("sdl", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._sdl = Nothing
            Else
                Me._sdl = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("serverno", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._serverno = Nothing
            Else
                Me._serverno = reader.GetInt32(iOrdinal)
            End If
        End If
        If colidx.TryGetValue("taxableincome", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._taxableincome = Nothing
            Else
                Me._taxableincome = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("transport", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._transport = Nothing
            Else
                Me._transport = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("uif", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._uif = Nothing
            Else
                Me._uif = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("uife", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._uife = Nothing
            Else
                Me._uife = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("useredit", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._useredit = Nothing
            Else
                Me._useredit = reader.GetInt32(iOrdinal)
            End If
        End If
        ' Columns absent from colidx keep their values. When one instance is reused across rows, a
        ' field whose column is missing from colidx still holds the value from the previous row.
        If colidx.TryGetValue("week", iOrdinal) = True Then
            If reader.IsDBNull(iOrdinal) = True Then
                Me._week = Nothing
            Else
                ' Like every read in this method, this leaves change tracking untouched, because
                ' no setter runs.
                Me._week = reader.GetInt32(iOrdinal)
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
