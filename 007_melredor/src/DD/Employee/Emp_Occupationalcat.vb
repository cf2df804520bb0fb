' Maps one row of the EMP_OCCUPATIONALCAT table onto an object with eight column properties,
' following the same pattern as Emp_Notes. Setters filter values through PropertyModify and report
' real changes with PropertyHasChanged. The dictionary and reader loaders, and _ToDictionary, work
' on the backing fields directly. The Decimal points column is bounded by the precision 11, scale
' 2 limits from Main, but the setter, _FromSQLReader and _FromDictionary each apply those limits
' differently.
Namespace DD.Employee
<Serializable(), System.Runtime.Serialization.DataContract()> Public Class Emp_Occupationalcat : Inherits DDbase


    ''' <summary>
    ''' Standard AppCore __table override
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            ' Table name matching the column names used as keys throughout this class.
            Return "EMP_OCCUPATIONALCAT"
        End Get
    End Property

    ''' <summary>
    ''' Standard primary key override
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Me.occupationalno
        End Get
        Set(value As Object)
            ' CInt turns Nothing into 0, rounds 3.5 to 4 under banker's rounding, and throws on
            ' non-numeric text; the result then goes through the occupationalno setter.
            Me.occupationalno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Standard primary key column name
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "occupationalno"
        End Get
    End Property
    ' Nice Id
    Public ReadOnly Property occupationalno_NiceID() As String
        Get
            ' The key as plain digits, for example 7 gives "7".
            Return Me.occupationalno.ToString
        End Get
    End Property


    Private _occupationalno As Integer
    ''' <summary>
    ''' Primary Key.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property occupationalno() As Integer
        Get
            Return _occupationalno
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
            ' The value returned by PropertyModify is what gets compared, so the stored key may
            ' differ from what the caller passed.
            value = Me.PropertyModify("occupationalno", value)
            ' An unchanged key produces no PropertyHasChanged call.
            If _occupationalno <> value Then
                cv = True
            End If

            If cv Then
                _occupationalno = value
                Me.PropertyHasChanged("occupationalno")
            End If
        End Set
    End Property

    Private _branchno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As Integer
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
            value = Me.PropertyModify("branchno", value)
    
            If _branchno <> value Then
                cv = True
            End If

            If cv Then
                _branchno = value
                Me.PropertyHasChanged("branchno")
            End If
        End Set
    End Property


    Private _category As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property category() As String
        Get
            Return _category
        End Get
        Set(ByVal value As String)
            Dim cv As Boolean = False
            If Not value Is Nothing Then
                ' Category text is cut to 80 characters before PropertyModify, and the cut alone
                ' marks a change even if the shortened text equals the stored one.
                If value.Length > 80 Then
                    value = value.Substring(0, 80)
                    cv = True
                End If
            End If

            value = Me.PropertyModify("category", value)
            ' Null-aware comparison: Nothing over Nothing is no change, and other text is compared
            ' ordinally and case-sensitively.
            If value Is Nothing Then
                If Not _category Is Nothing Then
                    cv = True
                End If
            ElseIf Not value.Equals(_category) Then
                cv = True
            End If

            If cv Then
                _category = value
                Me.PropertyHasChanged("category")
            End If
        End Set
    End Property


    Private _editdate As Date?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property editdate() As Date?
        Get
            Return _editdate
        End Get
        Set(ByVal value As Date?)
            Dim cv As Boolean = False
            value = Me.PropertyModify("editdate", value)
            ' A cleared date over a set one, or any different DateTime down to the tick, counts as
            ' a change.
            If Not value.HasValue Then
                If _editdate.HasValue Then
                    cv = True
                End If
            ElseIf Not value.Equals(_editdate) Then
                cv = True
            End If

            If cv Then
                _editdate = value
                Me.PropertyHasChanged("editdate")
            End If
        End Set
    End Property


    Private _nota As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim cv As Boolean = False
            If Not value Is Nothing Then
                ' The limit here is 255 characters, larger than category's 80; for example, a
                ' 300-character note keeps its first 255.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    cv = True
                End If
            End If

            value = Me.PropertyModify("nota", value)
            If value Is Nothing Then
                If Not _nota Is Nothing Then
                    cv = True
                End If
            ElseIf Not value.Equals(_nota) Then
                cv = True
            End If

            If cv Then
                _nota = value
                Me.PropertyHasChanged("nota")
            End If
        End Set
    End Property


    Private _points As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property points() As Decimal
        Get
            Return _points
        End Get
        Set(ByVal value As Decimal)
            Dim cv As Boolean = False
            ' The upper clamp to Main's precision 11, scale 2 maximum runs only when there is no
            ' _ddx or its _loading flag is off, so a value assigned while _ddx is loading passes
            ' through unclamped.
            If value > Main.MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
                value = Main.MaxValuePrecisionScale(11, 2)
            End If
            ' The lower bound is checked the same way. Both checks run before PropertyModify, so
            ' PropertyModify sees the clamped value.
            If value < Main.MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
                value = Main.MinValuePrecisionScale(11, 2)
            End If
            value = Me.PropertyModify("points", value)
    
            ' Decimal compares by value, so assigning 1.50 over 1.5 counts as equal and raises no
            ' change.
            If _points <> value Then
                cv = True
            End If

            If cv Then
                _points = value
                Me.PropertyHasChanged("points")
            End If
        End Set
    End Property


    Private _serverno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
            ' Integer columns carry no range check; PropertyModify gets the caller's value
            ' unchanged.
            value = Me.PropertyModify("serverno", value)
    
            If _serverno <> value Then
                cv = True
            End If

            If cv Then
                _serverno = value
                Me.PropertyHasChanged("serverno")
            End If
        End Set
    End Property


    Private _useredit As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property useredit() As Integer
        Get
            Return _useredit
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
            value = Me.PropertyModify("useredit", value)
    
            If _useredit <> value Then
                cv = True
            End If

            If cv Then
                _useredit = value
                Me.PropertyHasChanged("useredit")
            End If
        End Set
    End Property


    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' Column name to type for the eight columns, with points listed as Decimal. The map is
        ' rebuilt on every call.
        Dim d As New Dictionary(Of String, Type)(8)
d("occupationalno") = GetType(Integer)
d("branchno") = GetType(Integer)
d("category") = GetType(String)
d("editdate") = GetType(Date?)
d("nota") = GetType(String)
d("points") = GetType(Decimal)
d("serverno") = GetType(Integer)
d("useredit") = GetType(Integer)
        Return d
    End Function
    Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Passes the _Fields map and the caller's dictionary to the base routine and returns its
        ' result as is.
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' _FromDictionary
    ''' </summary>
    ''' <param name="dict">Dictionary</param>
    ''' <param name="sanitize">If TRUE, the dictionary will be sanitized before attempting to load.</param>
    ''' <remarks>Best for MySQL or web-based applications</remarks>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' When sanitize is True, loading reads the returned dictionary; the caller's own
        ' dictionary variable is left pointing where it was.
        If sanitize Then
            dict = Emp_Occupationalcat._SanitizeDictionary(dict)
        End If

        ' Keys absent from dict leave their fields untouched, so a partial dictionary updates only
        ' the named columns.
        Dim v As Object = Nothing

        If dict.TryGetValue("occupationalno", v) Then
            ' DBNull becomes 0, Nothing or an empty date depending on the column's type. Every
            ' field is set directly, bypassing PropertyModify, the length cuts and
            ' PropertyHasChanged.
            If v Is DBNull.Value Then
                Me._occupationalno = 0
            Else
                Me._occupationalno = CType(v, Integer)
            End If
        End If

        If dict.TryGetValue("branchno", v) Then
            If v Is DBNull.Value Then
                Me._branchno = 0
            Else
                Me._branchno = CType(v, Integer)
            End If
        End If

        If dict.TryGetValue("category", v) Then
            If v Is DBNull.Value Then
                Me._category = Nothing
            Else
                Me._category = CType(v, String)
            End If
        End If

        If dict.TryGetValue("editdate", v) Then
            If v Is DBNull.Value Then
                Me._editdate = Nothing
            Else
                Me._editdate = CType(v, Date?)
            End If
        End If

        If dict.TryGetValue("nota", v) Then
            If v Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = CType(v, String)
            End If
        End If

        If dict.TryGetValue("points", v) Then
            If v Is DBNull.Value Then
                Me._points = 0
            Else
                ' No clamping here: a dictionary value outside the precision 11, scale 2 bounds is
                ' stored exactly as given, unlike the setter and _FromSQLReader.
                Me._points = CType(v, Decimal)
            End If
        End If

        If dict.TryGetValue("serverno", v) Then
            If v Is DBNull.Value Then
                Me._serverno = 0
            Else
                Me._serverno = CType(v, Integer)
            End If
        End If

        If dict.TryGetValue("useredit", v) Then
            If v Is DBNull.Value Then
                Me._useredit = 0
            Else
                Me._useredit = CType(v, Integer)
            End If
        End If

    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Capacity 8 matches the entries added. An empty editdate and empty strings are stored as
        ' Nothing rather than DBNull.Value, and _FromDictionary reads Nothing back as an empty
        ' value.
        Dim dict As New Dictionary(Of String, Object)(8)

        dict("occupationalno") = _occupationalno
        dict("branchno") = _branchno
        dict("category") = _category
        dict("editdate") = _editdate
        dict("nota") = _nota
        dict("points") = _points
        dict("serverno") = _serverno
        dict("useredit") = _useredit

        Return dict

    End Function

    ''' <summary>
    ''' _FromSQLReader
    ''' </summary>
    ''' <param name="reader">Datareader</param>
    ''' <param name="colidx">Column Indexes Dictionary</param>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' colidx supplies reader ordinals by column name; a column missing from it is skipped and
        ' its field keeps whatever it held before.
        Dim i As Integer = 0

        If colidx.TryGetValue("occupationalno", i) Then
            ' Null columns map to 0, Nothing or an empty date as in _FromDictionary. Non-null
            ' values use typed getters matching each field's type.
            If reader.IsDBNull(i) Then
                Me._occupationalno = 0
            Else
                Me._occupationalno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                Me._branchno = 0
            Else
                Me._branchno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("category", i) Then
            If reader.IsDBNull(i) Then
                Me._category = Nothing
            Else
                ' Text is stored at full length here; the 80-character cut on category applies
                ' only through the property.
                Me._category = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                Me._editdate = Nothing
            Else
                Me._editdate = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                Me._nota = Nothing
            Else
                Me._nota = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("points", i) Then
            If reader.IsDBNull(i) Then
                Me._points = 0
            Else
                ' Only the upper bound is applied on read. A value above
                ' Main.MaxValuePrecisionScale(11, 2) is cut down to it, while one below the
                ' minimum is kept as read.
                Me._points = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            End If
        End If

        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                Me._serverno = 0
            Else
                Me._serverno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                Me._useredit = 0
            Else
                ' This method reads only the reader's current row and never advances it.
                Me._useredit = reader.GetInt32(i)
            End If
        End If

    End Sub


End Class

End Namespace
