' Maps one row of the GL_SUMMARY_MONTH table to an object with an integer key column,
' glsummarymonth_no, plus integer number columns, two decimal amounts and several nullable dates.
' Each public setter passes the new value through PropertyModify, stores it only when it differs
' from the current one, and then calls PropertyHasChanged, so change tracking sees only real
' edits. Loading from a dictionary or a data reader writes the backing fields directly and raises
' no change notification. _ToDictionary exports the backing fields under the same column names. A
' shared name-to-type map describes the columns so dictionaries can be sanitized before they are
' loaded.
Namespace DD.GL
<Serializable>
<System.Runtime.Serialization.DataContract()>
Public Class Gl_Summary_Month
    Inherits DDbase


#Region " base methods "

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "GL_SUMMARY_MONTH"
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes through the glsummarymonth_no property rather than its field, so setting
    ''' the key runs PropertyModify and raises PropertyHasChanged when the key changes. CInt rounds
    ''' halves to even, so 2.5 becomes 2 and 3.5 becomes 4. A value CInt cannot convert throws
    ''' InvalidCastException.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return glsummarymonth_no
        End Get
        Set(value As Object)
            glsummarymonth_no = CInt(value)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' This is the same string used as this column's key in _Fields, _ToDictionary and both
            ' loaders.
            Return "glsummarymonth_no"
        End Get
    End Property


#End Region

#Region " Column Helper Properties "

    ''' <summary>
    ''' Gives the key as plain text; a row whose key was never set shows "0", the Integer default.
    ''' </summary>
    Public ReadOnly Property glsummarymonth_no_NiceID As String
        Get
            Return glsummarymonth_no.ToString
        End Get
    End Property


#End Region

#Region " Column Properties "


    ''' <summary>
    ''' PropertyModify runs before the comparison, so its return value is what gets compared and
    ''' stored. Assigning the value already held raises no PropertyHasChanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property glsummarymonth_no As Integer
        Get
            Return _glsummarymonth_no
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            value = PropertyModify("glsummarymonth_no", value)
            If _glsummarymonth_no <> value Then
                dirty = True
            End If
            If dirty Then
                _glsummarymonth_no = value
                PropertyHasChanged("glsummarymonth_no")
            End If
        End Set
    End Property
    Private _glsummarymonth_no As Integer

    ''' <summary>
    ''' Follows the same pattern as the key: modify, compare, then store and notify only when the
    ''' value differs.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property accountno As Integer
        Get
            Return _accountno
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            value = PropertyModify("accountno", value)
            If _accountno <> value Then
                dirty = True
            End If
            If dirty Then
                _accountno = value
                PropertyHasChanged("accountno")
            End If
        End Set
    End Property
    Private _accountno As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property debit As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim dirty As Boolean = False
            ' Values outside the range for a 14-digit, 2-decimal column are clamped to the nearer
            ' limit, except while _ddx reports _loading, when the value is kept as given. For
            ' example, with no _ddx attached, any value above the upper limit is stored as exactly
            ' Main.MaxValuePrecisionScale(14, 2).
            If value > Main.MaxValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(14, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(14, 2)
                End If
            End If
            ' Clamping happens before PropertyModify, so the hook sees the bounded value, and the
            ' hook's own result is not checked against the limits again.
            value = PropertyModify("debit", value)
            If _debit <> value Then
                dirty = True
            End If
            If dirty Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    Private _debit As Decimal

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property credit As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim dirty As Boolean = False
            ' Credit is bounded the same way as debit, with the same exemption while _ddx is
            ' loading.
            If value > Main.MaxValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(14, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(14, 2)
                End If
            End If
            ' PropertyModify runs whether or not _ddx is loading; only the clamping above is
            ' skipped during loading.
            value = PropertyModify("credit", value)
            If _credit <> value Then
                dirty = True
            End If
            If dirty Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    Private _credit As Decimal

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property gldate As Date?
        Get
            Return _gldate
        End Get
        Set(value As Date?)
            Dim dirty As Boolean = False
            value = PropertyModify("gldate", value)
            ' A null new value is handled separately, so Equals is reached only for a non-null
            ' value. Clearing a date that is already empty is not a change. Equals compares the
            ' full date and time, so the same day at a different time counts as changed.
            If value Is Nothing Then
                If _gldate IsNot Nothing Then
                    dirty = True
                End If
            ElseIf Not value.Equals(_gldate) Then
                dirty = True
            End If
            If dirty Then
                _gldate = value
                PropertyHasChanged("gldate")
            End If
        End Set
    End Property
    Private _gldate As Date?

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property gldate_min As Date?
        Get
            Return _gldate_min
        End Get
        Set(value As Date?)
            Dim dirty As Boolean = False
            ' Uses the same null-aware comparison as gldate, so setting Nothing over Nothing
            ' raises no notification.
            value = PropertyModify("gldate_min", value)
            If value Is Nothing Then
                If _gldate_min IsNot Nothing Then
                    dirty = True
                End If
            ElseIf Not value.Equals(_gldate_min) Then
                dirty = True
            End If
            If dirty Then
                _gldate_min = value
                PropertyHasChanged("gldate_min")
            End If
        End Set
    End Property
    Private _gldate_min As Date?

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property gldate_max As Date?
        Get
            Return _gldate_max
        End Get
        Set(value As Date?)
            Dim dirty As Boolean = False
            value = PropertyModify("gldate_max", value)
            If value Is Nothing Then
                If _gldate_max IsNot Nothing Then
                    dirty = True
                End If
            ElseIf Not value.Equals(_gldate_max) Then
                dirty = True
            End If
            If dirty Then
                _gldate_max = value
                PropertyHasChanged("gldate_max")
            End If
        End Set
    End Property
    Private _gldate_max As Date?

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property year_ As Integer
        Get
            Return _year_
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            value = PropertyModify("year_", value)
            If _year_ <> value Then
                dirty = True
            End If
            If dirty Then
                _year_ = value
                PropertyHasChanged("year_")
            End If
        End Set
    End Property
    Private _year_ As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property month_ As Integer
        Get
            Return _month_
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            ' The setter applies no range check, so any integer that differs from the current one
            ' is stored and reported.
            value = PropertyModify("month_", value)
            If _month_ <> value Then
                dirty = True
            End If
            If dirty Then
                _month_ = value
                PropertyHasChanged("month_")
            End If
        End Set
    End Property
    Private _month_ As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property last_modified As Date?
        Get
            Return _last_modified
        End Get
        Set(value As Date?)
            Dim dirty As Boolean = False
            ' This column is set like any other here; nothing in this class stamps it
            ' automatically.
            value = PropertyModify("last_modified", value)
            If value Is Nothing Then
                If _last_modified IsNot Nothing Then
                    dirty = True
                End If
            ElseIf Not value.Equals(_last_modified) Then
                dirty = True
            End If
            If dirty Then
                _last_modified = value
                PropertyHasChanged("last_modified")
            End If
        End Set
    End Property
    Private _last_modified As Date?

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property branchno As Integer
        Get
            Return _branchno
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            value = PropertyModify("branchno", value)
            If _branchno <> value Then
                dirty = True
            End If
            If dirty Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _branchno As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property projectno As Integer
        Get
            Return _projectno
        End Get
        Set(value As Integer)
            Dim dirty As Boolean = False
            value = PropertyModify("projectno", value)
            If _projectno <> value Then
                dirty = True
            End If
            If dirty Then
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property
    Private _projectno As Integer


#End Region

#Region " Serialized DB Fields and Methods "

    ''' <summary>
    ''' The map is built fresh on each call. Its 12 entries match the columns handled by both
    ''' loaders and _ToDictionary, and the initial capacity of 12 avoids resizing. Adding the same
    ''' name twice would make Add throw ArgumentException.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim types As New Dictionary(Of String, Type)(12)
        types.Add("glsummarymonth_no", GetType(Integer))
        types.Add("accountno", GetType(Integer))
        types.Add("debit", GetType(Decimal))
        types.Add("credit", GetType(Decimal))
        types.Add("gldate", GetType(Date?))
        types.Add("gldate_min", GetType(Date?))
        types.Add("gldate_max", GetType(Date?))
        types.Add("year_", GetType(Integer))
        types.Add("month_", GetType(Integer))
        types.Add("last_modified", GetType(Date?))
        types.Add("branchno", GetType(Integer))
        types.Add("projectno", GetType(Integer))
        Return types
    End Function

    ''' <summary>
    ''' Passes this class's column map to the base SanitizeDictionary. When _FromDictionary is
    ''' called with sanitize set, the result replaces the caller's dictionary.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, so PropertyModify, amount clamping and PropertyHasChanged do
    ''' not run. A key missing from dict leaves that field unchanged. DBNull resets the field to its
    ''' default: 0 for numbers and Nothing for dates.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim value As Object = Nothing
        If dict.TryGetValue("glsummarymonth_no", value) Then
            ' The Object value is converted late-bound to the field's type, so a value that cannot
            ' convert throws at run time rather than being skipped.
            If value Is DBNull.Value Then _glsummarymonth_no = Nothing Else _glsummarymonth_no = value
        End If
        If dict.TryGetValue("accountno", value) Then
            If value Is DBNull.Value Then _accountno = Nothing Else _accountno = value
        End If
        If dict.TryGetValue("debit", value) Then
            If value Is DBNull.Value Then _debit = Nothing Else _debit = value
        End If
        If dict.TryGetValue("credit", value) Then
            If value Is DBNull.Value Then _credit = Nothing Else _credit = value
        End If
        If dict.TryGetValue("gldate", value) Then
            If value Is DBNull.Value Then _gldate = Nothing Else _gldate = value
        End If
        If dict.TryGetValue("gldate_min", value) Then
            If value Is DBNull.Value Then _gldate_min = Nothing Else _gldate_min = value
        End If
        If dict.TryGetValue("gldate_max", value) Then
            If value Is DBNull.Value Then _gldate_max = Nothing Else _gldate_max = value
        End If
        If dict.TryGetValue("year_", value) Then
            If value Is DBNull.Value Then _year_ = Nothing Else _year_ = value
        End If
        If dict.TryGetValue("month_", value) Then
            If value Is DBNull.Value Then _month_ = Nothing Else _month_ = value
        End If
        If dict.TryGetValue("last_modified", value) Then
            If value Is DBNull.Value Then _last_modified = Nothing Else _last_modified = value
        End If
        If dict.TryGetValue("branchno", value) Then
            If value Is DBNull.Value Then _branchno = Nothing Else _branchno = value
        End If
        If dict.TryGetValue("projectno", value) Then
            If value Is DBNull.Value Then _projectno = Nothing Else _projectno = value
        End If
    End Sub

    ''' <summary>
    ''' Keys follow _Fields, so the output can be passed back to _FromDictionary. An empty date is
    ''' boxed as Nothing rather than DBNull, and _FromDictionary still turns that back into Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(12)
        dict.Add("glsummarymonth_no", _glsummarymonth_no)
        dict.Add("accountno", _accountno)
        dict.Add("debit", _debit)
        dict.Add("credit", _credit)
        dict.Add("gldate", _gldate)
        dict.Add("gldate_min", _gldate_min)
        dict.Add("gldate_max", _gldate_max)
        dict.Add("year_", _year_)
        dict.Add("month_", _month_)
        dict.Add("last_modified", _last_modified)
        dict.Add("branchno", _branchno)
        dict.Add("projectno", _projectno)
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read and the other fields keep their current values. Each typed getter expects its column to
    ''' hold the matching type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("glsummarymonth_no", idx) Then
            If reader.IsDBNull(idx) Then _glsummarymonth_no = Nothing Else _glsummarymonth_no = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("accountno", idx) Then
            If reader.IsDBNull(idx) Then _accountno = Nothing Else _accountno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("debit", idx) Then
            ' Amounts read from the database are capped with Math.Min at the same upper limit the
            ' setter uses, whatever the loading state of _ddx.
            If reader.IsDBNull(idx) Then _debit = Nothing Else _debit = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(14, 2))
        End If
        If colidx.TryGetValue("credit", idx) Then
            If reader.IsDBNull(idx) Then _credit = Nothing Else _credit = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(14, 2))
        End If
        If colidx.TryGetValue("gldate", idx) Then
            ' GetDateTime fills the nullable field; a DBNull column leaves it Nothing.
            If reader.IsDBNull(idx) Then _gldate = Nothing Else _gldate = reader.GetDateTime(idx)
        End If
        If colidx.TryGetValue("gldate_min", idx) Then
            If reader.IsDBNull(idx) Then _gldate_min = Nothing Else _gldate_min = reader.GetDateTime(idx)
        End If
        If colidx.TryGetValue("gldate_max", idx) Then
            If reader.IsDBNull(idx) Then _gldate_max = Nothing Else _gldate_max = reader.GetDateTime(idx)
        End If
        If colidx.TryGetValue("year_", idx) Then
            If reader.IsDBNull(idx) Then _year_ = Nothing Else _year_ = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("month_", idx) Then
            If reader.IsDBNull(idx) Then _month_ = Nothing Else _month_ = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("last_modified", idx) Then
            If reader.IsDBNull(idx) Then _last_modified = Nothing Else _last_modified = reader.GetDateTime(idx)
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then _branchno = Nothing Else _branchno = reader.GetInt32(idx)
        End If
        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then _projectno = Nothing Else _projectno = reader.GetInt32(idx)
        End If
    End Sub

#End Region

#Region " Constructors "


#End Region


End Class
End Namespace
