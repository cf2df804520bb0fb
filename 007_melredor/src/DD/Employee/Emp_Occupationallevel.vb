' Maps rows of the EMP_OCCUPATIONALLEVEL table onto an object keyed by the integer levelno, with
' branch, server, user, date, note, level-name and points fields. Values arrive three ways. The
' property setters cut text to column length, bound points, run PropertyModify and call
' PropertyHasChanged only on a real change. _FromDictionary and _FromSQLReader write the backing
' fields directly and skip those steps. _ToDictionary returns the raw fields under the same keys
' that _Fields lists with their types, and __table, __primarykey and __pkcolname name the table
' and its key column.
Imports System.Runtime.Serialization

Namespace DD.Employee

    <Serializable(), DataContract()> _
    Public Class Emp_Occupationallevel : Inherits DDbase
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "EMP_OCCUPATIONALLEVEL"
            End Get
        End Property

        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return levelno
            End Get
            Set(ByVal value As Object)
                levelno = value
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "levelno"
            End Get
        End Property
        ''' <summary>
        ''' Gives the key as text; for example, levelno 42 yields "42", and an unset key reads as
        ''' "0".
        ''' </summary>
        Public ReadOnly Property levelno_NiceID() As String
            Get
                Return Me.levelno.ToString()
            End Get
        End Property

        Private _levelno As Integer
        <DataMember()> _
        Public Overridable Property levelno() As Integer
            Get
                Return _levelno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' PropertyModify may replace the incoming value before the comparison, so the
                ' stored value is whatever it returns, not necessarily what the caller passed.
                value = PropertyModify("levelno", value)
                ' Only a value that differs from the stored one is written and reported through
                ' PropertyHasChanged; setting the same number again does nothing.
                If _levelno <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _levelno = value
                    PropertyHasChanged("levelno")
                End If
            End Set
        End Property
        Private _branchno As Integer
        <DataMember()> _
        Public Overridable Property branchno() As Integer
            Get
                Return _branchno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                value = PropertyModify("branchno", value)
                If _branchno <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        Private _editdate As Nullable(Of DateTime)
        <DataMember()> _
        Public Overridable Property editdate() As Nullable(Of DateTime)
            Get
                Return _editdate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim hasChanged As Boolean = False
                value = PropertyModify("editdate", value)
                ' A null value counts as a change only if a date is currently stored; a non-null
                ' value is compared with Equals, so going from no date to a date is also a change.
                If Not value.HasValue Then
                    If _editdate.HasValue Then
                        hasChanged = True
                    End If
                Else
                    If Not value.Equals(_editdate) Then
                        hasChanged = True
                    End If
                End If
                If hasChanged Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property
        Private _nota As String
        <DataMember()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' Text over 255 characters keeps only its first 255; for example, 300 characters
                ' become 255. The cut alone marks the property changed, so PropertyHasChanged
                ' fires even if the shortened text equals the stored text.
                If Not value Is Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255) : hasChanged = True
                    End If
                End If
                ' PropertyModify sees the already truncated text, and its result is stored without
                ' a second length check.
                value = PropertyModify("nota", value)
                If value Is Nothing Then
                    If Not _nota Is Nothing Then hasChanged = True
                Else
                    ' String.Equals compares ordinally and case-sensitively, so changing only the
                    ' letter case counts as a change.
                    If Not value.Equals(_nota) Then hasChanged = True
                End If
                If hasChanged Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property
        Private _occupationallevel As String
        <DataMember()> _
        Public Overridable Property occupationallevel() As String
            Get
                Return _occupationallevel
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If Not value Is Nothing Then
                    ' Same rule as nota with an 80-character limit: for example, 100 characters
                    ' become 80 and the property is reported changed.
                    If value.Length > 80 Then
                        value = value.Substring(0, 80) : hasChanged = True
                    End If
                End If
                value = PropertyModify("occupationallevel", value)
                If value Is Nothing Then
                    If Not _occupationallevel Is Nothing Then hasChanged = True
                Else
                    If Not value.Equals(_occupationallevel) Then hasChanged = True
                End If
                If hasChanged Then
                    _occupationallevel = value
                    PropertyHasChanged("occupationallevel")
                End If
            End Set
        End Property
        Private _points As Decimal
        <DataMember()> _
        Public Overridable Property points() As Decimal
            Get
                Return _points
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Values above the MaxValuePrecisionScale(11, 2) bound, or below the
                ' MinValuePrecisionScale(11, 2) bound, are pulled to that bound. The exception is
                ' while _ddx exists and its _loading flag is set, when out-of-range values are
                ' kept as given.
                If value > MaxValuePrecisionScale(11, 2) Then
                    If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
                        value = MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(11, 2) Then
                    If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
                        value = MinValuePrecisionScale(11, 2)
                    End If
                End If
                ' Clamping happens before PropertyModify, so the value it returns is compared and
                ' stored as is.
                value = PropertyModify("points", value)
                If _points <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _points = value
                    PropertyHasChanged("points")
                End If
            End Set
        End Property
        Private _serverno As Integer
        <DataMember()> _
        Public Overridable Property serverno() As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                value = PropertyModify("serverno", value)
                If _serverno <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property
        Private _useredit As Integer
        <DataMember()> _
        Public Overridable Property useredit() As Integer
            Get
                Return _useredit
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                value = PropertyModify("useredit", value)
                If _useredit <> value Then
                    hasChanged = True
                End If
                If hasChanged Then
                    _useredit = value
                    PropertyHasChanged("useredit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lists each persisted field with its .NET type, under the same keys used by the
        ''' dictionary and reader methods; a new dictionary is built on every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim _dict As New Dictionary(Of String, Type)(8)
            _dict.Add("levelno", GetType(Integer))
            _dict.Add("branchno", GetType(Integer))
            _dict.Add("editdate", GetType(Nullable(Of DateTime)))
            _dict.Add("nota", GetType(String))
            _dict.Add("occupationallevel", GetType(String))
            _dict.Add("points", GetType(Decimal))
            _dict.Add("serverno", GetType(Integer))
            _dict.Add("useredit", GetType(Integer))
            Return _dict
        End Function
        ''' <summary>
        ''' Hands the incoming dictionary and this class's field-type map to
        ''' DDbase.SanitizeDictionary and returns its result.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function
        ''' <summary>
        ''' Loads values straight into the backing fields, so none of the setters' truncation,
        ''' clamping, PropertyModify or PropertyHasChanged run. A key missing from the dictionary
        ''' leaves its field untouched; DBNull resets a field to its default, 0 for the numbers and
        ''' Nothing for the date and strings.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' When sanitize is set, the sanitized dictionary replaces the caller's for the rest of
            ' the method.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("levelno", o) Then
                If o Is DBNull.Value Then
                    _levelno = Nothing
                Else
                    ' The Object value is converted to Integer at run time; a value that cannot be
                    ' converted raises an exception partway through, leaving the fields before it
                    ' already loaded.
                    _levelno = o
                End If
            End If
            If dict.TryGetValue("branchno", o) Then
                If o Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = o
                End If
            End If
            If dict.TryGetValue("editdate", o) Then
                If o Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = CType(o, Nullable(Of DateTime))
                End If
            End If
            If dict.TryGetValue("nota", o) Then
                If o Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = o
                End If
            End If
            If dict.TryGetValue("occupationallevel", o) Then
                If o Is DBNull.Value Then
                    _occupationallevel = Nothing
                Else
                    _occupationallevel = o
                End If
            End If
            If dict.TryGetValue("points", o) Then
                If o Is DBNull.Value Then
                    _points = Nothing
                Else
                    ' No bound is applied here, unlike in the points setter and in _FromSQLReader.
                    _points = o
                End If
            End If
            If dict.TryGetValue("serverno", o) Then
                If o Is DBNull.Value Then
                    _serverno = Nothing
                Else
                    _serverno = o
                End If
            End If
            If dict.TryGetValue("useredit", o) Then
                If o Is DBNull.Value Then
                    _useredit = Nothing
                Else
                    _useredit = o
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns the backing fields as they are: a null editdate or string field is stored as
        ''' Nothing, not DBNull, and points appears without any clamping.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim _dict As New Dictionary(Of String, Object)(8)
            _dict.Add("levelno", _levelno)
            _dict.Add("branchno", _branchno)
            _dict.Add("editdate", _editdate)
            _dict.Add("nota", _nota)
            _dict.Add("occupationallevel", _occupationallevel)
            _dict.Add("points", _points)
            _dict.Add("serverno", _serverno)
            _dict.Add("useredit", _useredit)
            Return _dict
        End Function
        ''' <summary>
        ''' colidx maps a column name to its ordinal in the reader; columns not in the map are
        ''' skipped and their fields kept. Like _FromDictionary, it writes backing fields directly,
        ''' and each typed getter expects the column to hold that exact type.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("levelno", i) Then
                If reader.IsDBNull(i) Then
                    _levelno = Nothing
                Else
                    _levelno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("editdate", i) Then
                If reader.IsDBNull(i) Then
                    _editdate = Nothing
                Else
                    _editdate = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("nota", i) Then
                If reader.IsDBNull(i) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("occupationallevel", i) Then
                If reader.IsDBNull(i) Then
                    _occupationallevel = Nothing
                Else
                    _occupationallevel = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("points", i) Then
                If reader.IsDBNull(i) Then
                    _points = Nothing
                Else
                    ' Only the upper bound is applied here, via Math.Min and regardless of loading
                    ' state; a value below MinValuePrecisionScale(11, 2) is kept.
                    _points = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
                End If
            End If
            If colidx.TryGetValue("serverno", i) Then
                If reader.IsDBNull(i) Then
                    _serverno = Nothing
                Else
                    _serverno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("useredit", i) Then
                If reader.IsDBNull(i) Then
                    _useredit = Nothing
                Else
                    _useredit = reader.GetInt32(i)
                End If
            End If
        End Sub

    End Class

End Namespace
