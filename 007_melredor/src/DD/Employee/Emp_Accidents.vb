' Maps rows of the EMP_ACCIDENTS table, keyed by accidentno, to an object that holds an accident's
' dates, amount, notes, reference numbers and the employee, branch, server and editing-user
' numbers. Each property setter trims or clamps its value, passes it through PropertyModify, and
' calls PropertyHasChanged only when the stored value actually differs. _FromDictionary and
' _FromSQLReader fill the backing fields directly, skipping every setter check except the amount
' cap applied while reading. _ToDictionary reads the same fields back out under the keys that
' _Fields lists. A column missing from the dictionary or reader leaves its field unchanged, and a
' database null becomes the type's default.
Imports System.Runtime.Serialization
Imports BackendServiceClient
Imports System.Data.SqlClient

Namespace DD.Employee

    <Serializable()>
    <DataContract()>
    Public Class Emp_Accidents
        Inherits DDbase

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_ACCIDENTS"
            End Get
        End Property

        <IgnoreDataMember>
        Public Overrides Property __primarykey() As Object
            Get
                Return accidentno
            End Get
            Set(ByVal value As Object)
                ' Routes through the accidentno setter so key assignment is tracked like any
                ' other; a boxed value that cannot convert to Integer throws at run time.
                accidentno = value
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "accidentno"
            End Get
        End Property

        Public ReadOnly Property accidentno_NiceID() As String
            Get
                Return accidentno.ToString
            End Get
        End Property

        Private _accidentno As Integer
        <DataMember()>
        Public Overridable Property accidentno As Integer
            Get
                Return _accidentno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                ' PropertyModify's result is what gets compared and stored, so an equal value
                ' produces no change notification.
                value = PropertyModify("accidentno", value)
                If _accidentno <> value Then
                    changed = True
                End If
                If changed Then
                    _accidentno = value
                    PropertyHasChanged("accidentno")
                End If
            End Set
        End Property

        Private _accidentdate As Date?
        <DataMember()>
        Public Overridable Property accidentdate As Date?
            Get
                Return _accidentdate
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                value = PropertyModify("accidentdate", value)
                ' A null date is handled on its own branch: clearing an already empty date is no
                ' change, and clearing a set date is one.
                If Not value.HasValue Then
                    If _accidentdate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_accidentdate) Then
                    changed = True
                End If
                If changed Then
                    _accidentdate = value
                    PropertyHasChanged("accidentdate")
                End If
            End Set
        End Property

        Private _amount As Decimal
        <DataMember()>
        Public Overridable Property amount As Decimal
            Get
                Return _amount
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Values beyond the bound that MaxValuePrecisionScale gives for precision 12 and
                ' scale 2 are clamped, but only when no _ddx is attached or it is not in its
                ' _loading state; while loading, an out-of-range value passes through unchanged.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                ' The lower bound follows the same rule as the upper one, using
                ' MinValuePrecisionScale for the same precision and scale.
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                ' Clamping happens before PropertyModify, so PropertyModify always receives an
                ' in-range amount unless _ddx is loading.
                value = PropertyModify("amount", value)
                If _amount <> value Then
                    changed = True
                End If
                If changed Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If
            End Set
        End Property

        Private _branchno As Integer
        <DataMember()>
        Public Overridable Property branchno As Integer
            Get
                Return _branchno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("branchno", value)
                If _branchno <> value Then
                    changed = True
                End If
                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        Private _editdate As Date?
        <DataMember()>
        Public Overridable Property editdate As Date?
            Get
                Return _editdate
            End Get
            Set(value As Date?)
                ' Same null-aware comparison as accidentdate, so repeated assignment of an equal
                ' edit date triggers nothing.
                Dim changed As Boolean = False
                value = PropertyModify("editdate", value)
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

        Private _empno As Integer
        <DataMember()>
        Public Overridable Property empno As Integer
            Get
                Return _empno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("empno", value)
                If _empno <> value Then
                    changed = True
                End If
                If changed Then
                    _empno = value
                    PropertyHasChanged("empno")
                End If
            End Set
        End Property

        Private _nota As String
        <DataMember()>
        Public Overridable Property nota As String
            Get
                Return _nota
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Notes longer than 255 characters are cut to their first 255 before
                ' PropertyModify runs; a 300-character note keeps 255.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("nota", value)
                If value Is Nothing Then
                    If Not _nota Is Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_nota) Then
                    changed = True
                End If
                If changed Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property

        Private _policeno As String
        <DataMember()>
        Public Overridable Property policeno As String
            Get
                Return _policeno
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Police numbers are limited to 100 characters, which is shorter than the notes
                ' and registration limits.
                If Not value Is Nothing AndAlso value.Length > 100 Then
                    value = value.Substring(0, 100)
                    changed = True
                End If
                value = PropertyModify("policeno", value)
                ' Separate null branch because Equals cannot be called on Nothing; setting Nothing
                ' over Nothing leaves the field and the tracking untouched.
                If value Is Nothing Then
                    If Not _policeno Is Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_policeno) Then
                    changed = True
                End If
                If changed Then
                    _policeno = value
                    PropertyHasChanged("policeno")
                End If
            End Set
        End Property

        Private _registrationno As String
        <DataMember()>
        Public Overridable Property registrationno As String
            Get
                Return _registrationno
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Registration numbers share the 255-character limit of the notes field.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("registrationno", value)
                If value Is Nothing Then
                    If Not _registrationno Is Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_registrationno) Then
                    changed = True
                End If
                If changed Then
                    _registrationno = value
                    PropertyHasChanged("registrationno")
                End If
            End Set
        End Property

        Private _serverno As Integer
        <DataMember()>
        Public Overridable Property serverno As Integer
            Get
                Return _serverno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("serverno", value)
                If _serverno <> value Then
                    changed = True
                End If
                If changed Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property

        Private _useredit As Integer
        <DataMember()>
        Public Overridable Property useredit As Integer
            Get
                Return _useredit
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False
                value = PropertyModify("useredit", value)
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
        ''' Column-to-type map used by SanitizeDictionary; it holds the same eleven names used by
        ''' _FromDictionary, _ToDictionary and _FromSQLReader, so adding a column means adding it in
        ''' all four.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(11)
            fields("accidentno") = GetType(Integer)
            fields("accidentdate") = GetType(Date?)
            fields("amount") = GetType(Decimal)
            fields("branchno") = GetType(Integer)
            fields("editdate") = GetType(Date?)
            fields("empno") = GetType(Integer)
            fields("nota") = GetType(String)
            fields("policeno") = GetType(String)
            fields("registrationno") = GetType(String)
            fields("serverno") = GetType(Integer)
            fields("useredit") = GetType(Integer)
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Writes backing fields directly, so no PropertyModify, clamping, truncation or
        ''' PropertyHasChanged applies to values loaded this way; passing sanitize True first
        ''' filters the input through _SanitizeDictionary.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            ' value is reused for each key; TryGetValue overwrites it on success, so a stale value
            ' is never read for a missing key.
            Dim value As Object = Nothing
            If dict.TryGetValue("accidentno", value) Then
                If value Is DBNull.Value Then
                    ' DBNull maps to Nothing, which stores 0 in an Integer field, so a null key
                    ' reads back as 0.
                    _accidentno = Nothing
                Else
                    _accidentno = CType(value, Integer)
                End If
            End If
            If dict.TryGetValue("accidentdate", value) Then
                If value Is DBNull.Value Then
                    ' For a nullable date, Nothing leaves the field without a value instead of a
                    ' default date.
                    _accidentdate = Nothing
                Else
                    ' CType from Object performs a run-time conversion, so a value that is not a
                    ' date or convertible to one throws here.
                    _accidentdate = CType(value, Date?)
                End If
            End If
            If dict.TryGetValue("amount", value) Then
                If value Is DBNull.Value Then
                    ' A null amount becomes 0 and, unlike the setter, skips the precision bounds.
                    _amount = Nothing
                Else
                    _amount = CType(value, Decimal)
                End If
            End If
            If dict.TryGetValue("branchno", value) Then
                If value Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = CType(value, Integer)
                End If
            End If
            If dict.TryGetValue("editdate", value) Then
                If value Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = CType(value, Date?)
                End If
            End If
            If dict.TryGetValue("empno", value) Then
                If value Is DBNull.Value Then
                    _empno = Nothing
                Else
                    _empno = CType(value, Integer)
                End If
            End If
            If dict.TryGetValue("nota", value) Then
                If value Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CType(value, String)
                End If
            End If
            If dict.TryGetValue("policeno", value) Then
                If value Is DBNull.Value Then
                    _policeno = Nothing
                Else
                    _policeno = CType(value, String)
                End If
            End If
            If dict.TryGetValue("registrationno", value) Then
                If value Is DBNull.Value Then
                    _registrationno = Nothing
                Else
                    _registrationno = CType(value, String)
                End If
            End If
            If dict.TryGetValue("serverno", value) Then
                If value Is DBNull.Value Then
                    _serverno = Nothing
                Else
                    _serverno = CType(value, Integer)
                End If
            End If
            If dict.TryGetValue("useredit", value) Then
                If value Is DBNull.Value Then
                    _useredit = Nothing
                Else
                    _useredit = CType(value, Integer)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Values are boxed from the backing fields; a date with no value boxes to Nothing, while
        ''' null integers and amount come out as 0.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(11)
            dict("accidentno") = _accidentno
            dict("accidentdate") = _accidentdate
            dict("amount") = _amount
            dict("branchno") = _branchno
            dict("editdate") = _editdate
            dict("empno") = _empno
            dict("nota") = _nota
            dict("policeno") = _policeno
            dict("registrationno") = _registrationno
            dict("serverno") = _serverno
            dict("useredit") = _useredit
            Return dict
        End Function

        ''' <summary>
        ''' colidx gives each column's ordinal in reader; columns the query did not select are
        ''' skipped and keep their current values.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("accidentno", idx) Then
                If reader.IsDBNull(idx) Then
                    _accidentno = Nothing
                Else
                    ' GetInt32 expects the column to hold a 32-bit integer and throws if the
                    ' stored type differs.
                    _accidentno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("accidentdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _accidentdate = Nothing
                Else
                    ' GetDateTime returns a non-null date because the null case was already
                    ' handled by IsDBNull.
                    _accidentdate = CType(reader.GetDateTime(idx), Date?)
                End If
            End If
            If colidx.TryGetValue("amount", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount = Nothing
                Else
                    ' A stored amount above the 12,2 maximum is capped with Math.Min; this applies
                    ' regardless of the _ddx loading state that governs the setter.
                    _amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("branchno", idx) Then
                If reader.IsDBNull(idx) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("editdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _editdate = Nothing
                Else
                    _editdate = CType(reader.GetDateTime(idx), Date?)
                End If
            End If
            If colidx.TryGetValue("empno", idx) Then
                If reader.IsDBNull(idx) Then
                    _empno = Nothing
                Else
                    _empno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("nota", idx) Then
                If reader.IsDBNull(idx) Then
                    _nota = Nothing
                Else
                    ' The text columns are read as stored, without the length limits the setters
                    ' enforce.
                    _nota = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("policeno", idx) Then
                If reader.IsDBNull(idx) Then
                    _policeno = Nothing
                Else
                    _policeno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("registrationno", idx) Then
                If reader.IsDBNull(idx) Then
                    _registrationno = Nothing
                Else
                    _registrationno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("serverno", idx) Then
                If reader.IsDBNull(idx) Then
                    _serverno = Nothing
                Else
                    ' serverno and useredit are plain integers with no range check on this path or
                    ' in their setters beyond PropertyModify.
                    _serverno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("useredit", idx) Then
                If reader.IsDBNull(idx) Then
                    _useredit = Nothing
                Else
                    _useredit = reader.GetInt32(idx)
                End If
            End If
        End Sub

    End Class

End Namespace
