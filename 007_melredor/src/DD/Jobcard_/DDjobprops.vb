' Three record classes, each tied to one database table, hold an integer key plus a description
' and share one shape on top of DDbase. Their public setters pass each new value through
' PropertyModify and call PropertyHasChanged only when the property is marked dirty. Loading goes
' the other way: _FromDictionary and _FromSQLReader write the backing fields directly, so loaded
' rows raise no change notification and skip the 255-character cut. _ToDictionary produces the
' column-name map that _FromDictionary reads back, and __primarykey lets base code reach the key
' without knowing its column name.
Imports melredor.DD
Imports System.Data

Namespace DD.Jobcard_
    
    ''' <summary>
    ''' Row of the JOBSTATUS table; statusno is also exposed as __primarykey, so setting either one
    ''' runs the same change tracking.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContractAttribute()> _
    Public Class Jobstatus
        Inherits DDbase
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "JOBSTATUS"
            End Get
        End Property
        ''' <summary>
        ''' Setting through the Object-typed key converts the value to Integer by VB's implicit
        ''' narrowing, so a string such as "7" becomes 7 and a value that cannot convert throws; the
        ''' result then goes through the statusno setter and its change tracking.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return statusno
            End Get
            Set(ByVal value As Object)
                statusno = value
            End Set
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "statusno"
            End Get
        End Property
        ''' <summary>
        ''' Text form of the key; a record whose key was never set shows "0" because an Integer
        ''' defaults to zero.
        ''' </summary>
        Public ReadOnly Property statusno_NiceID() As String
            Get
                Return statusno.ToString()
            End Get
        End Property
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property statusno() As Integer
            Get
                Return _statusno
            End Get
            Set(ByVal value As Integer)
                Dim dirty As Boolean = False
                ' The comparison uses whatever PropertyModify returns, so if it hands back the
                ' current value no change is raised.
                value = PropertyModify("statusno", value)
                If _statusno <> value Then dirty = True
                ' PropertyHasChanged runs after the new value is stored, so anything it triggers
                ' reads the new key.
                If dirty Then _statusno = value : PropertyHasChanged("statusno")
            End Set
        End Property
        Private _statusno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim dirty As Boolean = False
                ' Strings longer than 255 characters keep only their first 255, e.g. a
                ' 300-character input stores characters 0 to 254; the cut alone marks the property
                ' dirty, even when the shortened text equals what is already stored.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    dirty = True
                End If
                value = PropertyModify("description", value)
                ' Nothing replacing a string is a change and Nothing replacing Nothing is not;
                ' otherwise String.Equals compares ordinally, so changing "Open" to "open" counts
                ' as a change.
                If value Is Nothing Then
                    If _description IsNot Nothing Then dirty = True
                ElseIf Not value.Equals(_description) Then
                    dirty = True
                End If
                If dirty Then _description = value : PropertyHasChanged("description")
            End Set
        End Property
        Private _description As String
        ''' <summary>
        ''' Builds a fresh name-to-type map on each call, listing the two columns this class
        ''' handles; _SanitizeDictionary passes it to SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(2)
            fields("statusno") = GetType(Integer)
            fields("description") = GetType(String)
            Return fields
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Writes the backing fields directly, so unlike the setters it calls neither
        ''' PropertyModify nor PropertyHasChanged and does not cut description to 255 characters. A
        ''' key missing from dict leaves its field as it was, and DBNull clears the field, which for
        ''' the Integer key means 0. Without sanitize, values are converted by implicit assignment,
        ''' and an incompatible type throws.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("statusno", val) Then If val Is DBNull.Value Then _statusno = Nothing Else _statusno = val
            If dict.TryGetValue("description", val) Then If val Is DBNull.Value Then _description = Nothing Else _description = val
        End Sub
        ''' <summary>
        ''' Both keys are always present; an unset description appears as Nothing rather than
        ''' DBNull, and _FromDictionary accepts that shape back unchanged.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            dict("statusno") = _statusno
            dict("description") = _description
            Return dict
        End Function
        ''' <summary>
        ''' colidx maps column names to reader ordinals, so a column absent from the query is
        ''' skipped and its field keeps its current value. The key is read with GetInt32, so that
        ''' column must hold a 32-bit integer, and a NULL key loads as 0.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = Nothing
            If colidx.TryGetValue("statusno", idx) Then If reader.IsDBNull(idx) Then _statusno = Nothing Else _statusno = reader.GetInt32(idx)
            If colidx.TryGetValue("description", idx) Then If reader.IsDBNull(idx) Then _description = Nothing Else _description = reader.GetString(idx)
        End Sub
    End Class
    
    ''' <summary>
    ''' Row of the JOBTARIFS table, built on the same pattern as Jobstatus and keyed by tarifsno.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContractAttribute()> _
    Public Class Jobtarifs
        Inherits DDbase
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "JOBTARIFS"
            End Get
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return tarifsno
            End Get
            Set(ByVal value As Object)
                ' The value is converted from Object and routed through the tarifsno setter, so
                ' setting the key by this path is tracked like a direct assignment.
                tarifsno = value
            End Set
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "tarifsno"
            End Get
        End Property
        Public ReadOnly Property tarifsno_NiceID() As String
            Get
                Return tarifsno.ToString()
            End Get
        End Property
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property tarifsno() As Integer
            Get
                Return _tarifsno
            End Get
            Set(ByVal value As Integer)
                Dim dirty As Boolean = False
                value = PropertyModify("tarifsno", value)
                If _tarifsno <> value Then dirty = True
                If dirty Then _tarifsno = value : PropertyHasChanged("tarifsno")
            End Set
        End Property
        Private _tarifsno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim dirty As Boolean = False
                ' The same 255-character cut as in Jobstatus, applied before PropertyModify so the
                ' modifier never sees the longer string.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    dirty = True
                End If
                value = PropertyModify("description", value)
                If value Is Nothing Then
                    If _description IsNot Nothing Then dirty = True
                ElseIf Not value.Equals(_description) Then
                    dirty = True
                End If
                If dirty Then _description = value : PropertyHasChanged("description")
            End Set
        End Property
        Private _description As String
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(2)
            fields("tarifsno") = GetType(Integer)
            fields("description") = GetType(String)
            Return fields
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            ' These are direct field writes, so a tarif loaded here raises no PropertyHasChanged.
            If dict.TryGetValue("tarifsno", val) Then If val Is DBNull.Value Then _tarifsno = Nothing Else _tarifsno = val
            If dict.TryGetValue("description", val) Then If val Is DBNull.Value Then _description = Nothing Else _description = val
        End Sub
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            dict("tarifsno") = _tarifsno
            dict("description") = _description
            Return dict
        End Function
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = Nothing
            ' A missing tarifsno column leaves the key untouched, and a NULL value gives 0.
            If colidx.TryGetValue("tarifsno", idx) Then If reader.IsDBNull(idx) Then _tarifsno = Nothing Else _tarifsno = reader.GetInt32(idx)
            If colidx.TryGetValue("description", idx) Then If reader.IsDBNull(idx) Then _description = Nothing Else _description = reader.GetString(idx)
        End Sub
    End Class
    
    ''' <summary>
    ''' Row of the JOBTYPES table, the third table with this key-plus-description shape, keyed by
    ''' typeno.
    ''' </summary>
    <Serializable(), Runtime.Serialization.DataContractAttribute()> _
    Public Class Jobtypes
        Inherits DDbase
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "JOBTYPES"
            End Get
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return typeno
            End Get
            Set(ByVal value As Object)
                typeno = value
            End Set
        End Property
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "typeno"
            End Get
        End Property
        Public ReadOnly Property typeno_NiceID() As String
            Get
                Return typeno.ToString()
            End Get
        End Property
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property typeno() As Integer
            Get
                Return _typeno
            End Get
            Set(ByVal value As Integer)
                Dim dirty As Boolean = False
                value = PropertyModify("typeno", value)
                If _typeno <> value Then dirty = True
                If dirty Then _typeno = value : PropertyHasChanged("typeno")
            End Set
        End Property
        Private _typeno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                Dim dirty As Boolean = False
                ' A description over 255 characters is shortened before the comparison and marked
                ' dirty, so assigning the same long string twice reports a change each time.
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    dirty = True
                End If
                value = PropertyModify("description", value)
                If value Is Nothing Then
                    If _description IsNot Nothing Then dirty = True
                ElseIf Not value.Equals(_description) Then
                    dirty = True
                End If
                If dirty Then _description = value : PropertyHasChanged("description")
            End Set
        End Property
        Private _description As String
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(2)
            fields("typeno") = GetType(Integer)
            fields("description") = GetType(String)
            Return fields
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' When sanitizing, dict is replaced by the result of SanitizeDictionary over the field
            ' map from _Fields before any field is read.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("typeno", val) Then If val Is DBNull.Value Then _typeno = Nothing Else _typeno = val
            If dict.TryGetValue("description", val) Then If val Is DBNull.Value Then _description = Nothing Else _description = val
        End Sub
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(2)
            ' The key is stored boxed as an Integer, so a record that was never given a type
            ' number exports 0.
            dict("typeno") = _typeno
            dict("description") = _description
            Return dict
        End Function
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim idx As Integer = Nothing
            ' This uses the same ordinal lookup as the other classes; a NULL description loads as
            ' Nothing.
            If colidx.TryGetValue("typeno", idx) Then If reader.IsDBNull(idx) Then _typeno = Nothing Else _typeno = reader.GetInt32(idx)
            If colidx.TryGetValue("description", idx) Then If reader.IsDBNull(idx) Then _description = Nothing Else _description = reader.GetString(idx)
        End Sub
    End Class
    
End Namespace
