Imports System.Runtime.Serialization
Imports BackendServiceClient
Imports melredor.Utility

#Region "Namespace: melredor.DD.Common"

Namespace DD.Common
''' <summary>
''' Class that describes behaviour methods and properties for Table C_POSTBOOK.
''' </summary>
<DataContract()> _
<Serializable> _
Public Class C_Postbook
     Inherits DDbase


#Region " METADATA "

    ''' <summary>
    ''' Overridden property that will always return the real database name of C_POSTBOOK
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_POSTBOOK"
        End Get
    End Property

    ''' <summary>
    ''' Overridden property that will get and set the value of the Primary Key for Table C_POSTBOOK (internally mapped to postno)
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.postno
        End Get
        Set(ByVal Value As Object)
            ' Assigning through the postno property instead of the field converts the Object to
            ' Int32 and runs PropertyModify and change tracking, just like a direct postno
            ' assignment.
            Me.postno = Value
        End Set
    End Property

    ''' <summary>
    ''' Overridden property that will always return the real database name of the primary key for Table C_POSTBOOK
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' This must match the "postno" key used in _Fields, _FromDictionary, _ToDictionary and
            ' the reader column map.
            Return "postno"
        End Get
    End Property

    ''' <summary>
    ''' Returns the primary key as a display string
    ''' </summary>
    Public ReadOnly Property postno_NiceID() As String
        Get
            ' This is a plain integer with no padding, for example 42 becomes "42".
            Return Me.postno.ToString()
        End Get
    End Property

#End Region

#Region " PROPERTIES AND FIELDS "

    ''' <summary>
    ''' Internal mapped class level variable for database field postno of Type System.Int32
    ''' </summary>
    Private _postno As Int32

    ''' <summary>
    ''' Gets or sets Column POSTNO in table C_POSTBOOK, Property of Type Integer
    ''' </summary>
    <DataMember()> _
    Public Overridable Property postno As Int32
        Get
            Return _postno
        End Get
        Set(ByVal Value As Int32)

            Dim _bchg As Boolean = False

            ' PropertyModify may replace the incoming value, and the change check that follows
            ' compares its result. PropertyHasChanged fires only when the stored value actually
            ' differs.
            Value = PropertyModify("postno", Value)

            If _postno <> Value Then
                _bchg = True
            End If

            If _bchg Then
                _postno = Value
                Call PropertyHasChanged("postno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field branchno of Type System.Int32
    ''' </summary>
    Private _branchno As Int32

    ''' <summary>
    ''' Gets or sets Column BRANCHNO in table C_POSTBOOK, Property of Type Integer
    ''' </summary>
    <DataMember()> _
    Public Overridable Property branchno As Int32
        Get
            Return _branchno
        End Get
        Set(ByVal Value As Int32)

            Dim _bchg As Boolean = False

            ' This follows the same rule as postno: the value is modified first, and a change is
            ' raised only when it differs from the stored one.
            Value = PropertyModify("branchno", Value)

            If _branchno <> Value Then
                _bchg = True
            End If

            If _bchg Then
                _branchno = Value
                Call PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field dateposted of Type System.Nullable(Of System.DateTime)
    ''' </summary>
    Private _dateposted As Nullable(Of DateTime)

    ''' <summary>
    ''' Gets or sets Column DATEPOSTED in table C_POSTBOOK, Property of Type DateTime
    ''' </summary>
    <DataMember()> _
    Public Overridable Property dateposted As Nullable(Of DateTime)
        Get
            Return _dateposted
        End Get
        Set(ByVal Value As Nullable(Of DateTime))

            Dim _bchg As Boolean = False

            ' This follows the same pattern as the other date properties: the value is modified
            ' first, then compared for a change.
            Value = PropertyModify("dateposted", Value)

            ' Nothing over Nothing is no change. Setting Nothing over a stored date is a change.
            If Not Value.HasValue Then
                If _dateposted.HasValue Then
                    _bchg = True
                End If
            Else
                ' DateTime equality compares ticks only, so two dates with the same ticks and a
                ' different Kind are not treated as a change.
                If Not Value.Equals(_dateposted) Then
                    _bchg = True
                End If
            End If

            If _bchg Then
                _dateposted = Value
                Call PropertyHasChanged("dateposted")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field delverymethodno of Type System.Int32
    ''' </summary>
    Private _delverymethodno As Int32

    ''' <summary>
    ''' Gets or sets Column DELVERYMETHODNO in table C_POSTBOOK, Property of Type Integer
    ''' </summary>
    <DataMember()> _
    Public Overridable Property delverymethodno As Int32
        Get
            Return _delverymethodno
        End Get
        Set(ByVal Value As Int32)

            Dim _bchg As Boolean = False

            Value = PropertyModify("delverymethodno", Value)

            If _delverymethodno <> Value Then
                _bchg = True
            End If

            If _bchg Then
                _delverymethodno = Value
                Call PropertyHasChanged("delverymethodno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field editdate of Type System.Nullable(Of System.DateTime)
    ''' </summary>
    Private _editdate As Nullable(Of DateTime)

    ''' <summary>
    ''' Gets or sets Column EDITDATE in table C_POSTBOOK, Property of Type DateTime
    ''' </summary>
    <DataMember()> _
    Public Overridable Property editdate As Nullable(Of DateTime)
        Get
            Return _editdate
        End Get
        Set(ByVal Value As Nullable(Of DateTime))

            Dim _bchg As Boolean = False

            Value = PropertyModify("editdate", Value)

            If Not Value.HasValue Then
                If _editdate.HasValue Then
                    _bchg = True
                End If
            Else
                If Not Value.Equals(_editdate) Then
                    _bchg = True
                End If
            End If

            If _bchg Then
                _editdate = Value
                Call PropertyHasChanged("editdate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field expectedarrivaltime of Type System.Nullable(Of System.DateTime)
    ''' </summary>
    Private _expectedarrivaltime As Nullable(Of DateTime)

    ''' <summary>
    ''' Gets or sets Column EXPECTEDARRIVALTIME in table C_POSTBOOK, Property of Type DateTime
    ''' </summary>
    <DataMember()> _
    Public Overridable Property expectedarrivaltime As Nullable(Of DateTime)
        Get
            Return _expectedarrivaltime
        End Get
        Set(ByVal Value As Nullable(Of DateTime))


            Dim _bchg As Boolean = False

            Value = PropertyModify("expectedarrivaltime", Value)

            If Not Value.HasValue Then
                If _expectedarrivaltime.HasValue Then
                    _bchg = True
                End If
            Else
                If Not Value.Equals(_expectedarrivaltime) Then
                    _bchg = True
                End If
            End If

            If _bchg Then
                _expectedarrivaltime = Value
                Call PropertyHasChanged("expectedarrivaltime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field postto of Type System.String
    ''' </summary>
    Private _postto As String

    ''' <summary>
    ''' Gets and sets Column POSTTO in table C_POSTBOOK, Property of Type String
    ''' </summary>
    <DataMember()> _
    Public Overridable Property postto As String
        Get
            Return _postto
        End Get
        Set(ByVal Value As String)

            Dim _bchg As Boolean = False

            If Not Value Is Nothing Then
                If Value.Length > 100 Then
                    ' Truncation alone marks the value as changed, so a 130-character string keeps
                    ' its first 100 characters and raises PropertyHasChanged even when those 100
                    ' match the stored text. The trim happens before PropertyModify, so whatever
                    ' PropertyModify returns is not trimmed again.
                    Value = Value.Substring(0, 100)
                    _bchg = True
                End If
            End If

            ' The comparison below uses the value PropertyModify returns, not the caller's
            ' original value.
            Value = PropertyModify("postto", Value)

            If Value Is Nothing Then
                If Not _postto Is Nothing Then
                    _bchg = True
                End If
            Else
                ' String.Equals compares ordinally and is case-sensitive, so changing "abc" to
                ' "ABC" counts as a change.
                If Not Value.Equals(_postto) Then
                    _bchg = True
                End If
            End If

            If _bchg Then
                _postto = Value
                Call PropertyHasChanged("postto")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field serverno of Type System.Int32
    ''' </summary>
    Private _serverno As Int32

    ''' <summary>
    ''' Gets or sets Column SERVERNO in table C_POSTBOOK, Property of Type Integer
    ''' </summary>
    <DataMember()> _
    Public Overridable Property serverno As Int32
        Get
            Return _serverno
        End Get
        Set(ByVal Value As Int32)

            Dim _bchg As Boolean = False

            Value = PropertyModify("serverno", Value)

            If _serverno <> Value Then
                _bchg = True
            End If

            If _bchg Then
                _serverno = Value
                Call PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field useredit of Type System.Int32
    ''' </summary>
    Private _useredit As Int32

    ''' <summary>
    ''' Gets or sets Column USEREDIT in table C_POSTBOOK, Property of Type Integer
    ''' </summary>
    <DataMember()> _
    Public Overridable Property useredit As Int32
        Get
            Return _useredit
        End Get
        Set(ByVal Value As Int32)

            Dim _bchg As Boolean = False

            Value = PropertyModify("useredit", Value)

            If _useredit <> Value Then
                _bchg = True
            End If

            If _bchg Then
                _useredit = Value
                Call PropertyHasChanged("useredit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field waybillno of Type System.String
    ''' </summary>
    Private _waybillno As String

    ''' <summary>
    ''' Gets and sets Column WAYBILLNO in table C_POSTBOOK, Property of Type String
    ''' </summary>
    <DataMember()> _
    Public Overridable Property waybillno As String
        Get
            Return _waybillno
        End Get
        Set(ByVal Value As String)

            Dim _bchg As Boolean = False

            If Not Value Is Nothing Then
                If Value.Length > 100 Then
                    ' Same rule as postto: the first 100 characters are kept, and cutting them off
                    ' always counts as a change, even if the result equals the stored value.
                    Value = Value.Substring(0, 100)
                    _bchg = True
                End If
            End If

            Value = PropertyModify("waybillno", Value)

            If Value Is Nothing Then
                If Not _waybillno Is Nothing Then
                    _bchg = True
                End If
            Else
                If Not Value.Equals(_waybillno) Then
                    _bchg = True
                End If
            End If

            If _bchg Then
                _waybillno = Value
                Call PropertyHasChanged("waybillno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internal mapped class level variable for database field what of Type System.String
    ''' </summary>
    Private _what As String

    ''' <summary>
    ''' Gets and sets Column WHAT in table C_POSTBOOK, Property of Type String
    ''' </summary>
    <DataMember()> _
    Public Overridable Property what As String
        Get
            Return _what
        End Get
        Set(ByVal Value As String)

            Dim _bchg As Boolean = False

            If Not Value Is Nothing Then
                If Value.Length > 255 Then
                    ' The limit here is 255 rather than 100. A longer string is cut to its first
                    ' 255 characters, and the cut alone forces PropertyHasChanged.
                    Value = Value.Substring(0, 255)
                    _bchg = True
                End If
            End If

            Value = PropertyModify("what", Value)

            If Value Is Nothing Then
                If Not _what Is Nothing Then
                    _bchg = True
                End If
            Else
                If Not Value.Equals(_what) Then
                    _bchg = True
                End If
            End If

            If _bchg Then
                _what = Value
                Call PropertyHasChanged("what")
            End If
        End Set
    End Property

#End Region

#Region " DICTIONARY "

    ''' <summary>
    ''' A list of strongly typed fields for the associated database table of this class.
    ''' </summary>
    ''' <returns>Dictionary(Of String, Type)</returns>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 11 equals the number of columns below. A new dictionary is built on each
        ' call, so callers may change it freely.
        Dim dict As New Dictionary(Of String, Type)(11)

        dict("postno") = GetType(Int32)
        dict("branchno") = GetType(Int32)
        dict("dateposted") = GetType(Nullable(Of DateTime))
        dict("delverymethodno") = GetType(Int32)
        dict("editdate") = GetType(Nullable(Of DateTime))
        dict("expectedarrivaltime") = GetType(Nullable(Of DateTime))
        dict("postto") = GetType(String)
        dict("serverno") = GetType(Int32)
        dict("useredit") = GetType(Int32)
        dict("waybillno") = GetType(String)
        dict("what") = GetType(String)

        Return dict
    End Function

    ''' <summary>
    ''' Sanitizes a dictionary object of name value pairs against the fields of this table.
    ''' </summary>
    ''' <param name="dict">Dictionary(Of String, Object)</param>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' This checks the dictionary against the column names and types in _Fields.
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Injects a dictionary object of name value pairs directly into the table object.
    ''' </summary>
    ''' <param name="dict">Dictionary(Of String, Object)</param>
    ''' <param name="sanitize">Boolean</param>
    Public Overrides Sub _FromDictionary(ByVal dict As Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

        ' The fields below are written directly, not through the property setters. Loading from a
        ' dictionary therefore skips string truncation, PropertyModify and PropertyHasChanged, and
        ' leaves the change state as it was.
        If sanitize Then dict = _SanitizeDictionary(dict)

        Dim value As Object = Nothing

        ' A key missing from the dictionary leaves its field untouched, so a partial dictionary
        ' updates only the fields it names. DBNull becomes 0 for Int32 fields and Nothing for date
        ' and string fields.
        If dict.TryGetValue("postno", value) Then
            If value Is DBNull.Value Then
                _postno = 0
            Else
                ' CType from Object follows Visual Basic conversion rules. A value of Nothing
                ' gives 0 here, and a value that cannot be converted throws InvalidCastException.
                _postno = CType(value, Int32)
            End If
        End If

        If dict.TryGetValue("branchno", value) Then
            If value Is DBNull.Value Then
                _branchno = 0
            Else
                _branchno = CType(value, Int32)
            End If
        End If

        If dict.TryGetValue("dateposted", value) Then
            If value Is DBNull.Value Then
                _dateposted = Nothing
            Else
                ' A boxed Nullable with no value arrives as Nothing and converts back to an empty
                ' Nullable. This is what lets the output of _ToDictionary be read back in.
                _dateposted = CType(value, Nullable(Of DateTime))
            End If
        End If

        If dict.TryGetValue("delverymethodno", value) Then
            If value Is DBNull.Value Then
                _delverymethodno = 0
            Else
                _delverymethodno = CType(value, Int32)
            End If
        End If

        If dict.TryGetValue("editdate", value) Then
            If value Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(value, Nullable(Of DateTime))
            End If
        End If

        If dict.TryGetValue("expectedarrivaltime", value) Then
            If value Is DBNull.Value Then
                _expectedarrivaltime = Nothing
            Else
                _expectedarrivaltime = CType(value, Nullable(Of DateTime))
            End If
        End If

        If dict.TryGetValue("postto", value) Then
            If value Is DBNull.Value Then
                _postto = Nothing
            Else
                _postto = CType(value, String)
            End If
        End If

        If dict.TryGetValue("serverno", value) Then
            If value Is DBNull.Value Then
                _serverno = 0
            Else
                _serverno = CType(value, Int32)
            End If
        End If

        If dict.TryGetValue("useredit", value) Then
            If value Is DBNull.Value Then
                _useredit = 0
            Else
                _useredit = CType(value, Int32)
            End If
        End If

        If dict.TryGetValue("waybillno", value) Then
            If value Is DBNull.Value Then
                _waybillno = Nothing
            Else
                _waybillno = CType(value, String)
            End If
        End If

        If dict.TryGetValue("what", value) Then
            If value Is DBNull.Value Then
                _what = Nothing
            Else
                _what = CType(value, String)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the fields of the table object as a dictionary object.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The keys and capacity mirror _Fields. Empty dates and strings are stored as Nothing
        ' rather than DBNull.Value, and _FromDictionary accepts both forms.
        Dim dict As New Dictionary(Of String, Object)(11)

        dict("postno") = _postno
        dict("branchno") = _branchno
        dict("dateposted") = _dateposted
        dict("delverymethodno") = _delverymethodno
        dict("editdate") = _editdate
        dict("expectedarrivaltime") = _expectedarrivaltime
        dict("postto") = _postto
        dict("serverno") = _serverno
        dict("useredit") = _useredit
        dict("waybillno") = _waybillno
        dict("what") = _what

        Return dict
    End Function

#End Region

#Region " FROM SQL READER "

    ''' <summary>
    ''' Loads the return command from the sql reader object
    ''' </summary>
    ''' <param name="reader">System.Data.IDataReader</param>
    ''' <param name="colidx">Dictionary(Of String, Int32)</param>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Int32))

        Dim i As Integer = 0

        ' Only columns present in colidx are read, and any other field keeps its current value.
        ' The keys must be the lower-case names used here, and each maps to the reader ordinal.
        If colidx.TryGetValue("postno", i) Then
            ' As with the dictionary load, a database NULL becomes 0 for integer columns. This
            ' means a NULL and a real 0 look the same once loaded.
            If reader.IsDBNull(i) Then
                _postno = 0
            Else
                ' GetInt32 and the other typed getters expect the column's data type to match.
                ' Reading a column of another type can throw instead of converting.
                _postno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = 0
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("dateposted", i) Then
            If reader.IsDBNull(i) Then
                _dateposted = Nothing
            Else
                _dateposted = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("delverymethodno", i) Then
            If reader.IsDBNull(i) Then
                _delverymethodno = 0
            Else
                _delverymethodno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("expectedarrivaltime", i) Then
            If reader.IsDBNull(i) Then
                _expectedarrivaltime = Nothing
            Else
                _expectedarrivaltime = reader.GetDateTime(i)
            End If
        End If

        If colidx.TryGetValue("postto", i) Then
            If reader.IsDBNull(i) Then
                _postto = Nothing
            Else
                ' Reader strings are stored as they come, with no length limit and no change
                ' notification, unlike values passed through the postto setter.
                _postto = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                _serverno = 0
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                _useredit = 0
            Else
                _useredit = reader.GetInt32(i)
            End If
        End If

        If colidx.TryGetValue("waybillno", i) Then
            If reader.IsDBNull(i) Then
                _waybillno = Nothing
            Else
                _waybillno = reader.GetString(i)
            End If
        End If

        If colidx.TryGetValue("what", i) Then
            If reader.IsDBNull(i) Then
                _what = Nothing
            Else
                _what = reader.GetString(i)
            End If
        End If

    End Sub

#End Region

End Class
End Namespace

#End Region
