' Defines three serializable record classes, each derived from DDbase and tied to one database
' table, that hold one row's columns as typed fields. Values reach the fields by three routes.
' Property setters trim strings to a column length or clamp decimals, pass the value through
' PropertyModify, and call PropertyHasChanged only when the result differs from what is stored.
' _FromDictionary and _FromSQLReader write the backing fields directly, with no change tracking.
' _ToDictionary returns the fields keyed by column name. Each class exposes its table name,
' primary key and key column name through DDbase overrides, so base code can address any row the
' same way.
Namespace DD.Common


    ''' <summary>
    ''' Row of C_BUSINESSFORM, keyed by the integer businessformno, with two length-limited text
    ''' columns and an integer points column.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContract()>
    Public Class C_Businessform         'This class serving db table: C_BUSINESSFORM

        Inherits DDbase

#Region " Table info "
        ''' <summary>
        ''' Marked IgnoreDataMember so the table name stays out of the data contract; only members
        ''' marked DataMember are serialized.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "C_BUSINESSFORM"
            End Get
        End Property

        ''' <summary>
        ''' The getter boxes the Integer key. The setter forwards to the typed businessformno
        ''' property, so the Object is converted to Integer and goes through PropertyModify and
        ''' change notification like any direct assignment.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object
            Get
                Return businessformno
            End Get
            Set(ByVal value As Object)
                businessformno = value
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' Same string as the businessformno key used by _Fields, _ToDictionary and both
                ' loaders.
                Return "businessformno"
            End Get
        End Property

        ''' <summary>
        ''' Plain ToString of the key, so 42 gives "42". It carries no DataMember attribute, so it
        ''' is not part of the serialized contract.
        ''' </summary>
        Public ReadOnly Property businessformno_NiceID() As String
            Get
                Return businessformno.ToString
            End Get
        End Property

#End Region

#Region "Properties (data)"

        ''' <summary>
        ''' Backing field that both loaders write directly; only the setter below tracks changes to
        ''' it.
        ''' </summary>
        Private _businessformno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property businessformno() As Integer
            Get
                Return _businessformno
            End Get
            Set(ByVal value As Integer)
                ' The incoming value is first replaced by whatever PropertyModify returns. Only a
                ' result that differs from the stored field is written and reported through
                ' PropertyHasChanged, so assigning the current value raises nothing.
                Dim have_changed As Boolean = False
                value = PropertyModify("businessformno", value)
                If _businessformno <> value Then
                    have_changed = True
                End If
                If have_changed Then
                    _businessformno = value
                    PropertyHasChanged("businessformno")
                End If
            End Set
        End Property

        Private _description As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim have_changed As Boolean = False
                ' Text longer than the 60-character column is cut to its first 60 characters and
                ' marked as changed before any comparison. So assigning a 70-character string
                ' whose first 60 characters equal the stored value still triggers
                ' PropertyHasChanged.
                If Not value Is Nothing AndAlso value.Length > 60 Then
                    value = value.Substring(0, 60)
                    have_changed = True
                End If
                ' Truncation runs before PropertyModify, so whatever PropertyModify returns is
                ' compared and stored without a second length check.
                value = PropertyModify("description", value)
                ' Nothing is handled separately because calling Equals on Nothing would throw.
                ' Nothing replacing an existing string counts as a change; Nothing replacing
                ' Nothing does not.
                If value Is Nothing Then
                    If Not _description Is Nothing Then
                        have_changed = True
                    End If
                Else
                    ' String.Equals is ordinal and case-sensitive, so "Abc" replacing "abc" counts
                    ' as a change.
                    If Not value.Equals(_description) Then
                        have_changed = True
                    End If
                End If
                If have_changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _nota As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim have_changed As Boolean = False
                ' Same trimming and null handling as description, with a 255-character limit.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    have_changed = True
                End If
                value = PropertyModify("nota", value)
                If value Is Nothing Then
                    If Not _nota Is Nothing Then
                        have_changed = True
                    End If
                Else
                    If Not value.Equals(_nota) Then
                        have_changed = True
                    End If
                End If
                If have_changed Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property

        Private _points As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property points() As Integer
            Get
                Return _points
            End Get
            Set(ByVal value As Integer)
                Dim have_changed As Boolean = False
                ' Same change-only pattern as businessformno: PropertyModify first, then a write
                ' and notification only on a different value.
                value = PropertyModify("points", value)
                If _points <> value Then
                    have_changed = True
                End If
                If have_changed Then
                    _points = value
                    PropertyHasChanged("points")
                End If
            End Set
        End Property

#End Region

#Region " Serealization "
        ''' <summary>
        ''' Column-name-to-type map handed to DDbase.SanitizeDictionary. A new dictionary is built
        ''' on each call, so no caller shares or alters another's copy. Adding a column means adding
        ''' it here as well as to the properties and loaders.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(4)
            dict("businessformno") = GetType(Int32)
            dict("description") = GetType(String)
            dict("nota") = GetType(String)
            dict("points") = GetType(Int32)
            Return dict
        End Function

        ''' <summary>
        ''' Declared Shared and Overloads rather than Overrides; each class passes its own field map
        ''' to the shared base routine.
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            ' When sanitize is True, the dictionary returned by SanitizeDictionary replaces the
            ' caller's for every read below; with False, the input is read as given.
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If

            ' Every column is optional. A key absent from dict leaves its field untouched, DBNull
            ' resets it to 0 or Nothing, and any other value is converted. Fields are written
            ' directly, so no truncation, PropertyModify or PropertyHasChanged applies on this
            ' path.
            Dim o As Object = Nothing
            If dict.TryGetValue("businessformno", o) Then
                If o Is DBNull.Value Then
                    _businessformno = 0
                Else
                    ' CInt also converts strings and fractional numbers, rounding halves to even,
                    ' so 2.5 becomes 2 and "7" becomes 7; a non-numeric string throws.
                    _businessformno = CInt(o)
                End If
            End If

            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    _description = Nothing
                Else
                    ' No 60-character cut is applied here, so a longer value is stored in full.
                    _description = CStr(o)
                End If
            End If

            If dict.TryGetValue("nota", o) Then
                If o Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CStr(o)
                End If
            End If

            If dict.TryGetValue("points", o) Then
                If o Is DBNull.Value Then
                    _points = 0
                Else
                    _points = CInt(o)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns every column, the key included, straight from the backing fields; a Nothing
        ''' string is stored as Nothing, not DBNull. The initial capacity of 4 equals the column
        ''' count.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(4)

            dict("businessformno") = _businessformno
            dict("description") = _description
            dict("nota") = _nota
            dict("points") = _points
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, so only columns present in the result set
        ''' are read and their order in the query does not matter. Columns missing from colidx keep
        ''' their current values, and fields are set directly without the setters.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim iOrdinal As Integer = 0
            If colidx.TryGetValue("businessformno", iOrdinal) Then
                ' IsDBNull is checked first, so the typed getter is only called on a non-null
                ' value.
                If reader.IsDBNull(iOrdinal) Then
                    _businessformno = 0
                Else
                    _businessformno = reader.GetInt32(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("description", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _description = Nothing
                Else
                    ' Values from the reader are stored without the 60-character cut the setter
                    ' applies.
                    _description = reader.GetString(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("nota", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _nota = Nothing
                Else
                    _nota = reader.GetString(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("points", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _points = 0
                Else
                    _points = reader.GetInt32(iOrdinal)
                End If
            End If

        End Sub
#End Region

#Region "Relations"

#End Region

    End Class

    ''' <summary>
    ''' Row of C_BUSINESSTYPES, keyed by businesstypeno, with a decimal points column and a
    ''' 50-character text column.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContract()>
    Public Class C_Businesstypes         'This class serving db table: C_BUSINESSTYPES

        Inherits DDbase

#Region " Table info "
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "C_BUSINESSTYPES"
            End Get
        End Property

        ''' <summary>
        ''' As in C_Businessform, the setter routes through businesstypeno, so key assignments get
        ''' conversion and change tracking.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object
            Get
                Return businesstypeno
            End Get
            Set(ByVal value As Object)
                businesstypeno = value
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "businesstypeno"
            End Get
        End Property

        Public ReadOnly Property businesstypeno_NiceID() As String
            Get
                Return businesstypeno.ToString
            End Get
        End Property

#End Region

#Region "Properties (data)"

        Private _businesstypeno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property businesstypeno() As Integer
            Get
                Return _businesstypeno
            End Get
            Set(ByVal value As Integer)
                Dim have_changed As Boolean = False
                value = PropertyModify("businesstypeno", value)
                If _businesstypeno <> value Then
                    have_changed = True
                End If
                If have_changed Then
                    _businesstypeno = value
                    PropertyHasChanged("businesstypeno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to Decimal zero until set or loaded.
        ''' </summary>
        Private _btpoints As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property btpoints() As Decimal
            Get
                Return _btpoints
            End Get
            Set(ByVal value As Decimal)
                Dim have_changed As Boolean = False
                ' A value above MaxValuePrecisionScale(11, 2) or below MinValuePrecisionScale(11,
                ' 2) is pinned to that bound. The exception is when _ddx exists and its _loading
                ' flag is set; then the value passes through unclamped.
                If value > MaxValuePrecisionScale(11, 2) Then
                    ' OrElse short-circuits, so _ddx._loading is read only when _ddx is not
                    ' Nothing.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If value < MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(11, 2)
                    End If
                End If

                ' Clamping runs first, so PropertyModify sees the bounded value, and its result is
                ' stored without rechecking the bounds.
                value = PropertyModify("btpoints", value)
                If _btpoints <> value Then
                    have_changed = True
                End If
                If have_changed Then
                    _btpoints = value
                    PropertyHasChanged("btpoints")
                End If
            End Set
        End Property

        Private _businesstype As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property businesstype() As String
            Get
                Return _businesstype
            End Get
            Set(ByVal value As String)
                Dim have_changed As Boolean = False
                ' Same trimming and null rules as the string setters in C_Businessform, at 50
                ' characters.
                If Not value Is Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    have_changed = True
                End If
                value = PropertyModify("businesstype", value)
                If value Is Nothing Then
                    If Not _businesstype Is Nothing Then
                        have_changed = True
                    End If
                Else
                    If Not value.Equals(_businesstype) Then
                        have_changed = True
                    End If
                End If
                If have_changed Then
                    _businesstype = value
                    PropertyHasChanged("businesstype")
                End If
            End Set
        End Property

#End Region

#Region " Serealization "
        ''' <summary>
        ''' Field map for SanitizeDictionary; btpoints is registered as Decimal to match its
        ''' property type.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(3)
            dict("businesstypeno") = GetType(Int32)
            dict("btpoints") = GetType(Decimal)
            dict("businesstype") = GetType(String)
            Return dict
        End Function

        Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If

            Dim o As Object = Nothing
            If dict.TryGetValue("businesstypeno", o) Then
                If o Is DBNull.Value Then
                    _businesstypeno = 0
                Else
                    _businesstypeno = CInt(o)
                End If
            End If

            ' CDec converts numeric or numeric-string input, and unlike the setter, no range
            ' clamping is applied on this path.
            If dict.TryGetValue("btpoints", o) Then
                If o Is DBNull.Value Then
                    ' The Double literal 0.0 converts to Decimal zero.
                    _btpoints = 0.0R
                Else
                    _btpoints = CDec(o)
                End If
            End If

            If dict.TryGetValue("businesstype", o) Then
                If o Is DBNull.Value Then
                    _businesstype = Nothing
                Else
                    _businesstype = CStr(o)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Capacity 3 matches the three columns; values are the raw backing fields.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(3)

            dict("businesstypeno") = _businesstypeno
            dict("btpoints") = _btpoints
            dict("businesstype") = _businesstype
            Return dict
        End Function

        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim iOrdinal As Integer = 0
            If colidx.TryGetValue("businesstypeno", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _businesstypeno = 0
                Else
                    _businesstypeno = reader.GetInt32(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("btpoints", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _btpoints = 0.0R
                Else
                    ' Only the upper bound from MaxValuePrecisionScale(11, 2) is applied here,
                    ' through Math.Min. Otherwise the reader value is stored as is, whatever the
                    ' state of _ddx._loading.
                    _btpoints = Math.Min(reader.GetDecimal(iOrdinal), MaxValuePrecisionScale(11, 2))
                End If
            End If

            If colidx.TryGetValue("businesstype", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _businesstype = Nothing
                Else
                    _businesstype = reader.GetString(iOrdinal)
                End If
            End If

        End Sub
#End Region

#Region "Relations"

#End Region

    End Class

    ''' <summary>
    ''' Row of C_COMPUTERCLIENTS, keyed by machineno, holding a name, an identifier string, a login
    ''' flag and an optional login time.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContract()>
    Public Class C_Computerclients         'This class serving db table: C_COMPUTERCLIENTS

        Inherits DDbase

#Region " Table info "
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "C_COMPUTERCLIENTS"
            End Get
        End Property

        ''' <summary>
        ''' As in the other classes, assigning the key through this Object property runs the typed
        ''' machineno setter and its change tracking.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object
            Get
                Return machineno
            End Get
            Set(ByVal value As Object)
                machineno = value
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "machineno"
            End Get
        End Property

        Public ReadOnly Property machineno_NiceID() As String
            Get
                Return machineno.ToString
            End Get
        End Property

#End Region

#Region "Properties (data)"

        Private _machineno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property machineno() As Integer
            Get
                Return _machineno
            End Get
            Set(ByVal value As Integer)
                Dim have_changed As Boolean = False
                value = PropertyModify("machineno", value)
                If _machineno <> value Then
                    have_changed = True
                End If
                If have_changed Then
                    _machineno = value
                    PropertyHasChanged("machineno")
                End If
            End Set
        End Property

        Private _computername As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property computername() As String
            Get
                Return _computername
            End Get
            Set(ByVal value As String)
                Dim have_changed As Boolean = False
                ' Same trimming and null rules as the other string setters, with an 80-character
                ' limit.
                If Not value Is Nothing AndAlso value.Length > 80 Then
                    value = value.Substring(0, 80)
                    have_changed = True
                End If
                value = PropertyModify("computername", value)
                If value Is Nothing Then
                    If Not _computername Is Nothing Then
                        have_changed = True
                    End If
                Else
                    If Not value.Equals(_computername) Then
                        have_changed = True
                    End If
                End If
                If have_changed Then
                    _computername = value
                    PropertyHasChanged("computername")
                End If
            End Set
        End Property

        Private _unique_identifier As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property unique_identifier() As String
            Get
                Return _unique_identifier
            End Get
            Set(ByVal value As String)
                Dim have_changed As Boolean = False
                ' Same trimming and null rules, with a 100-character limit.
                If Not value Is Nothing AndAlso value.Length > 100 Then
                    value = value.Substring(0, 100)
                    have_changed = True
                End If
                value = PropertyModify("unique_identifier", value)
                If value Is Nothing Then
                    If Not _unique_identifier Is Nothing Then
                        have_changed = True
                    End If
                Else
                    If Not value.Equals(_unique_identifier) Then
                        have_changed = True
                    End If
                End If
                If have_changed Then
                    _unique_identifier = value
                    PropertyHasChanged("unique_identifier")
                End If
            End Set
        End Property

        Private _is_loggedin As Boolean
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_loggedin() As Boolean
            Get
                Return _is_loggedin
            End Get
            Set(ByVal value As Boolean)
                Dim have_changed As Boolean = False
                ' Only a real flip of the flag, after PropertyModify, is stored and raises
                ' PropertyHasChanged.
                value = PropertyModify("is_loggedin", value)
                If _is_loggedin <> value Then
                    have_changed = True
                End If
                If have_changed Then
                    _is_loggedin = value
                    PropertyHasChanged("is_loggedin")
                End If
            End Set
        End Property

        Private _loggon_time As Nullable(Of Date)
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property loggon_time() As Nullable(Of Date)
            Get
                Return _loggon_time
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim have_changed As Boolean = False
                ' Clearing a set time counts as a change; clearing an already empty one does not.
                ' Otherwise Nullable.Equals compares the Date values by ticks, ignoring Kind, and
                ' treats an empty stored value as different, so assigning the same instant twice
                ' raises nothing.
                value = PropertyModify("loggon_time", value)
                If Not value.HasValue Then
                    If _loggon_time.HasValue Then
                        have_changed = True
                    End If
                Else
                    If Not value.Equals(_loggon_time) Then
                        have_changed = True
                    End If
                End If
                If have_changed Then
                    _loggon_time = value
                    PropertyHasChanged("loggon_time")
                End If
            End Set
        End Property

#End Region

#Region " Serealization "
        ''' <summary>
        ''' loggon_time is registered as Nullable(Of Date), the only nullable value type among the
        ''' three field maps.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(5)
            dict("machineno") = GetType(Int32)
            dict("computername") = GetType(String)
            dict("unique_identifier") = GetType(String)
            dict("is_loggedin") = GetType(Boolean)
            dict("loggon_time") = GetType(Nullable(Of Date))
            Return dict
        End Function

        Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If

            Dim o As Object = Nothing
            If dict.TryGetValue("machineno", o) Then
                If o Is DBNull.Value Then
                    _machineno = 0
                Else
                    _machineno = CInt(o)
                End If
            End If

            If dict.TryGetValue("computername", o) Then
                If o Is DBNull.Value Then
                    _computername = Nothing
                Else
                    _computername = CStr(o)
                End If
            End If

            If dict.TryGetValue("unique_identifier", o) Then
                If o Is DBNull.Value Then
                    _unique_identifier = Nothing
                Else
                    _unique_identifier = CStr(o)
                End If
            End If

            If dict.TryGetValue("is_loggedin", o) Then
                If o Is DBNull.Value Then
                    _is_loggedin = False
                Else
                    ' CBool accepts Boolean values, numbers (non-zero is True) and strings such as
                    ' "True" or "False"; other input throws.
                    _is_loggedin = CBool(o)
                End If
            End If

            If dict.TryGetValue("loggon_time", o) Then
                If o Is DBNull.Value Then
                    _loggon_time = Nothing
                Else
                    ' A boxed Date unboxes directly to Nullable(Of Date). A value of another type,
                    ' such as a date string, throws instead of being parsed.
                    _loggon_time = DirectCast(o, Nullable(Of Date))
                End If
            End If

        End Sub

        ''' <summary>
        ''' An empty loggon_time boxes to Nothing, so it appears as Nothing rather than DBNull.
        ''' Passing this dictionary back to _FromDictionary restores it as empty, because DirectCast
        ''' of Nothing yields an empty Nullable.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(5)

            dict("machineno") = _machineno
            dict("computername") = _computername
            dict("unique_identifier") = _unique_identifier
            dict("is_loggedin") = _is_loggedin
            dict("loggon_time") = _loggon_time
            Return dict
        End Function

        ''' <summary>
        ''' Same lookup-by-ordinal scheme as the other classes; each of the five columns is optional
        ''' and read only if colidx lists it.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim iOrdinal As Integer = 0
            If colidx.TryGetValue("machineno", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _machineno = 0
                Else
                    _machineno = reader.GetInt32(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("computername", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _computername = Nothing
                Else
                    _computername = reader.GetString(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("unique_identifier", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _unique_identifier = Nothing
                Else
                    _unique_identifier = reader.GetString(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("is_loggedin", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _is_loggedin = False
                Else
                    _is_loggedin = reader.GetBoolean(iOrdinal)
                End If
            End If

            If colidx.TryGetValue("loggon_time", iOrdinal) Then
                If reader.IsDBNull(iOrdinal) Then
                    _loggon_time = Nothing
                Else
                    ' The Date from GetDateTime is wrapped into Nullable(Of Date). A DBNull column
                    ' leaves the time empty rather than setting a default date.
                    _loggon_time = reader.GetDateTime(iOrdinal)
                End If
            End If

        End Sub
#End Region

#Region "Relations"

#End Region

    End Class


End Namespace
