' Holds one employee training record in nineteen typed backing fields and moves it between three
' forms: property assignments, a name-to-object dictionary and an IDataReader row. A property
' assignment passes through truncation or clamping, then PropertyModify, then a comparison with
' the stored field, and only a real difference is stored and announced. The _ddx loading flag
' turns clamping off while it is set. _FromDictionary and _FromSQLReader fill the same fields with
' no tracking, and _ToDictionary reads them back out. The nineteen lower-case names must therefore
' agree across the setters, _Fields and all three mappers.
Imports System.Runtime.Serialization


Namespace DD.Employee
    
    ''' <summary>
    ''' One EMP_TRAINING row, keyed by trainingno. Setters normalise input, pass it through
    ''' PropertyModify and report real changes through PropertyHasChanged; the loader methods fill
    ''' fields directly, without that tracking.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class Emp_Training
        Inherits DDbase

        ''' <summary>
        ''' Backing field for the key. A new instance holds 0 until a setter or loader writes it.
        ''' </summary>
        Private _trainingno As Integer
        Private _branchno As Integer
        Private _courseno As Integer
        ''' <summary>
        ''' Kept within the precision 11, scale 2 bounds only by the setter outside loading.
        ''' _FromSQLReader caps only the top, and _FromDictionary applies no bound at all.
        ''' </summary>
        Private _credits As Decimal
        ''' <summary>
        ''' Nothing here means no date recorded. Unlike the Integer fields, the six Date? fields can
        ''' tell empty from a real value.
        ''' </summary>
        Private _dateassessed As Date?
        Private _dateattended As Date?
        Private _datecertificated As Date?
        Private _datereminder As Date?
        Private _datum As Date?
        Private _editdate As Date?
        Private _empno As Integer
        ''' <summary>
        ''' Up to 80 characters when written through the setter. The loaders store strings of any
        ''' length.
        ''' </summary>
        Private _notes As String
        Private _qualificationno As Integer
        Private _serverno As Integer
        Private _statusno As Integer
        Private _supervisorno As Integer
        Private _totalcost As Decimal
        ''' <summary>
        ''' Up to 60 characters through the setter, with no limit through the loaders.
        ''' </summary>
        Private _trainer As String
        Private _useredit As Integer

        ''' <summary>
        ''' IgnoreDataMember keeps the table, key and column-name metadata out of serialized
        ''' payloads.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                ' Constant for every instance. The nineteen lower-case names used as dictionary
                ' keys and reader column names belong to this table.
                Return "EMP_TRAINING"
            End Get
        End Property

        ''' <summary>
        ''' Exposes trainingno under the generic key name. The getter boxes the Integer into an
        ''' Object.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                ' Reads through the Overridable property rather than _trainingno, so a subclass
                ' that overrides trainingno also decides the key value.
                Return trainingno
            End Get
            Set(ByVal value As Object)
                ' Assigns through the trainingno setter rather than the field, so a key change
                ' passes through PropertyModify and raises PropertyHasChanged. The Object converts
                ' implicitly: Nothing becomes 0 and a non-numeric value throws.
                Me.trainingno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' This is the same spelling used as the key in _Fields, _ToDictionary and both
                ' loaders, so the key column can be found by this name in any of those maps.
                Return "trainingno"
            End Get
        End Property

        ''' <summary>
        ''' It has no DataMember attribute, so DataContract serialization leaves it out. It is
        ''' recomputed from trainingno on every read.
        ''' </summary>
        Public ReadOnly Property trainingno_NiceID As String
            Get
                ' Integer.ToString with no format gives plain digits: a key of 42 gives "42", and
                ' an unset key gives "0", not an empty string.
                Return Me.trainingno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Overridable, so a subclass can replace the whole normalise, compare and notify sequence
        ''' for the key.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property trainingno As Integer
            Get
                Return _trainingno
            End Get
            Set(ByVal value As Integer)
                ' The flag starts False and is set only by the comparison, because Integer
                ' properties have no truncation or clamping step that could set it earlier.
                Dim changed As Boolean = False
                ' PropertyModify runs before the comparison, so its return value, not the
                ' caller's, decides whether a change is recorded. Every setter below follows this
                ' order.
                value = Me.PropertyModify("trainingno", value)
                ' Assigning the number already stored does nothing: setting 7 over a stored 7
                ' neither writes the field nor raises a notification.
                If _trainingno <> value Then
                    changed = True
                End If
                If changed Then
                    ' The field is written before PropertyHasChanged runs, so anything that reads
                    ' trainingno in response sees the new value.
                    _trainingno = value
                    PropertyHasChanged("trainingno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property branchno As Integer
            Get
                Return _branchno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Same sequence as trainingno: PropertyModify first, then a plain Integer
                ' comparison, so re-assigning the current branch number is silent.
                value = Me.PropertyModify("branchno", value)
                If _branchno <> value Then
                    changed = True
                End If
                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property courseno As Integer
            Get
                Return _courseno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Follows the Integer pattern, so 0 is an ordinary value here and cannot be told
                ' apart from unset.
                value = Me.PropertyModify("courseno", value)
                If _courseno <> value Then
                    changed = True
                End If
                If changed Then
                    _courseno = value
                    PropertyHasChanged("courseno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property credits As Decimal
            Get
                Return _credits
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Clamping runs only when _ddx is absent or not _loading, so values assigned
                ' during a load keep whatever range they arrive with. It also runs before
                ' PropertyModify, so a value that PropertyModify returns is stored without this
                ' clamp.
                If value > MaxValuePrecisionScale(11, 2) Then
                    ' The Nothing test comes first so that OrElse never dereferences a missing
                    ' _ddx. With no _ddx, an out-of-range value is clamped in every case.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        ' For example, if the upper bound is B, assigning B + 1 outside a load
                        ' stores B. The later comparison then reports a change only when the
                        ' stored value was not already B.
                        value = MaxValuePrecisionScale(11, 2)
                    End If
                End If
                ' This test is separate from the upper one and sees the possibly clamped value. A
                ' negative value below the lower bound is raised to that bound in the same way.
                If value < MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(11, 2)
                    End If
                End If
                ' PropertyModify receives the already clamped value, and whatever it returns is
                ' compared and stored as it is.
                value = Me.PropertyModify("credits", value)
                ' Decimal comparison ignores scale: 1.0 and 1.00 compare equal. Changing only the
                ' scale records no change and keeps the old stored scale.
                If _credits <> value Then
                    changed = True
                End If
                If changed Then
                    _credits = value
                    PropertyHasChanged("credits")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property dateassessed As Date?
            Get
                Return _dateassessed
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                ' PropertyModify takes and returns a Date?, so it may turn a date into Nothing or
                ' the reverse. The branches below handle its result, not the caller's argument.
                value = Me.PropertyModify("dateassessed", value)
                ' Assigning Nothing counts as a change only when a date was stored. Otherwise
                ' Nullable Equals compares presence and value together, so a new date replacing a
                ' stored Nothing is always a change.
                If Not value.HasValue Then
                    If _dateassessed.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dateassessed) Then
                    changed = True
                End If
                If changed Then
                    _dateassessed = value
                    PropertyHasChanged("dateassessed")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property dateattended As Date?
            Get
                Return _dateattended
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                ' Same empty-or-Equals rule as dateassessed. Assigning Nothing over Nothing leaves
                ' the field unchanged and raises no notification.
                value = Me.PropertyModify("dateattended", value)
                If Not value.HasValue Then
                    If _dateattended.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dateattended) Then
                    changed = True
                End If
                If changed Then
                    _dateattended = value
                    PropertyHasChanged("dateattended")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property datecertificated As Date?
            Get
                Return _datecertificated
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                ' Same rule again. Clearing a stored date through this setter raises
                ' PropertyHasChanged once.
                value = Me.PropertyModify("datecertificated", value)
                If Not value.HasValue Then
                    If _datecertificated.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_datecertificated) Then
                    changed = True
                End If
                If changed Then
                    _datecertificated = value
                    PropertyHasChanged("datecertificated")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property datereminder As Date?
            Get
                Return _datereminder
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                ' Same null-aware comparison as the other Date? setters, with no range check on
                ' the date itself.
                value = Me.PropertyModify("datereminder", value)
                If Not value.HasValue Then
                    If _datereminder.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_datereminder) Then
                    changed = True
                End If
                If changed Then
                    _datereminder = value
                    PropertyHasChanged("datereminder")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property datum As Date?
            Get
                Return _datum
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                ' Same null-aware comparison. Any DateTime value is accepted, including MinValue.
                value = Me.PropertyModify("datum", value)
                If Not value.HasValue Then
                    If _datum.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_datum) Then
                    changed = True
                End If
                If changed Then
                    _datum = value
                    PropertyHasChanged("datum")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property editdate As Date?
            Get
                Return _editdate
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                ' Same pattern. Nothing in this class fills this field automatically; it changes
                ' only through the setter or a loader.
                value = Me.PropertyModify("editdate", value)
                If Not value.HasValue Then
                    If _editdate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_editdate) Then
                    changed = True
                End If
                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property empno As Integer
            Get
                Return _empno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Integer pattern. The value is stored as given, with no check that it refers to
                ' an existing record.
                value = Me.PropertyModify("empno", value)
                If _empno <> value Then
                    changed = True
                End If
                If changed Then
                    _empno = value
                    PropertyHasChanged("empno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property notes As String
            Get
                Return _notes
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' Cutting to 80 characters marks the property changed by itself. An over-long
                ' string therefore raises PropertyHasChanged even when its first 80 characters
                ' equal the stored notes, or when PropertyModify hands back the stored value.
                If value IsNot Nothing AndAlso value.Length > 80 Then
                    value = value.Substring(0, 80)
                    changed = True
                End If
                value = Me.PropertyModify("notes", value)
                ' PropertyModify may return Nothing even for a non-empty input. In that case the
                ' field is cleared only if it held text, unless the cut already set changed.
                If value Is Nothing Then
                    If _notes IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_notes) Then
                    changed = True
                End If
                If changed Then
                    _notes = value
                    PropertyHasChanged("notes")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property qualificationno As Integer
            Get
                Return _qualificationno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Integer pattern: PropertyModify, comparison, then store and notify.
                value = Me.PropertyModify("qualificationno", value)
                If _qualificationno <> value Then
                    changed = True
                End If
                If changed Then
                    _qualificationno = value
                    PropertyHasChanged("qualificationno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property serverno As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Integer pattern, with the same silent re-assignment as the other numeric
                ' properties.
                value = Me.PropertyModify("serverno", value)
                If _serverno <> value Then
                    changed = True
                End If
                If changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property statusno As Integer
            Get
                Return _statusno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Integer pattern. No range or list of allowed values is checked here.
                value = Me.PropertyModify("statusno", value)
                If _statusno <> value Then
                    changed = True
                End If
                If changed Then
                    _statusno = value
                    PropertyHasChanged("statusno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property supervisorno As Integer
            Get
                Return _supervisorno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Integer pattern. Assigning 0 over a non-zero value is a normal change and raises
                ' a notification.
                value = Me.PropertyModify("supervisorno", value)
                If _supervisorno <> value Then
                    changed = True
                End If
                If changed Then
                    _supervisorno = value
                    PropertyHasChanged("supervisorno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property totalcost As Decimal
            Get
                Return _totalcost
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Same rule as credits: clamp to the precision 11, scale 2 bounds only when not
                ' loading, and before PropertyModify sees the value.
                If value > MaxValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(11, 2)
                    End If
                End If
                ' PropertyModify sees the clamped value. Like credits, scale-only differences such
                ' as 5.0 against 5.00 do not count as a change.
                value = Me.PropertyModify("totalcost", value)
                If _totalcost <> value Then
                    changed = True
                End If
                If changed Then
                    _totalcost = value
                    PropertyHasChanged("totalcost")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property trainer As String
            Get
                Return _trainer
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' As with notes, cutting to 60 characters forces a change notification regardless
                ' of the later comparison.
                If value IsNot Nothing AndAlso value.Length > 60 Then
                    value = value.Substring(0, 60)
                    changed = True
                End If
                value = Me.PropertyModify("trainer", value)
                If value Is Nothing Then
                    If _trainer IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_trainer) Then
                    changed = True
                End If
                If changed Then
                    _trainer = value
                    PropertyHasChanged("trainer")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property useredit As Integer
            Get
                Return _useredit
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Integer pattern: the last step before store and notify is the plain comparison.
                value = Me.PropertyModify("useredit", value)
                If _useredit <> value Then
                    changed = True
                End If
                If changed Then
                    _useredit = value
                    PropertyHasChanged("useredit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map handed to SanitizeDictionary. It must list the same 19 names as the
        ''' properties, _ToDictionary and both loaders; a name left out here is not described to
        ''' SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Capacity 19 is the field count; keep it in step with the list.
            Dim dict As New Dictionary(Of String, Type)(19)
            ' Each entry pairs a column name with the CLR type its field holds. The Date? entries
            ' are Nullable(Of Date), not Date.
            dict("trainingno") = GetType(Integer)
            dict("branchno") = GetType(Integer)
            dict("courseno") = GetType(Integer)
            ' Decimal is listed for both money-like fields, matching the Decimal backing fields
            ' and GetDecimal in the reader loader.
            dict("credits") = GetType(Decimal)
            dict("dateassessed") = GetType(Date?)
            dict("dateattended") = GetType(Date?)
            dict("datecertificated") = GetType(Date?)
            dict("datereminder") = GetType(Date?)
            dict("datum") = GetType(Date?)
            dict("editdate") = GetType(Date?)
            dict("empno") = GetType(Integer)
            ' String entries carry no length. The 80 and 60 limits live only in the setters.
            dict("notes") = GetType(String)
            dict("qualificationno") = GetType(Integer)
            dict("serverno") = GetType(Integer)
            dict("statusno") = GetType(Integer)
            dict("supervisorno") = GetType(Integer)
            dict("totalcost") = GetType(Decimal)
            dict("trainer") = GetType(String)
            dict("useredit") = GetType(Integer)
            Return dict
        End Function
        ''' <summary>
        ''' Shadows hides the base member of the same name. A call made through the base type does
        ''' not reach this version or its field map.
        ''' </summary>
        Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Builds a fresh field map on each call and passes it with the caller's dictionary.
            ' The result is whatever SanitizeDictionary returns for that pair.
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Writes straight to the backing fields, so none of the setter rules apply: no truncation,
        ''' no clamping, no PropertyModify and no PropertyHasChanged. A key absent from dict leaves
        ''' its field as it was. A Nothing dict throws on the first TryGetValue.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' Sanitizing is off by default. When it is on, every lookup below reads the sanitized
            ' dictionary rather than the one passed in.
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            ' One variable is reused for every lookup. Its value matters only inside a branch
            ' whose TryGetValue returned True.
            Dim o As Object = Nothing
            If dict.TryGetValue("trainingno", o) Then
                ' DBNull becomes Nothing, which is 0 for an Integer field, not an empty value. The
                ' same holds for every Integer and Decimal field below, while Date? and String
                ' fields become truly empty.
                If o Is DBNull.Value Then
                    ' A stored key that was DBNull and a stored key of 0 look the same after
                    ' loading.
                    _trainingno = Nothing
                Else
                    ' CType accepts a boxed value of another numeric type or a numeric string.
                    ' Anything it cannot convert throws InvalidCastException, and the fields
                    ' assigned before that point stay overwritten.
                    _trainingno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("branchno", o) Then
                If o Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("courseno", o) Then
                If o Is DBNull.Value Then
                    _courseno = Nothing
                Else
                    _courseno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("credits", o) Then
                If o Is DBNull.Value Then
                    _credits = Nothing
                Else
                    ' No clamp here: a Decimal above the 11,2 upper bound is stored as given. The
                    ' setter would only clamp it on a later assignment.
                    _credits = CType(o, Decimal)
                End If
            End If

            If dict.TryGetValue("dateassessed", o) Then
                If o Is DBNull.Value Then
                    _dateassessed = Nothing
                Else
                    ' A boxed Date unboxes into the Date? field. A Nothing value is not DBNull, so
                    ' it reaches this CType and yields an empty Date?.
                    _dateassessed = CType(o, Date?)
                End If
            End If

            If dict.TryGetValue("dateattended", o) Then
                If o Is DBNull.Value Then
                    _dateattended = Nothing
                Else
                    _dateattended = CType(o, Date?)
                End If
            End If

            If dict.TryGetValue("datecertificated", o) Then
                If o Is DBNull.Value Then
                    _datecertificated = Nothing
                Else
                    _datecertificated = CType(o, Date?)
                End If
            End If

            If dict.TryGetValue("datereminder", o) Then
                If o Is DBNull.Value Then
                    _datereminder = Nothing
                Else
                    _datereminder = CType(o, Date?)
                End If
            End If

            If dict.TryGetValue("datum", o) Then
                If o Is DBNull.Value Then
                    _datum = Nothing
                Else
                    _datum = CType(o, Date?)
                End If
            End If

            If dict.TryGetValue("editdate", o) Then
                If o Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = CType(o, Date?)
                End If
            End If

            If dict.TryGetValue("empno", o) Then
                If o Is DBNull.Value Then
                    _empno = Nothing
                Else
                    _empno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("notes", o) Then
                If o Is DBNull.Value Then
                    _notes = Nothing
                Else
                    ' CType follows Visual Basic conversion rules, so a boxed number such as 12
                    ' becomes "12". The result is not cut to 80 characters.
                    _notes = CType(o, String)
                End If
            End If

            If dict.TryGetValue("qualificationno", o) Then
                If o Is DBNull.Value Then
                    _qualificationno = Nothing
                Else
                    _qualificationno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("serverno", o) Then
                If o Is DBNull.Value Then
                    _serverno = Nothing
                Else
                    _serverno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("statusno", o) Then
                If o Is DBNull.Value Then
                    _statusno = Nothing
                Else
                    _statusno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("supervisorno", o) Then
                If o Is DBNull.Value Then
                    _supervisorno = Nothing
                Else
                    _supervisorno = CType(o, Integer)
                End If
            End If

            If dict.TryGetValue("totalcost", o) Then
                If o Is DBNull.Value Then
                    _totalcost = Nothing
                Else
                    ' Stored as converted, with no upper or lower bound applied.
                    _totalcost = CType(o, Decimal)
                End If
            End If

            If dict.TryGetValue("trainer", o) Then
                If o Is DBNull.Value Then
                    _trainer = Nothing
                Else
                    ' Not cut to 60 characters. A longer value stays until the trainer setter is
                    ' used.
                    _trainer = CType(o, String)
                End If
            End If

            If dict.TryGetValue("useredit", o) Then
                If o Is DBNull.Value Then
                    _useredit = Nothing
                Else
                    ' This is the last field. A failed conversion here leaves the other eighteen
                    ' already assigned.
                    _useredit = CType(o, Integer)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Returns the raw field values, including any loaded without clamping or truncation. Every
        ''' key is always present; a null Date? or String goes in as Nothing, not DBNull.Value.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' A new dictionary is built on each call, so the caller may change it without
            ' affecting this object. Feeding it back to _FromDictionary restores all nineteen
            ' fields, since every key is present and every value is of a type that CType accepts.
            Dim dict As New Dictionary(Of String, Object)(19)
            dict("trainingno") = _trainingno
            dict("branchno") = _branchno
            dict("courseno") = _courseno
            ' The Decimal is boxed with its scale, so 1.50 and 1.5 can come out differently here
            ' even though the setter treats them as equal.
            dict("credits") = _credits
            ' An empty Date? boxes to Nothing and a filled one boxes to a plain Date. Consumers
            ' never see a boxed Nullable.
            dict("dateassessed") = _dateassessed
            dict("dateattended") = _dateattended
            dict("datecertificated") = _datecertificated
            dict("datereminder") = _datereminder
            dict("datum") = _datum
            dict("editdate") = _editdate
            dict("empno") = _empno
            ' This may be longer than 80 characters if it was loaded from a dictionary or reader.
            dict("notes") = _notes
            dict("qualificationno") = _qualificationno
            dict("serverno") = _serverno
            dict("statusno") = _statusno
            dict("supervisorno") = _supervisorno
            dict("totalcost") = _totalcost
            dict("trainer") = _trainer
            dict("useredit") = _useredit
            Return dict
        End Function
        ''' <summary>
        ''' colidx maps column names to reader ordinals, and a column missing from colidx leaves its
        ''' field untouched. Like _FromDictionary, this bypasses the setters and raises no change
        ''' notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' The reader is used at its current row only; the caller positions it. A Nothing
            ' colidx throws on the first lookup.
            Dim i As Integer = 0
            If colidx.TryGetValue("trainingno", i) Then
                If reader.IsDBNull(i) Then
                    _trainingno = Nothing
                Else
                    ' GetInt32 expects the column to hold a 32-bit integer. A column of another
                    ' type throws instead of converting.
                    _trainingno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    _branchno = Nothing
                Else
                    ' Integer column read, with the same GetInt32 type rule as trainingno.
                    _branchno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("courseno", i) Then
                If reader.IsDBNull(i) Then
                    _courseno = Nothing
                Else
                    _courseno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("credits", i) Then
                If reader.IsDBNull(i) Then
                    _credits = Nothing
                Else
                    ' Math.Min caps only the upper end of the 11,2 range. A value below the
                    ' minimum is kept as read.
                    _credits = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
                End If
            End If

            If colidx.TryGetValue("dateassessed", i) Then
                If reader.IsDBNull(i) Then
                    _dateassessed = Nothing
                Else
                    ' GetDateTime returns a plain DateTime, which widens into the Date? field.
                    ' Only IsDBNull leaves the field empty.
                    _dateassessed = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("dateattended", i) Then
                If reader.IsDBNull(i) Then
                    _dateattended = Nothing
                Else
                    ' Same DateTime read. The column must hold a date type, or the provider's
                    ' GetDateTime throws.
                    _dateattended = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("datecertificated", i) Then
                If reader.IsDBNull(i) Then
                    _datecertificated = Nothing
                Else
                    ' Same DateTime read and null handling as the other date columns.
                    _datecertificated = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("datereminder", i) Then
                If reader.IsDBNull(i) Then
                    _datereminder = Nothing
                Else
                    ' Same DateTime read and null handling.
                    _datereminder = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("datum", i) Then
                If reader.IsDBNull(i) Then
                    _datum = Nothing
                Else
                    ' Same DateTime read and null handling.
                    _datum = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("editdate", i) Then
                If reader.IsDBNull(i) Then
                    _editdate = Nothing
                Else
                    ' Same DateTime read. The value is stored as the provider returns it, with no
                    ' conversion of its Kind.
                    _editdate = reader.GetDateTime(i)
                End If
            End If

            If colidx.TryGetValue("empno", i) Then
                If reader.IsDBNull(i) Then
                    _empno = Nothing
                Else
                    ' GetInt32 read. A NULL column becomes 0.
                    _empno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("notes", i) Then
                If reader.IsDBNull(i) Then
                    _notes = Nothing
                Else
                    ' Strings from the reader are not cut to 80 characters here, so a longer
                    ' stored value stays until the setter is used.
                    _notes = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("qualificationno", i) Then
                If reader.IsDBNull(i) Then
                    _qualificationno = Nothing
                Else
                    ' GetInt32 read. A NULL column becomes 0, the same as an unset field.
                    _qualificationno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("serverno", i) Then
                If reader.IsDBNull(i) Then
                    _serverno = Nothing
                Else
                    ' GetInt32 read with NULL mapped to 0.
                    _serverno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("statusno", i) Then
                If reader.IsDBNull(i) Then
                    _statusno = Nothing
                Else
                    ' GetInt32 read with NULL mapped to 0.
                    _statusno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("supervisorno", i) Then
                If reader.IsDBNull(i) Then
                    _supervisorno = Nothing
                Else
                    ' GetInt32 read with NULL mapped to 0.
                    _supervisorno = reader.GetInt32(i)
                End If
            End If

            If colidx.TryGetValue("totalcost", i) Then
                If reader.IsDBNull(i) Then
                    _totalcost = Nothing
                Else
                    ' Same one-sided cap as credits: only the upper bound applies.
                    _totalcost = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
                End If
            End If

            If colidx.TryGetValue("trainer", i) Then
                If reader.IsDBNull(i) Then
                    _trainer = Nothing
                Else
                    ' Not cut to 60 characters on read either.
                    _trainer = reader.GetString(i)
                End If
            End If

            If colidx.TryGetValue("useredit", i) Then
                If reader.IsDBNull(i) Then
                    _useredit = Nothing
                Else
                    ' Last column read. If a Get call throws partway through, the fields read
                    ' before it keep their new values.
                    _useredit = reader.GetInt32(i)
                End If
            End If

        End Sub

    End Class 'Emp_Training
End Namespace
