' Maps one row of the EMP_NOTES table onto an object with nine column properties. Each property
' setter passes the incoming value through PropertyModify, compares the result with the stored
' field, and only on a difference stores it and calls PropertyHasChanged. Loading works the other
' way: _FromDictionary and _FromSQLReader write the backing fields directly, so they skip the
' setters, their length cuts and their change notifications. _ToDictionary reads the same fields
' back out under the same column names, and _Fields supplies the column types used when a caller
' asks for a sanitised load.
Namespace DD.Employee
<Serializable(), System.Runtime.Serialization.DataContract()> Public Class Emp_Notes : Inherits DDbase


    ''' <summary>
    ''' Standard AppCore __table override
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            ' Name of the table whose columns the field names in this class mirror; _ToDictionary
            ' and the loaders use those same names as keys.
            Return "EMP_NOTES"
        End Get
    End Property

    ''' <summary>
    ''' Standard primary key override
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            ' Reads and writes of the key go through empnoteno, so they share its PropertyModify
            ' step and change tracking.
            Return Me.empnoteno
        End Get
        Set(value As Object)
            ' CInt converts the incoming object. Nothing becomes 0, a Double such as 2.5 rounds to
            ' 2 under banker's rounding, and a non-numeric string throws.
            Me.empnoteno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Standard primary key column name
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "empnoteno"
        End Get
    End Property
    ' Nice Id
    Public ReadOnly Property empnoteno_NiceID() As String
        Get
            ' The key rendered as plain digits, for example 42 gives "42", with no padding or
            ' prefix.
            Return Me.empnoteno.ToString
        End Get
    End Property


    Private _empnoteno As Integer
    ''' <summary>
    ''' Primary Key.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empnoteno() As Integer
        Get
            Return _empnoteno
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
            ' Whatever PropertyModify returns, not the caller's original value, is what gets
            ' compared and stored below.
            value = Me.PropertyModify("empnoteno", value)
            ' Assigning the number already held leaves the field untouched and raises no
            ' PropertyHasChanged call.
            If _empnoteno <> value Then
                cv = True
            End If

            If cv Then
                _empnoteno = value
                Me.PropertyHasChanged("empnoteno")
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
            ' Same pattern as empnoteno: filter through PropertyModify, then store and notify only
            ' when the number differs.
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


    Private _bywhom As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property bywhom() As String
        Get
            Return _bywhom
        End Get
        Set(ByVal value As String)
            Dim cv As Boolean = False
            If Not value Is Nothing Then
                ' Text longer than 50 characters is cut to its first 50 before PropertyModify sees
                ' it, and cv is set at once, so a cut value is stored and announced even if it
                ' equals the current one. For example, a 60-character name keeps characters 0 to
                ' 49.
                If value.Length > 50 Then
                    value = value.Substring(0, 50)
                    cv = True
                End If
            End If

            value = Me.PropertyModify("bywhom", value)
            ' Nothing over Nothing counts as unchanged, and Nothing over text counts as a change.
            ' Non-null text is compared with String.Equals, which is ordinal and case-sensitive,
            ' so "ann" replacing "Ann" is a change.
            If value Is Nothing Then
                If Not _bywhom Is Nothing Then
                    cv = True
                End If
            ElseIf Not value.Equals(_bywhom) Then
                cv = True
            End If

            If cv Then
                _bywhom = value
                Me.PropertyHasChanged("bywhom")
            End If
        End Set
    End Property


    Private _datum As Date?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property datum() As Date?
        Get
            Return _datum
        End Get
        Set(ByVal value As Date?)
            Dim cv As Boolean = False
            value = Me.PropertyModify("datum", value)
            ' A cleared date over a set one is a change; cleared over cleared is not. Otherwise
            ' Nullable Equals compares the full DateTime including the time of day, so the same
            ' day at another time still counts as changed.
            If Not value.HasValue Then
                If _datum.HasValue Then
                    cv = True
                End If
            ElseIf Not value.Equals(_datum) Then
                cv = True
            End If

            If cv Then
                _datum = value
                Me.PropertyHasChanged("datum")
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
            ' Same null-aware comparison as datum, applied to the edit timestamp.
            value = Me.PropertyModify("editdate", value)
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


    Private _empno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empno() As Integer
        Get
            Return _empno
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
            ' Integer columns have no range check; any Int32 passes straight to PropertyModify.
            value = Me.PropertyModify("empno", value)
    
            If _empno <> value Then
                cv = True
            End If

            If cv Then
                _empno = value
                Me.PropertyHasChanged("empno")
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
                ' This column is cut at 80 characters, so a 100-character note keeps its first 80.
                ' As with bywhom, the cut forces cv to True.
                If value.Length > 80 Then
                    value = value.Substring(0, 80)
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


    Private _serverno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim cv As Boolean = False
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
        ' Column name to type for all nine columns, with the capacity matching the entry count.
        ' The dictionary is built fresh on each call, so a caller changing it does not affect
        ' later calls.
        Dim d As New Dictionary(Of String, Type)(9)
d("empnoteno") = GetType(Integer)
d("branchno") = GetType(Integer)
d("bywhom") = GetType(String)
d("datum") = GetType(Date?)
d("editdate") = GetType(Date?)
d("empno") = GetType(Integer)
d("nota") = GetType(String)
d("serverno") = GetType(Integer)
d("useredit") = GetType(Integer)
        Return d
    End Function
    Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Hands the _Fields map and the caller's dictionary to the shared base routine and returns
        ' its result as is.
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' _FromDictionary
    ''' </summary>
    ''' <param name="dict">Dictionary</param>
    ''' <param name="sanitize">If TRUE, the dictionary will be sanitized before attempting to load.</param>
    ''' <remarks>Best for MySQL or web-based applications</remarks>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize set, the loads below read the returned dictionary instead of the caller's.
        ' dict is ByVal, so the caller's variable still points to its original dictionary.
        If sanitize Then
            dict = Emp_Notes._SanitizeDictionary(dict)
        End If

        ' A key missing from dict leaves its field as it was, so a partial dictionary updates only
        ' the columns it names.
        Dim v As Object = Nothing

        If dict.TryGetValue("empnoteno", v) Then
            ' DBNull maps to 0 for integer columns and to Nothing for text and date columns.
            ' Fields are written directly, so no PropertyModify, length cut or PropertyHasChanged
            ' happens during a load.
            If v Is DBNull.Value Then
                Me._empnoteno = 0
            Else
                ' CType throws when the value cannot convert, for example a non-numeric string; a
                ' plain Nothing becomes 0.
                Me._empnoteno = CType(v, Integer)
            End If
        End If

        If dict.TryGetValue("branchno", v) Then
            If v Is DBNull.Value Then
                Me._branchno = 0
            Else
                Me._branchno = CType(v, Integer)
            End If
        End If

        If dict.TryGetValue("bywhom", v) Then
            If v Is DBNull.Value Then
                Me._bywhom = Nothing
            Else
                ' Text is stored at any length here; the 50-character cut applies only through the
                ' bywhom property.
                Me._bywhom = CType(v, String)
            End If
        End If

        If dict.TryGetValue("datum", v) Then
            If v Is DBNull.Value Then
                Me._datum = Nothing
            Else
                ' CType(Nothing, Date?) gives an empty date, so a Nothing coming from
                ' _ToDictionary loads back as cleanly as DBNull does.
                Me._datum = CType(v, Date?)
            End If
        End If

        If dict.TryGetValue("editdate", v) Then
            If v Is DBNull.Value Then
                Me._editdate = Nothing
            Else
                Me._editdate = CType(v, Date?)
            End If
        End If

        If dict.TryGetValue("empno", v) Then
            If v Is DBNull.Value Then
                Me._empno = 0
            Else
                Me._empno = CType(v, Integer)
            End If
        End If

        If dict.TryGetValue("nota", v) Then
            If v Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = CType(v, String)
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
        ' Empty dates and strings end up as Nothing rather than DBNull.Value, because a Nullable
        ' with no value boxes to Nothing; _FromDictionary accepts both.
        Dim dict As New Dictionary(Of String, Object)(9)

        dict("empnoteno") = _empnoteno
        dict("branchno") = _branchno
        dict("bywhom") = _bywhom
        dict("datum") = _datum
        dict("editdate") = _editdate
        dict("empno") = _empno
        dict("nota") = _nota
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
        ' colidx maps column names to reader ordinals. A column absent from it is skipped and its
        ' field keeps its previous value, so a query selecting only some columns fills only those.
        Dim i As Integer = 0

        If colidx.TryGetValue("empnoteno", i) Then
            ' Nulls become 0 or Nothing exactly as in _FromDictionary. Non-null values go through
            ' the typed getters GetInt32, GetString and GetDateTime.
            If reader.IsDBNull(i) Then
                Me._empnoteno = 0
            Else
                Me._empnoteno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                Me._branchno = 0
            Else
                Me._branchno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("bywhom", i) Then
            If reader.IsDBNull(i) Then
                Me._bywhom = Nothing
            Else
                Me._bywhom = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("datum", i) Then
            If reader.IsDBNull(i) Then
                Me._datum = Nothing
            Else
                ' The DateTime from GetDateTime widens into the Date? field, which then HasValue.
                Me._datum = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                Me._editdate = Nothing
            Else
                Me._editdate = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("empno", i) Then
            If reader.IsDBNull(i) Then
                Me._empno = 0
            Else
                Me._empno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                Me._nota = Nothing
            Else
                ' Like _FromDictionary, this path bypasses the 80-character cut on nota.
                Me._nota = reader.GetString(i)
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
                ' The reader must already be positioned on a row; this method only reads the
                ' current row and never advances it.
                Me._useredit = reader.GetInt32(i)
            End If
        End If

    End Sub


End Class

End Namespace
