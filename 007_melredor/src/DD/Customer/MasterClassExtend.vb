' Maps rows of the DB_SERVICEITEM_TEMPLATE and DB_SERVICEITEM_VINNO tables to DDbase objects, one
' class per table, each exposing its integer key both as a typed property and through __primarykey
' and __pkcolname. Values assigned through the public properties are truncated or clamped to
' column limits, passed through PropertyModify, and reported through PropertyHasChanged only when
' the result differs from the stored field. Bulk loading bypasses that path: _FromDictionary and
' _FromSQLReader write the backing fields directly, so they skip string truncation, PropertyModify
' and change notification. _ToDictionary reads the same fields back out under the same column
' names.
Imports System.Runtime.Serialization

Namespace DD.Customer


    ''' <summary>
    ''' Holds one DB_SERVICEITEM_TEMPLATE row keyed by the integer db_serviceitem_templateno. The
    ''' string setters cap lengths at 255 for templatename, 150 for description, 20 for servicemonth
    ''' and 50 for every other string column.
    ''' </summary>
    <DataContract()> _
    <Serializable()> _
    Public Class Db_Serviceitem_Template
        Inherits DDbase

        ''' <summary>
        ''' Backing fields are written directly by _FromDictionary and _FromSQLReader, so values
        ''' arriving that way are not length-checked, not passed to PropertyModify and raise no
        ''' PropertyHasChanged.
        ''' </summary>
        Private _db_serviceitem_templateno As Integer
        Private _templatename As String
        Private _make As String
        Private _model As String
        Private _regno As String
        Private _engineno As String
        Private _serieno As String
        Private _vinno As String
        ''' <summary>
        ''' Kept within the precision-11, scale-4 bounds only when set through the weight property
        ''' outside a _ddx load; the loaders write it directly.
        ''' </summary>
        Private _weight As Decimal
        Private _servicemonth As String
        Private _description As String

        ''' <summary>
        ''' Returned as a constant, so every instance reports the same table regardless of its field
        ''' values.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DB_SERVICEITEM_TEMPLATE"
            End Get
        End Property

#Region "Primary key Code"

        ''' <summary>
        ''' Generic view of the key: the getter boxes the Integer property value. The setter goes
        ''' through the typed property, so a key assigned here still passes PropertyModify and
        ''' raises PropertyHasChanged when it differs.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return db_serviceitem_templateno
            End Get
            Set(ByVal value As Object)
                ' CInt accepts any convertible value: the string "42" or the Long 42 both store
                ' 42. A fractional Double is rounded to even, so 2.5 stores 2, and a non-numeric
                ' string throws.
                db_serviceitem_templateno = CInt(value)
            End Set
        End Property
        ''' <summary>
        ''' Must name the same column as the key property and the first entry of _Fields, since the
        ''' key value and this name are returned separately.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "db_serviceitem_templateno"
            End Get
        End Property

        ''' <summary>
        ''' Plain decimal text of the key, so 17 gives "17"; an instance whose key was never set or
        ''' loaded shows "0".
        ''' </summary>
        Public ReadOnly Property db_serviceitem_templateno_NiceID As String
            Get
                Return db_serviceitem_templateno.ToString()
            End Get
        End Property
#End Region

        <DataMember()> _
        Public Overridable Property db_serviceitem_templateno As Integer
            Get
                Return _db_serviceitem_templateno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' PropertyModify runs before the comparison, so both the change check and the
                ' stored value use whatever it returns, not the caller's value.
                value = CInt(Me.PropertyModify("db_serviceitem_templateno", value))
                ' Integers get no length or range limit here; assigning the current value again
                ' leaves the field untouched and raises no notification.
                If _db_serviceitem_templateno <> value Then
                    changed = True
                End If
                If changed Then
                    _db_serviceitem_templateno = value
                    PropertyHasChanged("db_serviceitem_templateno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property templatename As String
            Get
                Return _templatename
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' Truncation to 255 characters marks the property changed unconditionally. An
                ' over-long string whose first 255 characters equal the stored value therefore
                ' still calls PropertyHasChanged; a 300-character input keeps characters 0 to 254.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                ' Truncation happens before PropertyModify, so PropertyModify sees at most 255
                ' characters, and whatever it returns is stored as is without being cut again.
                value = CStr(Me.PropertyModify("templatename", value))
                ' Null-aware comparison: Nothing over Nothing is no change, and Nothing over a
                ' string is a change. Otherwise String.Equals compares ordinally, so "Abc"
                ' replacing "abc" counts as a change.
                If value Is Nothing Then
                    If _templatename IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_templatename) Then
                    changed = True
                End If
                ' The field is assigned before PropertyHasChanged, so anything that call reads
                ' back from templatename already sees the new value.
                If changed Then
                    _templatename = value
                    PropertyHasChanged("templatename")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same sequence as templatename with a 50-character limit: truncate, PropertyModify,
        ''' null-aware ordinal compare, then store and notify.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property make As String
            Get
                Return _make
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("make", value))
                If value Is Nothing Then
                    If _make IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_make) Then
                    changed = True
                End If
                If changed Then
                    _make = value
                    PropertyHasChanged("make")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same 50-character pattern as make; an over-long value is flagged as changed even if its
        ''' truncated form equals the stored one.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property model As String
            Get
                Return _model
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("model", value))
                If value Is Nothing Then
                    If _model IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_model) Then
                    changed = True
                End If
                If changed Then
                    _model = value
                    PropertyHasChanged("model")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same 50-character truncate, modify, compare and notify sequence as make.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property regno As String
            Get
                Return _regno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("regno", value))
                If value Is Nothing Then
                    If _regno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_regno) Then
                    changed = True
                End If
                If changed Then
                    _regno = value
                    PropertyHasChanged("regno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same 50-character truncate, modify, compare and notify sequence as make.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property engineno As String
            Get
                Return _engineno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("engineno", value))
                If value Is Nothing Then
                    If _engineno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_engineno) Then
                    changed = True
                End If
                If changed Then
                    _engineno = value
                    PropertyHasChanged("engineno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same 50-character truncate, modify, compare and notify sequence as make.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property serieno As String
            Get
                Return _serieno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("serieno", value))
                If value Is Nothing Then
                    If _serieno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_serieno) Then
                    changed = True
                End If
                If changed Then
                    _serieno = value
                    PropertyHasChanged("serieno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same 50-character truncate, modify, compare and notify sequence as make.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property vinno As String
            Get
                Return _vinno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("vinno", value))
                If value Is Nothing Then
                    If _vinno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vinno) Then
                    changed = True
                End If
                If changed Then
                    _vinno = value
                    PropertyHasChanged("vinno")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property weight As Decimal
            Get
                Return _weight
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Bounds come from Main.MaxValuePrecisionScale and MinValuePrecisionScale for
                ' precision 11 and scale 4. Clamping applies only when there is no _ddx or
                ' _ddx._loading is False; while _ddx is loading, an out-of-range value passes
                ' unchanged to PropertyModify.
                If value > Main.MaxValuePrecisionScale(11, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(11, 4)
                    End If
                End If
                ' Unlike the string setters, clamping does not itself mark a change. Setting an
                ' over-range value when _weight already holds the maximum therefore does nothing.
                If value < Main.MinValuePrecisionScale(11, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(11, 4)
                    End If
                End If
                ' Decimal comparison ignores trailing zeros, so 1.50 replacing 1.5 counts as no
                ' change and the stored scale stays as before.
                value = CDec(Me.PropertyModify("weight", value))
                If _weight <> value Then
                    changed = True
                End If
                If changed Then
                    _weight = value
                    PropertyHasChanged("weight")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern with a 20-character limit, the shortest string column in this class.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property servicemonth As String
            Get
                Return _servicemonth
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 20 Then
                    value = value.Substring(0, 20)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("servicemonth", value))
                If value Is Nothing Then
                    If _servicemonth IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_servicemonth) Then
                    changed = True
                End If
                If changed Then
                    _servicemonth = value
                    PropertyHasChanged("servicemonth")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same pattern with a 150-character limit; the description of the other class in this
        ''' namespace allows 255.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 150 Then
                    value = value.Substring(0, 150)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("description", value))
                If value Is Nothing Then
                    If _description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description) Then
                    changed = True
                End If
                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Builds a new column-to-type map on each call, sized 11 to match its entries. The types
        ''' mirror the properties: Integer for the key, Decimal for weight, String otherwise. A new
        ''' column has to be added here and in _FromDictionary, _ToDictionary and _FromSQLReader
        ''' alike.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(11)
            fields("db_serviceitem_templateno") = GetType(Integer)
            fields("templatename") = GetType(String)
            fields("make") = GetType(String)
            fields("model") = GetType(String)
            fields("regno") = GetType(String)
            fields("engineno") = GetType(String)
            fields("serieno") = GetType(String)
            fields("vinno") = GetType(String)
            fields("weight") = GetType(Decimal)
            fields("servicemonth") = GetType(String)
            fields("description") = GetType(String)
            Return fields
        End Function

        ''' <summary>
        ''' Hands this class's column-to-type map and the caller's dictionary to
        ''' DDbase.SanitizeDictionary and returns its result; _FromDictionary calls it only when
        ''' sanitize is True.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Loads only keys present in dict; absent keys keep their current field values, so a
        ''' partial dictionary updates just those columns. Strings longer than the setter limits and
        ''' out-of-range weights are kept as given, and no change notification is raised.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' The sanitized dictionary replaces dict only inside this method, because dict is
            ' passed ByVal; the caller's variable still refers to what it passed in.
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing
            If dict.TryGetValue("db_serviceitem_templateno", val) Then
                ' DBNull marks a database null and becomes 0 for the key. A plain Nothing value is
                ' not DBNull and goes to CInt, which also yields 0.
                If val Is DBNull.Value Then
                    _db_serviceitem_templateno = 0
                Else
                    ' CInt converts boxed numbers or numeric strings. An unconvertible value
                    ' throws, leaving any fields assigned before it already changed.
                    _db_serviceitem_templateno = CInt(val)
                End If
            End If
            If dict.TryGetValue("templatename", val) Then
                If val Is DBNull.Value Then
                    _templatename = Nothing
                Else
                    ' CStr(Nothing) yields Nothing, so a key holding Nothing and one holding
                    ' DBNull both clear the field.
                    _templatename = CStr(val)
                End If
            End If
            If dict.TryGetValue("make", val) Then
                If val Is DBNull.Value Then
                    _make = Nothing
                Else
                    _make = CStr(val)
                End If
            End If
            If dict.TryGetValue("model", val) Then
                If val Is DBNull.Value Then
                    _model = Nothing
                Else
                    _model = CStr(val)
                End If
            End If
            If dict.TryGetValue("regno", val) Then
                If val Is DBNull.Value Then
                    _regno = Nothing
                Else
                    _regno = CStr(val)
                End If
            End If
            If dict.TryGetValue("engineno", val) Then
                If val Is DBNull.Value Then
                    _engineno = Nothing
                Else
                    _engineno = CStr(val)
                End If
            End If
            If dict.TryGetValue("serieno", val) Then
                If val Is DBNull.Value Then
                    _serieno = Nothing
                Else
                    _serieno = CStr(val)
                End If
            End If
            If dict.TryGetValue("vinno", val) Then
                If val Is DBNull.Value Then
                    _vinno = Nothing
                Else
                    _vinno = CStr(val)
                End If
            End If
            If dict.TryGetValue("weight", val) Then
                If val Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal stores zero, so a DBNull weight loads as 0
                    ' rather than as an absent value.
                    _weight = Nothing
                Else
                    _weight = CDec(val)
                End If
            End If
            If dict.TryGetValue("servicemonth", val) Then
                If val Is DBNull.Value Then
                    _servicemonth = Nothing
                Else
                    _servicemonth = CStr(val)
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CStr(val)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snapshot of the current field values keyed by column name, with nulls as Nothing rather
        ''' than DBNull. Feeding it back into _FromDictionary restores every field, since the CInt,
        ''' CStr and CDec conversions there pass these stored types and Nothing strings straight
        ''' through.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(11)
            dict("db_serviceitem_templateno") = _db_serviceitem_templateno
            dict("templatename") = _templatename
            dict("make") = _make
            dict("model") = _model
            dict("regno") = _regno
            dict("engineno") = _engineno
            dict("serieno") = _serieno
            dict("vinno") = _vinno
            dict("weight") = _weight
            dict("servicemonth") = _servicemonth
            dict("description") = _description
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, so the query may return columns in any
        ''' order and may omit some; omitted columns leave their fields unchanged. The typed getters
        ''' need a matching provider column type, so a column of another type can make GetInt32 or
        ''' GetString throw.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("db_serviceitem_templateno", idx) Then
                ' IsDBNull is checked first because GetInt32, GetString and GetDecimal cannot
                ' return a database null.
                If reader.IsDBNull(idx) Then
                    _db_serviceitem_templateno = 0
                Else
                    _db_serviceitem_templateno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("templatename", idx) Then
                If reader.IsDBNull(idx) Then
                    _templatename = Nothing
                Else
                    ' Strings read here are not cut to 255 characters, unlike values assigned
                    ' through templatename.
                    _templatename = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("make", idx) Then
                If reader.IsDBNull(idx) Then
                    _make = Nothing
                Else
                    _make = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("model", idx) Then
                If reader.IsDBNull(idx) Then
                    _model = Nothing
                Else
                    _model = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("regno", idx) Then
                If reader.IsDBNull(idx) Then
                    _regno = Nothing
                Else
                    _regno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("engineno", idx) Then
                If reader.IsDBNull(idx) Then
                    _engineno = Nothing
                Else
                    _engineno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("serieno", idx) Then
                If reader.IsDBNull(idx) Then
                    _serieno = Nothing
                Else
                    _serieno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("vinno", idx) Then
                If reader.IsDBNull(idx) Then
                    _vinno = Nothing
                Else
                    _vinno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("weight", idx) Then
                If reader.IsDBNull(idx) Then
                    _weight = Nothing
                Else
                    ' Only the upper bound is applied. A stored value above the precision-11,
                    ' scale-4 maximum loads as that maximum, while a value below the minimum loads
                    ' unchanged.
                    _weight = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(11, 4))
                End If
            End If
            If colidx.TryGetValue("servicemonth", idx) Then
                If reader.IsDBNull(idx) Then
                    _servicemonth = Nothing
                Else
                    _servicemonth = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Two-column row of DB_SERVICEITEM_VINNO keyed by db_serviceitem_vinnoid, with the same
    ''' setter, dictionary and reader patterns as the template class.
    ''' </summary>
    <DataContract()> _
    <Serializable()> _
    Public Class Db_Serviceitem_Vinno
        Inherits DDbase

        ''' <summary>
        ''' Written directly by _FromDictionary and _FromSQLReader, bypassing PropertyModify and the
        ''' 255-character limit.
        ''' </summary>
        Private _db_serviceitem_vinnoid As Integer
        Private _description As String

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DB_SERVICEITEM_VINNO"
            End Get
        End Property

#Region "Primary key Code"

        ''' <summary>
        ''' The setter converts with CInt and routes through db_serviceitem_vinnoid, so a key change
        ''' is reported like any other property.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return db_serviceitem_vinnoid
            End Get
            Set(ByVal value As Object)
                db_serviceitem_vinnoid = CInt(value)
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "db_serviceitem_vinnoid"
            End Get
        End Property

        ''' <summary>
        ''' Decimal text of the key, "0" until a key is set or loaded.
        ''' </summary>
        Public ReadOnly Property db_serviceitem_vinnoid_NiceID As String
            Get
                Return db_serviceitem_vinnoid.ToString()
            End Get
        End Property
#End Region

        <DataMember()> _
        Public Overridable Property db_serviceitem_vinnoid As Integer
            Get
                Return _db_serviceitem_vinnoid
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' Whatever PropertyModify returns is what gets compared and stored.
                value = CInt(Me.PropertyModify("db_serviceitem_vinnoid", value))
                If _db_serviceitem_vinnoid <> value Then
                    changed = True
                End If
                If changed Then
                    _db_serviceitem_vinnoid = value
                    PropertyHasChanged("db_serviceitem_vinnoid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' Here description is limited to 255 characters, not the 150 used by the template
                ' class. Truncation alone flags a change.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = CStr(Me.PropertyModify("description", value))
                If value Is Nothing Then
                    If _description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description) Then
                    changed = True
                End If
                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Two-entry map sized 2; it must list the same columns that _FromDictionary, _ToDictionary
        ''' and _FromSQLReader handle below.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(2)
            fields("db_serviceitem_vinnoid") = GetType(Integer)
            fields("description") = GetType(String)
            Return fields
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Same contract as the template loader: missing keys are skipped, DBNull becomes 0 or
        ''' Nothing, and fields are set without notification.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            Dim val As Object = Nothing
            If dict.TryGetValue("db_serviceitem_vinnoid", val) Then
                If val Is DBNull.Value Then
                    _db_serviceitem_vinnoid = 0
                Else
                    _db_serviceitem_vinnoid = CInt(val)
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CStr(val)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns both fields boxed under their column names; description stays Nothing when
        ''' unset.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            dict("db_serviceitem_vinnoid") = _db_serviceitem_vinnoid
            dict("description") = _description
            Return dict
        End Function

        ''' <summary>
        ''' Reads by name through colidx; a missing column leaves its field as it was, and a null
        ''' key column loads as 0.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("db_serviceitem_vinnoid", idx) Then
                If reader.IsDBNull(idx) Then
                    _db_serviceitem_vinnoid = 0
                Else
                    _db_serviceitem_vinnoid = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
        End Sub
    End Class

End Namespace
